Namespace Widgets
    ''' <summary>
    ''' Defines resize behavior for popup window.
    ''' </summary>
    Public Enum PopupResizeType
        ''' <summary>
        ''' No resizing allowed.
        ''' </summary>
        None
        ''' <summary>
        ''' Allow vertical resize only.
        ''' </summary>
        Vertical
        ''' <summary>
        ''' Allow vertical and horizontal resize.
        ''' </summary>
        Both
    End Enum
End Namespace
