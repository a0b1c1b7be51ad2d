' A Popup subclass with no members of its own, tied to GalleryPopupDesigner for design-time
' editing.
Imports System.ComponentModel.Design
Imports System.ComponentModel

Namespace Widgets.Ribbon

<Designer(GetType(GalleryPopupDesigner))> _
Public Class RibbonGalleryPopup
    Inherits Popup

End Class

End Namespace
