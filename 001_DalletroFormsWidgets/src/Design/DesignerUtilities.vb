Imports System.ComponentModel

Namespace Design
    Friend NotInheritable Class DesignerUtilities
        ''' <summary>
        ''' Tells the designer host that one property of the component changed, so the change is
        ''' serialized and can be undone.
        ''' </summary>
        Public Shared Sub ChangeComponentProperty(ByVal oDesigner As WidgetBaseDesigner, ByVal oComponent As Object, ByVal sPropertyName As String)
            Dim oProperty As PropertyDescriptor = TypeDescriptor.GetProperties(oComponent)(sPropertyName)
            Dim oValue As Object = oProperty.GetValue(oComponent)
            oDesigner.NotifyPropertyChanging(oComponent, oProperty)
            oDesigner.NotifyPropertyChanged(oComponent, oProperty, oValue, oValue)
        End Sub
    End Class
End Namespace
