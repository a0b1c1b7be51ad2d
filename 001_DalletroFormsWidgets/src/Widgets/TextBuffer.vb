' Holds editable text as one string, replacing it with a new string on every insert or removal,
' and reads back substrings or characters by offset.
Namespace Widgets
Public Class TextBuffer

    Protected sText As String = String.Empty
    Public Sub New()
    End Sub

    Public ReadOnly Property Length() As Integer
        Get
            ' SetText may store Nothing, which counts as zero length.
            If String.IsNullOrEmpty(sText) Then Return 0
            Return sText.Length
        End Get
    End Property

    Public Sub RemoveAt(ByVal iOffset As Integer, ByVal iLength As Integer)
        sText = sText.Remove(iOffset, iLength)
    End Sub
    Public Sub InsertAt(ByVal iOffset As Integer, ByVal _Text As String)
        ' Null or empty insertions leave the text unchanged.
        If Not String.IsNullOrEmpty(_Text) Then
            sText = sText.Insert(iOffset, _Text)
        End If
    End Sub
    Public Sub SetText(ByVal _Text As String)
        sText = _Text
    End Sub

    Public Function GetText(ByVal iOffset As Integer, ByVal iLength As Integer) As String
        If String.IsNullOrEmpty(sText) Then Return String.Empty
        ' The length is clamped to the end of the text: for "hello", offset 3 with length 10
        ' returns "lo".
        Return sText.Substring(iOffset, Math.Min(iLength, sText.Length - iOffset))
    End Function

    Public Function GetCharAt(ByVal iOffset As Integer) As Char
        ' Offsets are not checked here; an out-of-range offset throws from Chars.
        Return sText.Chars(iOffset)
    End Function

    Public Function AllText() As String
        Return sText
    End Function

End Class


End Namespace
