' Paints combo box buttons, list and combo box borders, the status bar, tab buttons and tab page
' frames for the renderer, and starts fade animations when a button changes state. The drawing
' methods reuse the renderer's border pen, glyph brushes, color table and button blend across
' calls, and build short-lived pens and brushes in Using blocks. Tab drawing reads the fade values
' from the button's current animation and clears that animation once it reports it has finished.
' Dispose releases the shared pen and brushes once.
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Widgets.Widgets

Namespace Rendering
Partial Public Class Trendy
    Implements IToolkitRenderer, IDisposable

#Region "Buttons"

    ''' <summary>
    ''' draws a combo button background
    ''' </summary>
    ''' <param name="g">The graphics object</param>
    ''' <param name="oButton">The combobox</param>
    Public Sub DrawComboBoxButtonBackground(ByVal g As Graphics, ByVal oButton As ComboBoxButton) Implements IToolkitRenderer.DrawComboBoxButtonBackground

        ' Regular mode paints a framed button with a full-size arrow; any other mode paints a
        ' small arrow and shows a background only while the parent container is hot.
        If oButton.GetMode() = ComboBoxButtonMode.Regular Then

            DrawButtonBackgroundInternal(g, oButton.Bounds, oButton, True, False)

            ' The frame is Width - 1 by Height - 1 because DrawRectangle covers one pixel more
            ' than the size it is given, so this keeps the outline inside the button bounds.
            If oButton.IsInheritedEnabled Then
                g.DrawRectangle(oBorderPen, New Rectangle(oButton.Bounds.Left, oButton.Top, oButton.Width - 1, oButton.Height - 1))
            Else
                Using _pen As New Pen(oColorTable.DisabledBorder)
                    g.DrawRectangle(_pen, New Rectangle(oButton.Bounds.Left, oButton.Top, oButton.Width - 1, oButton.Height - 1))
                End Using
            End If

            ' Height / 2 yields a Double that is rounded to an Integer when the point is built,
            ' which puts the arrow close to the vertical middle whatever the button height.
            DrawingHelpers.DrawGlyph(g, oGlyphBrush, New Point(oButton.Bounds.Left + 4, oButton.Bounds.Top + oButton.Bounds.Height / 2 - 2), DrawingHelpers.GlyphType.DownArrow)

        Else
            ' With no parent container there is no hot state to follow, so only the glyph is
            ' drawn.
            If oButton.ParentContainer IsNot Nothing Then
                If oButton.ParentContainer.IsHot() Then
                    DrawButtonBackgroundInternal(g, oButton.Bounds, oButton, True, False)
                End If
            End If

            ' Subtracting 3 and 1 from the centre offsets the small arrow so that it sits roughly
            ' centred both ways.
            DrawingHelpers.DrawGlyph(g, oGlyphBrush, New Point(oButton.Bounds.Left + oButton.Bounds.Width / 2 - 3, oButton.Bounds.Top + oButton.Bounds.Height / 2 - 1), DrawingHelpers.GlyphType.SmallDownArrow)

        End If

    End Sub

    ''' <summary>
    ''' Paints only the optional border; when ShowBorder is off, nothing is drawn.
    ''' </summary>
    Public Sub DrawListBoxForeground(ByVal g As Graphics, ByVal oList As ListBox) Implements IToolkitRenderer.DrawListBoxForeground

        If oList.ShowBorder Then
            DrawDefaultBorder(g, oList)
        End If

    End Sub
#End Region

