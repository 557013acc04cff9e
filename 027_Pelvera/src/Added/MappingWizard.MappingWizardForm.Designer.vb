' MappingWizard.MappingWizardForm's designer half: the first commit declares its controls (MappingWizardForm.Designer.vb,
' .2.Designer.vb, .3.designer.vb) but holds no InitializeComponent in any file. Written here in its plainest form:
' every declared control created, and nested as the form's code uses them (the template tree beside the nine wizard
' pages, each page's lists, grids, tool strips and buttons, the column list's groups, the drop-down menus). The
' layout panels the code never reads are created and left unplaced; the tree's six groups (columns, domains, users,
' permissions, character mappings, other; their texts are the string tables' placeholders) and the handlers the form's
' files hold and no code joins (template tree, tool strip, lists, grids, buttons, the status updater's process start),
' joined to the controls and events their names and arguments name.
Namespace MappingWizard
Partial Class MappingWizardForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TemplateImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.PropertyImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TemplatePanel = New System.Windows.Forms.Panel()
        Me.TemplateListPanel = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.ButtonsToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.labelPanel = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.TemplateTreeView = New System.Windows.Forms.TreeView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.WizardPages = New Controls2.WizardControl()
        Me.ListTab = New System.Windows.Forms.TabPage()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.TemplateListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnTab = New System.Windows.Forms.TabPage()
        Me.DomainTab = New System.Windows.Forms.TabPage()
        Me.RenamingTab = New System.Windows.Forms.TabPage()
        Me.FavouritesTab = New System.Windows.Forms.TabPage()
        Me.ProfileTab = New System.Windows.Forms.TabPage()
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RtxtSharePointColumns = New System.Windows.Forms.RichTextBox()
        Me.BrowseSharePointButton = New System.Windows.Forms.Button()
        Me.BrowseMetadatabutton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RtxtMetadataColumns = New System.Windows.Forms.RichTextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ListBox()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.CharacterMappingControl1 = New Controls2.CharacterMappingControl()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblTemplateName = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.ItemsToMapListView = New System.Windows.Forms.ListView()
        Me.SharePointColumns = New System.Windows.Forms.ColumnHeader()
        Me.[Type] = New System.Windows.Forms.ColumnHeader()
        Me.SourceValue = New System.Windows.Forms.ColumnHeader()
        Me.Alternate = New System.Windows.Forms.ColumnHeader()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.NewButton = New System.Windows.Forms.Button()
        Me.LoadButton = New System.Windows.Forms.Button()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.ResetAllButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.btnLoadSourceDomain = New System.Windows.Forms.Button()
        Me.SourceDomainListview = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.btnLoadDestinationDomain = New System.Windows.Forms.Button()
        Me.DestinationDomainListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer()
        Me.txtSourceDomain = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnMapDomain = New System.Windows.Forms.Button()
        Me.txtDestinationDomain = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.DomainGridView = New System.Windows.Forms.DataGridView()
        Me.sourcedomain = New DataGridViewTextBoxColumn()
        Me.Destinationdomain = New DataGridViewTextBoxColumn()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.btnDeleteAllDomain = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDeleteDomain = New System.Windows.Forms.ToolStripButton()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lnksourceDomain = New System.Windows.Forms.LinkLabel()
        Me.lnkDestinationDomain = New System.Windows.Forms.LinkLabel()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.MappingBrowserTab = New System.Windows.Forms.TabPage()
        Me.MappingBrowser = New System.Windows.Forms.WebBrowser()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.btnCustomProperties = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.RtxtCustomProperties = New System.Windows.Forms.RichTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.UserTab = New System.Windows.Forms.TabPage()
        Me.UserMappingPanel = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer()
        Me.txtsourceUser = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDestinationUser = New System.Windows.Forms.ComboBox()
        Me.LoadFromButton = New System.Windows.Forms.Button()
        Me.btnMapUsers = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.pnlLoadSource = New System.Windows.Forms.Panel()
        Me.lnkUserFromDC = New System.Windows.Forms.LinkLabel()
        Me.lnkuserFromNetwork = New System.Windows.Forms.LinkLabel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.NetworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DomainControllerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourceUsersListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.pnlLoadDestination = New System.Windows.Forms.Panel()
        Me.lnkSPusersFromDC = New System.Windows.Forms.LinkLabel()
        Me.lnkSPusersFromsite = New System.Windows.Forms.LinkLabel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.ToolStrip5 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SPsitetoolstripitem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SPDomainControllerToolStripItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationUsersListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.UserGridView = New System.Windows.Forms.DataGridView()
        Me.SourceUsers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationUsers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.btnRemoveAlluser = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDeleteuser = New System.Windows.Forms.ToolStripButton()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PermissionTab = New System.Windows.Forms.TabPage()
        Me.PermissionMappingpanel = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.pnlLoadPermission = New System.Windows.Forms.Panel()
        Me.lnkLoadSourcePermissionsFromnetwork = New System.Windows.Forms.LinkLabel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.ToolStrip7 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton3 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.sourcePermissionFromNetwork = New System.Windows.Forms.ToolStripMenuItem()
        Me.SourcePermissionListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.pnlLoadTargetPermission = New System.Windows.Forms.Panel()
        Me.lnkLoadPermissionsFromSP = New System.Windows.Forms.LinkLabel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.ToolStrip8 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton4 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TargetPermissionsFromSP = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinationPermissionListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.SplitContainer11 = New System.Windows.Forms.SplitContainer()
        Me.txtSourcePermission = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ButtonLoadMappedPermission = New System.Windows.Forms.Button()
        Me.btnMappermissions = New System.Windows.Forms.Button()
        Me.txtDestinationPermission = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.permissionsGridview = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.chkMapDependents = New System.Windows.Forms.CheckBox()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.btnDeleteAllPermission = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDeletePermission = New System.Windows.Forms.ToolStripButton()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        Me.WizardPages.TabPages.Add(Me.ListTab)
        Me.WizardPages.TabPages.Add(Me.ColumnTab)
        Me.WizardPages.TabPages.Add(Me.DomainTab)
        Me.WizardPages.TabPages.Add(Me.UserTab)
        Me.WizardPages.TabPages.Add(Me.PermissionTab)
        Me.WizardPages.TabPages.Add(Me.RenamingTab)
        Me.WizardPages.TabPages.Add(Me.ProfileTab)
        Me.WizardPages.TabPages.Add(Me.FavouritesTab)
        Me.WizardPages.TabPages.Add(Me.MappingBrowserTab)
        Me.WizardPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TemplateTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TemplateTreeView.ImageList = Me.TemplateImageList
        Me.TemplateTreeView.HideSelection = False
        Me.lblTemplateName.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.ToolStripSeparator1, Me.SaveToolStripButton, Me.ToolStripSeparator3, Me.DeleteToolStripButton, Me.ToolStripSeparator2, Me.CopyToolStripButton})
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel5, Me.btnDeleteAllDomain, Me.ToolStripSeparator5, Me.btnDeleteDomain})
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1})
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.btnRemoveAlluser, Me.ToolStripSeparator6, Me.btnDeleteuser})
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1})
        Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton2})
        Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel4, Me.btnDeleteAllPermission, Me.ToolStripSeparator8, Me.btnDeletePermission})
        Me.ToolStrip7.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton3})
        Me.ToolStrip8.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton4})
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NetworkToolStripMenuItem, Me.DomainControllerToolStripMenuItem})
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SPsitetoolstripitem, Me.SPDomainControllerToolStripItem})
        Me.ToolStripDropDownButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sourcePermissionFromNetwork})
        Me.ToolStripDropDownButton4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TargetPermissionsFromSP})
        Me.ItemsToMapListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SharePointColumns, Me.[Type], Me.SourceValue, Me.Alternate})
        Me.ItemsToMapListView.View = System.Windows.Forms.View.Details
        Me.TemplateListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.TemplateListView.View = System.Windows.Forms.View.Details
        Me.SourceDomainListview.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6})
        Me.SourceDomainListview.View = System.Windows.Forms.View.Details
        Me.DestinationDomainListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7})
        Me.DestinationDomainListView.View = System.Windows.Forms.View.Details
        Me.SourceUsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.SourceUsersListView.View = System.Windows.Forms.View.Details
        Me.DestinationUsersListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.DestinationUsersListView.View = System.Windows.Forms.View.Details
        Me.SourcePermissionListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.SourcePermissionListView.View = System.Windows.Forms.View.Details
        Me.DestinationPermissionListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.DestinationPermissionListView.View = System.Windows.Forms.View.Details
        Me.ItemsToMapListView.FullRowSelect = True
        Me.ItemsToMapListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
        Me.SourceDomainListview.CheckBoxes = True
        Me.DomainGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.sourcedomain, Me.Destinationdomain})
        Me.sourcedomain.DataPropertyName = ""
        Me.Destinationdomain.DataPropertyName = ""
        Me.UserGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SourceUsers, Me.DestinationUsers})
        Me.SourceUsers.DataPropertyName = ""
        Me.DestinationUsers.DataPropertyName = ""
        Me.permissionsGridview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.DataGridViewTextBoxColumn5.DataPropertyName = ""
        Me.DataGridViewTextBoxColumn6.DataPropertyName = ""
        Me.DomainGridView.AutoGenerateColumns = True
        Me.DomainGridView.AllowUserToAddRows = False
        Me.DomainGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserGridView.AutoGenerateColumns = True
        Me.UserGridView.AllowUserToAddRows = False
        Me.UserGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.permissionsGridview.AutoGenerateColumns = True
        Me.permissionsGridview.AllowUserToAddRows = False
        Me.permissionsGridview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SplitContainer1, Me.ButtonsToolStrip, Me.Cancel_Button})
        Me.SplitContainer1.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TemplateTreeView})
        Me.SplitContainer1.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.WizardPages, Me.lblTemplateName})
        Me.ListTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.TemplateListView, Me.TitleLabel, Me.DescriptionLabel})
        Me.ColumnTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.ItemsToMapListView, Me.ButtonPanel})
        Me.ButtonPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.NewButton, Me.LoadButton, Me.EditButton, Me.ResetAllButton, Me.DeleteButton})
        Me.DomainTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.DomainGridView, Me.ToolStrip1, Me.SourceDomainListview, Me.DestinationDomainListView, Me.lnksourceDomain, Me.lnkDestinationDomain, Me.btnLoadSourceDomain, Me.btnLoadDestinationDomain, Me.Label4, Me.txtSourceDomain, Me.Label5, Me.txtDestinationDomain, Me.btnMapDomain, Me.Label12})
        Me.UserTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.UserGridView, Me.ToolStrip3, Me.ToolStrip4, Me.ToolStrip5, Me.SourceUsersListView, Me.pnlLoadSource, Me.DestinationUsersListView, Me.pnlLoadDestination, Me.Label2, Me.txtsourceUser, Me.Label3, Me.txtDestinationUser, Me.LoadFromButton, Me.btnMapUsers, Me.Label13})
        Me.pnlLoadSource.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label17, Me.lnkUserFromDC, Me.lnkuserFromNetwork})
        Me.pnlLoadDestination.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label18, Me.lnkSPusersFromDC, Me.lnkSPusersFromsite})
        Me.PermissionTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.permissionsGridview, Me.ToolStrip6, Me.ToolStrip7, Me.ToolStrip8, Me.SourcePermissionListView, Me.pnlLoadPermission, Me.DestinationPermissionListView, Me.pnlLoadTargetPermission, Me.Label14, Me.txtSourcePermission, Me.Label15, Me.txtDestinationPermission, Me.ButtonLoadMappedPermission, Me.btnMappermissions, Me.chkMapDependents, Me.Label16})
        Me.pnlLoadPermission.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label19, Me.lnkLoadSourcePermissionsFromnetwork})
        Me.pnlLoadTargetPermission.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label20, Me.lnkLoadPermissionsFromSP})
        Me.RenamingTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.CharacterMappingControl1})
        Me.ProfileTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.ProfileList, Me.AddButton, Me.RemoveButton, Me.BannerLabel, Me.Label11})
        Me.FavouritesTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.RtxtSharePointColumns, Me.BrowseSharePointButton, Me.Label9, Me.RtxtMetadataColumns, Me.BrowseMetadatabutton, Me.Label22, Me.RtxtCustomProperties, Me.btnCustomProperties, Me.Label6, Me.Label10, Me.Label23})
        Me.MappingBrowserTab.Controls.AddRange(New System.Windows.Forms.Control() {Me.MappingBrowser})
        Me.TemplateTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode(ResourceStrings.ColumnMapping()), New System.Windows.Forms.TreeNode(ResourceStrings.DomainMapping()), New System.Windows.Forms.TreeNode(ResourceStrings.UserMapping()), New System.Windows.Forms.TreeNode(DocKITStringConstants.PermissionMapping), New System.Windows.Forms.TreeNode(DocKITStringConstants.characterMapping), New System.Windows.Forms.TreeNode()})
        Me.SourcePermissionListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
        Me.DestinationPermissionListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
        Me.DestinationUsersListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
        Me.SourceUsersListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
        Me.DestinationPermissionListView.CheckBoxes = True
        AddHandler Me.Load, AddressOf Me.LoadMappingDefaults
        AddHandler Me.Load, AddressOf Me.StartStatusProcess
        AddHandler Me.FormClosing, AddressOf Me.SavePendingChanges
        AddHandler Me.processStatusUpdater.ProcessStart, AddressOf Me.HandleProcessStart
        AddHandler Me.TemplateTreeView.AfterSelect, AddressOf Me.HandleTreeNodeSelected
        AddHandler Me.TemplateTreeView.BeforeCollapse, AddressOf Me.HandleTreeNodeBeforeCollapse
        AddHandler Me.TemplateTreeView.KeyDown, AddressOf Me.OnTreeKeyDown
        AddHandler Me.NewToolStripButton.Click, AddressOf Me.OnTreeNodeActivated
        AddHandler Me.SaveToolStripButton.Click, AddressOf Me.OnEditNodeClick
        AddHandler Me.DeleteToolStripButton.Click, AddressOf Me.OnDeleteClick
        AddHandler Me.CopyToolStripButton.Click, AddressOf Me.DuplicateSelectedNode
        AddHandler Me.TemplateListView.MouseDoubleClick, AddressOf Me.SelectTreeNodeForListItem
        AddHandler Me.TemplateListView.KeyDown, AddressOf Me.SelectTreeNodeOnReturnKey
        AddHandler Me.ItemsToMapListView.SelectedIndexChanged, AddressOf Me.UpdateDeleteButtonState
        AddHandler Me.ItemsToMapListView.KeyPress, AddressOf Me.HandleEnterKeyPress
        AddHandler Me.ItemsToMapListView.MouseDoubleClick, AddressOf Me.ActivateCurrentItem
        AddHandler Me.NewButton.Click, AddressOf Me.AddPropertiesFromDialog
        AddHandler Me.WizardPages.KeyDown, AddressOf Me.FocusTemplateTreeOnKeyDown
        AddHandler Me.WizardPages.PreviewKeyDown, AddressOf Me.FocusTemplateTreeOnPreviewKeyDown
        AddHandler Me.BrowseSharePointButton.Click, AddressOf Me.AddSharePointColumns
        AddHandler Me.BrowseMetadatabutton.Click, AddressOf Me.AddMetadataColumns
        AddHandler Me.RtxtSharePointColumns.TextChanged, AddressOf Me.ApplyColumnSettings
        AddHandler Me.RtxtMetadataColumns.TextChanged, AddressOf Me.ApplyColumnSettings
        AddHandler Me.AddButton.Click, AddressOf Me.OnAddProfileClicked
        AddHandler Me.RemoveButton.Click, AddressOf Me.OnRemoveProfileClicked
        AddHandler Me.btnMappermissions.Click, AddressOf Me.OnAddPermissionMappingClick
        AddHandler Me.btnDeletePermission.Click, AddressOf Me.OnRemovePermissionClick
        AddHandler Me.btnDeleteAllPermission.Click, AddressOf Me.OnClearPermissionsClick
        AddHandler Me.permissionsGridview.CellEndEdit, AddressOf Me.OnPermissionGridCellValueChanged
        AddHandler Me.ButtonLoadMappedPermission.Click, AddressOf Me.EditSecondaryGrid
        AddHandler Me.lnkLoadSourcePermissionsFromnetwork.LinkClicked, AddressOf Me.OnAddSourcePermissionLinkClicked
        AddHandler Me.sourcePermissionFromNetwork.Click, AddressOf Me.OnAddSourcePermissionClick
        AddHandler Me.lnkLoadPermissionsFromSP.LinkClicked, AddressOf Me.OnLoadTargetPermissionLinkClicked
        AddHandler Me.TargetPermissionsFromSP.Click, AddressOf Me.OnLoadTargetPermissionClick
        AddHandler Me.SourcePermissionListView.Click, AddressOf Me.OnSourcePermissionClick
        AddHandler Me.SourcePermissionListView.MouseClick, AddressOf Me.OnSourcePermissionMouseClick
        AddHandler Me.SourcePermissionListView.KeyDown, AddressOf Me.OnSourcePermissionKeyDown
        AddHandler Me.SourcePermissionListView.ItemSelectionChanged, AddressOf Me.OnPermissionItemSelectionChanged
        AddHandler Me.DestinationPermissionListView.ItemChecked, AddressOf Me.OnDestinationPermissionItemChecked
        AddHandler Me.btnDeleteuser.Click, AddressOf Me.OnRemoveUserClick
        AddHandler Me.btnRemoveAlluser.Click, AddressOf Me.OnClearUsersClick
        AddHandler Me.UserGridView.CellEndEdit, AddressOf Me.OnUserGridCellValueChanged
        AddHandler Me.DestinationUsersListView.SelectedIndexChanged, AddressOf Me.OnDestinationUserSelected
        AddHandler Me.SPDomainControllerToolStripItem.Click, AddressOf Me.OnLoadDestinationUsersClick
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ItemsToMapListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MappingBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CharacterMappingControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AcceptButton = Nothing
        Me.CancelButton = Me.Cancel_Button
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Name = "MappingWizardForm"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
