Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataPage))
        Me.MetadataFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SheetPanel = New System.Windows.Forms.Panel
        Me.AddSheetButton = New System.Windows.Forms.Button
        Me.SheetComboBox = New System.Windows.Forms.ComboBox
        Me.SheetLabel = New System.Windows.Forms.Label
        Me.KeyColumnLabel = New System.Windows.Forms.Label
        Me.ReferenceColumnLabel = New System.Windows.Forms.Label
        Me.ReferenceColumnComboBox = New System.Windows.Forms.ComboBox
        Me.AttachmentComboBox = New System.Windows.Forms.ComboBox
        Me.AttachmentLabel = New System.Windows.Forms.Label
        Me.DateFormatLabel = New System.Windows.Forms.Label
        Me.DateFormatComboBox = New System.Windows.Forms.ComboBox
        Me.TimeFormatComboBox = New System.Windows.Forms.ComboBox
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.RowCountLabel = New System.Windows.Forms.Label
        Me.ResetButton = New System.Windows.Forms.Button
        Me.PreviewButton = New System.Windows.Forms.Button
        Me.SeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.FilePathLabel = New System.Windows.Forms.Label
        Me.FilePathTextBox = New System.Windows.Forms.TextBox
        Me.FilePathPanel = New System.Windows.Forms.Panel
        Me.MoreOptionsButton = New System.Windows.Forms.Button
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.OptionsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExportTextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportBinaryMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SettingsPanel = New System.Windows.Forms.Panel
        Me.SelectionPanel = New System.Windows.Forms.Panel
        Me.FillInSettingsButton = New System.Windows.Forms.Button
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox
        Me.MetadataOptionsPanel = New System.Windows.Forms.Panel
        Me.NoMetadataRadio = New System.Windows.Forms.RadioButton
        Me.ExceptColumnsRadio = New System.Windows.Forms.RadioButton
        Me.SomeColumnsRadio = New System.Windows.Forms.RadioButton
        Me.AllColumnsRadio = New System.Windows.Forms.RadioButton
        Me.ColumnsLabel = New System.Windows.Forms.Label
        Me.ColumnsCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.ErrorPolicyPanel = New System.Windows.Forms.Panel
        Me.ErrorPolicyGroupBox = New System.Windows.Forms.GroupBox
        Me.CountErrorsComboBox = New System.Windows.Forms.ComboBox
        Me.WarningsHintLabel = New System.Windows.Forms.Label
        Me.ContinueWithWarningsCheckBox = New System.Windows.Forms.CheckBox
        Me.ErrorPolicyLabel = New System.Windows.Forms.Label
        Me.DateTimeFormatPanel = New System.Windows.Forms.Panel
        Me.AttachmentPanel = New System.Windows.Forms.Panel
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionLabel = New System.Windows.Forms.Label
        Me.ActionColumnComboBox = New System.Windows.Forms.ComboBox
        Me.ReferencePanel = New System.Windows.Forms.Panel
        Me.ReferenceOptionLabel = New System.Windows.Forms.Label
        Me.ToolTipProvider = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.FilePathPanel.SuspendLayout()
        Me.OptionsMenu.SuspendLayout()
        Me.SettingsPanel.SuspendLayout()
        Me.SelectionPanel.SuspendLayout()
        Me.MetadataOptionsPanel.SuspendLayout()
        Me.ErrorPolicyPanel.SuspendLayout()
        Me.DateTimeFormatPanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ReferencePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MetadataFileDialog
        '
        Me.MetadataFileDialog.Filter = MessageText.OpenFileFilter
        Me.MetadataFileDialog.Title = MessageText.OpenFileTitle
        '
        'SheetPanel
        '
        Me.SheetPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetPanel.Controls.Add(Me.SheetComboBox)
        Me.SheetPanel.Controls.Add(Me.SheetLabel)
        Me.SheetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetPanel.Enabled = False
        Me.SheetPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetPanel.Name = MessageText.SheetPanelName
        Me.SheetPanel.Size = New System.Drawing.Size(477, 27)
        Me.SheetPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Enabled = False
        Me.AddSheetButton.Location = New System.Drawing.Point(445, 2)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = MessageText.AddSheetButtonName
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 2
        Me.AddSheetButton.Text = MessageText.BrowseButtonText
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetComboBox
        '
        Me.SheetComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetComboBox.FormattingEnabled = True
        Me.SheetComboBox.Location = New System.Drawing.Point(111, 3)
        Me.SheetComboBox.Name = MessageText.SheetComboBoxName
        Me.SheetComboBox.Size = New System.Drawing.Size(328, 21)
        Me.SheetComboBox.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = MessageText.SheetLabelName
        Me.SheetLabel.Size = New System.Drawing.Size(100, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = MessageText.SheetLabelText
        '
        'KeyColumnLabel
        '
        Me.KeyColumnLabel.AutoSize = True
        Me.KeyColumnLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyColumnLabel.Location = New System.Drawing.Point(3, 3)
        Me.KeyColumnLabel.Name = MessageText.KeyColumnLabelName
        Me.KeyColumnLabel.Size = New System.Drawing.Size(86, 13)
        Me.KeyColumnLabel.TabIndex = 0
        Me.KeyColumnLabel.Text = MessageText.KeyColumnLabelText
        '
        'ReferenceColumnLabel
        '
        Me.ReferenceColumnLabel.AutoSize = True
        Me.ReferenceColumnLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceColumnLabel.Location = New System.Drawing.Point(108, 3)
        Me.ReferenceColumnLabel.Name = MessageText.ReferenceColumnLabelName
        Me.ReferenceColumnLabel.Size = New System.Drawing.Size(126, 13)
        Me.ReferenceColumnLabel.TabIndex = 1
        Me.ReferenceColumnLabel.Text = MessageText.ReferenceColumnLabelText
        '
        'ReferenceColumnComboBox
        '
        Me.ReferenceColumnComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceColumnComboBox.FormattingEnabled = True
        Me.ReferenceColumnComboBox.Location = New System.Drawing.Point(240, 0)
        Me.ReferenceColumnComboBox.Name = MessageText.ReferenceColumnComboBoxName
        Me.ReferenceColumnComboBox.Size = New System.Drawing.Size(199, 21)
        Me.ReferenceColumnComboBox.TabIndex = 2
        '
        'AttachmentComboBox
        '
        Me.AttachmentComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AttachmentComboBox.FormattingEnabled = True
        Me.AttachmentComboBox.Items.AddRange(New Object() {MessageText.AttachmentDefaultItem})
        Me.AttachmentComboBox.Location = New System.Drawing.Point(240, 0)
        Me.AttachmentComboBox.Name = MessageText.AttachmentComboBoxName
        Me.AttachmentComboBox.Size = New System.Drawing.Size(199, 21)
        Me.AttachmentComboBox.TabIndex = 1
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.AutoSize = True
        Me.AttachmentLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentLabel.Location = New System.Drawing.Point(108, 3)
        Me.AttachmentLabel.Name = MessageText.AttachmentLabelName
        Me.AttachmentLabel.Size = New System.Drawing.Size(132, 13)
        Me.AttachmentLabel.TabIndex = 0
        Me.AttachmentLabel.Text = MessageText.AttachmentLabelText
        '
        'DateFormatLabel
        '
        Me.DateFormatLabel.AutoSize = True
        Me.DateFormatLabel.Location = New System.Drawing.Point(108, 3)
        Me.DateFormatLabel.Name = MessageText.DateFormatLabelName
        Me.DateFormatLabel.Size = New System.Drawing.Size(112, 13)
        Me.DateFormatLabel.TabIndex = 0
        Me.DateFormatLabel.Text = MessageText.DateFormatLabelText
        '
        'DateFormatComboBox
        '
        Me.DateFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatComboBox.FormattingEnabled = True
        Me.DateFormatComboBox.Items.AddRange(New Object() {MessageText.DateFormat1, MessageText.DateFormat2, MessageText.DateFormat3, MessageText.DateFormat4, MessageText.DateFormat5, MessageText.DateFormat6, MessageText.DateFormat7, MessageText.DateFormat8, MessageText.DateFormat9, MessageText.DateFormat10, MessageText.DateFormat11, MessageText.DateFormat12, MessageText.DateFormat13, MessageText.DateFormat14, MessageText.DateFormat15, MessageText.DateFormat16, MessageText.DateFormat17, MessageText.DateFormat18, MessageText.DateFormat19, MessageText.DateFormat20, MessageText.DateFormat21, MessageText.DateFormat22, MessageText.DateFormat23})
        Me.DateFormatComboBox.Location = New System.Drawing.Point(240, 0)
        Me.DateFormatComboBox.Name = MessageText.DateFormatComboBoxName
        Me.DateFormatComboBox.Size = New System.Drawing.Size(104, 21)
        Me.DateFormatComboBox.TabIndex = 1
        '
        'TimeFormatComboBox
        '
        Me.TimeFormatComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimeFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeFormatComboBox.FormattingEnabled = True
        Me.TimeFormatComboBox.Items.AddRange(New Object() {MessageText.TimeFormat1, MessageText.TimeFormat2, MessageText.TimeFormat3, MessageText.TimeFormat4, MessageText.TimeFormat5, MessageText.TimeFormat6, MessageText.TimeFormat7, MessageText.TimeFormat8, MessageText.TimeFormat9, MessageText.TimeFormat10, MessageText.TimeFormat11, MessageText.TimeFormat12})
        Me.TimeFormatComboBox.Location = New System.Drawing.Point(350, 0)
        Me.TimeFormatComboBox.Name = MessageText.TimeFormatComboBoxName
        Me.TimeFormatComboBox.Size = New System.Drawing.Size(89, 21)
        Me.TimeFormatComboBox.TabIndex = 2
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.RowCountLabel)
        Me.ButtonPanel.Controls.Add(Me.ResetButton)
        Me.ButtonPanel.Controls.Add(Me.PreviewButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonPanel.Location = New System.Drawing.Point(477, 0)
        Me.ButtonPanel.Name = MessageText.ButtonPanelName
        Me.ButtonPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonPanel.TabIndex = 1
        '
        'RowCountLabel
        '
        Me.RowCountLabel.AutoSize = True
        Me.RowCountLabel.Location = New System.Drawing.Point(165, 8)
        Me.RowCountLabel.Name = MessageText.RowCountLabelName
        Me.RowCountLabel.Size = New System.Drawing.Size(0, 13)
        Me.RowCountLabel.TabIndex = 6
        '
        'ResetButton
        '
        Me.ResetButton.Enabled = False
        Me.ResetButton.Location = New System.Drawing.Point(84, 3)
        Me.ResetButton.Name = MessageText.ResetButtonName
        Me.ResetButton.Size = New System.Drawing.Size(75, 23)
        Me.ResetButton.TabIndex = 1
        Me.ResetButton.Text = MessageText.ResetButtonText
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'PreviewButton
        '
        Me.PreviewButton.Enabled = False
        Me.PreviewButton.Location = New System.Drawing.Point(3, 3)
        Me.PreviewButton.Name = MessageText.PreviewButtonName
        Me.PreviewButton.Size = New System.Drawing.Size(75, 23)
        Me.PreviewButton.TabIndex = 0
        Me.PreviewButton.Text = MessageText.PreviewButtonText
        Me.PreviewButton.UseVisualStyleBackColor = True
        '
        'SeparatorGroupBox
        '
        Me.SeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeparatorGroupBox.Location = New System.Drawing.Point(0, 27)
        Me.SeparatorGroupBox.Name = MessageText.SeparatorGroupBoxName
        Me.SeparatorGroupBox.Size = New System.Drawing.Size(643, 2)
        Me.SeparatorGroupBox.TabIndex = 9
        Me.SeparatorGroupBox.TabStop = False
        Me.SeparatorGroupBox.Visible = False
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.SheetPanel)
        Me.TopPanel.Controls.Add(Me.ButtonPanel)
        Me.TopPanel.Controls.Add(Me.SeparatorGroupBox)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 27)
        Me.TopPanel.Name = MessageText.TopPanelName
        Me.TopPanel.Size = New System.Drawing.Size(643, 29)
        Me.TopPanel.TabIndex = 1
        '
        'FilePathLabel
        '
        Me.FilePathLabel.AutoSize = True
        Me.FilePathLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilePathLabel.Location = New System.Drawing.Point(3, 6)
        Me.FilePathLabel.Name = MessageText.FilePathLabelName
        Me.FilePathLabel.Size = New System.Drawing.Size(90, 13)
        Me.FilePathLabel.TabIndex = 0
        Me.FilePathLabel.Text = MessageText.FilePathLabelText
        '
        'FilePathTextBox
        '
        Me.FilePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathTextBox.Location = New System.Drawing.Point(111, 3)
        Me.FilePathTextBox.Name = MessageText.FilePathTextBoxName
        Me.FilePathTextBox.ReadOnly = True
        Me.FilePathTextBox.Size = New System.Drawing.Size(451, 20)
        Me.FilePathTextBox.TabIndex = 1
        '
        'FilePathPanel
        '
        Me.FilePathPanel.Controls.Add(Me.MoreOptionsButton)
        Me.FilePathPanel.Controls.Add(Me.FilePathLabel)
        Me.FilePathPanel.Controls.Add(Me.FilePathTextBox)
        Me.FilePathPanel.Controls.Add(Me.BrowseButton)
        Me.FilePathPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilePathPanel.Location = New System.Drawing.Point(0, 0)
        Me.FilePathPanel.Name = MessageText.FilePathPanelName
        Me.FilePathPanel.Size = New System.Drawing.Size(643, 27)
        Me.FilePathPanel.TabIndex = 0
        '
        'MoreOptionsButton
        '
        Me.MoreOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoreOptionsButton.Image = CType(resources.GetObject(MessageText.MoreOptionsButtonImage), System.Drawing.Image)
        Me.MoreOptionsButton.Location = New System.Drawing.Point(600, 2)
        Me.MoreOptionsButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MoreOptionsButton.Name = MessageText.MoreOptionsButtonName
        Me.MoreOptionsButton.Size = New System.Drawing.Size(35, 24)
        Me.MoreOptionsButton.TabIndex = 3
        Me.MoreOptionsButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(568, 3)
        Me.BrowseButton.Name = MessageText.BrowseButtonName
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = MessageText.BrowseButtonText
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'OptionsMenu
        '
        Me.OptionsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportTextMenuItem, Me.ExportBinaryMenuItem})
        Me.OptionsMenu.Name = MessageText.OptionsMenuName
        Me.OptionsMenu.Size = New System.Drawing.Size(111, 48)
        '
        'ExportTextMenuItem
        '
        Me.ExportTextMenuItem.Name = MessageText.ExportTextMenuItemName
        Me.ExportTextMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ExportTextMenuItem.Text = MessageText.ExportTextMenuItemText
        '
        'ExportBinaryMenuItem
        '
        Me.ExportBinaryMenuItem.Name = MessageText.ExportBinaryMenuItemName
        Me.ExportBinaryMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ExportBinaryMenuItem.Text = MessageText.ExportBinaryMenuItemText
        '
        'SettingsPanel
        '
        Me.SettingsPanel.Controls.Add(Me.SelectionPanel)
        Me.SettingsPanel.Controls.Add(Me.ErrorPolicyPanel)
        Me.SettingsPanel.Controls.Add(Me.DateTimeFormatPanel)
        Me.SettingsPanel.Controls.Add(Me.AttachmentPanel)
        Me.SettingsPanel.Controls.Add(Me.ActionPanel)
        Me.SettingsPanel.Controls.Add(Me.ReferencePanel)
        Me.SettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SettingsPanel.Enabled = False
        Me.SettingsPanel.Location = New System.Drawing.Point(0, 56)
        Me.SettingsPanel.Name = MessageText.SettingsPanelName
        Me.SettingsPanel.Size = New System.Drawing.Size(643, 252)
        Me.SettingsPanel.TabIndex = 2
        '
        'SelectionPanel
        '
        Me.SelectionPanel.Controls.Add(Me.FillInSettingsButton)
        Me.SelectionPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.SelectionPanel.Controls.Add(Me.MetadataOptionsPanel)
        Me.SelectionPanel.Controls.Add(Me.ColumnsLabel)
        Me.SelectionPanel.Controls.Add(Me.ColumnsCheckedListBox)
        Me.SelectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectionPanel.Location = New System.Drawing.Point(0, 104)
        Me.SelectionPanel.Name = MessageText.SelectionPanelName
        Me.SelectionPanel.Size = New System.Drawing.Size(643, 98)
        Me.SelectionPanel.TabIndex = 4
        Me.SelectionPanel.Visible = False
        '
        'FillInSettingsButton
        '
        Me.FillInSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FillInSettingsButton.Location = New System.Drawing.Point(536, 2)
        Me.FillInSettingsButton.Name = MessageText.FillInSettingsButtonName
        Me.FillInSettingsButton.Size = New System.Drawing.Size(99, 24)
        Me.FillInSettingsButton.TabIndex = 2
        Me.FillInSettingsButton.Text = MessageText.FillInSettingsButtonText
        Me.ToolTipProvider.SetToolTip(Me.FillInSettingsButton, MessageText.FillInSettingsToolTip)
        Me.FillInSettingsButton.UseVisualStyleBackColor = True
        Me.FillInSettingsButton.Visible = False
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(538, 75)
        Me.SelectAllCheckBox.Name = MessageText.SelectAllCheckBoxName
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.SelectAllCheckBox.TabIndex = 3
        Me.SelectAllCheckBox.Text = MessageText.SelectAllCheckBoxText
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'MetadataOptionsPanel
        '
        Me.MetadataOptionsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MetadataOptionsPanel.Controls.Add(Me.NoMetadataRadio)
        Me.MetadataOptionsPanel.Controls.Add(Me.ExceptColumnsRadio)
        Me.MetadataOptionsPanel.Controls.Add(Me.SomeColumnsRadio)
        Me.MetadataOptionsPanel.Controls.Add(Me.AllColumnsRadio)
        Me.MetadataOptionsPanel.Location = New System.Drawing.Point(111, 1)
        Me.MetadataOptionsPanel.Name = MessageText.MetadataOptionsPanelName
        Me.MetadataOptionsPanel.Size = New System.Drawing.Size(186, 96)
        Me.MetadataOptionsPanel.TabIndex = 0
        '
        'NoMetadataRadio
        '
        Me.NoMetadataRadio.AutoSize = True
        Me.NoMetadataRadio.Dock = System.Windows.Forms.DockStyle.Top
        Me.NoMetadataRadio.Location = New System.Drawing.Point(0, 0)
        Me.NoMetadataRadio.Name = MessageText.NoMetadataRadioName
        Me.NoMetadataRadio.Size = New System.Drawing.Size(186, 17)
        Me.NoMetadataRadio.TabIndex = 0
        Me.NoMetadataRadio.Text = MessageText.NoMetadataRadioText
        Me.NoMetadataRadio.UseVisualStyleBackColor = True
        '
        'ExceptColumnsRadio
        '
        Me.ExceptColumnsRadio.AutoSize = True
        Me.ExceptColumnsRadio.Location = New System.Drawing.Point(0, 72)
        Me.ExceptColumnsRadio.Name = MessageText.ExceptColumnsRadioName
        Me.ExceptColumnsRadio.Size = New System.Drawing.Size(140, 17)
        Me.ExceptColumnsRadio.TabIndex = 3
        Me.ExceptColumnsRadio.Text = MessageText.ExceptColumnsRadioText
        Me.ExceptColumnsRadio.UseVisualStyleBackColor = True
        '
        'SomeColumnsRadio
        '
        Me.SomeColumnsRadio.AutoSize = True
        Me.SomeColumnsRadio.Location = New System.Drawing.Point(0, 47)
        Me.SomeColumnsRadio.Name = MessageText.SomeColumnsRadioName
        Me.SomeColumnsRadio.Size = New System.Drawing.Size(161, 17)
        Me.SomeColumnsRadio.TabIndex = 2
        Me.SomeColumnsRadio.Text = MessageText.SomeColumnsRadioText
        Me.SomeColumnsRadio.UseVisualStyleBackColor = True
        '
        'AllColumnsRadio
        '
        Me.AllColumnsRadio.AutoSize = True
        Me.AllColumnsRadio.Checked = True
        Me.AllColumnsRadio.Location = New System.Drawing.Point(0, 24)
        Me.AllColumnsRadio.Name = MessageText.AllColumnsRadioName
        Me.AllColumnsRadio.Size = New System.Drawing.Size(109, 17)
        Me.AllColumnsRadio.TabIndex = 1
        Me.AllColumnsRadio.TabStop = True
        Me.AllColumnsRadio.Text = MessageText.AllColumnsRadioText
        Me.AllColumnsRadio.UseVisualStyleBackColor = True
        '
        'ColumnsLabel
        '
        Me.ColumnsLabel.AutoSize = True
        Me.ColumnsLabel.Location = New System.Drawing.Point(2, 2)
        Me.ColumnsLabel.Name = MessageText.ColumnsLabelName
        Me.ColumnsLabel.Size = New System.Drawing.Size(93, 13)
        Me.ColumnsLabel.TabIndex = 0
        Me.ColumnsLabel.Text = MessageText.ColumnsLabelText
        '
        'ColumnsCheckedListBox
        '
        Me.ColumnsCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnsCheckedListBox.FormattingEnabled = True
        Me.ColumnsCheckedListBox.IntegralHeight = False
        Me.ColumnsCheckedListBox.Location = New System.Drawing.Point(303, 2)
        Me.ColumnsCheckedListBox.Name = MessageText.ColumnsCheckedListBoxName
        Me.ColumnsCheckedListBox.Size = New System.Drawing.Size(227, 90)
        Me.ColumnsCheckedListBox.TabIndex = 1
        '
        'ErrorPolicyPanel
        '
        Me.ErrorPolicyPanel.Controls.Add(Me.ErrorPolicyGroupBox)
        Me.ErrorPolicyPanel.Controls.Add(Me.CountErrorsComboBox)
        Me.ErrorPolicyPanel.Controls.Add(Me.WarningsHintLabel)
        Me.ErrorPolicyPanel.Controls.Add(Me.ContinueWithWarningsCheckBox)
        Me.ErrorPolicyPanel.Controls.Add(Me.ErrorPolicyLabel)
        Me.ErrorPolicyPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ErrorPolicyPanel.Location = New System.Drawing.Point(0, 202)
        Me.ErrorPolicyPanel.Name = MessageText.ErrorPolicyPanelName
        Me.ErrorPolicyPanel.Size = New System.Drawing.Size(643, 50)
        Me.ErrorPolicyPanel.TabIndex = 5
        Me.ErrorPolicyPanel.Visible = False
        '
        'ErrorPolicyGroupBox
        '
        Me.ErrorPolicyGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ErrorPolicyGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ErrorPolicyGroupBox.Name = MessageText.ErrorPolicyGroupBoxName
        Me.ErrorPolicyGroupBox.Padding = New System.Windows.Forms.Padding(0)
        Me.ErrorPolicyGroupBox.Size = New System.Drawing.Size(643, 2)
        Me.ErrorPolicyGroupBox.TabIndex = 4
        Me.ErrorPolicyGroupBox.TabStop = False
        '
        'CountErrorsComboBox
        '
        Me.CountErrorsComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CountErrorsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CountErrorsComboBox.FormattingEnabled = True
        Me.CountErrorsComboBox.Items.AddRange(New Object() {MessageText.YesText, MessageText.NoText})
        Me.CountErrorsComboBox.Location = New System.Drawing.Point(445, 26)
        Me.CountErrorsComboBox.Name = MessageText.CountErrorsComboBoxName
        Me.CountErrorsComboBox.Size = New System.Drawing.Size(124, 21)
        Me.CountErrorsComboBox.TabIndex = 3
        '
        'WarningsHintLabel
        '
        Me.WarningsHintLabel.AutoSize = True
        Me.WarningsHintLabel.Location = New System.Drawing.Point(108, 29)
        Me.WarningsHintLabel.Name = MessageText.WarningsHintLabelName
        Me.WarningsHintLabel.Size = New System.Drawing.Size(307, 13)
        Me.WarningsHintLabel.TabIndex = 2
        Me.WarningsHintLabel.Text = MessageText.WarningsHintLabelText
        '
        'ContinueWithWarningsCheckBox
        '
        Me.ContinueWithWarningsCheckBox.AutoSize = True
        Me.ContinueWithWarningsCheckBox.Location = New System.Drawing.Point(111, 6)
        Me.ContinueWithWarningsCheckBox.Name = MessageText.ContinueWithWarningsCheckBoxName
        Me.ContinueWithWarningsCheckBox.Size = New System.Drawing.Size(367, 17)
        Me.ContinueWithWarningsCheckBox.TabIndex = 1
        Me.ContinueWithWarningsCheckBox.Text = MessageText.ContinueWithWarningsCheckBoxText
        Me.ContinueWithWarningsCheckBox.UseVisualStyleBackColor = True
        '
        'ErrorPolicyLabel
        '
        Me.ErrorPolicyLabel.AutoSize = True
        Me.ErrorPolicyLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorPolicyLabel.Location = New System.Drawing.Point(3, 5)
        Me.ErrorPolicyLabel.Name = MessageText.ErrorPolicyLabelName
        Me.ErrorPolicyLabel.Size = New System.Drawing.Size(95, 13)
        Me.ErrorPolicyLabel.TabIndex = 0
        Me.ErrorPolicyLabel.Text = MessageText.ErrorPolicyLabelText
        '
        'DateTimeFormatPanel
        '
        Me.DateTimeFormatPanel.Controls.Add(Me.DateFormatLabel)
        Me.DateTimeFormatPanel.Controls.Add(Me.TimeFormatComboBox)
        Me.DateTimeFormatPanel.Controls.Add(Me.DateFormatComboBox)
        Me.DateTimeFormatPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateTimeFormatPanel.Location = New System.Drawing.Point(0, 78)
        Me.DateTimeFormatPanel.Name = MessageText.DateTimeFormatPanelName
        Me.DateTimeFormatPanel.Size = New System.Drawing.Size(643, 26)
        Me.DateTimeFormatPanel.TabIndex = 3
        Me.DateTimeFormatPanel.Visible = False
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AttachmentLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentComboBox)
        Me.AttachmentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 52)
        Me.AttachmentPanel.Name = MessageText.AttachmentPanelName
        Me.AttachmentPanel.Size = New System.Drawing.Size(643, 26)
        Me.AttachmentPanel.TabIndex = 2
        Me.AttachmentPanel.Visible = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionLabel)
        Me.ActionPanel.Controls.Add(Me.ActionColumnComboBox)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 26)
        Me.ActionPanel.Name = MessageText.ActionPanelName
        Me.ActionPanel.Size = New System.Drawing.Size(643, 26)
        Me.ActionPanel.TabIndex = 1
        Me.ActionPanel.Visible = False
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font(MessageText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(108, 3)
        Me.ActionLabel.Name = MessageText.ActionLabelName
        Me.ActionLabel.Size = New System.Drawing.Size(106, 13)
        Me.ActionLabel.TabIndex = 0
        Me.ActionLabel.Text = MessageText.ActionLabelText
        '
        'ActionColumnComboBox
        '
        Me.ActionColumnComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionColumnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionColumnComboBox.FormattingEnabled = True
        Me.ActionColumnComboBox.Location = New System.Drawing.Point(240, 0)
        Me.ActionColumnComboBox.Name = MessageText.ActionColumnComboBoxName
        Me.ActionColumnComboBox.Size = New System.Drawing.Size(199, 21)
        Me.ActionColumnComboBox.TabIndex = 1
        '
        'ReferencePanel
        '
        Me.ReferencePanel.Controls.Add(Me.ReferenceOptionLabel)
        Me.ReferencePanel.Controls.Add(Me.KeyColumnLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceColumnLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceColumnComboBox)
        Me.ReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferencePanel.Location = New System.Drawing.Point(0, 0)
        Me.ReferencePanel.Name = MessageText.ReferencePanelName
        Me.ReferencePanel.Size = New System.Drawing.Size(643, 26)
        Me.ReferencePanel.TabIndex = 0
        Me.ReferencePanel.Visible = False
        '
        'ReferenceOptionLabel
        '
        Me.ReferenceOptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceOptionLabel.AutoSize = True
        Me.ReferenceOptionLabel.Location = New System.Drawing.Point(445, 3)
        Me.ReferenceOptionLabel.Name = MessageText.ReferenceOptionLabelName
        Me.ReferenceOptionLabel.Size = New System.Drawing.Size(186, 13)
        Me.ReferenceOptionLabel.TabIndex = 3
        Me.ReferenceOptionLabel.Text = MessageText.ReferenceOptionLabelText
        '
        'MetadataPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SettingsPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.FilePathPanel)
        Me.Description = resources.GetString(MessageText.DescriptionKey)
        Me.Name = MessageText.PageName
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = MessageText.TitleText
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetPanel.ResumeLayout(False)
        Me.SheetPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.TopPanel.ResumeLayout(False)
        Me.FilePathPanel.ResumeLayout(False)
        Me.FilePathPanel.PerformLayout()
        Me.OptionsMenu.ResumeLayout(False)
        Me.SettingsPanel.ResumeLayout(False)
        Me.SelectionPanel.ResumeLayout(False)
        Me.SelectionPanel.PerformLayout()
        Me.MetadataOptionsPanel.ResumeLayout(False)
        Me.MetadataOptionsPanel.PerformLayout()
        Me.ErrorPolicyPanel.ResumeLayout(False)
        Me.ErrorPolicyPanel.PerformLayout()
        Me.DateTimeFormatPanel.ResumeLayout(False)
        Me.DateTimeFormatPanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.ReferencePanel.ResumeLayout(False)
        Me.ReferencePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MetadataFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents RowCountLabel As System.Windows.Forms.Label
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents SeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents FilePathLabel As System.Windows.Forms.Label
    Friend WithEvents FilePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilePathPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents MoreOptionsButton As System.Windows.Forms.Button
    Friend WithEvents OptionsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExportTextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportBinaryMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents SettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorPolicyPanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TimeFormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DateFormatLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ContinueWithWarningsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorPolicyLabel As System.Windows.Forms.Label
    Friend WithEvents CountErrorsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WarningsHintLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimeFormatPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents KeyColumnLabel As System.Windows.Forms.Label
    Friend WithEvents SelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MetadataOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents NoMetadataRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExceptColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SomeColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AllColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnsCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents ErrorPolicyGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents ReferenceOptionLabel As System.Windows.Forms.Label
    Friend WithEvents FillInSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ToolTipProvider As System.Windows.Forms.ToolTip

End Class
End Namespace
