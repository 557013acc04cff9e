Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataLookupPage
    Inherits WizardFramework.WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataLookupPage))
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog
        Me.AllColumnsOption = New System.Windows.Forms.RadioButton
        Me.SheetPanel = New System.Windows.Forms.Panel
        Me.AddSheetButton = New System.Windows.Forms.Button
        Me.SheetComboBox = New System.Windows.Forms.ComboBox
        Me.SheetLabel = New System.Windows.Forms.Label
        Me.NoneOption = New System.Windows.Forms.RadioButton
        Me.SelectedColumnsOption = New System.Windows.Forms.RadioButton
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.ExcludedColumnsOption = New System.Windows.Forms.RadioButton
        Me.ColumnsLabel = New System.Windows.Forms.Label
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.ClearButton = New System.Windows.Forms.Button
        Me.PreviewButton = New System.Windows.Forms.Button
        Me.SeparatorTop = New System.Windows.Forms.GroupBox
        Me.ColumnsCaptionLabel = New System.Windows.Forms.Label
        Me.ColumnsList = New System.Windows.Forms.CheckedListBox
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.DateFormatComboBox = New System.Windows.Forms.ComboBox
        Me.FileLabel = New System.Windows.Forms.Label
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox
        Me.FilePathTextBox = New System.Windows.Forms.TextBox
        Me.FormatLabel = New System.Windows.Forms.Label
        Me.BodyPanel = New System.Windows.Forms.Panel
        Me.ColumnsPanel = New System.Windows.Forms.Panel
        Me.FillInLabel = New System.Windows.Forms.Label
        Me.AppendOptionsPanel = New System.Windows.Forms.Panel
        Me.OverwriteOption = New System.Windows.Forms.RadioButton
        Me.AppendOption = New System.Windows.Forms.RadioButton
        Me.NoAppendOption = New System.Windows.Forms.RadioButton
        Me.SeparatorBottom = New System.Windows.Forms.GroupBox
        Me.TimeFormatComboBox = New System.Windows.Forms.ComboBox
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.SampleButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.BatchPanel = New System.Windows.Forms.Panel
        Me.UseBatchFileCheckBox = New System.Windows.Forms.CheckBox
        Me.SampleMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExportSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportTemplateMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SheetPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.ColumnsPanel.SuspendLayout()
        Me.AppendOptionsPanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.BatchPanel.SuspendLayout()
        Me.SampleMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.Filter = ResourceStrings.FileDialogFilter()
        Me.FileDialog.Title = ResourceStrings.FileDialogTitle()
        '
        'AllColumnsOption
        '
        Me.AllColumnsOption.AutoSize = True
        Me.AllColumnsOption.Location = New System.Drawing.Point(0, 22)
        Me.AllColumnsOption.Name = ResourceStrings.AllColumnsOptionName()
        Me.AllColumnsOption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.AllColumnsOption.Size = New System.Drawing.Size(115, 25)
        Me.AllColumnsOption.TabIndex = 1
        Me.AllColumnsOption.Text = ResourceStrings.AllColumnsOptionText()
        Me.AllColumnsOption.UseVisualStyleBackColor = True
        '
        'SheetPanel
        '
        Me.SheetPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetPanel.Controls.Add(Me.SheetComboBox)
        Me.SheetPanel.Controls.Add(Me.SheetLabel)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Enabled = False
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Name = ResourceStrings.SheetPanelName()
        Me.SheetPanel.Size = New System.Drawing.Size(450, 28)
        Me.SheetPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Location = New System.Drawing.Point(418, 2)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = ResourceStrings.AddSheetButtonName()
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 5
        Me.AddSheetButton.Text = ResourceStrings.BrowseButtonText()
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetComboBox
        '
        Me.SheetComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(84, 3)
        Me.SheetComboBox.Name = ResourceStrings.SheetComboBoxName()
        Me.SheetComboBox.Size = New System.Drawing.Size(332, 21)
        Me.SheetComboBox.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = ResourceStrings.SheetLabelName()
        Me.SheetLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = ResourceStrings.SheetLabelText()
        '
        'NoneOption
        '
        Me.NoneOption.AutoSize = True
        Me.NoneOption.Checked = True
        Me.NoneOption.Location = New System.Drawing.Point(0, 0)
        Me.NoneOption.Name = ResourceStrings.NoneOptionName()
        Me.NoneOption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.NoneOption.Size = New System.Drawing.Size(174, 25)
        Me.NoneOption.TabIndex = 0
        Me.NoneOption.TabStop = True
        Me.NoneOption.Text = ResourceStrings.NoneOptionText()
        Me.NoneOption.UseVisualStyleBackColor = True
        '
        'SelectedColumnsOption
        '
        Me.SelectedColumnsOption.AutoSize = True
        Me.SelectedColumnsOption.Location = New System.Drawing.Point(0, 44)
        Me.SelectedColumnsOption.Name = ResourceStrings.SelectedColumnsOptionName()
        Me.SelectedColumnsOption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.SelectedColumnsOption.Size = New System.Drawing.Size(167, 25)
        Me.SelectedColumnsOption.TabIndex = 2
        Me.SelectedColumnsOption.Text = ResourceStrings.SelectedColumnsOptionText()
        Me.SelectedColumnsOption.UseVisualStyleBackColor = True
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.ExcludedColumnsOption)
        Me.OptionsPanel.Controls.Add(Me.SelectedColumnsOption)
        Me.OptionsPanel.Controls.Add(Me.AllColumnsOption)
        Me.OptionsPanel.Controls.Add(Me.NoneOption)
        Me.OptionsPanel.Location = New System.Drawing.Point(10, 19)
        Me.OptionsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OptionsPanel.Name = ResourceStrings.OptionsPanelName()
        Me.OptionsPanel.Size = New System.Drawing.Size(199, 92)
        Me.OptionsPanel.TabIndex = 1
        '
        'ExcludedColumnsOption
        '
        Me.ExcludedColumnsOption.AutoSize = True
        Me.ExcludedColumnsOption.Location = New System.Drawing.Point(0, 66)
        Me.ExcludedColumnsOption.Name = ResourceStrings.ExcludedColumnsOptionName()
        Me.ExcludedColumnsOption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.ExcludedColumnsOption.Size = New System.Drawing.Size(140, 25)
        Me.ExcludedColumnsOption.TabIndex = 3
        Me.ExcludedColumnsOption.Text = ResourceStrings.ExcludedColumnsOptionText()
        Me.ExcludedColumnsOption.UseVisualStyleBackColor = True
        '
        'ColumnsLabel
        '
        Me.ColumnsLabel.AutoSize = True
        Me.ColumnsLabel.Location = New System.Drawing.Point(219, 3)
        Me.ColumnsLabel.Name = ResourceStrings.ColumnsLabelName()
        Me.ColumnsLabel.Size = New System.Drawing.Size(124, 13)
        Me.ColumnsLabel.TabIndex = 2
        Me.ColumnsLabel.Text = ResourceStrings.ColumnsLabelText()
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.ClearButton)
        Me.ButtonsPanel.Controls.Add(Me.PreviewButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(450, 0)
        Me.ButtonsPanel.Name = ResourceStrings.ButtonsPanelName()
        Me.ButtonsPanel.Size = New System.Drawing.Size(240, 28)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = ResourceStrings.StatusLabelName()
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(84, 3)
        Me.ClearButton.Name = ResourceStrings.ClearButtonName()
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 3
        Me.ClearButton.Text = ResourceStrings.ClearButtonText()
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'PreviewButton
        '
        Me.PreviewButton.Enabled = False
        Me.PreviewButton.Location = New System.Drawing.Point(3, 3)
        Me.PreviewButton.Name = ResourceStrings.PreviewButtonName()
        Me.PreviewButton.Size = New System.Drawing.Size(75, 23)
        Me.PreviewButton.TabIndex = 0
        Me.PreviewButton.Text = ResourceStrings.PreviewButtonText()
        Me.PreviewButton.UseVisualStyleBackColor = True
        '
        'SeparatorTop
        '
        Me.SeparatorTop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeparatorTop.Location = New System.Drawing.Point(0, 28)
        Me.SeparatorTop.Name = ResourceStrings.SeparatorTopName()
        Me.SeparatorTop.Size = New System.Drawing.Size(690, 2)
        Me.SeparatorTop.TabIndex = 9
        Me.SeparatorTop.TabStop = False
        '
        'ColumnsCaptionLabel
        '
        Me.ColumnsCaptionLabel.AutoSize = True
        Me.ColumnsCaptionLabel.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnsCaptionLabel.Location = New System.Drawing.Point(3, 3)
        Me.ColumnsCaptionLabel.Name = ResourceStrings.ColumnsCaptionLabelName()
        Me.ColumnsCaptionLabel.Size = New System.Drawing.Size(145, 13)
        Me.ColumnsCaptionLabel.TabIndex = 0
        Me.ColumnsCaptionLabel.Text = ResourceStrings.ColumnsCaptionLabelText()
        '
        'ColumnsList
        '
        Me.ColumnsList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsList.FormattingEnabled = True
        Me.ColumnsList.IntegralHeight = False
        Me.ColumnsList.Location = New System.Drawing.Point(222, 17)
        Me.ColumnsList.Name = ResourceStrings.ColumnsListName()
        Me.ColumnsList.Size = New System.Drawing.Size(333, 116)
        Me.ColumnsList.TabIndex = 3
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.SheetPanel)
        Me.HeaderPanel.Controls.Add(Me.ButtonsPanel)
        Me.HeaderPanel.Controls.Add(Me.SeparatorTop)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 45)
        Me.HeaderPanel.Name = ResourceStrings.HeaderPanelName()
        Me.HeaderPanel.Size = New System.Drawing.Size(690, 30)
        Me.HeaderPanel.TabIndex = 2
        '
        'DateFormatComboBox
        '
        Me.DateFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DateFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatComboBox.Enabled = False
        Me.DateFormatComboBox.FormattingEnabled = True
        Me.DateFormatComboBox.Items.AddRange(New Object() {ResourceStrings.DateFormatItem1(), ResourceStrings.DateFormatItem2(), ResourceStrings.DateFormatItem3(), ResourceStrings.DateFormatItem4(), ResourceStrings.DateFormatItem5(), ResourceStrings.DateFormatItem6(), ResourceStrings.DateFormatItem7(), ResourceStrings.DateFormatItem8(), ResourceStrings.DateFormatItem9(), ResourceStrings.DateFormatItem10(), ResourceStrings.DateFormatItem11(), ResourceStrings.DateFormatItem12(), ResourceStrings.DateFormatItem13(), ResourceStrings.DateFormatItem14(), ResourceStrings.DateFormatItem15(), ResourceStrings.DateFormatItem16(), ResourceStrings.DateFormatItem17(), ResourceStrings.DateFormatItem18(), ResourceStrings.DateFormatItem19(), ResourceStrings.DateFormatItem20(), ResourceStrings.DateFormatItem21(), ResourceStrings.DateFormatItem22(), ResourceStrings.DateFormatItem23()})
        Me.DateFormatComboBox.Location = New System.Drawing.Point(130, 234)
        Me.DateFormatComboBox.Name = ResourceStrings.DateFormatComboBoxName()
        Me.DateFormatComboBox.Size = New System.Drawing.Size(110, 21)
        Me.DateFormatComboBox.TabIndex = 6
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Location = New System.Drawing.Point(3, 6)
        Me.FileLabel.Name = ResourceStrings.FileLabelName()
        Me.FileLabel.Size = New System.Drawing.Size(60, 13)
        Me.FileLabel.TabIndex = 0
        Me.FileLabel.Text = ResourceStrings.FileLabelText()
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(558, 117)
        Me.SelectAllCheckBox.Name = ResourceStrings.SelectAllCheckBoxName()
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.SelectAllCheckBox.TabIndex = 4
        Me.SelectAllCheckBox.Text = ResourceStrings.SelectAllCheckBoxText()
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathTextBox.Location = New System.Drawing.Point(84, 3)
        Me.FilePathTextBox.Name = ResourceStrings.FilePathTextBoxName()
        Me.FilePathTextBox.ReadOnly = True
        Me.FilePathTextBox.Size = New System.Drawing.Size(525, 20)
        Me.FilePathTextBox.TabIndex = 1
        '
        'FormatLabel
        '
        Me.FormatLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Enabled = False
        Me.FormatLabel.Location = New System.Drawing.Point(15, 237)
        Me.FormatLabel.Name = ResourceStrings.FormatLabelName()
        Me.FormatLabel.Size = New System.Drawing.Size(112, 13)
        Me.FormatLabel.TabIndex = 5
        Me.FormatLabel.Text = ResourceStrings.FormatLabelText()
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.ColumnsPanel)
        Me.BodyPanel.Controls.Add(Me.FillInLabel)
        Me.BodyPanel.Controls.Add(Me.AppendOptionsPanel)
        Me.BodyPanel.Controls.Add(Me.SeparatorBottom)
        Me.BodyPanel.Controls.Add(Me.FormatLabel)
        Me.BodyPanel.Controls.Add(Me.TimeFormatComboBox)
        Me.BodyPanel.Controls.Add(Me.DateFormatComboBox)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 75)
        Me.BodyPanel.Name = ResourceStrings.BodyPanelName()
        Me.BodyPanel.Size = New System.Drawing.Size(690, 255)
        Me.BodyPanel.TabIndex = 3
        '
        'ColumnsPanel
        '
        Me.ColumnsPanel.Controls.Add(Me.ColumnsLabel)
        Me.ColumnsPanel.Controls.Add(Me.ColumnsList)
        Me.ColumnsPanel.Controls.Add(Me.ColumnsCaptionLabel)
        Me.ColumnsPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.ColumnsPanel.Controls.Add(Me.OptionsPanel)
        Me.ColumnsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnsPanel.Enabled = False
        Me.ColumnsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ColumnsPanel.Name = ResourceStrings.ColumnsPanelName()
        Me.ColumnsPanel.Size = New System.Drawing.Size(690, 136)
        Me.ColumnsPanel.TabIndex = 51
        '
        'FillInLabel
        '
        Me.FillInLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FillInLabel.AutoSize = True
        Me.FillInLabel.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FillInLabel.Location = New System.Drawing.Point(2, 139)
        Me.FillInLabel.Name = ResourceStrings.FillInLabelName()
        Me.FillInLabel.Size = New System.Drawing.Size(272, 13)
        Me.FillInLabel.TabIndex = 4
        Me.FillInLabel.Text = ResourceStrings.FillInLabelText()
        '
        'AppendOptionsPanel
        '
        Me.AppendOptionsPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AppendOptionsPanel.Controls.Add(Me.OverwriteOption)
        Me.AppendOptionsPanel.Controls.Add(Me.AppendOption)
        Me.AppendOptionsPanel.Controls.Add(Me.NoAppendOption)
        Me.AppendOptionsPanel.Location = New System.Drawing.Point(7, 156)
        Me.AppendOptionsPanel.Name = ResourceStrings.AppendOptionsPanelName()
        Me.AppendOptionsPanel.Size = New System.Drawing.Size(614, 70)
        Me.AppendOptionsPanel.TabIndex = 50
        '
        'OverwriteOption
        '
        Me.OverwriteOption.AutoSize = True
        Me.OverwriteOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.OverwriteOption.Location = New System.Drawing.Point(3, 40)
        Me.OverwriteOption.Name = ResourceStrings.OverwriteOptionName()
        Me.OverwriteOption.Size = New System.Drawing.Size(592, 17)
        Me.OverwriteOption.TabIndex = 6
        Me.OverwriteOption.Text = ResourceStrings.OverwriteOptionText()
        Me.OverwriteOption.UseVisualStyleBackColor = True
        '
        'AppendOption
        '
        Me.AppendOption.AutoSize = True
        Me.AppendOption.Location = New System.Drawing.Point(3, 22)
        Me.AppendOption.Name = ResourceStrings.AppendOptionName()
        Me.AppendOption.Size = New System.Drawing.Size(486, 17)
        Me.AppendOption.TabIndex = 5
        Me.AppendOption.Text = ResourceStrings.AppendOptionText()
        Me.AppendOption.UseVisualStyleBackColor = True
        '
        'NoAppendOption
        '
        Me.NoAppendOption.AutoSize = True
        Me.NoAppendOption.Location = New System.Drawing.Point(3, 3)
        Me.NoAppendOption.Name = ResourceStrings.NoAppendOptionName()
        Me.NoAppendOption.Size = New System.Drawing.Size(247, 17)
        Me.NoAppendOption.TabIndex = 4
        Me.NoAppendOption.Text = ResourceStrings.NoAppendOptionText()
        Me.NoAppendOption.UseVisualStyleBackColor = True
        '
        'SeparatorBottom
        '
        Me.SeparatorBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SeparatorBottom.Location = New System.Drawing.Point(0, 230)
        Me.SeparatorBottom.Name = ResourceStrings.SeparatorBottomName()
        Me.SeparatorBottom.Size = New System.Drawing.Size(690, 2)
        Me.SeparatorBottom.TabIndex = 49
        Me.SeparatorBottom.TabStop = False
        '
        'TimeFormatComboBox
        '
        Me.TimeFormatComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TimeFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeFormatComboBox.Enabled = False
        Me.TimeFormatComboBox.FormattingEnabled = True
        Me.TimeFormatComboBox.Items.AddRange(New Object() {ResourceStrings.TimeFormatItem1(), ResourceStrings.TimeFormatItem2(), ResourceStrings.TimeFormatItem3(), ResourceStrings.TimeFormatItem4(), ResourceStrings.TimeFormatItem5(), ResourceStrings.TimeFormatItem6(), ResourceStrings.TimeFormatItem7(), ResourceStrings.TimeFormatItem8(), ResourceStrings.TimeFormatItem9(), ResourceStrings.TimeFormatItem10(), ResourceStrings.TimeFormatItem11(), ResourceStrings.TimeFormatItem12()})
        Me.TimeFormatComboBox.Location = New System.Drawing.Point(246, 234)
        Me.TimeFormatComboBox.Name = ResourceStrings.TimeFormatComboBoxName()
        Me.TimeFormatComboBox.Size = New System.Drawing.Size(84, 21)
        Me.TimeFormatComboBox.TabIndex = 7
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.SampleButton)
        Me.FilePanel.Controls.Add(Me.FileLabel)
        Me.FilePanel.Controls.Add(Me.FilePathTextBox)
        Me.FilePanel.Controls.Add(Me.BrowseButton)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilePanel.Location = New System.Drawing.Point(0, 0)
        Me.FilePanel.Name = ResourceStrings.FilePanelName()
        Me.FilePanel.Size = New System.Drawing.Size(690, 27)
        Me.FilePanel.TabIndex = 0
        '
        'SampleButton
        '
        Me.SampleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SampleButton.Image = My.Resources.Resources.OpenSampleFile
        Me.SampleButton.Location = New System.Drawing.Point(644, 2)
        Me.SampleButton.Name = ResourceStrings.SampleButtonName()
        Me.SampleButton.Size = New System.Drawing.Size(35, 24)
        Me.SampleButton.TabIndex = 5
        Me.SampleButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(611, 3)
        Me.BrowseButton.Name = ResourceStrings.BrowseButtonName()
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = ResourceStrings.BrowseButtonText()
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'BatchPanel
        '
        Me.BatchPanel.Controls.Add(Me.UseBatchFileCheckBox)
        Me.BatchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BatchPanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchPanel.Name = ResourceStrings.BatchPanelName()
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
        Me.UseBatchFileCheckBox.Name = ResourceStrings.UseBatchFileCheckBoxName()
        Me.UseBatchFileCheckBox.Size = New System.Drawing.Size(209, 17)
        Me.UseBatchFileCheckBox.TabIndex = 50
        Me.UseBatchFileCheckBox.Text = ResourceStrings.UseBatchFileCheckBoxText()
        Me.UseBatchFileCheckBox.UseVisualStyleBackColor = True
        '
        'SampleMenu
        '
        Me.SampleMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportSampleMenuItem, Me.ExportTemplateMenuItem})
        Me.SampleMenu.Name = ResourceStrings.SampleMenuName()
        Me.SampleMenu.Size = New System.Drawing.Size(117, 48)
        Me.SampleMenu.Text = ResourceStrings.SampleMenuText()
        '
        'ExportSampleMenuItem
        '
        Me.ExportSampleMenuItem.Name = ResourceStrings.ExportSampleMenuItemName()
        Me.ExportSampleMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ExportSampleMenuItem.Text = ResourceStrings.ExportSampleMenuItemText()
        '
        'ExportTemplateMenuItem
        '
        Me.ExportTemplateMenuItem.Name = ResourceStrings.ExportTemplateMenuItemName()
        Me.ExportTemplateMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ExportTemplateMenuItem.Text = ResourceStrings.ExportTemplateMenuItemText()
        '
        'MetadataLookupPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.BatchPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.SetDescription(resources.GetString(ResourceStrings.DescriptionResourceKey()))
        Me.Name = ResourceStrings.MetadataLookupPageName()
        Me.Size = New System.Drawing.Size(690, 330)
        Me.SetTitle(ResourceStrings.MetadataLookupPageTitle())
        Me.SheetPanel.ResumeLayout(False)
        Me.SheetPanel.PerformLayout()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.BodyPanel.ResumeLayout(False)
        Me.BodyPanel.PerformLayout()
        Me.ColumnsPanel.ResumeLayout(False)
        Me.ColumnsPanel.PerformLayout()
        Me.AppendOptionsPanel.ResumeLayout(False)
        Me.AppendOptionsPanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.BatchPanel.ResumeLayout(False)
        Me.BatchPanel.PerformLayout()
        Me.SampleMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents AllColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents NoneOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExcludedColumnsOption As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents SeparatorTop As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnsCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnsList As System.Windows.Forms.CheckedListBox
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents TimeFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents BatchPanel As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SampleButton As System.Windows.Forms.Button
    Friend WithEvents SampleMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExportSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportTemplateMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents FillInLabel As System.Windows.Forms.Label
    Friend WithEvents AppendOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents OverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents AppendOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoAppendOption As System.Windows.Forms.RadioButton
    Friend WithEvents SeparatorBottom As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnsPanel As System.Windows.Forms.Panel
End Class
End Namespace
