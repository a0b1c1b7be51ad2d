' A numeric text field with up and down repeat buttons whose Value stays between Minimum and
' Maximum. The buttons and the Up and Down keys step by the increment through CheckAndUpdateValue,
' which clamps and then sets Value. The Value setter rewrites the edit buffer and raises
' ValueChanged. Typed text is not applied while editing: on losing focus, ProcessInput parses and
' clamps it, and InitValue then rewrites the buffer from the value, which discards text that did
' not parse.
#Region "Imports"
Imports System.ComponentModel

Imports Dalletro.Forms.Common
#End Region

Namespace Widgets

<Widget(True)> _
<ToolboxBitmap(GetType(ToolboxImages), "numericupdown.png")> _
Public Class NumericUpDown
	Inherits TypedTextField

	Protected oUpButton, oDownButton As RepeatButton

	Protected fValue, fMinimum, fMaximum, fIncrement As Decimal
	Protected iDecimalPlaces As Integer
	Private tmrRepeat As Timer

	<Description("Occurs when the NumericUpDown.Value property has been changed in some way."), Category("Data")> _
	Public Event ValueChanged(sender As Object)

	Public Sub New()
		oNumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
		sDecimalSeparator = Me.oNumberFormatInfo.NumberDecimalSeparator
		sGroupSeparator = Me.oNumberFormatInfo.NumberGroupSeparator
		sNegativeSign = Me.oNumberFormatInfo.NegativeSign
		Me.oUpButton = New RepeatButton(GlyphButtonType.SmallUpArrow)
		Me.oDownButton = New RepeatButton(GlyphButtonType.SmallDownArrow)

		Add(oUpButton)
		Add(oDownButton)

        ' Right padding as wide as a vertical scroll bar reserves the strip that InternalLayout
        ' gives to the two buttons, and keeps text out of it.
        oPadding.Right = SystemInformation.VerticalScrollBarWidth

		AddHandler oUpButton.MouseDown, _
				AddressOf Me.OnButtonDown
		AddHandler oDownButton.MouseDown, _
				AddressOf Me.OnButtonDown

		fValue = 0
		fMinimum = 0
		fMaximum = 100
		fIncrement = 1
		iDecimalPlaces = 0

		' Writes the initial value into the edit buffer so the field starts out showing 0.
		InitValue()
	End Sub

	#Region "Properties"
	<DefaultValue(0), Bindable(True)> Public Property Value() As Decimal
		Get
			Return fValue
		End Get
		Set (value As Decimal)
			' Setting the current value again does nothing. An out-of-range value throws instead
			' of being clamped, unlike the button, key and typed-text paths, which clamp first.
			If fValue <> value Then
				If value < fMinimum OrElse value > fMaximum Then
					Throw New Exception("Value must be between " & _
							fMinimum & " and " & fMaximum)
				End If
				fValue = value
				InitValue()
				RaiseEvent ValueChanged(Me)
                Invalidate()
			End If
		End Set
	End Property

	<DefaultValue(0)> Public Property Minimum() As Decimal
		Get
			Return Me.fMinimum
		End Get
		Set (value As Decimal)
			If fMinimum <> value Then
				' A value below the new minimum is raised to it through the field directly, so
				' ValueChanged is not raised for this change.
				If fValue < value Then
					fValue = value
					InitValue()
				End If

				fMinimum = value
				Me.Invalidate()
			End If
		End Set
	End Property

	<DefaultValue(100)> Public Property Maximum() As Decimal
		Get
			Return Me.fMaximum
		End Get
		Set (value As Decimal)
			If fMaximum <> value Then
				' A value above the new maximum is lowered to it through the field directly, so
				' ValueChanged is not raised for this change.
				If fValue > value Then
					fValue = value
					InitValue()
				End If

				fMaximum = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Text must be setted using UpDown Value property.
	''' </summary>
	<Bindable(False), Browsable(False)> _
	Public Overrides Property Text() As String
		Get
			' The getter converts Value, so text typed but not yet applied on focus loss is not
			' returned.
			Return fValue
		End Get
		Set (value As String)
			Me.sText = value
		End Set
	End Property
	#End Region

	Protected Sub OnButtonDown( _
			sender As Object, e As MouseEventArgs)
		Focus()

        If sender Is Me.oUpButton Then
            ' Example: at 99.5 with increment 1 and maximum 100, the up button asks for 100.5,
            ' which is clamped to 100.
            CheckAndUpdateValue(fValue + Me.fIncrement)
        Else
            CheckAndUpdateValue(fValue - Me.fIncrement)
        End If
	End Sub

	Protected Friend Overrides Sub OnLostFocus()
		MyBase.OnLostFocus()

		' Parsing must run before InitValue, which overwrites the buffer with the current value.
		ProcessInput()
		InitValue()
	End Sub

	Private Sub ProcessInput()
		Dim fNewValue As Double

		' Parsing follows the current culture. A failed parse leaves Value unchanged, and
		' OnLostFocus then restores the text. Example: typing 250 with a maximum of 100 yields
		' 100.
		If Double.TryParse(oBuffer.AllText, fNewValue) = False Then
			' numeric format conversion failed
			Return
		End If

		If fNewValue < Me.fMinimum Then
			fNewValue = Me.fMinimum
		ElseIf fNewValue > Me.fMaximum Then
			fNewValue = Me.fMaximum
		End If

		If fNewValue <> CDbl(fValue) Then
			Me.Value = fNewValue
		End If
	End Sub

	Private Sub InitValue()
		Me.oBuffer.SetText(fValue.ToString())
		Me.oCaret.Position = 0
	End Sub

    Protected Sub CheckAndUpdateValue(fNewValue As Double)
        If fNewValue < Me.fMinimum Then
            fNewValue = Me.fMinimum
        ElseIf fNewValue > Me.fMaximum Then
            fNewValue = Me.fMaximum
        End If

		' Compares as Double against the Decimal value; assigning through Value raises
		' ValueChanged.
		If fNewValue <> fValue Then
			Me.Value = fNewValue
			Me.Invalidate()
		End If
	End Sub

	Protected Friend Overrides Sub OnKeyDown(e As KeyEventArgs)
		Select Case e.KeyCode
			Case Keys.Up
				CheckAndUpdateValue(fValue + Me.fIncrement)
			Case Keys.Down
				CheckAndUpdateValue(fValue - Me.fIncrement)
			Case Else
				' All other keys go to the base field for ordinary text editing.
				MyBase.OnKeyDown(e)
		End Select
	End Sub

	#region " Drawing "
	Protected Overrides Sub OnDrawForeground( _
			e As PaintWidgetArgs)
		MyBase.OnDrawForeground(e)
		e.Renderer.DrawDefaultBorder(e.Graphics, Me)
        ' A vertical border line at the buttons' left edge separates them from the text, and a
        ' horizontal line at the up button's bottom divides the two buttons.
        e.Graphics.DrawLine(e.Renderer.GetBorderPen, _
            Me.oBounds.Left + Me.oUpButton.Left, _
            Me.oBoundsWithoutMargins.Top, _
            Me.oBounds.Left + Me.oUpButton.Left, _
            Me.oBoundsWithoutMargins.Bottom - 1)
        e.Graphics.DrawLine(e.Renderer.GetBorderPen, _
            Me.oBounds.Left + Me.oUpButton.Left, Me.oBounds.Top + Me.oUpButton.Bounds.Bottom - 1, _
            Me.oBoundsWithoutMargins.Right - 1, Me.oBounds.Top + Me.oUpButton.Bounds.Bottom - 1)
	End Sub

	Protected Friend Overrides Sub OnMouseMove(e As MouseEventArgs)
		MyBase.OnMouseMove(e)

        ' The I-beam shows only over the text area; the padded button strip gets the default
        ' cursor.
        If Me.oBoundsWithoutPadding.Contains(e.X, e.Y) Then
            If Cursor.Current <> Cursors.IBeam Then
                oSurface.Cursor = Cursors.IBeam
            End If
        ElseIf Cursor.Current <> Cursors.Default Then
            oSurface.Cursor = Cursors.Default
        End If
	End Sub

	Protected Overrides Sub InternalLayout(g As Graphics)
		MyBase.InternalLayout(g)
		Dim oRect As Rectangle = Me.oBoundsWithoutPadding

		' Button positions are relative to the widget, hence the subtraction of oBounds, and each
		' button takes half the content height. Example: a height of 20 puts the up button at 0 to
		' 10 and starts the down button at 9, so the two overlap by one pixel and share the
		' dividing line.
		Me.oUpButton.SetBounds( _
			oRect.Right - Me.oBounds.Left, oRect.Top - Me.oBounds.Top, _
			SystemInformation.VerticalScrollBarWidth, oRect.Height / 2, _
			BoundsSpecified.All)

		Me.oDownButton.SetBounds( _
			oRect.Right - Me.oBounds.Left, Me.oUpButton.Bounds.Bottom - 1, _
			SystemInformation.VerticalScrollBarWidth, oRect.Height / 2, _
			BoundsSpecified.All)
	End Sub
	#End Region
End Class
End Namespace
