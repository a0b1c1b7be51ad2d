' Turns a Windows Form into a skinned window: while skinning is on, the form handles the
' non-client messages itself (size calculation, hit testing, painting, activation and position
' changes). As a result, the whole window is client area, and the theme from the toolkit manager
' draws the frame, title bar and caption buttons. Mouse handlers track a hot caption button and a
' pressed flag, and a release over that button posts the matching system command back to the
' window. Every resize rebuilds the window region and hands layout to the theme. An attached
' ribbon or status bar changes the display rectangle, and a ribbon also takes over caption mouse
' handling and Alt key tips.
Imports Dalletro.Forms.Widgets
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Common.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace Global.Dalletro.Forms.DalletroForm
''' <summary>
''' Skinning depends on bUseSkin and on the form's state: UseSkin turns false for a maximized MDI
''' child, and each skinned path checks UseSkin again on every call.
''' </summary>
Public Class DalletroForm
    Inherits Form


#Region "Private Members"

    ''' <summary>
    ''' Title-bar text shown by the theme, kept separate from Form.Text and changed through
    ''' ExtendedText.
    ''' </summary>
    Protected sExtendedText As String

    Protected oMinButton As TitleBarButton
    Protected oMaxButton As TitleBarButton
    Protected oCloseButton As TitleBarButton
    ''' <summary>
    ''' oTitleBarRect is the area repainted on activation and on an ExtendedText change; it is
    ''' filled through TitleBarBounds.
    ''' </summary>
    Protected oTitleBarRect, oRectangle_petit_a As Rectangle
    Protected oIconBounds As Rectangle
    Protected oRectangle_grand_b As Rectangle

    ''' <summary>
    ''' Caption button currently under the mouse, or Nothing; only SetHotButton changes it, so the
    ''' invalidation of old and new bounds always happens.
    ''' </summary>
    Protected oHotButton As TitleBarButton
    ''' <summary>
    ''' True between a mouse press over the hot button and its release; cleared whenever the hot
    ''' button changes, so a press can only complete on the button where it started.
    ''' </summary>
    Protected bLButtonDown As Boolean
    Protected bIsActive As Boolean
    ''' <summary>
    ''' Last window state seen by OnResize and CalculateSizeConstraints, used to detect a state
    ''' transition rather than a plain resize.
    ''' </summary>
    Protected oFormWinState As FormWindowState
    ''' <summary>
    ''' While true, SetBoundsCore drops every bounds change; it is raised only around base handling
    ''' of a window-position change that returns the form to Normal.
    ''' </summary>
    Protected bCanSetBounds As Boolean
    Protected oTheme As IFormTheme
    Protected bUseSkin As Boolean = True
    Protected bCreating As Boolean = False

    Protected oRibbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon
    Protected oStatusBar As Dalletro.Forms.Widgets.Widgets.StatusBar

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Subscribes to the toolkit-wide redraw event before anything else, then computes the initial
    ''' region and theme layout from the default client size before a handle exists.
    ''' </summary>
    Public Sub New()
        bCreating = True

        AddHandler ToolkitManager.GetInstance.RedrawNeeded, AddressOf Me.ToolkitManager_RedrawNeeded
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)

        SizeGripStyle = SizeGripStyle.Hide

        oMinButton = New TitleBarButton(TitleBarButtonType.Minimize)
        oMaxButton = New TitleBarButton(TitleBarButtonType.Maximize)
        oCloseButton = New TitleBarButton(TitleBarButtonType.Close)

        ' The initial title-bar text comes from the embedded string table by numeric id.
        sExtendedText = StringDecryptor.GetString(262913844)

        UpdateRegion()
        UpdateLayout()

        bCreating = False
    End Sub
#End Region

