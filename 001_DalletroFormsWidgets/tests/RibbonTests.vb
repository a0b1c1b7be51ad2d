Imports Dalletro.Forms.Widgets.Widgets.Ribbon

''' <summary>
''' The ribbon, its menus, gallery and status bar, joined as FormRibbon joins them. The widgets are
''' built without a surface (a nested widget on a live surface needs a hidden string) and driven
''' through their own mouse methods, in their container's coordinates.
''' </summary>
Public Class RibbonTests
    ''' <summary>The font the designer gives every widget of FormRibbon.</summary>
    Private ReadOnly oFont As New Font("Microsoft Sans Serif", 8.25F)

    ''' <summary>
    ''' A 731x140 ribbon like FormRibbon's: pages Home (two groups) and Tab2, application button
    ''' with its menu, a two-button toolbar with its options button, tab bar and help button.
    ''' </summary>
    Private Function NewRibbon() As Ribbon
        ' Each part is both a child of the ribbon and assigned to its role property. Layout places
        ' the parts by role, as the bounds asserted in RibbonLaysOutItsParts show.
        Dim oRibbon As New Ribbon() With {.Font = oFont}
        Dim oSwitcher As New RibbonPageSwitcher()
        Dim oHome As New RibbonGroupContainer() With {.Text = "Home"}
        ' The Home groups get priorities 0 and 1. When the page narrows, the higher number
        ' collapses first.
        oHome.Children.AddRange(New WidgetBase() {NewGroup("Clipboard", 0, "Paste", "Cut"), NewGroup("Font", 1, "Bold", "Italic")})
        oSwitcher.Children.AddRange(New WidgetBase() {oHome, New RibbonGroupContainer() With {.Text = "Tab2"}})
        Dim oAppButton As New ApplicationButton() With {.ApplicationMenu = New ApplicationMenu()}
        Dim oQat As New QAT()
        oQat.Children.AddRange(New WidgetBase() {New ToolBarButton(), New ToolBarButton()})
        Dim oOptions As New QATOptionsButton()
        Dim oTabBar As New RibbonTabBar()
        Dim oHelp As New ToolBarButton()
        oRibbon.Children.AddRange(New WidgetBase() {oSwitcher, oAppButton, oQat, oOptions, oTabBar, oHelp})
        oRibbon.AppButton = oAppButton
        oRibbon.HelpButton = oHelp
        oRibbon.PageSwitcher = oSwitcher
        oRibbon.Qat = oQat
        oRibbon.QatOptionButton = oOptions
        oRibbon.TabBar = oTabBar
        ' The 731x140 size is the base for every height assertion: 140 regular, 52 minimized, and
        ' 165 with the toolbar below.
        oRibbon.SetBoundsCore(0, 0, 731, 140, Windows.Forms.BoundsSpecified.All)
        LayOut(oRibbon)
        ' The tab bar is laid out on its own after the ribbon, so that its tab buttons have bounds
        ' the Tab helper can read.
        LayOut(oTabBar)
        Return oRibbon
    End Function

    ''' <summary>
    ''' Builds a group of ImageBeforeText ribbon buttons. The priority decides the collapse order
    ''' when the page is too narrow, highest number first.
    ''' </summary>
    Private Function NewGroup(ByVal sText As String, ByVal iPriority As Integer, ByVal ParamArray sButtons As String()) As RibbonGroup
        Dim oGroup As New RibbonGroup() With {.Text = sText, .ResizingPriority = iPriority}
        For Each sButton As String In sButtons
            oGroup.Children.Add(New RibbonButton() With {.Text = sButton, .TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText})
        Next
        Return oGroup
    End Function

    ''' <summary>A Home page of the given width with groups of priorities 0, 1 and 2.</summary>
    Private Function NewPage(ByVal iWidth As Integer) As RibbonGroupContainer
        Dim oPage As New RibbonGroupContainer() With {.Font = oFont}
        oPage.Children.AddRange(New WidgetBase() {NewGroup("Clipboard", 0, "Paste", "Cut"), NewGroup("Font", 1, "Bold", "Italic"), NewGroup("Editing", 2, "Find", "Replace")})
        ' The 90 px height matches the page switcher's height inside the ribbon, so the groups
        ' measure as they do on a full ribbon.
        oPage.SetBoundsCore(0, 0, iWidth, 90, Windows.Forms.BoundsSpecified.All)
        LayOut(oPage)
        Return oPage
    End Function

    Private Function Center(ByVal oWidget As WidgetBase) As Point
        ' Integer division keeps the centre on whole pixels. For example, the 20 px help button at
        ' Left 707 gives x 717.
        Return New Point(oWidget.Left + oWidget.Width \ 2, oWidget.Top + oWidget.Height \ 2)
    End Function

    ''' <summary>A left click at a point of the container's coordinates, as the surface sends it.</summary>
    Private Sub Click(ByVal oContainer As WidgetBase, ByVal oAt As Point)
        ' Down and then up at the same point, with no move in between, is what the container
        ' treats as a click.
        oContainer.OnMouseDown(MouseAt(oAt.X, oAt.Y))
        oContainer.OnMouseUp(MouseAt(oAt.X, oAt.Y))
    End Sub

    Private Function Tab(ByVal oRibbon As Ribbon, ByVal i As Integer) As Point
        Dim oTab As WidgetBase = oRibbon.TabBar.GetTabButtons()(i)
        ' Tab buttons are placed in the tab bar's coordinates. The tab bar's own offset (Left 50,
        ' Top 25) is added to turn them into ribbon coordinates.
        Return New Point(oRibbon.TabBar.Left + oTab.Left + oTab.Width \ 2, oRibbon.TabBar.Top + oTab.Top + oTab.Height \ 2)
    End Function

    <Fact>
    Public Sub DalletroRibbonDocksTopAndFollowsHeight()
        AnswerPromptsNo()
        Dim oRibbon As Ribbon = NewRibbon()
        ' The surface docks itself at the top and follows the ribbon's height while the ribbon is
        ' its MainContainer.
        Using oSurface As New DalletroRibbon()
            oSurface.Size = New Size(731, 140)
            oSurface.MainContainer = oRibbon
            Assert.Equal(Windows.Forms.DockStyle.Top, oSurface.Dock)
            Assert.Equal(New Rectangle(0, 0, 731, 140), oRibbon.Bounds)
            oRibbon.QatPosition = QatPosition.Below
            ' 165 = 140 + 25, the row the toolbar takes below the page area.
            Assert.Equal(165, oSurface.Height)
            ' Taken off the surface, the ribbon no longer sizes it.
            oSurface.MainContainer = Nothing
            ' After detaching, the ribbon's height change no longer reaches the surface, which
            ' keeps its last height.
            oRibbon.QatPosition = QatPosition.TitleBar
            Assert.Equal(165, oSurface.Height)
        End Using
    End Sub

    <Fact>
    Public Sub RibbonLaysOutItsParts()
        Dim oRibbon As Ribbon = NewRibbon()
        ' Worked layout: the application button is 43 px square at (2,2), and the toolbar starts
        ' at its right edge, 45. The tab bar runs from 50 to 706, with the 20 px help button just
        ' after at 707. The page area fills from 2 to 729 across and from 48 to 138 down.
        Assert.Equal(New Rectangle(2, 2, 43, 43), oRibbon.AppButton.Bounds)
        Assert.Equal(New Point(45, 1), oRibbon.Qat.Location)
        Assert.Equal(22, oRibbon.Qat.Height)
        Assert.True(oRibbon.Qat.Width > 0)
        Assert.Equal(New Rectangle(oRibbon.Qat.Bounds.Right, 2, 11, 20), oRibbon.QatOptionButton.Bounds)
        Assert.Equal(New Rectangle(50, 25, 656, 23), oRibbon.TabBar.Bounds)
        Assert.Equal(New Rectangle(707, 27, 20, 20), oRibbon.HelpButton.Bounds)
        Assert.Equal(New Rectangle(2, 48, 727, 90), oRibbon.PageSwitcher.Bounds)
        ' The caption is drawn between the toolbar's options button and the right edge.
        Assert.Equal(New Rectangle(oRibbon.QatOptionButton.Bounds.Right, 0, 731 - oRibbon.QatOptionButton.Bounds.Right, 25), oRibbon.GetCachedBounds())
        ' IsPointOnChrome is true over the application button at (10,10). It is false at (400,10),
        ' which lies inside the caption rectangle.
        Assert.True(oRibbon.IsPointOnChrome(New Point(10, 10)))
        Assert.False(oRibbon.IsPointOnChrome(New Point(400, 10)))
    End Sub

    <Fact>
    Public Sub TabClickActivatesPageAndTabsFollowPages()
        Dim oRibbon As Ribbon = NewRibbon()
        Dim oTab2 As RibbonGroupContainer = CType(oRibbon.PageSwitcher.Children(1), RibbonGroupContainer)
        ' A click on the second tab's centre activates its page in the switcher and marks that
        ' page active.
        Click(oRibbon, Tab(oRibbon, 1))
        Assert.Same(oTab2, oRibbon.PageSwitcher.ActivePage)
        Assert.True(oTab2.IsActive)
        ' The tab bar follows the switcher's children: adding a page adds a tab that carries the
        ' page's Text.
        oRibbon.PageSwitcher.Children.Add(New RibbonGroupContainer() With {.Text = "View"})
        Assert.Equal(3, oRibbon.TabBar.GetTabButtons().Length)
        Assert.Equal("View", oRibbon.TabBar.GetTabButtons()(2).Text)
    End Sub

    <Fact>
    Public Sub DoubleClickOnTabMinimizesAndRestores()
        Dim oRibbon As Ribbon = NewRibbon()
        ' A double click on a tab toggles the display mode. Minimized hides the page switcher and
        ' shrinks the ribbon to 52 px, just past the tab bar's bottom at 48.
        oRibbon.OnMouseDoubleClick(MouseAt(Tab(oRibbon, 0).X, Tab(oRibbon, 0).Y))
        Assert.Equal(RibbonDisplayMode.Minimized, oRibbon.GetDisplayMode())
        Assert.Equal(52, oRibbon.Height)
        Assert.False(oRibbon.PageSwitcher.Visible)
        ' A second double click on the same tab restores Regular mode, the 140 px height and the
        ' visible pages.
        oRibbon.OnMouseDoubleClick(MouseAt(Tab(oRibbon, 0).X, Tab(oRibbon, 0).Y))
        Assert.Equal(RibbonDisplayMode.Regular, oRibbon.GetDisplayMode())
        Assert.Equal(140, oRibbon.Height)
        Assert.True(oRibbon.PageSwitcher.Visible)
    End Sub

    <Fact>
    Public Sub MinimizedTabClickMovesPagesIntoPopup()
        AnswerPromptsNo()
        Dim oRibbon As Ribbon = NewRibbon()
        Dim oHome As WidgetBase = oRibbon.PageSwitcher.Children(0)
        ' In minimized mode, a tab click moves every page out of the ribbon's switcher into a
        ' separate popup switcher and activates the clicked page there. This happens before the
        ' exception stops the click.
        oRibbon.SetDisplayMode(RibbonDisplayMode.Minimized)
        ' Placing the popup needs the ribbon's surface; on a live surface the pressed tab's
        ' repaint already needs a hidden string, so the click stops at the missing surface.
        Assert.Throws(Of NullReferenceException)(Sub() Click(oRibbon, Tab(oRibbon, 1)))
        ' The ribbon's own switcher is left empty. The tab bar still shows both tabs, and the
        ' ribbon stays at 52 px.
        Assert.Equal(0, oRibbon.PageSwitcher.Children.Count)
        Dim oPopupSwitcher As RibbonPageSwitcher = CType(oHome.ParentContainer, RibbonPageSwitcher)
        Assert.NotSame(oRibbon.PageSwitcher, oPopupSwitcher)
        Assert.Equal("Tab2", oPopupSwitcher.ActivePage.Text)
        Assert.Equal(2, oRibbon.TabBar.GetTabButtons().Length)
        Assert.Equal(52, oRibbon.Height)
    End Sub

    <Fact>
    Public Sub NarrowPageCollapsesGroupsAndRestores()
        Dim oPage As RibbonGroupContainer = NewPage(700)
        ' The groups are read in page order: Clipboard (0), Font (1), Editing (2).
        Dim oGroups As RibbonGroup() = oPage.Children.Cast(Of WidgetBase).OfType(Of RibbonGroup).ToArray()
        Assert.All(oGroups, Sub(g) Assert.Equal(RibbonGroupDisplayMode.Large, g.DisplayMode))
        ' Room for "Clipboard" in full and two collapsed groups, at most 60 px each.
        oPage.Width = oGroups(0).Width + 110
        LayOut(oPage)
        ' Priority 2 ("Editing") goes first, then priority 1 ("Font"); "Clipboard" (0) stays.
        Assert.Equal(RibbonGroupDisplayMode.Collapsed, oGroups(2).DisplayMode)
        Assert.Equal(RibbonGroupDisplayMode.Collapsed, oGroups(1).DisplayMode)
        Assert.Equal(RibbonGroupDisplayMode.Large, oGroups(0).DisplayMode)
        ' Collapsed groups are packed with 2 px between them.
        Assert.Equal(oGroups(1).Bounds.Right + 2, oGroups(2).Left)
        ' Widening back to 700 restores every group to Large. Editing again holds its two buttons,
        ' which a collapsed group hands to its popup copy.
        oPage.Width = 700
        LayOut(oPage)
        Assert.All(oGroups, Sub(g) Assert.Equal(RibbonGroupDisplayMode.Large, g.DisplayMode))
        Assert.Equal(2, oGroups(2).Children.Count)
    End Sub

    <Fact>
    Public Sub CollapsedGroupHandsItsChildrenToAPopupCopy()
        AnswerPromptsNo()
        Dim oPage As RibbonGroupContainer = NewPage(700)
        Dim oGroup As RibbonGroup = oPage.Children.Cast(Of WidgetBase).OfType(Of RibbonGroup).ElementAt(1)
        Dim oButton As WidgetBase = oGroup.Children(0)
        ' Collapsing moves the group's children into a separate popup copy of the group, so the
        ' original keeps none.
        oGroup.DisplayMode = RibbonGroupDisplayMode.Collapsed
        Assert.Equal(0, oGroup.Children.Count)
        Dim oCopy As RibbonGroup = CType(oButton.ParentContainer, RibbonGroup)
        Assert.NotSame(oGroup, oCopy)
        ' The copy is flagged as a popup copy, keeps the group's text, and measures 83 px tall
        ' with both buttons.
        Assert.True(oCopy.GetPopupCopyFlag())
        Assert.Equal("Font", oCopy.Text)
        Assert.Equal(83, oCopy.GetPreferedSize(Nothing).Height)
        ' Opening the copy below the group needs the group's surface bounds: a hidden string.
        Assert.Throws(Of MissingMemberException)(Sub() oPage.OnMouseDown(MouseAt(oGroup.Left + 5, oGroup.Top + 5)))
        ' Back in Large mode, the same button instances return to the original group.
        oGroup.DisplayMode = RibbonGroupDisplayMode.Large
        Assert.Same(oGroup, oButton.ParentContainer)
        Assert.Equal(2, oGroup.Children.Count)
    End Sub

    <Fact>
    Public Sub DialogLauncherSitsInCaptionAndClicks()
        Dim oGroup As RibbonGroup = NewGroup("Clipboard", 0, "Paste")
        oGroup.Font = oFont
        Dim oLauncher As New ShowDialogButton() With {.Size = New Size(16, 16)}
        ' The launcher is inserted at index 0 and also named as StartDialogButton. Layout then
        ' gives it the fixed corner position checked below.
        oGroup.Children.Insert(oLauncher, 0)
        oGroup.StartDialogButton = oLauncher
        oGroup.SetBoundsCore(0, 0, 110, 82, Windows.Forms.BoundsSpecified.All)
        LayOut(oGroup)
        ' Worked position: in the 110x82 group, the launcher's corner is (92, 65) less the right
        ' and bottom margins. It ends 2 px before 110 less the right margin and 1 px above 82 less
        ' the bottom margin.
        Assert.Equal(New Rectangle(92 - oGroup.Margin.Right, 65 - oGroup.Margin.Bottom, 16, 16), oLauncher.Bounds)
        Dim bClicked As Boolean
        AddHandler oLauncher.Click, Sub(s, e) bClicked = True
        ' The click goes to the group at the launcher's centre, in group coordinates, and reaches
        ' the launcher's Click event.
        Click(oGroup, Center(oLauncher))
        Assert.True(bClicked)
    End Sub
    <Fact>
    Public Sub DropDownRibbonButtonsDrawTheirArrow()
        For Each eRelation As Windows.Forms.TextImageRelation In {Windows.Forms.TextImageRelation.ImageAboveText, Windows.Forms.TextImageRelation.ImageBeforeText}
            ' For each text-image relation, the pixel where the arrow goes must differ between a
            ' plain button and one with a DropDown.
            Dim oPlain As Color = ArrowPixel(eRelation, False), oSplit As Color = ArrowPixel(eRelation, True)
            Assert.NotEqual(oPlain.ToArgb(), oSplit.ToArgb())
        Next
    End Sub

    ''' <summary>
    ''' Paints a multiline "Paste" button on a bitmap and reads the pixel inside where its arrow
    ''' goes: centred on the bottom line of a large button, 8 px from the right of a small one.
    ''' </summary>
    Private Function ArrowPixel(ByVal eRelation As Windows.Forms.TextImageRelation, ByVal bDropDown As Boolean) As Color
        ' The two-line text and the Independant split style are the same for both calls. Only the
        ' DropDown set next differs, so any pixel difference comes from the arrow.
        Dim oButton As New RibbonButton() With {.Font = oFont, .Text = "Paste" & vbCrLf, .TextImageRelation = eRelation, .SplitButtonStyle = SplitButtonStyle.Independant}
        If bDropDown Then oButton.DropDown = New Popup()
        oButton.SetBoundsCore(0, 0, 38, 62, Windows.Forms.BoundsSpecified.All)
        Dim oInner As Rectangle = oButton.BoundsWithoutPadding
        ' For a large button the point is centred on the inner rectangle, 6 px above its bottom.
        ' For a small button it is 6 px inside the right of the bounds without margin, at
        ' mid-height of the inner rectangle.
        Dim oAt As Point = If(eRelation = Windows.Forms.TextImageRelation.ImageAboveText, New Point(oInner.Left + oInner.Width \ 2, oInner.Bottom - 6), New Point(oButton.BoundsWithoutMargin.Right - 6, oInner.Top + oInner.Height \ 2))
        Using oBitmap As Bitmap = PaintOn(oButton, 38, 62, KnownColor.White)
            Return oBitmap.GetPixel(oAt.X, oAt.Y)
        End Using
    End Function

    <Fact>
    Public Sub ButtonGroupTakesItsButtonsWidth()
        Dim oGroup As New ButtonGroup() With {.Font = oFont}
        oGroup.Children.AddRange(New WidgetBase() {New ToolBarButton(), New ToolBarButton(), New ToolBarButton()})
        ' ButtonGroup sizes itself from its children during layout, since no bounds are set before
        ' it.
        LayOut(oGroup)
        Dim oButtons As WidgetBase() = oGroup.Children.ToArray()
        Assert.Equal(oGroup.GetPreferedSize(Nothing), oGroup.Size)
        ' 20x20 buttons side by side inside the 1 px padding, as buttonGroup2 of the demo.
        Assert.Equal(New Size(62, 22), oGroup.Size)
        ' The third button starts at 1 + 2 * 20 = 41, so the buttons touch with no gap.
        Assert.Equal(New Rectangle(41, 1, 20, 20), oButtons(2).Bounds)
        Assert.True(oButtons(1).Left >= oButtons(0).Bounds.Right AndAlso oButtons(2).Left >= oButtons(1).Bounds.Right)
    End Sub

    <Fact>
    Public Sub RibbonStackLayoutStacksRows()
        ' Vertical stacking places the rows top to bottom, each taking the full 66 px width. The
        ' preferred height ends at the last row's bottom.
        Dim oStack As New RibbonStackLayout() With {.Font = oFont, .LayoutType = StackLayoutType.Vertical}
        oStack.Children.AddRange(New WidgetBase() {New ToolBarButton(), New ToolBarButton(), New ToolBarButton()})
        oStack.SetBoundsCore(0, 0, 66, 61, Windows.Forms.BoundsSpecified.All)
        LayOut(oStack)
        Dim oRows As WidgetBase() = oStack.Children.ToArray()
        Assert.Equal(oRows(0).Bounds.Bottom, oRows(1).Top)
        Assert.Equal(oRows(1).Bounds.Bottom, oRows(2).Top)
        Assert.Equal(66, oRows(0).Width)
        Assert.Equal(oRows(2).Bounds.Bottom, oStack.GetPreferedSize(Nothing).Height)
    End Sub

    <Fact>
    Public Sub GalleryGridScrollsWithWheel()
        Dim oGallery As New Gallery()
        For i As Integer = 1 To 9
            oGallery.Children.Add(New GalleryButton())
        Next
        ' At 236 px wide with 70 px buttons, three fit in a row, so nine buttons make three rows.
        oGallery.SetBoundsCore(0, 0, 236, 60, Windows.Forms.BoundsSpecified.All)
        LayOut(oGallery)
        Dim oButtons As WidgetBase() = oGallery.Children.Cast(Of WidgetBase).OfType(Of GalleryButton).ToArray()
        Assert.Equal(New Size(70, 58), oGallery.ButtonSize)
        Dim oAt As New Point(oGallery.Padding.Left + oGallery.Margin.Left, oGallery.Padding.Top + oGallery.Margin.Top)
        Assert.Equal(New Rectangle(oAt.X, oAt.Y, 70, 58), oButtons(0).Bounds)
        Assert.Equal(New Rectangle(oAt.X + 140, oAt.Y, 70, 58), oButtons(2).Bounds)
        ' Columns step 70 px with no gap, while rows step 59 px, one more than the 58 px button
        ' height.
        Assert.Equal(New Rectangle(oAt.X, oAt.Y + 59, 70, 58), oButtons(3).Bounds)
        Dim oBar As WidgetBase = oGallery.Children.Cast(Of WidgetBase).OfType(Of GalleryVScrollBar).Single()
        Assert.Equal(New Rectangle(236 - Windows.Forms.SystemInformation.VerticalScrollBarWidth, 0, Windows.Forms.SystemInformation.VerticalScrollBarWidth, 59), oBar.Bounds)
        ' A wheel delta of -120 is one notch down and moves the content up by 40 px. The following
        ' +120 brings it back.
        oGallery.OnMouseWheel(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 10, 10, -120))
        Assert.Equal(oAt.Y - 40, oButtons(0).Top)
        oGallery.OnMouseWheel(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 10, 10, 120))
        Assert.Equal(oAt.Y, oButtons(0).Top)
        ' The wheel goes on until the last row, at 120 to 178, fills the bottom of the 60 px view.
        For i As Integer = 1 To 4
            oGallery.OnMouseWheel(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 10, 10, -120))
        Next
        ' Four notches would move 160 px, but the offset stops at 178 - 60 = 118, so the last
        ' row's bottom meets the bottom of the view.
        Assert.Equal(60, oButtons(8).Bounds.Bottom)
        ' Rows wrap at the gallery's own right edge wherever it stands.
        oGallery.SetBoundsCore(150, 0, 236, 60, Windows.Forms.BoundsSpecified.All)
        LayOut(oGallery)
        Assert.Equal(oAt.X, oButtons(3).Left)
        ' A gallery taller than its content does not scroll either way.
        oGallery.SetBoundsCore(0, 0, 236, 400, Windows.Forms.BoundsSpecified.All)
        LayOut(oGallery)
        Dim iScrolls As Integer = 0
        ' ValueChanged counts scrollbar moves. With all content inside the 400 px height, neither
        ' wheel direction changes the value.
        AddHandler DirectCast(oBar, GalleryVScrollBar).ValueChanged, Sub() iScrolls += 1
        oGallery.OnMouseWheel(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 10, 10, 120))
        oGallery.OnMouseWheel(New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 10, 10, -120))
        Assert.Equal(0, iScrolls)
    End Sub

    <Fact>
    Public Sub GroupGalleryExpandButtonOpensPopupGallery()
        AnswerPromptsNo()
        ' The group gallery holds a popup that receives a fresh Gallery when the expand button is
        ' pressed.
        Dim oGallery As New RibbonGroupGallery() With {.Popup = New RibbonGalleryPopup()}
        For i As Integer = 1 To 6
            oGallery.Children.Add(New GalleryButton())
        Next
        Dim oGroup As New RibbonGroup() With {.Font = oFont}
        oGroup.Children.Add(oGallery)
        oGroup.SetBoundsCore(0, 0, 240, 82, Windows.Forms.BoundsSpecified.All)
        LayOut(oGroup)
        LayOut(oGallery)
        Dim oBar As ContainerBase = oGallery.Children.Cast(Of WidgetBase).OfType(Of GalleryVScrollBar).Single()
        LayOut(oBar)
        ' Collapsed: up, down and expand, a third of the height each.
        Dim iStep As Integer = oBar.Height \ 3
        ' The bar's fourth child, the expand button, takes the last third plus the remainder of
        ' the integer division: its height is Height - 2 * (Height \ 3).
        Assert.Equal(New Rectangle(0, iStep * 2, oBar.Width, oBar.Height - iStep * 2), oBar.Children(3).Bounds)
        ' Adds the gallery and bar offsets to map a point 3 px into the expand button into group
        ' coordinates.
        Dim oExpand As New Point(oGallery.Left + oBar.Left + oBar.Width \ 2, oGallery.Top + oBar.Top + iStep * 2 + 3)
        ' The popup gets a fresh gallery; placing it under the gallery needs the gallery's
        ' surface bounds, a hidden string.
        Assert.Throws(Of MissingMemberException)(Sub() Click(oGroup, oExpand))
        ' The popup's content is built before placement throws, but the popup is not shown.
        Assert.IsType(Of Gallery)(oGallery.Popup.Children(0))
        Assert.False(oGallery.Popup.IsShown)
    End Sub

    <Fact>
    Public Sub QatSitsInTitleBarOrBelow()
        Dim oRibbon As Ribbon = NewRibbon()
        ' Below adds a 25 px row under the page area. The toolbar sits at y 141, just under 140,
        ' and its options button 1 px lower at 142. The caption then starts at 45, next to the
        ' application button.
        oRibbon.QatPosition = QatPosition.Below
        LayOut(oRibbon)
        Assert.Equal(165, oRibbon.Height)
        Assert.Equal(New Point(2, 141), oRibbon.Qat.Location)
        Assert.Equal(New Point(oRibbon.Qat.Bounds.Right, 142), oRibbon.QatOptionButton.Location)
        Assert.Equal(New Rectangle(2, 48, 727, 90), oRibbon.PageSwitcher.Bounds)
        Assert.Equal(45, oRibbon.GetCachedBounds().Left)
    End Sub

    <Fact>
    Public Sub MenuItemTogglesQatPosition()
        Dim oRibbon As Ribbon = NewRibbon()
        ' The action item toggles the ribbon's toolbar position on each mouse up and shows the
        ' current position in Checked.
        Dim oItem As New RibbonActionMenuItem() With {.Ribbon = oRibbon, .Action = RibbonMenuItemAction.ShowBelow}
        Dim oMenu As New Popup() With {.Font = oFont}
        oMenu.Children.Add(oItem)
        oItem.OnMouseUp(MouseAt(5, 5))
        Assert.Equal(QatPosition.Below, oRibbon.QatPosition)
        Assert.True(oItem.Checked)
        Assert.Equal(165, oRibbon.Height)
        ' A second release turns the toolbar back to the title bar, and the ribbon returns to 140
        ' px.
        oItem.OnMouseUp(MouseAt(5, 5))
        Assert.Equal(QatPosition.TitleBar, oRibbon.QatPosition)
        Assert.Equal(140, oRibbon.Height)
    End Sub

    <Fact>
    Public Sub QatOptionsMenuFollowsRibbon()
        Dim oRibbon As Ribbon = NewRibbon()
        ' MinimizeRibbon starts unchecked because the ribbon is in regular mode.
        Dim oMinimize As New RibbonActionMenuItem() With {.Ribbon = oRibbon, .Action = RibbonMenuItemAction.MinimizeRibbon}
        Dim oMenu As New Popup() With {.Font = oFont}
        oMenu.Children.Add(oMinimize)
        oRibbon.QatOptionButton.Popup = oMenu
        Assert.False(oMinimize.Checked)
        ' Opening the menu under the button needs the button's surface bounds: a hidden string.
        Assert.Throws(Of MissingMemberException)(Sub() oRibbon.OnMouseDown(MouseAt(Center(oRibbon.QatOptionButton).X, Center(oRibbon.QatOptionButton).Y)))
        ' Releasing the item minimizes the ribbon to 52 px and checks the item.
        oMinimize.OnMouseUp(MouseAt(5, 5))
        Assert.True(oMinimize.Checked)
        Assert.Equal(52, oRibbon.Height)
    End Sub
    ''' <summary>FormRibbon's application menu: four items, Options and Exit, 355x216.</summary>
    Private Function NewMenu() As ApplicationMenu
        ' Options and Exit are children and are also named on the menu. Layout then puts them at
        ' the bottom right instead of in the item stack.
        Dim oMenu As New ApplicationMenu() With {.Font = oFont, .LayoutType = StackLayoutType.Vertical}
        Dim oOptions As New Button() With {.Text = "Options", .Size = New Size(70, 20)}
        Dim oExit As New Button() With {.Text = "Exit", .Size = New Size(70, 20)}
        oMenu.Children.AddRange(New WidgetBase() {oOptions, oExit, New ApplicationMenuItem() With {.Text = " New"}, New ApplicationMenuItem() With {.Text = " Open"}})
        oMenu.OptionButton = oOptions
        oMenu.ExitButton = oExit
        ' The location (1,1) makes the menu's coordinates differ from its container's by one
        ' pixel, which the click points add back through Left and Top.
        oMenu.SetBoundsCore(1, 1, 355, 216, Windows.Forms.BoundsSpecified.All)
        Return oMenu
    End Function

    Private Function RecentList(ByVal oMenu As ApplicationMenu) As RecentDocumentsList
        ' The menu creates its recent-documents list itself. Single() throws if there is none or
        ' more than one.
        Return oMenu.Children.Cast(Of WidgetBase).OfType(Of RecentDocumentsList).Single()
    End Function

    <Fact>
    Public Sub ApplicationMenuPlacesItemsListAndButtons()
        Dim oMenu As ApplicationMenu = NewMenu()
        LayOut(oMenu)
        ' The buttons end 6 px inside the right margin and 4 px above the bottom margin. Exit is
        ' rightmost and Options sits 6 px to its left: 146 = 70 + 6 + 70.
        Dim oRight As Integer = 355 - oMenu.Margin.Right - 6, oBottom As Integer = 216 - oMenu.Margin.Bottom - 4
        Assert.Equal(New Rectangle(oRight - 70, oBottom - 20, 70, 20), oMenu.ExitButton.Bounds)
        Assert.Equal(New Rectangle(oRight - 146, oBottom - 20, 70, 20), oMenu.OptionButton.Bounds)
        Dim oList As RecentDocumentsList = RecentList(oMenu)
        ' The list starts 3 px right of the menu's padded content edge, in menu-relative
        ' coordinates, and 19 + 20 px below the top margin.
        Assert.Equal(oMenu.BoundsWithoutPadding.Right - oMenu.Left + 3, oList.Left)
        Assert.Equal(oMenu.Margin.Top + 19 + 20, oList.Top)
        Dim oItems As WidgetBase() = oMenu.Children.Cast(Of WidgetBase).OfType(Of ApplicationMenuItem).ToArray()
        ' Items are 38 px tall, stacked with no gap, and they end before the list begins.
        Assert.Equal(38, oItems(0).Height)
        Assert.Equal(oItems(0).Bounds.Bottom, oItems(1).Top)
        Assert.True(oItems(0).Bounds.Right <= oList.Left)
        ' Pressing the application button opens the menu at the button's surface bounds, which
        ' need a hidden string.
        Dim oRibbon As Ribbon = NewRibbon()
        oRibbon.AppButton.ApplicationMenu = oMenu
        Assert.Throws(Of MissingMemberException)(Sub() oRibbon.OnMouseDown(MouseAt(20, 20)))
        ' The exception stops the opening, so the menu is left hidden.
        Assert.False(oMenu.IsShown)
    End Sub

    <Fact>
    Public Sub ApplicationMenuItemOpensSubmenuPanel()
        AnswerPromptsNo()
        Dim oMenu As ApplicationMenu = NewMenu()
        Dim oSave As New ApplicationMenuItem() With {.Text = " Save", .DropDown = New Popup() With {.Font = oFont}}
        oSave.DropDown.Children.Add(New MenuItem() With {.Text = "Save as"})
        oMenu.Children.Add(oSave)
        LayOut(oMenu)
        Assert.Equal(38, oSave.Height)
        ' The popup host surface gives the menu a surface, so the item's drop-down panel can open
        ' before the later repaint throws.
        Using oSurface As New PopupHostSurface(oMenu)
            ' The panel opens; the item's own pressed-state repaint then needs a hidden string.
            Assert.Throws(Of MissingMemberException)(Sub() oSave.OnMouseUp(MouseAt(5, oSave.Top + 5)))
            Dim oPanel As Popup = oSave.DropDown
            Try
                Assert.True(oPanel.IsShown)
                ' The panel covers the recent-documents column: 250 px wide.
                Assert.Equal(250, oPanel.GetPopupHost().Width)
            Finally
                ' Clearing DropDown first leaves the item without the panel. HidePopup then closes
                ' the shown panel so that it does not outlive the test.
                oSave.DropDown = Nothing
                oPanel.HidePopup()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RecentDocumentClickIsReported()
        Dim oMenu As ApplicationMenu = NewMenu()
        ' As FormRibbon_Load does.
        oMenu.RecentDocuments.Add(New RecentDocument("c:\template.ext"))
        oMenu.RecentDocuments.Add(New RecentDocument("c:\my document1.ext"))
        oMenu.RecentDocuments.Add(New RecentDocument("c:\my document2.ext"))
        LayOut(oMenu)
        Dim oList As RecentDocumentsList = RecentList(oMenu)
        ' The list is laid out on its own after the menu. It holds one RecentDocItem per document,
        ' in collection order.
        LayOut(oList)
        Dim oItems As WidgetBase() = oList.Children.Cast(Of WidgetBase).OfType(Of RecentDocItem).ToArray()
        Assert.Equal(3, oItems.Length)
        Assert.Equal("c:\my document1.ext", oItems(1).Text)
        Dim oClicked As RecentDocument = Nothing
        AddHandler oMenu.RecentDocumentClicked, Sub(d) oClicked = d
        ' Adds the menu and list offsets to map the click into the menu's container. The +9 is the
        ' middle of an 18 px item.
        Click(oMenu, New Point(oMenu.Left + oList.Left + 20, oMenu.Top + oList.Top + oItems(1).Top + 9))
        ' The event carries the very RecentDocument instance held in the collection.
        Assert.Same(oMenu.RecentDocuments(1), oClicked)
    End Sub

    <Fact>
    Public Sub HelpButtonRaisesHelpButtonClicked()
        Dim oRibbon As Ribbon = NewRibbon()
        Dim iRaised As Integer
        AddHandler oRibbon.HelpButtonClicked, Sub() iRaised += 1
        Click(oRibbon, Center(oRibbon.HelpButton))
        Assert.Equal(1, iRaised)
        ' A replaced help button no longer reports to the ribbon.
        Dim oOld As WidgetBase = oRibbon.HelpButton
        oRibbon.HelpButton = New ToolBarButton()
        ' Setting HelpButton unhooks the previous button, so its PerformClick no longer raises the
        ' ribbon's event.
        oOld.PerformClick()
        Assert.Equal(1, iRaised)
    End Sub

    <Fact>
    Public Sub SkinnedFormShowsRibbonCaptionButtons()
        Dim oRibbon As Ribbon = NewRibbon()
        ' Without a form, the caption runs to the ribbon's right edge.
        Assert.Equal(731, oRibbon.GetCachedBounds().Right)
        Using oForm As New Dalletro.Forms.DalletroForm.DalletroForm()
            ' Integrating into the skinned form adds caption buttons to the ribbon. After layout
            ' they take 21x21 slots from 731 - 69 to 731 - 2, 2 px apart, and the caption ends
            ' where they start.
            oForm.IntegrateRibbon = oRibbon
            LayOut(oRibbon)
            Dim oButtons As WidgetBase() = oRibbon.Children.Cast(Of WidgetBase).OfType(Of CaptionButton).ToArray()
            ' The caption buttons' visibility follows the form's UseSkin.
            Assert.Equal(oForm.UseSkin, oButtons(0).Visible)
            Assert.Equal(New Rectangle(731 - 69, 2, 21, 21), oButtons(0).Bounds)
            Assert.Equal(New Rectangle(731 - 23, 2, 21, 21), oButtons(2).Bounds)
            Assert.Equal(731 - 69, oRibbon.GetCachedBounds().Right)
            oForm.WindowState = Windows.Forms.FormWindowState.Maximized
            LayOut(oRibbon)
            ' Maximized, the middle caption button turns into Restore.
            Assert.Equal(Dalletro.Forms.DalletroForm.TitleBarButtonType.Restore, CType(oButtons(1), CaptionButton).ButtonType)
        End Using
    End Sub

    ''' <summary>A status bar like FormRibbon's: three widgets, the last two in the extension.</summary>
    Private Function NewStatusBar() As StatusBar
        ' WidgetsInExtension = 2 puts the last two children into the extension area.
        Dim oBar As New StatusBar() With {.Font = oFont, .WidgetsInExtension = 2}
        oBar.Children.AddRange(New WidgetBase() {New ToolBarButton(), New ToolBarButton(), New ToolBarButton()})
        oBar.SetBoundsCore(0, 0, 731, 22, Windows.Forms.BoundsSpecified.All)
        LayOut(oBar)
        Return oBar
    End Function

    <Fact>
    Public Sub StatusBarExtensionAndGrip()
        AnswerPromptsNo()
        Dim oBar As StatusBar = NewStatusBar()
        Dim oWidgets As WidgetBase() = oBar.Children.ToArray()
        ' The widgets lie inside the default padding of 2; the last ends 16 px (the grip) before
        ' the padded right edge, 731 - 2.
        Assert.Equal(2, oWidgets(0).Left)
        Assert.Equal(731 - 2 - 16, oWidgets(2).Bounds.Right)
        Assert.Equal(oWidgets(1).Bounds.Right, oWidgets(2).Left)
        ' The extension rectangle starts 3 px left of the first extension widget and runs to the
        ' bar's right edge at full height.
        Assert.Equal(New Rectangle(oWidgets(1).Left - 3, 0, 731 - oWidgets(1).Left + 3, 22), oBar.ExtensionRect)
        Using oSurface As New DalletroStatusBar()
            ' Attaching the bar makes the surface list it among its non-client message
            ' redirections.
            oSurface.MainContainer = oBar
            ' The surface hands the grip corner to the form beneath, which resizes the window.
            Assert.Contains(oBar, oSurface.GetNcMessageRedirections())
            ' The grip spans 713 to 729. Redirect is true at (725,16) inside it and false at
            ' (700,16) to its left.
            Assert.True(oBar.Redirect(New Point(725, 16)))
            Assert.False(oBar.Redirect(New Point(700, 16)))
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarWithoutGripOrExtension()
        Dim oBar As StatusBar = NewStatusBar()
        oBar.ShowGrip = False
        LayOut(oBar)
        ' Without the grip the last widget ends at the padded right edge, 731 less the padding of 2.
        Assert.Equal(731 - 2, oBar.Children(2).Bounds.Right)
        ' With the grip gone, the same corner point no longer redirects.
        Assert.False(oBar.Redirect(New Point(725, 16)))
        oBar.WidgetsInExtension = 0
        LayOut(oBar)
        ' With no extension widgets, the extension rectangle is empty while the widgets stay side
        ' by side.
        Assert.Equal(Rectangle.Empty, oBar.ExtensionRect)
        Assert.Equal(oBar.Children(1).Bounds.Right, oBar.Children(2).Left)
    End Sub

    <Fact>
    Public Sub StatusBarButtonGroupLaysOutItsButtons()
        Dim oGroup As New StatusBarButtonGroup()
        Dim oFirst As New StatusBarButton(), oSecond As New StatusBarButton()
        oGroup.Children.AddRange(New WidgetBase() {oFirst, oSecond})
        ' The group sizes itself and its buttons through layout alone, since no bounds were set
        ' before it.
        LayOut(oGroup)
        Assert.Equal(New Windows.Forms.Padding(2, 4, 2, 2), oGroup.DefaultMargin)
        Assert.Equal(New Size(14, 14), oFirst.Size)
        Assert.Equal(New Size(14, 14), oSecond.Size)
        Assert.Equal(oFirst.Bounds.Right, oSecond.Left)
        Assert.Equal(New Size(34, 22), oGroup.Size)
    End Sub

    <Fact>
    Public Sub MinimizeRestoreAndQatPositionHeights()
        Dim oRibbon As Ribbon = NewRibbon()
        Dim iChanged As Integer
        AddHandler oRibbon.HeightChanged, Sub() iChanged += 1
        ' Setting the mode already in effect raises no HeightChanged.
        oRibbon.SetDisplayMode(RibbonDisplayMode.Regular)
        Assert.Equal(0, iChanged)
        oRibbon.SetDisplayMode(RibbonDisplayMode.Minimized)
        Assert.Equal(52, oRibbon.Height)
        oRibbon.QatPosition = QatPosition.Below
        ' The heights add up: minimized 52 + 25 for the toolbar row = 77, and regular 140 + 25 =
        ' 165.
        Assert.Equal(77, oRibbon.Height)
        oRibbon.SetDisplayMode(RibbonDisplayMode.Regular)
        Assert.Equal(165, oRibbon.Height)
        ' Setting Below again changes nothing, so the four changes counted are to 52, 77, 165 and
        ' back to 140.
        oRibbon.QatPosition = QatPosition.Below
        oRibbon.QatPosition = QatPosition.TitleBar
        Assert.Equal(140, oRibbon.Height)
        Assert.Equal(4, iChanged)
        LayOut(oRibbon)
        ' After the round trip, a fresh layout gives the page area its 90 px again.
        Assert.Equal(90, oRibbon.PageSwitcher.Height)
    End Sub

    <Fact>
    Public Sub RecentDocumentListFollowsItsCollection()
        Dim oMenu As ApplicationMenu = NewMenu()
        Dim oClicked As RecentDocument = Nothing
        AddHandler oMenu.RecentDocumentClicked, Sub(d) oClicked = d
        For i As Integer = 1 To 12
            ' Twelve documents are added and then the first is removed, so the list must follow
            ' the removal and start at doc2.
            oMenu.RecentDocuments.Add(New RecentDocument("c:\doc" & i & ".ext"))
        Next
        oMenu.RecentDocuments.RemoveAt(0)
        LayOut(oMenu)
        Dim oList As RecentDocumentsList = RecentList(oMenu)
        LayOut(oList)
        Dim oItems As WidgetBase() = oList.Children.Cast(Of WidgetBase).OfType(Of RecentDocItem).ToArray()
        Assert.Equal(11, oItems.Length)
        Assert.Equal("c:\doc2.ext", oItems(0).Text)
        ' Eleven 18 px items overflow the 149 px list, so the down arrow shows and the up one not.
        Dim oArrows As WidgetBase() = oList.Children.Cast(Of WidgetBase).Where(Function(w) Not TypeOf w Is RecentDocItem).ToArray()
        ' The arrows are the list's children that are not items, with the up arrow first and the
        ' down arrow second.
        Assert.False(oArrows(0).Visible)
        Assert.True(oArrows(1).Visible)
        ' A click between the list and the menu items reports nothing.
        Click(oMenu, New Point(oMenu.Left + oList.Left - 2, oMenu.Top + oList.Top + 5))
        Assert.Null(oClicked)
        Click(oMenu, New Point(oMenu.Left + oList.Left + 20, oMenu.Top + oList.Top + oItems(0).Top + 9))
        Assert.Equal("c:\doc2.ext", oClicked.FileName)
        ' Without a collection the list holds no items.
        oList.Documents = Nothing
        Assert.Empty(oList.Children.Cast(Of WidgetBase).OfType(Of RecentDocItem))
    End Sub
    <Fact>
    Public Sub RibbonComboBoxArrowStripAndItems()
        ' FormRibbon's size combo in its stack layout: twelve sizes, drop-down list, 45x23.
        Dim oCombo As New RibbonComboBox() With {.Font = oFont, .DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList, .DropDownSize = New Size(120, 80), .Padding = New Windows.Forms.Padding(0, 0, 16, 0), .Size = New Size(45, 23)}
        oCombo.Items.AddRange(New Object() {"10", "12", "14", "16", "18", "20", "22", "24", "34", "36", "48", "72"})
        Dim oStack As New RibbonStackLayout() With {.Font = oFont}
        oStack.Children.Add(oCombo)
        oStack.SetBoundsCore(0, 0, 175, 24, Windows.Forms.BoundsSpecified.All)
        LayOut(oStack)
        LayOut(oCombo)
        ' The combo creates its own arrow button, which runs in Ribbon mode inside the stack
        ' layout.
        Dim oArrow As ComboBoxButton = oCombo.Children.Cast(Of WidgetBase).OfType(Of ComboBoxButton).Single()
        Assert.Equal(ComboBoxButtonMode.Ribbon, oArrow.GetMode())
        ' The arrow is 15 px wide at the right of the margin box and spans the height between the
        ' vertical margins.
        Assert.Equal(New Rectangle(oCombo.Width - oCombo.Margin.Right - 15, oCombo.Margin.Top, 15, oCombo.Height - oCombo.Margin.Vertical), oArrow.Bounds)
        Assert.Equal(12, oCombo.Items.Count)
        ' The ribbon arrow is a bare small glyph: no border, no background while the combo is cold.
        Using oBitmap As Bitmap = PaintOn(oArrow, oCombo.Width, oCombo.Height, KnownColor.White)
            Assert.Equal(Color.White.ToArgb(), oBitmap.GetPixel(oArrow.Left, oArrow.Top).ToArgb())
            ' Walks every pixel of the arrow's rectangle row by row, using i Mod width for x and i
            ' \ width for y. At least one pixel must differ from white, which is the glyph.
            Assert.Contains(Enumerable.Range(0, oArrow.Width * oArrow.Height).Select(Function(i) oBitmap.GetPixel(oArrow.Left + i Mod oArrow.Width, oArrow.Top + i \ oArrow.Width)), Function(c) c.ToArgb() <> Color.White.ToArgb())
        End Using
    End Sub
End Class
