' Paints the widgets of the toolkit in one blue theme by filling gradients, outlines and glyphs
' onto a supplied Graphics. Colours come from the shared oColorTable, and the pen and brushes
' built from it are kept in fields and reused on every paint. Assigning ColorTable rebuilds those
' objects and raises RedrawNeeded so that widgets repaint. Text fields, combo and list boxes share
' DrawDefaultBackground and DrawDefaultBorder, and panels with shadows use DrawDropShadow to draw
' a soft shadow along the right and bottom edges.
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Namespace Rendering
Partial Public Class Trendy
    Implements IToolkitRenderer, IDisposable

#Region "Fields"

    ''' <summary>
    ''' Raised by the ColorTable setter after the cached drawing objects have been rebuilt, so that
    ''' listeners repaint with the new colours.
    ''' </summary>
    Public Event RedrawNeeded As IToolkitRenderer.RedrawNeededEventHandler Implements IToolkitRenderer.RedrawNeeded

    ''' <summary>
    ''' Receives the form colour table that belongs to the current widget colour table each time
    ''' ColorTable changes.
    ''' </summary>
    Protected oFormRenderer As New DalletroForm.O2k7Theme
    Protected oBorderPen As Pen
    Protected oColorTable As TrendyBlueColorTable
    Private _disposed As Boolean = False
    ''' <summary>
    ''' Four stops with a hard step at 40%: the factor climbs from 0 to 0.5 over the first 40%,
    ''' jumps to 1, then falls to 0.1 at the end.
    ''' </summary>
    Protected oButtonBlend As Blend
    Protected bUseAnimation As Boolean = False

    ''' <summary>
    ''' These images are read once from embedded resources in the constructor and then kept for the
    ''' lifetime of the renderer.
    ''' </summary>
    Protected oPlusBitmap As Bitmap
    Protected oMinusBitmap As Bitmap
    Protected oShowDialogBitmap As Bitmap

    Protected oGlyphBrush As SolidBrush
    Protected oInactiveGlyphBrush As SolidBrush

    ''' <summary>
    ''' Uses the same stop positions as oButtonBlend, so the selected-button gradient also breaks
    ''' sharply at 40% between its second and third colours.
    ''' </summary>
    Protected oSelectedButtonColors As ColorBlend

    Protected oAnimationManager As AnimationManager
