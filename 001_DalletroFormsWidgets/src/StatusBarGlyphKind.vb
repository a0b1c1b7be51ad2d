''' <summary>
''' Side of a status bar scroll arrow glyph. ShowNext is the left arrow, which shows one more widget
''' in the extension; ShowPrev is the right arrow, which shows one less.
''' </summary>
Friend Enum StatusBarGlyphKind
    Left
    Right
    ShowNext = Left
    ShowPrev = Right
End Enum
