' ActivityLogExport.MappingSettingsForm's designer half: the first commit declares parts of its window in four designer
' halves (MappingSettingsForm.designer.vb, .2-.5.Designer.vb) but holds no InitializeComponent in any file, and its code
' uses controls no half declares. Written here in its plainest form: the settings tree beside the tab control whose
' eleven pages the constructor captures by position (domain, user, default, mapping, BCS, metadata, column store, bulk
' attribute, list template, select-node, permission – MappingSettingsForm.NodeSelection.vb ShowTabPage), each page's grids, lists,
' text boxes and buttons; the tree's root groups; and the handlers the form's files hold and no code joins, joined to
' the controls and events their names and arguments name. The controls the other halves declare and the code never
' reads are left uncreated; those it reads are created too (the default page's second row). One control under several
' names in the halves is joined (properties below).
Namespace ActivityLogExport
Partial Class MappingSettingsForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents SettingsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents DomainTabPage As System.Windows.Forms.TabPage
    Friend WithEvents UserTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SelectNodeTabPage As System.Windows.Forms.TabPage
    Friend WithEvents PermissionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents MappingTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ListTemplateTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ColumnStoreTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BulkAttributeTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BcsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DefaultTabPage As System.Windows.Forms.TabPage
    Friend WithEvents NavigationTreeView As System.Windows.Forms.TreeView
    Friend WithEvents MetadataListView As System.Windows.Forms.ListView
    Friend WithEvents OverviewListView As System.Windows.Forms.ListView
    Friend WithEvents listsListView As System.Windows.Forms.ListView
    Friend WithEvents mappingGrid As System.Windows.Forms.DataGridView
    Friend WithEvents uwvView As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnRowsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents TemplateGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PropertiesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents valueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents txtTargetValue As System.Windows.Forms.TextBox
    Friend WithEvents txtSourceValue As System.Windows.Forms.TextBox
    Friend WithEvents sharePointColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents metadataColumnsTextBox As System.Windows.Forms.TextBox
    ' The column store page's links that import a site's columns and metadata columns into its boxes.
    Friend WithEvents ImportSharePointColumnsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ImportMetadataColumnsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ColumnValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColumnNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents removeButton As System.Windows.Forms.Button
    Friend WithEvents clearColumnOptionsButton As System.Windows.Forms.Button
    Friend WithEvents clearButton As System.Windows.Forms.Button
    Friend WithEvents EditColumnRowButton As System.Windows.Forms.Button
    Friend WithEvents DeleteNodeButton As System.Windows.Forms.Button
    Friend WithEvents DeleteColumnRowButton As System.Windows.Forms.Button
    Friend WithEvents DeleteAllNodesButton As System.Windows.Forms.Button
    Friend WithEvents clearListMappingsButton As System.Windows.Forms.Button
    Friend WithEvents btnRemoveEntry As System.Windows.Forms.Button
    Friend WithEvents btnEditEntry As System.Windows.Forms.Button
    Friend WithEvents MappingRemoveButton As System.Windows.Forms.Button
    Friend WithEvents MappingAddButton As System.Windows.Forms.Button
    Friend WithEvents ExportColumnRowsButton As System.Windows.Forms.Button
    Friend WithEvents EditNodeButton As System.Windows.Forms.Button
    Friend WithEvents AddTemplateButton As System.Windows.Forms.Button
    Friend WithEvents AddColumnRowButton As System.Windows.Forms.Button
    Friend WithEvents configureButton As System.Windows.Forms.Button
    Friend WithEvents btnSaveEntry As System.Windows.Forms.Button
    Friend WithEvents addButton3 As System.Windows.Forms.Button
    Friend WithEvents addButton2 As System.Windows.Forms.Button
    Friend WithEvents ImportColumnRowsButton As System.Windows.Forms.Button
    Friend WithEvents EditTemplateButton As System.Windows.Forms.Button
    Friend WithEvents EditColumnOptionButton As System.Windows.Forms.Button
    Friend WithEvents DeleteTemplateButton As System.Windows.Forms.Button
    Friend WithEvents DeleteColumnOptionButton As System.Windows.Forms.Button
    Friend WithEvents ClearColumnRowsButton As System.Windows.Forms.Button
    Friend WithEvents addUpdateButton As System.Windows.Forms.Button
    Friend WithEvents AddNodeButton As System.Windows.Forms.Button
    Friend WithEvents SettingsTypeLabel As System.Windows.Forms.Label
    Friend WithEvents SecondContentHostPanel As System.Windows.Forms.Panel
    Friend WithEvents NodeButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents DomainTabPageRow As System.Windows.Forms.FlowLayoutPanel
    ' The domain and user pages' add, remove and clear buttons (their handlers SaveEntry, RemoveSelectedRow2,
    ' ClearAllRows3 and SaveEntryFromInputs, RemoveSelectedRow, ClearAllRows; no half names the buttons).
    Friend WithEvents DomainAddButton As System.Windows.Forms.Button
    Friend WithEvents DomainRemoveButton As System.Windows.Forms.Button
    Friend WithEvents DomainClearButton As System.Windows.Forms.Button
    Friend WithEvents UserAddButton As System.Windows.Forms.Button
    Friend WithEvents UserRemoveButton As System.Windows.Forms.Button
    Friend WithEvents UserClearButton As System.Windows.Forms.Button
    ' The permission page's add, remove and clear buttons (their handlers OnAddClick, OnRemoveClick, OnClearClick; no
    ' half names the buttons).
    Friend WithEvents PermissionAddButton As System.Windows.Forms.Button
    Friend WithEvents PermissionRemoveButton As System.Windows.Forms.Button
    Friend WithEvents PermissionClearButton As System.Windows.Forms.Button
    ' The bulk attribute page's add button (its handler AddColumnOption; no half names it).
    Friend WithEvents ColumnOptionAddButton As System.Windows.Forms.Button
    Friend WithEvents UserTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents DefaultTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MappingTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BcsTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SettingsTabRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ColumnStoreTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BulkAttributeTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ListTemplateTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SelectNodeTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PermissionTabPageRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents InputRow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents imgheight As System.Windows.Forms.ImageList
    Friend WithEvents MetadataImageList As System.Windows.Forms.ImageList
    Friend WithEvents ExtrasRow As System.Windows.Forms.FlowLayoutPanel

    ' The same tree, tab control and column store under the names other halves use.
    Private ReadOnly Property treeView1 As System.Windows.Forms.TreeView
        Get
            Return NavigationTreeView
        End Get
    End Property
    Private ReadOnly Property SettingsTreeView As System.Windows.Forms.TreeView
        Get
            Return NavigationTreeView
        End Get
    End Property
    Private ReadOnly Property FolderTreeView As System.Windows.Forms.TreeView
        Get
            Return NavigationTreeView
        End Get
    End Property
    ' The template's column list (its standard rows, then the mapped columns in group 2) under the names other halves use.
    Private ReadOnly Property SettingsListView As System.Windows.Forms.ListView
        Get
            Return MetadataListView
        End Get
    End Property
    Private ReadOnly Property listMappedColumns As System.Windows.Forms.ListView
        Get
            Return MetadataListView
        End Get
    End Property
    Private ReadOnly Property MetadataValuesLstVw As System.Windows.Forms.ListView
        Get
            Return MetadataListView
        End Get
    End Property
    Private ReadOnly Property olvMapColumns As System.Windows.Forms.ListView
        Get
            Return MetadataListView
        End Get
    End Property
    ' The column store page's boxes under the names the load (LoadColumnLists) uses.
    Private ReadOnly Property textBoxSharePointColumn As System.Windows.Forms.TextBox
        Get
            Return sharePointColumnsTextBox
        End Get
    End Property
    Private ReadOnly Property textBoxMetadataColumnName As System.Windows.Forms.TextBox
        Get
            Return metadataColumnsTextBox
        End Get
    End Property
    ' The list template page's grid and its add and remove buttons under the names other halves use.
    Private ReadOnly Property listMappingGrid As System.Windows.Forms.DataGridView
        Get
            Return TemplateGrid
        End Get
    End Property
    Private ReadOnly Property Lsview As System.Windows.Forms.DataGridView
        Get
            Return TemplateGrid
        End Get
    End Property
    Private ReadOnly Property saveListMappingButton As System.Windows.Forms.Button
        Get
            Return AddTemplateButton
        End Get
    End Property
    Private ReadOnly Property removeListMappingButton As System.Windows.Forms.Button
        Get
            Return DeleteTemplateButton
        End Get
    End Property
    ' The bulk attribute page's remove button under the name the add and remove use.
    Private ReadOnly Property removeColumnOptionButton As System.Windows.Forms.Button
        Get
            Return DeleteColumnOptionButton
        End Get
    End Property
    Private ReadOnly Property MainTabControl As System.Windows.Forms.TabControl
        Get
            Return SettingsTabControl
        End Get
    End Property
    Private ReadOnly Property ColumnDataStore As AppHost.DataSourceHelper
        Get
            Return columnSource
        End Get
    End Property
    Private ReadOnly Property SharePointContext As Pelvera.XPlica.ColumnStoreManager
        Get
            Return columnStore
        End Get
    End Property

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SettingsTabControl = New System.Windows.Forms.TabControl()
        Me.DomainTabPage = New System.Windows.Forms.TabPage()
        Me.UserTabPage = New System.Windows.Forms.TabPage()
        Me.SelectNodeTabPage = New System.Windows.Forms.TabPage()
        Me.PermissionTabPage = New System.Windows.Forms.TabPage()
        Me.MappingTabPage = New System.Windows.Forms.TabPage()
        Me.ListTemplateTabPage = New System.Windows.Forms.TabPage()
        Me.ColumnStoreTabPage = New System.Windows.Forms.TabPage()
        Me.BulkAttributeTabPage = New System.Windows.Forms.TabPage()
        Me.BcsTabPage = New System.Windows.Forms.TabPage()
        Me.DefaultTabPage = New System.Windows.Forms.TabPage()
        Me.NavigationTreeView = New System.Windows.Forms.TreeView()
        Me.MetadataListView = New System.Windows.Forms.ListView()
        Me.OverviewListView = New System.Windows.Forms.ListView()
        Me.listsListView = New System.Windows.Forms.ListView()
        Me.mappingGrid = New System.Windows.Forms.DataGridView()
        Me.uwvView = New System.Windows.Forms.DataGridView()
        Me.ColumnRowsGrid = New System.Windows.Forms.DataGridView()
        Me.TemplateGrid = New System.Windows.Forms.DataGridView()
        Me.PropertiesGrid = New System.Windows.Forms.DataGridView()
        Me.ItemsGrid = New System.Windows.Forms.DataGridView()
        Me.valueTextBox = New System.Windows.Forms.TextBox()
        Me.nameTextBox = New System.Windows.Forms.TextBox()
        Me.txtTargetValue = New System.Windows.Forms.TextBox()
        Me.txtSourceValue = New System.Windows.Forms.TextBox()
        Me.sharePointColumnsTextBox = New System.Windows.Forms.TextBox()
        Me.metadataColumnsTextBox = New System.Windows.Forms.TextBox()
        Me.ImportSharePointColumnsLink = New System.Windows.Forms.LinkLabel With {.Name = "ImportSharePointColumnsLink", .Text = "ImportSharePointColumnsLink", .AutoSize = True}
        Me.ImportMetadataColumnsLink = New System.Windows.Forms.LinkLabel With {.Name = "ImportMetadataColumnsLink", .Text = "ImportMetadataColumnsLink", .AutoSize = True}
        Me.ColumnValueTextBox = New System.Windows.Forms.TextBox()
        Me.ColumnNameTextBox = New System.Windows.Forms.TextBox()
        Me.ColumnOptionAddButton = New System.Windows.Forms.Button With {.Name = "ColumnOptionAddButton", .Text = "ColumnOptionAddButton", .AutoSize = True}
        Me.removeButton = New System.Windows.Forms.Button()
        Me.clearColumnOptionsButton = New System.Windows.Forms.Button()
        Me.clearButton = New System.Windows.Forms.Button()
        Me.EditColumnRowButton = New System.Windows.Forms.Button()
        Me.DeleteNodeButton = New System.Windows.Forms.Button()
        Me.DeleteColumnRowButton = New System.Windows.Forms.Button()
        Me.DeleteAllNodesButton = New System.Windows.Forms.Button()
        Me.clearListMappingsButton = New System.Windows.Forms.Button()
        Me.btnRemoveEntry = New System.Windows.Forms.Button()
        Me.btnEditEntry = New System.Windows.Forms.Button()
        Me.MappingRemoveButton = New System.Windows.Forms.Button()
        Me.MappingAddButton = New System.Windows.Forms.Button()
        Me.ExportColumnRowsButton = New System.Windows.Forms.Button()
        Me.EditNodeButton = New System.Windows.Forms.Button()
        Me.AddTemplateButton = New System.Windows.Forms.Button()
        Me.AddColumnRowButton = New System.Windows.Forms.Button()
        Me.configureButton = New System.Windows.Forms.Button()
        Me.btnSaveEntry = New System.Windows.Forms.Button()
        Me.addButton3 = New System.Windows.Forms.Button()
        Me.addButton2 = New System.Windows.Forms.Button()
        Me.ImportColumnRowsButton = New System.Windows.Forms.Button()
        Me.EditTemplateButton = New System.Windows.Forms.Button()
        Me.EditColumnOptionButton = New System.Windows.Forms.Button()
        Me.DeleteTemplateButton = New System.Windows.Forms.Button()
        Me.DeleteColumnOptionButton = New System.Windows.Forms.Button()
        Me.ClearColumnRowsButton = New System.Windows.Forms.Button()
        Me.addUpdateButton = New System.Windows.Forms.Button()
        Me.AddNodeButton = New System.Windows.Forms.Button()
        Me.SettingsTypeLabel = New System.Windows.Forms.Label()
        Me.SecondContentHostPanel = New System.Windows.Forms.Panel()
        Me.NodeButtonsPanel = New System.Windows.Forms.Panel()
        Me.DomainTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.DomainAddButton = New System.Windows.Forms.Button With {.Name = "DomainAddButton", .Text = "DomainAddButton", .AutoSize = True}
        Me.DomainRemoveButton = New System.Windows.Forms.Button With {.Name = "DomainRemoveButton", .Text = "DomainRemoveButton", .AutoSize = True}
        Me.DomainClearButton = New System.Windows.Forms.Button With {.Name = "DomainClearButton", .Text = "DomainClearButton", .AutoSize = True}
        Me.UserAddButton = New System.Windows.Forms.Button With {.Name = "UserAddButton", .Text = "UserAddButton", .AutoSize = True}
        Me.UserRemoveButton = New System.Windows.Forms.Button With {.Name = "UserRemoveButton", .Text = "UserRemoveButton", .AutoSize = True}
        Me.UserClearButton = New System.Windows.Forms.Button With {.Name = "UserClearButton", .Text = "UserClearButton", .AutoSize = True}
        Me.PermissionAddButton = New System.Windows.Forms.Button With {.Name = "PermissionAddButton", .Text = "PermissionAddButton", .AutoSize = True, .Location = New System.Drawing.Point(4, 4)}
        Me.PermissionRemoveButton = New System.Windows.Forms.Button With {.Name = "PermissionRemoveButton", .Text = "PermissionRemoveButton", .AutoSize = True, .Location = New System.Drawing.Point(164, 4)}
        Me.PermissionClearButton = New System.Windows.Forms.Button With {.Name = "PermissionClearButton", .Text = "PermissionClearButton", .AutoSize = True, .Location = New System.Drawing.Point(324, 4)}
        Me.UserTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.DefaultTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.MappingTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.BcsTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.SettingsTabRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.ColumnStoreTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.BulkAttributeTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.ListTemplateTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.SelectNodeTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.PermissionTabPageRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.InputRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.imgheight = New System.Windows.Forms.ImageList(Me.components)
        Me.MetadataImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ExtrasRow = New System.Windows.Forms.FlowLayoutPanel()
        Me.RecordsGrid = New System.Windows.Forms.DataGridView()
        Me.EditableGrid = New System.Windows.Forms.DataGridView()
        Me.UserMappingGrid = New System.Windows.Forms.DataGridView()
        Me.SiteListGrid = New System.Windows.Forms.DataGridView()
        Me.SettingsTab = New System.Windows.Forms.TabPage()
        Me.ItemsListView = New System.Windows.Forms.ListView()
        Me.SelectionListView = New System.Windows.Forms.ListView()
        Me.RecentListView = New System.Windows.Forms.ListView()
        Me.HistoryListView = New System.Windows.Forms.ListView()
        Me.SourceListView = New System.Windows.Forms.ListView()
        Me.TargetListView = New System.Windows.Forms.ListView()
        Me.DetailTextBox = New System.Windows.Forms.TextBox()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.FilterTextBox = New System.Windows.Forms.TextBox()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.FirstLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.SecondLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.HistoryPanel = New System.Windows.Forms.Panel()
        Me.ContentHostPanel = New System.Windows.Forms.Panel()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.SiteComboBox = New System.Windows.Forms.ComboBox()
        Me.ListComboBox = New System.Windows.Forms.ComboBox()
        Me.ModeComboBox = New System.Windows.Forms.ComboBox()
        Me.MainToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.SaveButton = New System.Windows.Forms.ToolStripButton()
        Me.RunButton = New System.Windows.Forms.ToolStripButton()
        Me.LoginBrowser = New System.Windows.Forms.WebBrowser()
        Me.SourceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.SettingsTabControl.Name = "SettingsTabControl"
        Me.DomainTabPage.Name = "DomainTabPage"
        Me.UserTabPage.Name = "UserTabPage"
        Me.SelectNodeTabPage.Name = "SelectNodeTabPage"
        Me.PermissionTabPage.Name = "PermissionTabPage"
        Me.MappingTabPage.Name = "MappingTabPage"
        Me.ListTemplateTabPage.Name = "ListTemplateTabPage"
        Me.ColumnStoreTabPage.Name = "ColumnStoreTabPage"
        Me.BulkAttributeTabPage.Name = "BulkAttributeTabPage"
        Me.BcsTabPage.Name = "BcsTabPage"
        Me.DefaultTabPage.Name = "DefaultTabPage"
        Me.NavigationTreeView.Name = "NavigationTreeView"
        Me.MetadataListView.Name = "MetadataListView"
        Me.OverviewListView.Name = "OverviewListView"
        Me.listsListView.Name = "listsListView"
        Me.mappingGrid.Name = "mappingGrid"
        Me.uwvView.Name = "uwvView"
        Me.ColumnRowsGrid.Name = "ColumnRowsGrid"
        Me.TemplateGrid.Name = "TemplateGrid"
        Me.PropertiesGrid.Name = "PropertiesGrid"
        Me.ItemsGrid.Name = "ItemsGrid"
        Me.valueTextBox.Name = "valueTextBox"
        Me.nameTextBox.Name = "nameTextBox"
        Me.txtTargetValue.Name = "txtTargetValue"
        Me.txtSourceValue.Name = "txtSourceValue"
        Me.sharePointColumnsTextBox.Name = "sharePointColumnsTextBox"
        Me.metadataColumnsTextBox.Name = "metadataColumnsTextBox"
        Me.ColumnValueTextBox.Name = "ColumnValueTextBox"
        Me.ColumnNameTextBox.Name = "ColumnNameTextBox"
        Me.removeButton.Name = "removeButton"
        Me.clearColumnOptionsButton.Name = "clearColumnOptionsButton"
        Me.clearButton.Name = "clearButton"
        Me.EditColumnRowButton.Name = "EditColumnRowButton"
        Me.DeleteNodeButton.Name = "DeleteNodeButton"
        Me.DeleteColumnRowButton.Name = "DeleteColumnRowButton"
        Me.DeleteAllNodesButton.Name = "DeleteAllNodesButton"
        Me.clearListMappingsButton.Name = "clearListMappingsButton"
        Me.btnRemoveEntry.Name = "btnRemoveEntry"
        Me.btnEditEntry.Name = "btnEditEntry"
        Me.MappingRemoveButton.Name = "MappingRemoveButton"
        Me.MappingAddButton.Name = "MappingAddButton"
        Me.ExportColumnRowsButton.Name = "ExportColumnRowsButton"
        Me.EditNodeButton.Name = "EditNodeButton"
        Me.AddTemplateButton.Name = "AddTemplateButton"
        Me.AddColumnRowButton.Name = "AddColumnRowButton"
        Me.configureButton.Name = "configureButton"
        Me.btnSaveEntry.Name = "btnSaveEntry"
        Me.addButton3.Name = "addButton3"
        Me.addButton2.Name = "addButton2"
        Me.ImportColumnRowsButton.Name = "ImportColumnRowsButton"
        Me.EditTemplateButton.Name = "EditTemplateButton"
        Me.EditColumnOptionButton.Name = "EditColumnOptionButton"
        Me.DeleteTemplateButton.Name = "DeleteTemplateButton"
        Me.DeleteColumnOptionButton.Name = "DeleteColumnOptionButton"
        Me.ClearColumnRowsButton.Name = "ClearColumnRowsButton"
        Me.addUpdateButton.Name = "addUpdateButton"
        Me.AddNodeButton.Name = "AddNodeButton"
        Me.SettingsTypeLabel.Name = "SettingsTypeLabel"
        Me.SecondContentHostPanel.Name = "SecondContentHostPanel"
        Me.NodeButtonsPanel.Name = "NodeButtonsPanel"
        Me.DomainTabPageRow.Name = "DomainTabPageRow"
        Me.UserTabPageRow.Name = "UserTabPageRow"
        Me.DefaultTabPageRow.Name = "DefaultTabPageRow"
        Me.MappingTabPageRow.Name = "MappingTabPageRow"
        Me.BcsTabPageRow.Name = "BcsTabPageRow"
        Me.SettingsTabRow.Name = "SettingsTabRow"
        Me.ColumnStoreTabPageRow.Name = "ColumnStoreTabPageRow"
        Me.BulkAttributeTabPageRow.Name = "BulkAttributeTabPageRow"
        Me.ListTemplateTabPageRow.Name = "ListTemplateTabPageRow"
        Me.SelectNodeTabPageRow.Name = "SelectNodeTabPageRow"
        Me.PermissionTabPageRow.Name = "PermissionTabPageRow"
        Me.InputRow.Name = "InputRow"
        Me.ExtrasRow.Name = "ExtrasRow"
        Me.ItemsListView.Name = "ItemsListView"
        Me.SelectionListView.Name = "SelectionListView"
        Me.RecentListView.Name = "RecentListView"
        Me.HistoryListView.Name = "HistoryListView"
        Me.SourceListView.Name = "SourceListView"
        Me.TargetListView.Name = "TargetListView"
        Me.DetailTextBox.Name = "DetailTextBox"
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.FilterTextBox.Name = "FilterTextBox"
        Me.UrlTextBox.Name = "UrlTextBox"
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.FirstLinkLabel.Name = "FirstLinkLabel"
        Me.SecondLinkLabel.Name = "SecondLinkLabel"
        Me.HistoryPanel.Name = "HistoryPanel"
        Me.ContentHostPanel.Name = "ContentHostPanel"
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ListPanel.Name = "ListPanel"
        Me.SiteComboBox.Name = "SiteComboBox"
        Me.ListComboBox.Name = "ListComboBox"
        Me.ModeComboBox.Name = "ModeComboBox"
        Me.MainSplitContainer.SuspendLayout()
        Me.SettingsTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        ' the settings tree and its node buttons
        '
        Me.NavigationTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavigationTreeView.HideSelection = False
        Me.NavigationTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode(Strings2.SETTINGS_Domain()), New System.Windows.Forms.TreeNode(Strings2.SETTINGS_Users()), New System.Windows.Forms.TreeNode(Strings2.SETTINGS_Permissions()), New System.Windows.Forms.TreeNode(Strings2.MappingsGroupName()), New System.Windows.Forms.TreeNode(Strings2.TemplateDirectoryGroupName()), New System.Windows.Forms.TreeNode(Strings2.SETTINGS_Bulk_Attribute_Change()), New System.Windows.Forms.TreeNode(Strings2.ListTemplateOptionsGroupName()), New System.Windows.Forms.TreeNode(Strings2.ColumnOptionsGroupName())})
        Me.NodeButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NodeButtonsPanel.Height = 32
        Me.AddNodeButton.Location = New System.Drawing.Point(4, 4)
        Me.AddNodeButton.Size = New System.Drawing.Size(75, 23)
        Me.AddNodeButton.Text = "AddNode"
        Me.EditNodeButton.Location = New System.Drawing.Point(82, 4)
        Me.EditNodeButton.Size = New System.Drawing.Size(75, 23)
        Me.EditNodeButton.Text = "EditNode"
        Me.DeleteNodeButton.Location = New System.Drawing.Point(160, 4)
        Me.DeleteNodeButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteNodeButton.Text = "DeleteNode"
        Me.DeleteAllNodesButton.Location = New System.Drawing.Point(238, 4)
        Me.DeleteAllNodesButton.Size = New System.Drawing.Size(75, 23)
        Me.DeleteAllNodesButton.Text = "DeleteAllNodes"
        Me.NodeButtonsPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.AddNodeButton, Me.EditNodeButton, Me.DeleteNodeButton, Me.DeleteAllNodesButton})
        Me.MainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.SplitterDistance = 220
        Me.MainSplitContainer.Panel1.Controls.Add(Me.NavigationTreeView)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.NodeButtonsPanel)
        Me.SettingsTypeLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SettingsTypeLabel.Height = 24
        Me.SettingsTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainSplitContainer.Panel2.Controls.Add(Me.SettingsTabControl)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.SettingsTypeLabel)
        '
        ' the eleven pages, in the order ShowTabPage numbers them
        '
        Me.DomainTabPage.Text = "Domain"
        Me.DomainTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainTabPageRow.AutoSize = True
        Me.RecordsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DomainTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.DetailTextBox, Me.SearchTextBox, Me.DomainAddButton, Me.DomainRemoveButton, Me.DomainClearButton})
        Me.DomainTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.RecordsGrid, Me.DomainTabPageRow})
        Me.UserTabPage.Text = "User"
        Me.UserTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserTabPageRow.AutoSize = True
        Me.EditableGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ModeComboBox, Me.FilterTextBox, Me.UserAddButton, Me.UserRemoveButton, Me.UserClearButton})
        Me.UserTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.EditableGrid, Me.UserTabPageRow})
        Me.DefaultTabPage.Text = "Default"
        Me.DefaultTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.DefaultTabPageRow.AutoSize = True
        Me.txtSourceValue.Width = 160
        Me.txtTargetValue.Width = 160
        Me.btnSaveEntry.AutoSize = True
        Me.btnSaveEntry.Text = "btnSaveEntry"
        Me.nameTextBox.Width = 160
        Me.valueTextBox.Width = 160
        Me.addUpdateButton.AutoSize = True
        Me.addUpdateButton.Text = "addUpdateButton"
        Me.removeButton.AutoSize = True
        Me.removeButton.Text = "removeButton"
        Me.clearButton.AutoSize = True
        Me.clearButton.Text = "clearButton"
        Me.DefaultTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtSourceValue, Me.txtTargetValue, Me.btnSaveEntry, Me.nameTextBox, Me.valueTextBox, Me.addUpdateButton, Me.removeButton, Me.clearButton})
        Me.PropertiesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mappingGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondContentHostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mappingGrid.Visible = False
        Me.ItemsGrid.Visible = False
        Me.SecondContentHostPanel.Visible = False
        ' the lists, boxes and panels the other halves declare: a second row of the default page (the site browser,
        ' which the code only refreshes, is left unplaced)
        Me.SaveButton.Text = "SaveButton"
        Me.RunButton.Text = "RunButton"
        Me.MainToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveButton, Me.RunButton})
        Me.ExtrasRow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExtrasRow.Height = 120
        Me.ExtrasRow.AutoScroll = True
        Me.ItemsListView.Size = New System.Drawing.Size(160, 90)
        Me.SelectionListView.Size = New System.Drawing.Size(160, 90)
        Me.RecentListView.Size = New System.Drawing.Size(160, 90)
        Me.HistoryListView.Size = New System.Drawing.Size(160, 90)
        Me.DetailTextBox.Size = New System.Drawing.Size(160, 23)
        Me.SearchTextBox.Size = New System.Drawing.Size(160, 23)
        Me.FilterTextBox.Size = New System.Drawing.Size(160, 23)
        Me.FirstLinkLabel.Size = New System.Drawing.Size(160, 23)
        Me.SecondLinkLabel.Size = New System.Drawing.Size(160, 23)
        Me.HistoryPanel.Size = New System.Drawing.Size(160, 90)
        Me.ContentHostPanel.Size = New System.Drawing.Size(160, 90)
        Me.SiteComboBox.Size = New System.Drawing.Size(160, 23)
        Me.ListComboBox.Size = New System.Drawing.Size(160, 23)
        Me.ModeComboBox.Size = New System.Drawing.Size(160, 23)
        Me.ExtrasRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ItemsListView, Me.SelectionListView, Me.RecentListView, Me.HistoryListView, Me.FirstLinkLabel, Me.SecondLinkLabel, Me.HistoryPanel, Me.ContentHostPanel})
        Me.DefaultTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.PropertiesGrid, Me.mappingGrid, Me.ItemsGrid, Me.SecondContentHostPanel, Me.DefaultTabPageRow, Me.ExtrasRow, Me.MainToolStrip2})
        Me.MappingTabPage.Text = "Mapping"
        Me.MappingTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.MappingTabPageRow.AutoSize = True
        Me.MappingAddButton.AutoSize = True
        Me.MappingAddButton.Text = "MappingAddButton"
        Me.MappingRemoveButton.AutoSize = True
        Me.MappingRemoveButton.Text = "MappingRemoveButton"
        Me.btnEditEntry.AutoSize = True
        Me.btnEditEntry.Text = "btnEditEntry"
        Me.btnRemoveEntry.AutoSize = True
        Me.btnRemoveEntry.Text = "btnRemoveEntry"
        Me.MappingTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.MappingAddButton, Me.MappingRemoveButton, Me.btnEditEntry, Me.btnRemoveEntry})
        Me.MappingTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.MetadataListView, Me.MappingTabPageRow})
        Me.BcsTabPage.Text = "Bcs"
        Me.BcsTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.BcsTabPageRow.AutoSize = True
        Me.ColumnNameTextBox.Width = 160
        Me.ColumnValueTextBox.Width = 160
        Me.AddColumnRowButton.AutoSize = True
        Me.AddColumnRowButton.Text = "AddColumnRowButton"
        Me.EditColumnRowButton.AutoSize = True
        Me.EditColumnRowButton.Text = "EditColumnRowButton"
        Me.DeleteColumnRowButton.AutoSize = True
        Me.DeleteColumnRowButton.Text = "DeleteColumnRowButton"
        Me.ImportColumnRowsButton.AutoSize = True
        Me.ImportColumnRowsButton.Text = "ImportColumnRowsButton"
        Me.ExportColumnRowsButton.AutoSize = True
        Me.ExportColumnRowsButton.Text = "ExportColumnRowsButton"
        Me.ClearColumnRowsButton.AutoSize = True
        Me.ClearColumnRowsButton.Text = "ClearColumnRowsButton"
        Me.BcsTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ColumnNameTextBox, Me.ColumnValueTextBox, Me.AddColumnRowButton, Me.EditColumnRowButton, Me.DeleteColumnRowButton, Me.ImportColumnRowsButton, Me.ExportColumnRowsButton, Me.ClearColumnRowsButton})
        Me.ColumnRowsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BcsTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.ColumnRowsGrid, Me.BcsTabPageRow})
        Me.SettingsTab.Text = "Settings"
        Me.SettingsTabRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.SettingsTabRow.AutoSize = True
        Me.MetadataListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SettingsTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.SettingsTabRow})
        Me.ColumnStoreTabPage.Text = "ColumnStore"
        Me.ColumnStoreTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnStoreTabPageRow.AutoSize = True
        Me.ColumnStoreTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ImportSharePointColumnsLink, Me.ImportMetadataColumnsLink})
        Me.sharePointColumnsTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.metadataColumnsTextBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.metadataColumnsTextBox.Width = 300
        Me.sharePointColumnsTextBox.Multiline = True
        Me.metadataColumnsTextBox.Multiline = True
        Me.ColumnStoreTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.sharePointColumnsTextBox, Me.metadataColumnsTextBox, Me.ColumnStoreTabPageRow})
        Me.BulkAttributeTabPage.Text = "BulkAttribute"
        Me.BulkAttributeTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.BulkAttributeTabPageRow.AutoSize = True
        Me.EditColumnOptionButton.AutoSize = True
        Me.EditColumnOptionButton.Text = "EditColumnOptionButton"
        Me.DeleteColumnOptionButton.AutoSize = True
        Me.DeleteColumnOptionButton.Text = "DeleteColumnOptionButton"
        Me.clearColumnOptionsButton.AutoSize = True
        Me.clearColumnOptionsButton.Text = "clearColumnOptionsButton"
        Me.BulkAttributeTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ColumnOptionAddButton, Me.EditColumnOptionButton, Me.DeleteColumnOptionButton, Me.clearColumnOptionsButton})
        Me.UserMappingGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserMappingGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UserMappingGrid.AllowUserToAddRows = False
        Me.BulkAttributeTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.UserMappingGrid, Me.BulkAttributeTabPageRow})
        Me.ListTemplateTabPage.Text = "ListTemplate"
        Me.ListTemplateTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListTemplateTabPageRow.AutoSize = True
        Me.AddTemplateButton.AutoSize = True
        Me.AddTemplateButton.Text = "AddTemplateButton"
        Me.EditTemplateButton.AutoSize = True
        Me.EditTemplateButton.Text = "EditTemplateButton"
        Me.DeleteTemplateButton.AutoSize = True
        Me.DeleteTemplateButton.Text = "DeleteTemplateButton"
        Me.clearListMappingsButton.AutoSize = True
        Me.clearListMappingsButton.Text = "clearListMappingsButton"
        Me.configureButton.AutoSize = True
        Me.configureButton.Text = "configureButton"
        Me.ListTemplateTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListComboBox, Me.SiteComboBox, Me.AddTemplateButton, Me.EditTemplateButton, Me.DeleteTemplateButton, Me.clearListMappingsButton, Me.configureButton})
        Me.TemplateGrid.Dock = System.Windows.Forms.DockStyle.Fill
        ' The list template pairs: the table's columns are the names the add writes (keyed on the source template, as
        ' its Find takes it); the grid's columns the names the save reads its cells by.
        Me.listMappingTable.Columns.Add(ExportWizard.Strings2.dny(), GetType(String))
        Me.listMappingTable.Columns.Add(ExportWizard.Strings2.dob(), GetType(String))
        Me.listMappingTable.PrimaryKey = New System.Data.DataColumn() {Me.listMappingTable.Columns(ExportWizard.Strings2.dny())}
        Me.TemplateGrid.AutoGenerateColumns = False
        Me.TemplateGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TemplateGrid.AllowUserToAddRows = False
        Me.TemplateGrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = ExportWizard.Strings2.SourceTemplateColumn(), .DataPropertyName = ExportWizard.Strings2.dny()})
        Me.TemplateGrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = ExportWizard.Strings2.TargetTemplateColumn(), .DataPropertyName = ExportWizard.Strings2.dob()})
        Me.TemplateGrid.DataSource = Me.listMappingTable
        Me.listsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listsListView.Visible = False
        Me.ListTemplateTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.TemplateGrid, Me.listsListView, Me.ListTemplateTabPageRow})
        Me.SelectNodeTabPage.Text = "SelectNode"
        Me.SelectNodeTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.SelectNodeTabPageRow.AutoSize = True
        Me.OverviewListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectNodeTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.OverviewListView, Me.SelectNodeTabPageRow})
        Me.PermissionTabPage.Text = "Permission"
        Me.PermissionTabPageRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionTabPageRow.AutoSize = True
        Me.addButton2.AutoSize = True
        Me.addButton2.Text = "addButton2"
        Me.addButton3.AutoSize = True
        Me.addButton3.Text = "addButton3"
        Me.PermissionTabPageRow.Controls.AddRange(New System.Windows.Forms.Control() {Me.addButton2, Me.addButton3})
        Me.uwvView.Dock = System.Windows.Forms.DockStyle.Fill
        ' the permission pairs: the first list's checked names fill the first box, the second list's the second box
        Me.TargetListView.Bounds = New System.Drawing.Rectangle(4, 4, 200, 90)
        Me.PasswordTextBox.Bounds = New System.Drawing.Rectangle(4, 98, 200, 23)
        Me.SourceListView.Bounds = New System.Drawing.Rectangle(212, 4, 200, 90)
        Me.UrlTextBox.Bounds = New System.Drawing.Rectangle(212, 98, 200, 23)
        Me.TargetListView.CheckBoxes = True
        Me.SourceListView.CheckBoxes = True
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListPanel.Height = 126
        Me.ListPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.TargetListView, Me.PasswordTextBox, Me.SourceListView, Me.UrlTextBox})
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonPanel.Height = 32
        Me.ButtonPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.PermissionAddButton, Me.PermissionRemoveButton, Me.PermissionClearButton})
        Me.SiteListGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SiteListGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SiteListGrid.AllowUserToAddRows = False
        Me.uwvView.Visible = False
        Me.PermissionTabPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.SiteListGrid, Me.uwvView, Me.ButtonPanel, Me.ListPanel, Me.PermissionTabPageRow})
        Me.SettingsTabControl.TabPages.AddRange(New System.Windows.Forms.TabPage() {Me.DomainTabPage, Me.UserTabPage, Me.DefaultTabPage, Me.MappingTabPage, Me.BcsTabPage, Me.SettingsTab, Me.ColumnStoreTabPage, Me.BulkAttributeTabPage, Me.ListTemplateTabPage, Me.SelectNodeTabPage, Me.PermissionTabPage})
        '
        ' the lists' views
        '
        ' (the code files items into the lists' groups by position, up to the sixth: six groups each)
        Me.MetadataListView.View = System.Windows.Forms.View.Details
        Me.MetadataListView.FullRowSelect = True
        Me.MetadataListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.OverviewListView.View = System.Windows.Forms.View.Details
        Me.OverviewListView.FullRowSelect = True
        Me.OverviewListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.listsListView.View = System.Windows.Forms.View.Details
        Me.listsListView.FullRowSelect = True
        Me.listsListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.ItemsListView.View = System.Windows.Forms.View.Details
        Me.ItemsListView.FullRowSelect = True
        Me.ItemsListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.SelectionListView.View = System.Windows.Forms.View.Details
        Me.SelectionListView.FullRowSelect = True
        Me.SelectionListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.RecentListView.View = System.Windows.Forms.View.Details
        Me.RecentListView.FullRowSelect = True
        Me.RecentListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.HistoryListView.View = System.Windows.Forms.View.Details
        Me.HistoryListView.FullRowSelect = True
        Me.HistoryListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.SourceListView.View = System.Windows.Forms.View.Details
        Me.SourceListView.FullRowSelect = True
        Me.SourceListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        Me.TargetListView.View = System.Windows.Forms.View.Details
        Me.TargetListView.FullRowSelect = True
        Me.TargetListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup("1"), New System.Windows.Forms.ListViewGroup("2"), New System.Windows.Forms.ListViewGroup("3"), New System.Windows.Forms.ListViewGroup("4"), New System.Windows.Forms.ListViewGroup("5"), New System.Windows.Forms.ListViewGroup("6")})
        '
        ' MappingSettingsForm
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Name = "MappingSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.SettingsTabControl.ResumeLayout(False)
        Me.MainSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        '
        ' the handlers the form's halves hold and no code joins
        '
        AddHandler Me.Load, AddressOf Me.InitializeMappingOptions
        AddHandler Me.Load, AddressOf Me.OnFormLoad
        AddHandler Me.Shown, AddressOf Me.RefreshProcessStatus
        AddHandler Me.FormClosing, AddressOf Me.SaveChangesOnClose
        AddHandler Me.NavigationTreeView.AfterSelect, AddressOf Me.OnTreeNodeSelected
        AddHandler Me.NavigationTreeView.BeforeSelect, AddressOf Me.SaveChangedMappings
        AddHandler Me.processStatusUpdater.RunTask, AddressOf Me.HandleActionRequest
        AddHandler Me.AddNodeButton.Click, AddressOf Me.OnAddItemClicked
        AddHandler Me.EditNodeButton.Click, AddressOf Me.SaveSelectedNode
        AddHandler Me.DeleteNodeButton.Click, AddressOf Me.OnDeleteNodeClick
        AddHandler Me.MappingAddButton.Click, AddressOf Me.OpenOptionsDialog
        AddHandler Me.MappingRemoveButton.Click, AddressOf Me.OnResetClick
        AddHandler Me.DomainAddButton.Click, AddressOf Me.SaveEntry
        AddHandler Me.DomainRemoveButton.Click, AddressOf Me.RemoveSelectedRow2
        AddHandler Me.DomainClearButton.Click, AddressOf Me.ClearAllRows3
        AddHandler Me.UserAddButton.Click, AddressOf Me.SaveEntryFromInputs
        AddHandler Me.UserRemoveButton.Click, AddressOf Me.RemoveSelectedRow
        AddHandler Me.UserClearButton.Click, AddressOf Me.ClearAllRows
        AddHandler Me.btnSaveEntry.Click, AddressOf Me.OnSaveEntryClick
        AddHandler Me.btnEditEntry.Click, AddressOf Me.OnEditClick
        AddHandler Me.btnRemoveEntry.Click, AddressOf Me.OnResetClick
        AddHandler Me.MetadataListView.MouseDoubleClick, AddressOf Me.OnGroupMouseClick
        AddHandler Me.MetadataListView.KeyDown, AddressOf Me.OnKeyDown
        AddHandler Me.PermissionAddButton.Click, AddressOf Me.OnAddClick
        AddHandler Me.PermissionRemoveButton.Click, AddressOf Me.OnRemoveClick
        AddHandler Me.PermissionClearButton.Click, AddressOf Me.OnClearClick
        AddHandler Me.TargetListView.ItemChecked, AddressOf Me.OnFirstListItemChecked
        AddHandler Me.SourceListView.ItemChecked, AddressOf Me.OnSecondListItemChecked
        AddHandler Me.TargetListView.ItemSelectionChanged, AddressOf Me.OnFirstListItemSelectionChanged
        AddHandler Me.SourceListView.ItemSelectionChanged, AddressOf Me.OnSecondListItemSelectionChanged
        AddHandler Me.ColumnOptionAddButton.Click, AddressOf Me.AddColumnOption
        AddHandler Me.DeleteColumnOptionButton.Click, AddressOf Me.RemoveColumnOption
        AddHandler Me.clearColumnOptionsButton.Click, AddressOf Me.ClearColumnOptions
        AddHandler Me.ListComboBox.KeyPress, AddressOf Me.OnSearchKeyPress
        AddHandler Me.listsListView.SelectedIndexChanged, AddressOf Me.OnListSelectionChanged
        AddHandler Me.AddTemplateButton.Click, AddressOf Me.SaveMapping
        AddHandler Me.EditTemplateButton.Click, AddressOf Me.BeginEditMapping
        AddHandler Me.DeleteTemplateButton.Click, AddressOf Me.RemoveMapping
        AddHandler Me.clearListMappingsButton.Click, AddressOf Me.ClearMappings
        AddHandler Me.sharePointColumnsTextBox.TextChanged, AddressOf Me.ApplyColumnLists
        AddHandler Me.metadataColumnsTextBox.TextChanged, AddressOf Me.ApplyColumnLists
        AddHandler Me.ImportSharePointColumnsLink.LinkClicked, AddressOf Me.ImportSharePointColumns
        AddHandler Me.ImportMetadataColumnsLink.LinkClicked, AddressOf Me.ImportMetadataColumns
    End Sub

End Class
End Namespace