#Region "Integration Symbiose des Barres d'outils Ribbon"
    ''' <summary>
    ''' Integration du Ribbon Controleur
    ''' </summary>
    Public Property IntegrateRibbon() As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon
        Get
            Return oRibbon
        End Get
        Set(ByVal value As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
            ' Only a different ribbon instance triggers the work below; assigning the same ribbon
            ' again does nothing.
            If Not oRibbon Is value Then
                If oRibbon Is Nothing Then
                    ControlBox = True
                Else
                    ControlBox = False
                End If
                oRibbon = value
                If Not oRibbon Is Nothing Then oRibbon.SetForm(Me)

                ' The host surface must be a HostSurfaceBase; DirectCast throws
                ' InvalidCastException for any other type.
                If Not oRibbon Is Nothing AndAlso Not oRibbon.HostSurface Is Nothing Then
                    DirectCast(oRibbon.HostSurface, Dalletro.Forms.Widgets.HostSurfaceBase).SetRibbon(oRibbon)
                End If

                ' OnResize rebuilds the region and layout so the ribbon's presence (which removes
                ' the title-bar strip from DisplayRectangle) takes effect at once.
                If Not (Theme Is Nothing) Then
                    OnResize(EventArgs.Empty)
                End If
            End If
        End Set
    End Property

    Public Property IntegrateStatusBar() As Dalletro.Forms.Widgets.Widgets.StatusBar
        Get
            Return oStatusBar
        End Get
        Set(ByVal value As Dalletro.Forms.Widgets.Widgets.StatusBar)
            ' No change check: every assignment reruns OnResize, because DisplayRectangle
            ' subtracts a different bottom border depending on whether a status bar is present.
            oStatusBar = value
            Me.OnResize(EventArgs.Empty)
        End Set
    End Property


    ''' <summary>
    ''' Fired for every form by the shared toolkit manager; unskinned forms ignore it since their
    ''' frame is native.
    ''' </summary>
    Private Sub ToolkitManager_RedrawNeeded()
        If (Me.UseSkin) Then
            Me.Invalidate()
        End If
    End Sub
#End Region

#Region "Methodes de support du Layout"
    Private Sub UpdateDWM()
        Dim oDef As DwmMargins

        oDef = New DwmMargins(0, 0, 20, 0)

        DwmExtendFrameIntoClientArea(MyBase.Handle, oDef)

    End Sub

    ''' <summary>
    ''' The old region is kept and disposed only after the new one is assigned, so the form never
    ''' holds a disposed Region; maximized or unskinned forms get no region and stay rectangular.
    ''' </summary>
    Private Sub UpdateRegion()
        Dim oRegion As Region

        oRegion = Region

        If Me.WindowState = FormWindowState.Maximized OrElse Not Me.UseSkin Then
            Region = Nothing
        Else
            Region = New Region(Theme.GetBorderRegionPath(ClientRectangle))
        End If

        If Not oRegion Is Nothing Then
            oRegion.Dispose()
        End If
    End Sub

    Private Sub UpdateLayout()
        Theme.Layout(Me.ClientRectangle, Me)
    End Sub

#End Region

#Region "Gestion du Layout"

#Region "Methodes Layouts"
    ''' <summary>
    ''' Caption-button handling applies only without a ribbon; with a ribbon, the press goes
    ''' straight to the base handler.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Me.oRibbon Is Nothing Then
            If (Me.UseSkin) AndAlso (Not Me.HotButton Is Nothing) Then
                Me.bLButtonDown = True
                ' Repainting just the button lets the theme show the pressed look through
                ' IsLButtonDown.
                Me.Invalidate(Me.oHotButton.Bounds)
            End If
        End If

        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)

        If Me.oRibbon Is Nothing Then
            ' Clearing the hot button also clears the pressed flag, so leaving the form cancels a
            ' pending click.
            SetHotButton(Nothing)
        End If

        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)


        If Me.oRibbon Is Nothing Then
            If (Me.UseSkin) Then
                ' Hit-tests on every move; SetHotButton invalidates only when the result changes,
                ' so ordinary moves cost no repaint.
                Me.SetHotButton(Me.GetCaptionButtonHitTest(New Drawing.Point(e.X, e.Y)))
            End If

        End If

        MyBase.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Tests Close, then Minimize, then Maximize, so the first match wins if bounds overlap; a
    ''' point outside all three gives Nothing.
    ''' </summary>
    Protected Function GetCaptionButtonHitTest(ByVal oPt As Drawing.Point) As TitleBarButton
        If CloseButton.Bounds.Contains(oPt) Then
            Return CloseButton
        End If

        If MinButton.Bounds.Contains(oPt) Then
            Return MinButton
        End If

        If MaxButton.Bounds.Contains(oPt) Then
            Return MaxButton
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs only after a press set bLButtonDown, so a press that started outside a button never
    ''' triggers an action.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If (Me.UseSkin) AndAlso Not (Me.HotButton Is Nothing) AndAlso (Me.bLButtonDown) Then
            Me.bLButtonDown = False

            Me.Invalidate(Me.oHotButton.Bounds)

            ' The action fires only if the release point is still inside the pressed button;
            ' releasing elsewhere just repaints it as unpressed.
            If (Me.oHotButton.Bounds.Contains(e.X, e.Y)) Then
                Me.DoCaptionButtonAction(Me.oHotButton)
            End If

        End If

        MyBase.OnMouseUp(e)
    End Sub


    ''' <summary>
    ''' Posts, rather than sends, WM_SYSCOMMAND, so the command runs after the current mouse message
    ''' returns and goes through the normal system-command handling of the form.
    ''' </summary>
    Friend Sub PerformCaptionAction(ByVal enuAction As CaptionButtonAction)
        Select Case enuAction
            Case CaptionButtonAction.Close
                PostMessage(Me.Handle, Win32.WM_SYSCOMMAND, New IntPtr(Win32.SC_CLOSE), System.IntPtr.Zero)
            Case CaptionButtonAction.Maximize
                PostMessage(Me.Handle, Win32.WM_SYSCOMMAND, New IntPtr(Win32.SC_MAXIMIZE), System.IntPtr.Zero)
            Case CaptionButtonAction.Minimize
                PostMessage(Me.Handle, Win32.WM_SYSCOMMAND, New IntPtr(Win32.SC_MINIMIZE), System.IntPtr.Zero)
            Case CaptionButtonAction.Restore
                PostMessage(Me.Handle, Win32.WM_SYSCOMMAND, New IntPtr(Win32.SC_RESTORE), System.IntPtr.Zero)
        End Select
    End Sub

    ''' <summary>
    ''' The Maximize button toggles: minimized or maximized posts Restore, Normal posts Maximize;
    ''' any button other than the three owned ones is ignored.
    ''' </summary>
    Protected Sub DoCaptionButtonAction(ByVal oButton As TitleBarButton)

        If oButton Is oMinButton Then
            PerformCaptionAction(CaptionButtonAction.Minimize)
        ElseIf oButton Is oCloseButton Then
            PerformCaptionAction(CaptionButtonAction.Close)
        ElseIf Not (oButton Is oMaxButton) Then
            Return
        Else
            If ((Me.WindowState = FormWindowState.Minimized) OrElse (Me.WindowState = FormWindowState.Maximized)) Then
                PerformCaptionAction(CaptionButtonAction.Restore)
            Else
                PerformCaptionAction(CaptionButtonAction.Maximize)
            End If
        End If

    End Sub

    ''' <summary>
    ''' When skinned, the base is not called, so the Paint event is not raised and the theme alone
    ''' draws the form.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        If Not Me.UseSkin Then
            MyBase.OnPaint(e)
        Else
            Theme.DrawForm(e.Graphics, Me, Me.ClientRectangle)
        End If

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.UseSkin Then
            Me.Theme.DrawBackground(e, DisplayRectangle)
        Else
            MyBase.OnPaintBackground(e)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the Maximize button's glyph consistent with DoCaptionButtonAction: Restore for
    ''' minimized or maximized, Maximize for Normal.
    ''' </summary>
    Private Sub UpdateButtosToSystemBox()
        If Me.WindowState = FormWindowState.Maximized OrElse Me.WindowState = FormWindowState.Minimized Then
            oMaxButton.ButtonType = TitleBarButtonType.Restore
        Else
            oMaxButton.ButtonType = TitleBarButtonType.Maximize
        End If

    End Sub

    Protected Overrides Sub OnRightToLeftChanged(ByVal e As System.EventArgs)
        UpdateLayout()

        MyBase.OnRightToLeftChanged(e)
    End Sub

    ''' <summary>
    ''' Also called directly with EventArgs.Empty by the property setters to force a region and
    ''' layout rebuild; the button type changes only on a real state transition.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)

        If WindowState <> oFormWinState Then
            oFormWinState = WindowState

            UpdateButtosToSystemBox()
        End If

        UpdateRegion()
        UpdateLayout()

        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' Calls are dropped entirely while bCanSetBounds is set, so no bounds can be applied during
    ''' base handling of a restore.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        If Not Me.bCanSetBounds Then
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End If
    End Sub


    ''' <summary>
    ''' Changer les limites du formulaire en conformité avec le Padding dynamique
    ''' </summary>
    Protected Overrides Sub SetClientSizeCore(ByVal x As Integer, ByVal y As Integer)
        ' Measures the frame thickness by passing a 255x255 rectangle through AdjustRectangle and
        ' seeing how much was removed. Example, unskinned with an 8-pixel left border, a 31-pixel
        ' top and an 8-pixel bottom: X=8, Right=247, so dxDelta=16; Y=31, Bottom=247, so
        ' dyDelta=39. A skinned Normal form gets zero deltas, so Size equals the requested client
        ' size.
        Dim oRect As Rectangle
        Dim dxDelta, dyDelta As Integer
        oRect = Me.AdjustRectangle(New Rectangle(0, 0, 255, 255))
        dxDelta = oRect.X + 255 - oRect.Right
        dyDelta = oRect.Y + 255 - oRect.Bottom

        Me.Size = New Size(x + dxDelta, y + dyDelta)
        ' Raised by hand because the base SetClientSizeCore is not called.
        OnClientSizeChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Appliquer l'ajustement Padding Dynamique sur la fenêtre client
    ''' </summary>
    Private Function AdjustRectangle(ByVal oRect As Rectangle) As Rectangle
        Dim LeftWidth, BottomHeight As Integer
        Dim oStdRect As RECT

        'Récupérer le Cadre par défaut pour le style courant
        'Les largeurs du haut et du bas sont communes
        oStdRect = New RECT(0, 0, 255, 255)
        ' AdjustWindowRectEx grows the rectangle outward for the current styles, leaving X and Y
        ' negative and Bottom above 255; these offsets are the native border sizes.
        AdjustWindowRectEx(oStdRect, MyBase.CreateParams.Style, False, MyBase.CreateParams.ExStyle)

        Dim oDefaultRect As Rectangle
        oDefaultRect = oStdRect.ToRectangle

        'Les mesures Windows sont toujours dans le sens gauchede la droite ou du haut vers le bas
        '(Indépendamment de l'orientation d'affichage)
        LeftWidth = Math.Abs(oDefaultRect.X)

        BottomHeight = oDefaultRect.Bottom - 255

        'Calculez la zone d'affichage selon la propriété UseSkin
        '
        'Si la skin est active, utilisez la classe de rendu
        'Pour obtenir un cadre réduit
        If Not UseSkin Then
            'Conserver la bordure système
            oRect.X += LeftWidth
            ' The left border width is used for both sides.
            oRect.Width -= LeftWidth * 2

            oRect.Y += Math.Abs(oDefaultRect.Y)

            oRect.Height -= (Math.Abs(oDefaultRect.Y) + BottomHeight)
            Return oRect


        End If


        'Je maximise une fenêtre
        If WindowState = FormWindowState.Maximized Then

            ' A maximized window reaches past the monitor by its frame. The top is trimmed by
            ' BottomHeight and the bottom by BottomHeight+1. Each side is trimmed by LeftWidth
            ' minus the theme border, so the theme border stays visible. Example: LeftWidth 8,
            ' BottomHeight 8, BorderWidth 4, window (-8,-8,1936,1096) gives (-4,0,1928,1079).
            Dim Right2, Bottom2 As Integer

            'dimensions du cadre virtuel
            Right2 = BottomHeight + 1
            Bottom2 = BottomHeight

            'Récuperer les bordures Windows
            'respectives de moitié avec le cadre 
            'Virtuel
            oRect.Y += Bottom2
            oRect.Height -= Bottom2 + Right2

            oRect.X += (LeftWidth - Theme.BorderWidth)
            oRect.Width -= (LeftWidth - Theme.BorderWidth) * 2

        End If

        Return oRect
    End Function

    ''' <summary>
    ''' With WParam zero, LParam points to a single RECT. Otherwise it points to NCCALCSIZE_PARAMS,
    ''' whose proposed rectangle is rebuilt from the WINDOWPOS (taken as it is when there is no
    ''' WINDOWPOS) and copied into oBefore1.
    ''' </summary>
    Private Sub CalculateNonClientArea(ByRef m As Message)
        Dim oRect As RECT
        Dim oParams As NCCALCSIZE_PARAMS
        Dim oWindowPos As WINDOWPOS

        'Recuperer les dimensions "relatives" proposées par Windows
        If m.WParam = IntPtr.Zero Then
            oRect = CType(Marshal.PtrToStructure(m.LParam,
                    GetType(Win32.RECT)), Win32.RECT)

            'Ajuster le cadre non client
            oRect = New RECT(AdjustRectangle(oRect.ToRectangle))
            ' Windows reads the answer from the same memory, so the adjusted rectangle is written
            ' back in place.
            Marshal.StructureToPtr(oRect, m.LParam, False)
            m.Result = IntPtr.Zero
        Else

            oParams = CType(Marshal.PtrToStructure(m.LParam,
                    GetType(Win32.NCCALCSIZE_PARAMS)), Win32.NCCALCSIZE_PARAMS)

            If oParams.pLppos = IntPtr.Zero Then
                oParams.oProposed = New RECT(AdjustRectangle(oParams.oProposed.ToRectangle))
            Else
                oWindowPos = CType(Marshal.PtrToStructure(oParams.pLppos,
                                   GetType(Win32.WINDOWPOS)), Win32.WINDOWPOS)

                ' The WINDOWPOS holds the window's new position and size, so the proposal is
                ' rebuilt from it rather than taken from the first rectangle.
                oParams.oProposed = New RECT(AdjustRectangle(New Rectangle(oWindowPos.x, oWindowPos.y, oWindowPos.cx, oWindowPos.cy)))
            End If
            oParams.oBefore1 = oParams.oProposed

            Marshal.StructureToPtr(oParams, m.LParam, False)

            'Toujours retourner zéro avec les pointeurs
            m.Result = New IntPtr(0)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The order matters: the ribbon key-tip check runs before the skin handling, and any message
    ''' not handled here falls through to the base WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim oPt As Drawing.Point
        Dim oGr As Graphics
        Dim wpParam, lpParam As IntPtr

        If Not Me.oRibbon Is Nothing Then
            If Win32.WM_SYSCOMMAND = m.Msg Then
                wpParam = m.WParam

                ' &HF100 is SC_KEYMENU; a zero lParam means Alt (or F10) with no accompanying
                ' character, which shows ribbon key tips instead of the system menu.
                If (wpParam.ToInt32 = &HF100) Then
                    lpParam = m.LParam

                    If (lpParam.ToInt32 = 0) Then
                        Me.oRibbon.ShowKeyTips()
                        m.Result = IntPtr.Zero
                        Return
                    End If
                End If
            End If
        End If

        Select Case m.Msg
            Case Win32.WM_NCCALCSIZE ' Définir l'espace alloué au contenu client
                If (Me.UseSkin) Then
                    CalculateNonClientArea(m)
                    Return
                End If

            Case Win32.WM_NCHITTEST ' Simuler la gestion du dimensionnement avec le bord de fenêtre caché
                If (Me.UseSkin) Then
                    lpParam = m.LParam
                    ' LParam packs screen coordinates in its signed low and high words.
                    oPt = PointToClient(Dalletro.Forms.Widgets.HostSurfaceBase.GetPointFromLParam(lpParam))
                    ' The theme maps the client point to a hit-test code, which gives the hidden
                    ' frame its resize edges and caption drag area.
                    m.Result = New IntPtr(Theme.GetHitTest(oPt, Me, Me.ClientRectangle))
                    Return
                End If

            Case Win32.WM_NCPAINT  ' Bloquer le rendu non client natif quand la fenêtre est activée
                If (Me.UseSkin) Then
                    m.Result = IntPtr.Zero
                    Return
                End If

            Case Win32.WM_NCACTIVATE
                ' A nonzero wParam means the window is becoming active; the ribbon mirrors this to
                ' draw its own active or inactive caption.
                Me.bIsActive = Convert.ToBoolean(m.WParam.ToInt32)

                If Not (Me.oRibbon Is Nothing) Then
                    Me.oRibbon.IsFormActive = Me.bIsActive
                End If

                'Laisser la peinture se faire!
                If (Me.UseSkin) Then
                    Me.Invalidate(Me.oTitleBarRect)

                    ' Besides invalidating, the frame is drawn immediately so the title bar
                    ' changes with the activation rather than on the next paint.
                    oGr = Me.CreateGraphics

                    Try
                        Theme.DrawForm(oGr, Me, Me.ClientRectangle)
                    Finally
                        If Not (oGr Is Nothing) Then
                            oGr.Dispose()
                        End If
                    End Try

                    ' Returning TRUE without calling the base lets the activation proceed while
                    ' Windows draws no native caption.
                    m.Result = New IntPtr(1)

                    Return
                End If
            Case &H47 ' WM_WINDOWPOSCHANGED
                If (Me.UseSkin) Then
                    CalculateSizeConstraints(m)
                    Return
                End If

        End Select

        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Reads the real show state through GetWindowPlacement (iLength must be set first). showCmd 3
    ''' is maximized; 2, 6 and 7 are the minimized variants.
    ''' </summary>
    Private Sub CalculateSizeConstraints(ByRef m As Message)
        Dim oWpl As Win32.WINDOWPLACEMENT
        Dim oState As FormWindowState

        oWpl = New WINDOWPLACEMENT()
        oWpl.iLength = Marshal.SizeOf(GetType(Win32.WINDOWPLACEMENT))

        GetWindowPlacement(Me.Handle, oWpl)

        Select Case oWpl.iShowCmd
            Case 3
                oState = FormWindowState.Maximized
            Case 2, 6, 7
                oState = FormWindowState.Minimized
            Case Else
                oState = FormWindowState.Normal
        End Select

        ' Blocks SetBoundsCore only on a transition into Normal, during base handling of the
        ' message; the flag is cleared right after.
        If oState = FormWindowState.Normal AndAlso oState <> oFormWinState Then
            bCanSetBounds = True
        End If

        MyBase.WndProc(m)

        bCanSetBounds = False
        oFormWinState = oState
        m.Result = IntPtr.Zero
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter discards its value; the theme always comes from the toolkit manager's current
    ''' renderer, so all forms share it.
    ''' </summary>
    Public Property Theme() As IFormTheme
        Get
            Return ToolkitManager.GetInstance.Renderer.FormRenderer
        End Get
        Set(ByVal value As IFormTheme)
        End Set
    End Property

    <Browsable(False)> _
    Public Property IconBounds() As Rectangle
        Get
            Return oIconBounds
        End Get
        Set(ByVal value As Rectangle)
            oIconBounds = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property TitleBarBounds() As Rectangle
        Get
            Return oTitleBarRect
        End Get
        Set(ByVal value As Rectangle)
            If value <> oTitleBarRect Then
                oTitleBarRect = value
            End If

        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsLButtonDown() As Boolean
        Get
            Return Me.bLButtonDown
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property MaxButton() As TitleBarButton
        Get
            Return oMaxButton
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property MinButton() As TitleBarButton
        Get
            Return oMinButton
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property CloseButton() As TitleBarButton
        Get
            Return Me.oCloseButton
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsActive() As Boolean
        Get
            Return Me.bIsActive
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the displayed text inside the title bar
    ''' </summary>
    Public Property ExtendedText() As String
        Get
            Return sExtendedText
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as String.Empty; only a real change raises TextChanged and
            ' repaints the title bar.
            If Value Is Nothing Then
                Value = String.Empty
            End If

            If Not Value = sExtendedText Then
                sExtendedText = Value
                OnTextChanged(System.EventArgs.Empty)

                Me.Invalidate(oTitleBarRect)
            End If
        End Set
    End Property

    Public Property UseSkin() As Boolean
        Get
            ' A maximized MDI child always reports false and falls back to native drawing,
            ' whatever bUseSkin holds.
            Return Me.bUseSkin AndAlso Not (Me.IsMdiChild AndAlso (Me.WindowState = FormWindowState.Maximized))
        End Get
        Set(ByVal value As Boolean)
            If value = Me.bUseSkin Then
                Return
            End If

            Me.bUseSkin = value
            ' OnResize rebuilds the region and layout for the new mode.
            Me.OnResize(EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub CreateHandle()
        ' A maximized form asking for the Windows default location is switched to Manual placement
        ' before its handle is created.
        If StartPosition = FormStartPosition.WindowsDefaultLocation And WindowState = FormWindowState.Maximized Then
            StartPosition = FormStartPosition.Manual
        End If


        MyBase.CreateHandle()
    End Sub

    Public ReadOnly Property HotButton() As TitleBarButton
        Get
            Return Me.oHotButton
        End Get
    End Property

    Protected Sub SetHotButton(ByVal oButton As TitleBarButton)

        ' Any change clears the pressed flag and invalidates both the old and new button bounds so
        ' both repaint in their new state.
        If Not oButton Is Me.oHotButton Then
            Me.bLButtonDown = False

            If Not (Me.oHotButton Is Nothing) Then
                Me.Invalidate(Me.oHotButton.Bounds)
            End If

            Me.oHotButton = oButton

            If Not (Me.oHotButton Is Nothing) Then
                Me.Invalidate(Me.oHotButton.Bounds)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Area left for child controls after the skinned borders, title bar and bottom edge. Example:
    ''' client 800x600 with BorderWidth 4, BorderHeight 4 and TitleBarHeight 30, Normal, with no
    ''' ribbon and no status bar, gives (4,34,792,562).
    ''' </summary>
    Public NotOverridable Overrides ReadOnly Property DisplayRectangle() As System.Drawing.Rectangle
        Get
            Dim oRect As Rectangle
            oRect = ClientRectangle

            If UseSkin Then
                oRect.Inflate(-Theme.BorderWidth, 0)

                If Me.WindowState <> FormWindowState.Maximized Then
                    oRect.Y += Theme.BorderHeight

                    If oStatusBar Is Nothing Then
                        oRect.Height -= ((Theme.BorderHeight * 2) - 1)
                    Else
                        oRect.Height -= Theme.BorderHeight
                    End If

                End If

                If oRibbon Is Nothing Then
                    oRect.Y += Theme.TitleBarHeight
                    oRect.Height -= Theme.TitleBarHeight
                End If

                If Me.WindowState <> FormWindowState.Maximized Then
                    oRect.Height -= 1
                End If

            End If
            Return oRect
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Starts from the blue table's colours and replaces only the frame, title-bar, text and
''' caption-button colours; every other inherited value is kept.
''' </summary>
Public Class O2k7BlackColorTable
    Inherits O2k7blueColorTable
#Region "Constructeur"

    Public Sub New()
        MyBase.New()

        oActiveBorderColor = Color.FromArgb(40, 40, 40)
        oActiveInsideBorderColor = Color.FromArgb(74, 74, 74)
        oActiveTitleBarColor1 = Color.FromArgb(70, 70, 70)
        oActiveTitleBarColor2 = Color.FromArgb(42, 43, 43)
        oTitleBarTextColor1 = Color.White
        oTitleBarTextColor2 = Color.FromArgb(139, 209, 227)
        oInactiveTitleBarTextColor = Color.FromArgb(160, 160, 160)
        oCaptionButtonHotColor1 = Color.FromArgb(182, 189, 197)
        oCaptionButtonHotColor2 = Color.FromArgb(132, 143, 156)
        oCaptionButtonPushedColor1 = Color.FromArgb(152, 159, 167)
        oCaptionButtonPushedColor2 = Color.FromArgb(102, 113, 126)
        oCaptionButtonBorderColor = Color.FromArgb(117, 126, 137)
        oCaptionButtonGlyphColor = Color.FromArgb(129, 129, 129)
    End Sub
#End Region
End Class
End Namespace
