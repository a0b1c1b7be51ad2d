' Button group for the status bar that differs from ButtonGroup only in its default margin: 2
' pixels on the left, right and bottom, and 4 on top.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Widgets.Ribbon

    <ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "buttongroup.png")> _
    <Designer(GetType(StatusBarButtonGroupDesigner))> _
   Public Class StatusBarButtonGroup
        Inherits ButtonGroup

        Public Overrides ReadOnly Property DefaultMargin() As Padding
            Get
                Return New Padding(2, 4, 2, 2)
            End Get
        End Property

    End Class

End Namespace
