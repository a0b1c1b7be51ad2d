' Supplies the shared ProductLicense to the component licensing system and checks it at most once
' per process by testing for the None status. At design time the record comes from the registry,
' and a licensed record's XML is saved into the license context. At runtime the record is rebuilt
' from that saved key. Trial states prompt the user instead of throwing, and the singleton is
' returned in every case.
Imports System.ComponentModel
Imports Dalletro.Forms.Licensing

Friend Class ProductLicenseProvider
    Inherits LicenseProvider

    Public Overrides Function GetLicense(ByVal context As System.ComponentModel.LicenseContext, ByVal type As System.Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License
        Dim l As ProductLicense = ProductLicense.GetInstance()
        If context.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime Then
            If l.GetStatus() = LicensingStatus.None Then
                l.LoadFromRegistry()
                l.UpdateStatus()
                Select Case l.GetStatus()
                    Case LicensingStatus.Licensed
                        ' Saving the XML here is what lets the runtime branch below find it
                        ' through GetSavedLicenseKey.
                        context.SetSavedLicenseKey(type, l.GetLicenseXml())
                    Case LicensingStatus.TrialExpired
                        If MessageBox.Show(StringDecryptor.GetString(262911355), StringDecryptor.GetString(262911387), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            Using iDialog As FormInstallLicense = New FormInstallLicense()
                                iDialog.ShowDialog()
                                ' Status is read again after the dialog closes, and the key is
                                ' saved only if the singleton has become Licensed by then.
                                If l.GetStatus() = LicensingStatus.Licensed Then
                                    context.SetSavedLicenseKey(type, l.GetLicenseXml())
                                End If
                            End Using
                        End If
                    Case LicensingStatus.Trial
                        If MessageBox.Show(StringDecryptor.GetString(262911474), StringDecryptor.GetString(262911387), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' Unlike the expired case, no key is saved after this dialog.
                            Using iDialog As FormInstallLicense = New FormInstallLicense()
                                iDialog.ShowDialog()
                            End Using
                        End If
                End Select
            End If
        Else
            If l.GetStatus() = LicensingStatus.None Then
                ' With no saved key, nothing is loaded and UpdateStatus checks the record's
                ' initial, empty fields.
                Dim licenseKey As String = context.GetSavedLicenseKey(type, Nothing)
                If Not String.IsNullOrEmpty(licenseKey) Then
                    l.LoadFromXml(licenseKey)
                End If
                l.UpdateStatus()
                If l.GetStatus() = LicensingStatus.TrialExpired Then
                    ' The Yes/No answer is not used, and the singleton is still returned
                    ' afterwards.
                    MessageBox.Show(StringDecryptor.GetString(262910984), StringDecryptor.GetString(262911387), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                End If
            End If
        End If
        Return l


    End Function
End Class
