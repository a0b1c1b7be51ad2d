Namespace Language
    ''' <summary>
    ''' The library's plain messages, looked up by key.
    ''' </summary>
    Friend NotInheritable Class Strings
        ''' <summary>
        ''' The value equals the constant's name, so callers pass the constant itself as the key to
        ''' GetString.
        ''' </summary>
        Public Const CANNOT_FOCUS_DISABLED_OR_HIDDEN_WIDGET As String = "CANNOT_FOCUS_DISABLED_OR_HIDDEN_WIDGET"

        ''' <summary>
        ''' Shared and filled once by the initializer, so every caller reads the same table.
        ''' </summary>
        Private Shared ReadOnly oMessages As New Dictionary(Of String, String) From {
            {CANNOT_FOCUS_DISABLED_OR_HIDDEN_WIDGET, "A widget that is disabled, hidden or cannot take the focus cannot become the active widget."}
        }

        Public Shared Function GetString(ByVal sKey As String) As String
            ' The indexer throws KeyNotFoundException for an unknown key and ArgumentNullException
            ' for Nothing, instead of returning a default message.
            Return oMessages(sKey)
        End Function
    End Class
End Namespace