#Region "Status bar"

    ''' <summary>
    ''' Draws one grip dot: a 2x2 white square shifted by one pixel down and right, then a 2x2 gray
    ''' square on top of it, so that only an L-shaped white edge stays visible below and to the
    ''' right.
    ''' </summary>
    Private Sub DrawGripDots(ByVal intX As Integer, ByVal intY As Integer, ByVal g As Graphics, ByVal oWhite As SolidBrush, ByVal oGray As SolidBrush)

        g.FillRectangle(oWhite, New Rectangle(intX + 1, intY + 1, 2, 2))
        g.FillRectangle(oGray, New Rectangle(intX, intY, 2, 2))

    End Sub

    ''' <summary>
    ''' Draws the status bar background
    ''' </summary>
    ''' <param name="g">The graphics object</param>
    ''' <param name="oStatusBar">The status bar</param>
    Public Sub DrawStatusBarBackground(ByVal g As Graphics, ByVal oStatusBar As StatusBar) Implements IToolkitRenderer.DrawStatusBarBackground

        'background
        Using oFill As New LinearGradientBrush(oStatusBar.Bounds, oColorTable.StatusBarNormalBackgroundColor1, oColorTable.StatusBarNormalBackgroundColor2, LinearGradientMode.Vertical)
            ' Positions 0.4 appear twice so that the gradient jumps at 40% of the height. Each
            ' factor is the share of the second color, so the fill goes from 10% to 50% over the
            ' top part, jumps to 100%, and falls back to the first color at the bottom.
            Dim oBlend As New Blend(4)
            oBlend.Positions(0) = 0.0F
            oBlend.Positions(1) = 0.4F
            oBlend.Positions(2) = 0.4F
            oBlend.Positions(3) = 1F

            oBlend.Factors(0) = 0.1F
            oBlend.Factors(1) = 0.5F
            oBlend.Factors(2) = 1.0F
            oBlend.Factors(3) = 0.0F

            oFill.Blend = oBlend

            g.FillRectangle(oFill, oStatusBar.Bounds)
        End Using

        'draw the borders
        g.DrawLine(oBorderPen, oStatusBar.Bounds.Left, oStatusBar.Bounds.Top, oStatusBar.Bounds.Right - 1, oStatusBar.Bounds.Top)
        ' A white line one pixel below the dark top border gives the bar a raised edge.
        g.DrawLine(System.Drawing.Pens.White, oStatusBar.Bounds.Left, oStatusBar.Bounds.Top + 1, oStatusBar.Bounds.Right - 1, oStatusBar.Bounds.Top + 1)

        ' LinearGradientBrush throws for a rectangle with zero width or height, so the extension
        ' area is filled only when it holds widgets and has a positive size.
        If oStatusBar.WidgetsInExtension > 0 AndAlso oStatusBar.ExtensionRect.Width > 0 AndAlso oStatusBar.ExtensionRect.Height > 0 Then

            'background
            Using oBrush As New LinearGradientBrush(oStatusBar.ExtensionRect, oColorTable.StatusBarExtensionBackgroundColor1, oColorTable.StatusBarExtensionBackgroundColor2, LinearGradientMode.Vertical)
                g.FillRectangle(oBrush, oStatusBar.ExtensionRect)
            End Using

            ' The dark left edge, plus a half-transparent white line one pixel to its right,
            ' separates the extension area from the rest of the bar.
            g.DrawLine(oBorderPen, oStatusBar.ExtensionRect.Left, oStatusBar.ExtensionRect.Top, oStatusBar.ExtensionRect.Left, oStatusBar.ExtensionRect.Bottom - 1) 'left border

            Using _pen As New Pen(System.Drawing.Color.FromArgb(110, System.Drawing.Color.White))
                g.DrawLine(_pen, oStatusBar.ExtensionRect.Left + 1, oStatusBar.ExtensionRect.Top, oStatusBar.ExtensionRect.Left + 1, oStatusBar.ExtensionRect.Bottom - 1) 'left highlight
            End Using
        End If

        ' Six dots form a staircase in the bottom-right corner: three in the column 6 px from the
        ' right edge, two at 10 px and one at 14 px. For Right = 200 and Bottom = 30, the column
        ' at x 194 has dots at y 24, 20 and 16.
        If oStatusBar.ShowGrip Then

            ' Both grip brushes are 110/255 alpha, so the dots blend with whatever gradient lies
            ' beneath them.
            Using oGray As New SolidBrush(System.Drawing.Color.FromArgb(110, System.Drawing.Color.Black)), _
           oWhite As New SolidBrush(System.Drawing.Color.FromArgb(110, System.Drawing.Color.White))
                DrawGripDots(oStatusBar.Bounds.Right - 6, oStatusBar.Bounds.Bottom - 6, g, oWhite, oGray)

                DrawGripDots(oStatusBar.Bounds.Right - 6, oStatusBar.Bounds.Bottom - 10, g, oWhite, oGray)
                DrawGripDots(oStatusBar.Bounds.Right - 6, oStatusBar.Bounds.Bottom - 14, g, oWhite, oGray)

                DrawGripDots(oStatusBar.Bounds.Right - 10, oStatusBar.Bounds.Bottom - 6, g, oWhite, oGray)
                DrawGripDots(oStatusBar.Bounds.Right - 10, oStatusBar.Bounds.Bottom - 10, g, oWhite, oGray)

                DrawGripDots(oStatusBar.Bounds.Right - 14, oStatusBar.Bounds.Bottom - 6, g, oWhite, oGray)

            End Using

        End If

    End Sub

