' Chooses between normal list box drawing and owner drawing.
Namespace Widgets
    Public Enum ListBoxDrawMode
        Normal
        OwnerDraw
    End Enum
End Namespace
