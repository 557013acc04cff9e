' Drives a dialog where the user browses local drives, directory domains, servers, shares and
' folders in a source tree and list, picks a location in a remote site tree, and builds an ordered
' grid of items to import. Expanding or selecting a source node goes through
' RefreshSourceTreeView, which removes a placeholder child and starts a ProcessStatusUpdater task.
' The task's ProcessStart handler dispatches by task name to LoadSubNodes and the per-type
' loaders, which add tree nodes through Invoke and refill SourceListView. The grid is bound to the
' content table of Tasksettings' import items and sorted by a numeric order column that the move
' buttons rewrite. OK and Cancel commit or roll back that table's changes made since the dialog
' was shown. Tasksettings and Web must be set before the form is shown, and IsDirty decides
' whether the trees reload on the next Shown.
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Utility
Imports TaskWizard

Namespace SharePointConnection
''' <summary>
''' Exposes the two interface members through the Tasksettings and Web properties, which the host
''' sets before showing the form.
''' </summary>
Public Class ImportForm
    Implements ImportModel.ITaskSettingsForm, ActivityExport.IImportView
#Region " Variables & Properties"

    ''' <summary>
    ''' Supplies the import items table bound to the grid and the site URL used as the destination
    ''' root; Shown dereferences it, so it must not be Nothing by then.
    ''' </summary>
    Private _taskSettings As ImportModel.ContentSource
    ''' <summary>
    ''' Supplies the request manager for the destination tree and the remote lookups in
    ''' ValidateSourcePath and LoadLibraries.
    ''' </summary>
    Private _web As RemoteSiteModel.SiteDataResult
    ''' <summary>
    ''' True only between Shown and FormClosed; RefreshSourceTreeView returns at once while it is
    ''' False, so tree events raised during setup start no loading.
    ''' </summary>
    Private formShown As Boolean = False
    Private initialized As Boolean = True
    ''' <summary>
    ''' Records whether SourceTreeView or SourceListView last got focus; Add_Button_Click uses it to
    ''' decide which source check applies.
    ''' </summary>
    Private sourceFocused As Boolean = False
    ''' <summary>
    ''' Set by RefreshSourceTreeView when it removed a placeholder child, and read by LoadSubNodes
    ''' to decide whether child tree nodes should be built or only the list refilled.
    ''' </summary>
    Private nodeWasEmpty As Boolean = False
    ''' <summary>
    ''' Starts True so the first Shown loads both trees; the IsDirty property lets the host request
    ''' a reload for a later showing.
    ''' </summary>
    Private isDirtyFlag As Boolean = True
    Private IsCopyCut As Boolean = False
