Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationSitePage
    Inherits WizardFramework.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(App.Export.Ui.DestinationSitePage))
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.DefaultCredentialsRadioButton = New System.Windows.Forms.RadioButton
        Me.IconList = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveCredentialCheckBox = New System.Windows.Forms.CheckBox
        Me.PasswordCaptionLabel = New System.Windows.Forms.Label
        Me.SiteUrlTextBox = New System.Windows.Forms.TextBox
        Me.UrlPanel = New System.Windows.Forms.Panel
        Me.UrlLabel = New System.Windows.Forms.Label
        Me.UserCredentialsRadioButton = New System.Windows.Forms.RadioButton
        Me.CredentialsPanel = New System.Windows.Forms.Panel
        Me.HelpIcon = New System.Windows.Forms.PictureBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.OpenDialogButton = New System.Windows.Forms.Button
        Me.UserNameComboBox = New System.Windows.Forms.ComboBox
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.HintLabel = New System.Windows.Forms.Label
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.UrlPanel.SuspendLayout()
        Me.CredentialsPanel.SuspendLayout()
        CType(Me.HelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(248, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'DefaultCredentialsRadioButton
        '
        Me.DefaultCredentialsRadioButton.AutoSize = True
        Me.DefaultCredentialsRadioButton.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultCredentialsRadioButton.Location = New System.Drawing.Point(44, 32)
        Me.DefaultCredentialsRadioButton.Name = "DefaultCredentialsRadioButton"
        Me.DefaultCredentialsRadioButton.Size = New System.Drawing.Size(444, 17)
        Me.DefaultCredentialsRadioButton.TabIndex = 2
        Me.DefaultCredentialsRadioButton.Text = "Log in using default network credentials (Recommended)"
        Me.DefaultCredentialsRadioButton.UseVisualStyleBackColor = True
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ejd.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Magenta
        Me.IconList.Images.SetKeyName(0, "")
        '
        'SaveCredentialCheckBox
        '
        Me.SaveCredentialCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SaveCredentialCheckBox.Location = New System.Drawing.Point(76, 79)
        Me.SaveCredentialCheckBox.Name = "SaveCredentialCheckBox"
        Me.SaveCredentialCheckBox.Size = New System.Drawing.Size(484, 46)
        Me.SaveCredentialCheckBox.TabIndex = 6
        Me.SaveCredentialCheckBox.Text = resources.GetString("ejc.Text")
        Me.SaveCredentialCheckBox.UseVisualStyleBackColor = True
        '
        'PasswordCaptionLabel
        '
        Me.PasswordCaptionLabel.AutoSize = True
        Me.PasswordCaptionLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordCaptionLabel.Name = "PasswordCaptionLabel"
        Me.PasswordCaptionLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordCaptionLabel.TabIndex = 4
        Me.PasswordCaptionLabel.Text = "Password :"
        '
        'SiteUrlTextBox
        '
        Me.SiteUrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SiteUrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SiteUrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.SiteUrlTextBox.Location = New System.Drawing.Point(44, 2)
        Me.SiteUrlTextBox.Name = "SiteUrlTextBox"
        Me.SiteUrlTextBox.ReadOnly = True
        Me.SiteUrlTextBox.Size = New System.Drawing.Size(560, 20)
        Me.SiteUrlTextBox.TabIndex = 1
        '
        'UrlPanel
        '
        Me.UrlPanel.Controls.Add(Me.SiteUrlTextBox)
        Me.UrlPanel.Controls.Add(Me.UrlLabel)
        Me.UrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UrlPanel.Location = New System.Drawing.Point(0, 0)
        Me.UrlPanel.Name = "UrlPanel"
        Me.UrlPanel.Size = New System.Drawing.Size(630, 26)
        Me.UrlPanel.TabIndex = 0
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Location = New System.Drawing.Point(3, 6)
        Me.UrlLabel.Name = "UrlLabel"
        Me.UrlLabel.Size = New System.Drawing.Size(35, 13)
        Me.UrlLabel.TabIndex = 0
        Me.UrlLabel.Text = "URL :"
        '
        'UserCredentialsRadioButton
        '
        Me.UserCredentialsRadioButton.AutoSize = True
        Me.UserCredentialsRadioButton.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserCredentialsRadioButton.Location = New System.Drawing.Point(44, 79)
        Me.UserCredentialsRadioButton.Name = "UserCredentialsRadioButton"
        Me.UserCredentialsRadioButton.Size = New System.Drawing.Size(391, 17)
        Me.UserCredentialsRadioButton.TabIndex = 4
        Me.UserCredentialsRadioButton.Text = "Log in using the following user name and password (Recommended)"
        Me.UserCredentialsRadioButton.UseVisualStyleBackColor = True
        '
        'CredentialsPanel
        '
        Me.CredentialsPanel.Controls.Add(Me.HelpIcon)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.OpenDialogButton)
        Me.CredentialsPanel.Controls.Add(Me.SaveCredentialCheckBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.CredentialsPanel.Controls.Add(Me.UserNameComboBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordCaptionLabel)
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Enabled = False
        Me.CredentialsPanel.Location = New System.Drawing.Point(64, 133)
        Me.CredentialsPanel.Name = "CredentialsPanel"
        Me.CredentialsPanel.Size = New System.Drawing.Size(563, 132)
        Me.CredentialsPanel.TabIndex = 5
        '
        'HelpIcon
        '
        Me.HelpIcon.ErrorImage = Nothing
        Me.HelpIcon.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.HelpIcon.Location = New System.Drawing.Point(534, 106)
        Me.HelpIcon.Name = "HelpIcon"
        Me.HelpIcon.Size = New System.Drawing.Size(16, 16)
        Me.HelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpIcon.TabIndex = 65
        Me.HelpIcon.TabStop = False
        Me.HelpIcon.Visible = False
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(73, 29)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(254, 13)
        Me.PasswordLabel.TabIndex = 3
        Me.PasswordLabel.Text = "(For example, contoso\tom, [email protected])"
        '
        'OpenDialogButton
        '
        Me.OpenDialogButton.Location = New System.Drawing.Point(337, 4)
        Me.OpenDialogButton.Name = "OpenDialogButton"
        Me.OpenDialogButton.Size = New System.Drawing.Size(28, 23)
        Me.OpenDialogButton.TabIndex = 2
        Me.OpenDialogButton.Text = "..."
        Me.OpenDialogButton.UseVisualStyleBackColor = True
        '
        'UserNameComboBox
        '
        Me.UserNameComboBox.FormattingEnabled = True
        Me.UserNameComboBox.Location = New System.Drawing.Point(75, 5)
        Me.UserNameComboBox.Name = "UserNameComboBox"
        Me.UserNameComboBox.Size = New System.Drawing.Size(256, 21)
        Me.UserNameComboBox.TabIndex = 1
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User name :"
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(61, 53)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(495, 14)
        Me.HintLabel.TabIndex = 3
        Me.HintLabel.Text = "Example: http://server/sites/site_name"
        '
        'NoteLabel
        '
        Me.NoteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoteLabel.Location = New System.Drawing.Point(61, 100)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(550, 29)
        Me.NoteLabel.TabIndex = 5
        Me.NoteLabel.Text = resources.GetString("L9avW.Text")
        '
        'DestinationSitePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.CredentialsPanel)
        Me.Controls.Add(Me.UserCredentialsRadioButton)
        Me.Controls.Add(Me.DefaultCredentialsRadioButton)
        Me.Controls.Add(Me.UrlPanel)
        Me.SetTitle(ResourceStrings.PageTitle())
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DestinationSitePage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetDescription(ResourceStrings.PageDescription())
        Me.UrlPanel.ResumeLayout(False)
        Me.UrlPanel.PerformLayout()
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        CType(Me.HelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents DefaultCredentialsRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents PasswordCaptionLabel As System.Windows.Forms.Label
    Private WithEvents SiteUrlTextBox As System.Windows.Forms.TextBox
    Private WithEvents UrlPanel As System.Windows.Forms.Panel
    Private WithEvents UrlLabel As System.Windows.Forms.Label
    Private WithEvents UserCredentialsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents UserNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents OpenDialogButton As System.Windows.Forms.Button
    Friend WithEvents SaveCredentialCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents HelpIcon As System.Windows.Forms.PictureBox
End Class
End Namespace
