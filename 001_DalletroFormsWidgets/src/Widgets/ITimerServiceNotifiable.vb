Namespace Widgets
    ''' <summary>
    ''' Defines methods any Widget class should implement to use Forms.Widgets.Widgets.WindowsTimerService and Forms.Widgets.Widgets.TimerManager.
    ''' </summary>
    Public Interface ITimerServiceNotifiable
        ''' <summary>
        ''' Notifies Widget's animation timer's tick.
        ''' </summary>
        ''' <param name="oTimer">The caller System.Windows.Forms.Timer object.</param>
        Sub Notify(ByVal oTimer As Timer)
    End Interface
End Namespace
