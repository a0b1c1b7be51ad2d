' Stand-in for the few Windows API calls the library makes (user32.dll, dwmapi.dll), which this
' machine (Linux, Mono) does not have: each function does the real work through Windows Forms,
' and SetParent also through Mono's own X11 window functions.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Global.Dalletro.Forms.Common

    Public Class Win32

        Public Const WM_KEYDOWN As Integer = &H100
        Public Const WM_SYSKEYDOWN As Integer = &H104
        Public Const WM_SYSCOMMAND As Integer = &H112
        Public Const WM_NCCALCSIZE As Integer = &H83
        Public Const WM_NCHITTEST As Integer = &H84
        Public Const WM_NCPAINT As Integer = &H85
        Public Const WM_NCACTIVATE As Integer = &H86
        Public Const WM_NCLBUTTONDOWN As Integer = &HA1
        Public Const WM_NCRBUTTONDOWN As Integer = &HA4
        Public Const WM_NCMBUTTONDOWN As Integer = &HA7
        Public Const WM_LBUTTONDOWN As Integer = &H201
        Public Const WM_RBUTTONDOWN As Integer = &H204
        Public Const WM_MBUTTONDOWN As Integer = &H207
        Public Const WM_MOUSEWHEEL As Integer = &H20A

        Public Const SC_MINIMIZE As Integer = &HF020
        Public Const SC_MAXIMIZE As Integer = &HF030
        Public Const SC_CLOSE As Integer = &HF060
        Public Const SC_RESTORE As Integer = &HF120

        Public Const HTCAPTION As Integer = 2
        Public Const HTLEFT As Integer = 10
        Public Const HTTOP As Integer = 12
        Public Const HTTOPLEFT As Integer = 13
        Public Const HTTOPRIGHT As Integer = 14
        Public Const HTBOTTOM As Integer = 15
        Public Const HTBOTTOMLEFT As Integer = 16
        Public Const HTBOTTOMRIGHT As Integer = 17

        Public Const WS_EX_TOPMOST As Integer = &H8
        Public Const WS_EX_TOOLWINDOW As Integer = &H80
        Public Const WS_EX_NOACTIVATE As Integer = &H8000000
        Public Const CS_DROPSHADOW As Integer = &H20000

        ' Style bits read by AdjustWindowRectEx.
        Private Const WS_CAPTION As Integer = &HC00000
        Private Const WS_BORDER As Integer = &H800000
        Private Const WS_DLGFRAME As Integer = &H400000
        Private Const WS_THICKFRAME As Integer = &H40000
        Private Const WS_EX_DLGMODALFRAME As Integer = &H1
        Private Const WS_EX_CLIENTEDGE As Integer = &H200

        ' What DwmExtendFrameIntoClientArea returns when desktop composition is off.
        Private Const DWM_E_COMPOSITIONDISABLED As Integer = &H80263001

        ' X11: the XChangeWindowAttributes mask bit for override_redirect.
        Private Const CWOverrideRedirect As Integer = &H200

        Private Declare Function XChangeWindowAttributes Lib "libX11" (ByVal pDisplay As IntPtr, ByVal pWindow As IntPtr, ByVal pValueMask As IntPtr, ByVal pAttributes As IntPtr) As Integer

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure RECT
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer

            Public Sub New(ByVal iLeft As Integer, ByVal iTop As Integer, ByVal iRight As Integer, ByVal iBottom As Integer)
                Left = iLeft
                Top = iTop
                Right = iRight
                Bottom = iBottom
            End Sub

            Public Sub New(ByVal oRect As Rectangle)
                Me.New(oRect.Left, oRect.Top, oRect.Right, oRect.Bottom)
            End Sub

            Public Function ToRectangle() As Rectangle
                Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
            End Function
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure POINT
            Public x As Integer
            Public y As Integer

            Public Sub New(ByVal iX As Integer, ByVal iY As Integer)
                x = iX
                y = iY
            End Sub
        End Structure

        ''' <summary>LParam of WM_NCCALCSIZE when WParam is not zero (rgrc[0..2], lppos).</summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Structure NCCALCSIZE_PARAMS
            Public oProposed As RECT
            Public oBefore1 As RECT
            Public oBefore2 As RECT
            Public pLppos As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure WINDOWPOS
            Public hwnd As IntPtr
            Public hwndInsertAfter As IntPtr
            Public x As Integer
            Public y As Integer
            Public cx As Integer
            Public cy As Integer
            Public flags As Integer
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure WINDOWPLACEMENT
            Public iLength As Integer
            Public iFlags As Integer
            Public iShowCmd As Integer
            Public ptMinPosition As POINT
            Public ptMaxPosition As POINT
            Public rcNormalPosition As RECT
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure DwmMargins
            Public cxLeftWidth As Integer
            Public cxRightWidth As Integer
            Public cyTopHeight As Integer
            Public cyBottomHeight As Integer

            Public Sub New(ByVal iLeft As Integer, ByVal iRight As Integer, ByVal iTop As Integer, ByVal iBottom As Integer)
                cxLeftWidth = iLeft
                cxRightWidth = iRight
                cyTopHeight = iTop
                cyBottomHeight = iBottom
            End Sub
        End Structure

        ''' <summary>
        ''' Delivers the message to the window's WndProc and returns its Result. WM_SYSCOMMAND with
        ''' SC_CLOSE, SC_MINIMIZE, SC_MAXIMIZE or SC_RESTORE closes, minimizes, maximizes or
        ''' restores a form, as the default window procedure does. Zero for an unknown window.
        ''' </summary>
        Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
            Dim oControl As Control = Control.FromHandle(hWnd)

            If oControl Is Nothing Then
                Return IntPtr.Zero
            End If
            If oControl.InvokeRequired Then
                Return CType(oControl.Invoke(New Func(Of IntPtr)(Function() SendMessage(hWnd, Msg, wParam, lParam))), IntPtr)
            End If

            If Msg = WM_SYSCOMMAND AndAlso TypeOf oControl Is Form Then
                Dim oForm As Form = DirectCast(oControl, Form)

                ' The low four bits of the command are used by the system.
                Select Case wParam.ToInt32 And &HFFF0
                    Case SC_CLOSE
                        oForm.Close()
                        Return IntPtr.Zero
                    Case SC_MINIMIZE
                        oForm.WindowState = FormWindowState.Minimized
                        Return IntPtr.Zero
                    Case SC_MAXIMIZE
                        oForm.WindowState = FormWindowState.Maximized
                        Return IntPtr.Zero
                    Case SC_RESTORE
                        oForm.WindowState = FormWindowState.Normal
                        Return IntPtr.Zero
                End Select
            End If

            Dim oMessage As Message = Message.Create(hWnd, Msg, wParam, lParam)
            oControl.WindowTarget.OnMessage(oMessage)
            Return oMessage.Result
        End Function

        ''' <summary>
        ''' Queues the message: SendMessage runs on the window's thread once the caller returns to
        ''' the message loop, unless the window is destroyed first. False for an unknown window.
        ''' </summary>
        Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
            Dim oControl As Control = Control.FromHandle(hWnd)

            If oControl Is Nothing Then
                Return False
            End If

            oControl.BeginInvoke(New MethodInvoker(Sub()
                                                       If oControl.IsHandleCreated AndAlso oControl.Handle = hWnd Then
                                                           SendMessage(hWnd, Msg, wParam, lParam)
                                                       End If
                                                   End Sub))
            Return True
        End Function

        ''' <summary>
        ''' Moves the window under a new parent window, or onto the screen as a top-level window
        ''' when hWndNewParent is IntPtr.Zero. Returns the old parent's handle (Zero when it had
        ''' none or on failure). A form's handle is recreated when it changes between top-level
        ''' and child.
        ''' </summary>
        Public Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
            Dim oChild As Control = Control.FromHandle(hWndChild)
            Dim oNewParent As Control = Nothing

            If oChild Is Nothing Then
                Return IntPtr.Zero
            End If
            If hWndNewParent <> IntPtr.Zero Then
                oNewParent = Control.FromHandle(hWndNewParent)
                If oNewParent Is Nothing Then
                    Return IntPtr.Zero
                End If
            End If

            Dim oOldParent As Control = oChild.Parent

            If Not oNewParent Is oOldParent Then
                If TypeOf oChild Is Form AndAlso Not oNewParent Is Nothing Then
                    DirectCast(oChild, Form).TopLevel = False
                End If
                oChild.Parent = oNewParent
                If TypeOf oChild Is Form AndAlso oNewParent Is Nothing Then
                    DirectCast(oChild, Form).TopLevel = True
                End If
            End If
            If oNewParent Is Nothing AndAlso Not TypeOf oChild Is Form Then
                MoveToX11Root(oChild)
            End If

            If oOldParent Is Nothing Then
                Return IntPtr.Zero
            End If
            Return oOldParent.Handle
        End Function

        ''' <summary>
        ''' SW_HIDE (0) hides the window, any other command shows it (Control.Visible) without
        ''' activating it: under Mono a window that SetParent put on the screen is override-redirect,
        ''' which no window manager focuses. Returns whether the window was visible before.
        ''' </summary>
        Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
            Dim oControl As Control = Control.FromHandle(hWnd)

            If oControl Is Nothing Then
                Return False
            End If

            Dim bWasVisible As Boolean = oControl.Visible
            oControl.Visible = (nCmdShow <> 0)
            Return bWasVisible
        End Function

        ''' <summary>
        ''' Grows the client rectangle to the window rectangle for the given styles: the frame
        ''' (sizing, dialog or thin border), the caption (tool-window caption with
        ''' WS_EX_TOOLWINDOW), the menu bar and the 3-D client edge, measured by SystemInformation.
        ''' </summary>
        Public Shared Function AdjustWindowRectEx(ByRef lpRect As RECT, ByVal dwStyle As Integer, ByVal bMenu As Boolean, ByVal dwExStyle As Integer) As Boolean
            Dim oFrame As Size = Size.Empty

            If (dwStyle And WS_THICKFRAME) <> 0 Then
                oFrame = SystemInformation.FrameBorderSize
            ElseIf (dwStyle And WS_DLGFRAME) <> 0 OrElse (dwExStyle And WS_EX_DLGMODALFRAME) <> 0 Then
                oFrame = SystemInformation.FixedFrameBorderSize
            ElseIf (dwStyle And WS_BORDER) <> 0 Then
                oFrame = SystemInformation.BorderSize
            End If
            If (dwExStyle And WS_EX_CLIENTEDGE) <> 0 Then
                oFrame += SystemInformation.Border3DSize
            End If

            lpRect.Left -= oFrame.Width
            lpRect.Right += oFrame.Width
            lpRect.Top -= oFrame.Height
            lpRect.Bottom += oFrame.Height

            If (dwStyle And WS_CAPTION) = WS_CAPTION Then
                If (dwExStyle And WS_EX_TOOLWINDOW) <> 0 Then
                    lpRect.Top -= SystemInformation.ToolWindowCaptionHeight
                Else
                    lpRect.Top -= SystemInformation.CaptionHeight
                End If
            End If
            If bMenu Then
                lpRect.Top -= SystemInformation.MenuHeight
            End If
            Return True
        End Function

        ''' <summary>
        ''' iShowCmd is SW_SHOWMAXIMIZED (3), SW_SHOWMINIMIZED (2) or SW_SHOWNORMAL (1) from a form's
        ''' WindowState, rcNormalPosition its RestoreBounds (the bounds of any other control).
        ''' False for an unknown window.
        ''' </summary>
        Public Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
            Dim oControl As Control = Control.FromHandle(hWnd)

            If oControl Is Nothing Then
                Return False
            End If

            lpwndpl.iLength = Marshal.SizeOf(GetType(WINDOWPLACEMENT))
            lpwndpl.iFlags = 0
            lpwndpl.iShowCmd = 1
            lpwndpl.ptMinPosition = New POINT(-1, -1)
            lpwndpl.ptMaxPosition = New POINT(-1, -1)
            lpwndpl.rcNormalPosition = New RECT(oControl.Bounds)

            If TypeOf oControl Is Form Then
                Dim oForm As Form = DirectCast(oControl, Form)

                Select Case oForm.WindowState
                    Case FormWindowState.Maximized
                        lpwndpl.iShowCmd = 3
                    Case FormWindowState.Minimized
                        lpwndpl.iShowCmd = 2
                End Select
                lpwndpl.rcNormalPosition = New RECT(oForm.RestoreBounds)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Converts a point from hWndFrom's client coordinates to hWndTo's (IntPtr.Zero is the
        ''' screen). Returns the offset added, horizontal in the low word and vertical in the high
        ''' word; 0 and the point unchanged for an unknown window.
        ''' </summary>
        Public Shared Function MapWindowPoints(ByVal hWndFrom As IntPtr, ByVal hWndTo As IntPtr, ByRef lpPoints As POINT, ByVal cPoints As Integer) As Integer
            Dim oFrom, oTo As System.Drawing.Point

            If Not TryGetClientOrigin(hWndFrom, oFrom) OrElse Not TryGetClientOrigin(hWndTo, oTo) Then
                Return 0
            End If

            Dim dx As Integer = oFrom.X - oTo.X
            Dim dy As Integer = oFrom.Y - oTo.Y

            lpPoints.x += dx
            lpPoints.y += dy
            Return (dy << 16) Or (dx And &HFFFF)
        End Function

        ''' <summary>No desktop compositor here: fails as Windows does with composition off.</summary>
        Public Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef pMarInset As DwmMargins) As Integer
            Return DWM_E_COMPOSITIONDISABLED
        End Function

        ''' <summary>
        ''' Mono's X11 driver keeps a control's window that has no parent window (a WS_CHILD
        ''' window, as every Control's is) under a hidden foster-parent window, as Windows parks it,
        ''' and its own SetParent knows only parents that are controls. The X window is moved to the
        ''' root window here, override-redirect so that the window manager neither frames nor
        ''' focuses it, as Windows neither frames nor activates a child window put on the desktop.
        ''' Nothing is done outside Mono's X11 driver or when the window is there already.
        ''' </summary>
        Private Shared Sub MoveToX11Root(ByVal oControl As Control)
            Const STATIC_FIELD As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic
            Dim oAssembly As [Assembly] = GetType(Control).Assembly
            Dim tXplatUI As Type = oAssembly.GetType("System.Windows.Forms.XplatUI")
            Dim tX11 As Type = oAssembly.GetType("System.Windows.Forms.XplatUIX11")
            Dim tHwnd As Type = oAssembly.GetType("System.Windows.Forms.Hwnd")

            If tXplatUI Is Nothing OrElse tX11 Is Nothing OrElse tHwnd Is Nothing Then
                Return
            End If
            If Not tX11.IsInstanceOfType(tXplatUI.GetField("driver", STATIC_FIELD).GetValue(Nothing)) Then
                Return
            End If

            Dim pDisplay As IntPtr = CType(tX11.GetField("DisplayHandle", STATIC_FIELD).GetValue(Nothing), IntPtr)
            Dim pRoot As IntPtr = CType(tX11.GetField("RootWindow", STATIC_FIELD).GetValue(Nothing), IntPtr)
            Dim oHwnd As Object = tHwnd.GetMethod("ObjectFromHandle").Invoke(Nothing, New Object() {oControl.Handle})
            Dim pWindow As IntPtr = CType(tHwnd.GetField("whole_window", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oHwnd), IntPtr)
            Dim aTree As Object() = New Object() {pDisplay, pWindow, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, 0}

            SyncLock tX11.GetField("XlibLock", STATIC_FIELD).GetValue(Nothing)
                ' XQueryTree(display, window, out root, out parent, out children, out count)
                tX11.GetMethod("XQueryTree", STATIC_FIELD).Invoke(Nothing, aTree)
                If CType(aTree(4), IntPtr) <> IntPtr.Zero Then
                    tX11.GetMethod("XFree", STATIC_FIELD).Invoke(Nothing, New Object() {aTree(4)})
                End If
                If CType(aTree(3), IntPtr) = pRoot Then
                    Return
                End If

                Dim tAttributes As Type = oAssembly.GetType("System.Windows.Forms.XSetWindowAttributes")
                Dim pAttributes As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(tAttributes))
                Try
                    Marshal.StructureToPtr(Activator.CreateInstance(tAttributes), pAttributes, False)
                    Marshal.WriteInt32(pAttributes, Marshal.OffsetOf(tAttributes, "override_redirect").ToInt32, 1)
                    XChangeWindowAttributes(pDisplay, pWindow, New IntPtr(CWOverrideRedirect), pAttributes)
                Finally
                    Marshal.FreeHGlobal(pAttributes)
                End Try
                tX11.GetMethod("XReparentWindow", STATIC_FIELD).Invoke(Nothing, New Object() {pDisplay, pWindow, pRoot, oControl.Left, oControl.Top})
                tX11.GetMethod("XFlush", STATIC_FIELD).Invoke(Nothing, New Object() {pDisplay})
            End SyncLock
        End Sub

        ''' <summary>Screen position of the window's client origin; (0, 0) for IntPtr.Zero.</summary>
        Private Shared Function TryGetClientOrigin(ByVal hWnd As IntPtr, ByRef oOrigin As System.Drawing.Point) As Boolean
            If hWnd = IntPtr.Zero Then
                oOrigin = System.Drawing.Point.Empty
                Return True
            End If

            Dim oControl As Control = Control.FromHandle(hWnd)

            If oControl Is Nothing Then
                Return False
            End If
            oOrigin = oControl.PointToScreen(System.Drawing.Point.Empty)
            Return True
        End Function

    End Class

End Namespace