#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Clearing both flags means the next showing skips the tree reload unless IsDirty is set True
    ''' again, and RefreshSourceTreeView ignores events until Shown runs.
    ''' </summary>
    Private Sub ImportDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        isDirtyFlag = False
        formShown = False
    End Sub

    Private Sub ImportDialog_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' F5 reloads the selected node of whichever tree has focus; both trees go through
            ' ReloadSourceNode, which ignores a Nothing node.
            Select Case e.KeyCode
                Case Keys.F5
                    If SourceTreeView.Focused Then
                        ReloadSourceNode(SourceTreeView.SelectedNode)
                    ElseIf DestinationTreeView.Focused Then
                        ReloadSourceNode(DestinationTreeView.SelectedNode)
                    End If
            End Select
        Catch ex As Exception
            ' Errors here are only logged, so a failed reload leaves the dialog open with whatever
            ' nodes were already loaded.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dik(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When the dialog is shown, loads the source and destination tree views
    ''' and binds the list of items to import.
    ''' </summary>
    Private Sub ImportDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' formShown must be True before LoadSourceTreeView, because that method selects and
        ' expands the network node, and those events only load children once the guard in
        ' RefreshSourceTreeView passes.
        formShown = True
        If isDirtyFlag Then
            isDirtyFlag = False
            LoadSourceTreeView()
            LoadDestinationTreeView()
            Me.Refresh()
            Me.Select()
        End If
        Cursor.Current = Cursors.WaitCursor
        ItemsToImportGrid.AutoGenerateColumns = False
        ' Columns are defined in the designer, so AutoGenerateColumns is turned off before binding
        ' the content table directly.
        ItemsToImportGrid.DataSource = _taskSettings.GetImportItems().GetContentTable()
        ' Accepting changes right after binding sets the baseline that Cancel's RejectChanges
        ' returns to, so Cancel undoes only edits made while this dialog was open.
        _taskSettings.GetImportItems().GetContentTable().AcceptChanges()
        ' Sorting ascending on the order column makes the row order match the order values, which
        ' the move buttons and RefreshControlStates rely on.
        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns.Item(UiText.cyt()), System.ComponentModel.ListSortDirection.Ascending)
        ' Runs after binding so every row of the table gets its icon before the first paint.
        PopulateImages()
        RefreshControlStates()
        Cursor.Current = Cursors.Default
        ' The count label is the list's item count followed by UiText.dez; the same format is used
        ' after every source reload.
        SourceListItemCountLabel.Text = SourceListView.Items.Count & UiText.dez()
    End Sub

    Private Sub SourceTreeView_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterExpand
        ' Expanding a node loads its children through the same path as selecting it.
        RefreshSourceTreeView(e.Node)
    End Sub

    Private Sub SourceTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterSelect
        ' RefreshSourceTreeView clears and refills SourceListView, so the count is read only after
        ' it returns.
        RefreshSourceTreeView(e.Node)
        SourceListItemCountLabel.Text = SourceListView.Items.Count & UiText.dez()
    End Sub

    ''' <summary>
    ''' Sorts the SourceListView by the clicked column.
    ''' </summary>
    Private Sub SourceListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles SourceListView.ColumnClick
        ' Get the sort order from the column tag.
        Dim sort_order As String
        ' Column tags are set by ConfigureListColumns to choose how ListViewColumnSorter compares;
        ' a column without a tag falls back to UiText.ddx.
        If (SourceListView.Columns(e.Column).Tag IsNot Nothing) AndAlso (SourceListView.Columns(e.Column).Tag.ToString <> "") Then
            sort_order = SourceListView.Columns(e.Column).Tag.ToString
        Else
            sort_order = UiText.ddx()
        End If

        ' Assign the sorter to the ListView.
        SourceListView.ListViewItemSorter = New ListViewColumnSorter(e.Column, sort_order)
    End Sub

    ''' <summary>
    ''' If Enter is pressed the selected item is opened; Backspace goes to the parent node.
    ''' </summary>
    Private Sub SourceListView_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SourceListView.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                If SourceListView.FocusedItem IsNot Nothing Then
                    ' The focused item is matched by its text against the children of the selected
                    ' tree node; selecting that child raises AfterSelect, which loads it like a
                    ' tree click.
                    Dim selectedNodename As String = SourceListView.FocusedItem.Text
                    ' Assumes a tree node is selected; if none is, the exception is caught and
                    ' logged below.
                    For Each node As TreeNode In SourceTreeView.SelectedNode.Nodes
                        If node.Text = selectedNodename Then
                            SourceTreeView.SelectedNode = node
                            Exit For
                        End If
                    Next
                    ' Returning here stops Enter from also reaching the Backspace branch.
                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Back Then
                If Not SourceTreeView.SelectedNode Is Nothing Then
                    ' Backspace climbs one level; on a root node Parent is Nothing and the
                    ' selection stays put.
                    Dim lastnode As TreeNode = SourceTreeView.SelectedNode.Parent
                    If lastnode IsNot Nothing Then SourceTreeView.SelectedNode = lastnode
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dij(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If a listview item is double-clicked, the matching tree node is selected.
    ''' </summary>
    Private Sub SourceListView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SourceListView.MouseDoubleClick

        ' Only a left double-click on an actual item navigates; clicks on empty space give a hit
        ' test with no Item.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim hitTestinfo As ListViewHitTestInfo = SourceListView.HitTest(e.Location)

        If Not IsNothing(hitTestinfo) AndAlso Not IsNothing(hitTestinfo.Item) Then
            ' Same text match as the Enter handler, so list items and tree children must share
            ' their display text.
            For Each node As TreeNode In SourceTreeView.SelectedNode.Nodes
                If node.Text = hitTestinfo.Item.Text Then
                    SourceTreeView.SelectedNode = node
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Focus is set in SourceTreeView.
    ''' </summary>
    Private Sub SourceTreeView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceTreeView.GotFocus
        sourceFocused = True
    End Sub

    ''' <summary>
    ''' Focus is set in SourceListView.
    ''' </summary>
    Private Sub SourceListView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceListView.GotFocus
        sourceFocused = False
    End Sub

    Private Sub DestinationTreeView_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DestinationTreeView.AfterExpand
    End Sub

    ''' <summary>
    ''' Shows the URL of the selected destination node.
    ''' </summary>
    Private Sub DestinationTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DestinationTreeView.AfterSelect
        ' DirectCast assumes every destination node is a DestinationTreeNode; the full URL written
        ' to the textbox is what Add_Button_Click later compares against.
        DestinationURLTextBox.Text = DirectCast(e.Node, DestinationTrees.DestinationTreeNode).GetFullUrl()
    End Sub

    ''' <summary>
    ''' Accepts the changes.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Runs the UiText.dff task, which the ProcessStart handler answers by accepting all
        ' changes to the import table.
        ExecuteProgressDialogBoxThread(Nothing, UiText.dff())
    End Sub

    ''' <summary>
    ''' Discards the changes.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The grid is unbound first so it is not attached to the table while the UiText.dfh task
        ' rejects the changes.
        ItemsToImportGrid.DataSource = Nothing
        ExecuteProgressDialogBoxThread(Nothing, UiText.dfh())
    End Sub

    ''' <summary>
    ''' if Remove Button is clicked
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' Removes by the values in the third and fourth cells of the first selected row; the
        ' button is enabled only while a row is selected, so SelectedRows(0) exists.
        _taskSettings.GetImportItems().RemoveItem(CType(ItemsToImportGrid.SelectedRows(0).Cells(2).Value, String), CType(ItemsToImportGrid.SelectedRows(0).Cells(3).Value, String))
    End Sub

    ''' <summary>
    ''' if RemoveAll Button is clicked
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        ' The UiText.dfe task runs ClearProcessedMemoryLocations, which unbinds the grid and
        ' deletes every row, so the grid is rebound and re-sorted here afterwards.
        ExecuteProgressDialogBoxThread(Nothing, UiText.dfe())
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        ItemsToImportGrid.AutoGenerateColumns = False
        ItemsToImportGrid.DataSource = _taskSettings.GetImportItems().GetContentTable()
        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns.Item(UiText.cyt()), System.ComponentModel.ListSortDirection.Ascending)
        RefreshControlStates()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' if MoveUp Button is clicked
    ''' </summary>
    Private Sub MoveUpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Try
            ' Works by swapping order values with the row above: with orders 3 above and 5
            ' current, the current row becomes 3 and the upper row 5.
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' On the first row this index is -1 and throws; the exception is logged and
            ' RefreshControlStates keeps the button disabled there anyway.
            Dim upRow As DataGridViewRow = ItemsToImportGrid.Rows(currentRow.Index - 1)
            Dim upRowIndex As Integer = upRow.Index

            Dim orderValue As Double = CType(currentRow.Cells(UiText.cyt()).Value, Double)
            currentRow.Cells(UiText.cyt()).Value = upRow.Cells(UiText.cyt()).Value
            upRow.Cells(UiText.cyt()).Value = orderValue

            ' The row at the upper row's former index is looked up again so the current cell
            ' follows the moved item one place up.
            upRow = ItemsToImportGrid.Rows.Item(upRowIndex)
            ItemsToImportGrid.CurrentCell = upRow.Cells(UiText.die())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dii(), ex.Message)
        Finally
            ' Button states are recomputed in Finally so they match the new current row even when
            ' the move failed.
            RefreshControlStates()
        End Try
    End Sub

    ''' <summary>
    ''' if MoveFirst Button is clicked
    ''' </summary>
    Private Sub MoveTopButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveTopButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim firstRow As DataGridViewRow = ItemsToImportGrid.Rows(0)
            Dim firstRowIndex As Integer = firstRow.Index
            ' Sets the order one below the first row's value: with orders 1, 2, 3 and the third
            ' row current, it gets 0 and the sort puts it first; gaps in order values are allowed.
            currentRow.Cells(UiText.cyt()).Value = firstRow.Cells(UiText.cyt()).Value - 1

            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns.Item(UiText.cyt()), System.ComponentModel.ListSortDirection.Ascending)
            firstRow = ItemsToImportGrid.Rows.Item(firstRowIndex)
            ' After the sort, the first row holds the moved item, so it becomes the current cell.
            ItemsToImportGrid.CurrentCell = firstRow.Cells(UiText.die())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dih(), ex.Message)
        Finally
            RefreshControlStates()
        End Try
    End Sub

    ''' <summary>
    ''' if MoveLast Button is clicked
    ''' </summary>
    Private Sub MoveLastButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveLastButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim lastRow As DataGridViewRow = ItemsToImportGrid.Rows(ItemsToImportGrid.Rows.Count - 1)
            Dim lastRowIndex As Integer = lastRow.Index
            ' Sets the order one above the last row's value: with orders 1, 2, 3 and the first row
            ' current, it gets 4 and sorts to the end.
            currentRow.Cells(UiText.cyt()).Value = lastRow.Cells(UiText.cyt()).Value + 1

            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns.Item(UiText.cyt()), System.ComponentModel.ListSortDirection.Ascending)
            lastRow = ItemsToImportGrid.Rows.Item(lastRowIndex)
            ItemsToImportGrid.CurrentCell = lastRow.Cells(UiText.die())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dig(), ex.Message)
        Finally
            RefreshControlStates()
        End Try
    End Sub

    ''' <summary>
    ''' if MoveDown Button is clicked
    ''' </summary>
    Private Sub MoveDownButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' On the last row this index is past the end and throws; the exception is logged and
            ' the button stays disabled there.
            Dim nextRow As DataGridViewRow = ItemsToImportGrid.Rows(currentRow.Index + 1)
            Dim nextRowIndex As Integer = nextRow.Index
            ' Same swap as MoveUpButton_Click but with the row below: orders 2 current and 4 below
            ' become 4 and 2.
            Dim orderValue As Double = CType(currentRow.Cells(UiText.cyt()).Value, Double)
            currentRow.Cells(UiText.cyt()).Value = nextRow.Cells(UiText.cyt()).Value
            nextRow.Cells(UiText.cyt()).Value = orderValue

            nextRow = ItemsToImportGrid.Rows.Item(nextRowIndex)
            ItemsToImportGrid.CurrentCell = nextRow.Cells(UiText.die())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dif(), ex.Message)
        Finally
            RefreshControlStates()
        End Try
    End Sub

    ''' <summary>
    ''' Adds the selected source to the selected destination.
    ''' </summary>
    Private Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click

        ' Stays Nothing when no destination node is selected, which the third check below rejects.
        Dim destinationNode As DestinationTrees.DestinationTreeNode = Nothing

        If DestinationTreeView.SelectedNode IsNot Nothing Then
            destinationNode = DirectCast(DestinationTreeView.SelectedNode, DestinationTrees.DestinationTreeNode)
        End If
        ' With the tree focused, nodes whose Tag is empty are refused; the loaders give that Tag
        ' to the root nodes, domains and servers, so only drives, shares and folders pass.
        If sourceFocused AndAlso (SourceTreeView.SelectedNode IsNot Nothing) AndAlso (SourceTreeView.SelectedNode.Tag IsNot Nothing) AndAlso (SourceTreeView.SelectedNode.Tag = "") Then
            MessageBox.Show(UiText.dic(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (sourceFocused = False) AndAlso (SourceTreeView.SelectedNode IsNot Nothing) AndAlso ((SourceTreeView.SelectedNode.ImageKey = UiText.dec()) Or (SourceTreeView.SelectedNode.ImageKey = UiText.dhm())) Then
            MessageBox.Show(UiText.dic(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf destinationNode Is Nothing Then
            MessageBox.Show(UiText.did(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (String.Compare(destinationNode.GetFullUrl().Trim(), DestinationURLTextBox.Text.Trim(), True, CultureInfo.InvariantCulture) = 0) AndAlso Not ((destinationNode.NodeType = SPTreeNodeType.Library) Or (destinationNode.NodeType = SPTreeNodeType.Folder)) Then
            MessageBox.Show(UiText.did(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' The UiText.dfd task calls AddImportingFolderstoGrid; afterwards the grid is rebound
            ' and re-sorted so new rows appear in order.
            ExecuteProgressDialogBoxThread(Nothing, UiText.dfd())
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            ItemsToImportGrid.AutoGenerateColumns = False
            ItemsToImportGrid.DataSource = _taskSettings.GetImportItems().GetContentTable()
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns.Item(UiText.cyt()), System.ComponentModel.ListSortDirection.Ascending)
            RefreshControlStates()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub ItemsToImportGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemsToImportGrid.SelectionChanged
        ' RefreshControlStates enables Remove whenever rows exist; the selection test after it
        ' narrows that to when a row is actually selected.
        RefreshControlStates()
        If ItemsToImportGrid.SelectedRows.Count > 0 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
    End Sub

#End Region

#Region " Source Loading "
    ''' <summary>
    ''' Every tree node, list item and grid row looks up its image by key in imgSource, so each key
    ''' must be added here before use.
    ''' </summary>
    Private Sub AddImageToImagelist(ByVal id As String, ByVal img As Icon)
        Try
            If Not img Is Nothing Then
                imgSource.Images.Add(id, img)
            Else
                ' A path with no shell icon still gets an entry, the generic application icon, so
                ' its key resolves.
                imgSource.Images.Add(id, System.Drawing.SystemIcons.Application)
            End If
        Catch ex As Exception
            ' Failures are logged with the key so a missing image can be traced to its id.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dib(), id, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the top-level nodes of the source tree view.
    ''' </summary>
    Private Sub LoadSourceTreeView()
        ' Clear the source tree view.
        SourceTreeView.Nodes.Clear()
        ' The network root's icon comes from the shell icon of UiText.def joined with this
        ' machine's name.
        AddImageToImagelist(UiText.dek(), GetImage(UiText.def() & My.Computer.Name))
        AddImageToImagelist(UiText.deb(), Nothing)

        ' Get the top-level node
        Dim networkNode As TreeNode = SourceTreeView.Nodes.Add(UiText.dek(), UiText.dfm(), UiText.dek(), UiText.dek())
        ' An empty Tag marks a root as not importable; Add_Button_Click refuses tree nodes with
        ' that Tag.
        networkNode.Tag = ""

        'Active directory
        Dim ActiveDirectoryNode As TreeNode = SourceTreeView.Nodes.Add(UiText.dec(), UiText.dfn(), UiText.dec(), UiText.dec())
        ActiveDirectoryNode.Tag = ""

        ' Make the other top level node.
        Dim file_system_node As TreeNode = SourceTreeView.Nodes.Add(UiText.deb(), UiText.dgr(), UiText.deb(), UiText.deb())
        file_system_node.Tag = ""

        ' Placeholder children so the nodes can be expanded.
        networkNode.Nodes.Add(UiText.dhx(), UiText.dhy(), UiText.dfa())
        ActiveDirectoryNode.Nodes.Add(UiText.dhz(), UiText.dia(), UiText.dfa())

        ' Because formShown is already True, selecting and then expanding the network node loads
        ' the drive list and drive nodes at once.
        SourceTreeView.SelectedNode = networkNode
        networkNode.Expand()

    End Sub

    ''' <summary>
    ''' LoadSubNodes: Expands the specified tree node. It populates the sub nodes
    ''' based on the type specified
    ''' </summary>
    ''' <param name="node">The node.</param>
    Private Sub LoadSubNodes(ByVal node As TreeNode)
        Dim isExpandByDefault As Boolean = False
        ' Copied from nodeWasEmpty so only a node whose placeholder was just removed gets tree
        ' children; other visits only refill the list.
        isExpandByDefault = nodeWasEmpty

        'Get the type of tree node that we're expanding.
        Select Case node.ImageKey

            Case UiText.dek()
                LoadMyNetwork(node, isExpandByDefault, SourceListView)

            Case UiText.dec()
                LoadActiveDirectory(node, isExpandByDefault, SourceListView)

            ' The file-system root loads nothing itself; its children come from
            ' RefreshSourceListNode.
            Case UiText.deb()

            Case UiText.dhm()
                LoadServer(node, isExpandByDefault, SourceListView)

            Case UiText.dhh()
                LoadShareFolder(node, isExpandByDefault, SourceListView)

            ' These are the drive image keys set by LoadMyNetwork, whose Tag holds the drive name
            ' DriveInfo needs.
            Case UiText.dfp(), UiText.dfq(), UiText.dfr(), UiText.dfs(), UiText.dft()
                ' Display contents of the selected drive.
                Dim drive As New DriveInfo(CStr(node.Tag))
                ' A drive that is not ready (for example an empty removable drive) shows a message
                ' through Invoke and leaves the list empty instead of enumerating.
                If drive.IsReady Then
                    LoadDirectory(drive.Name, node, SourceListView, isExpandByDefault)
                Else
                    Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(String.Format(UiText.eyb(), node.Tag), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)))
                    If Not IsNothing(SourceListView) Then SourceListView.Clear()
                End If

                ' Display files and subdirectories in this directory.
            Case Else
                ' Any other node is a directory or share whose path is derived from its FullPath
                ' by stripping the prefix that belongs to the root it sits under.
                Dim nodePath As String = node.FullPath
                If nodePath.StartsWith(UiText.dfm()) Then
                    ' Under the network root, a prefix as long as UiText.del is cut off.
                    nodePath = nodePath.Substring(UiText.del().Length)
                ElseIf nodePath.StartsWith(UiText.dfn()) Then
                    ' Under the directory root, a prefix as long as UiText.deg is cut, then the
                    ' path is rebuilt as UiText.def plus the text from the first UiText.cut
                    ' onward.
                    nodePath = nodePath.Substring(UiText.deg().Length)
                    nodePath = UiText.def() & nodePath.Substring(nodePath.IndexOf(UiText.cut()))
                ElseIf nodePath.StartsWith(UiText.dgr()) Then
                    ' Under the file-system root, the path comes from the Tag set in
                    ' RefreshSourceListNode, and child nodes are always rebuilt.
                    nodePath = CStr(node.Tag)
                    isExpandByDefault = True
                End If
                LoadDirectory(nodePath, node, SourceListView, isExpandByDefault)
        End Select

    End Sub

    ''' <summary>
    ''' LoadMyNetwork: loads the logical drives into the tree view and the listview.
    ''' </summary>
    ''' <param name="nodecollection"></param>
    ''' <param name="IsExpandByDefault">if True then the drives are added to the tree node when it is expanded for the first time</param>
    ''' <param name="lv"></param>
    Private Sub LoadMyNetwork(ByVal nodecollection As TreeNode, ByVal IsExpandByDefault As Boolean, ByVal lv As ListView)
        'find expanding first level or not
        Dim IsFirstLevel As Boolean = False
        Dim alllDrives() As DriveInfo
        Dim Title As String
        Dim DriveTypeName As String = ""
        Title = ""
        ' Reports loading status to the progress dialog before any drive is enumerated.
        processStatusUpdater.OnProcessStatusUpdate(UiText.dhq())

        ' The placeholder has already been removed, so zero children means the drive nodes have
        ' never been built; together with IsExpandByDefault this makes tree nodes get added only
        ' once.
        If nodecollection.GetNodeCount(False) = 0 Then
            'Not Expanded current Tree Node,set true for IsFirstLevel bool 
            IsFirstLevel = True
        End If
        ' clear ListView items before enum drives
        If Not IsNothing(lv) Then
            lv.Items.Clear()
            ' Four columns with the icon layout: name, drive type, total size and free space.
            ConfigureListColumns(4, lv, True, True)
        End If

        Try
            alllDrives = DriveInfo.GetDrives()
            For Each allDrive As DriveInfo In alllDrives
                ' A drive that is not ready shows UiText.cyk() instead of its sizes; any other
                ' failure is only logged.
                Try

                    ' Every DriveType value maps to an image key; Ram drives get UiText.dhr, which
                    ' LoadSubNodes' drive case does not list, so they go through its path branch.
                    Select Case allDrive.DriveType
                        Case DriveType.Unknown, DriveType.NoRootDirectory : DriveTypeName = UiText.dfp()
                        Case DriveType.Removable : DriveTypeName = UiText.dfq()
                        Case DriveType.Fixed : DriveTypeName = UiText.dfr()
                        Case DriveType.Network : DriveTypeName = UiText.dfs()
                        Case DriveType.CDRom : DriveTypeName = UiText.dft()
                        Case DriveType.Ram : DriveTypeName = UiText.dhr()
                    End Select
                    Title = allDrive.Name
                    'add icon to imagelist
                    If Not imgSource.Images.ContainsKey(DriveTypeName) Then
                        AddImageToImagelist(DriveTypeName, GetImage(Title))
                    End If

                    ' A trailing UiText.cut is removed from the displayed title only; Tag keeps
                    ' the full drive name.
                    If Title.EndsWith(UiText.cut()) Then
                        Title = Title.Substring(0, Title.Length - 1)
                    End If

                    If (IsExpandByDefault And IsFirstLevel) Then
                        Dim nodeDrive1 As New TreeNode(Title)
                        nodeDrive1.ImageKey = DriveTypeName
                        nodeDrive1.SelectedImageKey = DriveTypeName

                        nodeDrive1.Tag = allDrive.Name
                        nodeDrive1.Nodes.Add(Nothing, UiText.dhb(), UiText.dfa(), UiText.dfa())
                        ' Nodes are added through Invoke on the tree so the change runs on the
                        ' thread that owns the control.
                        SourceTreeView.Invoke(New AddNodeTree(AddressOf nodecollection.Nodes.Add), nodeDrive1)

                    End If
                    'add ListView Item
                    If Not IsNothing(lv) Then
                        Dim lvitem As New System.Windows.Forms.ListViewItem(Title)
                        lvitem.ImageKey = DriveTypeName
                        lvitem.Tag = allDrive.Name
                        lvitem.SubItems.Add(DriveTypeName)
                        If Err.Number <> 0 Then lvitem.SubItems.Add(UiText.dhs())
                        ' Total size is shown in units of 1024³ bytes: 256,060,514,304 bytes gives
                        ' 238.47 before the UiText.dht format and UiText.ddw suffix; a drive that
                        ' is not ready shows UiText.cyk.
                        lvitem.SubItems.Add(If(allDrive.IsReady, Format(allDrive.TotalSize / (1024 * 1024 * 1024), UiText.dht()) & UiText.ddw(), UiText.cyk()))
                        If Err.Number <> 0 Then lvitem.SubItems.Add(UiText.cyk())
                        ' Free space uses the same division but no suffix, so the sorter's suffix
                        ' stripping leaves both size columns comparable as numbers.
                        lvitem.SubItems.Add(If(allDrive.IsReady, Format(allDrive.AvailableFreeSpace / (1024 * 1024 * 1024), UiText.dhu()), UiText.cyk()))
                        If Err.Number <> 0 Then lvitem.SubItems.Add(UiText.cyk())
                        SourceListView.Items.Add(lvitem)
                    End If

                Catch ex As Exception
                    ' A failure on one drive is logged and the loop moves on to the next drive.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhv(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhw(), ex.Message)
        Finally
            alllDrives = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' LoadActiveDirectory: To load the Domains from active directory 
    ''' </summary>
    ''' <param name="nodecollection">node collection</param>
    ''' <param name="IsExpandByDefault">if True then the domains are added to the tree node when it is expanded for the first time</param>
    ''' <param name="lv">listview</param>
    Private Sub LoadActiveDirectory(ByVal nodecollection As TreeNode, ByVal IsExpandByDefault As Boolean, ByVal lv As ListView)

        Dim IsFirstLevel As Boolean = False
        Dim strDomainsColl As New List(Of String)
        Dim inDomainctr As Network
        Dim Icount As Long = 0 'for Listview
        Dim scount As Integer = 0 'processed domain count
        Dim dcount As Integer = 0 'domain count
        'show loading status in notification dialog
        processStatusUpdater.OnProcessStatusUpdate(UiText.dhl())

        If nodecollection.GetNodeCount(False) = 0 Then
            'Not Expanded current Tree Node,set true for IsFirstLevel bool 
            IsFirstLevel = True
        End If

        If Not IsNothing(lv) Then
            ' clear ListView items & cls sorting
            lv.Items.Clear()
            ' Two columns without the icon layout, since domain items carry only a name and image.
            ConfigureListColumns(2, lv, False, True)
        End If

        Try
            inDomainctr = New Network()
            ' Every domain name returned by Network.GetDomains becomes a list item, and a tree
            ' node on first expansion.
            strDomainsColl = inDomainctr.GetDomains() 'get all the networks in the active directory
            scount = 0
            dcount = strDomainsColl.Count

            For Each strDoamin As String In strDomainsColl
                Try
                    If (IsExpandByDefault And IsFirstLevel) Then
                        Dim nodeDomain As New TreeNode(strDoamin)
                        nodeDomain.ImageKey = UiText.dhm()
                        nodeDomain.SelectedImageKey = UiText.dhm()

                        ' Domains get an empty Tag, which makes Add_Button_Click refuse them.
                        nodeDomain.Tag = "" 'its Domain
                        nodeDomain.Nodes.Add(Nothing, UiText.dhg(), UiText.dfa(), UiText.dfa())
                        scount += 1
                        ' Progress is the share of domains added so far: with 4 domains, after the
                        ' first the bar is at 25; it advances only when tree nodes are built.
                        processStatusUpdater.OnProcessStatusUpdate(UiText.dhn() & Pelvera.Windows.Application.Text.StringFormat.Quotes(strDoamin) & UiText.cxw(), CInt((scount / dcount) * 100))
                        ' Added through Invoke for the same thread reason as drive nodes.
                        SourceTreeView.Invoke(New AddNodeTree(AddressOf nodecollection.Nodes.Add), nodeDomain)

                    End If
                    'add listviewitem
                    If Not IsNothing(lv) Then
                        ' Each domain also goes into the list with image key UiText.dhm, so
                        ' double-click or Enter can navigate to the matching tree node.
                        Dim lvitemDamain As ListViewItem = lv.Items.Add(strDoamin, UiText.dhm())
                        lvitemDamain.Tag = ""
                    End If

                Catch ex As Exception
                    ' A failure on one domain is logged and the loop continues with the rest.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dho(), UiText.dhp(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dho(), ex.Message)
        Finally
            inDomainctr = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' LoadServer: To load servers within the domain from active directory 
    ''' </summary>
    ''' <param name="nodecollection">Node Collection</param>
    ''' <param name="IsExpandByDefault">if True then the servers are added to the tree node when it is expanded for the first time</param>
    ''' <param name="lv">ListView</param>
    Private Sub LoadServer(ByVal nodecollection As TreeNode, ByVal IsExpandByDefault As Boolean, ByVal lv As ListView)

        Dim IsFirstLevel As Boolean = False
        Dim strServerColl As New List(Of String)
        Dim inDomainctr As Network
        Dim scount As Integer = 0
        Dim totalServers As Integer = 0

        'show loading status in notification dialog
        processStatusUpdater.OnProcessStatusUpdate(UiText.dhg())

        If nodecollection.GetNodeCount(False) = 0 Then
            'Not Expanded current Tree Node,set true for IsFirstLevel bool 
            IsFirstLevel = True
        End If

        If Not IsNothing(lv) Then
            ' clear ListView items & cls sorting
            lv.Items.Clear()
            ConfigureListColumns(2, lv, False, True)
        End If
        Try
            inDomainctr = New Network()
            ' The domain name is the node's display text, so domain nodes must keep the text
            ' GetDomains returned.
            strServerColl = inDomainctr.GetServersInDomain(nodecollection.Text)
            scount = 0
            totalServers = strServerColl.Count
            For Each strServer As String In strServerColl
                Try
                    ' The server icon is fetched once, from the first server, and reused for all
                    ' servers.
                    If Not imgSource.Images.ContainsKey(UiText.dhh()) Then
                        AddImageToImagelist(UiText.dhh(), GetImage(UiText.def() & strServer))
                    End If
                    If (IsExpandByDefault And IsFirstLevel) Then
                        Dim nodeServer As New TreeNode(strServer)
                        nodeServer.ImageKey = UiText.dhh()
                        nodeServer.SelectedImageKey = UiText.dhh()
                        nodeServer.Tag = ""
                        nodeServer.Nodes.Add(Nothing, UiText.dgy(), UiText.dfa(), UiText.dfa())
                        scount += 1
                        ' Progress advances as scount over totalServers: the 3rd of 6 servers
                        ' gives 50.
                        processStatusUpdater.OnProcessStatusUpdate(UiText.dhi() & Pelvera.Windows.Application.Text.StringFormat.Quotes(strServer) & UiText.cxw(), CInt((scount / totalServers) * 100))
                        SourceTreeView.Invoke(New AddNodeTree(AddressOf nodecollection.Nodes.Add), nodeServer)
                    End If
                    If Not IsNothing(lv) Then
                        Dim lvitem As ListViewItem = lv.Items.Add(strServer, UiText.dhh())
                        ' Servers get an empty Tag, so they are refused as import sources like
                        ' domains.
                        lvitem.Tag = ""
                    End If

                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhj(), UiText.dhk(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhj(), ex.Message)
        Finally
            inDomainctr = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' LoadShareFolder: To load the shared folders of a server
    ''' </summary>
    ''' <param name="nodecollection">Node Collection</param>
    ''' <param name="IsExpandByDefault">if True then the shares are added to the tree node when it is expanded for the first time</param>
    ''' <param name="lv">ListView</param>
    Private Sub LoadShareFolder(ByVal nodecollection As TreeNode, ByVal IsExpandByDefault As Boolean, ByVal lv As ListView)

        Dim isFirstlevel As Boolean = False
        Dim net As Network
        Dim psUsername As String = String.Empty
        Dim strServerShareColl As New List(Of String)
        Dim sCount As Integer = 0
        Dim currentCount As Integer = 0
        Dim logonSession As String
        Dim loginSessionResult As Boolean
        Dim shareNode As TreeNode
        'show loading status in notification dialog
        processStatusUpdater.OnProcessStatusUpdate(UiText.dgy())
        If nodecollection.GetNodeCount(False) = 0 Then
            isFirstlevel = True
        End If

        If Not IsNothing(lv) Then
            ' clear ListView items & cls sorting
            lv.Items.Clear()
            ConfigureListColumns(2, lv, False, True)
        End If
        Try
            net = New Network()
            ' The server path passed to the login session is UiText.def followed by the server
            ' node's text.
            Dim serverPath As String = UiText.def() & nodecollection.Text
            Dim username As String = ""
            Dim password As String = ""

            'Create a LogOn Session to the respective server with Current logged In user machine credentials.
            logonSession = True
            ' Share enumeration only runs when a login session to the server is created; otherwise
            ' the result is logged and the list and tree stay empty.
            loginSessionResult = Network.CreateLoginSession(serverPath, username, password, logonSession, False)

            If (loginSessionResult = True) Then

                ' Only disk shares are requested, so other share types never appear.
                strServerShareColl = net.GetSharesInServer(nodecollection.Text, Network.ShareFolderType.DiskShare)

                sCount = 0
                currentCount = strServerShareColl.Count
                For Each shareUNC As String In strServerShareColl
                    Try
                        If Not imgSource.Images.ContainsKey(UiText.dgz()) Then
                            ' One icon for all shares, taken from the first share's formatted
                            ' path.
                            AddImageToImagelist(UiText.dgz(), GetImage(String.Format(UiText.dha(), nodecollection.Text, shareUNC)))
                        End If
                        If IsExpandByDefault And isFirstlevel Then
                            shareNode = New TreeNode(shareUNC)
                            shareNode.ImageKey = UiText.dgz()
                            shareNode.SelectedImageKey = UiText.dgz()
                            ' Tag holds the share path formatted from server and share names with
                            ' UiText.dha; the path textbox shows it when the node is selected.
                            shareNode.Tag = String.Format(UiText.dha(), nodecollection.Text, shareUNC)

                            shareNode.Nodes.Add(Nothing, UiText.dhb(), UiText.dfa(), UiText.dfa())
                            sCount += 1
                            ' Progress is sCount over currentCount: share 2 of 8 gives 25.
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dhc() & Pelvera.Windows.Application.Text.StringFormat.Quotes(shareUNC) & UiText.cxw(), CInt((sCount / currentCount) * 100))
                            SourceTreeView.Invoke(New AddNodeTree(AddressOf nodecollection.Nodes.Add), shareNode)
                        End If
                        If Not IsNothing(lv) Then
                            Dim lvitem As ListViewItem = lv.Items.Add(shareUNC, UiText.dgz())
                            lvitem.Tag = String.Format(UiText.dha(), nodecollection.Text, shareUNC)
                        End If

                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhd(), ex.Message)
                    End Try
                Next
            Else
                ' A failed session is logged together with the Boolean result, which distinguishes
                ' it from an exception.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhe(), UiText.dhf(), loginSessionResult)
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhe(), ex.Message)
        Finally
            net = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Load the subdirectories and files in the indicated directory.
    ''' </summary>
    ''' <param name="path">Drive, UNC or file path</param>
    ''' <param name="node">The parent tree node</param>
    ''' <param name="lv">listview</param>
    ''' <param name="IsExpandByDefault">if True then the subdirectories are added to the node</param>
    Private Sub LoadDirectory(ByVal path As String, ByVal node As TreeNode, ByVal lv As ListView, ByVal IsExpandByDefault As Boolean)
        Dim subdirs() As String = Nothing
        Dim files() As String = Nothing
        Dim currentCount As Integer = 0
        Dim count As Integer = 0
        Try
            ' Cancelling is refused while the node and list are being cleared, so a cancel cannot
            ' leave them half reset.
            processStatusUpdater.CanCancel = False
            ' Children are never built under the node whose text is UiText.dgr.
            IsExpandByDefault = IsExpandByDefault And node.Text <> UiText.dgr()
            ' Existing children are cleared through Invoke before fresh ones are added, so
            ' reloading does not duplicate nodes.
            If IsExpandByDefault Then SourceTreeView.Invoke(New ClearNodeNodes(AddressOf node.Nodes.Clear))
            If Not IsNothing(lv) Then
                ' Four columns without the icon layout: name, size, type and modified date,
                ' matching the sub items added below.
                ConfigureListColumns(4, lv, False, True)
                lv.Items.Clear()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
        End Try

        Try
            ' If either listing fails, for example when access is denied, both arrays become
            ' Nothing and nothing is listed or added.
            subdirs = Directory.GetDirectories(path)
            files = Directory.GetFiles(path)
            currentCount = 0
            count = files.Length + subdirs.Length
        Catch ex As Exception
            currentCount = 0
            count = 0
            subdirs = Nothing
            files = Nothing
        End Try
        ' Get subdirectories
        If Not subdirs Is Nothing Then
            Try
                ' Cancelling is allowed only while entries are being added; the final line turns
                ' it off again.
                processStatusUpdater.CanCancel = True
                For Each strPath As String In subdirs
                    Try
                        Dim dirInfo As New DirectoryInfo(strPath)
                        ' Entries with the System attribute are skipped in both the tree and the
                        ' list.
                        If (dirInfo.Attributes And FileAttributes.System) = 0 Then
                            If IsExpandByDefault Then
                                Dim nodeDir As New TreeNode(dirInfo.Name)
                                nodeDir.ImageKey = UiText.dee()
                                nodeDir.SelectedImageKey = UiText.dee()
                                nodeDir.Tag = dirInfo.FullName
                                ' Each folder gets a placeholder keyed by its full path so it
                                ' shows an expand glyph and loads on first expansion.
                                nodeDir.Nodes.Add(dirInfo.FullName, UiText.dgt(), UiText.dfa(), UiText.dfa())
                                currentCount += 1

                                ' Progress counts folders and files together: with 3 folders and 7
                                ' files, the fourth entry gives 40; count is non-zero whenever
                                ' this loop runs.
                                processStatusUpdater.OnProcessStatusUpdate(UiText.dgh(), CInt((currentCount / count) * 100))
                                SourceTreeView.Invoke(New AddNodeTree(AddressOf node.Nodes.Add), nodeDir)
                            End If
                            If Not IsNothing(lv) Then
                                Dim lvitem As ListViewItem = lv.Items.Add(dirInfo.Name, UiText.dee())
                                lvitem.Tag = dirInfo.FullName
                                ' Folders get an empty size cell, UiText.dfu as type and the last
                                ' write time, lining up with the four columns.
                                lvitem.SubItems.AddRange(New String() {"", UiText.dfu(), dirInfo.LastWriteTime})
                            End If
                        End If
                        dirInfo = Nothing
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
                    End Try
                    'cancel the processStatusUpdater if cancel button Clicked
                    If processStatusUpdater.IsCancelRequested Then Exit For
                Next
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
            End Try
        End If

        ' files add in listview only
        If (Not lv Is Nothing) AndAlso (Not files Is Nothing) Then
            Try
                For Each filePath As String In files
                    Dim fileInfo As FileInfo
                    Try
                        fileInfo = New FileInfo(filePath)
                        If (fileInfo.Attributes And System.IO.FileAttributes.System) = 0 Then
                            Dim extension As String = fileInfo.Extension
                            Dim size As Long = fileInfo.Length
                            ' Sizes below 1024 bytes are raised to 1024 so the smallest shown size
                            ' is 1: 300 bytes shows 1, 5120 bytes shows 5.
                            If size < 1024 Then
                                size = 1024
                            End If
                            ' Files whose lowercase extension equals UiText.dgu use their full
                            ' path as icon key, so each such file gets its own icon instead of
                            ' sharing one per extension.
                            If (extension.ToLower = UiText.dgu()) Then extension = fileInfo.FullName
                            'add file icon image to image list
                            If Not imgSource.Images.ContainsKey(extension) Then
                                AddImageToImagelist(extension, GetImage(fileInfo.FullName))
                            End If
                            currentCount += 1
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dgv(), CInt((currentCount / count) * 100))
                            Dim lvitem As ListViewItem = lv.Items.Add(fileInfo.Name, extension)
                            lvitem.Tag = fileInfo.FullName
                            ' Size in units of 1024 bytes formatted with UiText.dgw plus the
                            ' UiText.ddv suffix, which the sorter strips before comparing; the
                            ' type name comes from the shell.
                            lvitem.SubItems.AddRange(New String() {Format(size / 1024, UiText.dgw()) & UiText.ddv(), GetFileTypeName(fileInfo.FullName), fileInfo.LastWriteTime})
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgx(), ex.Message)
                    Finally
                        fileInfo = Nothing
                    End Try
                    'cancel the processStatusUpdater if cancel button Clicked
                    If processStatusUpdater.IsCancelRequested Then Exit For
                Next
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
            Finally
                subdirs = Nothing
                files = Nothing
            End Try
        End If

        'while loadDirectory finished or stopped, disable the CanCancel property
        processStatusUpdater.CanCancel = False
    End Sub

