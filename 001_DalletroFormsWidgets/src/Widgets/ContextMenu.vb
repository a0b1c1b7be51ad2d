' A Popup subclass with no behaviour of its own; its attributes give it a toolbox icon and the
' popup designer.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Namespace Widgets

<ToolboxBitmap(GetType(ToolboxImages), "contextmenu.png")> _
<ToolboxItem(True), Designer(GetType(RootFormPopupDesigner)), _
DesignTimeVisible(True)> _
Public Class ContextMenu
    Inherits Popup

    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
