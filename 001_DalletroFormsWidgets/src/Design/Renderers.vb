' Enumerates four renderer choices: Trendy, VisualStyle, Professionnal and System.
Namespace Design
    Public Enum Renderers
        Trendy
        VisualStyle
        Professionnal
        System
    End Enum
End Namespace
