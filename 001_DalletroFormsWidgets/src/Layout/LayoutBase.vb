' Defines one Layout call that arranges a container within a rectangle.
Imports Dalletro.Forms.Widgets.Widgets
Namespace Layout
    Public Interface LayoutBase
        Sub Layout(ByVal oContainer As ContainerBase, ByVal oRect As Rectangle)
    End Interface
End Namespace
