' Scroll bar built from two arrow buttons and a thumb hosted as children. The usable value range
' runs from Minimum to Maximum minus LargeChange. Arrow clicks scroll by SmallChange and presses
' in the shaft rectangles by LargeChange, both through Scroll, which snaps to the ends. Setting
' Value relays out, updates the arrows' enabled state and raises ValueChanged. Thumb size and
' position scale with GetInterHeight, which returns 0 here, so only overriding subclasses give the
' thumb a real track.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Animation

Namespace Widgets

    <Designer(GetType(NoChildWidgetDesigner)), DefaultEvent("ValueChanged")> _
    Public Class ScrollBarBase
        Inherits ContainerBase

#Region "Enums, EventArgs, Delegates & Events"

        Public Delegate Sub ValueChangedEventHandler()
        ''' <summary>
        ''' Raised with True for the first arrow and False for the last, before the value changes.
        ''' </summary>
        Public Delegate Sub ArrowClickedEventHandler(ByVal bIsFirstArrow As Boolean)

        Public Event ValueChanged As ValueChangedEventHandler
        Public Event ArrowClicked As ArrowClickedEventHandler


#End Region

#Region "Members"

        Protected oFirstArrow As ScrollBarButton
        Protected oLastArrow As ScrollBarButton
        Protected oThumb As ScrollBarThumb

        Protected iMinimum As Integer
        Protected iMaximum As Integer
        ''' <summary>
        ''' Raw stored value; it may lie outside the range, and the Value getter clamps it when
        ''' read.
        ''' </summary>
        Protected iValue As Integer
        Protected iSmallChange As Integer
        Protected iLargeChange As Integer

        Protected oFirstShaftRect As Rectangle
        Protected oLastShaftRect As Rectangle

        Protected bIsMoving As Boolean = False

#End Region

#Region "Constructors"

        Public Sub New()
            oFirstArrow = New ScrollBarButton(Me, GlyphButtonType.UpArrow)
            oLastArrow = New ScrollBarButton(Me, GlyphButtonType.DownArrow)
            oThumb = New ScrollBarThumb(Me, ScrollBarThumbType.Vertical)

            Add(oFirstArrow)
            Add(oLastArrow)
            Add(oThumb)

            iMinimum = 0
            iMaximum = 40
            iSmallChange = 1
            iLargeChange = 10

            ' iValue is already 0, so this setter call changes nothing, which is why the arrow
            ' states are set explicitly below.
            Me.Value = 0

            oFirstArrow.Enabled = iValue > iMinimum
            oLastArrow.Enabled = iValue < iMaximum - iLargeChange

            AddHandler oFirstArrow.Click, AddressOf OnArrowClicked
            AddHandler oLastArrow.Click, AddressOf OnArrowClicked
        End Sub

#End Region

#Region "Properties"

        Public Property Minimum() As Integer
            Get
                Return iMinimum
            End Get
            Set(ByVal value As Integer)
                ' Changing the range only relays out; the stored value and the arrow states are
                ' not rechecked until Value is next set.
                iMinimum = value
                Layout()
            End Set
        End Property

        Public Property Maximum() As Integer
            Get
                Return iMaximum
            End Get
            Set(ByVal value As Integer)
                iMaximum = value
                Layout()
            End Set
        End Property

        Public Overridable Property Value() As Integer
            Get
                ' Clamps to Minimum through max(Maximum - LargeChange, Minimum); when LargeChange
                ' exceeds the range, the upper bound falls back to Minimum.
                If iValue < iMinimum Then
                    Return iMinimum
                ElseIf iValue > Math.Max(GetRealMax(), iMinimum) Then
                    Return Math.Max(GetRealMax(), iMinimum)
                Else
                    Return iValue
                End If
            End Get
            Set(ByVal value As Integer)
                ' Compares against the raw value and stores the input unclamped, so ValueChanged
                ' can fire for a value that the getter then clamps.
                If value <> iValue Then
                    iValue = value

                    Layout()

                    oFirstArrow.Enabled = iValue > iMinimum
                    ' The last arrow is enabled only below Maximum - LargeChange, the highest
                    ' reachable value.
                    oLastArrow.Enabled = iValue < iMaximum - iLargeChange

                    OnValueChanged()
                End If
            End Set
        End Property

        Protected Sub OnValueChanged()
            RaiseEvent ValueChanged()
        End Sub

        Public Property SmallChange() As Integer
            Get
                Return iSmallChange
            End Get
            Set(ByVal value As Integer)
                iSmallChange = value
                Layout()
            End Set
        End Property

        Public Property LargeChange() As Integer
            Get
                Return iLargeChange
            End Get
            Set(ByVal value As Integer)
                iLargeChange = value
                Layout()
            End Set
        End Property

#End Region

#Region "Methods"

        Protected Friend Overridable Sub OnThumbMoved(ByVal oVector As Point)
        End Sub

        Protected Friend Sub OnThumbStopMoved()
            bIsMoving = False
        End Sub

        Protected Sub OnArrowClicked(ByVal sender As Object, ByVal e As EventArgs)
            If sender Is oFirstArrow Then
                RaiseEvent ArrowClicked(True)

                Scroll(0 - iSmallChange)
            Else
                RaiseEvent ArrowClicked(False)

                Scroll(iSmallChange)
            End If
        End Sub

        Public Overridable Sub Scroll(ByVal iAmount As Integer)
            ' Moves toward an end but never past it: e.g. value 3 with amount -10 snaps to Minimum
            ' 0, and value 25 plus 10 with the default real maximum 30 snaps to 30; scrolling at
            ' an end does nothing.
            If iAmount < 0 Then
                If iValue = iMinimum Then
                    Exit Sub
                End If

                If iValue + iAmount > iMinimum Then
                    Value += iAmount
                Else
                    Value = iMinimum
                End If
            Else
                If iValue = GetRealMax() Then
                    Exit Sub
                End If

                If iValue + iAmount < GetRealMax() Then
                    Value += iAmount
                Else
                    ' If LargeChange exceeds the range, the real maximum lies below Minimum, so
                    ' the value snaps to Minimum.
                    Value = Math.Max(GetRealMax(), iMinimum)
                End If
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)

            ' A press in the first shaft rectangle pages back by LargeChange and a press in the
            ' last pages forward; elsewhere only the base handling runs.
            If oFirstShaftRect.Contains(e.X, e.Y) Then
                Scroll(0 - iLargeChange)
            ElseIf oLastShaftRect.Contains(e.X, e.Y) Then
                Scroll(iLargeChange)
            End If
        End Sub

        Protected Overridable Function GetInterHeight() As Integer
            Return 0
        End Function

        Protected Overridable Function GetThumbHeight() As Integer
            If iMaximum - iMinimum <> 0 Then
                ' Thumb length is the LargeChange share of the track; e.g. track 100, range 40 and
                ' LargeChange 10 give 25. It is never below 10 pixels, and it fills the whole
                ' track when the range is empty.
                Dim iBoxLength As Integer = CInt((iLargeChange * GetInterHeight()) / (Math.Max(iMaximum - iMinimum, LargeChange)))

                Return CInt(IIf(iBoxLength < 10, 10, iBoxLength))
            End If

            Return GetInterHeight()
        End Function

        Protected Function GetThumbTop() As Integer
            If GetRealMax() - iMinimum = 0 Then
                Return oFirstArrow.Bounds.Height
            End If

            ' The offset below the first arrow grows linearly with Value over the free track; e.g.
            ' arrow 16, track 100, thumb 25 and value 15 of real maximum 30 give CInt(53.5) = 54.
            ' A zero real range pins the thumb under the arrow and avoids dividing by zero.
            Return CInt(oFirstArrow.Bounds.Height + ((GetInterHeight() - GetThumbHeight()) * (Value - iMinimum)) / (GetRealMax() - iMinimum))
        End Function

        Protected Function GetRealMax() As Integer
            Return iMaximum - iLargeChange
        End Function

        Protected Friend Overrides Sub OnMouseEnter()
            MyBase.OnMouseEnter()

            OnStateChanged(AnimationEvent.ToHot)
        End Sub

        Protected Friend Overrides Sub OnMouseLeave()
            MyBase.OnMouseLeave()

            OnStateChanged(AnimationEvent.FromHot)
        End Sub

        Protected Overrides Sub OnStateChanged(ByVal oChange As AnimationEvent)
            ' Any state change, hot or not, just repaints.
            Invalidate()
        End Sub

#End Region

    End Class

End Namespace
