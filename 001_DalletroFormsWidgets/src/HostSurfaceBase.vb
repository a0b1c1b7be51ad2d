' A base WinForms control that hosts a tree of lightweight widgets: it holds the root container
' given through MainContainer, paints it, and passes keyboard, mouse, focus and resize events into
' it. Key events go to the single focused widget, and Tab moves that focus through the containers'
' GetNextWidget order, while mouse events go to the root container. One Timer is shared by
' widgets, but only one subscriber is held at a time. WM_NCHITTEST messages are offered to
' registered redirectors and the ribbon, which can make a point transparent to hit-testing.
' BeginInit and EndInit stop and resume painting.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports Dalletro.Forms.Widgets.Widgets

''' <summary>
''' This is the base class for all container committed to manage widgets.  It
''' manages Graphics, Focus and Rendering of everything in the container.
''' </summary>
<LicenseProvider(GetType(ProductLicenseProvider)), Designer(GetType(Dalletro.Forms.Widgets.Design.HostSurfaceBaseDesigner)), ToolboxBitmap(GetType(EmptyMarker), "HostSurfaceBase.png")>
Public MustInherit Class HostSurfaceBase
    Inherits Control
    Implements ISupportInitialize

#Region "Private Properties"
    ''' <summary>
    ''' License validated at construction; its status is read on every paint and on mouse down, move
    ''' and up, to draw the trial banner and to decide whether those mouse events reach the widgets.
    ''' </summary>
    Dim oLicense As ProductLicense
    ''' <summary>
    ''' Root container; the focus, Tab and mouse handlers dereference it, so MainContainer must be
    ''' set before the control gets focus or input.
    ''' </summary>
    Protected oParentContainer As Widgets.ContainerBase
    Protected oGraphics As Graphics = Nothing
    ''' <summary>
    ''' Widget that receives key events; Nothing means keys reach only the base control, and
    ''' OnLostFocus resets it to Nothing.
    ''' </summary>
    Protected oFocusedWidget As Widgets.WidgetBase = Nothing
    Protected oRenderer As Rendering.IToolkitRenderer
    ''' <summary>
    ''' True between BeginInit and EndInit; OnPaint draws nothing while it is set.
    ''' </summary>
    Protected bInitializing As Boolean = False
    ''' <summary>
    ''' Shared by all widgets; each SuscribeTimerService call replaces the single subscriber and
    ''' restarts it.
    ''' </summary>
    Protected oTimerService As Timer
    Protected oCurrentTimerServiceSuscriber As ITimerServiceNotifiable
    Protected oRibbon As Widgets.Ribbon.Ribbon
    ''' <summary>
    ''' Consulted in list order on each WM_NCHITTEST; the first one that claims the point ends the
    ''' search.
    ''' </summary>
    Protected oNonClientMessagesRedirections As New List(Of INcMessageRedirector)
#End Region

#Region "Constructor"
    Public Sub New()
        Me.oLicense = TryCast(ComponentModel.LicenseManager.Validate(GetType(HostSurfaceBase), Me), ProductLicense)

        ' UserPaint with AllPaintingInWmPaint and DoubleBuffer means all drawing happens in
        ' OnPaint into a buffer, with no separate background erase.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' Selectable lets the control take focus, which it needs to receive the key events it
        ' forwards to widgets.
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        ' Opaque skips background painting, so OnPaint and the root container must cover the whole
        ' area they repaint.
        Me.SetStyle(ControlStyles.Opaque, True)

        Me.oRenderer = New Rendering.Trendy()

        Me.oTimerService = New Timer()
        AddHandler oTimerService.Tick, New EventHandler(AddressOf OnTimerServiceTick)

        ' Subscribes to the toolkit-wide event; Dispose removes the handler so the shared instance
        ' no longer references this control.
        AddHandler ToolkitManager.GetInstance.RedrawNeeded, AddressOf RedrawNeeded
    End Sub
#End Region

#Region "Friend Methodes"
    Friend Function GetNcMessageRedirections() As List(Of INcMessageRedirector)
        Return Me.oNonClientMessagesRedirections
    End Function

    Friend Function GetRibbon() As Ribbon.Ribbon
        Return Me.oRibbon
    End Function

    Friend Sub SetRibbon(value As Ribbon.Ribbon)
        Me.oRibbon = value
    End Sub
#End Region

#Region "Keyboard management"
    ''' <summary>
    ''' Tab is consumed here and not passed to the base: it advances focus within the focused
    ''' widget's own container, or starts from the root container when nothing is focused. Other
    ''' keys go to the focused widget first, then the base raises KeyDown.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.KeyCode = Keys.Tab Then
            If Me.oFocusedWidget Is Nothing Then
                Me.SetFocusedWidget(Me.oParentContainer.GetNextWidget(Nothing, False))
            Else
                Dim oNextWidget As WidgetBase = Me.oFocusedWidget.ParentContainer.GetNextWidget(Me.oFocusedWidget, False)
                Me.SetFocusedWidget(oNextWidget)
            End If
        Else
            If Me.oFocusedWidget IsNot Nothing Then
                Me.oFocusedWidget.OnKeyDown(e)
            End If

            MyBase.OnKeyDown(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If Me.oFocusedWidget IsNot Nothing Then
            Me.oFocusedWidget.OnKeyPress(e)
        End If

        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        If Me.oFocusedWidget IsNot Nothing Then
            Me.oFocusedWidget.OnKeyUp(e)
        End If

        MyBase.OnKeyUp(e)
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        ' Returning True for Tab makes WinForms deliver it to OnKeyDown instead of using it to
        ' move focus to another control.
        If keyData = Keys.Tab Then
            Return True
        End If

        ' With a widget focused, that widget alone decides which keys are input keys.
        If Me.oFocusedWidget IsNot Nothing Then
            Return Me.oFocusedWidget.IsInputKey(keyData)
        End If

        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Function IsInputChar(charCode As Char) As Boolean
        If Me.oFocusedWidget IsNot Nothing Then
            Return Me.oFocusedWidget.IsInputChar(charCode)
        End If

        Return MyBase.IsInputChar(charCode)
    End Function
#End Region

#Region "Timerservice management"
    ''' <summary>
    ''' The interval is in milliseconds; a previous subscriber is dropped without being notified.
    ''' </summary>
    Public Sub SuscribeTimerService(oNotifiableWidget As ITimerServiceNotifiable, iInterval As Integer)
        Me.oCurrentTimerServiceSuscriber = oNotifiableWidget
        Me.oTimerService.Interval = iInterval
        Me.oTimerService.Start()
    End Sub

    ''' <summary>
    ''' Stops the timer and clears the subscriber whichever widget is passed.
    ''' </summary>
    Public Sub UnsuscribeTimerService(oNotifiableWidget As ITimerServiceNotifiable)
        Me.oTimerService.Stop()
        Me.oCurrentTimerServiceSuscriber = Nothing
    End Sub

    Protected Sub OnTimerServiceTick(sender As Object, e As EventArgs)
        If Me.oCurrentTimerServiceSuscriber IsNot Nothing Then
            ' The subscriber receives the Timer itself on each tick.
            Me.oCurrentTimerServiceSuscriber.Notify(Me.oTimerService)
        End If
    End Sub
#End Region

#Region "Design Only Property"
    ''' <summary>
    ''' Property that exposes the DesignMode property to the widgets.
    ''' </summary>
    Public ReadOnly Property InDesignMode() As Boolean
        Get
            Return Me.DesignMode
        End Get
    End Property
