Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets.Ribbon

    ''' <summary>
    ''' A popup with menu items on the left and a recent-documents column in its wide right padding.
    ''' The optional option and exit buttons and the list are fixed widgets placed by the menu
    ''' itself.
    ''' </summary>
    <System.ComponentModel.Designer(GetType(ApplicationMenuDesigner))> _
    Public Class ApplicationMenu
        Inherits Popup

        ''' <summary>
        ''' The option button on the bottom right corner below the menu items(optional)
        ''' </summary>
        ''' <remarks></remarks>
        Private btnOption As Button

        ''' <summary>
        ''' The exit button on the right bottom corner below the menu items(optional)
        ''' </summary>
        ''' <remarks></remarks>
        Private btnExit As Button

        ''' <summary>
        ''' The <see cref="RecentDocumentsList">RecentDocumentsList</see> 
        ''' </summary>
        ''' <remarks></remarks>
        Dim recentDocList As RecentDocumentsList

        ''' <summary>
        ''' Raised when a recent document is clicked 
        ''' </summary>
        ''' <remarks></remarks>
        Public Event RecentDocumentClicked(ByVal oDoc As RecentDocument)

        ''' <summary>
        ''' Creates the recent-documents list, a fixed child that reports its clicks to this menu.
        ''' </summary>
        Public Sub New()
            Me.aAllChildren = New List(Of WidgetBase)
            Me.recentDocList = New RecentDocumentsList
            Me.oChildren.Add(Me.recentDocList)
            AddHandler Me.recentDocList.RecentDocumentClicked, AddressOf Me.OnRecentDocumentClicked
        End Sub

        ''' <summary>
        ''' The menu items stack on the left. The list fills the right padding column under its
        ''' heading, and the exit button, with the option button to its left, sits in the bottom
        ''' padding strip at the right. A 355x216 menu with 70x20 buttons puts Exit at (279, 192).
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            MyBase.InternalLayout(g)

            Dim iColumn As Integer = Me.oMargin.Left + Me.oPadding.Left + Me.oBoundsWithoutPadding.Width + 3
            Me.recentDocList.SetBoundsCore(iColumn, Me.oMargin.Top + Me.oPadding.Top + 20, Math.Max(Me.oBounds.Width - Me.oMargin.Right - 3 - iColumn, 0), Math.Max(Me.oBoundsWithoutPadding.Height - 20, 0), BoundsSpecified.All)

            Dim iRight As Integer = Me.oBounds.Width - Me.oMargin.Right - 6
            For Each oButton As Button In New Button() {Me.btnExit, Me.btnOption}
                If oButton IsNot Nothing Then
                    oButton.SetBoundsCore(iRight - oButton.Width, Me.oBounds.Height - Me.oMargin.Bottom - oButton.Height - 4, oButton.Width, oButton.Height, BoundsSpecified.All)
                    iRight = oButton.Bounds.Left - 6
                End If
            Next
        End Sub

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawApplicationMenuBackground(e.Graphics, Me)
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            MyBase.OnDrawForeground(e)

            'Draw recent documents heading text
            Using fnt As New Font(Me.Font, FontStyle.Bold)
                ' The heading is drawn just past the right edge of the padded content, inside the
                ' 256 px right padding that DefaultPadding reserves.
                TextRenderer.DrawText(e.Graphics, ToolkitLanguage.RecentDocuments, fnt, New Point(Me.oBoundsWithoutPadding.Right + 3, Me.oBoundsWithoutPadding.Top + 3), e.Renderer.DarkForeColor)
            End Using
        End Sub

        ''' <summary>
        ''' A collection of all first level children widgets
        ''' </summary>
        ''' <remarks></remarks>
        Private aAllChildren As List(Of WidgetBase)

        ''' <see cref="ContainerBase.GetFirstChildWidgetInTabOrder">GetFirstChildWidgetInTabOrder</see>
        ''' <remarks></remarks>
        Public Overrides Function GetFirstChildWidgetInTabOrder(ByVal bForward As Boolean) As WidgetBase

            'We need to cash all the children in a list in order to be able to navigate them using tab
            'since we have the recent documents list
            RefreshChildCache()

            'Get the first widget to be focused when the user hits TAB
            'and move focus there
            If aAllChildren.Count > 0 Then

                ' Going forward returns the last cached entry and going backward the first one.
                If bForward Then
                    Return aAllChildren(aAllChildren.Count - 1)
                Else
                    Return aAllChildren(0)
                End If
            Else
                ' This happens when there are no menu items, buttons or recent-document items.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Refreshes the first level children cache
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RefreshChildCache()
            ' The cache is rebuilt on every call so it always matches the current children.
            aAllChildren.Clear()

            ' Tab order is menu items first, then the option button, the exit button, and last the
            ' recent documents.
            For Each x As WidgetBase In Me.oChildren
                If TypeOf x Is MenuItem Then
                    aAllChildren.Add(x)
                End If
            Next

            If Not btnOption Is Nothing Then
                aAllChildren.Add(btnOption)
            End If

            If Not btnExit Is Nothing Then
                aAllChildren.Add(btnExit)
            End If

            If Not recentDocList Is Nothing Then
                For Each x As WidgetBase In recentDocList.Children
                    ' Only RecentDocItem children of the list take part in tab navigation.
                    If TypeOf x Is RecentDocItem Then
                        aAllChildren.Add(x)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Gets all the recent documents
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RecentDocuments() As RecentDocumentsCollection
            Get
                ' The collection belongs to the recent-documents list, so the menu exposes it
                ' rather than keeping its own copy.
                Return Me.recentDocList.Documents
            End Get
        End Property

        ''' <see cref="Widget.GetPreferedSize">GetPreferedSize</see>
        ''' <remarks></remarks>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            Dim oSize As Size = MyBase.GetPreferedSize(g)

            ' An almost empty menu in the designer is widened by 100 px so it can still be seen
            ' and selected.
            If oSize.Width < Me.oPadding.Horizontal + Me.oMargin.Horizontal + 10 AndAlso Me.DesignMode Then
                oSize.Width += 100
            End If

            ' Content under 14 px tall is replaced by 30 px. With the default padding (19 + 28)
            ' and no margin this makes the height 77.
            If oSize.Height - Me.oPadding.Vertical - Me.oMargin.Vertical < 14 Then
                oSize.Height = Me.oPadding.Vertical + Me.oMargin.Vertical + 30
            End If

            ' The size is always adjusted by +5 wide and -2 high, so the 77 from above is returned
            ' as 75.
            Return New Size(oSize.Width + 5, oSize.Height - 2)
        End Function

        ''' <summary>
        ''' Gets or sets the button on the bottom right corner below the menu items(optional)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property OptionButton() As Button
            Get
                Return Me.btnOption
            End Get
            Set(ByVal value As Button)
                If value Is Me.btnOption Then
                    Return
                End If

                Me.btnOption = value
                ' Layout runs again so the newly assigned button is placed. Assigning the same
                ' button returns early and skips this.
                Me.Layout()
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the button on the bottom right corner below the menu items(optional)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ExitButton() As Button
            Get
                Return Me.btnExit
            End Get
            Set(ByVal value As Button)
                If value Is Me.btnExit Then
                    Return
                End If

                Me.btnExit = value
                Me.Layout()
            End Set
        End Property

        ''' <summary>
        ''' Handle clicking on a recent document
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OnRecentDocumentClicked(ByVal oDoc As RecentDocument)

            'Raise event
            RaiseEvent RecentDocumentClicked(oDoc)

            'Close all popups
            ToolkitManager.GetInstance.PopupManager.HideAllPopups()
        End Sub

        ''' <see cref="ContainerBase.FixedWidgets">FixedWidgets</see>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property FixedWidgets() As Widgets.WidgetBase()
            Get
                ' Entries are Nothing when the option button, exit button or list is not set.
                Return New WidgetBase() {Me.btnOption, Me.btnExit, Me.recentDocList}
            End Get
        End Property

        ''' <see cref="ContainerBase.IsFixedWidget">IsFixedWidget</see>
        ''' <remarks></remarks>
        Protected Overrides Function IsFixedWidget(ByVal _Widget As WidgetBase) As Boolean
            ' The test compares identity. A Nothing argument therefore counts as fixed while any
            ' of the three is unset.
            If _Widget Is Me.btnOption OrElse _Widget Is Me.btnExit OrElse _Widget Is Me.recentDocList Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <see cref="ContainerBase.DefaultPadding">DefaultPadding</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                ' The right padding of 256 is the column that holds the recent documents heading
                ' and the 250 px submenus of ApplicationMenuItem.
                Return New Padding(6, 19, 256, 28)
            End Get
        End Property
    End Class
End Namespace
