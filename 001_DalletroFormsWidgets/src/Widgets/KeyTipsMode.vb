' Key tip modes: None, Ribbon, Tab, TabFiltered and Keyboard.
Namespace Widgets
    Public Enum KeyTipsMode
        None
        Ribbon
        Tab
        TabFiltered
        Keyboard
    End Enum
End Namespace
