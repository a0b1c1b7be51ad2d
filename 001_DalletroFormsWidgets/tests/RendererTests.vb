Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.DalletroForm
Imports Dalletro.Forms.Widgets.Rendering
Imports SkinnedForm = Dalletro.Forms.DalletroForm.DalletroForm

''' <summary>
''' The Trendy renderer, its colour tables, the O2k7 form theme and DrawingHelpers, drawn on bitmaps.
''' </summary>
Public Class RendererTests

    ''' <summary>A program's own table: the blue one with other disabled and selection colours.</summary>
    Private Class GreenDisabledTable
        Inherits TrendyBlueColorTable
        ''' <summary>
        ''' Runs after the base constructor has filled the blue table, so only the disabled border
        ''' and the first selected-button colour differ from TrendyBlueColorTable. The renderer test
        ''' then reads the green back through GetGlyphBrush(False).
        ''' </summary>
        Public Sub New()
            oDisabledBorder = Color.Green
            oButtonSelectedColor1 = Color.Green
        End Sub
    End Class

    ''' <summary>
    ''' Counts the pixels whose alpha is not zero. A new Bitmap starts fully transparent, so any
    ''' count above zero means the paint call drew something. GetPixel is slow, but the largest
    ''' bitmap here is 120x40, which is 4800 reads.
    ''' </summary>
    Private Shared Function PaintedPixels(ByVal oBitmap As Bitmap) As Integer
        Dim n As Integer
        For x As Integer = 0 To oBitmap.Width - 1
            For y As Integer = 0 To oBitmap.Height - 1
                If oBitmap.GetPixel(x, y).A <> 0 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub TrendyPaintsWidgetsAndCaptionGlyphs()
        ' Uses the shared manager's renderer rather than a new Trendy, so the widgets draw with
        ' the same instance and tables the forms use.
        Dim oRenderer As IToolkitRenderer = ToolkitManager.GetInstance.Renderer
        Dim aWidgets As WidgetBase() = {New Button() With {.Text = "OK"}, New Label() With {.Text = "Name"}, New GradientPanel(), New PanelWithShadows(), New GroupBox(), New ToolBar(), New InfoPanel(), New GlyphButton()}
        For Each oWidget As WidgetBase In aWidgets
            ' Each widget is sized to the 120x40 bitmap, so its paint covers the same area as the
            ' rectangle passed in PaintWidgetArgs.
            oWidget.SetBounds(0, 0, 120, 40, Windows.Forms.BoundsSpecified.All)
            Using oBitmap As New Bitmap(120, 40), g As Graphics = Graphics.FromImage(oBitmap)
                oWidget.OnPaint(New PaintWidgetArgs(g, New Rectangle(0, 0, 120, 40), oRenderer))
                ' The widget's type name is the assertion message, so a failure names the widget
                ' that painted nothing.
                Assert.True(PaintedPixels(oBitmap) > 0, oWidget.GetType().Name)
            End Using
        Next

        Dim oButton As New Button()
        ' The 21x21 size matches the caption button slots the O2k7 layout test expects.
        oButton.SetBounds(0, 0, 21, 21, Windows.Forms.BoundsSpecified.All)
        Using oBitmap As New Bitmap(21, 21), g As Graphics = Graphics.FromImage(oBitmap)
            oRenderer.DrawCaptionButton(g, oButton, oButton.Bounds, TitleBarButtonType.Minimize)
            ' Not hot nor pressed: only the glyph, a bar on rows 12 to 14.
            Assert.Equal(New TrendyBlueColorTable().AssociatedFormColorTable.CaptionButtonGlyphColor.ToArgb(), oBitmap.GetPixel(9, 13).ToArgb())
            ' Column 9, row 3 lies outside the glyph's bar. A cold button draws no background
            ' there, so its alpha stays zero.
            Assert.Equal(0, oBitmap.GetPixel(9, 3).A)
        End Using
    End Sub

    <Fact>
    Public Sub ColorTableSwitchRebuildsPensBrushesAndFormTable()
        ' A private Trendy keeps the shared manager's renderer and its listeners out of this test.
        ' Using disposes it at the end.
        Using oRenderer As New Trendy()
            Dim iRedraws As Integer
            ' Counts RedrawNeeded raises. Each real change of ColorTable is expected to raise the
            ' event exactly once.
            AddHandler oRenderer.RedrawNeeded, Sub() iRedraws += 1
            Dim oTable As New GreenDisabledTable()
            oRenderer.ColorTable = oTable
            Assert.Equal(1, iRedraws)
            ' GreenDisabledTable's disabled border is green. The disabled glyph brush carries that
            ' colour, which shows the brushes were rebuilt from the new table.
            Assert.Equal(Color.Green.ToArgb(), DirectCast(oRenderer.GetGlyphBrush(False), SolidBrush).Color.ToArgb())
            Dim oBlack As New TrendyBlackColorTable()
            oRenderer.ColorTable = oBlack
            ' Assigning the same table a second time raises nothing, so the count goes from 1 to
            ' 2, not 3.
            oRenderer.ColorTable = oBlack
            Assert.Equal(2, iRedraws)
            Assert.Equal(oBlack.BorderColor, oRenderer.GetBorderPen().Color)
            Assert.Equal(oBlack.GlyphColor1, DirectCast(oRenderer.GetGlyphBrush(True), SolidBrush).Color)
            ' Disabled glyphs are painted with the table's DisabledBorder colour. Enabled glyphs
            ' use GlyphColor1.
            Assert.Equal(oBlack.DisabledBorder, DirectCast(oRenderer.GetGlyphBrush(False), SolidBrush).Color)
            ' The form renderer is an O2k7Theme. Its table is the very AssociatedFormColorTable
            ' instance of the renderer's table, not an equal copy.
            Assert.Same(oBlack.AssociatedFormColorTable, DirectCast(oRenderer.FormRenderer, O2k7Theme).ColorTable)
        End Using
    End Sub

    <Fact>
    Public Sub BlackAndBlueTablesReskinShownForms()
        AnswerPromptsNo()
        Dim oTrendy As Trendy = DirectCast(ToolkitManager.GetInstance.Renderer, Trendy)
        Dim oForm As New SkinnedForm() With {.Size = New Size(300, 200)}
        Dim iRedraws As Integer
        ' The handler is held in a variable so that the Finally block can remove this same
        ' delegate from the shared manager.
        Dim fRedraw As ToolkitManager.RedrawNeededEventHandler = Sub() iRedraws += 1
        AddHandler ToolkitManager.GetInstance.RedrawNeeded, fRedraw
        Try
            oForm.Show()
            Windows.Forms.Application.DoEvents()
            ' DoEvents lets the shown form handle its pending messages. WM_NCACTIVATE with a
            ' wParam of 1 then marks the frame active, so the border read below uses the active
            ' colour.
            Win32.SendMessage(oForm.Handle, Win32.WM_NCACTIVATE, New IntPtr(1), IntPtr.Zero)
            ' Draws the whole frame into a client-sized bitmap and reads pixel (2,100). That pixel
            ' is on the inside-border column of the left edge, well below the title bar.
            Dim fBorder = Function() As Integer
                              Using oBitmap As New Bitmap(oForm.ClientSize.Width, oForm.ClientSize.Height), g As Graphics = Graphics.FromImage(oBitmap)
                                  oForm.Theme.DrawForm(g, oForm, oForm.ClientRectangle)
                                  Return oBitmap.GetPixel(2, 100).ToArgb()
                              End Using
                          End Function
            ' The demo's status-bar Theme menu: Black, then Blue.
            oTrendy.ColorTable = New TrendyBlackColorTable()
            ' The manager forwards the renderer's RedrawNeeded, so the manager-level handler
            ' counts this change.
            Assert.Equal(1, iRedraws)
            ' The frame's inside border now takes the black form table's active colour. This shows
            ' that the form theme switched along with the renderer's table.
            Assert.Equal(New O2k7BlackColorTable().ActiveInsideBorderColor.ToArgb(), fBorder())
            oTrendy.ColorTable = New TrendyBlueColorTable()
            Assert.Equal(2, iRedraws)
            Assert.Equal(New O2k7blueColorTable().ActiveInsideBorderColor.ToArgb(), fBorder())
            ' A renderer set on the manager has its redraws passed on, the replaced one not.
            Dim oOther As New Trendy()
            ' Replacing the manager's renderer moves the event forwarding to the new instance.
            ToolkitManager.GetInstance.Renderer = oOther
            oOther.ColorTable = New TrendyBlackColorTable()
            Assert.Equal(3, iRedraws)
            oTrendy.ColorTable = New TrendyBlackColorTable()
            ' The replaced renderer still raises its own event, but the manager no longer forwards
            ' it, so the count stays at 3.
            Assert.Equal(3, iRedraws)
        Finally
            ' Restores the shared renderer and the blue table. Later tests read
            ' ToolkitManager.GetInstance, and the first test compares against the blue glyph
            ' colour.
            ToolkitManager.GetInstance.Renderer = oTrendy
            RemoveHandler ToolkitManager.GetInstance.RedrawNeeded, fRedraw
            oTrendy.ColorTable = New TrendyBlueColorTable()
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub O2k7ThemeLaysOutAndDrawsTheFrame()
        AnswerPromptsNo()
        Dim oTheme As New O2k7Theme()
        Using oForm As New SkinnedForm()
            ' Layout takes the form's window rectangle and writes the title bar, caption button
            ' and icon bounds back onto the form.
            oTheme.Layout(New Rectangle(0, 0, 400, 300), oForm)
            Assert.Equal(New Rectangle(0, 0, 400, 25), oForm.TitleBarBounds)
            ' Worked numbers: the close button is at 377 = 400 - 2 - 21, max at 354 = 377 - 2 -
            ' 21, and min at 331 = 354 - 2 - 21. Each button sits 2 px below the top of the 25 px
            ' title bar.
            Assert.Equal(New Rectangle(331, 2, 21, 21), oForm.MinButton.Bounds)
            Assert.Equal(New Rectangle(354, 2, 21, 21), oForm.MaxButton.Bounds)
            Assert.Equal(New Rectangle(377, 2, 21, 21), oForm.CloseButton.Bounds)
            Assert.Equal(New Rectangle(5, 4, 16, 16), oForm.IconBounds)
            Using oBitmap As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(oBitmap)
                oTheme.DrawForm(g, oForm, New Rectangle(0, 0, 400, 300))
                ' Draws the close button hot and not pressed. This adds the white inner line
                ' checked at (378,10), one pixel inside the button's left edge at 377.
                oTheme.DrawButton(g, oForm.CloseButton, True, False)
                ' The outline on the left edge, the inside border beside it.
                Assert.Equal(New O2k7blueColorTable().InactiveBorderColor.ToArgb(), oBitmap.GetPixel(0, 150).ToArgb())
                ' No activation message was sent to this form. Unlike the shown form of the
                ' previous test, column 2 is drawn in the inactive colour.
                Assert.Equal(New O2k7blueColorTable().InactiveBorderColor.ToArgb(), oBitmap.GetPixel(2, 150).ToArgb())
                ' Title gradient from the top colour, a separator line on its last row.
                Assert.Equal(New O2k7blueColorTable().ActiveInsideBorderColor.ToArgb(), oBitmap.GetPixel(200, 24).ToArgb())
                ' The hot button gets a white inner line.
                Assert.Equal(Color.White.ToArgb(), oBitmap.GetPixel(378, 10).ToArgb())
            End Using
            ' Maximized, the title bar shrinks to 22 px. The close button moves from x 377 to 375
            ' and up to y 0, and the icon moves up one pixel.
            oForm.WindowState = Windows.Forms.FormWindowState.Maximized
            oTheme.Layout(New Rectangle(0, 0, 400, 300), oForm)
            Assert.Equal(New Rectangle(0, 0, 400, 22), oForm.TitleBarBounds)
            Assert.Equal(New Rectangle(375, 0, 21, 21), oForm.CloseButton.Bounds)
            Assert.Equal(New Rectangle(5, 3, 16, 16), oForm.IconBounds)
        End Using
    End Sub

    <Fact>
    Public Sub O2k7HitTestRegionsByStateAndPlace()
        AnswerPromptsNo()
        Dim oTheme As New O2k7Theme()
        Using oForm As New SkinnedForm()
            Dim oRect As New Rectangle(0, 0, 400, 300)
            oTheme.Layout(oRect, oForm)
            ' While the form is normal, the corners resize diagonally. Each probe sits 1 or 2 px
            ' inside a corner of the 400x300 rectangle.
            Assert.Equal(Win32.HTTOPLEFT, oTheme.GetHitTest(New Point(1, 1), oForm, oRect))
            Assert.Equal(Win32.HTBOTTOMLEFT, oTheme.GetHitTest(New Point(1, 298), oForm, oRect))
            Assert.Equal(Win32.HTTOPRIGHT, oTheme.GetHitTest(New Point(398, 1), oForm, oRect))
            ' The top edge resizes only away from the caption buttons; near them it moves the window.
            Assert.Equal(Win32.HTTOP, oTheme.GetHitTest(New Point(200, 1), oForm, oRect))
            ' x 320 lies just left of the minimize button at 331. On the top edge there, the
            ' result is HTCAPTION instead of HTTOP.
            Assert.Equal(Win32.HTCAPTION, oTheme.GetHitTest(New Point(320, 1), oForm, oRect))
            ' A point on the minimize button, which spans 331 to 352 across and 2 to 23 down,
            ' yields the bare value 1 rather than HTCAPTION.
            Assert.Equal(1, oTheme.GetHitTest(New Point(340, 10), oForm, oRect))
            oForm.ShowIcon = False
            ' With ShowIcon off, the point (10,10) inside the icon bounds (5 to 21) counts as
            ' plain caption.
            Assert.Equal(Win32.HTCAPTION, oTheme.GetHitTest(New Point(10, 10), oForm, oRect))
            ' Maximized: no resize edges.
            oForm.WindowState = Windows.Forms.FormWindowState.Maximized
            oTheme.Layout(oRect, oForm)
            ' Maximized, the top-left corner point falls to the caption, and the left-edge and
            ' bottom-right points give 1. No resize code is returned.
            Assert.Equal(Win32.HTCAPTION, oTheme.GetHitTest(New Point(1, 1), oForm, oRect))
            Assert.Equal(1, oTheme.GetHitTest(New Point(1, 150), oForm, oRect))
            Assert.Equal(1, oTheme.GetHitTest(New Point(398, 298), oForm, oRect))
        End Using
    End Sub

    <Fact>
    Public Sub DrawingHelpersShapesColoursImagesAndGlyphs()
        ' DegradeColor mixes two colours by a percentage. At 50, black to white gives 128 per
        ' channel, halfway rounded up; at 0 it gives the first colour unchanged.
        Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb(), DrawingHelpers.DegradeColor(Color.Black, Color.White, 50).ToArgb())
        Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), DrawingHelpers.DegradeColor(Color.FromArgb(10, 20, 30), Color.White, 0).ToArgb())
        ' A corner radius of 6 trims the corners but not the extent, so the path's bounds still
        ' equal the rectangle.
        Assert.Equal(New RectangleF(10, 10, 100, 50), DrawingHelpers.GetRoundedRectPath(New Rectangle(10, 10, 100, 50), 6).GetBounds())
        ' The one-pixel polygon cuts each corner by one pixel and uses Right - 1 and Bottom - 1.
        ' For a 10x10 rectangle it runs from (1,0) to (8,0) along the top, then (9,1) to (9,8),
        ' clockwise, in eight points.
        Assert.Equal(New Point() {New Point(1, 0), New Point(8, 0), New Point(9, 1), New Point(9, 8), New Point(8, 9), New Point(1, 9), New Point(0, 8), New Point(0, 1)}, DrawingHelpers.GetOnePixRoundedPolygon(New Rectangle(0, 0, 10, 10)))
        Assert.Equal(Windows.Forms.TextFormatFlags.HorizontalCenter Or Windows.Forms.TextFormatFlags.VerticalCenter, DrawingHelpers.ContentAlignment2TextFormatFlag(ContentAlignment.MiddleCenter))
        Assert.Equal(Windows.Forms.TextFormatFlags.Bottom Or Windows.Forms.TextFormatFlags.Right, DrawingHelpers.ContentAlignment2TextFormatFlag(ContentAlignment.BottomRight))

        Using oRed As Bitmap = SolidImage(4, 4, Color.Red)
            Using oBitmap As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(oBitmap)
                ' With the last argument True, the 4x4 image is drawn as is in the bottom-right of
                ' the 20x20 area. So (18,18) is red and the centre stays transparent.
                DrawingHelpers.DrawImage(g, oRed, New Rectangle(0, 0, 20, 20), ContentAlignment.BottomRight, True)
                Assert.Equal(Color.Red.ToArgb(), oBitmap.GetPixel(18, 18).ToArgb())
                Assert.Equal(0, oBitmap.GetPixel(10, 10).A)
                ' With False, the image is drawn centred and greyed. The centre pixel is painted
                ' but is not red.
                DrawingHelpers.DrawImage(g, oRed, New Rectangle(0, 0, 20, 20), ContentAlignment.MiddleCenter, False)
                Dim oGrey As Color = oBitmap.GetPixel(9, 9)
                Assert.NotEqual(0, oGrey.A)
                Assert.NotEqual(Color.Red.ToArgb(), oGrey.ToArgb())
            End Using
            ' GetDisabledImage returns a bitmap whose R, G and B are equal, and the red source
            ' keeps its colour.
            Using oDisabled As Bitmap = DrawingHelpers.GetDisabledImage(oRed)
                Dim oPixel As Color = oDisabled.GetPixel(1, 1)
                Assert.True(oPixel.R = oPixel.G AndAlso oPixel.G = oPixel.B)
                Assert.Equal(Color.Red.ToArgb(), oRed.GetPixel(1, 1).ToArgb())
            End Using
        End Using

        Using oBitmap As New Bitmap(20, 20), g As Graphics = Graphics.FromImage(oBitmap)
            ' The down arrow is drawn from the point (5,5). Row 6 at x 9 is filled, while row 12
            ' lies below the glyph and stays transparent.
            DrawingHelpers.DrawGlyph(g, Brushes.Black, New Point(5, 5), DrawingHelpers.GlyphType.DownArrow)
            Assert.Equal(Color.Black.ToArgb(), oBitmap.GetPixel(9, 6).ToArgb())
            Assert.Equal(0, oBitmap.GetPixel(9, 12).A)
        End Using
    End Sub
End Class
