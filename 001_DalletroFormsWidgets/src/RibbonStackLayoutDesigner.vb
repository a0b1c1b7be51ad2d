' Designer for ribbon stack layouts. It lists the proposed child types and paints a green outline.
' Over the outline's rightmost 10 pixels it draws a translucent green strip holding an arrow that
' shows the layout direction, then draws the base adornments on top.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class RibbonStackLayoutDesigner : Inherits StackLayoutDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(RadioButton), GetType(RibbonComboBox), GetType(RibbonStackLayout), GetType(RibbonButton), GetType(Checkbox), GetType(ButtonGroup)}
        End Get
    End Property


    Public Overrides Sub PaintAdornments(ByVal g As System.Drawing.Graphics)

        Dim rect = MyBase.oWidget.Bounds

        ' DrawRectangle covers Width+1 by Height+1 pixels, so shrinking by one keeps the outline
        ' inside the bounds, for example 100x40 becomes 99x39.
        rect.Width = rect.Width - 1
        rect.Height = rect.Height - 1
        g.DrawRectangle(Pens.Green, rect)

        ' Continuing the example with X=0 and Width=99, Right is 99, so the strip runs from X=89
        ' with width 10.
        rect.X = rect.Right - 10
        rect.Width = 10

        ' Alpha 90 out of 255 keeps the children under the strip visible.
        Using brush As New SolidBrush(Color.FromArgb(90, Color.Green))

            g.FillRectangle(brush, rect)

        End Using

        Using pen As New Pen(Color.Green)
            pen.EndCap = LineCap.ArrowAnchor

            Select Case DirectCast(MyBase.oWidget, RibbonStackLayout).LayoutType
                Case StackLayoutType.HorizontalLtoR
                    ' The horizontal arrow points right from Right-9 to Right-1 at mid height;
                    ' with Top 0 and Height 39, CInt(19.5) rounds to even and gives y=20.
                    g.DrawLine(pen, rect.Right - 9, CInt(rect.Top + rect.Height / 2), rect.Right - 1, CInt(rect.Top + rect.Height / 2))

                ' The vertical arrow points down the strip's middle; any other layout type gets no
                ' arrow.
                Case StackLayoutType.Vertical
                    g.DrawLine(pen, rect.Right - 5, rect.Top + 2, rect.Right - 5, rect.Bottom - 3)

            End Select


        End Using

        MyBase.PaintAdornments(g)
    End Sub

End Class
