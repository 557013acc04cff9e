Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteCredentialPage
    Inherits WizardFramework.WizardPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteCredentialPage))
        Me.currentUserRadio = New System.Windows.Forms.RadioButton
        Me.IconImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveCredentialCheckBox = New System.Windows.Forms.CheckBox
        Me.siteUrlTextBox = New System.Windows.Forms.TextBox
        Me.headerPanel = New System.Windows.Forms.Panel
        Me.headerLabel = New System.Windows.Forms.Label
        Me.specifiedUserRadio = New System.Windows.Forms.RadioButton
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.UserComboBox = New System.Windows.Forms.ComboBox
        Me.BrowseUsersButton = New System.Windows.Forms.Button
        Me.CredentialPanel = New System.Windows.Forms.Panel
        Me.HelpIconPictureBox = New System.Windows.Forms.PictureBox
        Me.UserHintLabel = New System.Windows.Forms.Label
        Me.passwordTextBox = New System.Windows.Forms.TextBox
        Me.passwordCaptionLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.NoteLabel = New System.Windows.Forms.Label
        Me.headerPanel.SuspendLayout()
        Me.CredentialPanel.SuspendLayout()
        CType(Me.HelpIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'currentUserRadio
        '
        Me.currentUserRadio.AutoSize = True
        Me.currentUserRadio.Checked = True
        Me.currentUserRadio.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.currentUserRadio.Location = New System.Drawing.Point(44, 32)
        Me.currentUserRadio.Name = ResourceStrings.CurrentUserRadioName
        Me.currentUserRadio.Size = New System.Drawing.Size(418, 17)
        Me.currentUserRadio.TabIndex = 1
        Me.currentUserRadio.TabStop = True
        Me.currentUserRadio.Text = ResourceStrings.CurrentUserRadioText
        Me.currentUserRadio.UseVisualStyleBackColor = True
        '
        'IconImageList
        '
        Me.IconImageList.ImageStream = CType(resources.GetObject(ResourceStrings.IconImageListStreamKey), System.Windows.Forms.ImageListStreamer)
        Me.IconImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.IconImageList.Images.SetKeyName(0, ResourceStrings.IconImageKey)
        '
        'SaveCredentialCheckBox
        '
        Me.SaveCredentialCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SaveCredentialCheckBox.Location = New System.Drawing.Point(76, 79)
        Me.SaveCredentialCheckBox.Name = ResourceStrings.SaveCredentialCheckBoxName
        Me.SaveCredentialCheckBox.Size = New System.Drawing.Size(484, 46)
        Me.SaveCredentialCheckBox.TabIndex = 6
        Me.SaveCredentialCheckBox.Text = resources.GetString(ResourceStrings.SaveCredentialCheckBoxTextKey)
        Me.SaveCredentialCheckBox.UseVisualStyleBackColor = True
        '
        'siteUrlTextBox
        '
        Me.siteUrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.siteUrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.siteUrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.siteUrlTextBox.Location = New System.Drawing.Point(44, 2)
        Me.siteUrlTextBox.Name = ResourceStrings.SiteUrlTextBoxName
        Me.siteUrlTextBox.ReadOnly = True
        Me.siteUrlTextBox.Size = New System.Drawing.Size(560, 20)
        Me.siteUrlTextBox.TabIndex = 1
        '
        'headerPanel
        '
        Me.headerPanel.Controls.Add(Me.siteUrlTextBox)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = ResourceStrings.HeaderPanelName
        Me.headerPanel.Size = New System.Drawing.Size(630, 26)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Location = New System.Drawing.Point(3, 6)
        Me.headerLabel.Name = ResourceStrings.HeaderLabelName
        Me.headerLabel.Size = New System.Drawing.Size(32, 13)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = ResourceStrings.HeaderLabelText
        '
        'specifiedUserRadio
        '
        Me.specifiedUserRadio.AutoSize = True
        Me.specifiedUserRadio.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.specifiedUserRadio.Location = New System.Drawing.Point(44, 79)
        Me.specifiedUserRadio.Name = ResourceStrings.SpecifiedUserRadioName
        Me.specifiedUserRadio.Size = New System.Drawing.Size(365, 17)
        Me.specifiedUserRadio.TabIndex = 3
        Me.specifiedUserRadio.Text = ResourceStrings.SpecifiedUserRadioText
        Me.specifiedUserRadio.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = ResourceStrings.UserNameLabelName
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = ResourceStrings.UserNameLabelText
        '
        'UserComboBox
        '
        Me.UserComboBox.FormattingEnabled = True
        Me.UserComboBox.Location = New System.Drawing.Point(75, 5)
        Me.UserComboBox.Name = ResourceStrings.UserComboBoxName
        Me.UserComboBox.Size = New System.Drawing.Size(256, 21)
        Me.UserComboBox.TabIndex = 1
        '
        'BrowseUsersButton
        '
        Me.BrowseUsersButton.Location = New System.Drawing.Point(337, 4)
        Me.BrowseUsersButton.Name = ResourceStrings.BrowseUsersButtonName
        Me.BrowseUsersButton.Size = New System.Drawing.Size(28, 23)
        Me.BrowseUsersButton.TabIndex = 2
        Me.BrowseUsersButton.Text = ResourceStrings.BrowseUsersButtonText
        Me.BrowseUsersButton.UseVisualStyleBackColor = True
        '
        'CredentialPanel
        '
        Me.CredentialPanel.Controls.Add(Me.HelpIconPictureBox)
        Me.CredentialPanel.Controls.Add(Me.UserHintLabel)
        Me.CredentialPanel.Controls.Add(Me.passwordTextBox)
        Me.CredentialPanel.Controls.Add(Me.passwordCaptionLabel)
        Me.CredentialPanel.Controls.Add(Me.SaveCredentialCheckBox)
        Me.CredentialPanel.Controls.Add(Me.BrowseUsersButton)
        Me.CredentialPanel.Controls.Add(Me.UserComboBox)
        Me.CredentialPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialPanel.Enabled = False
        Me.CredentialPanel.Location = New System.Drawing.Point(64, 133)
        Me.CredentialPanel.Name = ResourceStrings.CredentialPanelName
        Me.CredentialPanel.Size = New System.Drawing.Size(563, 143)
        Me.CredentialPanel.TabIndex = 5
        '
        'HelpIconPictureBox
        '
        Me.HelpIconPictureBox.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.HelpIconPictureBox.Location = New System.Drawing.Point(534, 106)
        Me.HelpIconPictureBox.Name = ResourceStrings.HelpIconPictureBoxName
        Me.HelpIconPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.HelpIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpIconPictureBox.TabIndex = 64
        Me.HelpIconPictureBox.TabStop = False
        Me.HelpIconPictureBox.Visible = False
        '
        'UserHintLabel
        '
        Me.UserHintLabel.AutoSize = True
        Me.UserHintLabel.Location = New System.Drawing.Point(73, 29)
        Me.UserHintLabel.Name = ResourceStrings.UserHintLabelName
        Me.UserHintLabel.Size = New System.Drawing.Size(254, 13)
        Me.UserHintLabel.TabIndex = 3
        Me.UserHintLabel.Text = ResourceStrings.UserHintLabelText
        '
        'passwordTextBox
        '
        Me.passwordTextBox.Location = New System.Drawing.Point(75, 50)
        Me.passwordTextBox.Name = ResourceStrings.PasswordTextBoxName
        Me.passwordTextBox.Size = New System.Drawing.Size(256, 20)
        Me.passwordTextBox.TabIndex = 5
        Me.passwordTextBox.UseSystemPasswordChar = True
        '
        'passwordCaptionLabel
        '
        Me.passwordCaptionLabel.AutoSize = True
        Me.passwordCaptionLabel.Location = New System.Drawing.Point(3, 53)
        Me.passwordCaptionLabel.Name = ResourceStrings.PasswordCaptionLabelName
        Me.passwordCaptionLabel.Size = New System.Drawing.Size(59, 13)
        Me.passwordCaptionLabel.TabIndex = 4
        Me.passwordCaptionLabel.Text = ResourceStrings.PasswordCaptionLabelText
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(61, 53)
        Me.DescriptionLabel.Name = ResourceStrings.DescriptionLabelName
        Me.DescriptionLabel.Size = New System.Drawing.Size(495, 21)
        Me.DescriptionLabel.TabIndex = 2
        Me.DescriptionLabel.Text = ResourceStrings.DescriptionLabelText
        '
        'NoteLabel
        '
        Me.NoteLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoteLabel.Location = New System.Drawing.Point(61, 100)
        Me.NoteLabel.Name = ResourceStrings.NoteLabelName
        Me.NoteLabel.Size = New System.Drawing.Size(550, 29)
        Me.NoteLabel.TabIndex = 4
        Me.NoteLabel.Text = ResourceStrings.NoteLabelText
        '
        'SiteCredentialPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.CredentialPanel)
        Me.Controls.Add(Me.specifiedUserRadio)
        Me.Controls.Add(Me.currentUserRadio)
        Me.Controls.Add(Me.headerPanel)
        Me.HelpKeyword = ResourceStrings.SiteCredentialHelpKeyword
        Me.Name = ResourceStrings.SiteCredentialPageName
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = ResourceStrings.SiteCredentialPageTitle
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.CredentialPanel.ResumeLayout(False)
        Me.CredentialPanel.PerformLayout()
        CType(Me.HelpIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents currentUserRadio As System.Windows.Forms.RadioButton
    Private WithEvents siteUrlTextBox As System.Windows.Forms.TextBox
    Private WithEvents headerPanel As System.Windows.Forms.Panel
    Private WithEvents headerLabel As System.Windows.Forms.Label
    Private WithEvents specifiedUserRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SaveCredentialCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IconImageList As System.Windows.Forms.ImageList
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents UserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseUsersButton As System.Windows.Forms.Button
    Friend WithEvents CredentialPanel As System.Windows.Forms.Panel
    Private WithEvents passwordTextBox As System.Windows.Forms.TextBox
    Private WithEvents passwordCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents UserHintLabel As System.Windows.Forms.Label
    Friend WithEvents HelpIconPictureBox As System.Windows.Forms.PictureBox

End Class
End Namespace
