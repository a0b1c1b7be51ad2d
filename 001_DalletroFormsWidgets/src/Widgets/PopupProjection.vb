' Popup projection sides: left, right, top, bottom, or None.
Namespace Widgets
    Public Enum PopupProjection
        Left
        Right
        Top
        Bottom
        None
    End Enum
End Namespace
