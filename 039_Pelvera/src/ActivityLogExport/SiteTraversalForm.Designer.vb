Imports ExportWizard

Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteTraversalForm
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
        Me.components = New System.ComponentModel.Container()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerGroupBox = New System.Windows.Forms.GroupBox()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.FeaturePanel = New System.Windows.Forms.Panel()
        Me.ActivateFeatureYesRadio = New System.Windows.Forms.RadioButton()
        Me.ActivateFeatureNoRadio = New System.Windows.Forms.RadioButton()
        Me.FeatureIcon = New System.Windows.Forms.PictureBox()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.MigrationOptionPanel = New System.Windows.Forms.Panel()
        Me.SiteTraversalLabel = New System.Windows.Forms.Label()
        Me.MigrateAllRadio = New System.Windows.Forms.RadioButton()
        Me.MigrateTopLevelRadio = New System.Windows.Forms.RadioButton()
        Me.SiteTemplateCombo = New System.Windows.Forms.ComboBox()
        Me.TemplateLabel = New System.Windows.Forms.Label()
        Me.TopSitePanel = New System.Windows.Forms.Panel()
        Me.CreateTopSiteYesButton = New System.Windows.Forms.RadioButton()
        Me.CreateTopSiteNoButton = New System.Windows.Forms.RadioButton()
        Me.TopSiteIcon = New System.Windows.Forms.PictureBox()
        Me.TopSiteLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ButtonGroupBox = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.FeaturePanel.SuspendLayout()
        CType(Me.FeatureIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MigrationOptionPanel.SuspendLayout()
        Me.TopSitePanel.SuspendLayout()
        CType(Me.TopSiteIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BannerPanel.Controls.Add(Me.BannerGroupBox)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Strings2.GetBannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(467, 35)
        Me.BannerPanel.TabIndex = 1
        '
        'BannerGroupBox
        '
        Me.BannerGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerGroupBox.Location = New System.Drawing.Point(0, 34)
        Me.BannerGroupBox.Name = Strings2.GetActionSeparatorName()
        Me.BannerGroupBox.Size = New System.Drawing.Size(467, 1)
        Me.BannerGroupBox.TabIndex = 11
        Me.BannerGroupBox.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(467, 35)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Strings2.GetSiteTemplateBannerText()
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.FeaturePanel)
        Me.ContentPanel.Controls.Add(Me.WarningLabel)
        Me.ContentPanel.Controls.Add(Me.NoteLabel)
        Me.ContentPanel.Controls.Add(Me.MigrationOptionPanel)
        Me.ContentPanel.Controls.Add(Me.SiteTemplateCombo)
        Me.ContentPanel.Controls.Add(Me.TemplateLabel)
        Me.ContentPanel.Controls.Add(Me.TopSitePanel)
        Me.ContentPanel.Controls.Add(Me.TopSiteLabel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 35)
        Me.ContentPanel.Name = Strings2.GetContentPanelName()
        Me.ContentPanel.Size = New System.Drawing.Size(467, 202)
        Me.ContentPanel.TabIndex = 9
        '
        'FeaturePanel
        '
        Me.FeaturePanel.Controls.Add(Me.ActivateFeatureYesRadio)
        Me.FeaturePanel.Controls.Add(Me.ActivateFeatureNoRadio)
        Me.FeaturePanel.Controls.Add(Me.FeatureIcon)
        Me.FeaturePanel.Location = New System.Drawing.Point(338, 137)
        Me.FeaturePanel.Name = Strings2.GetFeaturePanelName()
        Me.FeaturePanel.Size = New System.Drawing.Size(120, 23)
        Me.FeaturePanel.TabIndex = 17
        '
        'ActivateFeatureYesRadio
        '
        Me.ActivateFeatureYesRadio.AutoSize = True
        Me.ActivateFeatureYesRadio.Location = New System.Drawing.Point(6, 2)
        Me.ActivateFeatureYesRadio.Name = Strings2.GetActivateFeatureYesName()
        Me.ActivateFeatureYesRadio.Size = New System.Drawing.Size(43, 17)
        Me.ActivateFeatureYesRadio.TabIndex = 0
        Me.ActivateFeatureYesRadio.Text = Strings2.GetYesOptionText()
        Me.ActivateFeatureYesRadio.UseVisualStyleBackColor = True
        '
        'ActivateFeatureNoRadio
        '
        Me.ActivateFeatureNoRadio.AutoSize = True
        Me.ActivateFeatureNoRadio.Checked = True
        Me.ActivateFeatureNoRadio.Location = New System.Drawing.Point(55, 2)
        Me.ActivateFeatureNoRadio.Name = Strings2.GetActivateFeatureNoName()
        Me.ActivateFeatureNoRadio.Size = New System.Drawing.Size(39, 17)
        Me.ActivateFeatureNoRadio.TabIndex = 1
        Me.ActivateFeatureNoRadio.TabStop = True
        Me.ActivateFeatureNoRadio.Text = Strings2.GetNoOptionText()
        Me.ActivateFeatureNoRadio.UseVisualStyleBackColor = True
        '
        'FeatureIcon
        '
        Me.FeatureIcon.Location = New System.Drawing.Point(99, 2)
        Me.FeatureIcon.Name = Strings2.GetFeatureIconName()
        Me.FeatureIcon.Size = New System.Drawing.Size(16, 16)
        Me.FeatureIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.FeatureIcon.TabIndex = 20
        Me.FeatureIcon.TabStop = False
        '
        'WarningLabel
        '
        Me.WarningLabel.Location = New System.Drawing.Point(3, 128)
        Me.WarningLabel.Name = Strings2.GetWarningLabelName()
        Me.WarningLabel.Size = New System.Drawing.Size(321, 35)
        Me.WarningLabel.TabIndex = 16
        Me.WarningLabel.Text = Strings2.GetActivateFeaturesText()
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(3, 179)
        Me.NoteLabel.Name = Strings2.GetNoteLabelName()
        Me.NoteLabel.Size = New System.Drawing.Size(251, 13)
        Me.NoteLabel.TabIndex = 15
        Me.NoteLabel.Text = Strings2.GetNoteText()
        '
        'MigrationOptionPanel
        '
        Me.MigrationOptionPanel.Controls.Add(Me.SiteTraversalLabel)
        Me.MigrationOptionPanel.Controls.Add(Me.MigrateAllRadio)
        Me.MigrationOptionPanel.Controls.Add(Me.MigrateTopLevelRadio)
        Me.MigrationOptionPanel.Location = New System.Drawing.Point(2, 37)
        Me.MigrationOptionPanel.Name = Strings2.GetMigrationOptionPanelName()
        Me.MigrationOptionPanel.Size = New System.Drawing.Size(546, 51)
        Me.MigrationOptionPanel.TabIndex = 12
        '
        'SiteTraversalLabel
        '
        Me.SiteTraversalLabel.AutoSize = True
        Me.SiteTraversalLabel.Location = New System.Drawing.Point(1, 6)
        Me.SiteTraversalLabel.Name = Strings2.GetSiteTraversalLabelName()
        Me.SiteTraversalLabel.Size = New System.Drawing.Size(109, 13)
        Me.SiteTraversalLabel.TabIndex = 0
        Me.SiteTraversalLabel.Text = Strings2.GetSiteTraversalText()
        '
        'MigrateAllRadio
        '
        Me.MigrateAllRadio.AutoSize = True
        Me.MigrateAllRadio.Checked = True
        Me.MigrateAllRadio.Location = New System.Drawing.Point(186, 6)
        Me.MigrateAllRadio.Name = Strings2.GetMigrateAllName()
        Me.MigrateAllRadio.Size = New System.Drawing.Size(228, 17)
        Me.MigrateAllRadio.TabIndex = 1
        Me.MigrateAllRadio.TabStop = True
        Me.MigrateAllRadio.Text = Strings2.GetMigrateAllText()
        Me.MigrateAllRadio.UseVisualStyleBackColor = True
        '
        'MigrateTopLevelRadio
        '
        Me.MigrateTopLevelRadio.AutoSize = True
        Me.MigrateTopLevelRadio.Location = New System.Drawing.Point(186, 29)
        Me.MigrateTopLevelRadio.Name = Strings2.GetMigrateTopLevelName()
        Me.MigrateTopLevelRadio.Size = New System.Drawing.Size(193, 17)
        Me.MigrateTopLevelRadio.TabIndex = 2
        Me.MigrateTopLevelRadio.Text = Strings2.GetMigrateTopLevelText()
        Me.MigrateTopLevelRadio.UseVisualStyleBackColor = True
        '
        'SiteTemplateCombo
        '
        Me.SiteTemplateCombo.FormattingEnabled = True
        Me.SiteTemplateCombo.Location = New System.Drawing.Point(188, 97)
        Me.SiteTemplateCombo.Name = Strings2.GetSiteTemplateComboName()
        Me.SiteTemplateCombo.Size = New System.Drawing.Size(265, 21)
        Me.SiteTemplateCombo.TabIndex = 10
        '
        'TemplateLabel
        '
        Me.TemplateLabel.AutoSize = True
        Me.TemplateLabel.Location = New System.Drawing.Point(3, 100)
        Me.TemplateLabel.Name = Strings2.GetUrlLabelName()
        Me.TemplateLabel.Size = New System.Drawing.Size(109, 13)
        Me.TemplateLabel.TabIndex = 9
        Me.TemplateLabel.Text = Strings2.GetTemplateLabelText()
        '
        'TopSitePanel
        '
        Me.TopSitePanel.Controls.Add(Me.CreateTopSiteYesButton)
        Me.TopSitePanel.Controls.Add(Me.CreateTopSiteNoButton)
        Me.TopSitePanel.Controls.Add(Me.TopSiteIcon)
        Me.TopSitePanel.Location = New System.Drawing.Point(338, 8)
        Me.TopSitePanel.Name = Strings2.GetTopSitePanelName()
        Me.TopSitePanel.Size = New System.Drawing.Size(120, 23)
        Me.TopSitePanel.TabIndex = 8
        '
        'CreateTopSiteYesButton
        '
        Me.CreateTopSiteYesButton.AutoSize = True
        Me.CreateTopSiteYesButton.Location = New System.Drawing.Point(6, 2)
        Me.CreateTopSiteYesButton.Name = Strings2.GetCreateTopSiteYesName()
        Me.CreateTopSiteYesButton.Size = New System.Drawing.Size(43, 17)
        Me.CreateTopSiteYesButton.TabIndex = 0
        Me.CreateTopSiteYesButton.Text = Strings2.GetYesOptionText()
        Me.CreateTopSiteYesButton.UseVisualStyleBackColor = True
        '
        'CreateTopSiteNoButton
        '
        Me.CreateTopSiteNoButton.AutoSize = True
        Me.CreateTopSiteNoButton.Checked = True
        Me.CreateTopSiteNoButton.Location = New System.Drawing.Point(55, 2)
        Me.CreateTopSiteNoButton.Name = Strings2.GetCreateTopSiteNoName()
        Me.CreateTopSiteNoButton.Size = New System.Drawing.Size(39, 17)
        Me.CreateTopSiteNoButton.TabIndex = 1
        Me.CreateTopSiteNoButton.TabStop = True
        Me.CreateTopSiteNoButton.Text = Strings2.GetNoOptionText()
        Me.CreateTopSiteNoButton.UseVisualStyleBackColor = True
        '
        'TopSiteIcon
        '
        Me.TopSiteIcon.Location = New System.Drawing.Point(99, 2)
        Me.TopSiteIcon.Name = Strings2.GetTopSiteIconName()
        Me.TopSiteIcon.Size = New System.Drawing.Size(16, 16)
        Me.TopSiteIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TopSiteIcon.TabIndex = 20
        Me.TopSiteIcon.TabStop = False
        '
        'TopSiteLabel
        '
        Me.TopSiteLabel.AutoSize = True
        Me.TopSiteLabel.Location = New System.Drawing.Point(3, 12)
        Me.TopSiteLabel.Name = Strings2.GetTypeLabelName()
        Me.TopSiteLabel.Size = New System.Drawing.Size(321, 13)
        Me.TopSiteLabel.TabIndex = 7
        Me.TopSiteLabel.Text = Strings2.GetTopSiteText()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ButtonGroupBox)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 237)
        Me.ButtonPanel.Name = Strings2.GetButtonPanelName()
        Me.ButtonPanel.Size = New System.Drawing.Size(467, 30)
        Me.ButtonPanel.TabIndex = 10
        '
        'ButtonGroupBox
        '
        Me.ButtonGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ButtonGroupBox.Name = Strings2.GetBannerSeparatorName()
        Me.ButtonGroupBox.Size = New System.Drawing.Size(467, 1)
        Me.ButtonGroupBox.TabIndex = 2
        Me.ButtonGroupBox.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(383, 3)
        Me.CancelButton.Name = Strings2.GetCancelButtonName()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = Strings2.GetCancelButtonText()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(302, 3)
        Me.OkButton.Name = Strings2.GetOkButtonName()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = Strings2.GetOkButtonText()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.IsBalloon = True
        Me.TemplateToolTip.ToolTipTitle = Strings2.GetToolTipTitle()
        '
        'SiteTraversalForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 267)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.GetSiteTraversalFormName()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Strings2.GetSiteTemplateTitle()
        Me.BannerPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        Me.FeaturePanel.ResumeLayout(False)
        Me.FeaturePanel.PerformLayout()
        CType(Me.FeatureIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MigrationOptionPanel.ResumeLayout(False)
        Me.MigrationOptionPanel.PerformLayout()
        Me.TopSitePanel.ResumeLayout(False)
        Me.TopSitePanel.PerformLayout()
        CType(Me.TopSiteIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TopSitePanel As System.Windows.Forms.Panel
    Friend WithEvents CreateTopSiteYesButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopSiteNoButton As System.Windows.Forms.RadioButton
    Friend WithEvents TopSiteIcon As System.Windows.Forms.PictureBox
    Friend WithEvents TopSiteLabel As System.Windows.Forms.Label
    Friend WithEvents SiteTraversalLabel As System.Windows.Forms.Label
    Friend WithEvents MigrateTopLevelRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SiteTemplateCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TemplateLabel As System.Windows.Forms.Label
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BannerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MigrationOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents FeaturePanel As System.Windows.Forms.Panel
    Friend WithEvents ActivateFeatureYesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ActivateFeatureNoRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FeatureIcon As System.Windows.Forms.PictureBox

End Class
End Namespace
