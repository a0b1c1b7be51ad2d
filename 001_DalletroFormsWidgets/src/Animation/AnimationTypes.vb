Namespace Animation

#Region "FadeAnimation Class"
    ''' <summary>
    ''' The Renderer for the fade animation. It derives from the AnimationBase class,
    ''' the perfect place to define your animation types.
    ''' </summary>
    Public Class FadeAnimation
        Inherits AnimationBase

        ''' <summary>
        ''' The transparency of the over image. During the transparency-hot interaction
        ''' this will alter with time.
        ''' </summary>
        Protected iHotTransparency As Integer = 255

        ''' <summary>
        ''' The transparency of the pressed image. During the transparency-pressed interaction
        ''' this will alter with time.
        ''' </summary>
        Protected iPressedTransparency As Integer = 255

        ''' <summary>
        ''' The source of the animation.
        ''' </summary>
        Protected oSource As AnimationEvent

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="_AnimatedObj">The object that the animation will be targeted to.</param>
        ''' <param name="_Source">The source of the animation</param>
        ''' <remarks>After instanciating it will call the OnTick() method to trigger the drawing
        ''' proccess.</remarks>
        Public Sub New(ByVal _AnimatedObj As IAnimatedObject, ByVal _Source As AnimationEvent, ByVal _TotalFrames As Integer)
            MyBase.New(_AnimatedObj, _Source, _TotalFrames)
            oSource = _Source
            ' One frame is used at construction, so the first state drawn is already one step in.
            ' The manager's first tick takes the second frame.
            OnTick()
        End Sub

#Region "Properties"
        ''' <summary>
        ''' The read only property of the animation source.
        ''' </summary>
        ''' <value>AnimationEvent</value>
        Public ReadOnly Property AnimationSource() As AnimationEvent
            Get
                Return oSource
            End Get
        End Property

        ''' <summary>
        ''' The read only property of the over image transparency.
        ''' </summary>
        ''' <value>Integer, a byte.</value>
        Public ReadOnly Property HotTransparency() As Integer
            Get
                Return iHotTransparency
            End Get
        End Property

        ''' <summary>
        ''' A read only property of the pressed image transparency.
        ''' </summary>
        ''' <value>Integer, a byte.</value>
        Public ReadOnly Property PressedTransparency() As Integer
            Get
                Return iPressedTransparency
            End Get
        End Property
#End Region

#Region "Actions"
        ''' <summary>
        ''' Fires the transparency for the final rendering.
        ''' </summary>
        Public Overrides Sub OnTick()
            iRemainingFrames -= 1
            ' Only the value matching the source changes. The other keeps its starting 255.
            Select Case oAnimationSource
                Case AnimationEvent.ToHot
                    ' With 10 total frames, the first tick leaves 9, so 255 - 229.5 = 25.5, which
                    ' CInt rounds to even, giving 26. The value reaches 255 when no frames remain.
                    iHotTransparency = CInt(255 - (iRemainingFrames * 255) / iTotalFrames)
                Case AnimationEvent.FromHot
                    ' The mirror case: 9 of 10 remaining gives 229.5, rounded to 230, and 0 on the
                    ' last frame.
                    iHotTransparency = CInt((iRemainingFrames * 255) / iTotalFrames)
                Case AnimationEvent.ToPressed
                    iPressedTransparency = CInt(255 - (iRemainingFrames * 255) / iTotalFrames)
                Case AnimationEvent.FromPressed
                    iPressedTransparency = CInt((iRemainingFrames * 255) / iTotalFrames)
            End Select
            oAnimatedObject.Invalidate()
        End Sub
#End Region

    End Class
#End Region

#Region "ScrollAnimation Class"
    Public Class ScrollAnimation
        Inherits AnimationBase

        Private iFrom As Integer
        Private iTo As Integer
        Private iCurrentOffset As Integer
        Private iStep As Integer
        Private oSFW As Widgets.IScrollableContainer

        Public Sub New(ByVal _ScrollableContainer As Widgets.IScrollableContainer, ByVal _AnimatedObj As Animation.IAnimatedObject, ByVal _Source As Animation.AnimationEvent, ByVal _TotalFrames As Integer, ByVal _From As Integer, ByVal _To As Integer)
            MyBase.New(_AnimatedObj, _Source, _TotalFrames)
            iFrom = _From
            iTo = _To
            ' _TotalFrames must be positive. With zero, the division gives infinity, or NaN when
            ' From equals To, and CInt throws. The step is rounded, so the last frame scrolls the
            ' remainder instead: 0 to 100 over 3 frames gives a step of 33, then 33, 66, and a
            ' final move of 34.
            iStep = CInt((iTo - iFrom) / _TotalFrames)
            iCurrentOffset = iFrom
            oSFW = _ScrollableContainer
            OnTick()
        End Sub

        ''' <summary>
        ''' Direction comes from the sign of the step, so Left/Right and Up/Down share one branch
        ''' each.
        ''' </summary>
        Public Overrides Sub OnTick()
            iRemainingFrames -= 1
            ' On the last frame the rest of the distance is scrolled instead of a step, so the
            ' container ends exactly at the target.
            If (iRemainingFrames < 1) Then
                Select Case oAnimationSource
                    Case AnimationEvent.ScrollLeft, AnimationEvent.ScrollRight
                        oSFW.ScrollH(iTo - iCurrentOffset)
                    Case AnimationEvent.ScrollDown, AnimationEvent.ScrollUp
                        oSFW.ScrollV(iTo - iCurrentOffset)
                End Select
                iCurrentOffset = iTo
            Else
                Select Case oAnimationSource
                    Case AnimationEvent.ScrollLeft, AnimationEvent.ScrollRight
                        iCurrentOffset += iStep
                        oSFW.ScrollH(iStep)
                    Case AnimationEvent.ScrollDown, AnimationEvent.ScrollUp
                        iCurrentOffset += iStep
                        oSFW.ScrollV(iStep)
                End Select
            End If
        End Sub

    End Class
#End Region

#Region "Transformation Animation"
    Public Class TransformAnimation

    End Class
#End Region

End Namespace
