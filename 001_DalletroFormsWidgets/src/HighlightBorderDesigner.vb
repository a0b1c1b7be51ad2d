' Designer that draws a yellow outline just inside the widget over the normal adornments, and
' ignores drag starts.
Imports Dalletro.Forms.Widgets.Design

Friend NotInheritable Class HighlightBorderDesigner
    Inherits WidgetBaseDesigner

    Protected Overrides Sub InitiateDrag(ByVal pt As System.Drawing.Point)

    End Sub

    Public Overrides Sub PaintAdornments(ByVal g As System.Drawing.Graphics)
        Dim border As Rectangle = Me.oWidget.Bounds
        border.Width -= 1
        border.Height -= 1
        ' Shrinking width and height by one and then inflating by -1 pulls the outline inside the
        ' bounds: (0,0,10,10) becomes (1,1,7,7).
        border.Inflate(-1, -1)
        g.DrawRectangle(Pens.Yellow, border)

        MyBase.PaintAdornments(g)
    End Sub
End Class
