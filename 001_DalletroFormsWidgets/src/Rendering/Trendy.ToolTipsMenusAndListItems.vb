' Paints group box captions and borders with a fading hover highlight, and measures and paints
' super tooltips, menu items, tree plus/minus glyphs, list box item selections and month calendar
' days. GroupBoxStateChanged queues a FadeAnimation on the group box and invalidates it, and
' DrawGroupBoxForeground reads that animation's transparency on each repaint and clears it once it
' has finished. GetToolTipSize and DrawTooltipForeGround share the same layout arithmetic, so the
' measured size matches what gets painted. Several methods share the class fields oBorderPen,
' oColorTable, oButtonBlend and oAnimationManager, and the plus/minus bitmaps.
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Animation
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Rendering

Namespace Rendering


''' <summary>
''' A ColorTable based on Vista colors. Can be implemented for other color schemes like Optimus, Professional etc.
''' </summary>
''' <remarks>Inherited classes only have to redefine the rendering process. All shared attributes and methods are in this class.</remarks>
Partial Public Class Trendy
    Implements IToolkitRenderer, IDisposable

#Region "Vars"

#End Region

    ''' <summary>
    ''' Paints, in order, the caption tab fill, an optional white hot overlay, the image and caption
    ''' text, then a white inner outline followed by the darker border.
    ''' </summary>
    Public Sub DrawGroupBoxForeground(ByVal g As Graphics, ByVal oGroupBox As GroupBox) Implements IToolkitRenderer.DrawGroupBoxForeground

        ' With no animation the overlay uses full strength, so a group box that is Hot without a
        ' fade gets the maximum overlay.
        Dim HotTrans As Integer = 255
        Dim AnimationEvent As AnimationEvent = Dalletro.Forms.Widgets.Animation.AnimationEvent.None

        ' The casts assume any current animation is a FadeAnimation; another animation type would
        ' throw InvalidCastException here.
        If (Not (oGroupBox.CurrentAnimation Is Nothing)) Then
            HotTrans = CType(oGroupBox.CurrentAnimation, FadeAnimation).HotTransparency

            AnimationEvent = CType(oGroupBox.CurrentAnimation, FadeAnimation).AnimationSource

            ' The values were already read above, so this paint still uses the final frame; later
            ' paints see Nothing and depend only on State.
            If (oGroupBox.CurrentAnimation.HasFinished = True) Then
                '' animation is inactive, and can be deleted
                oGroupBox.CurrentAnimation = Nothing
            End If
        End If

        ' The caption tab is CaptionSize plus 10 wide and plus 4 high, offset 1 px from the
        ' top-left of Bounds; the overlay and border points below reuse these offsets.
        Using oHighlightBrush As SolidBrush = New SolidBrush(Color.FromArgb(193, 216, 242))
            g.FillRectangle(oHighlightBrush, oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Top + 1, oGroupBox.CaptionSize.Width + 10, oGroupBox.CaptionSize.Height + 4)
        End Using


        ' By De Morgan this is true when the box is Hot or a fade is in progress, so a FromHot
        ' fade keeps painting after the state has left Hot.
        If (Not (oGroupBox.State <> Dalletro.Forms.Widgets.Widgets.WidgetState.Hot AndAlso AnimationEvent = Dalletro.Forms.Widgets.Animation.AnimationEvent.None)) Then

            ' The alpha scales HotTrans into the range 0 to 100, e.g. 255 gives 100 and 128 gives
            ' CInt(50.2) = 50.
            Using oHighlightBrush As SolidBrush = New SolidBrush(Color.FromArgb(CInt(HotTrans * 100 / 255), Color.White))
                g.FillRectangle(oHighlightBrush, oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Top + 1, oGroupBox.CaptionSize.Width + 10, oGroupBox.CaptionSize.Height + 4)
            End Using
        End If

        If (Not (oGroupBox.Image Is Nothing)) Then

            ' The image is drawn at native size at left+3, top+1, and the text starts 2 px after
            ' the image width, so it is not centred in the tab.
            Dalletro.Forms.Common.DrawingHelpers.DrawImage(g, oGroupBox.Image, New Rectangle(oGroupBox.Bounds.Left + 3, oGroupBox.Bounds.Top + 1, oGroupBox.Image.Width, oGroupBox.Image.Height), ContentAlignment.TopLeft, oGroupBox.Enabled)
            TextRenderer.DrawText(g, oGroupBox.Text, oGroupBox.Font, _
             New Point(oGroupBox.Bounds.Left + oGroupBox.Image.Width + 2, oGroupBox.Bounds.Top + 2), Color.DarkBlue, TextFormatFlags.PreserveGraphicsTranslateTransform)
        Else

            ' Without an image the text is centred in the same tab rectangle that was filled.
            TextRenderer.DrawText(g, oGroupBox.Text, oGroupBox.Font, _
             New Rectangle(oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Top, oGroupBox.CaptionSize.Width + 10, oGroupBox.CaptionSize.Height + 4), _
             Color.DarkBlue, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)

        End If

        '' -- draw border

        Dim BorderPoints() As Point = New Point(10) {}

        ' The 11 points trace the caption top, its right side down to the content top, the right
        ' edge, the bottom and the left edge, with each corner cut by a one-pixel diagonal.
        BorderPoints(0) = New Point(oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Top)
        BorderPoints(1) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 9, oGroupBox.Bounds.Top)
        BorderPoints(2) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 10, oGroupBox.Bounds.Top + 1)

        BorderPoints(3) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 10, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 4)
        BorderPoints(4) = New Point(oGroupBox.Bounds.Right - 3, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 4)
        BorderPoints(5) = New Point(oGroupBox.Bounds.Right - 2, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 5)
        BorderPoints(6) = New Point(oGroupBox.Bounds.Right - 2, oGroupBox.Bounds.Bottom - 3)
        BorderPoints(7) = New Point(oGroupBox.Bounds.Right - 3, oGroupBox.Bounds.Bottom - 2)
        BorderPoints(8) = New Point(oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Bottom - 2)
        BorderPoints(9) = New Point(oGroupBox.Bounds.Left, oGroupBox.Bounds.Bottom - 3)
        BorderPoints(10) = New Point(oGroupBox.Bounds.Left, oGroupBox.Bounds.Top + 1)

        ' Same outline shifted one pixel right and down, used for the white raised line.
        Dim BorderPoints_Small() As Point = New Point(10) {}

        BorderPoints_Small(0) = New Point(oGroupBox.Bounds.Left + 2, oGroupBox.Bounds.Top + 1)
        BorderPoints_Small(1) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 10, oGroupBox.Bounds.Top + 1)
        BorderPoints_Small(2) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 11, oGroupBox.Bounds.Top + 2)
        BorderPoints_Small(3) = New Point(oGroupBox.Bounds.Left + oGroupBox.CaptionSize.Width + 11, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 5)
        BorderPoints_Small(4) = New Point(oGroupBox.Bounds.Right - 2, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 5)
        BorderPoints_Small(5) = New Point(oGroupBox.Bounds.Right - 1, oGroupBox.Bounds.Top + oGroupBox.CaptionSize.Height + 6)
        BorderPoints_Small(6) = New Point(oGroupBox.Bounds.Right - 1, oGroupBox.Bounds.Bottom - 2)
        BorderPoints_Small(7) = New Point(oGroupBox.Bounds.Right - 2, oGroupBox.Bounds.Bottom - 1)
        BorderPoints_Small(8) = New Point(oGroupBox.Bounds.Left + 2, oGroupBox.Bounds.Bottom - 1)
        BorderPoints_Small(9) = New Point(oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Bottom - 2)
        BorderPoints_Small(10) = New Point(oGroupBox.Bounds.Left + 1, oGroupBox.Bounds.Top + 2)

        ' White is drawn first; where the two outlines touch (e.g. at the caption's top-right),
        ' the border drawn afterwards wins.
        Using oRaisePen As Pen = New Pen(Color.FromArgb(180, Color.White))
            g.DrawLines(oRaisePen, BorderPoints_Small)
        End Using

        Using oBorderPen As Pen = New Pen(Color.FromArgb(125, 150, 174))
            g.DrawLines(oBorderPen, BorderPoints)
        End Using

    End Sub

    ''' <summary>
    ''' Only FromHot and ToHot start a fade; any other AnimationEvent does nothing and causes no
    ''' repaint.
    ''' </summary>
    Public Sub GroupBoxStateChanged(ByVal _Source As AnimationEvent, ByVal oGroupBox As WidgetBase) Implements IToolkitRenderer.GroupBoxStateChanged

        Select Case _Source
            Case Dalletro.Forms.Widgets.Animation.AnimationEvent.FromHot
                oAnimationManager.AddAnimation(New FadeAnimation(oGroupBox, Dalletro.Forms.Widgets.Animation.AnimationEvent.FromHot, 10))
                ' Invalidate forces a repaint so DrawGroupBoxForeground picks up the new
                ' animation.
                oGroupBox.Invalidate()

            Case Dalletro.Forms.Widgets.Animation.AnimationEvent.ToHot
                oAnimationManager.AddAnimation(New FadeAnimation(oGroupBox, Dalletro.Forms.Widgets.Animation.AnimationEvent.ToHot, 10))
                oGroupBox.Invalidate()

        End Select

    End Sub

    ''' <summary>
    ''' Draws the title in bold at (2,2), then an optional footer, image and wrapped description,
    ''' all in oColor; positions depend on the measured title height.
    ''' </summary>
    Public Shared Sub DrawTooltipForeGround(ByVal oColor As Color, ByVal g As Graphics, ByVal oTip As SuperToolTipItem, ByVal oRect As Rectangle)

        Dim HeaderTextSize As Size = New Size(0, 0)

        Using oFont As Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)

            ' The title height is the vertical offset for the image and description and also sets
            ' how far the footer sits above the bottom.
            HeaderTextSize = TextRenderer.MeasureText(g, oTip.Title, oFont)
            TextRenderer.DrawText(g, oTip.Title, oFont, New Point(2, 2), oColor)

            If (Not (String.IsNullOrEmpty(oTip.FooterText))) Then
                ' The footer is drawn whenever FooterText is non-empty, independent of ShowFooter;
                ' with Bottom 120 and a 13 px title it lands at y = 103.
                TextRenderer.DrawText(g, oTip.FooterText, oFont, New Point(8, oRect.Bottom - HeaderTextSize.Height - 4), oColor)
            End If

        End Using

        If (Not (oTip.Image Is Nothing)) Then
            g.DrawImage(oTip.Image, New Rectangle(4, HeaderTextSize.Height + 5, oTip.Image.Width, oTip.Image.Height))
        End If

        Dim ImageSize As Size


        If (Not (oTip.Image Is Nothing)) Then
            ImageSize = New Size(oTip.Image.Width, oTip.Image.Height)
        Else
            ' Without an image a 10 px wide placeholder still indents the description.
            ImageSize = New Size(10, 0)
        End If

        ' Description width is max(200, title + 20) minus image width minus 10; a 150 px title and
        ' no image give 200 - 10 - 10 = 180, and a 32 px image gives 158.
        Dim DescriptionSize As Size = New Size(System.Math.Max(200, HeaderTextSize.Width + 20) - ImageSize.Width - 10, 0)

        If (Not (String.IsNullOrEmpty(oTip.Description))) Then
            ' Wrapping uses the same width GetToolTipSize measured with, so line breaks agree with
            ' the computed height.
            TextRenderer.DrawText(g, oTip.Description, SystemFonts.DefaultFont, New Rectangle(ImageSize.Width + 6, HeaderTextSize.Height + 5, DescriptionSize.Width, oRect.Height), oColor, TextFormatFlags.WordBreak)
        End If


    End Sub

    ''' <summary>
    ''' Draws the background of a SuperToolTip.
    ''' </summary>
    Public Sub DrawToolTip(ByVal g As Graphics, ByVal oTip As SuperToolTipItem, ByVal oRect As Rectangle) Implements IToolkitRenderer.DrawToolTip

        ' Fills a white-to-TooltipDarkColor vertical gradient inside the rounded polygon, paints
        ' the foreground, then strokes the border over it.
        Dim OnePixPath As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(oRect)

        Using oBackBrush As LinearGradientBrush = New LinearGradientBrush(oRect, Color.White, oColorTable.TooltipDarkColor, LinearGradientMode.Vertical)
            g.FillPolygon(oBackBrush, OnePixPath)
        End Using

        DrawTooltipForeGround(Color.FromArgb(50, 50, 50), g, oTip, oRect)
        g.DrawPolygon(oBorderPen, OnePixPath)

        ' The footer separator sits 20 px above the bottom: a border-colored line with a white
        ' line one pixel below it.
        If (oTip.ShowFooter = True) Then
            g.DrawLine(oBorderPen, oRect.Left + 2, oRect.Bottom - 20, oRect.Right - 3, oRect.Bottom - 20)
            g.DrawLine(Pens.White, oRect.Left + 2, oRect.Bottom - 19, oRect.Right - 3, oRect.Bottom - 19)
        End If

    End Sub

#Region "interface rendering"
    ''' <summary>
    ''' Returns a Region representing the round-ed rectangle of a SuperToolTip.
	''' Includes all paint-ing done by DrawToolTip.
    ''' </summary>
    ''' <param name="oRect">Bounding rectangle for the SuperToolTip.</param>
    Public Function GetToolTipRegion(ByVal oRect As Rectangle) As Region Implements IToolkitRenderer.GetToolTipRegion

        ' Eight points clip each corner: the top corners lose 1 px and the bottom corners 2 px
        ' diagonally.
        Dim RoundRectanglePoints() As Point = {New Point(oRect.X + 1, oRect.Y), New Point(oRect.Right - 1, oRect.Y), _
                                               New Point(oRect.Right, oRect.Y + 1), New Point(oRect.Right, oRect.Bottom - 2), _
                                               New Point(oRect.Right - 2, oRect.Bottom), New Point(oRect.X + 2, oRect.Bottom), _
                                               New Point(oRect.X, oRect.Bottom - 2), New Point(oRect.X, oRect.Y + 1)}

        Dim oPath As GraphicsPath

        oPath = New GraphicsPath
        ' Finally disposes the path on every exit, including when AddPolygon throws.
        Try
            oPath.AddPolygon(RoundRectanglePoints)

            Return New Region(oPath)
        Finally
            oPath.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object boxing a Size; an empty or null title
    ''' yields Size.Empty.
    ''' </summary>
    Public Shared Function GetToolTipSize(ByVal g As Graphics, ByVal oTip As SuperToolTipItem)

        If (String.IsNullOrEmpty(oTip.Title) = True) Then

            Return Size.Empty

        Else

            Dim HeaderTextSize As Size

            Using oFont As Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)
                HeaderTextSize = TextRenderer.MeasureText(g, oTip.Title, oFont)
            End Using

            Dim ImageSize As Size

            If (Not (oTip.Image Is Nothing)) Then
                ImageSize = New Size(oTip.Image.Width, oTip.Image.Height)
            Else
                ImageSize = New Size(10, 0)
            End If

            Dim DescriptionSize As Size

            If (Not (String.IsNullOrEmpty(oTip.Description))) Then

                ' Uses the same width constraint as DrawTooltipForeGround, so the measured wrap
                ' matches the painted one.
                Dim MeasurementConstraint As Size = New Size(System.Math.Max(200, HeaderTextSize.Width + 20) - ImageSize.Width - 10, 0)

                DescriptionSize = TextRenderer.MeasureText(g, oTip.Description, SystemFonts.DefaultFont, MeasurementConstraint, TextFormatFlags.WordBreak)

            Else

                DescriptionSize = New Size(0, 0)

            End If

            Dim ReturnSize As Size

            ' Width is never below 200; for example a 13 px high title, a 32 px image, a 40 px
            ' description and a footer give height 13 + 6 + 40 + 25 = 84.
            ReturnSize.Width = System.Math.Max(200, HeaderTextSize.Width + 20)
            ReturnSize.Height = HeaderTextSize.Height + 6 + System.Math.Max(ImageSize.Height, DescriptionSize.Height)

            If (oTip.ShowFooter = True) Then
                ' The footer reserves one title height plus 12; without a footer only 2 px of
                ' padding are added.
                ReturnSize.Height = ReturnSize.Height + (HeaderTextSize.Height + 12)
            Else
                ReturnSize.Height = ReturnSize.Height + 2
            End If

            Return ReturnSize

        End If

    End Function

    ''' <summary>
    ''' Unboxes the Object from GetToolTipSize into a Size; an empty title gives a 0 by 0 size.
    ''' </summary>
    Public Function GetToolTipDesiredSize(ByVal g As Graphics, ByVal oTip As SuperToolTipItem) As Size Implements IToolkitRenderer.GetToolTipDesiredSize

        Dim iRet = GetToolTipSize(g, oTip)

        If (iRet Is Nothing) Then
            Return Nothing
        Else
            Return CType(iRet, Size)
        End If

    End Function

#End Region

#Region "Draw MenuButton"

    ''' <summary>
    ''' Shrinks the bounds by one pixel on each side horizontally before handing them to the shared
    ''' button background routine.
    ''' </summary>
    Public Sub DrawMenuItemBackground(ByVal g As Graphics, ByVal oButton As ToolBarButton) Implements IToolkitRenderer.DrawMenuItemBackground

        Dim oDrawRect As Rectangle = oButton.Bounds
        oDrawRect.Inflate(-1, 0)
        DrawButtonBackgroundInternal(g, oDrawRect, oButton, False, True)

    End Sub

#End Region

#Region "TreeView Plus Minus Functions"

    ''' <summary>
    ''' Returns the renderer's own pen, which DrawToolTip and DrawMonthCalendarDay also use, so
    ''' callers must not dispose it.
    ''' </summary>
    Public Function GetBorderPen() As Pen Implements IToolkitRenderer.GetBorderPen
        Return Me.oBorderPen
    End Function

    ''' <summary>
    ''' Both glyph bitmaps are drawn unscaled with their top-left corner at (iX, iY).
    ''' </summary>
    Public Sub DrawMinusButton(ByVal g As Graphics, ByVal iX As Integer, ByVal iY As Integer) Implements IToolkitRenderer.DrawMinusButton
        g.DrawImageUnscaled(oMinusBitmap, iX, iY)
    End Sub

    Public Sub DrawPlusButton(ByVal g As Graphics, ByVal iX As Integer, ByVal iY As Integer) Implements IToolkitRenderer.DrawPlusButton
        g.DrawImageUnscaled(oPlusBitmap, iX, iY)
    End Sub