#End Region

#Region " Destination Loading "

    ''' <summary>
    ''' LoadDestinationTreeView.
    ''' </summary>
    Private Sub LoadDestinationTreeView()

        Try
            ' The tree needs the request manager from Web before it can load anything, so Web must
            ' be set before Shown.
            DestinationTreeView.SetConnection(_web.RequestManager)
            ' Trailing slashes are trimmed from the site URL so the root URL has none.
            DestinationTreeView.SetRootUrl(_taskSettings.GetSite().GetUrl().Trim().TrimEnd("/"c))
            DestinationTreeView.LoadTree()
            DestinationTreeView.Select()
            ' Opens the top node so the site's first level is visible without a click.
            Expand_Top_Node(DestinationTreeView)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgq(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Expand the top node
    ''' </summary>
    Private Sub Expand_Top_Node(ByVal SPtree As DestinationTrees.DestinationTreeControl)

        If SPtree Is Nothing = False Then
            Dim top_node As DestinationTrees.DestinationTreeNode = Nothing
            Try
                ' Nodes(0) throws on an empty tree; the exception is caught and logged, leaving
                ' the tree collapsed.
                top_node = DirectCast(SPtree.Nodes(0), DestinationTrees.DestinationTreeNode)
                If Not top_node Is Nothing Then
                    top_node.Expand()
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgp(), ex.Message)
            End Try
        End If

    End Sub

    Private Sub RefreshDestinationNode(ByVal node As TreeNode)

    End Sub

    Private Sub LoadLibraries(ByVal node As TreeNode)
        Dim isLoaded As Boolean = False
        Dim child As TreeNode
        processStatusUpdater.OnProcessStatusUpdate(UiText.dgl())

        ' Old children are cleared through Invoke before the libraries are added.
        DestinationTreeView.Invoke(New ClearNodeNodes(AddressOf node.Nodes.Clear))
        Try
            _web.Dispose()
            For Each list As RemoteSiteModel.SharedItem In _web.GetLists()
                Try
                    ' Only lists for which this method returns 1 and that are not hidden become
                    ' nodes.
                    If list.__n44743630dc4ac83e8f128480() = 1 Then
                        If Not list.IsHidden() Then
                            child = New TreeNode(list.RpBinZ())
                            child.ImageKey = UiText.dgm()
                            child.SelectedImageKey = UiText.dgm()
                            ' Tag holds the list's root folder object, not a path string.
                            child.Tag = list.RootFolder()
                            ' A placeholder gives each library an expand glyph until its folders
                            ' load.
                            child.Nodes.Add(Nothing, UiText.dgh(), UiText.dfa(), UiText.dfa())
                            ' Added through Invoke on the destination tree for thread ownership.
                            DestinationTreeView.Invoke(New AddNodeTree(AddressOf node.Nodes.Add), child)
                        End If
                    End If
                Catch ex As Exception
                    ' A failure on one list is logged and the rest are still added.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgn(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgo(), ex.Message)
        End Try
    End Sub

    Private Sub LoadFolders(ByVal node As TreeNode, ByVal list As RemoteSiteModel.LibraryFolder)
        Dim LoadFirstLevelFolderNodeCount As Boolean = False ' To check whether the Tree node is already expanded or not
        ' Cancelling is allowed while folders are added; Finally turns it off again.
        processStatusUpdater.CanCancel = True
        processStatusUpdater.OnProcessStatusUpdate(UiText.dgh())

        ' Clears existing children first so a reload does not duplicate folder nodes.
        DestinationTreeView.Invoke(New ClearNodeNodes(AddressOf node.Nodes.Clear))

        Dim child As TreeNode
        Dim subFolders As RemoteSiteModel.SubFolderList
        Try
            list.Dispose()
            subFolders = list.GetSubFolders()
            For Each folders As RemoteSiteModel.LibraryFolder In list.GetSubFolders()
                Try
                    child = New TreeNode(folders.RpBinZ())
                    child.ImageKey = UiText.dee()     ' -- Added for Folder Images
                    child.SelectedImageKey = UiText.dee()
                    ' Tag holds the folder object itself.
                    child.Tag = folders
                    ' Each folder gets a placeholder so it can be expanded.
                    child.Nodes.Add(Nothing, UiText.dgi(), UiText.dfa(), UiText.dfa())
                    DestinationTreeView.Invoke(New AddNodeTree(AddressOf node.Nodes.Add), child)
                    ' Exit Sub still passes through Finally, so CanCancel is reset after a cancel
                    ' too.
                    If processStatusUpdater.IsCancelRequested Then Exit Sub
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgj(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgk(), ex.Message)
        Finally
            processStatusUpdater.CanCancel = False
        End Try

    End Sub

