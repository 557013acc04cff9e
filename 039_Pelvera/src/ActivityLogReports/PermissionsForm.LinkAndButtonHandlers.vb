' Handles the tree, list-view, link-label, button and grid events of the permissions form. These
' events duplicate a configuration item, move the tree selection from list-view clicks, fill the
' name lists from selection dialogs and edit the in-memory mapping rows. The tree's top-level node
' index (listNodeIndex, documentNodeIndex, pageNodeIndex, tableNodeIndex, formNodeIndex,
' templateNodeIndex, viewNodeIndex) decides which folder, extension or manager an action uses.
' Edits only set a category's dirty flag and hasChanges, and tvTreeView_BeforeSelect later calls
' ApplyChanges for each dirty category before the selection moves. Most errors are only logged, so
' steps done before a failure stay done.
Imports System.IO
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica
Imports ExportTemplateWizard
Imports Logging
Imports Contracts
Imports CollectRequests

Namespace ActivityLogReports
Partial Public Class PermissionsForm
    Inherits System.Windows.Forms.Form
    Implements IDesignerSupport, IEntryView, IDestinationView

    ''' <summary>
    ''' Copies the selected child node's stored item to a new name chosen in ItemEditDialog, then
    ''' adds and selects a tree node for the copy. The dialog opens with the current node text.
    ''' Nothing happens if the dialog is not confirmed with OK. The parent's index picks the
    ''' category, and the last step in the Finally block always calls UpdateStatus, whether the copy
    ''' worked or failed.
    ''' </summary>
    Private Sub DuplicateItem(ByVal e As Object, ByVal h As System.EventArgs)
        Dim oDlgOptions As New ItemEditDialog(treeView.SelectedNode.Text, False, treeView.SelectedNode.Parent.Index)
        Dim blnIsStoredProcedure As Boolean = False
        If oDlgOptions.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try

                ' listFileName is the source path and lstStoredProcListname is the destination
                ' path. Both stay empty for categories that have no file branch below, such as
                ' viewNodeIndex.
                Dim listFileName As String = String.Empty
                Dim lstStoredProcListname As String = String.Empty
                Dim tableFileName As String = String.Empty
                Dim tableStoredProcTableName As String = String.Empty

                ' Selecting a top-level node leaves Parent as Nothing, so this line throws and the
                ' outer Catch only logs the error.
                If treeView.SelectedNode.Parent.Index = Me.listNodeIndex Then
                    ' Source and destination differ only in the base name. For example, copying
                    ' "Orders" to "OrdersCopy" in the lists category copies Orders plus the XML
                    ' extension to OrdersCopy plus the XML extension, both in ListsFolder.
                    listFileName = CredentialHelper.ListsFolder() & ReportStrings.PathSeparator() & treeView.SelectedNode.Text.Trim & ReportStrings.XmlExtension()
                    lstStoredProcListname = CredentialHelper.ListsFolder() & ReportStrings.PathSeparator() & oDlgOptions.ItemName & ReportStrings.XmlExtension()
                ElseIf treeView.SelectedNode.Parent.Index = Me.documentNodeIndex Then
                    listFileName = CredentialHelper.DocumentsFolder() & ReportStrings.PathSeparator() & treeView.SelectedNode.Text.Trim & ReportStrings.XmlExtension()
                    lstStoredProcListname = CredentialHelper.DocumentsFolder() & ReportStrings.PathSeparator() & oDlgOptions.ItemName & ReportStrings.XmlExtension()
                ElseIf treeView.SelectedNode.Parent.Index = Me.pageNodeIndex Then
                    listFileName = CredentialHelper.MappingsFolder() & ReportStrings.PathSeparator() & treeView.SelectedNode.Text.Trim & ReportStrings.XmlExtension()
                    lstStoredProcListname = CredentialHelper.MappingsFolder() & ReportStrings.PathSeparator() & oDlgOptions.ItemName & ReportStrings.XmlExtension()
                ElseIf treeView.SelectedNode.Parent.Index = Me.tableNodeIndex Then
                    ' Tables have no file of their own. Their copy is made inside MappingData by
                    ' reading the source's rows, creating the new name, re-adding each row's list
                    ' name and mapped column under it, and saving.
                    Dim dataRowCol() As DataRow = MappingData.GetRows(treeView.SelectedNode.Text.Trim)
                    ' Setting this flag stops the file-copy step below from running for tables.
                    blnIsStoredProcedure = True

                    MappingData.AddMapping(oDlgOptions.ItemName)
                    MappingData.AddTable(oDlgOptions.ItemName)
                    For Each mappedRow As DataRow In dataRowCol

                        MappingData.AddMapping(oDlgOptions.ItemName, mappedRow.Item(ReportStrings.ListNameField()).ToString, mappedRow.Item(ReportStrings.MappedColumnField()).ToString)
                    Next
                    MappingData.Save()
                ElseIf treeView.SelectedNode.Parent.Index = Me.formNodeIndex Then
                    ' Column options and list-template options use the options extension instead
                    ' of the XML extension used by the other file-backed categories.
                    listFileName = CredentialHelper.ColumnOptionsFolder() & ReportStrings.PathSeparator() & treeView.SelectedNode.Text.Trim & ReportStrings.OptionsExtension()
                    lstStoredProcListname = CredentialHelper.ColumnOptionsFolder() & ReportStrings.PathSeparator() & oDlgOptions.ItemName & ReportStrings.OptionsExtension()
                ElseIf treeView.SelectedNode.Parent.Index = Me.templateNodeIndex Then
                    listFileName = CredentialHelper.ListTemplateOptionsFolder() & ReportStrings.PathSeparator() & treeView.SelectedNode.Text.Trim & ReportStrings.OptionsExtension()
                    lstStoredProcListname = CredentialHelper.ListTemplateOptionsFolder() & ReportStrings.PathSeparator() & oDlgOptions.ItemName & ReportStrings.OptionsExtension()
                End If
                ' This check passes for any child node, so the file copy and the manager-specific
                ' rename below run for every category.
                If treeView.SelectedNode.Parent.Index >= 0 Then
                    ' For views the source path is empty, and File.Exists returns False for an
                    ' empty path, so no file is copied. The True argument to File.Copy overwrites
                    ' any existing file with the new name.
                    If File.Exists(listFileName) And blnIsStoredProcedure = False Then
                        Dim listFile As System.IO.FileInfo
                        Try
                            listFile = New System.IO.FileInfo(listFileName)
                            System.IO.File.Copy(listFile.FullName, lstStoredProcListname, True)
                        Catch ex As Exception
                            LogService.GetInstance().WriteToLog(ReportStrings.ProductName(), ReportStrings.ErrorCategory(), ReportStrings.ErrorText(), ex.Message)
                        Finally
                            listFile = Nothing
                        End Try
                    End If
                    ' Documents, lists and views share activeMapping. It is renamed in place and
                    ' saved, and the three flags passed to Save tell it which of the three
                    ' categories the parent is: the flag matching the parent index is True.
                    If treeView.SelectedNode.Parent.Index = Me.documentNodeIndex Or treeView.SelectedNode.Parent.Index = Me.listNodeIndex Or treeView.SelectedNode.Parent.Index = Me.viewNodeIndex Then
                        activeMapping.SetName(oDlgOptions.ItemName)
                        activeMapping.Save(CBool(IIf(treeView.SelectedNode.Parent.Index = Me.documentNodeIndex, True, False)), CBool(IIf(treeView.SelectedNode.Parent.Index = Me.listNodeIndex, True, False)), CBool(IIf(treeView.SelectedNode.Parent.Index = Me.viewNodeIndex, True, False)))

                    ElseIf treeView.SelectedNode.Parent.Index = Me.pageNodeIndex Then
                        ' Page, form and template items are reloaded by SelectedNodeText, renamed
                        ' and saved through their own managers. The matching form fields are left
                        ' holding the renamed instance.
                        settingsMapping = MappingSettings.Load(SelectedNodeText)
                        settingsMapping.SetName(oDlgOptions.ItemName)
                        settingsMapping.Save()
                    ElseIf treeView.SelectedNode.Parent.Index = Me.formNodeIndex Then
                        columnOptionsMapping = ColumnCreationOptionsmanager.Load(SelectedNodeText)
                        columnOptionsMapping.SetName(oDlgOptions.ItemName)
                        columnOptionsMapping.Save()
                    ElseIf treeView.SelectedNode.Parent.Index = Me.templateNodeIndex Then
                        listTemplateMapping = ListTemplateOptionsManager.Load(SelectedNodeText)
                        listTemplateMapping.SetName(oDlgOptions.ItemName)
                        listTemplateMapping.Save()
                    End If
                End If

                ' The new node reuses the selected node's image and is added under the top-level
                ' node at the parent's index. Selecting it last makes the tree fire its selection
                ' events, which flush any pending dirty edits through tvTreeView_BeforeSelect.
                Dim nodeX As New TreeNode(oDlgOptions.ItemName, treeView.SelectedNode.ImageIndex, treeView.SelectedNode.ImageIndex)
                nodeX.Tag = oDlgOptions.ItemName
                treeView.Nodes.Item(treeView.SelectedNode.Parent.Index).Nodes.Add(nodeX)
                treeView.SelectedNode = nodeX

            Catch ex As Exception
                LogService.GetInstance().WriteToLog(ReportStrings.ProductName(), ReportStrings.ErrorCategory(), ReportStrings.ErrorText(), ex.Message)
            Finally
                UpdateStatus()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Moves the tree selection to the node that matches the first selected list-view item. The
    ''' item's group name picks the top-level node, and its children are searched in order for the
    ''' first one whose text matches exactly. If no child matches, the selection is left unchanged.
    ''' </summary>
    Private Sub lvListView_MouseClick(ByVal e As Object, ByVal h As System.Windows.Forms.MouseEventArgs)
        Dim sGroupName As String
        Dim selectedItem As ListViewItem
        Dim treeViewNode As TreeNode
        ' iIndex starts at 0, so a group name that matches none of the branches searches the
        ' children of the first top-level node.
        Dim iIndex As Integer
        If groupListView.SelectedItems.Count > 0 Then
            selectedItem = groupListView.SelectedItems(0)
            sGroupName = selectedItem.Group.Name
            If sGroupName = ReportStrings.ListsGroup() Then
                iIndex = listNodeIndex
            ElseIf sGroupName = ReportStrings.DocumentsGroup() Then
                iIndex = documentNodeIndex
            ElseIf sGroupName = ReportStrings.MappingsGroup() Then
                iIndex = pageNodeIndex
            ElseIf sGroupName = ReportStrings.TablesGroup() Then
                iIndex = tableNodeIndex
            ElseIf sGroupName = ReportStrings.ColumnOptionsGroup() Then
                iIndex = formNodeIndex
            ElseIf sGroupName = ReportStrings.ListTemplateOptionsGroup() Then
                iIndex = templateNodeIndex
            End If

            For Each treeViewNode In treeView.Nodes(iIndex).Nodes
                If treeViewNode.Text = selectedItem.Text Then
                    treeView.SelectedNode = treeViewNode
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does the same as lvListView_MouseClick, but only when Enter is pressed with an item
    ''' selected. Any other key is ignored.
    ''' </summary>
    Private Sub lvListView_KeyPress(ByVal e As Object, ByVal h As System.Windows.Forms.KeyEventArgs)
        Dim sGroupName As String
        Dim selectedItem As ListViewItem
        Dim treeViewNode As TreeNode
        Dim iIndex As Integer
        If h.KeyCode = Keys.Enter AndAlso groupListView.SelectedItems.Count > 0 Then
            selectedItem = groupListView.SelectedItems(0)
            sGroupName = selectedItem.Group.Name
            If sGroupName = ReportStrings.ListsGroup() Then
                iIndex = listNodeIndex
            ElseIf sGroupName = ReportStrings.DocumentsGroup() Then
                iIndex = documentNodeIndex
            ElseIf sGroupName = ReportStrings.MappingsGroup() Then
                iIndex = pageNodeIndex
            ElseIf sGroupName = ReportStrings.TablesGroup() Then
                iIndex = tableNodeIndex
            ElseIf sGroupName = ReportStrings.ColumnOptionsGroup() Then
                iIndex = formNodeIndex
            ElseIf sGroupName = ReportStrings.ListTemplateOptionsGroup() Then
                iIndex = templateNodeIndex
            End If
            For Each treeViewNode In treeView.Nodes(iIndex).Nodes
                If treeViewNode.Text = selectedItem.Text Then
                    treeView.SelectedNode = treeViewNode
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs before the tree selection changes, so SelectedNodeText still names the node being left.
    ''' Each dirty category is applied with ApplyChanges under that name and its own node index, and
    ''' then its flag is cleared.
    ''' </summary>
    Private Sub tvTreeView_BeforeSelect(ByVal e As Object, ByVal h As System.Windows.Forms.TreeViewCancelEventArgs)
        Try
            ' A flag counts only while hasChanges is also True. This handler never resets
            ' hasChanges itself.
            If (listDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, listNodeIndex, True)
                listDirty = False
            End If
            If (mappingDirty And hasChanges) Then
                ' mappingDirty is flushed under documentNodeIndex. The grid and mapping-row
                ' handlers below set this flag.
                ApplyChanges(SelectedNodeText, documentNodeIndex, True)
                mappingDirty = False
            End If
            If (pageDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, pageNodeIndex, True)
                pageDirty = False
            End If
            If (tableDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, tableNodeIndex, True)
                tableDirty = False
            End If
            If (templateDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, templateNodeIndex, True)
                templateDirty = False
            End If
            If (formDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, formNodeIndex, True)
                formDirty = False
            End If
            If (viewDirty And hasChanges) Then
                ApplyChanges(SelectedNodeText, viewNodeIndex, True)
                viewDirty = False
            End If
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.LiveOptionsName(), ReportStrings.LiveOptionsErrorCategory(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts or updates a row of mappingTable keyed on storedprocListName. Rows.Find needs the
    ''' table to have a primary key. A key that is not found adds a new row, and a key that is found
    ''' updates the existing row in place.
    ''' </summary>
    Private Sub lldata(ByVal serverlisttablaename As String, ByVal storedprocListName As String)
        Dim sprow As DataRow
        Dim collection As DataRowCollection = mappingTable.Rows
        sprow = collection.Find(New Object() {storedprocListName})
        If sprow Is Nothing Then
            sprow = mappingTable.NewRow()
            sprow(ReportStrings.TableNameField()) = serverlisttablaename
            sprow(ReportStrings.ListNameKey()) = storedprocListName
            mappingTable.Rows.Add(sprow)
        Else
            sprow.Item(ReportStrings.TemplateTableNameField()) = serverlisttablaename
            sprow(ReportStrings.ListNameKey()) = storedprocListName
        End If
    End Sub
    ''' <summary>
    ''' Does the same insert-or-update as lldata against cachedRows, but looks the row up by
    ''' serverlisttablaename.
    ''' </summary>
    Private Sub ldataremove(ByVal serverlisttablaename As String, ByVal storedprocListName As String)

        Dim sprow As DataRow
        sprow = cachedRows.Rows.Find(serverlisttablaename)
        If sprow Is Nothing Then
            sprow = cachedRows.NewRow()
            sprow(ReportStrings.TableNameField()) = serverlisttablaename
            sprow(ReportStrings.ListNameKey()) = storedprocListName
            cachedRows.Rows.Add(sprow)
        Else
            sprow.Item(ReportStrings.TemplateTableNameField()) = serverlisttablaename
            sprow(ReportStrings.ListNameKey()) = storedprocListName
        End If
    End Sub
    ''' <summary>
    ''' Inserts or updates a row of keyedRows looked up by colname, and sets both the list-name and
    ''' column-name fields on either path.
    ''' </summary>
    Private Sub llData_storedprocmapping(ByVal ListName As String, ByVal colname As String)
        Dim sprow As DataRow
        sprow = keyedRows.Rows.Find(colname)
        If sprow Is Nothing Then
            sprow = keyedRows.NewRow()
            sprow(ReportStrings.MappedListNameField()) = ListName
            sprow(ReportStrings.MappedColumnNameField()) = colname
            keyedRows.Rows.Add(sprow)
        Else
            sprow.Item(ReportStrings.MappedListNameField()) = ListName
            sprow(ReportStrings.MappedColumnNameField()) = colname

        End If
    End Sub
    Private Sub linkSharePoint_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ldataListview(includedListView, True)
    End Sub
    Private Sub linkColumnmatchmapping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ldataListview(excludedListView)
    End Sub
    Private Sub linkQueryAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The argument array passes the target list view and True to the progress runner. The
        ' visibility lines after it read whatever items the list holds when RunWithProgress
        ' returns.
        processStatusUpdater.RunWithProgress(Me, ReportStrings.UpdateTableStatus(), New Object() {includedListView, True})
        ' An empty list is hidden and its empty-state label is shown in its place.
        includedListView.Visible = includedListView.Items.Count > 0
        includedEmptyLabel.Visible = Not includedListView.Visible
    End Sub
    Private Sub linkColumnmatchmapping_ALL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Same as the included variant but targets excludedListView and passes False.
        processStatusUpdater.RunWithProgress(Me, ReportStrings.UpdateTableStatus(), New Object() {excludedListView, False})
        excludedListView.Visible = excludedListView.Items.Count <> 0
        excludedEmptyLabel.Visible = Not excludedListView.Visible
    End Sub
    ''' <summary>
    ''' Same action as linkQueryAll_LinkClicked, wired to a Click event instead of LinkClicked.
    ''' </summary>
    Private Sub linkQueryAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        processStatusUpdater.RunWithProgress(Me, ReportStrings.UpdateTableStatus(), New Object() {includedListView, True})
        includedListView.Visible = includedListView.Items.Count > 0
        includedEmptyLabel.Visible = Not includedListView.Visible
    End Sub
    ''' <summary>
    ''' Same action as linkColumnmatchmapping_ALL_LinkClicked for excludedListView.
    ''' </summary>
    Private Sub LinkLabel4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        processStatusUpdater.RunWithProgress(Me, ReportStrings.UpdateTableStatus(), New Object() {excludedListView, False})
        excludedListView.Visible = excludedListView.Items.Count <> 0
        excludedEmptyLabel.Visible = Not excludedListView.Visible
    End Sub

    Private Sub linkSharePoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ldataListview(includedListView, True)
    End Sub
    Private Sub linkColumnmatchmapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ldataListview(excludedListView)
    End Sub
    ''' <summary>
    ''' Replaces the contents of lv with the names chosen in IncludeItemsDialog. Duplicate names are
    ''' dropped and each item goes into the list's first group, so lv must have at least one group.
    ''' Cancelling the dialog leaves lv unchanged. isfirst chooses which empty-state label, included
    ''' or excluded, is updated.
    ''' </summary>
    Private Sub ldataListview(ByVal lv As ListView, Optional ByVal isfirst As Boolean = False)
        Dim ofrmSPList As New IncludeItemsDialog(True, False)
        If (ofrmSPList.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            lv.Items.Clear()
            Dim item As ListViewItem
            For Each lsTName As String In ofrmSPList.ItemNames.Distinct
                item = lv.Items.Add(lsTName, lsTName, 0)
                lv.Groups.Item(0).Items.Add(item)
            Next
            ' Visibility uses the raw ItemNames count. It gives the same empty or non-empty answer
            ' as the distinct count.
            lv.Visible = ofrmSPList.ItemNames.Count > 0
            If isfirst Then
                includedEmptyLabel.Visible = Not lv.Visible
            Else
                excludedEmptyLabel.Visible = Not lv.Visible
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks for a site through SiteSelectionDialog and then sends a LiveQueryAll request that
    ''' carries the form and lv. The progress indicator is switched on before the dialog opens and
    ''' is not switched off here, even when the dialog is cancelled.
    ''' </summary>
    Private Sub LoadSiteItems(ByVal lv As ListView, Optional ByVal isfirst As Boolean = False)
        processStatusUpdater.SetMarquee(True)
        processStatusUpdater.SetVisible(True)
        Dim ofrmLiveSharepointList As New SiteSelectionDialog(True, False)
        If (ofrmLiveSharepointList.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            lv.Items.Clear()
            Try
                Dim reqmanger As HttpRequestManager = ofrmLiveSharepointList.RequestManager
                Dim serverlist As String = ofrmLiveSharepointList.SiteUrl
                ' The site is connected to first so that its version family can be passed to
                ' MemberCollectRequest together with the web definition type.
                Dim _request As New MemberCollectRequest(serverlist, reqmanger.Connect(serverlist, "").Version.Family, SoapRequestManager.DefinitionType.Web, Me, lv)
                reqmanger.SendRequest(RequestType.LiveQueryAll, _request, True)
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(ex.Message, ReportStrings.MessageBoxCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.[Error])
                LogService.GetInstance().WriteToLog(ReportStrings.ApplicationName(), ReportStrings.ErrorLogCategory(), ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Copies the first selected included item's text into includedNameBox, ready for
    ''' Button10_Click.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If includedListView.SelectedItems.Count > 0 Then
            includedNameBox.Text = includedListView.SelectedItems(0).Text
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If excludedListView.SelectedItems.Count > 0 Then
            excludedNameBox.Text = excludedListView.SelectedItems(0).Text
        End If
    End Sub
    ''' <summary>
    ''' Pairs the name in includedNameBox with the name in excludedNameBox as a row of cachedRows.
    ''' Column 0 holds the included name and column 1 the mapped name. For example, "Orders" and
    ''' "OrderArchive" with no existing "Orders" row adds the row ("Orders", "OrderArchive"). An
    ''' existing row is overwritten only after the user confirms, and No is the default button.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim strServerListName As String = includedNameBox.Text
            Dim strMappedName As String = excludedNameBox.Text
            ' Blank or whitespace-only names stop the method with a warning. Finally still runs on
            ' Exit Sub, so both list selections are cleared anyway.
            If String.IsNullOrWhiteSpace(strServerListName) Then
                Windows.Forms.MessageBox.Show(ReportStrings.SelectValidTableMessage(), ReportStrings.InformationCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            ElseIf String.IsNullOrWhiteSpace(strMappedName) Then
                Windows.Forms.MessageBox.Show(ReportStrings.SelectColumnMessage(), ReportStrings.InformationCaption(), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Exit Sub
            End If
            Dim serverListRow As DataRow = cachedRows.Rows.Find(strServerListName)
            If Not serverListRow Is Nothing Then
                Dim result As Windows.Forms.DialogResult = Windows.Forms.MessageBox.Show(ReportStrings.UpdateMappingPrefix() & serverListRow.Item(1) & ReportStrings.UpdateMappingTo() & strMappedName & ReportStrings.UpdateMappingSeparator() & ReportStrings.UpdateMappingSeparator() & ReportStrings.UpdateMappingQuestion(), ReportStrings.ConfirmCaption(), Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button2)
                If result = Windows.Forms.DialogResult.Yes Then
                    serverListRow.Item(1) = strMappedName
                End If
            Else
                serverListRow = cachedRows.NewRow()
                serverListRow.Item(0) = strServerListName
                serverListRow.Item(1) = strMappedName
                cachedRows.Rows.Add(serverListRow)
            End If
            ' The boxes are cleared and the mapping is marked dirty even when the user answered
            ' No, so the next selection change still applies the mappings.
            includedNameBox.Text = ""
            excludedNameBox.Text = ""
            mappingDirty = True
            hasChanges = True
        Catch ex As Exception
            LogService.GetInstance().WriteToLog(ReportStrings.LiveOptionsName(), ReportStrings.UpdateErrorCategory(), ex.Message)
        Finally
            ClearSelection(includedListView)
            ClearSelection(excludedListView)
        End Try
    End Sub

    Private Sub ClearSelection(ByVal lv As ListView)
        For Each item As ListViewItem In lv.Items
            item.Selected = False
        Next
    End Sub
    Private Sub linkColumnmatchmapping_Loaded(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ldataListview(excludedListView)
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ldataExcludedListview(excludedListView)
    End Sub
    Private Sub DataGridView2_CellContentDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Removes the grid row that holds the first selected cell. AcceptChanges then commits
        ' cachedRows, which drops deleted rows and makes every remaining row Unchanged.
        If mappingGrid.SelectedCells.Count > 0 Then
            Dim IntRowIndx As Integer = mappingGrid.SelectedCells(0).RowIndex
            mappingGrid.Rows.RemoveAt(IntRowIndx)

            cachedRows.AcceptChanges()
            mappingDirty = True
            hasChanges = True
        End If
    End Sub
    ''' <summary>
    ''' Empties cachedRows and marks the mapping dirty, so the next selection change applies the
    ''' mappings with no rows.
    ''' </summary>
    Private Sub ClearMappings(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cachedRows.Rows.Clear()
        cachedRows.AcceptChanges()
        mappingDirty = True
        hasChanges = True
    End Sub

    ''' <summary>
    ''' Any finished cell edit marks the mapping dirty. Nothing checks whether the value actually
    ''' changed.
    ''' </summary>
    Private Sub DataGridView2_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        mappingDirty = True
        hasChanges = True
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ldataExcludedListview(includedListView, True)
    End Sub
    ''' <summary>
    ''' Works like ldataListview but takes its names from ExcludeItemsDialog: it replaces lv's items
    ''' with the distinct names, places them in the first group and updates the matching empty-state
    ''' label.
    ''' </summary>
    Private Sub ldataExcludedListview(ByVal lv As ListView, Optional ByVal isfirst As Boolean = False)
        Dim ofrmSPList As New ExcludeItemsDialog()
        If (ofrmSPList.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            lv.Items.Clear()
            Dim item As ListViewItem
            For Each lsTName As String In ofrmSPList.ItemNames.Distinct
                item = lv.Items.Add(lsTName, lsTName, 0)
                lv.Groups.Item(0).Items.Add(item)
            Next
            lv.Visible = ofrmSPList.ItemNames.Count > 0
            If isfirst Then
                includedEmptyLabel.Visible = Not lv.Visible
            Else
                excludedEmptyLabel.Visible = Not lv.Visible
            End If
        End If
    End Sub
    Private Sub linkStoredProcedureMapping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ldataExcludedListview(excludedListView)
    End Sub
    Private Sub linkStoredproc_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ldataExcludedListview(includedListView, True)
    End Sub
    ''' <summary>
    ''' Reloads both checked-name lists from itemNames.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadItemNames()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If checkedSourceList.SelectedItems.Count > 0 Then
            checkedNameBox.Text = checkedSourceList.SelectedItems(0).Text
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds summaryBox from scratch out of every checked item in checkedListView, so calling it
    ''' repeatedly gives the same result. The string is trimmed and then every trailing comma is
    ''' removed. For example, "A, B, " becomes "A, B," after Trim and "A, B" after TrimEnd.
    ''' </summary>
    Private Sub UpdateSummary()
        Dim sb As New System.Text.StringBuilder
        Dim a As String = summaryBox.Text
        Dim b As String = checkedNameBox.Text
        Dim item As ListViewItem
        For Each item In checkedListView.CheckedItems
            sb.AppendFormat(ReportStrings.ItemFormat(), item.Text, ReportStrings.Comma())
        Next
        summaryBox.Text = sb.ToString().Trim().TrimEnd(","c)
    End Sub
    ''' <summary>
    ''' ItemChecked fires after the check state changes, so CheckedItems already includes the change
    ''' when UpdateSummary runs.
    ''' </summary>
    Private Sub checkedListView_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        UpdateSummary()
    End Sub

    Private Sub checkedListView_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateSummary()
    End Sub
    Private Sub checkedListView_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        UpdateSummary()
    End Sub

    Private Sub checkedListView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        UpdateSummary()
    End Sub
    ''' <summary>
    ''' Fills checkedListView and checkedSourceList with the same names from itemNames, with no
    ''' image. When itemNames is missing or empty, the progress runner is started first with no
    ''' arguments. The loop needs itemNames to be set by the time it runs.
    ''' </summary>
    Private Sub LoadItemNames()
        If (itemNames Is Nothing OrElse itemNames.Count = 0) Then
            processStatusUpdater.RunWithProgress(Me, ReportStrings.LoadingListsStatus(), Nothing)
        End If
        checkedListView.Items.Clear()
        checkedSourceList.Items.Clear()
        For Each host As String In itemNames
            checkedListView.Items.Add(host, host, -1)
            checkedSourceList.Items.Add(host, host, -1)
        Next
        ' Each list is hidden when empty and its empty-state label is shown in its place.
        checkedListView.Visible = checkedListView.Items.Count > 0
        emptyCheckedLabel.Visible = Not checkedListView.Visible
        checkedSourceList.Visible = checkedSourceList.Items.Count > 0
        emptyListLabel.Visible = Not checkedSourceList.Visible
        If checkedListView.Items.Count > 0 Then
            checkedListView.Visible = True
        Else
            checkedListView.Visible = False

        End If

        If checkedSourceList.Items.Count > 0 Then
            checkedSourceList.Visible = True
        Else
            checkedSourceList.Visible = False
        End If

    End Sub
    Private Sub mappingGrid_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim row As DataRow
        ' Reads the row of mappingTable at the clicked row index, if there is one. Column 0 goes to
        ' summaryBox and column 1 to checkedNameBox.
        row = Nothing
        ' A header click gives a RowIndex of -1, which this check rejects. Rows are matched by
        ' position alone, so the grid's row order must follow mappingTable's.
        If e.RowIndex >= 0 AndAlso e.RowIndex < mappingTable.Rows.Count Then
            row = mappingTable.Rows(e.RowIndex)
        End If
        If Not row Is Nothing Then
            Dim listname As String = row.Item(0).ToString
            Dim tablename As String = row.Item(1).ToString
            summaryBox.Text = listname
            checkedNameBox.Text = tablename
        End If
    End Sub

End Class
End Namespace
