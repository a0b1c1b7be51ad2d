' Image-only toolbar button for status bars with a fixed 14 by 14 preferred size.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common

Namespace Widgets.Ribbon

    Public Class StatusBarButton
        Inherits ToolBarButton

#Region "Overrides"

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Return New Size(14, 14)
        End Function

        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            CalculateBounds()

            ' The image area is the bounds without padding and the non-split area is the bounds
            ' without margins; no text is laid out.
            oImageBounds = oBoundsWithoutPadding
            oNonSplitBounds = oBoundsWithoutMargins
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            If Not Image Is Nothing Then
                ' The image is drawn at its natural size from the image area's top-left corner;
                ' nothing is drawn without an image.
                DrawingHelpers.DrawImage(e.Graphics, Image, New Rectangle(oImageBounds.Left, oImageBounds.Top, oImage.Width, oImage.Height), oImageAlign, CBool(IsInheritedEnabled))
            End If
        End Sub

#End Region


    End Class

End Namespace
