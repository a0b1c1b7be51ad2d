' Stacks child widgets with no padding inside a ribbon group. In the designer it is tinted and
' drawn wider so that it stays visible and selectable.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Design
Namespace Widgets.Ribbon

    <System.ComponentModel.Designer(GetType(RibbonStackLayoutDesigner)), Widget(True), _
     System.Drawing.ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "ribbonstacklayout.png")> Public Class RibbonStackLayout
        Inherits StackLayoutContainer

        Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultPadding() As Padding
            Get
                Return New Padding(0)
            End Get
        End Property

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            If DesignMode Then
                ' The translucent tint is drawn before the base background, and only in the
                ' designer.
                Using brush As New SolidBrush(Color.FromArgb(50, Color.Green))
                    e.Graphics.FillRectangle(brush, MyBase.oBounds)
                End Using
            End If
            MyBase.OnDrawBackground(e)
        End Sub

        ''' <summary>
        ''' Adds 1 px to the height in every case and 10 px to the width in the designer: a base
        ''' size of 40x60 becomes 50x61 there and 40x61 at run time.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Dim ds = MyBase.GetPreferedSize(g)
            If MyBase.DesignMode Then
                ds.Width += 10
            End If
            ds.Height += 1
            Return ds
        End Function
    End Class
End Namespace
