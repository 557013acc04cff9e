' The layout of ActivityExport.MetadataMappingForm, whose designer file (MetadataMappingForm.Designer.vb) declares no
' control: the controls its code names, with the types and plain layout of the same-named controls of the built
' MappingWizard.MappingWizardForm (its designer halves), the others by their use: one tab page per wizard step.
Namespace ActivityExport

    Partial Class MetadataMappingForm

        Private components As System.ComponentModel.IContainer

        ' The built MappingWizardForm's buttons and links for the same handlers (joined below).
        Friend WithEvents EditButton As System.Windows.Forms.Button
        Friend WithEvents ResetAllButton As System.Windows.Forms.Button
        Friend WithEvents NewButton As System.Windows.Forms.Button
        Friend WithEvents BrowseSharePointButton As System.Windows.Forms.Button
        Friend WithEvents BrowseMetadatabutton As System.Windows.Forms.Button
        Friend WithEvents AddButton As System.Windows.Forms.Button
        Friend WithEvents btnMapDomain As System.Windows.Forms.Button
        Friend WithEvents btnMapUsers As System.Windows.Forms.Button
        Friend WithEvents btnMappermissions As System.Windows.Forms.Button
        Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
        Friend WithEvents btnDeleteAllDomain As System.Windows.Forms.ToolStripButton
        Friend WithEvents btnDeleteDomain As System.Windows.Forms.ToolStripButton
        Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
        Friend WithEvents btnRemoveAlluser As System.Windows.Forms.ToolStripButton
        Friend WithEvents btnDeleteuser As System.Windows.Forms.ToolStripButton
        Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
        Friend WithEvents btnDeleteAllPermission As System.Windows.Forms.ToolStripButton
        Friend WithEvents btnDeletePermission As System.Windows.Forms.ToolStripButton
        Friend WithEvents lnkLoadSourcePermissionsFromnetwork As System.Windows.Forms.LinkLabel
        Friend WithEvents lnkLoadPermissionsFromSP As System.Windows.Forms.LinkLabel
        Friend WithEvents lnkSPusersFromsite As System.Windows.Forms.LinkLabel

        Friend WithEvents WizardPages As Controls2.WizardControl
        Friend WithEvents MigratePage As System.Windows.Forms.TabPage
        Friend WithEvents MappingPage As System.Windows.Forms.TabPage
        Friend WithEvents DomainMappingPage As System.Windows.Forms.TabPage
        Friend WithEvents UserMappingPage As System.Windows.Forms.TabPage
        Friend WithEvents PermissionMappingPage As System.Windows.Forms.TabPage
        Friend WithEvents CharacterMappingPage As System.Windows.Forms.TabPage
        Friend WithEvents ColumnMappingPage As System.Windows.Forms.TabPage
        Friend WithEvents MappingToolPage As System.Windows.Forms.TabPage
        Friend WithEvents UpgradePage As System.Windows.Forms.TabPage
        Friend WithEvents TemplateTreeView As System.Windows.Forms.TreeView
        Friend WithEvents TemplateImageList As System.Windows.Forms.ImageList
        Friend WithEvents PropertyImageList As System.Windows.Forms.ImageList
        Friend WithEvents ItemsToMapListView As System.Windows.Forms.ListView
        Friend WithEvents TemplateListView As System.Windows.Forms.ListView
        Friend WithEvents lblTemplateName As System.Windows.Forms.Label
        Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
        Friend WithEvents ButtonsToolStrip As System.Windows.Forms.ToolStrip
        Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents DeleteButton As System.Windows.Forms.Button
        Friend WithEvents RemoveButton As System.Windows.Forms.Button
        Friend WithEvents ProfileList As System.Windows.Forms.ListBox
        Friend WithEvents DomainGridView As System.Windows.Forms.DataGridView
        Friend WithEvents UserGridView As System.Windows.Forms.DataGridView
        Friend WithEvents permissionsGridview As System.Windows.Forms.DataGridView
        Friend WithEvents DomainMappingDGV As System.Windows.Forms.DataGridView
        Friend WithEvents UserMappingDGV As System.Windows.Forms.DataGridView
        Friend WithEvents PermissionMappingDGV As System.Windows.Forms.DataGridView
        Friend WithEvents SourceDomainListview As System.Windows.Forms.ListView
        Friend WithEvents DestinationDomainListView As System.Windows.Forms.ListView
        Friend WithEvents SourceUsersListView As System.Windows.Forms.ListView
        Friend WithEvents DestinationUsersListView As System.Windows.Forms.ListView
        Friend WithEvents SourcePermissionListView As System.Windows.Forms.ListView
        Friend WithEvents DestinationPermissionListView As System.Windows.Forms.ListView
        Friend WithEvents txtSourceDomain As System.Windows.Forms.TextBox
        Friend WithEvents txtDestinationDomain As System.Windows.Forms.TextBox
        Friend WithEvents txtsourceUser As System.Windows.Forms.ComboBox
        Friend WithEvents txtDestinationUser As System.Windows.Forms.ComboBox
        Friend WithEvents txtSourcePermission As System.Windows.Forms.TextBox
        Friend WithEvents txtDestinationPermission As System.Windows.Forms.TextBox
        Friend WithEvents lnksourceDomain As System.Windows.Forms.LinkLabel
        Friend WithEvents lnkDestinationDomain As System.Windows.Forms.LinkLabel
        Friend WithEvents pnlLoadSource As System.Windows.Forms.Panel
        Friend WithEvents pnlLoadDestination As System.Windows.Forms.Panel
        Friend WithEvents pnlLoadPermission As System.Windows.Forms.Panel
        Friend WithEvents pnlLoadTargetPermission As System.Windows.Forms.Panel
        Friend WithEvents chkMapDependents As System.Windows.Forms.CheckBox
        Friend WithEvents CharacterMappingControl1 As Controls2.CharacterMappingControl
        Friend WithEvents RtxtSharePointColumns As System.Windows.Forms.RichTextBox
        Friend WithEvents RtxtMetadataColumns As System.Windows.Forms.RichTextBox
        Friend WithEvents MappingBrowser As System.Windows.Forms.WebBrowser
        Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.WizardPages = New Controls2.WizardControl()
            Me.MigratePage = New System.Windows.Forms.TabPage()
            Me.MappingPage = New System.Windows.Forms.TabPage()
            Me.DomainMappingPage = New System.Windows.Forms.TabPage()
            Me.UserMappingPage = New System.Windows.Forms.TabPage()
            Me.PermissionMappingPage = New System.Windows.Forms.TabPage()
            Me.CharacterMappingPage = New System.Windows.Forms.TabPage()
            Me.ColumnMappingPage = New System.Windows.Forms.TabPage()
            Me.MappingToolPage = New System.Windows.Forms.TabPage()
            Me.UpgradePage = New System.Windows.Forms.TabPage()
            Me.TemplateTreeView = New System.Windows.Forms.TreeView()
            Me.TemplateImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.PropertyImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.ItemsToMapListView = New System.Windows.Forms.ListView()
            Me.TemplateListView = New System.Windows.Forms.ListView()
            Me.lblTemplateName = New System.Windows.Forms.Label()
            Me.ButtonPanel = New System.Windows.Forms.Panel()
            Me.ButtonsToolStrip = New System.Windows.Forms.ToolStrip()
            Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
            Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
            Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton()
            Me.CopyToolStripButton = New System.Windows.Forms.ToolStripButton()
            Me.DeleteButton = New System.Windows.Forms.Button()
            Me.RemoveButton = New System.Windows.Forms.Button()
            Me.ProfileList = New System.Windows.Forms.ListBox()
            Me.DomainGridView = New System.Windows.Forms.DataGridView()
            Me.UserGridView = New System.Windows.Forms.DataGridView()
            Me.permissionsGridview = New System.Windows.Forms.DataGridView()
            Me.DomainMappingDGV = New System.Windows.Forms.DataGridView()
            Me.UserMappingDGV = New System.Windows.Forms.DataGridView()
            Me.PermissionMappingDGV = New System.Windows.Forms.DataGridView()
            Me.SourceDomainListview = New System.Windows.Forms.ListView()
            Me.DestinationDomainListView = New System.Windows.Forms.ListView()
            Me.SourceUsersListView = New System.Windows.Forms.ListView()
            Me.DestinationUsersListView = New System.Windows.Forms.ListView()
            Me.SourcePermissionListView = New System.Windows.Forms.ListView()
            Me.DestinationPermissionListView = New System.Windows.Forms.ListView()
            Me.txtSourceDomain = New System.Windows.Forms.TextBox()
            Me.txtDestinationDomain = New System.Windows.Forms.TextBox()
            Me.txtsourceUser = New System.Windows.Forms.ComboBox()
            Me.txtDestinationUser = New System.Windows.Forms.ComboBox()
            Me.txtSourcePermission = New System.Windows.Forms.TextBox()
            Me.txtDestinationPermission = New System.Windows.Forms.TextBox()
            Me.lnksourceDomain = New System.Windows.Forms.LinkLabel()
            Me.lnkDestinationDomain = New System.Windows.Forms.LinkLabel()
            Me.pnlLoadSource = New System.Windows.Forms.Panel()
            Me.pnlLoadDestination = New System.Windows.Forms.Panel()
            Me.pnlLoadPermission = New System.Windows.Forms.Panel()
            Me.pnlLoadTargetPermission = New System.Windows.Forms.Panel()
            Me.chkMapDependents = New System.Windows.Forms.CheckBox()
            Me.CharacterMappingControl1 = New Controls2.CharacterMappingControl()
            Me.RtxtSharePointColumns = New System.Windows.Forms.RichTextBox()
            Me.RtxtMetadataColumns = New System.Windows.Forms.RichTextBox()
            Me.MappingBrowser = New System.Windows.Forms.WebBrowser()
            Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
            Me.EditButton = New System.Windows.Forms.Button()
            Me.ResetAllButton = New System.Windows.Forms.Button()
            Me.NewButton = New System.Windows.Forms.Button()
            Me.BrowseSharePointButton = New System.Windows.Forms.Button()
            Me.BrowseMetadatabutton = New System.Windows.Forms.Button()
            Me.AddButton = New System.Windows.Forms.Button()
            Me.btnMapDomain = New System.Windows.Forms.Button()
            Me.btnMapUsers = New System.Windows.Forms.Button()
            Me.btnMappermissions = New System.Windows.Forms.Button()
            Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
            Me.btnDeleteAllDomain = New System.Windows.Forms.ToolStripButton()
            Me.btnDeleteDomain = New System.Windows.Forms.ToolStripButton()
            Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
            Me.btnRemoveAlluser = New System.Windows.Forms.ToolStripButton()
            Me.btnDeleteuser = New System.Windows.Forms.ToolStripButton()
            Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
            Me.btnDeleteAllPermission = New System.Windows.Forms.ToolStripButton()
            Me.btnDeletePermission = New System.Windows.Forms.ToolStripButton()
            Me.lnkLoadSourcePermissionsFromnetwork = New System.Windows.Forms.LinkLabel()
            Me.lnkLoadPermissionsFromSP = New System.Windows.Forms.LinkLabel()
            Me.lnkSPusersFromsite = New System.Windows.Forms.LinkLabel()
            Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDeleteAllDomain, Me.btnDeleteDomain})
            Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRemoveAlluser, Me.btnDeleteuser})
            Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnDeleteAllPermission, Me.btnDeletePermission})
            Me.SuspendLayout()
            Me.TemplateTreeView.Dock = System.Windows.Forms.DockStyle.Left
            Me.TemplateTreeView.Width = 220
            Me.TemplateTreeView.ImageList = Me.TemplateImageList
            Me.TemplateTreeView.HideSelection = False
            Me.ButtonsToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.SaveToolStripButton, Me.DeleteToolStripButton, Me.CopyToolStripButton})
            Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.ButtonPanel.Height = 28
            Me.ButtonPanel.Controls.Add(Me.ButtonsToolStrip)
            Me.ItemsToMapListView.View = System.Windows.Forms.View.Details
            Me.ItemsToMapListView.FullRowSelect = True
            Me.TemplateListView.View = System.Windows.Forms.View.Details
            Me.TemplateListView.FullRowSelect = True
            Me.SourceDomainListview.View = System.Windows.Forms.View.Details
            Me.SourceDomainListview.FullRowSelect = True
            Me.DestinationDomainListView.View = System.Windows.Forms.View.Details
            Me.DestinationDomainListView.FullRowSelect = True
            Me.SourceUsersListView.View = System.Windows.Forms.View.Details
            Me.SourceUsersListView.FullRowSelect = True
            Me.DestinationUsersListView.View = System.Windows.Forms.View.Details
            Me.DestinationUsersListView.FullRowSelect = True
            Me.SourcePermissionListView.View = System.Windows.Forms.View.Details
            Me.SourcePermissionListView.FullRowSelect = True
            Me.DestinationPermissionListView.View = System.Windows.Forms.View.Details
            Me.DestinationPermissionListView.FullRowSelect = True
            Me.ItemsToMapListView.SmallImageList = Me.PropertyImageList
            Me.ItemsToMapListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
            Me.SourcePermissionListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
            Me.DestinationPermissionListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
            Me.SourceUsersListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
            Me.DestinationUsersListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup(), New System.Windows.Forms.ListViewGroup()})
            Me.ItemsToMapListView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MigratePage.Controls.AddRange(New System.Windows.Forms.Control() {Me.TemplateListView, Me.lblTemplateName})
            Me.MappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.EditButton, Me.ResetAllButton, Me.NewButton, Me.ItemsToMapListView, Me.DeleteButton, Me.chkMapDependents})
            Me.DomainMappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnMapDomain, Me.ToolStrip1, Me.DomainGridView, Me.DomainMappingDGV, Me.SourceDomainListview, Me.DestinationDomainListView, Me.txtSourceDomain, Me.txtDestinationDomain, Me.lnksourceDomain, Me.lnkDestinationDomain})
            Me.UserMappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnMapUsers, Me.ToolStrip3, Me.lnkSPusersFromsite, Me.UserGridView, Me.UserMappingDGV, Me.SourceUsersListView, Me.DestinationUsersListView, Me.txtsourceUser, Me.txtDestinationUser, Me.pnlLoadSource, Me.pnlLoadDestination})
            Me.PermissionMappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnMappermissions, Me.ToolStrip6, Me.lnkLoadSourcePermissionsFromnetwork, Me.lnkLoadPermissionsFromSP, Me.permissionsGridview, Me.PermissionMappingDGV, Me.SourcePermissionListView, Me.DestinationPermissionListView, Me.txtSourcePermission, Me.txtDestinationPermission, Me.pnlLoadPermission, Me.pnlLoadTargetPermission})
            Me.CharacterMappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.CharacterMappingControl1})
            Me.ColumnMappingPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.BrowseSharePointButton, Me.BrowseMetadatabutton, Me.RtxtSharePointColumns, Me.RtxtMetadataColumns})
            Me.MappingToolPage.Controls.AddRange(New System.Windows.Forms.Control() {Me.MappingBrowser})
            Me.UpgradePage.Controls.AddRange(New System.Windows.Forms.Control() {Me.AddButton, Me.ProfileList, Me.RemoveButton})
            Me.WizardPages.Dock = System.Windows.Forms.DockStyle.Fill
            Me.WizardPages.TabPages.Add(Me.MigratePage)
            Me.ClientSize = New System.Drawing.Size(860, 560)
            Me.Controls.Add(Me.WizardPages)
            Me.Controls.Add(Me.ButtonPanel)
            Me.Controls.Add(Me.TemplateTreeView)
            ' The tree's seven groups, by the position the form reads them at: the five template groups (GroupId), the
            ' column lists and the character mappings.
            Me.TemplateTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode(GroupId.ColumnMapping.ToString()), New System.Windows.Forms.TreeNode(GroupId.DomainMapping.ToString()), New System.Windows.Forms.TreeNode(GroupId.UserMapping.ToString()), New System.Windows.Forms.TreeNode(GroupId.PermissionMapping.ToString()), New System.Windows.Forms.TreeNode(GroupId.RenamingMapping.ToString()), New System.Windows.Forms.TreeNode(TaskWizard.UiText.ColumnMappingTemplates()), New System.Windows.Forms.TreeNode(TaskWizard.UiText.CharacterMappings())})
            Me.Name = "MetadataMappingForm"
            ' The handlers, each joined to the control and event of the built MappingWizardForm's handler of the same work.
            AddHandler Me.Load, AddressOf Me.LoadDefaults
            AddHandler Me.Load, AddressOf Me.StartStatusProcess
            AddHandler Me.FormClosing, AddressOf Me.SaveOnClose
            AddHandler Me.TemplateTreeView.AfterSelect, AddressOf Me.OnTemplateNodeSelected
            AddHandler Me.TemplateTreeView.BeforeSelect, AddressOf Me.OnTemplateNodeBeforeSelect
            AddHandler Me.TemplateTreeView.AfterCollapse, AddressOf Me.RefreshNodeOnImageChange
            AddHandler Me.TemplateTreeView.KeyDown, AddressOf Me.OnTreeKeyDown
            AddHandler Me.TemplateTreeView.DrawNode, AddressOf Me.OnDrawTreeNode
            AddHandler Me.NewToolStripButton.Click, AddressOf Me.OnTreeSelectionChanged
            AddHandler Me.SaveToolStripButton.Click, AddressOf Me.OnTreeNodeActivated
            AddHandler Me.DeleteToolStripButton.Click, AddressOf Me.OnDeleteClicked
            AddHandler Me.CopyToolStripButton.Click, AddressOf Me.CopyTemplateNode
            AddHandler Me.TemplateListView.KeyDown, AddressOf Me.OnListItemKeyDown
            AddHandler Me.ItemsToMapListView.SelectedIndexChanged, AddressOf Me.OnItemSelectionChanged
            AddHandler Me.ItemsToMapListView.KeyPress, AddressOf Me.OnKeyPress
            AddHandler Me.ItemsToMapListView.MouseDoubleClick, AddressOf Me.OnMouseClick
            AddHandler Me.WizardPages.KeyDown, AddressOf Me.OnTemplateTreeKeyDown
            AddHandler Me.WizardPages.PreviewKeyDown, AddressOf Me.OnTemplateTreePreviewKeyDown
            AddHandler Me.MappingBrowser.Navigating, AddressOf Me.OnBrowserNavigating
            AddHandler Me.RtxtSharePointColumns.TextChanged, AddressOf Me.ApplySharePointColumns
            AddHandler Me.RtxtMetadataColumns.TextChanged, AddressOf Me.ApplySharePointColumns
            AddHandler Me.RemoveButton.Click, AddressOf Me.ConfirmAndDeleteProfile
            AddHandler Me.SourcePermissionListView.ItemSelectionChanged, AddressOf Me.ToggleSourcePermissionCheck
            AddHandler Me.SourceDomainListview.ItemSelectionChanged, AddressOf Me.OnSourceDomainSelectionChanged
            AddHandler Me.SourceDomainListview.ItemChecked, AddressOf Me.OnSourceDomainItemChecked
            AddHandler Me.DestinationDomainListView.SelectedIndexChanged, AddressOf Me.ShowSelectedDestinationDomain
            AddHandler Me.SourceUsersListView.SelectedIndexChanged, AddressOf Me.ShowSelectedSourceUser
            AddHandler Me.DestinationUsersListView.SelectedIndexChanged, AddressOf Me.ShowSelectedDestinationUser
            AddHandler Me.DomainGridView.CellEndEdit, AddressOf Me.OnDomainGridCellChanged
            AddHandler Me.UserGridView.CellEndEdit, AddressOf Me.OnUserGridCellChanged
            AddHandler Me.permissionsGridview.CellEndEdit, AddressOf Me.OnPermissionGridCellChanged
            AddHandler Me.EditButton.Click, AddressOf Me.OnEditClick
            AddHandler Me.ResetAllButton.Click, AddressOf Me.OnRefreshClick
            AddHandler Me.NewButton.Click, AddressOf Me.OnAddItemsClick
            AddHandler Me.BrowseSharePointButton.Click, AddressOf Me.AddSharePointColumns
            AddHandler Me.BrowseMetadatabutton.Click, AddressOf Me.AddMetadataColumns
            AddHandler Me.AddButton.Click, AddressOf Me.AddProfile
            AddHandler Me.btnMapDomain.Click, AddressOf Me.SaveDomainMapping
            AddHandler Me.btnDeleteDomain.Click, AddressOf Me.RemoveSelectedDomainRow
            AddHandler Me.btnDeleteAllDomain.Click, AddressOf Me.ClearDomainRows
            AddHandler Me.btnMapUsers.Click, AddressOf Me.SaveUserMapping
            AddHandler Me.btnDeleteuser.Click, AddressOf Me.RemoveSelectedUserRow
            AddHandler Me.btnRemoveAlluser.Click, AddressOf Me.ClearUserRows
            AddHandler Me.btnMappermissions.Click, AddressOf Me.SavePermissionMapping
            AddHandler Me.btnDeletePermission.Click, AddressOf Me.RemoveSelectedPermissionRow
            AddHandler Me.btnDeleteAllPermission.Click, AddressOf Me.ClearPermissionRows
            AddHandler Me.lnkLoadSourcePermissionsFromnetwork.LinkClicked, AddressOf Me.OnSourcePermissionLinkClicked
            AddHandler Me.lnkLoadPermissionsFromSP.LinkClicked, AddressOf Me.OnLoadDestinationPermissionsLinkClicked
            AddHandler Me.lnkSPusersFromsite.LinkClicked, AddressOf Me.ReloadDestinationUsersLinkClicked
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
