Imports System.Drawing
Imports System.Windows.Forms

Namespace Widgets
    Public Class VScrollBar
        Inherits ScrollBarBase

        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                ' Width follows the system vertical scroll bar width, and the default height is
                ' 130.
                Return New Size(SystemInformation.VerticalScrollBarWidth, 130)
            End Get
        End Property

        ''' <summary>
        ''' Square arrows at the top and the bottom and the thumb between them at the value, in the
        ''' bar's own coordinates. The shaft rectangles above and below the thumb are in the
        ''' container's coordinates, like the mouse events. Example: 17 x 130 with range 0..40,
        ''' LargeChange 10 and value 0 give the thumb 17..41 and the last shaft 41..113.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            Me.CalculateBounds()
            Dim iSize As Integer = Me.oBounds.Width
            Me.oFirstArrow.SetBoundsCore(0, 0, iSize, iSize, BoundsSpecified.All)
            Me.oLastArrow.SetBoundsCore(0, Me.oBounds.Height - iSize, iSize, iSize, BoundsSpecified.All)
            Me.oThumb.SetBoundsCore(0, Me.GetThumbTop(), iSize, Me.GetThumbHeight(), BoundsSpecified.All)
            Me.oFirstShaftRect = New Rectangle(Me.oBounds.Left, Me.oBounds.Top + iSize, iSize, Me.oThumb.Top - iSize)
            Me.oLastShaftRect = New Rectangle(Me.oBounds.Left, Me.oBounds.Top + Me.oThumb.Bounds.Bottom, iSize, Me.oLastArrow.Top - Me.oThumb.Bounds.Bottom)
        End Sub

        ''' <summary>
        ''' Called when the bar was moved
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub OnThumbMoved(ByVal oVector As System.Drawing.Point)

            ' Motion with no vertical component is ignored.
            If oVector.Y = 0 Then Exit Sub

            ' The thumb is clamped between the two arrows in both directions.
            If oVector.Y < 0 Then
                'up
                If Me.oThumb.Top > Me.oFirstArrow.Bounds.Bottom Then
                    'is moving
                    Me.bIsMoving = True
                    'completly go to the top
                    If Me.oThumb.Top + oVector.Y < Me.oFirstArrow.Bounds.Bottom Then
                        Me.oThumb.Top = Me.oFirstArrow.Bounds.Bottom
                    Else
                        Me.oThumb.Top += oVector.Y
                    End If
                    ' Maps the thumb top to a value, taking the first arrow's height as its
                    ' bottom, so the arrow is assumed to start at y 0. Example: arrow 17, track
                    ' 96, thumb 16, Minimum 0, GetRealMax 80 and thumb top 57 give
                    ' (57-17)*80/(96-16) = 40.
                    ' The setter is skipped when the value is unchanged.
                    Dim iValue As Integer = iMinimum + CInt((((Me.oThumb.Top - Me.oFirstArrow.Height)) * (Me.GetRealMax - iMinimum) / (Me.GetInterHeight() - Me.oThumb.Height)))
                    If iValue <> Me.iValue Then
                        Value = iValue
                    End If
                    Layout()
                End If
            Else
                'down
                If Me.oThumb.Bounds.Bottom < Me.oLastArrow.Bounds.Top Then
                    'is running
                    Me.bIsMoving = True
                    'completly go to the bottom
                    If Me.oThumb.Bounds.Bottom + oVector.Y > Me.oLastArrow.Top Then
                        Me.oThumb.Top = Me.oLastArrow.Bounds.Top - Me.oThumb.Bounds.Height
                    Else
                        Me.oThumb.Top += oVector.Y
                    End If
                    Dim iValue As Integer = iMinimum + CInt((((Me.oThumb.Top - Me.oFirstArrow.Height)) * (Me.GetRealMax() - iMinimum) / (Me.GetInterHeight() - Me.oThumb.Height)))
                    If iValue <> Me.iValue Then
                        Value = iValue
                    End If
                    Layout()
                End If
            End If

        End Sub

        ''' <summary>
        ''' Pixels of track between the two arrows, which is the space the thumb travels in.
        ''' </summary>
        Protected Overrides Function GetInterHeight() As Integer
            Dim oBounds As Rectangle = Me.oLastArrow.Bounds
            Return oBounds.Top - Me.oFirstArrow.Bounds.Bottom
        End Function


        ''' <summary>
        ''' Draw the background
        ''' </summary>
        ''' <param name="e">Event arguments</param>
        ''' <remarks><para>The method DrawBackGround of the render object is called.</para></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            'draw the background
            e.Renderer.DrawVScrollBarBackground(e.Graphics, Me)
        End Sub

    End Class
End Namespace
