' Four scroll directions for a scroll widget: up, down, left, right.
Namespace Widgets
    Public Enum ScrollWidgetDirection
        Up
        Down
        Left
        Right
    End Enum
End Namespace
