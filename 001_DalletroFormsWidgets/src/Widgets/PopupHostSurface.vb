Imports System.ComponentModel


Imports System.Windows.Forms
Imports System.Drawing
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Common

Namespace Widgets
    ''' <summary>
    ''' Class representing host surface which is used to display popup controls and their children.
    ''' </summary>
    ''' <remarks>Host surface represents Windows window which can be displayed above other controls and windows.</remarks>
    ''' <example>The following example shows how to create Popup and pass it to this class as root widget:
    ''' <code lang="VB">
    ''' Dim oPopup as Popup = New Popup
    ''' oPopup.LayoutSystem=New DockLayoutSystem
    ''' 
    ''' ' Event: 
    ''' Private Sub ShowPopup_Click(sender as object,e as Dalletro.Forms.Widgets.Widgets.ClickEventArgs) Handles ShowPopup.Click
    '''	ShowPopup.Popup=oPopup
    '''	oPopup.Show(...)
    ''' End Sub
    ''' </code>
    ''' </example>
    ''' <seealso cref="Dalletro.Forms.Widgets.Widgets.Popup"></seealso>
    ''' <seealso cref="HostSurfaceBase"></seealso>
    <Designer(GetType(Design.PopupSurfaceDesigner))> _
    <System.ComponentModel.LicenseProvider(GetType(ProductLicenseProvider))> _
    <ToolboxItem(False)> _
    Public Class PopupHostSurface
        Inherits HostSurfaceBase

        ''' <summary>Popup resize type</summary> 
        Protected oResizeType As PopupResizeType = PopupResizeType.Both

        ''' <summary>Rectangle reserved for resize grip to which we resize the popup</summary> 
        Protected oResizeRect As Rectangle

        ''' <summary>Flag, indicating whether the popup is currently shown</summary> 
        Protected bIsShown As Boolean = False

        ''' <summary>Flag, indicating whether user currently resizes the popup</summary> 
        Protected bResizing As Boolean = False

        ''' <summary>Last mouse resize position</summary> 
        Protected oLastMousePos As Point

        ''' <summary>Event which is raised when popup is closing</summary>
        Public Event Closing(ByVal sender As Object, _
           ByVal e As System.EventArgs)

        ''' <summary>
        ''' Border outline drawn last in OnPaint when True, so it sits on top of the container and
        ''' the resize area.
        ''' </summary>
        Protected bShowBorder As Boolean = True

        ''' <summary>
        ''' Gets or sets the value indicating whether to show border
        ''' </summary>
        Public Property ShowBorder() As Boolean
            Get
                Return bShowBorder
            End Get
            Set(ByVal value As Boolean)
                ' Invalidate only on a real change, so setting the same value again does not
                ' repaint.
                If bShowBorder <> value Then
                    bShowBorder = value
                    Invalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Leaves MainContainer unset. OnPaint and OnKeyDown tolerate that, but ShowAnimated with
        ''' bAdjustSize needs MainContainer set first.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Links both ways: the root widget's HostSurface points back to this surface. oRootWidget
        ''' must not be Nothing.
        ''' </summary>
        Public Sub New(ByVal oRootWidget As ContainerBase)
            oParentContainer = oRootWidget
            oParentContainer.HostSurface = Me
        End Sub

        ''' <summary>
        ''' Hidden from designer serialization. The setter dereferences the value, so it must not be
        ''' Nothing; use SetMainContainer to detach.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Overrides Property MainContainer() As ContainerBase
            Get
                Return oParentContainer
            End Get
            Set(ByVal value As ContainerBase)
                oParentContainer = CType(value, ContainerBase)
                oParentContainer.HostSurface = Me
            End Set
        End Property

        ''' <summary>Gets bool value indicating whether popup is shown.</summary>
        Public ReadOnly Property IsShown() As Boolean
            Get
                Return bIsShown
            End Get
        End Property

        ''' <summary>Gets or sets resize type which is permitted for current popup.</summary>
        Public Property ResizeType() As PopupResizeType
            Get
                Return oResizeType
            End Get
            Set(ByVal Value As PopupResizeType)
                ' Calls OnResize because GetParentContainerRectangle depends on the resize type,
                ' so the container layout must be redone.
                oResizeType = Value
                OnResize(New EventArgs)
            End Set
        End Property

        ''' <summary>Passes key down to the popup.</summary>
        ''' <param name="e">Event parameter.</param>
        Friend Sub ProcessKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            ' Entry point for PopupManager's message filter, which forwards key messages to the
            ' top popup on the stack.
            Me.OnKeyDown(e)
        End Sub

        ''' <summary>Raises KeyDown event.</summary>
        ''' <param name="e">Event parameter.</param>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            ' The fallback to the root container is stored, so later keys also go to the root
            ' until focus moves elsewhere.
            If oFocusedWidget Is Nothing AndAlso Not oParentContainer Is Nothing Then
                ' Set focus on the root container if none
                oFocusedWidget = oParentContainer
            End If
            If Not oFocusedWidget Is Nothing Then
                oFocusedWidget.OnKeyDown(e)
            End If
        End Sub

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' Base handling runs first; the checks below only add messages after default
            ' processing.
            MyBase.WndProc(m)
            'keeping the popup frame drawn as active
            If bIsShown Then
                If m.Msg = 134 Then
                    If m.WParam.Equals(IntPtr.Zero) Then
                        ' SendMessage is synchronous, so this override runs again for the sent
                        ' message. Its nonzero wParam stops the recursion.
                        Win32.SendMessage(Handle, 134, 1, IntPtr.Zero)
                    End If
                ElseIf m.Msg = 28 Then '28 - WM_ACTIVATEAPP
                    ' A zero wParam here means the application is being deactivated, so the popup
                    ' is hidden. HidePopup clears bIsShown first, so the posted message is not
                    ' intercepted by the branch above.
                    If m.WParam.Equals(IntPtr.Zero) Then
                        HidePopup()
                        Win32.PostMessage(Handle, 134, CType(0, IntPtr), IntPtr.Zero)
                    End If
                End If
            End If

        End Sub

        ''' <summary>Displays popup.</summary>
        ''' <param name="oEffect">Animation effect to play on popup.</param>
        ''' <param name="bAdjustSize">Flag, indicating whether show will readjust popup size.</param>
        ''' <param name="oParent">Popup parent handle, used when showing popup, which defines position of the popup.</param>
        Public Sub ShowAnimated(ByVal oEffect As PopupAnimationEffect, ByVal bAdjustSize As Boolean, ByVal oParent As IntPtr)
            ' In the designer the surface is parented to the root control's parent so it appears
            ' on the design surface. At run time the parent is cleared, so the popup is a
            ' top-level window.
            If DesignMode Then
                Dim ohost As System.ComponentModel.Design.IDesignerHost = _
                CType(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
                If Not ohost Is Nothing Then
                    Dim ocontrol As Control = CType(ohost.RootComponent, Control)
                    If Not ocontrol Is Nothing AndAlso Not ocontrol.Parent Is Nothing Then
                        If Not oParentContainer Is Nothing AndAlso TypeOf (oParentContainer) Is ContextMenu Then
                            Me.Location = New Point(25, 50)
                        End If
                        Win32.SetParent(Me.Handle, ocontrol.Parent.Handle)
                    End If
                End If
            Else
                Win32.SetParent(Me.Handle, System.IntPtr.Zero)
            End If

            ' Marked shown and registered with the manager before the window is shown. WndProc and
            ' the outside-click filter then apply from the first message.
            bIsShown = True
            ToolkitManager.GetInstance.PopupManager.AddPopup(Me)

            ' The size comes from the root container's preferred size, so MainContainer must be
            ' set when bAdjustSize is True.
            If bAdjustSize Then
                Dim g As Graphics = CreateGraphics()
                Dim oSize As Size = oParentContainer.GetPreferedSize(g)
                Me.Size = oSize
            End If

            Win32.ShowWindow(Handle, 1)
        End Sub

        ''' <summary>Resizes popup and its child(ren).</summary>
        ''' <param name="oNewSize">New size to set popups to.</param>
        Private Sub ResizePopup(ByVal oNewSize As Size)
            Dim bResize As Boolean = True
            If Not oParentContainer Is Nothing Then
                ' Only a Popup root with a ResizableWidget takes part. The surface size change is
                ' applied to that widget as the same delta.
                Dim oPopup As Popup = TryCast(oParentContainer, Popup)
                If Not oPopup Is Nothing AndAlso Not oPopup.ResizableWidget Is Nothing Then
                    Dim oOrigSize As Size = oPopup.ResizableWidget.CurrentSize
                    ' Example: widget 200x100, surface 210x120, new size 250x150 gives the widget
                    ' 240x130.
                    Dim oFullSize As Size = New Size(oOrigSize.Width + oNewSize.Width - MyBase.Size.Width, oOrigSize.Height + oNewSize.Height - MyBase.Size.Height)
                    ' If either dimension would fall below the widget's minimum, neither the
                    ' widget nor the surface changes size.
                    If oFullSize.Width < oPopup.ResizableWidget.GetMinimumSize(Nothing).Width OrElse _
                    oFullSize.Height < oPopup.ResizableWidget.GetMinimumSize(Nothing).Height Then
                        bResize = False
                    Else
                        oPopup.ResizableWidget.CurrentSize = oFullSize
                    End If
                End If
            End If
            If bResize Then
                MyBase.Size = oNewSize
            End If
        End Sub

        ''' <summary>A press on the grip starts resizing; the root container does not see it.</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            If oResizeType <> PopupResizeType.None AndAlso oResizeRect.Contains(e.Location) Then
                bResizing = True
                oLastMousePos = e.Location
            Else
                MyBase.OnMouseDown(e)
            End If
        End Sub

        ''' <summary>While resizing, the popup follows the pointer; Vertical keeps the width.</summary>
        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            If bResizing Then
                Dim iDeltaX As Integer = If(oResizeType = PopupResizeType.Both, e.X - oLastMousePos.X, 0)
                ResizePopup(New Size(Width + iDeltaX, Height + e.Y - oLastMousePos.Y))
                oLastMousePos = e.Location
            Else
                MyBase.OnMouseMove(e)
            End If
        End Sub

        ''' <summary>The grip is the strip left under the container's rectangle.</summary>
        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            MyBase.OnResize(e)
            Dim oContainerRect As Rectangle = GetParentContainerRectangle()
            oResizeRect = New Rectangle(ClientRectangle.Left, oContainerRect.Bottom, ClientRectangle.Width, ClientRectangle.Bottom - oContainerRect.Bottom)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            If bResizing Then
                bResizing = False
            End If
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>Gets popup region.</summary>
        ''' <returns>Points of the popup outline.</returns>
        Private Function GetPopupPolygon() As Point()
            ' A RibbonGroup outline cuts all four corners by 2 px. Other popups cut the top
            ' corners by 1 px and the bottom corners by 2 px.
            If Not oParentContainer Is Nothing AndAlso TypeOf oParentContainer Is Ribbon.RibbonGroup Then
                Return New Point() {New Point(ClientRectangle.Left, ClientRectangle.Top + 2), New Point(ClientRectangle.Left + 2, ClientRectangle.Top), _
                                     New Point(ClientRectangle.Right - 3, ClientRectangle.Top), New Point(ClientRectangle.Right - 1, ClientRectangle.Top + 2), _
                                     New Point(ClientRectangle.Right - 1, ClientRectangle.Bottom - 3), New Point(ClientRectangle.Right - 3, ClientRectangle.Bottom - 1), _
                                     New Point(ClientRectangle.Left + 2, ClientRectangle.Bottom - 1), New Point(ClientRectangle.Left, ClientRectangle.Bottom - 3)}
            Else
                Return New Point() {New Point(ClientRectangle.X + 1, ClientRectangle.Y), New Point(ClientRectangle.Right - 1, ClientRectangle.Y), _
                                     New Point(ClientRectangle.Right, ClientRectangle.Y + 1), New Point(ClientRectangle.Right, ClientRectangle.Bottom - 2), _
                                     New Point(ClientRectangle.Right - 2, ClientRectangle.Bottom), New Point(ClientRectangle.X + 2, ClientRectangle.Bottom), _
                                     New Point(ClientRectangle.X, ClientRectangle.Bottom - 2), New Point(ClientRectangle.X, ClientRectangle.Y + 1)}
            End If
        End Function

        Private Sub SetPopupRegion()
            ' The old region is disposed only after the new one is assigned, so the control never
            ' holds a disposed region.
            Dim oOldRgn As Region = Region
            Dim oPath As New Drawing2D.GraphicsPath
            oPath.AddPolygon(GetPopupPolygon)
            Region = New Region(oPath)
            If Not oOldRgn Is Nothing Then
                oOldRgn.Dispose()
            End If
        End Sub

        ''' <summary>Hides the popup.</summary>
        Public Sub HidePopup()
            ' IsShown is already False when Closing handlers run. The surface also leaves
            ' PopupManager, whoever hides it, so a hidden popup no longer takes the keys.
            bIsShown = False
            RaiseEvent Closing(Me, System.EventArgs.Empty)
            Hide()
            ToolkitManager.GetInstance.PopupManager.RemovePopup(Me)
        End Sub

        Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
            Get
                Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams

                ' In the designer the surface must be a child window to be hosted. At run time it
                ' has no parent. No-activate keeps focus on the owner form, the tool window style
                ' keeps it off the taskbar, and topmost keeps it above other windows; the class
                ' style adds a drop shadow.
                If Me.DesignMode Then
                    cp.Style = (cp.Style Or &H40000000) 'WS_CHILD
                Else
                    cp.Parent = IntPtr.Zero
                    cp.ExStyle = cp.ExStyle Or Win32.WS_EX_NOACTIVATE Or Win32.WS_EX_TOOLWINDOW Or Win32.WS_EX_TOPMOST
                    cp.ClassStyle = (cp.ClassStyle Or Win32.CS_DROPSHADOW)
                End If
                Return cp
            End Get
        End Property

        ''' <summary>Sets the value of parent container.</summary>
        ''' <param name="NewWidget">New value for the parent container to set.</param>
        Friend Sub SetMainContainer(ByVal NewWidget As ContainerBase)
            ' Unlike the MainContainer setter, this accepts Nothing to detach. The old container's
            ' HostSurface is left untouched.
            If NewWidget Is Nothing Then
                oParentContainer = Nothing
            Else
                oParentContainer = NewWidget
                oParentContainer.HostSurface = Me
            End If
        End Sub

        ''' <summary>Gets parent container rectangle.</summary>
        ''' <returns>Rectangle available to the parent container.</returns>
        Protected Overrides Function GetParentContainerRectangle() As System.Drawing.Rectangle

            ' The bottom strip of the client area is reserved for the resize grip: 6 px for
            ' Vertical and 10 px for Both. Example: client height 200 with Both leaves 190 for the
            ' container.
            Select Case oResizeType
                Case PopupResizeType.Vertical
                    Return New Rectangle(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Width, ClientRectangle.Height - 6)
                Case PopupResizeType.None
                    Return ClientRectangle
                Case PopupResizeType.Both
                    Return New Rectangle(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Width, ClientRectangle.Height - 10)
            End Select
        End Function

        ''' <summary>Raises Paint event.</summary>
        ''' <param name="e">Event parameter.</param>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Paint order: container first, then the resize area, then the border.
            If Not oParentContainer Is Nothing Then
                Dim arg As PaintWidgetArgs = New PaintWidgetArgs(e.Graphics, e.ClipRectangle, ToolkitManager.GetInstance.Renderer)
                oParentContainer.OnPaint(arg)
            End If
            ToolkitManager.GetInstance.Renderer.DrawPopupResizeArea(e.Graphics, oResizeRect, oResizeType)
            If bShowBorder Then
                e.Graphics.DrawPolygon(ToolkitManager.GetInstance.Renderer.GetBorderPen, DrawingHelpers.GetOnePixRoundedPolygon(ClientRectangle))
            End If
        End Sub

        ''' <summary>Draws resize dots for resize feature.</summary>
        Private Sub DrawResizeDots(ByVal x As Integer, ByVal y As Integer, ByVal g As Graphics, ByVal oDarkBrush As SolidBrush, ByVal oLightBrush As SolidBrush)
            ' The dark square is offset by 1,1 and drawn first, then the light square on top,
            ' giving a shadowed dot.
            g.FillRectangle(oDarkBrush, New Rectangle(x + 1, y + 1, 2, 2))
            g.FillRectangle(oLightBrush, New Rectangle(x, y, 2, 2))
        End Sub
    End Class

    ''' <summary>
    ''' Stack of open popup surfaces, with the most recently shown on top. It acts as an application
    ''' message filter while popups or a tooltip are active.
    ''' </summary>
    Public Class PopupManager
        Inherits Stack(Of PopupHostSurface)
        Implements IMessageFilter

        ''' <summary>
        ''' Guards registration so the filter is added to the application at most once.
        ''' </summary>
        Private bHookExists As Boolean = False
        Private oPopupTimer As Timer
        Private oCurrentMenuItem As MenuItem

        Protected oToolTip As ToolTipWindow
        Protected oTooltipTimer As Timer
        Protected bIsToolTipShown As Boolean = False
        Protected oToolTipedWidget As WidgetBase

        Public Sub New()
            oPopupTimer = New Timer()
            ' A hover must last 500 ms before a submenu opens; a tooltip appears after 800 ms.
            oPopupTimer.Interval = 500
            AddHandler oPopupTimer.Tick, AddressOf MenuTick

            oTooltipTimer = New Timer()
            oTooltipTimer.Interval = 800
            AddHandler oTooltipTimer.Tick, AddressOf OnToolTipTimerTick
            oToolTip = New ToolTipWindow
        End Sub

        Public Event ContextualHelpRequested(ByVal oTip As SuperToolTipItem)
        ''' <summary>
        ''' Nothing hides any shown tooltip and drops the filter if no popups remain. A widget
        ''' starts the tooltip delay.
        ''' </summary>
        Public Sub UpdateTooltip(ByVal oWidget As WidgetBase)
            If oWidget Is Nothing Then
                oTooltipTimer.Stop()
                oToolTipedWidget = Nothing
                If bIsToolTipShown Then
                    bIsToolTipShown = False
                    oToolTip.HideTip()
                End If
                TryRemoveMessageFilter()
            Else
                oToolTipedWidget = oWidget
                oTooltipTimer.Start()
            End If
        End Sub

        Protected Sub OnToolTipTimerTick(ByVal sender As Object, ByVal e As EventArgs)
            ' One-shot: the timer is stopped on its first tick. The tip is shown 20 px below the
            ' cursor. oToolTipedWidget is set by UpdateTooltip before the timer starts.
            oTooltipTimer.Stop()
            bIsToolTipShown = True

            Dim pos As Point = Cursor.Position
            pos.Y += 20
            oToolTip.ToolTip = oToolTipedWidget.ToolTip
            oToolTip.ShowTip(pos)

            ' The filter is installed while a tooltip is up, so key messages are seen even with no
            ' popups open.
            If Not bHookExists Then
                Application.AddMessageFilter(Me)
                bHookExists = True
            End If
        End Sub

