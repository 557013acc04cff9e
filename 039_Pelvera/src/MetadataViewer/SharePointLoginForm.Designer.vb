Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointLoginForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharePointLoginForm))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ActionSeparator = New System.Windows.Forms.GroupBox()
        Me.DetailsPanel = New System.Windows.Forms.Panel()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.AuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.UrlLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ProfileCombo = New System.Windows.Forms.ComboBox()
        Me.IsOnlineCheckBox = New System.Windows.Forms.RadioButton()
        Me.SpecifiedCredentialRadioButton = New System.Windows.Forms.RadioButton()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.FileNameLabel = New System.Windows.Forms.Label()
        Me.LoadWorker = New System.ComponentModel.BackgroundWorker()
        Me.MetadataFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.MiniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerSeparator = New System.Windows.Forms.GroupBox()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActionPanel.SuspendLayout()
        Me.DetailsPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(286, 6)
        Me.cmdCancel.Name = ResourceStrings.Strings2.GetCancelButtonName()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = ResourceStrings.Strings2.GetCancelButtonText()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(206, 6)
        Me.cmdOK.Name = ResourceStrings.Strings2.GetOkButtonName()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = ResourceStrings.Strings2.GetOkButtonText()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionSeparator)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 136)
        Me.ActionPanel.Name = ResourceStrings.Strings2.GetActionPanelName()
        Me.ActionPanel.Size = New System.Drawing.Size(369, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'ActionSeparator
        '
        Me.ActionSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionSeparator.Location = New System.Drawing.Point(0, 0)
        Me.ActionSeparator.Name = ResourceStrings.Strings2.GetActionSeparatorName()
        Me.ActionSeparator.Size = New System.Drawing.Size(369, 2)
        Me.ActionSeparator.TabIndex = 34
        Me.ActionSeparator.TabStop = False
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.TypeLabel)
        Me.DetailsPanel.Controls.Add(Me.AuthenticationCombo)
        Me.DetailsPanel.Controls.Add(Me.UrlLabel)
        Me.DetailsPanel.Controls.Add(Me.BrowseButton)
        Me.DetailsPanel.Controls.Add(Me.ProfileCombo)
        Me.DetailsPanel.Controls.Add(Me.IsOnlineCheckBox)
        Me.DetailsPanel.Controls.Add(Me.SpecifiedCredentialRadioButton)
        Me.DetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsPanel.Location = New System.Drawing.Point(0, 61)
        Me.DetailsPanel.Name = ResourceStrings.Strings2.GetDetailsPanelName()
        Me.DetailsPanel.Size = New System.Drawing.Size(369, 75)
        Me.DetailsPanel.TabIndex = 2
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(7, 42)
        Me.TypeLabel.Name = ResourceStrings.Strings2.GetTypeLabelName()
        Me.TypeLabel.Size = New System.Drawing.Size(41, 13)
        Me.TypeLabel.TabIndex = 91
        Me.TypeLabel.Text = ResourceStrings.Strings2.GetTypeLabelText()
        '
        'AuthenticationCombo
        '
        Me.AuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationCombo.FormattingEnabled = True
        Me.AuthenticationCombo.Items.AddRange(New Object() {ResourceStrings.Strings2.GetAuthenticationOptionOne(), ResourceStrings.Strings2.GetAuthenticationOptionTwo(), ResourceStrings.Strings2.GetAuthenticationOptionThree(), ResourceStrings.Strings2.GetAuthenticationOptionFour()})
        Me.AuthenticationCombo.Location = New System.Drawing.Point(105, 7)
        Me.AuthenticationCombo.Name = ResourceStrings.Strings2.GetAuthenticationComboName()
        Me.AuthenticationCombo.Size = New System.Drawing.Size(206, 21)
        Me.AuthenticationCombo.TabIndex = 86
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Location = New System.Drawing.Point(5, 10)
        Me.UrlLabel.Name = ResourceStrings.Strings2.GetUrlLabelName()
        Me.UrlLabel.Size = New System.Drawing.Size(81, 13)
        Me.UrlLabel.TabIndex = 89
        Me.UrlLabel.Text = ResourceStrings.Strings2.GetUrlLabelText()
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(319, 37)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BrowseButton.Name = ResourceStrings.Strings2.GetBrowseButtonName()
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 88
        Me.BrowseButton.Text = ResourceStrings.Strings2.GetBrowseButtonText()
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ProfileCombo
        '
        Me.ProfileCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfileCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileCombo.FormattingEnabled = True
        Me.ProfileCombo.Location = New System.Drawing.Point(105, 38)
        Me.ProfileCombo.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ProfileCombo.Name = ResourceStrings.Strings2.GetProfileComboName()
        Me.ProfileCombo.Size = New System.Drawing.Size(206, 21)
        Me.ProfileCombo.TabIndex = 87
        '
        'IsOnlineCheckBox
        '
        Me.IsOnlineCheckBox.AutoSize = True
        Me.IsOnlineCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOnlineCheckBox.Location = New System.Drawing.Point(9, 93)
        Me.IsOnlineCheckBox.Name = ResourceStrings.Strings2.GetIsOnlineName()
        Me.IsOnlineCheckBox.Size = New System.Drawing.Size(310, 17)
        Me.IsOnlineCheckBox.TabIndex = 86
        Me.IsOnlineCheckBox.Text = ResourceStrings.Strings2.GetIsOnlineText()
        Me.IsOnlineCheckBox.UseVisualStyleBackColor = True
        Me.IsOnlineCheckBox.Visible = False
        '
        'SpecifiedCredentialRadioButton
        '
        Me.SpecifiedCredentialRadioButton.AutoSize = True
        Me.SpecifiedCredentialRadioButton.Checked = True
        Me.SpecifiedCredentialRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecifiedCredentialRadioButton.Location = New System.Drawing.Point(12, 107)
        Me.SpecifiedCredentialRadioButton.Name = ResourceStrings.Strings2.GetSpecifiedCredentialName()
        Me.SpecifiedCredentialRadioButton.Size = New System.Drawing.Size(80, 17)
        Me.SpecifiedCredentialRadioButton.TabIndex = 85
        Me.SpecifiedCredentialRadioButton.TabStop = True
        Me.SpecifiedCredentialRadioButton.Text = ResourceStrings.Strings2.GetSpecifiedCredentialText()
        Me.SpecifiedCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.UrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.UrlTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.UrlTextBox.Location = New System.Drawing.Point(105, 34)
        Me.UrlTextBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UrlTextBox.Name = ResourceStrings.Strings2.GetUrlTextBoxName()
        Me.UrlTextBox.Size = New System.Drawing.Size(244, 21)
        Me.UrlTextBox.TabIndex = 6
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(5, 37)
        Me.FileNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FileNameLabel.Name = ResourceStrings.Strings2.GetFileNameLabelName()
        Me.FileNameLabel.Size = New System.Drawing.Size(100, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = ResourceStrings.Strings2.GetFileNameLabelText()
        '
        'LoadWorker
        '
        Me.LoadWorker.WorkerReportsProgress = True
        Me.LoadWorker.WorkerSupportsCancellation = True
        '
        'MetadataFileDialog
        '
        Me.MetadataFileDialog.Multiselect = True
        Me.MetadataFileDialog.Title = "Select Excel File"
        '
        'FolderDialog
        '
        Me.FolderDialog.Description = ResourceStrings.Strings2.GetFolderDialogDescription()
        '
        'MiniToolStrip
        '
        Me.MiniToolStrip.AutoSize = False
        Me.MiniToolStrip.CanOverflow = False
        Me.MiniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MiniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MiniToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MiniToolStrip.Name = ResourceStrings.Strings2.GetMiniToolStripName()
        Me.MiniToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MiniToolStrip.Size = New System.Drawing.Size(443, 29)
        Me.MiniToolStrip.TabIndex = 70
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerSeparator)
        Me.BannerPanel.Controls.Add(Me.TitlePanel)
        Me.BannerPanel.Controls.Add(Me.UrlTextBox)
        Me.BannerPanel.Controls.Add(Me.FileNameLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = ResourceStrings.Strings2.GetBannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(369, 61)
        Me.BannerPanel.TabIndex = 1
        '
        'BannerSeparator
        '
        Me.BannerSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerSeparator.Location = New System.Drawing.Point(0, 28)
        Me.BannerSeparator.Name = ResourceStrings.Strings2.GetBannerSeparatorName()
        Me.BannerSeparator.Size = New System.Drawing.Size(369, 2)
        Me.BannerSeparator.TabIndex = 35
        Me.BannerSeparator.TabStop = False
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.BannerLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "Panel1"
        Me.TitlePanel.Size = New System.Drawing.Size(369, 28)
        Me.TitlePanel.TabIndex = 7
        '
        'BannerLabel
        '
        Me.BannerLabel.AutoSize = True
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BannerLabel.Name = ResourceStrings.Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(242, 13)
        Me.BannerLabel.TabIndex = 1
        Me.BannerLabel.Text = ResourceStrings.Strings2.GetBannerLabelText()
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = ResourceStrings.Strings2.GetNameColumnHeader()
        Me.NameColumn.Name = ResourceStrings.Strings2.GetNameColumnName()
        Me.NameColumn.Width = 474
        '
        'SharePointLoginForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(369, 169)
        Me.Controls.Add(Me.DetailsPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(ResourceStrings.Strings2.GetIconResourceName()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.Strings2.GetFormName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ResourceStrings.Strings2.GetFormTitle()
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailsPanel.ResumeLayout(False)
        Me.DetailsPanel.PerformLayout()
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.TitlePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailsPanel As System.Windows.Forms.Panel
    Friend WithEvents LoadWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MetadataFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MiniToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Private WithEvents SpecifiedCredentialRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents IsOnlineCheckBox As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ProfileCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ActionSeparator As System.Windows.Forms.GroupBox
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents AuthenticationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UrlLabel As System.Windows.Forms.Label

End Class
End Namespace
