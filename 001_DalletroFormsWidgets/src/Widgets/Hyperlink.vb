' Draws a label as a clickable link. It shows a hand cursor on hover and decides on every paint
' whether the text is underlined, based on the chosen effect and the hot state. It raises a click
' on the left mouse press. State changes repaint it, so the underline follows the pointer.
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Common.DrawingHelpers

Namespace Widgets
  <Widget(True)>
  <ToolboxBitmap(GetType(ToolboxImages), "hyperlink-icon.png")>
  Public Class Hyperlink
    Inherits Label

    ''' <summary>
    ''' Holds the underline rule that OnDrawForeground reads. The setter repaints only when the
    ''' value actually changes.
    ''' </summary>
    Private mEffect As HyperlinkEffect
    Public Property Effect As HyperlinkEffect
      Get
        Return mEffect
      End Get
      Set(ByVal value As HyperlinkEffect)
        If mEffect <> value Then
          mEffect = value
          Invalidate()
        End If
      End Set
    End Property

    Protected Friend Overrides Sub OnMouseEnter()
      MyBase.OnMouseEnter()

      oSurface.Cursor = Cursors.Hand
    End Sub

    Protected Friend Overrides Sub OnMouseLeave()
      MyBase.OnMouseLeave()

      oSurface.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hot-state changes alter the underline, so an enabled link repaints. A disabled link is drawn
    ''' gray and is not repainted here.
    ''' </summary>
    Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
      If IsInheritedEnabled Then
        Invalidate()
      End If
    End Sub

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
      ' An unset or transparent ForeColor falls back to the renderer's hyperlink color.
      Dim col As Color = IIf(oForeColor = Color.Transparent OrElse oForeColor = Color.Empty, e.Renderer.HyperlinkForeColor, oForeColor)
      Dim underline As Boolean
      Dim fnt As Font

      If Image IsNot Nothing Then
        Common.DrawingHelpers.DrawImage(e.Graphics, Image, oImageBounds, oImageAlign, bEnabled)
      End If

      ' Example: with NormalOnHot the text is underlined while the pointer is away and plain while
      ' it hovers. UnderlineOnHot does the reverse, and AlwaysUnderline ignores the hot state.
      If (mEffect = HyperlinkEffect.AlwaysUnderline) Or
         (bHot And mEffect = HyperlinkEffect.UnderlineOnHot) Or
         (Not bHot And mEffect = HyperlinkEffect.NormalOnHot) Then
        underline = True
      End If

      ' A temporary font with the underline bit toggled is built only when the control font
      ' differs from the wanted style, and it is disposed right after drawing.
      If Font.Underline <> underline Then

        If underline Then
          fnt = New Font(Font, Font.Style Or FontStyle.Underline)
        Else
          fnt = New Font(Font, Font.Style And Not FontStyle.Underline)
        End If

        If Font IsNot Nothing Then
          If IsInheritedEnabled Then
            TextRenderer.DrawText(e.Graphics, Text, fnt, oTextBounds, col, ContentAlignment2TextFormatFlag(oTextAlign) Or _
                                  TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
          Else
            TextRenderer.DrawText(e.Graphics, Text, fnt, oTextBounds, Color.Gray, ContentAlignment2TextFormatFlag(oTextAlign) Or _
                                  TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
          End If
        End If
        fnt.Dispose()

      Else
        If Font IsNot Nothing Then
          If IsInheritedEnabled Then
            TextRenderer.DrawText(e.Graphics, Text, Font, oTextBounds, col, ContentAlignment2TextFormatFlag(oTextAlign) Or _
                                  TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
          Else
            TextRenderer.DrawText(e.Graphics, Text, Font, oTextBounds, Color.Gray, ContentAlignment2TextFormatFlag(oTextAlign) Or _
                                  TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
          End If
        End If
      End If

      ' The border is drawn last so that it sits above the image and the text.
      If bShowBorder Then
        e.Renderer.DrawDefaultBorder(e.Graphics, Me)
      End If
    End Sub

    Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
      MyBase.OnMouseDown(e)

      ' The click fires on the left-button press rather than on release.
      If e.Button = MouseButtons.Left Then
        PerformClick()
      End If
    End Sub
  End Class
End Namespace
