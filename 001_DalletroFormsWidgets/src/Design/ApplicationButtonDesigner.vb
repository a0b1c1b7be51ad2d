Namespace Design
''' <summary>
''' The application button stays where it is: drag start is ignored and deletion is refused.
''' </summary>
Public Class ApplicationButtonDesigner
    Inherits WidgetBaseDesigner

    ''' <summary>
    ''' Cannot be moved around.
    ''' </summary>
    ''' <param name="oPt">A point.</param>
    Protected Overrides Sub InitiateDrag(ByVal oPt As System.Drawing.Point)

    End Sub

    ''' <summary>
    ''' Cannot be deleted.
    ''' </summary>
    Protected Friend Overrides Function IsDeletable() As Boolean
        Return False
    End Function
End Class
End Namespace
