' Connects two site trees, their list views and a grid of export-task content rows on one browser
' form. Selecting a tree node fills a pair of text boxes with its lowercase name and relative URL.
' Menu handlers set a tree's content source, filter or node-type filter, then reload the selected
' node and recount the selection. The load handler checks the selections in both trees before
' binding the grid to the export task's content table, and the row and button handlers keep the
' grid's order column and move buttons consistent. The _exporting flag records whether the primary
' tree or a list view got focus last, and the load checks read it.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Client
Imports Pelvera.XPlica.Exporting
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting
Imports ExportWizard
Imports Logging

Namespace MetadataViewer
    Partial Public Class SharePointBrowserForm
        Inherits Form

#Region "Fields"
#End Region

#Region " Procedural Code "
        ''' <summary>
        ''' Swaps the order value in the data column between the current row and the row below it,
        ''' then moves the current cell down so the selection follows the row. For example, orders 3
        ''' and 4 become 4 and 3. On the last row, Rows(Index + 1) is out of range and throws, and
        ''' the exception is only logged. UpdateButtonStates disables CancelButton on the last row,
        ''' so this case is normally not reachable from the button.
        ''' </summary>
        Private Sub MoveCurrentRowDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
            Try
                Dim others As DataGridViewRow = Me.GridView.CurrentRow
                Dim previous As DataGridViewRow = Me.GridView.Rows(others.Index + 1)
                ' The current row's order is kept in a local before it is overwritten; without
                ' this copy both rows would end up with the lower row's value.
                Dim currentOrder As Double = CDbl(others.Cells(Strings2.DataColumnKey()).Value)
                others.Cells(Strings2.DataColumnKey()).Value = previous.Cells(Strings2.DataColumnKey()).Value
                previous.Cells(Strings2.DataColumnKey()).Value = currentOrder
                Me.GridView.CurrentCell = previous.Cells(Strings2.NextRowCellKey())
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.ErrorMessageKey(), ex.Message)
            Finally
                ' Runs after both a successful swap and a logged failure, so the enabled move
                ' buttons always match the new current row position.
                UpdateButtonStates()
            End Try
        End Sub

        ''' <summary>
        ''' Runs three checks; each failed check shows a warning and exits before the grid is
        ''' touched. The first check depends on _exporting. When the primary tree had focus last, it
        ''' rejects a primary node whose type value is below SPContentItem while nothing is selected
        ''' in ItemsView. Otherwise it needs a selection in ContentView or in ItemsView. The second
        ''' check needs a node selected in the secondary tree, and the third covers copying a list
        ''' into a folder, web or site.
        ''' </summary>
        Private Sub ValidateAndLoadTasks(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadButton.Click
            Dim IsEndWith As Boolean = False
            If CBool(Me._exporting) Then
                ' The NodeType comparison uses the enum's numeric order, so it depends on the
                ' order in which SPTreeNodeType declares its values.
                If Me.PrimaryTree.SelectedNode IsNot Nothing AndAlso CType(Me.PrimaryTree.SelectedNode, ITreeModel.TaskTreeNode).NodeType < SPTreeNodeType.SPContentItem AndAlso Me.ItemsView.SelectedItems.Count = 0 Then
                    MessageBox.Show(Strings2.NoSelectionMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                If Me.ContentView.SelectedItems.Count = 0 AndAlso Me.ItemsView.SelectedItems.Count = 0 Then
                    MessageBox.Show(Strings2.NoTreeSelectionMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            If Me.SecondaryTree.SelectedNode Is Nothing Then
                MessageBox.Show(Strings2.NoNodeSelectedMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If (Not Me.PrimaryTree.SelectedNode Is Nothing) AndAlso (Not Me.SecondaryTree.SelectedNode Is Nothing) Then
                Select Case CType(Me.SecondaryTree.SelectedNode, ITreeModel.TaskTreeNode).NodeType
                    Case SPTreeNodeType.SPContentFolder, SPTreeNodeType.SPWeb, SPTreeNodeType.SPSite
                        Select Case CType(Me.PrimaryTree.SelectedNode, ITreeModel.TaskTreeNode).NodeType
                            Case SPTreeNodeType.SPContentList, SPTreeNodeType.SPContentLibrary, SPTreeNodeType.SPLibraryFolder
                                ' This test counts all items in ItemsView, not only the selected
                                ' ones, so a filled ItemsView passes even with nothing selected.
                                If Me.ContentView.SelectedItems.Count = 0 AndAlso Me.ItemsView.Items.Count = 0 Then
                                    MessageBox.Show(Strings2.NoItemsMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If
                        End Select
                End Select
            End If
            ' Reached only after every check has passed; the form is repainted before the wait
            ' cursor appears and the grid binding starts.
            Me.RunStatusOperation(Nothing, Strings2.ClearSelectionKey())
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            ' With auto-generation off, only the grid columns already defined on the form show the
            ' bound table's data.
            Me.GridView.AutoGenerateColumns = False
            Me.GridView.DataSource = Me._taskSettings.GetExportTask().ContentTable
            ' Sorts by the same data column that MoveCurrentRowDown swaps, so the rows on screen
            ' follow their order values.
            Me.GridView.Sort(Me.GridView.Columns(Strings2.DataColumnKey()), System.ComponentModel.ListSortDirection.Ascending)
            ' Called again because binding changes the row count that the button rules depend on.
            UpdateButtonStates()
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub OnFormEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView.SelectionChanged
            ' CanFocus is False while the form or a parent is hidden or disabled, so selection
            ' changes made then do not recompute the buttons.
            If Me.CanFocus Then
                UpdateButtonStates()
            End If
        End Sub

        Private Sub OnPrimaryRefreshClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrimaryRefreshButton.Click
            ' Reloads only the selected node, then writes the ContentView selection count to the
            ' status label.
            Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
        End Sub

        Private Sub OnSecondaryRefreshClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryRefreshButton.Click
            ' Same pattern for the secondary side, which reports through ItemList and
            ' ToolbarLabel.
            Me.SecondaryTree.RefreshNode(Me.SecondaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
        End Sub

        Private Sub OnCellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridView.CellClick
            Try
                ' A click on a row header has column index -1, so this lookup throws and the
                ' exception is logged; only cells in a button column reach ProcessGridButtonClick.
                Dim CurrentColumn As DataGridViewColumn = Me.GridView.Columns(e.ColumnIndex)
                If TypeOf CurrentColumn Is DataGridViewButtonColumn Then
                    Me.ProcessGridButtonClick()
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ColumnEventKey(), Strings2.CellEventKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        Private Sub OnCellClickPrepare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridView.CellContentClick
            Dim CurrentColumn As DataGridViewColumn = Me.GridView.Columns(e.ColumnIndex)
            Try
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ColumnEventKey(), Strings2.CellPrepareKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        Private Sub OnFocusTransfer(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceTabControl.SelectedIndexChanged
            ' Focus returns True only when the page actually took focus. The first page that
            ' accepts focus decides which list view the primary tree fills.
            If Me.GeneralTabPage.Focus() Then
                Me.PrimaryTree.SetListView(Me.ContentView)
            ElseIf Me.ThirdTabPage.Focus() Then
                Me.PrimaryTree.SetListView(Me.ItemsView)
                ' Focusing ItemsView raises its GotFocus event, which clears _exporting through
                ' OnTreeLeave.
                Me.ItemsView.Focus()
            End If
        End Sub

        Private Sub OnTreeEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrimaryTree.GotFocus
            ' Marks the primary tree as the last focused control for ValidateAndLoadTasks, and
            ' switches the tree back to ContentView if a tab change had pointed it at ItemsView.
            Me._exporting = True
            If Me.PrimaryTree.GetListView() Is Me.ItemsView Then
                Me.PrimaryTree.SetListView(Me.ContentView)
            End If
        End Sub

        Private Sub OnTreeLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemsView.GotFocus, ContentView.GotFocus
            ' Either list view taking focus clears the flag, so the load checks then test
            ' list-view selections instead of the tree node.
            Me._exporting = False
        End Sub

        Private Sub HandleNoOp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemList.GotFocus, TargetItemsView.GotFocus
        End Sub

        Private Sub OnPrimaryAfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles PrimaryTree.AfterSelect
            Dim selectedNode As ITreeModel.TaskTreeNode = e.Node
            ' With no node selected, the first root node is expanded instead and the text boxes
            ' keep their old text.
            If selectedNode Is Nothing Then
                Me.ExpandFirstNode(Me.PrimaryTree)
            Else
                ' Both boxes hold lowercase text. Replace removes every occurrence of the name
                ' from the URL, so a node named "Docs" at "/sites/a/Docs" gives "docs" and
                ' "/sites/a/".
                Me.SearchTextBox.Text = selectedNode.NodeName.ToLower()
                Me.InputTextBox.Text = selectedNode.WebRelativeUrl().ToLower().Replace(Me.SearchTextBox.Text, "")
            End If
            Me.UpdateTreeNodeButtons()
            Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
        End Sub

        Private Sub OnSecondaryAfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SecondaryTree.AfterSelect
            Dim selectedNode As ITreeModel.TaskTreeNode = e.Node
            If selectedNode Is Nothing Then
                Me.ExpandFirstNode(Me.SecondaryTree)
            Else
                ' Fills MainTextBox and NameTextBox2, which BuildFullPath later joins back into
                ' one path.
                MainTextBox.Text = selectedNode.NodeName.ToLower()
                Me.NameTextBox2.Text = selectedNode.WebRelativeUrl().ToLower().Replace(Me.MainTextBox.Text, "")
            End If
            Me.UpdateListNodeButtons()
            Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
        End Sub

        Private Sub AddContextMenuItem(ByVal item As ITreeModel.MenuItemModel, ByVal siteTreeMenu As System.Windows.Forms.ContextMenuStrip)
            siteTreeMenu.Items.Add(item)
        End Sub

        Private Sub ResetPrimaryTree()
            ' Called from another thread, the method re-runs itself on the form's UI thread
            ' through Invoke and waits for it to finish. It then clears the tab title, content
            ' source and filter that OnPrimaryMenuItemClick sets.
            If Me.PrimaryTree.InvokeRequired Then
                Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ResetPrimaryTree))
            Else
                Me.GeneralTabPage.Text = Strings2.EmptyText()
                Me.PrimaryTree.SetContentSource(Nothing)
                Me.PrimaryTree.SetFilterId(Guid.Empty)
                Me.PrimaryTree.FilterEnabled = False
            End If
        End Sub

        Private Sub ResetSecondaryTree()
            ' Same pattern as ResetPrimaryTree for the secondary tree and its tab page.
            If Me.SecondaryTree.InvokeRequired Then
                Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ResetSecondaryTree))
            Else
                Me.SecondTabPage.Text = Strings2.EmptyText()
                Me.SecondaryTree.SetContentSource(Nothing)
                Me.SecondaryTree.SetFilterId(Guid.Empty)
                Me.SecondaryTree.FilterEnabled = False
            End If
        End Sub

        ''' <summary>
        ''' The previously checked item is always unchecked first. A different item then becomes
        ''' current and is checked, and it supplies the tab title, content source, filter id and
        ''' filter switch before the selected node is reloaded. Clicking the item that is already
        ''' current only clears its check mark and leaves the tree's settings unchanged.
        ''' </summary>
        Private Sub OnPrimaryMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The sender is the clicked item; the cast to ToolStripMenuItem below is needed to set
            ' its check mark.
            Dim item As ITreeModel.MenuItemModel = sender
            Try
                If Not Me.currentPrimaryMenuItem Is Nothing Then
                    CType(Me.currentPrimaryMenuItem, ToolStripMenuItem).Checked = False
                End If
                If Me.currentPrimaryMenuItem IsNot item Then
                    Me.currentPrimaryMenuItem = item
                    CType(Me.currentPrimaryMenuItem, ToolStripMenuItem).Checked = True
                    Me.GeneralTabPage.Text = item.Text
                    Me.PrimaryTree.SetContentSource(item.GetContentSource())
                    Me.PrimaryTree.SetFilterId(item.GetFilterId())
                    Me.PrimaryTree.FilterEnabled = item.GetFilterEnabled()
                    Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
                    Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.MenuItemErrorKey(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors OnPrimaryMenuItemClick for the secondary tree, its tab page and
        ''' currentSecondaryMenuItem.
        ''' </summary>
        Private Sub OnSecondaryMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim item As ITreeModel.MenuItemModel = sender
            Try
                If Not Me.currentSecondaryMenuItem Is Nothing Then
                    CType(Me.currentSecondaryMenuItem, ToolStripMenuItem).Checked = False
                End If
                If Me.currentSecondaryMenuItem IsNot item Then
                    Me.currentSecondaryMenuItem = item
                    CType(Me.currentSecondaryMenuItem, ToolStripMenuItem).Checked = True
                    Me.SecondTabPage.Text = item.Text
                    Me.SecondaryTree.SetContentSource(item.GetContentSource())
                    Me.SecondaryTree.SetFilterId(item.GetFilterId())
                    Me.SecondaryTree.FilterEnabled = item.GetFilterEnabled()
                    Me.SecondaryTree.RefreshNode(Me.SecondaryTree.SelectedNode)
                    Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.MenuItemErrorKey(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' One of three mutually exclusive view modes, shown by which of the three menu items is
        ''' checked. Here the node-type filter is SPWeb and items are shown. Every mode resets the
        ''' folder and item levels to -1, so any custom level set by OnCustomFilterClick is dropped.
        ''' </summary>
        Private Sub OnShowAllSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileMenuItem.Click
            Me.FileMenuItem.Checked = True
            Me.EditMenuItem.Checked = False
            Me.ViewMenuItem.Checked = False
            Me.PrimaryTree.SetNodeTypeFilter(SPTreeNodeType.SPWeb)
            Me.ContentView.SetShowItems(True)
            Me.ContentView.SetFolderLevel(-1)
            Me.ContentView.SetItemLevel(-1)
            Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
        End Sub

        ''' <summary>
        ''' Folder-level node filter with items hidden, so the list view shows containers only.
        ''' </summary>
        Private Sub OnShowTypeTwoSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenuItem.Click
            Me.FileMenuItem.Checked = False
            Me.EditMenuItem.Checked = True
            Me.ViewMenuItem.Checked = False
            Me.PrimaryTree.SetNodeTypeFilter(SPTreeNodeType.SPContentFolder)
            Me.ContentView.SetShowItems(False)
            Me.ContentView.SetFolderLevel(-1)
            Me.ContentView.SetItemLevel(-1)
            Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
        End Sub

        ''' <summary>
        ''' Same node filter as the previous mode, but items are shown as well.
        ''' </summary>
        Private Sub OnShowTypeThreeSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewMenuItem.Click
            Me.FileMenuItem.Checked = False
            Me.EditMenuItem.Checked = False
            Me.ViewMenuItem.Checked = True
            Me.PrimaryTree.SetNodeTypeFilter(SPTreeNodeType.SPContentFolder)
            Me.ContentView.SetShowItems(True)
            Me.ContentView.SetFolderLevel(-1)
            Me.ContentView.SetItemLevel(-1)
            Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
        End Sub

        Private Sub OnCustomFilterClick(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Nothing changes unless the dialog closes with OK. All three mode check marks are
            ' then cleared, because this filter is none of them. The dialog's field index and
            ' entered value become the list view's folder and item levels, and the Using block
            ' disposes the dialog afterwards.
            Using filterDialog As New ActivityLogExport.FieldValueDialog
            If filterDialog.ShowDialog() = DialogResult.OK Then
                Me.FileMenuItem.Checked = False
                Me.EditMenuItem.Checked = False
                Me.ViewMenuItem.Checked = False
                Me.PrimaryTree.SetNodeTypeFilter(SPTreeNodeType.SPContentFolder)
                Me.ContentView.SetShowItems(True)
                Me.ContentView.SetFolderLevel(filterDialog.SelectedFieldIndex)
                Me.ContentView.SetItemLevel(filterDialog.EnteredValue)
                Me.PrimaryTree.RefreshNode(Me.PrimaryTree.SelectedNode)
                Me.UpdateSelectionCount(Me.ContentView, Me.StatusToolLabel)
            End If
            End Using
        End Sub

        ''' <summary>
        ''' Secondary-tree counterparts of the three view modes. They only switch the node-type
        ''' filter and item display and have no folder or item level.
        ''' </summary>
        Private Sub OnSecondaryShowAllSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionsMenuItem.Click
            Me.OptionsMenuItem.Checked = True
            Me.AboutMenuItem.Checked = False
            Me.ToolsMenuItem.Checked = False
            Me.SecondaryTree.SetNodeTypeFilter(SPTreeNodeType.SPWeb)
            Me.ItemList.SetShowItems(True)
            Me.SecondaryTree.RefreshNode(Me.SecondaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
        End Sub

        Private Sub OnSecondaryTypeTwoSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
            Me.OptionsMenuItem.Checked = False
            Me.AboutMenuItem.Checked = True
            Me.ToolsMenuItem.Checked = False
            Me.SecondaryTree.SetNodeTypeFilter(SPTreeNodeType.SPContentFolder)
            Me.ItemList.SetShowItems(False)
            Me.SecondaryTree.RefreshNode(Me.SecondaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
        End Sub

        Private Sub OnSecondaryTypeThreeSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsMenuItem.Click
            Me.OptionsMenuItem.Checked = False
            Me.AboutMenuItem.Checked = False
            Me.ToolsMenuItem.Checked = True
            Me.SecondaryTree.SetNodeTypeFilter(SPTreeNodeType.SPContentFolder)
            Me.ItemList.SetShowItems(True)
            Me.SecondaryTree.RefreshNode(Me.SecondaryTree.SelectedNode)
            Me.UpdateSelectionCount(Me.ItemList, Me.ToolbarLabel)
        End Sub

        Private Sub NavigatePrimaryPath(ByVal filterText As String)
            Try
                ' The search box gets the text as passed, while the root URL is trimmed of
                ' whitespace and all trailing slashes, so "/sites/a//" becomes "/sites/a".
                SearchTextBox.Text = filterText
                ' The request manager must be set before LoadNodes, which fetches the nodes
                ' through it.
                Me.PrimaryTree.SetRequestManager(lookupService.RequestManager)
                Me.PrimaryTree.SetRootUrl(filterText.Trim().TrimEnd("/"c))
                Me.PrimaryTree.LoadNodes()
                Me.PrimaryTree.Select()

                ' After loading, the tree takes focus and its first root is expanded. A failure at
                ' any step is logged and leaves the earlier steps applied.
                Me.ExpandFirstNode(Me.PrimaryTree)
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.NavigateErrorKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        Private Sub NavigateSecondaryPath(ByVal filterText As String)
            Try
                MainTextBox.Text = filterText
                ' Uses secondaryLookupService, the same service TryValidatePath queries for paths
                ' that are not in the tree.
                Me.SecondaryTree.SetRequestManager(secondaryLookupService.RequestManager)
                Me.SecondaryTree.SetRootUrl(filterText.Trim().TrimEnd("/"c))
                Me.SecondaryTree.LoadNodes()
                Me.SecondaryTree.Select()

                Me.ExpandFirstNode(Me.SecondaryTree)
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.NavigateSecondaryErrorKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        Private Sub ExpandFirstNode(ByVal tv As ITreeModel.FolderTreeView)
            If tv Is Nothing Then
                Exit Sub
            End If
            Dim node As ITreeModel.TaskTreeNode = Nothing
            Try
                ' On an empty tree, Nodes(0) throws ArgumentOutOfRangeException, which is logged
                ' here rather than raised to the selection handlers that call this method.
                node = tv.Nodes(0)
                If node Is Nothing Then
                    Exit Sub
                End If
                node.Expand()
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.ExpandErrorKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Sets two groups of buttons from the grid state. The toolbar buttons need at least one
        ''' row, and ToolbarActionButton also needs HasRows. The move buttons need at least two rows
        ''' and then depend on the current row's position. For example, with 3 rows and the current
        ''' row at index 2, ApplyButton2 and BrowseButton are enabled while CancelButton and
        ''' MoveToBottomButton are disabled.
        ''' </summary>
        Private Sub UpdateButtonStates()
            Try
                If Me.GridView.RowCount = 0 Then
                    Me.ToolbarActionButton.Enabled = False
                    Me.ToolbarButton.Enabled = False
                Else
                    Me.ToolbarActionButton.Enabled = Me.HasRows()
                    Me.ToolbarButton.Enabled = True
                End If
                If Me.GridView.RowCount < 2 Then
                    Me.ApplyButton2.Enabled = False
                    Me.BrowseButton.Enabled = False
                    Me.CancelButton.Enabled = False
                    Me.MoveToBottomButton.Enabled = False
                    ' Leaving here skips the position checks; with one row or none, no row can be
                    ' moved.
                    Exit Sub
                End If
                Dim CurrentRow As DataGridViewRow = Me.GridView.CurrentRow
                ' Without a current row, the move buttons keep whatever state they had before.
                If Not CurrentRow Is Nothing Then
                    If CurrentRow.Index = 0 Then
                        Me.ApplyButton2.Enabled = False
                        Me.BrowseButton.Enabled = False
                        Me.CancelButton.Enabled = True
                        Me.MoveToBottomButton.Enabled = True
                    ElseIf CurrentRow.Index = Me.GridView.Rows.Count - 1 Then
                        Me.ApplyButton2.Enabled = True
                        Me.BrowseButton.Enabled = True
                        Me.CancelButton.Enabled = False
                        Me.MoveToBottomButton.Enabled = False
                    Else
                        Me.ApplyButton2.Enabled = True
                        Me.BrowseButton.Enabled = True
                        Me.CancelButton.Enabled = True
                        Me.MoveToBottomButton.Enabled = True
                    End If
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.LogSourceKey(), Strings2.ButtonStateErrorKey(), ex.Message)
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Joins the secondary tree's name box and path box into one path. The separator is added
        ''' only when the path part does not already start with it. _hasSubPath is set only when the
        ''' path part is longer than one character, so a path part that is just one separator counts
        ''' as no sub path.
        ''' </summary>
        Private Function BuildFullPath() As String
            Dim LeftPathFilter As String = MainTextBox.Text.Trim()
            Dim rightPathFilter As String = NameTextBox2.Text.Trim()
            If rightPathFilter.Length > 1 Then
                _hasSubPath = True
            Else
                _hasSubPath = False
            End If
            If rightPathFilter.StartsWith(Strings2.PathSeparator()) Then
                Return LeftPathFilter + rightPathFilter
            Else
                Return LeftPathFilter + Strings2.PathSeparator() + rightPathFilter
            End If
        End Function

        ''' <summary>
        ''' ByRef: the caller's string is changed here, with trailing separators removed and the
        ''' result URL-decoded. List, library and library-folder targets pass without a lookup. A
        ''' path equal to the selected node's relative URL, ignoring case, also passes. Any other
        ''' path needs a lookup, and an error outside the lookup returns False without a message.
        ''' </summary>
        Private Function TryValidatePath(ByRef fv As String) As Boolean
            Dim nodeType As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType
            Try
                ' While the string ends with the separator, its last index is the final one, so
                ' each pass removes exactly one trailing separator.
                Do While fv.EndsWith(Strings2.PathSeparator())
                    fv = fv.Substring(0, fv.LastIndexOf(Strings2.PathSeparator()))
                Loop
                fv = System.Web.HttpUtility.UrlDecode(fv)
                Dim urlFilter As String = String.Empty
                ' With no secondary node selected, urlFilter stays empty and nodeType keeps its
                ' default value, so the path goes through the comparison and the lookup below.
                If Not Me.SecondaryTree.SelectedNode Is Nothing Then
                    urlFilter = CType(Me.SecondaryTree.SelectedNode, ITreeModel.TaskTreeNode).WebRelativeUrl()
                    nodeType = CType(Me.SecondaryTree.SelectedNode, ITreeModel.TaskTreeNode).NodeType
                End If
                If nodeType = SPTreeNodeType.SPContentList Or nodeType = SPTreeNodeType.SPContentLibrary Or nodeType = SPTreeNodeType.SPLibraryFolder Then
                    Return True
                End If
                If Not String.Compare(fv, urlFilter, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                    Dim node As SiteContent.ContentNode = Nothing
                    Try
                        node = secondaryLookupService.GetItem(fv)
                        ' The path passes only if secondaryLookupService finds a node that is a list. A
                        ' missing node or a non-list node shows a message and returns False.
                        If node IsNot Nothing AndAlso node.IsList() Then
                            Return True
                        End If
                        MessageBox.Show(Strings2.PathNotFoundMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    Catch ex As Exception
                        ' Lookup errors are shown over the owner window from processStatusUpdater,
                        ' with the exception text after a prefix, and the path is treated as
                        ' invalid.
                        MessageBox.Show(Me.processStatusUpdater.OwnerWindow(), Strings2.PathErrorPrefix() + ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End Try
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region
    End Class
End Namespace