#End Region

#Region "Toolkit Refresh"
    Private Sub RedrawNeeded()
        ' Invalidates the whole client area, so the next paint redraws every widget.
        Me.Invalidate()
    End Sub
#End Region

#Region "Focus Management"
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Gaining focus always selects the first widget that GetNextWidget returns from the root
        ' container; its OnGotFocus is called directly.
        Me.oFocusedWidget = Me.oParentContainer.GetNextWidget(Nothing, False)
        If Me.oFocusedWidget IsNot Nothing Then
            Me.oFocusedWidget.OnGotFocus()
        End If

        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        If Me.oFocusedWidget IsNot Nothing Then
            Me.oFocusedWidget.OnLostFocus()

            Me.oFocusedWidget = Nothing
        End If

        MyBase.OnLostFocus(e)
    End Sub

    ''' <summary>
    ''' The old widget gets OnLostFocus before the switch and the new one OnGotFocus after; passing
    ''' Nothing only clears focus, and passing the current widget makes it lose and regain focus.
    ''' </summary>
    Public Sub SetFocusedWidget(oWidget As WidgetBase)
        If Me.oFocusedWidget IsNot Nothing Then
            Me.oFocusedWidget.OnLostFocus()
        End If

        Me.oFocusedWidget = oWidget

        If Me.oFocusedWidget IsNot Nothing Then
            oWidget.OnGotFocus()
        End If
    End Sub
