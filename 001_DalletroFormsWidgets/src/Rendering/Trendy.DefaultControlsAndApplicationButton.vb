' Paints the Trendy look for several stock widgets and for the round application button as part of
' the IToolkitRenderer implementation. Each Draw method reads a widget's bounds and state
' (enabled, hot, pressed, checked, selected) and layers gradient fills, glows and borders using
' the color table, border pen and button blend that the class holds. The round-button and
' gallery-button painters take their opacity from the widget's current FadeAnimation and drop that
' animation once it reports HasFinished, so later paints fall back to full opacity.
' DrawApplicationButtonBackground simply hands the widget's own bounds to the private
' DrawRoundButton.
Imports Dalletro.Forms.Widgets.Widgets, Dalletro.Forms.Common, System.Drawing, System.Drawing.Drawing2D, System.Windows.Forms, System.Text, Dalletro.Forms.Widgets.Animation, Dalletro.Forms.Widgets.Widgets.Ribbon, Dalletro.Forms.Widgets.Widgets.DateTime

Namespace Rendering
    Partial Public Class Trendy
        Implements IToolkitRenderer, IDisposable

#Region " Variables "


#End Region

#Region " Default Control Renderer "

        ''' <summary>
        ''' Draws in three nested rings: the outer border, a gradient fill and ring shrunk two
        ''' pixels per side, and a check dot shrunk one more. A 13x13 CircleBounds gives an 11x11
        ''' border, a 7x7 fill and a 5x5 dot. iAlpha is not read.
        ''' </summary>
        Public Sub DrawRadioButton(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.RadioButton, ByVal iAlpha As Integer) Implements IToolkitRenderer.DrawRadioButton
            Dim oCircleBounds As Rectangle = oButton.CircleBounds
            oCircleBounds.Inflate(-1, -1)
            g.SmoothingMode = SmoothingMode.AntiAlias
            If oButton.IsInheritedEnabled Then
                g.DrawEllipse(oBorderPen, oCircleBounds)
            Else
                Using oPen As Pen = New Pen(Me.oColorTable.DisabledBorder)
                    g.DrawEllipse(oPen, oCircleBounds)
                End Using
            End If
            Dim GoldColor As Color = Color.FromArgb(255, 216, 68)
            oCircleBounds.Inflate(-2, -2)
            ' Hot buttons get gold blended toward white as the gradient start, and all others get
            ' light gray. The gradient always ends in white, running top-left to bottom-right.
            Dim SelectedColor As Color = IIf(oButton.IsHot(), Common.DrawingHelpers.DegradeColor(GoldColor, Color.White, 30), Color.FromArgb(200, 200, 200))
            Using oBrush As LinearGradientBrush = New LinearGradientBrush(oCircleBounds, SelectedColor, Color.White, Drawing2D.LinearGradientMode.ForwardDiagonal)
                g.FillEllipse(oBrush, oCircleBounds)
            End Using
            Dim BorderColor As Color = If(oButton.IsHot(), GoldColor, Color.FromArgb(162, 172, 185))
            Dim oGradientBrush As LinearGradientBrush = New LinearGradientBrush(oCircleBounds, Color.Gray, Color.White, LinearGradientMode.ForwardDiagonal)
            Dim BorderPen As Pen = New Pen(oGradientBrush, 1)

            g.DrawEllipse(BorderPen, oCircleBounds)
            BorderPen.Dispose()
            oGradientBrush.Dispose()
            If oButton.Checked Then
                oCircleBounds.Inflate(-1, -1)
                If oButton.IsInheritedEnabled Then
                    Using oBrush As Brush = New SolidBrush(Me.oColorTable.DarkForeColor)
                        g.FillEllipse(oBrush, oCircleBounds)
                    End Using
                Else
                    g.FillEllipse(Brushes.Gray, oCircleBounds)
                End If
            End If
            ' Sets the mode to HighSpeed after the anti-aliased ellipses, so later drawing on the
            ' same Graphics is not smoothed.
            g.SmoothingMode = SmoothingMode.HighSpeed
        End Sub

        Public Sub DrawProgressBar(ByVal g As System.Drawing.Graphics, ByVal oBar As Widgets.ProgressBar) Implements IToolkitRenderer.DrawProgressBar
            Dim Polygon As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oBar.Bounds)
            Using oBrush As LinearGradientBrush = New LinearGradientBrush(oBar.Bounds, Color.FromArgb(202, 207, 217), Color.FromArgb(220, 224, 234), LinearGradientMode.Vertical)
                g.FillPolygon(oBrush, Polygon)
            End Using
            ' Sizes the filled part in proportion to the value's place in the range. With Minimum
            ' 0, Maximum 200, Value 50 and a width of 120, w is 50 * 120 / 200 = 30.
            Dim w As Integer = (oBar.Value - oBar.Minimum) * oBar.Bounds.Width / (oBar.Maximum - oBar.Minimum)
            Dim oRect As Rectangle
            oRect = New Rectangle(oBar.Bounds.Left, oBar.Bounds.Top, w, oBar.Bounds.Height - 1)
            ' Zero width is skipped because GDI+ rejects a LinearGradientBrush built on an empty
            ' rectangle.
            If oRect.Width > 0 Then
                Using oBrush As LinearGradientBrush = New LinearGradientBrush(oRect, Color.FromArgb(180, 208, 140), Color.FromArgb(108, 158, 47), LinearGradientMode.Vertical)
                    ' The blend climbs to only 0.3 of the light-to-dark run over the top half. It
                    ' then jumps to full dark at the midpoint and eases back to 0.8, which gives
                    ' the fill a two-tone glossy band.
                    Dim oBlend As Blend = New Blend(4)
                    oBlend.Factors = New Single() {0, 0.3, 1, 0.8}
                    oBlend.Positions = New Single() {0, 0.5, 0.5, 1}
                    oBrush.Blend = oBlend
                    g.FillRectangle(oBrush, oRect)
                End Using
                ' A horizontal overlay from clear to half-white lightens the fill toward its
                ' leading edge.
                Using oBrush As LinearGradientBrush = New LinearGradientBrush(oRect, Color.Transparent, Color.FromArgb(150, Color.White), LinearGradientMode.Horizontal)
                    g.FillRectangle(oBrush, oRect)
                End Using
            End If
            If (oBar.ShowPercentage = True) Then
                ' PreserveGraphicsTranslateTransform keeps the text in line with any translation
                ' already applied to g, as the other shapes are.
                TextRenderer.DrawText(g, oBar.Value & StringDecryptor.GetString(262912184) & oBar.Unit, oBar.Font, oBar.Bounds, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsTranslateTransform)
            End If
            If (oBar.ShowBorder = True) Then
                g.DrawPolygon(GetBorderPen(), Polygon)
            End If

        End Sub
        Public Sub DrawToolBarSeparator(ByVal g As System.Drawing.Graphics, ByVal oSeparator As Widgets.ToolBarSeparator) Implements IToolkitRenderer.DrawToolBarSeparator
            ' Two one-pixel lines, the border color and then white one pixel to the right, make an
            ' etched groove. They are inset 2 pixels from the top and 3 from the bottom.
            g.DrawLine(Me.oBorderPen, oSeparator.Bounds.Left + 2, oSeparator.Bounds.Top + 2, oSeparator.Bounds.Left + 2, oSeparator.Bounds.Bottom - 3)
            g.DrawLine(Pens.White, oSeparator.Bounds.Left + 3, oSeparator.Bounds.Top + 2, oSeparator.Bounds.Left + 3, oSeparator.Bounds.Bottom - 3)
        End Sub
        ''' <summary>
        ''' No-op: this renderer keeps no per-state visuals for text fields.
        ''' </summary>
        Public Sub TextWidgetStateChanged(ByVal _Source As Animation.AnimationEvent, ByVal oText As Widgets.TextField) Implements IToolkitRenderer.TextWidgetStateChanged
        End Sub
        ''' <summary>
        ''' Draws only the bottom edge line of the tab bar, in the disabled border color when the
        ''' bar or a parent is disabled.
        ''' </summary>
        Public Sub DrawTabBarForeground(ByVal g As System.Drawing.Graphics, ByVal oTabbar As Widgets.TabBar) Implements IToolkitRenderer.DrawTabBarForeground
            If oTabbar.IsInheritedEnabled Then
                g.DrawLine(Me.oBorderPen, oTabbar.Bounds.Left, oTabbar.Bounds.Bottom - 1, oTabbar.Bounds.Right - 1, oTabbar.Bounds.Bottom - 1)
            Else
                Using oPen As Pen = New Pen(Me.oColorTable.DisabledBorder)
                    g.DrawLine(oPen, oTabbar.Bounds.Left, oTabbar.Bounds.Bottom - 1, oTabbar.Bounds.Right - 1, oTabbar.Bounds.Bottom - 1)
                End Using
            End If
        End Sub

