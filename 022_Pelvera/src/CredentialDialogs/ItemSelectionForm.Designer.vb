Namespace CredentialDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemSelectionForm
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
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemSelectionForm))
        Dim ToolStrip2 As System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.SourceWebTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ListDropDownMenuButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.LoggedOnUserDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.UserContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.btnListRefresh = New System.Windows.Forms.ToolStripButton()
        Me.SourceViewList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SourceViewOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ListContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DestinationViewList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SourceTreeView = New Pelvera.DocKIT.AllList.UI.ConnectorTree()
        Me.SourceListView = New Pelvera.DocKIT.AllList.UI.ConnectorListView()
        Me.ToolStrip5 = New System.Windows.Forms.ToolStrip()
        Me.SourceViewPage = New System.Windows.Forms.ToolStripLabel()
        Me.SourceBrowseLevelOptions = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SourceFoldersOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceFilesOnlyOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceFoldersAndFilesOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshSourceButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HomeDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ConnectedSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RootSiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceTitlePanel = New System.Windows.Forms.Panel()
        Me.ExploreButton = New System.Windows.Forms.Button()
        Me.FolderUrlTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.SourceDestinationSplitter = New System.Windows.Forms.Splitter()
        Me.DestinationViewPage = New System.Windows.Forms.TabPage()
        Me.DestinationListView = New Pelvera.DocKIT.AllList.UI.ConnectorListView()
        Me.BackGroundPanel = New System.Windows.Forms.Panel()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.DestinationTabControlPanel = New System.Windows.Forms.Panel()
        Me.DestinationTabControl = New System.Windows.Forms.TabControl()
        Me.UpdateItemsPage = New System.Windows.Forms.TabPage()
        Me.UpdateItemsPanel = New System.Windows.Forms.Panel()
        Me.UpdateItemsGrid = New System.Windows.Forms.DataGridView()
        Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TitleDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Action = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.RemoveAllItemsForUpdateButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveItemsForUpdateButton = New System.Windows.Forms.ToolStripButton()
        Me.AddItemsToUpdateButton = New System.Windows.Forms.ToolStripButton()
        Me.ItemToUpdateCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.OrderingPanel = New System.Windows.Forms.Panel()
        Me.MoveLastButton = New System.Windows.Forms.Button()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.MoveTopButton = New System.Windows.Forms.Button()
        Me.DeleteItemsPage = New System.Windows.Forms.TabPage()
        Me.DeleteItemsPanel = New System.Windows.Forms.Panel()
        Me.DeleteItemsGrid = New System.Windows.Forms.DataGridView()
        Me.SNoDelete = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.RemoveAllItemsForDeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveItemsForDeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.AddItemsToDeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.ItemToDeleteCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.SelectItemsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        ToolStrip2 = New System.Windows.Forms.ToolStrip()
        ToolStrip2.SuspendLayout()
        Me.UserContextMenu.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        CType(Me.SourceSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SourceSplitContainer.Panel1.SuspendLayout()
        Me.SourceSplitContainer.Panel2.SuspendLayout()
        Me.SourceSplitContainer.SuspendLayout()
        Me.ToolStrip5.SuspendLayout()
        Me.SourceTitlePanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.BackGroundPanel.SuspendLayout()
        Me.DestinationPanel.SuspendLayout()
        Me.DestinationTabControlPanel.SuspendLayout()
        Me.DestinationTabControl.SuspendLayout()
        Me.UpdateItemsPage.SuspendLayout()
        Me.UpdateItemsPanel.SuspendLayout()
        CType(Me.UpdateItemsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.OrderingPanel.SuspendLayout()
        Me.DeleteItemsPage.SuspendLayout()
        Me.DeleteItemsPanel.SuspendLayout()
        CType(Me.DeleteItemsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip2
        '
        ToolStrip2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ToolStrip2.AutoSize = False
        ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.SourceWebTextBox, Me.ToolStripLabel2, Me.ListDropDownMenuButton, Me.LoggedOnUserDropDownButton, Me.ToolStripLabel4, Me.btnListRefresh})
        ToolStrip2.Location = New System.Drawing.Point(-2, 0)
        ToolStrip2.Name = "ToolStrip2"
        ToolStrip2.Size = New System.Drawing.Size(888, 27)
        ToolStrip2.TabIndex = 9
        ToolStrip2.TabStop = True
        ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(64, 24)
        Me.ToolStripLabel1.Text = "Source:"
        '
        'SourceWebTextBox
        '
        Me.SourceWebTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourceWebTextBox.Enabled = False
        Me.SourceWebTextBox.Name = "SourceWebTextBox"
        Me.SourceWebTextBox.ReadOnly = True
        Me.SourceWebTextBox.Size = New System.Drawing.Size(400, 27)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(31, 24)
        Me.ToolStripLabel2.Text = "List:"
        '
        'ListDropDownMenuButton
        '
        Me.ListDropDownMenuButton.Image = CType(resources.GetObject("ListDropDownMenuButton.Image"), System.Drawing.Image)
        Me.ListDropDownMenuButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ListDropDownMenuButton.Name = "ListDropDownMenuButton"
        Me.ListDropDownMenuButton.Size = New System.Drawing.Size(88, 24)
        Me.ListDropDownMenuButton.Text = "Select List"
        '
        'LoggedOnUserDropDownButton
        '
        Me.LoggedOnUserDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.LoggedOnUserDropDownButton.DropDown = Me.UserContextMenu
        Me.LoggedOnUserDropDownButton.Image = My.Resources.LoginUser
        Me.LoggedOnUserDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoggedOnUserDropDownButton.Name = "LoggedOnUserDropDownButton"
        Me.LoggedOnUserDropDownButton.Size = New System.Drawing.Size(29, 24)
        Me.LoggedOnUserDropDownButton.Visible = False
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem, Me.SignInAsDifferentUserToolStripMenuItem})
        Me.UserContextMenu.Name = "UserContextMenu"
        Me.UserContextMenu.OwnerItem = Me.LoggedOnUserDropDownButton
        Me.UserContextMenu.Size = New System.Drawing.Size(257, 48)
        '
        'SignInAsCurrentlyLoggedOnUserToolStripMenuItem
        '
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Name = "SignInAsCurrentlyLoggedOnUserToolStripMenuItem"
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Text = "Sign in as currently logged on user"
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = "SignInAsDifferentUserToolStripMenuItem"
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = "Sign in as a different user..."
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(28, 24)
        Me.ToolStripLabel4.Text = "List:"
        '
        'btnListRefresh
        '
        Me.btnListRefresh.Image = CType(resources.GetObject("btnListRefresh.Image"), System.Drawing.Image)
        Me.btnListRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnListRefresh.Name = "btnListRefresh"
        Me.btnListRefresh.Size = New System.Drawing.Size(66, 24)
        Me.btnListRefresh.Text = "Refres&h"
        '
        'SourceViewList
        '
        Me.SourceViewList.Name = "SourceViewList"
        Me.SourceViewList.Size = New System.Drawing.Size(61, 4)
        '
        'SourceViewOptions
        '
        Me.SourceViewOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceViewOptions.DropDown = Me.SourceViewList
        Me.SourceViewOptions.Image = My.Resources.Resources.View
        Me.SourceViewOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceViewOptions.Name = "SourceViewOptions"
        Me.SourceViewOptions.Size = New System.Drawing.Size(100, 22)
        Me.SourceViewOptions.Text = "Default view"
        '
        'ListContextMenu
        '
        Me.ListContextMenu.Name = "ListContextMenu"
        Me.ListContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'DestinationViewList
        '
        Me.DestinationViewList.Name = "SourceViewList"
        Me.DestinationViewList.Size = New System.Drawing.Size(61, 4)
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(800, 636)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, "")
        Me.ButtonImageList.Images.SetKeyName(1, "")
        Me.ButtonImageList.Images.SetKeyName(2, "")
        Me.ButtonImageList.Images.SetKeyName(3, "")
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(719, 636)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.SourceSplitContainer)
        Me.SourcePanel.Controls.Add(Me.SourceTitlePanel)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Location = New System.Drawing.Point(0, 28)
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.SourcePanel.Size = New System.Drawing.Size(890, 346)
        Me.SourcePanel.TabIndex = 1
        '
        'SourceSplitContainer
        '
        Me.SourceSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceSplitContainer.Location = New System.Drawing.Point(0, 59)
        Me.SourceSplitContainer.Name = "SourceSplitContainer"
        '
        'SourceSplitContainer.Panel1
        '
        Me.SourceSplitContainer.Panel1.Controls.Add(Me.SourceTreeView)
        Me.SourceSplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(2, 0, 0, 2)
        '
        'SourceSplitContainer.Panel2
        '
        Me.SourceSplitContainer.Panel2.Controls.Add(Me.SourceListView)
        Me.SourceSplitContainer.Panel2.Controls.Add(Me.ToolStrip5)
        Me.SourceSplitContainer.Size = New System.Drawing.Size(886, 287)
        Me.SourceSplitContainer.SplitterDistance = 249
        Me.SourceSplitContainer.TabIndex = 6
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceTreeView.FocusVisible = False
        Me.SourceTreeView.FolderType = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Item
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.IncludeFolders = False
        Me.SourceTreeView.Location = New System.Drawing.Point(2, 0)
        Me.SourceTreeView.Name = "SourceTreeView"
        Me.SourceTreeView.RequestManager = Nothing
        Me.SourceTreeView.RootFolder = Nothing
        Me.SourceTreeView.SearchService = Nothing
        Me.SourceTreeView.SearchServiceType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.SharePoint
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowFiles = True
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.Size = New System.Drawing.Size(247, 285)
        Me.SourceTreeView.Sorted = True
        Me.SourceTreeView.ListView = Me.SourceListView
        Me.SourceTreeView.TabIndex = 0
        Me.SourceTreeView.UseCheckBox = True
        Me.SourceTreeView.ViewListId = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.SourceTreeView.ViewListInfo = Nothing
        '
        'SourceListView
        '
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceListView.HideSelection = False
        Me.SourceListView.Location = New System.Drawing.Point(0, 25)
        Me.SourceListView.Name = "SourceListView"
        Me.SourceListView.ShowFolders = True
        Me.SourceListView.Size = New System.Drawing.Size(633, 262)
        Me.SourceListView.TabIndex = 0
        Me.SourceListView.UseCompatibleStateImageBehavior = False
        Me.SourceListView.View = System.Windows.Forms.View.Details
        '
        'ToolStrip5
        '
        Me.ToolStrip5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceViewPage, Me.SourceBrowseLevelOptions, Me.SourceViewOptions, Me.RefreshSourceButton, Me.ToolStripSeparator1, Me.UpToolStripButton, Me.HomeDropDownButton})
        Me.ToolStrip5.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip5.Name = "ToolStrip5"
        Me.ToolStrip5.Size = New System.Drawing.Size(633, 25)
        Me.ToolStrip5.TabIndex = 0
        Me.ToolStrip5.Text = "ToolStrip5"
        '
        'SourceViewPage
        '
        Me.SourceViewPage.Name = "SourceViewPage"
        Me.SourceViewPage.Size = New System.Drawing.Size(45, 22)
        Me.SourceViewPage.Text = "Folder "
        '
        'SourceBrowseLevelOptions
        '
        Me.SourceBrowseLevelOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SourceBrowseLevelOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SourceFoldersOnlyOption, Me.SourceFilesOnlyOption, Me.SourceFoldersAndFilesOption})
        Me.SourceBrowseLevelOptions.Image = My.Resources.BrowseLevel
        Me.SourceBrowseLevelOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SourceBrowseLevelOptions.Name = "SourceBrowseLevelOptions"
        Me.SourceBrowseLevelOptions.Size = New System.Drawing.Size(29, 22)
        '
        'SourceFoldersOnlyOption
        '
        Me.SourceFoldersOnlyOption.CheckOnClick = True
        Me.SourceFoldersOnlyOption.Name = "SourceFoldersOnlyOption"
        Me.SourceFoldersOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFoldersOnlyOption.Text = "Show Folders Only"
        '
        'SourceFilesOnlyOption
        '
        Me.SourceFilesOnlyOption.Name = "SourceFilesOnlyOption"
        Me.SourceFilesOnlyOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFilesOnlyOption.Text = "Show Files Only"
        '
        'SourceFoldersAndFilesOption
        '
        Me.SourceFoldersAndFilesOption.Checked = True
        Me.SourceFoldersAndFilesOption.CheckOnClick = True
        Me.SourceFoldersAndFilesOption.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SourceFoldersAndFilesOption.Name = "SourceFoldersAndFilesOption"
        Me.SourceFoldersAndFilesOption.Size = New System.Drawing.Size(168, 22)
        Me.SourceFoldersAndFilesOption.Text = "Show Folder ­And Files"
        '
        'RefreshSourceButton
        '
        Me.RefreshSourceButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RefreshSourceButton.Image = My.Resources.Refresh
        Me.RefreshSourceButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshSourceButton.Name = "RefreshSourceButton"
        Me.RefreshSourceButton.Size = New System.Drawing.Size(66, 22)
        Me.RefreshSourceButton.Text = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'UpToolStripButton
        '
        Me.UpToolStripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.UpToolStripButton.Enabled = False
        Me.UpToolStripButton.Image = My.Resources.UpFolder
        Me.UpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UpToolStripButton.Name = "UpToolStripButton"
        Me.UpToolStripButton.Size = New System.Drawing.Size(42, 22)
        Me.UpToolStripButton.Text = "&Up"
        '
        'HomeDropDownButton
        '
        Me.HomeDropDownButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HomeDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectedSiteToolStripMenuItem, Me.RootSiteToolStripMenuItem})
        Me.HomeDropDownButton.Image = My.Resources.Home
        Me.HomeDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HomeDropDownButton.Name = "HomeDropDownButton"
        Me.HomeDropDownButton.Size = New System.Drawing.Size(69, 22)
        Me.HomeDropDownButton.Text = "Home"
        Me.HomeDropDownButton.Visible = False
        '
        'ConnectedSiteToolStripMenuItem
        '
        Me.ConnectedSiteToolStripMenuItem.Name = "ConnectedSiteToolStripMenuItem"
        Me.ConnectedSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ConnectedSiteToolStripMenuItem.Text = "Target site"
        '
        'RootSiteToolStripMenuItem
        '
        Me.RootSiteToolStripMenuItem.Name = "RootSiteToolStripMenuItem"
        Me.RootSiteToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.RootSiteToolStripMenuItem.Text = "Source site"
        '
        'SourceTitlePanel
        '
        Me.SourceTitlePanel.Controls.Add(Me.ExploreButton)
        Me.SourceTitlePanel.Controls.Add(Me.FolderUrlTextBox)
        Me.SourceTitlePanel.Controls.Add(Me.Label1)
        Me.SourceTitlePanel.Controls.Add(ToolStrip2)
        Me.SourceTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceTitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.SourceTitlePanel.Name = "SourceTitlePanel"
        Me.SourceTitlePanel.Size = New System.Drawing.Size(886, 59)
        Me.SourceTitlePanel.TabIndex = 0
        '
        'ExploreButton
        '
        Me.ExploreButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExploreButton.Image = My.Resources.Arrow
        Me.ExploreButton.Location = New System.Drawing.Point(856, 30)
        Me.ExploreButton.Name = "ExploreButton"
        Me.ExploreButton.Size = New System.Drawing.Size(30, 23)
        Me.ExploreButton.TabIndex = 12
        Me.ExploreButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ExploreButton.UseVisualStyleBackColor = True
        '
        'FolderUrlTextBox
        '
        Me.FolderUrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderUrlTextBox.Location = New System.Drawing.Point(61, 31)
        Me.FolderUrlTextBox.Name = "FolderUrlTextBox"
        Me.FolderUrlTextBox.Size = New System.Drawing.Size(792, 21)
        Me.FolderUrlTextBox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "H&yper-:"
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Padding = New System.Windows.Forms.Padding(4, 4, 4, 2)
        Me.TitlePanel.Size = New System.Drawing.Size(890, 28)
        Me.TitlePanel.TabIndex = 0
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(7, 5)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(879, 13)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Title"
        '
        'SourceDestinationSplitter
        '
        Me.SourceDestinationSplitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceDestinationSplitter.Location = New System.Drawing.Point(0, 374)
        Me.SourceDestinationSplitter.MinExtra = 150
        Me.SourceDestinationSplitter.MinSize = 100
        Me.SourceDestinationSplitter.Name = "SourceDestinationSplitter"
        Me.SourceDestinationSplitter.Size = New System.Drawing.Size(890, 3)
        Me.SourceDestinationSplitter.TabIndex = 2
        Me.SourceDestinationSplitter.TabStop = False
        '
        'DestinationViewPage
        '
        Me.DestinationViewPage.Location = New System.Drawing.Point(0, 0)
        Me.DestinationViewPage.Name = "DestinationViewPage"
        Me.DestinationViewPage.Size = New System.Drawing.Size(200, 100)
        Me.DestinationViewPage.TabIndex = 0
        '
        'DestinationListView
        '
        Me.DestinationListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DestinationListView.HideSelection = False
        Me.DestinationListView.Location = New System.Drawing.Point(0, 2)
        Me.DestinationListView.Name = "DestinationListView"
        Me.DestinationListView.ShowFolders = True
        Me.DestinationListView.Size = New System.Drawing.Size(878, 237)
        Me.DestinationListView.TabIndex = 7
        Me.DestinationListView.UseCompatibleStateImageBehavior = False
        Me.DestinationListView.View = System.Windows.Forms.View.Details
        '
        'BackGroundPanel
        '
        Me.BackGroundPanel.Controls.Add(Me.DestinationPanel)
        Me.BackGroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackGroundPanel.Location = New System.Drawing.Point(0, 374)
        Me.BackGroundPanel.Name = "BackGroundPanel"
        Me.BackGroundPanel.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.BackGroundPanel.Size = New System.Drawing.Size(890, 255)
        Me.BackGroundPanel.TabIndex = 3
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationPanel.Controls.Add(Me.DestinationTabControlPanel)
        Me.DestinationPanel.Location = New System.Drawing.Point(0, 0)
        Me.DestinationPanel.Name = "DestinationPanel"
        Me.DestinationPanel.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.DestinationPanel.Size = New System.Drawing.Size(890, 255)
        Me.DestinationPanel.TabIndex = 2
        '
        'DestinationTabControlPanel
        '
        Me.DestinationTabControlPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationTabControlPanel.Controls.Add(Me.DestinationTabControl)
        Me.DestinationTabControlPanel.Location = New System.Drawing.Point(0, 6)
        Me.DestinationTabControlPanel.Name = "DestinationTabControlPanel"
        Me.DestinationTabControlPanel.Size = New System.Drawing.Size(886, 249)
        Me.DestinationTabControlPanel.TabIndex = 0
        '
        'DestinationTabControl
        '
        Me.DestinationTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationTabControl.Controls.Add(Me.UpdateItemsPage)
        Me.DestinationTabControl.Controls.Add(Me.DeleteItemsPage)
        Me.DestinationTabControl.Location = New System.Drawing.Point(2, 0)
        Me.DestinationTabControl.Name = "DestinationTabControl"
        Me.DestinationTabControl.SelectedIndex = 0
        Me.DestinationTabControl.Size = New System.Drawing.Size(884, 246)
        Me.DestinationTabControl.TabIndex = 1
        '
        'UpdateItemsPage
        '
        Me.UpdateItemsPage.Controls.Add(Me.UpdateItemsPanel)
        Me.UpdateItemsPage.Location = New System.Drawing.Point(4, 22)
        Me.UpdateItemsPage.Name = "UpdateItemsPage"
        Me.UpdateItemsPage.Padding = New System.Windows.Forms.Padding(0, 2, 2, 2)
        Me.UpdateItemsPage.Size = New System.Drawing.Size(876, 220)
        Me.UpdateItemsPage.TabIndex = 0
        Me.UpdateItemsPage.Tag = "updateItem"
        Me.UpdateItemsPage.Text = "Update items"
        Me.UpdateItemsPage.UseVisualStyleBackColor = True
        '
        'UpdateItemsPanel
        '
        Me.UpdateItemsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateItemsPanel.Controls.Add(Me.UpdateItemsGrid)
        Me.UpdateItemsPanel.Controls.Add(Me.ToolStrip1)
        Me.UpdateItemsPanel.Controls.Add(Me.OrderingPanel)
        Me.UpdateItemsPanel.Location = New System.Drawing.Point(0, 2)
        Me.UpdateItemsPanel.Name = "UpdateItemsPanel"
        Me.UpdateItemsPanel.Size = New System.Drawing.Size(877, 222)
        Me.UpdateItemsPanel.TabIndex = 0
        '
        'UpdateItemsGrid
        '
        Me.UpdateItemsGrid.AllowUserToAddRows = False
        Me.UpdateItemsGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.WhiteSmoke
        Me.UpdateItemsGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.UpdateItemsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateItemsGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.UpdateItemsGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.UpdateItemsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UpdateItemsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.DestinationDataGridViewColumn, Me.TitleDataGridViewColumn, Me.Action})
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle10.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsGrid.DefaultCellStyle = DataGridViewCellStyle10
        Me.UpdateItemsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.UpdateItemsGrid.GridColor = System.Drawing.SystemColors.Control
        Me.UpdateItemsGrid.Location = New System.Drawing.Point(0, 25)
        Me.UpdateItemsGrid.MultiSelect = False
        Me.UpdateItemsGrid.Name = "UpdateItemsGrid"
        Me.UpdateItemsGrid.ReadOnly = True
        Me.UpdateItemsGrid.RowHeadersVisible = False
        Me.UpdateItemsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsGrid.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.UpdateItemsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UpdateItemsGrid.Size = New System.Drawing.Size(875, 193)
        Me.UpdateItemsGrid.StandardTab = True
        Me.UpdateItemsGrid.TabIndex = 1
        '
        'SNo
        '
        Me.SNo.DataPropertyName = "SNo"
        Me.SNo.HeaderText = "SNo"
        Me.SNo.Name = "SNo"
        Me.SNo.ReadOnly = True
        Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNo.Visible = False
        '
        'DestinationDataGridViewColumn
        '
        Me.DestinationDataGridViewColumn.DataPropertyName = "Destination"
        Me.DestinationDataGridViewColumn.HeaderText = "Destination"
        Me.DestinationDataGridViewColumn.Name = "DestinationDataGridViewColumn"
        Me.DestinationDataGridViewColumn.ReadOnly = True
        Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationDataGridViewColumn.Width = 600
        '
        'TitleDataGridViewColumn
        '
        Me.TitleDataGridViewColumn.DataPropertyName = "Title"
        Me.TitleDataGridViewColumn.HeaderText = "Title"
        Me.TitleDataGridViewColumn.Name = "TitleDataGridViewColumn"
        Me.TitleDataGridViewColumn.ReadOnly = True
        Me.TitleDataGridViewColumn.Width = 272
        '
        'Action
        '
        Me.Action.DataPropertyName = "Action"
        Me.Action.HeaderText = "Action"
        Me.Action.Name = "Action"
        Me.Action.ReadOnly = True
        Me.Action.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveAllItemsForUpdateButton, Me.RemoveItemsForUpdateButton, Me.AddItemsToUpdateButton, Me.ItemToUpdateCountLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(847, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'RemoveAllItemsForUpdateButton
        '
        Me.RemoveAllItemsForUpdateButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveAllItemsForUpdateButton.Image = CType(resources.GetObject("RemoveAllItemsForUpdateButton.Image"), System.Drawing.Image)
        Me.RemoveAllItemsForUpdateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveAllItemsForUpdateButton.Name = "RemoveAllItemsForUpdateButton"
        Me.RemoveAllItemsForUpdateButton.Size = New System.Drawing.Size(87, 22)
        Me.RemoveAllItemsForUpdateButton.Text = "Remove All"
        '
        'RemoveItemsForUpdateButton
        '
        Me.RemoveItemsForUpdateButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveItemsForUpdateButton.Image = CType(resources.GetObject("RemoveItemsForUpdateButton.Image"), System.Drawing.Image)
        Me.RemoveItemsForUpdateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveItemsForUpdateButton.Name = "RemoveItemsForUpdateButton"
        Me.RemoveItemsForUpdateButton.Size = New System.Drawing.Size(70, 22)
        Me.RemoveItemsForUpdateButton.Text = "Remove"
        '
        'AddItemsToUpdateButton
        '
        Me.AddItemsToUpdateButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AddItemsToUpdateButton.Image = My.Resources.Add
        Me.AddItemsToUpdateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddItemsToUpdateButton.Name = "AddItemsToUpdateButton"
        Me.AddItemsToUpdateButton.Size = New System.Drawing.Size(135, 22)
        Me.AddItemsToUpdateButton.Text = "Add Items To Copy"
        '
        'ItemToUpdateCountLabel
        '
        Me.ItemToUpdateCountLabel.Name = "ItemToUpdateCountLabel"
        Me.ItemToUpdateCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'OrderingPanel
        '
        Me.OrderingPanel.Controls.Add(Me.MoveLastButton)
        Me.OrderingPanel.Controls.Add(Me.MoveDownButton)
        Me.OrderingPanel.Controls.Add(Me.MoveUpButton)
        Me.OrderingPanel.Controls.Add(Me.MoveTopButton)
        Me.OrderingPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.OrderingPanel.Location = New System.Drawing.Point(847, 0)
        Me.OrderingPanel.Name = "OrderingPanel"
        Me.OrderingPanel.Size = New System.Drawing.Size(30, 222)
        Me.OrderingPanel.TabIndex = 2
        Me.OrderingPanel.Visible = False
        '
        'MoveLastButton
        '
        Me.MoveLastButton.Enabled = False
        Me.MoveLastButton.ImageIndex = 3
        Me.MoveLastButton.ImageList = Me.ButtonImageList
        Me.MoveLastButton.Location = New System.Drawing.Point(5, 116)
        Me.MoveLastButton.Name = "MoveLastButton"
        Me.MoveLastButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveLastButton.TabIndex = 3
        Me.MoveLastButton.UseVisualStyleBackColor = True
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Enabled = False
        Me.MoveDownButton.ImageIndex = 2
        Me.MoveDownButton.ImageList = Me.ButtonImageList
        Me.MoveDownButton.Location = New System.Drawing.Point(5, 86)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Enabled = False
        Me.MoveUpButton.ImageIndex = 1
        Me.MoveUpButton.ImageList = Me.ButtonImageList
        Me.MoveUpButton.Location = New System.Drawing.Point(5, 56)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveUpButton.TabIndex = 1
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'MoveTopButton
        '
        Me.MoveTopButton.Enabled = False
        Me.MoveTopButton.ImageIndex = 0
        Me.MoveTopButton.ImageList = Me.ButtonImageList
        Me.MoveTopButton.Location = New System.Drawing.Point(5, 26)
        Me.MoveTopButton.Name = "MoveTopButton"
        Me.MoveTopButton.Size = New System.Drawing.Size(21, 24)
        Me.MoveTopButton.TabIndex = 0
        Me.MoveTopButton.UseVisualStyleBackColor = True
        '
        'DeleteItemsPage
        '
        Me.DeleteItemsPage.Controls.Add(Me.DeleteItemsPanel)
        Me.DeleteItemsPage.Location = New System.Drawing.Point(4, 22)
        Me.DeleteItemsPage.Name = "DeleteItemsPage"
        Me.DeleteItemsPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DeleteItemsPage.Size = New System.Drawing.Size(876, 220)
        Me.DeleteItemsPage.TabIndex = 1
        Me.DeleteItemsPage.Text = "Delete items"
        Me.DeleteItemsPage.UseVisualStyleBackColor = True
        '
        'DeleteItemsPanel
        '
        Me.DeleteItemsPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteItemsPanel.Controls.Add(Me.DeleteItemsGrid)
        Me.DeleteItemsPanel.Controls.Add(Me.ToolStrip4)
        Me.DeleteItemsPanel.Controls.Add(Me.Panel2)
        Me.DeleteItemsPanel.Location = New System.Drawing.Point(0, 2)
        Me.DeleteItemsPanel.Name = "DeleteItemsPanel"
        Me.DeleteItemsPanel.Size = New System.Drawing.Size(875, 222)
        Me.DeleteItemsPanel.TabIndex = 1
        '
        'DeleteItemsGrid
        '
        Me.DeleteItemsGrid.AllowUserToAddRows = False
        Me.DeleteItemsGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DeleteItemsGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DeleteItemsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteItemsGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.DeleteItemsGrid.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DeleteItemsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DeleteItemsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNoDelete, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsGrid.DefaultCellStyle = DataGridViewCellStyle8
        Me.DeleteItemsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DeleteItemsGrid.GridColor = System.Drawing.SystemColors.Control
        Me.DeleteItemsGrid.Location = New System.Drawing.Point(0, 25)
        Me.DeleteItemsGrid.MultiSelect = False
        Me.DeleteItemsGrid.Name = "DeleteItemsGrid"
        Me.DeleteItemsGrid.ReadOnly = True
        Me.DeleteItemsGrid.RowHeadersVisible = False
        Me.DeleteItemsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsGrid.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.DeleteItemsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DeleteItemsGrid.Size = New System.Drawing.Size(875, 193)
        Me.DeleteItemsGrid.StandardTab = True
        Me.DeleteItemsGrid.TabIndex = 3
        '
        'SNoDelete
        '
        Me.SNoDelete.DataPropertyName = "SNo"
        Me.SNoDelete.HeaderText = "SNo"
        Me.SNoDelete.Name = "SNoDelete"
        Me.SNoDelete.ReadOnly = True
        Me.SNoDelete.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.SNoDelete.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Destination"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 600
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Title"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Title"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 272
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "Action"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Action"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 272
        '
        'ToolStrip4
        '
        Me.ToolStrip4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveAllItemsForDeleteButton, Me.RemoveItemsForDeleteButton, Me.AddItemsToDeleteButton, Me.ItemToDeleteCountLabel})
        Me.ToolStrip4.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip4.Size = New System.Drawing.Size(845, 25)
        Me.ToolStrip4.TabIndex = 0
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'RemoveAllItemsForDeleteButton
        '
        Me.RemoveAllItemsForDeleteButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveAllItemsForDeleteButton.Image = CType(resources.GetObject("RemoveAllItemsForDeleteButton.Image"), System.Drawing.Image)
        Me.RemoveAllItemsForDeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveAllItemsForDeleteButton.Name = "RemoveAllItemsForDeleteButton"
        Me.RemoveAllItemsForDeleteButton.Size = New System.Drawing.Size(87, 22)
        Me.RemoveAllItemsForDeleteButton.Text = "Remove All"
        '
        'RemoveItemsForDeleteButton
        '
        Me.RemoveItemsForDeleteButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.RemoveItemsForDeleteButton.Image = CType(resources.GetObject("RemoveItemsForDeleteButton.Image"), System.Drawing.Image)
        Me.RemoveItemsForDeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveItemsForDeleteButton.Name = "RemoveItemsForDeleteButton"
        Me.RemoveItemsForDeleteButton.Size = New System.Drawing.Size(70, 22)
        Me.RemoveItemsForDeleteButton.Text = "Remove"
        '
        'AddItemsToDeleteButton
        '
        Me.AddItemsToDeleteButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.AddItemsToDeleteButton.Image = My.Resources.Add
        Me.AddItemsToDeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddItemsToDeleteButton.Name = "AddItemsToDeleteButton"
        Me.AddItemsToDeleteButton.Size = New System.Drawing.Size(130, 22)
        Me.AddItemsToDeleteButton.Text = "Add Items To Delete"
        '
        'ItemToDeleteCountLabel
        '
        Me.ItemToDeleteCountLabel.Name = "ItemToDeleteCountLabel"
        Me.ItemToDeleteCountLabel.Size = New System.Drawing.Size(0, 22)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(845, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(30, 222)
        Me.Panel2.TabIndex = 2
        Me.Panel2.Visible = False
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.ImageIndex = 3
        Me.Button1.ImageList = Me.ButtonImageList
        Me.Button1.Location = New System.Drawing.Point(5, 116)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(21, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.ImageIndex = 2
        Me.Button2.ImageList = Me.ButtonImageList
        Me.Button2.Location = New System.Drawing.Point(5, 86)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(21, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Enabled = False
        Me.Button3.ImageIndex = 1
        Me.Button3.ImageList = Me.ButtonImageList
        Me.Button3.Location = New System.Drawing.Point(5, 56)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(21, 24)
        Me.Button3.TabIndex = 1
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Enabled = False
        Me.Button4.ImageIndex = 0
        Me.Button4.ImageList = Me.ButtonImageList
        Me.Button4.Location = New System.Drawing.Point(5, 26)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(21, 24)
        Me.Button4.TabIndex = 0
        Me.Button4.UseVisualStyleBackColor = True
        '
        'SelectItemsImageList
        '
        Me.SelectItemsImageList.ImageStream = CType(resources.GetObject("SelectItemsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SelectItemsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SelectItemsImageList.Images.SetKeyName(0, "TreeIconSP.ico")
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripLabel3.Text = "ToolStripLabel3"
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "Action"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Action"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "SNo"
        Me.DataGridViewTextBoxColumn5.HeaderText = "SNo"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "Destination"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Destination"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 600
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "Title"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Title"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 272
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "Action"
        Me.DataGridViewTextBoxColumn8.HeaderText = "Action"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Visible = False
        Me.DataGridViewTextBoxColumn8.Width = 272
        '
        'ItemSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(890, 664)
        Me.Controls.Add(Me.SourceDestinationSplitter)
        Me.Controls.Add(Me.BackGroundPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(716, 493)
        Me.Name = "all_list_manager_ui_ssm"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Items"
        ToolStrip2.ResumeLayout(False)
        ToolStrip2.PerformLayout()
        Me.UserContextMenu.ResumeLayout(False)
        Me.SourcePanel.ResumeLayout(False)
        Me.SourceSplitContainer.Panel1.ResumeLayout(False)
        Me.SourceSplitContainer.Panel2.ResumeLayout(False)
        Me.SourceSplitContainer.Panel2.PerformLayout()
        CType(Me.SourceSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SourceSplitContainer.ResumeLayout(False)
        Me.ToolStrip5.ResumeLayout(False)
        Me.ToolStrip5.PerformLayout()
        Me.SourceTitlePanel.ResumeLayout(False)
        Me.SourceTitlePanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.TitlePanel.PerformLayout()
        Me.BackGroundPanel.ResumeLayout(False)
        Me.DestinationPanel.ResumeLayout(False)
        Me.DestinationTabControlPanel.ResumeLayout(False)
        Me.DestinationTabControl.ResumeLayout(False)
        Me.UpdateItemsPage.ResumeLayout(False)
        Me.UpdateItemsPanel.ResumeLayout(False)
        Me.UpdateItemsPanel.PerformLayout()
        CType(Me.UpdateItemsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.OrderingPanel.ResumeLayout(False)
        Me.DeleteItemsPage.ResumeLayout(False)
        Me.DeleteItemsPanel.ResumeLayout(False)
        Me.DeleteItemsPanel.PerformLayout()
        CType(Me.DeleteItemsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents BackGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents SourceTreeView As Pelvera.DocKIT.AllList.UI.ConnectorTree
    Friend WithEvents SourceListView As Pelvera.DocKIT.AllList.UI.ConnectorListView
    Friend WithEvents SourceViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DestinationViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DestinationViewPage As System.Windows.Forms.TabPage
    Friend WithEvents DestinationListView As Pelvera.DocKIT.AllList.UI.ConnectorListView
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationTabControlPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationTabControl As System.Windows.Forms.TabControl
    Friend WithEvents UpdateItemsPage As System.Windows.Forms.TabPage
    Friend WithEvents UpdateItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents RemoveAllItemsForUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveItemsForUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddItemsToUpdateButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SourceWebTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ListDropDownMenuButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ListContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UserContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectItemsImageList As System.Windows.Forms.ImageList
    Friend WithEvents DeleteItemsPage As System.Windows.Forms.TabPage
    Friend WithEvents DeleteItemsPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents RemoveAllItemsForDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveItemsForDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddItemsToDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents OrderingPanel As System.Windows.Forms.Panel
    Friend WithEvents MoveLastButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveTopButton As System.Windows.Forms.Button
    Friend WithEvents ItemToUpdateCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ItemToDeleteCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DeleteItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LoggedOnUserDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ToolStrip5 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceViewPage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SourceBrowseLevelOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SourceViewOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents RefreshSourceButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExploreButton As System.Windows.Forms.Button
    Friend WithEvents FolderUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SourceFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HomeDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TitleDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Action As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnListRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNoDelete As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
