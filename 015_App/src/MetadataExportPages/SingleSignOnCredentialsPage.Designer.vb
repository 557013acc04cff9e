Namespace MetadataExportPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingleSignOnCredentialsPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.SingleSignOnDescriptionLabel = New System.Windows.Forms.Label
        Me.IsOnlineCheckBox = New System.Windows.Forms.RadioButton
        Me.CredentialsLabel = New System.Windows.Forms.Label
        Me.UseStoredProfileOption = New System.Windows.Forms.RadioButton
        Me.StoredProfilePanel = New System.Windows.Forms.Panel
        Me.ExampleLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.ProfileManagerButton = New System.Windows.Forms.Button
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.ProfileLabel = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailPanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.Label1)
        Me.DetailPanel.Controls.Add(Me.SingleSignOnDescriptionLabel)
        Me.DetailPanel.Controls.Add(Me.IsOnlineCheckBox)
        Me.DetailPanel.Controls.Add(Me.CredentialsLabel)
        Me.DetailPanel.Controls.Add(Me.UseStoredProfileOption)
        Me.DetailPanel.Controls.Add(Me.StoredProfilePanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(630, 335)
        Me.DetailPanel.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(57, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(565, 29)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Some operations executed by SPListX, which are part of configuration tasks, requi" & _
            "re use of an organizational credential in order to access the site through web s" & _
            "ervices."
        '
        'SingleSignOnDescriptionLabel
        '
        Me.SingleSignOnDescriptionLabel.AutoSize = True
        Me.SingleSignOnDescriptionLabel.Location = New System.Drawing.Point(57, 190)
        Me.SingleSignOnDescriptionLabel.Name = "SingleSignOnDescriptionLabel"
        Me.SingleSignOnDescriptionLabel.Size = New System.Drawing.Size(438, 13)
        Me.SingleSignOnDescriptionLabel.TabIndex = 7
        Me.SingleSignOnDescriptionLabel.Text = "Use Office365 credentials to connect to the remote SharePoint site through SharePo" & _
            "int Online web services."
        '
        'IsOnlineCheckBox
        '
        Me.IsOnlineCheckBox.AutoSize = True
        Me.IsOnlineCheckBox.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOnlineCheckBox.Location = New System.Drawing.Point(41, 170)
        Me.IsOnlineCheckBox.Name = "IsOnlineCheckBox"
        Me.IsOnlineCheckBox.Size = New System.Drawing.Size(455, 17)
        Me.IsOnlineCheckBox.TabIndex = 6
        Me.IsOnlineCheckBox.Text = "Use SharePoint Online credentials (Applicable only when connecting to a site which" & _
            " is migrated to SharePoint Online)"
        Me.IsOnlineCheckBox.UseVisualStyleBackColor = True
        '
        'CredentialsLabel
        '
        Me.CredentialsLabel.AutoSize = True
        Me.CredentialsLabel.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CredentialsLabel.Location = New System.Drawing.Point(5, 12)
        Me.CredentialsLabel.Name = "CredentialsLabel"
        Me.CredentialsLabel.Size = New System.Drawing.Size(160, 13)
        Me.CredentialsLabel.TabIndex = 0
        Me.CredentialsLabel.Text = "Organizational Credentials :"
        '
        'UseStoredProfileOption
        '
        Me.UseStoredProfileOption.AutoSize = True
        Me.UseStoredProfileOption.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseStoredProfileOption.Location = New System.Drawing.Point(41, 37)
        Me.UseStoredProfileOption.Name = "UseStoredProfileOption"
        Me.UseStoredProfileOption.Size = New System.Drawing.Size(324, 17)
        Me.UseStoredProfileOption.TabIndex = 3
        Me.UseStoredProfileOption.Text = "Use a stored credential to connect with remote SharePoint site"
        Me.UseStoredProfileOption.UseVisualStyleBackColor = True
        '
        'StoredProfilePanel
        '
        Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileManagerButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileLabel)
        Me.StoredProfilePanel.Enabled = False
        Me.StoredProfilePanel.Location = New System.Drawing.Point(73, 89)
        Me.StoredProfilePanel.Name = "StoredProfilePanel"
        Me.StoredProfilePanel.Size = New System.Drawing.Size(471, 74)
        Me.StoredProfilePanel.TabIndex = 5
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(79, 29)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = "(e.g. westeros\hodor or westeros.lan\hodor)"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(82, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(5, 53)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password :"
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(333, 2)
        Me.ProfileManagerButton.Name = "ProfileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(82, 3)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        '
        'ProfileLabel
        '
        Me.ProfileLabel.AutoSize = True
        Me.ProfileLabel.Location = New System.Drawing.Point(5, 7)
        Me.ProfileLabel.Name = "ProfileLabel"
        Me.ProfileLabel.Size = New System.Drawing.Size(61, 13)
        Me.ProfileLabel.TabIndex = 0
        Me.ProfileLabel.Text = "Username :"
        '
        'SingleSignOnCredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DetailPanel)
        Me.HelpLink = "SharePoint-List-Migration-Organization-Credentials.aspx"
        Me.Name = "CredentialsView"
        Me.Size = New System.Drawing.Size(630, 335)
        Me.StorageLocation = Pelvera.Management.SettingsStorageLocation.Database
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents CredentialsLabel As System.Windows.Forms.Label
    Private WithEvents UseStoredProfileOption As System.Windows.Forms.RadioButton
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents IsOnlineCheckBox As System.Windows.Forms.RadioButton
    Friend WithEvents SingleSignOnDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
