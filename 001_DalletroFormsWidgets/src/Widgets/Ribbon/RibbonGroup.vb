' Lays out a ribbon from four cooperating widgets: a page switcher that paints and routes input to
' one active page, pages that collapse groups to fit their width, groups that can collapse into a
' popup, and a gallery that moves its items into a popup. Each page measures every group at full
' width, collapses groups in descending ResizingPriority until the row fits, then pushes the
' chosen DisplayMode onto each group. A collapsed group moves its children into a reused popup
' copy of itself and shows that copy on click or key tip; leaving Collapsed moves them back. The
' gallery likewise moves its items into a new Gallery when its popup opens and returns them when
' it closes.
Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Widgets.Design
Namespace Widgets.Ribbon

    <System.Drawing.ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "ribbongroup.png"), System.ComponentModel.Designer(GetType(RibbonGroupDesigner))> _
    Partial Public Class RibbonGroup
        Inherits StackLayoutContainer
        ''' <summary>
        ''' Dialog launcher button; it is treated as the group's fixed widget and placed by
        ''' InternalLayout, not by the stacking.
        ''' </summary>
        Private oDialogButton As ShowDialogButton
        Private eDisplayMode As RibbonGroupDisplayMode
        ''' <summary>
        ''' Holds the group's own children while collapsed, because they are moved into the popup
        ''' copy and the group itself is left with none.
        ''' </summary>
        Private oCollapsedChildren As List(Of WidgetBase) = New List(Of WidgetBase)
        ''' <summary>
        ''' Created on the first ShowCollapsedPopup and reused afterwards; it hosts oPopupGroup.
        ''' </summary>
        Private oPopupSurface As PopupHostSurface
        ''' <summary>
        ''' Copy of this group that carries the real children while collapsed; it is created once by
        ''' EnterCollapsedMode and kept.
        ''' </summary>
        Private oPopupGroup As RibbonGroup
        ''' <summary>
        ''' True only on the popup copy; it makes the Large height 83 instead of 82 in
        ''' GetPreferedSize.
        ''' </summary>
        Private bIsPopupCopy As Boolean
        ''' <summary>
        ''' Read by RibbonGroupContainer, which collapses groups with higher values first.
        ''' </summary>
        Private iResizingPriority As Integer

        Public Property StartDialogButton() As ShowDialogButton
            Get
                Return oDialogButton
            End Get
            Set(ByVal value As ShowDialogButton)
                oDialogButton = value
            End Set
        End Property

        Public Property ResizingPriority() As Integer
            Get
                Return iResizingPriority
            End Get
            Set(ByVal value As Integer)
                iResizingPriority = value
            End Set
        End Property

        ''' <summary>
        ''' False until a popup surface has been created, then mirrors that surface's IsShown.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
        Public ReadOnly Property IsPopupShown() As Boolean
            Get
                If oPopupSurface IsNot Nothing Then
                    If oPopupSurface.IsShown Then
                        Return True
                    End If
                End If
                Return False
            End Get
        End Property

        Friend Function GetPopupCopyFlag() As Boolean
            Return bIsPopupCopy
        End Function

        Friend Sub SetPopupCopyFlag(ByVal value As Boolean)
            bIsPopupCopy = value
        End Sub

        Public Property DisplayMode() As RibbonGroupDisplayMode
            Get
                Return eDisplayMode
            End Get
            Set(ByVal value As RibbonGroupDisplayMode)
                ' Assigning the current mode again does nothing, so children are never moved
                ' twice.
                If eDisplayMode <> value Then
                    ' Children are restored before any new collapse, so a group is never collapsed
                    ' on top of a collapsed state.
                    If eDisplayMode = RibbonGroupDisplayMode.Collapsed Then
                        ExitCollapsedMode()
                    End If
                    If value = RibbonGroupDisplayMode.Collapsed Then
                        EnterCollapsedMode()
                    End If
                    ' Stored after the transition so that the measurements taken by Layout see the
                    ' new mode.
                    eDisplayMode = value
                    Me.Layout()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Called by DisplayMode only on a transition into Collapsed. The popup copy is created
        ''' once and reused; its text, font and dialog button are refreshed on every collapse, so
        ''' the children measure with the group's font before the copy has a surface.
        ''' </summary>
        Public Sub EnterCollapsedMode()
            oCollapsedChildren.Clear()
            oCollapsedChildren.AddRange(oChildren.ToArray)
            oChildren.Clear()
            If oPopupGroup Is Nothing Then
                oPopupGroup = New RibbonGroup
                oPopupGroup.SetPopupCopyFlag(True)
            End If
            oPopupGroup.Text = Text
            oPopupGroup.Font = Font
            oPopupGroup.Children.AddRange(oCollapsedChildren.ToArray)
            oPopupGroup.StartDialogButton = oDialogButton
        End Sub

        ''' <summary>
        ''' Key tip activation opens the popup only for a collapsed group; in other modes it does
        ''' nothing.
        ''' </summary>
        Public Overrides Sub QuickActivate()
            If eDisplayMode = RibbonGroupDisplayMode.Collapsed Then
                ShowCollapsedPopup()
            End If
        End Sub

        ''' <summary>
        ''' Collapsed groups use the D key tip position; other modes keep the base position.
        ''' </summary>
        Friend Overrides Function GetKeyTipPosition() As KeyTipPosition
            If eDisplayMode = RibbonGroupDisplayMode.Collapsed Then
                Return KeyTipPosition.D
            End If
            Return MyBase.GetKeyTipPosition()
        End Function

        ''' <summary>
        ''' Needs oPopupGroup to exist, so EnterCollapsedMode must have run first. The popup copy is
        ''' emptied before the stored children, dialog button included, are given back.
        ''' </summary>
        Public Sub ExitCollapsedMode()
            oPopupGroup.Children.Clear()
            oChildren.AddRange(Me.oCollapsedChildren.ToArray)
        End Sub

        ''' <summary>
        ''' Repaints the group as closed and removes the handler that ShowCollapsedPopup adds on
        ''' each showing, so the handlers do not pile up across openings.
        ''' </summary>
        Private Sub OnPopupClosing(ByVal sender As Object, ByVal e As System.EventArgs)
            Invalidate()
            RemoveHandler oPopupSurface.Closing, New PopupHostSurface.ClosingEventHandler(AddressOf OnPopupClosing)
        End Sub

        ''' <summary>
        ''' The dialog button is the only widget reported as fixed, which keeps it out of the base
        ''' stacking.
        ''' </summary>
        Protected Overrides Function IsFixedWidget(ByVal _Widget As WidgetBase) As Boolean
            Return _Widget Is Me.oDialogButton
        End Function

        Protected Overrides ReadOnly Property FixedWidgets() As WidgetBase()
            Get
                Return New WidgetBase() {Me.oDialogButton}
            End Get
        End Property

        Protected Overrides Sub ChildrenCollectionChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
            MyBase.ChildrenCollectionChanged(sender, e)
            ' Any change to the children alters the measured size, so the parent is told to
            ' measure again.
            Me.PreferedSizeChanging()
        End Sub

        ''' <summary>
        ''' Height is fixed per mode; only the width depends on content. Collapsed: a 30 px caption
        ''' gives max(34, 40) = 40, and a 60 px caption gives 64. A mode other than Large or
        ''' Collapsed returns Nothing, which becomes an empty Size.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Dim e As Integer
            Select Case Me.eDisplayMode
                Case RibbonGroupDisplayMode.Large
                    ' A group with zero or one child, including a collapsed group whose children
                    ' were moved out, gets the minimal 20x82.
                    If oChildren.Count > 1 Then
                        Dim oPreferedSize = MyBase.GetPreferedSize(g)
                        If bIsPopupCopy Then
                            Return New Size(oPreferedSize.Width, 83)
                        Else
                            Return New Size(oPreferedSize.Width, 82)
                        End If
                    Else
                        Return New Size(20, 82)
                    End If
                Case RibbonGroupDisplayMode.Collapsed
                    Dim oTextSize = TextRenderer.MeasureText(Text, Font)
                    e = oTextSize.Width + 4
                    Return New Size(Math.Max(e, 40), 82)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The base handler runs first; a collapsed group then opens its popup on any mouse press.
        ''' </summary>
        Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Me.eDisplayMode = RibbonGroupDisplayMode.Collapsed Then
                Me.ShowCollapsedPopup()
            End If
        End Sub

        ''' <summary>
        ''' Only reachable while collapsed, so EnterCollapsedMode has already created oPopupGroup
        ''' for the surface to host.
        ''' </summary>
        Private Sub ShowCollapsedPopup()
            If Me.oPopupSurface Is Nothing Then
                Me.oPopupSurface = New PopupHostSurface(Me.oPopupGroup)
                Me.oPopupSurface.ResizeType = PopupResizeType.None
                Me.oPopupSurface.ShowBorder = False
            End If
            ' Added on every showing and removed again in OnPopupClosing.
            AddHandler Me.oPopupSurface.Closing, New PopupHostSurface.ClosingEventHandler(AddressOf OnPopupClosing)
            ' Shrunk to 10x10 before every showing, so nothing from the previous opening carries
            ' over.
            Me.oPopupSurface.Size = New Size(10, 10)
            Dim oSurfaceBounds As Rectangle = BoundsInSurface
            ' Anchors the popup under the group's bottom-left corner inside its margins. Bounds
            ' (100, 5, 60, 82) with zero margins give surface point (100, 87), which is then
            ' converted to screen coordinates.
            Me.oPopupSurface.Location = oSurface.PointToScreen(New Point(oSurfaceBounds.Left + MyBase.oMargin.Left, oSurfaceBounds.Bottom - MyBase.oMargin.Bottom))
            Me.oPopupSurface.ShowAnimated(PopupAnimationEffect.FadeIn, True, IntPtr.Zero)
            ' Repaints the group so that it is drawn with its popup open.
            Invalidate()
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonGroupForeground(e.Graphics, Me)
        End Sub

        ''' <summary>
        ''' The stacked children are laid out by the base. The dialog button keeps its size and sits
        ''' in the bottom right corner, on the caption strip left by the 18 px bottom padding: a
        ''' 16x16 button in a 110x82 group with no margin lands at (92, 65).
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            MyBase.InternalLayout(g)
            If oChildren.Contains(oDialogButton) Then
                oDialogButton.SetBoundsCore(oBounds.Width - oMargin.Right - oDialogButton.Width - 2, oBounds.Height - oMargin.Bottom - oDialogButton.Height - 1, oDialogButton.Width, oDialogButton.Height, BoundsSpecified.All)
            End If
        End Sub

        ''' <summary>
        ''' Returns an Object that callers convert with CInt. For Large, a group with more than one
        ''' child gives its stacked width minus iItemSpacing. A collapsed group has no children
        ''' left, so its full width is taken from the popup copy that now holds them. A group that
        ''' has never collapsed and has at most one child measures 20.
        ''' </summary>
        Friend Function GetMeasuredWidth(ByVal g As Graphics, ByVal eMode As RibbonGroupDisplayMode) As Object
            Select Case eMode
                Case RibbonGroupDisplayMode.Large
                    If oChildren.Count > 1 Then
                        Dim oPreferedSize = MyBase.GetPreferedSize(g)
                        Return oPreferedSize.Width - iItemSpacing
                    Else
                        If Me.oPopupGroup Is Nothing Then
                            Return 20
                        Else
                            Return Me.oPopupGroup.GetMeasuredWidth(g, RibbonGroupDisplayMode.Large)
                        End If
                    End If
                Case RibbonGroupDisplayMode.Collapsed
                    ' Adds 2 px where GetPreferedSize adds 4: a 50 px caption measures 52 here and
                    ' 54 there.
                    Dim iTextWidth = TextRenderer.MeasureText(Text, Font).Width + 2
                    Return Math.Max(iTextWidth, 40)
            End Select
            Return 20
        End Function

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonGroupBackground(e.Graphics, Me)
        End Sub

        Protected Overrides Sub OnStateChanged(ByVal oChange As AnimationEvent)
            ToolkitManager.GetInstance.Renderer.GroupBoxStateChanged(oChange, Me)
        End Sub

        ''' <summary>
        ''' The new state is stored before any animation is started, so the renderer sees the
        ''' current state. Only Hot to Normal, Normal to Hot, Pressed to Hot and any change into
        ''' Pressed animate; Pressed to Normal does not. Design mode skips animations, but
        ''' StateChanged is still raised.
        ''' </summary>
        Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
            Dim oOldState = MyBase.oState
            MyBase.oState = oNewState
            If Not DesignMode Then
                Select Case oNewState
                    Case WidgetState.Normal
                        If oOldState = WidgetState.Hot Then
                            OnStateChanged(AnimationEvent.FromHot)
                        End If
                        Exit Select
                    Case WidgetState.Hot
                        If oOldState = WidgetState.Normal Then
                            OnStateChanged(AnimationEvent.ToHot)
                        Else
                            If oOldState = WidgetState.Pressed Then
                                OnStateChanged(AnimationEvent.FromPressed)
                            End If
                        End If
                        Exit Select
                    Case WidgetState.Pressed
                        OnStateChanged(AnimationEvent.ToPressed)
                        Exit Select
                End Select
            End If
            RaiseStateChanged()
        End Sub

        Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultPadding() As Padding
            Get
                Return New Padding(2, 2, 2, 18)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A ribbon tab page that lays its RibbonGroup children out in one row and collapses groups
    ''' instead of scrolling.
    ''' </summary>
    <System.ComponentModel.Designer(GetType(RibbonGroupContainerDesigner))> _
    Public Class RibbonGroupContainer
        Inherits ScrollableStackLayoutContainer
        Implements ITabPage
        Protected oRelatedTabButton As TabButton

        Public Property RelatedTabButton() As TabButton Implements ITabPage.RelatedTabButton
            Get
                Return oRelatedTabButton
            End Get
            Set(ByVal value As TabButton)
                oRelatedTabButton = value
            End Set
        End Property

        ''' <summary>
        ''' The caption is copied to the linked tab button, if there is one, so that the tab shows
        ''' the page's text.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If oRelatedTabButton IsNot Nothing Then
                    oRelatedTabButton.Text = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The image is copied to the linked tab button in the same way as Text.
        ''' </summary>
        Public Overrides Property Image() As Bitmap
            Get
                Return MyBase.Image
            End Get
            Set(ByVal value As Bitmap)
                MyBase.Image = value
                If oRelatedTabButton IsNot Nothing Then
                    oRelatedTabButton.Image = value
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property DefaultPadding() As Padding
            Get
                Return New Padding(3, 3, 2, 5)
            End Get
        End Property

        ''' <summary>
        ''' Only works under a RibbonPageSwitcher; in the designer the page is also selected so that
        ''' its designer follows the switch.
        ''' </summary>
        Public Sub Activate() Implements ITabPage.Activate
            If ParentContainer IsNot Nothing Then
                Dim rpsiParentPageSwith = TryCast(ParentContainer, RibbonPageSwitcher)
                If rpsiParentPageSwith IsNot Nothing Then
                    rpsiParentPageSwith.ActivatePage(Me)
                    If DesignMode Then
                        Dim oPageDesigner As WidgetBaseDesigner = GetDesigner()
                        If oPageDesigner IsNot Nothing Then
                            oPageDesigner.SelectWidget()
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' False when the page has no parent or its parent is not a RibbonPageSwitcher.
        ''' </summary>
        Public ReadOnly Property IsActive() As Boolean Implements ITabPage.IsActive
            Get
                If ParentContainer IsNot Nothing Then
                    Dim rpsiParentPageSwith = TryCast(ParentContainer, RibbonPageSwitcher)
                    If rpsiParentPageSwith IsNot Nothing Then
                        Return rpsiParentPageSwith.ActivePage Is Me
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' The inherited scroll buttons are always hidden; overflow is handled by collapsing
        ''' groups.
        ''' </summary>
        Protected Overrides Sub UpdateScrollButtons()
            MyBase.oPreviousButton.Visible = False
            MyBase.oNextButton.Visible = False
        End Sub

        ''' <summary>
        ''' Parks both scroll buttons as 1x1 widgets at x = -4, outside the visible area.
        ''' </summary>
        Protected Overrides Sub LayoutFixedWidgets(ByVal g As Graphics)
            MyBase.oPreviousButton.SetBoundsCore(-4, 0, 1, 1, BoundsSpecified.All)
            MyBase.oNextButton.SetBoundsCore(-4, 0, 1, 1, BoundsSpecified.All)
        End Sub

        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            Dim iX As Integer
            ' Must match the 2 px that is added per group to iTotalCurrentWidth below, or the fit
            ' test and the placement would disagree.
            MyBase.iItemSpacing = 2
            CalculateBounds()
            Dim GroupTable = New Dictionary(Of RibbonGroup, Integer)
            Dim GroupModeTable = New Dictionary(Of RibbonGroup, RibbonGroupDisplayMode)
            Dim iTotalCurrentWidth = 0
            For Each _Widget As WidgetBase In MyBase.oChildren
                If IsFixedWidget(_Widget) = False Then
                    ' Every non-fixed child is cast to RibbonGroup, so any other widget type here
                    ' raises InvalidCastException.
                    Dim iFullGroupBoxWidth = CInt(DirectCast(_Widget, RibbonGroup).GetMeasuredWidth(g, RibbonGroupDisplayMode.Large))
                    GroupTable.Add(DirectCast(_Widget, RibbonGroup), iFullGroupBoxWidth)
                    GroupModeTable.Add(DirectCast(_Widget, RibbonGroup), RibbonGroupDisplayMode.Large)
                    iTotalCurrentWidth += iFullGroupBoxWidth + 2
                End If
            Next
            ' Total is the sum of (width + 2) plus 4. For groups of 150 and 120 px this gives 152
            ' + 122 + 4 = 278.
            iTotalCurrentWidth += 4
            ' In the designer groups are never collapsed and their DisplayMode is left unchanged;
            ' they are laid out at full width.
            If Not DesignMode Then
                Dim grCollapsedGroupBoxes As RibbonGroup()
                Dim iCollapsedGroupBoxesPrio As Integer()
                Dim iNewWidth As Integer
                Dim iTotalWidthWhenFull = iTotalCurrentWidth
                ReDim grCollapsedGroupBoxes(GroupTable.Count() - 1)
                ReDim iCollapsedGroupBoxesPrio(GroupTable.Count() - 1)
                GroupTable.Keys.CopyTo(grCollapsedGroupBoxes, 0)
                For I As Integer = 0 To grCollapsedGroupBoxes.Length - 1
                    iCollapsedGroupBoxesPrio(I) = grCollapsedGroupBoxes(I).ResizingPriority
                Next
                ' Sorts the groups by ascending priority and reverses both arrays, so the highest
                ' ResizingPriority collapses first. Groups with equal priority have no defined
                ' order, because Array.Sort is not stable.
                Array.Sort(iCollapsedGroupBoxesPrio, grCollapsedGroupBoxes)
                Array.Reverse(grCollapsedGroupBoxes)
                Array.Reverse(iCollapsedGroupBoxesPrio)
                ' Collapses one group at a time until the row fits. With a width of 250 and the
                ' 278 above, if B (120 px, higher priority) collapses to 40, the total becomes 278
                ' - 80 = 198 and the loop stops.
                If iTotalCurrentWidth > oScrollableAreaBounds.Width Then
                    For I As Integer = 0 To grCollapsedGroupBoxes.Length - 1
                        iNewWidth = CInt(grCollapsedGroupBoxes(I).GetMeasuredWidth(g, RibbonGroupDisplayMode.Collapsed))
                        GroupModeTable(grCollapsedGroupBoxes(I)) = RibbonGroupDisplayMode.Collapsed
                        iTotalCurrentWidth -= GroupTable(grCollapsedGroupBoxes(I)) - iNewWidth
                        GroupTable(grCollapsedGroupBoxes(I)) = iNewWidth
                        If iTotalCurrentWidth <= oScrollableAreaBounds.Width Then Exit For
                    Next
                End If
                ' Every group gets a mode on each layout, so a group that fits again is switched
                ' back to Large and gets its children back.
                For Each Item In GroupModeTable
                    Item.Key.DisplayMode = Item.Value
                Next
            End If
            iX = oBoundsWithoutPadding.Left
            ' The start position includes the horizontal scroll offset and iStartOffset.
            iX = oMargin.Left + oPadding.Left - iXOffset + iStartOffset
            For Each _Widget In GroupTable.Keys
                ' Each group takes the width chosen above and the full height inside the padding,
                ' and sits iItemSpacing after the previous one.
                _Widget.SetBoundsCore(iX, oMargin.Top + oPadding.Top, GroupTable(DirectCast(_Widget, RibbonGroup)), oBoundsWithoutPadding.Height, BoundsSpecified.All)
                iX += GroupTable(CType(_Widget, RibbonGroup)) + MyBase.iItemSpacing
            Next
            LayoutFixedWidgets(g)
            UpdateScrollButtons()
        End Sub

        Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Gallery sized for a ribbon group. Its items move into a popup gallery when the expand button
    ''' is used.
    ''' </summary>
    <System.ComponentModel.Designer(GetType(RibbonGroupGalleryDesigner)), System.Drawing.ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "ribbongroupgallery.png")> _
    Public Class RibbonGroupGallery
        Inherits Gallery
        Implements IScrollableContainer

        Protected oPopup As RibbonGalleryPopup
        Protected oPopupGallery As Gallery
        ''' <summary>
        ''' Items moved into the popup gallery, kept so the same widgets can be given back on
        ''' closing.
        ''' </summary>
        Protected oGalleryItems As List(Of WidgetBase) = New List(Of WidgetBase)
        ''' <summary>
        ''' Set on opening and cleared on closing, so a repeated Opening does not move the items
        ''' twice.
        ''' </summary>
        Private bItemsInPopup As Boolean = False
        Protected oSubItems As WidgetBase()

        Sub New()
            ' Starts the scroll bar in its collapsed ribbon style at value 0.
            MyBase.oVScroll.DisplayMode = RibbonScrollBarMode.Collapsed
            MyBase.oVScroll.Value = 0
            AddHandler MyBase.oVScroll.ExpandButtonClicked, AddressOf OnExpandButtonClicked
            AddHandler MyBase.oVScroll.ArrowClicked, New ScrollBarBase.ArrowClickedEventHandler(AddressOf OnScrollArrowClicked)
        End Sub

        Public Property Popup() As RibbonGalleryPopup
            Get
                Return oPopup
            End Get
            Set(ByVal value As RibbonGalleryPopup)
                ' Handlers on the previous popup are removed before the new popup is hooked, so
                ' only the current popup moves items.
                If oPopup IsNot value Then
                    If oPopup IsNot Nothing Then
                        RemoveHandler oPopup.Closing, AddressOf OnPopupClosing
                        RemoveHandler oPopup.Opening, AddressOf OnPopupOpening
                    End If
                    oPopup = value
                    If oPopup IsNot Nothing Then
                        oPopup.SetRelatedWidget(Me)
                        AddHandler oPopup.Closing, AddressOf OnPopupClosing
                        AddHandler oPopup.Opening, AddressOf OnPopupOpening
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mouse wheel input is ignored on purpose.
        ''' </summary>
        Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        End Sub

        ''' <summary>
        ''' Each arrow click animates the offset by one row (button height + 1) and moves the scroll
        ''' bar value by 57 in the opposite sign.
        ''' </summary>
        Private Sub OnScrollArrowClicked(ByVal bDown As Boolean)
            If bDown Then
                ToolkitManager.GetInstance.Renderer.AnimationManager.AddAnimation(New ScrollAnimation(Me, Me, AnimationEvent.ScrollDown, 5, iYOffset, iYOffset + (oButtonSize.Height + 1)))
                MyBase.oVScroll.Value -= 57
            Else
                ToolkitManager.GetInstance.Renderer.AnimationManager.AddAnimation(New ScrollAnimation(Me, Me, AnimationEvent.ScrollUp, 5, iYOffset, iYOffset - (oButtonSize.Height + 1)))
                MyBase.oVScroll.Value += 57
            End If
        End Sub

        Private Sub OnExpandButtonClicked()
            If Me.oPopup IsNot Nothing Then
                ' A new Gallery is created on each expand and placed first in the popup as its
                ' resizable part. OnPopupClosing removes it from the popup again.
                Me.oPopupGallery = New Gallery()
                oPopup.Children.Insert(oPopupGallery, 0)
                oPopup.ResizableWidget = oPopupGallery
                ' Opens at the gallery's top-left corner in screen coordinates, projected to the
                ' bottom.
                oPopup.ShowPopup(HostSurface.PointToScreen(New Point(Me.BoundsInSurface.Left, Me.BoundsInSurface.Top)), HostSurface.Handle, True, PopupProjection.Bottom)
            End If
        End Sub

        ''' <summary>
        ''' Moves every child except the scroll bar into the popup gallery. The children are
        ''' collected first and removed in one call, because the collection cannot change while it
        ''' is being enumerated.
        ''' </summary>
        Private Sub OnPopupOpening(ByVal sender As Object, ByVal e As System.EventArgs)
            If bItemsInPopup Then
                Return
            End If
            bItemsInPopup = True
            ' In the designer the flag is set but the items stay where they are.
            If DesignMode Then
                Return
            End If
            oGalleryItems.Clear()
            Dim _Widget As WidgetBase
            For Each _Widget In oChildren
                If TypeOf _Widget IsNot GalleryVScrollBar Then
                    oGalleryItems.Add(_Widget)
                End If
            Next
            oChildren.RemoveRange(oGalleryItems.ToArray)
            oPopupGallery.Children.AddRange(oGalleryItems.ToArray)
        End Sub

        ''' <summary>
        ''' Changing the value does not move any items; ScrollV is the only code here that shifts
        ''' them.
        ''' </summary>
        Protected Overrides Sub OnVscrollValueChanged()
        End Sub

        ''' <summary>
        ''' Gives the items back in the order they were collected and takes the temporary gallery
        ''' out of the popup.
        ''' </summary>
        Private Sub OnPopupClosing(ByVal sender As Object, ByVal e As EventArgs)
            If bItemsInPopup Then
                If Not Me.DesignMode Then
                    bItemsInPopup = False
                    oPopupGallery.Children.RemoveRange(Me.oGalleryItems.ToArray)
                    oChildren.AddRange(Me.oGalleryItems.ToArray)
                    oPopup.Children.Remove(Me.oPopupGallery)
                End If
            End If
        End Sub

        Friend Overrides Function GetKeyTipPosition() As KeyTipPosition
            Return KeyTipPosition.C
        End Function

        ''' <summary>
        ''' Places a 16 px high key label across the right edge, vertically centred. For Top 10 and
        ''' Height 60, y = 10 + 30 - 8 = 32.
        ''' </summary>
        Friend Overrides Function GetQuickAccessKeyBounds() As Rectangle
            Dim iTextWidth = TextRenderer.MeasureText(MyBase.QuickAccessKey, Font).Width + 2
            With BoundsInSurface
                Return New Rectangle(.Right - 8, .Top + (.Height / 2) - 8, iTextWidth, 16)
            End With
        End Function

        ''' <summary>
        ''' Lays items out in rows of equal-sized buttons. With a start x of 3, a button width of 50
        ''' and a right edge of 180, the items sit at 3, 53 and 103, and the fourth wraps because
        ''' 153 + 50 &gt; 180.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            Dim iX, iY As Integer
            Dim iRight As Integer
            CalculateBounds()
            iX = oPadding.Left + oMargin.Left
            iY = oPadding.Top + oMargin.Top
            iRight = 0
            For Each _Widget As WidgetBase In MyBase.oChildren
                If IsFixedWidget(_Widget) = False Then
                    ' Menu headings take no space in the ribbon view and are hidden.
                    If TypeOf _Widget Is MenuHeading Then
                        _Widget.Size = Size.Empty
                        _Widget.Visible = False
                    Else
                        If iX + MyBase.oButtonSize.Width > MyBase.oBoundsWithoutPadding.Right Then
                            iX = oPadding.Left + oMargin.Left
                            iY += MyBase.oButtonSize.Height + 1
                        End If
                        _Widget.SetBoundsCore(iX, iY, MyBase.oButtonSize.Width, MyBase.oButtonSize.Height, BoundsSpecified.All)
                        ' Records the bottom of the last placed item; SetVScroll uses it as the
                        ' content height.
                        iRight = _Widget.Bounds.Bottom
                        iX += MyBase.oButtonSize.Width
                    End If
                End If
            Next
            SetVScroll(iRight)
            ' The scroll bar sits against the right edge, uses the system scroll bar width and
            ' spans the full height.
            MyBase.oVScroll.SetBoundsCore(MyBase.oBounds.Width - SystemInformation.VerticalScrollBarWidth - 1, oMargin.Top, SystemInformation.VerticalScrollBarWidth, oBounds.Height, BoundsSpecified.All)
        End Sub

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonGroupGalleryBackground(e.Graphics, Me)
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            e.Graphics.DrawLine(e.Renderer.GetBorderPen, MyBase.oBounds.Left + MyBase.oVScroll.Left + 1, MyBase.oBoundsWithoutMargins.Top, MyBase.oBounds.Left + MyBase.oVScroll.Left + 1, MyBase.oBoundsWithoutMargins.Bottom - 1)
            ' The horizontal lines at 21 and 42 px below the top run from the scroll bar column to
            ' the right edge.
            e.Graphics.DrawLine(e.Renderer.GetBorderPen, MyBase.oBounds.Left + MyBase.oVScroll.Left + 1, MyBase.oBoundsWithoutMargins.Top + 21, MyBase.oBoundsWithoutMargins.Right - 1, MyBase.oBoundsWithoutMargins.Top + 21)
            e.Graphics.DrawLine(e.Renderer.GetBorderPen, MyBase.oBounds.Left + MyBase.oVScroll.Left + 1, MyBase.oBoundsWithoutMargins.Top + 42, MyBase.oBoundsWithoutMargins.Right - 1, MyBase.oBoundsWithoutMargins.Top + 42)
            e.Graphics.DrawPolygon(e.Renderer.GetBorderPen, Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(MyBase.oBoundsWithoutMargins))
        End Sub

        ''' <summary>
        ''' The default size is 2 px shorter than the 230x62 that GetPreferedSize reports.
        ''' </summary>
        Public Overrides ReadOnly Property DefaultSize() As Size
            Get
                Return New Size(230, 60)
            End Get
        End Property

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Return New Size(230, 62)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Horizontal scrolling is ignored; only ScrollV moves content.
        ''' </summary>
        Public Sub ScrollH(ByVal iVal As Integer) Implements IScrollableContainer.ScrollH
        End Sub

        ''' <summary>
        ''' Moves the offset and every non-fixed child by iVal, so the scroll bar stays in place
        ''' while the items move.
        ''' </summary>
        Public Sub ScrollV(ByVal iVal As Integer) Implements IScrollableContainer.ScrollV
            MyBase.iYOffset += iVal
            Dim _Widget As WidgetBase
            For Each _Widget In MyBase.oChildren
                If IsFixedWidget(_Widget) = False Then
                    _Widget.SetBoundsCore(_Widget.Bounds.Left, _Widget.Bounds.Top + iVal, _Widget.Bounds.Width, _Widget.Bounds.Height, BoundsSpecified.All)
                End If
            Next
            Invalidate()
        End Sub

    End Class

    ''' <summary>
    ''' Holds RibbonGroupContainer pages and shows only the active one; painting, hit testing and
    ''' mouse input go to that page alone.
    ''' </summary>
    <System.ComponentModel.Designer(GetType(TabPageDesigner))> _
    Public Class RibbonPageSwitcher
        Inherits ContainerBase
        Protected oActivePage As RibbonGroupContainer = Nothing
        Protected bUseAnimations As Boolean = False
        ''' <summary>
        ''' Raised before ActivePage changes, so handlers still see the old page there too.
        ''' </summary>
        Public Event ActivePageChanged(ByVal oOldPage As ITabPage, ByVal oNewPage As ITabPage)
        Private bSwitching As Boolean = False
        Private bIsForPopup As Boolean = False

        Friend Function IsSwitching() As Boolean
            Return bSwitching
        End Function

        ''' <summary>
        ''' Marks the switcher that shows a minimized ribbon's page in a popup.
        ''' </summary>
        Friend Sub SetIsForPopup(ByVal value As Boolean)
            bIsForPopup = value
        End Sub

        Public ReadOnly Property ActivePage() As RibbonGroupContainer
            Get
                Return oActivePage
            End Get
        End Property

        ''' <summary>
        ''' Every page gets the full area inside the margins. The first child becomes active by
        ''' default, and a first child that is not a RibbonGroupContainer makes the cast fail.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            CalculateBounds()
            For Each _Widget As WidgetBase In oChildren
                _Widget.Size = BoundsWithoutMargin.Size
                _Widget.Location = New Point(oMargin.Left, oMargin.Top)
            Next

            If oChildren.Count > 0 And oActivePage Is Nothing Then
                oActivePage = CType(oChildren(0), RibbonGroupContainer)
            End If
            Invalidate()
        End Sub

        Public Sub ActivatePage(ByVal oPage As RibbonGroupContainer)
            If oActivePage IsNot oPage Then
                ' Outside the designer, when bUseAnimations is set, the request returns without
                ' switching.
                If (Not DesignMode) And bUseAnimations Then
                    Return
                End If
                RaiseEvent ActivePageChanged(oActivePage, oPage)
                oActivePage = oPage
                Me.Layout()
            End If
        End Sub

        ''' <summary>
        ''' Indexes at or beyond Count are ignored.
        ''' </summary>
        Public Sub ActivatePage(ByVal iPageIndex As Integer)
            If oChildren.Count > iPageIndex Then
                ActivatePage(CType(oChildren.Item(iPageIndex), RibbonGroupContainer))
            End If
        End Sub

        ''' <summary>
        ''' Returns the active page whatever the coordinates are.
        ''' </summary>
        Protected Friend Overrides Function GetImmediateWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
            If oActivePage IsNot Nothing Then
                Return oActivePage
            Else
                Return Nothing
            End If
        End Function

        Protected Friend Overrides Function GetWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
            If oActivePage IsNot Nothing Then
                ' Converts the point into the page's coordinates by removing the switcher's
                ' offset.
                iX -= oBounds.X
                iY -= oBounds.Y
                Return oActivePage.GetWidgetAtTranslated(iX, iY)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' The point is tested against the switcher in surface coordinates and passed on unchanged.
        ''' With no active page, the switcher itself is the hit.
        ''' </summary>
        Protected Friend Overrides Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
            If BoundsInSurface.Contains(iX, iY) Then
                If oActivePage IsNot Nothing Then
                    Return oActivePage.GetWidgetAtInclude(iX, iY)
                Else
                    Return Me
                End If
            Else
                Return Nothing
            End If
        End Function

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonPageSwitcherBackground(e.Graphics, Me)
        End Sub

        Protected Friend Overrides Sub OnPaint(ByVal e As PaintWidgetArgs)
            ' While layout is suspended nothing is painted, not even the background.
            If Me.bLayoutSuspended Then
                Return
            End If
            Dim g = e.Graphics.ClipBounds
            ' Painting is clipped to the switcher; the previous clip is restored at the end.
            e.Graphics.SetClip(Bounds, Drawing2D.CombineMode.Intersect)
            Dim m = e.Graphics.Transform
            ' A pending layout runs before drawing, so the page is painted at its current bounds.
            If MyBase.bLayoutNeeded Then
                MyBase.bLayoutNeeded = False
                InternalLayout(e.Graphics)
            End If
            Me.OnDrawBackground(e)
            ' Pages other than the active one are never painted. A hidden active page is still
            ' drawn in the designer.
            If (oActivePage IsNot Nothing) AndAlso (DesignMode Or oActivePage.Visible) Then
                m = e.Graphics.Transform
                ' The page paints in its own coordinates, and the transform is restored
                ' afterwards.
                e.Graphics.TranslateTransform(MyBase.oBounds.X, MyBase.oBounds.Y)
                oActivePage.OnPaint(e)
                e.Graphics.Transform = m
            End If
            Me.OnDrawForeground(e)
            Me.DrawDesignerAdornments(e.Graphics)
            e.Graphics.SetClip(g, System.Drawing.Drawing2D.CombineMode.Replace)
        End Sub

        Protected Friend Overrides Sub OnMouseCaptureChanged(ByVal bCapture As Boolean)
            If oActivePage IsNot Nothing Then
                oActivePage.OnMouseCaptureChanged(bCapture)
            End If
        End Sub

        ''' <summary>
        ''' Mouse coordinates are shifted into page space before they are forwarded, matching
        ''' GetWidgetAtTranslated.
        ''' </summary>
        Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If Not (oActivePage Is Nothing) Then
                oActivePage.OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X - MyBase.oBounds.X, e.Y - MyBase.oBounds.Y, e.Delta))
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseLeave()
            If Not (oActivePage Is Nothing) Then
                oActivePage.OnMouseLeave()
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
            If Not (oActivePage Is Nothing) Then
                oActivePage.OnMouseWheel(New MouseEventArgs(e.Button, e.Clicks, e.X - MyBase.oBounds.X, e.Y - MyBase.oBounds.Y, e.Delta))
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If oActivePage IsNot Nothing Then
                oActivePage.OnMouseMove(New MouseEventArgs(e.Button, e.Clicks, e.X - MyBase.oBounds.X, e.Y - MyBase.oBounds.Y, e.Delta))
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If Not (oActivePage Is Nothing) Then
                oActivePage.OnMouseUp(New MouseEventArgs(e.Button, e.Clicks, e.X - MyBase.oBounds.X, e.Y - MyBase.oBounds.Y, e.Delta))
            End If
        End Sub

    End Class
End Namespace
