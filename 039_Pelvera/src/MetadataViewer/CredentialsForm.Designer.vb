Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsForm))
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.CredentialsPanel = New System.Windows.Forms.Panel()
        Me.AuthenticationBox = New System.Windows.Forms.ComboBox()
        Me.AuthenticationLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.ManageUsersButton = New System.Windows.Forms.Button()
        Me.UserNameBox = New System.Windows.Forms.ComboBox()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordBox = New System.Windows.Forms.TextBox()
        Me.SiteUrlPanel = New System.Windows.Forms.Panel()
        Me.SiteUrlBox = New System.Windows.Forms.TextBox()
        Me.SiteUrlLabel = New System.Windows.Forms.Label()
        Me.NotePanel = New System.Windows.Forms.Panel()
        Me.NoteBox = New System.Windows.Forms.TextBox()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.CredentialsPanel.SuspendLayout()
        Me.SiteUrlPanel.SuspendLayout()
        Me.NotePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Strings2.GetBannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(416, 47)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(9, 6)
        Me.BannerLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.BannerLabel.Name = Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(362, 32)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Strings2.GetBannerLabelText()
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 43)
        Me.Sep1.Name = Strings2.GetBannerSeparatorName()
        Me.Sep1.Size = New System.Drawing.Size(416, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = Strings2.GetActionSeparatorName()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(334, 8)
        Me.CloseButton.Name = Strings2.GetCloseButtonName()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = Strings2.GetCancelButtonText()
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.Location = New System.Drawing.Point(254, 8)
        Me.OKButton.Name = Strings2.GetOkButtonName()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = Strings2.GetOkButtonText()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Controls.Add(Me.OKButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 209)
        Me.ActionPanel.Name = Strings2.GetActionPanelName()
        Me.ActionPanel.Size = New System.Drawing.Size(416, 39)
        Me.ActionPanel.TabIndex = 4
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = Strings2.GetSeparatorName()
        Me.Seperator1.Size = New System.Drawing.Size(416, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'CredentialsPanel
        '
        Me.CredentialsPanel.Controls.Add(Me.AuthenticationBox)
        Me.CredentialsPanel.Controls.Add(Me.AuthenticationLabel)
        Me.CredentialsPanel.Controls.Add(Me.NoteLabel)
        Me.CredentialsPanel.Controls.Add(Me.ManageUsersButton)
        Me.CredentialsPanel.Controls.Add(Me.UserNameBox)
        Me.CredentialsPanel.Controls.Add(Me.UserNameLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordLabel)
        Me.CredentialsPanel.Controls.Add(Me.PasswordBox)
        Me.CredentialsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CredentialsPanel.Location = New System.Drawing.Point(0, 81)
        Me.CredentialsPanel.Name = Strings2.GetCredentialsPanelName()
        Me.CredentialsPanel.Size = New System.Drawing.Size(416, 118)
        Me.CredentialsPanel.TabIndex = 2
        '
        'AuthenticationBox
        '
        Me.AuthenticationBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationBox.FormattingEnabled = True
        Me.AuthenticationBox.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree()})
        Me.AuthenticationBox.Location = New System.Drawing.Point(97, 6)
        Me.AuthenticationBox.Name = Strings2.GetAuthenticationComboName()
        Me.AuthenticationBox.Size = New System.Drawing.Size(247, 21)
        Me.AuthenticationBox.TabIndex = 1
        '
        'AuthenticationLabel
        '
        Me.AuthenticationLabel.Location = New System.Drawing.Point(9, 9)
        Me.AuthenticationLabel.Name = Strings2.GetAuthenticationLabelName()
        Me.AuthenticationLabel.Size = New System.Drawing.Size(89, 20)
        Me.AuthenticationLabel.TabIndex = 7
        Me.AuthenticationLabel.Text = Strings2.GetUrlLabelText()
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(94, 65)
        Me.NoteLabel.Name = Strings2.GetNoteLabelName()
        Me.NoteLabel.Size = New System.Drawing.Size(259, 13)
        Me.NoteLabel.TabIndex = 3
        Me.NoteLabel.Text = Strings2.GetNoteLabelText()
        '
        'ManageUsersButton
        '
        Me.ManageUsersButton.ImageKey = Strings2.GetManageUsersImageKey()
        Me.ManageUsersButton.Location = New System.Drawing.Point(351, 40)
        Me.ManageUsersButton.Name = Strings2.GetManageUsersButtonName()
        Me.ManageUsersButton.Size = New System.Drawing.Size(27, 24)
        Me.ManageUsersButton.TabIndex = 2
        Me.ManageUsersButton.Text = Strings2.GetBrowseButtonText()
        Me.ManageUsersButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ManageUsersButton.UseVisualStyleBackColor = True
        '
        'UserNameBox
        '
        Me.UserNameBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.UserNameBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.UserNameBox.FormattingEnabled = True
        Me.UserNameBox.Location = New System.Drawing.Point(97, 41)
        Me.UserNameBox.Name = Strings2.GetProfileComboName()
        Me.UserNameBox.Size = New System.Drawing.Size(247, 21)
        Me.UserNameBox.TabIndex = 1
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UserNameLabel.Location = New System.Drawing.Point(13, 44)
        Me.UserNameLabel.Name = Strings2.GetUserNameLabelName()
        Me.UserNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = Strings2.GetUserNameLabelText()
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PasswordLabel.Location = New System.Drawing.Point(13, 89)
        Me.PasswordLabel.Name = Strings2.GetPasswordLabelName()
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = Strings2.GetPasswordLabelText()
        '
        'PasswordBox
        '
        Me.PasswordBox.Location = New System.Drawing.Point(97, 86)
        Me.PasswordBox.Name = Strings2.GetPasswordBoxName()
        Me.PasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordBox.Size = New System.Drawing.Size(247, 21)
        Me.PasswordBox.TabIndex = 5
        Me.PasswordBox.UseSystemPasswordChar = True
        '
        'SiteUrlPanel
        '
        Me.SiteUrlPanel.Controls.Add(Me.SiteUrlBox)
        Me.SiteUrlPanel.Controls.Add(Me.SiteUrlLabel)
        Me.SiteUrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SiteUrlPanel.Location = New System.Drawing.Point(0, 47)
        Me.SiteUrlPanel.Name = Strings2.GetSiteUrlPanelName()
        Me.SiteUrlPanel.Size = New System.Drawing.Size(416, 34)
        Me.SiteUrlPanel.TabIndex = 1
        '
        'SiteUrlBox
        '
        Me.SiteUrlBox.Location = New System.Drawing.Point(97, 7)
        Me.SiteUrlBox.Name = Strings2.GetSiteUrlBoxName()
        Me.SiteUrlBox.ReadOnly = True
        Me.SiteUrlBox.Size = New System.Drawing.Size(247, 21)
        Me.SiteUrlBox.TabIndex = 1
        Me.SiteUrlBox.TabStop = False
        '
        'SiteUrlLabel
        '
        Me.SiteUrlLabel.AutoSize = True
        Me.SiteUrlLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SiteUrlLabel.Location = New System.Drawing.Point(13, 12)
        Me.SiteUrlLabel.Name = Strings2.GetSiteUrlLabelName()
        Me.SiteUrlLabel.Size = New System.Drawing.Size(30, 13)
        Me.SiteUrlLabel.TabIndex = 0
        Me.SiteUrlLabel.Text = Strings2.GetSiteUrlLabelText()
        '
        'NotePanel
        '
        Me.NotePanel.Controls.Add(Me.NoteBox)
        Me.NotePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NotePanel.Location = New System.Drawing.Point(0, 199)
        Me.NotePanel.Name = Strings2.GetNotePanelName()
        Me.NotePanel.Padding = New System.Windows.Forms.Padding(10, 5, 5, 5)
        Me.NotePanel.Size = New System.Drawing.Size(416, 10)
        Me.NotePanel.TabIndex = 3
        '
        'NoteBox
        '
        Me.NoteBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NoteBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NoteBox.Location = New System.Drawing.Point(10, 5)
        Me.NoteBox.Multiline = True
        Me.NoteBox.Name = Strings2.GetNoteBoxName()
        Me.NoteBox.ReadOnly = True
        Me.NoteBox.Size = New System.Drawing.Size(401, 0)
        Me.NoteBox.TabIndex = 0
        Me.NoteBox.TabStop = False
        '
        'CredentialsForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(416, 248)
        Me.Controls.Add(Me.CredentialsPanel)
        Me.Controls.Add(Me.NotePanel)
        Me.Controls.Add(Me.SiteUrlPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(Strings2.GetIconResourceName()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.GetFormName()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Strings2.GetCredentialsTitle()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.CredentialsPanel.ResumeLayout(False)
        Me.CredentialsPanel.PerformLayout()
        Me.SiteUrlPanel.ResumeLayout(False)
        Me.SiteUrlPanel.PerformLayout()
        Me.NotePanel.ResumeLayout(False)
        Me.NotePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents CloseButton As System.Windows.Forms.Button
    Private WithEvents OKButton As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents ManageUsersButton As System.Windows.Forms.Button
    Friend WithEvents UserNameBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents SiteUrlBox As System.Windows.Forms.TextBox
    Friend WithEvents SiteUrlLabel As System.Windows.Forms.Label
    Friend WithEvents SiteUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents NotePanel As System.Windows.Forms.Panel
    Friend WithEvents NoteBox As System.Windows.Forms.TextBox
    Friend WithEvents AuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationBox As System.Windows.Forms.ComboBox
End Class
End Namespace