#End Region

#Region "Dispose"


    ''' <summary>
    ''' Disposes Trendy Colors.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes later calls do nothing, so the shared pen and brushes are released only
        ' once.
        If Not _disposed Then
            oBorderPen.Dispose()
            oInactiveGlyphBrush.Dispose()
            oGlyphBrush.Dispose()
        End If

        _disposed = True
    End Sub

    ''' <summary>
    ''' Disposes Trendy Colors.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Once Dispose has run, the runtime is told it no longer needs to finalize this object.
        System.GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Button State Changed"

    ''' <summary>
    ''' Each of the four handled events queues a FadeAnimation for the same event, passing the value
    ''' 10. Any other event queues nothing, but the button is still invalidated so that it repaints
    ''' in its new state.
    ''' </summary>
    Public Sub ButtonStateChanged(ByVal _Source As AnimationEvent, ByVal oButton As Widgets.Button) Implements IToolkitRenderer.ButtonStateChanged

        Select Case _Source
            Case AnimationEvent.FromHot
                oAnimationManager.AddAnimation(New FadeAnimation(oButton, AnimationEvent.FromHot, 10))
            Case AnimationEvent.FromPressed
                oAnimationManager.AddAnimation(New FadeAnimation(oButton, AnimationEvent.FromPressed, 10))
            Case AnimationEvent.ToHot
                oAnimationManager.AddAnimation(New FadeAnimation(oButton, AnimationEvent.ToHot, 10))
            Case AnimationEvent.ToPressed
                oAnimationManager.AddAnimation(New FadeAnimation(oButton, AnimationEvent.ToPressed, 10))
        End Select

        oButton.Invalidate()

    End Sub

#End Region

#Region "ComboBox"

    Public Sub DrawComboboxForeground(ByVal g As Graphics, ByVal oCombo As ComboBox) Implements IToolkitRenderer.DrawComboboxForeground

        If oCombo.ShowBorder Then
            DrawDefaultBorder(g, oCombo)
        End If

    End Sub

#End Region

#Region "TabItem"

    Private Sub DrawVisualStudioTab(ByVal oGraphics As Graphics, ByVal oButton As TabButton)

        Dim oRect As Rectangle = oButton.Bounds

        Dim iHotTransparency As Integer = 255
        Dim iPressedTransparency As Integer = 255
        Dim _aniSource As AnimationEvent = AnimationEvent.None

        ' Tab outline: a slanted left edge rising from the bottom-left, a short bevel, a flat top,
        ' a small bevel at the top-right, then straight down. For Bounds (0,0,100,24) the points
        ' are (0,23), (16,3), (21,0), (92,0), (94,2) and (94,23). The last 6 px on the right stay
        ' outside the shape and are used for the shadow.
        Dim newPoints() As Point = New Point() {New Point(oButton.Bounds.Left, oButton.Bounds.Bottom - 1), _
                                                    New Point(oButton.Bounds.Left + 16, oButton.Bounds.Top + 3), _
                                                    New Point(oButton.Bounds.Left + 21, oButton.Bounds.Top), _
                                                    New Point(oButton.Bounds.Right - 8, oButton.Bounds.Top), _
                                                    New Point(oButton.Bounds.Right - 6, oButton.Bounds.Top + 2), _
                                                    New Point(oButton.Bounds.Right - 6, oButton.Bounds.Bottom - 1)}

        ' The fade values are read before a finished animation is cleared, so its last frame still
        ' paints. Later paints fall back to full opacity with no animation source.
        If oButton.CurrentAnimation Is Nothing = False Then
            iHotTransparency = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
            iPressedTransparency = CType(oButton.CurrentAnimation, FadeAnimation).PressedTransparency
            _aniSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource
            If oButton.CurrentAnimation.HasFinished Then
                oButton.CurrentAnimation = Nothing
            End If
        End If

        If oButton.IsInheritedEnabled Then
            If oButton.IsActive Then
                Using _fillBrush As New LinearGradientBrush(oRect, oColorTable.FocusHighLightColor1, oColorTable.FocusHighLightColor2, LinearGradientMode.Vertical)
                    _fillBrush.Blend = oButtonBlend
                    oGraphics.FillPolygon(_fillBrush, newPoints)
                End Using
            Else
                Using _fillBrush As New LinearGradientBrush(oRect, oColorTable.NormalButtonBackGround1, oColorTable.NormalButtonBackGround2, LinearGradientMode.Vertical)
                    _fillBrush.Blend = oButtonBlend
                    oGraphics.FillPolygon(_fillBrush, newPoints)
                End Using
            End If

            ' Only the outline is anti-aliased, so the slanted edge looks smooth. The mode is then
            ' set to HighSpeed for the drawing that follows.
            oGraphics.SmoothingMode = SmoothingMode.AntiAlias
            oGraphics.DrawPolygon(oBorderPen, newPoints)

            oGraphics.SmoothingMode = SmoothingMode.HighSpeed
        Else
            Using oBrush As New LinearGradientBrush(oRect, oColorTable.DisabledColor1, oColorTable.DisabledColor2, LinearGradientMode.Vertical)
                oBrush.Blend = oButtonBlend
                oGraphics.FillPolygon(oBrush, newPoints)
            End Using

            oGraphics.SmoothingMode = SmoothingMode.AntiAlias
            Using _pen As New Pen(oColorTable.DisabledBorder)
                oGraphics.DrawPolygon(_pen, newPoints)
            End Using
            oGraphics.SmoothingMode = SmoothingMode.HighSpeed
        End If

        ' The overlay is also drawn while an animation source is set, so a fade out of the hot or
        ' pressed look keeps showing after the state has already changed.
        If oButton.IsHot() OrElse oButton.State = WidgetState.Pressed OrElse _
            _aniSource <> AnimationEvent.None Then

            Using oBrush As New LinearGradientBrush(oButton.Bounds, Color.FromArgb(iHotTransparency, oColorTable.HighLightColor1), _
                                                    Color.FromArgb(iHotTransparency, oColorTable.HighLightColor2), LinearGradientMode.Vertical)
                oBrush.Blend = oButtonBlend
                oGraphics.FillPolygon(oBrush, newPoints)
            End Using

            If oButton.State = WidgetState.Pressed Then
                ' The pressed tint peaks at alpha 70 and scales with the fade. For example, a
                ' PressedTransparency of 128 gives CInt(70 * 128 / 255) = 35.
                Using oFill As New SolidBrush(Color.FromArgb(CInt(70 * iPressedTransparency / 255), oColorTable.PushedColor))
                    oGraphics.FillPolygon(oFill, newPoints)
                End Using
            End If

            Using _pen As New Pen(Color.FromArgb(iHotTransparency, oColorTable.HotButtonBorder))
                oGraphics.DrawPolygon(_pen, newPoints)
            End Using
        End If

        ' Only the active tab gets a drop shadow, made of a vertical strip in the 6 px band to the
        ' right of the outline plus a rounded corner above that strip.
        If oButton.IsActive Then

            ' The strip starts 8 px below the top and is Height - 8 tall, so it reaches the bottom
            ' of the bounds. It fades from 70-alpha black to transparent from left to right.
            Dim _ShadowRect As New Rectangle(oButton.Bounds.Right - 6, oButton.Bounds.Top + 8, 5, oButton.Bounds.Height - 8)

            Using _shadowBrush As New LinearGradientBrush(_ShadowRect, Color.FromArgb(70, Color.Black), Color.Transparent, LinearGradientMode.Horizontal)
                oGraphics.FillRectangle(_shadowBrush, _ShadowRect)
            End Using

            ' The 12x12 ellipse is centred at (6,6), so the 6x6 bitmap holds its top-left quarter,
            ' darkest at the bitmap's bottom-right corner and fading outward.
            Dim bShadowBmp As New Bitmap(6, 6)
            Dim gpath As New GraphicsPath
            gpath.AddEllipse(New Rectangle(0, 0, 12, 12))
            Using _brush As New PathGradientBrush(gpath)
                _brush.SurroundColors = New Color() {Color.Transparent}
                _brush.CenterColor = Color.FromArgb(70, Color.Black)

                Dim _ShadowGraphics As Graphics = Graphics.FromImage(bShadowBmp)

                _ShadowGraphics.FillRectangle(_brush, New Rectangle(0, 0, 6, 6))
                _ShadowGraphics.Dispose()
            End Using
            gpath.Dispose()

            ' Flipping horizontally moves the darkest corner to the bottom-left. The image is
            ' drawn at Top + 2, so it ends at Top + 8, exactly where the vertical strip begins.
            bShadowBmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
            oGraphics.DrawImage(bShadowBmp, oButton.Bounds.Right - 6, oButton.Bounds.Top + 2)
            bShadowBmp.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Square tabs use the same layers as the other style: base gradient, border, then hot and
    ''' pressed overlays. When the button is not Enabled, nothing at all is drawn.
    ''' </summary>
    Private Sub DrawSquareTab(ByVal oGraphics As Graphics, ByVal oButton As TabButton)

        Dim oRect As Rectangle

        ' The active tab is 2 px taller than its bounds, so it reaches down over the line below
        ' the tabs. An inactive tab shrinks: Bounds (0,0,80,24) becomes (1,2,77,21), so its top
        ' sits 2 px lower and it ends at y 23.
        If oButton.IsActive Then
            oRect = oButton.Bounds
            oRect.Height += 2
            ' Width is reduced by one because DrawRectangle covers one pixel beyond the
            ' rectangle's width.
            oRect.Width -= 1
        Else
            oRect = oButton.Bounds
            oRect.Inflate(-1, -1)
            oRect.Y += 1
            oRect.Width -= 1
            oRect.Height -= 1
        End If

        Dim iHotTransparency As Integer = 255
        Dim iPressedTransparency As Integer = 255
        Dim _aniSource As AnimationEvent = AnimationEvent.None

        If oButton.CurrentAnimation Is Nothing = False Then
            iHotTransparency = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
            iPressedTransparency = CType(oButton.CurrentAnimation, FadeAnimation).PressedTransparency
            _aniSource = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource
            If oButton.CurrentAnimation.HasFinished Then
                oButton.CurrentAnimation = Nothing
            End If
        End If

        If oButton.Enabled Then

            If oButton.IsActive Then
                Using _fillBrush As New LinearGradientBrush(oRect, oColorTable.FocusHighLightColor1, oColorTable.FocusHighLightColor2, LinearGradientMode.Vertical)
                    _fillBrush.Blend = oButtonBlend
                    oGraphics.FillRectangle(_fillBrush, oRect)
                End Using
            Else
                Using _fillBrush As New LinearGradientBrush(oRect, oColorTable.NormalButtonBackGround1, oColorTable.NormalButtonBackGround2, LinearGradientMode.Vertical)
                    _fillBrush.Blend = oButtonBlend
                    oGraphics.FillRectangle(_fillBrush, oRect)
                End Using
            End If

            oGraphics.DrawRectangle(oBorderPen, oRect)

            If oButton.IsHot() OrElse oButton.State = WidgetState.Pressed OrElse _
        _aniSource <> AnimationEvent.None Then

                ' The highlight gradient spans the full bounds but only fills the adjusted
                ' rectangle, so its colors line up with the tab's full height.
                Using oBrush As New LinearGradientBrush(oButton.Bounds, Color.FromArgb(iHotTransparency, oColorTable.HighLightColor1), _
                                                        Color.FromArgb(iHotTransparency, oColorTable.HighLightColor2), LinearGradientMode.Vertical)
                    oBrush.Blend = oButtonBlend
                    oGraphics.FillRectangle(oBrush, oRect)
                End Using

                If oButton.State = WidgetState.Pressed Then
                    Using oFill As New SolidBrush(Color.FromArgb(CInt(70 * iPressedTransparency / 255), oColorTable.PushedColor))
                        oGraphics.FillRectangle(oFill, oRect)
                    End Using
                End If

                Using _pen As New Pen(Color.FromArgb(iHotTransparency, oColorTable.HotButtonBorder))
                    oGraphics.DrawRectangle(_pen, oRect)
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws a tabitem background 
    ''' </summary>
    ''' <param name="g">The graphics object</param>
    ''' <param name="oTabItem">The tab item</param>
    Public Sub DrawTabItemBackground(ByVal g As Graphics, ByVal oTabItem As TabButton) Implements IToolkitRenderer.DrawTabItemBackground

        ' Any style other than the two handled values draws no tab background.
        Select Case oTabItem.ButtonsStyle
            Case TabButtonStyle.Square
                DrawSquareTab(g, oTabItem)
            Case TabButtonStyle.VisualStudioStyle
                DrawVisualStudioTab(g, oTabItem)
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Draws a tabpage background
    ''' </summary>
    ''' <param name="g">The graphics object</param>
    ''' <param name="oRect">The tabpage rect</param>
    ''' <param name="bEnabled">Indicates if the tabpage is enabled</param>
    Public Sub DrawTabPageBackground(ByVal g As Graphics, ByVal oRect As Rectangle, ByVal bEnabled As Boolean) Implements IToolkitRenderer.DrawTabPageBackground

        ' oRect is a structure passed ByVal, so these changes affect only this call. With them,
        ' the lines fit inside the area at the right and bottom edges.
        oRect.Width -= 1
        oRect.Height -= 2

        ' Drawing lines through four points makes three sides (left, bottom, right) and leaves the
        ' top edge open. For (0,0,200,100) the path runs from (0,0) to (0,98), then to (199,98),
        ' then to (199,0).
        If bEnabled Then
            g.DrawLines(oBorderPen, New Point() _
                                                        {New Point(oRect.Left, oRect.Top), _
                                                        New Point(oRect.Left, oRect.Bottom), _
                                                        New Point(oRect.Right, oRect.Bottom), _
                                                        New Point(oRect.Right, oRect.Top)})
        Else
            Using _pen As New Pen(oColorTable.DisabledBorder)
                g.DrawLines(_pen, New Point() _
                                           {New Point(oRect.Left, oRect.Top), _
                                           New Point(oRect.Left, oRect.Bottom), _
                                           New Point(oRect.Right, oRect.Bottom), _
                                           New Point(oRect.Right, oRect.Top)})
            End Using
        End If

    End Sub

End Class
End Namespace