#End Region

#Region " ApplicationButton Theme "

        Private Sub DrawRoundButton(ByVal g As Graphics, ByVal oButton As Widgets.Button, ByVal oBounds As Rectangle)
            Dim iHotAlpha As Integer = 255
            Dim iPressAlpha As Integer = 255
            Dim iAnimationSource As AnimationEvent = AnimationEvent.None
            ' Shrinking by 3 leaves room for the shadow drawn one pixel down and right inside the
            ' original bounds. A 43x43 button becomes a 40x40 ellipse, which matches the image box
            ' used below.
            oBounds.Width = oBounds.Width - 3
            oBounds.Height = oBounds.Height - 3
            Using pen As New Pen(Color.FromArgb(30, Color.Black))
                Dim shadow As Rectangle = oBounds
                shadow.Offset(1, 1)
                g.DrawEllipse(pen, shadow)
            End Using
            ' While a fade runs, its hot and pressed transparencies replace the full-opacity
            ' defaults. A finished animation is cleared here but, unlike the gallery button, no
            ' repaint is requested.
            If (Not oButton.CurrentAnimation Is Nothing) Then
                iHotAlpha = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
                iPressAlpha = CType(oButton.CurrentAnimation, FadeAnimation).PressedTransparency
                iAnimationSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource
                If oButton.CurrentAnimation.HasFinished Then
                    oButton.CurrentAnimation = Nothing
                End If
            End If

            ' A selected button always shows its highlight at full strength, whatever the fade has
            ' reached.
            If oButton.Selected Then
                iHotAlpha = 255
            End If
            If oButton.IsInheritedEnabled Then
                Using oBrush2 As LinearGradientBrush = New LinearGradientBrush(oBounds, Color.White, Color.White, LinearGradientMode.Vertical)
                    Dim Colors As ColorBlend = New ColorBlend(4)
                    Colors.Colors = New Color() {Color.FromArgb(237, 240, 244), Color.FromArgb(197, 206, 221), Color.FromArgb(142, 160, 188), Color.FromArgb(255, 255, 255)}
                    ' The repeated 0.45 position makes a hard edge between the light upper half
                    ' and the darker lower half.
                    Colors.Positions = New Single() {0, 0.45, 0.45, 1}
                    oBrush2.InterpolationColors = Colors
                    g.FillEllipse(oBrush2, oBounds)
                End Using
                Using path As New GraphicsPath
                    ' Covers the lower half of the button, inset 5 pixels on the left and 4 on the
                    ' right. The path gradient fades from near-white at a point close to the
                    ' bottom to transparent at the edge, giving a reflected glow.
                    Dim location As New Rectangle(oBounds.Left + 5, oBounds.Top + (oBounds.Height / 2), oBounds.Width - 9, oBounds.Height / 2)
                    path.AddEllipse(location)
                    Using oBrush As PathGradientBrush = New PathGradientBrush(path)
                        oBrush.CenterPoint = New Point(oBounds.Left + oBounds.Width / 2 - 2, oBounds.Bottom - 5)
                        oBrush.CenterColor = Color.FromArgb(240, Color.White)
                        oBrush.SurroundColors = New Color() {Color.Transparent}
                        g.FillEllipse(oBrush, location)
                    End Using
                End Using
                g.DrawEllipse(Me.oBorderPen, oBounds)
                ' While the popup is open, a fixed half-opacity highlight, a light pushed tint and
                ' an opaque hot border are drawn. These ignore any running fade.
                If oButton.IsPopupShown Then
                    Using oBrush As New LinearGradientBrush(oButton.Bounds, Color.FromArgb(128, Me.oColorTable.HighLightColor1), Color.FromArgb(128, Me.oColorTable.HighLightColor2), LinearGradientMode.Vertical)
                        oBrush.Blend = Me.oButtonBlend
                        g.FillEllipse(oBrush, oBounds)
                    End Using
                    Using oBrush As New SolidBrush(Color.FromArgb(30, Me.oColorTable.PushedColor))
                        g.FillEllipse(oBrush, oBounds)
                    End Using
                    Using p As New Pen(Color.FromArgb(255, Me.oColorTable.HotButtonBorder))
                        g.DrawEllipse(p, oBounds)
                    End Using
                ElseIf oButton.Selected OrElse oButton.IsHot() OrElse oButton.State = WidgetState.Pressed OrElse iAnimationSource <> AnimationEvent.None Then
                    ' The top of the highlight uses 75% of the hot alpha and the bottom uses half
                    ' of it. At 255 that gives 191 and 128, and midway through a fade at 100 it
                    ' gives 75 and 50.
                    Using oBrush As New LinearGradientBrush(oButton.Bounds, Color.FromArgb(iHotAlpha * 75 / 100, Me.oColorTable.HighLightColor1), Color.FromArgb(iHotAlpha / 2, Me.oColorTable.HighLightColor2), LinearGradientMode.Vertical)
                        oBrush.Blend = Me.oButtonBlend
                        g.FillEllipse(oBrush, oBounds)
                    End Using

                    If oButton.State = WidgetState.Pressed Then
                        ' The pushed tint peaks at alpha 30 and scales with the fade: 255 gives
                        ' 30, and 128 gives 15.
                        Using oBrush As New SolidBrush(Color.FromArgb(30 * iPressAlpha / 255, Me.oColorTable.PushedColor))
                            g.FillEllipse(oBrush, oBounds)
                        End Using
                    End If
                    Using p As New Pen(Color.FromArgb(iHotAlpha, Me.oColorTable.HotButtonBorder))
                        g.DrawEllipse(p, oBounds)
                    End Using

                End If
                If (Not oButton.Image Is Nothing) Then
                    ' The image is centered in a fixed 40x40 box one pixel in from the left. The
                    ' widget's own Enabled flag, not the inherited one, decides how the image is
                    ' drawn.
                    DrawingHelpers.DrawImage(g, oButton.Image, New Rectangle(oBounds.Left + 1, oBounds.Top, 40, 40), ContentAlignment.MiddleCenter, oButton.Enabled)
                End If
            Else

                ' A disabled button gets a flat gradient fill and a border, with no glow,
                ' shadow-free highlight or image.
                Using oBrush As New LinearGradientBrush(oButton.Bounds, Me.oColorTable.DisabledColor1, Me.oColorTable.DisabledColor2, LinearGradientMode.Vertical)
                    oBrush.Blend = Me.oButtonBlend
                    g.FillEllipse(oBrush, oBounds)
                End Using
                Using p As New Pen(Me.oColorTable.DisabledBorder)
                    g.DrawEllipse(p, oBounds)
                End Using

            End If

        End Sub
        ''' <summary>
        ''' The application button is drawn as the round button filling the widget's full bounds.
        ''' </summary>
        Public Sub DrawApplicationButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.Button) Implements IToolkitRenderer.DrawApplicationButtonBackground
            DrawRoundButton(g, oButton, oButton.Bounds)
        End Sub

        Public ReadOnly Property FormRenderer() As DalletroForm.IFormTheme Implements IToolkitRenderer.FormRenderer
            Get
                Return Me.oFormRenderer
            End Get
        End Property

        ''' <summary>
        ''' Draws the bitmap at its native pixel size with its top-left corner at (iX, iY).
        ''' </summary>
        Public Sub DrawShowDialogButton(ByVal g As System.Drawing.Graphics, ByVal iX As Integer, ByVal iY As Integer) Implements IToolkitRenderer.DrawShowDialogButton
            g.DrawImageUnscaled(Me.oShowDialogBitmap, iX, iY)
        End Sub

