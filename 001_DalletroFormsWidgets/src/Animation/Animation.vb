' Declares the animation event kinds, and the contract of an animated object: it can be
' invalidated and holds its current animation.
Namespace Animation
    Public Enum AnimationEvent
        ToHot
        FromHot
        ToPressed
        FromPressed

        ScrollDown
        ScrollUp
        ScrollLeft
        ScrollRight

        None
    End Enum

    Public Interface IAnimatedObject
        Sub Invalidate()
        Property CurrentAnimation() As AnimationBase
    End Interface
End Namespace
