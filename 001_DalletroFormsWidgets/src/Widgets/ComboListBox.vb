' The list box inside the combo popup. As the mouse moves, the row under the pointer becomes the
' single selection. A press selects that row and raises ItemSelected for the combo box. Moves and
' presses on or to the right of the vertical scroll bar are ignored. Its preferred size is
' whatever PreferedSize holds.
Namespace Widgets

    Public Class ComboListBox
        Inherits ListBox

        Protected oPrefSize As Size = New Size()

        Public Property PreferedSize() As Size
            Get
                Return oPrefSize
            End Get
            Set(ByVal value As Size)
                oPrefSize = value
            End Set
        End Property

        Public Event ItemSelected()

        Sub New()
            ' Draws no border of its own inside the popup.
            bShowBorder = False
        End Sub

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As System.Drawing.Size
            Return oPrefSize
        End Function

        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)

            If e.X < oVScrollBar.BoundsInSurface.Left Then
                Dim index As Integer = Me.GetIndexAtPoint(New Point(e.X, e.Y))
                ' Rows past the last item are ignored. The selection changes only when the row
                ' differs, so moving within one row does not repaint.
                If index < Me.GetItemCount AndAlso (oSelectedIndices.Count < 1 OrElse index <> oSelectedIndices(0)) Then
                    oSelectedIndices.Clear()
                    oSelectedIndices.Add(index)
                    Invalidate()
                End If
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)

            If e.X < oVScrollBar.BoundsInSurface.Left Then
                Dim iIdx As Integer = Me.GetIndexAtPoint(New Point(e.X, e.Y))
                If iIdx < Me.GetItemCount Then
                    oSelectedIndices.Clear()
                    oSelectedIndices.Add(iIdx)

                    RaiseEvent ItemSelected()
                End If
            End If
        End Sub

    End Class

End Namespace
