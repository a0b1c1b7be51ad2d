' Shared GDI+ helpers for owner-drawn WinForms widgets: corner-cut point lists and rounded
' GraphicsPaths for outlines, a mapping from ContentAlignment to TextFormatFlags, placement of a
' bitmap inside a rectangle by alignment (greyed when disabled), a per-channel colour blend, a
' greyscale copy of a bitmap, and small filled arrow glyphs. Every member is Shared and keeps no
' state, so each call depends only on its arguments. Paths and bitmaps that are returned are new
' objects, and the caller must dispose of them.
Imports Dalletro.Forms.Widgets
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Global.Dalletro.Forms.Common

    Public Class DrawingHelpers

        ''' <summary>
        ''' Returns eight points that trace the rectangle's last pixel row and column with each
        ''' corner cut by a one-pixel diagonal, for DrawPolygon or FillPolygon; Right and Bottom lie
        ''' one past the last pixel, hence the -1 and -2. For Rect(0,0,10,5) the points are
        ''' (1,0),(8,0),(9,1),(9,3),(8,4),(1,4),(0,3),(0,1).
        ''' </summary>
        Public Shared Function GetOnePixRoundedPolygon(ByVal oRect As Rectangle) As Point()

            Dim oPts(7) As Point

            oPts(0) = New Point(oRect.X + 1, oRect.Y)
            oPts(1) = New Point(oRect.Right - 2, oRect.Y)

            oPts(2) = New Point(oRect.Right - 1, oRect.Y + 1)
            oPts(3) = New Point(oRect.Right - 1, oRect.Bottom - 2)

            oPts(4) = New Point(oRect.Right - 2, oRect.Bottom - 1)
            oPts(5) = New Point(oRect.X + 1, oRect.Bottom - 1)

            oPts(6) = New Point(oRect.X, oRect.Bottom - 2)
            oPts(7) = New Point(oRect.X, oRect.Y + 1)

            Return oPts


        End Function


        ''' <summary>
        ''' Builds a path with a square top edge and rounded bottom corners, where oCorner is the
        ''' 2*iRadius square that bounds each arc and is moved before each AddArc. The path links
        ''' the end of the top line to the first arc with a straight right side, and CloseFigure
        ''' draws the left side back to the start. For rect (0,0,20,10) and radius 3, the arcs sit
        ''' in 6x6 squares at (14,4) and then (0,4).
        ''' </summary>
        Public Shared Function GetBottomRoundedRectPath(ByVal oRect As Rectangle, ByVal iRadius As Integer) As Drawing2D.GraphicsPath
            Dim gp As GraphicsPath
            Dim oCorner As New Rectangle(oRect.Location, New Size(iRadius * 2, iRadius * 2))

            gp = New GraphicsPath
            gp.AddLine(oRect.Left, oRect.Top, oRect.Right, oRect.Top)
            oCorner.X = oRect.Right - (iRadius * 2)
            oCorner.Y = oRect.Bottom - (iRadius * 2)
            gp.AddArc(oCorner, 0, 90)
            oCorner.X = oRect.Left
            gp.AddArc(oCorner, 90, 90)
            gp.CloseFigure()

            Return gp
        End Function

        ''' <summary>
        ''' Works like GetOnePixRoundedPolygon but cuts only the two top corners, giving six points.
        ''' For Rect(0,0,10,5) the points are (1,0),(8,0),(9,1),(9,4),(0,4),(0,1).
        ''' </summary>
        Public Shared Function GetOnePixTopRoundedPolygon(ByVal oRect As Rectangle) As Point()

            Dim oPts(5) As Point

            oPts(0) = New Point(oRect.X + 1, oRect.Y)
            oPts(1) = New Point(oRect.Right - 2, oRect.Y)

            oPts(2) = New Point(oRect.Right - 1, oRect.Y + 1)
            oPts(3) = New Point(oRect.Right - 1, oRect.Bottom - 1)

            oPts(4) = New Point(oRect.X, oRect.Bottom - 1)
            oPts(5) = New Point(oRect.X, oRect.Y + 1)

            Return oPts

        End Function

        ''' <summary>
        ''' Left and Top are the zero flags, so they never appear in a result and TopLeft maps to
        ''' Default. A value outside the nine cases leaves the Select without a Return, so the
        ''' function yields 0, which is also Default.
        ''' </summary>
        Public Shared Function ContentAlignment2TextFormatFlag(ByVal oAlignment As ContentAlignment) As TextFormatFlags

            Select Case oAlignment
                Case ContentAlignment.BottomCenter
                    Return TextFormatFlags.Bottom Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.BottomLeft
                    Return TextFormatFlags.Bottom
                Case ContentAlignment.BottomRight
                    Return TextFormatFlags.Bottom Or TextFormatFlags.Right
                Case ContentAlignment.MiddleCenter
                    Return TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter
                Case ContentAlignment.MiddleLeft
                    Return TextFormatFlags.VerticalCenter
                Case ContentAlignment.MiddleRight
                    Return TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
                Case ContentAlignment.TopCenter
                    Return TextFormatFlags.HorizontalCenter
                Case ContentAlignment.TopLeft
                    Return TextFormatFlags.Default
                Case ContentAlignment.TopRight
                    Return TextFormatFlags.Right
            End Select
        End Function

        Public Shared Sub DrawImage(ByVal g As Graphics, ByVal oImage As Bitmap, ByVal oRect As Rectangle, ByVal oAlignment As ContentAlignment, ByVal bEnabled As Boolean)

            ' Integer / in VB is floating division, and the Integer assignment rounds half to
            ' even. For Left 10, Width 25 and a 16-pixel-wide image, 10 + 12.5 - 8 = 14.5 becomes
            ' 14. Both branches below use these centres.
            Dim iHorzCenter As Integer = oRect.Left + (oRect.Width / 2) - (oImage.Width / 2)
            Dim iVertCenter As Integer = oRect.Top + (oRect.Height / 2) - (oImage.Height / 2)

            ' Enabled images are drawn at their own size and disabled ones through
            ' ControlPaint.DrawImageDisabled with an empty background colour. Right and Bottom
            ' alignments put the image's far edge on Right or Bottom by subtracting its size. An
            ' image larger than the rectangle spills past it, and an alignment outside the nine
            ' cases draws nothing.
            If bEnabled = True Then

                Select Case oAlignment
                    Case ContentAlignment.BottomCenter
                        g.DrawImage(oImage, iHorzCenter, oRect.Bottom - oImage.Height)
                    Case ContentAlignment.BottomLeft
                        g.DrawImage(oImage, oRect.Left, oRect.Bottom - oImage.Height)
                    Case ContentAlignment.BottomRight
                        g.DrawImage(oImage, oRect.Right - oImage.Width, oRect.Bottom - oImage.Height)
                    Case ContentAlignment.MiddleCenter
                        g.DrawImage(oImage, iHorzCenter, iVertCenter)
                    Case ContentAlignment.MiddleLeft
                        g.DrawImage(oImage, oRect.Left, iVertCenter)
                    Case ContentAlignment.MiddleRight
                        g.DrawImage(oImage, oRect.Right - oImage.Width, iVertCenter)
                    Case ContentAlignment.TopCenter
                        g.DrawImage(oImage, iHorzCenter, oRect.Top)
                    Case ContentAlignment.TopLeft
                        g.DrawImage(oImage, oRect.Left, oRect.Top)
                    Case ContentAlignment.TopRight
                        g.DrawImage(oImage, oRect.Right - oImage.Width, oRect.Top)
                End Select

            Else

                Select Case oAlignment
                    Case ContentAlignment.BottomCenter
                        ControlPaint.DrawImageDisabled(g, oImage, iHorzCenter, oRect.Bottom - oImage.Height, Color.Empty)
                    Case ContentAlignment.BottomLeft
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Left, oRect.Bottom - oImage.Height, Color.Empty)
                    Case ContentAlignment.BottomRight
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Right - oImage.Width, oRect.Bottom - oImage.Height, Color.Empty)
                    Case ContentAlignment.MiddleCenter
                        ControlPaint.DrawImageDisabled(g, oImage, iHorzCenter, iVertCenter, Color.Empty)
                    Case ContentAlignment.MiddleLeft
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Left, iVertCenter, Color.Empty)
                    Case ContentAlignment.MiddleRight
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Right - oImage.Width, iVertCenter, Color.Empty)
                    Case ContentAlignment.TopCenter
                        ControlPaint.DrawImageDisabled(g, oImage, iHorzCenter, oRect.Top, Color.Empty)
                    Case ContentAlignment.TopLeft
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Left, oRect.Top, Color.Empty)
                    Case ContentAlignment.TopRight
                        ControlPaint.DrawImageDisabled(g, oImage, oRect.Right - oImage.Width, oRect.Top, Color.Empty)
                End Select

            End If

        End Sub

        ''' <summary>
        ''' Linear blend of each channel from oFrom toward oTo, where iPct 0 gives oFrom and 100
        ''' gives oTo. CInt widens oTo's channel so the subtraction can go negative instead of
        ''' staying Byte arithmetic. For R 200 to 100 at 25%, 200 + (-100 * 0.25) = 175.
        ''' Convert.ToByte rounds the Single and throws OverflowException if the result leaves
        ''' 0..255, which can happen when iPct is outside 0..100. Alpha is dropped, so the result is
        ''' opaque, and with no As clause the result is typed Object.
        ''' </summary>
        Public Shared Function DegradeColor(ByVal oFrom As Color, ByVal oTo As Color, ByVal iPct As Integer)

            Dim iRed, iGreen, iBlue As Byte
            Dim sngPercent As Single = iPct / 100

            iRed = Convert.ToByte(oFrom.R + ((CInt(oTo.R) - oFrom.R) * sngPercent))
            iGreen = Convert.ToByte(oFrom.G + ((CInt(oTo.G) - oFrom.G) * sngPercent))
            iBlue = Convert.ToByte(oFrom.B + ((CInt(oTo.B) - oFrom.B) * sngPercent))

            Return Color.FromArgb(iRed, iGreen, iBlue)

        End Function

        ''' <summary>
        ''' Adds the four corner arcs clockwise from the top-left (180, 270, 0, 90 degrees), and
        ''' GraphicsPath joins consecutive arcs with straight edges. Between arcs only one
        ''' coordinate of oCorner changes (X, then Y, then X back to Left), so this order has to
        ''' stay.
        ''' </summary>
        Public Shared Function GetRoundedRectPath(ByVal r As Rectangle, ByVal iRadius As Integer) As GraphicsPath

            Dim gp As GraphicsPath
            Dim oCorner As New Rectangle(r.Location, New Size(iRadius * 2, iRadius * 2))

            gp = New GraphicsPath
            gp.AddArc(oCorner, 180, 90)
            oCorner.X = r.Right - (iRadius * 2)
            gp.AddArc(oCorner, 270, 90)
            oCorner.Y = r.Bottom - (iRadius * 2)
            gp.AddArc(oCorner, 0, 90)
            oCorner.X = r.Left
            gp.AddArc(oCorner, 90, 90)
            gp.CloseFigure()

            Return gp

        End Function

        ''' <summary>
        ''' Works on a clone, so the original bitmap is left unchanged, and the clone is drawn onto
        ''' itself through the colour matrix.
        ''' </summary>
        Public Shared Function GetDisabledImage(ByVal oOriginal As Bitmap) As Bitmap

            Dim g As Graphics
            Dim oDestImage As Bitmap = oOriginal.Clone
            Dim oAttr As New ImageAttributes

            ' Each column takes 0.299, 0.587 and 0.114 of the source red, green and blue, so all
            ' three output channels get the same luma value. For example, pure red (255,0,0)
            ' becomes about (76,76,76). The fourth row carries alpha through unchanged, and the
            ' fifth is the required translation row.
            Dim oColorMatrix As New ColorMatrix(New Single()() {New Single() {0.299, 0.299, 0.299, 0, 0}, _
                                                                New Single() {0.587, 0.587, 0.587, 0, 0}, _
                                                                New Single() {0.114, 0.114, 0.114, 0, 0}, _
                                                                New Single() {0, 0, 0, 1, 0}, _
                                                                New Single() {0, 0, 0, 0, 1}})

            oAttr.SetColorMatrix(oColorMatrix)
            g = Graphics.FromImage(oDestImage)
            g.DrawImage(oDestImage, New Rectangle(0, 0, oDestImage.Width, oDestImage.Height), 0, 0, oDestImage.Width, oDestImage.Height, GraphicsUnit.Pixel, oAttr)
            g.Dispose()
            oAttr.Dispose()


            Return oDestImage

        End Function


        ''' <summary>
        ''' Shapes that DrawGlyph can draw. UpArrow, SmallUpArrow, LeftArrow, RightArrow, DownArrow
        ''' and SmallDownArrow each draw only a filled triangle, while QatOptions and Expand also
        ''' draw a bar.
        ''' </summary>
        Public Enum GlyphType
            UpArrow
            DownArrow
            SmallUpArrow
            SmallDownArrow
            LeftArrow
            RightArrow
            QatOptions
            Expand
        End Enum

        ''' <summary>
        ''' oPt is an anchor whose meaning differs by glyph. For DownArrow, UpArrow and
        ''' SmallDownArrow it is roughly the top-left of the triangle. For LeftArrow and RightArrow
        ''' it is the vertical centre, spanning Y-4 to Y+4. SmallUpArrow reaches 2 pixels above it.
        ''' </summary>
        Public Shared Sub DrawGlyph(ByVal g As Graphics, ByVal oBrush As Brush, ByVal oPt As Point, ByVal oGlyph As GlyphType)

            Dim oPts() As Point
            Dim oPen As Pen

                Select Case oGlyph

                    Case GlyphType.SmallUpArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X + 3, oPt.Y - 2)
                        oPts(1) = New Point(oPt.X + 6, oPt.Y + 2)
                        oPts(2) = New Point(oPt.X, oPt.Y + 2)
                        g.FillPolygon(oBrush, oPts)

                    ' A 9-pixel-wide triangle pointing down, with its apex 5 pixels below oPt.
                    Case GlyphType.DownArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X, oPt.Y)
                        oPts(1) = New Point(oPt.X + 9, oPt.Y)
                        oPts(2) = New Point(oPt.X + 4, oPt.Y + 5)
                        g.FillPolygon(oBrush, oPts)

                    Case GlyphType.LeftArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X - 2, oPt.Y)
                        oPts(1) = New Point(oPt.X + 2, oPt.Y - 4)
                        oPts(2) = New Point(oPt.X + 2, oPt.Y + 4)
                        g.FillPolygon(oBrush, oPts)

                    ' A bar 3 pixels above oPt over the same small down triangle as
                    ' SmallDownArrow. The bar spans X-1 to X+5, one pixel wider on each side than
                    ' the QatOptions bar.
                    Case GlyphType.Expand
                        ' The pen takes its colour from the brush with the default width of 1. It
                        ' is disposed as soon as its single line is drawn.
                        oPen = New Pen(oBrush)
                        g.DrawLine(oPen, New Point(oPt.X - 1, oPt.Y - 3), New Point(oPt.X + 5, oPt.Y - 3))
                        oPen.Dispose()
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X, oPt.Y)
                        oPts(1) = New Point(oPt.X + 5, oPt.Y)
                        oPts(2) = New Point(oPt.X + 2, oPt.Y + 3)
                        g.FillPolygon(oBrush, oPts)

                    ' Same triangle as Expand, but the bar covers only X to X+4.
                    Case GlyphType.QatOptions
                        oPen = New Pen(oBrush)
                        g.DrawLine(oPen, New Point(oPt.X, oPt.Y - 3), New Point(oPt.X + 4, oPt.Y - 3))
                        oPen.Dispose()
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X, oPt.Y)
                        oPts(1) = New Point(oPt.X + 5, oPt.Y)
                        oPts(2) = New Point(oPt.X + 2, oPt.Y + 3)
                        g.FillPolygon(oBrush, oPts)

                    ' Mirror of LeftArrow: the tip is 2 pixels right of oPt and the base is 2
                    ' pixels left of it.
                    Case GlyphType.RightArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X + 2, oPt.Y)
                        oPts(1) = New Point(oPt.X - 2, oPt.Y - 4)
                        oPts(2) = New Point(oPt.X - 2, oPt.Y + 4)
                        g.FillPolygon(oBrush, oPts)

                    Case GlyphType.SmallDownArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X, oPt.Y)
                        oPts(1) = New Point(oPt.X + 5, oPt.Y)
                        oPts(2) = New Point(oPt.X + 2, oPt.Y + 3)
                        g.FillPolygon(oBrush, oPts)

                    ' A 10-pixel-wide base 6 pixels below oPt, with the apex at X+4, so the
                    ' triangle reaches one pixel left of the anchor.
                    Case GlyphType.UpArrow
                        ReDim oPts(0 To 2)
                        oPts(0) = New Point(oPt.X + 4, oPt.Y)
                        oPts(1) = New Point(oPt.X + 9, oPt.Y + 6)
                        oPts(2) = New Point(oPt.X - 1, oPt.Y + 6)
                        g.FillPolygon(oBrush, oPts)

                End Select

        End Sub

    End Class

End Namespace
