Imports Application = System.Windows.Forms.Application
Imports Cursor = System.Windows.Forms.Cursor
Imports Form = System.Windows.Forms.Form
Imports Keys = System.Windows.Forms.Keys
Imports Message = System.Windows.Forms.Message
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

''' <summary>
''' Popups, menus, tooltips, key tips and animations. Popups are real top-level
''' windows under Xvfb; what needs a nested widget's BoundsInSurface (a hidden string) is followed
''' up to that call.
''' </summary>
Public Class PopupTests
    Implements IDisposable

    ''' <summary>
    ''' The toolkit's single popup manager, shared by every test; Dispose empties it so each test
    ''' starts with no popups open.
    ''' </summary>
    Private ReadOnly oManager As PopupManager = ToolkitManager.GetInstance.PopupManager
    ''' <summary>
    ''' A plain form that stays active throughout; tests check that popups and tooltips never take
    ''' its focus.
    ''' </summary>
    Private ReadOnly oOwner As Form

    ''' <summary>
    ''' The owner is shown at (20,20) and activated, then pumped for 50 ms so the activation settles
    ''' before a test runs.
    ''' </summary>
    Public Sub New()
        AnswerPromptsNo()
        oOwner = New Form() With {.StartPosition = Windows.Forms.FormStartPosition.Manual, .Location = New Point(20, 20), .ClientSize = New Size(300, 200)}
        oOwner.Show()
        oOwner.Activate()
        Pump(50)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Popups are hidden and the tooltip cleared before the owner closes, so nothing left open
        ' carries into the next test through the shared manager.
        oManager.HideAllPopups()
        oManager.UpdateTooltip(Nothing)
        oOwner.Close()
        Pump(20)
    End Sub

    ''' <summary>
    ''' Runs DoEvents at least once, then keeps pumping every 5 ms until the time has passed. This
    ''' lets hover delays, animations and window placement take effect.
    ''' </summary>
    Private Shared Sub Pump(ByVal iMilliseconds As Integer)
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While oWatch.ElapsedMilliseconds < iMilliseconds
    End Sub

    ''' <summary>A message as the application's message loop hands it to the filters.</summary>
    Private Shared Function Filter(ByVal oFilter As Windows.Forms.IMessageFilter, ByVal iMsg As Integer, ByVal iWParam As Integer) As Boolean
        ' Only the message number and wParam matter to the filters tested, so the window handle
        ' and lParam are zero. The result is True when the filter consumed the message.
        Dim m As Message = Message.Create(IntPtr.Zero, iMsg, New IntPtr(iWParam), IntPtr.Zero)
        Return oFilter.PreFilterMessage(m)
    End Function

    Private Shared Function ShownPopup(ByVal oAt As Point) As Popup
        Dim oPopup As New Popup()
        ' The popup is shown at a screen point with no owner window, opening downwards.
        oPopup.ShowPopup(oAt, IntPtr.Zero, True, PopupProjection.Bottom)
        Return oPopup
    End Function

    ''' <summary>A menu as a program builds it, laid out as its first paint would, not shown.</summary>
    Private Shared Function Menu(ByVal ParamArray aItems As WidgetBase()) As Popup
        ' 160x120 is more than a few items need, so the space below the last item stays empty.
        Dim oPopup As New Popup() With {.Font = Windows.Forms.Control.DefaultFont, .LayoutType = StackLayoutType.Vertical}
        oPopup.Children.AddRange(aItems)
        oPopup.SetBoundsCore(0, 0, 160, 120, Windows.Forms.BoundsSpecified.All)
        LayOut(oPopup)
        Return oPopup
    End Function

    Private Shared Sub Press(ByVal oMenu As Popup, ByVal eKey As Keys)
        ' Calls the key handler directly, as if the popup had focus.
        oMenu.OnKeyDown(New Windows.Forms.KeyEventArgs(eKey))
    End Sub

    <Fact>
    Public Sub ShowPopupIsTopLevelWithoutFocus()
        ' The events must come once each, in the order Opening, Opened, Closing, Closed.
        Dim oPopup As New Popup()
        Dim oEvents As New List(Of String)
        AddHandler oPopup.Opening, Sub() oEvents.Add("Opening")
        AddHandler oPopup.Opened, Sub() oEvents.Add("Opened")
        AddHandler oPopup.Closing, Sub() oEvents.Add("Closing")
        AddHandler oPopup.Closed, Sub() oEvents.Add("Closed")
        oPopup.ShowPopup(New Point(400, 300), oOwner.Handle, True, PopupProjection.Bottom)
        ' The pump lets the host window appear and take its place.
        Pump(100)
        Dim oHost As PopupHostSurface = oPopup.GetPopupHost()
        Assert.True(oPopup.IsShown AndAlso oHost.Visible)
        ' The host has no parent control: it is a top-level window at exactly the requested screen
        ' point, while the owner keeps focus.
        Assert.Null(oHost.Parent)
        Assert.Equal(New Point(400, 300), oHost.PointToScreen(Point.Empty))
        Assert.True(oOwner.ContainsFocus)
        ' The shown host is the top of the manager's stack; hiding the popup leaves the manager
        ' empty.
        Assert.Same(oHost, oManager.Peek())
        oPopup.HidePopup()
        Pump(50)
        Assert.False(oPopup.IsShown OrElse oHost.Visible)
        Assert.Equal({"Opening", "Opened", "Closing", "Closed"}, oEvents)
        Assert.Empty(oManager)
    End Sub

    <Fact>
    Public Sub PopupsCloseOnOutsideClickEscapeAndDeactivation()
        Dim oMenu As Popup = ShownPopup(New Point(400, 300))
        Dim oSubMenu As Popup = ShownPopup(New Point(500, 300))
        ' The cursor is inside the first popup (shown at 400,300) and outside the second. A left
        ' press there is not consumed: it closes the popup opened after the clicked one and keeps
        ' the clicked one open.
        Cursor.Position = New Point(405, 305)
        Assert.False(Filter(oManager, Win32.WM_LBUTTONDOWN, 1))
        Assert.True(oMenu.IsShown)
        Assert.False(oSubMenu.IsShown OrElse oSubMenu.GetPopupHost().Visible)
        ' Escape is consumed and closes the popup that is now on top.
        Assert.True(Filter(oManager, Win32.WM_KEYDOWN, Keys.Escape))
        Assert.False(oMenu.IsShown)
        ' Reopened on its own, so the last step checks deactivation by itself.
        oMenu.ShowPopup(New Point(400, 300), IntPtr.Zero, True, PopupProjection.Bottom)
        Win32.SendMessage(oMenu.GetPopupHost().Handle, &H1C, IntPtr.Zero, IntPtr.Zero) ' WM_ACTIVATEAPP: the application loses activation
        Pump(50)
        Assert.False(oMenu.IsShown OrElse oMenu.GetPopupHost().Visible)
        Assert.Empty(oManager)
    End Sub

    <Fact>
    Public Sub PopupKeyboardMovesEntersAndLeaves()
        Dim oOpen As New Widgets.MenuItem("Open"), oSave As New Widgets.MenuItem("Save"), oRecent As New Widgets.MenuItem("Recent")
        Dim oRecentMenu As New Popup()
        oRecent.DropDown = oRecentMenu
        ' Menu lays the three items out top to bottom. The first Down makes Open hot and the
        ' second makes Save hot; Up returns to Open and leaves Save Normal.
        Dim oMenu As Popup = Menu(oOpen, oSave, oRecent)
        Dim sClicked As String = Nothing
        AddHandler oOpen.Click, Sub() sClicked = "Open"
        Press(oMenu, Keys.Down)
        Press(oMenu, Keys.Down)
        Assert.Equal(WidgetState.Hot, oSave.State)
        Press(oMenu, Keys.Up)
        Assert.Equal(WidgetState.Hot, oOpen.State)
        Assert.Equal(WidgetState.Normal, oSave.State)
        ' Enter clicks the item that is hot.
        Press(oMenu, Keys.Enter)
        Assert.Equal("Open", sClicked)
        ' Two more Downs are expected to leave Recent hot, the item with a drop-down, so Right
        ' tries to open that drop-down.
        Press(oMenu, Keys.Down)
        Press(oMenu, Keys.Down)
        ' Right opens the submenu beside its item: placing it reads the item's BoundsInSurface.
        Assert.Throws(Of MissingMemberException)(Sub() Press(oMenu, Keys.Right))
        ' The submenu is shown directly instead, opening to the right; Left inside it closes it.
        oRecentMenu.ShowPopup(New Point(400, 300), IntPtr.Zero, True, PopupProjection.Right)
        Press(oRecentMenu, Keys.Left)
        Assert.False(oRecentMenu.IsShown)
    End Sub

    <Fact>
    Public Sub MenuItemDrawsIconCheckAndArrowAndItsClickClosesPopups()
        Dim oIcon As Bitmap = SolidImage(16, 16, Color.Red)
        Dim oItem As New Widgets.MenuItem("Bold") With {.Font = Windows.Forms.Control.DefaultFont, .Image = oIcon, .Checked = True}
        ' The preferred width is taken without and then with a drop-down; setting DropDown adds 12
        ' pixels.
        Dim iPlainWidth As Integer = oItem.GetPreferedSize(Nothing).Width
        oItem.DropDown = New Popup()
        Assert.Equal(iPlainWidth + 12, oItem.GetPreferedSize(Nothing).Width)
        oItem.SetBounds(0, 0, 150, 22, Windows.Forms.BoundsSpecified.All)
        ' Bounds of 150x22 put the check box at (1,1,20,20).
        Assert.Equal(New Rectangle(1, 1, 20, 20), oItem.CheckBounds)
        Using oBitmap As Bitmap = PaintOn(oItem, 150, 22, KnownColor.White)
            ' On white, (10,10) shows the red icon, and (19,12), still inside the check box, shows
            ' the checked fill. (140,11), near the right end where the drop-down arrow goes, is
            ' dark.
            Assert.Equal(Color.Red.ToArgb(), oBitmap.GetPixel(10, 10).ToArgb())
            Assert.Equal(Color.FromArgb(255, 227, 149).ToArgb(), oBitmap.GetPixel(19, 12).ToArgb())
            Assert.True(oBitmap.GetPixel(140, 11).GetBrightness() < 0.5F)
        End Using

        ' A shown popup unrelated to the menu, which the item's click must still close, leaving
        ' the manager empty. The menu itself is never shown; the press and release reach it by
        ' direct calls at (10,5), inside Copy.
        Dim oOpen As Popup = ShownPopup(New Point(400, 300))
        Dim oCopy As New Widgets.MenuItem("Copy")
        Dim oMenu As Popup = Menu(oCopy)
        Dim bClicked As Boolean
        AddHandler oCopy.Click, Sub() bClicked = True
        oMenu.OnMouseDown(MouseAt(10, 5))
        oMenu.OnMouseUp(MouseAt(10, 5))
        Assert.True(bClicked)
        Assert.False(oOpen.IsShown)
        Assert.Empty(oManager)
    End Sub

    <Fact>
    Public Sub SubmenuOpensAfterHoverDelay()
        ' An open popup that opening a submenu is expected to close.
        Dim oSibling As Popup = ShownPopup(New Point(600, 300))
        Dim oRecent As New Widgets.MenuItem("Recent") With {.DropDown = New Popup()}
        Dim oMenu As Popup = Menu(oRecent)
        Dim oError As Exception = Nothing
        Dim oCatch As New Threading.ThreadExceptionEventHandler(Sub(s, e) oError = e.Exception)
        Cursor.Position = New Point(5, 5)
        ' The pointer rests on Recent (y=5) and moves away to empty space (y=60) before the delay
        ' ends. After 700 ms the sibling is still open, so leaving cancelled the pending opening.
        oMenu.OnMouseMove(MouseAt(10, 5, Windows.Forms.MouseButtons.None))
        oMenu.OnMouseMove(MouseAt(10, 60, Windows.Forms.MouseButtons.None))
        Pump(700)
        Assert.True(oSibling.IsShown)
        ' Back on Recent and left there: this time the delay runs out, the sibling closes, and
        ' placing the submenu throws.
        oMenu.OnMouseMove(MouseAt(10, 5, Windows.Forms.MouseButtons.None))
        ' The throw happens in a callback during pumping. It is caught either through
        ' ThreadException or as it escapes Pump, and it lands in oError either way.
        AddHandler Application.ThreadException, oCatch
        Try
            Pump(700)
        Catch ex As Exception
            oError = ex
        Finally
            RemoveHandler Application.ThreadException, oCatch
        End Try
        Assert.False(oSibling.IsShown)
        ' The submenu is placed beside its item: that reads the item's BoundsInSurface.
        Assert.IsType(Of MissingMemberException)(oError)
    End Sub

    <Fact>
    Public Sub RibbonActionMenuItemFollowsTheRibbon()
        ' The ribbon gets a QAT and a page switcher for the two actions to act on.
        Dim oRibbon As New Ribbon() With {.Qat = New QAT(), .PageSwitcher = New RibbonPageSwitcher()}
        Dim oMinimize As New RibbonActionMenuItem() With {.Text = "Minimize", .Action = RibbonMenuItemAction.MinimizeRibbon, .Ribbon = oRibbon}
        Dim oBelow As New RibbonActionMenuItem() With {.Text = "Below", .Action = RibbonMenuItemAction.ShowBelow, .Ribbon = oRibbon}
        Dim oMenu As Popup = Menu(oMinimize, oBelow)
        ' Down then Enter runs Minimize, which is checked and hides the page switcher. The next
        ' Down and Enter run Below, which is checked and moves the QAT below. Up and Enter run
        ' Minimize again, which unchecks it.
        Press(oMenu, Keys.Down)
        Press(oMenu, Keys.Enter)
        Assert.True(oMinimize.Checked)
        Assert.False(oRibbon.PageSwitcher.Visible)
        Press(oMenu, Keys.Down)
        Press(oMenu, Keys.Enter)
        Assert.True(oBelow.Checked)
        Assert.Equal(QatPosition.Below, oRibbon.QatPosition)
        Press(oMenu, Keys.Up)
        Press(oMenu, Keys.Enter)
        Assert.False(oMinimize.Checked)
    End Sub

    <Fact>
    Public Sub HeadingAndSeparatorStackButTakeNoSelection()
        Dim oHeading As New MenuHeading() With {.Text = "Recent"}
        Dim oFirst As New Widgets.MenuItem("One"), oSecond As New Widgets.MenuItem("Two")
        Dim oSeparator As New MenuSeparator()
        Dim oMenu As Popup = Menu(oHeading, oFirst, oSeparator, oSecond)
        ' The heights 17, 22, 3 and 22 stack without gaps, so the separator starts where One ends.
        Assert.Equal({17, 22, 3, 22}, {oHeading.Bounds.Height, oFirst.Bounds.Height, oSeparator.Bounds.Height, oSecond.Bounds.Height})
        Assert.Equal(oFirst.Bounds.Bottom, oSeparator.Bounds.Top)
        ' Down passes over the heading to One and then over the separator to Two; neither of them
        ' takes the hot state.
        Press(oMenu, Keys.Down)
        Assert.Equal(WidgetState.Hot, oFirst.State)
        Press(oMenu, Keys.Down)
        Assert.Equal(WidgetState.Hot, oSecond.State)
    End Sub

    <Fact>
    Public Sub ContextMenuShowsAtTheCursor()
        ' The context menu opens with its host's top-left corner exactly at the cursor, and the
        ' owner keeps focus.
        Dim oButton As New Button() With {.ContextMenu = New ContextMenu()}
        Cursor.Position = New Point(250, 260)
        oButton.ContextMenu.ShowPopup(Cursor.Position, IntPtr.Zero, True, PopupProjection.Bottom)
        Pump(50)
        Assert.True(oButton.ContextMenu.GetPopupHost().Visible)
        Assert.Equal(Cursor.Position, oButton.ContextMenu.GetPopupHost().PointToScreen(Point.Empty))
        Assert.True(oOwner.ContainsFocus)
    End Sub

    <Fact>
    Public Sub WheelGoesToThePopupUnderTheCursor()
        Dim oLeftLabel As New Label() With {.Text = "Left"}, oRightLabel As New Label() With {.Text = "Right"}
        Dim oLeft As Popup = Menu(oLeftLabel), oRight As Popup = Menu(oRightLabel)
        ' Each menu gets a move at (5,5), onto its label, before it is shown.
        oLeft.OnMouseMove(MouseAt(5, 5, Windows.Forms.MouseButtons.None))
        oRight.OnMouseMove(MouseAt(5, 5, Windows.Forms.MouseButtons.None))
        Dim iLeftDelta, iRightDelta As Integer
        AddHandler oLeftLabel.MouseWheel, Sub(s, e) iLeftDelta = e.Delta
        AddHandler oRightLabel.MouseWheel, Sub(s, e) iRightDelta = e.Delta
        oLeft.ShowPopup(New Point(400, 300), IntPtr.Zero, True, PopupProjection.Bottom)
        oRight.ShowPopup(New Point(600, 300), IntPtr.Zero, True, PopupProjection.Bottom)
        ' The cursor (410,305) lies in the left popup only. The wheel delta sits in the high word
        ' of wParam: -120 << 16 is -7864320, which reads back as -120. The filter does not consume
        ' it; the left label gets -120 and the right label gets nothing.
        Cursor.Position = New Point(410, 305)
        Assert.False(Filter(oManager, Win32.WM_MOUSEWHEEL, -120 << 16))
        oManager.HideAllPopups()
        Assert.Equal(-120, iLeftDelta)
        Assert.Equal(0, iRightDelta)
    End Sub

    Private Shared Function LParam(ByVal x As Integer, ByVal y As Integer) As IntPtr
        ' Puts y in the high word and x in the low word, with no masking; only small positive
        ' coordinates are passed. (290,115) gives 115*65536+290 = 7536930.
        Return New IntPtr((y << 16) Or x)
    End Function

    <Fact>
    Public Sub ResizeGripResizesThePopupAndItsWidget()
        ' The gallery is the popup's resizable widget, which makes the host resizable in both
        ' directions.
        Dim oGallery As New Gallery() With {.CurrentSize = New Size(300, 100)}
        Dim oPopup As New Popup() With {.ResizableWidget = oGallery}
        ' This overload shows the host at 300x120 while the gallery is 300x100.
        oPopup.ShowPopup(New Point(400, 300), IntPtr.Zero, True, New Size(300, 120), PopupProjection.Bottom)
        Dim oHost As PopupHostSurface = oPopup.GetPopupHost()
        Assert.Equal(PopupResizeType.Both, oHost.ResizeType)
        ' Press on the grip at (290,115), near the bottom-right of the 300x120 host, drag to
        ' (320,135) and release: 30 wider and 20 higher. The host becomes 330x140 and the gallery
        ' 330x120 (300+30, 100+20). The move after the release, to (350,150), changes nothing.
        Win32.SendMessage(oHost.Handle, &H201, New IntPtr(1), LParam(290, 115)) ' WM_LBUTTONDOWN on the grip
        Win32.SendMessage(oHost.Handle, &H200, New IntPtr(1), LParam(320, 135)) ' WM_MOUSEMOVE, button down
        Win32.SendMessage(oHost.Handle, &H202, IntPtr.Zero, LParam(320, 135))   ' WM_LBUTTONUP
        Win32.SendMessage(oHost.Handle, &H200, IntPtr.Zero, LParam(350, 150))
        Assert.Equal(New Size(330, 140), oHost.Size)
        Assert.Equal(New Size(330, 120), oGallery.CurrentSize)
    End Sub

    Private Shared Function ToolTipWindowShown() As ToolTipWindow
        ' The first visible ToolTipWindow among the open forms, or Nothing.
        Return Application.OpenForms.OfType(Of ToolTipWindow)().FirstOrDefault(Function(f) f.Visible)
    End Function

    <Fact>
    Public Sub SuperToolTipShowsAfterHoverWithoutFocus()
        Dim oTip As New SuperToolTipItem("Paste", "Paste the clipboard.", Nothing, Nothing)
        Dim oButton As New Button() With {.Text = "Paste", .Font = Windows.Forms.Control.DefaultFont, .ToolTip = oTip}
        oButton.SetBounds(0, 0, 60, 22, Windows.Forms.BoundsSpecified.All)
        ' Hovering starts with the cursor at (200,200). There is no tip after 400 ms, and there is
        ' one after 1100 ms in all.
        Cursor.Position = New Point(200, 200)
        oButton.OnMouseMove(MouseAt(5, 5, Windows.Forms.MouseButtons.None))
        Pump(400)
        Assert.Null(ToolTipWindowShown())
        Pump(700)
        Dim oWindow As ToolTipWindow = ToolTipWindowShown()
        Assert.Same(oTip, oWindow.ToolTip)
        ' Under Mono and a window manager, a new window can read (0,0) until the manager has placed it.
        PumpUntil(Function() oWindow.Location = New Point(200, 220))
        ' The tip sits 20 pixels below the cursor: (200,200) gives (200,220).
        Assert.Equal(New Point(200, 220), oWindow.Location)
        Assert.False(oWindow.Size.IsEmpty)
        ' The owner stays the active form (under Mono the tip's window still gets the keyboard focus).
        Assert.Same(oOwner, Form.ActiveForm)
        ' Leaving the button hides the tip at once, without any pumping.
        oButton.OnMouseLeave()
        Assert.Null(ToolTipWindowShown())
    End Sub

    <Fact>
    Public Sub F1OnAToolTipedWidgetAsksForContextualHelp()
        Dim oTip As New SuperToolTipItem("Paste", "Paste the clipboard.", "Press F1 for help.", Nothing) With {.ContextualHelpId = "paste"}
        Dim oButton As New Button() With {.Text = "Paste", .Font = Windows.Forms.Control.DefaultFont, .ToolTip = oTip}
        oButton.SetBounds(0, 0, 60, 22, Windows.Forms.BoundsSpecified.All)
        Dim oAsked As SuperToolTipItem = Nothing
        Dim oHandler As New ToolkitManager.ContextualHelpRequestedEventHandler(Sub(t) oAsked = t)
        ' ToolkitManager is a single shared instance, so the handler is removed in Finally to keep
        ' it from outliving the test.
        AddHandler ToolkitManager.GetInstance.ContextualHelpRequested, oHandler
        Try
            ' Hovering without pumping is enough here. A key other than F1 is not consumed and
            ' asks for nothing, while F1 is consumed and passes the hovered widget's tooltip item.
            oButton.OnMouseMove(MouseAt(5, 5, Windows.Forms.MouseButtons.None))
            Assert.False(Filter(oManager, Win32.WM_KEYDOWN, Keys.A))
            Assert.Null(oAsked)
            Assert.True(Filter(oManager, Win32.WM_KEYDOWN, Keys.F1))
            Assert.Same(oTip, oAsked)
        Finally
            RemoveHandler ToolkitManager.GetInstance.ContextualHelpRequested, oHandler
            oButton.OnMouseLeave()
        End Try
    End Sub

    <Fact>
    Public Sub FadeAnimationRunsTheHoverInAndOut()
        Dim oButton As New Button() With {.Text = "Fade", .Font = Windows.Forms.Control.DefaultFont}
        oButton.SetBounds(0, 0, 60, 22, Windows.Forms.BoundsSpecified.All)
        ' Hovering starts a FadeAnimation towards Hot, with a first value of 26 out of 255.
        oButton.OnMouseMove(MouseAt(5, 5, Windows.Forms.MouseButtons.None))
        Dim oFade As Animation.FadeAnimation = Assert.IsType(Of Animation.FadeAnimation)(oButton.CurrentAnimation)
        Assert.Equal(Animation.AnimationEvent.ToHot, oFade.AnimationSource)
        Assert.Equal(26, oFade.HotTransparency)
        ' After 400 ms it has finished at 255, and the next paint drops the finished animation.
        Pump(400)
        Assert.True(oFade.HasFinished)
        Assert.Equal(255, oFade.HotTransparency)
        PaintOn(oButton, 60, 22).Dispose()
        Assert.Null(oButton.CurrentAnimation)
        ' Leaving starts a new fade away from Hot, which reaches 0 within 400 ms.
        oButton.OnMouseLeave()
        oFade = oButton.CurrentAnimation
        Assert.Equal(Animation.AnimationEvent.FromHot, oFade.AnimationSource)
        Pump(400)
        Assert.Equal(0, oFade.HotTransparency)
    End Sub

    <Fact>
    Public Sub ScrollAnimationMovesTheListByItsWholeStep()
        Dim oList As New RecentDocumentsList() With {.Font = Windows.Forms.Control.DefaultFont}
        ' Six documents overflow the list, which is only 60 pixels high.
        For i As Integer = 1 To 6
            oList.Documents.Add(New RecentDocument("Document" & i & ".txt"))
        Next
        oList.SetBoundsCore(0, 0, 200, 60, Windows.Forms.BoundsSpecified.All)
        LayOut(oList)
        Dim oFirst As WidgetBase = oList.GetContentWidgets()(0)
        Dim iTop As Integer = oFirst.Bounds.Top
        ' A press and release at y=56, near the bottom of the list, scroll it down. The first item
        ' moves up 6 pixels at once, and after 300 ms the animation has moved it the whole 18
        ' pixels.
        oList.OnMouseDown(MouseAt(100, 56))
        oList.OnMouseUp(MouseAt(100, 56))
        Assert.Equal(iTop - 6, oFirst.Bounds.Top)
        Pump(300)
        Assert.Equal(iTop - 18, oFirst.Bounds.Top)
    End Sub

    ''' <summary>
    ''' A ribbon on a live surface, its parts joined by their properties. Its tab button sits in the
    ''' tab bar (nested: its key-tip bounds need the hidden string); the application button is
    ''' placed by its own bounds.
    ''' </summary>
    Private Function KeyTipRibbon(ByRef oPage As RibbonGroupContainer) As Ribbon
        Dim oSurface As HostSurface = NewSurface(New GradientPanel())
        Dim oRibbon As New Ribbon() With {.Qat = New QAT(), .AppButton = New ApplicationButton() With {.QuickAccessKey = "F", .Font = Windows.Forms.Control.DefaultFont}, .TabBar = New RibbonTabBar(), .PageSwitcher = New RibbonPageSwitcher()}
        ' The page is added to the switcher and activated before the ribbon gets its surface.
        oPage = New RibbonGroupContainer() With {.Text = "Home"}
        oRibbon.PageSwitcher.Children.Add(oPage)
        oPage.Activate()
        oRibbon.HostSurface = oSurface
        oRibbon.SetBoundsCore(0, 0, 300, 140, Windows.Forms.BoundsSpecified.All)
        ' Placing the application button at (40,0,20,20) puts its key tip at (42,2).
        oRibbon.AppButton.SetBounds(40, 0, 20, 20, Windows.Forms.BoundsSpecified.All)
        ' The surface lives on its own form; closing that form when the owner is disposed keeps it
        ' from outliving the test.
        AddHandler oOwner.Disposed, Sub() oSurface.FindForm().Close()
        Return oRibbon
    End Function

    Private Shared Function KeyTips(ByVal oRibbon As Ribbon) As KeyTipManager
        ' Reads the ribbon's private oKeyTipManager field. It is also a message filter, which the
        ' key-tip tests feed directly.
        Return GetType(Ribbon).GetField("oKeyTipManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oRibbon)
    End Function

    <Fact>
    Public Sub AltShowsKeyTipsOverTheRibbon()
        Dim oPage As RibbonGroupContainer = Nothing
        Dim oRibbon As Ribbon = KeyTipRibbon(oPage)
        ' ShowKeyTips enters Ribbon mode with a single tip: "F" for the application button, taken
        ' from its QuickAccessKey and placed 2 pixels right of and below the button. The page's
        ' tab button is selected, and the surface's form keeps focus.
        oRibbon.ShowKeyTips()
        Pump(50)
        Dim oTips As KeyTipManager = KeyTips(oRibbon)
        Assert.Equal(KeyTipsMode.Ribbon, oTips.Mode)
        Dim oTip As KeyTip = Assert.Single(oTips)
        Assert.Equal("F", oTip.Text)
        Assert.Same(oRibbon.AppButton, oTip.RelatedWidget)
        Assert.Equal(New Point(42, 2), oTip.Bounds.Location)
        Assert.True(oPage.RelatedTabButton.Selected)
        Assert.True(oRibbon.HostSurface.FindForm().ContainsFocus)
    End Sub

    <Fact>
    Public Sub LetterActivatesItsTipAndEscapeStepsBack()
        Dim oPage As RibbonGroupContainer = Nothing
        Dim oRibbon As Ribbon = KeyTipRibbon(oPage)
        Dim oTips As KeyTipManager = KeyTips(oRibbon)
        oRibbon.ShowKeyTips()
        ' Q matches no tip, so it is not consumed and the mode is unchanged. F is consumed, runs
        ' its tip, and leaves key-tip mode with no tips. Escape from Ribbon mode also ends it.
        Assert.False(Filter(oTips, Win32.WM_KEYDOWN, Keys.Q))
        Assert.Equal(KeyTipsMode.Ribbon, oTips.Mode)
        Assert.True(Filter(oTips, Win32.WM_KEYDOWN, Keys.F))
        Assert.Equal(KeyTipsMode.None, oTips.Mode)
        Assert.Empty(oTips)
        oRibbon.ShowKeyTips()
        Assert.True(Filter(oTips, Win32.WM_KEYDOWN, Keys.Escape))
        Assert.Equal(KeyTipsMode.None, oTips.Mode)
    End Sub

    <Fact>
    Public Sub ArrowsWalkTabsAndApplicationButton()
        Dim oPage As RibbonGroupContainer = Nothing
        Dim oRibbon As Ribbon = KeyTipRibbon(oPage)
        Dim oTips As KeyTipManager = KeyTips(oRibbon)
        oRibbon.ShowKeyTips()
        ' Right switches to Keyboard mode and selects the application button first; a second Right
        ' selects the tab button, and Left goes back. Enter is not consumed; it ends the mode and
        ' clears the selection.
        Assert.True(Filter(oTips, Win32.WM_KEYDOWN, Keys.Right))
        Assert.Equal(KeyTipsMode.Keyboard, oTips.Mode)
        Assert.True(oRibbon.AppButton.Selected)
        Assert.False(oPage.RelatedTabButton.Selected)
        Assert.True(Filter(oTips, Win32.WM_KEYDOWN, Keys.Right))
        Assert.True(oPage.RelatedTabButton.Selected)
        Assert.True(Filter(oTips, Win32.WM_KEYDOWN, Keys.Left))
        Assert.True(oRibbon.AppButton.Selected)
        Assert.False(Filter(oTips, Win32.WM_KEYDOWN, Keys.Enter))
        Assert.Equal(KeyTipsMode.None, oTips.Mode)
        Assert.False(oRibbon.AppButton.Selected)
    End Sub

    <Fact>
    Public Sub ClickOrDeactivationCancelsKeyTips()
        Dim oPage As RibbonGroupContainer = Nothing
        Dim oRibbon As Ribbon = KeyTipRibbon(oPage)
        Dim oTips As KeyTipManager = KeyTips(oRibbon)
        oRibbon.ShowKeyTips()
        ' A left press is not consumed but cancels the key tips, and so does the form becoming
        ' inactive.
        Assert.False(Filter(oTips, Win32.WM_LBUTTONDOWN, 1))
        Assert.Equal(KeyTipsMode.None, oTips.Mode)
        oRibbon.ShowKeyTips()
        oRibbon.IsFormActive = False
        Assert.Equal(KeyTipsMode.None, oTips.Mode)
    End Sub

    <Fact>
    Public Sub PopupOrderFollowsTheOpeningOrder()
        Dim oMenu As Popup = ShownPopup(New Point(400, 300))
        Dim oSubMenu As Popup = ShownPopup(New Point(500, 300))
        ' ComparePopupOrder is True when the first popup was opened before the second. It is False
        ' the other way round, or when the widget is not in a popup. HideTopPopup closes only the
        ' popup opened last.
        Assert.True(oManager.ComparePopupOrder(oMenu, oSubMenu))
        Assert.False(oManager.ComparePopupOrder(oSubMenu, oMenu))
        Assert.False(oManager.ComparePopupOrder(oMenu, New Button()))
        Assert.True(oManager.IsWidgetInPopup(oSubMenu))
        oManager.HideTopPopup()
        Assert.False(oManager.IsWidgetInPopup(oSubMenu))
        Assert.True(oMenu.IsShown)
    End Sub
End Class
