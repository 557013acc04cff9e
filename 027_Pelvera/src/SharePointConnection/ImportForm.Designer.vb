Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ItemsAddedForImportLabel = New System.Windows.Forms.Label()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.imgButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TaskHistoryTitlePanel = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btnRemoveAll = New System.Windows.Forms.ToolStripButton()
        Me.btnRemove = New System.Windows.Forms.ToolStripButton()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.DestinationURLTextBox = New System.Windows.Forms.TextBox()
        Me.DestinationTitleLabel = New System.Windows.Forms.Label()
        Me.DestinationSplitter = New System.Windows.Forms.Splitter()
        Me.imgSource = New System.Windows.Forms.ImageList(Me.components)
        Me.Add_Button = New System.Windows.Forms.Button()
        Me.DestinationTitlePanel = New System.Windows.Forms.Panel()
        Me.SourceSplitter = New System.Windows.Forms.Splitter()
        Me.SourceNameListViewColumn = New System.Windows.Forms.ColumnHeader()
        Me.SourceTypeListViewColumn = New System.Windows.Forms.ColumnHeader()
        Me.SourceTreeView = New System.Windows.Forms.TreeView()
        Me.SourceListView = New System.Windows.Forms.ListView()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.MoveLastButton = New System.Windows.Forms.Button()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceListItemCountLabel = New System.Windows.Forms.Label()
        Me.SourceTitlePanel = New System.Windows.Forms.Panel()
        Me.GOButton = New System.Windows.Forms.Button()
        Me.SourcePathTextBox = New System.Windows.Forms.TextBox()
        Me.SourceTitleLabel = New System.Windows.Forms.Label()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.SourceDestinationSplitter = New System.Windows.Forms.Splitter()
        Me.OrderingPanel = New System.Windows.Forms.Panel()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView()
        Me._snoColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreateRootFolder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Traversal = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.DestinationTreeView = New DestinationTrees.DestinationTreeControl()
        Me.BackGroundPanel = New System.Windows.Forms.Panel()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.SuspendLayout()
        '
        'ItemsAddedForImportLabel
        '
        Me.ItemsAddedForImportLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsAddedForImportLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsAddedForImportLabel.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsAddedForImportLabel.Location = New System.Drawing.Point(0, 0)
        Me.ItemsAddedForImportLabel.Name = TaskWizard.UiText.dil()
        Me.ItemsAddedForImportLabel.Size = New System.Drawing.Size(690, 23)
        Me.ItemsAddedForImportLabel.TabIndex = 16
        Me.ItemsAddedForImportLabel.Text = TaskWizard.UiText.dim()
        Me.ItemsAddedForImportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(857, 620)
        Me.Cancel_Button.Name = TaskWizard.UiText.ctt()
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = TaskWizard.UiText.cxm()
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 5
        Me.MoveUpButton.ImageList = Me.imgButtons
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 51)
        Me.MoveUpButton.Name = TaskWizard.UiText.din()
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject(TaskWizard.UiText.dio()), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, TaskWizard.UiText.dip())
        Me.imgButtons.Images.SetKeyName(5, TaskWizard.UiText.diq())
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(776, 620)
        Me.OK_Button.Name = TaskWizard.UiText.ddi()
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = TaskWizard.UiText.cxo()
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'TaskHistoryTitlePanel
        '
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ToolStrip1)
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ItemsAddedForImportLabel)
        Me.TaskHistoryTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskHistoryTitlePanel.Location = New System.Drawing.Point(257, 0)
        Me.TaskHistoryTitlePanel.Name = TaskWizard.UiText.dir()
        Me.TaskHistoryTitlePanel.Size = New System.Drawing.Size(690, 23)
        Me.TaskHistoryTitlePanel.TabIndex = 17
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.btnRemoveAll, Me.btnRemove})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = TaskWizard.UiText.ά()
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(690, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = TaskWizard.UiText.ά()
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = TaskWizard.UiText.κ()
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripLabel1.Text = TaskWizard.UiText.dis()
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemoveAll.Image = CType(resources.GetObject(TaskWizard.UiText.dit()), System.Drawing.Image)
        Me.btnRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveAll.Name = TaskWizard.UiText.diu()
        Me.btnRemoveAll.Size = New System.Drawing.Size(87, 22)
        Me.btnRemoveAll.Text = TaskWizard.UiText.div()
        '
        'btnRemove
        '
        Me.btnRemove.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemove.Image = CType(resources.GetObject(TaskWizard.UiText.diw()), System.Drawing.Image)
        Me.btnRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemove.Name = TaskWizard.UiText.dix()
        Me.btnRemove.Size = New System.Drawing.Size(70, 22)
        Me.btnRemove.Text = TaskWizard.UiText.diy()
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = False
        Me.MoveTopButton.ImageIndex = 6
        Me.MoveTopButton.ImageList = Me.imgButtons
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 21)
        Me.MoveTopButton.Name = TaskWizard.UiText.gpb()
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = True
        '
        'DestinationURLTextBox
        '
        Me.DestinationURLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationURLTextBox.Location = New System.Drawing.Point(77, 4)
        Me.DestinationURLTextBox.Name = TaskWizard.UiText.diz()
        Me.DestinationURLTextBox.Size = New System.Drawing.Size(786, 21)
        Me.DestinationURLTextBox.TabIndex = 1
        '
        'DestinationTitleLabel
        '
        Me.DestinationTitleLabel.AutoSize = True
        Me.DestinationTitleLabel.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationTitleLabel.Location = New System.Drawing.Point(3, 8)
        Me.DestinationTitleLabel.Name = TaskWizard.UiText.dja()
        Me.DestinationTitleLabel.Size = New System.Drawing.Size(78, 13)
        Me.DestinationTitleLabel.TabIndex = 0
        Me.DestinationTitleLabel.Text = TaskWizard.UiText.djb()
        '
        'DestinationSplitter
        '
        Me.DestinationSplitter.Location = New System.Drawing.Point(254, 0)
        Me.DestinationSplitter.Name = TaskWizard.UiText.djc()
        Me.DestinationSplitter.Size = New System.Drawing.Size(3, 269)
        Me.DestinationSplitter.TabIndex = 2
        Me.DestinationSplitter.TabStop = False
        '
        'imgSource
        '
        Me.imgSource.ImageStream = CType(resources.GetObject(TaskWizard.UiText.djd()), System.Windows.Forms.ImageListStreamer)
        Me.imgSource.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSource.Images.SetKeyName(0, TaskWizard.UiText.dfa())
        Me.imgSource.Images.SetKeyName(1, TaskWizard.UiText.dec())
        Me.imgSource.Images.SetKeyName(2, TaskWizard.UiText.dhm())
        Me.imgSource.Images.SetKeyName(3, TaskWizard.UiText.dee())
        Me.imgSource.Images.SetKeyName(4, TaskWizard.UiText.dje())
        Me.imgSource.Images.SetKeyName(5, TaskWizard.UiText.dgm())
        Me.imgSource.Images.SetKeyName(6, TaskWizard.UiText.deb())
        Me.imgSource.Images.SetKeyName(7, TaskWizard.UiText.djf())
        '
        'Add_Button
        '
        Me.Add_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Add_Button.Location = New System.Drawing.Point(869, 3)
        Me.Add_Button.Name = TaskWizard.UiText.djg()
        Me.Add_Button.Size = New System.Drawing.Size(75, 23)
        Me.Add_Button.TabIndex = 2
        Me.Add_Button.Text = TaskWizard.UiText.djh()
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'DestinationTitlePanel
        '
        Me.DestinationTitlePanel.Controls.Add(Me.Add_Button)
        Me.DestinationTitlePanel.Controls.Add(Me.DestinationURLTextBox)
        Me.DestinationTitlePanel.Controls.Add(Me.DestinationTitleLabel)
        Me.DestinationTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTitlePanel.Name = TaskWizard.UiText.dji()
        Me.DestinationTitlePanel.Size = New System.Drawing.Size(947, 29)
        Me.DestinationTitlePanel.TabIndex = 0
        '
        'SourceSplitter
        '
        Me.SourceSplitter.Location = New System.Drawing.Point(254, 28)
        Me.SourceSplitter.Name = TaskWizard.UiText.djj()
        Me.SourceSplitter.Size = New System.Drawing.Size(3, 252)
        Me.SourceSplitter.TabIndex = 1
        Me.SourceSplitter.TabStop = False
        '
        'SourceNameListViewColumn
        '
        Me.SourceNameListViewColumn.Text = TaskWizard.UiText.dfz()
        Me.SourceNameListViewColumn.Width = 314
        '
        'SourceTypeListViewColumn
        '
        Me.SourceTypeListViewColumn.Text = TaskWizard.UiText.cub()
        Me.SourceTypeListViewColumn.Width = 205
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.ImageList = Me.imgSource
        Me.SourceTreeView.ItemHeight = 16
        Me.SourceTreeView.Location = New System.Drawing.Point(0, 28)
        Me.SourceTreeView.Name = TaskWizard.UiText.djk()
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.Size = New System.Drawing.Size(254, 252)
        Me.SourceTreeView.TabIndex = 0
        '
        'SourceListView
        '
        Me.SourceListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SourceNameListViewColumn, Me.SourceTypeListViewColumn})
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListView.HideSelection = False
        Me.SourceListView.Location = New System.Drawing.Point(257, 28)
        Me.SourceListView.Name = TaskWizard.UiText.djl()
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
        Me.TitleLabel.Name = TaskWizard.UiText.csa()
        Me.TitleLabel.Size = New System.Drawing.Size(939, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString(TaskWizard.UiText.djm())
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = False
        Me.MoveLastButton.ImageIndex = 7
        Me.MoveLastButton.ImageList = Me.imgButtons
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 111)
        Me.MoveLastButton.Name = TaskWizard.UiText.djn()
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
        Me.SourcePanel.Name = TaskWizard.UiText.Ш()
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(947, 280)
        Me.SourcePanel.TabIndex = 6
        '
        'SourceListItemCountLabel
        '
        Me.SourceListItemCountLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SourceListItemCountLabel.Location = New System.Drawing.Point(257, 260)
        Me.SourceListItemCountLabel.Name = TaskWizard.UiText.djo()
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
        Me.SourceTitlePanel.Name = TaskWizard.UiText.djp()
        Me.SourceTitlePanel.Size = New System.Drawing.Size(943, 28)
        Me.SourceTitlePanel.TabIndex = 3
        '
        'GOButton
        '
        Me.GOButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GOButton.BackgroundImage = My.Resources.Resources.Go1
        Me.GOButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GOButton.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GOButton.Location = New System.Drawing.Point(915, 2)
        Me.GOButton.Name = TaskWizard.UiText.djq()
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
        Me.SourcePathTextBox.Name = TaskWizard.UiText.djr()
        Me.SourcePathTextBox.Size = New System.Drawing.Size(834, 21)
        Me.SourcePathTextBox.TabIndex = 1
        '
        'SourceTitleLabel
        '
        Me.SourceTitleLabel.AutoSize = True
        Me.SourceTitleLabel.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceTitleLabel.Location = New System.Drawing.Point(3, 7)
        Me.SourceTitleLabel.Name = TaskWizard.UiText.djs()
        Me.SourceTitleLabel.Size = New System.Drawing.Size(49, 13)
        Me.SourceTitleLabel.TabIndex = 0
        Me.SourceTitleLabel.Text = TaskWizard.UiText.djt()
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = TaskWizard.UiText.ddg()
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
        Me.SourceDestinationSplitter.Name = TaskWizard.UiText.dju()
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
        Me.OrderingPanel.Name = TaskWizard.UiText.djv()
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 246)
        Me.OrderingPanel.TabIndex = 19
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 4
        Me.MoveDownButton.ImageList = Me.imgButtons
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 81)
        Me.MoveDownButton.Name = TaskWizard.UiText.djw()
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.ItemsToImportGrid)
        Me.DestinationPanel.Controls.Add(Me.OrderingPanel)
        Me.DestinationPanel.Controls.Add(Me.TaskHistoryTitlePanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationSplitter)
        Me.DestinationPanel.Controls.Add(Me.DestinationTreeView)
        Me.DestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 29)
        Me.DestinationPanel.Name = TaskWizard.UiText.Ю()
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
        Me.ItemsToImportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsToImportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._snoColumn, Me.ImgColumn, Me.SourceDataGridViewColumn, Me.DestinationDataGridViewColumn, Me.CreateRootFolder, Me.FolderTraversalDataGridViewColumn, Me.Traversal})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsToImportGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsToImportGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ItemsToImportGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsToImportGrid.Location = New System.Drawing.Point(257, 23)
        Me.ItemsToImportGrid.MultiSelect = False
        Me.ItemsToImportGrid.Name = TaskWizard.UiText.djx()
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
        '_snoColumn
        '
        Me._snoColumn.DataPropertyName = TaskWizard.UiText.cyt()
        Me._snoColumn.HeaderText = TaskWizard.UiText.cyt()
        Me._snoColumn.Name = TaskWizard.UiText.cyt()
        Me._snoColumn.ReadOnly = True
        Me._snoColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me._snoColumn.Visible = False
        '
        'ImgColumn
        '
        Me.ImgColumn.DataPropertyName = TaskWizard.UiText.dfy()
        Me.ImgColumn.HeaderText = ""
        Me.ImgColumn.Image = My.Resources.Resources.folder
        Me.ImgColumn.Name = TaskWizard.UiText.djy()
        Me.ImgColumn.ReadOnly = True
        Me.ImgColumn.Width = 25
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.DataPropertyName = TaskWizard.UiText.dda()
        Me.SourceDataGridViewColumn.HeaderText = TaskWizard.UiText.Џ()
        Me.SourceDataGridViewColumn.Name = TaskWizard.UiText.die()
        Me.SourceDataGridViewColumn.ReadOnly = True
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceDataGridViewColumn.Width = 140
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = TaskWizard.UiText.dcy()
        Me.DestinationDataGridViewColumn.HeaderText = TaskWizard.UiText.ч()
        Me.DestinationDataGridViewColumn.Name = TaskWizard.UiText.djz()
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 140
        '
        'CreateRootFolder
        '
        Me.CreateRootFolder.DataPropertyName = TaskWizard.UiText.dka()
        Me.CreateRootFolder.HeaderText = TaskWizard.UiText.dka()
        Me.CreateRootFolder.Name = TaskWizard.UiText.dep()
        Me.CreateRootFolder.ReadOnly = True
        Me.CreateRootFolder.Width = 155
        '
        'FolderTraversalDataGridViewColumn
        '
        Me.FolderTraversalDataGridViewColumn.DataPropertyName = TaskWizard.UiText.dkb()
        Me.FolderTraversalDataGridViewColumn.HeaderText = TaskWizard.UiText.dkb()
        Me.FolderTraversalDataGridViewColumn.Name = TaskWizard.UiText.deo()
        Me.FolderTraversalDataGridViewColumn.ReadOnly = True
        Me.FolderTraversalDataGridViewColumn.Width = 155
        '
        'Traversal
        '
        Me.Traversal.DataPropertyName = TaskWizard.UiText.cub()
        Me.Traversal.HeaderText = ""
        Me.Traversal.Name = TaskWizard.UiText.dkc()
        Me.Traversal.ReadOnly = True
        Me.Traversal.Text = ""
        Me.Traversal.Width = 40
        '
        'DestinationTreeView
        '
        Me.DestinationTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.DestinationTreeView.SetEnableFolderCaching(False)
        Me.DestinationTreeView.SetEnumerationLevel(Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Library)
        Me.DestinationTreeView.HideSelection = False
        Me.DestinationTreeView.ImageIndex = 0
        Me.DestinationTreeView.SetLoadLibrariesOnly(True)
        Me.DestinationTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTreeView.Name = TaskWizard.UiText.dkd()
        Me.DestinationTreeView.SetConnection(Nothing)
        Me.DestinationTreeView.SetRootUrl(Nothing)
        Me.DestinationTreeView.SetSearchQuery(Nothing)
        Me.DestinationTreeView.SetSearchServiceType(Pelvera.SharePoint.Remoting.Search.SearchServiceType.MOSS)
        Me.DestinationTreeView.SelectedImageIndex = 0
        Me.DestinationTreeView.SetShowByTitle(True)
        Me.DestinationTreeView.ShowLines = False
        Me.DestinationTreeView.Size = New System.Drawing.Size(254, 269)
        Me.DestinationTreeView.Sorted = True
        Me.DestinationTreeView.SetSubView(Nothing)
        Me.DestinationTreeView.TabIndex = 1
        Me.DestinationTreeView.SetUsePortalAreaHierarchy(True)
        Me.DestinationTreeView.SetViewId(New System.Guid(TaskWizard.UiText.gpc()))
        Me.DestinationTreeView.SetViewQuery(Nothing)
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.DestinationPanel)
        Me.BackGroundPanel.Controls.Add(Me.DestinationTitlePanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 318)
        Me.BackGroundPanel.Name = TaskWizard.UiText.dke()
        Me.BackGroundPanel.Size = New System.Drawing.Size(947, 298)
        Me.BackGroundPanel.TabIndex = 8
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = TaskWizard.UiText.cyt()
        Me.DataGridViewTextBoxColumn1.HeaderText = TaskWizard.UiText.cyt()
        Me.DataGridViewTextBoxColumn1.Name = TaskWizard.UiText.cua()
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = TaskWizard.UiText.dda()
        Me.DataGridViewTextBoxColumn2.HeaderText = TaskWizard.UiText.Џ()
        Me.DataGridViewTextBoxColumn2.Name = TaskWizard.UiText.cuc()
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 140
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = TaskWizard.UiText.dcy()
        Me.DataGridViewTextBoxColumn3.HeaderText = TaskWizard.UiText.ч()
        Me.DataGridViewTextBoxColumn3.Name = TaskWizard.UiText.cud()
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 140
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = TaskWizard.UiText.dka()
        Me.DataGridViewTextBoxColumn4.HeaderText = TaskWizard.UiText.dka()
        Me.DataGridViewTextBoxColumn4.Name = TaskWizard.UiText.cug()
        Me.DataGridViewTextBoxColumn4.Width = 155
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = TaskWizard.UiText.dkb()
        Me.DataGridViewTextBoxColumn5.HeaderText = TaskWizard.UiText.dkb()
        Me.DataGridViewTextBoxColumn5.Name = TaskWizard.UiText.cre()
        Me.DataGridViewTextBoxColumn5.Width = 150
        '
        'ImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(947, 651)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.SourceDestinationSplitter)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.BackGroundPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(TaskWizard.UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = TaskWizard.UiText.dew()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = TaskWizard.UiText.dkf()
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
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ItemsAddedForImportLabel As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TaskHistoryTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents DestinationURLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents DestinationTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitter As System.Windows.Forms.Splitter
    Friend WithEvents SourceNameListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTypeListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents SourceListView As System.Windows.Forms.ListView
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents ItemsToImportGrid As System.Windows.Forms.DataGridView
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents imgSource As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourcePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationTreeView As DestinationTrees.DestinationTreeControl
    Friend WithEvents SourceListItemCountLabel As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GOButton As System.Windows.Forms.Button
    Friend WithEvents _snoColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImgColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreateRootFolder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Traversal As System.Windows.Forms.DataGridViewButtonColumn

End Class
End Namespace
