Namespace Widgets
    ''' <summary>
    ''' Both methods take a count of milestones rather than pixels, so each container defines its
    ''' own step.
    ''' </summary>
    Public Interface IScrollableContainer
        ''' <summary>
        ''' Scrolls the container's content depending of the vertical milesone.
        ''' </summary>
        ''' <param name="iVal">Number of milestones to scroll.</param>
        Sub ScrollV(ByVal iVal As Integer)
        ''' <summary>
        ''' Scrolls the container's content depending of the horizontal milestone.
        ''' </summary>
        ''' <param name="iVal">Number of milestones to scroll.</param>
        Sub ScrollH(ByVal iVal As Integer)

    End Interface
End Namespace
