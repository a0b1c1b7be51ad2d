' Places a container's children by their Dock values in collection order, each docked child taking
' its edge of a shrinking rectangle. A Fill child gets whatever remains and ends the pass.
' GetRectAfterLayout runs the same arithmetic without moving any widget and returns the rectangle
' left over.
Namespace Layout
    Public Class DockLayout
        Implements LayoutBase

        ''' <summary>
        ''' Example: rect (0,0,200,100) with a Left child 50 wide and then a Top child 20 high gives
        ''' (50,20,150,80); a Fill child stops the loop, so children after it are ignored.
        ''' </summary>
        Public Function GetRectAfterLayout(oContainer As Widgets.ContainerBase, oRect As Rectangle) As Rectangle
            For Each oWidget As Widgets.WidgetBase In oContainer.Children
                Select Case oWidget.Dock
                    Case DockStyle.Bottom
                        oRect.Height -= oWidget.Bounds.Height
                    Case DockStyle.Fill
                        Exit For
                    Case DockStyle.Left
                        oRect.X += oWidget.Bounds.Width
                        oRect.Width -= oWidget.Bounds.Width
                    Case DockStyle.Right
                        ' Right and Bottom only shrink the size, since they take space from the
                        ' far edge.
                        oRect.Width -= oWidget.Bounds.Width
                    Case DockStyle.Top
                        oRect.Height -= oWidget.Bounds.Height
                        oRect.Y += oWidget.Bounds.Height
                    Case DockStyle.None
                        'Do nothing
                End Select
            Next

            Return oRect
        End Function

        ''' <summary>
        ''' Children after a Fill child are not positioned at all, so their order in Children
        ''' matters.
        ''' </summary>
        Public Sub Layout(oContainer As Widgets.ContainerBase, oRect As Rectangle) Implements LayoutBase.Layout
            Dim oWidget As Widgets.WidgetBase

            For Each oWidget In oContainer.Children
                Select Case oWidget.Dock
                    Case DockStyle.Bottom
                        ' The rectangle then shrinks by the Bounds read back after SetBoundsCore,
                        ' not by InternalHeight.
                        oWidget.SetBoundsCore(oRect.Left, oRect.Bottom - oWidget.InternalHeight, oRect.Width, oWidget.InternalHeight, BoundsSpecified.None)
                        oRect.Height -= oWidget.Bounds.Height
                    Case DockStyle.Fill
                        oWidget.SetBoundsCore(oRect.X, oRect.Y, oRect.Width, oRect.Height, BoundsSpecified.None)

                        Exit Sub
                    Case DockStyle.Left
                        oWidget.SetBoundsCore(oRect.Left, oRect.Top, oWidget.InternalWidth, oRect.Height, BoundsSpecified.None)
                        oRect.X += oWidget.Bounds.Width
                        oRect.Width -= oWidget.Bounds.Width
                    Case DockStyle.Right
                        oWidget.SetBoundsCore(oRect.Right - oWidget.InternalWidth, oRect.Top, oWidget.InternalWidth, oRect.Height, BoundsSpecified.None)
                        oRect.Width -= oWidget.Bounds.Width
                    Case DockStyle.Top
                        oWidget.SetBoundsCore(oRect.Left, oRect.Top, oRect.Width, oWidget.InternalHeight, BoundsSpecified.None)
                        oRect.Height -= oWidget.Bounds.Height
                        oRect.Y += oWidget.Bounds.Height
                    Case DockStyle.None
                        ' A child with Dock None keeps its own stored position and size and does
                        ' not shrink the rectangle.
                        oWidget.SetBoundsCore(oWidget.InternalX, oWidget.InternalY, oWidget.InternalWidth, oWidget.InternalHeight, BoundsSpecified.None)
                End Select
            Next
        End Sub
    End Class
End Namespace