#End Region

#Region " Shell Information "

    ''' <summary>
    ''' GetImage: gets the small shell icon for the given path
    ''' </summary>
    ''' <param name="path">local path or UNC path</param>
    Private Function GetImage(ByVal path As String) As Icon
        Dim IntRetVal As IntPtr
        Dim Img As Icon
        Dim shfi As SHFILEINFO
        shfi = Nothing
        Img = Nothing
        Try
            ' Asks the shell for the icon of the path with fixed attribute and flag values; the
            ' icon handle comes back in shfi.hIcon.
            IntRetVal = SHGetFileInfo(path, &H80, shfi, Marshal.SizeOf(shfi), &H111)
            ' The icon is cloned before the handle is destroyed, because an Icon made by
            ' FromHandle does not own the handle; the clone stays valid after DestroyIcon.
            Img = Icon.FromHandle(shfi.hIcon).Clone()
            DestroyIcon(shfi.hIcon)
        Catch ex As Exception
            Img = Nothing
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgg(), ex.Message)
        Finally
            IntRetVal = Nothing
            shfi = Nothing
        End Try
        ' Nothing on failure; AddImageToImagelist substitutes a default icon, while PopulateImages
        ' calls ToBitmap on the result directly.
        Return Img
    End Function

    ''' <summary>
    ''' GetFileTypeName: gets the file type string (Folder, XLS, etc.) for the given path
    ''' </summary>
    ''' <param name="path">local path or UNC path</param>
    Public Function GetFileTypeName(ByVal path As String) As String
        Dim IntRetVal As Integer
        Dim shfi As SHFILEINFO
        shfi = Nothing
        Dim FileType As String = UiText.dfp()
        Try
            ' Initialize memory for strings
            shfi.szDisplayName = New [String](ControlChars.NullChar, 260)
            shfi.szTypeName = New [String](ControlChars.NullChar, 80)

            ' The length passed comes from Len(shfi), while GetImage passes Marshal.SizeOf.
            IntRetVal = SHGetFileInfo(path, &H80, shfi, Len(shfi), &H4410)
            FileType = shfi.szTypeName.ToString()
        Catch ex As Exception
            ' On any failure the type name falls back to UiText.dfp, the same value used before
            ' the call.
            FileType = UiText.dfp()
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgf(), ex.Message)
        Finally
            IntRetVal = Nothing
            shfi = Nothing
        End Try
        Return FileType
    End Function

