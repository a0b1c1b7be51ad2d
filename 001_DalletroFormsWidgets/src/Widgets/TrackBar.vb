' Implements a horizontal slider: a minus and a plus step button at the ends, a line between them,
' and a navigator marking the current value. InternalLayout turns Minimum, Maximum and Value into
' the line and navigator rectangles. Clicks and drags on the line go through ChangeSelection, and
' button clicks step by Change; all of these are clamped by Contain before they reach the Value
' setter. The setter raises ValueChanged and lays out again, and the paint methods draw from the
' rectangles stored by layout.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Widgets
    <Widget(True), ToolboxBitmap(GetType(TrackBar), "trackbar.png"), System.ComponentModel.Designer(GetType(WidthSizeableLeafWidgetDesigner)), System.ComponentModel.DefaultEvent("ValueChanged")> _
    Public Class TrackBar
        Inherits ContainerBase

        ''' <summary>
        ''' Step buttons owned as children; their clicks move the value down or up by iValueChange.
        ''' </summary>
        Private oButtonMin As TrackBarButton
        Private oButtonMax As TrackBarButton

        Private iMin As Integer = 0
        Private iMax As Integer = 100
        Private iValue As Integer = 50
        Private iValueChange As Integer = 10

        ''' <summary>
        ''' Recomputed by InternalLayout and used for painting and for hit tests on mouse events.
        ''' </summary>
        Private oRectNavigator As Rectangle

        Private oRectLine As Rectangle

        Public Event ValueChanged(ByVal sender As Object)

        ''' <summary>
        ''' Set only when a press starts on the line, so a drag that starts on a step button does
        ''' not move the value.
        ''' </summary>
        Private bMouseIsDown As Boolean = False

        Public Sub New()
            MyBase.New()
            Me.oButtonMin = New TrackBarButton(GlyphButtonType.Minus)
            Me.oButtonMax = New TrackBarButton(GlyphButtonType.Plus)

            Me.oChildren.AddRange(New WidgetBase() {Me.oButtonMin, Me.oButtonMax})

            AddHandler Me.oButtonMin.Click, AddressOf ButtonMin_Click
            AddHandler Me.oButtonMax.Click, AddressOf ButtonMax_Click

        End Sub

        ''' <summary>
        ''' Gets or sets the minimum value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <System.ComponentModel.DefaultValue(GetType(Integer), "0")> _
        Public Property Minimum() As Integer
            Get
                Return iMin
            End Get
            Set(ByVal value As Integer)
                ' Changing the range moves the navigator but leaves Value as it is, even when it
                ' falls outside the new range.
                If Me.iMin <> value Then
                    Me.iMin = value
                    Me.Layout()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the maximum value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <System.ComponentModel.DefaultValue(GetType(Integer), "100")> _
        Public Property Maximum() As Integer
            Get
                Return Me.iMax
            End Get
            Set(ByVal value As Integer)
                If Me.iMax <> value Then
                    Me.iMax = value
                    Me.Layout()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the quantity to change when clicking on a thumb button (decrease or increase). Default is 10.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <System.ComponentModel.DefaultValue(GetType(Integer), "10")> _
        Public Property Change() As Integer
            Get
                Return Me.iValueChange
            End Get
            Set(ByVal value As Integer)
                If Me.iValueChange <> value Then
                    ' No layout is needed, since the step only matters on the next button click.
                    Me.iValueChange = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <System.ComponentModel.DefaultValue(GetType(Integer), "50")> _
        Public Property Value() As Integer
            Get
                Return iValue
            End Get
            Set(ByVal value As Integer)
                ' The setter does not clamp; only the button and mouse paths pass their values
                ' through Contain. ValueChanged is raised before Layout, so handlers see the new
                ' value while the stored navigator rectangle still shows the old one.
                If Me.iValue <> value Then
                    Me.iValue = value
                    RaiseEvent ValueChanged(Me)
                    Me.Layout()
                End If
            End Set
        End Property

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As System.Drawing.Size
            ' Keeps whatever width the bar already has and fixes the height at 18, so only the
            ' width is set from outside.
            Return New Size(Me.oBounds.Width, 18)
        End Function

        ''' <summary>
        ''' Size mode: Auto
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(140, 18)
            End Get
        End Property

        ''' <summary>
        ''' The 16 px step buttons sit at both ends, in the bar's own coordinates. Between them lies
        ''' the line, and on it the 9 px navigator centred at the value, both in the container's
        ''' coordinates like oBounds. Example: bounds 0,0,140,18, no padding and value 50 of 0..100 give the
        ''' line 16..124 and the navigator at x 66.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            Me.CalculateBounds()
            ' Offsets of the padded area from oBounds, because the buttons are placed in the bar's
            ' own coordinates.
            Dim iLeft As Integer = Me.oBoundsWithoutPadding.Left - Me.oBounds.Left
            Dim iTop As Integer = Me.oBoundsWithoutPadding.Top - Me.oBounds.Top
            Me.oButtonMin.SetBoundsCore(iLeft, iTop, 16, 16, System.Windows.Forms.BoundsSpecified.All)
            Me.oButtonMax.SetBoundsCore(iLeft + Me.oBoundsWithoutPadding.Width - 16, iTop, 16, 16, System.Windows.Forms.BoundsSpecified.All)
            Me.oRectLine = New Rectangle(Me.oBoundsWithoutPadding.Left + 16, Me.oBoundsWithoutPadding.Top, Me.oBoundsWithoutPadding.Width - 32, Me.oBoundsWithoutPadding.Height)
            Dim iX As Integer = Me.oRectLine.Left
            ' An empty or inverted range skips the division and leaves the navigator at the line's
            ' left end. Example: Minimum and Maximum both 10 give iX equal to the line's left.
            If Me.iMax > Me.iMin Then
                iX += CInt((Me.iValue - Me.iMin) * Me.oRectLine.Width / (Me.iMax - Me.iMin))
            End If
            Me.oRectNavigator = New Rectangle(iX - 4, Me.oBoundsWithoutPadding.Top + 1, 9, Me.oBoundsWithoutPadding.Height - 2)
        End Sub

        Private Sub ChangeSelection(ByVal iPos As Integer)
            iPos -= oRectLine.X
            Value = Contain(CInt((iPos / Me.oRectLine.Width * (iMax - iMin)) + iMin))
        End Sub

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Only a press on the line starts a drag; presses elsewhere, including on the step
            ' buttons, go straight to the base handler.
            If oRectLine.Contains(New Point(e.X, e.Y)) = True Then
                bMouseIsDown = True
                ChangeSelection(e.X)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            bMouseIsDown = False
        End Sub

        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            ' The value moves only while the left button is held and the drag started on the line;
            ' positions beyond the line are clamped.
            If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso bMouseIsDown = True Then
                ChangeSelection(e.X)
            End If
        End Sub

        Private Sub ButtonMax_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Example: value 95, Change 10 and Maximum 100 give 105, which is clamped to 100.
            Value = Contain(iValue + iValueChange)
        End Sub

        Private Sub ButtonMin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Steps down by Change, and the result never goes below Minimum.
            Value = Contain(iValue - iValueChange)
        End Sub

        ''' <summary>
        ''' Draws the track as two one-pixel lines between the step buttons, from left+16 to
        ''' right-16: a border-coloured one at top+7 and a white one at alpha 150 just below it.
        ''' </summary>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)

            'border color line
            e.Graphics.DrawLine(e.Renderer.GetBorderPen, Me.oBoundsWithoutPadding.Left + 16, Me.oBoundsWithoutPadding.Top + 7, Me.oBoundsWithoutPadding.Right - 16, Me.oBoundsWithoutPadding.Top + 7)

            'back color line
            Using oPen As New Pen(Drawing.Color.FromArgb(150, Drawing.Color.White))
                e.Graphics.DrawLine(oPen, Me.oBoundsWithoutPadding.Left + 16, Me.oBoundsWithoutPadding.Top + 8, Me.oBoundsWithoutPadding.Right - 16, Me.oBoundsWithoutPadding.Top + 8)
            End Using

        End Sub

        Private Function Contain(ByVal iPos As Integer) As Integer
            ' Clamps into Minimum..Maximum. When Minimum exceeds Maximum, Math.Max is applied
            ' last, so Minimum is returned.
            iPos = Math.Min(iPos, iMax)
            Return Math.Max(iPos, iMin)
        End Function

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

            ' Uses the rectangle stored by the last layout, so a Value change appears only after
            ' Layout runs.
            DrawNavigator(e, Me.oRectNavigator)

        End Sub


        'draw the navigator
        Private Sub DrawNavigator(ByVal e As PaintWidgetArgs, ByVal oRectNav As Rectangle)

            ' Five points outline a shape pointing down, with a flat top, sides down to bottom-5
            ' and a tip at left+4. The 9 px navigator is placed at iX-4, so that tip sits exactly
            ' on the value's x.
            Dim oPoints(4) As Point
            oPoints(0) = New Point(oRectNav.Left, oRectNav.Top)
            oPoints(1) = New Point(oRectNav.Right - 1, oRectNav.Top)
            oPoints(2) = New Point(oRectNav.Right - 1, oRectNav.Bottom - 5)
            oPoints(3) = New Point(oRectNav.Left + 4, oRectNav.Bottom - 1)
            oPoints(4) = New Point(oRectNav.Left, oRectNav.Bottom - 5)

            'draw the gradient
            Using oBrush As New LinearGradientBrush(Me.oBounds, Color.White, Color.FromArgb(150, Color.Gray), LinearGradientMode.Vertical)

                ' Factors 0, 1, 0 at positions 0, 0.5, 1 give white at the top and bottom and
                ' translucent gray at the middle. The brush spans the bar's oBounds, not the
                ' navigator.
                Dim oBlend As New Blend(3)
                oBlend.Positions = New Single() {0.0F, 0.5F, 1.0F}
                oBlend.Factors = New Single() {0.0F, 1.0F, 0.0F}
                oBrush.Blend = oBlend
                e.Graphics.FillPolygon(oBrush, oPoints)
            End Using

            'draw the outer line
            e.Graphics.DrawPolygon(e.Renderer.GetBorderPen, oPoints)

            'draw the inner line
            e.Graphics.DrawLine(e.Renderer.GetBorderPen, oRectNav.Left + 4, oRectNav.Top + 2, oRectNav.Left + 4, oRectNav.Bottom - 4)

        End Sub

        ''' <summary>
        ''' Step button that shows a hand cursor while hovered and draws its own minus or plus
        ''' glyph.
        ''' </summary>
        Private NotInheritable Class TrackBarButton
            Inherits RepeatButton

            Public Sub New(ByVal oButtonType As GlyphButtonType)
                MyBase.New(oButtonType)
            End Sub

            Protected Friend Overrides Sub OnMouseEnter()
                MyBase.OnMouseEnter()
                ' The cursor is set on the hosting surface, so OnMouseLeave must restore the
                ' default.
                Me.oSurface.Cursor = System.Windows.Forms.Cursors.Hand
            End Sub

            Protected Friend Overrides Sub OnMouseLeave()
                MyBase.OnMouseLeave()
                Me.oSurface.Cursor = System.Windows.Forms.Cursors.Default
            End Sub

            Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
                e.Renderer.DrawTrackBarButtonBackGround(e.Graphics, Me)
            End Sub

            Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

                Select Case MyBase.oButtonType

                    Case GlyphButtonType.Minus
                        ' On a 16 x 16 button the minus fills x 3..12 and y 6..9, the same band as
                        ' the plus's horizontal arm.
                        Dim oPolygon() As Point = {New Point(Me.oBounds.Left + 3, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Right - 4, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Right - 4, Me.oBounds.Bottom - 7), _
                                                    New Point(Me.oBounds.Left + 3, Me.oBounds.Bottom - 7)}
                        Using oBrush As New SolidBrush(Color.FromArgb(125, 146, 174))
                            e.Graphics.FillPolygon(oBrush, oPolygon)
                        End Using

                        e.Graphics.DrawPolygon(Pens.White, oPolygon)

                    Case GlyphButtonType.Plus
                        ' Twelve corners trace a cross with arms 3 px thick, spanning 3..12 on
                        ' both axes from the button's top-left.
                        Dim oPolygon() As Point = {New Point(Me.oBounds.Left + 3, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Left + 6, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Left + 6, Me.oBounds.Top + 3), _
                                                    New Point(Me.oBounds.Left + 9, Me.oBounds.Top + 3), _
                                                    New Point(Me.oBounds.Left + 9, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Left + 12, Me.oBounds.Top + 6), _
                                                    New Point(Me.oBounds.Left + 12, Me.oBounds.Top + 9), _
                                                    New Point(Me.oBounds.Left + 9, Me.oBounds.Top + 9), _
                                                    New Point(Me.oBounds.Left + 9, Me.oBounds.Top + 12), _
                                                    New Point(Me.oBounds.Left + 6, Me.oBounds.Top + 12), _
                                                    New Point(Me.oBounds.Left + 6, Me.oBounds.Top + 9), _
                                                    New Point(Me.oBounds.Left + 3, Me.oBounds.Top + 9)}
                        Using oBrush As New SolidBrush(Color.FromArgb(125, 146, 174))
                            e.Graphics.FillPolygon(oBrush, oPolygon)
                        End Using

                        e.Graphics.DrawPolygon(Pens.White, oPolygon)

                End Select

            End Sub

        End Class

    End Class
End Namespace
