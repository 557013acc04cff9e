Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SourceSitePage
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SourceSitePage))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.UseUserContextOption = New System.Windows.Forms.RadioButton()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.UserNameCombo = New System.Windows.Forms.ComboBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.CredentialsPanel = New System.Windows.Forms.Panel()
        Me.HelpPictureBox = New System.Windows.Forms.PictureBox()
        Me.PasswordHelpLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UrlHintLabel = New System.Windows.Forms.Label()
        Me.CurrentUserOption = New System.Windows.Forms.RadioButton()
        Me.CurrentUserHintLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.URLPanel.SuspendLayout()
        Me.CredentialsPanel.SuspendLayout()
        CType(Me.HelpPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList.Images.SetKeyName(0, "ProgressBarIcon.ico")
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(44, 2)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.ReadOnly = True
        Me.URLTextBox.Size = New System.Drawing.Size(560, 20)
        Me.URLTextBox.TabIndex = 1
        '
        'URLPanel
        '
        Me.URLPanel.Controls.Add(Me.URLTextBox)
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
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(32, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "URL:"
        '
        'UseUserContextOption
        '
        Me.UseUserContextOption.AutoSize = True
        Me.UseUserContextOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseUserContextOption.Location = New System.Drawing.Point(44, 62)
        Me.UseUserContextOption.Name = "UseUserContextOption"
        Me.UseUserContextOption.Size = New System.Drawing.Size(365, 17)
        Me.UseUserContextOption.TabIndex = 3
        Me.UseUserContextOption.Text = "Use other user"
        Me.UseUserContextOption.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User name:"
        '
        'UserNameCombo
        '
        Me.UserNameCombo.FormattingEnabled = True
        Me.UserNameCombo.Location = New System.Drawing.Point(75, 5)
        Me.UserNameCombo.Name = "UserNameCombo"
        Me.UserNameCombo.Size = New System.Drawing.Size(256, 21)
        Me.UserNameCombo.TabIndex = 1
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(337, 4)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'CredentialsPanel
        '
        Me.CredentialsPanel.Controls.Add(Me.HelpPictureBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordHelpLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.BrowseButton)
        Me.CredentialsPanel.Controls.Add(Me.UserNameCombo)
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Enabled = False
        Me.CredentialsPanel.Location = New System.Drawing.Point(90, 105)
        Me.CredentialsPanel.Name = "CredentialsPanel"
        Me.CredentialsPanel.Size = New System.Drawing.Size(376, 87)
        Me.CredentialsPanel.TabIndex = 5
        '
        'HelpPictureBox
        '
        Me.HelpPictureBox.Image = Global.My.Resources.Resources.ViewSampleFilesIcon2
        Me.HelpPictureBox.Location = New System.Drawing.Point(55, 28)
        Me.HelpPictureBox.Name = "HelpPictureBox"
        Me.HelpPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.HelpPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpPictureBox.TabIndex = 64
        Me.HelpPictureBox.TabStop = False
        Me.HelpPictureBox.Visible = False
        '
        'PasswordHelpLabel
        '
        Me.PasswordHelpLabel.AutoSize = True
        Me.PasswordHelpLabel.Location = New System.Drawing.Point(73, 29)
        Me.PasswordHelpLabel.Name = "PasswordHelpLabel"
        Me.PasswordHelpLabel.Size = New System.Drawing.Size(254, 13)
        Me.PasswordHelpLabel.TabIndex = 3
        Me.PasswordHelpLabel.Text = "(Select user configured from SharePoint Management)"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 50)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 53)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password:"
        '
        'UrlHintLabel
        '
        Me.UrlHintLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UrlHintLabel.Location = New System.Drawing.Point(61, 82)
        Me.UrlHintLabel.Name = "UrlHintLabel"
        Me.UrlHintLabel.Size = New System.Drawing.Size(550, 19)
        Me.UrlHintLabel.TabIndex = 4
        Me.UrlHintLabel.Text = "Specify the user credentials to create HTTP Request against SharePoint server."
        '
        'CurrentUserOption
        '
        Me.CurrentUserOption.AutoSize = True
        Me.CurrentUserOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentUserOption.Location = New System.Drawing.Point(44, 201)
        Me.CurrentUserOption.Name = "CurrentUserOption"
        Me.CurrentUserOption.Size = New System.Drawing.Size(496, 17)
        Me.CurrentUserOption.TabIndex = 6
        Me.CurrentUserOption.TabStop = True
        Me.CurrentUserOption.Text = "Use Claims Based Authentication (Windows Live ID / Forms Based Authentication)"
        Me.CurrentUserOption.UseVisualStyleBackColor = True
        '
        'CurrentUserHintLabel
        '
        Me.CurrentUserHintLabel.AutoSize = True
        Me.CurrentUserHintLabel.Location = New System.Drawing.Point(61, 221)
        Me.CurrentUserHintLabel.Name = "CurrentUserHintLabel"
        Me.CurrentUserHintLabel.Size = New System.Drawing.Size(438, 13)
        Me.CurrentUserHintLabel.TabIndex = 7
        Me.CurrentUserHintLabel.Text = "(Claims Based Authentication is only applicable for SharePoint Foundation 2010, Sh" & _
            "arePoint Server 2010)"
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(3, 43)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(160, 13)
        Me.TitleLabel.TabIndex = 11
        Me.TitleLabel.Text = "Use the default credentials"
        '
        'SourceSitePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.CurrentUserHintLabel)
        Me.Controls.Add(Me.CurrentUserOption)
        Me.Controls.Add(Me.UrlHintLabel)
        Me.Controls.Add(Me.CredentialsPanel)
        Me.Controls.Add(Me.UseUserContextOption)
        Me.Controls.Add(Me.URLPanel)
        Me.Key = "ConnectViewerKey2"
        Me.Name = "ConnectView"
        Me.Size = New System.Drawing.Size(630, 297)
        Me.Title = "Specify SharePoint Server"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        CType(Me.HelpPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Private WithEvents UseUserContextOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameCombo As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UrlHintLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordHelpLabel As System.Windows.Forms.Label
    Friend WithEvents HelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CurrentUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentUserHintLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
End Class
End Namespace