#End Region

#Region "ControlRegion"

    ''' <summary>
    ''' Sets up the columns of the given listview.
    ''' </summary>
    Public Sub ConfigureListColumns(ByVal NewColumns As Integer, ByVal lv As ListView, ByVal isIconRequired As Boolean, ByVal IsLocationRequired As Boolean)
        Dim column_header As ColumnHeader
        Dim wid As Integer

        ' Remove any currently existing column sorting.
        lv.ListViewItemSorter = Nothing

        ' One more column is added when no location column is wanted: a request for 2 with
        ' IsLocationRequired False gives 3.
        NewColumns += IIf(IsLocationRequired, 0, 1)

        ' Columns share the width evenly after 20 pixels are set aside: a 420 pixel list with 4
        ' columns gives 100 each.
        wid = CInt((lv.Width - 20) / NewColumns)

        Select Case NewColumns
            Case 2, 3
                ' If the count already matches, the current columns are kept, so repeat calls for
                ' the same view do no work.
                If lv.Columns.Count = NewColumns Then Exit Sub
                lv.Columns.Clear()
                column_header = lv.Columns.Add(UiText.dfz(), wid, HorizontalAlignment.Left)
                ' Text columns are tagged UiText.ddx; numeric ones UiText.ddu and the date column
                ' UiText.ddt, which ListViewColumnSorter reads to choose a comparison.
                column_header.Tag = UiText.ddx()
                column_header = lv.Columns.Add(UiText.dga(), wid, HorizontalAlignment.Left)
                column_header.Tag = UiText.ddx()
                If Not IsLocationRequired Then
                    column_header = lv.Columns.Add(UiText.dgb(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddx()
                End If
            Case 4, 5
                ' If the matching headers are already displayed we are done.
                If lv.Columns.Count = NewColumns Then
                    If lv.Columns(lv.Columns.Count - 1).Text = UiText.dgc() Then
                        If isIconRequired Then Exit Sub
                    Else
                        If Not isIconRequired Then Exit Sub
                    End If
                End If

                lv.Columns.Clear()
                ' The icon layout holds name, type, total and free space, matching LoadMyNetwork's
                ' sub items.
                If isIconRequired Then
                    column_header = lv.Columns.Add(UiText.dfz(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddx()
                    column_header = lv.Columns.Add(UiText.cub(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddx()
                    column_header = lv.Columns.Add(UiText.dgd(), wid, HorizontalAlignment.Right)
                    column_header.Tag = UiText.ddu()
                    column_header = lv.Columns.Add(UiText.dgc(), wid, HorizontalAlignment.Right)
                    column_header.Tag = UiText.ddu()
                Else
                    ' The other layout holds name, size, type and date, matching LoadDirectory's
                    ' sub items.
                    column_header = lv.Columns.Add(UiText.dfz(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddx()
                    column_header = lv.Columns.Add(UiText.dcw(), wid, HorizontalAlignment.Right)
                    column_header.Tag = UiText.ddu()
                    column_header = lv.Columns.Add(UiText.cub(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddx()
                    column_header = lv.Columns.Add(UiText.dge(), wid, HorizontalAlignment.Left)
                    column_header.Tag = UiText.ddt()
                    If Not IsLocationRequired Then
                        column_header = lv.Columns.Add(UiText.dgb(), wid, HorizontalAlignment.Left)
                        column_header.Tag = UiText.ddx()
                    End If
                End If
        End Select
    End Sub

    Private Sub PopulateImages()

        Dim dr As DataRow
        ' Walks every row of the bound import table and writes its image cell.
        For Each dr In _taskSettings.GetImportItems().GetContentTable().Rows
            ' Existing directories get the shared folder image unless their path, without trailing
            ' backslashes, ends with UiText.ded.
            If System.IO.Directory.Exists(CStr(dr(UiText.dda()))) Then
                If Not dr(UiText.dda()).ToString.TrimEnd("\"c).EndsWith(UiText.ded()) Then
                    dr(UiText.dfy()) = imgSource.Images(UiText.dee())
                    Continue For
                End If
            End If
            ' Everything else takes the shell icon of its path, converted to a bitmap for the grid
            ' cell.
            dr(UiText.dfy()) = GetImage(CStr(dr(UiText.dda()))).ToBitmap()
        Next
    End Sub

    Private Sub RefreshControlStates()
        ' Remove and Remove all need at least one row.
        If ItemsToImportGrid.RowCount = 0 Then
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
        Else
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
        End If

        ' Moving needs at least two rows, then the current row's position decides: with 3 rows,
        ' row 0 enables only Down and Last, row 2 only Top and Up, row 1 all four.
        If ItemsToImportGrid.RowCount < 2 Then
            MoveTopButton.Enabled = False
            MoveUpButton.Enabled = False
            MoveDownButton.Enabled = False
            MoveLastButton.Enabled = False
        Else
            ' CurrentRow is only read when at least two rows exist.
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            If currentRow.Index = 0 Then
                MoveTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = True
                MoveLastButton.Enabled = True
            ElseIf currentRow.Index = ItemsToImportGrid.Rows.Count - 1 Then
                MoveTopButton.Enabled = True
                MoveUpButton.Enabled = True
                MoveDownButton.Enabled = False
                MoveLastButton.Enabled = False
            Else
                MoveTopButton.Enabled = True
                MoveUpButton.Enabled = True
                MoveDownButton.Enabled = True
                MoveLastButton.Enabled = True
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the given source node.
    ''' </summary>
    ''' <param name="node"></param>
    Public Sub ReloadSourceNode(ByVal node As TreeNode)
        If Not node Is Nothing Then
            ' Children are replaced by a single placeholder so RefreshSourceTreeView sees an
            ' unloaded node, removes it and rebuilds the children.
            node.Nodes.Clear()
            node.Nodes.Add(Nothing, UiText.dfx(), UiText.dfa())
            RefreshSourceTreeView(node)
            ' The list was refilled by the reload, so the count label is updated here.
            SourceListItemCountLabel.Text = SourceListView.Items.Count & UiText.dez()
        End If

    End Sub

    ''' <summary>
    ''' Validate the destination path
    ''' </summary>
    ''' <param name="strsourcepath">Path to validate</param>
    ''' <returns>The validity as a Boolean value</returns>
    Private Function ValidateSourcePath(ByRef strsourcepath As String) As Boolean
        ' Returns True when the path matches the selected destination or exists remotely; every
        ' False outcome except an unexpected exception shows a message.
        Dim validatedpath As Boolean = False
        Dim existingPath As String
        Dim array_collection As RemoteSiteModel.LibraryFolder
        Try
            If Not String.IsNullOrEmpty(strsourcepath) Then

                ' Trailing UiText.dfk markers are stripped repeatedly; strsourcepath is ByRef, so
                ' the trimmed, URL-decoded value is handed back to the caller.
                While strsourcepath.EndsWith(UiText.dfk())
                    strsourcepath = strsourcepath.Substring(0, strsourcepath.LastIndexOf(UiText.dfk()))
                End While

                ' URL decoding happens before the comparison so an encoded path can match the
                ' decoded URL of the selected node.
                strsourcepath = System.Web.HttpUtility.UrlDecode(strsourcepath)
                existingPath = String.Empty
                If DestinationTreeView.SelectedNode IsNot Nothing Then
                    existingPath = DirectCast(DestinationTreeView.SelectedNode, DestinationTrees.DestinationTreeNode).GetFullUrl()
                End If

                ' A case-insensitive match with the selected destination's URL is accepted without
                ' a remote lookup.
                If String.Compare(strsourcepath, existingPath, True, CultureInfo.InvariantCulture) = 0 Then
                    validatedpath = True
                Else
                    array_collection = Nothing
                    Try
                        ' Otherwise the path is looked up through Web, and it counts as valid only
                        ' if an object is returned and reports that it exists.
                        array_collection = _web.Ifpm9(strsourcepath)

                        If Not array_collection Is Nothing AndAlso array_collection.ObjectExists() Then
                            validatedpath = True
                        Else
                            validatedpath = False
                            ' Message boxes are raised through Invoke so they run on the form's
                            ' thread.
                            Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(UiText.ddz(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)))
                        End If
                    Catch ex As Exception
                        ' A lookup failure shows the exception text, owned by the progress
                        ' dialog's window.
                        Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(CType(processStatusUpdater.UpdaterUI, IWin32Window), UiText.exz() & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)))
                        validatedpath = False
                    End Try
                End If
            Else
                validatedpath = False

                ' An empty or Nothing path is refused with its own message.
                Me.Invoke(New ResultDelegate(Of DialogResult)(Function() MessageBox.Show(UiText.ddy(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)))
            End If
        Catch ex As Exception
            validatedpath = False
        End Try
        Return validatedpath
    End Function

    Private Sub ClearProcessedMemoryLocations()
        Dim itemsTable As DataTable = Nothing
        Dim rows As DataRowCollection = Nothing
        Dim itemCount As Integer = 0
        Dim total_Item As Integer = 0
        Dim rowIndex As Integer = 0
        Dim docLibCount As Integer = 0
        Try
            ' Marquee style is used because deleting rows reports no per-row progress.
            processStatusUpdater.MarqueeStyle = True
            itemsTable = _taskSettings.GetImportItems().GetContentTable()
            rows = itemsTable.Rows
            docLibCount = rows.Count
            total_Item = docLibCount

            ' Painting of the grid is locked while the table changes and unlocked in Finally with
            ' a zero handle.
            AppEnvironmentHost.GridNativeHelper.LockWindowPainting(Me.ItemsToImportGrid.Handle)
            ' The grid is unbound first so deleting rows does not update it row by row.
            Me.ItemsToImportGrid.DataSource = Nothing
            ' With no data source the row count is 0, so this disables the Remove and move
            ' buttons; it goes through Invoke for the form's thread.
            Me.Invoke(New RefreshStatesCallback(AddressOf RefreshControlStates))

            ' Remove all rows of the import table
            rowIndex = docLibCount - 1
            While rowIndex >= 0
                Dim drow As DataRow = rows.Item(rowIndex)
                ' Rows already marked deleted are skipped, since Delete cannot be called on them
                ' again.
                If drow.RowState <> DataRowState.Deleted Then drow.Delete()
                rowIndex -= 1
            End While

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dfj(), ex.Message)
        Finally
            AppEnvironmentHost.GridNativeHelper.LockWindowPainting(System.IntPtr.Zero)
            processStatusUpdater.MarqueeStyle = False
            itemsTable = Nothing
        End Try

    End Sub

