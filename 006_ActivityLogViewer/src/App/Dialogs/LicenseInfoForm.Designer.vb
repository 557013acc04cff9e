Namespace App.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseInfoForm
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
        Me.LicenseInfoBox = New System.Windows.Forms.TextBox()
        Me.AgreementButton = New System.Windows.Forms.Button()
        Me.CopyRightLabel = New System.Windows.Forms.Label()
        Me.HeaderGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProductBannerLabel = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.UpgradeButton = New System.Windows.Forms.Button()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.LicenseTextBox = New System.Windows.Forms.RichTextBox()
        Me.ProgramFilesLabel = New System.Windows.Forms.Label()
        Me.ProgramDataLabel = New System.Windows.Forms.Label()
        Me.ProgramFilesBox = New System.Windows.Forms.TextBox()
        Me.ProgramDataBox = New System.Windows.Forms.TextBox()
        Me.ActionPanel.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LicenseInfoBox
        '
        Me.LicenseInfoBox.Location = New System.Drawing.Point(75, 130)
        Me.LicenseInfoBox.Multiline = True
        Me.LicenseInfoBox.Name = StringTable.Text16342L30()
        Me.LicenseInfoBox.ReadOnly = True
        Me.LicenseInfoBox.Size = New System.Drawing.Size(387, 113)
        Me.LicenseInfoBox.TabIndex = 8
        Me.LicenseInfoBox.TabStop = False
        '
        'AgreementButton
        '
        Me.AgreementButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AgreementButton.Location = New System.Drawing.Point(322, 248)
        Me.AgreementButton.Name = StringTable.Text16000L38()
        Me.AgreementButton.Size = New System.Drawing.Size(140, 23)
        Me.AgreementButton.TabIndex = 10
        Me.AgreementButton.Text = StringTable.Text15158L42()
        '
        'CopyRightLabel
        '
        Me.CopyRightLabel.Location = New System.Drawing.Point(73, 96)
        Me.CopyRightLabel.Name = StringTable.Text14760L24()
        Me.CopyRightLabel.Size = New System.Drawing.Size(389, 29)
        Me.CopyRightLabel.TabIndex = 7
        '
        'HeaderGroupBox
        '
        Me.HeaderGroupBox.Location = New System.Drawing.Point(-3, 46)
        Me.HeaderGroupBox.Name = StringTable.Text14490L18()
        Me.HeaderGroupBox.Size = New System.Drawing.Size(476, 3)
        Me.HeaderGroupBox.TabIndex = 2
        Me.HeaderGroupBox.TabStop = False
        Me.HeaderGroupBox.Text = StringTable.Text14490L18()
        '
        'ProductBannerLabel
        '
        Me.ProductBannerLabel.Font = New System.Drawing.Font(StringTable.Text14374L12(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductBannerLabel.Location = New System.Drawing.Point(1, 2)
        Me.ProductBannerLabel.Name = StringTable.Text14112L32()
        Me.ProductBannerLabel.Size = New System.Drawing.Size(447, 44)
        Me.ProductBannerLabel.TabIndex = 1
        '
        'RegisterButton
        '
        Me.RegisterButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RegisterButton.Location = New System.Drawing.Point(84, 8)
        Me.RegisterButton.Name = StringTable.Text13476L22()
        Me.RegisterButton.Size = New System.Drawing.Size(75, 23)
        Me.RegisterButton.TabIndex = 2
        Me.RegisterButton.Tag = StringTable.Text13016L42()
        Me.RegisterButton.Text = StringTable.Text12276L24()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(389, 8)
        Me.CloseButton.Name = StringTable.Text11784L16()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = StringTable.Text11568L12()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.RegisterButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Controls.Add(Me.SeparatorGroupBox)
        Me.ActionPanel.Controls.Add(Me.UpgradeButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 274)
        Me.ActionPanel.Name = StringTable.Text4192L22()
        Me.ActionPanel.Size = New System.Drawing.Size(470, 36)
        Me.ActionPanel.TabIndex = 0
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.SeparatorGroupBox.Name = StringTable.Text10678L8()
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(470, 3)
        Me.SeparatorGroupBox.TabIndex = 0
        Me.SeparatorGroupBox.TabStop = False
        Me.SeparatorGroupBox.Text = StringTable.Text14490L18()
        '
        'UpgradeButton
        '
        Me.UpgradeButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UpgradeButton.Location = New System.Drawing.Point(5, 8)
        Me.UpgradeButton.Name = StringTable.Text9146L20()
        Me.UpgradeButton.Size = New System.Drawing.Size(75, 23)
        Me.UpgradeButton.TabIndex = 1
        Me.UpgradeButton.Tag = StringTable.Text13016L42()
        Me.UpgradeButton.Text = StringTable.Text10184L22()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Location = New System.Drawing.Point(5, 96)
        Me.LogoPictureBox.Name = StringTable.Text3016L22()
        Me.LogoPictureBox.Size = New System.Drawing.Size(62, 61)
        Me.LogoPictureBox.TabIndex = 17
        Me.LogoPictureBox.TabStop = False
        '
        'LicenseTextBox
        '
        Me.LicenseTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.LicenseTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LicenseTextBox.Location = New System.Drawing.Point(79, 133)
        Me.LicenseTextBox.Name = StringTable.Text9558L28()
        Me.LicenseTextBox.ReadOnly = True
        Me.LicenseTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.LicenseTextBox.Size = New System.Drawing.Size(379, 106)
        Me.LicenseTextBox.TabIndex = 9
        Me.LicenseTextBox.Text = ""
        '
        'ProgramFilesLabel
        '
        Me.ProgramFilesLabel.AutoSize = True
        Me.ProgramFilesLabel.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramFilesLabel.Location = New System.Drawing.Point(2, 53)
        Me.ProgramFilesLabel.Name = StringTable.Text7040L12()
        Me.ProgramFilesLabel.Size = New System.Drawing.Size(97, 13)
        Me.ProgramFilesLabel.TabIndex = 3
        Me.ProgramFilesLabel.Text = StringTable.Text9086L30()
        '
        'ProgramDataLabel
        '
        Me.ProgramDataLabel.AutoSize = True
        Me.ProgramDataLabel.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgramDataLabel.Location = New System.Drawing.Point(2, 72)
        Me.ProgramDataLabel.Name = StringTable.Text8250L12()
        Me.ProgramDataLabel.Size = New System.Drawing.Size(103, 13)
        Me.ProgramDataLabel.TabIndex = 5
        Me.ProgramDataLabel.Text = StringTable.Text8166L34()
        '
        'ProgramFilesBox
        '
        Me.ProgramFilesBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramFilesBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramFilesBox.Location = New System.Drawing.Point(111, 52)
        Me.ProgramFilesBox.Name = StringTable.Text7340L30()
        Me.ProgramFilesBox.ReadOnly = True
        Me.ProgramFilesBox.Size = New System.Drawing.Size(351, 14)
        Me.ProgramFilesBox.TabIndex = 4
        '
        'ProgramDataBox
        '
        Me.ProgramDataBox.BackColor = System.Drawing.SystemColors.Control
        Me.ProgramDataBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgramDataBox.Location = New System.Drawing.Point(111, 72)
        Me.ProgramDataBox.Name = StringTable.Text6810L36()
        Me.ProgramDataBox.ReadOnly = True
        Me.ProgramDataBox.Size = New System.Drawing.Size(351, 14)
        Me.ProgramDataBox.TabIndex = 6
        '
        'LicenseInfoForm
        '
        Me.AcceptButton = Me.CloseButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(470, 310)
        Me.Controls.Add(Me.ProgramDataBox)
        Me.Controls.Add(Me.ProgramFilesBox)
        Me.Controls.Add(Me.ProgramDataLabel)
        Me.Controls.Add(Me.ProgramFilesLabel)
        Me.Controls.Add(Me.LicenseTextBox)
        Me.Controls.Add(Me.LicenseInfoBox)
        Me.Controls.Add(Me.AgreementButton)
        Me.Controls.Add(Me.CopyRightLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.HeaderGroupBox)
        Me.Controls.Add(Me.ProductBannerLabel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.Text6398L22()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.Text6398L22()
        Me.ActionPanel.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LicenseInfoBox As System.Windows.Forms.TextBox
    Friend WithEvents AgreementButton As System.Windows.Forms.Button
    Friend WithEvents CopyRightLabel As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ProductBannerLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UpgradeButton As System.Windows.Forms.Button
    Friend WithEvents LicenseTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ProgramFilesLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramDataLabel As System.Windows.Forms.Label
    Friend WithEvents ProgramFilesBox As System.Windows.Forms.TextBox
    Friend WithEvents ProgramDataBox As System.Windows.Forms.TextBox
End Class
End Namespace
