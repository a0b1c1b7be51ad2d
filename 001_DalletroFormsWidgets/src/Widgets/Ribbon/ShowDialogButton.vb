' Toolbar button that always draws its border: ShowBorder reads True and ignores assignments.
' Painting calls the renderer's DrawShowDialogButton 4 pixels inside the bounds' top-left corner,
' and the key tip is pinned to position D.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Widgets.Ribbon

    <Designer(GetType(NonDeletableWidgetDesigner))> _
    Public Class ShowDialogButton
        Inherits ToolBarButton

#Region "Constructors"

        Public Sub New()
            bShowBorder = True
        End Sub

#End Region

#Region "Properties"

        Public Overrides Property ShowBorder() As Boolean
            Get
                Return True
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

#End Region

#Region "Overrides"

        ''' <summary>
        ''' Key tip placement is fixed to the D position whatever the layout.
        ''' </summary>
        Friend Overrides Function GetKeyTipPosition() As KeyTipPosition
            Return KeyTipPosition.D
        End Function

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawShowDialogButton(e.Graphics, oBounds.X + 4, oBounds.Y + 4)
        End Sub

#End Region

    End Class

End Namespace
