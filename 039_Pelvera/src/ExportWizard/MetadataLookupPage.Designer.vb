Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataLookupPage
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
        Me.components = New System.ComponentModel.Container
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SheetPanel = New System.Windows.Forms.Panel
        Me.AddSheetButton = New System.Windows.Forms.Button
        Me.SheetCombo = New System.Windows.Forms.ComboBox
        Me.SheetLabel = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.ClearButton = New System.Windows.Forms.Button
        Me.LookupButton = New System.Windows.Forms.Button
        Me.Separator = New System.Windows.Forms.GroupBox
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.DateFormatCombo = New System.Windows.Forms.ComboBox
        Me.FileLabel = New System.Windows.Forms.Label
        Me.FilePathBox = New System.Windows.Forms.TextBox
        Me.FormatLabel = New System.Windows.Forms.Label
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.FormatPanel = New System.Windows.Forms.Panel
        Me.TimeFormatCombo = New System.Windows.Forms.ComboBox
        Me.FileRowPanel = New System.Windows.Forms.Panel
        Me.MenuButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.UseBatchFileCheck = New System.Windows.Forms.CheckBox
        Me.SampleMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveSampleXlsxItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveSampleCsvItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.FormatPanel.SuspendLayout()
        Me.FileRowPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.SampleMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.Filter = Strings2.GetFileDialogFilter
        Me.FileDialog.Title = Strings2.GetFileDialogTitle
        '
        'SheetPanel
        '
        Me.SheetPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetPanel.Controls.Add(Me.SheetCombo)
        Me.SheetPanel.Controls.Add(Me.SheetLabel)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Enabled = False
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Name = Strings2.GetSheetPanelName
        Me.SheetPanel.Size = New System.Drawing.Size(450, 28)
        Me.SheetPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Location = New System.Drawing.Point(418, 2)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = Strings2.GetAddSheetButtonName
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 5
        Me.AddSheetButton.Text = Strings2.GetBrowseButtonText
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetCombo
        '
        Me.SheetCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetCombo.FormattingEnabled = True
        Me.SheetCombo.Location = New System.Drawing.Point(84, 3)
        Me.SheetCombo.Name = Strings2.GetSheetComboName
        Me.SheetCombo.Size = New System.Drawing.Size(332, 21)
        Me.SheetCombo.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = Strings2.GetSheetLabelName
        Me.SheetLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = Strings2.GetSheetLabelText
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.StatusLabel)
        Me.ActionPanel.Controls.Add(Me.ClearButton)
        Me.ActionPanel.Controls.Add(Me.LookupButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ActionPanel.Location = New System.Drawing.Point(450, 0)
        Me.ActionPanel.Name = Strings2.GetActionButtonsPanelName
        Me.ActionPanel.Size = New System.Drawing.Size(240, 28)
        Me.ActionPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = Strings2.GetStatusLabelName
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(84, 3)
        Me.ClearButton.Name = Strings2.GetClearButtonName
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 3
        Me.ClearButton.Text = Strings2.GetClearButtonText
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'LookupButton
        '
        Me.LookupButton.Enabled = False
        Me.LookupButton.Location = New System.Drawing.Point(3, 3)
        Me.LookupButton.Name = Strings2.GetLookupButtonName
        Me.LookupButton.Size = New System.Drawing.Size(75, 23)
        Me.LookupButton.TabIndex = 0
        Me.LookupButton.Text = Strings2.GetLookupButtonText
        Me.LookupButton.UseVisualStyleBackColor = True
        '
        'Separator
        '
        Me.Separator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Separator.Location = New System.Drawing.Point(0, 28)
        Me.Separator.Name = Strings2.GetSeparatorName
        Me.Separator.Size = New System.Drawing.Size(690, 2)
        Me.Separator.TabIndex = 9
        Me.Separator.TabStop = False
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.SheetPanel)
        Me.TopPanel.Controls.Add(Me.ActionPanel)
        Me.TopPanel.Controls.Add(Me.Separator)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 45)
        Me.TopPanel.Name = Strings2.GetActionPanelName
        Me.TopPanel.Size = New System.Drawing.Size(690, 30)
        Me.TopPanel.TabIndex = 2
        '
        'DateFormatCombo
        '
        Me.DateFormatCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatCombo.Enabled = False
        Me.DateFormatCombo.FormattingEnabled = True
        Me.DateFormatCombo.Items.AddRange(New Object() {Strings2.GetDateFormatItem0, Strings2.GetDateFormatItem1, Strings2.GetDateFormatItem2, Strings2.GetDateFormatItem3, Strings2.GetDateFormatItem4, Strings2.GetDateFormatItem5, Strings2.GetDateFormatItem6, Strings2.GetDateFormatItem7, Strings2.GetDateFormatItem8, Strings2.GetDateFormatItem9, Strings2.GetDateFormatItem10, Strings2.GetDateFormatItem11, Strings2.GetDateFormatItem12, Strings2.GetDateFormatItem13, Strings2.GetDateFormatItem14, Strings2.GetDateFormatItem15, Strings2.GetDateFormatItem16, Strings2.GetDateFormatItem17, Strings2.GetDateFormatItem18, Strings2.GetDateFormatItem19, Strings2.GetDateFormatItem20, Strings2.GetDateFormatItem21, Strings2.GetDateFormatItem22})
        Me.DateFormatCombo.Location = New System.Drawing.Point(129, 9)
        Me.DateFormatCombo.Name = Strings2.GetDateFormatComboName
        Me.DateFormatCombo.Size = New System.Drawing.Size(110, 21)
        Me.DateFormatCombo.TabIndex = 6
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(3, 6)
        Me.FileLabel.Name = Strings2.GetFileNameLabelName
        Me.FileLabel.Size = New System.Drawing.Size(60, 13)
        Me.FileLabel.TabIndex = 0
        Me.FileLabel.Text = Strings2.GetFileLabelText
        '
        'FilePathBox
        '
        Me.FilePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathBox.Location = New System.Drawing.Point(84, 3)
        Me.FilePathBox.Name = Strings2.GetFilePathBoxName
        Me.FilePathBox.ReadOnly = True
        Me.FilePathBox.Size = New System.Drawing.Size(525, 20)
        Me.FilePathBox.TabIndex = 1
        '
        'FormatLabel
        '
        Me.FormatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Enabled = False
        Me.FormatLabel.Location = New System.Drawing.Point(6, 12)
        Me.FormatLabel.Name = Strings2.GetFormatLabelName
        Me.FormatLabel.Size = New System.Drawing.Size(112, 13)
        Me.FormatLabel.TabIndex = 5
        Me.FormatLabel.Text = Strings2.GetFormatLabelText
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.FormatPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 75)
        Me.ContentPanel.Name = Strings2.GetContentPanelName
        Me.ContentPanel.Size = New System.Drawing.Size(690, 255)
        Me.ContentPanel.TabIndex = 3
        '
        'FormatPanel
        '
        Me.FormatPanel.Controls.Add(Me.FormatLabel)
        Me.FormatPanel.Controls.Add(Me.TimeFormatCombo)
        Me.FormatPanel.Controls.Add(Me.DateFormatCombo)
        Me.FormatPanel.Location = New System.Drawing.Point(0, 38)
        Me.FormatPanel.Name = Strings2.GetFormatPanelName
        Me.FormatPanel.Size = New System.Drawing.Size(690, 92)
        Me.FormatPanel.TabIndex = 52
        '
        'TimeFormatCombo
        '
        Me.TimeFormatCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TimeFormatCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeFormatCombo.Enabled = False
        Me.TimeFormatCombo.FormattingEnabled = True
        Me.TimeFormatCombo.Items.AddRange(New Object() {Strings2.GetTimeFormatItem0, Strings2.GetTimeFormatItem1, Strings2.GetTimeFormatItem2, Strings2.GetTimeFormatItem3, Strings2.GetTimeFormatItem4, Strings2.GetTimeFormatItem5, Strings2.GetTimeFormatItem6, Strings2.GetTimeFormatItem7, Strings2.GetTimeFormatItem8, Strings2.GetTimeFormatItem9, Strings2.GetTimeFormatItem10, Strings2.GetTimeFormatItem11})
        Me.TimeFormatCombo.Location = New System.Drawing.Point(245, 9)
        Me.TimeFormatCombo.Name = Strings2.GetTimeFormatComboName
        Me.TimeFormatCombo.Size = New System.Drawing.Size(84, 21)
        Me.TimeFormatCombo.TabIndex = 7
        '
        'FileRowPanel
        '
        Me.FileRowPanel.Controls.Add(Me.MenuButton)
        Me.FileRowPanel.Controls.Add(Me.FileLabel)
        Me.FileRowPanel.Controls.Add(Me.FilePathBox)
        Me.FileRowPanel.Controls.Add(Me.BrowseButton)
        Me.FileRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileRowPanel.Location = New System.Drawing.Point(0, 0)
        Me.FileRowPanel.Name = Strings2.GetFileRowPanelName
        Me.FileRowPanel.Size = New System.Drawing.Size(690, 27)
        Me.FileRowPanel.TabIndex = 0
        '
        'MenuButton
        '
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.Image = Global.My.Resources.Resources.OpenSampleFile
        Me.MenuButton.Location = New System.Drawing.Point(644, 2)
        Me.MenuButton.Name = Strings2.GetMenuButtonName
        Me.MenuButton.Size = New System.Drawing.Size(35, 24)
        Me.MenuButton.TabIndex = 5
        Me.MenuButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(611, 3)
        Me.BrowseButton.Name = Strings2.GetBrowseButtonName
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = Strings2.GetBrowseButtonText
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.UseBatchFileCheck)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 27)
        Me.OptionsPanel.Name = Strings2.GetOptionsPanelName
        Me.OptionsPanel.Size = New System.Drawing.Size(690, 18)
        Me.OptionsPanel.TabIndex = 1
        '
        'UseBatchFileCheck
        '
        Me.UseBatchFileCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseBatchFileCheck.AutoSize = True
        Me.UseBatchFileCheck.Checked = True
        Me.UseBatchFileCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseBatchFileCheck.Location = New System.Drawing.Point(84, 1)
        Me.UseBatchFileCheck.Name = Strings2.GetUseBatchFileCheckName
        Me.UseBatchFileCheck.Size = New System.Drawing.Size(209, 17)
        Me.UseBatchFileCheck.TabIndex = 50
        Me.UseBatchFileCheck.Text = Strings2.GetUseBatchFileCheckText
        Me.UseBatchFileCheck.UseVisualStyleBackColor = True
        '
        'SampleMenu
        '
        Me.SampleMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSampleXlsxItem, Me.SaveSampleCsvItem})
        Me.SampleMenu.Name = Strings2.GetSampleMenuName
        Me.SampleMenu.Size = New System.Drawing.Size(105, 48)
        Me.SampleMenu.Text = Strings2.GetSampleMenuText
        '
        'SaveSampleXlsxItem
        '
        Me.SaveSampleXlsxItem.Name = Strings2.GetSaveSampleXlsxItemName
        Me.SaveSampleXlsxItem.Size = New System.Drawing.Size(104, 22)
        Me.SaveSampleXlsxItem.Text = Strings2.GetSaveSampleXlsxItemText
        '
        'SaveSampleCsvItem
        '
        Me.SaveSampleCsvItem.Name = Strings2.GetSaveSampleCsvItemName
        Me.SaveSampleCsvItem.Size = New System.Drawing.Size(104, 22)
        Me.SaveSampleCsvItem.Text = Strings2.GetSaveSampleCsvItemText
        '
        'MetadataLookupPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.OptionsPanel)
        Me.Controls.Add(Me.FileRowPanel)
        Me.SetTitle(Strings2.GetPageTitle)
        Me.Name = Strings2.GetPageName
        Me.Size = New System.Drawing.Size(690, 330)
        Me.SetDescription(Strings2.GetPageDescription)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetPanel.ResumeLayout(False)
        Me.SheetPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.TopPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.FormatPanel.ResumeLayout(False)
        Me.FormatPanel.PerformLayout()
        Me.FileRowPanel.ResumeLayout(False)
        Me.FileRowPanel.PerformLayout()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.SampleMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents LookupButton As System.Windows.Forms.Button
    Friend WithEvents Separator As System.Windows.Forms.GroupBox
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FilePathBox As System.Windows.Forms.TextBox
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TimeFormatCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileRowPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MenuButton As System.Windows.Forms.Button
    Friend WithEvents SampleMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveSampleXlsxItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSampleCsvItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents FormatPanel As System.Windows.Forms.Panel

End Class
End Namespace
