' Bundles hot and pressed integer values with an AnimationEvent for fading.
Imports Dalletro.Forms.Widgets.Animation
Namespace Rendering
    Public Structure FadeAnimInfo
        Dim Hot As Integer
        Dim Pressed As Integer
        Dim Effect As AnimationEvent
    End Structure
End Namespace
