Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateSettingsPage
	Inherits WizardViews.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
	Try
	If disposing AndAlso components IsNot Nothing Then
	components.Dispose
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
	Me.ManageTemplatesButton = New System.Windows.Forms.Button
	Me.ButtonBottomPanel = New System.Windows.Forms.Panel
	Me.ButtonPanel = New System.Windows.Forms.Panel
	Me.CheckServiceButton = New System.Windows.Forms.Button
	Me.ContentPanel = New System.Windows.Forms.Panel
	Me.TemplatePanel = New System.Windows.Forms.Panel
	Me.PermissionMappingComboBox = New System.Windows.Forms.ComboBox
	Me.PermissionMappingLabel = New System.Windows.Forms.Label
	Me.ListCreationNoteLabel = New System.Windows.Forms.Label
	Me.ListCreationOptionComboBox = New System.Windows.Forms.ComboBox
	Me.ColumnMappingLabel = New System.Windows.Forms.Label
	Me.ListCreationOptionLabel = New System.Windows.Forms.Label
	Me.UserTemplateLabel = New System.Windows.Forms.Label
	Me.ColumnMappingComboBox = New System.Windows.Forms.ComboBox
	Me.UserTemplateComboBox = New System.Windows.Forms.ComboBox
	Me.DomainTemplateLabel = New System.Windows.Forms.Label
	Me.DomainTemplateComboBox = New System.Windows.Forms.ComboBox
	CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit
	Me.ButtonBottomPanel.SuspendLayout
	Me.ButtonPanel.SuspendLayout
	Me.ContentPanel.SuspendLayout
	Me.TemplatePanel.SuspendLayout
	Me.SuspendLayout
	'
	'ManageTemplatesButton
	'
	Me.ManageTemplatesButton.Location = New System.Drawing.Point(134, 4)
	Me.ManageTemplatesButton.Name = ReportStrings.ManageTemplatesButtonName
	Me.ManageTemplatesButton.Size = New System.Drawing.Size(118, 23)
	Me.ManageTemplatesButton.TabIndex = 6
	Me.ManageTemplatesButton.Text = ReportStrings.ManageTemplatesButtonText
	Me.ManageTemplatesButton.UseVisualStyleBackColor = true
	'
	'ButtonBottomPanel
	'
	Me.ButtonBottomPanel.Controls.Add(Me.ButtonPanel)
	Me.ButtonBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
	Me.ButtonBottomPanel.Location = New System.Drawing.Point(0, 335)
	Me.ButtonBottomPanel.Name = ReportStrings.ButtonBottomPanelName
	Me.ButtonBottomPanel.Size = New System.Drawing.Size(630, 31)
	Me.ButtonBottomPanel.TabIndex = 11
	'
	'ButtonPanel
	'
	Me.ButtonPanel.Controls.Add(Me.CheckServiceButton)
	Me.ButtonPanel.Controls.Add(Me.ManageTemplatesButton)
	Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
	Me.ButtonPanel.Location = New System.Drawing.Point(375, 0)
	Me.ButtonPanel.Name = ReportStrings.ButtonPanelName
	Me.ButtonPanel.Size = New System.Drawing.Size(255, 31)
	Me.ButtonPanel.TabIndex = 12
	'
	'CheckServiceButton
	'
	Me.CheckServiceButton.Location = New System.Drawing.Point(3, 4)
	Me.CheckServiceButton.Name = ReportStrings.CheckServiceButtonName
	Me.CheckServiceButton.Size = New System.Drawing.Size(125, 23)
	Me.CheckServiceButton.TabIndex = 5
	Me.CheckServiceButton.Text = ReportStrings.CheckServiceButtonText
	Me.CheckServiceButton.UseVisualStyleBackColor = true
	'
	'ContentPanel
	'
	Me.ContentPanel.Controls.Add(Me.TemplatePanel)
	Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
	Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
	Me.ContentPanel.Name = ReportStrings.ContentPanelName
	Me.ContentPanel.Size = New System.Drawing.Size(630, 335)
	Me.ContentPanel.TabIndex = 12
	'
	'TemplatePanel
	'
	Me.TemplatePanel.Controls.Add(Me.PermissionMappingComboBox)
	Me.TemplatePanel.Controls.Add(Me.PermissionMappingLabel)
	Me.TemplatePanel.Controls.Add(Me.ListCreationNoteLabel)
	Me.TemplatePanel.Controls.Add(Me.ListCreationOptionComboBox)
	Me.TemplatePanel.Controls.Add(Me.ColumnMappingLabel)
	Me.TemplatePanel.Controls.Add(Me.ListCreationOptionLabel)
	Me.TemplatePanel.Controls.Add(Me.UserTemplateLabel)
	Me.TemplatePanel.Controls.Add(Me.ColumnMappingComboBox)
	Me.TemplatePanel.Controls.Add(Me.UserTemplateComboBox)
	Me.TemplatePanel.Controls.Add(Me.DomainTemplateLabel)
	Me.TemplatePanel.Controls.Add(Me.DomainTemplateComboBox)
	Me.TemplatePanel.Location = New System.Drawing.Point(1, 3)
	Me.TemplatePanel.Name = ReportStrings.TemplatePanelName
	Me.TemplatePanel.Size = New System.Drawing.Size(627, 330)
	Me.TemplatePanel.TabIndex = 10
	'
	'PermissionMappingComboBox
	'
	Me.PermissionMappingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.PermissionMappingComboBox.FormattingEnabled = true
	Me.PermissionMappingComboBox.Location = New System.Drawing.Point(207, 117)
	Me.PermissionMappingComboBox.Name = ReportStrings.PermissionMappingComboBoxName
	Me.PermissionMappingComboBox.Size = New System.Drawing.Size(152, 21)
	Me.PermissionMappingComboBox.TabIndex = 44
	'
	'PermissionMappingLabel
	'
	Me.PermissionMappingLabel.AutoSize = true
	Me.PermissionMappingLabel.Location = New System.Drawing.Point(50, 119)
	Me.PermissionMappingLabel.Name = ReportStrings.PermissionMappingLabelName
	Me.PermissionMappingLabel.Size = New System.Drawing.Size(151, 13)
	Me.PermissionMappingLabel.TabIndex = 43
	Me.PermissionMappingLabel.Text = ReportStrings.PermissionMappingLabelText
	'
	'ListCreationNoteLabel
	'
	Me.ListCreationNoteLabel.AutoSize = true
	Me.ListCreationNoteLabel.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
	Me.ListCreationNoteLabel.Location = New System.Drawing.Point(365, 95)
	Me.ListCreationNoteLabel.Name = ReportStrings.ListCreationNoteLabelName
	Me.ListCreationNoteLabel.Size = New System.Drawing.Size(259, 13)
	Me.ListCreationNoteLabel.TabIndex = 42
	Me.ListCreationNoteLabel.Text = ReportStrings.ListCreationNoteLabelText
	'
	'ListCreationOptionComboBox
	'
	Me.ListCreationOptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.ListCreationOptionComboBox.FormattingEnabled = true
	Me.ListCreationOptionComboBox.Location = New System.Drawing.Point(207, 90)
	Me.ListCreationOptionComboBox.Name = ReportStrings.ListCreationOptionComboBoxName
	Me.ListCreationOptionComboBox.Size = New System.Drawing.Size(152, 21)
	Me.ListCreationOptionComboBox.TabIndex = 4
	'
	'ColumnMappingLabel
	'
	Me.ColumnMappingLabel.AutoSize = true
	Me.ColumnMappingLabel.Location = New System.Drawing.Point(68, 15)
	Me.ColumnMappingLabel.Name = ReportStrings.ColumnMappingLabelName
	Me.ColumnMappingLabel.Size = New System.Drawing.Size(136, 13)
	Me.ColumnMappingLabel.TabIndex = 38
	Me.ColumnMappingLabel.Text = ReportStrings.ColumnMappingLabelText
	'
	'ListCreationOptionLabel
	'
	Me.ListCreationOptionLabel.AutoSize = true
	Me.ListCreationOptionLabel.Location = New System.Drawing.Point(89, 93)
	Me.ListCreationOptionLabel.Name = ReportStrings.ListCreationOptionLabelName
	Me.ListCreationOptionLabel.Size = New System.Drawing.Size(115, 13)
	Me.ListCreationOptionLabel.TabIndex = 40
	Me.ListCreationOptionLabel.Text = ReportStrings.ListCreationOptionLabelText
	'
	'UserTemplateLabel
	'
	Me.UserTemplateLabel.AutoSize = true
	Me.UserTemplateLabel.Location = New System.Drawing.Point(79, 42)
	Me.UserTemplateLabel.Name = ReportStrings.UserTemplateLabelName
	Me.UserTemplateLabel.Size = New System.Drawing.Size(123, 13)
	Me.UserTemplateLabel.TabIndex = 34
	Me.UserTemplateLabel.Text = ReportStrings.UserTemplateLabelText
	'
	'ColumnMappingComboBox
	'
	Me.ColumnMappingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.ColumnMappingComboBox.FormattingEnabled = true
	Me.ColumnMappingComboBox.Location = New System.Drawing.Point(207, 10)
	Me.ColumnMappingComboBox.Name = ReportStrings.ColumnMappingComboBoxName
	Me.ColumnMappingComboBox.Size = New System.Drawing.Size(152, 21)
	Me.ColumnMappingComboBox.TabIndex = 1
	'
	'UserTemplateComboBox
	'
	Me.UserTemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.UserTemplateComboBox.FormattingEnabled = true
	Me.UserTemplateComboBox.Location = New System.Drawing.Point(207, 37)
	Me.UserTemplateComboBox.Name = ReportStrings.UserTemplateComboBoxName
	Me.UserTemplateComboBox.Size = New System.Drawing.Size(152, 21)
	Me.UserTemplateComboBox.TabIndex = 2
	'
	'DomainTemplateLabel
	'
	Me.DomainTemplateLabel.AutoSize = true
	Me.DomainTemplateLabel.Location = New System.Drawing.Point(67, 66)
	Me.DomainTemplateLabel.Name = ReportStrings.DomainTemplateLabelName
	Me.DomainTemplateLabel.Size = New System.Drawing.Size(137, 13)
	Me.DomainTemplateLabel.TabIndex = 36
	Me.DomainTemplateLabel.Text = ReportStrings.DomainTemplateLabelText
	'
	'DomainTemplateComboBox
	'
	Me.DomainTemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	Me.DomainTemplateComboBox.FormattingEnabled = true
	Me.DomainTemplateComboBox.Location = New System.Drawing.Point(207, 63)
	Me.DomainTemplateComboBox.Name = ReportStrings.DomainTemplateComboBoxName
	Me.DomainTemplateComboBox.Size = New System.Drawing.Size(152, 21)
	Me.DomainTemplateComboBox.TabIndex = 3
	'
	'TemplateSettingsPage
	'
	Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
	Me.Controls.Add(Me.ContentPanel)
	Me.Controls.Add(Me.ButtonBottomPanel)
	Me.HelpTopic = ReportStrings.TemplateSettingsHelpTopic
	Me.Name = ReportStrings.TemplateSettingsPageName
	Me.Size = New System.Drawing.Size(630, 366)
	Me.Title = ReportStrings.TemplateSettingsPageTitle
	CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit
	Me.ButtonBottomPanel.ResumeLayout(false)
	Me.ButtonPanel.ResumeLayout(false)
	Me.ContentPanel.ResumeLayout(false)
	Me.TemplatePanel.ResumeLayout(false)
	Me.TemplatePanel.PerformLayout
	Me.ResumeLayout(false)

End Sub
    Friend WithEvents ManageTemplatesButton As System.Windows.Forms.Button
    Friend WithEvents ButtonBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents CheckServiceButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ListCreationNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ListCreationOptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ListCreationOptionLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnMappingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnMappingLabel As System.Windows.Forms.Label
    Friend WithEvents DomainTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DomainTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents UserTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UserTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents PermissionMappingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PermissionMappingLabel As System.Windows.Forms.Label

End Class
End Namespace
