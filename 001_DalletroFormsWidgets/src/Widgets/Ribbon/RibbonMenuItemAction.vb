' Ribbon menu item actions: MinimizeRibbon or ShowBelow.
Namespace Widgets.Ribbon
    Public Enum RibbonMenuItemAction
        MinimizeRibbon
        ShowBelow
    End Enum
End Namespace
