''' <summary>
''' Sealed designer that adds nothing to PopupDesigner and keeps all of its behavior.
''' </summary>
Friend NotInheritable Class GalleryPopupDesigner : Inherits PopupDesigner

End Class
