' Tab bar sizing modes, from Regular and ReducePadding through to Scroll.
Namespace Widgets.Ribbon
    Public Enum RibbonTabBarSizingMode
        Regular
        ReducePadding
        AddSeparator
        ReduceLargestItem
        ReduceAllWidth
        Scroll
    End Enum
End Namespace
