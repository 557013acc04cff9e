Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectItemsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectItemsDialog))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SourceViewList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SourceViewOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DestinationViewOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DestinationViewList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SourceTreeView = New Pelvera.SharePoint.Remoting.UI.SPFolderTree()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DestinationTreeView = New Pelvera.SharePoint.Remoting.UI.SPFolderTree()
        Me.SourceViewPage = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.NextToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.BackToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.CountToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.NextToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.SourceToolStrip = New System.Windows.Forms.ToolStrip()
        Me.SourceBrowseLevelOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SourceFoldersOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceFilesOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceFoldersAndFilesOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshSourceButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SourceItemsCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SourceUpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SourceHomeToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SourceConnectedSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceRootSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchResultsTabPage = New System.Windows.Forms.TabPage()
        Me.SearchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.SourceNextButton = New System.Windows.Forms.ToolStripButton()
        Me.SourcePageCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SourcePageCountTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.SourceBackButton = New System.Windows.Forms.ToolStripButton()
        Me.lblSourceSearchResultsCount = New System.Windows.Forms.ToolStripLabel()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.ExportItemsPanel = New System.Windows.Forms.Panel()
        Me.ExportItemsGrid = New System.Windows.Forms.DataGridView()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeleteColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.SourceTitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceListUrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Contains = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.Traversal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.btnRemoveAll = New System.Windows.Forms.ToolStripButton()
        Me.btnRemove = New System.Windows.Forms.ToolStripButton()
        Me.OrderingPanel = New System.Windows.Forms.Panel()
        Me.MoveLastButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.DestinationGoToToolStrip = New System.Windows.Forms.ToolStrip()
        Me.DestinationBrowseLevelOption = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DestinationFoldersOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationFilesOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationFoldersAndFilesOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshDestinationButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DestinationItemsCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DestinationUpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DestinationHomeToolStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.DestinationConnectedSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationRootSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationSearchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.DestinationNextButton = New System.Windows.Forms.ToolStripButton()
        Me.DestinationPageCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DestinationPageCountTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.DestinationBackButton = New System.Windows.Forms.ToolStripButton()
        Me.lblSourceDestResultsCount = New System.Windows.Forms.ToolStripLabel()
        Me.BackGroundPanel = New System.Windows.Forms.Panel()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourcePanel.SuspendLayout
        CType(Me.SourceSplitContainer,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SourceSplitContainer.Panel1.SuspendLayout
        Me.SourceSplitContainer.Panel2.SuspendLayout
        Me.SourceSplitContainer.SuspendLayout
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer1.Panel1.SuspendLayout
        Me.SplitContainer1.Panel2.SuspendLayout
        Me.SplitContainer1.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.NextToolStrip.SuspendLayout
        Me.SourceToolStrip.SuspendLayout
        Me.TitlePanel.SuspendLayout
        Me.DestinationPanel.SuspendLayout
        Me.ExportItemsPanel.SuspendLayout
        CType(Me.ExportItemsGrid,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ToolStrip1.SuspendLayout
        Me.OrderingPanel.SuspendLayout
        Me.DestinationGoToToolStrip.SuspendLayout
        Me.DestinationSearchToolStrip.SuspendLayout
        Me.BackGroundPanel.SuspendLayout
        Me.SuspendLayout
        '
        'SourceViewList
        '
        Me.SourceViewList.Name = "SourceViewList"
        Me.SourceViewList.OwnerItem = Me.SourceViewOptions
        Me.SourceViewList.Size = New System.Drawing.Size(61, 4)
        '
        'SourceViewOptions
        '
        Me.SourceViewOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceViewOptions.DropDown = Me.SourceViewList
        Me.SourceViewOptions.Image = CType(resources.GetObject("SourceViewOptions.Image"),System.Drawing.Image)
        Me.SourceViewOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceViewOptions.Name = "SourceViewOptions"
        Me.SourceViewOptions.Size = New System.Drawing.Size(87, 22)
        Me.SourceViewOptions.Text = "View Options"
        Me.SourceViewOptions.Visible = false
        '
        'DestinationViewOptions
        '
        Me.DestinationViewOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationViewOptions.DropDown = Me.DestinationViewList
        Me.DestinationViewOptions.Image = CType(resources.GetObject("DestinationViewOptions.Image"),System.Drawing.Image)
        Me.DestinationViewOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationViewOptions.Name = "DestinationViewOptions"
        Me.DestinationViewOptions.Size = New System.Drawing.Size(87, 22)
        Me.DestinationViewOptions.Text = "View Options"
        '
        'DestinationViewList
        '
        Me.DestinationViewList.Name = "SourceViewList"
        Me.DestinationViewList.OwnerItem = Me.DestinationViewOptions
        Me.DestinationViewList.Size = New System.Drawing.Size(61, 4)
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(800, 633)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = true
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, "")
        Me.ButtonImageList.Images.SetKeyName(1, "")
        Me.ButtonImageList.Images.SetKeyName(2, "")
        Me.ButtonImageList.Images.SetKeyName(3, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(719, 633)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = true
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.AddButton.Image = CType(resources.GetObject("AddButton.Image"),System.Drawing.Image)
        Me.AddButton.Location = New System.Drawing.Point(0, 166)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(42, 42)
        Me.AddButton.TabIndex = 8
        Me.AddButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddButton.UseVisualStyleBackColor = true
        '
        'TitleLabel
        '
        Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TitleLabel.Location = New System.Drawing.Point(4, 4)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(882, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = resources.GetString("TitleLabel.Text")
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceSplitContainer)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Location = New System.Drawing.Point(0, 38)
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(890, 385)
        Me.SourcePanel.TabIndex = 1
        '
        'SourceSplitContainer
        '
        Me.SourceSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SourceSplitContainer.Name = "SourceSplitContainer"
        '
        'SourceSplitContainer.Panel1
        '
        Me.SourceSplitContainer.Panel1.Controls.Add(Me.SourceTreeView)
        '
        'SourceSplitContainer.Panel2
        '
        Me.SourceSplitContainer.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SourceSplitContainer.Size = New System.Drawing.Size(886, 385)
        Me.SourceSplitContainer.SplitterDistance = 418
        Me.SourceSplitContainer.TabIndex = 0
        '
        'SourceTreeView
        '
        Me.SourceTreeView.SelectedUrl = ""
        Me.SourceTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTreeView.ImageKey = ""
        Me.SourceTreeView.ShowFiles = false
        Me.SourceTreeView.Location = New System.Drawing.Point(0, 0)
        Me.SourceTreeView.Name = "SourceTreeView"
        Me.SourceTreeView.ListItemPosition = Nothing
        Me.SourceTreeView.PageIndex = 0
        Me.SourceTreeView.SearchText = ""
        Me.SourceTreeView.RequestManager = Nothing
        Me.SourceTreeView.TopLevelSiteUrl = Nothing
        Me.SourceTreeView.SelectedDirectory = Nothing
        Me.SourceTreeView.Size = New System.Drawing.Size(418, 385)
        Me.SourceTreeView.TabIndex = 0
        Me.SourceTreeView.UseCheckBoxes = true
        Me.SourceTreeView.PathSeparator = "/"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.AddButton)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DestinationTreeView)
        Me.SplitContainer1.Size = New System.Drawing.Size(464, 385)
        Me.SplitContainer1.SplitterDistance = 42
        Me.SplitContainer1.TabIndex = 1
        '
        'DestinationTreeView
        '
        Me.DestinationTreeView.SelectedUrl = ""
        Me.DestinationTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationTreeView.ImageKey = ""
        Me.DestinationTreeView.ShowFiles = false
        Me.DestinationTreeView.Location = New System.Drawing.Point(0, 0)
        Me.DestinationTreeView.Name = "DestinationTreeView"
        Me.DestinationTreeView.ListItemPosition = Nothing
        Me.DestinationTreeView.PageIndex = 0
        Me.DestinationTreeView.SearchText = ""
        Me.DestinationTreeView.RequestManager = Nothing
        Me.DestinationTreeView.TopLevelSiteUrl = Nothing
        Me.DestinationTreeView.SelectedDirectory = Nothing
        Me.DestinationTreeView.Size = New System.Drawing.Size(418, 385)
        Me.DestinationTreeView.TabIndex = 0
        Me.DestinationTreeView.UseCheckBoxes = true
        Me.DestinationTreeView.PathSeparator = "/"
        '
        'SourceViewPage
        '
        Me.SourceViewPage.Location = New System.Drawing.Point(0, 0)
        Me.SourceViewPage.Name = "SourceViewPage"
        Me.SourceViewPage.Size = New System.Drawing.Size(200, 100)
        Me.SourceViewPage.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 100)
        Me.Panel2.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NextToolStrip)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 187)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(623, 25)
        Me.Panel1.TabIndex = 12
        '
        'NextToolStrip
        '
        Me.NextToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NextToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.NextToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.BackToolStripButton, Me.CountToolStripLabel, Me.NextToolStripButton, Me.ToolStripLabel3})
        Me.NextToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.NextToolStrip.Name = "NextToolStrip"
        Me.NextToolStrip.Size = New System.Drawing.Size(623, 25)
        Me.NextToolStrip.TabIndex = 11
        Me.NextToolStrip.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.AutoSize = false
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(250, 22)
        '
        'BackToolStripButton
        '
        Me.BackToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BackToolStripButton.Enabled = false
        Me.BackToolStripButton.Image = CType(resources.GetObject("BackToolStripButton.Image"),System.Drawing.Image)
        Me.BackToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackToolStripButton.Name = "BackToolStripButton"
        Me.BackToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.BackToolStripButton.Text = "Previous Page"
        Me.BackToolStripButton.Visible = false
        '
        'CountToolStripLabel
        '
        Me.CountToolStripLabel.Name = "CountToolStripLabel"
        Me.CountToolStripLabel.Size = New System.Drawing.Size(30, 22)
        Me.CountToolStripLabel.Text = "1 / 6"
        Me.CountToolStripLabel.Visible = false
        '
        'NextToolStripButton
        '
        Me.NextToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NextToolStripButton.Enabled = false
        Me.NextToolStripButton.Image = CType(resources.GetObject("NextToolStripButton.Image"),System.Drawing.Image)
        Me.NextToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NextToolStripButton.Name = "NextToolStripButton"
        Me.NextToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NextToolStripButton.Visible = false
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.AutoSize = false
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(250, 22)
        '
        'SourceToolStrip
        '
        Me.SourceToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SourceToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceBrowseLevelOptions, Me.SourceViewOptions, Me.RefreshSourceButton, Me.ToolStripSeparator2, Me.SourceItemsCountLabel, Me.SourceUpToolStripButton, Me.SourceHomeToolStripDropDownButton})
        Me.SourceToolStrip.Location = New System.Drawing.Point(0, 2)
        Me.SourceToolStrip.Name = "SourceToolStrip"
        Me.SourceToolStrip.Size = New System.Drawing.Size(623, 25)
        Me.SourceToolStrip.TabIndex = 9
        Me.SourceToolStrip.Text = "ToolStrip1"
        '
        'SourceBrowseLevelOptions
        '
        Me.SourceBrowseLevelOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceBrowseLevelOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceFoldersOnlyOption, Me.SourceFilesOnlyOption, Me.SourceFoldersAndFilesOption})
        Me.SourceBrowseLevelOptions.Image = CType(resources.GetObject("SourceBrowseLevelOptions.Image"),System.Drawing.Image)
        Me.SourceBrowseLevelOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceBrowseLevelOptions.Name = "SourceBrowseLevelOptions"
        Me.SourceBrowseLevelOptions.Size = New System.Drawing.Size(62, 22)
        Me.SourceBrowseLevelOptions.Text = "Show"
        Me.SourceBrowseLevelOptions.Visible = false
        '
        'SourceFoldersOnlyOption
        '
        Me.SourceFoldersOnlyOption.CheckOnClick = true
        Me.SourceFoldersOnlyOption.Name = "SourceFoldersOnlyOption"
        Me.SourceFoldersOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFoldersOnlyOption.Text = "Folders Only"
        '
        'SourceFilesOnlyOption
        '
        Me.SourceFilesOnlyOption.Name = "SourceFilesOnlyOption"
        Me.SourceFilesOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFilesOnlyOption.Text = "Files Only"
        '
        'SourceFoldersAndFilesOption
        '
        Me.SourceFoldersAndFilesOption.Checked = true
        Me.SourceFoldersAndFilesOption.CheckOnClick = true
        Me.SourceFoldersAndFilesOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SourceFoldersAndFilesOption.Name = "SourceFoldersAndFilesOption"
        Me.SourceFoldersAndFilesOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFoldersAndFilesOption.Text = "Folders and Files"
        '
        'RefreshSourceButton
        '
        Me.RefreshSourceButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RefreshSourceButton.Image = CType(resources.GetObject("RefreshSourceButton.Image"),System.Drawing.Image)
        Me.RefreshSourceButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshSourceButton.Name = "RefreshSourceButton"
        Me.RefreshSourceButton.Size = New System.Drawing.Size(66, 22)
        Me.RefreshSourceButton.Text = "Refresh"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'SourceItemsCountLabel
        '
        Me.SourceItemsCountLabel.Name = "SourceItemsCountLabel"
        Me.SourceItemsCountLabel.Size = New System.Drawing.Size(68, 22)
        Me.SourceItemsCountLabel.Text = "Items Count"
        Me.SourceItemsCountLabel.Visible = false
        '
        'SourceUpToolStripButton
        '
        Me.SourceUpToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceUpToolStripButton.Image = CType(resources.GetObject("SourceUpToolStripButton.Image"),System.Drawing.Image)
        Me.SourceUpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceUpToolStripButton.Name = "SourceUpToolStripButton"
        Me.SourceUpToolStripButton.Size = New System.Drawing.Size(42, 22)
        Me.SourceUpToolStripButton.Text = "Up"
        '
        'SourceHomeToolStripDropDownButton
        '
        Me.SourceHomeToolStripDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceHomeToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceConnectedSiteToolStripMenuItem, Me.SourceRootSiteToolStripMenuItem})
        Me.SourceHomeToolStripDropDownButton.Image = CType(resources.GetObject("SourceHomeToolStripDropDownButton.Image"),System.Drawing.Image)
        Me.SourceHomeToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceHomeToolStripDropDownButton.Name = "SourceHomeToolStripDropDownButton"
        Me.SourceHomeToolStripDropDownButton.Size = New System.Drawing.Size(69, 22)
        Me.SourceHomeToolStripDropDownButton.Text = "Home"
        '
        'SourceConnectedSiteToolStripMenuItem
        '
        Me.SourceConnectedSiteToolStripMenuItem.Enabled = false
        Me.SourceConnectedSiteToolStripMenuItem.Name = "SourceConnectedSiteToolStripMenuItem"
        Me.SourceConnectedSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SourceConnectedSiteToolStripMenuItem.Text = "ConnectedSite..."
        '
        'SourceRootSiteToolStripMenuItem
        '
        Me.SourceRootSiteToolStripMenuItem.Enabled = false
        Me.SourceRootSiteToolStripMenuItem.Name = "SourceRootSiteToolStripMenuItem"
        Me.SourceRootSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SourceRootSiteToolStripMenuItem.Text = "Root Site..."
        '
        'SearchResultsTabPage
        '
        Me.SearchResultsTabPage.Location = New System.Drawing.Point(0, 0)
        Me.SearchResultsTabPage.Name = "SearchResultsTabPage"
        Me.SearchResultsTabPage.Size = New System.Drawing.Size(200, 100)
        Me.SearchResultsTabPage.TabIndex = 0
        '
        'SearchToolStrip
        '
        Me.SearchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.SearchToolStrip.Name = "SearchToolStrip"
        Me.SearchToolStrip.Size = New System.Drawing.Size(100, 25)
        Me.SearchToolStrip.TabIndex = 0
        '
        'SourceNextButton
        '
        Me.SourceNextButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceNextButton.Enabled = false
        Me.SourceNextButton.Image = CType(resources.GetObject("SourceNextButton.Image"),System.Drawing.Image)
        Me.SourceNextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceNextButton.Name = "SourceNextButton"
        Me.SourceNextButton.Size = New System.Drawing.Size(51, 22)
        Me.SourceNextButton.Text = "Next"
        Me.SourceNextButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SourcePageCountLabel
        '
        Me.SourcePageCountLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourcePageCountLabel.Name = "SourcePageCountLabel"
        Me.SourcePageCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'SourcePageCountTextBox
        '
        Me.SourcePageCountTextBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourcePageCountTextBox.AutoSize = false
        Me.SourcePageCountTextBox.Enabled = false
        Me.SourcePageCountTextBox.Name = "SourcePageCountTextBox"
        Me.SourcePageCountTextBox.Size = New System.Drawing.Size(75, 25)
        '
        'SourceBackButton
        '
        Me.SourceBackButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceBackButton.Enabled = false
        Me.SourceBackButton.Image = CType(resources.GetObject("SourceBackButton.Image"),System.Drawing.Image)
        Me.SourceBackButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceBackButton.Name = "SourceBackButton"
        Me.SourceBackButton.Size = New System.Drawing.Size(52, 22)
        Me.SourceBackButton.Text = "Back"
        '
        'lblSourceSearchResultsCount
        '
        Me.lblSourceSearchResultsCount.Name = "lblSourceSearchResultsCount"
        Me.lblSourceSearchResultsCount.Size = New System.Drawing.Size(13, 22)
        Me.lblSourceSearchResultsCount.Text = "0"
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.TitlePanel.Size = New System.Drawing.Size(890, 38)
        Me.TitlePanel.TabIndex = 0
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Controls.Add(Me.ExportItemsPanel)
        Me.DestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationPanel.Name = "DestinationPanel"
        Me.DestinationPanel.Size = New System.Drawing.Size(886, 206)
        Me.DestinationPanel.TabIndex = 2
        '
        'ExportItemsPanel
        '
        Me.ExportItemsPanel.Controls.Add(Me.ExportItemsGrid)
        Me.ExportItemsPanel.Controls.Add(Me.ToolStrip1)
        Me.ExportItemsPanel.Controls.Add(Me.OrderingPanel)
        Me.ExportItemsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExportItemsPanel.Location = New System.Drawing.Point(0, 0)
        Me.ExportItemsPanel.Name = "ExportItemsPanel"
        Me.ExportItemsPanel.Size = New System.Drawing.Size(886, 206)
        Me.ExportItemsPanel.TabIndex = 1
        '
        'ExportItemsGrid
        '
        Me.ExportItemsGrid.AllowUserToAddRows = false
        Me.ExportItemsGrid.AllowUserToDeleteRows = false
        Me.ExportItemsGrid.AllowUserToResizeRows = false
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ExportItemsGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ExportItemsGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.ExportItemsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ExportItemsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.DeleteColumn, Me.SourceTitleColumn, Me.SourceDataGridViewColumn, Me.DestinationDataGridViewColumn, Me.SourceListUrlColumn, Me.GroupIDColumn, Me.Contains, Me.Traversal})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ExportItemsGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.ExportItemsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExportItemsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ExportItemsGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ExportItemsGrid.Location = New System.Drawing.Point(0, 25)
        Me.ExportItemsGrid.MultiSelect = false
        Me.ExportItemsGrid.Name = "ExportItemsGrid"
        Me.ExportItemsGrid.ReadOnly = true
        Me.ExportItemsGrid.RowHeadersVisible = false
        Me.ExportItemsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ExportItemsGrid.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.ExportItemsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ExportItemsGrid.Size = New System.Drawing.Size(856, 181)
        Me.ExportItemsGrid.StandardTab = true
        Me.ExportItemsGrid.TabIndex = 1
        '
        'SNo
        '
        Me.SNo.DataPropertyName = "SNo"
        Me.SNo.HeaderText = "SNo"
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = true
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = false
        '
        'DeleteColumn
        '
        Me.DeleteColumn.HeaderText = ""
        Me.DeleteColumn.Image = CType(resources.GetObject("DeleteColumn.Image"),System.Drawing.Image)
        Me.DeleteColumn.Name = "DeleteColumn"
        Me.DeleteColumn.ReadOnly = true
        Me.DeleteColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteColumn.Width = 34
        '
        'SourceTitleColumn
        '
        Me.SourceTitleColumn.DataPropertyName = "SourceTitle"
        Me.SourceTitleColumn.HeaderText = "SourceTitle"
        Me.SourceTitleColumn.Name = "SourceTitleColumn"
        Me.SourceTitleColumn.ReadOnly = true
        Me.SourceTitleColumn.Visible = false
        '
        'SourceDataGridViewColumn
        '
        Me.SourceDataGridViewColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SourceDataGridViewColumn.DataPropertyName = "SourcePath"
        Me.SourceDataGridViewColumn.HeaderText = "Source"
        Me.SourceDataGridViewColumn.Name = "SourceDataGridViewColumn"
        Me.SourceDataGridViewColumn.ReadOnly = true
        Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DestinationDataGridViewColumn.DataPropertyName = "DestinationPath"
        Me.DestinationDataGridViewColumn.HeaderText = "Destination"
        Me.DestinationDataGridViewColumn.Name = "DestinationDataGridViewColumn"
        Me.DestinationDataGridViewColumn.ReadOnly = true
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SourceListUrlColumn
        '
        Me.SourceListUrlColumn.DataPropertyName = "SourceListUrl"
        Me.SourceListUrlColumn.HeaderText = "SourceListUrl"
        Me.SourceListUrlColumn.Name = "SourceListUrlColumn"
        Me.SourceListUrlColumn.ReadOnly = true
        Me.SourceListUrlColumn.Visible = false
        '
        'GroupIDColumn
        '
        Me.GroupIDColumn.DataPropertyName = "GroupID"
        Me.GroupIDColumn.HeaderText = "GroupID"
        Me.GroupIDColumn.Name = "GroupIDColumn"
        Me.GroupIDColumn.ReadOnly = true
        Me.GroupIDColumn.Visible = false
        '
        'Contains
        '
        Me.Contains.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Contains.DataPropertyName = "Contains"
        Me.Contains.HeaderText = "Contains"
        Me.Contains.Name = "Contains"
        Me.Contains.ReadOnly = true
        Me.Contains.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Contains.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'Traversal
        '
        Me.Traversal.DataPropertyName = "Traversal"
        Me.Traversal.HeaderText = "Traversal"
        Me.Traversal.Name = "Traversal"
        Me.Traversal.ReadOnly = true
        Me.Traversal.Visible = false
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.btnRemoveAll, Me.btnRemove})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.[System]
        Me.ToolStrip1.Size = New System.Drawing.Size(856, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(139, 22)
        Me.ToolStripLabel1.Text = "Items to be exported"
        Me.ToolStripLabel1.Visible = false
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemoveAll.Image = CType(resources.GetObject("btnRemoveAll.Image"),System.Drawing.Image)
        Me.btnRemoveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(87, 22)
        Me.btnRemoveAll.Text = "Remove All"
        '
        'btnRemove
        '
        Me.btnRemove.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"),System.Drawing.Image)
        Me.btnRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(70, 22)
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.Visible = false
        '
        'OrderingPanel
        '
        Me.OrderingPanel.Controls.Add(Me.MoveLastButton)
        Me.OrderingPanel.Controls.Add(Me.MoveDownButton)
        Me.OrderingPanel.Controls.Add(Me.MoveUpButton)
        Me.OrderingPanel.Controls.Add(Me.MoveTopButton)
        Me.OrderingPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.OrderingPanel.Location = New System.Drawing.Point(856, 0)
        Me.OrderingPanel.Name = "OrderingPanel"
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 206)
        Me.OrderingPanel.TabIndex = 2
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = false
        Me.MoveLastButton.ImageIndex = 3
        Me.MoveLastButton.ImageList = Me.ButtonImageList
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 116)
        Me.MoveLastButton.Name = "MoveLastButton"
        Me.MoveLastButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveLastButton.TabIndex = 3
        Me.MoveLastButton.UseVisualStyleBackColor = true
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = false
        Me.MoveDownButton.ImageIndex = 2
        Me.MoveDownButton.ImageList = Me.ButtonImageList
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 86)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = true
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = false
        Me.MoveUpButton.ImageIndex = 1
        Me.MoveUpButton.ImageList = Me.ButtonImageList
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 56)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = true
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = false
        Me.MoveTopButton.ImageIndex = 0
        Me.MoveTopButton.ImageList = Me.ButtonImageList
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 26)
        Me.MoveTopButton.Name = "MoveTopButton"
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = true
        '
        'DestinationGoToToolStrip
        '
        Me.DestinationGoToToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DestinationGoToToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DestinationBrowseLevelOption, Me.DestinationViewOptions, Me.RefreshDestinationButton, Me.ToolStripSeparator3, Me.DestinationItemsCountLabel, Me.DestinationUpToolStripButton, Me.DestinationHomeToolStripDropDownButton})
        Me.DestinationGoToToolStrip.Location = New System.Drawing.Point(0, 2)
        Me.DestinationGoToToolStrip.Name = "DestinationGoToToolStrip"
        Me.DestinationGoToToolStrip.Size = New System.Drawing.Size(624, 25)
        Me.DestinationGoToToolStrip.TabIndex = 9
        Me.DestinationGoToToolStrip.Text = "ToolStrip1"
        '
        'DestinationBrowseLevelOption
        '
        Me.DestinationBrowseLevelOption.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationBrowseLevelOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DestinationFoldersOnlyOption, Me.DestinationFilesOnlyOption, Me.DestinationFoldersAndFilesOption})
        Me.DestinationBrowseLevelOption.Image = CType(resources.GetObject("DestinationBrowseLevelOption.Image"),System.Drawing.Image)
        Me.DestinationBrowseLevelOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationBrowseLevelOption.Name = "DestinationBrowseLevelOption"
        Me.DestinationBrowseLevelOption.Size = New System.Drawing.Size(62, 22)
        Me.DestinationBrowseLevelOption.Text = "Show"
        '
        'DestinationFoldersOnlyOption
        '
        Me.DestinationFoldersOnlyOption.CheckOnClick = true
        Me.DestinationFoldersOnlyOption.Name = "DestinationFoldersOnlyOption"
        Me.DestinationFoldersOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.DestinationFoldersOnlyOption.Text = "Folders Only"
        '
        'DestinationFilesOnlyOption
        '
        Me.DestinationFilesOnlyOption.Name = "DestinationFilesOnlyOption"
        Me.DestinationFilesOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.DestinationFilesOnlyOption.Text = "Files Only"
        '
        'DestinationFoldersAndFilesOption
        '
        Me.DestinationFoldersAndFilesOption.Checked = true
        Me.DestinationFoldersAndFilesOption.CheckOnClick = true
        Me.DestinationFoldersAndFilesOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DestinationFoldersAndFilesOption.Name = "DestinationFoldersAndFilesOption"
        Me.DestinationFoldersAndFilesOption.Size = New System.Drawing.Size(168, 22)
        Me.DestinationFoldersAndFilesOption.Text = "Folders and Files"
        '
        'RefreshDestinationButton
        '
        Me.RefreshDestinationButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RefreshDestinationButton.Image = CType(resources.GetObject("RefreshDestinationButton.Image"),System.Drawing.Image)
        Me.RefreshDestinationButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshDestinationButton.Name = "RefreshDestinationButton"
        Me.RefreshDestinationButton.Size = New System.Drawing.Size(66, 22)
        Me.RefreshDestinationButton.Text = "Refresh"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'DestinationItemsCountLabel
        '
        Me.DestinationItemsCountLabel.Name = "DestinationItemsCountLabel"
        Me.DestinationItemsCountLabel.Size = New System.Drawing.Size(68, 22)
        Me.DestinationItemsCountLabel.Text = "Items Count"
        '
        'DestinationUpToolStripButton
        '
        Me.DestinationUpToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationUpToolStripButton.Image = CType(resources.GetObject("DestinationUpToolStripButton.Image"),System.Drawing.Image)
        Me.DestinationUpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationUpToolStripButton.Name = "DestinationUpToolStripButton"
        Me.DestinationUpToolStripButton.Size = New System.Drawing.Size(42, 22)
        Me.DestinationUpToolStripButton.Text = "Up"
        '
        'DestinationHomeToolStripDropDownButton
        '
        Me.DestinationHomeToolStripDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationHomeToolStripDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DestinationConnectedSiteToolStripMenuItem, Me.DestinationRootSiteToolStripMenuItem})
        Me.DestinationHomeToolStripDropDownButton.Image = CType(resources.GetObject("DestinationHomeToolStripDropDownButton.Image"),System.Drawing.Image)
        Me.DestinationHomeToolStripDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationHomeToolStripDropDownButton.Name = "DestinationHomeToolStripDropDownButton"
        Me.DestinationHomeToolStripDropDownButton.Size = New System.Drawing.Size(69, 22)
        Me.DestinationHomeToolStripDropDownButton.Text = "Home"
        '
        'DestinationConnectedSiteToolStripMenuItem
        '
        Me.DestinationConnectedSiteToolStripMenuItem.Enabled = false
        Me.DestinationConnectedSiteToolStripMenuItem.Name = "DestinationConnectedSiteToolStripMenuItem"
        Me.DestinationConnectedSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.DestinationConnectedSiteToolStripMenuItem.Text = "ConnectedSite..."
        '
        'DestinationRootSiteToolStripMenuItem
        '
        Me.DestinationRootSiteToolStripMenuItem.Enabled = false
        Me.DestinationRootSiteToolStripMenuItem.Name = "DestinationRootSiteToolStripMenuItem"
        Me.DestinationRootSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.DestinationRootSiteToolStripMenuItem.Text = "Root Site..."
        '
        'DestinationSearchToolStrip
        '
        Me.DestinationSearchToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DestinationSearchToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DestinationNextButton, Me.DestinationPageCountLabel, Me.DestinationPageCountTextBox, Me.DestinationBackButton, Me.lblSourceDestResultsCount})
        Me.DestinationSearchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.DestinationSearchToolStrip.Name = "DestinationSearchToolStrip"
        Me.DestinationSearchToolStrip.Size = New System.Drawing.Size(626, 25)
        Me.DestinationSearchToolStrip.TabIndex = 6
        Me.DestinationSearchToolStrip.Text = "ToolStrip1"
        '
        'DestinationNextButton
        '
        Me.DestinationNextButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationNextButton.Enabled = false
        Me.DestinationNextButton.Image = CType(resources.GetObject("DestinationNextButton.Image"),System.Drawing.Image)
        Me.DestinationNextButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationNextButton.Name = "DestinationNextButton"
        Me.DestinationNextButton.Size = New System.Drawing.Size(51, 22)
        Me.DestinationNextButton.Text = "Next"
        Me.DestinationNextButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'DestinationPageCountLabel
        '
        Me.DestinationPageCountLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationPageCountLabel.Name = "DestinationPageCountLabel"
        Me.DestinationPageCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'DestinationPageCountTextBox
        '
        Me.DestinationPageCountTextBox.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationPageCountTextBox.AutoSize = false
        Me.DestinationPageCountTextBox.Enabled = false
        Me.DestinationPageCountTextBox.Name = "DestinationPageCountTextBox"
        Me.DestinationPageCountTextBox.Size = New System.Drawing.Size(75, 25)
        '
        'DestinationBackButton
        '
        Me.DestinationBackButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DestinationBackButton.Enabled = false
        Me.DestinationBackButton.Image = CType(resources.GetObject("DestinationBackButton.Image"),System.Drawing.Image)
        Me.DestinationBackButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DestinationBackButton.Name = "DestinationBackButton"
        Me.DestinationBackButton.Size = New System.Drawing.Size(52, 22)
        Me.DestinationBackButton.Text = "Back"
        '
        'lblSourceDestResultsCount
        '
        Me.lblSourceDestResultsCount.Name = "lblSourceDestResultsCount"
        Me.lblSourceDestResultsCount.Size = New System.Drawing.Size(13, 22)
        Me.lblSourceDestResultsCount.Text = "0"
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.DestinationPanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 423)
        Me.BackGroundPanel.Name = "BackGroundPanel"
        Me.BackGroundPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.BackGroundPanel.Size = New System.Drawing.Size(890, 206)
        Me.BackGroundPanel.TabIndex = 3
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.DisplayIndex = 0
        Me.ColumnHeader1.Text = "Title"
        Me.ColumnHeader1.Width = 317
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Title"
        Me.ColumnHeader2.Width = 367
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.DisplayIndex = 0
        Me.ColumnHeader4.Text = "Title"
        Me.ColumnHeader4.Width = 200
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "SNo"
        Me.DataGridViewTextBoxColumn1.HeaderText = "SNo"
        Me.DataGridViewTextBoxColumn1.Name = "SNo"
        Me.DataGridViewTextBoxColumn1.ReadOnly = true
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = false
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "SourcePath"
        Me.DataGridViewTextBoxColumn2.HeaderText = "SourcePath"
        Me.DataGridViewTextBoxColumn2.Name = "SourcePath"
        Me.DataGridViewTextBoxColumn2.ReadOnly = true
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Visible = false
        Me.DataGridViewTextBoxColumn2.Width = 300
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "SourceTitle"
        Me.DataGridViewTextBoxColumn3.HeaderText = "SourceTitle"
        Me.DataGridViewTextBoxColumn3.Name = "SourceTitle"
        Me.DataGridViewTextBoxColumn3.ReadOnly = true
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 300
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "DestinationPath"
        Me.DataGridViewTextBoxColumn4.HeaderText = "DestinationPath"
        Me.DataGridViewTextBoxColumn4.Name = "DestinationPath"
        Me.DataGridViewTextBoxColumn4.ReadOnly = true
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 300
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "SourceListUrl"
        Me.DataGridViewTextBoxColumn5.HeaderText = "SourceListUrl"
        Me.DataGridViewTextBoxColumn5.Name = "SourceListUrl"
        Me.DataGridViewTextBoxColumn5.ReadOnly = true
        Me.DataGridViewTextBoxColumn5.Visible = false
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "SPItemUrl"
        Me.DataGridViewTextBoxColumn6.HeaderText = "SPItemUrl"
        Me.DataGridViewTextBoxColumn6.Name = "SPItemUrl"
        Me.DataGridViewTextBoxColumn6.ReadOnly = true
        Me.DataGridViewTextBoxColumn6.Visible = false
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "Traversal"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Traversal"
        Me.DataGridViewTextBoxColumn7.Name = "Traversal"
        Me.DataGridViewTextBoxColumn7.ReadOnly = true
        Me.DataGridViewTextBoxColumn7.Visible = false
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "SPFileName"
        Me.DataGridViewTextBoxColumn8.HeaderText = "SPFileName"
        Me.DataGridViewTextBoxColumn8.Name = "SPFileName"
        Me.DataGridViewTextBoxColumn8.ReadOnly = true
        Me.DataGridViewTextBoxColumn8.Visible = false
        Me.DataGridViewTextBoxColumn8.Width = 150
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "SPFilePath"
        Me.DataGridViewTextBoxColumn9.HeaderText = "SPFilePath"
        Me.DataGridViewTextBoxColumn9.Name = "SPFilePath"
        Me.DataGridViewTextBoxColumn9.ReadOnly = true
        Me.DataGridViewTextBoxColumn9.Visible = false
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "WindowsFile"
        Me.DataGridViewTextBoxColumn10.HeaderText = "WindowsFileName"
        Me.DataGridViewTextBoxColumn10.Name = "WindowsFile"
        Me.DataGridViewTextBoxColumn10.ReadOnly = true
        Me.DataGridViewTextBoxColumn10.Visible = false
        Me.DataGridViewTextBoxColumn10.Width = 150
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.DataPropertyName = "WindowsFile"
        Me.DataGridViewTextBoxColumn11.HeaderText = "WindowsFileName"
        Me.DataGridViewTextBoxColumn11.Name = "WindowsFileName"
        Me.DataGridViewTextBoxColumn11.ReadOnly = true
        Me.DataGridViewTextBoxColumn11.Visible = false
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.DataPropertyName = "Status"
        Me.DataGridViewTextBoxColumn12.HeaderText = "Status"
        Me.DataGridViewTextBoxColumn12.Name = "Status"
        Me.DataGridViewTextBoxColumn12.ReadOnly = true
        Me.DataGridViewTextBoxColumn12.Visible = false
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "Error"
        Me.DataGridViewTextBoxColumn13.HeaderText = "Error"
        Me.DataGridViewTextBoxColumn13.Name = "Error"
        Me.DataGridViewTextBoxColumn13.ReadOnly = true
        Me.DataGridViewTextBoxColumn13.Visible = false
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.DataPropertyName = "SourcePath"
        Me.DataGridViewTextBoxColumn14.HeaderText = "Items To be Migrated"
        Me.DataGridViewTextBoxColumn14.Name = "ItemPath"
        Me.DataGridViewTextBoxColumn14.ReadOnly = true
        Me.DataGridViewTextBoxColumn14.Visible = false
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.DataPropertyName = "SourceTitle"
        Me.DataGridViewTextBoxColumn15.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn15.Name = "SourceTitleColumn"
        Me.DataGridViewTextBoxColumn15.ReadOnly = true
        Me.DataGridViewTextBoxColumn15.Visible = false
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.DataPropertyName = "DestinationPath"
        Me.DataGridViewTextBoxColumn16.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn16.Name = "DestinationPathColumn"
        Me.DataGridViewTextBoxColumn16.ReadOnly = true
        Me.DataGridViewTextBoxColumn16.Visible = false
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.DataPropertyName = "SourceListUrl"
        Me.DataGridViewTextBoxColumn17.HeaderText = "SourceListUrl"
        Me.DataGridViewTextBoxColumn17.Name = "SourceListUrlColumn"
        Me.DataGridViewTextBoxColumn17.ReadOnly = true
        Me.DataGridViewTextBoxColumn17.Visible = false
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.DataPropertyName = "SourcePath"
        Me.DataGridViewTextBoxColumn18.HeaderText = "Items To be Migrated"
        Me.DataGridViewTextBoxColumn18.Name = "ItemPathColumn"
        Me.DataGridViewTextBoxColumn18.Visible = false
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.DataPropertyName = "SourceTitle"
        Me.DataGridViewTextBoxColumn19.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn19.Name = "SourceTitleColumn"
        Me.DataGridViewTextBoxColumn19.Visible = false
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.DataPropertyName = "DestinationPath"
        Me.DataGridViewTextBoxColumn20.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn20.Name = "DestinationPathColumn"
        Me.DataGridViewTextBoxColumn20.Visible = false
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.DataPropertyName = "SourceListUrl"
        Me.DataGridViewTextBoxColumn21.HeaderText = "SourceListUrl"
        Me.DataGridViewTextBoxColumn21.Name = "SourceListUrlColumn"
        Me.DataGridViewTextBoxColumn21.Visible = false
        '
        'SelectItemsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(890, 664)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.BackGroundPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = "SelectItemsDialog"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add to Migrate"
        Me.SourcePanel.ResumeLayout(false)
        Me.SourceSplitContainer.Panel1.ResumeLayout(false)
        Me.SourceSplitContainer.Panel2.ResumeLayout(false)
        CType(Me.SourceSplitContainer,System.ComponentModel.ISupportInitialize).EndInit
        Me.SourceSplitContainer.ResumeLayout(false)
        Me.SplitContainer1.Panel1.ResumeLayout(false)
        Me.SplitContainer1.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer1.ResumeLayout(false)
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.NextToolStrip.ResumeLayout(false)
        Me.NextToolStrip.PerformLayout
        Me.SourceToolStrip.ResumeLayout(false)
        Me.SourceToolStrip.PerformLayout
        Me.TitlePanel.ResumeLayout(false)
        Me.DestinationPanel.ResumeLayout(false)
        Me.ExportItemsPanel.ResumeLayout(false)
        Me.ExportItemsPanel.PerformLayout
        CType(Me.ExportItemsGrid,System.ComponentModel.ISupportInitialize).EndInit
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.OrderingPanel.ResumeLayout(false)
        Me.DestinationGoToToolStrip.ResumeLayout(false)
        Me.DestinationGoToToolStrip.PerformLayout
        Me.DestinationSearchToolStrip.ResumeLayout(false)
        Me.DestinationSearchToolStrip.PerformLayout
        Me.BackGroundPanel.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents SourceViewPage As System.Windows.Forms.TabPage
    Friend WithEvents SourceViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DestinationViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SourceToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SourceBrowseLevelOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SourceFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshSourceButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SourceItemsCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourceHomeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SourceConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceRootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationViewOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DestinationGoToToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents DestinationBrowseLevelOption As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DestinationFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshDestinationButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DestinationItemsCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DestinationUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DestinationHomeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DestinationConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationRootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SearchToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SourceNextButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourcePageCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourcePageCountTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SourceBackButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DestinationSearchToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents DestinationNextButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DestinationPageCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DestinationPageCountTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DestinationBackButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSourceSearchResultsCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblSourceDestResultsCount As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceViewOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NextToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BackToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CountToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents NextToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceTreeView As Pelvera.SharePoint.Remoting.UI.SPFolderTree
    Friend WithEvents DestinationTreeView As Pelvera.SharePoint.Remoting.UI.SPFolderTree
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ExportItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeleteColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents SourceTitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceListUrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupIDColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Contains As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents Traversal As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
