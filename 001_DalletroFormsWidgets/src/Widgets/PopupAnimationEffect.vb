' Popup animation effects: a top-to-bottom reveal or a fade in.
Namespace Widgets
    Public Enum PopupAnimationEffect
        TopToBottom
        FadeIn
    End Enum
End Namespace
