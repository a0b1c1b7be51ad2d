' Container widget designer that lets a widget be resized only from its left and right edges,
' accepts no parent widget and proposes no child types.
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Friend NotInheritable Class SizeableWidgetDesigner : Inherits ContainerWidgetDesigner

    Public Overrides Sub Initialize(component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        ' This is assigned after base Initialize, so these rules replace whatever the base set.
        MyBase.oSelectionRules = SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
    End Sub

    Public Overrides Function CanParentWidget(ByVal parent As ComponentModel.Component) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {}
        End Get
    End Property
End Class
