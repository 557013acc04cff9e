Imports Pelvera.SPListX.Exporting.Model

Namespace MetadataExportPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SourceSitePage
    Inherits WizardPageBase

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SourceSitePage))
        Me.URLPanel = New System.Windows.Forms.Panel()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLComboBox = New System.Windows.Forms.ComboBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.StoredProfilePanel = New System.Windows.Forms.Panel()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.ProfileLabel = New System.Windows.Forms.Label()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.UseStoredProfileOption = New System.Windows.Forms.RadioButton()
        Me.StoredProfieCredentialDescriptionLabel = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.AddToFavoritesCheckBox = New System.Windows.Forms.CheckBox()
        Me.IsOnlineCheckBox = New System.Windows.Forms.RadioButton()
        Me.SingleSignOnDescriptionLabel = New System.Windows.Forms.Label()
        Me.CredentialsLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.URLPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.StoredProfilePanel.SuspendLayout()
        Me.SuspendLayout()
        Me.URLPanel.Controls.Add(Me.ValuePanel)
        Me.URLPanel.Controls.Add(Me.URLLabel)
        Me.URLPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.URLPanel.Location = New System.Drawing.Point(0, 0)
        Me.URLPanel.Name = ResourceStrings.URLPanelName()
        Me.URLPanel.Size = New System.Drawing.Size(650, 26)
        Me.URLPanel.TabIndex = 0
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.URLTextBox)
        Me.ValuePanel.Controls.Add(Me.URLComboBox)
        Me.ValuePanel.Location = New System.Drawing.Point(44, 3)
        Me.ValuePanel.Name = ResourceStrings.ValuePanelName()
        Me.ValuePanel.Size = New System.Drawing.Size(580, 21)
        Me.ValuePanel.TabIndex = 49
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLTextBox.Location = New System.Drawing.Point(0, 0)
        Me.URLTextBox.Name = ResourceStrings.URLTextBoxName()
        Me.URLTextBox.ReadOnly = True
        Me.URLTextBox.Size = New System.Drawing.Size(580, 20)
        Me.URLTextBox.TabIndex = 2
        Me.URLComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.URLComboBox.FormattingEnabled = True
        Me.URLComboBox.Location = New System.Drawing.Point(0, 0)
        Me.URLComboBox.Name = ResourceStrings.URLComboBoxName()
        Me.URLComboBox.Size = New System.Drawing.Size(580, 21)
        Me.URLComboBox.TabIndex = 1
        Me.URLComboBox.Visible = False
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(3, 6)
        Me.URLLabel.Name = ResourceStrings.URLLabelName()
        Me.URLLabel.Size = New System.Drawing.Size(35, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = ResourceStrings.URLLabelText()
        Me.StoredProfilePanel.Controls.Add(Me.ExampleLabel)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordTextBox)
        Me.StoredProfilePanel.Controls.Add(Me.PasswordLabel)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileManagerButton)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileList)
        Me.StoredProfilePanel.Controls.Add(Me.ProfileLabel)
        Me.StoredProfilePanel.Enabled = False
        Me.StoredProfilePanel.Location = New System.Drawing.Point(84, 122)
        Me.StoredProfilePanel.Name = ResourceStrings.StoredProfilePanelName()
        Me.StoredProfilePanel.Size = New System.Drawing.Size(471, 77)
        Me.StoredProfilePanel.TabIndex = 5
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(79, 29)
        Me.ExampleLabel.Name = ResourceStrings.ExampleLabelName()
        Me.ExampleLabel.Size = New System.Drawing.Size(254, 13)
        Me.ExampleLabel.TabIndex = 3
        Me.ExampleLabel.Text = ResourceStrings.ExampleLabelText()
        Me.PasswordTextBox.Location = New System.Drawing.Point(82, 50)
        Me.PasswordTextBox.Name = ResourceStrings.PasswordTextBoxName()
        Me.PasswordTextBox.Size = New System.Drawing.Size(247, 20)
        Me.PasswordTextBox.TabIndex = 5
        Me.PasswordTextBox.UseSystemPasswordChar = True
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(5, 53)
        Me.PasswordLabel.Name = ResourceStrings.PasswordLabelName()
        Me.PasswordLabel.Size = New System.Drawing.Size(59, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = ResourceStrings.PasswordLabelText()
        Me.ProfileManagerButton.Location = New System.Drawing.Point(333, 2)
        Me.ProfileManagerButton.Name = ResourceStrings.ProfileManagerButtonName()
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 2
        Me.ProfileManagerButton.Text = ResourceStrings.ProfileManagerButtonText()
        Me.ToolTip.SetToolTip(Me.ProfileManagerButton, ResourceStrings.ProfileManagerButtonToolTip())
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(82, 3)
        Me.ProfileList.Name = ResourceStrings.ProfileListName()
        Me.ProfileList.Size = New System.Drawing.Size(247, 21)
        Me.ProfileList.TabIndex = 1
        Me.ProfileLabel.AutoSize = True
        Me.ProfileLabel.Location = New System.Drawing.Point(5, 7)
        Me.ProfileLabel.Name = ResourceStrings.ProfileLabelName()
        Me.ProfileLabel.Size = New System.Drawing.Size(61, 13)
        Me.ProfileLabel.TabIndex = 0
        Me.ProfileLabel.Text = ResourceStrings.ProfileLabelText()
        Me.ButtonImageList.ImageStream = CType(resources.GetObject(ResourceStrings.ButtonImageListStream()), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, ResourceStrings.ButtonImageKey())
        Me.UseStoredProfileOption.AutoSize = True
        Me.UseStoredProfileOption.Font = New System.Drawing.Font(ResourceStrings.LabelFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseStoredProfileOption.Location = New System.Drawing.Point(44, 68)
        Me.UseStoredProfileOption.Name = ResourceStrings.UseStoredProfileOptionName()
        Me.UseStoredProfileOption.Size = New System.Drawing.Size(324, 17)
        Me.UseStoredProfileOption.TabIndex = 3
        Me.UseStoredProfileOption.Text = ResourceStrings.UseStoredProfileOptionText()
        Me.UseStoredProfileOption.UseVisualStyleBackColor = True
        Me.StoredProfieCredentialDescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StoredProfieCredentialDescriptionLabel.Location = New System.Drawing.Point(59, 88)
        Me.StoredProfieCredentialDescriptionLabel.Name = ResourceStrings.StoredProfileDescriptionName()
        Me.StoredProfieCredentialDescriptionLabel.Size = New System.Drawing.Size(565, 29)
        Me.StoredProfieCredentialDescriptionLabel.TabIndex = 4
        Me.StoredProfieCredentialDescriptionLabel.Text = ResourceStrings.StoredProfileDescriptionText()
        Me.AddToFavoritesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddToFavoritesCheckBox.AutoSize = True
        Me.AddToFavoritesCheckBox.Location = New System.Drawing.Point(529, 30)
        Me.AddToFavoritesCheckBox.Name = ResourceStrings.AddToFavoritesName()
        Me.AddToFavoritesCheckBox.Size = New System.Drawing.Size(103, 17)
        Me.AddToFavoritesCheckBox.TabIndex = 9
        Me.AddToFavoritesCheckBox.Text = ResourceStrings.AddToFavoritesText()
        Me.AddToFavoritesCheckBox.UseVisualStyleBackColor = True
        Me.IsOnlineCheckBox.AutoSize = True
        Me.IsOnlineCheckBox.Font = New System.Drawing.Font(ResourceStrings.LabelFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOnlineCheckBox.Location = New System.Drawing.Point(44, 205)
        Me.IsOnlineCheckBox.Name = ResourceStrings.IsOnlineName()
        Me.IsOnlineCheckBox.Size = New System.Drawing.Size(455, 17)
        Me.IsOnlineCheckBox.TabIndex = 7
        Me.IsOnlineCheckBox.Text = ResourceStrings.IsOnlineText()
        Me.IsOnlineCheckBox.UseVisualStyleBackColor = True
        Me.SingleSignOnDescriptionLabel.AutoSize = True
        Me.SingleSignOnDescriptionLabel.Location = New System.Drawing.Point(60, 225)
        Me.SingleSignOnDescriptionLabel.Name = ResourceStrings.SingleSignOnDescriptionName()
        Me.SingleSignOnDescriptionLabel.Size = New System.Drawing.Size(438, 13)
        Me.SingleSignOnDescriptionLabel.TabIndex = 8
        Me.SingleSignOnDescriptionLabel.Text = ResourceStrings.SingleSignOnDescriptionText()
        Me.CredentialsLabel.AutoSize = True
        Me.CredentialsLabel.Font = New System.Drawing.Font(ResourceStrings.LabelFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CredentialsLabel.Location = New System.Drawing.Point(3, 44)
        Me.CredentialsLabel.Name = ResourceStrings.CredentialsLabelName()
        Me.CredentialsLabel.Size = New System.Drawing.Size(160, 13)
        Me.CredentialsLabel.TabIndex = 10
        Me.CredentialsLabel.Text = ResourceStrings.CredentialsLabelText()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CredentialsLabel)
        Me.Controls.Add(Me.SingleSignOnDescriptionLabel)
        Me.Controls.Add(Me.IsOnlineCheckBox)
        Me.Controls.Add(Me.AddToFavoritesCheckBox)
        Me.Controls.Add(Me.StoredProfieCredentialDescriptionLabel)
        Me.Controls.Add(Me.StoredProfilePanel)
        Me.Controls.Add(Me.UseStoredProfileOption)
        Me.Controls.Add(Me.URLPanel)
        Me.SetViewDescription(resources.GetString(ResourceStrings.ViewDescriptionKey()))
        Me.Name = ResourceStrings.ViewName()
        Me.Size = New System.Drawing.Size(650, 315)
        Me.SetViewTitle(ResourceStrings.ViewTitle())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.URLPanel.ResumeLayout(False)
        Me.URLPanel.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.StoredProfilePanel.ResumeLayout(False)
        Me.StoredProfilePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private WithEvents URLPanel As System.Windows.Forms.Panel
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents StoredProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileLabel As System.Windows.Forms.Label
    Private WithEvents UseStoredProfileOption As System.Windows.Forms.RadioButton
    Friend WithEvents StoredProfieCredentialDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents URLComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AddToFavoritesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IsOnlineCheckBox As System.Windows.Forms.RadioButton
    Friend WithEvents SingleSignOnDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CredentialsLabel As System.Windows.Forms.Label
End Class
End Namespace
