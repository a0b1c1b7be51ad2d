Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Reflection

Namespace Widgets

''' <summary>
''' The List Box widget
''' </summary>
<ToolboxBitmap(GetType(ToolboxImages), "listbox-icon.png")> _
<Designer(GetType(LeafWidgetDesigner))> _
<LookupBindingProperties("DataSource", "DisplayMember", "ValueMember", "SelectedValue")> _
Public Class ListBox
    Inherits ContainerBase

    Protected oVScrollBar As VScrollBar
    Protected oDataSource As Object
    Protected oDisplayMember As BindingMemberInfo
    Protected oValueMember As BindingMemberInfo
    Protected oDataManager As CurrencyManager
    ''' <summary>
    ''' The first entry is the primary selection. SelectedIndex, SelectedValue, the display text and
    ''' keyboard navigation all read index 0 only.
    ''' </summary>
    Protected oSelectedIndices As List(Of Integer)
    ''' <summary>
    ''' Item height in pixels. It is a divisor in GetDisplayableItems and GetIndexAtPoint, so it
    ''' must stay above zero; at zero, CInt of the infinite quotient throws an OverflowException.
    ''' </summary>
    Protected iItemHeight As Integer
    Protected oItems As ObjectCollection
    ''' <summary>
    ''' When True, items come from the CurrencyManager's list. When False, they come from the Items
    ''' collection.
    ''' </summary>
    Protected bIsDataBound As Boolean
    Protected oDrawMode As ListBoxDrawMode

    ''' <summary>
    ''' The Handler of the Draw List Item Event
    ''' </summary>
    Public Delegate Sub DrawListItemEventHandler(ByVal oArgs As DrawListItemEventArgs)

    ''' <summary>
    ''' The data source changed event
    ''' </summary>
    Public Event DataSourceChanged As EventHandler

    ''' <summary>
    ''' The Display Member Changed event
    ''' </summary>
    Public Event DisplayMemberChanged As EventHandler

    ''' <summary>
    ''' The ValueMemberChanged event
    ''' </summary>
    Public Event ValueMemberChanged As EventHandler

    ''' <summary>
    ''' The Selected Value Changed event
    ''' </summary>
    Public Event SelectedValueChanged As EventHandler

    ''' <summary>
    ''' The Draw List Item event.
    ''' </summary>
    Public Event DrawListItem As DrawListItemEventHandler

    ''' <summary>
    ''' Initializes a new instance of the ListBox class
    ''' </summary>
    Sub New()
        oDataSource = Nothing
        oSelectedIndices = New List(Of Integer)
        iItemHeight = 18
        oItems = New ObjectCollection()
        bIsDataBound = False
        oDrawMode = ListBoxDrawMode.Normal

        oVScrollBar = New VScrollBar()
        ' The scrollbar is a child widget. Item rows are narrowed by its width.
        Add(oVScrollBar)

        BackColor = Color.White

        ' Both handlers are removed again in Dispose. SetItems moves the item handler.
        AddHandler oItems.ContentChanged, AddressOf ListChanged
        AddHandler oVScrollBar.ValueChanged, AddressOf OnVScroll
    End Sub

    ''' <summary>
    ''' The selected Index property
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedIndex() As Integer
        Get
            ' Returns -1 when nothing is selected.
            If (oSelectedIndices.Count > 0) Then
                Return (oSelectedIndices.Item(0))
            End If
            Return (-1)
        End Get
    End Property


    ''' <summary>
    ''' The Text Property. In this class it's not bindable and is not browsable in the
    ''' designer.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(False)> _
    Public Overrides Property Text() As String
        Get
            Return (MyBase.Text)
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property


    ''' <summary>
    ''' The SelectedValue property. Value for the selected index based on the
    ''' Value Member or the item itself.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(True)> _
    Public Property SelectedValue() As Object
        Get
            If (oSelectedIndices.Count = 0) Then
                Return (Nothing)
            End If
            If (bIsDataBound = True) Then
                ' ValueMember is resolved through GetItemProperty, so an empty or unmatched member
                ' yields the item itself.
                Return (GetItemProperty(GetItem(oSelectedIndices(0)), oValueMember.BindingField))
            Else
                Return (GetItem(oSelectedIndices(0)))
            End If
        End Get
        Set(ByVal value As Object)
        End Set
    End Property


    ''' <summary>
    ''' The list of items in the list
    ''' </summary>
    <Editor("System.Windows.Forms.Design.StringCollectionEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Items() As ObjectCollection
        Get
            Return (oItems)
        End Get
    End Property

    ''' <summary>
    ''' A binding source for this control
    ''' </summary>
    <TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design"), RefreshProperties(RefreshProperties.All)> _
    Public Property DataSource() As Object
        Get
            Return (oDataSource)
        End Get
        Set(ByVal value As Object)
            If (oDataSource IsNot value) Then
                If (value Is Nothing) Then
                    UnhookDataManager()
                    oDataManager = Nothing
                    oDataSource = Nothing
                    bIsDataBound = False
                    oSelectedIndices.Clear()
                    DisplayMember = String.Empty
                    UpdateAllData()
                Else
                    ' Only lists can back a CurrencyManager. Any other type is rejected before the
                    ' data source is stored.
                    If (TypeOf value Is IList) OrElse (TypeOf value Is IListSource) Then
                        oDataSource = value
                        UpdateDataBinding()
                    Else
                        Throw New ArgumentException("Invalid assignment")
                    End If
                End If
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The field (member) used to populate the list
    ''' </summary>
    <Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(UITypeEditor)), DefaultValue(GetType(String), "")> _
    Public Property DisplayMember() As String
        Get
            Return (oDisplayMember.BindingMember)
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then
                value = String.Empty
            End If

            Dim oNewDisplayMember As BindingMemberInfo = New BindingMemberInfo(value)
            If (oNewDisplayMember.Equals(oDisplayMember) = False) Then
                oDisplayMember = oNewDisplayMember
                UpdateDataBinding()

                RaiseEvent DisplayMemberChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Value member (field or member use for the value) in the data source.
    ''' </summary>
    <Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", GetType(UITypeEditor)), DefaultValue(GetType(String), "")> _
    Public Property ValueMember() As String
        Get
            Return (oValueMember.BindingMember)
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then
                value = String.Empty
            End If

            Dim oNewValueMember As BindingMemberInfo = New BindingMemberInfo(value)
            If (oNewValueMember.Equals(ValueMember) = False) Then
                oValueMember = oNewValueMember
                RaiseEvent ValueMemberChanged(Me, EventArgs.Empty)
                ' SelectedValueChanged is raised as well, because the selected value is read
                ' through the value member.
                RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property


    ''' <summary>
    ''' The BackColor property
    ''' </summary>
    <DefaultValue(GetType(Color), "White")> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return (oBackColor)
        End Get

        Set(ByVal value As System.Drawing.Color)
            oBackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The default size.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(150, 150)
        End Get
    End Property

    ''' <summary>
    ''' The DrawMode property. Specifies if the items are to be drawn with widgets
    ''' or the event DrawListItem is being raised. 
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(ListBoxDrawMode), "Normal")> _
    Public Property DrawMode() As ListBoxDrawMode
        Get
            Return (oDrawMode)
        End Get
        Set(ByVal oNewValue As ListBoxDrawMode)
            If (oDrawMode <> oNewValue) Then
                oDrawMode = oNewValue
                Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The height of the item
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(Integer), "18")> _
    Public Property ItemHeight() As Integer
        Get
            Return (iItemHeight)
        End Get

        Set(ByVal value As Integer)
            If (iItemHeight <> value) Then
                iItemHeight = value
                RefreshScrollbars()
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used by the designer to replace the collection instance which is initialized
    ''' to empty but must be changed with interactive design of the widgets.
    ''' </summary>
    Friend Sub SetItems(ByRef oCollection As ObjectCollection)
        ' Handlers are moved from the old collection to the new one, so ListChanged follows the
        ' current collection. The items then come from this collection, not from a data source.
        If (oItems IsNot Nothing) Then RemoveHandler oItems.ContentChanged, AddressOf ListChanged
        oItems = oCollection
        If (oItems IsNot Nothing) Then AddHandler oItems.ContentChanged, AddressOf ListChanged
        bIsDataBound = False
    End Sub

    ''' <summary>
    ''' Handles the disposal of the list box   
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As System.Boolean)
        MyBase.Dispose(disposing)
        ' The handlers are detached so that the item collection, the scrollbar and the currency
        ' manager no longer call back into a disposed list box.
        RemoveHandler oItems.ContentChanged, AddressOf ListChanged
        RemoveHandler oVScrollBar.ValueChanged, AddressOf OnVScroll
        UnhookDataManager()
    End Sub

    ''' <summary>
    ''' On vertical scroll.
    ''' </summary>
    Protected Sub OnVScroll()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Handles the Mouse Wheel event
    ''' </summary>
    Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Every notch scrolls three rows, whatever the size of the delta. A zero delta scrolls
        ' down.
        If (e.Delta > 0) Then
            oVScrollBar.Scroll(-3)
        Else
            oVScrollBar.Scroll(3)
        End If
    End Sub

    ''' <summary>
    ''' The List has changed.
    ''' </summary>
    Protected Sub ListChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        For i As Integer = oSelectedIndices.Count - 1 To 0 Step -1
            If (oSelectedIndices(i) >= GetItemCount()) Then oSelectedIndices.RemoveAt(i)
        Next i
        RefreshScrollbars()
        Invalidate()
    End Sub

    ''' <summary>
    ''' The layout of the list box.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
        CalculateBounds()
        If (bShowBorder = True) Then
            ' The scrollbar sits at the right edge, inset 1 pixel on the top, bottom and right
            ' when a border is shown. For example, width 150 with a 17-pixel scrollbar gives X 132
            ' with a border and 133 without.
            oVScrollBar.SetBoundsCore(oBounds.Width - SystemInformation.VerticalScrollBarWidth - 1, 1, SystemInformation.VerticalScrollBarWidth, oBounds.Height - 2, BoundsSpecified.All)
        Else
            oVScrollBar.SetBoundsCore(oBounds.Width - SystemInformation.VerticalScrollBarWidth, 0, SystemInformation.VerticalScrollBarWidth, oBounds.Height, BoundsSpecified.All)
        End If
    End Sub

    ''' <summary>
    ''' On resize.
    ''' </summary>
    Protected Friend Overrides Sub OnResize()
        MyBase.OnResize()
        ' The displayable row count depends on Height, so the scrollbar range is recomputed after
        ' every resize.
        RefreshScrollbars()
    End Sub

    ''' <summary>
    ''' Draw the foreground.
    ''' </summary>
    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        ' Items are drawn before the renderer's foreground, so anything the foreground paints lies
        ' over them.
        DrawItems(e)
        e.Renderer.DrawListBoxForeground(e.Graphics, Me)
    End Sub

    ''' <summary>
    ''' Handles the mouse down event.
    ''' </summary>
    Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iIndex As Integer

        MyBase.OnMouseDown(e)

        If (e.Button = MouseButtons.Left) Then
            ' e.X is in parent coordinates, so the scrollbar's left edge is shifted by the list
            ' box's X. Clicks on the scrollbar or to its right select nothing.
            If (e.X < oVScrollBar.Bounds.Left + oBounds.X) Then
                iIndex = GetIndexAtPoint(New Point(e.X, e.Y))
                ' Clicks below the last item fall past the item count and are ignored.
                If (iIndex < GetItemCount()) Then
                    ' Ctrl+click toggles an item. Adding an item raises SelectedValueChanged, but
                    ' removing one does not.
                    If ((Control.ModifierKeys And Keys.Control) = Keys.Control) Then
                        If (oSelectedIndices.Contains(iIndex) = True) Then
                            oSelectedIndices.Remove(iIndex)
                        Else
                            oSelectedIndices.Add(iIndex)
                            RaiseSelectedIndexChanged(iIndex)
                        End If
                    Else
                        ' A plain click on an item that is already selected keeps the whole
                        ' multi-selection. Any other plain click replaces the selection with that
                        ' single item.
                        If (oSelectedIndices.Contains(iIndex) = False) Then
                            oSelectedIndices.Clear()
                            oSelectedIndices.Add(iIndex)
                            RaiseSelectedIndexChanged(iIndex)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Get the Count of items in the list box.
    ''' </summary>
    Protected Function GetItemCount() As Integer
        If (bIsDataBound = True) Then
            Return (oDataManager.List.Count)
        Else
            Return (oItems.Count)
        End If
    End Function

    ''' <summary>
    ''' Draws the items in the list box
    ''' </summary>
    Protected Sub DrawItems(ByVal e As PaintWidgetArgs)
        ' Rows start 1 pixel inside the top. Their width leaves out 2 border pixels and the
        ' scrollbar.
        Dim y As Integer = oBounds.Top + 1
        Dim bIsEnabled As Boolean = CBool(IsInheritedEnabled)
        ' The first row drawn is the scroll value, but only while it is below the last index;
        ' otherwise drawing starts at 0. For example, with 20 items and value 5 drawing starts at
        ' item 5, while with 5 items and value 4 it starts at 0.
        For i As Integer = CInt(IIf(oVScrollBar.Value < GetItemCount() - 1, oVScrollBar.Value, 0)) To GetItemCount() - 1
            DrawItem(e, New Rectangle(oBounds.Left + 1, y, oBounds.Width - (2 + oVScrollBar.Width), iItemHeight), i, oSelectedIndices.Contains(i), bIsEnabled)
            y += iItemHeight
            ' The loop stops only after y passes the bottom, so the last row may be partly drawn
            ' and clipped.
            If (y > oBounds.Bottom) Then Exit For
        Next i
    End Sub

    ''' <summary>
    ''' Ensures the selected index is in view.
    ''' </summary>
    Private Sub EnsureIndexVisible(ByVal iIndex As Integer)
        If (iIndex < GetItemCount()) Then
            If (iIndex < oVScrollBar.Value) Then
                oVScrollBar.Value = iIndex
            ElseIf (iIndex >= oVScrollBar.Value + GetDisplayableItems()) Then
                oVScrollBar.Value = iIndex - GetDisplayableItems() + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets the number of items which are displayable.
    ''' </summary>
    Protected Function GetDisplayableItems() As Integer
        ' The 2 covers the 1-pixel border at the top and bottom. For example, Height 150 and
        ' ItemHeight 18 give floor(148 / 18) = 8 rows.
        Return (CInt(Math.Floor((Height - 2) / iItemHeight)))
    End Function

    ''' <summary>
    ''' Resets the scrollbars.
    ''' </summary>
    Protected Sub RefreshScrollbars()
        oVScrollBar.SmallChange = 1
        oVScrollBar.LargeChange = GetDisplayableItems()
        oVScrollBar.Minimum = 0
        ' Maximum is the item count. An empty list uses the displayable row count instead.
        ' LargeChange is one page of rows.
        oVScrollBar.Maximum = CInt(IIf(GetItemCount() = 0, GetDisplayableItems(), GetItemCount()))
    End Sub

    ''' <summary>
    ''' Key pressing handler
    ''' </summary>
    Protected Friend Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' Only Up and Down are claimed as input keys, so that they reach OnKeyDown instead of
        ' being used for focus navigation.
        If ((keyData = Keys.Up) OrElse (keyData = Keys.Down)) Then
            Return (True)
        End If
        Return (False)
    End Function

    ''' <summary>
    ''' Raise the selected index changed event.
    ''' </summary>
    Private Sub RaiseSelectedIndexChanged(ByVal iIndex As Integer)
        ' When bound, the CurrencyManager position is moved first, so SelectedValueChanged
        ' handlers see the matching current record. The move also raises PositionChanged, and
        ' OnPositionChanged then resets the selection to that position.
        If (bIsDataBound = True) AndAlso (oDataManager IsNot Nothing) Then
            oDataManager.Position = iIndex
        End If
        RaiseEvent SelectedValueChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The Key Down handler
    ''' </summary>
    Protected Friend Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case e.KeyCode
            Case Keys.Up
                ' Up and Down do nothing without a selection. Otherwise they collapse the
                ' selection to one item next to the first selected index, and stop at either end
                ' of the list.
                If (oSelectedIndices.Count > 0) Then
                    Dim iIndex As Integer = oSelectedIndices(0)
                    If (iIndex > 0) Then
                        iIndex -= 1
                        oSelectedIndices.Clear()
                        oSelectedIndices.Add(iIndex)
                        RaiseSelectedIndexChanged(iIndex)
                        EnsureIndexVisible(iIndex)
                        Invalidate()
                    End If
                End If
            Case Keys.Down
                If (oSelectedIndices.Count > 0) Then
                    Dim iIndex As Integer = oSelectedIndices(0)
                    If (iIndex < GetItemCount() - 1) Then
                        iIndex += 1
                        oSelectedIndices.Clear()
                        oSelectedIndices.Add(iIndex)
                        RaiseSelectedIndexChanged(iIndex)
                        EnsureIndexVisible(iIndex)
                        Invalidate()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Gets an item by Index.
    ''' </summary>
    Protected Function GetItem(ByVal iIndex As Integer) As Object
        If (bIsDataBound = True) Then
            Return (oDataManager.List.Item(iIndex))
        Else
            Return (oItems.Item(iIndex))
        End If
    End Function

    ''' <summary>
    ''' Get the item property.
    ''' </summary>
    Protected Function GetItemProperty(ByVal oItem As Object, ByVal sField As String) As Object
        ' The item itself is returned when the item is Nothing, the field is empty, or no property
        ' matches. The name match ignores case. When a CurrencyManager exists, its item properties
        ' are used; otherwise the item's own properties are used. Mono leaves an unset
        ' BindingMemberInfo.BindingField Nothing where .NET Framework gives "".
        If (oItem IsNot Nothing) AndAlso Not String.IsNullOrEmpty(sField) Then
            Dim oProperty As PropertyDescriptor
            If (oDataManager IsNot Nothing) Then
                oProperty = oDataManager.GetItemProperties().Find(sField, True)
            Else
                oProperty = TypeDescriptor.GetProperties(oItem).Find(sField, True)
            End If
            If (oProperty IsNot Nothing) Then
                Return (oProperty.GetValue(oItem))
            End If
        End If
        Return (oItem)
    End Function

    ''' <summary>
    ''' Gets the display text of the selected item. 
    ''' </summary>
    Friend Function GetSelectedDisplayText() As String
        If (oSelectedIndices.Count > 0) Then
            If (bIsDataBound = True) Then
                If (String.IsNullOrEmpty(oDisplayMember.BindingMember) = True) Then
                    ' Convert.ToString converts the item directly. An empty string is returned when
                    ' nothing is selected.
                    Return (Convert.ToString(GetItem(oSelectedIndices.Item(0))))
                Else
                    Return (Convert.ToString(GetItemProperty(GetItem(oSelectedIndices.Item(0)), DisplayMember)))
                End If
            Else
                Return (Convert.ToString(GetItem(oSelectedIndices.Item(0))))
            End If
        End If
        Return (String.Empty)
    End Function

    ''' <summary>
    ''' Draws an item on screen.
    ''' </summary>
    Protected Friend Overridable Sub DrawItem(ByVal e As PaintWidgetArgs, ByVal oRect As Rectangle, ByVal iIndex As Integer, ByVal bSelected As Boolean, ByVal bEnabled As Boolean)
        If (oDrawMode = ListBoxDrawMode.Normal) Then
            If (bIsDataBound = True) Then
                If (String.IsNullOrEmpty(oDisplayMember.BindingMember) = True) Then
                    e.Renderer.DrawListBoxItem(e.Graphics, Font, oRect, GetItem(iIndex), bSelected, bEnabled)
                Else
                    e.Renderer.DrawListBoxItem(e.Graphics, Font, oRect, GetItemProperty(GetItem(iIndex), DisplayMember), bSelected, bEnabled)
                End If
            Else
                e.Renderer.DrawListBoxItem(e.Graphics, Font, oRect, GetItem(iIndex), bSelected, bEnabled)
            End If
        Else
            ' In any mode other than Normal, only the selection highlight is drawn here, and only
            ' while enabled. The item content is left to DrawListItem handlers.
            If (bSelected = True) AndAlso (bEnabled = True) Then
                e.Renderer.DrawListBoxItemSelection(e.Graphics, oRect)
            End If
            RaiseEvent DrawListItem(New DrawListItemEventArgs(GetItem(iIndex), e.Graphics, oRect))
        End If
    End Sub

    ''' <summary>
    ''' Draws the background
    ''' </summary>
    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawListBoxBackground(e.Graphics, Me)
    End Sub

    ''' <summary>
    ''' Begin updating the list.
    ''' </summary>
    Public Sub BeginUpdate()
    End Sub

    ''' <summary>
    ''' End updating the list.
    ''' </summary>
    Public Sub EndUpdate()
    End Sub

    ''' <summary>
    ''' Gets the Index The point is relative to the Parent coordinate system.
    ''' </summary>
    Public Function GetIndexAtPoint(ByVal oPt As Point) As Integer
        ' The point is in parent coordinates and the result is not clamped, so callers must
        ' compare it with the item count. For example, Top 10, Y 50, ItemHeight 18 and scroll
        ' value 3 give floor(40 / 18) + 3 = 5.
        Return (CInt(Math.Floor((oPt.Y - Bounds.Top) / iItemHeight) + oVScrollBar.Value))
    End Function

    ''' <summary>
    ''' On ListChanged
    ''' </summary>
    Protected Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        RefreshScrollbars()
        Invalidate()
    End Sub

    ''' <summary>
    ''' The position of the list changed.
    ''' </summary>
    Protected Sub OnPositionChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' An outside change of the CurrencyManager position replaces the selection with that
        ' single row and scrolls it into view.
        If (oDataManager IsNot Nothing) Then
            oSelectedIndices.Clear()
            If (oDataManager.Position >= 0) Then
                oSelectedIndices.Add(oDataManager.Position)
                EnsureIndexVisible(oDataManager.Position)
            End If
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Detaches the list box from the current currency manager, if there is one.
    ''' </summary>
    Private Sub UnhookDataManager()
        If (oDataManager IsNot Nothing) Then
            RemoveHandler oDataManager.ListChanged, AddressOf OnListChanged
            RemoveHandler oDataManager.PositionChanged, AddressOf OnPositionChanged
        End If
    End Sub

    ''' <summary>
    ''' Updates the Data binding for the list box
    ''' </summary>
    Protected Sub UpdateDataBinding()
        If ((oDataSource Is Nothing) Or (DataBindings Is Nothing)) Then
            ' no data binding possible
        Else
            Dim oNewDataManager As CurrencyManager
            Try
                ' An empty data member requests the manager for the whole list. On failure a
                ' message is shown, and the previous manager and bound state are kept.
                oNewDataManager = CType(BindingContext(oDataSource, String.Empty), CurrencyManager)
            Catch e As Exception
                MessageBox.Show(e.ToString)
                Return
            End Try

            ' Handlers are moved only when the manager changes, so the same manager is never
            ' subscribed twice.
            If (oDataManager IsNot oNewDataManager) Then
                UnhookDataManager()
                oDataManager = oNewDataManager
                If (oDataManager IsNot Nothing) Then
                    AddHandler oDataManager.ListChanged, AddressOf OnListChanged
                    AddHandler oDataManager.PositionChanged, AddressOf OnPositionChanged
                End If
            End If

            bIsDataBound = True
            ' Old indices refer to the previous list, so the selection is cleared before the list
            ' is redrawn.
            oSelectedIndices.Clear()
            UpdateAllData()
        End If
    End Sub

    ''' <summary>
    ''' Update all the data in the list.
    ''' </summary>
    Protected Sub UpdateAllData()
        RefreshScrollbars()
        Invalidate()
    End Sub
End Class

End Namespace
