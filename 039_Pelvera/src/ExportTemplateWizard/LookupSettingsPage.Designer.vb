Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupSettingsPage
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SourceFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SheetSelectionPanel = New System.Windows.Forms.Panel
        Me.AddSheetButton = New System.Windows.Forms.Button
        Me.SheetComboBox = New System.Windows.Forms.ComboBox
        Me.SheetLabel = New System.Windows.Forms.Label
        Me.ColumnsLabel = New System.Windows.Forms.Label
        Me.BrowseButtonsPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.ResetButton = New System.Windows.Forms.Button
        Me.ViewLookupButton = New System.Windows.Forms.Button
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.ColumnsCheckedList = New System.Windows.Forms.CheckedListBox
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.DateFormatComboBox = New System.Windows.Forms.ComboBox
        Me.DateFormatLabel = New System.Windows.Forms.Label
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox
        Me.FilePathTextBox = New System.Windows.Forms.TextBox
        Me.MetadataHintLabel = New System.Windows.Forms.Label
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.MetadataPanel = New System.Windows.Forms.Panel
        Me.OverrideLabel = New System.Windows.Forms.Label
        Me.OverrideRadioButton = New System.Windows.Forms.RadioButton
        Me.TimeFormatComboBox = New System.Windows.Forms.ComboBox
        Me.DefaultMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.ColumnsPanel = New System.Windows.Forms.Panel
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.MenuButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.BatchPanel = New System.Windows.Forms.Panel
        Me.UseBatchFileCheckBox = New System.Windows.Forms.CheckBox
        Me.SampleContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveSecondSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetSelectionPanel.SuspendLayout()
        Me.BrowseButtonsPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.MetadataPanel.SuspendLayout()
        Me.ColumnsPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.BatchPanel.SuspendLayout()
        Me.SampleContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'SourceFileDialog
        '
        Me.SourceFileDialog.Filter = ReportStrings.SourceFileFilter
        Me.SourceFileDialog.Title = ReportStrings.SourceFileTitle
        '
        'SheetSelectionPanel
        '
        Me.SheetSelectionPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetSelectionPanel.Controls.Add(Me.SheetComboBox)
        Me.SheetSelectionPanel.Controls.Add(Me.SheetLabel)
        Me.SheetSelectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetSelectionPanel.Enabled = False
        Me.SheetSelectionPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetSelectionPanel.Name = ReportStrings.SheetSelectionPanelName
        Me.SheetSelectionPanel.Size = New System.Drawing.Size(450, 28)
        Me.SheetSelectionPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Location = New System.Drawing.Point(418, 2)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = ReportStrings.AddSheetButtonName
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 5
        Me.AddSheetButton.Text = ReportStrings.EllipsisText
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetComboBox
        '
        Me.SheetComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(84, 3)
        Me.SheetComboBox.Name = ReportStrings.SheetComboBoxName
        Me.SheetComboBox.Size = New System.Drawing.Size(332, 21)
        Me.SheetComboBox.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = ReportStrings.SheetLabelName
        Me.SheetLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = ReportStrings.SheetLabelText
        '
        'ColumnsLabel
        '
        Me.ColumnsLabel.AutoSize = True
        Me.ColumnsLabel.Location = New System.Drawing.Point(81, 2)
        Me.ColumnsLabel.Name = ReportStrings.ColumnsLabelName
        Me.ColumnsLabel.Size = New System.Drawing.Size(124, 13)
        Me.ColumnsLabel.TabIndex = 2
        Me.ColumnsLabel.Text = ReportStrings.ColumnsLabelText
        '
        'BrowseButtonsPanel
        '
        Me.BrowseButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.BrowseButtonsPanel.Controls.Add(Me.ResetButton)
        Me.BrowseButtonsPanel.Controls.Add(Me.ViewLookupButton)
        Me.BrowseButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BrowseButtonsPanel.Location = New System.Drawing.Point(450, 0)
        Me.BrowseButtonsPanel.Name = ReportStrings.BrowseButtonsPanelName
        Me.BrowseButtonsPanel.Size = New System.Drawing.Size(240, 28)
        Me.BrowseButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = ReportStrings.StatusLabelName
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'ResetButton
        '
        Me.ResetButton.Enabled = False
        Me.ResetButton.Location = New System.Drawing.Point(84, 3)
        Me.ResetButton.Name = ReportStrings.ResetButtonName
        Me.ResetButton.Size = New System.Drawing.Size(75, 23)
        Me.ResetButton.TabIndex = 3
        Me.ResetButton.Text = ReportStrings.ResetButtonText
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'ViewLookupButton
        '
        Me.ViewLookupButton.Enabled = False
        Me.ViewLookupButton.Location = New System.Drawing.Point(3, 3)
        Me.ViewLookupButton.Name = ReportStrings.ViewLookupButtonName
        Me.ViewLookupButton.Size = New System.Drawing.Size(75, 23)
        Me.ViewLookupButton.TabIndex = 0
        Me.ViewLookupButton.Text = ReportStrings.ViewLookupButtonText
        Me.ViewLookupButton.UseVisualStyleBackColor = True
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(0, 28)
        Me.SeparatorGroupBox.Name = ReportStrings.SeparatorGroupBoxName
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(690, 2)
        Me.SeparatorGroupBox.TabIndex = 9
        Me.SeparatorGroupBox.TabStop = False
        '
        'ColumnsCheckedList
        '
        Me.ColumnsCheckedList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsCheckedList.CheckOnClick = True
        Me.ColumnsCheckedList.FormattingEnabled = True
        Me.ColumnsCheckedList.IntegralHeight = False
        Me.ColumnsCheckedList.Location = New System.Drawing.Point(84, 17)
        Me.ColumnsCheckedList.Name = ReportStrings.ColumnsCheckedListName
        Me.ColumnsCheckedList.Size = New System.Drawing.Size(333, 143)
        Me.ColumnsCheckedList.TabIndex = 3
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.SheetSelectionPanel)
        Me.TopPanel.Controls.Add(Me.BrowseButtonsPanel)
        Me.TopPanel.Controls.Add(Me.SeparatorGroupBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 45)
        Me.TopPanel.Name = ReportStrings.TopPanelName
        Me.TopPanel.Size = New System.Drawing.Size(690, 30)
        Me.TopPanel.TabIndex = 2
        '
        'DateFormatComboBox
        '
        Me.DateFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatComboBox.Enabled = False
        Me.DateFormatComboBox.FormattingEnabled = True
        Me.DateFormatComboBox.Items.AddRange(New Object() {ReportStrings.DateFormatItem0, ReportStrings.DateFormatItem1, ReportStrings.DateFormatItem2, ReportStrings.DateFormatItem3, ReportStrings.DateFormatItem4, ReportStrings.DateFormatItem5, ReportStrings.DateFormatItem6, ReportStrings.DateFormatItem7, ReportStrings.DateFormatItem8, ReportStrings.DateFormatItem9, ReportStrings.DateFormatItem10, ReportStrings.DateFormatItem11, ReportStrings.DateFormatItem12, ReportStrings.DateFormatItem13, ReportStrings.DateFormatItem14, ReportStrings.DateFormatItem15, ReportStrings.DateFormatItem16, ReportStrings.DateFormatItem17, ReportStrings.DateFormatItem18, ReportStrings.DateFormatItem19, ReportStrings.DateFormatItem20, ReportStrings.DateFormatItem21, ReportStrings.DateFormatItem22})
        Me.DateFormatComboBox.Location = New System.Drawing.Point(129, 9)
        Me.DateFormatComboBox.Name = ReportStrings.DateFormatComboBoxName
        Me.DateFormatComboBox.Size = New System.Drawing.Size(110, 21)
        Me.DateFormatComboBox.TabIndex = 6
        '
        'DateFormatLabel
        '
        Me.DateFormatLabel.AutoSize = True
        Me.DateFormatLabel.Location = New System.Drawing.Point(3, 6)
        Me.DateFormatLabel.Name = ReportStrings.DateFormatLabelName
        Me.DateFormatLabel.Size = New System.Drawing.Size(60, 13)
        Me.DateFormatLabel.TabIndex = 0
        Me.DateFormatLabel.Text = ReportStrings.DateFormatLabelText
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(420, 144)
        Me.SelectAllCheckBox.Name = ReportStrings.SelectAllCheckBoxName
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.SelectAllCheckBox.TabIndex = 4
        Me.SelectAllCheckBox.Text = ReportStrings.SelectAllCheckBoxText
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathTextBox.Location = New System.Drawing.Point(84, 3)
        Me.FilePathTextBox.Name = ReportStrings.FilePathTextBoxName
        Me.FilePathTextBox.ReadOnly = True
        Me.FilePathTextBox.Size = New System.Drawing.Size(525, 20)
        Me.FilePathTextBox.TabIndex = 1
        '
        'MetadataHintLabel
        '
        Me.MetadataHintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MetadataHintLabel.AutoSize = True
        Me.MetadataHintLabel.Enabled = False
        Me.MetadataHintLabel.Location = New System.Drawing.Point(6, 12)
        Me.MetadataHintLabel.Name = ReportStrings.MetadataHintLabelName
        Me.MetadataHintLabel.Size = New System.Drawing.Size(112, 13)
        Me.MetadataHintLabel.TabIndex = 5
        Me.MetadataHintLabel.Text = ReportStrings.MetadataHintLabelText
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.MetadataPanel)
        Me.ContentPanel.Controls.Add(Me.ColumnsPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 75)
        Me.ContentPanel.Name = ReportStrings.ContentPanelName
        Me.ContentPanel.Size = New System.Drawing.Size(690, 255)
        Me.ContentPanel.TabIndex = 3
        '
        'MetadataPanel
        '
        Me.MetadataPanel.Controls.Add(Me.OverrideLabel)
        Me.MetadataPanel.Controls.Add(Me.OverrideRadioButton)
        Me.MetadataPanel.Controls.Add(Me.MetadataHintLabel)
        Me.MetadataPanel.Controls.Add(Me.TimeFormatComboBox)
        Me.MetadataPanel.Controls.Add(Me.DefaultMetadataRadioButton)
        Me.MetadataPanel.Controls.Add(Me.DateFormatComboBox)
        Me.MetadataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetadataPanel.Location = New System.Drawing.Point(0, 163)
        Me.MetadataPanel.Name = ReportStrings.MetadataPanelName
        Me.MetadataPanel.Size = New System.Drawing.Size(690, 92)
        Me.MetadataPanel.TabIndex = 52
        '
        'OverrideLabel
        '
        Me.OverrideLabel.AutoSize = True
        Me.OverrideLabel.Location = New System.Drawing.Point(3, 44)
        Me.OverrideLabel.Name = ReportStrings.OverrideLabelName
        Me.OverrideLabel.Size = New System.Drawing.Size(115, 13)
        Me.OverrideLabel.TabIndex = 13
        Me.OverrideLabel.Text = ReportStrings.OverrideLabelText
        '
        'OverrideRadioButton
        '
        Me.OverrideRadioButton.AutoSize = True
        Me.OverrideRadioButton.Location = New System.Drawing.Point(129, 65)
        Me.OverrideRadioButton.Name = ReportStrings.OverrideRadioButtonName
        Me.OverrideRadioButton.Size = New System.Drawing.Size(242, 17)
        Me.OverrideRadioButton.TabIndex = 1
        Me.OverrideRadioButton.Text = ReportStrings.OverrideRadioButtonText
        Me.OverrideRadioButton.UseVisualStyleBackColor = True
        '
        'TimeFormatComboBox
        '
        Me.TimeFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TimeFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeFormatComboBox.Enabled = False
        Me.TimeFormatComboBox.FormattingEnabled = True
        Me.TimeFormatComboBox.Items.AddRange(New Object() {ReportStrings.TimeFormatItem0, ReportStrings.TimeFormatItem1, ReportStrings.TimeFormatItem2, ReportStrings.TimeFormatItem3, ReportStrings.TimeFormatItem4, ReportStrings.TimeFormatItem5, ReportStrings.TimeFormatItem6, ReportStrings.TimeFormatItem7, ReportStrings.TimeFormatItem8, ReportStrings.TimeFormatItem9, ReportStrings.TimeFormatItem10, ReportStrings.TimeFormatItem11})
        Me.TimeFormatComboBox.Location = New System.Drawing.Point(245, 9)
        Me.TimeFormatComboBox.Name = ReportStrings.TimeFormatComboBoxName
        Me.TimeFormatComboBox.Size = New System.Drawing.Size(84, 21)
        Me.TimeFormatComboBox.TabIndex = 7
        '
        'DefaultMetadataRadioButton
        '
        Me.DefaultMetadataRadioButton.AutoSize = True
        Me.DefaultMetadataRadioButton.Checked = True
        Me.DefaultMetadataRadioButton.Location = New System.Drawing.Point(129, 42)
        Me.DefaultMetadataRadioButton.Name = ReportStrings.DefaultMetadataRadioButtonName
        Me.DefaultMetadataRadioButton.Size = New System.Drawing.Size(205, 17)
        Me.DefaultMetadataRadioButton.TabIndex = 0
        Me.DefaultMetadataRadioButton.TabStop = True
        Me.DefaultMetadataRadioButton.Text = ReportStrings.DefaultMetadataRadioButtonText
        Me.DefaultMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'ColumnsPanel
        '
        Me.ColumnsPanel.Controls.Add(Me.ColumnsLabel)
        Me.ColumnsPanel.Controls.Add(Me.ColumnsCheckedList)
        Me.ColumnsPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.ColumnsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnsPanel.Enabled = False
        Me.ColumnsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ColumnsPanel.Name = ReportStrings.ColumnsPanelName
        Me.ColumnsPanel.Size = New System.Drawing.Size(690, 163)
        Me.ColumnsPanel.TabIndex = 51
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.MenuButton)
        Me.HeaderPanel.Controls.Add(Me.DateFormatLabel)
        Me.HeaderPanel.Controls.Add(Me.FilePathTextBox)
        Me.HeaderPanel.Controls.Add(Me.BrowseButton)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = ReportStrings.HeaderPanelName
        Me.HeaderPanel.Size = New System.Drawing.Size(690, 27)
        Me.HeaderPanel.TabIndex = 0
        '
        'MenuButton
        '
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.Image = My.Resources.Resources.OpenSampleFile
        Me.MenuButton.Location = New System.Drawing.Point(644, 2)
        Me.MenuButton.Name = ReportStrings.MenuButtonName
        Me.MenuButton.Size = New System.Drawing.Size(35, 24)
        Me.MenuButton.TabIndex = 5
        Me.MenuButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(611, 3)
        Me.BrowseButton.Name = ReportStrings.BrowseButtonName
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = ReportStrings.EllipsisText
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'BatchPanel
        '
        Me.BatchPanel.Controls.Add(Me.UseBatchFileCheckBox)
        Me.BatchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BatchPanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchPanel.Name = ReportStrings.BatchPanelName
        Me.BatchPanel.Size = New System.Drawing.Size(690, 18)
        Me.BatchPanel.TabIndex = 1
        '
        'UseBatchFileCheckBox
        '
        Me.UseBatchFileCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseBatchFileCheckBox.AutoSize = True
        Me.UseBatchFileCheckBox.Checked = True
        Me.UseBatchFileCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseBatchFileCheckBox.Location = New System.Drawing.Point(84, 1)
        Me.UseBatchFileCheckBox.Name = ReportStrings.UseBatchFileCheckBoxName
        Me.UseBatchFileCheckBox.Size = New System.Drawing.Size(209, 17)
        Me.UseBatchFileCheckBox.TabIndex = 50
        Me.UseBatchFileCheckBox.Text = ReportStrings.UseBatchFileCheckBoxText
        Me.UseBatchFileCheckBox.UseVisualStyleBackColor = True
        '
        'SampleContextMenu
        '
        Me.SampleContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSampleMenuItem, Me.SaveSecondSampleMenuItem})
        Me.SampleContextMenu.Name = ReportStrings.SampleContextMenuName
        Me.SampleContextMenu.Size = New System.Drawing.Size(105, 48)
        Me.SampleContextMenu.Text = ReportStrings.SampleContextMenuText
        '
        'SaveSampleMenuItem
        '
        Me.SaveSampleMenuItem.Name = ReportStrings.SaveSampleMenuItemName
        Me.SaveSampleMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.SaveSampleMenuItem.Text = ReportStrings.SaveSampleMenuItemText
        '
        'SaveSecondSampleMenuItem
        '
        Me.SaveSecondSampleMenuItem.Name = ReportStrings.SaveSecondSampleMenuItemName
        Me.SaveSecondSampleMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.SaveSecondSampleMenuItem.Text = ReportStrings.SaveSecondSampleMenuItemText
        '
        'LookupSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.BatchPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.ViewTitle = ReportStrings.ViewTitleText
        Me.Name = ReportStrings.PageName
        Me.Size = New System.Drawing.Size(690, 330)
        Me.DescriptionID = ReportStrings.DescriptionIdText
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetSelectionPanel.ResumeLayout(False)
        Me.SheetSelectionPanel.PerformLayout()
        Me.BrowseButtonsPanel.ResumeLayout(False)
        Me.BrowseButtonsPanel.PerformLayout()
        Me.TopPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.MetadataPanel.ResumeLayout(False)
        Me.MetadataPanel.PerformLayout()
        Me.ColumnsPanel.ResumeLayout(False)
        Me.ColumnsPanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        Me.BatchPanel.ResumeLayout(False)
        Me.BatchPanel.PerformLayout()
        Me.SampleContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SourceFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnsLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents ViewLookupButton As System.Windows.Forms.Button
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnsCheckedList As System.Windows.Forms.CheckedListBox
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DateFormatLabel As System.Windows.Forms.Label
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MetadataHintLabel As System.Windows.Forms.Label
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TimeFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents BatchPanel As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MenuButton As System.Windows.Forms.Button
    Friend WithEvents SampleContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSecondSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents ColumnsPanel As System.Windows.Forms.Panel
    Friend WithEvents MetadataPanel As System.Windows.Forms.Panel
    Friend WithEvents OverrideLabel As System.Windows.Forms.Label
    Friend WithEvents OverrideRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultMetadataRadioButton As System.Windows.Forms.RadioButton


End Class
End Namespace
