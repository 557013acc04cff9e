' Runs the page of the migration dialog that pairs a source tree and list with a destination tree
' and an ordered grid of items to import. OnPageLoad binds the grid to the shared ImportData rows.
' When refreshPending was set by OnStartMigrationClick, it also rebuilds the source tree and
' reloads the items on a background task. Clicks and Enter on the source list pick the matching
' child in SourceTreeView, and ExpandSelectedFolderNode uses ReadFlaggedEntries to jump to a
' flagged entry first. The isNavigating flag and the paired GridHelper.SendMessage calls, form
' handle then zero, bracket every navigation so the tree's AfterSelect handler does not send zero
' in the middle of it.
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.Logging
Imports System.IO
Imports Pelvera.Windows.Application
Imports TaskWizard
Imports Contracts
Imports FileSystemUtilities
Namespace ActivityDialogs
Partial Public Class MigrationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a map from resolved folder paths to a flag read from a per-requirement child element.
    ''' Each requirement's flag applies to every path found under it. Values containing the marker
    ''' string have two substrings stripped and are parsed as a Guid, then resolved through
    ''' GetKnownFolderPath. Other non-empty values are kept only if DirectoryCounter reports they
    ''' exist. Any exception is logged and the entries added so far are returned, so a missing file
    ''' gives an empty map. A bad Guid or a duplicate path (Dictionary.Add throws) ends the scan
    ''' early.
    ''' </summary>
    Public Function ReadFlaggedEntries(ByVal filePath As String) As Dictionary(Of String, Boolean)
        Dim finalXMLData As New Dictionary(Of String, Boolean)
        Try
            Dim fileName As String = filePath
            If FileUtilities.Exists(fileName) Then
                Dim defaultDoc As XDocument = XDocument.Load(filePath)
                ' Element names are looked up in the root's namespace, so documents with or
                ' without a default namespace both match.
                Dim ws As XNamespace = defaultDoc.Root.Name.Namespace
                If (Not IsNothing(defaultDoc.Elements(ws + ResourceStrings.dzc()))) Then
                    Dim Requirements = defaultDoc.Descendants(ws + ResourceStrings.dzd())
                    For Each req As XElement In Requirements
                        ' Defaults to False when the flag element is absent.
                        Dim isMasterList As Boolean = False
                        If Not IsNothing(req.Element(ws + ResourceStrings.dze())) Then
                            isMasterList = IIf(req.Element(ws + ResourceStrings.dze()).Value.ToString.Equals(ResourceStrings.dzf()), True, False)
                        End If
                        If Not IsNothing(req.Element(ws + ResourceStrings.dzg())) Then
                            Dim childNodes = req.Descendants(ws + ResourceStrings.dzg())
                            Dim id As String = ""
                            For Each child As XElement In childNodes
                                If Not IsNothing(child.Element(ws + ResourceStrings.dzh())) Then
                                    id = child.Element(ws + ResourceStrings.dzh()).Value
                                    If id.Contains(ResourceStrings.dzi()) Then
                                        id = id.Replace(ResourceStrings.dzj(), "")
                                        id = id.Replace(ResourceStrings.dzk(), "")
                                        ' New Guid throws on a malformed value, which aborts the
                                        ' whole scan through the outer Catch.
                                        id = GetKnownFolderPath(New Guid(id))
                                    Else
                                        If Not String.IsNullOrEmpty(id) Then
                                            If DirectoryCounter.Exists(id) Then
                                                id = id
                                            Else
                                                id = String.Empty
                                            End If
                                        End If
                                    End If

                                    ' Paths that failed to resolve or did not exist are empty by
                                    ' now and are skipped.
                                    If Not String.IsNullOrEmpty(id) Then
                                        finalXMLData.Add(id, isMasterList)
                                    End If

                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dzl(), ex.Message)
        End Try
        Return finalXMLData
    End Function
    ''' <summary>
    ''' Clearing both flags means a reopened form will not rebuild the source tree unless a new
    ''' migration is started first.
    ''' </summary>
    Private Sub ResetFlagsOnClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        refreshPending = False
        formLoaded = False
    End Sub
    ''' <summary>
    ''' F5 clears the selected node of whichever tree has focus. When neither tree is focused, the
    ''' key does nothing.
    ''' </summary>
    Private Sub HandleRefreshKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Select Case e.KeyCode
                Case Keys.F5
                    If SourceTreeView.Focused Then
                        ClearSourceNode(SourceTreeView.SelectedNode)
                    ElseIf DestinationTreeView.Focused Then
                        ClearSourceNode(DestinationTreeView.SelectedNode)
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dzb(), ex.Message)
        End Try
    End Sub

    Private Sub OnPageLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The task settings row count is cached in itemCount before any view-specific setup.
        itemCount = Tasksettings.GetInstance().GetAllRows().Rows.Count
        If CType(Tasksettings, ITaskSettings).CurrentViewSelected() = ResourceStrings.dyx() Then
            DestinationTreeView.Sorted = False
        End If
        If CType(Tasksettings, ITaskSettings).CurrentViewSelected().StartsWith(ResourceStrings.dyy()) Then
            TitleLabel.Text = ResourceStrings.dyz()
        Else
            TitleLabel.Text = ResourceStrings.dza()
        End If
        ' formLoaded is set before the optional rebuild so that code reached from BuildSourceTree
        ' sees the form as loaded.
        formLoaded = True
        If refreshPending Then
            refreshPending = False
            BuildSourceTree()
            ' ReloadItemsView runs on a thread-pool task and is not awaited. The form continues
            ' while the items view reloads.
            Dim reloadTask As Object = Task.Factory.StartNew(AddressOf ReloadItemsView)
            ' Assumes BuildSourceTree left a selected node. Otherwise this throws, and there is no
            ' handler here.
            SourceTreeView.SelectedNode.Expand()
            Me.Refresh()
            Me.Select()
        End If
        Cursor.Current = Cursors.WaitCursor
        ItemsToImportGrid.AutoGenerateColumns = False
        ItemsToImportGrid.DataSource = ImportData.GetInstance().GetAllRows()
        ' AcceptChanges marks all current rows unchanged, so later edits in the grid are the only
        ' pending changes.
        ImportData.GetInstance().GetAllRows().AcceptChanges()
        ' The grid is always shown in ascending order of the order column. MoveRowUp and
        ' DecrementRowOrder edit that column.
        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.ή()), System.ComponentModel.ListSortDirection.Ascending)

        UpdateTotalSizeLabel2()
        LoadRowBitmaps()
        UpdateMoveButtons()
        Cursor.Current = Cursors.Default
        SourceListItemCountLabel.Text = SourceListView.Items.Count & ResourceStrings.dsu()
    End Sub

    ''' <summary>
    ''' Rebinds the grid to the shared rows and scrolls to the last row. From a worker thread it
    ''' instead marshals a call to BindItemsGrid on the UI thread.
    ''' </summary>
    Private Sub RefreshItemsGrid()
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshDelegate(AddressOf BindItemsGrid))
        Else
            ' Setting the source to Nothing first makes the grid rebind even when the same table
            ' object is assigned again.
            ItemsToImportGrid.DataSource = Nothing
            ItemsToImportGrid.DataSource = ImportData.GetInstance().GetAllRows()
            If ItemsToImportGrid.RowCount > 0 Then
                ItemsToImportGrid.FirstDisplayedScrollingRowIndex = ItemsToImportGrid.RowCount - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the row count and the size still to migrate into the total label. From another thread
    ''' it marshals UpdateTotalSizeLabel instead. A remainingSpace of zero shows a fixed resource
    ''' text in place of a formatted size.
    ''' </summary>
    Private Sub UpdateTotalSizeLabel2()
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshDelegate(AddressOf UpdateTotalSizeLabel))
        ElseIf Not remainingSpace.Equals(0L) Then
            TotalSizeToMigrateLabel.Text = String.Format(ResourceStrings.drg(), ItemsToImportGrid.RowCount.ToString(ResourceStrings.Γ()), FileUtilities.FormatSize(remainingSpace))
        Else
            TotalSizeToMigrateLabel.Text = String.Format(ResourceStrings.drg(), ItemsToImportGrid.RowCount.ToString(ResourceStrings.Γ()), ResourceStrings.Η())

        End If

    End Sub
    ''' <summary>
    ''' Sends the form handle before the selection changes. OnSourceTreeAfterSelect sends zero
    ''' afterwards unless a list navigation is in progress.
    ''' </summary>
    Private Sub OnSourceTreeBeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        GridHelper.SendMessage(Me.Handle)
    End Sub


    Private Sub OnSourceTreeAfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Try
            SourceTreeView.SelectedNode = e.Node
            ' During list-driven navigation the handler that set isNavigating sends the zero
            ' handle itself in its Finally block.
            If Not isNavigating Then
                GridHelper.SendMessage(IntPtr.Zero)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dyo(), ResourceStrings.dyw(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the contents of the node into the source list. It falls back to the tree's current
    ''' selection when the event carries no node, then updates the item count label.
    ''' </summary>
    Private Sub OnSourceTreeSelectionRefresh(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Try
            If Not e.Node Is Nothing Then
                LoadSourceNode(e.Node)
            Else
                LoadSourceNode(SourceTreeView.SelectedNode)
            End If
            SourceListItemCountLabel.Text = SourceListView.Items.Count & ResourceStrings.dsu()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dyo(), ResourceStrings.dyv(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A column's Tag names its sort type, and columns without a Tag use a default type. Any
    ''' exception leaves the previous sorter in place.
    ''' </summary>
    Private Sub OnSourceListColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Try
            Dim sortType As String = Nothing
            If SourceListView.Columns(e.Column).Tag IsNot Nothing AndAlso SourceListView.Columns(e.Column).Tag.ToString <> "" Then
                sortType = SourceListView.Columns(e.Column).Tag.ToString
            Else
                sortType = ResourceStrings.dqz()
            End If
            SourceListView.ListViewItemSorter = New ColumnSorter(e.Column, sortType)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles keyboard navigation of the source list. Enter opens the focused item in the tree,
    ''' Backspace moves the tree selection to the parent, and Ctrl+A selects every list item. The
    ''' Exit Sub statements still run the Finally block, so the zero handle is always sent and
    ''' isNavigating always cleared.
    ''' </summary>
    Private Sub OnSourceListKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            GridHelper.SendMessage(Me.Handle)
            isNavigating = True
            If (e.KeyCode = Keys.Enter) Then
                If SourceListView.FocusedItem IsNot Nothing Then
                    Dim listitem As String
                    listitem = SourceListView.FocusedItem.Text
                    ' May already move the selection to a flagged child, so the matching loop
                    ' below searches the children of whatever node is selected after this call.
                    ExpandSelectedFolderNode()
                    SourceTreeView.SelectedNode.Expand()
                    ' Three matching rules apply. An item with the dse image key takes the first
                    ' child with that key. The three listed image keys match on text. Any other
                    ' item matches on Tag first, then on text. An error on one child is logged and
                    ' the loop moves to the next child.
                    For Each nodeitem As TreeNode In SourceTreeView.SelectedNode.Nodes
                        Try
                            If SourceListView.FocusedItem.ImageKey = ResourceStrings.dse() Then
                                If Not nodeitem.ImageKey = ResourceStrings.dse() Then
                                    Continue For
                                End If
                                SourceTreeView.SelectedNode = nodeitem
                                SourcePathTextBox.Text = SourceTreeView.SelectedNode.Text
                                Exit For
                            ElseIf SourceListView.FocusedItem.ImageKey = ResourceStrings.dvz() Or SourceListView.FocusedItem.ImageKey = ResourceStrings.dwe() Or SourceListView.FocusedItem.ImageKey = ResourceStrings.dvs() Then
                                If Not listitem = nodeitem.Text Then Continue For
                                SourceTreeView.SelectedNode = nodeitem
                                SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                Exit For
                            Else
                                If nodeitem.Tag = SourceListView.FocusedItem.Tag Then
                                    SourceTreeView.SelectedNode = nodeitem
                                    ' Nodes whose Tag lies under the roaming application data
                                    ' folder plus the dsx suffix get an empty path box instead of
                                    ' the internal path.
                                    If Not (SourceTreeView.SelectedNode.Tag Is Nothing) AndAlso SourceTreeView.SelectedNode.Tag.ToString.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.dsx()) Then
                                        SourcePathTextBox.Text = String.Empty
                                    Else
                                        SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                    End If
                                    Exit For
                                End If
                                If nodeitem.Text = listitem Then
                                    SourceTreeView.SelectedNode = nodeitem
                                    If Not (SourceTreeView.SelectedNode.Tag Is Nothing) AndAlso SourceTreeView.SelectedNode.Tag.ToString.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.dsx()) Then
                                        SourcePathTextBox.Text = String.Empty
                                    Else
                                        SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                    End If
                                    Exit For
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dyo(), ResourceStrings.dyt(), exp.Message)
                        End Try
                    Next
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Back Then
                ' At a root node Parent is Nothing, so the selection stays where it is.
                If SourceTreeView.SelectedNode IsNot Nothing Then
                    Dim node As TreeNode
                    node = SourceTreeView.SelectedNode.Parent
                    If node IsNot Nothing Then SourceTreeView.SelectedNode = node
                    Exit Sub
                End If
            ElseIf (e.Modifiers = Keys.Control And e.KeyCode = Keys.A) Then
                For Each selectItem As ListViewItem In SourceListView.Items
                    selectItem.Selected = True
                Next
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dyu(), ex.Message)
        Finally
            GridHelper.SendMessage(IntPtr.Zero)
            isNavigating = False
        End Try
    End Sub

    ''' <summary>
    ''' Acts only for the two tree path prefixes, or for nodes whose ImageKey starts with the
    ''' application data path plus a suffix. Such nodes carry a file path in their ImageKey, which
    ''' is read by ReadFlaggedEntries. For example, from {"C:\X": False, "C:\Y": True}, the first
    ''' True entry "C:\Y" is taken, and the child whose Tag equals "c:\y" ignoring case becomes
    ''' selected.
    ''' </summary>
    Private Sub ExpandSelectedFolderNode()
        If SourceTreeView.SelectedNode.FullPath.StartsWith(ResourceStrings.dyr()) Or SourceTreeView.SelectedNode.FullPath.StartsWith(ResourceStrings.dys()) Or SourceTreeView.SelectedNode.ImageKey.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.dvb()) Then
            SourceTreeView.SelectedNode.Expand()
            Dim XMLData As Dictionary(Of String, Boolean) = ReadFlaggedEntries(SourceTreeView.SelectedNode.ImageKey)
            Dim masterListTitle As String = String.Empty
            ' Without a True entry the title stays empty, and the loop below selects nothing in
            ' most cases.
            If XMLData.ContainsValue(True) Then
                Dim masterList As KeyValuePair(Of String, Boolean) = XMLData.FirstOrDefault(Function(y) y.Value = True)
                masterListTitle = masterList.Key
            End If
            For Each node As TreeNode In SourceTreeView.SelectedNode.Nodes
                If String.Equals(masterListTitle, node.Tag, StringComparison.InvariantCultureIgnoreCase) Then
                    SourceTreeView.SelectedNode = node
                    ' Stops at the first matching child, so duplicate tags resolve to the earliest
                    ' one.
                    Return
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Left-click counterpart of the Enter branch in OnSourceListKeyDown, using the hit-tested item
    ''' instead of the focused one. Clicks on empty space do nothing, and other buttons exit before
    ''' the handle is sent.
    ''' </summary>
    Private Sub OnSourceListMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            GridHelper.SendMessage(Me.Handle)
            isNavigating = True
            Dim ht As ListViewHitTestInfo = SourceListView.HitTest(e.Location)
            If Not IsNothing(ht) Then
                If Not IsNothing(ht.Item) Then
                    ExpandSelectedFolderNode()
                    SourceTreeView.SelectedNode.Expand()
                    For Each nodeitem As TreeNode In SourceTreeView.SelectedNode.Nodes
                        Try
                            If ht.Item.ImageKey = ResourceStrings.dse() Then
                                If Not nodeitem.ImageKey = ResourceStrings.dse() Then
                                    Continue For
                                End If
                                SourceTreeView.SelectedNode = nodeitem
                                SourcePathTextBox.Text = SourceTreeView.SelectedNode.Text
                                Exit For
                            ElseIf ht.Item.ImageKey = ResourceStrings.dvz() Or ht.Item.ImageKey = ResourceStrings.dwe() Or ht.Item.ImageKey = ResourceStrings.dvs() Then
                                If Not nodeitem.Text = ht.Item.Text Then
                                    Continue For
                                End If
                                SourceTreeView.SelectedNode = nodeitem
                                SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                Exit For
                            Else
                                ' Tag is compared before Text, so an item whose Tag matches one
                                ' child and whose text matches an earlier child still selects the
                                ' Tag match.
                                If nodeitem.Tag = ht.Item.Tag Then
                                    SourceTreeView.SelectedNode = nodeitem
                                    If Not (SourceTreeView.SelectedNode.Tag Is Nothing) AndAlso SourceTreeView.SelectedNode.Tag.ToString.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.dsx()) Then
                                        SourcePathTextBox.Text = String.Empty
                                    Else
                                        SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                    End If
                                    Exit For
                                ElseIf nodeitem.Text = ht.Item.Text Then
                                    SourceTreeView.SelectedNode = nodeitem
                                    If Not (SourceTreeView.SelectedNode.Tag Is Nothing) AndAlso SourceTreeView.SelectedNode.Tag.ToString.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.dsx()) Then
                                        SourcePathTextBox.Text = String.Empty
                                    Else
                                        SourcePathTextBox.Text = IIf(Not (SourceTreeView.SelectedNode.Tag Is Nothing), SourceTreeView.SelectedNode.Tag, "")
                                    End If
                                    Exit For
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dyo(), ResourceStrings.dyp(), exp.Message)
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dyo(), ResourceStrings.dyq(), ex.Message)
        Finally
            GridHelper.SendMessage(IntPtr.Zero)
            isNavigating = False
        End Try

    End Sub
    ''' <summary>
    ''' Only toggles suppressTreeSelection. ResumeTreeSelection below clears it, and neither handler
    ''' reads it.
    ''' </summary>
    Private Sub OnSuppressTreeSelection(ByVal sender As Object, ByVal e As System.EventArgs)
        suppressTreeSelection = True
    End Sub
    Private Sub ResumeTreeSelection(ByVal sender As Object, ByVal e As System.EventArgs)
        suppressTreeSelection = False
    End Sub
    Private Sub OnDestinationTreeAfterSelect2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    End Sub

    ''' <summary>
    ''' The cast throws for any node that is not a DestinationTreeNode, and no handler here catches
    ''' it.
    ''' </summary>
    Private Sub OnDestinationNodeSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim selectedNode As DestinationTreeNode = CType(e.Node, DestinationTreeNode)
        DestinationURLTextBox.Text = selectedNode.URLPath

    End Sub
    Private Sub OnStartMigrationClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The started process is identified by a resource key. refreshPending then makes the next
        ' OnPageLoad rebuild the source tree and reload the items.
        processStatusUpdater.StartProcess(Me, ResourceStrings.dtf(), Nothing)

        isMigrating = IIf(isMigrating, True, False)

        refreshPending = True

    End Sub
    ''' <summary>
    ''' Unbinds the grid and creates a new status updater on its own thread before starting the
    ''' reload process. Later operations use this replaced processStatusUpdater. isMigrating is
    ''' cleared even when starting fails.
    ''' </summary>
    Private Sub OnReloadClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ItemsToImportGrid.DataSource = Nothing
            processStatusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True, UI.ProcessStartThreadUsage.OwnThread)

            ' Repaints the emptied grid before the long-running process begins.
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, ResourceStrings.dth(), Nothing)

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), "OnReloadClick", exp.Message)
        Finally
            isMigrating = False
        End Try
    End Sub
    ''' <summary>
    ''' Adds the first selected row by the values in its third and fourth cells, taken by position,
    ''' then charges its size against the remaining space. With no row selected, SelectedRows(0)
    ''' throws and the error is only logged.
    ''' </summary>
    Private Sub OnAddItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim itemSize As String = CStr(ItemsToImportGrid.SelectedRows(0).Cells(ResourceStrings.drl()).Value)
            ImportData.GetInstance().AddItem(CStr(ItemsToImportGrid.SelectedRows(0).Cells(2).Value), CStr(ItemsToImportGrid.SelectedRows(0).Cells(3).Value))
            UpdateRemainingSpace(itemSize, ResourceStrings.drm())
            UpdateTotalSizeLabel2()
            isMigrating = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dyn(), exp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the refresh process with no node and rebinds the grid in ascending order. The total
    ''' label is then set to a fixed resource text rather than recomputed. The Finally block always
    ''' sends the zero handle to match the opening call.
    ''' </summary>
    Private Sub OnRefreshItemsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            GridHelper.SendMessage(Me.Handle)
            StartProcessForNode(Nothing, ResourceStrings.dte())
            Me.Refresh()
            isMigrating = True
            Cursor.Current = Cursors.WaitCursor
            ItemsToImportGrid.AutoGenerateColumns = False
            ItemsToImportGrid.DataSource = ImportData.GetInstance().GetAllRows()
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.ή()), System.ComponentModel.ListSortDirection.Ascending)
            UpdateMoveButtons()
            TotalSizeToMigrateLabel.Text = ResourceStrings.dyl()
            Cursor.Current = Cursors.Default
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dym(), exp.Message)
        Finally
            GridHelper.SendMessage(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the order values of the current row and the row above it. For example, order 4.0 at
    ''' index 3 and 3.0 at index 2 become 3.0 and 4.0, and the focus moves to index 2. On the first
    ''' row, Rows(-1) throws, and the error is logged. UpdateMoveButtons runs in every case.
    ''' </summary>
    Private Sub MoveRowUp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim cr As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim prevRow As DataGridViewRow = ItemsToImportGrid.Rows(cr.Index - 1)
            Dim currentRowIndex As Integer = prevRow.Index
            Dim pos As Double = CType(cr.Cells(ResourceStrings.ή()).Value, Double)
            cr.Cells(ResourceStrings.ή()).Value = prevRow.Cells(ResourceStrings.ή()).Value
            prevRow.Cells(ResourceStrings.ή()).Value = pos
            ' The row is fetched again by index because the swap may have changed which row sits
            ' at that position.
            prevRow = ItemsToImportGrid.Rows(currentRowIndex)
            ItemsToImportGrid.CurrentCell = prevRow.Cells(ResourceStrings.dyg())
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dyk(), exp.Message)
        Finally
            UpdateMoveButtons()
        End Try
    End Sub

    ''' <summary>
    ''' Gives the current row an order one below the first row's, then sorts so that it becomes the
    ''' first row. For example, a first row at 1.0 puts the current row at 0.0. The focus then moves
    ''' to row index 0.
    ''' </summary>
    Private Sub DecrementRowOrder(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim cr As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim downrow As DataGridViewRow = ItemsToImportGrid.Rows(0)
            Dim currentRowIndex As Integer = downrow.Index
            cr.Cells(ResourceStrings.ή()).Value = downrow.Cells(ResourceStrings.ή()).Value - 1
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.ή()), System.ComponentModel.ListSortDirection.Ascending)
            downrow = ItemsToImportGrid.Rows(currentRowIndex)
            ItemsToImportGrid.CurrentCell = downrow.Cells(ResourceStrings.dyg())
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dre(), ResourceStrings.dyj(), exp.Message)
        Finally
            UpdateMoveButtons()
        End Try
    End Sub

End Class
End Namespace
