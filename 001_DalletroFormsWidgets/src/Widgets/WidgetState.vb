Namespace Widgets
    ''' <summary>
    ''' Specifies a Widget state.
    ''' </summary>
    Public Enum WidgetState
        ''' <summary>
        ''' State undefined.
        ''' </summary>
        Undefined = 1
        ''' <summary>
        ''' Normal state.
        ''' </summary>
        Normal = 2
        ''' <summary>
        ''' Hot state.
        ''' </summary>
        Hot = 4
        ''' <summary>
        ''' Pressed state.
        ''' </summary>
        Pressed = 8
    End Enum
End Namespace