#End Region

    ''' <summary>
    ''' Builds every cached pen, brush and blend from the default TrendyBlueColorTable, so the
    ''' renderer can paint as soon as it is constructed.
    ''' </summary>
    Sub New()
        oColorTable = New TrendyBlueColorTable

        oBorderPen = New Pen(oColorTable.BorderColor)

        oGlyphBrush = New SolidBrush(oColorTable.GlyphColor1)
        oInactiveGlyphBrush = New SolidBrush(oColorTable.DisabledBorder)

        oButtonBlend = New Blend(4)

        oButtonBlend.Factors = New Single() {0.0F, 0.5F, 1.0F, 0.1F}
        oButtonBlend.Positions = New Single() {0.0F, 0.4F, 0.4F, 1.0F}

        oAnimationManager = New AnimationManager()

        ' The resources are looked up by full manifest name in the assembly that holds
        ' ToolboxImages. If a name does not match, the stream is Nothing, Image.FromStream throws,
        ' and construction fails.
        oPlusBitmap = Image.FromStream(GetType(ToolboxImages).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.Buttonplus.png"))
        oMinusBitmap = Image.FromStream(GetType(ToolboxImages).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.Buttonminus.png"))
        oShowDialogBitmap = Image.FromStream(GetType(ToolboxImages).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.ShowDialog.png"))
        ' The four colours are set by position in the table, so their order in the Colors array
        ' must match the order of the four Positions.
        oSelectedButtonColors = New ColorBlend(4)
        oSelectedButtonColors.Colors = New Color() {oColorTable.ButtonSelectedColor1, oColorTable.ButtonSelectedColor2, oColorTable.ButtonSelectedColor3, oColorTable.ButtonSelectedColor4}
        oSelectedButtonColors.Positions = New Single() {0.0F, 0.4F, 0.4F, 1.0F}

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Exposes the single manager created in the constructor, so every caller shares one animation
    ''' state for this renderer.
    ''' </summary>
    Public ReadOnly Property AnimationManager() As AnimationManager Implements IToolkitRenderer.AnimationManager
        Get
            Return oAnimationManager
        End Get
    End Property

    Public Function GetVersion() As String Implements IToolkitRenderer.GetVersion
        Return "1.0 for Trendy"
    End Function

    ''' <summary>
    ''' The getter returns the live table instance, so changing its colours in place does not
    ''' rebuild the cached pens or raise RedrawNeeded. Only assigning a new instance does that.
    ''' </summary>
    Public Property ColorTable() As TrendyBlueColorTable
        Get
            Return oColorTable
        End Get
        Set(ByVal Value As TrendyBlueColorTable)
            ' This is a reference comparison. Assigning the same table again does no work and
            ' raises no redraw.
            If Not oColorTable Is Value Then
                oColorTable = Value

                ' The old border pen is released before it is replaced, because widgets take it
                ' from this field on every border paint.
                oBorderPen.Dispose()
                oBorderPen = New Pen(oColorTable.BorderColor)

                oGlyphBrush = New SolidBrush(oColorTable.GlyphColor1)
                oInactiveGlyphBrush = New SolidBrush(oColorTable.DisabledBorder)
                oSelectedButtonColors.Colors = New Color() {oColorTable.ButtonSelectedColor1, oColorTable.ButtonSelectedColor2, oColorTable.ButtonSelectedColor3, oColorTable.ButtonSelectedColor4}
                oFormRenderer.ColorTable = oColorTable.AssociatedFormColorTable

                ' Raised last so handlers paint with the new pen, brushes and form colour table.
                RaiseEvent RedrawNeeded()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the widget area, excluding its margin. A widget whose BackColor is Empty or
    ''' Transparent gets no fill at all, so its parent shows through whether or not it is enabled.
    ''' </summary>
    Public Sub DrawDefaultBackground(ByVal g As System.Drawing.Graphics, ByVal oWidget As Widgets.WidgetBase) Implements IToolkitRenderer.DrawDefaultBackground

        If oWidget.IsInheritedEnabled Then
            If oWidget.BackColor <> Color.Empty AndAlso oWidget.BackColor <> Color.Transparent Then
                Using oBrush As Brush = New SolidBrush(oWidget.BackColor)
                    g.FillRectangle(oBrush, oWidget.BoundsWithoutMargin)
                End Using
            End If
        Else
            ' When the widget is disabled, the theme's DisabledColor2 replaces its own BackColor.
            ' The same Empty or Transparent test still decides whether anything is painted.
            If oWidget.BackColor <> Color.Empty AndAlso oWidget.BackColor <> Color.Transparent Then
                Using oBrush As New SolidBrush(oColorTable.DisabledColor2)
                    g.FillRectangle(oBrush, oWidget.BoundsWithoutMargin)
                End Using
            End If

        End If
    End Sub

    ''' <summary>
    ''' Width and Height are reduced by 1 because DrawRectangle covers one pixel more than the given
    ''' size. For a widget 100×20 wide and high, the outline spans pixels 0 to 99 and 0 to 19 and
    ''' stays inside its bounds.
    ''' </summary>
    Public Sub DrawDefaultBorder(ByVal g As System.Drawing.Graphics, ByVal oWidget As Widgets.WidgetBase) Implements IToolkitRenderer.DrawDefaultBorder
        If oWidget.IsInheritedEnabled Then
            g.DrawRectangle(GetBorderPen, New Rectangle(oWidget.BoundsWithoutMargin.Left, oWidget.BoundsWithoutMargin.Top, oWidget.BoundsWithoutMargin.Width - 1, oWidget.BoundsWithoutMargin.Height - 1))
        Else
            Using oDisabledborderPen As New Pen(oColorTable.DisabledBorder)
                g.DrawRectangle(oDisabledborderPen, New Rectangle(oWidget.BoundsWithoutMargin.Left, oWidget.BoundsWithoutMargin.Top, oWidget.BoundsWithoutMargin.Width - 1, oWidget.BoundsWithoutMargin.Height - 1))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Passes the whole Bounds of the button, including its margin, and both flags set to True to
    ''' the shared button painter.
    ''' </summary>
    Public Sub DrawButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.Button) Implements IToolkitRenderer.DrawButtonBackground
        DrawButtonBackgroundInternal(g, oButton.Bounds, oButton, True, True)
    End Sub

    ''' <summary>
    ''' Draws the box in rings that move inward one pixel at a time: a 1-pixel frame, a white fill,
    ''' a diagonal gradient, and then the check mark. The iAlpha argument is not read.
    ''' </summary>
    Public Sub DrawCheckBox(ByVal g As System.Drawing.Graphics, ByVal oCheckBox As Widgets.Checkbox, ByVal iAlpha As Integer) Implements IToolkitRenderer.DrawCheckBox

        Dim oRect As Rectangle = oCheckBox.CheckRect

        ' Shrinking by 1 keeps the DrawRectangle outline inside CheckRect, for the same reason as
        ' in DrawDefaultBorder.
        oRect.Width -= 1
        oRect.Height -= 1
        Using oFramePen As New Pen(CType(IIf(oCheckBox.IsInheritedEnabled, oColorTable.BorderColor, oColorTable.DisabledBorder), Color))
            g.DrawRectangle(oFramePen, oRect)

        End Using

        ' The white fill sits just inside the frame. The gradient pen below is sized to this first
        ' inset rectangle.
        oRect.Inflate(-1, -1)
        g.FillRectangle(Brushes.White, oRect)

        Dim startColor As Color
        If oCheckBox.IsHot() Then
            startColor = oColorTable.HighLightColor2
        Else
            startColor = Color.FromArgb(162, 172, 185)
        End If

        ' When the box is hot, the gradient starts from the highlight colour; otherwise it starts
        ' from a fixed grey. It always fades diagonally to white.
        Dim oBorderBrush As New LinearGradientBrush(oRect, startColor, Color.White, LinearGradientMode.ForwardDiagonal)
        Dim oBorderPen As New Pen(oBorderBrush, 1)

        ' The second inset sets the area for the gradient fill, the check mark and the final
        ' gradient outline.
        oRect.Inflate(-1, -1)
        Dim endColor As Color = IIf(oCheckBox.IsHot(), DrawingHelpers.DegradeColor(oColorTable.HighLightColor2, Color.White, 30), Color.FromArgb(200, 200, 200))
        Using oBrush As LinearGradientBrush = _
             New LinearGradientBrush(oRect, endColor, Color.White, _
            LinearGradientMode.ForwardDiagonal)
            g.FillRectangle(oBrush, oRect)
        End Using

        ' Anti-aliasing is switched on only for the check mark and reset to Default afterwards, so
        ' the rectangles around it keep sharp pixel edges.
        If oCheckBox.Checked Then
            g.SmoothingMode = SmoothingMode.AntiAlias

            Using oPen As Pen = New Pen(DirectCast(IIf(oCheckBox.IsInheritedEnabled, oColorTable.GlyphColor1, Color.Gray), Color), 2)
                Dim vPoints As Point() = New Point(2) {}
                ' The mark is a two-segment line: from 4 px below the top-left corner, down to 3
                ' px right of the left edge at the bottom, then up to the top-right corner.
                vPoints(0) = New Point(oRect.Left, oRect.Top + 4)
                vPoints(1) = New Point(oRect.Left + 3, oRect.Bottom - 1)

                vPoints(2) = New Point(oRect.Right, oRect.Top)

                g.DrawLines(oPen, vPoints)
            End Using

            g.SmoothingMode = SmoothingMode.Default
        End If

        ' The gradient outline is drawn last, over the fill and the check mark, and its pen and
        ' brush are disposed by hand because they were not created in Using blocks.
        g.DrawRectangle(oBorderPen, oRect)
        oBorderPen.Dispose()
        oBorderBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Fills a vertical gradient in which the factor rises from 0.2 to 0.7 over the top 40%, jumps
    ''' to 0.8, and falls to 0.3 at the bottom, giving a banded look.
    ''' </summary>
    Public Sub DrawGradientPanelBackGround(ByVal g As System.Drawing.Graphics, ByVal oPanel As Widgets.Panel) Implements IToolkitRenderer.DrawGradientPanelBackGround
        Using oBrush As New LinearGradientBrush(oPanel.Bounds, oColorTable.GradientPanelColor1, oColorTable.GradientPanelColor2, LinearGradientMode.Vertical)
            Dim oBlend As New Blend(4)
            oBlend.Positions = New Single() {0.0F, 0.4F, 0.4F, 1.0F}
            oBlend.Factors = New Single() {0.2F, 0.7F, 0.8F, 0.3F}
            oBrush.Blend = oBlend
            g.FillRectangle(oBrush, oPanel.Bounds)
        End Using

    End Sub

    ''' <summary>
    ''' Paints only a 10-pixel frame with the gradient, leaves the inside unpainted, outlines the
    ''' padded area, and then adds the drop shadow.
    ''' </summary>
    Public Sub DrawPanelWithShadowsBackground(ByVal g As System.Drawing.Graphics, ByVal oPanel As Widgets.Panel) Implements IToolkitRenderer.DrawPanelWithShadowsBackground

        Using oBrush As New LinearGradientBrush(oPanel.Bounds, oColorTable.PanelWithShadowColor1, oColorTable.PanelWithShadowColor2, LinearGradientMode.Vertical)

            g.FillRectangle(oBrush, New Rectangle(oPanel.Bounds.Left, oPanel.Bounds.Top, oPanel.Bounds.Width, 10))

            ' The side bands start 10 px down and are 20 px shorter than the panel, so they fit
            ' between the top and bottom bands without overlapping them.
            g.FillRectangle(oBrush, New Rectangle(oPanel.Bounds.Left, oPanel.Bounds.Top + 10, 10, oPanel.Bounds.Height - 20))

            g.FillRectangle(oBrush, New Rectangle(oPanel.Bounds.Left, oPanel.Bounds.Bottom - 10, oPanel.Bounds.Width, 10))

            g.FillRectangle(oBrush, New Rectangle(oPanel.Bounds.Right - 10, oPanel.Bounds.Top + 10, 10, oPanel.Bounds.Height - 20))

        End Using

        Using oPen As New Pen(Color.FromArgb(100, oColorTable.PanelWithShadowBorder))
            g.DrawRectangle(oPen, oPanel.BoundsWithoutPadding)
        End Using

        ' The shadow rectangle is pulled 11 px in from the right and bottom so that the shadow
        ' stays inside the panel. For a 200×100 panel at 0,0 the rectangle is (1,0,189,89), and
        ' with a width of 8 the shadow reaches x=198 and y=97.
        DrawDropShadow(g, New Rectangle(oPanel.Bounds.Left + 1, oPanel.Bounds.Top, oPanel.Bounds.Width - 11, oPanel.Bounds.Height - 11), _
                                        8, Color.FromArgb(50, 0, 0, 0))

    End Sub


    ''' <summary>
    ''' Builds one rounded corner tile of iWidth×iWidth pixels, fills the bottom and right strips
    ''' with linear fades from oColor to transparent, and then rotates the tile to stamp the three
    ''' outer corners.
    ''' </summary>
    Public Shared Sub DrawDropShadow(ByVal g As System.Drawing.Graphics, ByVal oRect As System.Drawing.Rectangle, ByVal iWidth As Integer, ByVal oColor As Color)
        Dim bmp As Bitmap
        Dim gp As GraphicsPath
        Dim gpp As PathGradientBrush
        Dim rct, rcl As Rectangle
        Dim lgb, rgb As LinearGradientBrush
        bmp = New Bitmap(iWidth, iWidth)
        gp = New GraphicsPath
        ' The ellipse is twice the tile size, so the tile holds its top-left quarter. The
        ' path-gradient centre, drawn in oColor, falls on the tile's bottom-right corner and fades
        ' outward to transparent.
        gp.AddEllipse(New Rectangle(0, 0, iWidth * 2, iWidth * 2))
        gpp = New PathGradientBrush(gp)
        gpp.SurroundColors = New Color() {Color.Transparent}
        gpp.CenterColor = oColor
        Graphics.FromImage(bmp).FillRectangle(gpp, New Rectangle(0, 0, iWidth, iWidth))
        gpp.Dispose()
        ' After the offset, this strip lies just below the rectangle, from X+iWidth+4 to Right. If
        ' the rectangle is too narrow the width is not positive and the strip is skipped.
        rct = New Rectangle(oRect.X + iWidth + 4, oRect.Y - iWidth, oRect.Width - iWidth - 4, iWidth)
        rct.Offset(0, oRect.Height + iWidth)
        If rct.Width > 0 AndAlso rct.Height > 0 Then
            lgb = New LinearGradientBrush(rct, oColor, Color.Transparent, LinearGradientMode.Vertical)
            g.FillRectangle(lgb, rct)
            lgb.Dispose()
        End If
        ' After the offset, this strip lies just right of the rectangle, from Y+iWidth+14 down to
        ' Bottom. It is skipped when the rectangle is too short.
        rcl = New Rectangle(oRect.X - iWidth, oRect.Y + iWidth + 14, iWidth, oRect.Height - iWidth - 14)
        rcl.Offset(oRect.Width + iWidth, 0)
        If rcl.Width > 0 AndAlso rcl.Height > 0 Then
            rgb = New LinearGradientBrush(rcl, oColor, Color.Transparent, LinearGradientMode.Horizontal)
            g.FillRectangle(rgb, rcl)
            rgb.Dispose()
        End If
        ' Each Rotate90FlipNone turns the tile 90° clockwise, moving the dark corner to
        ' bottom-left, then top-left, then top-right. That orientation matches the top-right,
        ' bottom-right and bottom-left corner positions in turn.
        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
        g.DrawImage(bmp, oRect.Right, oRect.Y + 14)
        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
        g.DrawImage(bmp, oRect.Right, oRect.Bottom)
        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
        g.DrawImage(bmp, oRect.X + 4, oRect.Bottom)
        gp.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Draws two faint rings outside the widget bounds, without its margin, so that area must have
    ''' room around it. The inner ring is 1 px out at alpha 100.
    ''' </summary>
    Private Sub DrawFocusBorder(ByVal e As Graphics, ByVal o As WidgetBase)
        Using oPen As New Pen(Color.FromArgb(100, 62, 146, 224))
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left - 1, o.BoundsWithoutMargin.Top - 1, o.BoundsWithoutMargin.Right, o.BoundsWithoutMargin.Top - 1)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left - 1, o.BoundsWithoutMargin.Bottom, o.BoundsWithoutMargin.Right, o.BoundsWithoutMargin.Bottom)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left - 1, o.BoundsWithoutMargin.Bottom - 1, o.BoundsWithoutMargin.Left - 1, o.BoundsWithoutMargin.Top)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Right, o.BoundsWithoutMargin.Bottom - 1, o.BoundsWithoutMargin.Right, o.BoundsWithoutMargin.Top)
        End Using
        ' The outer ring is 2 px out at alpha 60. Its lines stop one pixel short at each end, so
        ' the corners are left empty and the ring looks rounded.
        Using oPen As New Pen(Color.FromArgb(60, 159, 192, 224))
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left, o.BoundsWithoutMargin.Top - 2, o.BoundsWithoutMargin.Right - 1, o.BoundsWithoutMargin.Top - 2)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left, o.BoundsWithoutMargin.Bottom + 1, o.BoundsWithoutMargin.Right - 1, o.BoundsWithoutMargin.Bottom + 1)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Left - 2, o.BoundsWithoutMargin.Bottom - 1, o.BoundsWithoutMargin.Left - 2, o.BoundsWithoutMargin.Top)
            e.DrawLine(oPen, o.BoundsWithoutMargin.Right + 1, o.BoundsWithoutMargin.Bottom - 1, o.BoundsWithoutMargin.Right + 1, o.BoundsWithoutMargin.Top)
        End Using
    End Sub

    ''' <summary>
    ''' Paints the same background as other widgets and adds the focus ring only while focused. No
    ''' border is drawn here.
    ''' </summary>
    Public Sub DrawComboBoxBackground(ByVal g As System.Drawing.Graphics, ByVal oCombo As Widgets.ComboBox) Implements IToolkitRenderer.DrawComboBoxBackground
        DrawDefaultBackground(g, oCombo)
        If oCombo.Focused Then
            DrawFocusBorder(g, oCombo)
        End If
    End Sub

    ''' <summary>
    ''' Fills a horizontal gradient from light grey on the left to white on the right across the
    ''' whole scroll bar.
    ''' </summary>
    Public Sub DrawVScrollBarBackground(ByVal g As System.Drawing.Graphics, ByVal oVscroll As Widgets.VScrollBar) Implements IToolkitRenderer.DrawVScrollBarBackground
        Using oBrush As New LinearGradientBrush(oVscroll.Bounds, Color.FromArgb(225, 225, 225), Color.White, LinearGradientMode.Horizontal)
            g.FillRectangle(oBrush, oVscroll.Bounds)
        End Using
    End Sub

    ''' <summary>
    ''' Paints the thumb as a two-tone gradient, then adds an optional hot or pressed tint, an inner
    ''' light outline, grip lines and a rounded outer edge.
    ''' </summary>
    Public Sub DrawScrollBarThumbBackground(ByVal g As System.Drawing.Graphics, ByVal oThumb As Widgets.ScrollBarThumb) Implements IToolkitRenderer.DrawScrollBarThumbBackground
        Dim oRect As Rectangle = oThumb.Bounds
        Dim oPoints As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oRect)

        Dim oDarkBrush As New Pen(Color.FromArgb(120, 0, 0, 0))
        Dim oLightBrush As New Pen(Color.FromArgb(120, 255, 255, 255))
        Using oBrush As New LinearGradientBrush(oRect, Color.FromArgb(150, Color.Gray), Color.FromArgb(150, 255, 255, 255), LinearGradientMode.Horizontal)
            ' ColorBlend(4) creates Colors and Positions arrays of length four, which are filled
            ' by index below. These interpolation colours replace the two colours given to the
            ' brush.
            Dim oBlend As New ColorBlend(4)
            If oThumb.IsInheritedEnabled Then
                oBlend.Colors(0) = Color.FromArgb(228, 244, 252)
                oBlend.Colors(1) = Color.FromArgb(228, 244, 252)
                oBlend.Colors(2) = Color.FromArgb(191, 229, 248)
                oBlend.Colors(3) = Color.FromArgb(177, 222, 247)
            Else
                oBlend.Colors(0) = oColorTable.DisabledColor1
                oBlend.Colors(1) = oColorTable.DisabledColor1
                oBlend.Colors(2) = oColorTable.DisabledColor2
                oBlend.Colors(3) = oColorTable.DisabledColor2

            End If

            ' Both middle stops are at 0.5, so the two colour pairs meet at a hard edge down the
            ' centre of the thumb.
            oBlend.Positions(0) = 0.0F
            oBlend.Positions(1) = 0.5F
            oBlend.Positions(2) = 0.5F
            oBlend.Positions(3) = 1.0F

            oBrush.InterpolationColors = oBlend

            g.FillRectangle(oBrush, oRect)
        End Using

        If oThumb.IsHot() Or oThumb.State = WidgetState.Pressed Then ' mettre ce code pour avoir un highlight par dessus.
            ' A pressed thumb gets a stronger dark-blue tint (alpha 50) than a hot one (alpha 20).
            Using oBrush As New SolidBrush(Color.FromArgb(CInt(IIf(oThumb.State = WidgetState.Pressed, 50, 20)), Color.DarkBlue))
                g.FillRectangle(oBrush, oRect)
            End Using
        End If

        ' The thumb rectangle is reused after the fills: it is moved 1 px inward, and Width and
        ' Height are reduced by 1 so the light outline stays inside the thumb.
        oRect.Inflate(-1, -1)
        oRect.Width -= 1
        oRect.Height -= 1
        g.DrawRectangle(oLightBrush, oRect)

        ' Grip lines appear only when the inner rectangle is taller than 12 px. With Top 0 and
        ' Height 20 the loop runs at i = 7, 9, 11, 13, giving four dark lines, each with a light
        ' line one pixel below.
        If oRect.Height > 12 Then
            For i As Integer = CInt(oRect.Top + oRect.Height / 2 - 3) To CInt(oRect.Top + oRect.Height / 2 + 4) Step 2
                g.DrawLine(oDarkBrush, oRect.X + 2, i, oRect.Right - 2, i)
                g.DrawLine(oLightBrush, oRect.X + 2, i + 1, oRect.Right - 2, i + 1)
            Next
        End If


        If oThumb.IsInheritedEnabled Then
            Using oPen As New Pen(Color.FromArgb(60, 127, 177))
                g.DrawPolygon(oPen, oPoints)
            End Using
        Else
            Using oPen As New Pen(oColorTable.DisabledBorder)
                g.DrawPolygon(oPen, oPoints)
            End Using
        End If
        oDarkBrush.Dispose()
        oLightBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the toolbar's rounded polygon with a vertical gradient between the two toolbar
    ''' colours, and draws no outline.
    ''' </summary>
    Public Sub DrawToolBarBackground(ByVal g As System.Drawing.Graphics, ByVal oToolBar As Widgets.ToolBar) Implements IToolkitRenderer.DrawToolBarBackground
        Dim oPoints As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oToolBar.Bounds)
        Using oBrush As Brush = New LinearGradientBrush(oToolBar.Bounds, oColorTable.ToolBarColor1, oColorTable.ToolBarColor2, LinearGradientMode.Vertical)
            g.FillPolygon(oBrush, oPoints)
        End Using

    End Sub

    ''' <summary>
    ''' Draws the selection as a rounded polygon filling the given rectangle, using a fixed warm
    ''' four-stop gradient rather than colours from the table.
    ''' </summary>
    Public Sub DrawListBoxSelectionBackground(ByVal g As System.Drawing.Graphics, ByVal oRect As System.Drawing.Rectangle) Implements IToolkitRenderer.DrawListBoxSelectionBackground
        Dim oPoints As Point() = DrawingHelpers.GetOnePixRoundedPolygon(oRect)

        ' An alpha of 255 makes all four gradient stops fully opaque.
        Dim iAlpha As Integer = 255

        ' The two AliceBlue colours only create the brush; InterpolationColors below replaces
        ' them, with a hard edge at 40% height.
        Using oBrush As Brush = New LinearGradientBrush(oRect, Color.AliceBlue, Color.AliceBlue, LinearGradientMode.Vertical)
            Dim oBlend As New ColorBlend(4)
            oBlend.Colors(0) = Color.FromArgb(iAlpha, 255, 249, 219)
            oBlend.Colors(1) = Color.FromArgb(iAlpha, 255, 238, 177)
            oBlend.Colors(2) = Color.FromArgb(iAlpha, 255, 214, 107)
            oBlend.Colors(3) = Color.FromArgb(iAlpha, 255, 225, 135)

            oBlend.Positions(0) = 0.0F
            oBlend.Positions(1) = 0.4F
            oBlend.Positions(2) = 0.4F
            oBlend.Positions(3) = 1.0F

            DirectCast(oBrush, LinearGradientBrush).InterpolationColors = oBlend

            g.FillPolygon(oBrush, oPoints)
        End Using
    End Sub

    Public Sub DrawListBoxBackground(ByVal g As System.Drawing.Graphics, ByVal oList As Widgets.ListBox) Implements IToolkitRenderer.DrawListBoxBackground
        DrawDefaultBackground(g, oList)
    End Sub

    ''' <summary>
    ''' The border is drawn after the focus ring, and only when ShowBorder is set, so it sits on top
    ''' of the background.
    ''' </summary>
    Public Sub DrawTextFieldBackground(ByVal g As System.Drawing.Graphics, ByVal oTextField As Widgets.TextField) Implements IToolkitRenderer.DrawTextFieldBackground
        DrawDefaultBackground(g, oTextField)
        If oTextField.Focused Then
            DrawFocusBorder(g, oTextField)
        End If
        If oTextField.ShowBorder Then
            DrawDefaultBorder(g, oTextField)
        End If
    End Sub

    Public Sub DrawScrollBarButtonBackground(ByVal g As Graphics, ByVal oButton As ScrollBarButton, _Mode As RibbonScrollBarMode) Implements IToolkitRenderer.DrawScrollBarButtonBackground
        ' AndAlso binds more tightly than OrElse, so the third argument is True when the mode is
        ' Collapsed, or when the parent container exists and is hot. The fourth argument is always
        ' False.
        DrawButtonBackgroundInternal(g, oButton.Bounds, oButton, _Mode = RibbonScrollBarMode.Collapsed OrElse oButton.ParentContainer IsNot Nothing AndAlso oButton.ParentContainer.IsHot(), False)
    End Sub
#End Region

End Class
End Namespace
