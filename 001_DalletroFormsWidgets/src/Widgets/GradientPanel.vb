' A Panel whose background is left to the renderer's gradient-panel routine; in design mode an
' 8-by-8 grid is drawn over it.
Option Strict On
Option Explicit On 

Namespace Widgets

Public Class GradientPanel
    Inherits Panel

    Public Sub New()
    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawGradientPanelBackGround(e.Graphics, Me)
        If DesignMode Then
            ControlPaint.DrawGrid(e.Graphics, oBounds, New Drawing.Size(8, 8), SystemColors.Control)
        End If
    End Sub
End Class
End Namespace
