' Container widget designer for widgets fixed in place. The selection rules are None, so no sizing
' or moving is offered, and dragging and moving are both turned off.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing

Friend NotInheritable Class StaticWidgetDesigner : Inherits ContainerWidgetDesigner

    Public Overrides Sub Initialize(component As IComponent)
        MyBase.Initialize(component)
        MyBase.oSelectionRules = Windows.Forms.Design.SelectionRules.None
    End Sub
    Protected Overrides Sub InitiateDrag(p As System.Drawing.Point)
        'not draggable
    End Sub

    Protected Overrides Function CanMove() As Boolean
        Return False
    End Function
End Class
