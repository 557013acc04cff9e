' Provides a two-pane import dialog: a local tree of drives, network domains, servers, shares and
' user-added folders, each with a matching detail list, plus a remote tree of the destination site
' and a grid of items queued for import. Selecting a local node removes its lone placeholder child
' if it has one, then RunTask starts a background runner whose ProcessStarted event calls
' PopulateNode, which fills the tree and the list through the Load methods. The grid is bound to
' the content table of dataService's import items. Go, Reload, OK and Cancel run named tasks that
' add items, delete all rows, or accept or reject the table's pending changes. SetWizardContext
' and SetDataService must be called before the form is shown, because Shown reads both services.
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports App.Wizard

Namespace Dialogs
Public Class FileBrowserForm
    Implements SourceModels.ITaskSettingsForm
    Implements ActivityExport.ProjectSettings

#Region " Declarations "

    ''' <summary>
    ''' Orders ItemList rows by one column, choosing the comparison from the sort type that
    ''' ItemList_ColumnClick reads off the column's Tag. cxx compares dates, cxy strips size
    ''' suffixes and compares numbers, and any other type compares numbers when both texts parse and
    ''' text otherwise. lastColumn and ascending are Shared, so the sort direction carries over
    ''' between the fresh comparers created on every header click.
    ''' </summary>
    Friend Class ListItemComparer
        Implements IComparer
        ''' <summary>
        ''' Sets column 0 and the cyb type but leaves the shared lastColumn and ascending untouched,
        ''' so creating this comparer does not flip the direction.
        ''' </summary>
        Sub New()
            columnIndex = 0
            sortType = Strings2.cyb
        End Sub
        Sub New(ByVal column As Integer, ByVal columnSortType As String)
            columnIndex = column
            sortType = columnSortType
            ' Clicking the same header again reverses the order, and clicking a different header
            ' starts ascending. Example: clicks on column 2, then 2, then 0 give ascending,
            ' descending, then ascending, and lastColumn ends at 0.
            If lastColumn = columnIndex Then
                ascending = Not ascending
            Else
                ascending = True
            End If
            lastColumn = columnIndex
        End Sub
        Function Compare(ByVal x As Object, _
                         ByVal y As Object) As Integer Implements IComparer.Compare
            Dim result As Integer = 0
            Dim firstItem As ListViewItem = x
            Dim secondItem As ListViewItem = y

            Dim secondText, firstText As String
            Dim firstSubItem As ListViewItem.ListViewSubItem
            ' An item with fewer subitems than the sort column keeps a Nothing text here, and each
            ' branch below turns that into a tie or an early position.
            If columnIndex < firstItem.SubItems.Count Then
                firstSubItem = firstItem.SubItems(columnIndex)
            End If

            Dim secondSubItem As ListViewItem.ListViewSubItem
            If columnIndex < secondItem.SubItems.Count Then
                secondSubItem = secondItem.SubItems(columnIndex)
            End If

            If (Not firstSubItem Is Nothing) Then
                firstText = firstSubItem.Text
            End If

            If (Not secondSubItem Is Nothing) Then
                secondText = secondSubItem.Text
            End If

            ' The sort types are the Tag values that ConfigureListColumns assigns to each header.
            Select Case sortType
                Case Strings2.cxx
                    Dim firstDate, secondDate As DateTime
                    ' A missing text makes DateTime.Parse raise ArgumentNullException, and an
                    ' unparsable text raises FormatException. Both are caught and treated as
                    ' equal, so such a pair keeps no defined order.
                    Try
                        firstDate = DateTime.Parse(firstText)
                        secondDate = DateTime.Parse(secondText)
                        result = DateTime.Compare(firstDate, secondDate)
                    Catch nullEx As ArgumentNullException
                        result = 0
                    Catch formatEx As FormatException
                        result = 0
                    End Try
                Case Strings2.cxy
                    ' Strips the cxz suffix that LoadFolder appends to file sizes and the cya
                    ' suffix that LoadDrives appends to drive totals, so the bare number can
                    ' parse. A missing text becomes an empty string, which fails to parse and
                    ' yields a tie.
                    firstText = If(firstText, "").Replace(Strings2.cxz, "").Replace(Strings2.cya, "")
                    secondText = If(secondText, "").Replace(Strings2.cxz, "").Replace(Strings2.cya, "")
                    Dim firstSize, secondSize As Double
                    ' And is used instead of AndAlso, so both parses always run and both outputs
                    ' are assigned. If either parse fails, the pair is treated as equal.
                    If Double.TryParse(firstText, NumberStyles.Any, _
                                       CultureInfo.CurrentCulture, firstSize) And _
                        Double.TryParse(secondText, NumberStyles.Any, _
                                        CultureInfo.CurrentCulture, secondSize) Then
                        ' CompareTo orders the values exactly: 2.3 against 2.1 gives a positive
                        ' result.
                        result = firstSize.CompareTo(secondSize)
                    Else
                        result = 0
                    End If
                Case Else
                    Dim firstNumber, secondNumber As Double
                    ' Plain columns compare numerically only when both texts parse as numbers in
                    ' the current culture.
                    If Double.TryParse(firstText, NumberStyles.Any, _
                                       CultureInfo.CurrentCulture, firstNumber) And _
                        Double.TryParse(secondText, NumberStyles.Any, _
                                        CultureInfo.CurrentCulture, secondNumber) Then
                        ' The difference is rounded before its sign is taken. 10 against 3 gives
                        ' Sign(7) = 1, while 2.3 against 2.1 gives Round(0.2) = 0, so those rows
                        ' tie.
                        result = Math.Sign(Math.Round(firstNumber - secondNumber))
                    Else
                        ' Otherwise the texts compare as strings, and a Nothing text sorts before
                        ' any non-null text.
                        result = String.Compare(firstText, secondText)
                    End If
            End Select
            ' The direction is applied last by negating the result, so each branch above only has
            ' to produce ascending order.
            If ascending Then
                Return result
            Else
                Return (-result)
            End If
        End Function
        Private columnIndex As Integer
        ''' <summary>
        ''' Starts at -1 so the first click on any header, including column 0, counts as a new
        ''' column and sorts ascending.
        ''' </summary>
        Private Shared lastColumn As Integer = -1
        Private Shared ascending As Boolean = True
        Private sortType As String
    End Class

    ''' <summary>
    ''' Set in Shown and cleared in FormClosed. SelectNode does nothing while it is False, so tree
    ''' selections made before the form is visible load no content.
    ''' </summary>
    Private formShown As Boolean = False
    ''' <summary>
    ''' Records whether LocalTree or ItemList last had focus; GoButton_Click uses it to decide which
    ''' local selection rules apply.
    ''' </summary>
    Private localTreeFocused As Boolean = False
    ''' <summary>
    ''' Set by SelectNode when it strips a placeholder child and copied by PopulateNode. A node's
    ''' real children are therefore built on the first load after its placeholder is removed.
    ''' </summary>
    Private expandChildren As Boolean = False
    ''' <summary>
    ''' True until the first Shown event builds both trees; cleared there and in FormClosed.
    ''' </summary>
    Private pendingInitialLoad As Boolean = True
    Private selectAllUpdating As Boolean = False

    ''' <summary>
    ''' Replaced by RunTask for each task. The Load methods report status and check for cancellation
    ''' through whichever instance is current.
    ''' </summary>
    Private WithEvents taskRunner As WizardViews.BackgroundTask
    ''' <summary>
    ''' Set through SetDataService. It supplies the credentials and site lists for the remote side
    ''' and the folder lookups in ValidateRemoteUrl.
    ''' </summary>
    Private shareDirectory As DataConnections.DatabaseConnection
    ''' <summary>
    ''' Set through SetWizardContext. Its import items supply the content table bound to ItemGrid,
    ''' and its site supplies the remote root URL and provider.
    ''' </summary>
    Private dataService As SourceModels.WizardContext

    ''' <summary>
    ''' Lets the owner ask for both trees to be rebuilt the next time the form is shown, since
    ''' FormClosed clears the flag.
    ''' </summary>
    Public Property InitialLoadPending As Boolean
        Get
            Return pendingInitialLoad
        End Get
        Set(value As Boolean)
            pendingInitialLoad = value
        End Set
    End Property

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Plain accessors for the two services; Shown reads both, so they must be assigned before the
    ''' form appears.
    ''' </summary>
    Public Function GetDataService() As SourceModels.WizardContext
        Return dataService
    End Function

    Public Sub SetWizardContext(ByVal value As SourceModels.WizardContext)
        dataService = value
    End Sub

    Public Function GetDataService2() As DataConnections.DatabaseConnection
        Return shareDirectory
    End Function

    Public Sub SetDataService(ByVal value As DataConnections.DatabaseConnection)
        shareDirectory = value
    End Sub

    ''' <summary>
    ''' Clearing both flags has two effects: a reopened form skips tree rebuilding unless
    ''' InitialLoadPending is set True again, and tree selections are ignored until Shown runs
    ''' again.
    ''' </summary>
    Private Sub FileBrowserForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        pendingInitialLoad = False
        formShown = False
    End Sub

    Private Sub FileBrowserForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' F5 refreshes the selected node of whichever tree has focus. If neither tree is
            ' focused, nothing happens.
            If e.KeyCode = Keys.F5 Then
                If LocalTree.Focused Then
                    RefreshNode(LocalTree.SelectedNode)
                ElseIf RemoteTree.Focused Then
                    RefreshNode(RemoteTree.SelectedNode)
                End If
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dcs, ex.Message)
        End Try
    End Sub

    Private Sub FileBrowserForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' formShown must be set before PopulateRootNodes runs. Selecting the computer node there
        ' raises AfterSelect, and SelectNode returns early while the flag is False.
        formShown = True
        If pendingInitialLoad Then
            pendingInitialLoad = False

            PopulateRootNodes()
            LoadRemoteTree()
            Me.Refresh()
            Me.Select()
        End If
        ' The grid is rebound on every show and sorted ascending by the cts column, the key that
        ' the move buttons rewrite to reorder rows.
        Cursor.Current = Cursors.WaitCursor
        ItemGrid.AutoGenerateColumns = False
        ItemGrid.DataSource = dataService.GetImportItems.GetContentTable()
        ItemGrid.Sort(ItemGrid.Columns(Strings2.cts), System.ComponentModel.ListSortDirection.Ascending)
        UpdateButtons()
        Cursor.Current = Cursors.Default
        CountLabel.Text = ItemList.Items.Count & Strings2.cyx
    End Sub
    Private Sub LocalTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles LocalTree.AfterExpand
        ' Expanding a node also selects it, so an expansion loads the node through AfterSelect and
        ' SelectNode. A node that is already selected is left alone and not reloaded.
        If e.Node IsNot LocalTree.SelectedNode Then
            LocalTree.SelectedNode = e.Node
        End If

    End Sub
    ''' <summary>
    ''' SelectNode starts the background load, and the label then shows the list's item count.
    ''' </summary>
    Private Sub LocalTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles LocalTree.AfterSelect
        SelectNode(e.Node)
        CountLabel.Text = ItemList.Items.Count & Strings2.cyx
    End Sub
    Private Sub ItemList_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ItemList.ColumnClick
        Dim columnSortType As String
        ' The column's Tag holds the sort type set by ConfigureListColumns; a missing or empty Tag
        ' falls back to cyb. Assigning ListViewItemSorter makes the ListView sort at once with the
        ' new comparer.
        If ItemList.Columns(e.Column).Tag IsNot Nothing AndAlso ItemList.Columns(e.Column).Tag.ToString <> "" Then
            columnSortType = ItemList.Columns(e.Column).Tag.ToString

        Else
            columnSortType = Strings2.cyb
        End If
        ItemList.ListViewItemSorter = New ListItemComparer(e.Column, columnSortType)
    End Sub
    Private Sub ItemList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ItemList.KeyUp

        Try

            ' Enter opens the focused list item by selecting the child node with the same text
            ' under the current tree node, which reloads the list. List items and child nodes are
            ' built from the same names.
            If e.KeyCode = Keys.Enter Then
                If ItemList.FocusedItem IsNot Nothing Then
                    Dim itemText As String = ItemList.FocusedItem.Text
                    ' With no selected tree node this line throws, and the Catch below logs the
                    ' error.
                    For Each childNode As System.Windows.Forms.TreeNode In LocalTree.SelectedNode.Nodes
                        If childNode.Text = itemText Then
                            LocalTree.SelectedNode = childNode
                            Exit For
                        End If
                    Next
                End If

            ElseIf e.KeyCode = Keys.Back Then
                If LocalTree.SelectedNode IsNot Nothing Then
                    Dim parentNode As TreeNode = LocalTree.SelectedNode.Parent
                    If parentNode IsNot Nothing Then
                        LocalTree.SelectedNode = parentNode
                    End If

                End If
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dcr, ex.Message)

        End Try

    End Sub
    Private Sub ItemList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ItemList.MouseDoubleClick
        ' Only a left double-click on an actual item navigates; clicks on empty space return
        ' early.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return
        Dim hitInfo As ListViewHitTestInfo = ItemList.HitTest(e.Location)
        If IsNothing(hitInfo) Then Return
        If IsNothing(hitInfo.Item) Then Return

        ' Uses the same text match as the Enter key: the first child whose text equals the clicked
        ' item's text becomes the selected node.
        For Each childNode As System.Windows.Forms.TreeNode In LocalTree.SelectedNode.Nodes
            If childNode.Text = hitInfo.Item.Text Then
                LocalTree.SelectedNode = childNode
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Together with ItemList_GotFocus, this records which local control the user worked in last.
    ''' The flag is not reset when focus moves to another control.
    ''' </summary>
    Private Sub LocalTree_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocalTree.GotFocus
        localTreeFocused = True
    End Sub
    Private Sub ItemList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemList.GotFocus
        localTreeFocused = False

    End Sub
    Private Sub RemoteTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles RemoteTree.AfterExpand
    End Sub
    Private Sub RemoteTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles RemoteTree.AfterSelect
        ' The remote node's full URL goes into NameTextBox, and GoButton_Click compares the two to
        ' detect an unchanged destination.
        NameTextBox.Text = CType(e.Node, DestinationTrees.RemoteTreeNode).GetFullUrl
    End Sub
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Commits the bound table's pending changes through the background task.
        RunTask(Nothing, Strings2.czg)
    End Sub
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' The grid is unbound before the table's changes are rejected.
        ItemGrid.DataSource = Nothing
        RunTask(Nothing, Strings2.czi)
    End Sub
    Private Sub AddSelectedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSelectedButton.Click
        ' Checked rows are gathered first, so the removal loop does not enumerate ItemGrid.Rows
        ' while items are being removed. Cells 2 and 3 supply the two values that RemoveItem
        ' receives.
        Dim checkedRows As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In ItemGrid.Rows
            If row.Cells(0).Value = True Then
                checkedRows.Add(row)
            End If
        Next
        For Each checkedRow As DataGridViewRow In checkedRows
            dataService.GetImportItems.RemoveItem(CStr(checkedRow.Cells.Item(2).Value), CStr(checkedRow.Cells.Item(3).Value))

        Next
        UpdateSelectAllCheckBox()
    End Sub
    Private Sub ReloadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReloadButton.Click
        ' The czf task deletes every row of the content table. The table is then rebound and
        ' re-sorted by cts, and the select-all box is cleared.
        RunTask(Nothing, Strings2.czf)
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        ItemGrid.AutoGenerateColumns = False
        ItemGrid.DataSource = dataService.GetImportItems.GetContentTable()
        ItemGrid.Sort(ItemGrid.Columns(Strings2.cts), System.ComponentModel.ListSortDirection.Ascending)
        UpdateButtons()
        Cursor.Current = Cursors.Default
        SelectAllCheckBox.Checked = False
    End Sub
    ''' <summary>
    ''' Swaps the cts sort keys of the current row and the row above it. Example: rows at indices 3
    ''' and 4 with keys 7 and 9, with the current row at 4, end up with keys 9 and 7.
    ''' </summary>
    Private Sub MoveUpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemGrid.CurrentRow
            ' At the first row this asks for index -1 and throws; the error is logged.
            ' UpdateButtons keeps Move Up disabled at that position.
            Dim otherRow As DataGridViewRow = ItemGrid.Rows(currentRow.Index - 1)
            Dim targetIndex As Integer = otherRow.Index
            Dim sortKey As Double = currentRow.Cells(Strings2.cts).Value
            currentRow.Cells(Strings2.cts).Value = otherRow.Cells(Strings2.cts).Value
            otherRow.Cells(Strings2.cts).Value = sortKey
            ' The row at the neighbour's former index is read again, so the current cell lands on
            ' whatever row now occupies that position.
            otherRow = ItemGrid.Rows(targetIndex)
            ItemGrid.CurrentCell = otherRow.Cells(Strings2.dcm)

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dcq, ex.Message)
        Finally
            UpdateButtons()
        End Try
    End Sub
    ''' <summary>
    ''' Gives the current row a key one below the first row's key and re-sorts. Example: with keys
    ''' 1, 2, 3 and the current row keyed 3, that row becomes 0 and sorts first, and row 0, the
    ''' moved row, receives the current cell.
    ''' </summary>
    Private Sub MoveToTopButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveToTopButton.Click
        Try

            Dim currentRow As DataGridViewRow = ItemGrid.CurrentRow
            Dim firstRow As DataGridViewRow = ItemGrid.Rows(0)
            Dim targetIndex As Integer = firstRow.Index
            currentRow.Cells(Strings2.cts).Value = firstRow.Cells(Strings2.cts).Value - 1
            ItemGrid.Sort(ItemGrid.Columns(Strings2.cts), System.ComponentModel.ListSortDirection.Ascending)
            firstRow = ItemGrid.Rows(targetIndex)
            ItemGrid.CurrentCell = firstRow.Cells(Strings2.dcm)

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dcp, ex.Message)
        Finally
            UpdateButtons()
        End Try
    End Sub
    ''' <summary>
    ''' Gives the current row a key one above the last row's key, re-sorts, then puts the current
    ''' cell on the last index. Example: with keys 1, 2, 3 and the current row keyed 1, that row
    ''' becomes 4 and moves to index 2.
    ''' </summary>
    Private Sub MoveToBottomButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveToBottomButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemGrid.CurrentRow
            Dim lastRow As DataGridViewRow = ItemGrid.Rows(ItemGrid.Rows.Count - 1)
            Dim targetIndex As Integer = lastRow.Index
            currentRow.Cells(Strings2.cts).Value = lastRow.Cells(Strings2.cts).Value + 1
            ItemGrid.Sort(ItemGrid.Columns(Strings2.cts), System.ComponentModel.ListSortDirection.Ascending)
            lastRow = ItemGrid.Rows(targetIndex)
            ItemGrid.CurrentCell = lastRow.Cells(Strings2.dcm)

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dco, ex.Message)
        Finally
            UpdateButtons()
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of MoveUpButton_Click, using the row below. On the last row, the index equals
    ''' Rows.Count and the lookup throws, which is logged.
    ''' </summary>
    Private Sub MoveDownButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemGrid.CurrentRow
            Dim otherRow As DataGridViewRow = ItemGrid.Rows(currentRow.Index + 1)
            Dim targetIndex As Integer = otherRow.Index
            Dim sortKey As Double = currentRow.Cells(Strings2.cts).Value
            currentRow.Cells(Strings2.cts).Value = otherRow.Cells(Strings2.cts).Value
            otherRow.Cells(Strings2.cts).Value = sortKey
            otherRow = ItemGrid.Rows(targetIndex)
            ItemGrid.CurrentCell = otherRow.Cells(Strings2.dcm)

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.dcn, ex.Message)
        Finally
            UpdateButtons()
        End Try
    End Sub
    Private Sub GoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoButton.Click
        ' The remote destination is whatever node is selected in RemoteTree, regardless of which
        ' control has focus.
        Dim remoteNode As DestinationTrees.RemoteTreeNode = Nothing
        If RemoteTree.SelectedNode IsNot Nothing Then
            remoteNode = CType(RemoteTree.SelectedNode, DestinationTrees.RemoteTreeNode)
        End If

        ' The checks run in order, and the first match wins. With the tree focused, a selected
        ' node with an empty Tag is refused with dck. PopulateRootNodes, LoadDomains and
        ' LoadServers give that empty Tag to roots, domains and servers.
        If localTreeFocused AndAlso LocalTree.SelectedNode IsNot Nothing AndAlso LocalTree.SelectedNode.Tag IsNot Nothing AndAlso LocalTree.SelectedNode.Tag = "" Then
            MessageBox.Show(Strings2.dck, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not localTreeFocused AndAlso LocalTree.SelectedNode IsNot Nothing AndAlso _
            (LocalTree.SelectedNode.ImageKey = Strings2.dcd Or LocalTree.SelectedNode.ImageKey = Strings2.dbr) Then
            ' With the list focused, the tree selection is refused when it is the network root
            ' (dcd) or a domain (dbr). In those cases the list holds domains or servers.
            MessageBox.Show(Strings2.dck, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf remoteNode Is Nothing Then
            ' Reached when no remote node is selected.
            MessageBox.Show(Strings2.dcl, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf String.Compare(remoteNode.GetFullUrl.Trim, NameTextBox.Text.Trim, True, CultureInfo.InvariantCulture) = 0 AndAlso Not (CInt( _
                    remoteNode.NodeType) = 256 Or CInt(remoteNode.NodeType) = 128) Then
            ' Refused when NameTextBox still matches the selected node's URL, ignoring case and
            ' surrounding spaces, unless the node's NodeType is 256 or 128.
            MessageBox.Show(Strings2.dcl, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' All checks passed. The cze task adds the chosen items, then the grid is rebound and
            ' re-sorted so the new rows appear in cts order.
            RunTask(Nothing, Strings2.cze)
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            ItemGrid.AutoGenerateColumns = False
            ItemGrid.DataSource = dataService.GetImportItems.GetContentTable()
            ItemGrid.Sort(ItemGrid.Columns(Strings2.cts), System.ComponentModel.ListSortDirection.Ascending)
            UpdateButtons()
            Cursor.Current = Cursors.Default
        End If
    End Sub
    Private Sub ItemGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemGrid.SelectionChanged
        ' The move buttons depend on the current row's position, so they are recomputed whenever
        ' the selection moves.
        UpdateButtons()
        AddSelectedButton.Enabled = HasCheckedRows()
    End Sub

    ''' <summary>
    ''' Adds an icon to FolderImages under the given key, then disposes the icon passed in, so
    ''' callers must not use it afterwards. When GetFileIcon returned Nothing, the system
    ''' application icon is stored instead. Failures are logged together with the key.
    ''' </summary>
    Private Sub AddFileIcon(ByVal key As String, ByVal icon As System.Drawing.Icon)
        Try
            If icon IsNot Nothing Then
                FolderImages.Images.Add(key, icon)
                icon.Dispose()
            Else
                FolderImages.Images.Add(key, System.Drawing.SystemIcons.Application)
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dcj, key, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the three roots, each keyed by its image key so BrowseLocationButton_Click can find
    ''' the custom root by key. All three get an empty Tag. The computer and network roots also get
    ''' a placeholder child with image key cyy, so SelectNode strips it and triggers their first
    ''' real load.
    ''' </summary>
    Private Sub PopulateRootNodes()
        LocalTree.Nodes.Clear()

        ' The computer icon is looked up from czc followed by this machine's name; the custom root
        ' gets the fallback application icon.
        AddFileIcon(Strings2.dcc, GetFileIcon(Strings2.czc & My.Computer.Name))

        AddFileIcon(Strings2.cyc, Nothing)
        Dim computerNode As TreeNode = LocalTree.Nodes.Add(Strings2.dcc, Strings2.czq, Strings2.dcc, Strings2.dcc)
        computerNode.Tag = ""
        Dim networkNode As TreeNode = LocalTree.Nodes.Add(Strings2.dcd, Strings2.czr, Strings2.dcd, Strings2.dcd)
        networkNode.Tag = ""
        Dim customNode As TreeNode = LocalTree.Nodes.Add(Strings2.cyc, Strings2.daw, Strings2.cyc, Strings2.cyc)
        customNode.Tag = ""
        computerNode.Nodes.Add(Strings2.dcf, Strings2.dcg, Strings2.cyy)
        networkNode.Nodes.Add(Strings2.dch, Strings2.dci, Strings2.cyy)
        ' Selecting the computer node raises AfterSelect, which loads the drive list through
        ' SelectNode.
        LocalTree.SelectedNode = computerNode
        computerNode.Expand()
    End Sub
    ''' <summary>
    ''' Runs from TaskRunner_Completed for the Ф task. The node's image key decides what gets
    ''' loaded: drives for the computer root, domains for the network root, servers for a domain,
    ''' shares for a server, the root folder for a drive key, and a folder path rebuilt from the
    ''' node for anything else.
    ''' </summary>
    Private Sub PopulateNode(ByVal node As TreeNode)
        Dim addChildNodes As Boolean = False
        ' Child nodes are created only when SelectNode has just removed this node's placeholder.
        addChildNodes = expandChildren
        Dim folderPath As String
        Select Case node.ImageKey
            Case Strings2.dcc
                LoadDrives(node, addChildNodes, ItemList)
            Case Strings2.dcd
                LoadDomains(node, addChildNodes, ItemList)
            Case Strings2.cyc
                Return
            Case Strings2.dbr
                LoadServers(node, addChildNodes, ItemList)
            Case Strings2.dbm
                LoadShares(node, addChildNodes, ItemList)
            Case Strings2.czt, Strings2.czu, Strings2.czv, Strings2.czw, Strings2.czx
                ' Drive nodes carry the drive's full name in Tag. A drive that is not ready shows
                ' a warning and leaves the list empty instead of being read.
                Dim drive As System.IO.DriveInfo = New System.IO.DriveInfo(CStr(node.Tag))
                If drive.IsReady Then
                    LoadFolder(drive.Name, node, ItemList, addChildNodes)
                Else
                    MessageBox.Show(String.Format(Strings2.dce, node.Tag), Me.Text, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    If Not IsNothing(ItemList) Then ItemList.Clear()
                End If

            Case Else
                ' For ordinary folders, the path is rebuilt from the tree path. Under the computer
                ' root, the root label prefix is cut off. Under the network root, the prefix is
                ' cut off and czc is placed before the part from the first cqn separator onward.
                folderPath = node.FullPath
                If folderPath.StartsWith(Strings2.czq) Then
                    folderPath = folderPath.Substring(Strings2.cza.Length)
                ElseIf folderPath.StartsWith(Strings2.czr) Then
                    folderPath = folderPath.Substring(Strings2.czb.Length)
                    folderPath = Strings2.czc & folderPath.Substring(folderPath.IndexOf(Strings2.cqn))
                ElseIf folderPath.StartsWith(Strings2.daw) Then
                    ' Folders under the custom root carry their real path in Tag and have no
                    ' placeholder, so child creation is forced on every load.
                    folderPath = CStr(node.Tag)
                    addChildNodes = True
                End If
                LoadFolder(folderPath, node, ItemList, addChildNodes)
        End Select

    End Sub
    ''' <summary>
    ''' Fills the computer root with one node per drive, and fills the list with each drive's name,
    ''' image key, total size and free space. Tree nodes are added only when child creation was
    ''' requested and the parent has no children yet, so repeated loads refresh only the list.
    ''' </summary>
    Private Sub LoadDrives(ByVal parentNode As System.Windows.Forms.TreeNode, ByVal addChildNodes As Boolean, ByVal targetList As ListView)
        Dim isEmpty As Boolean = False
        Dim item As System.Windows.Forms.ListViewItem
        Dim driveNode As TreeNode


        Dim imageKey, driveName As String
        imageKey = ""
        driveName = ""

        taskRunner.ShowStatusText(Strings2.dbv)

        If parentNode.GetNodeCount(False) = 0 Then
            isEmpty = True
        End If

        If Not IsNothing(targetList) Then
            targetList.Items.Clear()
            ConfigureListColumns(4, targetList, True, True)
        End If

        Dim drives() As System.IO.DriveInfo = Nothing
        Try
            drives = System.IO.DriveInfo.GetDrives()
            For Each drive As System.IO.DriveInfo In drives
                Try
                    ' Each DriveType value maps to the image key used for both the tree node and
                    ' the list item.
                    Select Case drive.DriveType
                        Case DriveType.Unknown, DriveType.NoRootDirectory
                            imageKey = Strings2.czt
                        Case DriveType.Removable
                            imageKey = Strings2.czu
                        Case DriveType.Fixed
                            imageKey = Strings2.czv
                        Case DriveType.Network
                            imageKey = Strings2.czw
                        Case DriveType.CDRom
                            imageKey = Strings2.czx
                        Case DriveType.Ram
                            imageKey = Strings2.dbw
                    End Select
                    driveName = drive.Name

                    ' Only the first drive of each type fetches an icon; later drives of that type
                    ' reuse the stored key.
                    If Not FolderImages.Images.ContainsKey(imageKey) Then
                        AddFileIcon(imageKey, GetFileIcon(driveName))
                    End If
                    ' Only the displayed name loses its trailing cqn separator. The node and list
                    ' item Tags keep drive.Name unchanged, and PopulateNode builds its DriveInfo
                    ' from that Tag.
                    If driveName.EndsWith(Strings2.cqn) Then
                        driveName = driveName.Substring(0, driveName.Length - 1)
                    End If
                    If addChildNodes And isEmpty Then
                        driveNode = New TreeNode(driveName)
                        driveNode.ImageKey = imageKey
                        driveNode.SelectedImageKey = imageKey
                        driveNode.Tag = drive.Name
                        ' A placeholder child with image key cyy marks the drive as not yet
                        ' loaded, so selecting it later makes SelectNode request child creation.
                        driveNode.Nodes.Add(Nothing, Strings2.dbg, Strings2.cyy, Strings2.cyy)

                        ' Tree changes go through LocalTree.Invoke, so they run on the thread that
                        ' owns the control.
                        LocalTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), driveNode)
                    End If

                    If Not IsNothing(targetList) Then
                        item = New ListViewItem(driveName)
                        item.ImageKey = imageKey
                        item.Tag = drive.Name
                        item.SubItems.Add(imageKey)
                        If Err.Number <> 0 Then
                            item.SubItems.Add(Strings2.dbx)
                        End If
                        ' Bytes to GiB by 1024³ = 1073741824. A 500107862016-byte drive gives
                        ' about 465.76 before formatting, plus the suffix ListItemComparer strips
                        ' when sorting. A drive that is not ready shows Strings2.ctj instead.
                        item.SubItems.Add(If(drive.IsReady, Format(drive.TotalSize / 1073741824, Strings2.dby) & Strings2.cya, Strings2.ctj))
                        If Err.Number <> 0 Then
                            item.SubItems.Add(Strings2.ctj)
                        End If
                        ' Free space uses the same 1073741824 divisor as the total, but with the
                        ' dbz format and no suffix.
                        item.SubItems.Add(If(drive.IsReady, Format(drive.AvailableFreeSpace / 1073741824, Strings2.dbz), Strings2.ctj))
                        If Err.Number <> 0 Then
                            item.SubItems.Add(Strings2.ctj)
                        End If

                        ItemList.Items.Add(item)
                    End If

                Catch ex As Exception
                    LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                        Strings2.cyk, Strings2.dca, ex.Message)
                End Try
            Next
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dcb, ex.Message)
        Finally
            drives = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists the domains that GetDomains returns under the network root. A non-zero result is
    ''' logged and nothing is listed. An exception for one domain is logged, and the loop continues
    ''' with the next.
    ''' </summary>
    Private Sub LoadDomains(ByVal parentNode As System.Windows.Forms.TreeNode, ByVal addChildNodes As Boolean, ByVal targetList As ListView)
        Dim isEmpty As Boolean = False
        Dim domainCount As Integer
        Dim addedCount As Integer
        Dim item As System.Windows.Forms.ListViewItem
        Dim domainNode As TreeNode
        Dim domains() As String = New String() {}
        Dim netUtil As Pelvera.Utilities.Network

        Dim result As Long = 0
        addedCount = 0
        domainCount = 0
        taskRunner.ShowStatusText(Strings2.dbq)
        If parentNode.GetNodeCount(False) = 0 Then
            isEmpty = True
        End If

        If Not IsNothing(targetList) Then
            targetList.Items.Clear()
            ConfigureListColumns(2, targetList, False, True)
        End If

        Try
            netUtil = New Pelvera.Utilities.Network()
            result = netUtil.GetDomains(domains)
            If result = 0 Then
                addedCount = 0
                domainCount = domains.Length
                For Each domainName As String In domains
                    Try
                        If addChildNodes And isEmpty Then
                            domainNode = New TreeNode(domainName)
                            domainNode.ImageKey = Strings2.dbr
                            domainNode.SelectedImageKey = Strings2.dbr
                            ' Domain nodes get an empty Tag, which GoButton_Click refuses as a
                            ' source.
                            domainNode.Tag = ""

                            domainNode.Nodes.Add(Nothing, Strings2.dbl, Strings2.cyy, Strings2.cyy)

                            addedCount += 1

                            ' Progress is addedCount out of domainCount as a percentage: the third
                            ' of four domains reports 75.
                            taskRunner.ShowStatusText(Strings2.dbs & TextUtilities.FilterQuoter.Quotes(domainName) & Strings2.csv, CInt((addedCount / domainCount) * 100))

                            LocalTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), domainNode)
                        End If
                        If Not IsNothing(targetList) Then
                            item = targetList.Items.Add(domainName, Strings2.dbr)
                            item.Tag = ""
                        End If

                    Catch ex As Exception
                        LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                            Strings2.cyk, Strings2.dbt, Strings2.dbu, ex.Message)
                    End Try
                Next
            Else
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dbt, Strings2.dbk, result)
            End If

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dbt, ex.Message)
        Finally
            netUtil = Nothing
            domains = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists the servers of the domain named by the parent node's text, following the same rules as
    ''' LoadDomains. A status of 0 means success, tree nodes are built only on a first load, and
    ''' list items are built every time.
    ''' </summary>
    Private Sub LoadServers(ByVal parentNode As System.Windows.Forms.TreeNode, ByVal addChildNodes As Boolean, ByVal targetList As ListView)
        Dim isEmpty As Boolean = False
        Dim netUtil As Pelvera.Utilities.Network
        Dim serverCount, addedCount As Integer
        Dim item As System.Windows.Forms.ListViewItem
        Dim serverNode As TreeNode
        Dim servers() As String = New String() {}
        addedCount = 0
        serverCount = 0
        taskRunner.ShowStatusText(Strings2.dbl)

        If parentNode.GetNodeCount(False) = 0 Then
            isEmpty = True
        End If

        If Not IsNothing(targetList) Then
            targetList.Items.Clear()
            ConfigureListColumns(2, targetList, False, True)
        End If

        Try
            netUtil = New Pelvera.Utilities.Network()
            Dim result As Integer = netUtil.GetServersInDomain(parentNode.Text, servers)
            If result = 0 Then
                addedCount = 0
                serverCount = servers.Length
                For Each serverName As String In servers
                    Try
                        ' All servers share one image key, so the icon comes from the first server
                        ' for which the lookup runs.
                        If Not FolderImages.Images.ContainsKey(Strings2.dbm) Then
                            AddFileIcon(Strings2.dbm, GetFileIcon(Strings2.czc & serverName))
                        End If
                        If addChildNodes And isEmpty Then

                            serverNode = New TreeNode(serverName)
                            serverNode.ImageKey = Strings2.dbm
                            serverNode.SelectedImageKey = Strings2.dbm
                            serverNode.Tag = ""
                            serverNode.Nodes.Add(Nothing, Strings2.dbd, Strings2.cyy, Strings2.cyy)

                            addedCount += 1
                            taskRunner.ShowStatusText(Strings2.dbn & TextUtilities.FilterQuoter.Quotes(serverName) & Strings2.csv, CInt((addedCount / serverCount) * 100))
                            LocalTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), serverNode)
                        End If
                        If Not IsNothing(targetList) Then
                            item = targetList.Items.Add(serverName, Strings2.dbm)
                            item.Tag = ""
                        End If
                    Catch ex As Exception
                        LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                            Strings2.cyk, Strings2.dbo, Strings2.dbp, ex.Message)
                    End Try
                Next
            Else
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dbo, Strings2.dbk, result)
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dbo, ex.Message)
        Finally
            netUtil = Nothing
            servers = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists the shares of the server named by the parent node's text. Each share node and list
    ''' item carries dbf, formatted with the server and share names, in its Tag.
    ''' </summary>
    Private Sub LoadShares(ByVal parentNode As System.Windows.Forms.TreeNode, ByVal addChildNodes As Boolean, ByVal targetList As ListView)
        Dim isEmpty As Boolean = False
        Dim netUtil As Pelvera.Utilities.Network
        Dim shareCount, addedCount As Integer
        Dim item As System.Windows.Forms.ListViewItem
        Dim shareNode As TreeNode
        Dim shares() As String = New String() {}
        addedCount = 0
        shareCount = 0
        taskRunner.ShowStatusText(Strings2.dbd)
        If parentNode.GetNodeCount(False) = 0 Then
            isEmpty = True
        End If

        If Not IsNothing(targetList) Then
            targetList.Items.Clear()
            ConfigureListColumns(2, targetList, False, True)
        End If

        Try
            netUtil = New Pelvera.Utilities.Network()
            Dim result As Integer = netUtil.GetSharesInServer(parentNode.Text, CType(1, Pelvera.Utilities.Network.ShareFolderType), shares)
            If result = 0 Then
                addedCount = 0
                shareCount = shares.Length
                For Each shareName As String In shares
                    Try
                        ' The shared dbe icon is fetched once, from the first share's formatted
                        ' path.
                        If Not FolderImages.Images.ContainsKey(Strings2.dbe) Then
                            AddFileIcon(Strings2.dbe, GetFileIcon(String.Format(Strings2.dbf, parentNode.Text, shareName)))
                        End If
                        If addChildNodes And isEmpty Then

                            shareNode = New TreeNode(shareName)
                            shareNode.ImageKey = Strings2.dbe
                            shareNode.SelectedImageKey = Strings2.dbe
                            shareNode.Tag = String.Format(Strings2.dbf, parentNode.Text, shareName)
                            shareNode.Nodes.Add(Nothing, Strings2.dbg, Strings2.cyy, Strings2.cyy)


                            addedCount += 1
                            taskRunner.ShowStatusText(Strings2.dbh & TextUtilities.FilterQuoter.Quotes(shareName) & Strings2.csv, CInt((addedCount / shareCount) * 100))
                            LocalTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), shareNode)
                        End If
                        If Not IsNothing(targetList) Then
                            item = targetList.Items.Add(shareName, Strings2.dbe)
                            item.Tag = String.Format(Strings2.dbf, parentNode.Text, shareName)
                        End If

                    Catch ex As Exception
                        LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                            Strings2.cyk, Strings2.dbi, ex.Message)
                    End Try
                Next
            Else
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dbj, Strings2.dbk, result)

            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dbj, ex.Message)
        Finally
            netUtil = Nothing
            shares = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lists the subfolders and then the files of folderPath, skipping entries with the System
    ''' attribute. When addChildNodes holds, it also rebuilds the parent's child nodes. Each
    ''' subfolder node gets a placeholder so it can load on its own later, and the runner is checked
    ''' for cancellation after every entry.
    ''' </summary>
    Private Sub LoadFolder(ByVal folderPath As String, ByVal parentNode As System.Windows.Forms.TreeNode, ByVal targetList As ListView, _
        ByVal addChildNodes As Boolean)
        Dim directories() As String = Nothing
        Dim dirInfo As System.IO.DirectoryInfo
        Dim files() As String = Nothing
        Dim item As System.Windows.Forms.ListViewItem
        Dim folderNode As System.Windows.Forms.TreeNode

        Dim totalCount As Integer
        Dim processedCount As Integer = 0
        totalCount = 0
        Try
            taskRunner.__nf0af8cc65dc0498c2851cd99(False)
            ' The custom root itself never gets folder children from here.
            addChildNodes = addChildNodes And Not (parentNode.Text = Strings2.daw)
            If addChildNodes Then
                ' Existing children are cleared before rebuilding, so loading the same node twice
                ' does not duplicate them.
                LocalTree.Invoke(New ClearNodesDelegate(AddressOf parentNode.Nodes.Clear))
            End If
            If Not IsNothing(targetList) Then
                ConfigureListColumns(4, targetList, False, True)
                targetList.Items.Clear()
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dax, ex.Message)
        End Try

        Try

            ' If either call fails, both arrays are discarded and nothing is listed, although the
            ' list has already been cleared above.
            directories = System.IO.Directory.GetDirectories(folderPath)
            files = System.IO.Directory.GetFiles(folderPath)
            processedCount = 0
            ' Progress counts files and folders together. With 3 folders and 7 files the total is
            ' 10, so the fifth entry reports 50.
            totalCount = files.Length + directories.Length
        Catch ex As Exception
            processedCount = 0
            totalCount = 0
            directories = Nothing
            files = Nothing
        End Try
        If Not directories Is Nothing Then
            Try
                taskRunner.__nf0af8cc65dc0498c2851cd99(True)
                For Each directoryPath As String In directories
                    Try
                        dirInfo = New System.IO.DirectoryInfo(directoryPath)
                        If (dirInfo.Attributes And System.IO.FileAttributes.System) <> 0 Then
                        Else
                            If addChildNodes Then

                                folderNode = New TreeNode(dirInfo.Name)
                                folderNode.ImageKey = Strings2.cye
                                folderNode.SelectedImageKey = Strings2.cye
                                folderNode.Tag = dirInfo.FullName
                                folderNode.Nodes.Add(dirInfo.FullName, Strings2.day, Strings2.cyy, Strings2.cyy)
                                processedCount += 1
                                ' Folders advance the progress count only when tree nodes are
                                ' being built; files always advance it.
                                taskRunner.ShowStatusText(Strings2.dam, CInt((processedCount / totalCount) * 100))

                                LocalTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), folderNode)
                            End If
                            If Not IsNothing(targetList) Then
                                item = targetList.Items.Add(dirInfo.Name, Strings2.cye)
                                item.Tag = dirInfo.FullName
                                ' Folders show an empty size, the czy type text and their last
                                ' write time.
                                item.SubItems.AddRange(New String() {"", Strings2.czy, CStr(dirInfo.LastWriteTime)})
                            End If
                        End If
                        dirInfo = Nothing
                    Catch ex As Exception
                        LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                                Strings2.cyk, Strings2.dax, ex.Message)
                    End Try
                    If taskRunner.CancelRequested() Then Exit For
                Next
            Catch ex As Exception
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dax, ex.Message)
            End Try
        End If


        If Not targetList Is Nothing AndAlso Not files Is Nothing Then
            Try
                Dim fileInfo As System.IO.FileInfo
                For Each filePath As String In files
                    Try
                        fileInfo = New System.IO.FileInfo(filePath)
                        If (fileInfo.Attributes And System.IO.FileAttributes.System) = 0 Then

                            Dim extension As String = fileInfo.Extension
                            Dim fileSize As Long = fileInfo.Length
                            ' Sizes are shown in KB with a floor of 1 KB. A 300-byte file is
                            ' counted as 1024 bytes and divides to 1 before the dbb format and the
                            ' cxz suffix are applied; 5120 bytes divide to 5.
                            If fileSize < 1024 Then fileSize = 1024
                            ' Files whose lower-cased extension equals daz use their full path as
                            ' the image key, so each such file gets its own icon. All other files
                            ' share one icon per extension.
                            If extension.ToLower = Strings2.daz Then
                                extension = fileInfo.FullName
                            End If
                            If Not FolderImages.Images.ContainsKey(extension) Then
                                AddFileIcon(extension, GetFileIcon(fileInfo.FullName))
                            End If
                            processedCount += 1
                            taskRunner.ShowStatusText(Strings2.dba, CInt((processedCount / totalCount) * 100))

                            item = targetList.Items.Add(fileInfo.Name, extension)
                            item.Tag = fileInfo.FullName
                            item.SubItems.AddRange(New String() {Format(fileSize / 1024, Strings2.dbb) & Strings2.cxz, _
                                    GetFileType(fileInfo.FullName), CStr(fileInfo.LastWriteTime)})
                        End If

                    Catch ex As Exception
                        LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                            Strings2.cyk, Strings2.dbc, ex.Message)

                    Finally
                        fileInfo = Nothing
                    End Try

                    ' Cancellation stops after the current file; entries already added stay in the
                    ' list.
                    If taskRunner.CancelRequested() Then Exit For
                Next
            Catch ex As Exception
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dax, ex.Message)
            Finally
                directories = Nothing
                files = Nothing
            End Try
        End If
        taskRunner.__nf0af8cc65dc0498c2851cd99(False)
    End Sub

    ''' <summary>
    ''' Builds a client connection from shareDirectory's credentials and the site provider of
    ''' dataService, points RemoteTree at the trimmed site URL, loads the tree and expands its root.
    ''' Any failure is logged and not rethrown.
    ''' </summary>
    Private Sub LoadRemoteTree()
        Try
            Dim connection As ConnectionTypes.ClientConnection = New ConnectionTypes.ClientConnection( _
                    shareDirectory.Credentials, ActivityExport.bs.ble, dataService.GetSite.GetProvider, Nothing)


            RemoteTree.SetConnection(connection)
            RemoteTree.SetRootUrl(dataService.GetSite.GetUrl.Trim)
            RemoteTree.LoadTree()
            RemoteTree.Select()
            ExpandRemoteRoot(RemoteTree)
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dav, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Expands the first root node. An empty tree makes Nodes.Item(0) throw, which is logged.
    ''' </summary>
    Private Sub ExpandRemoteRoot(ByVal treeView As DestinationTrees.RemoteTreeView)
        If treeView IsNot Nothing Then
            Dim rootNode As DestinationTrees.RemoteTreeNode = Nothing
            Try
                rootNode = CType(treeView.Nodes.Item(0), DestinationTrees.RemoteTreeNode)
                If rootNode IsNot Nothing Then rootNode.Expand()
            Catch ex As Exception
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.dau, ex.Message)
            End Try
        End If
    End Sub
    Private Sub LoadRemoteNode(ByVal node As TreeNode)
    End Sub
    ''' <summary>
    ''' Replaces the parent's children with one node per site list whose __n44743630dc4ac83e8f128480
    ''' value is 1 and that is not hidden. Each node stores the list's root folder in Tag and gets a
    ''' placeholder child. ResetCache runs first so the lists are read again.
    ''' </summary>
    Private Sub LoadRemoteSites(ByVal parentNode As TreeNode)
        Dim found As Boolean = False
        taskRunner.ShowStatusText(Strings2.daq)
        RemoteTree.Invoke(New ClearNodesDelegate(AddressOf parentNode.Nodes.Clear))
        Try
            shareDirectory.ResetCache()
            For Each site As DataConnections.SiteList In shareDirectory.GetLists
                Try
                    If site.__n44743630dc4ac83e8f128480 = 1 AndAlso Not site.IsHidden Then


                        Dim siteNode As New TreeNode(site.GetDisplayName)
                        siteNode.ImageKey = Strings2.dar
                        siteNode.SelectedImageKey = Strings2.dar
                        siteNode.Tag = site.GetRootFolder
                        siteNode.Nodes.Add(Nothing, Strings2.dam, Strings2.cyy, Strings2.cyy)

                        RemoteTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), siteNode)
                    End If
                Catch ex As Exception
                    LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                        Strings2.cyk, Strings2.das, ex.Message)
                End Try
            Next
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dat, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the parent's children with one node per subfolder of folder. Each node stores the
    ''' LibraryFolder object itself in Tag and gets a placeholder child. Cancellation returns after
    ''' the current node, and the Finally block resets the runner flag on each exit path, including
    ''' that return.
    ''' </summary>
    Private Sub LoadRemoteFolders(ByVal parentNode As TreeNode, ByVal folder As DataConnections.LibraryFolder)
        Dim found As Boolean = False

        taskRunner.__nf0af8cc65dc0498c2851cd99(True)
        taskRunner.ShowStatusText(Strings2.dam)

        RemoteTree.Invoke(New ClearNodesDelegate(AddressOf parentNode.Nodes.Clear))
        Try
            folder.ResetCache()
            Dim subFolders As System.Collections.ObjectModel.ReadOnlyCollection(Of DataConnections.LibraryFolder) = folder.GetSubFolders
            For Each subFolder As DataConnections.LibraryFolder In folder.GetSubFolders
                Try

                    Dim folderNode As New TreeNode(subFolder.RpBinZ)
                    folderNode.ImageKey = Strings2.cye
                    folderNode.SelectedImageKey = Strings2.cye
                    folderNode.Tag = subFolder
                    folderNode.Nodes.Add(Nothing, Strings2.dan, Strings2.cyy, Strings2.cyy)

                    RemoteTree.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), folderNode)
                    If taskRunner.CancelRequested() Then
                        Return
                    End If
                Catch ex As Exception
                    LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                        Strings2.cyk, Strings2.dao, ex.Message)
                End Try
            Next
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dap, ex.Message)
            Return
        Finally

            taskRunner.__nf0af8cc65dc0498c2851cd99(False)
        End Try

    End Sub

    ''' <summary>
    ''' Fills info through ane for filePath and returns an Icon built from info.hIcon. On failure it
    ''' returns Nothing, and AddFileIcon then substitutes the application icon.
    ''' </summary>
    Private Function GetFileIcon(ByVal filePath As String) As System.Drawing.Icon
        Dim result As IntPtr
        Dim info As FileIconInfo = Nothing
        Dim icon As System.Drawing.Icon = Nothing
        Try
            result = ane(filePath, 128, info, System.Runtime.InteropServices.Marshal.SizeOf(info), 273)
            ' Icon.FromHandle does not take ownership of the handle. The icon is therefore cloned
            ' before info.hIcon is handed to anf, so the returned copy does not depend on that
            ' handle.
            icon = System.Drawing.Icon.FromHandle(info.hIcon).Clone
            anf(info.hIcon)
        Catch ex As Exception
            icon = Nothing
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dal, ex.Message)
        Finally

            result = IntPtr.Zero
            info = Nothing
        End Try
        Return icon
    End Function

    ''' <summary>
    ''' Returns the type name text for filePath, or czt when the call fails.
    ''' </summary>
    Public Function GetFileType(ByVal filePath As String) As String
        Dim result As Integer
        Dim info As FileIconInfo = Nothing
        Dim typeName As String = Strings2.czt
        Try
            ' The string fields are sized before the call; the type name comes back in szTypeName.
            info.szDisplayName = New String(ChrW(0), 260)
            info.szTypeName = New String(ChrW(0), 80)

            result = ane(filePath, 128, info, Len(info), 17424)
            typeName = info.szTypeName.ToString
        Catch ex As Exception
            typeName = Strings2.czt
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.dak, ex.Message)

        Finally
            result = 0
            info = Nothing

        End Try

        Return typeName
    End Function

    ''' <summary>
    ''' Sets up ItemList's headers. columnCount grows by one unless isCompact is set. A count of 2
    ''' or 3 gives the short layout, and 4 or 5 gives either the drive layout or the file layout.
    ''' Each header's Tag holds the sort type that ListItemComparer uses: cyb for text, cxy for
    ''' sizes and cxx for dates.
    ''' </summary>
    Public Sub ConfigureListColumns(ByVal columnCount As Integer, ByVal targetList As System.Windows.Forms.ListView, ByVal isDriveList As Boolean, ByVal isCompact As Boolean)
        ' Clearing the sorter keeps items added afterwards in insertion order until a header is
        ' clicked again.
        targetList.ListViewItemSorter = Nothing
        columnCount += IIf(isCompact, 0, 1)
        ' The width is shared equally after a 20-pixel margin: a 420-pixel list with 4 columns
        ' gives 100 pixels each.
        Dim columnWidth As Integer = (targetList.Width - 20) / columnCount
        Dim column As System.Windows.Forms.ColumnHeader
        Select Case columnCount
            Case 2, 3
                ' If the short layout already has the requested number of columns, the headers are
                ' kept.
                If targetList.Columns.Count = columnCount Then Return
                targetList.Columns.Clear()
                column = targetList.Columns.Add(Strings2.dad, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                column.Tag = Strings2.cyb

                column = targetList.Columns.Add(Strings2.dae, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                column.Tag = Strings2.cyb

                If Not isCompact Then
                    column = targetList.Columns.Add(Strings2.daf, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cyb
                End If

            Case 4, 5
                ' When the count matches, the last header tells the two layouts apart, since the
                ' drive layout ends with dag. The headers are kept only if they already fit the
                ' requested layout.
                If targetList.Columns.Count = columnCount Then
                    If targetList.Columns.Item(targetList.Columns.Count - 1).Text = Strings2.dag Then
                        If isDriveList Then Return
                    Else
                        If Not isDriveList Then Return
                    End If
                End If
                targetList.Columns.Clear()
                ' The drive layout has four columns, with the two size columns right-aligned and
                ' sorted as sizes.
                If isDriveList Then
                    column = targetList.Columns.Add(Strings2.dad, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cyb

                    column = targetList.Columns.Add(Strings2.cpo, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cyb

                    column = targetList.Columns.Add(Strings2.dah, columnWidth, System.Windows.Forms.HorizontalAlignment.Right)
                    column.Tag = Strings2.cxy

                    column = targetList.Columns.Add(Strings2.dag, columnWidth, System.Windows.Forms.HorizontalAlignment.Right)
                    column.Tag = Strings2.cxy
                Else
                    ' The file layout follows LoadFolder's subitem order: name, a right-aligned
                    ' size column, type, and a date column sorted as dates. A fifth text column is
                    ' added when not compact.
                    column = targetList.Columns.Add(Strings2.dad, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cyb

                    column = targetList.Columns.Add(Strings2.dai, columnWidth, System.Windows.Forms.HorizontalAlignment.Right)
                    column.Tag = Strings2.cxy

                    column = targetList.Columns.Add(Strings2.cpo, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cyb

                    column = targetList.Columns.Add(Strings2.daj, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                    column.Tag = Strings2.cxx

                    If Not isCompact Then
                        column = targetList.Columns.Add(Strings2.daf, columnWidth, System.Windows.Forms.HorizontalAlignment.Left)
                        column.Tag = Strings2.cyb

                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Add Selected and Reload need at least one row. The move buttons need at least two rows and
    ''' depend on where the current row sits. Example: with three rows and the current row at index
    ''' 2, Top and Up are enabled while Down and Bottom are disabled.
    ''' </summary>
    Private Sub UpdateButtons()
        If ItemGrid.RowCount = 0 Then
            AddSelectedButton.Enabled = False
            ReloadButton.Enabled = False
        Else
            AddSelectedButton.Enabled = HasCheckedRows()
            ReloadButton.Enabled = True
        End If
        If ItemGrid.RowCount < 2 Then
            MoveToTopButton.Enabled = False
            MoveUpButton.Enabled = False
            MoveDownButton.Enabled = False
            MoveToBottomButton.Enabled = False
        Else
            ' With two or more rows, the grid is expected to have a current row.
            Dim currentRow As DataGridViewRow = ItemGrid.CurrentRow
            If currentRow.Index = 0 Then
                MoveToTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = True
                MoveToBottomButton.Enabled = True
            ElseIf currentRow.Index = ItemGrid.Rows.Count - 1 Then
                MoveToTopButton.Enabled = True
                MoveUpButton.Enabled = True
                MoveDownButton.Enabled = False
                MoveToBottomButton.Enabled = False
            Else
                MoveToTopButton.Enabled = True
                MoveUpButton.Enabled = True
                MoveDownButton.Enabled = True
                MoveToBottomButton.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces a node's children with a placeholder whose image key is cyy, then selects the node
    ''' again. SelectNode strips the placeholder, so the next load rebuilds the children from
    ''' scratch.
    ''' </summary>
    Public Sub RefreshNode(ByVal node As System.Windows.Forms.TreeNode)
        If node IsNot Nothing Then
            ' The custom root keeps its children, since nothing can load them again.
            If node.ImageKey <> Strings2.cyc Then
                node.Nodes.Clear()
                node.Nodes.Add(Nothing, Strings2.dac, Strings2.cyy)
            End If
            SelectNode(node)
            CountLabel.Text = ItemList.Items.Count & Strings2.cyx
        End If
    End Sub
    ''' <summary>
    ''' Normalizes url in place, since it is ByRef: trailing czl characters are removed repeatedly,
    ''' then the text is URL-decoded. A URL matching the selected remote node's URL, ignoring case,
    ''' is accepted without a lookup; any other URL must resolve through Ifpm9 to an existing
    ''' object. Empty input, a missing object or a lookup error each show a message and return
    ''' False.
    ''' </summary>
    Private Function ValidateRemoteUrl(ByRef url As String) As Boolean
        Dim isValid As Boolean = False
        Dim folder As DataConnections.LibraryFolder = Nothing

        Try
            If Not String.IsNullOrEmpty(url) Then
                While url.EndsWith(Strings2.czl)
                    url = url.Substring(0, url.LastIndexOf(Strings2.czl))
                End While
                url = HttpUtility.UrlDecode(url)
                Dim selectedUrl As String = String.Empty
                If RemoteTree.SelectedNode IsNot Nothing Then _
                    selectedUrl = CType(RemoteTree.SelectedNode, DestinationTrees.RemoteTreeNode).GetFullUrl
                If String.Compare(url, selectedUrl, True, CultureInfo.InvariantCulture) = 0 Then
                    Return True
                End If
                Try
                    folder = shareDirectory.Ifpm9(url)
                    If folder IsNot Nothing AndAlso folder.ObjectExists Then
                        isValid = True
                    Else
                        isValid = False
                        MessageBox.Show(Strings2.czm, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    MessageBox.Show(taskRunner.StatusWindow(), Strings2.czn & ex.Message, Me.Text, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    isValid = False
                End Try
            Else
                isValid = False
                MessageBox.Show(Strings2.czo, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            isValid = False
        End Try
        Return isValid

    End Function
    ''' <summary>
    ''' Deletes every row of the content table while the grid is unbound and its painting is locked.
    ''' Rows that already existed stay as pending deletions, which the OK task's AcceptChanges makes
    ''' final or the Cancel task's RejectChanges restores. Rows added since the last accept are
    ''' removed outright by Delete.
    ''' </summary>
    Private Sub ClearGridRows()
        Dim table As System.Data.DataTable = Nothing
        Dim rows As System.Data.DataRowCollection = Nothing
        Dim unused As Integer = 0
        Dim rowTotal As Integer

        Dim rowCount As Integer = 0
        Dim index As Integer = 0

        Try
            taskRunner.SetMarqueeStyle(True)
            table = dataService.GetImportItems.GetContentTable()
            rows = table.Rows
            rowCount = rows.Count
            rowTotal = rowCount

            ApplicationHost.GridPaintSuspender.LockWindowPainting(ItemGrid.Handle)
            ItemGrid.DataSource = Nothing
            ' Runs UpdateButtons on the form's thread through Invoke. With the grid unbound, every
            ' button is disabled.
            Invoke(New UpdateButtonsDelegate(AddressOf UpdateButtons))
            ' Deletion runs from the last index down, because Delete removes newly added rows from
            ' the collection and would shift later indices in a forward loop. Rows already in the
            ' Deleted state are skipped, because deleting them again throws.
            index = rowCount - 1
            While index >= 0
                Dim row As DataRow = rows(index)

                If Not row.RowState = DataRowState.Deleted Then
                    row.Delete()
                End If
                index = index - 1
            End While

        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                Strings2.cyk, Strings2.czk, ex.Message)
        Finally
            ' Painting is unlocked in Finally, so a failure cannot leave the grid frozen.
            ApplicationHost.GridPaintSuspender.LockWindowPainting(IntPtr.Zero)
            taskRunner.SetMarqueeStyle(False)
            table = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' The task name passed to RunTask picks the work: Ф loads a local node, cze runs AddImportingFolderstoGrid, czf
    ''' clears the grid, czg accepts and czi rejects the pending changes in the bound table.
    ''' </summary>
    Private Sub TaskRunner_Completed(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles taskRunner.ProcessStarted
        Dim taskName As String = e.ProcessName

        Select Case taskName
            Case Strings2.Ф
                ' e.ProcessStartInfo carries the node that RunTask received, and PopulateNode
                ' reads its image key.
                PopulateNode(e.ProcessStartInfo)
            Case Strings2.љ
                LoadRemoteNode(e.ProcessStartInfo)
            Case Strings2.cze
                AddImportingFolderstoGrid()
            Case Strings2.czf
                ClearGridRows()
            Case Strings2.czg
                taskRunner.ShowStatusText(Strings2.czh)
                ' AcceptChanges commits every pending change in the bound table, including
                ' deletions made by ClearGridRows.
                dataService.GetImportItems.GetContentTable().AcceptChanges()
            Case Strings2.czi
                taskRunner.ShowStatusText(Strings2.czj)
                ' RejectChanges returns the table to its last accepted state, undoing deletions
                ' and edits made since then.
                dataService.GetImportItems.GetContentTable().RejectChanges()
        End Select

    End Sub

    Private Sub RunTask(ByVal node As TreeNode, ByVal taskName As String)
        ' Each task gets a new runner. Assigning the WithEvents field moves the Handles
        ' taskRunner.ProcessStarted subscription to the new instance, so TaskRunner_Completed fires for it.
        taskRunner = New WizardViews.BackgroundTask(True, CType(1, Pelvera.Windows.Application.UI.ProcessStartThreadUsage))
        ' Repaints the form before the task starts its work.
        Refresh()
        taskRunner.RunProcess(Me, taskName, node)
    End Sub

    ''' <summary>
    ''' Loads a node. For either tree it strips a lone placeholder child and sets expandChildren,
    ''' but only LocalTree nodes go on to fill LocationTextBox and run the Ф task. BeginUpdate and
    ''' EndUpdate are paired through Finally, so an exception cannot leave the controls frozen.
    ''' </summary>
    Private Sub SelectNode(ByVal node As System.Windows.Forms.TreeNode)

        ' Reset on every call, so a node loaded earlier does not rebuild its children.
        expandChildren = False
        If Not formShown Then Return
        If node Is Nothing Then
        Else
            Try
                If node.TreeView Is LocalTree Then
                    ItemList.Items.Clear()
                    LocalTree.BeginUpdate()
                    ItemList.BeginUpdate()
                Else
                    RemoteTree.BeginUpdate()
                End If
                ' A single child with image key cyy is a placeholder added by PopulateRootNodes,
                ' RefreshNode or a Load method. Removing it marks this as the node's first load.
                If node.GetNodeCount(False) = 1 Then
                    Dim firstChild As TreeNode = node.FirstNode
                    If firstChild IsNot Nothing AndAlso firstChild.ImageKey = Strings2.cyy Then
                        firstChild.Remove()
                        expandChildren = True
                    End If
                End If

                If node.TreeView Is LocalTree Then
                    ' Under cyz, the location shown is the node's Tag. Elsewhere it is the tree
                    ' path with the cza prefix removed, or with the czb prefix replaced by czc.
                    If node.FullPath.StartsWith(Strings2.cyz) Then
                        LocationTextBox.Text = CStr(node.Tag)
                        RunTask(node, Strings2.Ф)
                    Else
                        Dim location As String = node.FullPath
                        If location.StartsWith(Strings2.cza) Then
                            location = location.Substring(Strings2.cza.Length)
                        ElseIf location.StartsWith(Strings2.czb) Then
                            location = location.Substring(Strings2.czb.Length)
                            location = Strings2.czc & location
                        End If
                        LocationTextBox.Text = location
                        RunTask(node, Strings2.Ф)
                    End If
                End If
            Catch ex As Exception
                LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog( _
                    Strings2.cyk, Strings2.czd, ex.Message)

            Finally
                If node.TreeView Is LocalTree Then
                    LocalTree.EndUpdate()
                    ItemList.EndUpdate()
                Else
                    RemoteTree.EndUpdate()
                End If
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The label shows the selected count while ItemList has focus and a selection, and the total
    ''' item count otherwise. Any failure blanks the label.
    ''' </summary>
    Private Sub ItemList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        ItemList.SelectedIndexChanged
        Dim selectedCount As Integer = 0
        Dim totalCount As Integer = 0
        Try
            selectedCount = Me.ItemList.SelectedItems.Count
            totalCount = Me.ItemList.Items.Count
            If selectedCount > 0 And ItemList.Focused Then
                CountLabel.Refresh()
                CountLabel.Text = selectedCount & Strings2.cyw
            Else
                CountLabel.Refresh()
                CountLabel.Text = totalCount & Strings2.cyx

            End If
        Catch ex As Exception
            CountLabel.Text = String.Empty
        End Try
    End Sub

#Region " Disp flat"
    ''' <summary>
    ''' A click in the button column opens the permission editor for the checked rows.
    ''' </summary>
    Private Sub ItemGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemGrid.CellClick
        Try
            Dim column As System.Windows.Forms.DataGridViewColumn = ItemGrid.Columns(e.ColumnIndex)
            If TypeOf (column) Is System.Windows.Forms.DataGridViewButtonColumn Then
                EditPermissions()
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyi, Strings2.cyj, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Column 0 is the check column, and clicking it toggles the cyv cell. Unchecking also clears
    ''' the select-all box, while checking recomputes it so the box turns on only when every row is
    ''' checked.
    ''' </summary>
    Private Sub ItemGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemGrid.CellContentClick
        If e.ColumnIndex = 0 Then
            If ItemGrid.Rows(e.RowIndex).Cells(Strings2.cyv).Value = True Then
                ItemGrid.Rows(e.RowIndex).Cells(Strings2.cyv).Value = False
                SelectAllCheckBox.Checked = False
                AddSelectedButton.Enabled = HasCheckedRows()
            Else
                ItemGrid.Rows(e.RowIndex).Cells(Strings2.cyv).Value = True
                AddSelectedButton.Enabled = HasCheckedRows()
                UpdateSelectAllCheckBox()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Opens ItemPermissionForm preset from the current row's cym level and cyn inherit values. On
    ''' OK, it writes the chosen level and inherit value to every checked row except those whose
    ''' level is cyo. A current row with DBNull in cym starts from level cqc with an empty inherit
    ''' value.
    ''' </summary>
    Private Sub EditPermissions()
        Try
            Dim permissionDialog As ActivityExport.ItemPermissionForm
            Dim inheritValue, permissionValue As String
            Dim row As System.Windows.Forms.DataGridViewRow
            permissionValue = Strings2.cqc
            inheritValue = ""
            If Not DBNull.Value.Equals(ItemGrid.CurrentRow.Cells(Strings2.cym).Value) Then
                permissionValue = ItemGrid.CurrentRow.Cells(Strings2.cym).Value
                inheritValue = ItemGrid.CurrentRow.Cells(Strings2.cyn).Value
            End If

            ' A cyo level opens the dialog through the False constructor overload, with
            ' inheritance unchecked.
            If String.Equals(permissionValue, Strings2.cyo, System.StringComparison.InvariantCultureIgnoreCase) Then
                permissionDialog = New ActivityExport.ItemPermissionForm(False)
                permissionDialog.InheritButton.Checked = False

            Else
                permissionDialog = New ActivityExport.ItemPermissionForm
                If String.Equals(inheritValue, Strings2.cyp, System.StringComparison.InvariantCultureIgnoreCase) Then
                    permissionDialog.InheritButton.Checked = True
                Else
                    permissionDialog.NoInheritButton.Checked = True
                End If
            End If


            ' Each listed level checks its matching option; values other than these fall through
            ' to gkb.
            Select Case CStr(permissionValue)
                Case Strings2.cyq
                    permissionDialog.gkc.Checked = True
                Case Strings2.cyo
                    permissionDialog.gkc.Checked = True
                Case Strings2.cyr
                    permissionDialog.gke.Checked = True
                Case Strings2.cys
                    permissionDialog.gkd.Checked = True
                Case Strings2.cyt
                    permissionDialog.gkf.Checked = True
                Case Else
                    permissionDialog.gkb.Checked = True
            End Select
            ' This overrides the InheritButton state set above. Even for the cyo value, the box ends up
            ' checked when inheritValue equals cyp.
            If String.Equals(inheritValue, Strings2.cyp, System.StringComparison.InvariantCultureIgnoreCase) Then
                permissionDialog.InheritButton.Checked = True
            Else
                permissionDialog.InheritButton.Checked = False
            End If

            ' Only rows with column 0 checked change, which need not include the current row. A
            ' row whose level is cyo keeps that level.
            If permissionDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                For Each row In ItemGrid.Rows
                    If row.Cells(0).Value = True And Not _
                        String.Equals(CStr(row.Cells(Strings2.cym).Value), Strings2.cyo, _
                                      System.StringComparison.InvariantCultureIgnoreCase) Then
                        row.Cells(Strings2.cym).Value = permissionDialog.ChosenLevel
                        row.Cells(Strings2.cyn).Value = permissionDialog.InheritValue


                    End If
                Next
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.cyu, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stops at the first row whose column 0 is True.
    ''' </summary>
    Private Function HasCheckedRows() As Boolean
        Dim found As Boolean = False
        For Each row As DataGridViewRow In ItemGrid.Rows
            If row.Cells(0).Value = True Then
                found = True
                Exit For
            End If
        Next
        Return found
    End Function
    Private Sub UpdateSelectAllCheckBox()
        If ItemGrid.Rows.Count > 0 Then
            ' The result is True only if every row is checked.
            Dim allChecked As Boolean = True
            For Each row As DataGridViewRow In ItemGrid.Rows
                allChecked = allChecked And row.Cells(0).Value
            Next
            selectAllUpdating = True
            SelectAllCheckBox.Checked = allChecked
        Else
            SelectAllCheckBox.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the box's new state to column 0 of every row and sets Add Selected to match. With an
    ''' empty grid, the button is left as it was.
    ''' </summary>
    Private Sub SelectAllCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.Click
        Try
            If SelectAllCheckBox.Checked Then
                For Each row As DataGridViewRow In ItemGrid.Rows
                    row.Cells(0).Value = True
                    AddSelectedButton.Enabled = True
                Next
            Else
                For Each row As DataGridViewRow In ItemGrid.Rows
                    row.Cells(0).Value = False
                    AddSelectedButton.Enabled = False
                Next
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyk, Strings2.cyl, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Double-clicking a button cell opens the same permission editor as a single click.
    ''' </summary>
    Private Sub ItemGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemGrid.CellDoubleClick
        Try
            Dim column As System.Windows.Forms.DataGridViewColumn = ItemGrid.Columns(e.ColumnIndex)
            If TypeOf (column) Is System.Windows.Forms.DataGridViewButtonColumn Then
                EditPermissions()
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetErrorLogWriter.WriteToLog(Strings2.cyi, Strings2.cyj, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Places SelectAllCheckBox over the column-0 header cell, since row -1 is the header, with a 5
    ''' by 4 pixel offset. The box becomes a child of the grid so it moves with the grid.
    ''' </summary>
    Private Sub FileBrowserForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim headerRect As Rectangle = Me.ItemGrid.GetCellDisplayRectangle(0, -1, False)
        SelectAllCheckBox.Location = New System.Drawing.Point(headerRect.Location.X + 5, _
                                               headerRect.Location.Y + 4)
        ItemGrid.Controls.Add(SelectAllCheckBox)
    End Sub
    ''' <summary>
    ''' Adds the folder typed in LocationTextBox under the custom root, keyed by its path, or
    ''' selects the existing node with that key. Either way, the selection loads the folder. A path
    ''' that does not exist shows an error instead.
    ''' </summary>
    Private Sub BrowseLocationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseLocationButton.Click
        ' Finds the custom root by the key PopulateRootNodes gave it; indexing 0 throws if that
        ' root is absent.
        Dim customRoot As System.Windows.Forms.TreeNode = LocalTree.Nodes.Find(Strings2.cyc, False)(0)
        Dim enteredPath As String = LocationTextBox.Text.Trim
        ' Surrounding spaces and trailing backslashes are removed first, so " D:\Data\ " becomes
        ' D:\Data.
        Dim folderPath As String = enteredPath.TrimEnd(New Char() {"\"c})
        If System.IO.Directory.Exists(folderPath) Then
            ' With no cqn in the path, LastIndexOf gives -1, and the whole path becomes the folder
            ' name.
            Dim folderName As String = folderPath.Substring(folderPath.LastIndexOf(Strings2.cqn) + 1)
            ' When the name ends with cyd, the separator is put back on the path, which then
            ' serves as both the node key and its Tag.
            If folderName.EndsWith(Strings2.cyd) Then
                folderPath = folderPath & Strings2.cqn
            End If
            If Not customRoot.Nodes.ContainsKey(folderPath) Then
                Dim folderNode As System.Windows.Forms.TreeNode = customRoot.Nodes.Add(folderPath, folderName, Strings2.cye, Strings2.cye)
                folderNode.Tag = folderPath
                customRoot.Expand()
                LocalTree.SelectedNode = folderNode
            Else
                Dim folderNode As System.Windows.Forms.TreeNode = customRoot.Nodes.Find(folderPath, False)(0)
                customRoot.Expand()
                LocalTree.SelectedNode = folderNode

            End If

        Else
            MessageBox.Show(Strings2.cyf & folderPath & Strings2.cyg, Strings2.cyh, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If


    End Sub

#End Region

End Class
End Namespace
