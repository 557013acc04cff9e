Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsWizardPage
    Inherits WizardViews.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsWizardPage))
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.HelpIcon = New System.Windows.Forms.PictureBox
        Me.HintLabel = New System.Windows.Forms.Label
        Me.SpecificUserRadio = New System.Windows.Forms.RadioButton
        Me.IntroLabel = New System.Windows.Forms.Label
        Me.DefaultUserRadio = New System.Windows.Forms.RadioButton
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CredentialsPanel = New System.Windows.Forms.Panel
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.UserSelectButton = New System.Windows.Forms.Button
        Me.UserComboBox = New System.Windows.Forms.ComboBox
        Me.UserLabel = New System.Windows.Forms.Label
        Me.HintTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContentPanel.SuspendLayout()
        CType(Me.HelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CredentialsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.HelpIcon)
        Me.ContentPanel.Controls.Add(Me.HintLabel)
        Me.ContentPanel.Controls.Add(Me.SpecificUserRadio)
        Me.ContentPanel.Controls.Add(Me.IntroLabel)
        Me.ContentPanel.Controls.Add(Me.DefaultUserRadio)
        Me.ContentPanel.Controls.Add(Me.DescriptionLabel)
        Me.ContentPanel.Controls.Add(Me.CredentialsPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = "pnlBase"
        Me.ContentPanel.Size = New System.Drawing.Size(630, 307)
        Me.ContentPanel.TabIndex = 0
        '
        'HelpIcon
        '
        Me.HelpIcon.Image = CType(resources.GetObject("uROeaZ.Image"), System.Drawing.Image)
        Me.HelpIcon.Location = New System.Drawing.Point(529, 110)
        Me.HelpIcon.Name = "pbUsercontexthelp"
        Me.HelpIcon.Size = New System.Drawing.Size(16, 16)
        Me.HelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpIcon.TabIndex = 63
        Me.HelpIcon.TabStop = False
        Me.HintTips.SetToolTip(Me.HelpIcon, "Refer the Help for more information")
        Me.HelpIcon.Visible = False
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(38, 233)
        Me.HintLabel.Name = "lblSetAdminNote"
        Me.HintLabel.Size = New System.Drawing.Size(529, 29)
        Me.HintLabel.TabIndex = 62
        Me.HintLabel.Text = "Note : Set Administrator rights to either the username specified above or the use" & _
            "r performing Migration Scheduling."
        '
        'SpecificUserRadio
        '
        Me.SpecificUserRadio.AutoSize = True
        Me.SpecificUserRadio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecificUserRadio.Location = New System.Drawing.Point(17, 56)
        Me.SpecificUserRadio.Name = "optUsercontext"
        Me.SpecificUserRadio.Size = New System.Drawing.Size(324, 17)
        Me.SpecificUserRadio.TabIndex = 57
        Me.SpecificUserRadio.Text = "Specify user context to perform Migration"
        Me.SpecificUserRadio.UseVisualStyleBackColor = True
        '
        'IntroLabel
        '
        Me.IntroLabel.Location = New System.Drawing.Point(38, 32)
        Me.IntroLabel.Name = "lblTextCurrent"
        Me.IntroLabel.Size = New System.Drawing.Size(495, 21)
        Me.IntroLabel.TabIndex = 56
        Me.IntroLabel.Text = "Migration will be performed with current user context."
        '
        'DefaultUserRadio
        '
        Me.DefaultUserRadio.Checked = True
        Me.DefaultUserRadio.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultUserRadio.Location = New System.Drawing.Point(17, 12)
        Me.DefaultUserRadio.Name = "optCurrentUsercontext"
        Me.DefaultUserRadio.Size = New System.Drawing.Size(463, 17)
        Me.DefaultUserRadio.TabIndex = 55
        Me.DefaultUserRadio.TabStop = True
        Me.DefaultUserRadio.Text = "Perform migration with current user context"
        Me.DefaultUserRadio.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.Location = New System.Drawing.Point(38, 76)
        Me.DescriptionLabel.Name = "lblTextMigrationuserContext"
        Me.DescriptionLabel.Size = New System.Drawing.Size(502, 40)
        Me.DescriptionLabel.TabIndex = 59
        Me.DescriptionLabel.Text = "If the user context in destination server is not properly set then the migration " & _
            "tasks will be failed. So, set the user context in destination server to perform " & _
            "the migration tasks."
        '
        'CredentialsPanel
        '
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.UserSelectButton)
        Me.CredentialsPanel.Controls.Add(Me.UserComboBox)
        Me.CredentialsPanel.Controls.Add(Me.UserLabel)
        Me.CredentialsPanel.Enabled = False
        Me.CredentialsPanel.Location = New System.Drawing.Point(55, 129)
        Me.CredentialsPanel.Name = "pnlPanelUsercontext"
        Me.CredentialsPanel.Size = New System.Drawing.Size(471, 83)
        Me.CredentialsPanel.TabIndex = 58
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(79, 29)
        Me.UserNameLabel.Name = "lblTextPasssword"
        Me.UserNameLabel.Size = New System.Drawing.Size(259, 13)
        Me.UserNameLabel.TabIndex = 46
        Me.UserNameLabel.Text = "(Enter the password if you do not choose from the above list)"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(82, 53)
        Me.PasswordTextBox.Name = "txtPassword"
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 21)
        Me.PasswordTextBox.TabIndex = 45
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(5, 56)
        Me.PasswordLabel.Name = "lblPassword"
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 13)
        Me.PasswordLabel.TabIndex = 44
        Me.PasswordLabel.Text = "Password"
        '
        'UserSelectButton
        '
        Me.UserSelectButton.Location = New System.Drawing.Point(333, 2)
        Me.UserSelectButton.Name = "btnRefresh"
        Me.UserSelectButton.Size = New System.Drawing.Size(28, 23)
        Me.UserSelectButton.TabIndex = 3
        Me.UserSelectButton.Text = ".."
        Me.UserSelectButton.UseVisualStyleBackColor = True
        '
        'UserComboBox
        '
        Me.UserComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UserComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.UserComboBox.FormattingEnabled = True
        Me.UserComboBox.Location = New System.Drawing.Point(82, 3)
        Me.UserComboBox.Name = "cboUserName"
        Me.UserComboBox.Size = New System.Drawing.Size(247, 21)
        Me.UserComboBox.TabIndex = 1
        '
        'UserLabel
        '
        Me.UserLabel.AutoSize = True
        Me.UserLabel.Location = New System.Drawing.Point(5, 7)
        Me.UserLabel.Name = "lblUserName"
        Me.UserLabel.Size = New System.Drawing.Size(62, 13)
        Me.UserLabel.TabIndex = 0
        Me.UserLabel.Text = "Username"
        '
        'CredentialsWizardPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.SetCaption(MessageText.PageCaption())
        Me.Name = "UserContext"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetDescription(MessageText.PageDescription())
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        CType(Me.HelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Private WithEvents SpecificUserRadio As System.Windows.Forms.RadioButton
    Friend WithEvents IntroLabel As System.Windows.Forms.Label
    Private WithEvents DefaultUserRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UserSelectButton As System.Windows.Forms.Button
    Friend WithEvents UserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HintTips As System.Windows.Forms.ToolTip
End Class
End Namespace
