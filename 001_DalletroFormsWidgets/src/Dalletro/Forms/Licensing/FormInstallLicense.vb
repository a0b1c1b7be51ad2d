Imports Dalletro.Forms.Widgets
Imports Microsoft.Win32
Imports System.IO

Namespace Global.Dalletro.Forms.Licensing
Public Class FormInstallLicense
    ''' <summary>
    ''' Relative to HKEY_CURRENT_USER, so an installed licence applies only to the user who
    ''' installed it.
    ''' </summary>
    Dim _keyPath As String = "Widgets\License Settings"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The designer gives every value label the text "0", so "0" in ProductLabel means nothing has
    ''' filled them yet. If LoadFromLicense runs before the form is shown, its values survive this
    ''' blanking.
    ''' </summary>
    Private Sub _LabelsToBlank(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the form label text
        If Me.ProductLabel.Text = "0" Then
            Me.ProductLabel.Text = String.Empty
            Me.ProductVersionLabel.Text = String.Empty
            Me.LicenseeLabel.Text = String.Empty
            Me.EmailLabel.Text = String.Empty
            Me.PurchaseDateLabel.Text = String.Empty
            Me.LicenseTypeLabel.Text = String.Empty
        End If
    End Sub

    'loads the form data
    Public Sub LoadFromLicense()
        'get the current license
        Dim l As ProductLicense = ProductLicense.GetInstance()

        ' When not licensed, the labels keep whatever they already show.
        If l.GetStatus() = LicensingStatus.Licensed Then
            Me.ProductLabel.Text = l.GetLicenseeName()
            Me.ProductVersionLabel.Text = l.GetLicenseeCompany()
            Me.LicenseeLabel.Text = l.GetProductName()
            Me.EmailLabel.Text = l.GetProductEdition()
            Me.PurchaseDateLabel.Text = CStr(l.GetExpiryDate())
            Me.LicenseTypeLabel.Text = l.GetLicenseId()
        End If
    End Sub

    'ask user to find the XML license file
    Private Sub sub_SelectLicenseFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectLicenseButton.Click
        Using d As New OpenFileDialog
            Dim lic As ProductLicense = ProductLicense.GetInstance()

            'configure the dialog
            d.Filter = "License Files|*.lic|All Files|*.*"
            d.Multiselect = False

            If d.ShowDialog = DialogResult.OK Then
                'load this file path to the textbox
                Me.LicenseFileTextBox.Text = d.FileName
                ' The path stays in the text box even if the file fails verification.
                lic.LoadFromFile(d.FileName)

                ' Only a file whose signature verifies is written to the registry.
                If lic.VerifySignature() Then
                    'populate form labels
                    Me.ProductLabel.Text = lic.GetLicenseeName()
                    Me.ProductVersionLabel.Text = lic.GetLicenseeCompany()
                    Me.LicenseeLabel.Text = lic.GetProductName()
                    Me.EmailLabel.Text = lic.GetProductEdition()
                    Me.PurchaseDateLabel.Text = CStr(lic.GetExpiryDate())
                    Me.LicenseTypeLabel.Text = lic.GetLicenseId()

                    'fetch the XML and add a new registry key
                    _AddLicenseToKey(d.FileName)

                Else
                    MessageBox.Show("The file selected is not a valid or recognised license file!", "Invalid File", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End If

            End If
        End Using

    End Sub

    'Adds current license to registry key
    Private Sub _AddLicenseToKey(ByVal licenseFile As String)
        Dim rKey As RegistryKey
        Dim licenseText As String

        'opens the registry key
        Try
            'load the file
            licenseText = File.ReadAllText(licenseFile)

            'add licence file to KeyPath
            rKey = Registry.CurrentUser.OpenSubKey(_keyPath, True)

            ' OpenSubKey gives Nothing when the key is absent, and CreateSubKey then builds the
            ' whole path writable. Each install overwrites the single "License File" value.
            If rKey Is Nothing Then
                rKey = Registry.CurrentUser.CreateSubKey(_keyPath)
            End If

            'write the new licence file
            rKey.SetValue("License File", licenseText)

        Catch ex As Exception
            ' Read and registry failures both end here and are not rethrown, so the caller cannot
            ' tell the install failed.
            MessageBox.Show("Could not install the new license on this computer. Check if you have the correct local privileges.", "Installation Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    'Launch Dalletro website
    Private Sub LinkLabel_Website_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebsiteLinkLabel.LinkClicked
        ' This must match the link label's text.
        Dim info As New ProcessStartInfo("http://www.dalletro.example")
        Dim p As New Process
        p.StartInfo = info
        p.Start()
    End Sub
End Class
End Namespace