#End Region

#Region "ListBoxItemSelection"

    ''' <summary>
    ''' Four stops with two at 0.4 make a hard step from the light upper part to the darker lower
    ''' part; the AliceBlue colors given to the constructor are replaced by InterpolationColors.
    ''' </summary>
    Protected Sub DrawListBoxItemSelection(ByVal g As Graphics, ByVal oRect As Rectangle)

        Dim OnePixPath As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(oRect)
        ' Alpha is fixed at 255, so every stop is opaque.
        Dim Alpha As Integer = 255

        Using oInnerPen As LinearGradientBrush = New LinearGradientBrush(oRect, Color.AliceBlue, Color.AliceBlue, LinearGradientMode.Vertical)

            Dim MidColor As ColorBlend = New ColorBlend(4)
            MidColor.Colors(0) = Color.FromArgb(Alpha, 255, 249, 219)
            MidColor.Colors(1) = Color.FromArgb(Alpha, 255, 238, 177)
            MidColor.Colors(2) = Color.FromArgb(Alpha, 255, 214, 107)
            MidColor.Colors(3) = Color.FromArgb(Alpha, 255, 225, 135)
            MidColor.Positions(0) = 0.0!
            MidColor.Positions(1) = 0.4!
            MidColor.Positions(2) = 0.4!
            MidColor.Positions(3) = 1.0!

            oInnerPen.InterpolationColors = MidColor
            g.FillPolygon(oInnerPen, OnePixPath)

            ' This local pen shadows the class field oBorderPen, so the selection gets its own
            ' border color instead of the shared border.
            Using oBorderPen As Pen = New Pen(Color.FromArgb(218, 203, 152))
                g.DrawPolygon(oBorderPen, OnePixPath)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' The interface member forwards to the Protected method, so the selection look is drawn by one
    ''' method whether it is called through the interface or from within the class hierarchy.
    ''' </summary>
    Private Sub DrawListBoxItemSelection_Implementation(ByVal g As System.Drawing.Graphics, ByVal oRect As System.Drawing.Rectangle) Implements IToolkitRenderer.DrawListBoxItemSelection
        DrawListBoxItemSelection(g, oRect)
    End Sub

