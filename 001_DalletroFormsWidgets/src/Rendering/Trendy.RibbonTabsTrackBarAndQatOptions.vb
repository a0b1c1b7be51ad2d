' Paints the ribbon chrome for the Trendy renderer: the ribbon background with the owner form's
' caption centred in the title strip, the ribbon tab buttons, the round track bar buttons and the
' QAT options glyph button. Each method draws straight onto the Graphics passed in, using the
' class's colour table, border pen and form renderer. The tab and track bar painters share a
' fade-animation pattern: they read alpha and source from the control's current FadeAnimation and
' then clear it once it reports finished. The antialiased steps reset SmoothingMode to HighSpeed
' afterwards, so later drawing on the same Graphics runs in fast mode.
#Region "Imports"

Imports System.Text
Imports System.Reflection

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ComponentModel.Com2Interop

Imports Dalletro.Forms.DalletroForm
Imports Dalletro.Forms.Widgets.Widgets.RepeatButton
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Widgets.Animation.Animator
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports Dalletro.Forms.Widgets.CabinetWidgets
Imports Dalletro.Forms.InvokeUtility

#End Region

Namespace Rendering

#Region "Trendy"

    Partial Public Class Trendy : Implements IToolkitRenderer, IDisposable

#Region "W+  ▫ Ribbon"

        ''' <summary>
        ''' Draw background for Ribbon
        ''' </summary>
        Public Sub DrawRibbonBackground(ByVal g As Graphics, _
                ByVal oRibbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon) _
        Implements IToolkitRenderer.DrawRibbonBackground

            '/* draw overall background
            Using oBackgroundBrush As New SolidBrush(oColorTable.RibbonBackgroundColor)
                ' The whole ribbon rectangle is filled first, so the title bar, separator lines
                ' and caption drawn next land on top of a known colour.
                g.FillRectangle(oBackgroundBrush, oRibbon.Bounds)
            End Using
            '/* for style of title text
            With Me.FormRenderer

                ' The title bar rectangle starts at -3,-3 and is 6 pixels wider than the ribbon,
                ' so it overhangs both sides by 3 pixels and its bottom edge ends at y = 25, the
                ' row where the separator lines start.
                .DrawTitleBarBackGround(g, New Rectangle(-3, -3, _
                    oRibbon.Bounds.Width + 6, 28), oRibbon.IsFormActive)

                ' Two one-pixel lines, a faint dark one at y = 25 (alpha 40) and a faint light one
                ' at y = 26 (alpha 70), form a bevel under the title strip.
                Using oPen2 As New Pen(System.Drawing.Color.FromArgb(40, _
                          System.Drawing.Color.Black))
                    g.DrawLine(oPen2, oRibbon.Bounds.Left, 25, _
                                      oRibbon.Bounds.Right, 25)
                End Using

                Using oPen3 As New Pen(System.Drawing.Color.FromArgb(70, _
                          System.Drawing.Color.White))
                    g.DrawLine(oPen3, oRibbon.Bounds.Left, 26, _
                                      oRibbon.Bounds.Right, 26)
                End Using

                ' When the ribbon is minimised, the same dark-then-light pair is repeated at
                ' Bottom - 2 and Bottom - 1 to close off the collapsed ribbon's lower edge.
                If oRibbon.GetDisplayMode() = RibbonDisplayMode.Minimized Then

                    Using oPen2 As New Pen(System.Drawing.Color.FromArgb(40, _
                            System.Drawing.Color.Black))
                        g.DrawLine(oPen2, oRibbon.Bounds.Left, _
                            oRibbon.Bounds.Bottom - 2, _
                                  oRibbon.Bounds.Right, oRibbon.Bounds.Bottom - 2)
                    End Using

                    Using oPen3 As New Pen(System.Drawing.Color.FromArgb(70, _
                          System.Drawing.Color.White))
                        g.DrawLine(oPen3, oRibbon.Bounds.Left, _
                            oRibbon.Bounds.Bottom - 1, _
                                      oRibbon.Bounds.Right, _
                                  oRibbon.Bounds.Bottom - 1)
                    End Using

                End If

                '/* draw owner's title on center-top of the ribbon ; 
                If oRibbon.GetForm() IsNot Nothing Then

                    '/* assembly full text of title
                    Dim oContextualTitleText As String = oRibbon.GetForm().Text + _
                        StringDecryptor.GetString(262913793) + oRibbon.GetForm().ExtendedText
                    ' The caption font is the form's font family one point larger. The full
                    ' caption and the form text alone are both measured in it, so the caption can
                    ' be split into two rectangles drawn in different colours.
                    Using oTitleFont As New System.Drawing.Font(oRibbon.GetForm().Font.FontFamily, _
                                            oRibbon.GetForm().Font.Size + 1)
                        Dim CaptionActualSize As Integer = TextRenderer.MeasureText(oContextualTitleText, oTitleFont).Width
                        Dim oTitleText1ActualWidth As Integer = _
                          TextRenderer.MeasureText(oRibbon.GetForm().Text, oTitleFont).Width
                        Dim oTitleText1 As Rectangle
                        Dim oTitleText2 As Rectangle

                        ' If the full caption is wider than the cached ribbon bounds, both parts
                        ' are squeezed. Otherwise the caption is centred and each part keeps its
                        ' measured width.
                        If CaptionActualSize > oRibbon.GetCachedBounds().Width Then

                            ' Worked example: cached width 400 and caption 500 give a ratio of
                            ' 0.8. A first part measured at 300 gets a 240-pixel rectangle, and
                            ' the second part gets the remaining 160 pixels up to the right edge,
                            ' where PathEllipsis trims whatever no longer fits.
                            Dim ratio As Double = oRibbon.GetCachedBounds().Width / CaptionActualSize

                            oTitleText1 = New System.Drawing.Rectangle(oRibbon.GetCachedBounds().Left, _
                                           oRibbon.GetCachedBounds().Top, _
                                          CInt(oTitleText1ActualWidth * ratio), _
                                           oRibbon.GetCachedBounds().Height)
                            oTitleText2 = New System.Drawing.Rectangle(oTitleText1.Right, _
                                           oRibbon.GetCachedBounds().Top, _
                                           oRibbon.GetCachedBounds().Right - oTitleText1.Right, _
                                           oRibbon.GetCachedBounds().Height)

                        Else

                            ' Centred case: with cached Left 0, width 600 and caption 400, the
                            ' first part starts at 100 and takes its measured width, say 250. The
                            ' second part then starts at 350 and is 150 wide. CInt rounds the
                            ' halved difference to the nearest even integer when it ends in .5.
                            oTitleText1 = New System.Drawing.Rectangle( _
                                CInt(oRibbon.GetCachedBounds().Left + (oRibbon.GetCachedBounds().Width - CaptionActualSize) / 2), _
                                                 oRibbon.GetCachedBounds().Top, _
                                                 oTitleText1ActualWidth, _
                                                 oRibbon.GetCachedBounds().Height)
                            oTitleText2 = New System.Drawing.Rectangle(oTitleText1.Right, _
                                           oRibbon.GetCachedBounds().Top, _
                                           CaptionActualSize - oTitleText1ActualWidth, _
                                           oRibbon.GetCachedBounds().Height)

                        End If

                        '/* draw caption
                        TextRenderer.DrawText(g, _
                                 oRibbon.GetForm().Text, _
                                 oTitleFont, _
                                              oTitleText1, _
                                              CType(IIf(oRibbon.GetForm().IsActive, _
                                                        oFormRenderer.ActiveFormCaptionColor1, _
                                                        oFormRenderer.InactiveFormCaptionColor), Color), _
                                              TextFormatFlags.PathEllipsis Or _
                                              TextFormatFlags.PreserveGraphicsClipping Or _
                                              TextFormatFlags.PreserveGraphicsTranslateTransform)
                        ' The second part is the StringDecryptor string plus the form's
                        ' ExtendedText, drawn in ActiveFormCaptionColor2 while the form is active.
                        ' IIf returns Object, so the chosen colour is cast back to Color, and IIf
                        ' evaluates both colour properties whichever branch is taken.
                        TextRenderer.DrawText(g, _
                                 StringDecryptor.GetString(262913807) + oRibbon.GetForm().ExtendedText, _
                                 oTitleFont, _
                                              oTitleText2, _
                                              CType(IIf(oRibbon.GetForm().IsActive, _
                                                        oFormRenderer.ActiveFormCaptionColor2, _
                                                        oFormRenderer.InactiveFormCaptionColor), Color), _
                                              TextFormatFlags.PathEllipsis Or _
                                              TextFormatFlags.PreserveGraphicsClipping Or _
                                              TextFormatFlags.PreserveGraphicsTranslateTransform)
                    End Using

                End If

            End With

        End Sub

#End Region

#Region "W+  ▫ Ribbon Tab Button"

        ''' <summary>
        ''' draw background of Ribbon Tab Button
        ''' drawing quality is high ; lower suggested [for all supposed to be performed quick drawing]
        ''' </summary>
        Public Sub DrawRibbonTabButtonBackground(ByVal g As Graphics, ByVal oButton As RibbonTabButton) _
        Implements IToolkitRenderer.DrawRibbonTabButtonBackground

            ' The defaults mean fully opaque with no animation in progress. They apply whenever
            ' the button has no current animation.
            Dim oHotTransparency As Integer = 255
            Dim oAnimationSource As AnimationEvent = AnimationEvent.None

            ' CurrentAnimation is cast to FadeAnimation, so any other animation type assigned here
            ' makes the cast throw.
            If oButton.CurrentAnimation IsNot Nothing Then

                oHotTransparency = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
                oAnimationSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource

                ' The values are read before the finished animation is cleared, so its last frame
                ' is still painted. The next paint then falls back to the 255 / None defaults.
                If oButton.CurrentAnimation.HasFinished Then
                    oButton.CurrentAnimation = Nothing
                End If

            End If

            ' The active tab and the inactive tabs use different shapes and fills. The Selected
            ' overlay further down is painted over whichever branch ran.
            If oButton.IsActive Then

                ' The outline starts and ends on the bottom edge at the outer corners and steps in
                ' 2 pixels above the bottom. This gives the tab small outward feet, with 2-pixel
                ' chamfers at the top corners.
                Dim points() As Point = New Point() {New Point(oButton.Bounds.Left, oButton.Bounds.Bottom - 0), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Left + 4, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 5, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Right - 1, oButton.Bounds.Bottom - 0)}

                g.SmoothingMode = SmoothingMode.AntiAlias

                Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                             oColorTable.RibbonPageSwitcherBgColor1, _
                                                             ControlPaint.LightLight(oColorTable.RibbonPageSwitcherBgColor1), _
                                                             LinearGradientMode.Horizontal)

                    ' With factors 0, 1, 0 at positions 0, 0.5, 1, the horizontal gradient runs
                    ' from the base colour at both edges to its LightLight tint in the centre.
                    Dim oblend As Blend = New Blend(3)
                    oblend.Factors = New Single() {0.0F, 1.0F, 0.0F}
                    oblend.Positions = New Single() {0.0F, 0.5F, 1.0F}
                    oHotBrush.Blend = oblend

                    g.FillPolygon(oHotBrush, points)

                End Using

                ' DrawLines leaves the polygon open, so no border line is drawn along the tab's
                ' bottom.
                g.DrawLines(oBorderPen, points)

                ' Two faint vertical lines (alpha 30 and 18) just inside the right edge give the
                ' active tab a soft shadow on that side.
                Using oHighlightPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(30, _
                          System.Drawing.Color.Black))
                    g.DrawLine(oHighlightPen, oButton.Bounds.Right - 2, oButton.Bounds.Top + 3, _
                            oButton.Bounds.Right - 2, oButton.Bounds.Bottom - 3)
                End Using

                Using oHighlightPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(18, _
                          System.Drawing.Color.Black))
                    g.DrawLine(oHighlightPen, oButton.Bounds.Right - 1, oButton.Bounds.Top + 4, _
                            oButton.Bounds.Right - 1, oButton.Bounds.Bottom - 2)
                End Using

                ' The edge glow shows while the tab is hot or pressed, and for the whole of any
                ' fade animation. Its alpha follows the animation, so it fades out after the mouse
                ' leaves.
                If oButton.IsHot() OrElse _
                    oButton.State = Dalletro.Forms.Widgets.Widgets.WidgetState.Pressed OrElse _
                    oAnimationSource <> AnimationEvent.None Then

                    ' The 3-pixel glow alpha is 120 scaled by the fade value: 255 gives 120, and
                    ' 128 gives 15360 / 255 = 60.2, which CInt rounds to 60.
                    Using oEdgePen2 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(CInt(120 * oHotTransparency / _
                              255), oColorTable.HighLightColor2), 3.0F)
                        g.DrawLine(oEdgePen2, oButton.Bounds.Left + 2, oButton.Bounds.Top + 3, _
                                oButton.Bounds.Left + 2, oButton.Bounds.Bottom - 1)
                        g.DrawLine(oEdgePen2, oButton.Bounds.Right - 3, oButton.Bounds.Top + 3, _
                                oButton.Bounds.Right - 3, oButton.Bounds.Bottom - 1)
                        g.DrawLine(oEdgePen2, oButton.Bounds.Left + 2, oButton.Bounds.Top + 1, _
                                oButton.Bounds.Right - 3, oButton.Bounds.Top + 1)
                    End Using

                End If

                ' SmoothingMode is set back to HighSpeed rather than to whatever it was before
                ' this method ran.
                g.SmoothingMode = SmoothingMode.HighSpeed

            Else

                ' Inactive tabs use a weaker highlight: alpha 80 at full fade, or CInt(80 * 128 /
                ' 255) = 40 at fade value 128.
                Dim oInactiveHotTransparency As Integer = CInt(80 * oHotTransparency / _
                             255)

                If oButton.IsHot() OrElse _
                    oButton.State = Dalletro.Forms.Widgets.Widgets.WidgetState.Pressed OrElse _
                    oAnimationSource <> AnimationEvent.None Then

                    ' This outline has no feet. Both ends stop at Bottom - 1 on the inset sides,
                    ' so an inactive hot tab draws as a plain rounded box.
                    Dim points() As Point = New Point() {New Point(oButton.Bounds.Left + 2, oButton.Bounds.Bottom - 1), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Left + 4, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 5, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Bottom - 1)}

                    ' Each 'n * 255 \ 255' expression reduces to n, so the colour is RGB 255, 218,
                    ' 78 at the inactive alpha.
                    Using oHotBrush As Brush = New SolidBrush(Color.FromArgb(oInactiveHotTransparency, _
                                                                            Color.FromArgb(255 * 255 \ 255, _
                                                                            218 * 255 \ 255, _
                                                                            78 * 255 \ 255)))
                        ' The lower half gets a flat fill. For a 24-pixel-high tab it starts at
                        ' Top + 12 and is 12 high, inset 3 pixels from each side.
                        g.FillRectangle(oHotBrush, _
                                        New Rectangle(oButton.Bounds.Left + 3, _
                                                CInt(oButton.Bounds.Top + (oButton.Bounds.Height / 2)), _
                                                    oButton.Bounds.Width - 6, CInt(oButton.Bounds.Height / 2)))
                    End Using

                    ' The upper half uses a horizontal gradient from the same colour to
                    ' Transparent. The blend below returns to the colour at both ends, so the
                    ' sides are tinted and the centre is clear.
                    Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(New Rectangle(oButton.Bounds.Left + 3, oButton.Bounds.Top, oButton.Bounds.Width - 6, CInt(oButton.Bounds.Height / 2)), _
                                                                 Color.FromArgb(oInactiveHotTransparency, _
                                                                                Color.FromArgb(255 * 255 \ 255, _
                                                                                218 * 255 \ 255, _
                                                                                78 * 255 \ 255)), _
                                                                                Color.Transparent, _
                                                                                LinearGradientMode.Horizontal)
                        ' Positions and factors must have the same length, starting at 0 and
                        ' ending at 1. Blend(3) matches the three entries of each.
                        Dim oblend As Blend = New Blend(3)
                        oblend.Positions = New Single() {0.0F, 0.5F, 1.0F}
                        oblend.Factors = New Single() {0.0F, 1.0F, 0.0F}
                        oHotBrush.Blend = oblend
                        g.FillRectangle(oHotBrush, New Rectangle(oButton.Bounds.Left + 3, oButton.Bounds.Top, oButton.Bounds.Width - 6, CInt(oButton.Bounds.Height / 2)))
                    End Using

                    ' The hot border's alpha follows the fade value directly, so it fades in and
                    ' out with the animation.
                    Using oHighlightPen As New System.Drawing.Pen(Color.FromArgb(oHotTransparency, _
                              oColorTable.BorderColor))
                        g.DrawLines(oHighlightPen, points)
                    End Using

                    ' White lines one pixel inside the left, right and top borders give the
                    ' inactive hot tab an inner highlight at the same alpha.
                    Using oEdgePen2 As New System.Drawing.Pen(Color.FromArgb(oHotTransparency, _
                              Color.White))
                        g.DrawLine(oEdgePen2, oButton.Bounds.Left + 3, oButton.Bounds.Top + 2, _
                                oButton.Bounds.Left + 3, oButton.Bounds.Bottom - 1)
                        g.DrawLine(oEdgePen2, oButton.Bounds.Right - 4, oButton.Bounds.Top + 2, _
                                oButton.Bounds.Right - 4, oButton.Bounds.Bottom - 1)
                        g.DrawLine(oEdgePen2, oButton.Bounds.Left + 4, oButton.Bounds.Top + 1, _
                                oButton.Bounds.Right - 5, oButton.Bounds.Top + 1)
                    End Using

                End If

            End If

            ' Selected is checked independently of IsActive, so a selected tab gets this opaque
            ' fill and border over any fill drawn above.
            If oButton.Selected Then

                Dim points() As Point = New Point() {New Point(oButton.Bounds.Left, oButton.Bounds.Bottom), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Left + 2, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Left + 4, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 5, oButton.Bounds.Top), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Top + 2), _
                                                     New Point(oButton.Bounds.Right - 3, oButton.Bounds.Bottom - 3), _
                                                     New Point(oButton.Bounds.Right - 1, oButton.Bounds.Bottom)}

                g.SmoothingMode = SmoothingMode.AntiAlias

                ' The vertical gradient runs between two fixed warm tones rather than colour-table
                ' entries, so theme colours do not change the selected look.
                Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                             System.Drawing.Color.FromArgb(253, 242, 213), _
                                                             System.Drawing.Color.FromArgb(251, 223, 158), _
                                                             LinearGradientMode.Vertical)
                    ' Two positions at 0.15 make a hard step. The top 15% moves from 80% toward
                    ' the second colour back to the first, then the colour jumps to the second and
                    ' fades to 30% by the bottom.
                    Dim oblend As Blend = New Blend(4)
                    oblend.Factors = New Single() {0.8F, 0.0F, 1.0F, 0.3F}
                    oblend.Positions = New Single() {0.0F, 0.15F, 0.15F, 1.0F}
                    oHotBrush.Blend = oblend
                    g.FillPolygon(oHotBrush, points)

                End Using

                ' This local pen, in a fixed colour, is used only for the selected outline. It is
                ' disposed here, unlike the class-level border pen used for the active tab.
                Using oBorderPen As New System.Drawing.Pen(System.Drawing.Color.FromArgb(204, 192, 160))

                    g.DrawLines(oBorderPen, points)

                End Using


            End If


        End Sub

#End Region

#Region "W+  ▫ Track Bar▪Button"

        Public Sub DrawTrackBarButtonBackGround(ByVal g As Graphics, _
                                                ByVal oButton As Dalletro.Forms.Widgets.Widgets.RepeatButton) _
        Implements IToolkitRenderer.DrawTrackBarButtonBackGround

            ' The same fade-animation read-and-clear pattern as the tab button applies here,
            ' including the FadeAnimation cast.
            Dim oHotTransparency As Integer = 255
            Dim oAnimationSource As AnimationEvent = AnimationEvent.None

            If oButton.CurrentAnimation IsNot Nothing Then

                oHotTransparency = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
                oAnimationSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource

                If oButton.CurrentAnimation.HasFinished Then
                    oButton.CurrentAnimation = Nothing
                End If

            End If

            ' Rectangle is a value type, so shrinking this copy leaves oButton.Bounds unchanged.
            Dim oButtonBounds As Rectangle = oButton.Bounds

            ' DrawEllipse covers pixels up to X + Width and Y + Height. Shrinking by one keeps the
            ' outline inside the button's bounds.
            oButtonBounds.Height -= 1
            oButtonBounds.Width -= 1

            ' The gradient is laid out on the full bounds while the ellipse fills the shrunken
            ' rectangle, so the highlight band stays centred on the button.
            Using oGradientBrush As New LinearGradientBrush(oButton.Bounds, _
                                                            System.Drawing.Color.White, _
                                                            Color.FromArgb(150, Color.Gray), _
                                                            LinearGradientMode.Vertical)

                ' Factors 0, 1, 0 make the fill white at top and bottom and 150-alpha gray through
                ' the middle.
                Dim oBlend As New Blend(3)
                oBlend.Positions = New Single() {0.0F, 0.5F, 1.0F}
                oBlend.Factors = New Single() {0.0F, _
                                               1.0F, _
                                               0.0F}
                oGradientBrush.Blend = oBlend

                g.FillEllipse(oGradientBrush, _
                        oButtonBounds)

                ' The hover tint uses the same condition and alpha formula as the tab glow: 120 at
                ' full fade, falling as the fade value drops.
                If oButton.IsHot() OrElse _
                    oButton.State = Dalletro.Forms.Widgets.Widgets.WidgetState.Pressed OrElse _
                    oAnimationSource <> AnimationEvent.None Then

                    Using oHoverBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CInt(120 * oHotTransparency / _
                              255), oColorTable.HighLightColor2))

                        '/* draw color for button flavor
                        g.FillEllipse(oHoverBrush, _
                           oButtonBounds)

                    End Using

                End If

            End Using

            '/* draw border
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' The border is drawn after the brush is released, antialiased with the class-level
            ' border pen, and then smoothing is set back to HighSpeed.
            g.DrawEllipse(Me.oBorderPen, oButtonBounds)
            g.SmoothingMode = SmoothingMode.HighSpeed

        End Sub

#End Region

#Region "W+  ▫ Button-like Glyph  ( QAT▪Options )"

        ''' <summary>
        ''' The QAT options glyph button has no painting of its own: it passes its bounds and
        ''' itself, with flag arguments False and True, to the shared DrawButtonBackgroundInternal
        ''' routine.
        ''' </summary>
        Public Sub DrawQatOptionsButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Dalletro.Forms.Widgets.Widgets.GlyphButton) _
                                                  Implements IToolkitRenderer.DrawQatOptionsButtonBackground

            Me.DrawButtonBackgroundInternal(g, oButton.Bounds, oButton, False, True)

        End Sub

#End Region

    End Class

#End Region

End Namespace
