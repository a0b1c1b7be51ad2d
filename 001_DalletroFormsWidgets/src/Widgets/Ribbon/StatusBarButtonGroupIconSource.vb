Namespace Widgets.Ribbon
    ''' <summary>
    ''' Marker type: the ribbon widgets' ToolboxBitmap attributes name it to reach this assembly.
    ''' </summary>
    Friend NotInheritable Class StatusBarButtonGroupIconSource
    End Class
End Namespace
