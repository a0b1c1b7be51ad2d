' Holds the caret's mode, visibility and character position for one TextField. Only a change of
' visibility makes the field repaint its caret area.
Namespace Widgets

    Public Class Caret

        Sub New(ByVal _TextField As TextField)
            Me.oTextField = _TextField
        End Sub


        Private oMode As CaretMode
        Public Property Mode() As CaretMode
            Get
                Return oMode
            End Get
            Set(ByVal value As CaretMode)
                oMode = value
            End Set
        End Property

        Private bVisible As Boolean
        Public Property Visible() As Boolean
            Get
                Return bVisible
            End Get
            Set(ByVal value As Boolean)
                ' An unchanged value returns early and causes no repaint.
                If value = bVisible Then
                    Return
                End If
                bVisible = value
                oTextField.InvalidateCaretArea()
            End Set
        End Property

        Private iPosition As Integer = 0
        Public Property Position() As Integer
            Get
                Return iPosition
            End Get
            Set(ByVal value As Integer)
                ' Stored without a range check and without a repaint.
                iPosition = value
            End Set
        End Property

        Private oTextField As TextField

    End Class

End Namespace
