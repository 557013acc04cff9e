Namespace Pelvera.Dockit.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectItemsDialog
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ItemsAddedForImportLabel As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents imgButtons As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TaskHistoryTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ButtonRecalculate As System.Windows.Forms.ToolStripButton
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents DestinationURLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents imgSource As System.Windows.Forms.ImageList
    Friend WithEvents Add_Button As System.Windows.Forms.Button
    Friend WithEvents DestinationTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitter As System.Windows.Forms.Splitter
    Friend WithEvents SourceNameListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTypeListViewColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents SourceListView As System.Windows.Forms.ListView
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceListItemCountLabel As System.Windows.Forms.Label
    Friend WithEvents SourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents GOButton As System.Windows.Forms.Button
    Friend WithEvents SourcePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourceTitleLabel As System.Windows.Forms.Label
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents Panelgrid As System.Windows.Forms.Panel
    Friend WithEvents ItemsToImportGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImgColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DisplaySize As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents CreateRootFolder As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Traversal As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ContentSize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Files As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Folders As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationTreeView As Pelvera.Dockit.UIManagement.DestinationTreeView
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ShowLibraries As System.Windows.Forms.RadioButton
    Friend WithEvents UsersCountLabel As System.Windows.Forms.Label
    Friend WithEvents TotalSizeToMigrateLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectItemsDialog))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonRecalculate = New System.Windows.Forms.ToolStripButton()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.DestinationURLTextBox = New System.Windows.Forms.TextBox()
        Me.DestinationTitleLabel = New System.Windows.Forms.Label()
        Me.DestinationSplitter = New System.Windows.Forms.Splitter()
        Me.imgSource = New System.Windows.Forms.ImageList(Me.components)
        Me.Add_Button = New System.Windows.Forms.Button()
        Me.DestinationTitlePanel = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SourceSplitter = New System.Windows.Forms.Splitter()
        Me.SourceNameListViewColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SourceTypeListViewColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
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
        Me.Panelgrid = New System.Windows.Forms.Panel()
        Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ImgColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DisplaySize = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.CreateRootFolder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Traversal = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ContentSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Files = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Folders = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationTreeView = New Pelvera.Dockit.UIManagement.DestinationTreeView()
        Me.BackGroundPanel = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.ShowLibraries = New System.Windows.Forms.RadioButton()
        Me.UsersCountLabel = New System.Windows.Forms.Label()
        Me.TotalSizeToMigrateLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TaskHistoryTitlePanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.DestinationTitlePanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SourceTitlePanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.OrderingPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        Me.Panelgrid.SuspendLayout()
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackGroundPanel.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemsAddedForImportLabel
        '
        Me.ItemsAddedForImportLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsAddedForImportLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsAddedForImportLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsAddedForImportLabel.Location = New System.Drawing.Point(0, 0)
        Me.ItemsAddedForImportLabel.Name = "ItemsAddedForImportLabel"
        Me.ItemsAddedForImportLabel.Size = New System.Drawing.Size(668, 23)
        Me.ItemsAddedForImportLabel.TabIndex = 16
        Me.ItemsAddedForImportLabel.Text = "Items to be imported"
        Me.ItemsAddedForImportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(857, 620)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 5
        Me.MoveUpButton.ImageList = Me.imgButtons
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 51)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'imgButtons
        '
        Me.imgButtons.ImageStream = CType(resources.GetObject("imgButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgButtons.TransparentColor = System.Drawing.Color.White
        Me.imgButtons.Images.SetKeyName(0, "")
        Me.imgButtons.Images.SetKeyName(1, "")
        Me.imgButtons.Images.SetKeyName(2, "")
        Me.imgButtons.Images.SetKeyName(3, "")
        Me.imgButtons.Images.SetKeyName(4, "MoveDown1.jpg")
        Me.imgButtons.Images.SetKeyName(5, "MoveUp1.jpg")
        Me.imgButtons.Images.SetKeyName(6, "")
        Me.imgButtons.Images.SetKeyName(7, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(776, 620)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'TaskHistoryTitlePanel
        '
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ToolStrip1)
        Me.TaskHistoryTitlePanel.Controls.Add(Me.ItemsAddedForImportLabel)
        Me.TaskHistoryTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskHistoryTitlePanel.Location = New System.Drawing.Point(3, 0)
        Me.TaskHistoryTitlePanel.Name = "TaskHistoryTitlePanel"
        Me.TaskHistoryTitlePanel.Size = New System.Drawing.Size(668, 23)
        Me.TaskHistoryTitlePanel.TabIndex = 17
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.btnRemoveAll, Me.btnRemove, Me.ToolStripSeparator1, Me.ButtonRecalculate})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(668, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripLabel1.Text = "Items to be imported"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemoveAll.Image = CType(resources.GetObject("btnRemoveAll.Image"), System.Drawing.Image)
        Me.btnRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(87, 22)
        Me.btnRemoveAll.Text = "Remove all"
        '
        'btnRemove
        '
        Me.btnRemove.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"), System.Drawing.Image)
        Me.btnRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(70, 22)
        Me.btnRemove.Text = "Remove"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ButtonRecalculate
        '
        Me.ButtonRecalculate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonRecalculate.Image = Global.My.Resources.Resources.RefreshFile
        Me.ButtonRecalculate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonRecalculate.Name = "ButtonRecalculate"
        Me.ButtonRecalculate.Size = New System.Drawing.Size(89, 22)
        Me.ButtonRecalculate.Text = "Recalculate"
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = False
        Me.MoveTopButton.ImageIndex = 6
        Me.MoveTopButton.ImageList = Me.imgButtons
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 21)
        Me.MoveTopButton.Name = "MoveTopButton"
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = True
        '
        'DestinationURLTextBox
        '
        Me.DestinationURLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationURLTextBox.Location = New System.Drawing.Point(78, 4)
        Me.DestinationURLTextBox.Name = "DestinationURLTextBox"
        Me.DestinationURLTextBox.Size = New System.Drawing.Size(773, 21)
        Me.DestinationURLTextBox.TabIndex = 1
        '
        'DestinationTitleLabel
        '
        Me.DestinationTitleLabel.AutoSize = True
        Me.DestinationTitleLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationTitleLabel.Location = New System.Drawing.Point(4, 8)
        Me.DestinationTitleLabel.Name = "DestinationTitleLabel"
        Me.DestinationTitleLabel.Size = New System.Drawing.Size(78, 13)
        Me.DestinationTitleLabel.TabIndex = 0
        Me.DestinationTitleLabel.Text = "Enter the URL"
        '
        'DestinationSplitter
        '
        Me.DestinationSplitter.Location = New System.Drawing.Point(0, 0)
        Me.DestinationSplitter.Name = "DestinationSplitter"
        Me.DestinationSplitter.Size = New System.Drawing.Size(3, 269)
        Me.DestinationSplitter.TabIndex = 2
        Me.DestinationSplitter.TabStop = False
        '
        'imgSource
        '
        Me.imgSource.ImageStream = CType(resources.GetObject("imgSource.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSource.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSource.Images.SetKeyName(0, "documentlibrary.gif")
        Me.imgSource.Images.SetKeyName(1, "Fg.gif")
        Me.imgSource.Images.SetKeyName(2, "categories.gif")
        Me.imgSource.Images.SetKeyName(3, "Meta.gif")
        Me.imgSource.Images.SetKeyName(4, "categoryCloseFolder.gif")
        Me.imgSource.Images.SetKeyName(5, "categoryopenfolder.gif")
        Me.imgSource.Images.SetKeyName(6, "Hr.gif")
        Me.imgSource.Images.SetKeyName(7, "miscellaneous.gif")
        Me.imgSource.Images.SetKeyName(8, "Browse.gif")
        '
        'Add_Button
        '
        Me.Add_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Add_Button.Location = New System.Drawing.Point(9, 4)
        Me.Add_Button.Name = "Add_Button"
        Me.Add_Button.Size = New System.Drawing.Size(75, 23)
        Me.Add_Button.TabIndex = 2
        Me.Add_Button.Text = "Add"
        Me.Add_Button.UseVisualStyleBackColor = True
        '
        'DestinationTitlePanel
        '
        Me.DestinationTitlePanel.Controls.Add(Me.Panel3)
        Me.DestinationTitlePanel.Controls.Add(Me.Panel1)
        Me.DestinationTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DestinationTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTitlePanel.Name = "DestinationTitlePanel"
        Me.DestinationTitlePanel.Size = New System.Drawing.Size(947, 29)
        Me.DestinationTitlePanel.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(857, 29)
        Me.Panel3.TabIndex = 4
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.DestinationURLTextBox)
        Me.Panel5.Controls.Add(Me.DestinationTitleLabel)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(857, 29)
        Me.Panel5.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(857, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(90, 29)
        Me.Panel1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Add_Button)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(90, 29)
        Me.Panel2.TabIndex = 3
        '
        'SourceSplitter
        '
        Me.SourceSplitter.Location = New System.Drawing.Point(273, 28)
        Me.SourceSplitter.Name = "SourceSplitter"
        Me.SourceSplitter.Size = New System.Drawing.Size(3, 252)
        Me.SourceSplitter.TabIndex = 1
        Me.SourceSplitter.TabStop = False
        '
        'SourceNameListViewColumn
        '
        Me.SourceNameListViewColumn.Text = "Name"
        Me.SourceNameListViewColumn.Width = 314
        '
        'SourceTypeListViewColumn
        '
        Me.SourceTypeListViewColumn.Text = "Type"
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
        Me.SourceTreeView.Name = "SourceTreeView"
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.ShowNodeToolTips = True
        Me.SourceTreeView.Size = New System.Drawing.Size(273, 252)
        Me.SourceTreeView.TabIndex = 0
        '
        'SourceListView
        '
        Me.SourceListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SourceNameListViewColumn, Me.SourceTypeListViewColumn})
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListView.HideSelection = False
        Me.SourceListView.Location = New System.Drawing.Point(276, 28)
        Me.SourceListView.Name = "SourceListView"
        Me.SourceListView.ShowItemToolTips = True
        Me.SourceListView.Size = New System.Drawing.Size(667, 232)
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
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(939, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString("TitleLabel.Text")
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = False
        Me.MoveLastButton.ImageIndex = 7
        Me.MoveLastButton.ImageList = Me.imgButtons
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 111)
        Me.MoveLastButton.Name = "MoveLastButton"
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
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(947, 280)
        Me.SourcePanel.TabIndex = 6
        '
        'SourceListItemCountLabel
        '
        Me.SourceListItemCountLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SourceListItemCountLabel.Location = New System.Drawing.Point(276, 260)
        Me.SourceListItemCountLabel.Name = "SourceListItemCountLabel"
        Me.SourceListItemCountLabel.Size = New System.Drawing.Size(667, 20)
        Me.SourceListItemCountLabel.TabIndex = 4
        '
        'SourceTitlePanel
        '
        Me.SourceTitlePanel.Controls.Add(Me.GOButton)
        Me.SourceTitlePanel.Controls.Add(Me.SourcePathTextBox)
        Me.SourceTitlePanel.Controls.Add(Me.SourceTitleLabel)
        Me.SourceTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.SourceTitlePanel.Name = "SourceTitlePanel"
        Me.SourceTitlePanel.Size = New System.Drawing.Size(943, 28)
        Me.SourceTitlePanel.TabIndex = 3
        '
        'GOButton
        '
        Me.GOButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GOButton.BackgroundImage = Global.My.Resources.Resources.Go1
        Me.GOButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GOButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GOButton.Location = New System.Drawing.Point(915, 2)
        Me.GOButton.Name = "GOButton"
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
        Me.SourcePathTextBox.Name = "SourcePathTextBox"
        Me.SourcePathTextBox.Size = New System.Drawing.Size(834, 21)
        Me.SourcePathTextBox.TabIndex = 1
        '
        'SourceTitleLabel
        '
        Me.SourceTitleLabel.AutoSize = True
        Me.SourceTitleLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceTitleLabel.Location = New System.Drawing.Point(3, 7)
        Me.SourceTitleLabel.Name = "SourceTitleLabel"
        Me.SourceTitleLabel.Size = New System.Drawing.Size(49, 13)
        Me.SourceTitleLabel.TabIndex = 0
        Me.SourceTitleLabel.Text = "Browse "
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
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
        Me.SourceDestinationSplitter.Name = "SourceDestinationSplitter"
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
        Me.OrderingPanel.Location = New System.Drawing.Point(641, 23)
        Me.OrderingPanel.Name = "OrderingPanel"
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 246)
        Me.OrderingPanel.TabIndex = 19
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 4
        Me.MoveDownButton.ImageList = Me.imgButtons
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 81)
        Me.MoveDownButton.Name = "MoveDownButton"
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
        Me.DestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationPanel.Name = "DestinationPanel"
        Me.DestinationPanel.Size = New System.Drawing.Size(671, 269)
        Me.DestinationPanel.TabIndex = 2
        '
        'Panelgrid
        '
        Me.Panelgrid.Controls.Add(Me.ItemsToImportGrid)
        Me.Panelgrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panelgrid.Location = New System.Drawing.Point(3, 23)
        Me.Panelgrid.Name = "Panelgrid"
        Me.Panelgrid.Size = New System.Drawing.Size(638, 246)
        Me.Panelgrid.TabIndex = 20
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
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.ItemsToImportGrid.Name = "ItemsToImportGrid"
        Me.ItemsToImportGrid.ReadOnly = True
        Me.ItemsToImportGrid.RowHeadersVisible = False
        Me.ItemsToImportGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsToImportGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsToImportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsToImportGrid.Size = New System.Drawing.Size(638, 246)
        Me.ItemsToImportGrid.StandardTab = True
        Me.ItemsToImportGrid.TabIndex = 3
        '
        'SNo
        '
        Me.SNo.DataPropertyName = "SNo"
        Me.SNo.FillWeight = 1.0!
        Me.SNo.HeaderText = "SNo"
        Me.SNo.MinimumWidth = 2
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = True
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = False
        Me.SNo.Width = 2
        '
        'ImgColumn
        '
        Me.ImgColumn.DataPropertyName = "ImageColumn"
        Me.ImgColumn.FillWeight = 20.19762!
        Me.ImgColumn.HeaderText = ""
        Me.ImgColumn.Image = Global.My.Resources.Resources.folder
        Me.ImgColumn.Name = "ImgColumn"
        Me.ImgColumn.ReadOnly = True
        Me.ImgColumn.Width = 40
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.DataPropertyName = "SourceData"
        Me.SourceDataGridViewColumn.HeaderText = "Source"
        Me.SourceDataGridViewColumn.Name = "SourceDataGridViewColumn"
        Me.SourceDataGridViewColumn.ReadOnly = True
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceDataGridViewColumn.Width = 180
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = "DestinationData"
        Me.DestinationDataGridViewColumn.HeaderText = "Destination"
        Me.DestinationDataGridViewColumn.Name = "DestinationDataGridViewColumn"
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 182
        '
        'DisplaySize
        '
        Me.DisplaySize.DataPropertyName = "DisplaySize"
        Me.DisplaySize.FillWeight = 65.0!
        Me.DisplaySize.HeaderText = "Size"
        Me.DisplaySize.Name = "DisplaySize"
        Me.DisplaySize.ReadOnly = True
        Me.DisplaySize.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DisplaySize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DisplaySize.Width = 65
        '
        'CreateRootFolder
        '
        Me.CreateRootFolder.DataPropertyName = "IsRootFolder"
        Me.CreateRootFolder.FillWeight = 1.0!
        Me.CreateRootFolder.HeaderText = "IsRootFolder"
        Me.CreateRootFolder.MinimumWidth = 2
        Me.CreateRootFolder.Name = "CreateRootFolder"
        Me.CreateRootFolder.ReadOnly = True
        Me.CreateRootFolder.Visible = False
        Me.CreateRootFolder.Width = 2
        '
        'FolderTraversalDataGridViewColumn
        '
        Me.FolderTraversalDataGridViewColumn.DataPropertyName = "TraversalType"
        Me.FolderTraversalDataGridViewColumn.HeaderText = "TraversalType"
        Me.FolderTraversalDataGridViewColumn.Name = "FolderTraversalDataGridViewColumn"
        Me.FolderTraversalDataGridViewColumn.ReadOnly = True
        Me.FolderTraversalDataGridViewColumn.Width = 150
        '
        'Traversal
        '
        Me.Traversal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Traversal.DataPropertyName = "Type"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Padding = New System.Windows.Forms.Padding(5)
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Traversal.DefaultCellStyle = DataGridViewCellStyle4
        Me.Traversal.FillWeight = 20.19762!
        Me.Traversal.HeaderText = ""
        Me.Traversal.Name = "Traversal"
        Me.Traversal.ReadOnly = True
        Me.Traversal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Traversal.Text = ""
        Me.Traversal.Width = 65
        '
        'ContentSize
        '
        Me.ContentSize.DataPropertyName = "OriginalSize"
        Me.ContentSize.FillWeight = 1.0!
        Me.ContentSize.HeaderText = ""
        Me.ContentSize.MinimumWidth = 2
        Me.ContentSize.Name = "ContentSize"
        Me.ContentSize.ReadOnly = True
        Me.ContentSize.Visible = False
        Me.ContentSize.Width = 2
        '
        'Files
        '
        Me.Files.DataPropertyName = "Files"
        Me.Files.FillWeight = 1.0!
        Me.Files.HeaderText = ""
        Me.Files.MinimumWidth = 2
        Me.Files.Name = "Files"
        Me.Files.ReadOnly = True
        Me.Files.Visible = False
        Me.Files.Width = 2
        '
        'Folders
        '
        Me.Folders.DataPropertyName = "Folders"
        Me.Folders.FillWeight = 1.0!
        Me.Folders.HeaderText = ""
        Me.Folders.MinimumWidth = 2
        Me.Folders.Name = "Folders"
        Me.Folders.ReadOnly = True
        Me.Folders.Visible = False
        Me.Folders.Width = 2
        '
        'DestinationTreeView
        '
        Me.DestinationTreeView.AdminCenterUrl = Nothing
        Me.DestinationTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationTreeView.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.DestinationTreeView.EnableCheckBoxes = False
        Me.DestinationTreeView.FilterNodeType = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.SearchResultFolder
        Me.DestinationTreeView.HideSelection = False
        Me.DestinationTreeView.ImageIndex = 0
        Me.DestinationTreeView.IncludeSubSites = True
        Me.DestinationTreeView.IsMultiSelect = False
        Me.DestinationTreeView.IsReadOnly = False
        Me.DestinationTreeView.ItemHeight = 20
        Me.DestinationTreeView.LazyLoading = True
        Me.DestinationTreeView.LoadLists = True
        Me.DestinationTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTreeView.Name = "DestinationTreeView"
        Me.DestinationTreeView.PageSize = 25
        Me.DestinationTreeView.ParentUrl = Nothing
        Me.DestinationTreeView.Password = Nothing
        Me.DestinationTreeView.ProxySettings = Nothing
        Me.DestinationTreeView.RetryCount = 0
        Me.DestinationTreeView.RootSiteUrl = Nothing
        Me.DestinationTreeView.SearchContext = Nothing
        Me.DestinationTreeView.SearchFilter = Nothing
        Me.DestinationTreeView.SearchServiceType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.Search
        Me.DestinationTreeView.SelectedImageIndex = 0
        Me.DestinationTreeView.selectedSiteList = CType(resources.GetObject("DestinationTreeView.selectedSiteList"), System.Collections.Generic.List(Of String))
        Me.DestinationTreeView.ShowCheckBoxes = True
        Me.DestinationTreeView.ShowLines = False
        Me.DestinationTreeView.Size = New System.Drawing.Size(276, 246)
        Me.DestinationTreeView.Sorted = True
        Me.DestinationTreeView.SPConnection = Nothing
        Me.DestinationTreeView.TabIndex = 1
        Me.DestinationTreeView.UseDefaultCredentials = True
        Me.DestinationTreeView.WebId = New System.Guid("2e589b05-43e5-49c6-9fcf-e7d255bd56eb")
        Me.DestinationTreeView.WebServiceProxy = Nothing
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.Panel6)
        Me.BackGroundPanel.Controls.Add(Me.Panel4)
        Me.BackGroundPanel.Controls.Add(Me.DestinationTitlePanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 318)
        Me.BackGroundPanel.Name = "BackGroundPanel"
        Me.BackGroundPanel.Size = New System.Drawing.Size(947, 298)
        Me.BackGroundPanel.TabIndex = 8
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.DestinationPanel)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(276, 29)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(671, 269)
        Me.Panel6.TabIndex = 4
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Panel8)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 29)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(276, 269)
        Me.Panel4.TabIndex = 3
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.DestinationTreeView)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(0, 23)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(276, 246)
        Me.Panel8.TabIndex = 4
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Controls.Add(Me.RadioButton1)
        Me.Panel7.Controls.Add(Me.ShowLibraries)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(276, 23)
        Me.Panel7.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Export"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(141, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(132, 17)
        Me.RadioButton1.TabIndex = 5
        Me.RadioButton1.Text = "DocumentSet Instance"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'ShowLibraries
        '
        Me.ShowLibraries.AutoSize = True
        Me.ShowLibraries.Checked = True
        Me.ShowLibraries.Location = New System.Drawing.Point(48, 3)
        Me.ShowLibraries.Name = "ShowLibraries"
        Me.ShowLibraries.Size = New System.Drawing.Size(88, 17)
        Me.ShowLibraries.TabIndex = 4
        Me.ShowLibraries.TabStop = True
        Me.ShowLibraries.Text = "Site Content"
        Me.ShowLibraries.UseVisualStyleBackColor = True
        '
        'UsersCountLabel
        '
        Me.UsersCountLabel.AutoSize = True
        Me.UsersCountLabel.Location = New System.Drawing.Point(4, 630)
        Me.UsersCountLabel.Name = "UsersCountLabel"
        Me.UsersCountLabel.Size = New System.Drawing.Size(0, 13)
        Me.UsersCountLabel.TabIndex = 9
        Me.UsersCountLabel.Visible = False
        '
        'TotalSizeToMigrateLabel
        '
        Me.TotalSizeToMigrateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TotalSizeToMigrateLabel.AutoEllipsis = True
        Me.TotalSizeToMigrateLabel.BackColor = System.Drawing.Color.DarkOrange
        Me.TotalSizeToMigrateLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalSizeToMigrateLabel.ForeColor = System.Drawing.Color.White
        Me.TotalSizeToMigrateLabel.Location = New System.Drawing.Point(322, 620)
        Me.TotalSizeToMigrateLabel.Name = "TotalSizeToMigrateLabel"
        Me.TotalSizeToMigrateLabel.Size = New System.Drawing.Size(145, 23)
        Me.TotalSizeToMigrateLabel.TabIndex = 10
        Me.TotalSizeToMigrateLabel.Text = "Total Size :"
        Me.TotalSizeToMigrateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.DarkOrange
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(257, 620)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 23)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Selected :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "SNo"
        Me.DataGridViewTextBoxColumn1.FillWeight = 1.0!
        Me.DataGridViewTextBoxColumn1.HeaderText = "SNo"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 2
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 2
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "SourceData"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 140
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "DestinationData"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 140
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "IsRootFolder"
        Me.DataGridViewTextBoxColumn4.FillWeight = 65.0!
        Me.DataGridViewTextBoxColumn4.HeaderText = "IsRootFolder"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 2
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        Me.DataGridViewTextBoxColumn4.Width = 155
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "TraversalType"
        Me.DataGridViewTextBoxColumn5.HeaderText = "TraversalType"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        Me.DataGridViewTextBoxColumn5.Width = 150
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "TraversalType"
        Me.DataGridViewTextBoxColumn6.FillWeight = 1.0!
        Me.DataGridViewTextBoxColumn6.HeaderText = "TraversalType"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 2
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Visible = False
        Me.DataGridViewTextBoxColumn6.Width = 5
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "OriginalSize"
        Me.DataGridViewTextBoxColumn7.FillWeight = 1.0!
        Me.DataGridViewTextBoxColumn7.HeaderText = ""
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 2
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 5
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "Folders"
        Me.DataGridViewTextBoxColumn8.FillWeight = 1.0!
        Me.DataGridViewTextBoxColumn8.HeaderText = ""
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 2
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Visible = False
        Me.DataGridViewTextBoxColumn8.Width = 2
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = ""
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Visible = False
        '
        'SelectItemsDialog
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
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = "SelectItemsDialog"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Items to Import"
        Me.TaskHistoryTitlePanel.ResumeLayout(False)
        Me.TaskHistoryTitlePanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.DestinationTitlePanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SourcePanel.ResumeLayout(False)
        Me.SourceTitlePanel.ResumeLayout(False)
        Me.SourceTitlePanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.OrderingPanel.ResumeLayout(False)
        Me.DestinationPanel.ResumeLayout(False)
        Me.Panelgrid.ResumeLayout(False)
        CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackGroundPanel.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
