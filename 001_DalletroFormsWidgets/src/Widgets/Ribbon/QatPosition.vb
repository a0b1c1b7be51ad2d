' Places the quick access toolbar in the title bar or below.
Namespace Widgets.Ribbon
    Public Enum QatPosition
        TitleBar
        Below
    End Enum
End Namespace
