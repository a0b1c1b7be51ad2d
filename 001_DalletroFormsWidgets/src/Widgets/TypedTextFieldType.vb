' Typed text field kinds: None, Numeric or Date.
Namespace Widgets
    Public Enum TypedTextFieldType
        None
        Numeric
        [Date]
    End Enum
End Namespace
