Imports ExportWizard

Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginDialog))
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.DestinationDetailPanel = New System.Windows.Forms.Panel()
        Me.DestinationAuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.DestinationAuthenticationLabel = New System.Windows.Forms.Label()
        Me.DestinationExampleLabel = New System.Windows.Forms.Label()
        Me.DestinationBrowseButton = New System.Windows.Forms.Button()
        Me.DestinationProfileCombo = New System.Windows.Forms.ComboBox()
        Me.DestinationUsernameLabel = New System.Windows.Forms.Label()
        Me.DestinationPasswordLabel = New System.Windows.Forms.Label()
        Me.DestinationPasswordBox = New System.Windows.Forms.TextBox()
        Me.DestinationUrlPanel = New System.Windows.Forms.Panel()
        Me.DestinationUrlTextBox = New System.Windows.Forms.TextBox()
        Me.DestinationUrlLabel = New System.Windows.Forms.Label()
        Me.DestinationUseCredentialLabel = New System.Windows.Forms.Label()
        Me.DestinationIconPanel = New System.Windows.Forms.Panel()
        Me.DestinationHeaderLabel = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceProfilePanel = New System.Windows.Forms.Panel()
        Me.SourceAuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.SourceAuthenticationLabel = New System.Windows.Forms.Label()
        Me.SourceExampleLabel = New System.Windows.Forms.Label()
        Me.SourceProfileBrowseButton = New System.Windows.Forms.Button()
        Me.SourceProfileCombo = New System.Windows.Forms.ComboBox()
        Me.SourceUsernameLabel = New System.Windows.Forms.Label()
        Me.SourcePasswordLabel = New System.Windows.Forms.Label()
        Me.SourcePasswordBox = New System.Windows.Forms.TextBox()
        Me.SourceUrlPanel = New System.Windows.Forms.Panel()
        Me.SourceUrlTextBox = New System.Windows.Forms.TextBox()
        Me.SourceUrlLabel = New System.Windows.Forms.Label()
        Me.SourceUseCredentialLabel = New System.Windows.Forms.Label()
        Me.SourceIconPanel = New System.Windows.Forms.Panel()
        Me.SourceHeaderLabel = New System.Windows.Forms.Label()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        Me.DestinationDetailPanel.SuspendLayout()
        Me.DestinationUrlPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SourceProfilePanel.SuspendLayout()
        Me.SourceUrlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 47)
        Me.Sep1.Name = Strings2.GetSeparatorName()
        Me.Sep1.Size = New System.Drawing.Size(436, 4)
        Me.Sep1.TabIndex = 0
        Me.Sep1.TabStop = False
        Me.Sep1.Text = Strings2.GetActionSeparatorName()
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = Strings2.GetTopSeparatorName()
        Me.Seperator1.Size = New System.Drawing.Size(436, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(354, 8)
        Me.cmdCancel.Name = Strings2.GetCancelButtonName()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = Strings2.GetCancelButtonText()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(274, 8)
        Me.cmdOK.Name = Strings2.GetOkButtonName()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = Strings2.GetOkButtonText()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(9, 3)
        Me.BannerLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.BannerLabel.Name = Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(420, 42)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Strings2.GetBannerText()
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Strings2.GetBannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(436, 51)
        Me.BannerPanel.TabIndex = 0
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 417)
        Me.ActionPanel.Name = Strings2.GetActionPanelName()
        Me.ActionPanel.Size = New System.Drawing.Size(436, 33)
        Me.ActionPanel.TabIndex = 2
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.DestinationPanel)
        Me.ContentPanel.Controls.Add(Me.SourcePanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 51)
        Me.ContentPanel.Name = Strings2.GetDetailsPanelName()
        Me.ContentPanel.Size = New System.Drawing.Size(436, 366)
        Me.ContentPanel.TabIndex = 1
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.DestinationDetailPanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationUrlPanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationUseCredentialLabel)
        Me.DestinationPanel.Controls.Add(Me.DestinationIconPanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationHeaderLabel)
        Me.DestinationPanel.Location = New System.Drawing.Point(4, 183)
        Me.DestinationPanel.Name = Strings2.GetDestinationPanelName()
        Me.DestinationPanel.Size = New System.Drawing.Size(430, 179)
        Me.DestinationPanel.TabIndex = 1
        '
        'DestinationDetailPanel
        '
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationAuthenticationCombo)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationAuthenticationLabel)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationExampleLabel)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationBrowseButton)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationProfileCombo)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationUsernameLabel)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationPasswordLabel)
        Me.DestinationDetailPanel.Controls.Add(Me.DestinationPasswordBox)
        Me.DestinationDetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationDetailPanel.Location = New System.Drawing.Point(31, 70)
        Me.DestinationDetailPanel.Name = Strings2.GetDestinationDetailPanelName()
        Me.DestinationDetailPanel.Size = New System.Drawing.Size(399, 109)
        Me.DestinationDetailPanel.TabIndex = 4
        '
        'DestinationAuthenticationCombo
        '
        Me.DestinationAuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DestinationAuthenticationCombo.FormattingEnabled = True
        Me.DestinationAuthenticationCombo.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree()})
        Me.DestinationAuthenticationCombo.Location = New System.Drawing.Point(93, 7)
        Me.DestinationAuthenticationCombo.Name = Strings2.GetDestinationAuthenticationComboName()
        Me.DestinationAuthenticationCombo.Size = New System.Drawing.Size(256, 21)
        Me.DestinationAuthenticationCombo.TabIndex = 1
        '
        'DestinationAuthenticationLabel
        '
        Me.DestinationAuthenticationLabel.Location = New System.Drawing.Point(9, 10)
        Me.DestinationAuthenticationLabel.Name = Strings2.GetDestinationAuthenticationLabelName()
        Me.DestinationAuthenticationLabel.Size = New System.Drawing.Size(89, 20)
        Me.DestinationAuthenticationLabel.TabIndex = 8
        Me.DestinationAuthenticationLabel.Text = Strings2.GetUrlLabelText()
        '
        'DestinationExampleLabel
        '
        Me.DestinationExampleLabel.AutoSize = True
        Me.DestinationExampleLabel.Location = New System.Drawing.Point(90, 62)
        Me.DestinationExampleLabel.Name = Strings2.GetDestinationExampleLabelName()
        Me.DestinationExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.DestinationExampleLabel.TabIndex = 3
        Me.DestinationExampleLabel.Text = Strings2.GetExampleText()
        '
        'DestinationBrowseButton
        '
        Me.DestinationBrowseButton.ImageKey = Strings2.GetBrowseImageKey()
        Me.DestinationBrowseButton.Location = New System.Drawing.Point(355, 37)
        Me.DestinationBrowseButton.Name = Strings2.GetDestinationBrowseButtonName()
        Me.DestinationBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.DestinationBrowseButton.TabIndex = 2
        Me.DestinationBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.DestinationBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationBrowseButton.UseVisualStyleBackColor = True
        '
        'DestinationProfileCombo
        '
        Me.DestinationProfileCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DestinationProfileCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DestinationProfileCombo.FormattingEnabled = True
        Me.DestinationProfileCombo.Location = New System.Drawing.Point(93, 38)
        Me.DestinationProfileCombo.Name = Strings2.GetDestinationProfileComboName()
        Me.DestinationProfileCombo.Size = New System.Drawing.Size(256, 21)
        Me.DestinationProfileCombo.TabIndex = 1
        '
        'DestinationUsernameLabel
        '
        Me.DestinationUsernameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DestinationUsernameLabel.Location = New System.Drawing.Point(12, 41)
        Me.DestinationUsernameLabel.Name = Strings2.GetDestinationUsernameLabelName()
        Me.DestinationUsernameLabel.Size = New System.Drawing.Size(60, 20)
        Me.DestinationUsernameLabel.TabIndex = 0
        Me.DestinationUsernameLabel.Text = Strings2.GetUsernameLabelText()
        '
        'DestinationPasswordLabel
        '
        Me.DestinationPasswordLabel.AutoSize = True
        Me.DestinationPasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DestinationPasswordLabel.Location = New System.Drawing.Point(12, 85)
        Me.DestinationPasswordLabel.Name = Strings2.GetDestinationPasswordLabelName()
        Me.DestinationPasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.DestinationPasswordLabel.TabIndex = 4
        Me.DestinationPasswordLabel.Text = Strings2.GetPasswordLabelText()
        '
        'DestinationPasswordBox
        '
        Me.DestinationPasswordBox.Location = New System.Drawing.Point(93, 82)
        Me.DestinationPasswordBox.Name = Strings2.GetDestinationPasswordBoxName()
        Me.DestinationPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.DestinationPasswordBox.Size = New System.Drawing.Size(256, 21)
        Me.DestinationPasswordBox.TabIndex = 5
        Me.DestinationPasswordBox.UseSystemPasswordChar = True
        '
        'DestinationUrlPanel
        '
        Me.DestinationUrlPanel.Controls.Add(Me.DestinationUrlTextBox)
        Me.DestinationUrlPanel.Controls.Add(Me.DestinationUrlLabel)
        Me.DestinationUrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationUrlPanel.Location = New System.Drawing.Point(31, 34)
        Me.DestinationUrlPanel.Name = Strings2.GetDestinationUrlPanelName()
        Me.DestinationUrlPanel.Size = New System.Drawing.Size(399, 36)
        Me.DestinationUrlPanel.TabIndex = 3
        '
        'DestinationUrlTextBox
        '
        Me.DestinationUrlTextBox.Location = New System.Drawing.Point(93, 9)
        Me.DestinationUrlTextBox.Name = Strings2.GetDestinationUrlTextBoxName()
        Me.DestinationUrlTextBox.ReadOnly = True
        Me.DestinationUrlTextBox.Size = New System.Drawing.Size(256, 21)
        Me.DestinationUrlTextBox.TabIndex = 0
        '
        'DestinationUrlLabel
        '
        Me.DestinationUrlLabel.AutoSize = True
        Me.DestinationUrlLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DestinationUrlLabel.Location = New System.Drawing.Point(12, 12)
        Me.DestinationUrlLabel.Name = Strings2.GetDestinationUrlLabelName()
        Me.DestinationUrlLabel.Size = New System.Drawing.Size(30, 13)
        Me.DestinationUrlLabel.TabIndex = 10
        Me.DestinationUrlLabel.Text = Strings2.GetUrlText()
        '
        'DestinationUseCredentialLabel
        '
        Me.DestinationUseCredentialLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationUseCredentialLabel.Location = New System.Drawing.Point(31, 13)
        Me.DestinationUseCredentialLabel.Name = Strings2.GetDestinationUseCredentialLabelName()
        Me.DestinationUseCredentialLabel.Size = New System.Drawing.Size(399, 21)
        Me.DestinationUseCredentialLabel.TabIndex = 1
        Me.DestinationUseCredentialLabel.Text = Strings2.GetDestinationUseCredentialText()
        Me.DestinationUseCredentialLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DestinationIconPanel
        '
        Me.DestinationIconPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.DestinationIconPanel.Location = New System.Drawing.Point(0, 13)
        Me.DestinationIconPanel.Name = Strings2.GetDestinationIconPanelName()
        Me.DestinationIconPanel.Size = New System.Drawing.Size(31, 166)
        Me.DestinationIconPanel.TabIndex = 0
        '
        'DestinationHeaderLabel
        '
        Me.DestinationHeaderLabel.AutoSize = True
        Me.DestinationHeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationHeaderLabel.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationHeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationHeaderLabel.Name = Strings2.GetDestinationHeaderLabelName()
        Me.DestinationHeaderLabel.Size = New System.Drawing.Size(137, 13)
        Me.DestinationHeaderLabel.TabIndex = 0
        Me.DestinationHeaderLabel.Text = Strings2.GetDestinationHeaderText()
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceProfilePanel)
        Me.SourcePanel.Controls.Add(Me.SourceUrlPanel)
        Me.SourcePanel.Controls.Add(Me.SourceUseCredentialLabel)
        Me.SourcePanel.Controls.Add(Me.SourceIconPanel)
        Me.SourcePanel.Controls.Add(Me.SourceHeaderLabel)
        Me.SourcePanel.Location = New System.Drawing.Point(3, 4)
        Me.SourcePanel.Name = Strings2.GetSourcePanelName()
        Me.SourcePanel.Size = New System.Drawing.Size(431, 173)
        Me.SourcePanel.TabIndex = 0
        '
        'SourceProfilePanel
        '
        Me.SourceProfilePanel.Controls.Add(Me.SourceAuthenticationCombo)
        Me.SourceProfilePanel.Controls.Add(Me.SourceAuthenticationLabel)
        Me.SourceProfilePanel.Controls.Add(Me.SourceExampleLabel)
        Me.SourceProfilePanel.Controls.Add(Me.SourceProfileBrowseButton)
        Me.SourceProfilePanel.Controls.Add(Me.SourceProfileCombo)
        Me.SourceProfilePanel.Controls.Add(Me.SourceUsernameLabel)
        Me.SourceProfilePanel.Controls.Add(Me.SourcePasswordLabel)
        Me.SourceProfilePanel.Controls.Add(Me.SourcePasswordBox)
        Me.SourceProfilePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceProfilePanel.Location = New System.Drawing.Point(31, 70)
        Me.SourceProfilePanel.Name = Strings2.GetSourceProfilePanelName()
        Me.SourceProfilePanel.Size = New System.Drawing.Size(400, 103)
        Me.SourceProfilePanel.TabIndex = 3
        '
        'SourceAuthenticationCombo
        '
        Me.SourceAuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceAuthenticationCombo.FormattingEnabled = True
        Me.SourceAuthenticationCombo.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree()})
        Me.SourceAuthenticationCombo.Location = New System.Drawing.Point(94, 3)
        Me.SourceAuthenticationCombo.Name = Strings2.GetSourceAuthenticationComboName()
        Me.SourceAuthenticationCombo.Size = New System.Drawing.Size(254, 21)
        Me.SourceAuthenticationCombo.TabIndex = 1
        '
        'SourceAuthenticationLabel
        '
        Me.SourceAuthenticationLabel.Location = New System.Drawing.Point(10, 6)
        Me.SourceAuthenticationLabel.Name = Strings2.GetSourceAuthenticationLabelName()
        Me.SourceAuthenticationLabel.Size = New System.Drawing.Size(89, 20)
        Me.SourceAuthenticationLabel.TabIndex = 6
        Me.SourceAuthenticationLabel.Text = Strings2.GetUrlLabelText()
        '
        'SourceExampleLabel
        '
        Me.SourceExampleLabel.AutoSize = True
        Me.SourceExampleLabel.Location = New System.Drawing.Point(90, 56)
        Me.SourceExampleLabel.Name = Strings2.GetSourceExampleLabelName()
        Me.SourceExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.SourceExampleLabel.TabIndex = 3
        Me.SourceExampleLabel.Text = Strings2.GetExampleText()
        '
        'SourceProfileBrowseButton
        '
        Me.SourceProfileBrowseButton.ImageKey = Strings2.GetBrowseImageKey()
        Me.SourceProfileBrowseButton.Location = New System.Drawing.Point(355, 31)
        Me.SourceProfileBrowseButton.Name = Strings2.GetSourceBrowseButtonName()
        Me.SourceProfileBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.SourceProfileBrowseButton.TabIndex = 2
        Me.SourceProfileBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.SourceProfileBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceProfileBrowseButton.UseVisualStyleBackColor = True
        '
        'SourceProfileCombo
        '
        Me.SourceProfileCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SourceProfileCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SourceProfileCombo.FormattingEnabled = True
        Me.SourceProfileCombo.Location = New System.Drawing.Point(93, 33)
        Me.SourceProfileCombo.Name = Strings2.GetSourceProfileComboName()
        Me.SourceProfileCombo.Size = New System.Drawing.Size(256, 21)
        Me.SourceProfileCombo.TabIndex = 1
        '
        'SourceUsernameLabel
        '
        Me.SourceUsernameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SourceUsernameLabel.Location = New System.Drawing.Point(13, 35)
        Me.SourceUsernameLabel.Name = Strings2.GetSourceUsernameLabelName()
        Me.SourceUsernameLabel.Size = New System.Drawing.Size(60, 20)
        Me.SourceUsernameLabel.TabIndex = 0
        Me.SourceUsernameLabel.Text = Strings2.GetUsernameLabelText()
        '
        'SourcePasswordLabel
        '
        Me.SourcePasswordLabel.AutoSize = True
        Me.SourcePasswordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SourcePasswordLabel.Location = New System.Drawing.Point(13, 80)
        Me.SourcePasswordLabel.Name = Strings2.GetSourcePasswordLabelName()
        Me.SourcePasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.SourcePasswordLabel.TabIndex = 4
        Me.SourcePasswordLabel.Text = Strings2.GetPasswordLabelText()
        '
        'SourcePasswordBox
        '
        Me.SourcePasswordBox.Location = New System.Drawing.Point(93, 77)
        Me.SourcePasswordBox.Name = Strings2.GetSourcePasswordBoxName()
        Me.SourcePasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SourcePasswordBox.Size = New System.Drawing.Size(256, 21)
        Me.SourcePasswordBox.TabIndex = 5
        Me.SourcePasswordBox.UseSystemPasswordChar = True
        '
        'SourceUrlPanel
        '
        Me.SourceUrlPanel.Controls.Add(Me.SourceUrlTextBox)
        Me.SourceUrlPanel.Controls.Add(Me.SourceUrlLabel)
        Me.SourceUrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceUrlPanel.Location = New System.Drawing.Point(31, 34)
        Me.SourceUrlPanel.Name = Strings2.GetSourceUrlPanelName()
        Me.SourceUrlPanel.Size = New System.Drawing.Size(400, 36)
        Me.SourceUrlPanel.TabIndex = 2
        '
        'SourceUrlTextBox
        '
        Me.SourceUrlTextBox.Location = New System.Drawing.Point(93, 9)
        Me.SourceUrlTextBox.Name = Strings2.GetSourceUrlTextBoxName()
        Me.SourceUrlTextBox.ReadOnly = True
        Me.SourceUrlTextBox.Size = New System.Drawing.Size(255, 21)
        Me.SourceUrlTextBox.TabIndex = 0
        '
        'SourceUrlLabel
        '
        Me.SourceUrlLabel.AutoSize = True
        Me.SourceUrlLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SourceUrlLabel.Location = New System.Drawing.Point(13, 12)
        Me.SourceUrlLabel.Name = Strings2.GetSourceUrlLabelName()
        Me.SourceUrlLabel.Size = New System.Drawing.Size(30, 13)
        Me.SourceUrlLabel.TabIndex = 1
        Me.SourceUrlLabel.Text = Strings2.GetUrlText()
        '
        'SourceUseCredentialLabel
        '
        Me.SourceUseCredentialLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceUseCredentialLabel.Location = New System.Drawing.Point(31, 13)
        Me.SourceUseCredentialLabel.Name = Strings2.GetSourceUseCredentialLabelName()
        Me.SourceUseCredentialLabel.Size = New System.Drawing.Size(400, 21)
        Me.SourceUseCredentialLabel.TabIndex = 1
        Me.SourceUseCredentialLabel.Text = Strings2.GetSourceUseCredentialText()
        Me.SourceUseCredentialLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SourceIconPanel
        '
        Me.SourceIconPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.SourceIconPanel.Location = New System.Drawing.Point(0, 13)
        Me.SourceIconPanel.Name = Strings2.GetSourceIconPanelName()
        Me.SourceIconPanel.Size = New System.Drawing.Size(31, 160)
        Me.SourceIconPanel.TabIndex = 4
        '
        'SourceHeaderLabel
        '
        Me.SourceHeaderLabel.AutoSize = True
        Me.SourceHeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceHeaderLabel.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceHeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.SourceHeaderLabel.Name = Strings2.GetTypeLabelName()
        Me.SourceHeaderLabel.Size = New System.Drawing.Size(111, 13)
        Me.SourceHeaderLabel.TabIndex = 0
        Me.SourceHeaderLabel.Text = Strings2.GetSourceHeaderText()
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject(Strings2.GetImageStreamResourceName()), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.ButtonImageList.Images.SetKeyName(0, Strings2.GetBrowseImageName())
        '
        'LoginDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(436, 450)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(Strings2.GetIconResourceName()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.GetFormName()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Strings2.GetFormText()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.DestinationPanel.ResumeLayout(False)
        Me.DestinationPanel.PerformLayout()
        Me.DestinationDetailPanel.ResumeLayout(False)
        Me.DestinationDetailPanel.PerformLayout()
        Me.DestinationUrlPanel.ResumeLayout(False)
        Me.DestinationUrlPanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.SourceProfilePanel.ResumeLayout(False)
        Me.SourceProfilePanel.PerformLayout()
        Me.SourceUrlPanel.ResumeLayout(False)
        Me.SourceUrlPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SourcePasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourceProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceProfileBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SourceProfileCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationDetailPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationProfileCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUsernameLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SourceUsernameLabel As System.Windows.Forms.Label
    Friend WithEvents SourceUseCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationUseCredentialLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationExampleLabel As System.Windows.Forms.Label
    Friend WithEvents SourceExampleLabel As System.Windows.Forms.Label
    Friend WithEvents SourceIconPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceUrlLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationUrlPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUrlLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationIconPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceAuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationAuthenticationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationAuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents SourceAuthenticationCombo As System.Windows.Forms.ComboBox

End Class
End Namespace
