<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend NotInheritable Class TooltipEditorForm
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
        Me.Panel_Header = New System.Windows.Forms.Panel()
        Me.Label_HeaderDescription = New System.Windows.Forms.Label()
        Me.Label_FooterSeparator = New System.Windows.Forms.Label()
        Me.Button_Ok = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.CheckBox_HasTip = New System.Windows.Forms.CheckBox()
        Me.Panel_Header.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Header
        '
        Me.Panel_Header.BackColor = System.Drawing.Color.White
        Me.Panel_Header.Controls.Add(Me.Label_HeaderDescription)
        Me.Panel_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Header.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Header.Name = "Panel_Header"
        Me.Panel_Header.Size = New System.Drawing.Size(281, 30)
        Me.Panel_Header.TabIndex = 0
        '
        'Label_HeaderDescription
        '
        Me.Label_HeaderDescription.AutoSize = True
        Me.Label_HeaderDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_HeaderDescription.Location = New System.Drawing.Point(12, 9)
        Me.Label_HeaderDescription.Name = "Label_HeaderDescription"
        Me.Label_HeaderDescription.Size = New System.Drawing.Size(192, 13)
        Me.Label_HeaderDescription.TabIndex = 0
        Me.Label_HeaderDescription.Text = "Edit ToolTip"
        '
        'Label_FooterSeparator
        '
        Me.Label_FooterSeparator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_FooterSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_FooterSeparator.Location = New System.Drawing.Point(-106, 64)
        Me.Label_FooterSeparator.Name = "Label_FooterSeparator"
        Me.Label_FooterSeparator.Size = New System.Drawing.Size(387, 2)
        Me.Label_FooterSeparator.TabIndex = 6
        '
        'Button_Ok
        '
        Me.Button_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_Ok.Location = New System.Drawing.Point(194, 71)
        Me.Button_Ok.Name = "Button_Ok"
        Me.Button_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Button_Ok.TabIndex = 7
        Me.Button_Ok.Text = "OK"
        Me.Button_Ok.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Location = New System.Drawing.Point(113, 71)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 8
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'CheckBox_HasTip
        '
        Me.CheckBox_HasTip.AutoSize = True
        Me.CheckBox_HasTip.Location = New System.Drawing.Point(15, 36)
        Me.CheckBox_HasTip.Name = "CheckBox_HasTip"
        Me.CheckBox_HasTip.Size = New System.Drawing.Size(169, 17)
        Me.CheckBox_HasTip.TabIndex = 9
        Me.CheckBox_HasTip.Text = "Show ToolTip on Show Help"
        Me.CheckBox_HasTip.UseVisualStyleBackColor = True
        '
        'TooltipEditorForm
        '
        Me.AcceptButton = Me.Button_Ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button_Cancel
        Me.ClientSize = New System.Drawing.Size(281, 99)
        Me.Controls.Add(Me.CheckBox_HasTip)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Ok)
        Me.Controls.Add(Me.Label_FooterSeparator)
        Me.Controls.Add(Me.Panel_Header)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_EditToolTip"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_Edit_BulletItem"
        Me.Panel_Header.ResumeLayout(False)
        Me.Panel_Header.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Header As System.Windows.Forms.Panel
    Friend WithEvents Label_HeaderDescription As System.Windows.Forms.Label
    Friend WithEvents Label_FooterSeparator As System.Windows.Forms.Label
    Friend WithEvents Button_Ok As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents CheckBox_HasTip As System.Windows.Forms.CheckBox
End Class
