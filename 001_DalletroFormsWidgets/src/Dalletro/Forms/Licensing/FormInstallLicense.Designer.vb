Imports Dalletro.Forms.Widgets
Namespace Global.Dalletro.Forms.Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInstallLicense
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInstallLicense))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.WebsiteLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SelectLicenseButton = New System.Windows.Forms.Button()
        Me.LicenseFileTextBox = New System.Windows.Forms.TextBox()
        Me.LicenseInfoGroupBox = New System.Windows.Forms.GroupBox()
        Me.LicenseTypeLabel = New System.Windows.Forms.Label()
        Me.ProductVersionLabel = New System.Windows.Forms.Label()
        Me.PurchaseDateLabel = New System.Windows.Forms.Label()
        Me.EmailLabel = New System.Windows.Forms.Label()
        Me.LicenseeLabel = New System.Windows.Forms.Label()
        Me.ProductLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SeparatorLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LicenseInfoGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.WebsiteLinkLabel)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(423, 52)
        Me.Panel1.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(32, 30)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Version Information >>"
        '
        'WebsiteLinkLabel
        '
        Me.WebsiteLinkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WebsiteLinkLabel.Image = CType(resources.GetObject("LinkLabel_Website.Image"), System.Drawing.Image)
        Me.WebsiteLinkLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.WebsiteLinkLabel.Location = New System.Drawing.Point(153, 29)
        Me.WebsiteLinkLabel.Name = "LinkLabel_Website"
        Me.WebsiteLinkLabel.Size = New System.Drawing.Size(154, 14)
        Me.WebsiteLinkLabel.TabIndex = 2
        Me.WebsiteLinkLabel.TabStop = True
        Me.WebsiteLinkLabel.Text = "http://www.dalletro.example"
        Me.WebsiteLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(327, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Dalletro .NET Framework Components and UI Library"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(7, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(21, 20)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Licence File:"
        '
        'SelectLicenseButton
        '
        Me.SelectLicenseButton.Image = CType(resources.GetObject("Button_SelectLicenseFile.Image"), System.Drawing.Image)
        Me.SelectLicenseButton.Location = New System.Drawing.Point(384, 58)
        Me.SelectLicenseButton.Name = "Button_SelectLicenseFile"
        Me.SelectLicenseButton.Size = New System.Drawing.Size(28, 25)
        Me.SelectLicenseButton.TabIndex = 2
        Me.SelectLicenseButton.UseVisualStyleBackColor = True
        '
        'LicenseFileTextBox
        '
        Me.LicenseFileTextBox.Location = New System.Drawing.Point(87, 61)
        Me.LicenseFileTextBox.Name = "TextBox_LicenseFile"
        Me.LicenseFileTextBox.ReadOnly = True
        Me.LicenseFileTextBox.Size = New System.Drawing.Size(291, 21)
        Me.LicenseFileTextBox.TabIndex = 3
        '
        'LicenseInfoGroupBox
        '
        Me.LicenseInfoGroupBox.Controls.Add(Me.LicenseTypeLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.ProductVersionLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.PurchaseDateLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.EmailLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.LicenseeLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.ProductLabel)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label8)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label7)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label6)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label5)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label4)
        Me.LicenseInfoGroupBox.Controls.Add(Me.Label3)
        Me.LicenseInfoGroupBox.Location = New System.Drawing.Point(12, 87)
        Me.LicenseInfoGroupBox.Name = "GroupBox_LicenseInfo"
        Me.LicenseInfoGroupBox.Size = New System.Drawing.Size(399, 116)
        Me.LicenseInfoGroupBox.TabIndex = 4
        Me.LicenseInfoGroupBox.TabStop = False
        Me.LicenseInfoGroupBox.Text = "Selected Licence Information"
        '
        'LicenseTypeLabel
        '
        Me.LicenseTypeLabel.AutoSize = True
        Me.LicenseTypeLabel.Location = New System.Drawing.Point(334, 88)
        Me.LicenseTypeLabel.Name = "Label_LicenseType"
        Me.LicenseTypeLabel.Size = New System.Drawing.Size(13, 13)
        Me.LicenseTypeLabel.TabIndex = 11
        Me.LicenseTypeLabel.Text = "0"
        '
        'ProductVersionLabel
        '
        Me.ProductVersionLabel.AutoSize = True
        Me.ProductVersionLabel.Location = New System.Drawing.Point(309, 16)
        Me.ProductVersionLabel.Name = "Label_ProductVersion"
        Me.ProductVersionLabel.Size = New System.Drawing.Size(13, 13)
        Me.ProductVersionLabel.TabIndex = 10
        Me.ProductVersionLabel.Text = "0"
        '
        'PurchaseDateLabel
        '
        Me.PurchaseDateLabel.AutoSize = True
        Me.PurchaseDateLabel.Location = New System.Drawing.Point(104, 88)
        Me.PurchaseDateLabel.Name = "Label_PurchaseDate"
        Me.PurchaseDateLabel.Size = New System.Drawing.Size(13, 13)
        Me.PurchaseDateLabel.TabIndex = 9
        Me.PurchaseDateLabel.Text = "0"
        '
        'EmailLabel
        '
        Me.EmailLabel.AutoSize = True
        Me.EmailLabel.Location = New System.Drawing.Point(78, 64)
        Me.EmailLabel.Name = "Label_Email"
        Me.EmailLabel.Size = New System.Drawing.Size(13, 13)
        Me.EmailLabel.TabIndex = 8
        Me.EmailLabel.Text = "0"
        '
        'LicenseeLabel
        '
        Me.LicenseeLabel.AutoSize = True
        Me.LicenseeLabel.Location = New System.Drawing.Point(78, 40)
        Me.LicenseeLabel.Name = "Label_Licensee"
        Me.LicenseeLabel.Size = New System.Drawing.Size(13, 13)
        Me.LicenseeLabel.TabIndex = 7
        Me.LicenseeLabel.Text = "0"
        '
        'ProductLabel
        '
        Me.ProductLabel.AutoSize = True
        Me.ProductLabel.Location = New System.Drawing.Point(78, 16)
        Me.ProductLabel.Name = "Label_Product"
        Me.ProductLabel.Size = New System.Drawing.Size(13, 13)
        Me.ProductLabel.TabIndex = 6
        Me.ProductLabel.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(252, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Product Version:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Product / Service:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Entity:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Issue Date:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(252, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Lic. Type:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Licensee:"
        '
        'SeparatorLabel
        '
        Me.SeparatorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SeparatorLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeparatorLabel.Location = New System.Drawing.Point(0, 52)
        Me.SeparatorLabel.Name = "Label_Separator"
        Me.SeparatorLabel.Size = New System.Drawing.Size(423, 2)
        Me.SeparatorLabel.TabIndex = 5
        '
        'FormInstallLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 215)
        Me.Controls.Add(Me.SeparatorLabel)
        Me.Controls.Add(Me.LicenseInfoGroupBox)
        Me.Controls.Add(Me.LicenseFileTextBox)
        Me.Controls.Add(Me.SelectLicenseButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormInstallLicense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dalletro Component Library Licensing Information"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LicenseInfoGroupBox.ResumeLayout(False)
        Me.LicenseInfoGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SelectLicenseButton As System.Windows.Forms.Button
    Friend WithEvents LicenseFileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenseInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SeparatorLabel As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ProductVersionLabel As System.Windows.Forms.Label
    Friend WithEvents PurchaseDateLabel As System.Windows.Forms.Label
    Friend WithEvents EmailLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseeLabel As System.Windows.Forms.Label
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents WebsiteLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
End Namespace