#Region " Methods "

    ''' <summary>
    ''' A new instance is made for each task; WithEvents reattaches ProcessStart to it on each
    ''' assignment.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' The task name chosen in ExecuteProgressDialogBoxThread selects the work below; the node
        ' given there arrives as ProcessStartInfo.
        Dim processName As String = e.ProcessName

        If processName = UiText.Џ() Then
            ' The first two names send the node to LoadSubNodes or RefreshDestinationNode; a name
            ' matching none of the branches does nothing.
            Call LoadSubNodes(CType(e.ProcessStartInfo, TreeNode))
        ElseIf processName = UiText.ч() Then
            Call RefreshDestinationNode(CType(e.ProcessStartInfo, TreeNode))
        ElseIf processName = UiText.dfd() Then
            Call AddImportingFolderstoGrid()
        ElseIf processName = UiText.dfe() Then
            Call ClearProcessedMemoryLocations()
        ElseIf processName = UiText.dff() Then
            processStatusUpdater.OnProcessStatusUpdate(UiText.dfg())
            ' OK commits every change to the import table, setting a new baseline for any later
            ' Cancel.
            _taskSettings.GetImportItems().GetContentTable().AcceptChanges()
        ElseIf processName = UiText.dfh() Then
            processStatusUpdater.OnProcessStatusUpdate(UiText.dfi())
            ' Cancel rolls the table back to the baseline set when the dialog was shown or last
            ' accepted.
            _taskSettings.GetImportItems().GetContentTable().RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Runs the given task with the progress dialog.
    ''' </summary>
    ''' <param name="node">Treenode</param>
    Private Sub ExecuteProgressDialogBoxThread(ByVal node As TreeNode, ByVal taskname As String)
        ' Each task gets a fresh updater with a single-threaded apartment setting.
        processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.SingleThreadedApartment)
        ' The form is repainted before the progress dialog starts so it is not left half drawn.
        Me.Refresh()
        ' The node is passed through as the start info, which the ProcessStart handler casts back
        ' to TreeNode.
        processStatusUpdater.StartProcess(Me, taskname, node)
    End Sub

    ''' <summary>
    ''' Expand the current Node
    ''' </summary>
    ''' <param name="node"></param>
    Private Sub RefreshSourceTreeView(ByVal node As TreeNode)

        ' Reset on every call so a stale True from an earlier node never makes LoadSubNodes build
        ' children.
        nodeWasEmpty = False
        ' Before Shown, or after FormClosed, no loading starts.
        If Not formShown Then Exit Sub

        If Not node Is Nothing Then
            Try
                ' Updates are suspended on the source tree and list, or on the destination tree,
                ' and resumed in Finally by the same test.
                If node.TreeView Is SourceTreeView Then
                    SourceListView.Items.Clear()
                    SourceTreeView.BeginUpdate()
                    SourceListView.BeginUpdate()
                Else
                    DestinationTreeView.BeginUpdate()
                End If

                ' remove "loading.." empty node.
                If node.GetNodeCount(False) = 1 Then
                    Dim TempNode As TreeNode = node.FirstNode
                    If ((Not TempNode Is Nothing) AndAlso (TempNode.ImageKey = UiText.dfa())) Then
                        TempNode.Remove()
                        nodeWasEmpty = True
                    End If
                End If

                If node.TreeView Is SourceTreeView Then
                    ' Under the root whose text starts with UiText.dfb, the path box shows the
                    ' node's Tag.
                    If node.FullPath.StartsWith(UiText.dfb()) Then
                        SourcePathTextBox.Text = CStr(node.Tag)
                        ExecuteProgressDialogBoxThread(node, UiText.Џ())
                    Else
                        Dim nodePath As String = node.FullPath
                        ' Otherwise the shown path is FullPath without the UiText.del prefix, or
                        ' with the UiText.deg prefix replaced by UiText.def.
                        If nodePath.StartsWith(UiText.del()) Then
                            nodePath = nodePath.Substring(UiText.del().Length)
                        ElseIf nodePath.StartsWith(UiText.deg()) Then
                            nodePath = nodePath.Substring(UiText.deg().Length)
                            nodePath = UiText.def() & nodePath
                        End If
                        SourcePathTextBox.Text = nodePath
                        ' Both branches start the same loading task for this node.
                        ExecuteProgressDialogBoxThread(node, UiText.Џ())
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dfc(), ex.Message)
            Finally
                If node.TreeView Is SourceTreeView Then
                    SourceTreeView.EndUpdate()
                    SourceListView.EndUpdate()
                Else
                    DestinationTreeView.EndUpdate()
                End If
                ' The wait cursor is reset on every path out of the load.
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ShowFolderOptions()
        Dim Folder_Traversal_Perform As String
        Dim Folder_Structure_Perform As String
        Dim RowsSelected As DataGridViewRow
        Try
            'Set The Default Values for FolderTraversal and createRootFolder
            Folder_Traversal_Perform = UiText.cup()
            Folder_Structure_Perform = ""
            'Set The Selected Data to Options Dialog
            If Not DBNull.Value.Equals(Me.ItemsToImportGrid.CurrentRow.Cells(UiText.deo()).Value) Then
                Folder_Traversal_Perform = Me.ItemsToImportGrid.CurrentRow.Cells(UiText.deo()).Value
                ' The structure value is read only when the traversal cell holds a value;
                ' otherwise the empty default stays.
                Folder_Structure_Perform = Me.ItemsToImportGrid.CurrentRow.Cells(UiText.dep()).Value
            End If

            Dim options As ActivityExport.FolderImportDialog
            ' Rows with traversal UiText.deq get the dialog built with False and create-root
            ' unchecked; other rows start from the structure value.
            If String.Equals(Folder_Traversal_Perform, UiText.deq(), StringComparison.InvariantCultureIgnoreCase) Then
                options = New ActivityExport.FolderImportDialog(False)
                options.YesToCreateOption.Checked = False
            Else
                options = New ActivityExport.FolderImportDialog
                If String.Equals(Folder_Structure_Perform, UiText.der(), System.StringComparison.InvariantCultureIgnoreCase) Then
                    options.YesToCreateOption.Checked = True
                Else
                    options.NoToCreateOption.Checked = True
                End If
            End If

            ' Select Case compares case-sensitively, unlike the String.Equals calls here, so a
            ' value matching only when case is ignored falls to Case Else.
            Select Case Folder_Traversal_Perform
                Case UiText.des()
                    options.ImportFullStructureOption.Checked = True
                Case UiText.deq()
                    options.ImportFullStructureOption.Checked = True
                Case UiText.det()
                    options.IgnoreStructureOption.Checked = True
                Case UiText.deu()
                    options.ImportSubFoldersOnlyOption.Checked = True
                Case UiText.dev()
                    options.ImportTopLevelOnlyOption.Checked = True
                Case Else
                    options.DoNotImportFolderContentOption.Checked = True
            End Select

            ' This overrides the create-root choice made above, so the final check state depends
            ' only on whether the structure value equals UiText.der.
            If String.Equals(Folder_Structure_Perform, UiText.der(), System.StringComparison.InvariantCultureIgnoreCase) Then
                options.YesToCreateOption.Checked = True
            Else
                options.YesToCreateOption.Checked = False
            End If

            'To run The Options Dialog As Child Window
            If options.ShowDialog() = DialogResult.OK Then
                ' On OK the chosen options go to every selected row except rows whose traversal is
                ' UiText.deq, which keep their settings.
                For Each RowsSelected In Me.ItemsToImportGrid.Rows
                    If ((RowsSelected.Selected) And (Not (String.Equals(CStr(RowsSelected.Cells(UiText.deo()).Value), UiText.deq(), System.StringComparison.InvariantCultureIgnoreCase)))) Then
                        RowsSelected.Cells(UiText.deo()).Value = options.FolderTraversal
                        RowsSelected.Cells(UiText.dep()).Value = options.CreateRootFolder
                    End If
                Next
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dex(), ex.Message)
        End Try

    End Sub

#End Region

    Private Sub ItemsToImportGrid_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles ItemsToImportGrid.CellPainting
        ' Each cell is painted in full except the focus rectangle, and Handled stops default
        ' painting from drawing it again.
        e.Paint(e.CellBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.Focus)
        e.Handled = True
    End Sub

    Private Sub ItemsToImportGrid_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellClick
        Try
            Dim clickedColumn As DataGridViewColumn = ItemsToImportGrid.Columns(e.ColumnIndex)
            ' Any button column opens the options dialog, which acts on the current row the click
            ' just set.
            If TypeOf clickedColumn Is DataGridViewButtonColumn Then
                Call ShowFolderOptions()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dem(), UiText.den(), ex.Message)
        End Try
    End Sub

    Private Sub GO_Click(sender As Object, e As System.EventArgs) Handles GOButton.Click
        SourceDirectorySubmit()
    End Sub

    Private Sub SourcePathTextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SourcePathTextBox.KeyUp
        If e.KeyCode = Keys.Enter Then
            SourceDirectorySubmit()
        End If
    End Sub

    Private Sub SourceDirectorySubmit()
        Dim listNodes() As TreeNode
        Dim SourceNodes As TreeNode = Nothing
        ' Only a path containing UiText.ded is looked up in the already-loaded nodes under the
        ' network root, as UiText.del plus the typed text.
        If SourcePathTextBox.Text.Contains(UiText.ded()) Then
            listNodes = SourceTreeView.Nodes.Find(UiText.dek(), False)
            Dim pathToCheck As String = String.Concat(UiText.del(), SourcePathTextBox.Text)
            SourceNodes = RecurMyNetWork(listNodes(0), pathToCheck)
        End If
        ' A found node is selected, which loads it; otherwise RefreshSourceListNode resolves the
        ' path as a directory or host path.
        If SourceNodes Is Nothing = False Then
            SourceTreeView.SelectedNode = SourceNodes
        Else
            RefreshSourceListNode()
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search over loaded nodes only, comparing FullPath without regard to case;
    ''' returns the first match or Nothing, and placeholder children are searched too.
    ''' </summary>
    Private Function RecurMyNetWork(ByVal nodetocheck As TreeNode, ByVal pathtoCheck As String)
        Dim nodecol As TreeNodeCollection = nodetocheck.Nodes
        Dim innernode As TreeNode = Nothing
        For Each eachnode As TreeNode In nodecol
            If String.Equals(eachnode.FullPath, pathtoCheck, StringComparison.InvariantCultureIgnoreCase) = True Then
                Return eachnode
            End If
            ' Recursion only enters nodes that have children, so unexpanded parts of the tree are
            ' not reached.
            If eachnode.Nodes.Count > 0 Then
                innernode = RecurMyNetWork(eachnode, pathtoCheck)
            End If
            If innernode Is Nothing = False Then
                Return innernode
            End If
        Next
        Return innernode
    End Function

    Private Sub RefreshSourceListNode()
        ' Both roots are looked up by key; Find returns an empty array if a root is missing, and
        ' indexing it would throw.
        Dim generalNode As TreeNode = SourceTreeView.Nodes.Find(UiText.deb(), False)(0)
        Dim ActivedirectoryNode As TreeNode = SourceTreeView.Nodes.Find(UiText.dec(), False)(0)
        Dim DirectoryExcluded As String = SourcePathTextBox.Text.Trim()
        ' Trailing backslashes are trimmed so the same directory typed with or without one maps to
        ' the same key.
        Dim FullyQualifiedDirectoryName As String = DirectoryExcluded.TrimEnd("\"c)
        If Directory.Exists(FullyQualifiedDirectoryName) Then
            ' The node text is the last segment after UiText.cut; if it ends with UiText.ded,
            ' UiText.cut is appended back to the full name.
            Dim DirectoryAfterCut As String = FullyQualifiedDirectoryName.Substring(FullyQualifiedDirectoryName.LastIndexOf(UiText.cut()) + 1)
            If DirectoryAfterCut.EndsWith(UiText.ded()) Then
                FullyQualifiedDirectoryName = String.Concat(FullyQualifiedDirectoryName, UiText.cut())
            End If
            ' Each directory gets one node under the file-system root, keyed by its full name, so
            ' typing the same path twice reselects it.
            If generalNode.Nodes.ContainsKey(FullyQualifiedDirectoryName) = False Then
                Dim newdrive As TreeNode = generalNode.Nodes.Add(FullyQualifiedDirectoryName, DirectoryAfterCut, UiText.dee(), UiText.dee())
                newdrive.Tag = FullyQualifiedDirectoryName
                generalNode.Expand()
                ' Selecting the new node loads its contents through AfterSelect.
                SourceTreeView.SelectedNode = newdrive
            Else
                Dim selectedTreeNode As TreeNode = generalNode.Nodes.Find(FullyQualifiedDirectoryName, False)(0)
                generalNode.Expand()
                SourceTreeView.SelectedNode = selectedTreeNode
            End If
        Else
            ' A path that is not a local directory but starts with UiText.def is treated as host
            ' and share under the directory root.
            If FullyQualifiedDirectoryName.StartsWith(UiText.def()) Then
                Dim actualDirectoryToBrowse As String = SourcePathTextBox.Text.TrimStart("\"c)
                ActivedirectoryNode.Expand()
                ' The host name is the text before the first UiText.cut; a path without one makes
                ' IndexOf return -1 and Substring throw.
                Dim reQuiredHostName As String = actualDirectoryToBrowse.Substring(0, actualDirectoryToBrowse.IndexOf(UiText.cut()))
                ' Expanding the host node loads its children so the deeper lookup below can find
                ' the full path.
                Dim hostNode As TreeNode = RecurMyNetWork(ActivedirectoryNode, String.Concat(UiText.deg(), reQuiredHostName))
                If hostNode Is Nothing = False Then
                    hostNode.Expand()
                End If
                ' The full path is searched under the directory root with the UiText.deg prefix;
                ' if nothing is loaded for it, an error message is shown instead.
                Dim actualNodeToLoad As TreeNode = RecurMyNetWork(ActivedirectoryNode, String.Concat(UiText.deg(), actualDirectoryToBrowse))
                If actualNodeToLoad Is Nothing = False Then
                    SourceTreeView.SelectedNode = actualNodeToLoad
                Else
                    SourcePathTextBox.Enabled = False
                    MessageBox.Show(String.Concat(UiText.deh(), FullyQualifiedDirectoryName, UiText.dei()), UiText.dej(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SourcePathTextBox.Enabled = True
                End If
            Else
                SourcePathTextBox.Enabled = False
                MessageBox.Show(String.Concat(UiText.deh(), FullyQualifiedDirectoryName, UiText.dei()), UiText.dej(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                SourcePathTextBox.Enabled = True
            End If
        End If
    End Sub

#Region " Inner Public Class comparer "

    ''' <summary>
    ''' Sorts the items of a listview by a column.
    ''' </summary>
    Friend Class ListViewColumnSorter
        Implements IComparer
        ''' <summary>
        ''' Index of the sub item compared; 0 is the item's own text.
        ''' </summary>
        Private columnIndex As Integer
        Private sortType As String
        ' Static fields to sort in reverse order for succesive clicks.
        Private Shared lastColumn As Integer = -1
        ''' <summary>
        ''' Shared by every sorter instance, so direction and last column carry over across clicks
        ''' and across list views.
        ''' </summary>
        Private Shared ascending As Boolean = True

        ''' <summary>
        ''' The parameterless constructor leaves the shared direction state untouched.
        ''' </summary>
        Public Sub New()
            columnIndex = 0
            sortType = UiText.ddx()
        End Sub
        ''' <summary>
        ''' Clicking the same column twice flips the shared direction; a different column resets it
        ''' to ascending.
        ''' </summary>
        Public Sub New(ByVal column As Integer, ByVal sort_order As String)
            columnIndex = column
            sortType = sort_order
            If lastColumn = columnIndex Then
                ascending = Not ascending
            Else
                ascending = True
            End If
            lastColumn = columnIndex
        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim result As Integer = 0
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)
            ' Get the sub items of the designated column.
            Dim sub_item_x As ListViewItem.ListViewSubItem = Nothing
            ' Items with fewer sub items yield Nothing text for that column instead of throwing.
            If columnIndex < item_x.SubItems.Count Then sub_item_x = item_x.SubItems(columnIndex)
            Dim sub_item_y As ListViewItem.ListViewSubItem = Nothing
            If columnIndex < item_y.SubItems.Count Then sub_item_y = item_y.SubItems(columnIndex)
            ' Get the text in the designated column.
            Dim txt_x As String = Nothing
            If Not sub_item_x Is Nothing Then txt_x = sub_item_x.Text
            Dim txt_y As String = Nothing
            If Not sub_item_y Is Nothing Then txt_y = sub_item_y.Text

            ' Compare as indicated by the tag.
            Select Case sortType
                ' Date columns are parsed; Nothing or unparsable text makes the pair compare as
                ' equal.
                Case UiText.ddt()
                    Try
                        Dim dt_x As DateTime = DateTime.Parse(txt_x)
                        Dim dt_y As DateTime = DateTime.Parse(txt_y)
                        result = System.DateTime.Compare(dt_x, dt_y)
                    Catch ar_ex As ArgumentNullException
                        result = 0
                    Catch fe_ex As FormatException
                        result = 0
                    End Try
                Case UiText.ddu()
                    ' The UiText.ddv and UiText.ddw suffixes added by the loaders are removed
                    ' before parsing; Nothing becomes an empty string first.
                    txt_x = If(txt_x, "").Replace(UiText.ddv(), "").Replace(UiText.ddw(), "")
                    txt_y = If(txt_y, "").Replace(UiText.ddv(), "").Replace(UiText.ddw(), "")
                    Dim dbl_x As Double
                    Dim dbl_y As Double
                    ' And runs both TryParse calls; if either value fails to parse, the pair
                    ' counts as equal.
                    If Double.TryParse(txt_x, NumberStyles.Any, CultureInfo.CurrentCulture, dbl_x) And Double.TryParse(txt_y, NumberStyles.Any, CultureInfo.CurrentCulture, dbl_y) Then
                        ' CompareTo orders the values exactly: 1.2 against 1.4 gives a negative
                        ' result.
                        result = dbl_x.CompareTo(dbl_y)
                    Else
                        result = 0
                    End If
                Case Else
                    Dim d1 As Double
                    Dim d2 As Double
                    If Double.TryParse(txt_x, NumberStyles.Any, CultureInfo.CurrentCulture, d1) And Double.TryParse(txt_y, NumberStyles.Any, CultureInfo.CurrentCulture, d2) Then
                        ' Any other tag compares numbers by the sign of their rounded difference:
                        ' 10 against 3 gives 1, but 1.2 against 1.4 rounds -0.2 to 0 and counts as
                        ' equal.
                        result = Math.Sign(Math.Round(d1 - d2))
                    Else
                        ' Text that is not numeric falls back to a culture-sensitive string
                        ' comparison.
                        result = String.Compare(txt_x, txt_y)
                    End If
            End Select
            ' Return the result.
            If ascending Then
                Return result
            Else
                Return -result
            End If
        End Function
    End Class

