Namespace Animation
''' <summary>
''' The Base class used for any kind of animation.
''' </summary>
''' <remarks>
''' To create a new animation class derive from this one but define only a constructor.
''' </remarks>
Public Class AnimationBase
    ''' <summary>
    ''' The animated object.
    ''' </summary>
    Protected oAnimatedObject As IAnimatedObject

    ''' <summary>
    ''' The animation source.
    ''' </summary>
    Protected oAnimationSource As AnimationEvent

    ''' <summary>
    ''' The total number of frames that need to be rendered
    ''' </summary>
    Protected iTotalFrames As Integer

    ''' <summary>
    ''' The number of frames that are left to render
    ''' </summary>
    Protected iRemainingFrames As Integer

    ''' <summary>
    ''' Constructor, gets the animated object, the source of the animation and the number
    ''' of total frames to render for this animation. Based on the total number of frames
    ''' and the fact that there is a 15 ms interval between two ticks, we can calculate the
    ''' total time of the animation.
    ''' (TotalAnimationTime = TotalFrames * 15)
    ''' </summary>
    ''' <param name="_AnimatedObj">The object that will be animated.</param>
    ''' <param name="_Source">The source of the animation.</param>
    ''' <param name="_TotalFrames">Total number of frames to render.</param>
    ''' <remarks>It also alerts the animated object that now it has a new animation object rendering
    ''' on the surface.</remarks>
    Public Sub New(ByVal _AnimatedObj As IAnimatedObject, ByVal _Source As AnimationEvent, ByVal _TotalFrames As Integer)
        oAnimatedObject = _AnimatedObj
        oAnimationSource = _Source
        iTotalFrames = _TotalFrames
        ' Frames count down from the total. At the 15 ms tick, 33 frames last about 495 ms.
        iRemainingFrames = iTotalFrames
        ' This runs before any derived constructor body, so the animated object already points at
        ' this animation while derived fields still hold their initial values.
        oAnimatedObject.CurrentAnimation = Me
    End Sub

    ''' <summary>
    ''' A read only property that will return the animated object.
    ''' </summary>
    ''' <value>Animated object</value>
    Public ReadOnly Property AnimatedObject() As IAnimatedObject
        Get
            Return oAnimatedObject
        End Get
    End Property

#Region "Actions"
    ''' <summary>
    ''' This is used by the animation manager. It does decrement the remaining frames
    ''' number and invalidates the object so it gets repainted.
    ''' </summary>
    Public Overridable Sub OnTick()
        ' Each tick uses one frame. The invalidate lets the object repaint with the new state.
        iRemainingFrames -= 1
        oAnimatedObject.Invalidate()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' This properties defines if this animation is still going or not.
    ''' </summary>
    ''' <value>Boolean</value>
    Public ReadOnly Property HasFinished() As Boolean
        Get
            ' A total of zero or less counts as finished at once. The manager still ticks such an
            ' animation once before it checks this.
            Return (iRemainingFrames < 1)
        End Get
    End Property
#End Region

End Class
End Namespace
