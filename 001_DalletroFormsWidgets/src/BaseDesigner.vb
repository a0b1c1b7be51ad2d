' Provides design-time support for widgets: a designer for leaf widgets that accept no children
' and resize only horizontally, and a body glyph covering a widget's surface bounds with a move
' cursor.
Imports System.ComponentModel
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Design

Friend NotInheritable Class WidthSizeableLeafWidgetDesigner
    Inherits ContainerWidgetDesigner

    Public Overrides Function CanParentWidget(ByVal component As Component) As Boolean
        Return False
    End Function

    Public Overrides Sub Initialize(ByVal component As IComponent)
        MyBase.Initialize(component)
        ' Assigned after the base call so it replaces any value the base initialization set.
        oSelectionRules = System.Windows.Forms.Design.SelectionRules.LeftSizeable Or System.Windows.Forms.Design.SelectionRules.RightSizeable
    End Sub

    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {}
        End Get
    End Property

End Class

Friend NotInheritable Class WidgetBodyGlyph
    Inherits ControlBodyGlyph

    Public Sub New(ByVal w As WidgetBase, ByVal widgetsDesigner As WidgetBaseDesigner, ByVal designerBehavior As System.Windows.Forms.Design.Behavior.Behavior)
        ' The hit area comes from the widget's bounds on the design surface.
        MyBase.New(w.BoundsInSurface, Cursors.SizeAll, w, designerBehavior)
    End Sub

End Class
