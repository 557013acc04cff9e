Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataUpdateForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataUpdateForm))
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelMetadataOptionButton = New System.Windows.Forms.Button
        Me.MetadataTab = New System.Windows.Forms.TabControl
        Me.ItemMetadataTab = New System.Windows.Forms.TabPage
        Me.UpdateTopLevelItemsOnlyOption = New System.Windows.Forms.RadioButton
        Me.UpdateAllItemsOption = New System.Windows.Forms.RadioButton
        Me.RemoveFileMetadataButton = New System.Windows.Forms.Button
        Me.AssignValueToFileButton = New System.Windows.Forms.Button
        Me.FileMetadataView = New System.Windows.Forms.DataGridView
        Me.FileColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FileDisplayValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.InternalName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FileProcessValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CreateNewVersionLabel = New System.Windows.Forms.Label
        Me.optYes = New System.Windows.Forms.RadioButton
        Me.optNo = New System.Windows.Forms.RadioButton
        Me.FolderMetadataTab = New System.Windows.Forms.TabPage
        Me.UpdateAllFoldersOption = New System.Windows.Forms.RadioButton
        Me.UpdateTopLevelFolderOnlyOption = New System.Windows.Forms.RadioButton
        Me.RemoveFolderMetadataButton = New System.Windows.Forms.Button
        Me.AssignValueToFolderButton = New System.Windows.Forms.Button
        Me.FolderMetadataView = New System.Windows.Forms.DataGridView
        Me.FolderColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FolderDisplayValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FolderProcessValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SelectMetadataValuesButton = New System.Windows.Forms.Button
        Me.FieldValueDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.FieldValueComboBox = New System.Windows.Forms.ComboBox
        Me.ValueTextBox = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.FieldNameComboBox = New System.Windows.Forms.ComboBox
        Me.SpecifyValueTextBox = New System.Windows.Forms.TextBox
        Me.SpecifyLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.WebServiceStatusBox = New System.Windows.Forms.PictureBox
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.MetadataOptionsComboBox = New System.Windows.Forms.ComboBox
        Me.SpecifyPanel = New System.Windows.Forms.Panel
        Me.SpecifyDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.PropertyPanel = New System.Windows.Forms.Panel
        Me.ValuePanel = New System.Windows.Forms.Panel
        Me.WebServiceStatusBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MetadataTab.SuspendLayout()
        Me.ItemMetadataTab.SuspendLayout()
        CType(Me.FileMetadataView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.FolderMetadataTab.SuspendLayout()
        CType(Me.FolderMetadataView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BannerPanel.SuspendLayout()
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SpecifyPanel.SuspendLayout()
        Me.PropertyPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(268, 468)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelMetadataOptionButton
        '
        Me.CancelMetadataOptionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelMetadataOptionButton.Location = New System.Drawing.Point(346, 468)
        Me.CancelMetadataOptionButton.Name = "CancelMetadataOptionButton"
        Me.CancelMetadataOptionButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelMetadataOptionButton.TabIndex = 11
        Me.CancelMetadataOptionButton.Text = "Cancel"
        Me.CancelMetadataOptionButton.UseVisualStyleBackColor = True
        '
        'MetadataTab
        '
        Me.MetadataTab.Controls.Add(Me.ItemMetadataTab)
        Me.MetadataTab.Controls.Add(Me.FolderMetadataTab)
        Me.MetadataTab.Location = New System.Drawing.Point(12, 141)
        Me.MetadataTab.Name = "MetadataTab"
        Me.MetadataTab.SelectedIndex = 0
        Me.MetadataTab.Size = New System.Drawing.Size(413, 321)
        Me.MetadataTab.TabIndex = 5
        '
        'ItemMetadataTab
        '
        Me.ItemMetadataTab.BackColor = System.Drawing.SystemColors.Control
        Me.ItemMetadataTab.Controls.Add(Me.UpdateTopLevelItemsOnlyOption)
        Me.ItemMetadataTab.Controls.Add(Me.UpdateAllItemsOption)
        Me.ItemMetadataTab.Controls.Add(Me.RemoveFileMetadataButton)
        Me.ItemMetadataTab.Controls.Add(Me.AssignValueToFileButton)
        Me.ItemMetadataTab.Controls.Add(Me.FileMetadataView)
        Me.ItemMetadataTab.Controls.Add(Me.Panel1)
        Me.ItemMetadataTab.Location = New System.Drawing.Point(4, 22)
        Me.ItemMetadataTab.Name = "ItemMetadataTab"
        Me.ItemMetadataTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemMetadataTab.Size = New System.Drawing.Size(405, 295)
        Me.ItemMetadataTab.TabIndex = 0
        Me.ItemMetadataTab.Text = "Item Metadata"
        '
        'UpdateTopLevelItemsOnlyOption
        '
        Me.UpdateTopLevelItemsOnlyOption.AutoSize = True
        Me.UpdateTopLevelItemsOnlyOption.Location = New System.Drawing.Point(5, 242)
        Me.UpdateTopLevelItemsOnlyOption.Name = "UpdateTopLevelItemsOnlyOption"
        Me.UpdateTopLevelItemsOnlyOption.Size = New System.Drawing.Size(378, 17)
        Me.UpdateTopLevelItemsOnlyOption.TabIndex = 6
        Me.UpdateTopLevelItemsOnlyOption.Text = "Exclude items in folders (update direct child items of the library or folder)"
        Me.UpdateTopLevelItemsOnlyOption.UseVisualStyleBackColor = True
        '
        'UpdateAllItemsOption
        '
        Me.UpdateAllItemsOption.AutoSize = True
        Me.UpdateAllItemsOption.Checked = True
        Me.UpdateAllItemsOption.Location = New System.Drawing.Point(5, 221)
        Me.UpdateAllItemsOption.Name = "UpdateAllItemsOption"
        Me.UpdateAllItemsOption.Size = New System.Drawing.Size(308, 17)
        Me.UpdateAllItemsOption.TabIndex = 5
        Me.UpdateAllItemsOption.TabStop = True
        Me.UpdateAllItemsOption.Text = "Include items in folders (update all items in the library or folder)"
        Me.UpdateAllItemsOption.UseVisualStyleBackColor = True
        '
        'RemoveFileMetadataButton
        '
        Me.RemoveFileMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveFileMetadataButton.Image = CType(resources.GetObject("RemoveFileMetadataButton.Image"), System.Drawing.Image)
        Me.RemoveFileMetadataButton.Location = New System.Drawing.Point(371, 42)
        Me.RemoveFileMetadataButton.Name = "RemoveFileMetadataButton"
        Me.RemoveFileMetadataButton.Size = New System.Drawing.Size(29, 30)
        Me.RemoveFileMetadataButton.TabIndex = 2
        Me.RemoveFileMetadataButton.UseVisualStyleBackColor = True
        '
        'AssignValueToFileButton
        '
        Me.AssignValueToFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AssignValueToFileButton.Image = CType(resources.GetObject("AssignValueToFileButton.Image"), System.Drawing.Image)
        Me.AssignValueToFileButton.Location = New System.Drawing.Point(371, 5)
        Me.AssignValueToFileButton.Name = "AssignValueToFileButton"
        Me.AssignValueToFileButton.Size = New System.Drawing.Size(29, 30)
        Me.AssignValueToFileButton.TabIndex = 1
        Me.AssignValueToFileButton.UseVisualStyleBackColor = True
        '
        'FileMetadataView
        '
        Me.FileMetadataView.AllowUserToAddRows = False
        Me.FileMetadataView.AllowUserToDeleteRows = False
        Me.FileMetadataView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileMetadataView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FileMetadataView.ColumnHeadersVisible = False
        Me.FileMetadataView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FileColumnName, Me.FileDisplayValue, Me.InternalName, Me.FileProcessValue})
        Me.FileMetadataView.Location = New System.Drawing.Point(3, 5)
        Me.FileMetadataView.Name = "FileMetadataView"
        Me.FileMetadataView.ReadOnly = True
        Me.FileMetadataView.RowHeadersVisible = False
        Me.FileMetadataView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FileMetadataView.Size = New System.Drawing.Size(362, 210)
        Me.FileMetadataView.TabIndex = 0
        '
        'FileColumnName
        '
        Me.FileColumnName.HeaderText = "Column Name"
        Me.FileColumnName.Name = "FileColumnName"
        Me.FileColumnName.ReadOnly = True
        Me.FileColumnName.Width = 160
        '
        'FileDisplayValue
        '
        Me.FileDisplayValue.HeaderText = "Display Value"
        Me.FileDisplayValue.Name = "FileDisplayValue"
        Me.FileDisplayValue.ReadOnly = True
        '
        'InternalName
        '
        Me.InternalName.HeaderText = "Internal Name"
        Me.InternalName.Name = "Internal Name"
        Me.InternalName.ReadOnly = True
        Me.InternalName.Visible = False
        '
        'FileProcessValue
        '
        Me.FileProcessValue.HeaderText = "Process Value"
        Me.FileProcessValue.Name = "FileProcessValue"
        Me.FileProcessValue.ReadOnly = True
        Me.FileProcessValue.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CreateNewVersionLabel)
        Me.Panel1.Controls.Add(Me.optYes)
        Me.Panel1.Controls.Add(Me.optNo)
        Me.Panel1.Location = New System.Drawing.Point(8, 264)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(324, 27)
        Me.Panel1.TabIndex = 78
        '
        'CreateNewVersionLabel
        '
        Me.CreateNewVersionLabel.AutoSize = True
        Me.CreateNewVersionLabel.Location = New System.Drawing.Point(8, 5)
        Me.CreateNewVersionLabel.Name = "CreateNewVersionLabel"
        Me.CreateNewVersionLabel.Size = New System.Drawing.Size(181, 13)
        Me.CreateNewVersionLabel.TabIndex = 77
        Me.CreateNewVersionLabel.Text = "Create new version for the modified file"
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Checked = True
        Me.optYes.Location = New System.Drawing.Point(195, 5)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(42, 17)
        Me.optYes.TabIndex = 8
        Me.optYes.TabStop = True
        Me.optYes.Text = "Yes"
        Me.optYes.UseVisualStyleBackColor = True
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Location = New System.Drawing.Point(256, 5)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(38, 17)
        Me.optNo.TabIndex = 9
        Me.optNo.Text = "No"
        Me.optNo.UseVisualStyleBackColor = True
        '
        'FolderMetadataTab
        '
        Me.FolderMetadataTab.BackColor = System.Drawing.SystemColors.Control
        Me.FolderMetadataTab.Controls.Add(Me.UpdateAllFoldersOption)
        Me.FolderMetadataTab.Controls.Add(Me.UpdateTopLevelFolderOnlyOption)
        Me.FolderMetadataTab.Controls.Add(Me.RemoveFolderMetadataButton)
        Me.FolderMetadataTab.Controls.Add(Me.AssignValueToFolderButton)
        Me.FolderMetadataTab.Controls.Add(Me.FolderMetadataView)
        Me.FolderMetadataTab.Location = New System.Drawing.Point(4, 22)
        Me.FolderMetadataTab.Name = "FolderMetadataTab"
        Me.FolderMetadataTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FolderMetadataTab.Size = New System.Drawing.Size(405, 295)
        Me.FolderMetadataTab.TabIndex = 1
        Me.FolderMetadataTab.Text = "Folder Metadata"
        '
        'UpdateAllFoldersOption
        '
        Me.UpdateAllFoldersOption.AutoSize = True
        Me.UpdateAllFoldersOption.Checked = True
        Me.UpdateAllFoldersOption.Location = New System.Drawing.Point(5, 222)
        Me.UpdateAllFoldersOption.Name = "UpdateAllFoldersOption"
        Me.UpdateAllFoldersOption.Size = New System.Drawing.Size(309, 17)
        Me.UpdateAllFoldersOption.TabIndex = 28
        Me.UpdateAllFoldersOption.TabStop = True
        Me.UpdateAllFoldersOption.Text = "Include subfolders (update all the subfolders recursively)"
        Me.UpdateAllFoldersOption.UseVisualStyleBackColor = True
        '
        'UpdateTopLevelFolderOnlyOption
        '
        Me.UpdateTopLevelFolderOnlyOption.AutoSize = True
        Me.UpdateTopLevelFolderOnlyOption.Location = New System.Drawing.Point(5, 243)
        Me.UpdateTopLevelFolderOnlyOption.Name = "UpdateTopLevelFolderOnlyOption"
        Me.UpdateTopLevelFolderOnlyOption.Size = New System.Drawing.Size(319, 17)
        Me.UpdateTopLevelFolderOnlyOption.TabIndex = 27
        Me.UpdateTopLevelFolderOnlyOption.Text = "Exclude subfolders (update direct child folders of the folders)"
        Me.UpdateTopLevelFolderOnlyOption.UseVisualStyleBackColor = True
        '
        'RemoveFolderMetadataButton
        '
        Me.RemoveFolderMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveFolderMetadataButton.Image = CType(resources.GetObject("RemoveFolderMetadataButton.Image"), System.Drawing.Image)
        Me.RemoveFolderMetadataButton.Location = New System.Drawing.Point(371, 42)
        Me.RemoveFolderMetadataButton.Name = "RemoveFolderMetadataButton"
        Me.RemoveFolderMetadataButton.Size = New System.Drawing.Size(29, 30)
        Me.RemoveFolderMetadataButton.TabIndex = 7
        Me.RemoveFolderMetadataButton.UseVisualStyleBackColor = True
        '
        'AssignValueToFolderButton
        '
        Me.AssignValueToFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AssignValueToFolderButton.Image = CType(resources.GetObject("AssignValueToFolderButton.Image"), System.Drawing.Image)
        Me.AssignValueToFolderButton.Location = New System.Drawing.Point(371, 5)
        Me.AssignValueToFolderButton.Name = "AssignValueToFolderButton"
        Me.AssignValueToFolderButton.Size = New System.Drawing.Size(29, 30)
        Me.AssignValueToFolderButton.TabIndex = 6
        Me.AssignValueToFolderButton.UseVisualStyleBackColor = True
        '
        'FolderMetadataView
        '
        Me.FolderMetadataView.AllowUserToAddRows = False
        Me.FolderMetadataView.AllowUserToDeleteRows = False
        Me.FolderMetadataView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderMetadataView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FolderMetadataView.ColumnHeadersVisible = False
        Me.FolderMetadataView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FolderColumnName, Me.FolderDisplayValue, Me.DataGridViewTextBoxColumn1, Me.FolderProcessValue})
        Me.FolderMetadataView.Location = New System.Drawing.Point(3, 5)
        Me.FolderMetadataView.Name = "FolderMetadataView"
        Me.FolderMetadataView.ReadOnly = True
        Me.FolderMetadataView.RowHeadersVisible = False
        Me.FolderMetadataView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.FolderMetadataView.Size = New System.Drawing.Size(362, 210)
        Me.FolderMetadataView.TabIndex = 26
        '
        'FolderColumnName
        '
        Me.FolderColumnName.HeaderText = "Column Name"
        Me.FolderColumnName.Name = "FolderColumnName"
        Me.FolderColumnName.ReadOnly = True
        Me.FolderColumnName.Width = 160
        '
        'FolderDisplayValue
        '
        Me.FolderDisplayValue.HeaderText = "Display Value"
        Me.FolderDisplayValue.Name = "FolderDisplayValue"
        Me.FolderDisplayValue.ReadOnly = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Internal Name"
        Me.DataGridViewTextBoxColumn1.Name = "FolderInternalName"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 160
        '
        'FolderProcessValue
        '
        Me.FolderProcessValue.HeaderText = "Process Value"
        Me.FolderProcessValue.Name = "FolderProcessValue"
        Me.FolderProcessValue.ReadOnly = True
        Me.FolderProcessValue.Visible = False
        '
        'SelectMetadataValuesButton
        '
        Me.SelectMetadataValuesButton.Location = New System.Drawing.Point(350, 79)
        Me.SelectMetadataValuesButton.Name = "SelectMetadataValuesButton"
        Me.SelectMetadataValuesButton.Size = New System.Drawing.Size(29, 23)
        Me.SelectMetadataValuesButton.TabIndex = 2
        Me.SelectMetadataValuesButton.Text = "..."
        Me.SelectMetadataValuesButton.UseVisualStyleBackColor = True
        '
        'FieldValueDateTimePicker
        '
        Me.FieldValueDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.FieldValueDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.FieldValueDateTimePicker.Name = "FieldValueDateTimePicker"
        Me.FieldValueDateTimePicker.Size = New System.Drawing.Size(238, 21)
        Me.FieldValueDateTimePicker.TabIndex = 1
        Me.FieldValueDateTimePicker.Value = New Date(2012, 2, 25, 0, 0, 0, 0)
        Me.FieldValueDateTimePicker.Visible = False
        '
        'FieldValueComboBox
        '
        Me.FieldValueComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldValueComboBox.FormattingEnabled = True
        Me.FieldValueComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FieldValueComboBox.Name = "FieldValueComboBox"
        Me.FieldValueComboBox.Size = New System.Drawing.Size(238, 21)
        Me.FieldValueComboBox.TabIndex = 73
        Me.FieldValueComboBox.Visible = False
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.ValueTextBox.Name = "ValueTextBox"
        Me.ValueTextBox.Size = New System.Drawing.Size(238, 21)
        Me.ValueTextBox.TabIndex = 0
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label2.Location = New System.Drawing.Point(13, 83)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(37, 13)
        Me.label2.TabIndex = 71
        Me.label2.Text = "Value"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(13, 53)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(83, 13)
        Me.label1.TabIndex = 70
        Me.label1.Text = "Property Name"
        '
        'FieldNameComboBox
        '
        Me.FieldNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldNameComboBox.FormattingEnabled = True
        Me.FieldNameComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FieldNameComboBox.Name = "FieldNameComboBox"
        Me.FieldNameComboBox.Size = New System.Drawing.Size(238, 21)
        Me.FieldNameComboBox.Sorted = True
        Me.FieldNameComboBox.TabIndex = 0
        '
        'SpecifyValueTextBox
        '
        Me.SpecifyValueTextBox.Location = New System.Drawing.Point(92, 3)
        Me.SpecifyValueTextBox.Name = "SpecifyValueTextBox"
        Me.SpecifyValueTextBox.Size = New System.Drawing.Size(240, 21)
        Me.SpecifyValueTextBox.TabIndex = 66
        '
        'SpecifyLabel
        '
        Me.SpecifyLabel.AutoSize = True
        Me.SpecifyLabel.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SpecifyLabel.Location = New System.Drawing.Point(1, 6)
        Me.SpecifyLabel.Name = "SpecifyLabel"
        Me.SpecifyLabel.Size = New System.Drawing.Size(46, 13)
        Me.SpecifyLabel.TabIndex = 65
        Me.SpecifyLabel.Text = "Specify"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.WebServiceStatusBox)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(427, 44)
        Me.BannerPanel.TabIndex = 74
        '
        'WebServiceStatusBox
        '
        Me.WebServiceStatusBox.Image = My.Resources.Resources.WS_Blue
        Me.WebServiceStatusBox.Location = New System.Drawing.Point(386, 2)
        Me.WebServiceStatusBox.Name = "WebServiceStatusBox"
        Me.WebServiceStatusBox.Size = New System.Drawing.Size(40, 40)
        Me.WebServiceStatusBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WebServiceStatusBox.TabIndex = 1
        Me.WebServiceStatusBox.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(365, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify field to be removed from the items/folders based on field name and the va" & _
            "lue or options."
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(427, 4)
        Me.Sep1.TabIndex = 0
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "Separator"
        '
        'MetadataOptionsComboBox
        '
        Me.MetadataOptionsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MetadataOptionsComboBox.FormattingEnabled = True
        Me.MetadataOptionsComboBox.Location = New System.Drawing.Point(0, 0)
        Me.MetadataOptionsComboBox.Name = "MetadataOptionsComboBox"
        Me.MetadataOptionsComboBox.Size = New System.Drawing.Size(238, 21)
        Me.MetadataOptionsComboBox.TabIndex = 75
        '
        'SpecifyPanel
        '
        Me.SpecifyPanel.Controls.Add(Me.SpecifyDateTimePicker)
        Me.SpecifyPanel.Controls.Add(Me.SpecifyLabel)
        Me.SpecifyPanel.Controls.Add(Me.SpecifyValueTextBox)
        Me.SpecifyPanel.Enabled = False
        Me.SpecifyPanel.Location = New System.Drawing.Point(12, 106)
        Me.SpecifyPanel.Name = "SpecifyPanel"
        Me.SpecifyPanel.Size = New System.Drawing.Size(335, 27)
        Me.SpecifyPanel.TabIndex = 2
        '
        'SpecifyDateTimePicker
        '
        Me.SpecifyDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.SpecifyDateTimePicker.Location = New System.Drawing.Point(92, 3)
        Me.SpecifyDateTimePicker.Name = "SpecifyDateTimePicker"
        Me.SpecifyDateTimePicker.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpecifyDateTimePicker.Size = New System.Drawing.Size(240, 21)
        Me.SpecifyDateTimePicker.TabIndex = 0
        Me.SpecifyDateTimePicker.Value = New Date(2012, 2, 28, 0, 0, 0, 0)
        Me.SpecifyDateTimePicker.Visible = False
        '
        'PropertyPanel
        '
        Me.PropertyPanel.Controls.Add(Me.FieldNameComboBox)
        Me.PropertyPanel.Location = New System.Drawing.Point(105, 50)
        Me.PropertyPanel.Name = "PropertyPanel"
        Me.PropertyPanel.Size = New System.Drawing.Size(238, 21)
        Me.PropertyPanel.TabIndex = 0
        '
        'ValuePanel
        '
        Me.ValuePanel.Controls.Add(Me.MetadataOptionsComboBox)
        Me.ValuePanel.Controls.Add(Me.FieldValueComboBox)
        Me.ValuePanel.Controls.Add(Me.ValueTextBox)
        Me.ValuePanel.Controls.Add(Me.FieldValueDateTimePicker)
        Me.ValuePanel.Location = New System.Drawing.Point(105, 79)
        Me.ValuePanel.Name = "ValuePanel"
        Me.ValuePanel.Size = New System.Drawing.Size(238, 21)
        Me.ValuePanel.TabIndex = 1
        '
        'WebServiceStatusBaloonTip
        '
        Me.WebServiceStatusBaloonTip.IsBalloon = True
        '
        'RefreshButton
        '
        Me.RefreshButton.Image = CType(resources.GetObject("RefreshButton.Image"), System.Drawing.Image)
        Me.RefreshButton.Location = New System.Drawing.Point(350, 49)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(29, 23)
        Me.RefreshButton.TabIndex = 75
        Me.RefreshButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Display Value"
        Me.DataGridViewTextBoxColumn2.Name = "FileFieldName"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Internal Name"
        Me.DataGridViewTextBoxColumn3.Name = "InternalName"
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Process Value"
        Me.DataGridViewTextBoxColumn4.Name = "FileProcessValueColumn"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Column Name"
        Me.DataGridViewTextBoxColumn5.Name = "ColumnName"
        Me.DataGridViewTextBoxColumn5.Width = 160
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Display Value"
        Me.DataGridViewTextBoxColumn6.Name = "FolderFieldName"
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Internal Name"
        Me.DataGridViewTextBoxColumn7.Name = "FolderInternalNameColumn"
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 160
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Process Value"
        Me.DataGridViewTextBoxColumn8.Name = "FolderProcessValueColumn"
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'MetadataUpdateForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelMetadataOptionButton
        Me.ClientSize = New System.Drawing.Size(427, 495)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.SelectMetadataValuesButton)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.MetadataTab)
        Me.Controls.Add(Me.CancelMetadataOptionButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.SpecifyPanel)
        Me.Controls.Add(Me.PropertyPanel)
        Me.Controls.Add(Me.ValuePanel)
        Me.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdvancedOptionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select other option(s)"
        Me.MetadataTab.ResumeLayout(False)
        Me.ItemMetadataTab.ResumeLayout(False)
        Me.ItemMetadataTab.PerformLayout()
        CType(Me.FileMetadataView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.FolderMetadataTab.ResumeLayout(False)
        Me.FolderMetadataTab.PerformLayout()
        CType(Me.FolderMetadataView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BannerPanel.ResumeLayout(False)
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SpecifyPanel.ResumeLayout(False)
        Me.SpecifyPanel.PerformLayout()
        Me.PropertyPanel.ResumeLayout(False)
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelMetadataOptionButton As System.Windows.Forms.Button
    Friend WithEvents MetadataTab As System.Windows.Forms.TabControl
    Friend WithEvents ItemMetadataTab As System.Windows.Forms.TabPage
    Friend WithEvents FolderMetadataTab As System.Windows.Forms.TabPage
    Private WithEvents RemoveFileMetadataButton As System.Windows.Forms.Button
    Private WithEvents AssignValueToFileButton As System.Windows.Forms.Button
    Private WithEvents FileMetadataView As System.Windows.Forms.DataGridView
    Private WithEvents RemoveFolderMetadataButton As System.Windows.Forms.Button
    Private WithEvents AssignValueToFolderButton As System.Windows.Forms.Button
    Private WithEvents FolderMetadataView As System.Windows.Forms.DataGridView
    Friend WithEvents SelectMetadataValuesButton As System.Windows.Forms.Button
    Friend WithEvents FieldValueDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents FieldValueComboBox As System.Windows.Forms.ComboBox
    Private WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents FieldNameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SpecifyValueTextBox As System.Windows.Forms.TextBox
    Private WithEvents SpecifyLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents MetadataOptionsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SpecifyPanel As System.Windows.Forms.Panel
    Friend WithEvents SpecifyDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents CreateNewVersionLabel As System.Windows.Forms.Label
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents PropertyPanel As System.Windows.Forms.Panel
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateAllFoldersOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateTopLevelFolderOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateTopLevelItemsOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateAllItemsOption As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents WebServiceStatusBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents WebServiceStatusBox As System.Windows.Forms.PictureBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents FileColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileDisplayValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InternalName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileProcessValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderDisplayValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderProcessValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
