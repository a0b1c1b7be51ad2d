' Toolbar designer for status bar button groups, proposing StatusBarButton as the only child type.
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class StatusBarButtonGroupDesigner : Inherits MovableToolBarDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(StatusBarButton)}
        End Get
    End Property
End Class
