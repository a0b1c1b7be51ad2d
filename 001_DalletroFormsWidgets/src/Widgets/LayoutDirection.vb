' Two layout directions a widget arrangement can use: horizontal or vertical.
Namespace Widgets
    Public Enum LayoutDirection
        Horizontal
        Vertical
    End Enum
End Namespace
