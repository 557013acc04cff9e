' Handles the row-settings dialogs, table clearing, status-driven table operations, path
' navigation, search and paging for the browser form's grid and two trees. UpdateTreeNodeSettings
' reads the current grid row, picks SiteTraversalForm or FolderImportDialog from the row's node
' type, and writes the dialog results back into the selected row and into _taskSettings.
' RunStatusOperation creates a ProgressReporter in a WithEvents field, and its StatusChanged
' events reach OnStatusChanged, which dispatches by key to clearing, committing, rolling back,
' processing or loading. ClearContentRows also uses that field, so it depends on the reporter
' being set while it runs. The navigation handlers build a path from the text boxes and pass it to
' NavigatePrimaryPath or NavigateSecondaryPath, and the search and paging handlers share the page
' and filter fields and finish by showing the item count.
Imports ActivityLogExport
Imports WizardViews
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.XPlica.Exporting.Model

Namespace MetadataViewer
Partial Public Class SharePointBrowserForm
    Inherits Form

#Region "Private Properties"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Opens a settings dialog for the grid's current row and copies the accepted values back into
    ''' the row. Node types 16, 32 and 64 get SiteTraversalForm and every other value gets
    ''' FolderImportDialog. Any exception, including a failed cell conversion, is logged, and
    ''' ToolbarActionButton is then left unchanged.
    ''' </summary>
    Private Sub UpdateTreeNodeSettings()
        ' Selecting the current row means GridView.SelectedRows holds at least one row when the OK
        ' branches later read SelectedRows(0).
        GridView.CurrentRow.Selected = True
        Dim oTreeSetting As SiteTraversalForm
        Dim path As String = GridView.CurrentRow.Cells(ResourceStrings.Strings2.NextRowCellKey()).Value
        Dim oFolderSetting As FolderImportDialog
        Dim row As DataGridViewRow

        Try
            Dim oChildSiteValue As String
            Dim oLibraryValue As Boolean
            Dim oSubFolderValue As Boolean
            Dim oNoFoldersValue As Boolean
            Dim oActivateFeaturesValue As Boolean
            Dim oTemplate As String
            Dim oTleWebName As String
            Dim oDesc As String
            Dim oUA As String
            Dim oReuseWss As String
            Dim oAA As String
            Dim oQs As String
            Dim oDesign As String
            Dim oTleAP As String

            ' Every local starts at an empty string or False, so a DBNull cell that the checks
            ' below skip leaves that default in place.
            oChildSiteValue = ""
            oLibraryValue = False
            oSubFolderValue = False
            oNoFoldersValue = False
            oActivateFeaturesValue = False
            oTemplate = ""
            oTleWebName = String.Empty
            oDesc = String.Empty
            oUA = String.Empty
            oReuseWss = String.Empty
            oAA = String.Empty
            oQs = String.Empty
            oDesign = String.Empty
            oTleAP = String.Empty

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.NameColumnKey()).Value) Then
                oChildSiteValue = GridView.CurrentRow.Cells(ResourceStrings.Strings2.NameColumnKey()).Value
            End If

            oLibraryValue = GridView.CurrentRow.Cells(ResourceStrings.Strings2.LibraryColumnKey()).Value
            oSubFolderValue = GridView.CurrentRow.Cells(ResourceStrings.Strings2.SubfolderColumnKey()).Value

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.NoFolderColumnKey()).Value) Then
                oNoFoldersValue = GridView.CurrentRow.Cells(ResourceStrings.Strings2.NoFolderColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.ActivateFeaturesColumnKey()).Value) Then
                ' This cell holds text rather than a Boolean, because the OK branches write
                ' ActivateFeature.ToString or NotApplicableText into it. TryParse turns "True"
                ' into True and leaves False for any other text.
                Boolean.TryParse(GridView.CurrentRow.Cells(ResourceStrings.Strings2.ActivateFeaturesColumnKey()).Value.ToString, oActivateFeaturesValue)
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.TemplateColumnKey()).Value) Then
                oTemplate = GridView.CurrentRow.Cells(ResourceStrings.Strings2.TemplateColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.UserAccessColumnKey()).Value) Then
                oUA = GridView.CurrentRow.Cells(ResourceStrings.Strings2.UserAccessColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.ReuseColumnKey()).Value) Then
                oReuseWss = GridView.CurrentRow.Cells(ResourceStrings.Strings2.ReuseColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.AuthorColumnKey()).Value) Then
                oAA = GridView.CurrentRow.Cells(ResourceStrings.Strings2.AuthorColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.QuickSearchColumnKey()).Value) Then
                oQs = GridView.CurrentRow.Cells(ResourceStrings.Strings2.QuickSearchColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.DesignColumnKey()).Value) Then
                oDesign = GridView.CurrentRow.Cells(ResourceStrings.Strings2.DesignColumnKey()).Value
            End If

            If Not DBNull.Value.Equals(GridView.CurrentRow.Cells(ResourceStrings.Strings2.AccessPolicyColumnKey()).Value) Then
                oTleAP = GridView.CurrentRow.Cells(ResourceStrings.Strings2.AccessPolicyColumnKey()).Value
            End If

            ' The cell value is cast to SPTreeNodeType, and the Select Case below compares it with
            ' plain integers.
            Dim treenodeValue As SPTreeNodeType = CType(GridView.CurrentRow.Cells(ResourceStrings.Strings2.NodeTypeColumnKey()).Value, SPTreeNodeType)

            ' These defaults apply to node types that no Case matches. Such a type gets no site
            ' dialog and opens FolderImportDialog(False, True).
            Dim newChildSiteValue As Boolean = False
            Dim newLibraryValue As Boolean = True
            Dim newSubFolderValue As Boolean = False

            ' Worked cases for the FolderImportDialog arguments: 128 gives (False, True), 256
            ' gives (True, True) and 512 gives (False, False).
            Select Case treenodeValue

                Case 16, 64, 32

                    newChildSiteValue = True

                Case 128
                    newChildSiteValue = False
                    newSubFolderValue = False
                Case 256
                    newChildSiteValue = False
                    newSubFolderValue = True
                Case 512
                    newChildSiteValue = False
                    newLibraryValue = False
            End Select

            Dim siteName As String = String.Empty
            Dim templateName As String = String.Empty

            ' The split happens at the last separator. Text before it becomes templateName and
            ' text after it becomes siteName, so a name with two separators keeps the first one
            ' inside templateName. Without a separator, the whole name becomes siteName.
            If oChildSiteValue.Contains(ResourceStrings.Strings2.NameSeparator()) Then
                templateName = oChildSiteValue.Substring(0, oChildSiteValue.LastIndexOf(ResourceStrings.Strings2.NameSeparator()))
                siteName = oChildSiteValue.Substring(oChildSiteValue.LastIndexOf(ResourceStrings.Strings2.NameSeparator()) + 1)
            Else
                siteName = oChildSiteValue
            End If

            If newChildSiteValue Then

                oTreeSetting = New SiteTraversalForm(True, oNoFoldersValue)

                oTreeSetting.SelectedTraversal = oChildSiteValue
                oTreeSetting.TopSiteTemplate = oTemplate
                oTreeSetting.TemplateNames = _exportNames
                oTreeSetting.VersionFamily = lookupService.GetServerInfo().GetVersion()
                oTreeSetting.ActivateFeature = oActivateFeaturesValue

                If oTreeSetting.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    row = GridView.SelectedRows(0)
                    If row IsNot Nothing Then
                        ' Only rows whose node type is below 128 take the site settings. The same
                        ' values are also copied into _taskSettings.SiteOptions, so the task
                        ' settings follow the last site row that was accepted.
                        If row.Cells(ResourceStrings.Strings2.NodeTypeColumnKey()).Value < 128 Then

                            row.Cells(ResourceStrings.Strings2.NameColumnKey()).Value = oTreeSetting.SelectedTraversal
                            row.Cells(ResourceStrings.Strings2.LibraryColumnKey()).Value = False
                            row.Cells(ResourceStrings.Strings2.SubfolderColumnKey()).Value = False
                            row.Cells(ResourceStrings.Strings2.NoFolderColumnKey()).Value = oTreeSetting.CreateTopSite
                            row.Cells(ResourceStrings.Strings2.TemplateColumnKey()).Value = oTreeSetting.TopSiteTemplate
                            row.Cells(ResourceStrings.Strings2.ActivateFeaturesColumnKey()).Value = oTreeSetting.ActivateFeature.ToString
                            _taskSettings.SiteOptions.CreateTopLevelSite = oTreeSetting.CreateTopSite
                            _taskSettings.SiteOptions.ActivateFeature = oTreeSetting.ActivateFeature

                        End If
                    End If
                End If
            Else
                ' The constructor flags come from the node type. The initial values come from the
                ' row's own Subfolder and Library cells and from siteName, with the template part
                ' removed by the split above.
                oFolderSetting = New FolderImportDialog(newSubFolderValue, newLibraryValue)

                oFolderSetting.ImportEnabled = oSubFolderValue
                oFolderSetting.CreateTopLevelFolder = oLibraryValue
                oFolderSetting.ImportMode = siteName.Trim

                If oFolderSetting.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    row = GridView.SelectedRows(0)
                    If row IsNot Nothing Then

                        ' Rows are written only when their node type is strictly between 64 and
                        ' 512. A 512 row can open this dialog, but OK leaves it unchanged. For
                        ' example, 256 takes its Library value from the dialog, while 128 always
                        ' gets False.
                        If row.Cells(ResourceStrings.Strings2.NodeTypeColumnKey()).Value < 512 And _
                           row.Cells(ResourceStrings.Strings2.NodeTypeColumnKey()).Value > 64 Then

                            row.Cells(ResourceStrings.Strings2.NameColumnKey()).Value = oFolderSetting.SelectedMode
                            If row.Cells(ResourceStrings.Strings2.NodeTypeColumnKey()).Value > 128 Then
                                row.Cells(ResourceStrings.Strings2.LibraryColumnKey()).Value = oFolderSetting.CreateTopLevelFolder
                            Else
                                row.Cells(ResourceStrings.Strings2.LibraryColumnKey()).Value = False
                            End If
                            row.Cells(ResourceStrings.Strings2.SubfolderColumnKey()).Value = oFolderSetting.ImportEnabled
                            row.Cells(ResourceStrings.Strings2.NoFolderColumnKey()).Value = False

                            ' Folder rows get the not-applicable text and an empty template, which
                            ' the TryParse above later reads as False.
                            row.Cells(ResourceStrings.Strings2.ActivateFeaturesColumnKey()).Value = ResourceStrings.Strings2.NotApplicableText()
                            row.Cells(ResourceStrings.Strings2.TemplateColumnKey()).Value = ""

                        End If

                    End If

                End If
            End If

            ' This runs after either dialog closes, whether or not OK was pressed, but not after
            ' an exception.
            ToolbarActionButton.Enabled = True
        Catch ex As Exception

            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.TreeUpdateFailedMessage(), ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True as soon as the loop body runs once, so the result is True for a grid with at
    ''' least one row and False for an empty one.
    ''' </summary>
    Private Function HasRows() As Boolean
        Dim bFlag As Boolean = False
        Dim row As DataGridViewRow
        For Each row In GridView.Rows
            bFlag = True
        Next
        Return bFlag
    End Function

    ''' <summary>
    ''' Marks every row of the content table as deleted and then clears the relation table. The
    ''' deletions stay pending until OnStatusChanged receives the accept or reject key. Grid redraw
    ''' is suspended and the grid is unbound while this runs, and the Finally block restores redraw
    ''' and ends processing even after a failure.
    ''' </summary>
    Private Sub ClearContentRows()
        Dim rows As DataRowCollection = Nothing
        Dim table As System.Data.DataTable = Nothing
        Dim statusCount As Integer = 0
        Dim actualRowCount As Integer = 0
        Dim i As Integer = 0
        Dim rowCount As Integer = 0
        Try

            ' This uses processStatusUpdater, which RunStatusOperation sets and then clears again,
            ' so this method expects to be reached through OnStatusChanged while an operation is
            ' running.
            processStatusUpdater.StartProcessing(True)

            table = _taskSettings.GetContentTree().ContentTable
            rows = table.Rows
            rowCount = rows.Count
            actualRowCount = rowCount
            AppHost.GridHelper.SetRedrawHandle(GridView.Handle)
            ' Unbinding the grid first keeps it from reacting to each row deletion.
            GridView.DataSource = Nothing
            ' The button-state update goes through Invoke so that it runs on the form's UI thread.
            Invoke(New ProcessStepHandler(AddressOf UpdateButtonStates))

            ' The loop runs backwards because deleting a newly added DataRow removes it from the
            ' collection at once, and a forward index would then skip rows. Rows that are already
            ' deleted are skipped so that each row is deleted only once.
            For i = rowCount - 1 To 0 Step -1
                Dim row As DataRow = rows(i)
                If row.RowState <> DataRowState.Deleted Then
                    row.Delete()
                End If
            Next
            ClearSecondaryRows()

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.DeleteRowsFailedMessage(), ex.Message)
        Finally
            AppHost.GridHelper.SetRedrawHandle(IntPtr.Zero)
            processStatusUpdater.StartProcessing(False)
            table = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same backwards, skip-deleted loop to the secondary tree's relation table.
    ''' Failures are logged and never rethrown, so ClearContentRows continues normally.
    ''' </summary>
    Private Sub ClearSecondaryRows()
        Dim row As DataRow
        Dim rows As DataRowCollection = Nothing
        Dim table As System.Data.DataTable = Nothing
        Dim i As Integer = 0
        Dim rowCount As Integer = 0

        Try
            table = _taskSettings.GetSecondaryTree().GetRelationTable()
            rows = table.Rows
            rowCount = rows.Count
            For i = rowCount - 1 To 0 Step -1
                row = rows(i)
                If row.RowState <> DataRowState.Deleted Then
                    row.Delete()
                End If
            Next

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.DeleteRelationsFailedMessage(), ex.Message)
        Finally
            table = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds treenodePath to the secondary tree only when no content-table row matches the filter
    ''' built from it. The filter is the prefix, then the escaped path, then the suffix.
    ''' </summary>
    Private Sub AddMissingEntry(ByVal treenodePath As String)
        Dim table As System.Data.DataTable = Nothing
        Dim structureRow() As System.Data.DataRow = Nothing

        Try

            table = _taskSettings.GetContentTree().ContentTable

            ' Apostrophes in the path are doubled so it stays a valid literal in the filter text.
            ' If the expression is still invalid, Select throws and the failure is only logged.
            structureRow = table.Select(ResourceStrings.Strings2.RowFilterPrefix() & treenodePath.Replace("'", "''") & ResourceStrings.Strings2.RowFilterSuffix())

            ' An empty result means the path is missing, and the secondary tree gets an entry for
            ' it. If one or more rows match, nothing is added.
            If structureRow.Length = 0 Then
                _taskSettings.GetSecondaryTree().AddEntry(treenodePath)
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.AddEntryFailedMessage(), ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Matches the primary tree's controls to the selected node. The filter and extra-actions
    ''' controls are enabled only for node types 128 and 256. The up button needs a parent, which
    ''' NavigateUpSource relies on.
    ''' </summary>
    Private Sub UpdateTreeNodeButtons()

        Dim treeNode As ITreeModel.TaskTreeNode = CType(PrimaryTree.SelectedNode, ITreeModel.TaskTreeNode)
        If Not treeNode Is Nothing Then

            Dim AllowExpand As Boolean = treeNode.NodeType = 256 Or treeNode.NodeType = 128

            FilterDropDown.Enabled = AllowExpand
            ExtraActionsButton.Enabled = AllowExpand

            ToolbarOpenButton.Enabled = PrimaryTree.SelectedNode.Parent IsNot Nothing

            ' Node types up to 64 blank the general tab's caption. Higher types leave it as it is.
            If treeNode.NodeType <= 64 Then GeneralTabPage.Text = ResourceStrings.Strings2.EmptyText()

        End If
    End Sub

    ''' <summary>
    ''' Mirrors UpdateTreeNodeButtons for the secondary tree, driving the language and sort
    ''' drop-downs and ToolbarPasteButton, which NavigateUpTarget uses to move to the parent.
    ''' </summary>
    Private Sub UpdateListNodeButtons()

        Dim treeNode As ITreeModel.TaskTreeNode = CType(SecondaryTree.SelectedNode, ITreeModel.TaskTreeNode)
        If Not treeNode Is Nothing Then

            Dim AllowExpand As Boolean = treeNode.NodeType = 256 Or treeNode.NodeType = 128

            LanguageDropDown.Enabled = AllowExpand
            SortDropDown.Enabled = AllowExpand

            ToolbarPasteButton.Enabled = SecondaryTree.SelectedNode.Parent IsNot Nothing

            If treeNode.NodeType <= 64 Then SecondTabPage.Text = ResourceStrings.Strings2.EmptyText()

        End If
    End Sub

    ''' <summary>
    ''' This field is set only for the duration of RunStatusOperation. Handlers reached through its
    ''' events can rely on it, but code outside that window sees Nothing.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProgressReporter

    ''' <summary>
    ''' Dispatches on the key string carried by the event. Keys that match no branch are ignored.
    ''' </summary>
    Private Sub OnStatusChanged(ByVal sender As Object, ByVal e As StatusEventArgs) _
                                            Handles processStatusUpdater.StatusChanged

        Dim retValue As String = e.GetValue()

        If retValue = ResourceStrings.Strings2.ClearSelectionKey() Then

            ClearSelection()

        ElseIf retValue = ResourceStrings.Strings2.DeleteAllRowsKey() Then

            ClearContentRows()

        ElseIf retValue = ResourceStrings.Strings2.AcceptChangesKey() Then

            ' Committing makes the row deletions from ClearContentRows permanent in the content
            ' table. The relation table is committed only when it exists.
            processStatusUpdater.UpdateItemName(ResourceStrings.Strings2.ProcessingChangesText())

            _taskSettings.GetContentTree().ContentTable.AcceptChanges()
            If _taskSettings.GetSecondaryTree().GetRelationTable() IsNot Nothing Then

                _taskSettings.GetSecondaryTree().GetRelationTable().AcceptChanges()
            End If

        ElseIf retValue = ResourceStrings.Strings2.RejectChangesKey() Then

            processStatusUpdater.UpdateItemName(ResourceStrings.Strings2.UndoingChangesText())

            ' Both tables are rolled back; the relation table may be Nothing, so it is checked
            ' before use.
            _taskSettings.GetContentTree().ContentTable.RejectChanges()
            If _taskSettings.GetSecondaryTree().GetRelationTable() IsNot Nothing Then
                _taskSettings.GetSecondaryTree().GetRelationTable().RejectChanges()
            End If

        ElseIf retValue = ResourceStrings.Strings2.ProcessRowsKey() Then

            ' The process, load-types and load-names keys hand off to separate loaders. The two
            ' load keys first set the reporter's item name.
            ProcessSelectedRows()

        ElseIf retValue = ResourceStrings.Strings2.LoadServiceTypesKey() Then

            processStatusUpdater.UpdateItemName(ResourceStrings.Strings2.LoadingServiceTypesText())

            LoadServiceTypes()

        ElseIf retValue = ResourceStrings.Strings2.LoadNamesKey() Then

            processStatusUpdater.UpdateItemName(ResourceStrings.Strings2.LoadingNamesText())

            LoadNames()

        End If

    End Sub

    ''' <summary>
    ''' Fills _exportNames, which UpdateTreeNodeSettings passes to SiteTraversalForm as
    ''' TemplateNames. On failure the error is logged and the previous list is kept.
    ''' </summary>
    Private Sub LoadNames()
        Try
            _exportNames = secondaryLookupService.GetListNames()

        Catch ex As Exception

            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.SubsiteLogSourceKey(), ResourceStrings.Strings2.LoadNamesFailedMessage(), ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' The form is refreshed before Start so it repaints before the operation begins. The field is
    ''' cleared once Start returns, which ends the window in which OnStatusChanged events can
    ''' arrive.
    ''' </summary>
    Private Sub RunStatusOperation(ByVal treeNode As TreeNode, ByVal taskName As String)
        processStatusUpdater = New ProgressReporter(False)
        Me.Refresh()

        processStatusUpdater.Start(Me, taskName, treeNode)

        processStatusUpdater = Nothing
    End Sub

    Public Property IsBusy() As Boolean
        Get
            Return _isBusy
        End Get
        Set(ByVal value As Boolean)
            _isBusy = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' This runs on selection changes in ItemsView but counts items from ContentView into
    ''' StatusToolLabel.
    ''' </summary>
    Private Sub OnListSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ItemsView.ItemSelectionChanged
        UpdateSelectionCount(ContentView, StatusToolLabel)
    End Sub

    Private Sub OnItemSelectionPlaceholder(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles secondaryList.ItemSelectionChanged

    End Sub

    ''' <summary>
    ''' Shows the selected count when the list has focus and a selection, and the total count
    ''' otherwise. For example, with 3 of 10 items selected, a focused list shows 3 with the
    ''' selected suffix and an unfocused one shows 10 with the total suffix. On error the label is
    ''' cleared.
    ''' </summary>
    Private Sub UpdateSelectionCount(ByVal listView As ITreeModel.ItemListView, ByVal toolStripLabel As ToolStripLabel)
        Dim ChildNodeCount As Integer = 0
        Dim TotalNodesCount As Integer = 0

        Try
            ChildNodeCount = listView.SelectedItems.Count
            TotalNodesCount = listView.Items.Count
            If ChildNodeCount > 0 And listView.Focused Then
                toolStripLabel.Text = ChildNodeCount & ResourceStrings.Strings2.SelectedItemsSuffix()
            Else
                toolStripLabel.Text = TotalNodesCount & ResourceStrings.Strings2.TotalItemsSuffix()
            End If
        Catch ex As Exception
            toolStripLabel.Text = ""
            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.SelectionCountFailedMessage(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the secondary tree up one level and gives it focus. ToolbarPasteButton is enabled only
    ''' when the selected node has a parent, so the new selection is not Nothing.
    ''' </summary>
    Private Sub NavigateUpTarget(sender As Object, e As EventArgs) Handles ToolbarPasteButton.Click
        SecondaryTree.SelectedNode = SecondaryTree.SelectedNode.Parent
        SecondaryTree.Select()
    End Sub

    Private Sub NavigateUpSource(sender As Object, e As EventArgs) Handles ToolbarOpenButton.Click
        PrimaryTree.SelectedNode = PrimaryTree.SelectedNode.Parent
        PrimaryTree.Select()
    End Sub

    ''' <summary>
    ''' Navigates the primary tree to the lookup service's root path without changing SearchTextBox.
    ''' The initial-path handler below sets the box first so that it shows where it went.
    ''' </summary>
    Private Sub NavigateSourceHome(sender As Object, e As EventArgs) Handles HelpMenuItem.Click
        NavigatePrimaryPath(lookupService.GetRootPath())
    End Sub

    Private Sub NavigateToInitialSource(sender As Object, e As EventArgs) Handles ExitMenuItem.Click
        SearchTextBox.Text = _initialSourcePath
        NavigatePrimaryPath(_initialSourcePath)
    End Sub

    Private Sub NavigateTargetHome(sender As Object, e As EventArgs) Handles WindowMenuItem.Click
        NavigateSecondaryPath(secondaryLookupService.GetRootPath())
    End Sub

    Private Sub NavigateToInitialTarget(sender As Object, e As EventArgs) Handles HelpTopicMenuItem.Click
        MainTextBox.Text = _initialTargetPath
        NavigateSecondaryPath(_initialTargetPath)
    End Sub

    ''' <summary>
    ''' Enables the secondary home and initial items only when MainTextBox differs from that
    ''' destination. Trailing slashes, backslashes and spaces are trimmed and case is ignored, so
    ''' "Docs/ " matches "docs".
    ''' </summary>
    Private Sub UpdateSourceButtons(sender As Object, e As EventArgs) Handles SecondaryNavigateDropDown.DropDownOpening
        Dim isNotInitialPath As Boolean = False
        Dim isNotTitlePath As Boolean = False

        isNotInitialPath = Not String.Equals(MainTextBox.Text.TrimEnd("/"c, " "c, "\"c), _initialTargetPath, StringComparison.InvariantCultureIgnoreCase)
        isNotTitlePath = Not String.Equals(MainTextBox.Text.TrimEnd("/"c, " "c, "\"c), _destinationTitle, StringComparison.InvariantCultureIgnoreCase)

        WindowMenuItem.Enabled = isNotTitlePath
        HelpTopicMenuItem.Enabled = isNotInitialPath
    End Sub

    ''' <summary>
    ''' Primary counterpart: the home item is disabled at _initialSourceBase and the initial item is
    ''' disabled at _initialSourcePath, using the same trimmed, case-insensitive comparison.
    ''' </summary>
    Private Sub UpdateTargetButtons(sender As Object, e As EventArgs) Handles PrimaryNavigateDropDown.DropDownOpening
        Dim isNotInitialPath As Boolean = False
        Dim isNotBasePath As Boolean = False

        isNotInitialPath = Not String.Equals(SearchTextBox.Text.TrimEnd("/"c, " "c, "\"c), _initialSourcePath, StringComparison.InvariantCultureIgnoreCase)
        isNotBasePath = Not String.Equals(SearchTextBox.Text.TrimEnd("/"c, " "c, "\"c), _initialSourceBase, StringComparison.InvariantCultureIgnoreCase)

        HelpMenuItem.Enabled = isNotBasePath
        ExitMenuItem.Enabled = isNotInitialPath
    End Sub

    ''' <summary>
    ''' Joins the current location and the typed text, then navigates one tree to the result. When
    ''' the result equals the current text box, it navigates directly with no server check.
    ''' Otherwise connection.FolderExists must report type 2 or 3. If connection is Nothing, nothing
    ''' happens.
    ''' </summary>
    Private Sub NavigateToPath(ByVal connection As Connections.SiteConnection, ByVal location As String, ByVal txt As String, Optional ByVal isSource As Boolean = True)
        Dim objunknowType As RemoteObjectType = 0
        Dim ObjnewType As Object = Nothing
        Dim txtPath As String = Nothing

        Try
            ' Empty text, or text that starts with the separator, enables the extra-actions button
            ' when browsing the source and the sort drop-down when browsing the target.
            If txt.StartsWith(ResourceStrings.Strings2.PathSeparator()) Or String.IsNullOrEmpty(txt) Then
                ExtraActionsButton.Enabled = isSource
                SortDropDown.Enabled = Not isSource
            End If

            ' Example: location "root" and text "/docs/" give "root/docs/", which the trim turns
            ' into "root/docs".
            txtPath = String.Concat(location, txt)
            txtPath = txtPath.TrimEnd("/"c, " "c, "\"c)

            If String.Equals(txtPath, SearchTextBox.Text, StringComparison.InvariantCultureIgnoreCase) And isSource Then

                NavigatePrimaryPath(txtPath)

            ElseIf String.Equals(txtPath, MainTextBox.Text, StringComparison.InvariantCultureIgnoreCase) And Not isSource Then

                NavigateSecondaryPath(txtPath)

            Else

                If Not (connection Is Nothing) Then

                    ' FolderExists fills objunknowType through its ByRef argument. Only that out
                    ' value is tested here.
                    ObjnewType = connection.FolderExists(txtPath, objunknowType)

                    If objunknowType = 3 Or objunknowType = 2 Then
                        If isSource Then

                            NavigatePrimaryPath(txtPath)

                        Else

                            NavigateSecondaryPath(txtPath)

                        End If

                    Else

                        ' Any other returned type is treated as not found, and the user gets a
                        ' warning with the form's title as the caption.
                        MessageBox.Show(ResourceStrings.Strings2.PathNotFoundMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If

                End If
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.LogSourceKey(), ResourceStrings.Strings2.NavigateFailedMessage(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking Go and pressing Enter in the input box both make the same call, so the two must be
    ''' changed together. The target side uses MainTextBox and NameTextBox2 in the same way.
    ''' </summary>
    Private Sub OnSourceGoClicked(sender As Object, e As EventArgs) Handles PrimaryGoButton.Click
        NavigateToPath(lookupService, SearchTextBox.Text, InputTextBox.Text, True)
    End Sub

    Private Sub OnTargetGoClicked(sender As Object, e As EventArgs) Handles SecondaryGoButton.Click

        NavigateToPath(secondaryLookupService, MainTextBox.Text, NameTextBox2.Text, False)

    End Sub

    Private Sub OnSourceKeyDown(sender As Object, e As KeyEventArgs) Handles InputTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            NavigateToPath(lookupService, SearchTextBox.Text, InputTextBox.Text, True)
        End If
    End Sub

    Private Sub OnTargetKeyDown(sender As Object, e As KeyEventArgs) Handles NameTextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then
            NavigateToPath(secondaryLookupService, MainTextBox.Text, NameTextBox2.Text, False)
        End If
    End Sub

    ''' <summary>
    ''' Starts a new search from ValueTextBox. When the box is drawn in gray, the search text is
    ''' taken as empty. Servers whose version is 2 or lower use the plain search with the current
    ''' page index, and others reset the index to 0 first and use the rule-based search. The label
    ''' then shows how many items ItemsView holds.
    ''' </summary>
    Private Sub OnSearchClicked(sender As Object, e As EventArgs) Handles SearchButton.Click
        _isSearchRequested = True
        _destinationSearchEnabled = False
        NavigationLabel.Text = ""
        ResetUpperPanel()
        _searchText = CStr(IIf(ValueTextBox.ForeColor = Color.Gray, "", ValueTextBox.Text.Trim))
        _destinationSearchFilter = String.Empty
        _searchFilter = String.Empty
        ' The filter was cleared just above, so this test is always true and the filter is always
        ' rebuilt from the format, the box text and the root path.
        If String.IsNullOrEmpty(_destinationSearchFilter) Then
            _destinationSearchFilter = String.Format(ResourceStrings.Strings2.ContainsQueryFormat(), ValueTextBox.Text.Trim, lookupService.GetRootPath())
        End If
        If lookupService.GetServerInfo().GetVersion() <= 2 Then
            SearchUpperPlain(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
        Else
            _destinationPageIndex = 0
            SearchUpperWithRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
        End If
        NavigationLabel.Text = ResourceStrings.Strings2.ResultCountPrefix() & ItemsView.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Repeats the search-button logic when Enter is pressed in ValueTextBox, so the two handlers
    ''' must be kept in step.
    ''' </summary>
    Private Sub OnSearchKeyDown2(sender As Object, e As KeyEventArgs) Handles ValueTextBox.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            NavigationLabel.Text = ""
            _isSearchRequested = True
            _destinationSearchEnabled = False
            ResetUpperPanel()
            _searchText = CStr(IIf(ValueTextBox.ForeColor = Color.Gray, "", ValueTextBox.Text.Trim))
            _destinationSearchFilter = String.Empty
            _searchFilter = String.Empty
            If String.IsNullOrEmpty(_destinationSearchFilter) Then

                _destinationSearchFilter = String.Format(ResourceStrings.Strings2.ContainsQueryFormat(), ValueTextBox.Text.Trim, lookupService.GetRootPath())

            End If
            If lookupService.GetServerInfo().GetVersion() <= 2 Then
                SearchUpperPlain(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
            Else
                _destinationPageIndex = 0

                SearchUpperWithRules(lookupService, SearchTextBox.Text.Trim, _searchText, OptionsPanel, _destinationPageIndex)
            End If
            NavigationLabel.Text = ResourceStrings.Strings2.ResultCountPrefix() & ItemsView.Items.Count.ToString
        End If
    End Sub

    ''' <summary>
    ''' After a page number has been typed, this button validates and applies that number. Otherwise
    ''' it moves to the next page. Either way the label is rebuilt from ItemsView's count.
    ''' </summary>
    Private Sub OnRefreshSourceClicked(sender As Object, e As EventArgs) Handles NextPageButton.Click
        NavigationLabel.Text = ""

        _isSearchRequested = True

        If _isForwardPaging = True Then

            If ValidatePageNumber() Then
                ApplyPageNumberInput()
            End If
        Else
            GoToNextPage()
        End If
        NavigationLabel.Text = ResourceStrings.Strings2.ResultCountPrefix() & ItemsView.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Same as the next-page handler, except that without a typed page number it reloads the
    ''' current page instead of advancing.
    ''' </summary>
    Private Sub OnRefreshTargetClicked(sender As Object, e As EventArgs) Handles CurrentPageButton.Click
        NavigationLabel.Text = ""
        _isSearchRequested = True
        If _isForwardPaging = True Then
            If ValidatePageNumber() Then
                ApplyPageNumberInput()
            End If
        Else
            LoadCurrentPage()
        End If
        NavigationLabel.Text = ResourceStrings.Strings2.ResultCountPrefix() & ItemsView.Items.Count.ToString
    End Sub

    ''' <summary>
    ''' Any key in the page box switches the refresh buttons into page-number mode. Only Enter
    ''' applies the number, and only after ValidatePageNumber accepts it.
    ''' </summary>
    Private Sub OnSearchTextKeyDown(sender As Object, e As KeyEventArgs) Handles PageNumberTextBox.KeyDown
        _isForwardPaging = True

        If e.KeyCode = Keys.Enter Then
            If ValidatePageNumber() Then
                ApplyPageNumberInput()
            End If
        End If
    End Sub

    Private Sub OnFilterKeyDown(sender As Object, e As KeyEventArgs) Handles SecondaryPageNumberTextBox.KeyDown
        _isForwardPaging = True
        If (e.KeyCode = Keys.Enter) Then
            If ValidatePageNumber() Then
                ApplyPageNumberInput()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Blocks every typed character that is neither a digit nor a control character, so Backspace
    ''' and Ctrl combinations still work. Text can still arrive by pasting, which is why
    ''' ValidatePageNumber still checks the value before use.
    ''' </summary>
    Private Sub OnDigitsOnlyKeyPress(sender As Object, e As KeyPressEventArgs) Handles PageNumberTextBox.KeyPress, SecondaryPageNumberTextBox.KeyPress
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then e.Handled = True
    End Sub
End Class
End Namespace