#End Region

#Region "State of the Host Surface"
    Public ReadOnly Property Graphics As Graphics
        Get
            ' Each read creates a new Graphics with CreateGraphics; the caller owns it and should
            ' dispose it.
            Return Me.CreateGraphics()
        End Get
    End Property

    Public Overridable Property MainContainer As ContainerBase
        Set(value As ContainerBase)
            ' The value must not be Nothing: OnPreRender runs on it before the container is linked
            ' back to this host.
            Me.oParentContainer = value
            Me.oParentContainer.OnPreRender()
            Me.oParentContainer.HostSurface = Me
        End Set
        Get
            Return Me.oParentContainer
        End Get
    End Property
#End Region

#Region "Paint"
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Nothing is painted while initializing; EndInit invalidates to make up for it.
        If Not Me.bInitializing Then

            e.Graphics.SetClip(e.ClipRectangle)

            If Not Object.ReferenceEquals(Me.oGraphics, e.Graphics) Then
                Me.oGraphics = e.Graphics
            End If

            If Me.oParentContainer IsNot Nothing Then
                ' Widgets are drawn with the toolkit manager's renderer.
                Dim oPwa As New PaintWidgetArgs(e.Graphics, e.ClipRectangle, ToolkitManager.GetInstance.Renderer)
                Me.oParentContainer.OnPaint(oPwa)
            End If

            ' In both trial states a corner banner is drawn after the widgets, so it stays on top.
            If Me.oLicense.GetStatus() = Dalletro.Forms.Licensing.LicensingStatus.Trial Or Me.oLicense.GetStatus() = Dalletro.Forms.Licensing.LicensingStatus.TrialExpired Then
                e.Graphics.ResetTransform()

                ' For a client Right of 500 the points are (439,0), (459,0), (499,40), (499,60): a
                ' 20-pixel diagonal band across the top-right corner.
                Dim oPoints As Point() = New Point() {
                    New Drawing.Point(ClientRectangle.Right - 61, 0),
                    New Drawing.Point(ClientRectangle.Right - 41, 0),
                    New Drawing.Point(ClientRectangle.Right - 1, 40),
                    New Drawing.Point(ClientRectangle.Right - 1, 60)
                }

                e.Graphics.FillPolygon(Brushes.DarkOrange, oPoints)
                ' The origin moves to the band's top edge and is rotated 45 degrees so the text
                ' runs along the band.
                e.Graphics.TranslateTransform(ClientRectangle.Right - 40, 0)
                e.Graphics.RotateTransform(45)

                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Using oFont As New Font(StringDecryptor.GetString(262911204), 8, FontStyle.Bold)
                    e.Graphics.DrawString(StringDecryptor.GetString(262912229), oFont, Brushes.White, 0, 1)
                End Using

                ' Resetting keeps the rotation from affecting anything else later drawn with this
                ' Graphics.
                e.Graphics.ResetTransform()
            End If
        End If
    End Sub
#End Region

