Namespace Widgets
    ''' <summary>
    ''' Specifies the stack layout type.
    ''' </summary>
    Public Enum StackLayoutType
        ''' <summary>
        ''' Horizontal stacking runs left to right only; there is no right-to-left member.
        ''' </summary>
        HorizontalLtoR
        Vertical
    End Enum
End Namespace
