Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupFileView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.LookupFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.DateAndTimeFormatLabel = New System.Windows.Forms.Label()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.DuplicationGroupBox = New System.Windows.Forms.Panel()
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox()
        Me.FileNamePanel = New System.Windows.Forms.Panel()
        Me.LaunchSampleFileButton = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.BatchPanel = New System.Windows.Forms.Panel()
        Me.UseBatchFileAsMetadataCheckBox = New System.Windows.Forms.CheckBox()
        Me.LaunchSampleFileMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LaunchCSVMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LaunchXLSMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        Me.DuplicationGroupBox.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.BatchPanel.SuspendLayout()
        Me.LaunchSampleFileMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'LookupFileSelectorDialog
        '
        Me.LookupFileSelectorDialog.Filter = Global.My.Resources.Exported_Resources.LookupFileView_LookupFileSelectorDialog_Filter
        Me.LookupFileSelectorDialog.Title = Global.My.Resources.Exported_Resources.LookupFileView_LookupFileSelectorDialog_Title
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Panel_Name
        Me.SheetNamePanel.Size = New System.Drawing.Size(460, 28)
        Me.SheetNamePanel.TabIndex = 0
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Location = New System.Drawing.Point(428, 2)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = Global.My.Resources.Exported_Resources.HiddenSheetButton_Name
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 5
        Me.HiddenSheetButton.Text = Global.My.Resources.Exported_Resources.System_Windows_Forms_Button_Text
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(84, 3)
        Me.cboSheetName.Name = Global.My.Resources.Exported_Resources.cboSheetName_Name
        Me.cboSheetName.Size = New System.Drawing.Size(342, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Label_Name
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = Global.My.Resources.Exported_Resources.lblSheetName_Text
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(460, 0)
        Me.ButtonsPanel.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Panel_Name1
        Me.ButtonsPanel.Size = New System.Drawing.Size(240, 28)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Label_Name1
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(84, 3)
        Me.cmdClear.Name = Global.My.Resources.Exported_Resources.cmdClear_Name
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = Global.My.Resources.Exported_Resources.cmdClear_Text
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(3, 3)
        Me.cmdViewExtractedMetadata.Name = Global.My.Resources.Exported_Resources.cmdViewExtractedMetadata_Name
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = Global.My.Resources.Exported_Resources.cmdViewExtractedMetadata_Text
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 28)
        Me.ButtonsSeperator.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_GroupBox_Name
        Me.ButtonsSeperator.Size = New System.Drawing.Size(700, 2)
        Me.ButtonsSeperator.TabIndex = 9
        Me.ButtonsSeperator.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsSeperator)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 45)
        Me.ActionPanel.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Panel_Name2
        Me.ActionPanel.Size = New System.Drawing.Size(700, 30)
        Me.ActionPanel.TabIndex = 2
        '
        'cboDateFormat
        '
        Me.cboDateFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.Enabled = False
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {Global.My.Resources.Exported_Resources.cboDateFormat_Items, Global.My.Resources.Exported_Resources.cboDateFormat_Items1, Global.My.Resources.Exported_Resources.cboDateFormat_Items2, Global.My.Resources.Exported_Resources.cboDateFormat_Items3, Global.My.Resources.Exported_Resources.cboDateFormat_Items4, Global.My.Resources.Exported_Resources.cboDateFormat_Items5, Global.My.Resources.Exported_Resources.cboDateFormat_Items6, Global.My.Resources.Exported_Resources.cboDateFormat_Items7, Global.My.Resources.Exported_Resources.cboDateFormat_Items8, Global.My.Resources.Exported_Resources.cboDateFormat_Items9, Global.My.Resources.Exported_Resources.cboDateFormat_Items10, Global.My.Resources.Exported_Resources.cboDateFormat_Items11, Global.My.Resources.Exported_Resources.cboDateFormat_Items12, Global.My.Resources.Exported_Resources.cboDateFormat_Items13, Global.My.Resources.Exported_Resources.cboDateFormat_Items14, Global.My.Resources.Exported_Resources.cboDateFormat_Items15, Global.My.Resources.Exported_Resources.cboDateFormat_Items16, Global.My.Resources.Exported_Resources.cboDateFormat_Items17, Global.My.Resources.Exported_Resources.cboDateFormat_Items18, Global.My.Resources.Exported_Resources.cboDateFormat_Items19, Global.My.Resources.Exported_Resources.cboDateFormat_Items20, Global.My.Resources.Exported_Resources.cboDateFormat_Items21, Global.My.Resources.Exported_Resources.cboDateFormat_Items22})
        Me.cboDateFormat.Location = New System.Drawing.Point(129, 9)
        Me.cboDateFormat.Name = Global.My.Resources.Exported_Resources.cboDateFormat_Name
        Me.cboDateFormat.Size = New System.Drawing.Size(110, 21)
        Me.cboDateFormat.TabIndex = 6
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(3, 6)
        Me.lblFileName.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Label_Name2
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = Global.My.Resources.Exported_Resources.lblFileName_Text
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(84, 3)
        Me.txtFileName.Name = Global.My.Resources.Exported_Resources.txtFileName_Name
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(535, 20)
        Me.txtFileName.TabIndex = 1
        '
        'DateAndTimeFormatLabel
        '
        Me.DateAndTimeFormatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateAndTimeFormatLabel.AutoSize = True
        Me.DateAndTimeFormatLabel.Enabled = False
        Me.DateAndTimeFormatLabel.Location = New System.Drawing.Point(6, 12)
        Me.DateAndTimeFormatLabel.Name = Global.My.Resources.Exported_Resources.DateAndTimeFormatLabel_Name
        Me.DateAndTimeFormatLabel.Size = New System.Drawing.Size(112, 13)
        Me.DateAndTimeFormatLabel.TabIndex = 5
        Me.DateAndTimeFormatLabel.Text = Global.My.Resources.Exported_Resources.DateAndTimeFormatLabel_Text
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.DuplicationGroupBox)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 75)
        Me.pnlBody.Name = Global.My.Resources.Exported_Resources.pnlBody_Name
        Me.pnlBody.Size = New System.Drawing.Size(700, 255)
        Me.pnlBody.TabIndex = 3
        '
        'DuplicationGroupBox
        '
        Me.DuplicationGroupBox.Controls.Add(Me.DateAndTimeFormatLabel)
        Me.DuplicationGroupBox.Controls.Add(Me.cboTimeFormat)
        Me.DuplicationGroupBox.Controls.Add(Me.cboDateFormat)
        Me.DuplicationGroupBox.Location = New System.Drawing.Point(0, 38)
        Me.DuplicationGroupBox.Name = Global.My.Resources.Exported_Resources.DuplicationGroupBox_Name
        Me.DuplicationGroupBox.Size = New System.Drawing.Size(697, 92)
        Me.DuplicationGroupBox.TabIndex = 52
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.Enabled = False
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {Global.My.Resources.Exported_Resources.cboTimeFormat_Items, Global.My.Resources.Exported_Resources.cboTimeFormat_Items1, Global.My.Resources.Exported_Resources.cboTimeFormat_Items2, Global.My.Resources.Exported_Resources.cboTimeFormat_Items3, Global.My.Resources.Exported_Resources.cboTimeFormat_Items4, Global.My.Resources.Exported_Resources.cboTimeFormat_Items5, Global.My.Resources.Exported_Resources.cboTimeFormat_Items6, Global.My.Resources.Exported_Resources.cboTimeFormat_Items7, Global.My.Resources.Exported_Resources.cboTimeFormat_Items8, Global.My.Resources.Exported_Resources.cboTimeFormat_Items9, Global.My.Resources.Exported_Resources.cboTimeFormat_Items10, Global.My.Resources.Exported_Resources.cboTimeFormat_Items11})
        Me.cboTimeFormat.Location = New System.Drawing.Point(245, 9)
        Me.cboTimeFormat.Name = Global.My.Resources.Exported_Resources.cboTimeFormat_Name
        Me.cboTimeFormat.Size = New System.Drawing.Size(84, 21)
        Me.cboTimeFormat.TabIndex = 7
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.LaunchSampleFileButton)
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.FileNamePanel.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Panel_Name3
        Me.FileNamePanel.Size = New System.Drawing.Size(700, 27)
        Me.FileNamePanel.TabIndex = 0
        '
        'LaunchSampleFileButton
        '
        Me.LaunchSampleFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaunchSampleFileButton.Location = New System.Drawing.Point(649, 2)
        Me.LaunchSampleFileButton.Name = Global.My.Resources.Exported_Resources.LaunchSampleFileButton_Name
        Me.LaunchSampleFileButton.Size = New System.Drawing.Size(50, 24)
        Me.LaunchSampleFileButton.TabIndex = 5
        Me.LaunchSampleFileButton.Text = Global.My.Resources.Exported_Resources.LaunchSampleFileButton_Text
        Me.LaunchSampleFileButton.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(621, 3)
        Me.cmdBrowse.Name = Global.My.Resources.Exported_Resources.cmdBrowse_Name
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = Global.My.Resources.Exported_Resources.System_Windows_Forms_Button_Text1
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'BatchPanel
        '
        Me.BatchPanel.Controls.Add(Me.UseBatchFileAsMetadataCheckBox)
        Me.BatchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BatchPanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchPanel.Name = Global.My.Resources.Exported_Resources.BatchPanel_Name
        Me.BatchPanel.Size = New System.Drawing.Size(700, 18)
        Me.BatchPanel.TabIndex = 1
        '
        'UseBatchFileAsMetadataCheckBox
        '
        Me.UseBatchFileAsMetadataCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseBatchFileAsMetadataCheckBox.AutoSize = True
        Me.UseBatchFileAsMetadataCheckBox.Checked = True
        Me.UseBatchFileAsMetadataCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseBatchFileAsMetadataCheckBox.Location = New System.Drawing.Point(84, 1)
        Me.UseBatchFileAsMetadataCheckBox.Name = Global.My.Resources.Exported_Resources.UseBatchFileAsMetadataCheckBox_Name
        Me.UseBatchFileAsMetadataCheckBox.Size = New System.Drawing.Size(208, 17)
        Me.UseBatchFileAsMetadataCheckBox.TabIndex = 50
        Me.UseBatchFileAsMetadataCheckBox.Text = Global.My.Resources.Exported_Resources.UseBatchFileAsMetadataCheckBox_Text
        Me.UseBatchFileAsMetadataCheckBox.UseVisualStyleBackColor = True
        '
        'LaunchSampleFileMenuStrip
        '
        Me.LaunchSampleFileMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LaunchCSVMenuItem, Me.LaunchXLSMenuItem})
        Me.LaunchSampleFileMenuStrip.Name = Global.My.Resources.Exported_Resources.LaunchSampleFileMenuStrip_Name
        Me.LaunchSampleFileMenuStrip.Size = New System.Drawing.Size(110, 48)
        Me.LaunchSampleFileMenuStrip.Text = Global.My.Resources.Exported_Resources.LaunchSampleFileMenuStrip_Text
        '
        'LaunchCSVMenuItem
        '
        Me.LaunchCSVMenuItem.Name = Global.My.Resources.Exported_Resources.LaunchCSVMenuItem_Name
        Me.LaunchCSVMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.LaunchCSVMenuItem.Text = Global.My.Resources.Exported_Resources.LaunchCSVMenuItem_Text
        '
        'LaunchXLSMenuItem
        '
        Me.LaunchXLSMenuItem.Name = Global.My.Resources.Exported_Resources.LaunchXLSMenuItem_Name
        Me.LaunchXLSMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.LaunchXLSMenuItem.Text = Global.My.Resources.Exported_Resources.LaunchXLSMenuItem_Text
        '
        'LookupFileView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BatchPanel)
        Me.Controls.Add(Me.FileNamePanel)
        Me.Description = Global.My.Resources.Exported_Resources.System_Windows_Forms_Form_Description
        Me.Name = Global.My.Resources.Exported_Resources.System_Windows_Forms_Form_Name
        Me.Size = New System.Drawing.Size(700, 330)
        Me.Title = Global.My.Resources.Exported_Resources.System_Windows_Forms_Form_Title
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.pnlBody.ResumeLayout(False)
        Me.DuplicationGroupBox.ResumeLayout(False)
        Me.DuplicationGroupBox.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.BatchPanel.ResumeLayout(False)
        Me.BatchPanel.PerformLayout()
        Me.LaunchSampleFileMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LookupFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents DateAndTimeFormatLabel As System.Windows.Forms.Label
    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents BatchPanel As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileAsMetadataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LaunchSampleFileButton As System.Windows.Forms.Button
    Friend WithEvents LaunchSampleFileMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LaunchCSVMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchXLSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents DuplicationGroupBox As System.Windows.Forms.Panel
End Class
End Namespace
