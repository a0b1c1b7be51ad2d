' Designer for the stack layout that holds ribbon groups. It proposes RibbonGroup as its only
' child type, accepts only a RibbonGroup as its parent, and cannot be dragged or moved.
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class RibbonGroupContainerDesigner : Inherits StackLayoutDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(RibbonGroup)}
        End Get
    End Property

    ''' <summary>
    ''' Only a RibbonGroup parent gives True; any other component, or Nothing, gives False.
    ''' </summary>
    Public Overrides Function CanParentWidget(ByVal parent As ComponentModel.Component) As Boolean
        If TypeOf parent Is RibbonGroup Then Return True
        Return False
    End Function

    Protected Overrides Sub InitiateDrag(ByVal p As System.Drawing.Point)
        'not movable
    End Sub

    Protected Overrides Function CanMove() As Boolean
        Return False
    End Function

End Class
