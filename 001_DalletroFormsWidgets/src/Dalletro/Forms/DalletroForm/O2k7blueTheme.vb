' Paints and lays out a custom window frame for DalletroForm: O2k7blueColorTable holds the
' palette, and O2k7Theme implements IFormTheme with it. Layout must run before painting or hit
' testing, because it stores TitleBarBounds, IconBounds and each caption button's Bounds on the
' form, and DrawTitleBar, DrawBorder, DrawButton and GetHitTest read those values back. A form
' with IntegrateRibbon set gets only a 28-pixel gradient strip plus the border, with no icon, text
' or buttons from this theme. Otherwise the full title bar is composed off-screen and copied to
' the target in one step.
Imports Dalletro.Forms.Widgets
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.DalletroForm

Namespace Global.Dalletro.Forms.DalletroForm
    ''' <summary>
    ''' Palette for the theme. The fields are Protected, so a derived table can assign other colors,
    ''' while the public properties only return them; each pair ending in 1 and 2 is the start and
    ''' end of a vertical gradient.
    ''' </summary>
    Public Class O2k7blueColorTable
        Protected oActiveBorderColor As Color = Color.FromArgb(59, 90, 130)
        Protected oInactiveBorderColor As Color = Color.FromArgb(192, 198, 206)

        Protected oActiveInsideBorderColor As Color = Color.FromArgb(176, 203, 239)
        Protected oInactiveInsideBorderColor As Color

        Protected oActiveTitleBarColor1 As Color = Color.FromArgb(227, 238, 253)
        Protected oActiveTitleBarColor2 As Color = Color.FromArgb(202, 223, 250)
        Protected oInactiveTitleBarColor1 As Color = Color.FromArgb(226, 232, 239)
        Protected oInactiveTitleBarColor2 As Color = Color.FromArgb(215, 225, 237)

        Protected oBackColor As Color = SystemColors.Control
        Protected oTitleBarTextColor1 As Color = Color.FromArgb(62, 106, 184)
        Protected oTitleBarTextColor2 As Color = Color.FromArgb(105, 112, 121)
        Protected oInactiveTitleBarTextColor As Color = Color.FromArgb(160, 160, 160)

        ''' <summary>
        ''' The hot pair fills a caption button under the mouse, and the pushed pair replaces it
        ''' while the left button is also down (see DrawButton).
        ''' </summary>
        Protected oCaptionButtonHotColor1 As Color = Color.FromArgb(237, 244, 255)
        Protected oCaptionButtonHotColor2 As Color = Color.FromArgb(210, 228, 254)
        Protected oCaptionButtonPushedColor1 As Color = Color.FromArgb(196, 219, 250)
        Protected oCaptionButtonPushedColor2 As Color = Color.FromArgb(138, 180, 232)

        Protected oCaptionButtonBorderColor As Color = Color.FromArgb(158, 193, 241)
        Protected oCaptionButtonGlyphColor As Color = Color.FromArgb(125, 146, 174)

        Public ReadOnly Property CaptionButtonHotColor1() As Color
            Get
                Return oCaptionButtonHotColor1
            End Get
        End Property
        Public ReadOnly Property CaptionButtonHotColor2() As Color
            Get
                Return oCaptionButtonHotColor2
            End Get
        End Property
        Public ReadOnly Property CaptionButtonPushedColor1() As Color
            Get
                Return oCaptionButtonPushedColor1
            End Get
        End Property
        Public ReadOnly Property CaptionButtonPushedColor2() As Color
            Get
                Return oCaptionButtonPushedColor2
            End Get
        End Property
        Public ReadOnly Property CaptionButtonBorderColor() As Color
            Get
                Return oCaptionButtonBorderColor
            End Get
        End Property
        Public ReadOnly Property CaptionButtonGlyphColor() As Color
            Get
                Return oCaptionButtonGlyphColor
            End Get
        End Property
        Public ReadOnly Property TitleBarTextColor1() As Color
            Get
                Return oTitleBarTextColor1
            End Get
        End Property
        Public ReadOnly Property TitleBarTextColor2() As Color
            Get
                Return oTitleBarTextColor2
            End Get
        End Property
        Public ReadOnly Property InactiveTitleBarTextColor() As Color
            Get
                Return oInactiveTitleBarTextColor
            End Get
        End Property
        Public ReadOnly Property BackColor() As Color
            Get
                Return oBackColor
            End Get
        End Property
        Public ReadOnly Property ActiveTitleBarColor1() As Color
            Get
                Return oActiveTitleBarColor1
            End Get
        End Property
        Public ReadOnly Property ActiveTitleBarColor2() As Color
            Get
                Return oActiveTitleBarColor2
            End Get
        End Property
        Public ReadOnly Property ActiveInsideBorderColor() As Color
            Get
                Return oActiveInsideBorderColor
            End Get
        End Property
        Public ReadOnly Property InactiveTitleBarColor1() As Color
            Get
                Return oInactiveTitleBarColor1
            End Get
        End Property
        Public ReadOnly Property inactiveTitleBarColor2() As Color
            Get
                Return oInactiveTitleBarColor2
            End Get
        End Property
        Public ReadOnly Property ActiveBorderColor() As Color
            Get
                Return oActiveBorderColor
            End Get
        End Property
        Public ReadOnly Property InactiveBorderColor() As Color
            Get
                Return oInactiveBorderColor
            End Get
        End Property
    End Class
    ''' <summary>
    ''' All dimensions are fixed constants, so changing BorderWidth, BorderHeight or TitleBarHeight
    ''' moves every rectangle computed in Layout, DrawBorder and the hit test together.
    ''' </summary>
    Public Class O2k7Theme
        Implements IFormTheme
        Private oColorTable As New O2k7blueColorTable
        Public Property ColorTable() As O2k7blueColorTable
            Get
                Return oColorTable
            End Get
            Set(ByVal Value As O2k7blueColorTable)
                If ColorTable IsNot Value Then
                    oColorTable = Value
                End If
            End Set
        End Property

        Public Sub DrawTitleBarBackGround(ByVal g As Graphics, ByVal oRect As Rectangle, ByVal bActive As Boolean) Implements IFormTheme.DrawTitleBarBackGround
            ' Four-point blend: from the top to 30% of the height the mix rises from color 1 to
            ' 40% of color 2, then jumps to pure color 2 at 30% and fades back to color 1 at the
            ' bottom, giving a split band. DrawTitleBar repeats the same values so both title bar
            ' paths match.
            Dim oTitleBarBlend As New Blend(4)
            With oTitleBarBlend
                .Factors = New Single() {0.0F, 0.4F, 1.0F, 0.0F}
                .Positions = New Single() {0.0F, 0.3F, 0.3F, 1.0F}
            End With

            Using oTitleBarBrush As New System.Drawing.Drawing2D.LinearGradientBrush(oRect, If(bActive, oColorTable.ActiveTitleBarColor1, oColorTable.InactiveTitleBarColor1), If(bActive, oColorTable.ActiveTitleBarColor2, oColorTable.inactiveTitleBarColor2), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                oTitleBarBrush.Blend = oTitleBarBlend
                g.FillRectangle(oTitleBarBrush, oRect)
            End Using
        End Sub
        Public Sub DrawForm(ByVal g As Graphics, ByVal oForm As DalletroForm, ByVal oRect As Rectangle) Implements IFormTheme.DrawForm
            ' The 28-pixel strip matches the height Layout stores in TitleBarBounds for ribbon
            ' forms; otherwise the full title bar is drawn at the bounds Layout computed.
            If oForm.IntegrateRibbon IsNot Nothing Then
                Dim oTitleBarRect As New Rectangle(0, 0, oRect.Width, 28)
                DrawTitleBarBackGround(g, oTitleBarRect, oForm.IsActive)
                DrawBorder(g, oForm, oRect)
            Else
                DrawTitleBar(g, oForm.TitleBarBounds, oForm)
                DrawBorder(g, oForm, oRect)
            End If
        End Sub

        ''' <summary>
        ''' Frame thickness in pixels: DrawBorder paints inside strips BorderWidth - 1 wide, Layout
        ''' adds BorderHeight to a normal window's title bar and places the icon at BorderWidth + 2.
        ''' </summary>
        Public ReadOnly Property BorderWidth() As Integer Implements IFormTheme.BorderWidth
            Get
                Return 3
            End Get
        End Property
        Public ReadOnly Property BorderHeight() As Integer Implements IFormTheme.BorderHeight
            Get
                Return 3
            End Get
        End Property
        Public ReadOnly Property TitleBarHeight() As Integer Implements IFormTheme.TitleBarHeight
            Get
                Return 22
            End Get
        End Property

        ''' <summary>
        ''' Writes the frame geometry onto the form, so it has to run again whenever size or
        ''' WindowState changes, before the next paint or hit test reads the stored bounds.
        ''' </summary>
        Public Sub Layout(ByVal oFormRect As Rectangle, ByVal oForm As DalletroForm) Implements IFormTheme.Layout
            If oForm.IntegrateRibbon Is Nothing Then
                'Titlebar
                Dim oRect As Rectangle = oFormRect
                oRect.Height = TitleBarHeight
                ' Only a normal window's title bar takes in the 3-pixel top border: 22 + 3 = 25
                ' pixels, against 22 when maximized or minimized.
                If Not oForm.WindowState = FormWindowState.Maximized And Not oForm.WindowState = FormWindowState.Minimized Then
                    oRect.Height += BorderHeight
                End If
                oForm.TitleBarBounds = oRect

                'Buttons
                Dim nButtonHeight As Integer = TitleBarHeight - 2
                ' Buttons are 21x21 (nButtonHeight 20 plus 1) and spaced 23 apart from the right
                ' edge. For a normal form whose rect ends at Right = 400, Min, Max and Close start
                ' at X 331, 354 and 377 with Y at Top + 2; when maximized they sit 2 pixels
                ' further left and at Top.
                If oForm.WindowState = FormWindowState.Maximized Then
                    oForm.MinButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 3) - 2, oRect.Top, nButtonHeight + 1, nButtonHeight + 1)
                    oForm.MaxButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 2) - 2, oRect.Top, nButtonHeight + 1, nButtonHeight + 1)
                    oForm.CloseButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 1) - 2, oRect.Top, nButtonHeight + 1, nButtonHeight + 1)
                Else
                    oForm.MinButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 3), oRect.Top + 2, nButtonHeight + 1, nButtonHeight + 1)
                    oForm.MaxButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 2), oRect.Top + 2, nButtonHeight + 1, nButtonHeight + 1)
                    oForm.CloseButton.Bounds = New Rectangle(oRect.Right - ((nButtonHeight + 3) * 1), oRect.Top + 2, nButtonHeight + 1, nButtonHeight + 1)
                End If

                'Icon
                If oForm.WindowState = FormWindowState.Maximized Then
                    ' The 16x16 icon is centred vertically in the title bar: maximized floor((22 -
                    ' 16) / 2) = 3, otherwise floor((25 - 16) / 2) = 4, both at X = 5.
                    oForm.IconBounds = New Rectangle(BorderWidth + 2, CInt(Math.Floor((TitleBarHeight - 16) / 2)), 16, 16)
                Else
                    oForm.IconBounds = New Rectangle(BorderWidth + 2, CInt(Math.Floor((TitleBarHeight + BorderHeight - 16) / 2)), 16, 16)
                End If

            Else
                'WITH RIBBON
                Dim oRect As Rectangle = oFormRect
                ' With a ribbon only TitleBarBounds is set; the button and icon bounds keep their
                ' previous values, and GetHitTest still tests the button bounds.
                oRect.Height = 28
                oForm.TitleBarBounds = oRect
            End If
        End Sub
        ''' <summary>
        ''' Maps a point, in the same coordinates as oRect and the stored bounds, to a Win32 hit
        ''' code. Resize zones are tested first and only when not maximized: 4-pixel bands on the
        ''' left, top and bottom, the outer 4 pixels on the right, and an 18x18 bottom-right grip.
        ''' </summary>
        Public Function GetHitTest(ByVal oPt As Point, ByVal oForm As DalletroForm, ByVal oRect As Rectangle) As Integer Implements IFormTheme.GetHitTest
            If oForm.WindowState <> FormWindowState.Maximized Then
                If oPt.X < oRect.Left + 4 Then
                    If oPt.Y < oRect.Top + 4 Then
                        Return Win32.HTTOPLEFT
                    ElseIf oPt.Y > oRect.Bottom - 4 Then
                        Return Win32.HTBOTTOMLEFT
                    Else
                        Return Win32.HTLEFT
                    End If
                ElseIf oPt.X > oRect.Right - 18 Then
                    If oPt.Y > oRect.Bottom - 18 Then
                        Return Win32.HTBOTTOMRIGHT
                    ElseIf oPt.X > oRect.Right - 4 Then
                        If oPt.Y < oRect.Top + 4 Then
                            Return Win32.HTTOPRIGHT
                        Else
                            Return 11 'HTRIGHT
                        End If
                    End If
                ElseIf oPt.Y > oRect.Bottom - 4 Then
                    Return Win32.HTBOTTOM
                ElseIf oPt.Y < oRect.Top + 4 And oPt.X < oRect.Right - 100 Then
                    Return Win32.HTTOP
                End If
            End If
            ' Inside the title bar, the icon counts only when shown and without a ribbon; the
            ' caption buttons report client so the form gets their mouse messages, and the rest is
            ' draggable caption.
            If oForm.TitleBarBounds.Contains(oPt) Then
                If oForm.ShowIcon AndAlso oForm.IntegrateRibbon Is Nothing Then
                    If oForm.IconBounds.Contains(oPt) Then
                        Return 5 'HTMENU
                    End If
                End If
                If oForm.MinButton.Bounds.Contains(oPt) OrElse oForm.MaxButton.Bounds.Contains(oPt) OrElse oForm.CloseButton.Bounds.Contains(oPt) Then
                    Return 1 'HTCLIENT
                End If
                Return Win32.HTCAPTION
            End If
            Return 1 'HTCLIENT
        End Function

        ''' <summary>
        ''' Limits the clear to oRect by swapping in a clip and then restoring the saved one, so the
        ''' area outside oRect is left untouched.
        ''' </summary>
        Public Sub DrawBackground(ByVal e As PaintEventArgs, ByVal oRect As Rectangle) Implements IFormTheme.DrawBackground
            Dim clip As Region = e.Graphics.Clip
            e.Graphics.SetClip(oRect)
            e.Graphics.Clear(oColorTable.BackColor)
            e.Graphics.Clip = clip
            clip.Dispose()
        End Sub
        ''' <summary>
        ''' Draws the form icon scaled to 16x16 into IconBounds, which Layout must already have set.
        ''' </summary>
        Protected Sub DrawIcon(ByRef g As Graphics, ByRef oForm As DalletroForm)
            Using largerIcon As New Icon(oForm.Icon, New Size(16, 16))
                If oForm.WindowState = FormWindowState.Maximized Then
                    g.DrawIcon(largerIcon, oForm.IconBounds)
                Else
                    g.DrawIcon(largerIcon, oForm.IconBounds)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Everything is drawn into a BufferedGraphics sized to oRect, and the final Render copies
        ''' it to g at once, so gradient, text and buttons show up together; nothing reaches g
        ''' before Render.
        ''' </summary>
        Public Sub DrawTitleBar(ByVal g As Graphics, ByVal oRect As Rectangle, ByVal oForm As DalletroForm)
            Using Graph As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(g, oRect)
                Dim oTitleBarBlend As New Blend(4)
                With oTitleBarBlend
                    .Factors = New Single() {0.0F, 0.4F, 1.0F, 0.0F}
                    .Positions = New Single() {0.0F, 0.3F, 0.3F, 1.0F}
                End With

                Using oTitleBarBrush As New System.Drawing.Drawing2D.LinearGradientBrush(oRect, If(oForm.IsActive, oColorTable.ActiveTitleBarColor1, oColorTable.InactiveTitleBarColor1), If(oForm.IsActive, oColorTable.ActiveTitleBarColor2, oColorTable.inactiveTitleBarColor2), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                    oTitleBarBrush.Blend = oTitleBarBlend
                    Graph.Graphics.FillRectangle(oTitleBarBrush, oRect)
                End Using
                ' Draw the icon
                Using ft As New Font(oForm.Font, FontStyle.Regular)
                    If oForm.ShowIcon Then
                        DrawIcon(Graph.Graphics, oForm)

                        Dim oldTextRenderingHint = Graph.Graphics.TextRenderingHint
                        Graph.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                        Graph.Graphics.TextRenderingHint = oldTextRenderingHint
                    Else
                        Dim oldTextRenderingHint As Drawing.Text.TextRenderingHint = Graph.Graphics.TextRenderingHint
                        Graph.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                        Graph.Graphics.TextRenderingHint = oldTextRenderingHint
                    End If
                End Using
                ' Draw the text
                Dim str As String = oForm.Text & " | " & oForm.ExtendedText
                Using ft As New Font(oForm.Font.FontFamily, oForm.Font.Size + 1)
                    Dim fullwidth As Integer = TextRenderer.MeasureText(str, ft).Width
                    Dim mainTextWidth As Integer = TextRenderer.MeasureText(oForm.Text, ft).Width
                    ' Determine the area available for the text.
                    Dim txtArea As Rectangle = oRect
                    txtArea.Inflate(-2, -2)

                    ' Offset the text based on the presence of the appicon.
                    If oForm.ShowIcon Then
                        txtArea.X += 25
                        txtArea.Width -= 85
                    Else
                        txtArea.X += 5
                        txtArea.Width -= 60
                    End If

                    ' Centres the full string: with fullwidth 111, X = 27 + (311 - 111) / 2 = 127,
                    ' and the gray part starts mainTextWidth further right. Y is fixed at 3, and a
                    ' string wider than txtArea starts left of it.
                    TextRenderer.DrawText(Graph.Graphics, oForm.Text, ft, New Point(CInt(txtArea.Left + ((txtArea.Width - fullwidth) / 2)), 3), Color.DarkBlue, TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
                    TextRenderer.DrawText(Graph.Graphics, " | " & oForm.ExtendedText, ft, New Point(CInt(mainTextWidth + txtArea.Left + ((txtArea.Width - fullwidth) / 2)), 3), Color.Gray, TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
                End Using
                ' Each button is drawn, but only the one the form reports as HotButton gets a
                ' background, and IsLButtonDown switches that one to the pushed colors.
                DrawButton(Graph.Graphics, oForm.MinButton, oForm.HotButton Is oForm.MinButton, oForm.IsLButtonDown)
                DrawButton(Graph.Graphics, oForm.MaxButton, oForm.HotButton Is oForm.MaxButton, oForm.IsLButtonDown)
                DrawButton(Graph.Graphics, oForm.CloseButton, oForm.HotButton Is oForm.CloseButton, oForm.IsLButtonDown)

                ' Separator on the title bar's last pixel row, in the active inside-border color
                ' whether or not the form is active.
                Using myPen As New Pen(oColorTable.ActiveInsideBorderColor)
                    Graph.Graphics.DrawLine(myPen, oRect.Left, oRect.Bottom - 1, oRect.Right, oRect.Bottom - 1)
                End Using
                Graph.Render()
            End Using
        End Sub
        ''' <summary>
        ''' Fills 2-pixel inside strips below TitleBarBounds on both sides, and along the bottom
        ''' only for a normal window without an integrated status bar; then strokes the rounded
        ''' outline, again only for a normal window.
        ''' </summary>
        Public Sub DrawBorder(ByVal g As Graphics, ByVal oForm As DalletroForm, ByVal oRect As Rectangle)
            Dim oInsideBorderColor As Color = IIf(oForm.IsActive, oColorTable.ActiveInsideBorderColor, oColorTable.InactiveBorderColor)
            Using myBrush As New SolidBrush(oInsideBorderColor)
                ' Draw in border on left
                g.FillRectangle(myBrush, 1, oForm.TitleBarBounds.Bottom, BorderWidth - 1, oRect.Height - oForm.TitleBarBounds.Bottom - 1)
                ' and right
                g.FillRectangle(myBrush, oRect.Width - BorderWidth, oForm.TitleBarBounds.Bottom, BorderWidth - 1, oRect.Height - oForm.TitleBarBounds.Bottom - 1)
                ' Draw in border on bottom
                If oForm.WindowState = FormWindowState.Normal AndAlso oForm.IntegrateStatusBar Is Nothing Then
                    g.FillRectangle(myBrush, 1, oRect.Height - BorderHeight, oRect.Width - 2, BorderHeight - 1)
                End If
            End Using

            ' Now draw a rounded border around the whole outside of the form like in winxp
            oRect.Width -= 1
            ' Shrinking by 1 keeps the pen's right and bottom strokes inside the rectangle; oRect
            ' is ByVal, so the caller's value stays as it was. The outline is the same
            ' 6-pixel-radius path GetBorderRegionPath returns.
            oRect.Height -= 1
            If oForm.WindowState = FormWindowState.Normal Then
                Using pth As System.Drawing.Drawing2D.GraphicsPath = GetBorderRegionPath(oRect)
                    ' Draw a rounded border
                    Dim oldSM As Drawing2D.SmoothingMode = g.SmoothingMode
                    ' Anti-aliasing smooths the rounded corners and is put back afterwards so
                    ' later drawing on g keeps the caller's mode.
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    If oForm.IsActive Then
                        Using myPen As New Pen(oColorTable.ActiveBorderColor)
                            g.DrawPath(myPen, pth)
                        End Using
                    Else
                        Using myPen As New Pen(oColorTable.InactiveBorderColor)
                            g.DrawPath(myPen, pth)
                        End Using
                    End If
                    g.SmoothingMode = oldSM
                End Using
            End If
        End Sub
        ''' <summary>
        ''' A background appears only when bHot is set; otherwise only the glyph is drawn, chosen by
        ''' ButtonType at an offset of (5, 6) from Bounds.Location.
        ''' </summary>
        Public Sub DrawButton(ByVal g As Graphics, ByVal oButton As TitleBarButton, ByVal bHot As Boolean, ByVal bPressed As Boolean)
            ' Shrink the rectangle.
            Dim buttonRect As Rectangle = oButton.Bounds
            ' Shrinking by 1 keeps the fill and the outline inside Bounds: a 21x21 button is drawn
            ' as 20x20.
            buttonRect.Width -= 1
            buttonRect.Height -= 1

            If bHot Then
                Using gradBrush As New LinearGradientBrush(buttonRect, If(bPressed, oColorTable.CaptionButtonPushedColor1, oColorTable.CaptionButtonHotColor1), If(bPressed, oColorTable.CaptionButtonPushedColor2, oColorTable.CaptionButtonHotColor2), Drawing2D.LinearGradientMode.Vertical)
                    Dim gradBlend As New Blend(4)
                    With gradBlend
                        .Factors = New Single() {0.0F, 0.4F, 1.0F, 0.0F}
                        ' Same banded blend as the title bar, but split at mid-height.
                        .Positions = New Single() {0.0F, 0.5F, 0.5F, 1.0F}
                    End With
                    gradBrush.Blend = gradBlend

                    ' Draw the gradient.
                    g.FillRectangle(gradBrush, buttonRect)
                End Using

                ' Draw a white line around the inside of the border.
                Dim rLine As Rectangle = buttonRect
                ' The white highlight sits 1 pixel inside the 2-pixel-radius rounded border drawn
                ' next.
                rLine.Inflate(-1, -1)
                g.DrawRectangle(Pens.White, rLine)

                Using myPen As New Pen(oColorTable.CaptionButtonBorderColor)
                    Using borderPath As GraphicsPath = DrawingHelpers.GetRoundedRectPath(buttonRect, 2)
                        g.DrawPath(myPen, borderPath)
                    End Using
                End Using
            End If

            ' Get the reference point.
            Dim refPt As Point = oButton.Bounds.Location
            ' For a button at (331, 2) the glyph origin is (336, 8); the Close cross spans 10x8
            ' pixels from there, and the Restore glyph reaches one row above it.
            refPt.Offset(5, 6)

            Using myPen As New Pen(oColorTable.CaptionButtonGlyphColor)
                ' draw the glyph.
                Select Case oButton.ButtonType
                    Case TitleBarButtonType.Minimize
                        g.DrawLine(myPen, refPt.X, refPt.Y + 8, refPt.X + 8, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 7, refPt.X + 8, refPt.Y + 7)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 6, refPt.X + 8, refPt.Y + 6)
                    Case TitleBarButtonType.Maximize
                        g.DrawLine(myPen, refPt.X, refPt.Y, refPt.X + 10, refPt.Y)
                        g.DrawLine(myPen, refPt.X + 10, refPt.Y, refPt.X + 10, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X + 10, refPt.Y + 8, refPt.X, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 8, refPt.X, refPt.Y)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 1, refPt.X + 10, refPt.Y + 1)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 2, refPt.X + 10, refPt.Y + 2)
                    Case TitleBarButtonType.Close
                        g.DrawLine(myPen, refPt.X, refPt.Y, refPt.X + 8, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X + 1, refPt.Y, refPt.X + 9, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X + 2, refPt.Y, refPt.X + 10, refPt.Y + 8)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 8, refPt.X + 8, refPt.Y)
                        g.DrawLine(myPen, refPt.X + 1, refPt.Y + 8, refPt.X + 9, refPt.Y)
                        g.DrawLine(myPen, refPt.X + 2, refPt.Y + 8, refPt.X + 10, refPt.Y)
                    Case TitleBarButtonType.Restore
                        g.DrawLine(myPen, refPt.X, refPt.Y + 2, refPt.X + 6, refPt.Y + 2)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 3, refPt.X + 6, refPt.Y + 3)
                        g.DrawLine(myPen, refPt.X + 6, refPt.Y + 2, refPt.X + 6, refPt.Y + 7)
                        g.DrawLine(myPen, refPt.X + 6, refPt.Y + 7, refPt.X, refPt.Y + 7)
                        g.DrawLine(myPen, refPt.X, refPt.Y + 7, refPt.X, refPt.Y + 2)
                        g.DrawLine(myPen, refPt.X + 2, refPt.Y - 1, refPt.X + 8, refPt.Y - 1)
                        g.DrawLine(myPen, refPt.X + 2, refPt.Y, refPt.X + 8, refPt.Y)
                        g.DrawLine(myPen, refPt.X + 8, refPt.Y - 1, refPt.X + 8, refPt.Y + 4)
                        g.DrawLine(myPen, refPt.X + 6, refPt.Y + 4, refPt.X + 8, refPt.Y + 4)
                        g.DrawLine(myPen, refPt.X + 2, refPt.Y - 1, refPt.X + 2, refPt.Y + 2)
                End Select
            End Using
        End Sub
        ''' <summary>
        ''' Rounded rectangle of radius 6 from DrawingHelpers; DrawBorder strokes this same shape.
        ''' </summary>
        Public Function GetBorderRegionPath(ByVal oRect As Rectangle) As System.Drawing.Drawing2D.GraphicsPath Implements IFormTheme.GetBorderRegionPath
            Return DrawingHelpers.GetRoundedRectPath(oRect, 6)
        End Function


        Public Event RedrawNeeded() Implements IFormTheme.RedrawNeeded

        ''' <summary>
        ''' The interface's caption colors come straight from the color table's title bar text
        ''' entries.
        ''' </summary>
        Public ReadOnly Property ActiveFormCaptionColor1() As Color Implements IFormTheme.ActiveFormCaptionColor1
            Get
                Return oColorTable.TitleBarTextColor1
            End Get
        End Property

        Public ReadOnly Property ActiveFormCaptionColor2() As Color Implements IFormTheme.ActiveFormCaptionColor2
            Get
                Return oColorTable.TitleBarTextColor2
            End Get
        End Property

        Public ReadOnly Property InactiveFormCaptionColor() As Color Implements IFormTheme.InactiveFormCaptionColor
            Get
                Return oColorTable.InactiveTitleBarTextColor
            End Get
        End Property

    End Class

End Namespace
