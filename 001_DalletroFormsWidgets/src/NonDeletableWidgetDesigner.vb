' Designer variant that ignores drag requests through an empty override and reports its component
' as not deletable.
Imports Dalletro.Forms.Widgets.Design

Friend Class NonDeletableWidgetDesigner
    Inherits WidgetBaseDesigner

    Protected Overrides Sub InitiateDrag(ByVal args As System.Drawing.Point)


    End Sub

    Protected Friend Overrides Function IsDeletable() As Boolean
        Return False
    End Function

End Class
