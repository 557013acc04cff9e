Namespace ItemImport
Partial Class ItemImportForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemImportForm))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SourceTitleLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SourcePathTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.LoggedOnUserDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UserContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoButton = New System.Windows.Forms.ToolStripButton()
        Me.ItemsAddedForImportLabel = New System.Windows.Forms.Label()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.imgButtons = New System.Windows.Forms.ImageList(Me._components)
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TaskHistoryTitlePanel = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.RemoveAllButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.ChangeExportLocationButton = New System.Windows.Forms.ToolStripButton()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.imgSource = New System.Windows.Forms.ImageList(Me._components)
        Me.Add_Button = New System.Windows.Forms.Button()
        Me.DestinationTitlePanel = New System.Windows.Forms.Panel()
        Me.AddToFavoritesCheckBox = New System.Windows.Forms.CheckBox()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.DestinationURLTextBox = New System.Windows.Forms.TextBox()
        Me.DestinationURLComboBox = New System.Windows.Forms.ComboBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.DestinationTitleLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.MoveLastButton = New System.Windows.Forms.Button()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceTabControl = New System.Windows.Forms.TabControl()
        Me.ItemsTabPage = New System.Windows.Forms.TabPage()
        Me.InternalSourcePanel = New System.Windows.Forms.Panel()
        Me.SourceListView = New ExportItems.ItemListView()
        Me.GoToToolStrip = New System.Windows.Forms.ToolStrip()
        Me.BrowseLevelOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ShowFoldersOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowFilesOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceViewOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SourceViewList = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.RefreshToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AddtoFavoritesButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SourceItemsCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.UpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HomeToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ConnectedSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RootSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceSplitter = New System.Windows.Forms.Splitter()
        Me.SourceTreeView = New ExportItems.SharePointTreeView()
        Me.SearchResultsTabPage = New System.Windows.Forms.TabPage()
        Me.SearchResultPanel = New System.Windows.Forms.Panel()
        Me.SearchListView = New ExportItems.ItemListView()
        Me.SearchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NextButton = New System.Windows.Forms.ToolStripButton()
        Me.PageCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.PageCountTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.BackButton = New System.Windows.Forms.ToolStripButton()
        Me.SearchItemsCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SearchCountItemLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SearchTreeView = New ExportItems.SharePointTreeView()
        Me.SourceTitlePanel = New System.Windows.Forms.Panel()
        Me.FolderURLPanel = New System.Windows.Forms.Panel()
        Me.FolderUrlTextBox = New System.Windows.Forms.TextBox()
        Me.FolderURLComboBox = New System.Windows.Forms.ComboBox()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.AdvancedSearchLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.ExploreButton = New System.Windows.Forms.Button()
        Me.FolderLabel = New System.Windows.Forms.Label()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.SourceDestinationSplitter = New System.Windows.Forms.Splitter()
        Me.OrderingPanel = New System.Windows.Forms.Panel()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView()
        Me.BackGroundPanel = New System.Windows.Forms.Panel()
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.DestinationViewList = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MultiSelectCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ItemTypeDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Dim ToolStrip3 As System.Windows.Forms.ToolStrip = New System.Windows.Forms.ToolStrip()
        ToolStrip3.SuspendLayout()
        Me.UserContextMenu.SuspendLayout()
        Me.TaskHistoryTitlePanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.DestinationTitlePanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SourceTabControl.SuspendLayout()
        Me.ItemsTabPage.SuspendLayout()
        Me.InternalSourcePanel.SuspendLayout()
        Me.GoToToolStrip.SuspendLayout()
        Me.SearchResultsTabPage.SuspendLayout()
        Me.SearchResultPanel.SuspendLayout()
        Me.SearchToolStrip.SuspendLayout()
        Me.SourceTitlePanel.SuspendLayout()
        Me.FolderURLPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.OrderingPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackGroundPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip3
        '
        ToolStrip3.AutoSize = False
        ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceTitleLabel, Me.SourcePathTextBox, Me.LoggedOnUserDropDownButton, Me.GoButton})
        ToolStrip3.Location = New System.Drawing.Point(0, 0)
        ToolStrip3.Name = App.Strings.StringTable.DecodeAt28922Len20()
        ToolStrip3.Size = New System.Drawing.Size(878, 27)
        ToolStrip3.TabIndex = 0
        ToolStrip3.Text = App.Strings.StringTable.DecodeAt28922Len20()
        '
        'SourceTitleLabel
        '
        Me.SourceTitleLabel.Name = App.Strings.StringTable.DecodeAt28610Len32()
        Me.SourceTitleLabel.Size = New System.Drawing.Size(64, 24)
        Me.SourceTitleLabel.Text = App.Strings.StringTable.DecodeAt67554Len26()
        '
        'SourcePathTextBox
        '
        Me.SourcePathTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SourcePathTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.SourcePathTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourcePathTextBox.Name = App.Strings.StringTable.DecodeAt27886Len34()
        Me.SourcePathTextBox.Size = New System.Drawing.Size(450, 27)
        '
        'LoggedOnUserDropDownButton
        '
        Me.LoggedOnUserDropDownButton.DropDown = Me.UserContextMenu
        Me.LoggedOnUserDropDownButton.Image = My.Resources.Resources.User
        Me.LoggedOnUserDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoggedOnUserDropDownButton.Name = App.Strings.StringTable.DecodeAt26968Len52()
        Me.LoggedOnUserDropDownButton.Size = New System.Drawing.Size(29, 24)
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsDifferentUserToolStripMenuItem})
        Me.UserContextMenu.Name = App.Strings.StringTable.DecodeAt26154Len30()
        Me.UserContextMenu.OwnerItem = Me.LoggedOnUserDropDownButton
        Me.UserContextMenu.Size = New System.Drawing.Size(198, 26)
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = App.Strings.StringTable.DecodeAt25474Len76()
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = App.Strings.StringTable.DecodeAt24100Len50()
        '
        'GoButton
        '
        Me.GoButton.Image = My.Resources.Resources.Go1
        Me.GoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GoButton.Name = App.Strings.StringTable.DecodeAt23294Len16()
        Me.GoButton.Size = New System.Drawing.Size(42, 24)
        Me.GoButton.Text = App.Strings.StringTable.DecodeAt23112Len6()
        '
        'ItemsAddedForImportLabel
        '
        Me.ItemsAddedForImportLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsAddedForImportLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsAddedForImportLabel.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsAddedForImportLabel.Location = New System.Drawing.Point(0, 0)
        Me.ItemsAddedForImportLabel.Name = App.Strings.StringTable.DecodeAt22974Len48()
        Me.ItemsAddedForImportLabel.Size = New System.Drawing.Size(882, 23)
        Me.ItemsAddedForImportLabel.TabIndex = 16
        Me.ItemsAddedForImportLabel.Text = App.Strings.StringTable.DecodeAt22242Len44()
        Me.ItemsAddedForImportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(792, 625)
        Me.Cancel_Button.Name = App.Strings.StringTable.GetTableText411()
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = App.Strings.StringTable.DecodeAt42184Len14()
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 5
        Me.MoveUpButton.ImageList = Me.imgButtons
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 51)
        Me.MoveUpButton.Name = App.Strings.StringTable.DecodeAt9418Len24()
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject(App.Strings.StringTable.DecodeAt61072Len44()), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, App.Strings.StringTable.DecodeAt122062Len26())
        Me.imgButtons.Images.SetKeyName(5, App.Strings.StringTable.DecodeAt122396Len22())
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(711, 625)
        Me.OK_Button.Name = App.Strings.StringTable.DecodeAt43058Len18()
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = App.Strings.StringTable.DecodeAt42772Len6()
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'TaskHistoryTitlePanel
        '
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ToolStrip1)
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ItemsAddedForImportLabel)
        Me.TaskHistoryTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskHistoryTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TaskHistoryTitlePanel.Name = App.Strings.StringTable.DecodeAt20548Len42()
        Me.TaskHistoryTitlePanel.Size = New System.Drawing.Size(882, 23)
        Me.TaskHistoryTitlePanel.TabIndex = 17
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.RemoveAllButton, Me.RemoveButton, Me.ChangeExportLocationButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = App.Strings.StringTable.DecodeAt89202Len20()
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(882, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = App.Strings.StringTable.DecodeAt89202Len20()
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = App.Strings.StringTable.DecodeAt38028Len30()
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripLabel1.Text = App.Strings.StringTable.DecodeAt20032Len44()
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveAllButton.Image = CType(resources.GetObject(App.Strings.StringTable.DecodeAt59036Len42()), System.Drawing.Image)
        Me.RemoveAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveAllButton.Name = App.Strings.StringTable.DecodeAt59036Len30()
        Me.RemoveAllButton.Size = New System.Drawing.Size(87, 22)
        Me.RemoveAllButton.Text = App.Strings.StringTable.DecodeAt18752Len20()
        '
        'RemoveButton
        '
        Me.RemoveButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveButton.Image = CType(resources.GetObject(App.Strings.StringTable.DecodeAt58170Len36()), System.Drawing.Image)
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = App.Strings.StringTable.DecodeAt31134Len24()
        Me.RemoveButton.Size = New System.Drawing.Size(70, 22)
        Me.RemoveButton.Text = App.Strings.StringTable.DecodeAt5810Len12()
        '
        'ChangeExportLocationButton
        '
        Me.ChangeExportLocationButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ChangeExportLocationButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ChangeExportLocationButton.Image = CType(resources.GetObject(App.Strings.StringTable.DecodeAt17770Len64()), System.Drawing.Image)
        Me.ChangeExportLocationButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ChangeExportLocationButton.Name = App.Strings.StringTable.DecodeAt16608Len52()
        Me.ChangeExportLocationButton.Size = New System.Drawing.Size(137, 22)
        Me.ChangeExportLocationButton.Text = App.Strings.StringTable.DecodeAt15586Len44()
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = False
        Me.MoveTopButton.ImageIndex = 6
        Me.MoveTopButton.ImageList = Me.imgButtons
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 21)
        Me.MoveTopButton.Name = App.Strings.StringTable.DecodeAt14760Len26()
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = True
        '
        'imgSource
        '
        Me.imgSource.ImageStream = CType(resources.GetObject(App.Strings.StringTable.DecodeAt14434Len42()), System.Windows.Forms.ImageListStreamer)
        Me.imgSource.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSource.Images.SetKeyName(0, App.Strings.StringTable.DecodeAt11614Len12())
        Me.imgSource.Images.SetKeyName(1, App.Strings.StringTable.DecodeAt52874Len26())
        Me.imgSource.Images.SetKeyName(2, App.Strings.StringTable.DecodeAt21102Len12())
        Me.imgSource.Images.SetKeyName(3, App.Strings.StringTable.DecodeAt988Len12())
        Me.imgSource.Images.SetKeyName(4, App.Strings.StringTable.DecodeAt5506Len8())
        Me.imgSource.Images.SetKeyName(5, App.Strings.StringTable.DecodeAt6942Len14())
        '
        'Add_Button
        '
        Me.Add_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Add_Button.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Add_Button.Image = My.Resources.Resources.AddIcon
        Me.Add_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Add_Button.Location = New System.Drawing.Point(770, 5)
        Me.Add_Button.Name = App.Strings.StringTable.DecodeAt12434Len20()
        Me.Add_Button.Size = New System.Drawing.Size(108, 44)
        Me.Add_Button.TabIndex = 3
        Me.Add_Button.Text = App.Strings.StringTable.DecodeAt51676Len24()
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'DestinationTitlePanel
        '
        Me.DestinationTitlePanel.Controls.Add(Me.AddToFavoritesCheckBox)
        Me.DestinationTitlePanel.Controls.Add(Me.ValuePanel)
        Me.DestinationTitlePanel.Controls.Add(Me.BrowseButton)
        Me.DestinationTitlePanel.Controls.Add(Me.Add_Button)
        Me.DestinationTitlePanel.Controls.Add(Me.DestinationTitleLabel)
        Me.DestinationTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTitlePanel.Name = App.Strings.StringTable.DecodeAt11932Len42()
        Me.DestinationTitlePanel.Size = New System.Drawing.Size(882, 64)
        Me.DestinationTitlePanel.TabIndex = 0
        '
        'AddToFavoritesCheckBox
        '
        Me.AddToFavoritesCheckBox.AutoSize = True
        Me.AddToFavoritesCheckBox.Location = New System.Drawing.Point(611, 34)
        Me.AddToFavoritesCheckBox.Name = App.Strings.StringTable.DecodeAt11394Len44()
        Me.AddToFavoritesCheckBox.Size = New System.Drawing.Size(106, 17)
        Me.AddToFavoritesCheckBox.TabIndex = 63
        Me.AddToFavoritesCheckBox.Text = App.Strings.StringTable.DecodeAt10346Len32()
        Me.AddToFavoritesCheckBox.UseVisualStyleBackColor = True
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.DestinationURLTextBox)
        Me.ValuePanel.Controls.Add(Me.DestinationURLComboBox)
        Me.ValuePanel.Location = New System.Drawing.Point(110, 8)
        Me.ValuePanel.Name = App.Strings.StringTable.DecodeAt37308Len20()
        Me.ValuePanel.Size = New System.Drawing.Size(602, 21)
        Me.ValuePanel.TabIndex = 50
        '
        'DestinationURLTextBox
        '
        Me.DestinationURLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.DestinationURLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.DestinationURLTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationURLTextBox.Location = New System.Drawing.Point(0, 0)
        Me.DestinationURLTextBox.Name = App.Strings.StringTable.DecodeAt9814Len42()
        Me.DestinationURLTextBox.Size = New System.Drawing.Size(602, 21)
        Me.DestinationURLTextBox.TabIndex = 19
        '
        'DestinationURLComboBox
        '
        Me.DestinationURLComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationURLComboBox.FormattingEnabled = True
        Me.DestinationURLComboBox.Location = New System.Drawing.Point(0, 0)
        Me.DestinationURLComboBox.Name = App.Strings.StringTable.DecodeAt9078Len44()
        Me.DestinationURLComboBox.Size = New System.Drawing.Size(602, 21)
        Me.DestinationURLComboBox.TabIndex = 1
        Me.DestinationURLComboBox.Visible = False
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(718, 6)
        Me.BrowseButton.Name = App.Strings.StringTable.DecodeAt74234Len24()
        Me.BrowseButton.Size = New System.Drawing.Size(33, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = App.Strings.StringTable.DecodeAt89788Len8()
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'DestinationTitleLabel
        '
        Me.DestinationTitleLabel.AutoSize = True
        Me.DestinationTitleLabel.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationTitleLabel.Location = New System.Drawing.Point(3, 11)
        Me.DestinationTitleLabel.Name = App.Strings.StringTable.DecodeAt8428Len42()
        Me.DestinationTitleLabel.Size = New System.Drawing.Size(98, 13)
        Me.DestinationTitleLabel.TabIndex = 0
        Me.DestinationTitleLabel.Text = App.Strings.StringTable.DecodeAt46562Len32()
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = App.Strings.StringTable.DecodeAt7160Len20()
        Me.TitleLabel.Size = New System.Drawing.Size(874, 30)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString(App.Strings.StringTable.DecodeAt45510Len30())
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = False
        Me.MoveLastButton.ImageIndex = 7
        Me.MoveLastButton.ImageList = Me.imgButtons
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 111)
        Me.MoveLastButton.Name = App.Strings.StringTable.DecodeAt5782Len28()
        Me.MoveLastButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveLastButton.TabIndex = 3
        Me.MoveLastButton.UseVisualStyleBackColor = True
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceTabControl)
        Me.SourcePanel.Controls.Add(Me.SourceTitlePanel)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Location = New System.Drawing.Point(0, 36)
        Me.SourcePanel.Name = App.Strings.StringTable.DecodeAt3798Len22()
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(882, 319)
        Me.SourcePanel.TabIndex = 6
        '
        'SourceTabControl
        '
        Me.SourceTabControl.Controls.Add(Me.ItemsTabPage)
        Me.SourceTabControl.Controls.Add(Me.SearchResultsTabPage)
        Me.SourceTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTabControl.Location = New System.Drawing.Point(0, 56)
        Me.SourceTabControl.Name = App.Strings.StringTable.DecodeAt4708Len32()
        Me.SourceTabControl.SelectedIndex = 0
        Me.SourceTabControl.Size = New System.Drawing.Size(878, 263)
        Me.SourceTabControl.TabIndex = 9
        '
        'ItemsTabPage
        '
        Me.ItemsTabPage.Controls.Add(Me.InternalSourcePanel)
        Me.ItemsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ItemsTabPage.Name = App.Strings.StringTable.DecodeAt4370Len24()
        Me.ItemsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemsTabPage.Size = New System.Drawing.Size(870, 237)
        Me.ItemsTabPage.TabIndex = 0
        Me.ItemsTabPage.Text = App.Strings.StringTable.DecodeAt2636Len12()
        Me.ItemsTabPage.UseVisualStyleBackColor = True
        '
        'InternalSourcePanel
        '
        Me.InternalSourcePanel.Controls.Add(Me.SourceListView)
        Me.InternalSourcePanel.Controls.Add(Me.GoToToolStrip)
        Me.InternalSourcePanel.Controls.Add(Me.SourceSplitter)
        Me.InternalSourcePanel.Controls.Add(Me.SourceTreeView)
        Me.InternalSourcePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InternalSourcePanel.Location = New System.Drawing.Point(3, 3)
        Me.InternalSourcePanel.Name = App.Strings.StringTable.DecodeAt3782Len38()
        Me.InternalSourcePanel.Size = New System.Drawing.Size(864, 231)
        Me.InternalSourcePanel.TabIndex = 9
        '
        'SourceListView
        '
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListView.HideSelection = False
        Me.SourceListView.Location = New System.Drawing.Point(257, 25)
        Me.SourceListView.Name = App.Strings.StringTable.DecodeAt2782Len28()
        Me.SourceListView.SetSortingEnabled(True)
        Me.SourceListView.Size = New System.Drawing.Size(607, 206)
        Me.SourceListView.TabIndex = 7
        Me.SourceListView.UseCompatibleStateImageBehavior = False
        Me.SourceListView.View = System.Windows.Forms.View.Details
        '
        'GoToToolStrip
        '
        Me.GoToToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.GoToToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BrowseLevelOptions, Me.SourceViewOptions, Me.RefreshToolStripButton, Me.AddtoFavoritesButton, Me.ToolStripSeparator2, Me.SourceItemsCountLabel, Me.UpToolStripButton, Me.HomeToolStripDropDownButton})
        Me.GoToToolStrip.Location = New System.Drawing.Point(257, 0)
        Me.GoToToolStrip.Name = App.Strings.StringTable.DecodeAt42468Len26()
        Me.GoToToolStrip.Size = New System.Drawing.Size(607, 25)
        Me.GoToToolStrip.TabIndex = 8
        Me.GoToToolStrip.Text = App.Strings.StringTable.DecodeAt28922Len20()
        '
        'BrowseLevelOptions
        '
        Me.BrowseLevelOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.BrowseLevelOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowFoldersOnly, Me.ShowFilesOnlyToolStripMenuItem, Me.ShowAllToolStripMenuItem})
        Me.BrowseLevelOptions.Image = My.Resources.Resources.Filter
        Me.BrowseLevelOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BrowseLevelOptions.Name = App.Strings.StringTable.DecodeAt2636Len36()
        Me.BrowseLevelOptions.Size = New System.Drawing.Size(62, 22)
        Me.BrowseLevelOptions.Text = App.Strings.StringTable.GetTableText331()
        '
        'ShowFoldersOnly
        '
        Me.ShowFoldersOnly.CheckOnClick = True
        Me.ShowFoldersOnly.Name = App.Strings.StringTable.DecodeAt2092Len30()
        Me.ShowFoldersOnly.Size = New System.Drawing.Size(168, 22)
        Me.ShowFoldersOnly.Text = App.Strings.StringTable.DecodeAt1694Len34()
        '
        'ShowFilesOnlyToolStripMenuItem
        '
        Me.ShowFilesOnlyToolStripMenuItem.Name = App.Strings.StringTable.DecodeAt1146Len60()
        Me.ShowFilesOnlyToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ShowFilesOnlyToolStripMenuItem.Text = App.Strings.StringTable.DecodeAt364Len30()
        '
        'ShowAllToolStripMenuItem
        '
        Me.ShowAllToolStripMenuItem.Checked = True
        Me.ShowAllToolStripMenuItem.CheckOnClick = True
        Me.ShowAllToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllToolStripMenuItem.Name = App.Strings.StringTable.DecodeAt38412Len48()
        Me.ShowAllToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ShowAllToolStripMenuItem.Text = App.Strings.StringTable.DecodeAt37668Len16()
        '
        'SourceViewOptions
        '
        Me.SourceViewOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceViewOptions.DropDown = Me.SourceViewList
        Me.SourceViewOptions.Image = My.Resources.Resources.View
        Me.SourceViewOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceViewOptions.Name = App.Strings.StringTable.DecodeAt126782Len34()
        Me.SourceViewOptions.Size = New System.Drawing.Size(87, 22)
        Me.SourceViewOptions.Text = App.Strings.StringTable.DecodeAt101320Len20()
        '
        'SourceViewList
        '
        Me.SourceViewList.Name = App.Strings.StringTable.DecodeAt36084Len28()
        Me.SourceViewList.OwnerItem = Me.SourceViewOptions
        Me.SourceViewList.Size = New System.Drawing.Size(61, 4)
        '
        'RefreshToolStripButton
        '
        Me.RefreshToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RefreshToolStripButton.Image = My.Resources.Resources.Refresh
        Me.RefreshToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshToolStripButton.Name = App.Strings.StringTable.DecodeAt35842Len44()
        Me.RefreshToolStripButton.Size = New System.Drawing.Size(66, 22)
        Me.RefreshToolStripButton.Text = App.Strings.StringTable.GetTableText325()
        '
        'AddtoFavoritesButton
        '
        Me.AddtoFavoritesButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AddtoFavoritesButton.Enabled = False
        Me.AddtoFavoritesButton.Image = My.Resources.Resources.Favorite
        Me.AddtoFavoritesButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddtoFavoritesButton.Name = App.Strings.StringTable.DecodeAt3730Len40()
        Me.AddtoFavoritesButton.Size = New System.Drawing.Size(113, 22)
        Me.AddtoFavoritesButton.Text = App.Strings.StringTable.DecodeAt10346Len32()
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = App.Strings.StringTable.DecodeAt11046Len38()
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'SourceItemsCountLabel
        '
        Me.SourceItemsCountLabel.Name = App.Strings.StringTable.DecodeAt34242Len42()
        Me.SourceItemsCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'UpToolStripButton
        '
        Me.UpToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.UpToolStripButton.Image = My.Resources.Resources.UpFolder
        Me.UpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UpToolStripButton.Name = App.Strings.StringTable.DecodeAt123862Len34()
        Me.UpToolStripButton.Size = New System.Drawing.Size(42, 22)
        Me.UpToolStripButton.Text = App.Strings.StringTable.DecodeAt123470Len6()
        '
        'HomeToolStripDropDownButton
        '
        Me.HomeToolStripDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HomeToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectedSiteToolStripMenuItem, Me.RootSiteToolStripMenuItem})
        Me.HomeToolStripDropDownButton.Image = My.Resources.Resources.Home
        Me.HomeToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HomeToolStripDropDownButton.Name = App.Strings.StringTable.DecodeAt123390Len54()
        Me.HomeToolStripDropDownButton.Size = New System.Drawing.Size(69, 22)
        Me.HomeToolStripDropDownButton.Text = App.Strings.StringTable.GetTableText328()
        '
        'ConnectedSiteToolStripMenuItem
        '
        Me.ConnectedSiteToolStripMenuItem.Enabled = False
        Me.ConnectedSiteToolStripMenuItem.Name = App.Strings.StringTable.DecodeAt16446Len60()
        Me.ConnectedSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ConnectedSiteToolStripMenuItem.Text = App.Strings.StringTable.DecodeAt30306Len28()
        '
        'RootSiteToolStripMenuItem
        '
        Me.RootSiteToolStripMenuItem.Enabled = False
        Me.RootSiteToolStripMenuItem.Name = App.Strings.StringTable.DecodeAt121230Len50()
        Me.RootSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.RootSiteToolStripMenuItem.Text = App.Strings.StringTable.DecodeAt120498Len18()
        '
        'SourceSplitter
        '
        Me.SourceSplitter.Location = New System.Drawing.Point(254, 0)
        Me.SourceSplitter.Name = App.Strings.StringTable.DecodeAt29208Len28()
        Me.SourceSplitter.Size = New System.Drawing.Size(3, 231)
        Me.SourceSplitter.TabIndex = 9
        Me.SourceSplitter.TabStop = False
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.SourceTreeView.SetCheckBoxesEnabled(False)
        Me.SourceTreeView.SetNodeTypes(Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.All)
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.HotTracking = True
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.SetExpandAll(False)
        Me.SourceTreeView.Location = New System.Drawing.Point(0, 0)
        Me.SourceTreeView.Name = App.Strings.StringTable.DecodeAt35998Len28()
        Me.SourceTreeView.SetEventHandler(Nothing)
        Me.SourceTreeView.SetRootUrl(Nothing)
        Me.SourceTreeView.SetSearchQuery(Nothing)
        Me.SourceTreeView.SetSearchServiceType(Pelvera.SharePoint.Remoting.Search.SearchServiceType.Default)
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.SetAutoExpand(True)
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.Size = New System.Drawing.Size(254, 231)
        Me.SourceTreeView.Sorted = True
        Me.SourceTreeView.SetListView(Me.SourceListView)
        Me.SourceTreeView.TabIndex = 6
        Me.SourceTreeView.SetShowLists(True)
        Me.SourceTreeView.SetContextId(New System.Guid(App.Strings.StringTable.DecodeAt35630Len72()))
        Me.SourceTreeView.SetNodeFilter(Nothing)
        '
        'SearchResultsTabPage
        '
        Me.SearchResultsTabPage.Controls.Add(Me.SearchResultPanel)
        Me.SearchResultsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SearchResultsTabPage.Name = App.Strings.StringTable.DecodeAt119910Len40()
        Me.SearchResultsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SearchResultsTabPage.Size = New System.Drawing.Size(870, 237)
        Me.SearchResultsTabPage.TabIndex = 1
        Me.SearchResultsTabPage.Text = App.Strings.StringTable.DecodeAt28092Len28()
        Me.SearchResultsTabPage.UseVisualStyleBackColor = True
        '
        'SearchResultPanel
        '
        Me.SearchResultPanel.Controls.Add(Me.SearchListView)
        Me.SearchResultPanel.Controls.Add(Me.SearchToolStrip)
        Me.SearchResultPanel.Controls.Add(Me.SearchTreeView)
        Me.SearchResultPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchResultPanel.Location = New System.Drawing.Point(3, 3)
        Me.SearchResultPanel.Name = App.Strings.StringTable.DecodeAt27368Len34()
        Me.SearchResultPanel.Size = New System.Drawing.Size(864, 231)
        Me.SearchResultPanel.TabIndex = 0
        '
        'SearchListView
        '
        Me.SearchListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchListView.HideSelection = False
        Me.SearchListView.Location = New System.Drawing.Point(0, 25)
        Me.SearchListView.Name = App.Strings.StringTable.DecodeAt118210Len28()
        Me.SearchListView.SetSortingEnabled(True)
        Me.SearchListView.Size = New System.Drawing.Size(864, 206)
        Me.SearchListView.TabIndex = 1
        Me.SearchListView.UseCompatibleStateImageBehavior = False
        Me.SearchListView.View = System.Windows.Forms.View.Details
        '
        'SearchToolStrip
        '
        Me.SearchToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SearchToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NextButton, Me.PageCountLabel, Me.PageCountTextBox, Me.BackButton, Me.SearchItemsCountLabel, Me.SearchCountItemLabel})
        Me.SearchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.SearchToolStrip.Name = App.Strings.StringTable.DecodeAt117896Len30()
        Me.SearchToolStrip.Size = New System.Drawing.Size(864, 25)
        Me.SearchToolStrip.TabIndex = 2
        Me.SearchToolStrip.Text = App.Strings.StringTable.DecodeAt28922Len20()
        '
        'NextButton
        '
        Me.NextButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.NextButton.Image = My.Resources.Resources._Next
        Me.NextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NextButton.Name = App.Strings.StringTable.DecodeAt25680Len20()
        Me.NextButton.Size = New System.Drawing.Size(51, 22)
        Me.NextButton.Text = App.Strings.StringTable.GetTableText347()
        '
        'PageCountLabel
        '
        Me.PageCountLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.PageCountLabel.Name = App.Strings.StringTable.DecodeAt117022Len28()
        Me.PageCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'PageCountTextBox
        '
        Me.PageCountTextBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.PageCountTextBox.AutoSize = False
        Me.PageCountTextBox.Name = App.Strings.StringTable.DecodeAt63474Len32()
        Me.PageCountTextBox.Size = New System.Drawing.Size(75, 25)
        '
        'BackButton
        '
        Me.BackButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.BackButton.Image = My.Resources.Resources.Previous
        Me.BackButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackButton.Name = App.Strings.StringTable.DecodeAt23998Len20()
        Me.BackButton.Size = New System.Drawing.Size(52, 22)
        Me.BackButton.Text = App.Strings.StringTable.DecodeAt23998Len8()
        '
        'SearchItemsCountLabel
        '
        Me.SearchItemsCountLabel.Name = App.Strings.StringTable.DecodeAt115450Len42()
        Me.SearchItemsCountLabel.Size = New System.Drawing.Size(98, 22)
        Me.SearchItemsCountLabel.Text = App.Strings.StringTable.DecodeAt114992Len36()
        '
        'SearchCountItemLabel
        '
        Me.SearchCountItemLabel.Name = App.Strings.StringTable.DecodeAt114210Len40()
        Me.SearchCountItemLabel.Size = New System.Drawing.Size(0, 22)
        '
        'SearchTreeView
        '
        Me.SearchTreeView.SetCheckBoxesEnabled(False)
        Me.SearchTreeView.SetNodeTypes(Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.All)
        Me.SearchTreeView.HideSelection = False
        Me.SearchTreeView.ImageIndex = 0
        Me.SearchTreeView.SetExpandAll(False)
        Me.SearchTreeView.Location = New System.Drawing.Point(0, 28)
        Me.SearchTreeView.Name = App.Strings.StringTable.DecodeAt113862Len28()
        Me.SearchTreeView.SetEventHandler(Nothing)
        Me.SearchTreeView.SetRootUrl(Nothing)
        Me.SearchTreeView.SetSearchQuery(Nothing)
        Me.SearchTreeView.SetSearchServiceType(Pelvera.SharePoint.Remoting.Search.SearchServiceType.Default)
        Me.SearchTreeView.SelectedImageIndex = 0
        Me.SearchTreeView.SetAutoExpand(True)
        Me.SearchTreeView.ShowLines = False
        Me.SearchTreeView.Size = New System.Drawing.Size(142, 203)
        Me.SearchTreeView.Sorted = True
        Me.SearchTreeView.SetListView(Me.SearchListView)
        Me.SearchTreeView.TabIndex = 3
        Me.SearchTreeView.SetShowLists(True)
        Me.SearchTreeView.SetContextId(New System.Guid(App.Strings.StringTable.DecodeAt35630Len72()))
        Me.SearchTreeView.SetNodeFilter(Nothing)
        Me.SearchTreeView.Visible = False
        '
        'SourceTitlePanel
        '
        Me.SourceTitlePanel.Controls.Add(Me.FolderURLPanel)
        Me.SourceTitlePanel.Controls.Add(Me.SearchTextBox)
        Me.SourceTitlePanel.Controls.Add(Me.AdvancedSearchLinkLabel)
        Me.SourceTitlePanel.Controls.Add(Me.SearchButton)
        Me.SourceTitlePanel.Controls.Add(ToolStrip3)
        Me.SourceTitlePanel.Controls.Add(Me.ExploreButton)
        Me.SourceTitlePanel.Controls.Add(Me.FolderLabel)
        Me.SourceTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.SourceTitlePanel.Name = App.Strings.StringTable.DecodeAt113258Len32()
        Me.SourceTitlePanel.Size = New System.Drawing.Size(878, 56)
        Me.SourceTitlePanel.TabIndex = 0
        '
        'FolderURLPanel
        '
        Me.FolderURLPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderURLPanel.Controls.Add(Me.FolderUrlTextBox)
        Me.FolderURLPanel.Controls.Add(Me.FolderURLComboBox)
        Me.FolderURLPanel.Location = New System.Drawing.Point(55, 29)
        Me.FolderURLPanel.Name = App.Strings.StringTable.DecodeAt112990Len28()
        Me.FolderURLPanel.Size = New System.Drawing.Size(451, 21)
        Me.FolderURLPanel.TabIndex = 51
        '
        'FolderUrlTextBox
        '
        Me.FolderUrlTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderUrlTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderUrlTextBox.Name = App.Strings.StringTable.DecodeAt20146Len32()
        Me.FolderUrlTextBox.Size = New System.Drawing.Size(451, 21)
        Me.FolderUrlTextBox.TabIndex = 5
        '
        'FolderURLComboBox
        '
        Me.FolderURLComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderURLComboBox.FormattingEnabled = True
        Me.FolderURLComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderURLComboBox.Name = App.Strings.StringTable.DecodeAt19924Len34()
        Me.FolderURLComboBox.Size = New System.Drawing.Size(451, 21)
        Me.FolderURLComboBox.TabIndex = 1
        Me.FolderURLComboBox.Visible = False
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchTextBox.Enabled = False
        Me.SearchTextBox.Location = New System.Drawing.Point(551, 30)
        Me.SearchTextBox.Name = App.Strings.StringTable.DecodeAt111274Len26()
        Me.SearchTextBox.Size = New System.Drawing.Size(178, 21)
        Me.SearchTextBox.TabIndex = 4
        '
        'AdvancedSearchLinkLabel
        '
        Me.AdvancedSearchLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AdvancedSearchLinkLabel.Enabled = False
        Me.AdvancedSearchLinkLabel.Location = New System.Drawing.Point(774, 33)
        Me.AdvancedSearchLinkLabel.Name = App.Strings.StringTable.DecodeAt30508Len46()
        Me.AdvancedSearchLinkLabel.Size = New System.Drawing.Size(94, 13)
        Me.AdvancedSearchLinkLabel.TabIndex = 6
        Me.AdvancedSearchLinkLabel.TabStop = True
        Me.AdvancedSearchLinkLabel.Text = App.Strings.StringTable.DecodeAt110084Len32()
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.SearchButton.Enabled = False
        Me.SearchButton.Image = My.Resources.Resources.Search2
        Me.SearchButton.Location = New System.Drawing.Point(735, 28)
        Me.SearchButton.Name = App.Strings.StringTable.DecodeAt85704Len24()
        Me.SearchButton.Size = New System.Drawing.Size(33, 23)
        Me.SearchButton.TabIndex = 5
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'ExploreButton
        '
        Me.ExploreButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExploreButton.Image = My.Resources.Resources.Arrow
        Me.ExploreButton.Location = New System.Drawing.Point(512, 28)
        Me.ExploreButton.Name = App.Strings.StringTable.DecodeAt108808Len26()
        Me.ExploreButton.Size = New System.Drawing.Size(33, 23)
        Me.ExploreButton.TabIndex = 3
        Me.ExploreButton.UseVisualStyleBackColor = True
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderLabel.Location = New System.Drawing.Point(4, 33)
        Me.FolderLabel.Name = App.Strings.StringTable.DecodeAt40240Len22()
        Me.FolderLabel.Size = New System.Drawing.Size(45, 13)
        Me.FolderLabel.TabIndex = 1
        Me.FolderLabel.Text = App.Strings.StringTable.DecodeAt16356Len14()
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = App.Strings.StringTable.GetTableText406()
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.TitlePanel.Size = New System.Drawing.Size(882, 36)
        Me.TitlePanel.TabIndex = 5
        '
        'SourceDestinationSplitter
        '
        Me.SourceDestinationSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceDestinationSplitter.Location = New System.Drawing.Point(0, 355)
        Me.SourceDestinationSplitter.MinExtra = 150
        Me.SourceDestinationSplitter.MinSize = 100
        Me.SourceDestinationSplitter.Name = App.Strings.StringTable.DecodeAt108034Len50()
        Me.SourceDestinationSplitter.Size = New System.Drawing.Size(882, 3)
        Me.SourceDestinationSplitter.TabIndex = 7
        Me.SourceDestinationSplitter.TabStop = False
        '
        'OrderingPanel
        '
        Me.OrderingPanel.Controls.Add(Me.MoveLastButton)
        Me.OrderingPanel.Controls.Add(Me.MoveDownButton)
        Me.OrderingPanel.Controls.Add(Me.MoveUpButton)
        Me.OrderingPanel.Controls.Add(Me.MoveTopButton)
        Me.OrderingPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.OrderingPanel.Location = New System.Drawing.Point(852, 23)
        Me.OrderingPanel.Name = App.Strings.StringTable.DecodeAt107174Len26()
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 179)
        Me.OrderingPanel.TabIndex = 19
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 4
        Me.MoveDownButton.ImageList = Me.imgButtons
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 81)
        Me.MoveDownButton.Name = App.Strings.StringTable.DecodeAt83728Len28()
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.ItemsToImportGrid)
        Me.DestinationPanel.Controls.Add(Me.OrderingPanel)
        Me.DestinationPanel.Controls.Add(Me.TaskHistoryTitlePanel)
        Me.DestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 64)
        Me.DestinationPanel.Name = App.Strings.StringTable.DecodeAt106418Len32()
        Me.DestinationPanel.Size = New System.Drawing.Size(882, 202)
        Me.DestinationPanel.TabIndex = 2
        '
        'ItemsToImportGrid
        '
        Me.ItemsToImportGrid.AllowUserToAddRows = False
        Me.ItemsToImportGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        Me.ItemsToImportGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.ItemsToImportGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemsToImportGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ItemsToImportGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.ItemsToImportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsToImportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MultiSelectCheckBoxColumn, Me.SNo, Me.SourceDataGridViewColumn, Me.TitleColumn, Me.DestinationDataGridViewColumn, Me.FolderTraversalDataGridViewColumn, Me.FolderTraversalButtonColumn, Me.ItemTypeDataGridViewColumn})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.DefaultCellStyle = DataGridViewCellStyle9
        Me.ItemsToImportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsToImportGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsToImportGrid.Location = New System.Drawing.Point(0, 23)
        Me.ItemsToImportGrid.Name = App.Strings.StringTable.DecodeAt15700Len34()
        Me.ItemsToImportGrid.RowHeadersVisible = False
        Me.ItemsToImportGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.ItemsToImportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsToImportGrid.Size = New System.Drawing.Size(852, 179)
        Me.ItemsToImportGrid.StandardTab = True
        Me.ItemsToImportGrid.TabIndex = 3
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.DestinationPanel)
        Me.BackGroundPanel.Controls.Add(Me.DestinationTitlePanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 355)
        Me.BackGroundPanel.Name = App.Strings.StringTable.DecodeAt105064Len30()
        Me.BackGroundPanel.Size = New System.Drawing.Size(882, 266)
        Me.BackGroundPanel.TabIndex = 8
        '
        'FileSystemFolderBrowserDialog
        '
        Me.FileSystemFolderBrowserDialog.Description = App.Strings.StringTable.DecodeAt104362Len58()
        '
        'DestinationViewList
        '
        Me.DestinationViewList.Name = App.Strings.StringTable.DecodeAt36084Len28()
        Me.DestinationViewList.Size = New System.Drawing.Size(61, 4)
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = App.Strings.StringTable.DecodeAt640Len6()
        Me.DataGridViewTextBoxColumn1.HeaderText = App.Strings.StringTable.DecodeAt640Len6()
        Me.DataGridViewTextBoxColumn1.Name = App.Strings.StringTable.DecodeAt104502Len52()
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 5
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = App.Strings.StringTable.DecodeAt25000Len8()
        Me.DataGridViewTextBoxColumn2.HeaderText = App.Strings.StringTable.DecodeAt2782Len12()
        Me.DataGridViewTextBoxColumn2.Name = App.Strings.StringTable.DecodeAt10548Len52()
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 375
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = App.Strings.StringTable.DecodeAt7160Len10()
        Me.DataGridViewTextBoxColumn3.HeaderText = App.Strings.StringTable.DecodeAt7160Len10()
        Me.DataGridViewTextBoxColumn3.Name = App.Strings.StringTable.DecodeAt101716Len52()
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = App.Strings.StringTable.DecodeAt25012Len32()
        Me.DataGridViewTextBoxColumn4.HeaderText = App.Strings.StringTable.GetDestinationHeaderText()
        Me.DataGridViewTextBoxColumn4.Name = App.Strings.StringTable.DecodeAt99996Len52()
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 383
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = App.Strings.StringTable.DecodeAt49404Len32()
        Me.DataGridViewTextBoxColumn5.HeaderText = App.Strings.StringTable.DecodeAt49404Len32()
        Me.DataGridViewTextBoxColumn5.Name = App.Strings.StringTable.DecodeAt98498Len52()
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = App.Strings.StringTable.DecodeAt97740Len18()
        Me.DataGridViewTextBoxColumn6.HeaderText = App.Strings.StringTable.DecodeAt97740Len18()
        Me.DataGridViewTextBoxColumn6.Name = App.Strings.StringTable.DecodeAt96972Len52()
        Me.DataGridViewTextBoxColumn6.Visible = False
        Me.DataGridViewTextBoxColumn6.Width = 5
        '
        'MultiSelectCheckBoxColumn
        '
        Me.MultiSelectCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.MultiSelectCheckBoxColumn.HeaderText = ""
        Me.MultiSelectCheckBoxColumn.Name = App.Strings.StringTable.DecodeAt96110Len50()
        Me.MultiSelectCheckBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MultiSelectCheckBoxColumn.Width = 26
        '
        'SNo
        '
        Me.SNo.DataPropertyName = App.Strings.StringTable.DecodeAt640Len6()
        Me.SNo.HeaderText = App.Strings.StringTable.DecodeAt640Len6()
        Me.SNo.Name = App.Strings.StringTable.DecodeAt640Len6()
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = False
        Me.SNo.Width = 5
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.DataPropertyName = App.Strings.StringTable.DecodeAt25000Len8()
        Me.SourceDataGridViewColumn.HeaderText = App.Strings.StringTable.DecodeAt2782Len12()
        Me.SourceDataGridViewColumn.Name = App.Strings.StringTable.DecodeAt95362Len48()
        Me.SourceDataGridViewColumn.ReadOnly = True
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceDataGridViewColumn.Width = 375
        '
        'TitleColumn
        '
        Me.TitleColumn.DataPropertyName = App.Strings.StringTable.DecodeAt7160Len10()
        Me.TitleColumn.HeaderText = App.Strings.StringTable.DecodeAt7160Len10()
        Me.TitleColumn.Name = App.Strings.StringTable.DecodeAt94952Len22()
        Me.TitleColumn.ReadOnly = True
        Me.TitleColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = App.Strings.StringTable.DecodeAt25012Len32()
        Me.DestinationDataGridViewColumn.HeaderText = App.Strings.StringTable.GetDestinationHeaderText()
        Me.DestinationDataGridViewColumn.Name = App.Strings.StringTable.DecodeAt94558Len58()
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 383
        '
        'FolderTraversalDataGridViewColumn
        '
        Me.FolderTraversalDataGridViewColumn.DataPropertyName = App.Strings.StringTable.DecodeAt49404Len32()
        Me.FolderTraversalDataGridViewColumn.HeaderText = App.Strings.StringTable.DecodeAt49404Len32()
        Me.FolderTraversalDataGridViewColumn.Name = App.Strings.StringTable.DecodeAt93640Len66()
        Me.FolderTraversalDataGridViewColumn.ReadOnly = True
        Me.FolderTraversalDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FolderTraversalButtonColumn
        '
        Me.FolderTraversalButtonColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FolderTraversalButtonColumn.DataPropertyName = App.Strings.StringTable.DecodeAt91988Len46()
        Me.FolderTraversalButtonColumn.HeaderText = ""
        Me.FolderTraversalButtonColumn.MinimumWidth = 3
        Me.FolderTraversalButtonColumn.Name = App.Strings.StringTable.DecodeAt127974Len54()
        Me.FolderTraversalButtonColumn.ReadOnly = True
        Me.FolderTraversalButtonColumn.Width = 40
        '
        'ItemTypeDataGridViewColumn
        '
        Me.ItemTypeDataGridViewColumn.DataPropertyName = App.Strings.StringTable.DecodeAt97740Len18()
        Me.ItemTypeDataGridViewColumn.HeaderText = App.Strings.StringTable.DecodeAt97740Len18()
        Me.ItemTypeDataGridViewColumn.Name = App.Strings.StringTable.DecodeAt90442Len52()
        Me.ItemTypeDataGridViewColumn.Visible = False
        Me.ItemTypeDataGridViewColumn.Width = 5
        '
        'ItemImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 656)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.SourceDestinationSplitter)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.BackGroundPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(App.Strings.StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = App.Strings.StringTable.DecodeAt28676Len34()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = App.Strings.StringTable.DecodeAt89372Len44()
        ToolStrip3.ResumeLayout(False)
        ToolStrip3.PerformLayout()
        Me.UserContextMenu.ResumeLayout(False)
        Me.TaskHistoryTitlePanel.ResumeLayout(False)
        Me.TaskHistoryTitlePanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.DestinationTitlePanel.ResumeLayout(False)
        Me.DestinationTitlePanel.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourceTabControl.ResumeLayout(False)
        Me.ItemsTabPage.ResumeLayout(False)
        Me.InternalSourcePanel.ResumeLayout(False)
        Me.InternalSourcePanel.PerformLayout()
        Me.GoToToolStrip.ResumeLayout(False)
        Me.GoToToolStrip.PerformLayout()
        Me.SearchResultsTabPage.ResumeLayout(False)
        Me.SearchResultPanel.ResumeLayout(False)
        Me.SearchResultPanel.PerformLayout()
        Me.SearchToolStrip.ResumeLayout(False)
        Me.SearchToolStrip.PerformLayout()
        Me.SourceTitlePanel.ResumeLayout(False)
        Me.SourceTitlePanel.PerformLayout()
        Me.FolderURLPanel.ResumeLayout(False)
        Me.FolderURLPanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.OrderingPanel.ResumeLayout(False)
        Me.DestinationPanel.ResumeLayout(False)
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackGroundPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
