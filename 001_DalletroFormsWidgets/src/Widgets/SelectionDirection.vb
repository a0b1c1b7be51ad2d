' Text selection direction values: None, Right or Left.
Namespace Widgets
    Public Enum SelectionDirection
        None
        Right
        Left
    End Enum
End Namespace
