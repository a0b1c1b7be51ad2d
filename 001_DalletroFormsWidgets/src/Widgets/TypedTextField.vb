' Restricts typing in a TextField to a signed decimal number, using the decimal separator and
' negative sign of the culture current at construction. OnKeyPress drops keys that are not digits,
' the separator or the sign. It allows the sign only at caret 0 and the separator only once, and
' hands accepted keys to PlaceChar.
Imports System.Windows.Forms
Imports System.Globalization

Namespace Widgets
    <Widget(True)> _
    Public Class TypedTextField
        Inherits TextField

        Protected eType As TypedTextFieldType = TypedTextFieldType.Numeric

        Protected oNumberFormatInfo As NumberFormatInfo
        Protected sDecimalSeparator As String
        Protected sGroupSeparator As String
        Protected sNegativeSign As String

        Public Sub New()
            MyBase.New()
            Me.Init()
        End Sub

        Private Sub Init()
            ' Read once here; a later change of the current culture does not update the
            ' separators.
            Me.oNumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
            Me.sDecimalSeparator = Me.oNumberFormatInfo.NumberDecimalSeparator
            Me.sGroupSeparator = Me.oNumberFormatInfo.NumberGroupSeparator
            Me.sNegativeSign = Me.oNumberFormatInfo.NegativeSign
        End Sub

        Protected Friend Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            If Char.IsDigit(e.KeyChar) = False Then
                ' Any other key returns here and is dropped. Only the first character of a
                ' multi-character separator or sign is compared.
                If e.KeyChar <> Me.sDecimalSeparator.ToCharArray()(0) AndAlso e.KeyChar <> "8"c AndAlso e.KeyChar <> Me.sNegativeSign.ToCharArray()(0) Then
                    Exit Sub
                End If
            End If

            'Si on tappe - alors on le place uniquement a la position 0
            If e.KeyChar = Me.sNegativeSign.ToCharArray()(0) AndAlso Me.oCaret.Position = 0 Then
                ' With a minus already present, the caret moves past it instead of inserting, so
                ' the next digit lands after the sign. A minus typed at any other caret position
                ' matches no branch and is dropped.
                Dim sTextWithoutSelection As String = Me.GetTextWithoutSelection
                'check if there is already a minus
                If sTextWithoutSelection.IndexOf(Me.sNegativeSign) = -1 Then
                    Me.PlaceChar(e)
                Else
                    'insert next the minus
                    Me.oCaret.Position = 1
                End If

                'Si le point n'existe pas, alors on l'autorise
            ElseIf e.KeyChar = Me.sDecimalSeparator.ToCharArray()(0) AndAlso Me.GetTextWithoutSelection.IndexOf(Me.sDecimalSeparator) = -1 Then
                Me.PlaceChar(e)

            ElseIf Char.IsDigit(e.KeyChar) Then
                Me.PlaceChar(e)
            End If
        End Sub

    End Class
End Namespace