#End Region

    ''' <summary>
    ''' Draws the backgound of a listbox item. Only draws if the item is selected AND enabled.
    ''' </summary>
    Public Sub DrawListBoxItem(ByVal g As System.Drawing.Graphics, ByVal oFont As Font, ByVal oRect As System.Drawing.Rectangle, ByVal oObject As Object, ByVal bSelected As Boolean, ByVal bEnabled As Boolean) Implements IToolkitRenderer.DrawListBoxItem

        ' The highlight is drawn only when the item is both selected and enabled; a selected
        ' disabled item gets gray text only.
        If (bSelected = True) Then
            If (bEnabled = True) Then
                DrawListBoxItemSelection(g, oRect)
            End If
        End If

        If (Not (oObject Is Nothing)) Then
            ' Both inner branches give Black, so the color depends only on bEnabled; IIf evaluates
            ' both arms and returns Object, which is converted to Color. A Nothing item still gets
            ' its highlight but no text.
            TextRenderer.DrawText(g, oObject.ToString, oFont, oRect, IIf(bEnabled = True, IIf(bSelected = True, Color.Black, Color.Black), Color.Gray), TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
        End If

    End Sub

    ''' <summary>
    ''' Draws a day of a monthcalendar. Handles todaydate and selectionrange.
    ''' </summary>
    Public Sub DrawMonthCalendarDay(ByVal g As Graphics, ByVal oFont As Font, ByVal oRect As Rectangle, ByVal bSelected As Boolean, ByVal bToday As Boolean) Implements IToolkitRenderer.DrawMonthCalendarDay

        ' Today takes precedence: a day that is both today and selected gets the focus gradient,
        ' not the selection look; a day that is neither draws nothing.
        If (bToday = True) Then

            Dim OnePixPath As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(oRect)

            Using oBackBrush As LinearGradientBrush = New LinearGradientBrush(oRect, oColorTable.FocusHighLightColor1, oColorTable.FocusHighLightColor2, LinearGradientMode.Vertical)
                ' oButtonBlend reshapes how the gradient moves between the two focus colors.
                oBackBrush.Blend = oButtonBlend
                g.FillPolygon(oBackBrush, OnePixPath)
            End Using
            g.DrawPolygon(oBorderPen, OnePixPath)

        ElseIf (bSelected = True) Then

            ' Repeats the gradient and border of DrawListBoxItemSelection inline, so changes to
            ' the selection look must be made in both places.
            Dim OnePixPath As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(oRect)
            Dim Alpha As Integer = 255

            Using oInnerPen As LinearGradientBrush = New LinearGradientBrush(oRect, Color.AliceBlue, Color.AliceBlue, LinearGradientMode.Vertical)

                Dim MidColor As ColorBlend = New ColorBlend(4)
                MidColor.Colors(0) = Color.FromArgb(Alpha, 255, 249, 219)
                MidColor.Colors(1) = Color.FromArgb(Alpha, 255, 238, 177)
                MidColor.Colors(2) = Color.FromArgb(Alpha, 255, 214, 107)
                MidColor.Colors(3) = Color.FromArgb(Alpha, 255, 225, 135)
                MidColor.Positions(0) = 0.0!
                MidColor.Positions(1) = 0.4!
                MidColor.Positions(2) = 0.4!
                MidColor.Positions(3) = 1.0!

                oInnerPen.InterpolationColors = MidColor
                g.FillPolygon(oInnerPen, OnePixPath)

                Using oBorderPen As Pen = New Pen(Color.FromArgb(218, 203, 152))
                    g.DrawPolygon(oBorderPen, OnePixPath)
                End Using
            End Using

        End If

    End Sub

End Class


End Namespace
