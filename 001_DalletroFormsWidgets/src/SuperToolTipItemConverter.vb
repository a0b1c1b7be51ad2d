' Type converter that lets a SuperToolTipItem expand in the property grid with its properties in a
' fixed order. As a string it shows a "Title; Description" summary. It can also become an
' InstanceDescriptor, so code serialization recreates the item through its four-argument
' constructor. Any other conversion is left to ExpandableObjectConverter.
Imports System.Globalization
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets

Friend NotInheritable Class SuperToolTipItemConverter : Inherits ExpandableObjectConverter

    Overloads Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Overloads Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
        ' Sort puts the named properties first in this order; the remaining properties follow in
        ' the default alphabetical order.
        Dim s As String() = {"Title", "Description", "ShowFooter", "FooterText", "Image"}
        Return TypeDescriptor.GetProperties(value, attributes).Sort(s)
    End Function

    Private Function CheckForNull(str As String) As String
        ' Nothing or empty input returns String.Empty; any other string passes through unchanged.
        If String.IsNullOrEmpty(str) Then Return String.Empty
        Return str
    End Function

    Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As [Object], destinationType As Type) As [Object]
        If destinationType Is Nothing Then
            Throw New ArgumentNullException()
        End If

        If destinationType Is GetType(String) Then
            ' DirectCast throws for a value that is not a SuperToolTipItem, and lets Nothing
            ' through to the check below.
            Dim tipitem As SuperToolTipItem = DirectCast(value, SuperToolTipItem)
            If Not tipitem Is Nothing Then
                ' Title "Save" and Description "Stores the file" give "Save; Stores the file";
                ' with no title the result is "; Stores the file".
                Return String.Format("{0}; {1}", CheckForNull(tipitem.Title), CheckForNull(tipitem.Description))
            Else
                ' A Nothing value gets placeholder text instead of an exception.
                Return "<no data>"
            End If

        ElseIf destinationType Is GetType(InstanceDescriptor) Then
            Dim tipitem As SuperToolTipItem = DirectCast(value, SuperToolTipItem)
            ' Code serialization emits a call to this four-argument constructor; the argument
            ' array below must follow its order: Title, Description, FooterText, Image.
            ' ShowFooter is read-only and follows from FooterText.
            Dim ci As ConstructorInfo = GetType(SuperToolTipItem).GetConstructor(New Type() {GetType(String), GetType(String), GetType(String), GetType(Bitmap)})
            Dim id As New InstanceDescriptor(ci, New [Object]() {tipitem.Title, tipitem.Description, tipitem.FooterText, tipitem.Image})
            Return id

        End If

        ' Every other destination type goes to the base converter.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function


End Class
