' Ribbon scroll bar modes: Collapsed or Regular.
Namespace Widgets.Ribbon
    Public Enum RibbonScrollBarMode
        Collapsed
        Regular
    End Enum
End Namespace
