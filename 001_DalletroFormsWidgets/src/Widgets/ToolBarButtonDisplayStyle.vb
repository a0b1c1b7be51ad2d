' Whether a toolbar button shows its image, text, or both.
Namespace Widgets
    Public Enum ToolBarButtonDisplayStyle
        Image
        Text
        ImageAndText
    End Enum
End Namespace