#End Region

#Region " Ribbon Gallery Button "

        ''' <summary>
        ''' Paints the hover or press highlight of a gallery button as a one-pixel-rounded polygon,
        ''' then fills the content area white. A disabled button draws nothing.
        ''' </summary>
        Public Sub DrawGalleryButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.Ribbon.GalleryButton) Implements IToolkitRenderer.DrawGalleryButtonBackground
            Dim iHotAlpha As Integer = 255
            Dim iPressAlpha As Integer = 255
            Dim iAnimationSource As AnimationEvent = AnimationEvent.None
            If (Not oButton.CurrentAnimation Is Nothing) Then
                iHotAlpha = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
                iPressAlpha = CType(oButton.CurrentAnimation, FadeAnimation).PressedTransparency
                iAnimationSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource
                ' Invalidate asks for one more paint once the fade ends, so the button is redrawn
                ' in its settled state without the animation.
                If oButton.CurrentAnimation.HasFinished Then
                    oButton.CurrentAnimation = Nothing
                    oButton.Invalidate()
                End If
            End If
            Dim oPoly As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oButton.Bounds)
            If oButton.Enabled Then
                ' The highlight appears only while the button is hot, pressed or still fading.
                If oButton.IsHot() OrElse oButton.State = WidgetState.Pressed OrElse iAnimationSource <> AnimationEvent.None Then
                    Using oBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                      Color.FromArgb(iHotAlpha, Me.oColorTable.HighLightColor1), _
                      Color.FromArgb(iHotAlpha, Me.oColorTable.HighLightColor2), _
                        LinearGradientMode.Vertical)
                        oBrush.Blend = Me.oButtonBlend
                        g.FillPolygon(oBrush, oPoly)
                    End Using

                    If oButton.State = WidgetState.Pressed Then
                        Using oBrush As SolidBrush = New SolidBrush( _
                          Color.FromArgb(70 * iPressAlpha / 255, Me.oColorTable.PushedColor))
                            g.FillPolygon(oBrush, oPoly)
                        End Using
                    End If
                    Using oPen As Pen = New Pen(Color.FromArgb(iHotAlpha, Me.oColorTable.HotButtonBorder))
                        g.DrawPolygon(oPen, oPoly)
                    End Using

                    Dim oInnerBounds As Rectangle = oButton.Bounds
                    ' Removing one pixel from width and height offsets DrawRectangle, which paints
                    ' one pixel past them. The inset then keeps the white inner line just inside
                    ' the polygon border.
                    oInnerBounds.Height = oInnerBounds.Height - 1
                    oInnerBounds.Width = oInnerBounds.Width - 1

                    oInnerBounds.Inflate(-1, -1)
                    Using pen As New Pen(Color.FromArgb(iHotAlpha, Color.White))
                        g.DrawRectangle(pen, oInnerBounds)
                    End Using

                End If
                ' The white fill is painted after the highlight for every enabled button. The
                ' highlight therefore shows only in the padding ring around the content.
                g.FillRectangle(Brushes.White, oButton.BoundsWithoutPadding)
            End If
        End Sub

#End Region


    End Class
End Namespace
