' Holds one process-wide license record and decides whether the product is licensed or in trial. A
' record is loaded from a file, the current user's registry or an XML string, and each source
' parses the same /Tid element. UpdateStatus then checks an RSA/SHA1 signature over
' BuildSignedPayload and falls back to TrialLicense when that check fails. The saved flag carries
' load success into VerifySignature, so a failed load also ends in the trial branch. Fields must
' be loaded before UpdateStatus is called for the status to reflect them.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Microsoft.Win32
Imports Dalletro.Forms.Licensing

Friend Class ProductLicense
    Inherits System.ComponentModel.License

    ''' <summary>
    ''' Stays MinValue until a load parses ExpiresOn, and ParseExpires also returns MinValue for
    ''' text that does not split into three parts.
    ''' </summary>
    Private expiresOn As DateTime = DateTime.MinValue

    ''' <summary>
    ''' The accessor names below do not match these field names. The licensee company is stored in
    ''' serialNumber, the product code in hash, the product name in email, the product edition in
    ''' company and the license id in expirationCode. Each field still maps to the XML element and
    ''' payload slot of its own name.
    ''' </summary>
    Private buyer As String = String.Empty
    Private serialNumber As String = String.Empty

    Private hash As String = String.Empty
    Private signature As String = String.Empty
    Private company As String = String.Empty
    Private email As String = String.Empty
    Private expirationCode As String = String.Empty

    Private sha1Provider As New System.Security.Cryptography.SHA1CryptoServiceProvider()
    Private rsaProvider As New System.Security.Cryptography.RSACryptoServiceProvider()
    ''' <summary>
    ''' Starts True and is set by each loader: True after a full parse, False after a failed parse
    ''' or a missing registry key. VerifySignature checks nothing while it is False.
    ''' </summary>
    Private saved As Boolean = True

    ''' <summary>
    ''' None means no check has run yet, and ProductLicenseProvider relies on this to load and check
    ''' only once per process.
    ''' </summary>
    Private status As LicensingStatus = LicensingStatus.None
    ''' <summary>
    ''' Raw XML of the last loaded record. The provider stores it as the saved license key, so that
    ''' at runtime the record can be rebuilt with LoadFromXml.
    ''' </summary>
    Private licenseXml As String = String.Empty

    Private Shared _instance As ProductLicense

    Private m_eval As TrialLicense
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Created lazily on the first call and reused afterwards, so every caller shares the same
    ''' fields and status.
    ''' </summary>
    Public Shared Function GetInstance() As ProductLicense
        If _instance Is Nothing Then
            _instance = New ProductLicense()
        End If
        Return _instance
    End Function

    Public Function GetLicenseXml() As String
        Return Me.licenseXml
    End Function

    Public Function GetStatus() As LicensingStatus
        Return Me.status
    End Function

    Public Function GetLicenseId() As String
        Return Me.expirationCode
    End Function

    Public Sub SetLicenseId(ByVal value As String)
        Me.expirationCode = value
    End Sub

    Public Function GetExpiryDate() As DateTime
        Return Me.expiresOn
    End Function

    Public Sub SetExpiryDate(ByVal value As DateTime)
        Me.expiresOn = value
    End Sub

    Public Function GetLicenseeName() As String
        Return Me.buyer
    End Function

    Public Sub SetLicenseeName(ByVal value As String)
        Me.buyer = value
    End Sub

    Public Function GetLicenseeCompany() As String
        Return Me.serialNumber
    End Function

    Public Sub SetLicenseeCompany(ByVal value As String)
        Me.serialNumber = value
    End Sub

    Public Function GetProductCode() As String
        Return Me.hash
    End Function

    Public Sub SetProductCode(ByVal value As String)
        Me.hash = value
    End Sub

    Public Function GetProductName() As String
        Return Me.email
    End Function

    Public Sub SetProductName(ByVal value As String)
        Me.email = value
    End Sub

    Public Function GetProductEdition() As String
        Return Me.company
    End Function

    Public Sub SetProductEdition(ByVal value As String)
        Me.company = value
    End Sub

    ''' <summary>
    ''' Fields are joined with semicolons in the order buyer, serialNumber, email, company, expiry,
    ''' expirationCode, hash, which differs from the XML element order. The signature covers exactly
    ''' these bytes, so changing the order, separator, date format or encoding makes every existing
    ''' signature fail. The expiry is always written as a four-digit year, two-digit month and
    ''' two-digit day joined by dashes, whatever form the XML used.
    ''' </summary>
    Public Function BuildSignedPayload() As Byte()
        Dim vals As StringBuilder = New StringBuilder(200)
        vals.Append(Me.buyer)
        vals.Append(";")
        vals.Append(Me.serialNumber)
        vals.Append(";")
        vals.Append(Me.email)
        vals.Append(";")
        vals.Append(Me.company)
        vals.Append(";")
        vals.Append(Format(Me.expiresOn, "yyyy-MM-dd"))
        vals.Append(";")
        vals.Append(Me.expirationCode)
        vals.Append(";")
        vals.Append(Me.hash)
        Return System.Text.Encoding.UTF8.GetBytes(vals.ToString())
    End Function

    ''' <summary>
    ''' Only a verified signature gives Licensed. Otherwise a new TrialLicense decides between
    ''' TrialExpired and Trial.
    ''' </summary>
    Public Sub UpdateStatus()
        If Me.VerifySignature() Then
            Me.status = LicensingStatus.Licensed
        Else
            ' Each call builds a new TrialLicense, whose constructor can show message boxes once
            ' the trial has ended.
            Dim e As New TrialLicense()
            If e.IsTrialExpired Then
                Me.status = LicensingStatus.TrialExpired
            Else
                Me.status = LicensingStatus.Trial
            End If
        End If
    End Sub

    ''' <summary>
    ''' The key from GetRegistrationKey replaces the provider's key; an empty key verifies nothing. The payload is then checked
    ''' with SHA1 against the Base64 signature, and malformed Base64 throws a FormatException that
    ''' is not caught here.
    ''' </summary>
    Public Function VerifySignature() As Boolean
        ' With no public key there is nothing to verify against, so nothing verifies.
        If Me.saved AndAlso Not String.IsNullOrEmpty(Me.GetRegistrationKey()) Then
            Me.rsaProvider.FromXmlString(Me.GetRegistrationKey())
            Dim sha As New System.Security.Cryptography.SHA1CryptoServiceProvider()
            Me.rsaProvider.FromXmlString(Me.GetRegistrationKey())
            ' Verification fails when any payload field differs from the signed values, including
            ' an expiry that parses to a different day.
            Return Me.rsaProvider.VerifyData(Me.BuildSignedPayload(), sha, System.Convert.FromBase64String(Me.signature))
        End If
        Return False
    End Function

    ''' <summary>
    ''' The raw text is read separately from parsing. licenseXml can therefore change even when
    ''' parsing fails, and it keeps its old value when the file cannot be read. If parsing fails,
    ''' fields read before the failing element stay overwritten.
    ''' </summary>
    Public Sub LoadFromFile(ByVal regfile As String)
        Try
            Me.licenseXml = File.ReadAllText(regfile)
        Catch e As Exception
        End Try
        Dim xml As XmlDocument = New XmlDocument()
        ' With no resolver, loading does not fetch external DTDs or entities.
        xml.XmlResolver = Nothing
        Try
            xml.Load(regfile)
            ' A missing /Tid root or a missing child element yields Nothing, and the InnerText
            ' access that follows throws into the catch below.
            Dim t As XmlNode = xml.SelectSingleNode("/Tid")
            Me.buyer = t.SelectSingleNode("Buyer").InnerText
            Me.serialNumber = t.SelectSingleNode("SerialNumber").InnerText
            Me.expirationCode = t.SelectSingleNode("ExpirationCode").InnerText
            Me.email = t.SelectSingleNode("Email").InnerText
            Me.company = t.SelectSingleNode("Company").InnerText
            Me.expiresOn = Me.ParseExpires(t.SelectSingleNode("ExpiresOn").InnerText)
            Me.hash = t.SelectSingleNode("Hash").InnerText
            Me.signature = t.SelectSingleNode("Signature").InnerText
            Me.saved = True
        Catch e As Exception


            ' Only the file loader reports failure to the user; the registry and string loaders
            ' fail silently.
            MessageBox.Show(StringDecryptor.GetString(262911245))

            Me.saved = False
        End Try

    End Sub
    Private Function GetRegistrationKey() As String
        Return StringDecryptor.GetString(262911939)
    End Function

    ''' <summary>
    ''' Reads the record from a value under the current user's hive at _regKey. A missing key sets
    ''' saved to False, and a missing value leaves sXml as Nothing, so LoadXml throws into the
    ''' catch.
    ''' </summary>
    Public Sub LoadFromRegistry()
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(_regKey, True)
            If key IsNot Nothing Then
                Dim sXml As String = CStr(key.GetValue(StringDecryptor.GetString(262911337)))
                Dim xml As XmlNode
                Dim doc As New XmlDocument()
                doc.XmlResolver = Nothing
                doc.LoadXml(sXml)
                xml = doc.SelectSingleNode("/Tid")
                Me.buyer = xml.SelectSingleNode("Buyer").InnerText
                Me.serialNumber = xml.SelectSingleNode("SerialNumber").InnerText
                Me.expirationCode = xml.SelectSingleNode("ExpirationCode").InnerText
                Me.email = xml.SelectSingleNode("Email").InnerText
                Me.company = xml.SelectSingleNode("Company").InnerText
                Me.expiresOn = Me.ParseExpires(xml.SelectSingleNode("ExpiresOn").InnerText)
                Me.hash = xml.SelectSingleNode("Hash").InnerText
                Me.signature = xml.SelectSingleNode("Signature").InnerText
                ' licenseXml is replaced only after every field has parsed, so a partial failure
                ' keeps the previous XML.
                Me.licenseXml = sXml
                Me.saved = True
            Else
                Me.saved = False
            End If
        Catch ex As Exception
            Me.saved = False
        End Try
    End Sub

    ''' <summary>
    ''' Used at runtime with the key saved at design time. Unlike the other loaders, it leaves
    ''' licenseXml unchanged.
    ''' </summary>
    Public Sub LoadFromXml(ByVal sXml As String)
        Try
            Dim xml As XmlNode
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            doc.LoadXml(sXml)
            xml = doc.SelectSingleNode("/Tid")
            Me.buyer = xml.SelectSingleNode("Buyer").InnerText
            Me.serialNumber = xml.SelectSingleNode("SerialNumber").InnerText
            Me.expirationCode = xml.SelectSingleNode("ExpirationCode").InnerText
            Me.email = xml.SelectSingleNode("Email").InnerText
            Me.company = xml.SelectSingleNode("Company").InnerText
            Me.expiresOn = Me.ParseExpires(xml.SelectSingleNode("ExpiresOn").InnerText)
            Me.hash = xml.SelectSingleNode("Hash").InnerText
            Me.signature = xml.SelectSingleNode("Signature").InnerText
            Me.saved = True
        Catch ex As Exception
            Me.saved = False
        End Try
    End Sub


    ''' <summary>
    ''' Expects day-month-year separated by dashes: the first part is the day, the second the month
    ''' and the third the year. Any other part count returns MinValue, and a non-numeric part makes
    ''' CInt throw, which the calling loader catches as a load failure. DateSerial rolls an
    ''' out-of-range day or month over into the next month or year instead of rejecting it.
    ''' </summary>
    Private Function ParseExpires(ByVal sExpires As String) As DateTime

        Dim s1 As String = sExpires
        Dim aDate() As String = s1.Split(New Char() {"-"c})

        If aDate.Length = 3 Then
            Return DateSerial(CInt(aDate(2)), CInt(aDate(1)), CInt(aDate(0)))
        End If

        Return DateTime.MinValue

    End Function
    ''' <summary>
    ''' Field initializers run in declaration order inside the constructor, so this lookup happens
    ''' when the singleton is first created.
    ''' </summary>
    Private _regKey As String = StringDecryptor.GetString(262911902)

    Private _keyString As String = String.Empty

    ''' <summary>
    ''' Returns _keyString, which is assigned only at its declaration, so the key is always empty.
    ''' </summary>
    Public Overrides ReadOnly Property LicenseKey() As String
        Get
            Return _keyString
        End Get
    End Property
    Public Overrides Sub Dispose()

    End Sub

End Class
