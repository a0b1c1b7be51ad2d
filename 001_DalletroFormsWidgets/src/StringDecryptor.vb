' Returns strings by integer id from an embedded resource, caching each result for later calls.
' The first call opens the resource and reads a header. The header picks a shared key, a fixed
' per-entry key length, or lengths stored with each entry, and the call also takes the calling
' assembly's public key token. Each id maps to a stream offset holding an optional key, a flagged
' length and encoded bytes. ByteScrambler decodes these bytes, then the token mask is removed and
' the result is interned. Once 194 strings are cached, the reader and keys are released.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

Friend Module StringDecryptor
    Private oReader As BinaryReader
    Private abFixedKey As Byte()
    Private iFixedKeyLength As Short
    Private abKeyToken As Byte()
    Private ReadOnly oCache As New Dictionary(Of Integer, String)(194)

    ''' <summary>
    ''' Synchronized: calls run one at a time, because they share the reader's position and the
    ''' cache.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Function GetString(ByVal iId As Integer) As String
        Dim sValue As String = Nothing
        If oCache.TryGetValue(iId, sValue) Then
            Return sValue
        End If

        Dim oExecuting, oCalling As Assembly
        Dim iHeader As Short
        If oReader Is Nothing Then
            oExecuting = Assembly.GetExecutingAssembly()
            oCalling = Assembly.GetCallingAssembly()
            Dim oStream As Stream = oExecuting.GetManifestResourceStream(ChrW(&H2007) & ChrW(&H2003) & ChrW(&H2001) & ChrW(&H2007) & ChrW(&H200B) & ChrW(&H2000) & ChrW(&H2000) & ChrW(&H200B) & ChrW(&H2004) & ChrW(&H200A) & ChrW(&H2008))
            ' Without the resource there is no string to read.
            If oStream Is Nothing Then
                ' Nothing is cached here, so a later call tries the resource again.
                Return String.Empty
            End If
            oReader = New BinaryReader(oStream)
            ' A zero header means a key-length word follows; otherwise the header is the length of
            ' one shared key.
            iHeader = oReader.ReadInt16() Xor -4107S
            If iHeader = 0 Then
                iFixedKeyLength = oReader.ReadInt16() Xor -28003S
            Else
                abFixedKey = oReader.ReadBytes(iHeader)
            End If
            ' An empty public key token is treated as none, which skips the extra mask below.
            abKeyToken = oCalling.GetName().GetPublicKeyToken()
            If abKeyToken IsNot Nothing AndAlso abKeyToken.Length = 0 Then
                abKeyToken = Nothing
            End If
        End If

        Dim iOffset As Integer = iId Xor 262911778
        oReader.BaseStream.Position = iOffset

        Dim abKey As Byte()
        Dim iKeyLength As Short
        Dim iRawLength As Integer
        If abFixedKey IsNot Nothing Then
            abKey = abFixedKey
        Else
            ' A key length of -1 means each entry stores its own length; the low 16 bits are
            ' sign-extended to a Short.
            If iFixedKeyLength = -1 Then
                iRawLength = oReader.ReadInt16() Xor -8618 Xor iOffset
                iKeyLength = CShort(((iRawLength And &HFFFF) Xor &H8000) - &H8000)
            Else
                iKeyLength = iFixedKeyLength
            End If
            If iKeyLength = 0 Then
                abKey = Nothing
            Else
                abKey = oReader.ReadBytes(iKeyLength)
            End If
        End If

        ' The top bit marks single-byte characters; the remaining 31 bits are the byte count.
        Dim iLength As Integer = oReader.ReadInt32() Xor iOffset Xor -1618331348
        Dim bIsAnsi As Boolean = (iLength And Integer.MinValue) <> 0
        If bIsAnsi Then
            iLength = iLength And Integer.MaxValue
        End If

        Dim abData As Byte() = ByteScrambler.XorDecrypt(abKey, oReader.ReadBytes(iLength))
        If abKeyToken IsNot Nothing Then
            For i As Integer = 0 To iLength - 1
                ' The mask is the token byte at i mod 8, rotated left by 3; for example, &H81
                ' becomes &H0C.
                Dim bMask As Byte = abKeyToken(i And 7)
                bMask = (bMask << 3) Or (bMask >> 5)
                abData(i) = abData(i) Xor bMask
            Next
        End If

        If bIsAnsi Then
            Dim aChars(iLength - 1) As Char
            For i As Integer = 0 To iLength - 1
                ' Each byte becomes the character with the same code, 0 to 255.
                aChars(i) = ChrW(abData(i))
            Next
            sValue = New String(aChars)
        Else
            sValue = System.Text.Encoding.Unicode.GetString(abData, 0, abData.Length)
        End If

        sValue = String.Intern(sValue)
        oCache.Add(iId, sValue)
        ' After 194 entries the resources are freed; a later id not in the cache reopens the
        ' resource.
        If oCache.Count = 194 Then
            oReader.Close()
            oReader = Nothing
            abKeyToken = Nothing
            abFixedKey = Nothing
        End If
        Return sValue
    End Function
End Module

Friend Module ByteScrambler
    ''' <summary>
    ''' Decodes the array in place and returns it; the key needs at least three bytes.
    ''' </summary>
    Public Function XorDecrypt(ByVal abKey As Byte(), ByVal abData As Byte()) As Byte()
        Dim bSeed As Byte = abKey(1)
        Dim iLength As Integer = abData.Length
        Dim bPrevious As Byte = CByte(((iLength + 11) Xor (bSeed + 7)) And &HFF)
        Dim lState As Long = (CLng(abKey(0)) Or (CLng(abKey(2)) << 8)) + (CLng(bPrevious) << 3)
        Dim iRandom As Integer = 0

        For i As Integer = 0 To iLength - 1
            If (i And 1) = 0 Then
                ' One linear-congruential step serves two bytes, low byte first, then the high
                ' byte of bits 16 to 31.
                lState = (lState * 214013L + 2531011L) And &HFFFFFFFFL
                iRandom = CInt((lState >> 16) And &HFFFF)
            End If
            Dim bRandom As Byte = CByte(iRandom And &HFF)
            iRandom = iRandom >> 8
            Dim bCurrent As Byte = abData(i)
            ' Each output also depends on the previous encoded byte, so entries must be decoded
            ' from their first byte.
            abData(i) = CByte((CInt(bCurrent) Xor bSeed Xor (bPrevious + 3) Xor bRandom) And &HFF)
            bPrevious = bCurrent
        Next

        Return abData
    End Function
End Module
