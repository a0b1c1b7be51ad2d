' Stack layout designer for toolbars that proposes only toolbar buttons and separators as children
' and paints exactly as its base does. StatusBarDesigner and StatusBarButtonGroupDesigner build on
' it.
Imports System.ComponentModel
Imports System.Windows.Forms.Design.Behavior
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets

Friend Class MovableToolBarDesigner : Inherits StackLayoutDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(ToolBarButton), GetType(ToolBarSeparator)}
        End Get
    End Property

    ''' <summary>
    ''' The override only forwards to the base, so toolbars get the stack layout adornments
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub PaintAdornments(g As Graphics)
        MyBase.PaintAdornments(g)
    End Sub


End Class
