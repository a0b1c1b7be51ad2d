' Designer for a container widget that can be resized only horizontally and holds no children. It
' limits selection handles to the left and right edges, refuses to parent any widget, and proposes
' no child types.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Friend NotInheritable Class FixedSizeDesigner
    Inherits ContainerWidgetDesigner

    Public Overrides Sub Initialize(ByVal widgetComponent As IComponent)
        MyBase.Initialize(widgetComponent)

        Me.oSelectionRules = SelectionRules.LeftSizeable Or SelectionRules.RightSizeable
    End Sub

    Public Overrides Function CanParentWidget(ByVal widgetComponent As ComponentModel.Component) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {}
        End Get
    End Property
End Class
