' Paints ribbon-style chrome for the Trendy renderer: the quick access toolbar, button groups,
' galleries, text fields, the application menu, menu headings, popups with resize grips, and
' splitters. Each method receives a Graphics plus a widget or rectangle and draws only from that
' input's bounds, taking colours from oColorTable and outlines from the shared oBorderPen. The
' shared pen is reused and never disposed here, while brushes, pens, fonts and paths created
' inside a method are disposed before it returns. DrawQatBackground and
' DrawApplicationMenuBackground switch SmoothingMode to AntiAlias for curved outlines and then set
' it to HighSpeed, not back to whatever the caller had.
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports System.Drawing

Namespace Rendering

    Partial Public Class Trendy
        Implements IToolkitRenderer


#Region " Drawing "

        ''' <summary>
        ''' Builds one closed path and then fills and strokes it. The path has three parts: a
        ''' straight top edge that stops one height short of the right side, a 180-degree arc of
        ''' diameter Height-1 that forms the rounded right cap, and an arc on a circle centred at
        ''' the fixed point (25,25) that closes the left side. Because that centre is fixed, the
        ''' left curve depends on where the bounds sit in absolute coordinates.
        ''' </summary>
        Public Sub DrawQatBackground(ByVal g As Graphics, ByVal oQat As QAT) Implements IToolkitRenderer.DrawQatBackground
            Dim oPath As New Drawing2D.GraphicsPath()
            oPath.AddLine(oQat.BoundsWithoutMargin.Left, oQat.BoundsWithoutMargin.Top, oQat.BoundsWithoutMargin.Right - oQat.BoundsWithoutMargin.Height - 1, oQat.BoundsWithoutMargin.Top)
            oPath.AddArc(New Rectangle(oQat.BoundsWithoutMargin.Right - oQat.BoundsWithoutMargin.Height - 1, oQat.BoundsWithoutMargin.Top, oQat.BoundsWithoutMargin.Height - 1, oQat.BoundsWithoutMargin.Height - 1), -90, 180)

            ' Worked example for bounds at X=0, Y=0, Height=22. The radius is sqrt(25²+25²) ≈
            ' 35.36, which is rounded to 35. angleA is acos(25/35) ≈ 44.4°. angleB is
            ' acos((25-22+1)/35) ≈ 83.4°. The arc therefore starts at about -6.6° and sweeps about
            ' -39°, so it runs backwards toward the top-left corner.
            Dim center As New Point(25, 25)
            ' Radius of the Ellipse --Distance between the center and the rectangle
            Dim radius As Integer = Math.Sqrt((oQat.BoundsWithoutMargin.X - center.X) ^ 2 + (oQat.BoundsWithoutMargin.Y - center.Y) ^ 2)
            'Get the angle for the first line.
            Dim angleA As Single = Math.Acos((center.Y - oQat.BoundsWithoutMargin.Y) / radius) * 180 / Math.PI
            'Get the angle for the last line.
            Dim angleB As Single = Math.Acos((center.Y - oQat.BoundsWithoutMargin.Bottom + 1) / radius) * 180 / Math.PI
            Dim rect As New Rectangle(center.X - radius, center.Y - radius, radius * 2, radius * 2)
            oPath.AddArc(rect, angleB - 90, angleA - angleB)

            ' Closing the figure joins the end of the left arc back to the start of the top edge,
            ' so FillPath has a closed region to fill.
            oPath.CloseFigure()

            ' The fill goes from white at alpha 80 at the top to fully transparent at the bottom,
            ' so it only lightens whatever was already painted underneath.
            Using bsh As New Drawing2D.LinearGradientBrush(oQat.BoundsWithoutMargin, System.Drawing.Color.FromArgb(80, System.Drawing.Color.White), System.Drawing.Color.Transparent, Drawing2D.LinearGradientMode.Vertical)
                g.FillPath(bsh, oPath)
            End Using

            ' Anti-aliasing is turned on only for the outline. The fill above is drawn in the
            ' caller's mode.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.DrawPath(Me.oBorderPen, oPath)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

            oPath.Dispose()
        End Sub

        ''' <summary>
        ''' The blend positions place a hard step at the vertical middle. The top half is pure
        ''' ButtonGroupColor1 (factor 0), the colour jumps to ButtonGroupColor2 at 50%, and then it
        ''' fades back to Color1 at the bottom edge.
        ''' </summary>
        Public Sub DrawButtonGroupBackground(ByVal g As Graphics, ByVal oGroup As ButtonGroup) Implements IToolkitRenderer.DrawButtonGroupBackground
            Using bsh As New Drawing2D.LinearGradientBrush(oGroup.BoundsWithoutMargin, Me.oColorTable.ButtonGroupColor1, Me.oColorTable.ButtonGroupColor2, Drawing2D.LinearGradientMode.Vertical)
                Dim oBlend As New Drawing2D.Blend(4)
                oBlend.Factors = New Single() {0.0F, 0.0F, 1.0F, 0.0F}
                oBlend.Positions = New Single() {0.0F, 0.5F, 0.5F, 1.0F}
                bsh.Blend = oBlend
                g.FillPolygon(bsh, DrawingHelpers.GetOnePixRoundedPolygon(oGroup.BoundsWithoutMargin))
            End Using
        End Sub

        ''' <summary>
        ''' Draws the outline first, then one-pixel white highlights just inside the top and bottom
        ''' edges, then a pair of lines between adjacent children.
        ''' </summary>
        Public Sub DrawButtonGroupForeground(ByVal g As Graphics, ByVal oGroup As ButtonGroup) Implements IToolkitRenderer.DrawButtonGroupForeground
            Dim p As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oGroup.BoundsWithoutMargin)
            g.DrawPolygon(Me.oBorderPen, p)

            Using innerBorderPen As New Pen(Color.FromArgb(100, Color.White))
                g.DrawLine(innerBorderPen, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1)
                g.DrawLine(innerBorderPen, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 2, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 2)

                'separators
                Using oSeparatorPen As New Pen(Color.FromArgb(140, Me.oColorTable.BorderColor))
                    ' The loop stops at Count-2, so no separator follows the last child. With zero
                    ' or one child the loop body never runs.
                    For i As Integer = 0 To oGroup.Children.Count - 2
                        Dim oChild As WidgetBase = oGroup.Children(i)
                        ' Child bounds are treated as relative to the group, so oGroup.Bounds.Left
                        ' is added to them. Each separator is a darker line at the child's right
                        ' edge minus one, with a white line one pixel to its right. Both are inset
                        ' one pixel from the top and bottom borders.
                        g.DrawLine(oSeparatorPen, oGroup.Bounds.Left + oChild.Bounds.Right - 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.Bounds.Left + oChild.Bounds.Right - 1, oGroup.BoundsWithoutMargin.Bottom - 2)
                        g.DrawLine(innerBorderPen, oGroup.Bounds.Left + oChild.Bounds.Right, oGroup.BoundsWithoutMargin.Top + 1, oGroup.Bounds.Left + oChild.Bounds.Right, oGroup.BoundsWithoutMargin.Bottom - 2)
                    Next i
                End Using
            End Using
        End Sub

        Public Sub DrawRibbonGroupGalleryBackground(ByVal g As Graphics, ByVal oGallery As RibbonGroupGallery) Implements IToolkitRenderer.DrawRibbonGroupGalleryBackground
            Using bsh As New SolidBrush(Me.oColorTable.RibbonGroupGalleryBgColor)
                g.FillRectangle(bsh, oGallery.BoundsWithoutMargin)
            End Using
        End Sub

        ''' <summary>
        ''' A focused or hot field is painted white. Otherwise it shares the gallery background
        ''' colour, so it blends in until the user interacts with it.
        ''' </summary>
        Public Sub DrawRibbonTextWidgetBackground(ByVal g As Graphics, ByVal oTextField As TextField) Implements IToolkitRenderer.DrawRibbonTextWidgetBackground
            If oTextField.Focused OrElse oTextField.IsHot() Then
                g.FillRectangle(Brushes.White, oTextField.BoundsWithoutMargin)
            Else
                Using br As New SolidBrush(Me.oColorTable.RibbonGroupGalleryBgColor)
                    g.FillRectangle(br, oTextField.BoundsWithoutMargin)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' oRect is a structure passed ByVal, so these adjustments change only the local copy. For
        ''' (0,0,100,20) the white polygon is drawn at (1,1,99,19) and the border at (0,0,99,19).
        ''' The white line then shows just outside the border on the right and bottom.
        ''' </summary>
        Public Sub DrawQatBelowBackground(ByVal g As Graphics, ByVal oRect As Rectangle) Implements IToolkitRenderer.DrawQatBelowBackground
            oRect.Width -= 1
            oRect.Height -= 1
            oRect.Offset(1, 1)
            g.DrawPolygon(Pens.White, DrawingHelpers.GetOnePixRoundedPolygon(oRect))

            oRect.Offset(-1, -1)
            g.DrawPolygon(Me.oBorderPen, DrawingHelpers.GetOnePixRoundedPolygon(oRect))
        End Sub

        ''' <summary>
        ''' Drawing order matters: white base, header and footer gradients, side strips, the
        ''' recent-items panel, then the borders, and last the round menu button. Later steps paint
        ''' over earlier ones.
        ''' </summary>
        Public Sub DrawApplicationMenuBackground(ByVal g As Graphics, ByVal oMenu As ApplicationMenu) Implements IToolkitRenderer.DrawApplicationMenuBackground
            Dim hRect As Rectangle

            g.FillRectangle(Brushes.White, oMenu.Bounds)

            'Header
            hRect = New Rectangle(2, 2, oMenu.Bounds.Width - 2, 16)
            ' The header is a 16-pixel strip at fixed coordinates (2,2), not offset by Bounds.Left
            ' or Top. Its blend fades from 20% to 30% toward Color2 over the top 40%, then steps
            ' to full Color2 and fades back to Color1.
            Using bsh As New Drawing2D.LinearGradientBrush(hRect, Me.oColorTable.ApplicationMenuColor1, Me.oColorTable.ApplicationMenuColor2, Drawing2D.LinearGradientMode.Vertical)
                Dim hBlend As New Drawing2D.Blend(4)
                hBlend.Positions = New Single() {0.0F, 0.4F, 0.4F, 1.0F}
                hBlend.Factors = New Single() {0.2F, 0.3F, 1.0F, 0.0F}
                bsh.Blend = hBlend
                g.FillRectangle(bsh, hRect)
            End Using

            'Footer
            hRect = New Rectangle(2, oMenu.Bounds.Bottom - 27, oMenu.Bounds.Width - 2, 25)
            ' The footer is 25 pixels high and starts 27 pixels above Bounds.Bottom, which leaves
            ' two pixels below it. It uses the same hard step at 40%, but its top part starts at
            ' pure Color1.
            Using bsh As New Drawing2D.LinearGradientBrush(hRect, Me.oColorTable.ApplicationMenuColor1, Me.oColorTable.ApplicationMenuColor2, Drawing2D.LinearGradientMode.Vertical)
                Dim hBlend As New Drawing2D.Blend(4)
                hBlend.Positions = New Single() {0.0F, 0.4F, 0.4F, 1.0F}
                hBlend.Factors = New Single() {0.0F, 0.2F, 1.0F, 0.0F}
                bsh.Blend = hBlend
                g.FillRectangle(bsh, hRect)
            End Using

            Using bsh As New SolidBrush(Me.oColorTable.ApplicationMenuColor1)
                ' The side strips are three pixels wide and hang from the header at y 18. For a
                ' menu 300 high they cover y 18 to 273, meeting the footer at 273.
                g.FillRectangle(bsh, 2, 18, 3, oMenu.Bounds.Height - 44)
                g.FillRectangle(bsh, oMenu.Bounds.Right - 4, 18, 3, oMenu.Bounds.Height - 44)
            End Using

            'RecentItems
            Dim rRect As New Rectangle(oMenu.BoundsWithoutPadding.Right, oMenu.BoundsWithoutPadding.Top, 250, oMenu.BoundsWithoutPadding.Height)
            Using bsh As New SolidBrush(Color.FromArgb(240, 240, 240))
                g.FillRectangle(bsh, rRect)
            End Using
            g.DrawLine(Pens.LightGray, rRect.Left, rRect.Top + 20, rRect.Right - 1, rRect.Top + 20)
            g.DrawLine(Pens.White, rRect.Left, rRect.Top + 21, rRect.Right - 1, rRect.Top + 21)

            ' The outer rectangle spans the padded area plus the 250-pixel panel. Height is
            ' reduced by one because DrawRectangle strokes one pixel beyond the given height.
            Dim dropRect As Rectangle = oMenu.BoundsWithoutPadding
            dropRect.Height -= 1
            dropRect.Width += 250
            g.DrawRectangle(Me.oBorderPen, dropRect)
            ' This vertical line divides the main item area from the recent-items panel.
            g.DrawLine(Me.oBorderPen, oMenu.BoundsWithoutPadding.Right - 1, oMenu.BoundsWithoutPadding.Top, oMenu.BoundsWithoutPadding.Right - 1, oMenu.BoundsWithoutPadding.Bottom - 1)

            g.DrawPolygon(Me.oBorderPen,
                          DrawingHelpers.GetOnePixRoundedPolygon(oMenu.Bounds))

            'Menu Button
            If Not oMenu.GetRelatedWidget() Is Nothing Then
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The round button is 43 by 43 and drawn 29 pixels above the menu top, so it
                ' overlaps whatever lies above the menu. CType requires the related widget to be a
                ' Button, otherwise an InvalidCastException is thrown.
                Me.DrawRoundButton(g, CType(oMenu.GetRelatedWidget(), Button), New Rectangle(oMenu.Bounds.Left + 3, oMenu.Bounds.Top - 29, 43, 43))
                g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            End If
        End Sub

        ''' <summary>
        ''' These three colour properties pass the active colour table's values straight through, so
        ''' widgets that read them follow whatever colours the table holds.
        ''' </summary>
        Public ReadOnly Property DarkForeColor() As Color Implements IToolkitRenderer.DarkForeColor
            Get
                Return Me.oColorTable.DarkForeColor
            End Get
        End Property

        Public ReadOnly Property HyperlinkForeColor() As Color Implements IToolkitRenderer.HyperlinkForeColor
            Get
                Return Me.oColorTable.HyperlinkForeColor
            End Get
        End Property

        Public ReadOnly Property LightForeColor() As Color Implements IToolkitRenderer.LightForeColor
            Get
                Return Me.oColorTable.LightForeColor
            End Get
        End Property

        ''' <summary>
        ''' The background stops one pixel short of the bottom, and the grey rule sits on the
        ''' second-to-last row. The last row is left unpainted.
        ''' </summary>
        Public Sub DrawMenuHeading(ByVal g As Graphics, ByVal oHeading As MenuHeading) Implements IToolkitRenderer.DrawMenuHeading

            Using bsh As New SolidBrush(Me.oColorTable.MenuHeadingColor)
                g.FillRectangle(bsh, New Rectangle(oHeading.Bounds.Left, oHeading.Bounds.Top, oHeading.Bounds.Width, oHeading.Bounds.Height - 1))
            End Using
            g.DrawLine(Pens.LightGray, oHeading.Bounds.Left, oHeading.Bounds.Bottom - 2, oHeading.Bounds.Right, oHeading.Bounds.Bottom - 2)

            ' A bold copy of the heading font is created for this call and disposed afterwards.
            ' The heading's own font is left unchanged.
            Using oBoldFont As New Font(oHeading.Font, FontStyle.Bold)
                If oHeading.Image Is Nothing Then
                    ' PreserveGraphicsClipping and PreserveGraphicsTranslateTransform make
                    ' TextRenderer honour the clip and translation already set on g.
                    System.Windows.Forms.TextRenderer.DrawText(g, oHeading.Text, oBoldFont, New Point(oHeading.Bounds.Left, oHeading.Bounds.Top), Me.oColorTable.DarkForeColor, System.Windows.Forms.TextFormatFlags.PreserveGraphicsClipping Or System.Windows.Forms.TextFormatFlags.PreserveGraphicsTranslateTransform)
                Else
                    ' With an image, the image is drawn at its natural size two pixels in from the
                    ' left. Its enabled look comes from IsInheritedEnabled, and the text starts
                    ' image width plus two pixels further right.
                    DrawingHelpers.DrawImage(g, oHeading.Image,
                                             New Rectangle(oHeading.Bounds.Left + 2, oHeading.Bounds.Top + 1, oHeading.Image.Width, oHeading.Image.Height), ContentAlignment.MiddleCenter,
                                             CBool(oHeading.IsInheritedEnabled))

                    System.Windows.Forms.TextRenderer.DrawText(g, oHeading.Text, oBoldFont, New Point(oHeading.Bounds.Left + oHeading.Image.Width + 2, oHeading.Bounds.Top), Me.oColorTable.DarkForeColor, System.Windows.Forms.TextFormatFlags.PreserveGraphicsClipping Or System.Windows.Forms.TextFormatFlags.PreserveGraphicsTranslateTransform)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Paints a white body with a 23-pixel light grey column on the left, separated from the
        ''' body by a grey vertical line at Left+23.
        ''' </summary>
        Public Sub DrawPopupBackground(ByVal g As Graphics, ByVal oPopup As Popup) Implements IToolkitRenderer.DrawPopupBackground
            g.FillRectangle(Brushes.White, oPopup.Bounds)
            Using bsh As New SolidBrush(Color.FromArgb(240, 240, 240))
                g.FillRectangle(bsh, New Rectangle(oPopup.Bounds.Left, oPopup.Bounds.Top, 23, oPopup.Bounds.Height))
            End Using
            g.DrawLine(Pens.LightGray, oPopup.Bounds.Left + 23, oPopup.Bounds.Top, oPopup.Bounds.Left + 23, oPopup.Bounds.Bottom - 1)
        End Sub

        ''' <summary>
        ''' Only the Vertical and Both resize types draw anything. Any other value leaves the area
        ''' untouched.
        ''' </summary>
        Public Sub DrawPopupResizeArea(ByVal g As Graphics, ByVal oResizeRect As Rectangle, ByVal oResizeType As PopupResizeType) Implements IToolkitRenderer.DrawPopupResizeArea
            Select Case oResizeType
                Case PopupResizeType.Vertical
                    Using bsh As New Drawing2D.LinearGradientBrush(oResizeRect, Color.White, Me.oColorTable.RibbonPageSwitcherBgColor2, Drawing2D.LinearGradientMode.Vertical)
                        g.FillRectangle(bsh, oResizeRect)
                    End Using

                    Dim oDarkBrush As New SolidBrush(Color.FromArgb(110, Color.Black))
                    Dim oLightBrush As New SolidBrush(Color.FromArgb(110, Color.White))

                    ' Width / 2 is floating-point division, and the sum is rounded back to an
                    ' Integer. The three dot groups at centerX-6, -1 and +4 are five pixels apart
                    ' around the centre.
                    Dim centerX As Integer = oResizeRect.Left + oResizeRect.Width / 2
                    Me.DrawGripDots(centerX - 1, oResizeRect.Top + 3, g, oLightBrush, oDarkBrush)
                    Me.DrawGripDots(centerX - 6, oResizeRect.Top + 3, g, oLightBrush, oDarkBrush)
                    Me.DrawGripDots(centerX + 4, oResizeRect.Top + 3, g, oLightBrush, oDarkBrush)

                    oDarkBrush.Dispose()
                    oLightBrush.Dispose()

                    ' The top border line uses the pen of the renderer currently held by
                    ' ToolkitManager, not this instance's oBorderPen.
                    g.DrawLine(ToolkitManager.GetInstance().Renderer.GetBorderPen(), oResizeRect.Left, oResizeRect.Top, oResizeRect.Right, oResizeRect.Top)

                Case PopupResizeType.Both
                    Using bsh As New Drawing2D.LinearGradientBrush(oResizeRect, Color.White, Me.oColorTable.RibbonPageSwitcherBgColor2, Drawing2D.LinearGradientMode.Vertical)
                        g.FillRectangle(bsh, oResizeRect)
                    End Using

                    Dim oDarkBrush As New SolidBrush(Color.FromArgb(110, Color.Black))
                    Dim oLightBrush As New SolidBrush(Color.FromArgb(110, Color.White))

                    ' The three dot groups sit at (R-5,T+2), (R-5,T+6) and (R-10,T+6), forming a
                    ' small triangle in the bottom-right corner.
                    Me.DrawGripDots(oResizeRect.Right - 5, oResizeRect.Top + 2, g, oLightBrush, oDarkBrush)
                    Me.DrawGripDots(oResizeRect.Right - 5, oResizeRect.Top + 6, g, oLightBrush, oDarkBrush)
                    Me.DrawGripDots(oResizeRect.Right - 10, oResizeRect.Top + 6, g, oLightBrush, oDarkBrush)

                    oDarkBrush.Dispose()
                    oLightBrush.Dispose()

                    g.DrawLine(ToolkitManager.GetInstance().Renderer.GetBorderPen(), oResizeRect.Left, oResizeRect.Top, oResizeRect.Right, oResizeRect.Top)
            End Select
        End Sub

        ''' <summary>
        ''' Left- or right-docked splitters get a horizontal gradient and an edge line on their left
        ''' side. Top- or bottom-docked splitters get a vertical gradient and a line along their
        ''' top. Any other Dock value draws nothing.
        ''' </summary>
        Public Sub DrawSplitter(ByVal g As Graphics, ByVal oSplitter As Splitter) Implements IToolkitRenderer.DrawSplitter
            If (oSplitter.Dock = System.Windows.Forms.DockStyle.Left) OrElse (oSplitter.Dock = System.Windows.Forms.DockStyle.Right) Then
                If Not oSplitter.IsHot() Then
                    ' The end colour has alpha 0, so the gradient fades to transparent across the
                    ' splitter. The hot state only swaps in stronger blue start and line colours.
                    Using grad As New Drawing2D.LinearGradientBrush(oSplitter.Bounds, Color.FromArgb(206, 236, 252), Color.FromArgb(0, 245, 251, 254), Drawing2D.LinearGradientMode.Horizontal)
                        g.FillRectangle(grad, oSplitter.Bounds)
                    End Using
                    Using bPen As New Pen(Color.FromArgb(154, 223, 254))
                        g.DrawLine(bPen, oSplitter.Bounds.Left, oSplitter.Bounds.Top, oSplitter.Bounds.Left, oSplitter.Bounds.Bottom - 1)
                    End Using
                Else
                    Using grad As New Drawing2D.LinearGradientBrush(oSplitter.Bounds, Color.FromArgb(179, 226, 249), Color.FromArgb(0, 245, 251, 254), Drawing2D.LinearGradientMode.Horizontal)
                        g.FillRectangle(grad, oSplitter.Bounds)
                    End Using
                    Using bPen As New Pen(Color.FromArgb(102, 205, 249))
                        g.DrawLine(bPen, oSplitter.Bounds.Left, oSplitter.Bounds.Top, oSplitter.Bounds.Left, oSplitter.Bounds.Bottom - 1)
                    End Using
                End If

            ElseIf (oSplitter.Dock = System.Windows.Forms.DockStyle.Bottom) OrElse (oSplitter.Dock = System.Windows.Forms.DockStyle.Top) Then
                If Not oSplitter.IsHot() Then
                    Using grad As New Drawing2D.LinearGradientBrush(oSplitter.Bounds, Color.FromArgb(206, 236, 252), Color.FromArgb(0, 245, 251, 254), Drawing2D.LinearGradientMode.Vertical)
                        g.FillRectangle(grad, oSplitter.Bounds)
                    End Using
                    Using bPen As New Pen(Color.FromArgb(154, 223, 254))
                        g.DrawLine(bPen, oSplitter.Bounds.Left, oSplitter.Bounds.Top, oSplitter.Bounds.Right - 1, oSplitter.Bounds.Top)
                    End Using
                Else
                    Using grad As New Drawing2D.LinearGradientBrush(oSplitter.Bounds, Color.FromArgb(179, 226, 249), Color.FromArgb(0, 245, 251, 254), Drawing2D.LinearGradientMode.Vertical)
                        g.FillRectangle(grad, oSplitter.Bounds)
                    End Using
                    Using bPen As New Pen(Color.FromArgb(102, 205, 249))
                        g.DrawLine(bPen, oSplitter.Bounds.Left, oSplitter.Bounds.Top, oSplitter.Bounds.Right - 1, oSplitter.Bounds.Top)
                    End Using
                End If
            End If
        End Sub

#End Region

    End Class
End Namespace
