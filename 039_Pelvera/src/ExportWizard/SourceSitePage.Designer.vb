Imports WizardViews

Namespace ExportWizard
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Class SourceSitePage
    Inherits WizardPageBase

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
    Me.IconList = New System.Windows.Forms.ImageList(Me.components)
    Me.URLPanel = New System.Windows.Forms.Panel()
    Me.UrlBox = New System.Windows.Forms.TextBox()
    Me.URLLabel = New System.Windows.Forms.Label()
    Me.UserNameLabel = New System.Windows.Forms.Label()
    Me.UserNameBox = New System.Windows.Forms.ComboBox()
    Me.UserContextButton = New System.Windows.Forms.Button()
    Me.CredentialsPanel = New System.Windows.Forms.Panel()
    Me.InfoIcon = New System.Windows.Forms.PictureBox()
    Me.UserNameHintLabel = New System.Windows.Forms.Label()
    Me.PasswordTextBox = New System.Windows.Forms.TextBox()
    Me.PasswordLabel = New System.Windows.Forms.Label()
    Me.AuthenticationLabel = New System.Windows.Forms.Label()
    Me.AuthenticationModeBox = New System.Windows.Forms.ComboBox()
    Me.AuthenticationPanel = New System.Windows.Forms.Panel()
    CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.URLPanel.SuspendLayout()
    Me.CredentialsPanel.SuspendLayout()
    CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.AuthenticationPanel.SuspendLayout()
    Me.SuspendLayout()
    '
    'IconList
    '
    Me.IconList.ImageStream = CType(resources.GetObject(Strings2.GetIconListStreamKey()), System.Windows.Forms.ImageListStreamer)
    Me.IconList.TransparentColor = System.Drawing.Color.Magenta
    Me.IconList.Images.SetKeyName(0, Strings2.GetIconKeyName())
    '
    'URLPanel
    '
    Me.URLPanel.Controls.Add(Me.UrlBox)
    Me.URLPanel.Controls.Add(Me.URLLabel)
    Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.URLPanel.Location = New System.Drawing.Point(0, 0)
    Me.URLPanel.Name = Strings2.GetUrlPanelName()
    Me.URLPanel.Size = New System.Drawing.Size(630, 26)
    Me.URLPanel.TabIndex = 0
    '
    'UrlBox
    '
    Me.UrlBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.UrlBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
    Me.UrlBox.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.UrlBox.Location = New System.Drawing.Point(83, 3)
    Me.UrlBox.Name = Strings2.GetUrlBoxName()
    Me.UrlBox.Size = New System.Drawing.Size(521, 20)
    Me.UrlBox.TabIndex = 1
    '
    'URLLabel
    '
    Me.URLLabel.AutoSize = True
    Me.URLLabel.Location = New System.Drawing.Point(3, 6)
    Me.URLLabel.Name = Strings2.GetUrlCaptionLabelName()
    Me.URLLabel.Size = New System.Drawing.Size(69, 13)
    Me.URLLabel.TabIndex = 0
    Me.URLLabel.Text = Strings2.GetUrlLabelText()
    '
    'UserNameLabel
    '
    Me.UserNameLabel.AutoSize = True
    Me.UserNameLabel.Location = New System.Drawing.Point(2, 8)
    Me.UserNameLabel.Name = Strings2.GetUserNameLabelName()
    Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
    Me.UserNameLabel.TabIndex = 0
    Me.UserNameLabel.Text = Strings2.GetUserNameLabelText()
    '
    'UserNameBox
    '
    Me.UserNameBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
    Me.UserNameBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.UserNameBox.FormattingEnabled = True
    Me.UserNameBox.Location = New System.Drawing.Point(82, 4)
    Me.UserNameBox.Name = Strings2.GetProfileComboName()
    Me.UserNameBox.Size = New System.Drawing.Size(256, 21)
    Me.UserNameBox.TabIndex = 3
    '
    'UserContextButton
    '
    Me.UserContextButton.Location = New System.Drawing.Point(342, 2)
    Me.UserContextButton.Name = Strings2.GetUserContextButtonName()
    Me.UserContextButton.Size = New System.Drawing.Size(28, 23)
    Me.UserContextButton.TabIndex = 4
    Me.UserContextButton.Text = Strings2.GetUserContextButtonText()
    Me.UserContextButton.UseVisualStyleBackColor = True
    '
    'CredentialsPanel
    '
    Me.CredentialsPanel.Controls.Add(Me.InfoIcon)
    Me.CredentialsPanel.Controls.Add(Me.UserNameHintLabel)
    Me.CredentialsPanel.Controls.Add(Me.PasswordTextBox)
    Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
    Me.CredentialsPanel.Controls.Add(Me.UserContextButton)
    Me.CredentialsPanel.Controls.Add(Me.UserNameBox)
    Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
    Me.CredentialsPanel.Location = New System.Drawing.Point(1, 77)
    Me.CredentialsPanel.Name = Strings2.GetCredentialsPanelName()
    Me.CredentialsPanel.Size = New System.Drawing.Size(435, 87)
    Me.CredentialsPanel.TabIndex = 5
    '
    'InfoIcon
    '
    Me.InfoIcon.Image = My.Resources.Resources.ViewSampleFilesIcon2
    Me.InfoIcon.Location = New System.Drawing.Point(534, 106)
    Me.InfoIcon.Name = Strings2.GetInfoIconName()
    Me.InfoIcon.Size = New System.Drawing.Size(16, 16)
    Me.InfoIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.InfoIcon.TabIndex = 64
    Me.InfoIcon.TabStop = False
    Me.InfoIcon.Visible = False
    '
    'UserNameHintLabel
    '
    Me.UserNameHintLabel.AutoSize = True
    Me.UserNameHintLabel.Location = New System.Drawing.Point(79, 28)
    Me.UserNameHintLabel.Name = Strings2.GetUserNameHintLabelName()
    Me.UserNameHintLabel.Size = New System.Drawing.Size(254, 13)
    Me.UserNameHintLabel.TabIndex = 3
    Me.UserNameHintLabel.Text = Strings2.GetUserNameHintText()
    '
    'PasswordTextBox
    '
    Me.PasswordTextBox.Location = New System.Drawing.Point(82, 49)
    Me.PasswordTextBox.Name = Strings2.GetPasswordBoxName()
    Me.PasswordTextBox.Size = New System.Drawing.Size(256, 20)
    Me.PasswordTextBox.TabIndex = 5
    Me.PasswordTextBox.UseSystemPasswordChar = True
    '
    'PasswordLabel
    '
    Me.PasswordLabel.AutoSize = True
    Me.PasswordLabel.Location = New System.Drawing.Point(2, 51)
    Me.PasswordLabel.Name = Strings2.GetPasswordLabelName()
    Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
    Me.PasswordLabel.TabIndex = 4
    Me.PasswordLabel.Text = Strings2.GetPasswordLabelText()
    '
    'AuthenticationLabel
    '
    Me.AuthenticationLabel.AutoSize = True
    Me.AuthenticationLabel.Location = New System.Drawing.Point(3, 6)
    Me.AuthenticationLabel.Name = Strings2.GetUrlLabelName()
    Me.AuthenticationLabel.Size = New System.Drawing.Size(78, 13)
    Me.AuthenticationLabel.TabIndex = 0
    Me.AuthenticationLabel.Text = Strings2.GetAuthenticationLabelText()
    '
    'AuthenticationModeBox
    '
    Me.AuthenticationModeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.AuthenticationModeBox.FormattingEnabled = True
    Me.AuthenticationModeBox.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree(), Strings2.GetAuthenticationOptionFour()})
    Me.AuthenticationModeBox.Location = New System.Drawing.Point(83, 3)
    Me.AuthenticationModeBox.Name = Strings2.GetAuthenticationModeBoxName()
    Me.AuthenticationModeBox.Size = New System.Drawing.Size(256, 21)
    Me.AuthenticationModeBox.TabIndex = 2
    '
    'AuthenticationPanel
    '
    Me.AuthenticationPanel.Controls.Add(Me.AuthenticationModeBox)
    Me.AuthenticationPanel.Controls.Add(Me.AuthenticationLabel)
    Me.AuthenticationPanel.Location = New System.Drawing.Point(0, 41)
    Me.AuthenticationPanel.Name = Strings2.GetAuthenticationPanelName()
    Me.AuthenticationPanel.Size = New System.Drawing.Size(436, 30)
    Me.AuthenticationPanel.TabIndex = 4
    '
    'SourceSitePage
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.AuthenticationPanel)
    Me.Controls.Add(Me.CredentialsPanel)
    Me.Controls.Add(Me.URLPanel)
    Me.Description = Strings2.GetPageDescription()
    Me.Name = Strings2.GetPageName()
    Me.Size = New System.Drawing.Size(630, 297)
    Me.Title = Strings2.GetPageTitle()
    CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
    Me.URLPanel.ResumeLayout(False)
    Me.URLPanel.PerformLayout()
    Me.CredentialsPanel.ResumeLayout(False)
    Me.CredentialsPanel.PerformLayout()
    CType(Me.InfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.AuthenticationPanel.ResumeLayout(False)
    Me.AuthenticationPanel.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

  Private WithEvents URLPanel As System.Windows.Forms.Panel
  Private WithEvents URLLabel As System.Windows.Forms.Label
  Friend WithEvents IconList As System.Windows.Forms.ImageList
  Friend WithEvents UserNameLabel As System.Windows.Forms.Label
  Friend WithEvents UserNameBox As System.Windows.Forms.ComboBox
  Friend WithEvents UserContextButton As System.Windows.Forms.Button
  Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
  Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
  Private WithEvents PasswordLabel As System.Windows.Forms.Label
  Friend WithEvents UserNameHintLabel As System.Windows.Forms.Label
  Friend WithEvents InfoIcon As System.Windows.Forms.PictureBox
  Friend WithEvents AuthenticationLabel As System.Windows.Forms.Label
  Friend WithEvents AuthenticationModeBox As System.Windows.Forms.ComboBox
  Friend WithEvents AuthenticationPanel As System.Windows.Forms.Panel
  Friend WithEvents UrlBox As System.Windows.Forms.TextBox

End Class
End Namespace