#Region "Dispose"
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Managed parts are released only when disposing is True: the timer, the toolkit event
        ' handler, and the root container.
        If disposing Then
            Me.oTimerService.Dispose()

            RemoveHandler ToolkitManager.GetInstance.RedrawNeeded, AddressOf RedrawNeeded

            If Me.oParentContainer IsNot Nothing Then
                Me.oParentContainer.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Mouse events forwarded to the container"
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        'Set Focus
        Me.Focus()

        ' The base event is raised and focus is taken first; the widgets get the press only when
        ' the trial has not expired.
        If Me.oLicense.GetStatus() <> Dalletro.Forms.Licensing.LicensingStatus.TrialExpired Then
            Me.oParentContainer.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        'Set Focus
        Me.Focus()

        ' Double-click, leave and wheel are forwarded whatever the license status.
        Me.oParentContainer.OnMouseDoubleClick(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)

        'Unhover
        Me.oParentContainer.OnMouseLeave()
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)

        Me.oParentContainer.OnMouseWheel(e)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        If Me.oLicense.GetStatus() <> Dalletro.Forms.Licensing.LicensingStatus.TrialExpired Then
            Me.oParentContainer.OnMouseMove(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        If Me.oLicense.GetStatus() <> Dalletro.Forms.Licensing.LicensingStatus.TrialExpired Then
            Me.oParentContainer.OnMouseUp(e)
        End If
    End Sub
#End Region

#Region "Size and Relocation (Re-Layout)"
    ''' <summary>
    ''' Derived hosts can override this to give the root container less than the full client
    ''' rectangle; OnResize applies the result.
    ''' </summary>
    Protected Overridable Function GetParentContainerRectangle() As Rectangle
        Return Me.ClientRectangle
    End Function

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)

        Dim oRectangle As Rectangle = Me.GetParentContainerRectangle()

        If Me.oParentContainer IsNot Nothing Then
            ' The root container is resized to that rectangle on every resize.
            Me.oParentContainer.SetBoundsCore(oRectangle.Left, oRectangle.Top, oRectangle.Width, oRectangle.Height, BoundsSpecified.All)
        End If
    End Sub
#End Region

#Region "Redirection of  messages to commit the ability to process Standard input"
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'Adds redirection of WM_NCHITTEST message, used for VisualStyleSheet Window behavior, specially with ribbon and
        'DWM activade.
        'The main point this redirection is catch the mouse buttons events managed by the Non-Client area of the host
        'and rediret it to the Widget Representation also called Client area.
        If m.Msg = Dalletro.Forms.Common.Win32.WM_NCHITTEST Then
            For Each oRedirector As INcMessageRedirector In Me.oNonClientMessagesRedirections
                ' LParam carries screen coordinates. X comes from the signed low word
                ' and Y from the signed high word. The first redirector that claims the point wins.
                ' HTTRANSPARENT makes Windows hit-test the window beneath in the same thread
                ' instead.
                If oRedirector.Redirect(Me.PointToClient(GetPointFromLParam(m.LParam))) = True Then
                    m.Result = New IntPtr(-1) '-1 = HTTRANSPARENT
                    Return
                End If
            Next

            'Additionally the Ribbon Menu chain will have the same behavior as the RedirectorManager present in the Host,
            'the Ribbon need to be evaluated before the Host Surface, in order to give priority to the ribbon.
            If Me.oRibbon IsNot Nothing Then
                ' Points off the ribbon chrome become transparent; points on it fall through to
                ' the base handling.
                Dim oPointInClientCoordinates As Point = Me.PointToClient(GetPointFromLParam(m.LParam))
                If Me.oRibbon.IsPointOnChrome(oPointInClientCoordinates) = False Then
                    m.Result = New IntPtr(-1) '-1 = HTTRANSPARENT
                    Return
                End If
            End If
        End If

        ' All other messages, and hit-tests no redirector or ribbon claimed, get the default
        ' handling.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Example: an lParam of &amp;HFFF60064 gives low word &amp;H64 = 100 and high word &amp;HFFF6
    ''' = 65526, which becomes -10, so the point is (100, -10).
    ''' </summary>
    Friend Shared Function GetPointFromLParam(lParam As IntPtr) As Point
        Dim lValue As Long = lParam.ToInt64()
        Dim iX As Integer = CInt(lValue And &HFFFFL)
        Dim iY As Integer = CInt((lValue >> 16) And &HFFFFL)
        ' Sign extension: a 16-bit word above &H7FFF is negative, as on multi-monitor setups left
        ' of or above the primary screen.
        If iX > &H7FFF Then iX -= &H10000
        If iY > &H7FFF Then iY -= &H10000
        Return New Point(iX, iY)
    End Function
#End Region

#Region "ISupportInitialize"
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        Me.bInitializing = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        Me.bInitializing = False
        ' Repaints once initialization ends, since paints during it were skipped.
        Me.Invalidate()
    End Sub
#End Region

End Class