#End Region

#Region " Interface Implementations "

    ''' <summary>
    ''' Set by the host before showing; Shown, PopulateImages and the task handlers read the import
    ''' items through it.
    ''' </summary>
    Public Property Tasksettings() As ImportModel.ContentSource Implements ImportModel.ITaskSettingsForm.Tasksettings
        Get
            Return Me._taskSettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            Me._taskSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Set by the host before showing; LoadDestinationTreeView needs its request manager.
    ''' </summary>
    Public Property Web As RemoteSiteModel.SiteDataResult Implements ActivityExport.IImportView.Web
        Get
            Return Me._web
        End Get
        Set(ByVal value As RemoteSiteModel.SiteDataResult)
            Me._web = value
        End Set
    End Property

#End Region

#Region "IsDirty"

    ''' <summary>
    ''' IsDirty. If the value is true then the tree views are loaded when the screen is shown,
    ''' after which the value is set to false.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            ' Shown loads both trees only while this is True and then clears it; FormClosed also
            ' clears it.
            Return Me.isDirtyFlag
        End Get
        Set(ByVal value As Boolean)
            Me.isDirtyFlag = value
        End Set
    End Property

#End Region

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' If the Item is selected the update the Count label
    ''' </summary>
    Private Sub SourceListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceListView.SelectedIndexChanged
        Dim selcount As Integer = 0
        Dim Totcount As Integer = 0
        Try
            selcount = SourceListView.SelectedItems.Count
            Totcount = SourceListView.Items.Count
            ' While the list has focus and items are selected, the label shows the selected count
            ' with UiText.dey; otherwise the total with UiText.dez.
            If selcount > 0 And SourceListView.Focused = True Then
                SourceListItemCountLabel.Refresh()
                SourceListItemCountLabel.Text = selcount & UiText.dey()

            Else
                SourceListItemCountLabel.Refresh()
                SourceListItemCountLabel.Text = Totcount & UiText.dez()
            End If
        Catch ex As Exception
            ' On failure the label is blanked rather than left with a stale count.
            SourceListItemCountLabel.Text = String.Empty
        End Try
    End Sub

End Class
End Namespace
