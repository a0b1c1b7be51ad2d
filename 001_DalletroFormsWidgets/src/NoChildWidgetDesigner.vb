' Container widget designer that proposes no child types at all, so no widget type is offered as a
' child.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design

Friend NotInheritable Class NoChildWidgetDesigner : Inherits ContainerWidgetDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return New Type() {}
        End Get
    End Property
End Class
