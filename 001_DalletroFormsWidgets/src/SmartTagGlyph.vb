' Draws a small plus-sign tag at a widget's top-right corner in the designer and attaches
' AddWidgetBehavior, so releasing the mouse on the tag opens the designer's add-widget menu.
' Unlike the status bar arrows, it is painted and hit-tested whether or not the widget is
' selected.
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Design
Imports Dalletro.Forms.Widgets.Widgets

Friend Class SmartTagGlyph
    Inherits Glyph

    '''<Summary> 
    '''   Defines behavior service. 
    ''' </Summary> 
    Protected BehaviorService As BehaviorService
    Protected Widget As WidgetBase
    ''' 
    ''' <Summary> 
    ''' Widget designer. 
    ''' </Summary> 
    Protected Designer As WidgetBaseDesigner

    Public Sub New(ByVal behaviorService As BehaviorService, ByVal widget As WidgetBase, ByVal designer As WidgetBaseDesigner)


        MyBase.New(New AddWidgetBehavior(designer))
        Me.BehaviorService = behaviorService
        Me.Widget = widget
    End Sub
    '''<Summary> 
    '''   Overrides Glyph.Bounds to return a calculated value. 
    ''' </Summary> 
    Public Overrides ReadOnly Property Bounds() As Rectangle
        Get
            Dim rect As Rectangle = Widget.BoundsInSurface
            rect.Offset(Me.BehaviorService.ControlToAdornerWindow(Me.Widget.HostSurface))
            ' The widget bounds are mapped to adorner coordinates first, then replaced by a 9 by 9
            ' box that sits 5 pixels inside the right edge and sticks 4 pixels above the top. For
            ' a widget spanning x 0 to 100 with its top at y 20, the box spans x 86 to 95 and y 16
            ' to 25.
            rect = New Rectangle(rect.Right - 14, rect.Top - 4, 9, 9)

            Return rect

        End Get
    End Property

    Public Overrides Function GetHitTest(ByVal cursor As Point) As Cursor

        If Me.Bounds.Contains(cursor) Then Return Cursors.Hand
        Return Nothing
    End Function

    Public Overrides Sub Paint(ByVal args As PaintEventArgs)


        Dim p As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(Bounds)
        args.Graphics.FillPolygon(Brushes.White, p)
        args.Graphics.DrawPolygon(Pens.DarkBlue, p)
        ' Within the 9-pixel box, the vertical stroke runs at Left+4 from Top+2 to Top+6 and the
        ' horizontal stroke runs at Top+4 from Left+2 to Left+6, so they cross at the centre.
        args.Graphics.DrawLine(Pens.Blue, Bounds.Left + 4, Bounds.Top + 2, Bounds.Left + 4, Bounds.Bottom - 3)
        args.Graphics.DrawLine(Pens.Blue, Bounds.Left + 2, Bounds.Top + 4, Bounds.Right - 3, Bounds.Top + 4)

    End Sub

End Class
