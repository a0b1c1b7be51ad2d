' Shows a strip of colour swatches and reports the swatch under the mouse through the ColorPicked
' event. The colour collection calls back into Layout on every change. InternalLayout then
' rebuilds one ColorPickerItem per colour, each with its bounds. Mouse moves hit-test those items
' to track the hot item. A press reports the hot item, and drawing outlines it. When the picker is
' hosted in a Popup, a pick also closes all popups.
Imports System.ComponentModel
Imports System.Collections.Generic

Namespace Widgets

    <Widget(True)> _
    Public Class ColorPicker
        Inherits WidgetBase

        Private oColors As ColorCollection
        Private oColorItems As List(Of ColorPickerItem)
        Private oItemSize As Size
        Private oHotItem As ColorPickerItem

        ''' <summary>
        ''' Starts with the ten standard colours in 12 px swatches and the default padding, which
        ''' gives the 153 x 18 the picker is drawn at.
        ''' </summary>
        Public Sub New()
            Me.oColorItems = New List(Of ColorPickerItem)
            Me.oItemSize = New Size(12, 12)
            ' Created after the item list, because each Add triggers a layout that clears and
            ' refills oColorItems. The ten Adds below therefore lay out ten times.
            Me.oColors = New ColorCollection(Me)
            For Each oColor As Color In New Color() {Color.FromArgb(192, 0, 0), Color.Red, Color.FromArgb(255, 192, 0), Color.Yellow, Color.FromArgb(146, 208, 80), _
                                                     Color.FromArgb(0, 176, 80), Color.FromArgb(0, 176, 240), Color.FromArgb(0, 112, 192), Color.FromArgb(0, 32, 96), Color.FromArgb(112, 48, 160)}
                Me.oColors.Add(oColor)
            Next
        End Sub

        ''' <summary>
        ''' One swatch per colour, left to right inside the padding, 3 px apart, in the container's
        ''' coordinates like the mouse events.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            Me.CalculateBounds()
            Me.oColorItems.Clear()
            ' The old items are discarded, so the hot item is cleared. The next mouse move finds
            ' it again.
            Me.oHotItem = Nothing
            For i As Integer = 0 To Me.oColors.Count - 1
                ' Swatch i starts i x 15 px to the right of the padded left edge: 12 px per swatch
                ' plus a 3 px gap. With that edge at 3, swatch 2 starts at 33.
                Me.oColorItems.Add(New ColorPickerItem(New Rectangle(Me.oBoundsWithoutPadding.Left + i * (Me.oItemSize.Width + 3), Me.oBoundsWithoutPadding.Top, Me.oItemSize.Width, Me.oItemSize.Height), Me.oColors(i)))
            Next
        End Sub

        Public Overrides ReadOnly Property DefaultPadding() As Padding
            Get
                Return New Padding(3)
            End Get
        End Property

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            ' Sums the widths of all swatches and one 3 px gap fewer than there are swatches, plus
            ' padding and margins.
            Return New Size(Me.oMargin.Horizontal + Me.oPadding.Horizontal + (Me.oColors.Count * Me.oItemSize.Width) + ((Me.oColors.Count - 1) * 3), Me.oMargin.Vertical + Me.oPadding.Vertical + Me.oItemSize.Height)
        End Function

        Public Event ColorPicked(ByVal sender As Object, ByVal oColor As Color)


        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            ' The press reports the item found by the last mouse move, not a hit test at the press
            ' point.
            If Not Me.oHotItem Is Nothing Then
                RaiseEvent ColorPicked(Me, Me.oHotItem.Color)
                If Not Me.oContainer Is Nothing Then
                    ' Only a picker hosted in a Popup closes popups after a pick, and then it
                    ' closes all of them.
                    Dim oPopup As Popup = TryCast(Me.oContainer, Popup)
                    If Not oPopup Is Nothing Then
                        ToolkitManager.GetInstance.PopupManager.HideAllPopups()
                    End If
                End If
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim oItem As ColorPickerItem = Me.GetItemAt(e.X, e.Y)
            ' Repaints only when the hot swatch changes, including a move off every swatch to
            ' Nothing.
            If Not oItem Is Me.oHotItem Then
                Me.oHotItem = oItem
                Me.Invalidate()
            End If
        End Sub

        Private Function GetItemAt(ByVal iX As Integer, ByVal iY As Integer) As ColorPickerItem
            For Each item As ColorPickerItem In Me.oColorItems
                If item.Bounds.Contains(iX, iY) Then
                    Return item
                End If
            Next item
            Return Nothing
        End Function

        Friend Sub RefreshLayout()
            Me.Layout()
        End Sub

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Graphics.FillRectangle(Brushes.White, Me.oBounds)
        End Sub

        Protected Friend Overrides Sub OnMouseLeave()
            MyBase.OnMouseLeave()
            If Not Me.oHotItem Is Nothing Then
                Me.oHotItem = Nothing
                Me.Invalidate()
            End If

        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            MyBase.OnDrawForeground(e)
            For Each item As ColorPickerItem In Me.oColorItems
                Using brush As New SolidBrush(item.Color)
                    Dim rect As Rectangle = item.Bounds
                    ' Shrunk by 1 pixel because DrawRectangle covers width + 1 pixels, which keeps
                    ' the outline inside the swatch.
                    rect.Height -= 1
                    rect.Width -= 1

                    ' The fill uses the full bounds. Only the outlines use the shrunk rectangle.
                    e.Graphics.FillRectangle(brush, item.Bounds)
                    If item Is Me.oHotItem Then
                        e.Graphics.DrawRectangle(Pens.Orange, rect)
                        ' The hot swatch gets an orange outer outline and a white inner outline
                        ' one pixel in.
                        rect.Inflate(-1, -1)
                        e.Graphics.DrawRectangle(Pens.White, rect)
                    Else
                        e.Graphics.DrawRectangle(Pens.LightGray, rect)
                    End If

                End Using
            Next item

            ' Draws grey rules along the top row and the last row of the widget.
            e.Graphics.DrawLine(Pens.LightGray, Me.oBounds.Left, Me.oBounds.Top, Me.oBounds.Right, Me.oBounds.Top)

            e.Graphics.DrawLine(Pens.LightGray, Me.oBounds.Left, Me.oBounds.Bottom - 1, Me.oBounds.Right, Me.oBounds.Bottom - 1)
        End Sub

    End Class
End Namespace
