' Defines the two combo box button modes, Regular and Ribbon.
Namespace Widgets
    Public Enum ComboBoxButtonMode
        Regular
        Ribbon
    End Enum
End Namespace
