' The designer half of the template mappings window ActivityLogReports.PermissionsForm, which no first-commit file holds
' (its Designer.vb is empty): the controls its halves read, with the types their uses imply, laid out plainly – the
' settings tree beside the tab control that shows one group page at a time (ShowTabPage), each page's lists, grids,
' boxes and buttons – and the handlers no code joins. Its opener: ExportTemplateWizard's TemplateSettingsPage
' ("Manage templates", New PermissionsForm(True)).

Imports ExportTemplateWizard

Namespace ActivityLogReports

    Partial Public Class PermissionsForm

        Public Sub New(ByVal allowEmpty As Boolean)
            InitializeComponent()
            allowEmptyMapping = allowEmpty
            domainMappingGrid.DataSource = mappingTable
            mappingGrid.DataSource = cachedRows
            permMappingsGrid.DataSource = keyedRows
            importColumnsGrid.DataSource = memberRowsource
            columnOptionsGrid.DataSource = DtGridColumOptionPairsList
            templateGrid.DataSource = DtGridListTemplateMappings
            dgCustomFields.DataSource = dtCustomFields
            dgCreateAttributes.DataSource = m_dtCreateAttributes
            dgApprovalContentTypeOptions.DataSource = m_dtApprovalContentTypeOptions
        End Sub

        Friend WithEvents treeView As TreeView
        Friend WithEvents tbcntlWhltMppng As TabControl
        Friend WithEvents tbDomainMpng, tbUserMpng, tbGeneralMpng, tbColumnMpng, tbLookupMpng, tbColumnsOnTgtOnline, tbColumnOptnsMpng, tbListTemplateMpng, tbMappingsMpng, tbPermMpng As TabPage
        Friend WithEvents lblMappingType, lblSrc, emptyCheckedLabel, emptyListLabel, excludedEmptyLabel, includedEmptyLabel As Label
        Friend WithEvents btnAddUserMapping, btnAddAtrributeMapping, btnAddPermissionMapping, btnSaveEntry, btnAddEntry, btnDuplicate, btnDelete As Button
        Friend WithEvents btnAddApprovalDecision, btnAddCustomField, btnAddDest, btnApplyListTmpltMapping, btnCladdListTmpl, btnDest, btnEditCustomField, btnGetSheetName, btnGlobalPermAssignment As Button
        Friend WithEvents btnRemoveAllApprovalContentTypeOptions, btnRemoveAllColumns, btnRemoveApprovalContentTypeOptions, btnRemoveColumn, btnRemoveCustomField, btnRemoveLstTmpltMapping, btnSrc As Button
        Friend WithEvents clearRowsButton, cmdClearColOpMappings, cmdRemovePermission, removeRowButton, RemoveColumnOptionFromList_button, RefreshButtonClick As Button
        Friend WithEvents BrowsedFileText, checkedNameBox, summaryBox, excludedNameBox, includedNameBox, membersTextBox, permissionTextBox, searchTextBox As TextBox
        Friend WithEvents TxtDestinationLevel, txtBxDestinationPermLvl, txtBxSourcePermLvl, txtCustomAttributeDestination, txtCustomAttributeSource, txtMetadataColumns, txtSharepointColumns As TextBox
        Friend WithEvents CboBoxDestColumns, CboBoxSrcColumns, CboListTemplateDest, CboListTemplateSource, CboSheetname, CmboboxDestinationPermission, cmbApprovalComment, cmbApprovalContentTypeOptionAttributes, cmbApprovalDecision, cmbxDestinations As ComboBox
        Friend WithEvents checkedListView, checkedSourceList, excludedListView, groupListView, includedListView, lv_FileDetails, membersListView, permissionLevelsListView, cmboBoxDstnPermissionLvl, cmboBoxSrcPermissionLvl As ListView
        Friend WithEvents domainMappingGrid, mappingGrid, permMappingsGrid, importColumnsGrid, columnOptionsGrid, templateGrid, dgCustomFields, dgCreateAttributes, dgApprovalContentTypeOptions, DtGridDestColumns As DataGridView
        Friend WithEvents metadataImageList As ImageList
        ' The pages' other commands (the handlers in the other halves that no code joins).
        Friend WithEvents loadDomainsButton, pickDomainButton, pickIncludedButton, pickExcludedButton, saveUserPairButton, clearUserPairsButton As Button
        Friend WithEvents importSourceColumnsButton, importMetadataColumnsButton, clearCustomFieldsButton, addColumnOptionButton, editApprovalButton, refreshViewButton, resetViewButton As Button
        Friend WithEvents loadIncludedLink, loadExcludedLink, helpLink As LinkLabel

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            Me.Name = "PermissionsForm"
            Me.ClientSize = New Size(900, 600)
            Me.StartPosition = FormStartPosition.CenterParent

            treeView = New TreeView() With {.Name = "treeView", .Dock = DockStyle.Left, .Width = 220, .HideSelection = False}
            For Each group As String In New String() {ReportStrings.cvu, ReportStrings.µк, ReportStrings.cvr, ReportStrings.cvm, ReportStrings.flp, ReportStrings.µл, ReportStrings.dgi, ReportStrings.µΎ}
                treeView.Nodes.Add(group)
            Next
            tbcntlWhltMppng = New TabControl() With {.Name = "tbcntlWhltMppng", .Dock = DockStyle.Fill}
            lblMappingType = New Label() With {.Name = "lblMappingType", .Dock = DockStyle.Top, .Height = 24}
            metadataImageList = New ImageList()

            ' The group pages in ShowTabPage's order; each lays its controls out in a flow.
            tbDomainMpng = NewPage("tbDomainMpng")
            tbUserMpng = NewPage("tbUserMpng")
            tbGeneralMpng = NewPage("tbGeneralMpng")
            tbColumnMpng = NewPage("tbColumnMpng")
            tbLookupMpng = NewPage("tbLookupMpng")
            tbColumnsOnTgtOnline = NewPage("tbColumnsOnTgtOnline")
            tbColumnOptnsMpng = NewPage("tbColumnOptnsMpng")
            tbListTemplateMpng = NewPage("tbListTemplateMpng")
            tbMappingsMpng = NewPage("tbMappingsMpng")
            tbPermMpng = NewPage("tbPermMpng")

            ' Domains: the names typed or checked, their mapped name, the list of mapped pairs.
            summaryBox = NewBox("summaryBox") : checkedNameBox = NewBox("checkedNameBox")
            checkedListView = NewList("checkedListView", True) : checkedSourceList = NewList("checkedSourceList", False)
            emptyCheckedLabel = NewLabel("emptyCheckedLabel") : emptyListLabel = NewLabel("emptyListLabel")
            btnSaveEntry = NewButton("btnSaveEntry") : loadDomainsButton = NewButton("loadDomainsButton") : pickDomainButton = NewButton("pickDomainButton")
            domainMappingGrid = NewGrid("domainMappingGrid")
            Place(tbDomainMpng, summaryBox, checkedNameBox, btnSaveEntry, loadDomainsButton, checkedListView, emptyCheckedLabel, pickDomainButton, checkedSourceList, emptyListLabel, domainMappingGrid)

            ' Users: the included and excluded names and the list of mapped pairs.
            includedNameBox = NewBox("includedNameBox") : excludedNameBox = NewBox("excludedNameBox")
            includedListView = NewList("includedListView", False) : excludedListView = NewList("excludedListView", False)
            includedEmptyLabel = NewLabel("includedEmptyLabel") : excludedEmptyLabel = NewLabel("excludedEmptyLabel")
            mappingGrid = NewGrid("mappingGrid")
            loadIncludedLink = NewLink("loadIncludedLink") : loadExcludedLink = NewLink("loadExcludedLink")
            pickIncludedButton = NewButton("pickIncludedButton") : pickExcludedButton = NewButton("pickExcludedButton")
            saveUserPairButton = NewButton("saveUserPairButton") : clearUserPairsButton = NewButton("clearUserPairsButton")
            Place(tbUserMpng, includedNameBox, pickIncludedButton, excludedNameBox, pickExcludedButton, saveUserPairButton, loadIncludedLink, includedListView, includedEmptyLabel,
                  loadExcludedLink, excludedListView, excludedEmptyLabel, mappingGrid, clearUserPairsButton)

            ' The column mappings: the metadata values list and its source columns.
            lv_FileDetails = NewList("lv_FileDetails", False)
            lv_FileDetails.Columns.Add("lv_FileDetailsName", 150) : lv_FileDetails.Columns.Add("lv_FileDetailsSource", 120)
            lv_FileDetails.Columns.Add("lv_FileDetailsValue", 120) : lv_FileDetails.Columns.Add("lv_FileDetailsAlternate", 120)
            For Each group As String In New String() {"lv_FileDetailsFolder", "lv_FileDetailsFile", "lv_FileDetailsCustom"}
                lv_FileDetails.Groups.Add(group, group)
            Next
            groupListView = NewList("groupListView", False)
            CboBoxSrcColumns = NewCombo("CboBoxSrcColumns") : CboBoxDestColumns = NewCombo("CboBoxDestColumns")
            BrowsedFileText = NewBox("BrowsedFileText") : CboSheetname = NewCombo("CboSheetname") : btnGetSheetName = NewButton("btnGetSheetName")
            Place(tbColumnMpng, lv_FileDetails, CboBoxSrcColumns, CboBoxDestColumns, BrowsedFileText, CboSheetname, btnGetSheetName)

            ' The template directory: its column rows.
            importColumnsGrid = NewGrid("importColumnsGrid") : DtGridDestColumns = NewGrid("DtGridDestColumns")
            lblSrc = NewLabel("lblSrc") : btnSrc = NewButton("btnSrc") : btnDest = NewButton("btnDest") : btnAddDest = NewButton("btnAddDest")
            cmbxDestinations = NewCombo("cmbxDestinations")
            Place(tbLookupMpng, importColumnsGrid, lblSrc, btnSrc, cmbxDestinations, btnDest, btnAddDest, DtGridDestColumns)

            ' The column store: the site's and the metadata's column names, custom fields.
            txtSharepointColumns = NewBox("txtSharepointColumns", True) : txtMetadataColumns = NewBox("txtMetadataColumns", True)
            txtCustomAttributeSource = NewBox("txtCustomAttributeSource") : txtCustomAttributeDestination = NewBox("txtCustomAttributeDestination")
            btnAddCustomField = NewButton("btnAddCustomField") : btnEditCustomField = NewButton("btnEditCustomField") : btnRemoveCustomField = NewButton("btnRemoveCustomField")
            dgCustomFields = NewGrid("dgCustomFields")
            importSourceColumnsButton = NewButton("importSourceColumnsButton") : importMetadataColumnsButton = NewButton("importMetadataColumnsButton")
            clearCustomFieldsButton = NewButton("clearCustomFieldsButton")
            Place(tbColumnsOnTgtOnline, txtSharepointColumns, importSourceColumnsButton, txtMetadataColumns, importMetadataColumnsButton, txtCustomAttributeSource, txtCustomAttributeDestination,
                  btnAddCustomField, btnEditCustomField, btnRemoveCustomField, clearCustomFieldsButton, dgCustomFields)

            ' The column options: the created columns and the approval options.
            columnOptionsGrid = NewGrid("columnOptionsGrid") : dgCreateAttributes = NewGrid("dgCreateAttributes")
            btnRemoveColumn = NewButton("btnRemoveColumn") : btnRemoveAllColumns = NewButton("btnRemoveAllColumns")
            RemoveColumnOptionFromList_button = NewButton("RemoveColumnOptionFromList_button") : cmdClearColOpMappings = NewButton("cmdClearColOpMappings")
            cmbApprovalDecision = NewCombo("cmbApprovalDecision") : cmbApprovalComment = NewCombo("cmbApprovalComment")
            cmbApprovalContentTypeOptionAttributes = NewCombo("cmbApprovalContentTypeOptionAttributes")
            btnAddApprovalDecision = NewButton("btnAddApprovalDecision") : editApprovalButton = NewButton("editApprovalButton") : addColumnOptionButton = NewButton("addColumnOptionButton")
            btnRemoveApprovalContentTypeOptions = NewButton("btnRemoveApprovalContentTypeOptions") : btnRemoveAllApprovalContentTypeOptions = NewButton("btnRemoveAllApprovalContentTypeOptions")
            dgApprovalContentTypeOptions = NewGrid("dgApprovalContentTypeOptions")
            Place(tbColumnOptnsMpng, columnOptionsGrid, RemoveColumnOptionFromList_button, cmdClearColOpMappings, addColumnOptionButton, dgCreateAttributes, btnRemoveColumn, btnRemoveAllColumns,
                  cmbApprovalDecision, cmbApprovalComment, cmbApprovalContentTypeOptionAttributes, btnAddApprovalDecision, editApprovalButton, btnRemoveApprovalContentTypeOptions, btnRemoveAllApprovalContentTypeOptions, dgApprovalContentTypeOptions)

            ' The list templates: source and SharePoint template pairs.
            CboListTemplateSource = NewCombo("CboListTemplateSource") : CboListTemplateDest = NewCombo("CboListTemplateDest")
            btnCladdListTmpl = NewButton("btnCladdListTmpl") : btnRemoveLstTmpltMapping = NewButton("btnRemoveLstTmpltMapping") : btnApplyListTmpltMapping = NewButton("btnApplyListTmpltMapping")
            templateGrid = NewGrid("templateGrid")
            Place(tbListTemplateMpng, CboListTemplateSource, CboListTemplateDest, btnCladdListTmpl, btnRemoveLstTmpltMapping, btnApplyListTmpltMapping, templateGrid)

            ' The general page: the add buttons of the selected group and the search box.
            btnAddUserMapping = NewButton("btnAddUserMapping") : btnAddAtrributeMapping = NewButton("btnAddAtrributeMapping") : btnAddPermissionMapping = NewButton("btnAddPermissionMapping")
            btnDuplicate = NewButton("btnDuplicate") : btnDelete = NewButton("btnDelete") : RefreshButtonClick = NewButton("RefreshButtonClick")
            searchTextBox = NewBox("searchTextBox") : helpLink = NewLink("helpLink")
            Place(tbMappingsMpng, btnAddUserMapping, btnAddAtrributeMapping, btnAddPermissionMapping, btnDuplicate, btnDelete, RefreshButtonClick, searchTextBox, groupListView, helpLink)

            ' Permissions: members and permission levels, the pairs grid.
            membersTextBox = NewBox("membersTextBox") : permissionTextBox = NewBox("permissionTextBox")
            membersListView = NewList("membersListView", True) : permissionLevelsListView = NewList("permissionLevelsListView", True)
            txtBxSourcePermLvl = NewBox("txtBxSourcePermLvl") : txtBxDestinationPermLvl = NewBox("txtBxDestinationPermLvl") : TxtDestinationLevel = NewBox("TxtDestinationLevel")
            CmboboxDestinationPermission = NewCombo("CmboboxDestinationPermission")
            cmboBoxSrcPermissionLvl = NewList("cmboBoxSrcPermissionLvl", True) : cmboBoxDstnPermissionLvl = NewList("cmboBoxDstnPermissionLvl", True)
            btnAddEntry = NewButton("btnAddEntry") : removeRowButton = NewButton("removeRowButton") : clearRowsButton = NewButton("clearRowsButton")
            cmdRemovePermission = NewButton("cmdRemovePermission") : btnGlobalPermAssignment = NewButton("btnGlobalPermAssignment")
            refreshViewButton = NewButton("refreshViewButton") : resetViewButton = NewButton("resetViewButton")
            permMappingsGrid = NewGrid("permMappingsGrid")
            Place(tbPermMpng, membersTextBox, permissionTextBox, btnAddEntry, membersListView, permissionLevelsListView, txtBxSourcePermLvl, txtBxDestinationPermLvl, TxtDestinationLevel,
                  CmboboxDestinationPermission, cmboBoxSrcPermissionLvl, cmboBoxDstnPermissionLvl, removeRowButton, clearRowsButton, cmdRemovePermission, btnGlobalPermAssignment, refreshViewButton, resetViewButton, permMappingsGrid)

            tbcntlWhltMppng.TabPages.Add(tbMappingsMpng)
            Me.Controls.Add(tbcntlWhltMppng)
            Me.Controls.Add(lblMappingType)
            Me.Controls.Add(treeView)

            ' The handlers no code joins.
            AddHandler Me.Load, AddressOf OnFormLoad
            AddHandler Me.Load, AddressOf OnFormLoad2
            AddHandler Me.Shown, AddressOf OnFormShown
            AddHandler Me.FormClosing, AddressOf OnFormClosing
            AddHandler treeView.BeforeSelect, AddressOf tvTreeView_BeforeSelect
            AddHandler treeView.AfterSelect, AddressOf RefreshForSelectedNode
            AddHandler btnSaveEntry.Click, AddressOf SaveEntryClick
            AddHandler btnAddEntry.Click, AddressOf AddEntryClick
            AddHandler btnAddUserMapping.Click, AddressOf OnAddItemClick
            AddHandler btnAddAtrributeMapping.Click, AddressOf OnAddItemClick
            AddHandler btnAddPermissionMapping.Click, AddressOf OnAddItemClick
            AddHandler btnDuplicate.Click, AddressOf DuplicateItem
            AddHandler btnDelete.Click, AddressOf OnDeleteClick
            AddHandler removeRowButton.Click, AddressOf RemoveSelectedRow2
            AddHandler clearRowsButton.Click, AddressOf ClearAllRows
            AddHandler permMappingsGrid.KeyDown, AddressOf OnGridKeyDown
            AddHandler membersListView.ItemChecked, AddressOf OnFirstListItemChecked
            AddHandler permissionLevelsListView.ItemChecked, AddressOf OnSecondListItemChecked
            AddHandler searchTextBox.KeyPress, AddressOf OnKeyPressAutoComplete
            AddHandler btnAddCustomField.Click, AddressOf OnSaveEntryClick
            AddHandler btnRemoveCustomField.Click, AddressOf OnDeleteEntryClick
            AddHandler btnAddApprovalDecision.Click, AddressOf OnAddMappingClick
            AddHandler btnRemoveApprovalContentTypeOptions.Click, AddressOf OnRemoveMappingClick
            AddHandler btnRemoveAllApprovalContentTypeOptions.Click, AddressOf OnClearMappingsClick
            AddHandler btnRemoveColumn.Click, AddressOf OnDeleteColumnOptionClick
            AddHandler btnRemoveAllColumns.Click, AddressOf OnClearColumnOptionsClick
            AddHandler loadDomainsButton.Click, AddressOf Button4_Click
            AddHandler pickDomainButton.Click, AddressOf Button5_Click
            AddHandler checkedListView.ItemChecked, AddressOf checkedListView_ItemChecked
            AddHandler pickIncludedButton.Click, AddressOf Button8_Click
            AddHandler pickExcludedButton.Click, AddressOf Button9_Click
            AddHandler saveUserPairButton.Click, AddressOf Button10_Click
            AddHandler clearUserPairsButton.Click, AddressOf ClearMappings
            AddHandler loadIncludedLink.LinkClicked, AddressOf linkSharePoint_LinkClicked
            AddHandler loadExcludedLink.LinkClicked, AddressOf linkColumnmatchmapping_LinkClicked
            AddHandler mappingGrid.CellEndEdit, AddressOf DataGridView2_CellEndEdit
            AddHandler groupListView.MouseClick, AddressOf lvListView_MouseClick
            AddHandler groupListView.KeyDown, AddressOf lvListView_KeyPress
            AddHandler helpLink.LinkClicked, AddressOf OnHelpLinkClicked
            AddHandler txtSharepointColumns.TextChanged, AddressOf ApplyColumnSettings
            AddHandler txtMetadataColumns.TextChanged, AddressOf ApplyColumnSettings
            AddHandler importSourceColumnsButton.Click, AddressOf OnImportSourceColumnsClick
            AddHandler importMetadataColumnsButton.Click, AddressOf OnImportMetadataColumnsClick
            AddHandler dgCustomFields.SelectionChanged, AddressOf OnEntrySelectionChanged
            AddHandler clearCustomFieldsButton.Click, AddressOf OnClearEntriesClick
            AddHandler addColumnOptionButton.Click, AddressOf OnAddColumnOptionClick
            AddHandler editApprovalButton.Click, AddressOf OnEditMappingClick
            AddHandler lv_FileDetails.SelectedIndexChanged, AddressOf OnSourceSelectionChanged
            AddHandler refreshViewButton.Click, AddressOf RefreshViewClick
            AddHandler resetViewButton.Click, AddressOf ResetViewClick
            AddHandler membersListView.ItemSelectionChanged, AddressOf OnFirstListItemSelectionChanged
            AddHandler permissionLevelsListView.ItemSelectionChanged, AddressOf OnSecondListItemSelectionChanged
            AddHandler cmboBoxSrcPermissionLvl.ItemSelectionChanged, AddressOf OnThirdListItemSelectionChanged
            Me.ResumeLayout(False)
        End Sub

        Private Shared Function NewPage(ByVal name As String) As TabPage
            Dim page As New TabPage() With {.Name = name, .Text = name}
            page.Controls.Add(New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .AutoScroll = True})
            Return page
        End Function

        Private Shared Sub Place(ByVal page As TabPage, ByVal ParamArray items As Control())
            page.Controls(0).Controls.AddRange(items)
        End Sub

        Private Shared Function NewBox(ByVal name As String, Optional ByVal multiline As Boolean = False) As TextBox
            Return New TextBox() With {.Name = name, .Width = 200, .Multiline = multiline, .Height = If(multiline, 80, 20)}
        End Function

        Private Shared Function NewLabel(ByVal name As String) As Label
            Return New Label() With {.Name = name, .Text = name, .AutoSize = True}
        End Function

        Private Shared Function NewButton(ByVal name As String) As Button
            Return New Button() With {.Name = name, .Text = name, .AutoSize = True}
        End Function

        Private Shared Function NewLink(ByVal name As String) As LinkLabel
            Return New LinkLabel() With {.Name = name, .Text = name, .AutoSize = True}
        End Function

        Private Shared Function NewCombo(ByVal name As String) As ComboBox
            Return New ComboBox() With {.Name = name, .Width = 160}
        End Function

        Private Shared Function NewList(ByVal name As String, ByVal checkBoxes As Boolean) As ListView
            Return New ListView() With {.Name = name, .View = View.Details, .CheckBoxes = checkBoxes, .FullRowSelect = True, .Width = 300, .Height = 150}
        End Function

        Private Shared Function NewGrid(ByVal name As String) As DataGridView
            Return New DataGridView() With {.Name = name, .Width = 400, .Height = 160, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        End Function

    End Class

End Namespace
