' Designer behavior attached to a glyph: releasing the mouse on it asks the widget designer to
' show its add-widget menu, then leaves the event unhandled.
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Design

Friend Class AddWidgetBehavior
    Inherits Behavior

    Private designer As WidgetBaseDesigner

    Public Sub New(ByVal designer As WidgetBaseDesigner)
        Me.designer = designer
    End Sub

    Public Overrides Function OnMouseUp(ByVal g As Glyph, ByVal button As MouseButtons) As Boolean
        If Me.designer IsNot Nothing Then
            Me.designer.ShowAddWidgetMenu()
        End If
        Return False
    End Function
End Class
