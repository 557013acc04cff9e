Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunAsPasswordDialog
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
        Me.PasswordBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UserNameBox = New System.Windows.Forms.TextBox()
        Me.RunAsLabel = New System.Windows.Forms.Label()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ConfirmPasswordBox = New System.Windows.Forms.TextBox()
        Me.ConfirmPasswordLabel = New System.Windows.Forms.Label()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PasswordBox
        '
        Me.PasswordBox.Location = New System.Drawing.Point(112, 97)
        Me.PasswordBox.Name = Global.ExportWizard.Strings2.GetPasswordBoxName()
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(210, 21)
        Me.PasswordBox.TabIndex = 4
        Me.PasswordBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(10, 97)
        Me.PasswordLabel.Name = Global.ExportWizard.Strings2.GetPasswordLabelName()
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 3
        Me.PasswordLabel.Text = Global.ExportWizard.Strings2.GetPasswordLabelText()
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UserNameBox
        '
        Me.UserNameBox.Location = New System.Drawing.Point(112, 69)
        Me.UserNameBox.Name = Global.ExportWizard.Strings2.GetUserNameBoxName()
        Me.UserNameBox.Size = New System.Drawing.Size(210, 21)
        Me.UserNameBox.TabIndex = 2
        '
        'RunAsLabel
        '
        Me.RunAsLabel.AutoSize = True
        Me.RunAsLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RunAsLabel.Location = New System.Drawing.Point(10, 69)
        Me.RunAsLabel.Name = Global.ExportWizard.Strings2.GetRunAsLabelName()
        Me.RunAsLabel.Size = New System.Drawing.Size(62, 13)
        Me.RunAsLabel.TabIndex = 1
        Me.RunAsLabel.Text = Global.ExportWizard.Strings2.GetRunAsLabelText()
        Me.RunAsLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = Global.ExportWizard.Strings2.GetSeparatorName()
        Me.Seperator1.Size = New System.Drawing.Size(334, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 52)
        Me.Sep1.Name = Global.ExportWizard.Strings2.GetBannerSeparatorName()
        Me.Sep1.Size = New System.Drawing.Size(334, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = Global.ExportWizard.Strings2.GetActionSeparatorName()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(252, 8)
        Me.cmdCancel.Name = Global.ExportWizard.Strings2.GetCancelButtonName()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = Global.ExportWizard.Strings2.GetCancelButtonText()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Global.ExportWizard.Strings2.GetBannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(334, 56)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 7)
        Me.BannerLabel.Name = Global.ExportWizard.Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(328, 42)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Global.ExportWizard.Strings2.GetBannerLabelText()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(172, 8)
        Me.cmdOK.Name = Global.ExportWizard.Strings2.GetOkButtonName()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = Global.ExportWizard.Strings2.GetOkButtonText()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 157)
        Me.ActionPanel.Name = Global.ExportWizard.Strings2.GetActionPanelName()
        Me.ActionPanel.Size = New System.Drawing.Size(334, 36)
        Me.ActionPanel.TabIndex = 7
        '
        'ConfirmPasswordBox
        '
        Me.ConfirmPasswordBox.Location = New System.Drawing.Point(112, 124)
        Me.ConfirmPasswordBox.Name = Global.ExportWizard.Strings2.GetConfirmPasswordBoxName()
        Me.ConfirmPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ConfirmPasswordBox.Size = New System.Drawing.Size(210, 21)
        Me.ConfirmPasswordBox.TabIndex = 6
        Me.ConfirmPasswordBox.UseSystemPasswordChar = True
        '
        'ConfirmPasswordLabel
        '
        Me.ConfirmPasswordLabel.AutoSize = True
        Me.ConfirmPasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConfirmPasswordLabel.Location = New System.Drawing.Point(10, 124)
        Me.ConfirmPasswordLabel.Name = Global.ExportWizard.Strings2.GetConfirmPasswordLabelName()
        Me.ConfirmPasswordLabel.Size = New System.Drawing.Size(97, 13)
        Me.ConfirmPasswordLabel.TabIndex = 5
        Me.ConfirmPasswordLabel.Text = Global.ExportWizard.Strings2.GetConfirmPasswordLabelText()
        Me.ConfirmPasswordLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RunAsPasswordDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(334, 193)
        Me.Controls.Add(Me.ConfirmPasswordBox)
        Me.Controls.Add(Me.ConfirmPasswordLabel)
        Me.Controls.Add(Me.PasswordBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UserNameBox)
        Me.Controls.Add(Me.RunAsLabel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.ExportWizard.Strings2.GetFormName()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.ExportWizard.Strings2.GetFormText()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameBox As System.Windows.Forms.TextBox
    Friend WithEvents RunAsLabel As System.Windows.Forms.Label
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ConfirmPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmPasswordLabel As System.Windows.Forms.Label

End Class
End Namespace
