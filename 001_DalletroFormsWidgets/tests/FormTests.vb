Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.DalletroForm
Imports SkinnedForm = Dalletro.Forms.DalletroForm.DalletroForm

''' <summary>
''' DalletroForm on real windows under Xvfb (openbox frames them): messages reach it through the
''' Windows API stand-in, as Windows would send them.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Standard WM_NCHITTEST result codes that the tests compare with the form's answers: 1 for the
    ''' client area, 5 for a menu, 11 for the right sizing edge.
    ''' </summary>
    Private Const HTCLIENT As Integer = 1
    Private Const HTMENU As Integer = 5
    Private Const HTRIGHT As Integer = 11

    ''' <summary>
    ''' Builds every form the tests use the same way. It is placed at (40,40) and shown, then
    ''' resized to 420x320 and left alone until it stops moving, so the bounds asserted later hold
    ''' in each test: a 420-wide title bar and a close button at x=397. oSetUp runs before Show, so
    ''' settings such as UseSkin or IntegrateRibbon are in place before the window is first laid
    ''' out.
    ''' </summary>
    Private Shared Function NewShownForm(Optional ByVal oSetUp As Action(Of SkinnedForm) = Nothing) As SkinnedForm
        AnswerPromptsNo()
        Dim oForm As New SkinnedForm()
        oForm.Text = "Skinned"
        oForm.StartPosition = FormStartPosition.Manual
        oForm.Location = New Point(40, 40)
        oForm.Size = New Size(400, 300)
        If oSetUp IsNot Nothing Then oSetUp(oForm)
        oForm.Show()
        ' The result of WaitFor is not checked here. If the form is still hidden after the default
        ' 3000 ms, the resize below runs anyway.
        WaitFor(Function() oForm.Visible)
        ' A user's first drag of the frame: the theme lays out on the window's own client area.
        oForm.Size = New Size(420, 320)
        ' Only a skinned form must reach a client width of 420. With UseSkin off, the system frame
        ' keeps ClientSize smaller than Size, so only Width is awaited.
        WaitFor(Function() oForm.Width = 420 AndAlso (Not oForm.UseSkin OrElse oForm.ClientSize.Width = 420))
        ' The window manager may still move the window: wait until it stays put.
        Dim oAt As Point = oForm.PointToScreen(Point.Empty)
        Dim oStill As Stopwatch = Stopwatch.StartNew()
        ' Each pass compares the client origin, in screen coordinates, with the last one seen and
        ' restarts the stopwatch if it moved. The wait ends after 150 ms without a move, or at
        ' WaitFor's 3000 ms limit.
        WaitFor(Function()
                    If oForm.PointToScreen(Point.Empty) <> oAt Then
                        oAt = oForm.PointToScreen(Point.Empty)
                        oStill.Restart()
                    End If
                    Return oStill.ElapsedMilliseconds > 150
                End Function)
        Return oForm
    End Function

    ''' <summary>
    ''' Pumps the message queue every 10 ms until fDone is true or iMs has passed, then checks fDone
    ''' once more so that a condition met right at the deadline still counts. Tests assert on the
    ''' result, and WaitFor(Function() False, 300) serves as a plain 300 ms pump.
    ''' </summary>
    Private Shared Function WaitFor(ByVal fDone As Func(Of Boolean), Optional ByVal iMs As Integer = 3000) As Boolean
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If fDone() Then Return True
            Threading.Thread.Sleep(10)
        Loop While oWatch.ElapsedMilliseconds < iMs
        Return fDone()
    End Function

    Private Shared Function Send(ByVal oForm As Form, ByVal iMsg As Integer, ByVal iWParam As Integer, ByVal oPt As Point) As Integer
        ' Packs the point into lParam the way mouse and hit-test messages carry it: Y in the high
        ' word, X in the low word, masked so a negative X cannot spill into Y. For (200,12) that
        ' is 12 << 16 Or 200 = 786632.
        Return Win32.SendMessage(oForm.Handle, iMsg, New IntPtr(iWParam), New IntPtr((oPt.Y << 16) Or (oPt.X And &HFFFF))).ToInt32()
    End Function

    ''' <summary>A press and release on a point of the form, the pointer moving there first.</summary>
    Private Shared Sub ClickAt(ByVal oForm As Form, ByVal oPt As Point)
        ' WM_MOUSEMOVE comes first so the button under the pointer becomes hot. Then
        ' WM_LBUTTONDOWN (with MK_LBUTTON in wParam) and WM_LBUTTONUP follow; a press only acts on
        ' the hot button.
        Send(oForm, &H200, 0, oPt)
        Send(oForm, &H201, 1, oPt)
        Send(oForm, &H202, 0, oPt)
    End Sub

    Private Shared Function HitTest(ByVal oForm As Form, ByVal x As Integer, ByVal y As Integer) As Integer
        ' WM_NCHITTEST takes screen coordinates, so the client point is converted first. On a
        ' skinned form the client origin is the window origin, so x and y are window coordinates
        ' as well.
        Return Send(oForm, Win32.WM_NCHITTEST, 0, oForm.PointToScreen(New Point(x, y)))
    End Function

    Private Shared Function Paint(ByVal oForm As SkinnedForm) As Bitmap
        ' Draws the frame through the theme straight into a bitmap of the client size, so pixel
        ' checks need no screen capture. A new Bitmap starts fully transparent, so anything the
        ' theme leaves undrawn reads back with alpha 0.
        Dim oBitmap As New Bitmap(oForm.ClientSize.Width, oForm.ClientSize.Height)
        Using g As Graphics = Graphics.FromImage(oBitmap)
            oForm.Theme.DrawForm(g, oForm, oForm.ClientRectangle)
        End Using
        Return oBitmap
    End Function

    Private Shared Function Center(ByVal oRect As Rectangle) As Point
        ' Integer division rounds down: the close button at (397,2,21,21) gives (407,12).
        Return New Point(oRect.Left + oRect.Width \ 2, oRect.Top + oRect.Height \ 2)
    End Function

    <Fact>
    Public Sub SkinnedFrameGivesWholeWindowToClientWithRoundedRegion()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' The skinned window has no system frame, so client size equals window size, 420x320.
            ' The display rectangle is inset by a 3-pixel border on the left, right and bottom and
            ' by the 25-pixel title bar on top: 3+414+3 = 420 and 25+292+3 = 320. The close button
            ' leaves 2 pixels at the right: 397+21+2 = 420.
            Assert.Equal(oForm.Size, oForm.ClientSize)
            Assert.Equal(New Rectangle(0, 0, 420, 25), oForm.TitleBarBounds)
            Assert.Equal(New Rectangle(397, 2, 21, 21), oForm.CloseButton.Bounds)
            Assert.Equal(New Rectangle(3, 25, 414, 292), oForm.DisplayRectangle)
            ' The region leaves out the very corner, so (0,0) lies outside it while (10,10) lies
            ' inside.
            Assert.False(oForm.Region.IsVisible(0, 0))
            Assert.True(oForm.Region.IsVisible(10, 10))
            Using oBitmap As Bitmap = Paint(oForm)
                Dim oTable As New O2k7blueColorTable()
                ' x=2 falls in the left border, which the test expects in the inactive colour.
                ' (200,12) in the title bar must differ from (200,100) in the body.
                Assert.Equal(oTable.InactiveBorderColor.ToArgb(), oBitmap.GetPixel(2, 100).ToArgb())
                Assert.NotEqual(oBitmap.GetPixel(200, 12).ToArgb(), oBitmap.GetPixel(200, 100).ToArgb())
            End Using
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TitleShowsTextExtendedTextAndIcon()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' The default ExtendedText is a hidden string: empty here.
            Assert.Equal(String.Empty, oForm.ExtendedText)
            ' Counts TextChanged. Setting Text raises it once and the first ExtendedText
            ' assignment once more, while assigning the same ExtendedText again must not raise it,
            ' giving 2.
            Dim iChanged As Integer
            AddHandler oForm.TextChanged, Sub() iChanged += 1
            Dim oBare As Bitmap = Paint(oForm)
            oForm.Text = "Orders"
            oForm.ExtendedText = "Customer list"
            oForm.ExtendedText = "Customer list"
            Assert.Equal(2, iChanged)
            Dim oTitled As Bitmap = Paint(oForm)
            oForm.ShowIcon = False
            Dim oNoIcon As Bitmap = Paint(oForm)
            ' True when any pixel of r differs between the two bitmaps. Every pixel is read with
            ' GetPixel, so r is kept to the areas of interest: the title text area and the icon's
            ' bounds.
            Dim fDiffers = Function(a As Bitmap, b As Bitmap, r As Rectangle) Enumerable.Range(r.Left, r.Width).Any(Function(x) Enumerable.Range(r.Top, r.Height).Any(Function(y) a.GetPixel(x, y) <> b.GetPixel(x, y)))
            Assert.True(fDiffers(oBare, oTitled, New Rectangle(30, 3, 320, 18)))
            Assert.True(fDiffers(oTitled, oNoIcon, oForm.IconBounds))
            ' Assigning Nothing reads back as an empty string, not Nothing.
            oForm.ExtendedText = Nothing
            Assert.Equal(String.Empty, oForm.ExtendedText)
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CaptionButtonsMinimizeRestoreMaximizeAndClose()
        ' There is no Try/Finally here because the last step closes the form through its own close
        ' button and waits for FormClosed and disposal. The clicks go to the window handle by
        ' SendMessage, so they reach the buttons even while the window is minimized.
        Dim oForm As SkinnedForm = NewShownForm()
        Dim bClosed As Boolean
        AddHandler oForm.FormClosed, Sub() bClosed = True
        ClickAt(oForm, Center(oForm.MinButton.Bounds))
        Assert.True(WaitFor(Function() oForm.WindowState = FormWindowState.Minimized))
        ' While the form is minimized, the max button becomes a restore button. Clicking it brings
        ' back the normal state and the 420x320 size set by NewShownForm.
        Assert.Equal(TitleBarButtonType.Restore, oForm.MaxButton.ButtonType)
        ClickAt(oForm, Center(oForm.MaxButton.Bounds))
        Assert.True(WaitFor(Function() oForm.WindowState = FormWindowState.Normal))
        Assert.Equal(New Size(420, 320), oForm.Size)
        ClickAt(oForm, Center(oForm.MaxButton.Bounds))
        ' Mono 6.8 on 64-bit never reports Maximized: the window fills the screen, WindowState stays
        ' Normal.
        Assert.True(WaitFor(Function() oForm.Width >= Screen.PrimaryScreen.WorkingArea.Width))
        ' Filling the screen keeps the frame skinned: client and window sizes stay equal, and the
        ' title bar spans the whole client width.
        Assert.Equal(oForm.Size, oForm.ClientSize)
        Assert.Equal(oForm.ClientSize.Width, oForm.TitleBarBounds.Width)
        ClickAt(oForm, Center(oForm.CloseButton.Bounds))
        Assert.True(WaitFor(Function() bClosed AndAlso oForm.IsDisposed))
    End Sub

    <Fact>
    Public Sub HitTestsMoveResizeAndSystemMenu()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' The points are window coordinates of the 420x320 form. (1,150) and (418,150) lie in
            ' the side edges, (150,1) in the top edge (which wins over the title bar there), and
            ' (150,318) in the bottom edge. (410,310) is 10 pixels from both the right and the
            ' bottom, so the corner zone reaches further in than the single edges do. (10,10) is
            ' on the icon.
            Assert.Equal(Win32.HTCAPTION, HitTest(oForm, 200, 12))
            Assert.Equal(Win32.HTLEFT, HitTest(oForm, 1, 150))
            Assert.Equal(HTRIGHT, HitTest(oForm, 418, 150))
            Assert.Equal(Win32.HTTOP, HitTest(oForm, 150, 1))
            Assert.Equal(Win32.HTBOTTOM, HitTest(oForm, 150, 318))
            Assert.Equal(Win32.HTBOTTOMRIGHT, HitTest(oForm, 410, 310))
            Assert.Equal(HTMENU, HitTest(oForm, 10, 10))
            Assert.Equal(HTCLIENT, HitTest(oForm, 200, 150))
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ActivationRepaintsTitleInActiveColours()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            Dim oTable As New O2k7blueColorTable()
            ' wParam 1 activates the frame and the form returns 1. The left border then paints in
            ' ActiveInsideBorderColor, and wParam 0 turns it back to InactiveBorderColor.
            Assert.Equal(1, Send(oForm, Win32.WM_NCACTIVATE, 1, Point.Empty))
            Assert.True(oForm.IsActive)
            Using oBitmap As Bitmap = Paint(oForm)
                Assert.Equal(oTable.ActiveInsideBorderColor.ToArgb(), oBitmap.GetPixel(2, 100).ToArgb())
            End Using
            Send(oForm, Win32.WM_NCACTIVATE, 0, Point.Empty)
            Assert.False(oForm.IsActive)
            Using oBitmap As Bitmap = Paint(oForm)
                Assert.Equal(oTable.InactiveBorderColor.ToArgb(), oBitmap.GetPixel(2, 100).ToArgb())
            End Using
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NonClientSizeFromWindowPosOrProposedRect()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' wParam 1 tells the form that lParam points to NCCALCSIZE_PARAMS, so both structures
            ' go into unmanaged memory. WINDOWPOS is copied first so that its pointer is valid
            ' before it is stored in pLppos.
            Dim oParams As New Win32.NCCALCSIZE_PARAMS()
            Dim oPos As New Win32.WINDOWPOS() With {.x = 10, .y = 20, .cx = 300, .cy = 200}
            Dim pPos As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(oPos))
            Dim pParams As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(oParams))
            Try
                Marshal.StructureToPtr(oPos, pPos, False)
                oParams.oProposed = New Win32.RECT(10, 20, 310, 220)
                oParams.pLppos = pPos
                Marshal.StructureToPtr(oParams, pParams, False)
                ' The form returns 0 and leaves the proposed rectangle unchanged, so the whole
                ' window is client area. RECT holds left, top, right, bottom, so (10,20,310,220)
                ' reads back as the Rectangle (10,20,300,200).
                Assert.Equal(0, Win32.SendMessage(oForm.Handle, Win32.WM_NCCALCSIZE, New IntPtr(1), pParams).ToInt32())
                oParams = Marshal.PtrToStructure(Of Win32.NCCALCSIZE_PARAMS)(pParams)
                Assert.Equal(New Rectangle(10, 20, 300, 200), oParams.oProposed.ToRectangle())
                ' Mono sends no WINDOWPOS: the proposed rectangle is the window's.
                oParams.oProposed = New Win32.RECT(0, 0, 420, 320)
                oParams.pLppos = IntPtr.Zero
                Marshal.StructureToPtr(oParams, pParams, False)
                ' With no WINDOWPOS the test expects the same answer, and also expects oBefore1 to
                ' hold the window rectangle.
                Win32.SendMessage(oForm.Handle, Win32.WM_NCCALCSIZE, New IntPtr(1), pParams)
                oParams = Marshal.PtrToStructure(Of Win32.NCCALCSIZE_PARAMS)(pParams)
                Assert.Equal(New Rectangle(0, 0, 420, 320), oParams.oProposed.ToRectangle())
                Assert.Equal(New Rectangle(0, 0, 420, 320), oParams.oBefore1.ToRectangle())
            Finally
                ' Both buffers are freed even when an assertion fails.
                Marshal.FreeHGlobal(pParams)
                Marshal.FreeHGlobal(pPos)
            End Try
            ' A skinned form's client size is its window size: no system frame is added.
            oForm.ClientSize = New Size(380, 260)
            Assert.True(WaitFor(Function() oForm.ClientSize = New Size(380, 260)))
            Assert.Equal(New Size(380, 260), oForm.Size)
            ' Minimized and back: GetWindowPlacement tells the state on WM_WINDOWPOSCHANGED.
            oForm.WindowState = FormWindowState.Minimized
            Assert.True(WaitFor(Function() oForm.WindowState = FormWindowState.Minimized))
            oForm.WindowState = FormWindowState.Normal
            Assert.True(WaitFor(Function() oForm.WindowState = FormWindowState.Normal))
            ' After minimizing and restoring, the 380x260 size set above is kept rather than reset
            ' to 420x320.
            Assert.Equal(New Size(380, 260), oForm.Size)
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UseSkinOffKeepsSystemFrame()
        ' UseSkin is set before Show through NewShownForm's setup, so the form first appears with
        ' the system frame. It has no region, its display rectangle equals its client rectangle,
        ' and its client area is smaller than the window in both directions.
        Dim oForm As SkinnedForm = NewShownForm(Sub(f) f.UseSkin = False)
        Try
            Assert.Null(oForm.Region)
            Assert.Equal(oForm.ClientRectangle, oForm.DisplayRectangle)
            Assert.True(oForm.ClientSize.Width < oForm.Width)
            Assert.True(oForm.ClientSize.Height < oForm.Height)
            ' The system frame answers hit tests and the title's buttons are not tracked.
            Send(oForm, &H200, 0, Center(oForm.CloseButton.Bounds))
            Assert.Null(oForm.HotButton)
            ' Turning the skin on while the form is shown gives it a region at once and makes
            ' (200,12) a caption hit.
            oForm.UseSkin = True
            Assert.NotNull(oForm.Region)
            Assert.Equal(Win32.HTCAPTION, HitTest(oForm, 200, 12))
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IntegrateRibbonLeavesTitleToRibbon()
        Dim oRibbon As New Ribbon.Ribbon()
        ' The ribbon is joined before Show, so the form lays out around it from the start. The
        ' title area is 28 pixels high, and the display rectangle starts at y=3 rather than below
        ' a title bar: 3+314+3 = 320.
        Dim oForm As SkinnedForm = NewShownForm(Sub(f) f.IntegrateRibbon = oRibbon)
        Try
            Assert.Same(oForm, oRibbon.GetForm())
            Assert.Equal(New Rectangle(0, 0, 420, 28), oForm.TitleBarBounds)
            Assert.Equal(New Rectangle(3, 3, 414, 314), oForm.DisplayRectangle)
            ' The ribbon tracks the caption buttons; the form's icon opens no menu.
            Send(oForm, &H200, 0, Center(oForm.CloseButton.Bounds))
            Assert.Null(oForm.HotButton)
            ' With a ribbon, the icon spot (10,10) answers HTCAPTION instead of HTMENU.
            Assert.Equal(Win32.HTCAPTION, HitTest(oForm, 10, 10))
            ' WM_NCACTIVATE is passed on to the ribbon's IsFormActive, in both directions.
            Send(oForm, Win32.WM_NCACTIVATE, 0, Point.Empty)
            Assert.False(oRibbon.IsFormActive)
            Send(oForm, Win32.WM_NCACTIVATE, 1, Point.Empty)
            Assert.True(oRibbon.IsFormActive)
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IntegrateStatusBarKeepsGripResize()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' The status bar is joined after Show. The display rectangle then grows by 2 pixels in
            ' height, and the corner at (405,305), 15 pixels from the right and the bottom, still
            ' answers HTBOTTOMRIGHT.
            Dim oBefore As Rectangle = oForm.DisplayRectangle
            oForm.IntegrateStatusBar = New Widgets.StatusBar()
            Assert.Equal(oBefore.Height + 2, oForm.DisplayRectangle.Height)
            Assert.Equal(Win32.HTBOTTOMRIGHT, HitTest(oForm, 405, 305))
            ' y=318 lies within the last 3 rows of the 320-pixel form, where a bottom border would
            ' be painted.
            Using oBitmap As Bitmap = Paint(oForm)
                ' No bottom border under a status bar.
                Assert.Equal(0, oBitmap.GetPixel(200, 318).A)
            End Using
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CaptionPressCancelsWhenPointerLeavesButton()
        Dim oForm As SkinnedForm = NewShownForm()
        Try
            ' The move makes the minimize button hot and the press marks it down. Moving to
            ' (200,150) in the client area with the button still held (wParam 1) clears both.
            Send(oForm, &H200, 0, Center(oForm.MinButton.Bounds))
            Assert.Same(oForm.MinButton, oForm.HotButton)
            Send(oForm, &H201, 1, Center(oForm.MinButton.Bounds))
            Assert.True(oForm.IsLButtonDown)
            Send(oForm, &H200, 1, New Point(200, 150))
            Assert.Null(oForm.HotButton)
            Assert.False(oForm.IsLButtonDown)
            ' Releasing over the button after the cancel does nothing. The 300 ms pump gives any
            ' minimize time to happen, and the state must still be Normal.
            Send(oForm, &H202, 0, Center(oForm.MinButton.Bounds))
            WaitFor(Function() False, 300)
            Assert.Equal(FormWindowState.Normal, oForm.WindowState)
        Finally
            oForm.Close()
        End Try
    End Sub
End Class
