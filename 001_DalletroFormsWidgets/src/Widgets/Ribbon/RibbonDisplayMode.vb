' Ribbon display modes: None, Hidden, Minimized, Regular and Popup.
Namespace Widgets.Ribbon
    Public Enum RibbonDisplayMode
        None
        Hidden
        Minimized
        Regular
        Popup
    End Enum
End Namespace