#Region "Menu and ribbon logic"

        Public Sub OnMenuItemMouseEnter(ByVal oItem As MenuItem)
            oCurrentMenuItem = oItem
            oPopupTimer.Start()
        End Sub

        Public Sub OnMenuItemMouseLeave(ByVal oItem As MenuItem)
            ' Leaving any item cancels the pending submenu; the argument is not compared with the
            ' current item.
            If Not oCurrentMenuItem Is Nothing Then
                oPopupTimer.Stop()
                oCurrentMenuItem = Nothing
            End If
        End Sub

        Private Sub MenuTick(ByVal sender As Object, ByVal e As EventArgs)
            If Not oCurrentMenuItem Is Nothing Then
                ' One-shot. Popups not under the cursor, such as a sibling's submenu, are closed
                ' before the hovered item opens its own.
                oPopupTimer.Stop()
                DoHideChildPopupHostSurfaces()
                If oCurrentMenuItem.HasPopup() Then
                    oCurrentMenuItem.ShowPopupMenu()
                End If
            End If
        End Sub

#End Region


        'Check if point is over some of popups 
        Friend Function ContainsPoint(ByVal oPos As Point) As Boolean
            ' A parentless window's Bounds are in screen coordinates, so oPos must be a screen
            ' point.
            For Each popup As PopupHostSurface In Me
                If popup.Bounds.Contains(oPos) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Removes message filter from application if no popups is in the manager. </summary>
        Private Sub TryRemoveMessageFilter()
            ' The filter stays while any popup is on the stack or a tooltip widget is tracked.
            If Me.Count = 0 AndAlso oToolTipedWidget Is Nothing AndAlso bHookExists Then
                Application.RemoveMessageFilter(Me)
                bHookExists = False
            End If
        End Sub

        ''' <summary>Pops all of the popups from collection and hides them.</summary>
        Friend Sub HideAllPopups()
            ' Stack.ToArray lists the top first. Reversing it hides popups from the oldest to the
            ' newest.
            Dim popups() As PopupHostSurface = Me.ToArray
            Array.Reverse(popups)

            For Each p As PopupHostSurface In popups
                p.HidePopup()
            Next
            Clear()
            TryRemoveMessageFilter()
        End Sub

        ''' <summary>
        ''' Takes a surface that was hidden by itself or its popup off the stack, and drops the
        ''' filter when nothing is left.
        ''' </summary>
        Friend Sub RemovePopup(ByVal sender As PopupHostSurface)
            If Contains(sender) Then
                Dim aKept() As PopupHostSurface = Me.Where(Function(p) p IsNot sender).Reverse().ToArray()
                Clear()
                For Each p As PopupHostSurface In aKept
                    Push(p)
                Next
                TryRemoveMessageFilter()
            End If
        End Sub

        Friend Sub AddPopup(ByVal sender As PopupHostSurface)
            Push(sender)
            ' Popups in design mode never install the filter.
            If Not Me.bHookExists AndAlso Not sender.InDesignMode Then
                Application.AddMessageFilter(Me)
                Me.bHookExists = True
            End If
        End Sub

        ''' <summary>
        ''' Walks up to the topmost container, which is what a popup surface holds as MainContainer.
        ''' </summary>
        Private Function GetRoot(ByVal oWidget As WidgetBase) As WidgetBase
            While Not oWidget.ParentContainer Is Nothing
                oWidget = oWidget.ParentContainer
            End While
            Return oWidget
        End Function

        ''' <summary>Check popup families</summary>
        Friend Function ComparePopupOrder(ByVal Popup As Popup, ByVal oWidget As WidgetBase)
            ' Depth counts from the top of the stack. The result is True when Popup's family is
            ' older than oWidget's, and False when oWidget is in no open popup.
            Dim oSecondIndex As Integer = QueryDepth(oWidget)
            Dim oFirstIndex As Integer = QueryDepth(Popup)
            If oSecondIndex = -1 Then
                Return False
            Else
                Return oFirstIndex > oSecondIndex
            End If
        End Function

        Private Function QueryDepth(ByVal oWidget As WidgetBase) As Integer
            oWidget = GetRoot(oWidget)
            Dim i As Integer = 0
            ' Stack enumeration starts at the top, so index 0 is the most recently shown popup.
            For Each popup As PopupHostSurface In Me
                If oWidget Is popup.MainContainer Then
                    Return i
                End If
                i += 1
            Next
            Return -1
        End Function

        ''' <summary>Check popup families</summary>
        Friend Function IsWidgetInPopup(ByVal oWidget As WidgetBase) As Boolean
            oWidget = GetRoot(oWidget)
            For Each popup As PopupHostSurface In Me
                If oWidget Is popup.MainContainer Then
                    Return True
                End If
            Next
            Return False
        End Function

        'Hides the top popups which are not under the cursor
        Private Sub DoHideChildPopupHostSurfaces()
            ' Closes popups from the top down until one contains the cursor. Example: with a
            ' submenu over a menu, a click in the menu closes only the submenu; a click outside
            ' both closes everything.
            Dim mousePos As Point = Cursor.Position
            While Me.Count > 0
                If Me.Peek.Bounds.Contains(mousePos) Then
                    Exit While
                Else
                    Me.Pop().HidePopup()
                End If
            End While
            TryRemoveMessageFilter()
        End Sub

        ''' <summary>Hides top popup and gives focus to next one</summary>
        Friend Sub HideTopPopup()
            ' Does nothing when no popup is open.
            If Me.Count > 0 Then
                Me.Pop().HidePopup()
            End If
        End Sub

        Private Function GetPopupHostSurfaceAtPosition(ByVal oPos As Point) As PopupHostSurface
            ' Searches from the top, so where popups overlap the newest one wins.
            For Each p As PopupHostSurface In Me
                If p.Bounds.Contains(oPos) Then
                    Return p
                End If
            Next
            Return Nothing
        End Function

        Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
            ' Returning True swallows the message. Clicks are never swallowed, so the clicked
            ' control still receives them after the popups close.
            Select Case m.Msg
                'any mouse click should hide the popups
                Case Win32.WM_LBUTTONDOWN, Win32.WM_RBUTTONDOWN, Win32.WM_MBUTTONDOWN, Win32.WM_NCLBUTTONDOWN, Win32.WM_NCMBUTTONDOWN, Win32.WM_NCRBUTTONDOWN
                    DoHideChildPopupHostSurfaces()
                Case Win32.WM_MOUSEWHEEL
                    ' The wheel goes to the popup under the cursor and is not swallowed. Its delta is
                    ' the high word of WParam.
                    Dim oElem As PopupHostSurface = GetPopupHostSurfaceAtPosition(Cursor.Position)
                    If Not oElem Is Nothing AndAlso Not oElem.MainContainer Is Nothing Then
                        oElem.MainContainer.OnMouseWheel(New MouseEventArgs(MouseButtons.None, 0, Cursor.Position.X, Cursor.Position.Y, m.WParam.ToInt32 >> 16))
                    End If
                Case Win32.WM_KEYDOWN, Win32.WM_SYSKEYDOWN
                    ' The virtual key is combined with the current modifier state before testing.
                    Dim mkeys As Keys = CType(CInt(m.WParam) Or CInt(Control.ModifierKeys), Keys)

                    'Check if there is active tooltip: F1 asks for its contextual help
                    If Not oToolTipedWidget Is Nothing AndAlso (mkeys And Keys.KeyCode) = Keys.F1 Then
                        RaiseEvent ContextualHelpRequested(oToolTipedWidget.ToolTip)
                        Return True
                    End If

                    If (mkeys And Keys.KeyCode) = Keys.Escape Then
                        ' Escape closes only the top popup and is consumed.
                        If Me.Count > 0 Then
                            Pop().HidePopup()
                            Return True
                        End If
                    ElseIf Count > 0 Then
                        ' Any other key is forwarded to the top popup and consumed while a popup
                        ' is open.
                        Peek.ProcessKeyDown(New KeyEventArgs(mkeys))
                        Return True
                    End If

            End Select
            Return False
        End Function

    End Class
End Namespace
