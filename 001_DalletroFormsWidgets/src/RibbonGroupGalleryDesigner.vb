' Designer for a ribbon group gallery. Before a drag it closes the gallery's popup if that popup
' is shown, and it supplies no glyphs. When a gallery is newly created, it creates a
' RibbonGalleryPopup, assigns it to the gallery's Popup property and links the popup back to the
' gallery. All of that runs in one transaction, so the two-way link is committed or cancelled as a
' unit.
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class RibbonGroupGalleryDesigner : Inherits GalleryDesigner

    ''' <summary>
    ''' Nothing happens when the widget is not a gallery, has no popup, or its popup is hidden.
    ''' </summary>
    Protected Overrides Sub DoPreDrag()
        Dim gallery As RibbonGroupGallery = TryCast(oWidget, RibbonGroupGallery)

        If Not (gallery Is Nothing) Then

            If Not (gallery.Popup Is Nothing) AndAlso (gallery.Popup.IsShown) Then
                ' DirectCast throws if the popup's designer is of another type; a Nothing designer
                ' passes through and is skipped by the check below.
                Dim galleryPopupDesigner As PopupDesigner = DirectCast(gallery.Popup.GetDesigner, PopupDesigner)
                If Not galleryPopupDesigner Is Nothing Then
                    galleryPopupDesigner.ClosePopup()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' A fresh empty list replaces whatever the base designer would return, so the gallery shows no
    ''' glyphs.
    ''' </summary>
    Public Overrides Function GetGlyphs(ByVal behaviorService As System.Windows.Forms.Design.Behavior.BehaviorService, ByVal invalidate As Boolean) As System.Collections.Generic.List(Of System.Windows.Forms.Design.Behavior.Glyph)
        Return New List(Of System.Windows.Forms.Design.Behavior.Glyph)
    End Function

    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As IDictionary)

        MyBase.InitializeNewComponent(defaultValues)

        ' create and start the designer transaction
        Dim designerTransaction As DesignerTransaction = oDesignerHost.CreateTransaction("xxx")
        Dim gallery As RibbonGroupGallery = DirectCast(oWidget, RibbonGroupGallery)
        Try
            Dim popup As RibbonGalleryPopup = DirectCast(oDesignerHost.CreateComponent(GetType(RibbonGalleryPopup)), RibbonGalleryPopup)

            RaiseComponentChanging(ComponentModel.TypeDescriptor.GetProperties(gallery)("Popup"))
            gallery.Popup = popup
            RaiseComponentChanged(ComponentModel.TypeDescriptor.GetProperties(gallery)("Popup"), Nothing, Nothing)

            ' The popup's Owner property is reported as changing around SetRelatedWidget, so the
            ' host records the back link as well as the Popup assignment.
            RaiseComponentChanging(ComponentModel.TypeDescriptor.GetProperties(popup)("Owner"))
            popup.SetRelatedWidget(gallery)
            RaiseComponentChanged(ComponentModel.TypeDescriptor.GetProperties(popup)("Owner"), Nothing, Nothing)

            designerTransaction.Commit()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            ' Cancelling rolls back the popup creation together with both links.
            designerTransaction.Cancel()
        End Try
    End Sub
End Class
