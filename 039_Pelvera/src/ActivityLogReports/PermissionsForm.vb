' Drives a mapping editor built around a tree of category roots and their named child mappings.
' Selecting a node calls ShowTabPage to swap in a single tab page, then loads that mapping's saved
' entries into the page's tables and lists through the matching manager's GetInstance. Adding a
' mapping opens a selection dialog keyed by the selected root. It then inserts a child under the
' root the dialog's node type names, seeds that page's tables, saves through ApplyChanges and
' finally selects the new node. The handlers share the loaded mapping objects, the bound data
' tables and the isBusy flag. With Option Strict Off, the late-bound comparisons on DataRow items
' and the implicit conversions below compile.
Option Strict Off
Imports Pelvera.XPlica
Imports ExportTemplateWizard
Namespace ActivityLogReports
Partial Public Class PermissionsForm
    Inherits Form
    Implements Contracts.IDesignerSupport, Contracts.IEntryView, Contracts.IDestinationView

    ''' <summary>
    ''' Top-level nodes whose text matches none of the listed names, other than the table and target
    ''' columns roots, get the general mappings page, with all three add buttons disabled. Every
    ''' other node enables them first and then narrows them below.
    ''' </summary>
    Private Sub RefreshForSelectedNode(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Because the test also requires Parent Is Nothing, every child node falls to the Else
        ' branch, whatever its text.
        If (Not String.Equals(e.Node.Text, ReportStrings.cvu, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(e.Node.Text, ReportStrings.cvu, StringComparison.InvariantCultureIgnoreCase)) AndAlso Not String.Equals(e.Node.Text, ReportStrings.µк, StringComparison.InvariantCultureIgnoreCase) AndAlso e.Node.Index <> tableNodeIndex AndAlso e.Node.Index <> targetColumnsNodeIndex AndAlso e.Node.Parent Is Nothing Then
            btnAddUserMapping.Enabled = False
            btnAddAtrributeMapping.Enabled = False
            btnAddPermissionMapping.Enabled = False
            lblMappingType.Text = ReportStrings.flp
            Dim iNodeIndex = e.Node.Index
            ' The status call inside ShowTabPage(9) runs only on this path and after adding a
            ' mapping, both times with the same argument array.
            ShowTabPage(9)
        Else
            ' All three add buttons are switched on first so that each later case only has to
            ' switch off the ones it does not allow.
            btnAddUserMapping.Enabled = True
            btnAddAtrributeMapping.Enabled = True
            btnAddPermissionMapping.Enabled = True
            ' When the node text matches one of these names, only the permission add button stays
            ' enabled, and the label shows the trimmed text without the prefix used below.
            If String.Equals(e.Node.Text, ReportStrings.cvu, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(e.Node.Text, ReportStrings.µк, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(e.Node.Text, ReportStrings.cvu, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(e.Node.Text, ReportStrings.cvr, StringComparison.InvariantCultureIgnoreCase) Then
                btnAddAtrributeMapping.Enabled = False
                btnAddUserMapping.Enabled = False
                lblMappingType.Text = e.Node.Text.Trim()

            Else
                ' Any other node gets the prefix in front of its trimmed text, for example a node
                ' " Sales " is shown as the prefix followed by "Sales".
                lblMappingType.Text = ReportStrings.µл + e.Node.Text.Trim()

            End If

            ' A root reaches this point only if its text matched one of the listed names or its
            ' index is the table or target columns root.
            If e.Node.Parent Is Nothing Then
                ' The table root only switches to the lookup page. Loading column rows happens for
                ' table children further down.
                If e.Node.Index = tableNodeIndex Then
                    ShowTabPage(4)
                ElseIf e.Node.Index = templateNodeIndex Then
                Else
                    ' The target columns root takes the ColumnStoreManager instance into
                    ' _columnStoreManager and posts a status update after the page is shown.
                    If e.Node.Index = targetColumnsNodeIndex Then
                        ShowTabPage(6)
                        _columnStoreManager = ColumnStoreManager.GetInstance
                        processStatusUpdater.SetStatus(Me, ReportStrings.µΎ, Nothing)
                    End If
                End If
            Else
                ' Child nodes are dispatched on their parent's index, so the root index fields
                ' decide which loader runs. Select Case takes the first Case whose value matches.
                Select Case e.Node.Parent.Index
                    Case listNodeIndex
                        ' The page is swapped in before the controls are reset, so the reset and
                        ' the reload apply to the page now on screen.
                        ShowTabPage(0)
                        Me.summaryBox.Text = ""
                        Me.checkedNameBox.Text = ""
                        ' The three Boolean arguments differ per branch: (False, True, False)
                        ' here, (True, False, False) for the user branch and (False, False, True)
                        ' for the permission branch.
                        activeMapping = UserMappingSettings.GetInstance(e.Node.Text.Trim, False, True, False)
                        Me.checkedListView.Items.Clear()
                        Me.checkedListView.Visible = False
                        ' Each empty label's visibility is derived from its list's visibility, so
                        ' after this reset the empty labels show and the lists are hidden.
                        emptyCheckedLabel.Visible = Not Me.checkedListView.Visible
                        Me.checkedSourceList.Items.Clear()
                        Me.checkedSourceList.Visible = False
                        Me.emptyListLabel.Visible = Not Me.checkedSourceList.Visible
                        ' Rows are cleared before enumerating so that selecting the same node
                        ' again does not append its domains a second time.
                        Me.mappingTable.Rows.Clear()
                        ' Each saved domain pair is handed to EnumerateDomains as source and
                        ' destination, in the order the mapping lists them.
                        For Each domain As MappingDomains In activeMapping.PermissionsMapping.DomainsList
                            EnumerateDomains(domain.Source, domain.Destination)
                        Next
                    Case documentNodeIndex
                        ShowTabPage(1)
                        includedNameBox.Text = ""
                        excludedNameBox.Text = ""
                        activeMapping = UserMappingSettings.GetInstance(e.Node.Text.Trim, True, False, False)
                        Me.includedListView.Items.Clear()
                        Me.includedListView.Visible = False
                        includedEmptyLabel.Visible = Not Me.includedListView.Visible
                        Me.excludedListView.Items.Clear()
                        Me.excludedListView.Visible = False
                        Me.excludedEmptyLabel.Visible = Not Me.excludedListView.Visible
                        ' The user table is cleared for the same reason as the domain table, and
                        ' then refilled pair by pair through enumerateusers.
                        Me.cachedRows.Rows.Clear()
                        For Each user As MappingUsers In activeMapping.PermissionsMapping.UsersList
                            enumerateusers(user.Source, user.Destination)
                        Next
                    Case viewNodeIndex

                        ShowTabPage(10)
                        ' This test reads the tree's selected node through SelectedNodeText rather
                        ' than e.Node. A match disables the destination permission controls, and
                        ' anything else enables them.
                        If String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase) Then
                            Me.CmboboxDestinationPermission.Enabled = False
                            Me.TxtDestinationLevel.Enabled = False
                        Else
                            Me.CmboboxDestinationPermission.Enabled = True
                            Me.TxtDestinationLevel.Enabled = True
                        End If

                        ClearListViewSelection(Me.cmboBoxDstnPermissionLvl)
                        ClearListViewSelection(Me.cmboBoxSrcPermissionLvl)
                        Me.txtBxSourcePermLvl.Focus()
                        ' Both permission level text boxes are emptied after focus moves to the
                        ' source box, so the user starts from blank input.
                        Me.txtBxSourcePermLvl.Text = ""
                        Me.txtBxDestinationPermLvl.Text = ""
                        activeMapping = UserMappingSettings.GetInstance(e.Node.Text.Trim, False, False, True)
                        Me.keyedRows.Rows.Clear()
                        For Each permission As MappingPermissions In activeMapping.PermissionsMapping.PermissionsList
                            EnumeratePermissions(permission.Source, permission.Destination)
                        Next
                        ' AcceptChanges marks the freshly loaded rows as Unchanged, so later
                        ' change tracking on keyedRows only reflects edits made after loading.
                        Me.keyedRows.AcceptChanges()
                        ' Remove and global assignment are enabled from the grid's row count after
                        ' loading, so a mapping with no permissions leaves both disabled.
                        Me.cmdRemovePermission.Enabled = Me.permMappingsGrid.Rows.Count > 0
                        Me.btnGlobalPermAssignment.Enabled = Me.permMappingsGrid.Rows.Count > 0
                    Case pageNodeIndex
                        ShowTabPage(3)
                        ' As with the permission page, a selected node whose text matches this
                        ' name disables the column choosers.
                        If String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase) Then
                            CboBoxDestColumns.Enabled = False
                            CboBoxSrcColumns.Enabled = False
                        Else
                            CboBoxDestColumns.Enabled = True
                            CboBoxSrcColumns.Enabled = True
                        End If

                        settingsMapping = MappingSettings.GetInstance(e.Node.Text.Trim)
                        PopulateMetadataItems()
                        ' Each saved column is passed to AddOrUpdateListItem with False as its
                        ' fourth argument, after PopulateMetadataItems has filled the metadata
                        ' items.
                        For Each column As MappingColumns In settingsMapping.ColumnMapping.columns
                            AddOrUpdateListItem(column.Destination, column.type, column.Source, False, column.DefaultValue)
                        Next

                    Case tableNodeIndex
                        ShowTabPage(4)
                        ' These three controls are set before the rows load. btnAddDest and lblSrc
                        ' are set again below from the loaded row count, so their final state
                        ' depends on LoadColumnRows.
                        btnAddDest.Enabled = Not String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase)
                        lblSrc.Enabled = Not String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase)
                        cmbxDestinations.Enabled = Not String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase)
                        ' Passing True clears memberRowsource first, so the table holds only this
                        ' node's lookup columns.
                        LoadColumnRows(e.Node.Text.Trim, True)
                        If Not String.Equals(SelectedNodeText, ReportStrings.cvm, StringComparison.InvariantCultureIgnoreCase) Then
                            btnDest.Enabled = True
                            btnSrc.Enabled = True
                            DtGridDestColumns.Enabled = True
                            ' Add and the source label are enabled only when the destination grid
                            ' has rows. An empty lookup list leaves them disabled even for an
                            ' editable node.
                            btnAddDest.Enabled = DtGridDestColumns.Rows.Count > 0
                            lblSrc.Enabled = DtGridDestColumns.Rows.Count > 0
                        Else
                            btnAddDest.Enabled = False
                            lblSrc.Enabled = False
                            btnDest.Enabled = False
                            btnSrc.Enabled = False
                            DtGridDestColumns.Enabled = False
                        End If
                        ' The sheet-name button text, sheet name and browsed file text are reset
                        ' on every selection of a table node, so no file choice carries over
                        ' between mappings.
                        Me.btnGetSheetName.Text = ReportStrings.dbt
                        btnGetSheetName.Focus()
                        Me.CboSheetname.Text = ""
                        Me.BrowsedFileText.Text = ""
                    Case formNodeIndex
                        ShowTabPage(7)
                        ' The column option table is cleared before reloading, so the duplicate
                        ' check below only compares against rows added for this node.
                        DtGridColumOptionPairsList.Rows.Clear()
                        columnOptionsMapping = ColumnCreationOptionsmanager.GetInstance(e.Node.Text.Trim)
                        For Each column In columnOptionsMapping.columnOption.columns
                            Dim ColumOptionRow As DataRow = Nothing
                            ' A linear scan looks for an existing row with the same source column
                            ' and source list URL. With Option Strict Off these are late-bound
                            ' Object comparisons.
                            For Each r As DataRow In DtGridColumOptionPairsList.Rows
                                If r.Item(ReportStrings.dfe) = column.sourceColumn AndAlso r.Item(ReportStrings.dfc) = column.SourceListUrl Then
                                    ColumOptionRow = r
                                End If
                            Next
                            ' A row is added only when no match was found, so for saved options
                            ' that repeat a source column and list URL pair, the first one wins.
                            If ColumOptionRow Is Nothing Then
                                ColumOptionRow = DtGridColumOptionPairsList.NewRow()
                                ColumOptionRow(ReportStrings.dfc) = column.SourceListUrl
                                ColumOptionRow(ReportStrings.dfe) = column.sourceColumn
                                ColumOptionRow(ReportStrings.dfg) = column.sourceType
                                ' The target cell joins its parts with the same separator: lookup
                                ' list and value for one type, and term store, term group and
                                ' value for another. Any other type gets external content type and
                                ' value.
                                If column.sourceType = ReportStrings.eyd Then
                                    ColumOptionRow(ReportStrings.dfi) = String.Concat(column.TargetLookupList, ReportStrings.hcc, column.TargetValue)
                                ElseIf column.sourceType = ReportStrings.eyl Then
                                    ColumOptionRow(ReportStrings.dfi) = String.Concat(column.TargetTermStoreName, ReportStrings.hcc, column.TargetTermGroup, ReportStrings.hcc, column.TargetValue)
                                Else
                                    ColumOptionRow(ReportStrings.dfi) = String.Concat(column.TargetExternalContentType, ReportStrings.hcc, column.TargetValue)
                                End If
                                DtGridColumOptionPairsList.Rows.Add(ColumOptionRow)

                                ColumOptionRow = Nothing
                            End If
                        Next
                        ' AcceptChanges leaves the reloaded rows Unchanged, and the remove and
                        ' clear buttons follow the grid's row count.
                        DtGridColumOptionPairsList.AcceptChanges()
                        Me.RemoveColumnOptionFromList_button.Enabled = ColumnOptionsGrid.Rows.Count > 0

                        Me.cmdClearColOpMappings.Enabled = ColumnOptionsGrid.Rows.Count > 0

                    Case templateNodeIndex
                        ShowTabPage(8)
                        ' Only the template mapping table is cleared here. The two combo boxes
                        ' keep their items, so template names shown for earlier mappings remain
                        ' selectable.
                        Me.DtGridListTemplateMappings.Rows.Clear()
                        listTemplateMapping = ListTemplateOptionsManager.GetInstance(e.Node.Text.Trim)

                        For Each listTemplate In listTemplateMapping.Templates.MappedTemplates
                            Dim ListTemplateRow_ = DtGridListTemplateMappings.NewRow
                            ListTemplateRow_(ReportStrings.dgq) = listTemplate.SourceListTemplate
                            ListTemplateRow_(ReportStrings.dgt) = listTemplate.TargetListTemplate
                            ' A source or target template name is added to its combo box only if
                            ' the box does not already contain it, which keeps each name listed
                            ' once.
                            If Not Me.CboListTemplateSource.Items.Contains(listTemplate.SourceListTemplate) Then
                                Me.CboListTemplateSource.Items.Add(listTemplate.SourceListTemplate)
                            End If
                            If Not Me.CboListTemplateDest.Items.Contains(listTemplate.TargetListTemplate) Then
                                Me.CboListTemplateDest.Items.Add(listTemplate.TargetListTemplate)
                            End If
                            DtGridListTemplateMappings.Rows.Add(ListTemplateRow_)

                        Next
                        ' The combo texts are blanked after filling, so no pair is preselected.
                        ' Remove and apply are enabled only when the grid has rows.
                        Me.CboListTemplateSource.Text = ""
                        Me.CboListTemplateDest.Text = ""
                        Me.DtGridListTemplateMappings.AcceptChanges()
                        Me.btnRemoveLstTmpltMapping.Enabled = Me.ListTemplateGrid.Rows.Count > 0
                        Me.btnApplyListTmpltMapping.Enabled = Me.ListTemplateGrid.Rows.Count > 0
                        Me.btnCladdListTmpl.Text = ReportStrings.dgi

                        Me.btnCladdListTmpl.Focus()
                End Select
            End If
        End If
        ' Focus returns to the tree after every branch, including those that focused a page
        ' control earlier.
        Me.treeView.Focus()
    End Sub

    ''' <summary>
    ''' Fills memberRowsource with the lookup columns for nodeName and numbers them from 1. Passing
    ''' clearall False appends to rows already in the table.
    ''' </summary>
    Private Sub LoadColumnRows(ByVal nodeName As String, Optional ByVal clearall As Boolean = True)
        If clearall Then
            memberRowsource.Clear()
        End If
        Dim memberDestColumnLookup As DataRow() = MappingData.GetcolumnsforLookupList(nodeName)
        ' A null or empty result adds nothing, but AcceptChanges below still runs, so any existing
        ' rows are committed either way.
        If Not memberDestColumnLookup Is Nothing AndAlso memberDestColumnLookup.Length > 0 Then
            Dim cols As Double = 0
            ' rowSource is reused for each new row. The counter gives a running number, so three
            ' returned rows get 1, 2 and 3 in the first copied column.
            For Each col As DataRow In memberDestColumnLookup
                rowSource = memberRowsource.NewRow()
                cols = cols + 1
                rowSource(ReportStrings.day) = cols
                rowSource(ReportStrings.daz) = col(ReportStrings.daz)
                rowSource(ReportStrings.dbc) = col(ReportStrings.dbc)
                memberRowsource.Rows.Add(rowSource)
            Next
        End If
        memberRowsource.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Clears every tab page and adds back exactly one, so the tab control shows only the page
    ''' chosen by pageIndex.
    ''' </summary>
    Private Sub ShowTabPage(ByVal pageIndex As Integer)
        Me.tbcntlWhltMppng.PerformLayout()

        ' Indexes 2 and 5, like any other value not listed, end on the general mappings page.
        ' Index 9 also posts a status update with a fixed argument array.
        Select Case pageIndex
            Case 0
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbDomainMpng)

            Case 1
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbUserMpng)

            Case 2
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbGeneralMpng)
            Case 3
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbColumnMpng)

            Case 4
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbLookupMpng)
            Case 6
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbColumnsOnTgtOnline)
            Case 7
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbColumnOptnsMpng)
            Case 8
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbListTemplateMpng)

            Case 9
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbMappingsMpng)
                processStatusUpdater.SetStatus(Me, ReportStrings.µΌ, New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
            Case 10

                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbPermMpng)
            Case Else
                Me.tbcntlWhltMppng.TabPages.Clear()
                Me.tbcntlWhltMppng.TabPages.Add(tbGeneralMpng)
        End Select
        ' ResumeLayout is called with False, so no layout is forced here after the page swap.
        Me.tbcntlWhltMppng.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Requires a selected node, since it reads Text from SelectedNode directly.
    ''' </summary>
    Public ReadOnly Property SelectedNodeText() As String
        Get
            Return Me.treeView.SelectedNode.Text
        End Get
    End Property

    Public Property IsInitialized() As Boolean
        Get
            Return _isInitialized
        End Get
        Set(ByVal value As Boolean)
            _isInitialized = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves the root category for the current selection: a child uses its parent's index and a
    ''' root uses its own. Adding from a child therefore adds a sibling under the same root.
    ''' </summary>
    Private Sub OnAddItemClick(sender As Object, e As System.EventArgs)
        Try
            isBusy = True
            Dim nodeIndex As Integer
            If Me.treeView.SelectedNode.Parent IsNot Nothing Then
                nodeIndex = Me.treeView.SelectedNode.Parent.Index
            Else
                nodeIndex = Me.treeView.SelectedNode.Index
            End If
            AddNodeFromDialog(nodeIndex)
        Catch ex As Exception
            ' A failure is logged with the exception message only and is not rethrown, so the form
            ' stays open.
            Logging.LogService.GetInstance().WriteToLog(ReportStrings.din, ReportStrings.µй, ex.Message)
        Finally
            ' The Finally block clears isBusy and refreshes status even when the dialog or saving
            ' throws.
            isBusy = False
            UpdateStatus()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the selection dialog for the given root index. On OK it adds a child under the root
    ''' chosen by the dialog's NodeType, seeds that page, saves and selects the new node. Cancel
    ''' refreshes instead.
    ''' </summary>
    Private Sub AddNodeFromDialog(ByVal childindex As Integer)
        isBusy = True

        Dim _addNewMapping As New CollectRequests.SelectionDialog(childindex)
        If _addNewMapping.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim NodeToUpdate As System.Windows.Forms.TreeNode
            ' NodeType, not childindex, picks the branch, so the new node may land under a
            ' different root from the one that was selected. A NodeType matching no case adds
            ' nothing, but the status update below still runs.
            Select Case _addNewMapping.NodeType
                Case ReportStrings.cvo
                    NodeToUpdate = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 2, 12)
                    ' The image indexes given to the TreeNode constructor are overwritten with 15
                    ' right away in every branch.
                    NodeToUpdate.ImageIndex = 15
                    NodeToUpdate.SelectedImageIndex = 15
                    ' The Tag holds the mapping name with every occurrence of the djq string
                    ' removed, while the node text keeps the full name.
                    NodeToUpdate.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    treeView.Nodes(listNodeIndex).Nodes.Add(NodeToUpdate)
                    treeView.Nodes(listNodeIndex).ExpandAll()
                    Me.checkedNameBox.Text = ""
                    Me.summaryBox.Text = ""
                    Me.mappingTable.Clear()
                    ' The domain page is cleared and then btnAddDomain_clickh runs before the
                    ' mapping is saved, so the save sees whatever that call leaves in the domain
                    ' table.
                    btnAddDomain_clickh()
                    ApplyChanges(_addNewMapping.mappingName, listNodeIndex, False)
                    ' The node is selected only after ApplyChanges, so the saved mapping exists
                    ' before any handling of the new selection.
                    treeView.SelectedNode = NodeToUpdate

                Case ReportStrings.cvp
                    Dim NodeToUpdate1 As System.Windows.Forms.TreeNode
                    NodeToUpdate1 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 3, userNodeSelectedImageIndex)
                    NodeToUpdate1.ImageIndex = 15
                    NodeToUpdate1.SelectedImageIndex = 15
                    NodeToUpdate1.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    treeView.Nodes(documentNodeIndex).Nodes.Add(NodeToUpdate1)
                    treeView.Nodes(documentNodeIndex).ExpandAll()
                    Me.excludedNameBox.Text = ""
                    Me.includedNameBox.Text = ""
                    Me.cachedRows.Clear()
                    ApplyChanges(_addNewMapping.mappingName, documentNodeIndex, False)
                    treeView.SelectedNode = NodeToUpdate1

                Case ReportStrings.cvt
                    Dim NodeToUpdate2 As System.Windows.Forms.TreeNode
                    NodeToUpdate2 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 3, userNodeSelectedImageIndex)
                    NodeToUpdate2.ImageIndex = 15
                    NodeToUpdate2.SelectedImageIndex = 15
                    NodeToUpdate2.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    treeView.Nodes(viewNodeIndex).Nodes.Add(NodeToUpdate2)
                    treeView.Nodes(viewNodeIndex).ExpandAll()

                    Me.excludedNameBox.Text = ""
                    Me.includedNameBox.Text = ""

                    ' A new permission mapping starts with four fixed rows, each written as column
                    ' 0 and column 1 and committed with AcceptChanges before ApplyChanges saves
                    ' them.
                    Me.keyedRows.Clear()
                    Dim NewRow As DataRow

                    NewRow = Me.keyedRows.NewRow
                    NewRow(0) = ReportStrings.fkp
                    NewRow(1) = ReportStrings.cwe
                    Me.keyedRows.Rows.Add(NewRow)
                    Me.keyedRows.AcceptChanges()
                    NewRow = Me.keyedRows.NewRow
                    NewRow(0) = ReportStrings.fkq
                    NewRow(1) = ReportStrings.fkr
                    Me.keyedRows.Rows.Add(NewRow)
                    Me.keyedRows.AcceptChanges()

                    NewRow = Me.keyedRows.NewRow
                    NewRow(0) = ReportStrings.fks
                    NewRow(1) = ReportStrings.fkt
                    Me.keyedRows.Rows.Add(NewRow)
                    Me.keyedRows.AcceptChanges()

                    NewRow = Me.keyedRows.NewRow
                    NewRow(0) = ReportStrings.fku
                    NewRow(1) = ReportStrings.º
                    Me.keyedRows.Rows.Add(NewRow)
                    Me.keyedRows.AcceptChanges()
                    ApplyChanges(_addNewMapping.mappingName, viewNodeIndex, False)
                    treeView.SelectedNode = NodeToUpdate2

                Case ReportStrings.cvn
                    Dim NodeToUpdate3 As System.Windows.Forms.TreeNode
                    NodeToUpdate3 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 4, 14)
                    NodeToUpdate3.ImageIndex = 15
                    NodeToUpdate3.SelectedImageIndex = 15
                    NodeToUpdate3.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    Me.treeView.Nodes(pageNodeIndex).Nodes.Add(NodeToUpdate3)
                    Me.treeView.Nodes(pageNodeIndex).ExpandAll()

                    ' A fresh MappingSettings instance is loaded and the metadata items are
                    ' rebuilt before the new column mapping is saved.
                    settingsMapping = MappingSettings.GetInstance("")
                    PopulateMetadataItems()

                    ApplyChanges(_addNewMapping.mappingName, pageNodeIndex, False)

                    treeView.SelectedNode = NodeToUpdate3

                Case ReportStrings.cvs
                    Dim NodeToUpdate4 As System.Windows.Forms.TreeNode
                    NodeToUpdate4 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 5, 15)
                    NodeToUpdate4.ImageIndex = 15
                    NodeToUpdate4.SelectedImageIndex = 15
                    NodeToUpdate4.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    Me.treeView.Nodes(tableNodeIndex).Nodes.Add(NodeToUpdate4)
                    Me.treeView.Nodes(tableNodeIndex).ExpandAll()

                    ' memberRowsource is cleared here, and LoadColumnRows is called with False, so
                    ' it appends the lookup columns for the cvm name to an empty table.
                    memberRowsource.Clear()
                    LoadColumnRows(ReportStrings.cvm, False)
                    ApplyChanges(_addNewMapping.mappingName, tableNodeIndex, False)

                    Me.CboSheetname.Text = String.Empty
                    Me.BrowsedFileText.Text = String.Empty
                    Me.btnGetSheetName.Text = ReportStrings.µи
                    treeView.SelectedNode = NodeToUpdate4
                    ' These two are disabled after the node is selected, so this final state
                    ' overrides whatever the selection handling set.
                    Me.btnAddDest.Enabled = False
                    Me.lblSrc.Enabled = False

                Case ReportStrings.cvr
                    Dim NodeToUpdate5 As System.Windows.Forms.TreeNode
                    NodeToUpdate5 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 7, 17)
                    NodeToUpdate5.ImageIndex = 15
                    NodeToUpdate5.SelectedImageIndex = 15
                    NodeToUpdate5.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    Me.treeView.Nodes(formNodeIndex).Nodes.Add(NodeToUpdate5)
                    Me.treeView.Nodes(formNodeIndex).ExpandAll()
                    Me.DtGridColumOptionPairsList.Clear()
                    ApplyChanges(_addNewMapping.mappingName, formNodeIndex, False)
                    treeView.SelectedNode = NodeToUpdate5

                Case ReportStrings.cvq
                    Dim NodeToUpdate6 As System.Windows.Forms.TreeNode
                    NodeToUpdate6 = New System.Windows.Forms.TreeNode(_addNewMapping.mappingName, 8, 18)
                    NodeToUpdate6.ImageIndex = 15
                    NodeToUpdate6.SelectedImageIndex = 15
                    NodeToUpdate6.Tag = _addNewMapping.mappingName.Replace(ReportStrings.djq, "")
                    treeView.Nodes(templateNodeIndex).Nodes.Add(NodeToUpdate6)
                    treeView.Nodes(templateNodeIndex).ExpandAll()

                    Me.DtGridListTemplateMappings.Clear()
                    ApplyChanges(_addNewMapping.mappingName, templateNodeIndex, False)
                    Me.btnCladdListTmpl.Text = ReportStrings.dgi
                    treeView.SelectedNode = NodeToUpdate6
                    ' Apply and remove are disabled after selection, matching the empty template
                    ' table cleared before saving.
                    Me.btnApplyListTmpltMapping.Enabled = False
                    Me.btnRemoveLstTmpltMapping.Enabled = False
            End Select
            ' After any OK result the same status update as ShowTabPage(9) is posted, with True as
            ' the first element of the array.
            processStatusUpdater.SetStatus(Me, ReportStrings.µΌ, New Object() {True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing})
        Else
            RefreshButtonClick.Refresh()
        End If
        ' isBusy is cleared here as well as in OnAddItemClick's Finally block, but only when no
        ' exception escapes this method.
        isBusy = False
    End Sub

End Class
End Namespace
