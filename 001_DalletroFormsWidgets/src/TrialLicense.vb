' License object that marks itself expired when the current date is past a fixed cutoff, checked
' once in its constructor. The first expired instance in the process shows a Yes/No notice and, on
' Yes, passes a stored string to Process.Start. The shared noticed flag then makes every later
' expired instance show the assembly's Guid attribute value instead. ProductLicense.UpdateStatus
' creates a new instance on each check that fails verification.
Imports System.ComponentModel

Friend Class TrialLicense
    Inherits License

    Private expired As Boolean = False
    Private Shared noticed As Boolean

    Public Sub New()

        If Now.Date > DateSerial(2008, 9, 30) Then
            Me.expired = True
        End If
        If Me.expired Then
            If Not TrialLicense.noticed Then
                If MessageBox.Show(StringDecryptor.GetString(262911763), StringDecryptor.GetString(262911919), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    Process.Start(StringDecryptor.GetString(262911874))
                End If
                TrialLicense.noticed = True
            Else
                Dim attributes As Object() = System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes(GetType(System.Runtime.InteropServices.GuidAttribute), False)
                If attributes.Length > 0 Then
                    MessageBox.Show(DirectCast(attributes(0), System.Runtime.InteropServices.GuidAttribute).Value)
                End If
            End If
        End If
    End Sub

    Public Overrides Sub Dispose()

    End Sub

    Public Function IsTrialExpired() As Boolean
        Return Me.expired
    End Function

    Public Overrides ReadOnly Property LicenseKey() As String
        Get
            Return String.Empty
        End Get
    End Property

End Class
