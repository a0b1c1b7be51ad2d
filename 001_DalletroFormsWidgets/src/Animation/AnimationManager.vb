Namespace Animation
''' <summary>
''' Manager for all the animations within the application.
''' </summary>
''' <remarks>This is the place all the animations are tracked. It is called when an animation
''' needs to be done and the animation base object has to be provided. And so this basically
''' asks for the next frame pass, until there are not any more passes left and then it stops.
''' </remarks>
Public Class AnimationManager
#Region "Attributes"
    ''' <summary>
    ''' The timer used for the animation, creating frames.
    ''' </summary>
    Protected oTimer As Timer

    ''' <summary>
    ''' This Array holds all the animations happening at the moment.
    ''' </summary>
    Protected oAnimatedList As ArrayList
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks>This will instanciate a timer object and interval on 15, so we can process animations
    ''' as fast as 66 FPS.
    ''' At 500ms we should have 33 frames.
    ''' </remarks>
    Public Sub New()
        oTimer = New Timer
        ' The animations assume this 15 ms interval when a frame count stands for a duration,
        ' about 66 ticks per second.
        oTimer.Interval = 15
        oAnimatedList = New ArrayList
        AddHandler oTimer.Tick, AddressOf OnAnimationTick
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Adds a new animation process to this thread.
    ''' </summary>
    Public Sub AddAnimation(ByRef _Animation As AnimationBase)
        SyncLock (oAnimatedList.SyncRoot)
            oAnimatedList.Add(_Animation)
        End SyncLock
        ' Only the add that makes the list non-empty starts the timer. While animations remain,
        ' the tick handler restarts it itself.
        If (oAnimatedList.Count = 1) Then
            oTimer.Start()
        End If
    End Sub

    Public Sub RemoveAnimation(ByRef _Animation As AnimationBase)
        ' Removing an animation that is not in the list does nothing.
        If oAnimatedList.Contains(_Animation) Then
            oAnimatedList.Remove(_Animation)
        End If
    End Sub

    ''' <summary>
    ''' This is fired every 15 ms.
    ''' </summary>
    Protected Sub OnAnimationTick(ByVal sender As Object, ByVal e As EventArgs)
        Dim iCount As Integer
        Dim oAnimation As AnimationBase
        Dim oFinishedList As New Generic.List(Of AnimationBase)
        ' The timer stays stopped for the whole pass, so a slow repaint cannot queue another tick.
        ' It restarts only if animations are left.
        oTimer.Stop()

        SyncLock (oAnimatedList.SyncRoot)
            ' Finished animations are collected first and removed after the loop, so the list is
            ' not changed while it is being indexed.
            For iCount = (oAnimatedList.Count - 1) To 0 Step -1
                oAnimation = CType(oAnimatedList.Item(iCount), AnimationBase)
                oAnimation.OnTick()
                If (oAnimation.HasFinished) Then
                    oFinishedList.Add(oAnimation)
                End If
            Next iCount
            For Each oAnimation In oFinishedList
                RemoveAnimation(oAnimation)
            Next
        End SyncLock

        If (oAnimatedList.Count <> 0) Then
            oTimer.Start()
        End If
    End Sub
#End Region

End Class
End Namespace
