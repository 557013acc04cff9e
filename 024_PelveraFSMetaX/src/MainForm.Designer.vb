Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.FoldersDataGridView = New System.Windows.Forms.DataGridView()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.BrowseCmdButton = New System.Windows.Forms.Button()
        Me.GenerateButton = New System.Windows.Forms.Button()
        Me.MetadataFileFormatLabel = New System.Windows.Forms.Label()
        Me.MetadataFileFormatCombobox = New System.Windows.Forms.ComboBox()
        Me.SheetNameLabel = New System.Windows.Forms.Label()
        Me.SheetNameTextBox = New System.Windows.Forms.TextBox()
        Me.MetadataFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.MetadataFileNameLabel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.MetadataFolderPathLabel = New System.Windows.Forms.Label()
        Me.MetadataFolderPathTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CustomPropertyNameTextBox = New System.Windows.Forms.TextBox()
        Me.MoveRightButton = New System.Windows.Forms.Button()
        Me.MoveLeftButton = New System.Windows.Forms.Button()
        Me.ExportListView = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.FileTypeLabel = New System.Windows.Forms.Label()
        Me.DetailsListView = New System.Windows.Forms.ListView()
        Me.FolderNameTextBox = New System.Windows.Forms.TextBox()
        Me.FolderNameLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.AddCustomPropertyButton = New System.Windows.Forms.Button()
        Me.RemoveAllButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.StandardMenuBar = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveCustomPropertyButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.FoldersDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StandardMenuBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'FoldersDataGridView
        '
        Me.FoldersDataGridView.AllowDrop = True
        Me.FoldersDataGridView.AllowUserToAddRows = False
        Me.FoldersDataGridView.AllowUserToDeleteRows = False
        Me.FoldersDataGridView.AllowUserToResizeRows = False
        Me.FoldersDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FoldersDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.FoldersDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        Me.FoldersDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FoldersDataGridView.Location = New System.Drawing.Point(15, 83)
        Me.FoldersDataGridView.MultiSelect = False
        Me.FoldersDataGridView.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FoldersDataGridView
        Me.FoldersDataGridView.RowHeadersVisible = False
        Me.FoldersDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders
        Me.FoldersDataGridView.Size = New System.Drawing.Size(477, 97)
        Me.FoldersDataGridView.TabIndex = 5
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = Global.Pelvera.FSMetaX.My.Resources.MainForm.FolderBrowserDialog
        '
        'BrowseCmdButton
        '
        Me.BrowseCmdButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseCmdButton.Location = New System.Drawing.Point(464, 52)
        Me.BrowseCmdButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.BrowseCmdButton
        Me.BrowseCmdButton.Size = New System.Drawing.Size(28, 25)
        Me.BrowseCmdButton.TabIndex = 3
        Me.BrowseCmdButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.BrowseCmdButton
        Me.BrowseCmdButton.UseVisualStyleBackColor = True
        '
        'GenerateButton
        '
        Me.GenerateButton.Location = New System.Drawing.Point(346, 528)
        Me.GenerateButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.GenerateButton
        Me.GenerateButton.Size = New System.Drawing.Size(69, 25)
        Me.GenerateButton.TabIndex = 30
        Me.GenerateButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.GenerateButton
        Me.GenerateButton.UseVisualStyleBackColor = True
        '
        'MetadataFileFormatLabel
        '
        Me.MetadataFileFormatLabel.AutoSize = True
        Me.MetadataFileFormatLabel.Location = New System.Drawing.Point(9, 488)
        Me.MetadataFileFormatLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileFormatLabel
        Me.MetadataFileFormatLabel.Size = New System.Drawing.Size(116, 13)
        Me.MetadataFileFormatLabel.TabIndex = 26
        Me.MetadataFileFormatLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileFormatLabel
        '
        'MetadataFileFormatCombobox
        '
        Me.MetadataFileFormatCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MetadataFileFormatCombobox.FormattingEnabled = True
        Me.MetadataFileFormatCombobox.Location = New System.Drawing.Point(126, 485)
        Me.MetadataFileFormatCombobox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileFormatCombobox
        Me.MetadataFileFormatCombobox.Size = New System.Drawing.Size(115, 21)
        Me.MetadataFileFormatCombobox.TabIndex = 27
        '
        'SheetNameLabel
        '
        Me.SheetNameLabel.AutoSize = True
        Me.SheetNameLabel.Location = New System.Drawing.Point(247, 488)
        Me.SheetNameLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.SheetNameLabel
        Me.SheetNameLabel.Size = New System.Drawing.Size(72, 13)
        Me.SheetNameLabel.TabIndex = 28
        Me.SheetNameLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.SheetNameLabel
        '
        'SheetNameTextBox
        '
        Me.SheetNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetNameTextBox.Location = New System.Drawing.Point(319, 485)
        Me.SheetNameTextBox.MaxLength = 40
        Me.SheetNameTextBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.SheetNameTextBox
        Me.SheetNameTextBox.Size = New System.Drawing.Size(96, 21)
        Me.SheetNameTextBox.TabIndex = 29
        '
        'MetadataFileNameTextBox
        '
        Me.MetadataFileNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataFileNameTextBox.Location = New System.Drawing.Point(126, 459)
        Me.MetadataFileNameTextBox.MaxLength = 150
        Me.MetadataFileNameTextBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileNameTextBox
        Me.MetadataFileNameTextBox.Size = New System.Drawing.Size(364, 21)
        Me.MetadataFileNameTextBox.TabIndex = 25
        '
        'MetadataFileNameLabel
        '
        Me.MetadataFileNameLabel.AutoSize = True
        Me.MetadataFileNameLabel.Location = New System.Drawing.Point(9, 463)
        Me.MetadataFileNameLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileNameLabel
        Me.MetadataFileNameLabel.Size = New System.Drawing.Size(109, 13)
        Me.MetadataFileNameLabel.TabIndex = 24
        Me.MetadataFileNameLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFileNameLabel
        '
        'MetadataFolderPathLabel
        '
        Me.MetadataFolderPathLabel.AutoSize = True
        Me.MetadataFolderPathLabel.Location = New System.Drawing.Point(9, 436)
        Me.MetadataFolderPathLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFolderPathLabel
        Me.MetadataFolderPathLabel.Size = New System.Drawing.Size(100, 13)
        Me.MetadataFolderPathLabel.TabIndex = 21
        Me.MetadataFolderPathLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFolderPathLabel
        '
        'MetadataFolderPathTextBox
        '
        Me.MetadataFolderPathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataFolderPathTextBox.Location = New System.Drawing.Point(126, 433)
        Me.MetadataFolderPathTextBox.MaxLength = 255
        Me.MetadataFolderPathTextBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MetadataFolderPathTextBox
        Me.MetadataFolderPathTextBox.Size = New System.Drawing.Size(364, 21)
        Me.MetadataFolderPathTextBox.TabIndex = 22
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(498, 430)
        Me.BrowseButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.BrowseButton
        Me.BrowseButton.Size = New System.Drawing.Size(28, 25)
        Me.BrowseButton.TabIndex = 23
        Me.BrowseButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.BrowseCmdButton
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(272, 187)
        Me.Label1.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label1
        Me.Label1.Size = New System.Drawing.Size(227, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label1
        '
        'CustomPropertyNameTextBox
        '
        Me.CustomPropertyNameTextBox.Location = New System.Drawing.Point(275, 205)
        Me.CustomPropertyNameTextBox.MaxLength = 255
        Me.CustomPropertyNameTextBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.CustomPropertyNameTextBox
        Me.CustomPropertyNameTextBox.Size = New System.Drawing.Size(217, 21)
        Me.CustomPropertyNameTextBox.TabIndex = 14
        '
        'MoveRightButton
        '
        Me.MoveRightButton.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.MoveRightButton.Location = New System.Drawing.Point(241, 297)
        Me.MoveRightButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MoveRightButton
        Me.MoveRightButton.Size = New System.Drawing.Size(28, 25)
        Me.MoveRightButton.TabIndex = 12
        Me.MoveRightButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MoveRightButton
        Me.MoveRightButton.UseVisualStyleBackColor = True
        '
        'MoveLeftButton
        '
        Me.MoveLeftButton.Location = New System.Drawing.Point(241, 328)
        Me.MoveLeftButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MoveLeftButton
        Me.MoveLeftButton.Size = New System.Drawing.Size(28, 25)
        Me.MoveLeftButton.TabIndex = 17
        Me.MoveLeftButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MoveLeftButton
        Me.MoveLeftButton.UseVisualStyleBackColor = True
        '
        'ExportListView
        '
        Me.ExportListView.Location = New System.Drawing.Point(12, 243)
        Me.ExportListView.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.ExportListView
        Me.ExportListView.Size = New System.Drawing.Size(223, 181)
        Me.ExportListView.TabIndex = 11
        Me.ExportListView.UseCompatibleStateImageBehavior = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 227)
        Me.Label2.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label2
        Me.Label2.Size = New System.Drawing.Size(125, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label2
        '
        'FileTypeComboBox
        '
        Me.FileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileTypeComboBox.FormattingEnabled = True
        Me.FileTypeComboBox.Location = New System.Drawing.Point(12, 204)
        Me.FileTypeComboBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FileTypeComboBox
        Me.FileTypeComboBox.Size = New System.Drawing.Size(223, 21)
        Me.FileTypeComboBox.TabIndex = 9
        '
        'FileTypeLabel
        '
        Me.FileTypeLabel.AutoSize = True
        Me.FileTypeLabel.Location = New System.Drawing.Point(9, 187)
        Me.FileTypeLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FileTypeLabel
        Me.FileTypeLabel.Size = New System.Drawing.Size(54, 13)
        Me.FileTypeLabel.TabIndex = 8
        Me.FileTypeLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.FileTypeLabel
        '
        'DetailsListView
        '
        Me.DetailsListView.Location = New System.Drawing.Point(275, 243)
        Me.DetailsListView.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.DetailsListView
        Me.DetailsListView.Size = New System.Drawing.Size(215, 184)
        Me.DetailsListView.TabIndex = 16
        Me.DetailsListView.UseCompatibleStateImageBehavior = False
        '
        'FolderNameTextBox
        '
        Me.FolderNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderNameTextBox.Location = New System.Drawing.Point(138, 54)
        Me.FolderNameTextBox.MaxLength = 400
        Me.FolderNameTextBox.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FolderNameTextBox
        Me.FolderNameTextBox.Size = New System.Drawing.Size(320, 21)
        Me.FolderNameTextBox.TabIndex = 2
        '
        'FolderNameLabel
        '
        Me.FolderNameLabel.AutoSize = True
        Me.FolderNameLabel.Location = New System.Drawing.Point(12, 58)
        Me.FolderNameLabel.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FolderNameLabel
        Me.FolderNameLabel.Size = New System.Drawing.Size(120, 13)
        Me.FolderNameLabel.TabIndex = 1
        Me.FolderNameLabel.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.FolderNameLabel
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(272, 227)
        Me.Label3.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label3
        Me.Label3.Size = New System.Drawing.Size(125, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label3
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AddButton.Enabled = False
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.AddButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.AddMetadata
        Me.AddButton.Location = New System.Drawing.Point(498, 52)
        Me.AddButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.ADDButton
        Me.AddButton.Size = New System.Drawing.Size(28, 26)
        Me.AddButton.TabIndex = 4
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.MovePrevious
        Me.MoveUpButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MoveUpButton.Location = New System.Drawing.Point(498, 297)
        Me.MoveUpButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MOVEUPButton
        Me.MoveUpButton.Size = New System.Drawing.Size(28, 25)
        Me.MoveUpButton.TabIndex = 19
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.MoveNext
        Me.MoveDownButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MoveDownButton.Location = New System.Drawing.Point(498, 328)
        Me.MoveDownButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MOVEDOWNButton
        Me.MoveDownButton.Size = New System.Drawing.Size(28, 25)
        Me.MoveDownButton.TabIndex = 20
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'AddCustomPropertyButton
        '
        Me.AddCustomPropertyButton.Enabled = False
        Me.AddCustomPropertyButton.Image = CType(resources.GetObject(Global.Pelvera.FSMetaX.My.Resources.MainForm.AddCustomPropertyButton), System.Drawing.Image)
        Me.AddCustomPropertyButton.Location = New System.Drawing.Point(498, 205)
        Me.AddCustomPropertyButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.AddCustomPropertyButton
        Me.AddCustomPropertyButton.Size = New System.Drawing.Size(28, 25)
        Me.AddCustomPropertyButton.TabIndex = 14
        Me.AddCustomPropertyButton.UseVisualStyleBackColor = True
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveAllButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.RemoveAll
        Me.RemoveAllButton.Location = New System.Drawing.Point(498, 114)
        Me.RemoveAllButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.removeAllButton
        Me.RemoveAllButton.Size = New System.Drawing.Size(28, 25)
        Me.RemoveAllButton.TabIndex = 7
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.delete
        Me.RemoveButton.Location = New System.Drawing.Point(498, 83)
        Me.RemoveButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.REMOVEButton
        Me.RemoveButton.Size = New System.Drawing.Size(28, 25)
        Me.RemoveButton.TabIndex = 6
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'StandardMenuBar
        '
        Me.StandardMenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.StandardMenuBar.Location = New System.Drawing.Point(0, 0)
        Me.StandardMenuBar.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.StandardMenuBar
        Me.StandardMenuBar.Size = New System.Drawing.Size(534, 24)
        Me.StandardMenuBar.TabIndex = 32
        Me.StandardMenuBar.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.StandardMenuBar
        Me.StandardMenuBar.Visible = False
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.FileToolStripMenuItem
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.FileToolStripMenuItem
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.ExitToolStripMenuItem
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ExitToolStripMenuItem.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.ExitToolStripMenuItem
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.HelpToolStripMenuItem
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.HelpToolStripMenuItem
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.AboutToolStripMenuItem
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AboutToolStripMenuItem.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.AboutToolStripMenuItem
        '
        'RemoveCustomPropertyButton
        '
        Me.RemoveCustomPropertyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveCustomPropertyButton.Image = Global.Pelvera.FSMetaX.My.Resources.Resources.delete
        Me.RemoveCustomPropertyButton.Location = New System.Drawing.Point(498, 243)
        Me.RemoveCustomPropertyButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.RemoveCustomPropertyButton
        Me.RemoveCustomPropertyButton.Size = New System.Drawing.Size(28, 25)
        Me.RemoveCustomPropertyButton.TabIndex = 18
        Me.RemoveCustomPropertyButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(423, 528)
        Me.CloseButton.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.CloseButton
        Me.CloseButton.Size = New System.Drawing.Size(69, 25)
        Me.CloseButton.TabIndex = 31
        Me.CloseButton.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.CloseButton
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(13, 8)
        Me.Label4.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.Label4
        Me.Label4.Size = New System.Drawing.Size(512, 39)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = resources.GetString(Global.Pelvera.FSMetaX.My.Resources.MainForm.Label4)
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(534, 565)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.RemoveCustomPropertyButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.MoveUpButton)
        Me.Controls.Add(Me.MetadataFolderPathTextBox)
        Me.Controls.Add(Me.MetadataFolderPathLabel)
        Me.Controls.Add(Me.SheetNameTextBox)
        Me.Controls.Add(Me.MoveDownButton)
        Me.Controls.Add(Me.MetadataFileNameTextBox)
        Me.Controls.Add(Me.MetadataFileNameLabel)
        Me.Controls.Add(Me.SheetNameLabel)
        Me.Controls.Add(Me.AddCustomPropertyButton)
        Me.Controls.Add(Me.MetadataFileFormatCombobox)
        Me.Controls.Add(Me.RemoveAllButton)
        Me.Controls.Add(Me.MetadataFileFormatLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.CustomPropertyNameTextBox)
        Me.Controls.Add(Me.MoveRightButton)
        Me.Controls.Add(Me.BrowseCmdButton)
        Me.Controls.Add(Me.MoveLeftButton)
        Me.Controls.Add(Me.FolderNameTextBox)
        Me.Controls.Add(Me.ExportListView)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.FoldersDataGridView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FolderNameLabel)
        Me.Controls.Add(Me.FileTypeComboBox)
        Me.Controls.Add(Me.GenerateButton)
        Me.Controls.Add(Me.FileTypeLabel)
        Me.Controls.Add(Me.DetailsListView)
        Me.Controls.Add(Me.StandardMenuBar)
        Me.Font = New System.Drawing.Font(Global.Pelvera.FSMetaX.My.Resources.MainForm.DefaultFont, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(Global.Pelvera.FSMetaX.My.Resources.MainForm.MainFormIcon), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.Pelvera.FSMetaX.My.Resources.MainForm.MainForm
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.Pelvera.FSMetaX.My.Resources.MainForm.MainForm
        CType(Me.FoldersDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StandardMenuBar.ResumeLayout(False)
        Me.StandardMenuBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents FoldersDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents BrowseCmdButton As System.Windows.Forms.Button
    Friend WithEvents GenerateButton As System.Windows.Forms.Button
End Class
