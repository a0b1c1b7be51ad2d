' Draws a menu heading through the renderer's DrawMenuHeading during the background pass. The
' foreground pass draws nothing, and the heading never takes focus.
Imports Dalletro.Forms.Common

Namespace Widgets

''' <summary>
''' The MenuHeading Widget
''' </summary>
<Widget(True)> _
Public Class MenuHeading
    Inherits WidgetBase


    Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
        Dim oTextBounds As Size

        ' The text is measured in a temporary bold copy of the font, which Using disposes.
        ' Example: 60-wide text with a 16x16 image gives 84x19, while text alone gives 65x17.
        Using oBold As Font = New Font(Font, FontStyle.Bold)
            oTextBounds = TextRenderer.MeasureText(sText, oBold)
            If (oImage IsNot Nothing) Then
                Return (New Size(oTextBounds.Width + 8 + oImage.Width, Math.Max(17, oImage.Height + 3)))
            Else
                Return (New Size(oTextBounds.Width + 5, 17))
            End If
        End Using
    End Function

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawMenuHeading(e.Graphics, Me)
    End Sub

    Public Overrides ReadOnly Property CanFocus() As Boolean
        Get
            Return (False)
        End Get
    End Property

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
    End Sub

End Class

End Namespace
