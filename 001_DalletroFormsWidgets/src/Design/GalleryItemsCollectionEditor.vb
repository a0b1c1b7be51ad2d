Imports System.ComponentModel.Design

Namespace Design
Public Class GalleryItemsCollectionEditor
    Inherits CollectionEditor

    Public Sub New(ByVal oType As Type)
        MyBase.New(oType)
    End Sub

    ''' <summary>
    ''' Removing the gallery vertical scroll bar from the list with items.
    ''' This bar is actually a readonly propery of the Gallery, but simply
    ''' accessing the gallery.vscrollbar property will give us an instance
    ''' of the object. I have tried to hide the widget using this EditorBrowsable
    ''' flag but I saw that the ListBox that holds all the items does search by
    ''' reflection all the children of the Gallery object.
    ''' </summary>
    Protected Overrides Function GetItems(ByVal editValue As Object) As Object()
        Dim oItems As New Generic.List(Of Object)
        Dim oItem As Object
        ' editValue must be an ICollection, or CType throws.
        For Each oItem In CType(editValue, ICollection)
            ' The scroll bar appears in the collection but is filtered out, so the editor lists
            ' only the gallery's items.
            If Not (TypeOf oItem Is Widgets.Ribbon.GalleryVScrollBar) Then
                oItems.Add(oItem)
            End If
        Next oItem
        Return oItems.ToArray
    End Function

    Protected Overrides Function CreateNewItemTypes() As System.Type()
        ' Only gallery buttons and menu headings are offered when adding items.
        Return New Type() {GetType(Widgets.Ribbon.GalleryButton), GetType(Widgets.MenuHeading)}
    End Function

    ''' <summary>
    ''' This will signal weither an object is able to be removed or not.
    ''' The case of the widget block Gallery, Vertical Scroll Bar, the renderer
    ''' needs it as an independent object.
    ''' </summary>
    Protected Overrides Function CanRemoveInstance(ByVal value As Object) As Boolean
        ' Removal is refused even though GetItems hides the scroll bar, so the renderer always
        ' keeps it.
        If TypeOf value Is Widgets.Ribbon.GalleryVScrollBar Then
            Return False
        Else
            Return MyBase.CanRemoveInstance(value)
        End If
    End Function

End Class
End Namespace
