' Lists the two styles a tab button can take.
Namespace Widgets
    Public Enum TabButtonStyle
        VisualStudioStyle
        Square
    End Enum
End Namespace
