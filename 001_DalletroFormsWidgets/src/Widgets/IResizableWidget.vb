' Contract for a resizable widget: Graphics-measured minimum and maximum sizes, its current size,
' and its allowed PopupResizeType.
Namespace Widgets
    Public Interface IResizableWidget
        Function GetMinimumSize(ByVal g As System.Drawing.Graphics) As Size
        Function GetMaximumSize(ByVal g As System.Drawing.Graphics) As Size
        Property CurrentSize() As Size
        ReadOnly Property Resizability() As PopupResizeType
    End Interface
End Namespace
