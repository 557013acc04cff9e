Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationSitePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DestinationSitePage))
        Me.IconList = New System.Windows.Forms.ImageList(Me.components)
        Me.URLPanel = New System.Windows.Forms.Panel
        Me.URLLabel = New System.Windows.Forms.Label
        Me.CredentialsPanel = New System.Windows.Forms.Panel
        Me.WarningIcon = New System.Windows.Forms.PictureBox
        Me.PasswordNoteLabel = New System.Windows.Forms.Label
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.CredentialsDialogButton = New System.Windows.Forms.Button
        Me.UserNameComboBox = New System.Windows.Forms.ComboBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.AuthenticationTypeLabel = New System.Windows.Forms.Label
        Me.AuthenticationModeComboBox = New System.Windows.Forms.ComboBox
        Me.AuthenticationPanel = New System.Windows.Forms.Panel
        Me.SiteUrlTextBox = New System.Windows.Forms.TextBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.URLPanel.SuspendLayout()
        Me.CredentialsPanel.SuspendLayout()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AuthenticationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Magenta
        Me.IconList.Images.SetKeyName(0, "TreeRoot.bmp")
        '
        'URLPanel
        '
        Me.URLPanel.Controls.Add(Me.SiteUrlTextBox)
        Me.URLPanel.Controls.Add(Me.URLLabel)
        Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.URLPanel.Location = New System.Drawing.Point(0, 0)
        Me.URLPanel.Name = "URLPanel"
        Me.URLPanel.Size = New System.Drawing.Size(630, 26)
        Me.URLPanel.TabIndex = 0
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(3, 6)
        Me.URLLabel.Name = "UrlLabel"
        Me.URLLabel.Size = New System.Drawing.Size(69, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "Select URL :"
        '
        'CredentialsPanel
        '
        Me.CredentialsPanel.Controls.Add(Me.WarningIcon)
        Me.CredentialsPanel.Controls.Add(Me.PasswordNoteLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.CredentialsDialogButton)
        Me.CredentialsPanel.Controls.Add(Me.UserNameComboBox)
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Location = New System.Drawing.Point(2, 77)
        Me.CredentialsPanel.Name = "LoginPanel"
        Me.CredentialsPanel.Size = New System.Drawing.Size(445, 87)
        Me.CredentialsPanel.TabIndex = 13
        '
        'WarningIcon
        '
        Me.WarningIcon.Image = Global.My.Resources.Resources.ViewSampleFilesIcon2
        Me.WarningIcon.Location = New System.Drawing.Point(60, 27)
        Me.WarningIcon.Name = "TipPictureBox"
        Me.WarningIcon.Size = New System.Drawing.Size(16, 16)
        Me.WarningIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WarningIcon.TabIndex = 64
        Me.WarningIcon.TabStop = False
        Me.WarningIcon.Visible = False
        '
        'PasswordNoteLabel
        '
        Me.PasswordNoteLabel.AutoSize = True
        Me.PasswordNoteLabel.Location = New System.Drawing.Point(78, 28)
        Me.PasswordNoteLabel.Name = "PasswordHelpLabel"
        Me.PasswordNoteLabel.Size = New System.Drawing.Size(254, 13)
        Me.PasswordNoteLabel.TabIndex = 3
        Me.PasswordNoteLabel.Text = "If the username is empty, yours will be used."
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(81, 49)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(1, 51)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password :"
        '
        'CredentialsDialogButton
        '
        Me.CredentialsDialogButton.Location = New System.Drawing.Point(341, 2)
        Me.CredentialsDialogButton.Name = "CredentialButton"
        Me.CredentialsDialogButton.Size = New System.Drawing.Size(28, 23)
        Me.CredentialsDialogButton.TabIndex = 4
        Me.CredentialsDialogButton.Text = "..."
        Me.CredentialsDialogButton.UseVisualStyleBackColor = True
        '
        'UserNameComboBox
        '
        Me.UserNameComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UserNameComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.UserNameComboBox.FormattingEnabled = True
        Me.UserNameComboBox.Location = New System.Drawing.Point(81, 4)
        Me.UserNameComboBox.Name = "UsernameTextBox"
        Me.UserNameComboBox.Size = New System.Drawing.Size(256, 21)
        Me.UserNameComboBox.TabIndex = 3
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(1, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "UserName :"
        '
        'AuthenticationTypeLabel
        '
        Me.AuthenticationTypeLabel.AutoSize = True
        Me.AuthenticationTypeLabel.Location = New System.Drawing.Point(3, 6)
        Me.AuthenticationTypeLabel.Name = "FarmLabel"
        Me.AuthenticationTypeLabel.Size = New System.Drawing.Size(78, 13)
        Me.AuthenticationTypeLabel.TabIndex = 14
        Me.AuthenticationTypeLabel.Text = "Authentication :"
        '
        'AuthenticationModeComboBox
        '
        Me.AuthenticationModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationModeComboBox.FormattingEnabled = True
        Me.AuthenticationModeComboBox.Items.AddRange(New Object() {"Classic", "Claims", "Form", "Forefront Identity Manager"})
        Me.AuthenticationModeComboBox.Location = New System.Drawing.Point(83, 3)
        Me.AuthenticationModeComboBox.Name = "FarmComboBox"
        Me.AuthenticationModeComboBox.Size = New System.Drawing.Size(256, 21)
        Me.AuthenticationModeComboBox.TabIndex = 2
        '
        'AuthenticationPanel
        '
        Me.AuthenticationPanel.Controls.Add(Me.AuthenticationModeComboBox)
        Me.AuthenticationPanel.Controls.Add(Me.AuthenticationTypeLabel)
        Me.AuthenticationPanel.Location = New System.Drawing.Point(0, 41)
        Me.AuthenticationPanel.Name = "MFAPanel"
        Me.AuthenticationPanel.Size = New System.Drawing.Size(436, 30)
        Me.AuthenticationPanel.TabIndex = 12
        '
        'SiteUrlTextBox
        '
        Me.SiteUrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SiteUrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.SiteUrlTextBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.SiteUrlTextBox.Location = New System.Drawing.Point(83, 3)
        Me.SiteUrlTextBox.Name = "MFAEndPointComboBox"
        Me.SiteUrlTextBox.Size = New System.Drawing.Size(521, 20)
        Me.SiteUrlTextBox.TabIndex = 1
        '
        'DestinationSitePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AuthenticationPanel)
        Me.Controls.Add(Me.CredentialsPanel)
        Me.Controls.Add(Me.URLPanel)
        Me.SetTitle(Strings2.PageTitle())
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Source"
        Me.Size = New System.Drawing.Size(630, 300)
        Me.SetSubtitle(Strings2.PageSubtitle())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        CType(Me.WarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AuthenticationPanel.ResumeLayout(False)
        Me.AuthenticationPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents WarningIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PasswordNoteLabel As System.Windows.Forms.Label
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialsDialogButton As System.Windows.Forms.Button
    Friend WithEvents UserNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationTypeLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationModeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AuthenticationPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteUrlTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
