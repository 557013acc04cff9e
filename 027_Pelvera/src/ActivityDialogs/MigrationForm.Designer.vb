Imports TaskWizard

Namespace ActivityDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationForm
    Inherits System.Windows.Forms.Form
    Implements App2.IHostedForm, MappingWizard.ILocalizable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ItemsAddedForImportLabel = New System.Windows.Forms.Label
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.MoveUpButton = New System.Windows.Forms.Button
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.OK_Button = New System.Windows.Forms.Button
        Me.TaskHistoryTitlePanel = New System.Windows.Forms.Panel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.btnRemoveAll = New System.Windows.Forms.ToolStripButton
        Me.btnRemove = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ButtonRecalculate = New System.Windows.Forms.ToolStripButton
        Me.MoveTopButton = New System.Windows.Forms.Button
        Me.DestinationURLTextBox = New System.Windows.Forms.TextBox
        Me.DestinationTitleLabel = New System.Windows.Forms.Label
        Me.DestinationSplitter = New System.Windows.Forms.Splitter
        Me.imgSource = New System.Windows.Forms.ImageList(Me.components)
        Me.Add_Button = New System.Windows.Forms.Button
        Me.DestinationTitlePanel = New System.Windows.Forms.Panel
        Me.SourceSplitter = New System.Windows.Forms.Splitter
        Me.SourceNameListViewColumn = New System.Windows.Forms.ColumnHeader
        Me.SourceTypeListViewColumn = New System.Windows.Forms.ColumnHeader
        Me.SourceTreeView = New System.Windows.Forms.TreeView
        Me.SourceListView = New System.Windows.Forms.ListView
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.MoveLastButton = New System.Windows.Forms.Button
        Me.SourcePanel = New System.Windows.Forms.Panel
        Me.SourceListItemCountLabel = New System.Windows.Forms.Label
        Me.SourceTitlePanel = New System.Windows.Forms.Panel
        Me.GOButton = New System.Windows.Forms.Button
        Me.SourcePathTextBox = New System.Windows.Forms.TextBox
        Me.SourceTitleLabel = New System.Windows.Forms.Label
        Me.TitlePanel = New System.Windows.Forms.Panel
        Me.SourceDestinationSplitter = New System.Windows.Forms.Splitter
        Me.OrderingPanel = New System.Windows.Forms.Panel
        Me.MoveDownButton = New System.Windows.Forms.Button
        Me.DestinationPanel = New System.Windows.Forms.Panel
        Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ImgColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DisplaySize = New System.Windows.Forms.DataGridViewLinkColumn
        Me.CreateRootFolder = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Traversal = New System.Windows.Forms.DataGridViewButtonColumn
        Me.ContentSize = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Files = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Folders = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DestinationTreeView = New DestinationTreeView2
        Me.BackGroundPanel = New System.Windows.Forms.Panel
        Me.UsersCountLabel = New System.Windows.Forms.Label
        Me.TotalSizeToMigrateLabel = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panelgrid = New System.Windows.Forms.Panel
        Me.TaskHistoryTitlePanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.DestinationTitlePanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SourceTitlePanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.OrderingPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackGroundPanel.SuspendLayout()
        Me.Panelgrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemsAddedForImportLabel
        '
        Me.ItemsAddedForImportLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsAddedForImportLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsAddedForImportLabel.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsAddedForImportLabel.Location = New System.Drawing.Point(0, 0)
        Me.ItemsAddedForImportLabel.Name = ResourceStrings.ItemsAddedForImportLabelName()
        Me.ItemsAddedForImportLabel.Size = New System.Drawing.Size(690, 23)
        Me.ItemsAddedForImportLabel.TabIndex = 16
        Me.ItemsAddedForImportLabel.Text = ResourceStrings.ItemsAddedForImportLabelText()
        Me.ItemsAddedForImportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(857, 620)
        Me.Cancel_Button.Name = ResourceStrings.CancelButtonName()
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = ResourceStrings.CancelButtonText()
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 5
        Me.MoveUpButton.ImageList = Me.imgButtons
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 51)
        Me.MoveUpButton.Name = ResourceStrings.MoveUpButtonName()
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject(ResourceStrings.ImgButtonsImageStreamKey()), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, ResourceStrings.ImgButtonsKey4())
        Me.imgButtons.Images.SetKeyName(5, ResourceStrings.ImgButtonsKey5())
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(776, 620)
        Me.OK_Button.Name = ResourceStrings.OKButtonName()
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = ResourceStrings.OKButtonText()
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'TaskHistoryTitlePanel
        '
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ToolStrip1)
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ItemsAddedForImportLabel)
        Me.TaskHistoryTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskHistoryTitlePanel.Location = New System.Drawing.Point(257, 0)
        Me.TaskHistoryTitlePanel.Name = ResourceStrings.TaskHistoryTitlePanelName()
        Me.TaskHistoryTitlePanel.Size = New System.Drawing.Size(690, 23)
        Me.TaskHistoryTitlePanel.TabIndex = 17
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.btnRemoveAll, Me.btnRemove, Me.ToolStripSeparator1, Me.ButtonRecalculate})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = ResourceStrings.ToolStrip1Name()
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(690, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = ResourceStrings.ToolStrip1Name()
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = ResourceStrings.ToolStripLabel1Name()
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripLabel1.Text = ResourceStrings.ToolStripLabel1Text()
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemoveAll.Image = CType(resources.GetObject(ResourceStrings.RemoveAllButtonImageKey()), System.Drawing.Image)
        Me.btnRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveAll.Name = ResourceStrings.RemoveAllButtonName()
        Me.btnRemoveAll.Size = New System.Drawing.Size(87, 22)
        Me.btnRemoveAll.Text = ResourceStrings.RemoveAllButtonText()
        '
        'btnRemove
        '
        Me.btnRemove.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemove.Image = CType(resources.GetObject(ResourceStrings.RemoveButtonImageKey()), System.Drawing.Image)
        Me.btnRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemove.Name = ResourceStrings.RemoveButtonName()
        Me.btnRemove.Size = New System.Drawing.Size(70, 22)
        Me.btnRemove.Text = ResourceStrings.RemoveButtonText()
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = ResourceStrings.ToolStripSeparator1Name()
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ButtonRecalculate
        '
        Me.ButtonRecalculate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonRecalculate.Image = My.Resources.Resources.RefreshFile
        Me.ButtonRecalculate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonRecalculate.Name = ResourceStrings.ButtonRecalculateName()
        Me.ButtonRecalculate.Size = New System.Drawing.Size(89, 22)
        Me.ButtonRecalculate.Text = ResourceStrings.ButtonRecalculateText()
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = False
        Me.MoveTopButton.ImageIndex = 6
        Me.MoveTopButton.ImageList = Me.imgButtons
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 21)
        Me.MoveTopButton.Name = ResourceStrings.MoveTopButtonName()
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = True
        '
        'DestinationURLTextBox
        '
        Me.DestinationURLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationURLTextBox.Location = New System.Drawing.Point(77, 4)
        Me.DestinationURLTextBox.Name = ResourceStrings.DestinationURLTextBoxName()
        Me.DestinationURLTextBox.Size = New System.Drawing.Size(786, 21)
        Me.DestinationURLTextBox.TabIndex = 1
        '
        'DestinationTitleLabel
        '
        Me.DestinationTitleLabel.AutoSize = True
        Me.DestinationTitleLabel.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationTitleLabel.Location = New System.Drawing.Point(3, 8)
        Me.DestinationTitleLabel.Name = ResourceStrings.DestinationTitleLabelName()
        Me.DestinationTitleLabel.Size = New System.Drawing.Size(78, 13)
        Me.DestinationTitleLabel.TabIndex = 0
        Me.DestinationTitleLabel.Text = ResourceStrings.DestinationTitleLabelText()
        '
        'DestinationSplitter
        '
        Me.DestinationSplitter.Location = New System.Drawing.Point(254, 0)
        Me.DestinationSplitter.Name = ResourceStrings.DestinationSplitterName()
        Me.DestinationSplitter.Size = New System.Drawing.Size(3, 269)
        Me.DestinationSplitter.TabIndex = 2
        Me.DestinationSplitter.TabStop = False
        '
        'imgSource
        '
        Me.imgSource.ImageStream = CType(resources.GetObject(ResourceStrings.ImgSourceImageStreamKey()), System.Windows.Forms.ImageListStreamer)
        Me.imgSource.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSource.Images.SetKeyName(0, ResourceStrings.ImgSourceKey0())
        Me.imgSource.Images.SetKeyName(1, ResourceStrings.ImgSourceKey1())
        Me.imgSource.Images.SetKeyName(2, ResourceStrings.ImgSourceKey2())
        Me.imgSource.Images.SetKeyName(3, ResourceStrings.ImgSourceKey3())
        Me.imgSource.Images.SetKeyName(4, ResourceStrings.ImgSourceKey4())
        Me.imgSource.Images.SetKeyName(5, ResourceStrings.ImgSourceKey5())
        Me.imgSource.Images.SetKeyName(6, ResourceStrings.ImgSourceKey6())
        Me.imgSource.Images.SetKeyName(7, ResourceStrings.ImgSourceKey7())
        Me.imgSource.Images.SetKeyName(8, ResourceStrings.ImgSourceKey8())
        '
        'Add_Button
        '
        Me.Add_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Add_Button.Location = New System.Drawing.Point(869, 3)
        Me.Add_Button.Name = ResourceStrings.AddButtonName()
        Me.Add_Button.Size = New System.Drawing.Size(75, 23)
        Me.Add_Button.TabIndex = 2
        Me.Add_Button.Text = ResourceStrings.AddButtonText()
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'DestinationTitlePanel
        '
        Me.DestinationTitlePanel.Controls.Add(Me.Add_Button)
        Me.DestinationTitlePanel.Controls.Add(Me.DestinationURLTextBox)
        Me.DestinationTitlePanel.Controls.Add(Me.DestinationTitleLabel)
        Me.DestinationTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTitlePanel.Name = ResourceStrings.DestinationTitlePanelName()
        Me.DestinationTitlePanel.Size = New System.Drawing.Size(947, 29)
        Me.DestinationTitlePanel.TabIndex = 0
        '
        'SourceSplitter
        '
        Me.SourceSplitter.Location = New System.Drawing.Point(254, 28)
        Me.SourceSplitter.Name = ResourceStrings.SourceSplitterName()
        Me.SourceSplitter.Size = New System.Drawing.Size(3, 252)
        Me.SourceSplitter.TabIndex = 1
        Me.SourceSplitter.TabStop = False
        '
        'SourceNameListViewColumn
        '
        Me.SourceNameListViewColumn.Text = ResourceStrings.SourceNameColumnText()
        Me.SourceNameListViewColumn.Width = 314
        '
        'SourceTypeListViewColumn
        '
        Me.SourceTypeListViewColumn.Text = ResourceStrings.SourceTypeColumnText()
        Me.SourceTypeListViewColumn.Width = 205
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.ImageList = Me.imgSource
        Me.SourceTreeView.ItemHeight = 20
        Me.SourceTreeView.Location = New System.Drawing.Point(0, 28)
        Me.SourceTreeView.Name = ResourceStrings.SourceTreeViewName()
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.ShowNodeToolTips = True
        Me.SourceTreeView.Size = New System.Drawing.Size(254, 252)
        Me.SourceTreeView.TabIndex = 0
        '
        'SourceListView
        '
        Me.SourceListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SourceNameListViewColumn, Me.SourceTypeListViewColumn})
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListView.HideSelection = False
        Me.SourceListView.Location = New System.Drawing.Point(257, 28)
        Me.SourceListView.Name = ResourceStrings.SourceListViewName()
        Me.SourceListView.ShowItemToolTips = True
        Me.SourceListView.Size = New System.Drawing.Size(686, 232)
        Me.SourceListView.SmallImageList = Me.imgSource
        Me.SourceListView.TabIndex = 2
        Me.SourceListView.UseCompatibleStateImageBehavior = False
        Me.SourceListView.View = System.Windows.Forms.View.Details
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = ResourceStrings.TitleLabelName()
        Me.TitleLabel.Size = New System.Drawing.Size(939, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString(ResourceStrings.TitleLabelTextKey())
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = False
        Me.MoveLastButton.ImageIndex = 7
        Me.MoveLastButton.ImageList = Me.imgButtons
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 111)
        Me.MoveLastButton.Name = ResourceStrings.MoveLastButtonName()
        Me.MoveLastButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveLastButton.TabIndex = 3
        Me.MoveLastButton.UseVisualStyleBackColor = True
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceListView)
        Me.SourcePanel.Controls.Add(Me.SourceListItemCountLabel)
        Me.SourcePanel.Controls.Add(Me.SourceSplitter)
        Me.SourcePanel.Controls.Add(Me.SourceTreeView)
        Me.SourcePanel.Controls.Add(Me.SourceTitlePanel)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Location = New System.Drawing.Point(0, 38)
        Me.SourcePanel.Name = ResourceStrings.SourcePanelName()
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(947, 280)
        Me.SourcePanel.TabIndex = 6
        '
        'SourceListItemCountLabel
        '
        Me.SourceListItemCountLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SourceListItemCountLabel.Location = New System.Drawing.Point(257, 260)
        Me.SourceListItemCountLabel.Name = ResourceStrings.SourceListItemCountLabelName()
        Me.SourceListItemCountLabel.Size = New System.Drawing.Size(686, 20)
        Me.SourceListItemCountLabel.TabIndex = 4
        '
        'SourceTitlePanel
        '
        Me.SourceTitlePanel.Controls.Add(Me.GOButton)
        Me.SourceTitlePanel.Controls.Add(Me.SourcePathTextBox)
        Me.SourceTitlePanel.Controls.Add(Me.SourceTitleLabel)
        Me.SourceTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.SourceTitlePanel.Name = ResourceStrings.SourceTitlePanelName()
        Me.SourceTitlePanel.Size = New System.Drawing.Size(943, 28)
        Me.SourceTitlePanel.TabIndex = 3
        '
        'GOButton
        '
        Me.GOButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GOButton.BackgroundImage = My.Resources.Resources.Go1
        Me.GOButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GOButton.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GOButton.Location = New System.Drawing.Point(915, 2)
        Me.GOButton.Name = ResourceStrings.GOButtonName()
        Me.GOButton.Size = New System.Drawing.Size(25, 23)
        Me.GOButton.TabIndex = 4
        Me.GOButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.GOButton.UseVisualStyleBackColor = True
        '
        'SourcePathTextBox
        '
        Me.SourcePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePathTextBox.Location = New System.Drawing.Point(77, 3)
        Me.SourcePathTextBox.Name = ResourceStrings.SourcePathTextBoxName()
        Me.SourcePathTextBox.Size = New System.Drawing.Size(834, 21)
        Me.SourcePathTextBox.TabIndex = 1
        '
        'SourceTitleLabel
        '
        Me.SourceTitleLabel.AutoSize = True
        Me.SourceTitleLabel.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceTitleLabel.Location = New System.Drawing.Point(3, 7)
        Me.SourceTitleLabel.Name = ResourceStrings.SourceTitleLabelName()
        Me.SourceTitleLabel.Size = New System.Drawing.Size(49, 13)
        Me.SourceTitleLabel.TabIndex = 0
        Me.SourceTitleLabel.Text = ResourceStrings.SourceTitleLabelText()
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = ResourceStrings.TitlePanelName()
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.TitlePanel.Size = New System.Drawing.Size(947, 38)
        Me.TitlePanel.TabIndex = 5
        '
        'SourceDestinationSplitter
        '
        Me.SourceDestinationSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceDestinationSplitter.Location = New System.Drawing.Point(0, 318)
        Me.SourceDestinationSplitter.MinExtra = 150
        Me.SourceDestinationSplitter.MinSize = 100
        Me.SourceDestinationSplitter.Name = ResourceStrings.SourceDestinationSplitterName()
        Me.SourceDestinationSplitter.Size = New System.Drawing.Size(947, 3)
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
        Me.OrderingPanel.Location = New System.Drawing.Point(917, 23)
        Me.OrderingPanel.Name = ResourceStrings.OrderingPanelName()
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 246)
        Me.OrderingPanel.TabIndex = 19
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 4
        Me.MoveDownButton.ImageList = Me.imgButtons
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 81)
        Me.MoveDownButton.Name = ResourceStrings.MoveDownButtonName()
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.Panelgrid)
        Me.DestinationPanel.Controls.Add(Me.OrderingPanel)
        Me.DestinationPanel.Controls.Add(Me.TaskHistoryTitlePanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationSplitter)
        Me.DestinationPanel.Controls.Add(Me.DestinationTreeView)
        Me.DestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 29)
        Me.DestinationPanel.Name = ResourceStrings.DestinationPanelName()
        Me.DestinationPanel.Size = New System.Drawing.Size(947, 269)
        Me.DestinationPanel.TabIndex = 2
        '
        'ItemsToImportGrid
        '
        Me.ItemsToImportGrid.AllowUserToAddRows = False
        Me.ItemsToImportGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ItemsToImportGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemsToImportGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemsToImportGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ItemsToImportGrid.ColumnHeadersHeight = 25
        Me.ItemsToImportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.ItemsToImportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.ImgColumn, Me.SourceDataGridViewColumn, Me.DestinationDataGridViewColumn, Me.DisplaySize, Me.CreateRootFolder, Me.FolderTraversalDataGridViewColumn, Me.Traversal, Me.ContentSize, Me.Files, Me.Folders})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsToImportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsToImportGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ItemsToImportGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsToImportGrid.Location = New System.Drawing.Point(0, 0)
        Me.ItemsToImportGrid.MultiSelect = False
        Me.ItemsToImportGrid.Name = ResourceStrings.ItemsToImportGridName()
        Me.ItemsToImportGrid.ReadOnly = True
        Me.ItemsToImportGrid.RowHeadersVisible = False
        Me.ItemsToImportGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsToImportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsToImportGrid.Size = New System.Drawing.Size(660, 246)
        Me.ItemsToImportGrid.StandardTab = True
        Me.ItemsToImportGrid.TabIndex = 3
        '
        'SNo
        '
        Me.SNo.DataPropertyName = ResourceStrings.SNoKey()
        Me.SNo.FillWeight = 1.0!
        Me.SNo.HeaderText = ResourceStrings.SNoKey()
        Me.SNo.MinimumWidth = 2
        Me.SNo.Name = ResourceStrings.SNoKey()
        Me.SNo.ReadOnly = True
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = False
        Me.SNo.Width = 2
        '
        'ImgColumn
        '
        Me.ImgColumn.DataPropertyName = ResourceStrings.ImgColumnDataPropertyName()
        Me.ImgColumn.FillWeight = 20.19762!
        Me.ImgColumn.HeaderText = ""
        Me.ImgColumn.Image = My.Resources.Resources.folder
        Me.ImgColumn.Name = ResourceStrings.ImgColumnName()
        Me.ImgColumn.ReadOnly = True
        Me.ImgColumn.Width = 40
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.DataPropertyName = ResourceStrings.SourceDataPropertyName()
        Me.SourceDataGridViewColumn.HeaderText = ResourceStrings.SourceHeaderText()
        Me.SourceDataGridViewColumn.Name = ResourceStrings.SourceDataGridViewColumnName()
        Me.SourceDataGridViewColumn.ReadOnly = True
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceDataGridViewColumn.Width = 180
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = ResourceStrings.DestinationDataPropertyName()
        Me.DestinationDataGridViewColumn.HeaderText = ResourceStrings.DestinationHeaderText()
        Me.DestinationDataGridViewColumn.Name = ResourceStrings.DestinationDataGridViewColumnName()
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 182
        '
        'DisplaySize
        '
        Me.DisplaySize.DataPropertyName = ResourceStrings.DisplaySizeDataPropertyName()
        Me.DisplaySize.FillWeight = 65.0!
        Me.DisplaySize.HeaderText = ResourceStrings.DisplaySizeHeaderText()
        Me.DisplaySize.Name = ResourceStrings.DisplaySizeName()
        Me.DisplaySize.ReadOnly = True
        Me.DisplaySize.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DisplaySize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DisplaySize.Width = 65
        '
        'CreateRootFolder
        '
        Me.CreateRootFolder.DataPropertyName = ResourceStrings.CreateRootFolderKey()
        Me.CreateRootFolder.FillWeight = 1.0!
        Me.CreateRootFolder.HeaderText = ResourceStrings.CreateRootFolderKey()
        Me.CreateRootFolder.MinimumWidth = 2
        Me.CreateRootFolder.Name = ResourceStrings.CreateRootFolderName()
        Me.CreateRootFolder.ReadOnly = True
        Me.CreateRootFolder.Visible = False
        Me.CreateRootFolder.Width = 2
        '
        'FolderTraversalDataGridViewColumn
        '
        Me.FolderTraversalDataGridViewColumn.DataPropertyName = ResourceStrings.FolderTraversalKey()
        Me.FolderTraversalDataGridViewColumn.HeaderText = ResourceStrings.FolderTraversalKey()
        Me.FolderTraversalDataGridViewColumn.Name = ResourceStrings.FolderTraversalColumnName()
        Me.FolderTraversalDataGridViewColumn.ReadOnly = True
        Me.FolderTraversalDataGridViewColumn.Width = 150
        '
        'Traversal
        '
        Me.Traversal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Traversal.DataPropertyName = ResourceStrings.SourceTypeColumnText()
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Padding = New System.Windows.Forms.Padding(5)
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Traversal.DefaultCellStyle = DataGridViewCellStyle4
        Me.Traversal.FillWeight = 20.19762!
        Me.Traversal.HeaderText = ""
        Me.Traversal.Name = ResourceStrings.TraversalName()
        Me.Traversal.ReadOnly = True
        Me.Traversal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Traversal.Text = ""
        Me.Traversal.Width = 65
        '
        'ContentSize
        '
        Me.ContentSize.DataPropertyName = ResourceStrings.ContentSizeKey()
        Me.ContentSize.FillWeight = 1.0!
        Me.ContentSize.HeaderText = ""
        Me.ContentSize.MinimumWidth = 2
        Me.ContentSize.Name = ResourceStrings.ContentSizeName()
        Me.ContentSize.ReadOnly = True
        Me.ContentSize.Visible = False
        Me.ContentSize.Width = 2
        '
        'Files
        '
        Me.Files.DataPropertyName = ResourceStrings.FilesKey()
        Me.Files.FillWeight = 1.0!
        Me.Files.HeaderText = ""
        Me.Files.MinimumWidth = 2
        Me.Files.Name = ResourceStrings.FilesKey()
        Me.Files.ReadOnly = True
        Me.Files.Visible = False
        Me.Files.Width = 2
        '
        'Folders
        '
        Me.Folders.DataPropertyName = ResourceStrings.FoldersKey()
        Me.Folders.FillWeight = 1.0!
        Me.Folders.HeaderText = ""
        Me.Folders.MinimumWidth = 2
        Me.Folders.Name = ResourceStrings.FoldersKey()
        Me.Folders.ReadOnly = True
        Me.Folders.Visible = False
        Me.Folders.Width = 2
        '
        'DestinationTreeView
        '
        Me.DestinationTreeView.ClientId = Nothing
        Me.DestinationTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.DestinationTreeView.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.DestinationTreeView.EnableContextMenu = False
        Me.DestinationTreeView.FilterNodeType = CType(256, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType)
        Me.DestinationTreeView.HideSelection = False
        Me.DestinationTreeView.ImageIndex = 0
        Me.DestinationTreeView.IncludeHiddenLists = True
        Me.DestinationTreeView.ItemHeight = 20
        Me.DestinationTreeView.LazyLoading = True
        Me.DestinationTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTreeView.Name = ResourceStrings.DestinationTreeViewName()
        Me.DestinationTreeView.ListsPageCount = 25
        Me.DestinationTreeView.NodeToolTipFormat = Nothing
        Me.DestinationTreeView.RootPath = Nothing
        Me.DestinationTreeView.RequestManager = Nothing
        Me.DestinationTreeView.NodeTextTruncateLimit = 0
        Me.DestinationTreeView.RoleDefinitionName = Nothing
        Me.DestinationTreeView.SearchOptions = Nothing
        Me.DestinationTreeView.SearchServiceType = CType(1, Pelvera.SharePoint.Remoting.Search.SearchServiceType)
        Me.DestinationTreeView.SelectedImageIndex = 0
        Me.DestinationTreeView.SelectedMasterPageGalleryName = CType(resources.GetObject(ResourceStrings.SelectedMasterPageGalleryNameKey()), System.Collections.Generic.List(Of String))
        Me.DestinationTreeView.ShowCheckBoxes = True
        Me.DestinationTreeView.ShowLines = False
        Me.DestinationTreeView.Size = New System.Drawing.Size(254, 269)
        Me.DestinationTreeView.Sorted = True
        Me.DestinationTreeView.SourceNodeFilter = Nothing
        Me.DestinationTreeView.TabIndex = 1
        Me.DestinationTreeView.UseImageLoader = True
        Me.DestinationTreeView.UserToken = New System.Guid(ResourceStrings.DestinationTreeViewUserToken())
        Me.DestinationTreeView.TreeNodeHandler = Nothing
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.DestinationPanel)
        Me.BackGroundPanel.Controls.Add(Me.DestinationTitlePanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 318)
        Me.BackGroundPanel.Name = ResourceStrings.BackGroundPanelName()
        Me.BackGroundPanel.Size = New System.Drawing.Size(947, 298)
        Me.BackGroundPanel.TabIndex = 8
        '
        'UsersCountLabel
        '
        Me.UsersCountLabel.AutoSize = True
        Me.UsersCountLabel.Location = New System.Drawing.Point(4, 630)
        Me.UsersCountLabel.Name = ResourceStrings.UsersCountLabelName()
        Me.UsersCountLabel.Size = New System.Drawing.Size(0, 13)
        Me.UsersCountLabel.TabIndex = 9
        Me.UsersCountLabel.Visible = False
        '
        'TotalSizeToMigrateLabel
        '
        Me.TotalSizeToMigrateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TotalSizeToMigrateLabel.AutoEllipsis = True
        Me.TotalSizeToMigrateLabel.BackColor = System.Drawing.Color.DarkOrange
        Me.TotalSizeToMigrateLabel.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalSizeToMigrateLabel.ForeColor = System.Drawing.Color.White
        Me.TotalSizeToMigrateLabel.Location = New System.Drawing.Point(322, 620)
        Me.TotalSizeToMigrateLabel.Name = ResourceStrings.TotalSizeToMigrateLabelName()
        Me.TotalSizeToMigrateLabel.Size = New System.Drawing.Size(145, 23)
        Me.TotalSizeToMigrateLabel.TabIndex = 10
        Me.TotalSizeToMigrateLabel.Text = ResourceStrings.TotalSizeToMigrateLabelText()
        Me.TotalSizeToMigrateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.DarkOrange
        Me.Label1.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(257, 620)
        Me.Label1.Name = ResourceStrings.Label1Name()
        Me.Label1.Size = New System.Drawing.Size(65, 23)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = ResourceStrings.Label1Text()
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = ResourceStrings.SNoKey()
        Me.DataGridViewTextBoxColumn1.HeaderText = ResourceStrings.SNoKey()
        Me.DataGridViewTextBoxColumn1.Name = ResourceStrings.DataGridViewTextBoxColumn1Name()
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = ResourceStrings.SourceDataPropertyName()
        Me.DataGridViewTextBoxColumn2.HeaderText = ResourceStrings.SourceHeaderText()
        Me.DataGridViewTextBoxColumn2.Name = ResourceStrings.DataGridViewTextBoxColumn2Name()
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 140
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = ResourceStrings.DestinationDataPropertyName()
        Me.DataGridViewTextBoxColumn3.HeaderText = ResourceStrings.DestinationHeaderText()
        Me.DataGridViewTextBoxColumn3.Name = ResourceStrings.DataGridViewTextBoxColumn3Name()
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 140
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = ResourceStrings.CreateRootFolderKey()
        Me.DataGridViewTextBoxColumn4.FillWeight = 65.0!
        Me.DataGridViewTextBoxColumn4.HeaderText = ResourceStrings.CreateRootFolderKey()
        Me.DataGridViewTextBoxColumn4.Name = ResourceStrings.DataGridViewTextBoxColumn4Name()
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 155
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = ResourceStrings.FolderTraversalKey()
        Me.DataGridViewTextBoxColumn5.HeaderText = ResourceStrings.FolderTraversalKey()
        Me.DataGridViewTextBoxColumn5.Name = ResourceStrings.DataGridViewTextBoxColumn5Name()
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        Me.DataGridViewTextBoxColumn5.Width = 150
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = ResourceStrings.FolderTraversalKey()
        Me.DataGridViewTextBoxColumn6.HeaderText = ResourceStrings.FolderTraversalKey()
        Me.DataGridViewTextBoxColumn6.Name = ResourceStrings.DataGridViewTextBoxColumn6Name()
        Me.DataGridViewTextBoxColumn6.Width = 5
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = ResourceStrings.ContentSizeKey()
        Me.DataGridViewTextBoxColumn7.HeaderText = ""
        Me.DataGridViewTextBoxColumn7.Name = ResourceStrings.DataGridViewTextBoxColumn7Name()
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 5
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = ""
        Me.DataGridViewTextBoxColumn8.Name = ResourceStrings.DataGridViewTextBoxColumn8Name()
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = ""
        Me.DataGridViewTextBoxColumn9.Name = ResourceStrings.DataGridViewTextBoxColumn9Name()
        Me.DataGridViewTextBoxColumn9.Visible = False
        '
        'Panelgrid
        '
        Me.Panelgrid.Controls.Add(Me.ItemsToImportGrid)
        Me.Panelgrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panelgrid.Location = New System.Drawing.Point(257, 23)
        Me.Panelgrid.Name = ResourceStrings.PanelgridName()
        Me.Panelgrid.Size = New System.Drawing.Size(660, 246)
        Me.Panelgrid.TabIndex = 20
        '
        'MigrationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(947, 651)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TotalSizeToMigrateLabel)
        Me.Controls.Add(Me.UsersCountLabel)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.SourceDestinationSplitter)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.BackGroundPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(ResourceStrings.FontFamilyName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = ResourceStrings.FormName()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.FormText()
        Me.TaskHistoryTitlePanel.ResumeLayout(False)
        Me.TaskHistoryTitlePanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.DestinationTitlePanel.ResumeLayout(False)
        Me.DestinationTitlePanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourceTitlePanel.ResumeLayout(False)
        Me.SourceTitlePanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.OrderingPanel.ResumeLayout(False)
        Me.DestinationPanel.ResumeLayout(False)
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackGroundPanel.ResumeLayout(False)
        Me.Panelgrid.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
