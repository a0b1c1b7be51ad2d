' A button whose face is a single glyph, chosen by ButtonType and drawn about the centre of the
' margin-free bounds. The brush comes from the renderer and depends on whether the button is
' enabled through its parents. Undefined, which the parameterless constructor sets, matches no
' case, so no glyph is drawn for it.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Common
Namespace Widgets

Public Class GlyphButton
    Inherits Button

    Protected oButtonType As GlyphButtonType

    Public Sub New(ByVal _Type As GlyphButtonType)
        MyBase.New()
        Me.oButtonType = _Type
    End Sub

    Public Sub New()
        MyBase.New()
        oButtonType = GlyphButtonType.Undefined
    End Sub

    Public Property ButtonType() As GlyphButtonType
        Get
            Return oButtonType
        End Get
        Set(ByVal Value As GlyphButtonType)
            ' Repaints only when the type actually changes.
            If Me.oButtonType <> Value Then
                Me.oButtonType = Value
                Invalidate()
            End If
        End Set
    End Property


    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        ' The centre is computed in floating point and rounded by CInt, which rounds halves to
        ' even: Left 0 and Width 17 give 8.5, hence X = 8.
        Dim X As Integer = CInt(Me.oBoundsWithoutMargins.Left + CDbl(Me.oBoundsWithoutMargins.Width) / 2)
        Dim Y As Integer = CInt(Me.oBoundsWithoutMargins.Top + CDbl(Me.oBoundsWithoutMargins.Height) / 2)
        ' Each glyph type subtracts its own fixed offset from the centre to build the point passed
        ' to DrawGlyph; LeftArrow and RightArrow use the centre unchanged.
        Select Case Me.oButtonType
            Case GlyphButtonType.DownArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 4, Y - 2), DrawingHelpers.GlyphType.DownArrow)
                Exit Select
            Case GlyphButtonType.UpArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 4, Y - 3), DrawingHelpers.GlyphType.UpArrow)
                Exit Select
            Case GlyphButtonType.Expand
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 3, Y), DrawingHelpers.GlyphType.Expand)
                Exit Select
            Case GlyphButtonType.QatOptions
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 3, Y), DrawingHelpers.GlyphType.QatOptions)
                Exit Select
            Case GlyphButtonType.SmallDownArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 3, Y - 1), DrawingHelpers.GlyphType.SmallDownArrow)
                Exit Select
            Case GlyphButtonType.SmallUpArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X - 4, Y - 1), DrawingHelpers.GlyphType.SmallUpArrow)
                Exit Select
            Case GlyphButtonType.LeftArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X, Y), DrawingHelpers.GlyphType.LeftArrow)
                Exit Select
            Case GlyphButtonType.RightArrow
                Common.DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(X, Y), DrawingHelpers.GlyphType.RightArrow)
                Exit Select
        End Select
    End Sub

End Class
End Namespace
