''' <summary>
''' Places the popup at (5, 5) on the designer's root form, converted to screen coordinates,
''' whatever the related widget is, and returns (0, 0) when there is no host or the root component
''' is not a Form.
''' </summary>
Friend NotInheritable Class RootFormPopupDesigner
    Inherits PopupDesigner

    Protected Overrides Function GetPopupLocation() As Point
        If Me.oDesignerHost IsNot Nothing Then
            Dim rootForm As Form = TryCast(Me.oDesignerHost.RootComponent, Form)
            If rootForm IsNot Nothing Then
                Dim defaultPoint As New Point(5, 5)
                Return rootForm.PointToScreen(defaultPoint)
            End If
        End If

        Return New Point(0, 0)
    End Function
End Class
