' Builds a combo box from a text field, a 17 px arrow button child and a list box shown in a popup
' surface. Clicking the arrow opens the popup below the widget. A click in the list raises
' ItemSelected; the handler closes popups and copies the selected index, plus the display text in
' DropDown style. Items, data binding and item drawing all pass through to the list box, and its
' DrawListItem is raised again here. DropDownList style paints the selected item through the list
' box instead of the text and skips the text field's timer handling.
Imports System.ComponentModel
Imports System.Drawing
Imports System
Imports Dalletro.Forms.Common

Namespace Widgets

    <ToolboxBitmap(GetType(ToolboxImages), "ComboBox-icon.png"), Designer(GetType(FixedSizeDesigner))> _
    Public Class ComboBox
        Inherits TextField

        Protected oButton As ComboBoxButton
        Protected oPopup As PopupHostSurface
        Protected oListBox As ComboListBox
        Protected oItems As ObjectCollection
        Protected oDropDownSize As Size
        Protected oStyle As ComboBoxStyle
        Protected oSelectedIndex As Integer

        ''' <summary>
        ''' The arrow button is the only child. The list box lives in the popup and holds the
        ''' items; its ItemSelected and DrawListItem come back here. Nothing is selected at first,
        ''' and the style is the DropDown its DefaultValue names.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Created first because Items shares its collection, so edits through Items go
            ' straight to the list.
            oListBox = New ComboListBox()
            oItems = oListBox.Items
            oButton = New ComboBoxButton()
            Add(oButton)
            ' -1 means no selection, and painting checks for it.
            oSelectedIndex = -1
            oStyle = ComboBoxStyle.DropDown
            AddHandler oButton.Click, AddressOf OnArrowClicked
            AddHandler oListBox.ItemSelected, AddressOf OnItemSelected
            AddHandler oListBox.DrawListItem, AddressOf OnDrawListItem
        End Sub

        <RefreshProperties(RefreshProperties.All), TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")> _
        Public Property DataSource() As Object
            Get
                Return oListBox.DataSource
            End Get
            Set(ByVal value As Object)
                oListBox.DataSource = value
            End Set
        End Property

        <Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> _
        Public Property DisplayMember() As String
            Get
                Return oListBox.DisplayMember
            End Get
            Set(ByVal value As String)
                oListBox.DisplayMember = value
            End Set
        End Property

        <Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(System.Drawing.Design.UITypeEditor)), DefaultValue("")> _
        Public Property ValueMember() As String
            Get
                Return oListBox.ValueMember
            End Get
            Set(ByVal value As String)
                oListBox.ValueMember = value
            End Set
        End Property

        <DefaultValue(GetType(ListBoxDrawMode), "Normal")> _
        Public Property DrawMode() As ListBoxDrawMode
            Get
                Return oListBox.DrawMode
            End Get
            Set(ByVal value As ListBoxDrawMode)
                If Not oListBox.DrawMode = value Then
                    oListBox.DrawMode = value
                End If
            End Set
        End Property

        <DefaultValue(GetType(Integer), "18")> _
        Public Property ItemHeight() As Integer
            Get
                Return oListBox.ItemHeight
            End Get
            Set(ByVal value As Integer)
                If Not oListBox.ItemHeight = value Then
                    oListBox.ItemHeight = value
                End If
            End Set
        End Property

        <DefaultValue(ComboBoxStyle.DropDown), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property DropDownStyle() As ComboBoxStyle
            Get
                Return oStyle
            End Get
            Set(ByVal value As ComboBoxStyle)
                ' Only stored. Painting, OnItemSelected and Notify read it on their next run, and
                ' no repaint is requested here.
                If Not oStyle = value Then
                    oStyle = value
                End If
            End Set
        End Property

        Public Property DropDownSize() As Size
            Get
                Return oDropDownSize
            End Get
            Set(ByVal value As Size)
                oDropDownSize = value
                ' The list box returns this as its preferred size. The popup takes its height from
                ' it only when the popup is first created.
                If Not oListBox Is Nothing Then
                    oListBox.PreferedSize = value
                End If
            End Set
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Editor("System.Windows.Forms.Design.StringCollectionEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")> _
        Public ReadOnly Property Items() As ObjectCollection
            Get
                Return oItems
            End Get
        End Property

        Public Event DrawListItem(ByVal oArgs As DrawListItemEventArgs)

        Private Function hasHelpString() As String
            Return Not String.IsNullOrEmpty(sHelpText)
        End Function

        Protected Sub OnDrawListItem(ByVal oArgs As DrawListItemEventArgs)
            RaiseEvent DrawListItem(oArgs)
        End Sub

        Protected Sub OnItemSelected()
            ' Popups close first. The list box still holds its selected index afterwards.
            ToolkitManager.GetInstance.PopupManager.HideAllPopups()

            oSelectedIndex = oListBox.SelectedIndex
            ' In DropDownList style Text is left unchanged, and the selection is shown by painting
            ' oSelectedIndex.
            If oStyle = ComboBoxStyle.DropDown Then
                Me.Text = oListBox.GetSelectedDisplayText()
            End If

            Invalidate()
        End Sub

        Protected Sub OnArrowClicked(ByVal sender As Object, ByVal e As EventArgs)
            ' Created on the first click only. Its size comes from the widget width minus margins
            ' and the DropDownSize height at that moment, and later clicks reuse it.
            If oPopup Is Nothing Then
                oPopup = New PopupHostSurface(oListBox)
                oPopup.Size = New Size(Width - oMargin.Horizontal, oDropDownSize.Height)
            End If

            With BoundsInSurface
                ' The popup's top-left corner is the widget's bottom-left inside the margins,
                ' converted from surface to screen coordinates.
                oPopup.Location = oSurface.PointToScreen(New Point(.Left + oMargin.Left, .Bottom - oMargin.Bottom))

                oPopup.ShowAnimated(PopupAnimationEffect.TopToBottom, False, IntPtr.Zero)

            End With
        End Sub

        Protected Overridable Sub LayoutButton()
            Dim iSize As Integer = 17
            ' The button is 17 px wide and flush with the right inner edge, and spans the height
            ' without margins. Example: width 120 and left margin 2 give x = 120 - 17 + 2 = 105.
            Me.oButton.SetBoundsCore(Me.oBoundsWithoutMargins.Width - iSize + oMargin.Left, Me.oMargin.Top, iSize, Me.oBoundsWithoutMargins.Height, BoundsSpecified.All)
        End Sub

        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            MyBase.InternalLayout(g)
            LayoutButton()
        End Sub

        Public Overrides ReadOnly Property DefaultSize() As Size
            Get
                Return New Size(120, 24)
            End Get
        End Property

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawComboBoxBackground(e.Graphics, Me)
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            Select Case oStyle
                Case ComboBoxStyle.DropDownList
                    ' With nothing selected, DropDownList paints no item, only the renderer's
                    ' foreground.
                    If Not oSelectedIndex = -1 Then
                        oListBox.DrawItem(e, oBoundsWithoutPadding, oSelectedIndex, False, IsInheritedEnabled)
                    End If
                Case Else
                    MyBase.OnDrawForeground(e)
            End Select

            e.Renderer.DrawComboboxForeground(e.Graphics, Me)
        End Sub

        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)

            ' Shows the I-beam over the text area and the default cursor elsewhere, including over
            ' the arrow. The cursor is assigned only when it differs.
            If oBoundsWithoutPadding.Contains(e.X, e.Y) Then
                If System.Windows.Forms.Cursor.Current IsNot System.Windows.Forms.Cursors.IBeam Then
                    oSurface.Cursor = System.Windows.Forms.Cursors.IBeam
                End If
            ElseIf System.Windows.Forms.Cursor.Current IsNot System.Windows.Forms.Cursors.Default Then
                oSurface.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End Sub

        Public Overrides Sub Notify(ByVal oTimer As System.Windows.Forms.Timer)
            ' The text field's timer handling is skipped in DropDownList style, where the text is
            ' not painted.
            If Not oStyle = ComboBoxStyle.DropDownList Then
                MyBase.Notify(oTimer)
            End If
        End Sub

    End Class

End Namespace
