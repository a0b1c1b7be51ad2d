' Scroll bar thumb orientation values: Vertical or Horozontal.
Namespace Widgets
    Public Enum ScrollBarThumbType
        Vertical
        Horozontal
    End Enum
End Namespace
