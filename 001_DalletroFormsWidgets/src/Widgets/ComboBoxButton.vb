' The combo box's arrow button, drawn by the renderer's combo-button routine. It never takes
' focus, and on a press it passes focus to its parent container. Its mode is stored for readers in
' the same assembly.
Namespace Widgets

    Public Class ComboBoxButton
        Inherits Button

        Protected oMode As ComboBoxButtonMode = ComboBoxButtonMode.Regular

        Friend Function GetMode() As ComboBoxButtonMode
            Return oMode
        End Function

        Friend Sub SetMode(ByVal oLayoutMode As ComboBoxButtonMode)
            If Not oLayoutMode = oMode Then
                oMode = oLayoutMode
            End If
        End Sub

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawComboBoxButtonBackground(e.Graphics, Me)
        End Sub

        Public Overrides ReadOnly Property CanFocus() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Me.ParentContainer Is Nothing Then
                Me.ParentContainer.Focus()
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseEnter()
            ' Replaces the I-beam the combo box may have set with the default cursor. The base
            ' enter handling is not called.
            Me.oSurface.Cursor = Cursors.Default
        End Sub
    End Class
End Namespace
