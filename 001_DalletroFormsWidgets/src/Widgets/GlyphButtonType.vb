' Lists glyph button kinds: arrows, expand, plus, minus, quick access toolbar options and
' overflow, or Undefined.
Namespace Widgets
    Public Enum GlyphButtonType
        Undefined
        UpArrow
        DownArrow
        LeftArrow
        RightArrow
        SmallUpArrow
        SmallDownArrow
        Expand
        Minus
        Plus
        QatOptions
        QatOverflow
    End Enum
End Namespace
