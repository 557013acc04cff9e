Imports App.Wizard

Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileBrowserForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileBrowserForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.ToolbarImages = New System.Windows.Forms.ImageList(Me.components)
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ToolbarPanel = New System.Windows.Forms.Panel()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripTitle = New System.Windows.Forms.ToolStripLabel()
        Me.ReloadButton = New System.Windows.Forms.ToolStripButton()
        Me.AddSelectedButton = New System.Windows.Forms.ToolStripButton()
        Me.MoveToTopButton = New System.Windows.Forms.Button()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.ContentSplitter = New System.Windows.Forms.Splitter()
        Me.FolderImages = New System.Windows.Forms.ImageList(Me.components)
        Me.GoButton = New System.Windows.Forms.Button()
        Me.NamePanel = New System.Windows.Forms.Panel()
        Me.ListSplitter = New System.Windows.Forms.Splitter()
        Me.NameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.TypeColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.LocalTree = New System.Windows.Forms.TreeView()
        Me.ItemList = New System.Windows.Forms.ListView()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.MoveToBottomButton = New System.Windows.Forms.Button()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.LocationPanel = New System.Windows.Forms.Panel()
        Me.BrowseLocationButton = New System.Windows.Forms.Button()
        Me.LocationTextBox = New System.Windows.Forms.TextBox()
        Me.LocationLabel = New System.Windows.Forms.Label()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.SectionSplitter = New System.Windows.Forms.Splitter()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.SelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ItemGrid = New System.Windows.Forms.DataGridView()
        Me.SelectColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SortKeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CommentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifiedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SizeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PermissionButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.RemoteTree = New DestinationTrees.RemoteTreeView()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.LegacySortKeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LegacyNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LegacyCommentColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LegacyModifiedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LegacySizeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolbarPanel.SuspendLayout()
        Me.ToolStrip.SuspendLayout()
        Me.NamePanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.LocationPanel.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        CType(Me.ItemGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.SystemColors.Control
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderLabel.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = Strings2.dct()
        Me.HeaderLabel.Size = New System.Drawing.Size(690, 23)
        Me.HeaderLabel.TabIndex = 16
        Me.HeaderLabel.Text = Strings2.dcu()
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(857, 620)
        Me.CancelButton.Name = Strings2.Є()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = Strings2.csm()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 5
        Me.MoveUpButton.ImageList = Me.ToolbarImages
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 51)
        Me.MoveUpButton.Name = Strings2.dcv()
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'ToolbarImages
        '
        Me.ToolbarImages.ImageStream = CType(resources.GetObject(Strings2.dcw()), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarImages.TransparentColor = System.Drawing.Color.White
        Me.ToolbarImages.Images.SetKeyName(0, "")
        Me.ToolbarImages.Images.SetKeyName(1, "")
        Me.ToolbarImages.Images.SetKeyName(2, "")
        Me.ToolbarImages.Images.SetKeyName(3, "")
        Me.ToolbarImages.Images.SetKeyName(4, Strings2.dcx())
        Me.ToolbarImages.Images.SetKeyName(5, Strings2.dcy())
        Me.ToolbarImages.Images.SetKeyName(6, "")
        Me.ToolbarImages.Images.SetKeyName(7, "")
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(776, 620)
        Me.OkButton.Name = Strings2.cxp()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = Strings2.cso()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ToolbarPanel
        '
        Me.ToolbarPanel.Controls.Add(Me.ToolStrip)
        Me.ToolbarPanel.Controls.Add(Me.HeaderLabel)
        Me.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarPanel.Location = New System.Drawing.Point(257, 0)
        Me.ToolbarPanel.Name = Strings2.dcz()
        Me.ToolbarPanel.Size = New System.Drawing.Size(690, 23)
        Me.ToolbarPanel.TabIndex = 17
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTitle, Me.ReloadButton, Me.AddSelectedButton})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = Strings2.έ()
        Me.ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip.Size = New System.Drawing.Size(690, 25)
        Me.ToolStrip.TabIndex = 4
        Me.ToolStrip.Text = Strings2.έ()
        '
        'ToolStripTitle
        '
        Me.ToolStripTitle.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripTitle.Name = Strings2.λ()
        Me.ToolStripTitle.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripTitle.Text = Strings2.dda()
        '
        'ReloadButton
        '
        Me.ReloadButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ReloadButton.Image = CType(resources.GetObject(Strings2.ddb()), System.Drawing.Image)
        Me.ReloadButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReloadButton.Name = Strings2.ddc()
        Me.ReloadButton.Size = New System.Drawing.Size(80, 22)
        Me.ReloadButton.Text = Strings2.ddd()
        '
        'AddSelectedButton
        '
        Me.AddSelectedButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AddSelectedButton.Image = CType(resources.GetObject(Strings2.dde()), System.Drawing.Image)
        Me.AddSelectedButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddSelectedButton.Name = Strings2.ddf()
        Me.AddSelectedButton.Size = New System.Drawing.Size(66, 22)
        Me.AddSelectedButton.Text = Strings2.ddg()
        '
        'MoveToTopButton
        '
        Me.MoveToTopButton.Enabled = False
        Me.MoveToTopButton.ImageIndex = 6
        Me.MoveToTopButton.ImageList = Me.ToolbarImages
        Me.MoveToTopButton.Location = New System.Drawing.Point(5, 21)
        Me.MoveToTopButton.Name = Strings2.ddh()
        Me.MoveToTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveToTopButton.TabIndex = 0
        Me.MoveToTopButton.UseVisualStyleBackColor = True
        '
        'NameTextBox
        '
        Me.NameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameTextBox.Location = New System.Drawing.Point(77, 4)
        Me.NameTextBox.Name = Strings2.ddi()
        Me.NameTextBox.Size = New System.Drawing.Size(786, 21)
        Me.NameTextBox.TabIndex = 1
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(3, 8)
        Me.NameLabel.Name = Strings2.ddj()
        Me.NameLabel.Size = New System.Drawing.Size(78, 13)
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = Strings2.ddk()
        '
        'ContentSplitter
        '
        Me.ContentSplitter.Location = New System.Drawing.Point(254, 0)
        Me.ContentSplitter.Name = Strings2.ddl()
        Me.ContentSplitter.Size = New System.Drawing.Size(3, 269)
        Me.ContentSplitter.TabIndex = 2
        Me.ContentSplitter.TabStop = False
        '
        'FolderImages
        '
        Me.FolderImages.ImageStream = CType(resources.GetObject(Strings2.ddm()), System.Windows.Forms.ImageListStreamer)
        Me.FolderImages.TransparentColor = System.Drawing.Color.Transparent
        Me.FolderImages.Images.SetKeyName(0, Strings2.cyy())
        Me.FolderImages.Images.SetKeyName(1, Strings2.dcd())
        Me.FolderImages.Images.SetKeyName(2, Strings2.dbr())
        Me.FolderImages.Images.SetKeyName(3, Strings2.cye())
        Me.FolderImages.Images.SetKeyName(4, Strings2.ddn())
        Me.FolderImages.Images.SetKeyName(5, Strings2.dar())
        Me.FolderImages.Images.SetKeyName(6, Strings2.cyc())
        '
        'GoButton
        '
        Me.GoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GoButton.Location = New System.Drawing.Point(869, 3)
        Me.GoButton.Name = Strings2.ddo()
        Me.GoButton.Size = New System.Drawing.Size(75, 23)
        Me.GoButton.TabIndex = 2
        Me.GoButton.Text = Strings2.ddp()
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'NamePanel
        '
        Me.NamePanel.Controls.Add(Me.GoButton)
        Me.NamePanel.Controls.Add(Me.NameTextBox)
        Me.NamePanel.Controls.Add(Me.NameLabel)
        Me.NamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NamePanel.Location = New System.Drawing.Point(0, 0)
        Me.NamePanel.Name = Strings2.ddq()
        Me.NamePanel.Size = New System.Drawing.Size(947, 29)
        Me.NamePanel.TabIndex = 0
        '
        'ListSplitter
        '
        Me.ListSplitter.Location = New System.Drawing.Point(254, 28)
        Me.ListSplitter.Name = Strings2.ddr()
        Me.ListSplitter.Size = New System.Drawing.Size(3, 252)
        Me.ListSplitter.TabIndex = 1
        Me.ListSplitter.TabStop = False
        '
        'NameColumnHeader
        '
        Me.NameColumnHeader.Text = Strings2.dad()
        Me.NameColumnHeader.Width = 314
        '
        'TypeColumnHeader
        '
        Me.TypeColumnHeader.Text = Strings2.cpo()
        Me.TypeColumnHeader.Width = 205
        '
        'LocalTree
        '
        Me.LocalTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.LocalTree.HideSelection = False
        Me.LocalTree.ImageIndex = 0
        Me.LocalTree.ImageList = Me.FolderImages
        Me.LocalTree.ItemHeight = 16
        Me.LocalTree.Location = New System.Drawing.Point(0, 28)
        Me.LocalTree.Name = Strings2.dds()
        Me.LocalTree.SelectedImageIndex = 0
        Me.LocalTree.ShowLines = False
        Me.LocalTree.Size = New System.Drawing.Size(254, 252)
        Me.LocalTree.TabIndex = 0
        '
        'ItemList
        '
        Me.ItemList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumnHeader, Me.TypeColumnHeader})
        Me.ItemList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemList.HideSelection = False
        Me.ItemList.Location = New System.Drawing.Point(257, 28)
        Me.ItemList.Name = Strings2.ddt()
        Me.ItemList.Size = New System.Drawing.Size(686, 232)
        Me.ItemList.SmallImageList = Me.FolderImages
        Me.ItemList.TabIndex = 2
        Me.ItemList.UseCompatibleStateImageBehavior = False
        Me.ItemList.View = System.Windows.Forms.View.Details
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = Strings2.hlq()
        Me.TitleLabel.Size = New System.Drawing.Size(939, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString(Strings2.ddu())
        '
        'MoveToBottomButton
        '
        Me.MoveToBottomButton.Enabled = False
        Me.MoveToBottomButton.ImageIndex = 7
        Me.MoveToBottomButton.ImageList = Me.ToolbarImages
        Me.MoveToBottomButton.Location = New System.Drawing.Point(5, 111)
        Me.MoveToBottomButton.Name = Strings2.ddv()
        Me.MoveToBottomButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveToBottomButton.TabIndex = 3
        Me.MoveToBottomButton.UseVisualStyleBackColor = True
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.ItemList)
        Me.ContentPanel.Controls.Add(Me.CountLabel)
        Me.ContentPanel.Controls.Add(Me.ListSplitter)
        Me.ContentPanel.Controls.Add(Me.LocalTree)
        Me.ContentPanel.Controls.Add(Me.LocationPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ContentPanel.Location = New System.Drawing.Point(0, 38)
        Me.ContentPanel.Name = Strings2.н()
        Me.ContentPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.ContentPanel.Size = New System.Drawing.Size(947, 280)
        Me.ContentPanel.TabIndex = 6
        '
        'CountLabel
        '
        Me.CountLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CountLabel.Location = New System.Drawing.Point(257, 260)
        Me.CountLabel.Name = Strings2.ddw()
        Me.CountLabel.Size = New System.Drawing.Size(686, 20)
        Me.CountLabel.TabIndex = 4
        '
        'LocationPanel
        '
        Me.LocationPanel.Controls.Add(Me.BrowseLocationButton)
        Me.LocationPanel.Controls.Add(Me.LocationTextBox)
        Me.LocationPanel.Controls.Add(Me.LocationLabel)
        Me.LocationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LocationPanel.Location = New System.Drawing.Point(0, 0)
        Me.LocationPanel.Name = Strings2.ddx()
        Me.LocationPanel.Size = New System.Drawing.Size(943, 28)
        Me.LocationPanel.TabIndex = 3
        '
        'BrowseLocationButton
        '
        Me.BrowseLocationButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseLocationButton.BackgroundImage = Global.My.Resources.Resources.Go1
        Me.BrowseLocationButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BrowseLocationButton.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseLocationButton.Location = New System.Drawing.Point(915, 2)
        Me.BrowseLocationButton.Name = Strings2.cwa()
        Me.BrowseLocationButton.Size = New System.Drawing.Size(25, 23)
        Me.BrowseLocationButton.TabIndex = 4
        Me.BrowseLocationButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BrowseLocationButton.UseVisualStyleBackColor = True
        '
        'LocationTextBox
        '
        Me.LocationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LocationTextBox.Location = New System.Drawing.Point(77, 3)
        Me.LocationTextBox.Name = Strings2.ddy()
        Me.LocationTextBox.Size = New System.Drawing.Size(834, 21)
        Me.LocationTextBox.TabIndex = 1
        '
        'LocationLabel
        '
        Me.LocationLabel.AutoSize = True
        Me.LocationLabel.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LocationLabel.Location = New System.Drawing.Point(3, 7)
        Me.LocationLabel.Name = Strings2.ddz()
        Me.LocationLabel.Size = New System.Drawing.Size(49, 13)
        Me.LocationLabel.TabIndex = 0
        Me.LocationLabel.Text = Strings2.crl()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.TitleLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = Strings2.cxn()
        Me.HeaderPanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.HeaderPanel.Size = New System.Drawing.Size(947, 38)
        Me.HeaderPanel.TabIndex = 5
        '
        'SectionSplitter
        '
        Me.SectionSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionSplitter.Location = New System.Drawing.Point(0, 318)
        Me.SectionSplitter.MinExtra = 150
        Me.SectionSplitter.MinSize = 100
        Me.SectionSplitter.Name = Strings2.dea()
        Me.SectionSplitter.Size = New System.Drawing.Size(947, 3)
        Me.SectionSplitter.TabIndex = 7
        Me.SectionSplitter.TabStop = False
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.MoveToBottomButton)
        Me.ButtonsPanel.Controls.Add(Me.MoveDownButton)
        Me.ButtonsPanel.Controls.Add(Me.MoveUpButton)
        Me.ButtonsPanel.Controls.Add(Me.MoveToTopButton)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(917, 23)
        Me.ButtonsPanel.Name = Strings2.deb()
        Me.ButtonsPanel.Size = New System.Drawing.Size(30, 246)
        Me.ButtonsPanel.TabIndex = 19
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 4
        Me.MoveDownButton.ImageList = Me.ToolbarImages
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 81)
        Me.MoveDownButton.Name = Strings2.dec()
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.SelectAllCheckBox)
        Me.GridPanel.Controls.Add(Me.ItemGrid)
        Me.GridPanel.Controls.Add(Me.ButtonsPanel)
        Me.GridPanel.Controls.Add(Me.ToolbarPanel)
        Me.GridPanel.Controls.Add(Me.ContentSplitter)
        Me.GridPanel.Controls.Add(Me.RemoteTree)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 29)
        Me.GridPanel.Name = Strings2.у()
        Me.GridPanel.Size = New System.Drawing.Size(947, 269)
        Me.GridPanel.TabIndex = 2
        '
        'SelectAllCheckBox
        '
        Me.SelectAllCheckBox.AllowDrop = True
        Me.SelectAllCheckBox.AutoSize = True
        Me.SelectAllCheckBox.Location = New System.Drawing.Point(264, 30)
        Me.SelectAllCheckBox.Name = Strings2.ded()
        Me.SelectAllCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.SelectAllCheckBox.TabIndex = 20
        Me.SelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ItemGrid
        '
        Me.ItemGrid.AllowUserToAddRows = False
        Me.ItemGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ItemGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ItemGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SelectColumn, Me.SortKeyColumn, Me.NameColumn, Me.CommentColumn, Me.ModifiedColumn, Me.SizeColumn, Me.PermissionButtonColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItemGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ItemGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ItemGrid.Location = New System.Drawing.Point(257, 23)
        Me.ItemGrid.MultiSelect = False
        Me.ItemGrid.Name = Strings2.dee()
        Me.ItemGrid.ReadOnly = True
        Me.ItemGrid.RowHeadersVisible = False
        Me.ItemGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemGrid.Size = New System.Drawing.Size(660, 246)
        Me.ItemGrid.StandardTab = True
        Me.ItemGrid.TabIndex = 3
        '
        'SelectColumn
        '
        Me.SelectColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SelectColumn.DataPropertyName = Strings2.def()
        Me.SelectColumn.Frozen = True
        Me.SelectColumn.HeaderText = ""
        Me.SelectColumn.Name = Strings2.cyv()
        Me.SelectColumn.ReadOnly = True
        Me.SelectColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SelectColumn.Width = 30
        '
        'SortKeyColumn
        '
        Me.SortKeyColumn.DataPropertyName = Strings2.cts()
        Me.SortKeyColumn.HeaderText = Strings2.cts()
        Me.SortKeyColumn.Name = Strings2.cts()
        Me.SortKeyColumn.ReadOnly = True
        Me.SortKeyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SortKeyColumn.Visible = False
        '
        'NameColumn
        '
        Me.NameColumn.DataPropertyName = Strings2.cxl()
        Me.NameColumn.HeaderText = Strings2.Ф()
        Me.NameColumn.Name = Strings2.dcm()
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.NameColumn.Width = 140
        '
        'CommentColumn
        '
        Me.CommentColumn.DataPropertyName = Strings2.cxh()
        Me.CommentColumn.HeaderText = Strings2.љ()
        Me.CommentColumn.Name = Strings2.deg()
        Me.CommentColumn.ReadOnly = True
        Me.CommentColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CommentColumn.Width = 140
        '
        'ModifiedColumn
        '
        Me.ModifiedColumn.DataPropertyName = Strings2.deh()
        Me.ModifiedColumn.HeaderText = Strings2.deh()
        Me.ModifiedColumn.Name = Strings2.cyn()
        Me.ModifiedColumn.ReadOnly = True
        Me.ModifiedColumn.Width = 155
        '
        'SizeColumn
        '
        Me.SizeColumn.DataPropertyName = Strings2.dei()
        Me.SizeColumn.HeaderText = Strings2.dei()
        Me.SizeColumn.Name = Strings2.cym()
        Me.SizeColumn.ReadOnly = True
        Me.SizeColumn.Width = 150
        '
        'PermissionButtonColumn
        '
        Me.PermissionButtonColumn.DataPropertyName = Strings2.cpo()
        Me.PermissionButtonColumn.HeaderText = ""
        Me.PermissionButtonColumn.Name = Strings2.dej()
        Me.PermissionButtonColumn.ReadOnly = True
        Me.PermissionButtonColumn.Text = ""
        Me.PermissionButtonColumn.Width = 40
        '
        'RemoteTree
        '
        Me.RemoteTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.RemoteTree.SetEnableFolderCaching(False)
        Me.RemoteTree.SetEnumerationLevel(CType(256, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType))
        Me.RemoteTree.HideSelection = False
        Me.RemoteTree.ImageIndex = 0
        Me.RemoteTree.SetLoadLibrariesOnly(True)
        Me.RemoteTree.Location = New System.Drawing.Point(0, 0)
        Me.RemoteTree.Name = Strings2.hlu()
        Me.RemoteTree.SetConnection(Nothing)
        Me.RemoteTree.SetRootUrl(Nothing)
        Me.RemoteTree.SetSearchQuery(Nothing)
        Me.RemoteTree.SetSearchServiceType(CType(0, Pelvera.SharePoint.Remoting.Search.SearchServiceType))
        Me.RemoteTree.SelectedImageIndex = 0
        Me.RemoteTree.SetShowByTitle(True)
        Me.RemoteTree.ShowLines = False
        Me.RemoteTree.Size = New System.Drawing.Size(254, 269)
        Me.RemoteTree.Sorted = True
        Me.RemoteTree.SetSubView(Nothing)
        Me.RemoteTree.TabIndex = 1
        Me.RemoteTree.SetUsePortalAreaHierarchy(True)
        Me.RemoteTree.SetViewId(New System.Guid(Strings2.dek()))
        Me.RemoteTree.SetViewQuery(Nothing)
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.GridPanel)
        Me.MainPanel.Controls.Add(Me.NamePanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 318)
        Me.MainPanel.Name = Strings2.del()
        Me.MainPanel.Size = New System.Drawing.Size(947, 298)
        Me.MainPanel.TabIndex = 8
        '
        'LegacySortKeyColumn
        '
        Me.LegacySortKeyColumn.DataPropertyName = Strings2.cts()
        Me.LegacySortKeyColumn.HeaderText = Strings2.cts()
        Me.LegacySortKeyColumn.Name = Strings2.cpn()
        Me.LegacySortKeyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.LegacySortKeyColumn.Visible = False
        '
        'LegacyNameColumn
        '
        Me.LegacyNameColumn.DataPropertyName = Strings2.cxl()
        Me.LegacyNameColumn.HeaderText = Strings2.Ф()
        Me.LegacyNameColumn.Name = Strings2.cpp()
        Me.LegacyNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LegacyNameColumn.Width = 140
        '
        'LegacyCommentColumn
        '
        Me.LegacyCommentColumn.DataPropertyName = Strings2.cxh()
        Me.LegacyCommentColumn.HeaderText = Strings2.љ()
        Me.LegacyCommentColumn.Name = Strings2.cpq()
        Me.LegacyCommentColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LegacyCommentColumn.Width = 140
        '
        'LegacyModifiedColumn
        '
        Me.LegacyModifiedColumn.DataPropertyName = Strings2.deh()
        Me.LegacyModifiedColumn.HeaderText = Strings2.deh()
        Me.LegacyModifiedColumn.Name = Strings2.cpt()
        Me.LegacyModifiedColumn.Width = 155
        '
        'LegacySizeColumn
        '
        Me.LegacySizeColumn.DataPropertyName = Strings2.dei()
        Me.LegacySizeColumn.HeaderText = Strings2.dei()
        Me.LegacySizeColumn.Name = Strings2.cni()
        Me.LegacySizeColumn.Width = 150
        '
        'FileBrowserForm
        '
        Me.AcceptButton = Me.BrowseLocationButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(947, 651)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.SectionSplitter)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.MainPanel)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = Strings2.cyk()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Strings2.dem()
        Me.ToolbarPanel.ResumeLayout(False)
        Me.ToolbarPanel.PerformLayout()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.LocationPanel.ResumeLayout(False)
        Me.LocationPanel.PerformLayout()
        Me.HeaderPanel.ResumeLayout(False)
        Me.ButtonsPanel.ResumeLayout(False)
        Me.GridPanel.ResumeLayout(False)
        Me.GridPanel.PerformLayout()
        CType(Me.ItemGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents ToolbarImages As System.Windows.Forms.ImageList
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveToTopButton As System.Windows.Forms.Button
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents ContentSplitter As System.Windows.Forms.Splitter
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents NamePanel As System.Windows.Forms.Panel
    Friend WithEvents ListSplitter As System.Windows.Forms.Splitter
    Friend WithEvents NameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TypeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents LocalTree As System.Windows.Forms.TreeView
    Friend WithEvents ItemList As System.Windows.Forms.ListView
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MoveToBottomButton As System.Windows.Forms.Button
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents SectionSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents ItemGrid As System.Windows.Forms.DataGridView
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripTitle As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ReloadButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddSelectedButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents LocationPanel As System.Windows.Forms.Panel
    Friend WithEvents LocationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LocationLabel As System.Windows.Forms.Label
    Friend WithEvents RemoteTree As DestinationTrees.RemoteTreeView
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents SelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LegacySortKeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LegacyNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LegacyCommentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LegacyModifiedColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LegacySizeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelectColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SortKeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CommentColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ModifiedColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SizeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PermissionButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents BrowseLocationButton As System.Windows.Forms.Button
End Class
End Namespace
