' Event handlers and properties for an item import form. The caller passes in the task settings
' and the source site before the form is shown. On Shown, the form sets up its controls from those
' settings and binds the items grid to one of two content tables. Which table is chosen depends on
' the object type the settings report. The list buttons change the bound table directly, either by
' removing rows or by rewriting the values in the sort-order column, and then the grid is
' re-sorted and the button states are recomputed. The _isCancelled flag records whether the tree
' or the list last had focus, and the export handler reads it to decide which selection to check.
Imports System.IO
Imports System.Net
Imports App.Strings
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SPListX.Exporting.Model

Namespace ItemImport
Partial Public Class ItemImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before the form is shown. HandleFormLoad reads it on its first steps, and
    ''' if it is missing the exception is only logged and the form stays unconfigured.
    ''' </summary>
    Public Property TaskSettings() As TaskSettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As TaskSettings)
            _taskSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also captures the request manager's credential and two URLs. Trailing slashes,
    ''' backslashes and spaces are trimmed from both URLs, so "/sites/a/ " becomes "/sites/a".
    ''' </summary>
    Public Property SourceWeb() As SourceSiteContext
        Get
            Return _sourceWeb
        End Get
        Set(ByVal value As SourceSiteContext)
            Try
                _sourceWeb = value
                _credentials = CType(_sourceWeb.RequestManager.GetCredential(), NetworkCredential)
                _connectedSiteUrl = _sourceWeb.URL()
                _connectedSiteUrl = _connectedSiteUrl.TrimEnd(New Char() {"/"c, "\"c, " "c})
                _destinationSiteUrl = SiteUrlUtility.GetCurrentWebUrl(_sourceWeb.URL(), _sourceWeb.RequestManager)
                _destinationSiteUrl = _destinationSiteUrl.TrimEnd(New Char() {"/"c, "\"c, " "c})
            Catch ex As Exception
                ' If a step before the connected URL is read throws, this copies whatever
                ' _connectedSiteUrl held from an earlier assignment.
                _destinationSiteUrl = _connectedSiteUrl
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt89054Len18(), ex.Message)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' This overwrites the credential that the SourceWeb setter captured, so it only takes effect
    ''' if it is set after SourceWeb.
    ''' </summary>
    Public Property SourceCredential() As NetworkCredential
        Get
            Return _credentials
        End Get
        Set(ByVal value As NetworkCredential)
            _credentials = value
        End Set
    End Property

    ''' <summary>
    ''' Clearing _dirtyFlag means a later Shown on this same instance skips the favorites and tree
    ''' reload unless something sets the flag again.
    ''' </summary>
    Private Sub HandleFormClosed(ByVal c As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        _dirtyFlag = False
        _isBusy = False
    End Sub
    ''' <summary>
    ''' This handles Shown, not Load. Any exception is logged and the remaining setup steps are
    ''' skipped, including the grid sort and the button refresh.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal c As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            _isBusy = True
            ' ExportPhysicalFile controls three things together: the browse button, the visibility
            ' of one grid column, and whether the destination text can be edited.
            BrowseButton.Enabled = _taskSettings.FileOptions.ExportPhysicalFile
            ItemsToImportGrid.Columns(StringTable.DecodeAt94558Len58()).Visible = _taskSettings.FileOptions.ExportPhysicalFile
            ItemsToImportGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DestinationURLTextBox.ReadOnly = Not _taskSettings.FileOptions.ExportPhysicalFile
            _authenticationMode = _taskSettings.SourceSite.AuthenticationMode
            _stsProvider = _taskSettings.SourceSite.Provider
            _favoriteName = _taskSettings.SourceSite.FavoriteName
            ClearSearchResults()

            ClearAllSelections()
            ' One object type binds the session attachment table and loads favorites. Every other
            ' type shows the source URL and user and binds the content settings table.
            If _taskSettings.GetObjectType() = StringTable.DecodeObjectTypeName() Then
                ApplySourceSiteLayout()
                ItemsToImportGrid.DataSource = _taskSettings.SessionAttachmentSettings.ContentTable
                ToolStripLabel1.Text = StringTable.DecodeAt88600Len30()
                LoadFavoriteSettings()
            Else
                Me.SourcePathTextBox.Text = _sourceWeb.URL()

                Dim userName As String = _sourceWeb.RequestManager.GetCurrentUserName()
                If String.IsNullOrEmpty(userName) Then
                    userName = _taskSettings.SourceSite.SamlUserName
                End If

                ' For SAML, the name comes from the request manager and falls back to SamlUserName
                ' when that is empty. Other providers show DomainUserName.
                LoggedOnUserDropDownButton.Text = If(_taskSettings.SourceSite.Provider = StsProvider.Saml, userName, _taskSettings.SourceSite.DomainUserName)

                ItemsToImportGrid.DataSource = _taskSettings.ContentSettings.ContentTable
                ' The flag is cleared before the reload, so each change triggers only one reload
                ' of favorites and the tree.
                If _dirtyFlag Then
                    _dirtyFlag = False
                    LoadFavoriteSettings()
                    LoadSourceTree()
                    Refresh()
                    Me.Select()
                End If
                UpdateSearchControls()
                DisableUnsupportedControls()
            End If

            InitializeDestination()

            Cursor.Current = Cursors.WaitCursor
            ' Columns stay as designed and are not generated from the table.
            ItemsToImportGrid.AutoGenerateColumns = False

            ItemsToImportGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' Sorting ascending by the sort-order column makes each row's neighbour at Index ±1
            ' its neighbour in order. The move handlers depend on this when they swap values.
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(StringTable.DecodeAt640Len6()), System.ComponentModel.ListSortDirection.Ascending)

            UpdateNavigationButtons2()
            Cursor.Current = Cursors.Default
            SourcePathTextBox.Focus()
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.GetTableText393(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A true value tells HandleExportClick to validate the tree selection instead of the list
    ''' selections.
    ''' </summary>
    Private Sub HandleSourceGotFocus(ByVal c As Object, ByVal e As EventArgs) Handles SourceTreeView.GotFocus
        _isCancelled = True
    End Sub
    Private Sub HandleSourceLostFocus(ByVal c As Object, ByVal e As EventArgs) Handles SourceListView.GotFocus
        _isCancelled = False
    End Sub

    ''' <summary>
    ''' Only the alternate object type updates the path boxes from the selected node. The button
    ''' states and the item count are refreshed for every object type.
    ''' </summary>
    Private Sub HandleSourceTreeAfterSelect(ByVal c As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterSelect
        If _taskSettings.GetObjectType() = StringTable.DecodeAlternateObjectTypeName() Then
            ' DirectCast throws unless every node in SourceTreeView is an SPTreeNode.
            Dim selectedFolder As SPTreeNode = DirectCast(e.Node, SPTreeNode)
            If ((Not selectedFolder Is Nothing) And Not String.IsNullOrEmpty(selectedFolder.URL)) Then

                SourcePathTextBox.Text = selectedFolder.URL
                If FolderUrlTextBox.Visible = True Then

                    ' Removing the source path text leaves the part below it. For example,
                    ' "/sites/a/Docs/F1" with "/sites/a" in the source box gives "/Docs/F1". Every
                    ' occurrence of that text is removed, not just a leading one.
                    FolderUrlTextBox.Text = selectedFolder.ServerRelativeURL.Replace(SourcePathTextBox.Text, "")

                ElseIf FolderURLComboBox.Visible = True Then

                    FolderURLComboBox.Text = selectedFolder.ServerRelativeURL.Replace(SourcePathTextBox.Text, "")

                End If
                ApplyFavoriteSuggestions()
                ' Disabled right after the suggestions are applied, so adding a favorite is not
                ' offered for a node that was just selected.
                AddtoFavoritesButton.Enabled = False
            Else
                ' A node with no URL that is not a folder makes the tree expand its root.
                If selectedFolder.NodeType <> SPTreeNodeType.Folder Then
                    ExpandRootNode(SourceTreeView)
                End If

            End If
        End If

        UpdateNavigationButtons()

        UpdateItemCountLabel(SourceListView, SourceItemsCountLabel)

    End Sub
    ''' <summary>
    ''' The browse-level and view options are enabled only for List or Web nodes, and are left as
    ''' they are when nothing is selected.
    ''' </summary>
    Private Sub UpdateNavigationButtons()
        Dim selectedFolder As SPTreeNode = DirectCast(SourceTreeView.SelectedNode, SPTreeNode)
        If (Not selectedFolder Is Nothing) Then
            Dim isEnabled As Boolean = ((selectedFolder.NodeType = SPTreeNodeType.List) Or (selectedFolder.NodeType = SPTreeNodeType.Web))
            BrowseLevelOptions.Enabled = isEnabled
            SourceViewOptions.Enabled = isEnabled
        End If

        ' With an empty tree and no selection, both sides are Nothing, so Up is disabled. With
        ' nodes present but no selection, the comparison fails and Up is enabled.
        If (selectedFolder Is If(SourceTreeView.Nodes.Count > 0, SourceTreeView.Nodes(0), Nothing)) Then
            UpToolStripButton.Enabled = False
        Else
            UpToolStripButton.Enabled = True
        End If
    End Sub
    Private Sub RestoreSourceSettings(ByVal c As Object, ByVal e As EventArgs) Handles OK_Button.Click
        SourceTabControl.SelectTab(ItemsTabPage)
        ' As on Cancel, the grid is unbound before the rows are accepted on the status dialog's worker, whose
        ' reset of the table would otherwise rebuild the grid's rows off the window's thread while it paints.
        ItemsToImportGrid.DataSource = Nothing
        ' The grid is not rebound anywhere in this handler.
        RunWithProgress(Nothing, StringTable.DecodeAt124568Len26())
        SearchCountItemLabel.Text = String.Empty
        ' The saved _current/_last fields are copied back into the source site only when a URL was
        ' recorded. SamlUserName is touched only for the SAML provider.
        If (Not String.IsNullOrEmpty(_currentUrl)) Then
            _taskSettings.SourceSite.URL = _currentUrl
            _taskSettings.SourceSite.Provider = _lastStsProvider
            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = _isConnected
            _taskSettings.SourceSite.DomainUserName = _exportLocation
            _taskSettings.SourceSite.SaveCredentials = _isSearchResultsVisible
            _taskSettings.SourceSite.AuthenticationMode = _lastAuthenticationMode
            If _lastStsProvider = StsProvider.Saml Then
                _taskSettings.SourceSite.SamlUserName = _lastSearchText
            End If
        End If
    End Sub

    ''' <summary>
    ''' This does the same steps as OK up to clearing the count label, but does not write anything
    ''' back to the source site settings.
    ''' </summary>
    Private Sub ClearItemsGrid(ByVal c As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        SourceTabControl.SelectTab(ItemsTabPage)
        ItemsToImportGrid.DataSource = Nothing
        RunWithProgress(Nothing, StringTable.DecodeAt87274Len26())
        SearchCountItemLabel.Text = String.Empty
    End Sub

    Private Sub HandleRemoveSelected(ByVal c As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Try
            ' Checked rows are gathered first and removed in a second pass, so the grid's Rows
            ' collection is not changed while it is being enumerated.
            Dim selectedRowList As New List(Of DataGridViewRow)
            ItemsToImportGrid.EndEdit()

            ' Repainting of the grid is suspended during removal. The Finally block releases it
            ' with IntPtr.Zero even when a removal throws.
            ConfigHelpers.NativeMethods.LockWindowUpdate(ItemsToImportGrid.Handle)
            For Each row As DataGridViewRow In ItemsToImportGrid.Rows
                ' The DBNull check comes before Convert.ToBoolean, because that conversion throws
                ' on DBNull, which is what an unset check cell holds.
                If (Not DBNull.Value.Equals(row.Cells(StringTable.DecodeAt96110Len50()).Value) AndAlso Convert.ToBoolean(row.Cells(StringTable.DecodeAt96110Len50()).Value)) Then
                    selectedRowList.Add(row)
                End If
            Next

            For Each row As DataGridViewRow In selectedRowList
                If (_taskSettings.GetObjectType() = StringTable.DecodeObjectTypeName()) Then
                    ' A file is removed by two cell values: the key column and the column whose
                    ' visibility follows ExportPhysicalFile.
                    _taskSettings.SessionAttachmentSettings.RemoveFile(row.Cells(StringTable.DecodeAt95362Len48()).Value, row.Cells(StringTable.DecodeAt94558Len58()).Value)
                Else
                    _taskSettings.ContentSettings.RemoveFile(row.Cells(StringTable.DecodeAt95362Len48()).Value, row.Cells(StringTable.DecodeAt94558Len58()).Value)
                End If
            Next
            ClearAllSelections()

            RemoveButton.Enabled = HasCheckedItems()
            RemoveAllButton.Enabled = ItemsToImportGrid.Rows.Count > 0
            ' The location button follows the Remove button, so it needs at least one checked row.
            ChangeExportLocationButton.Enabled = RemoveButton.Enabled

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt86828Len54(), ex.Message)
        Finally
            ConfigHelpers.NativeMethods.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    Private Sub HandleChangeExportLocationClick(ByVal c As Object, ByVal e As EventArgs) Handles ChangeExportLocationButton.Click
        ' The dialog opens at the current destination. Its choice is written to the combo box, and
        ' nothing happens if the dialog is cancelled.
        FileSystemFolderBrowserDialog.SelectedPath = DestinationURLTextBox.Text.Trim()
        If FileSystemFolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            DestinationURLComboBox.Text = FileSystemFolderBrowserDialog.SelectedPath
            ' EndEdit commits any pending cell edit, so the progress run sees the latest grid
            ' values.
            ItemsToImportGrid.EndEdit()
            RunWithProgress(Nothing, StringTable.DecodeAt86140Len44())
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' This works on the DataTable itself, not on the grid rows. The grid is unbound and repainting
    ''' is locked while the rows are deleted.
    ''' </summary>
    Private Sub HandleRemoveAll(ByVal c As Object, ByVal e As EventArgs) Handles RemoveAllButton.Click
        Dim dt As DataTable = Nothing
        Dim rows As DataRowCollection = Nothing
        Dim removableRowCount As Integer = 0
        Dim initialRowCount As Integer = 0
        Dim row As Integer = 0
        Dim rowCount As Integer = 0
        Try
            If (_taskSettings.GetObjectType() = StringTable.DecodeObjectTypeName()) Then
                dt = _taskSettings.SessionAttachmentSettings.ContentTable
            Else
                dt = _taskSettings.ContentSettings.ContentTable
            End If

            rows = dt.Rows
            rowCount = rows.Count
            initialRowCount = rowCount
            ConfigHelpers.NativeMethods.LockWindowUpdate(ItemsToImportGrid.Handle)

            ItemsToImportGrid.DataSource = Nothing
            ' Invoke runs synchronously on the UI thread, so the buttons are updated while the
            ' grid is unbound.
            Me.Invoke(New RefreshDelegate(AddressOf UpdateNavigationButtons2))
            ' Rows are walked from the end. Deleting an Added row removes it from the collection
            ' and shifts every later index, so a backward walk never skips a row. Rows in other
            ' states stay in the collection marked Deleted, and the RowState check skips them on a
            ' repeated pass.
            row = rowCount - 1
            While row >= 0
                Dim dataRow As DataRow = rows(row)
                If dataRow.RowState <> DataRowState.Deleted Then dataRow.Delete()
                row = row - 1
            End While
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt85808Len44(), ex.Message)
        Finally
            ConfigHelpers.NativeMethods.LockWindowUpdate(IntPtr.Zero)
            dt = Nothing
        End Try
        ' The table is rebound and re-sorted even if the deletion stopped partway, so the grid
        ' shows whatever rows are left.
        Refresh()
        Cursor.Current = Cursors.WaitCursor
        ItemsToImportGrid.AutoGenerateColumns = False

        ClearAllSelections()

        If (_taskSettings.GetObjectType() = StringTable.DecodeObjectTypeName()) Then
            ItemsToImportGrid.DataSource = _taskSettings.SessionAttachmentSettings.ContentTable
        Else
            ItemsToImportGrid.DataSource = _taskSettings.ContentSettings.ContentTable
        End If

        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(StringTable.DecodeAt640Len6()), System.ComponentModel.ListSortDirection.Ascending)

        UpdateNavigationButtons2()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' This swaps the sort-order values of the current row and the row above. For example, 3.0 and
    ''' 2.0 become 2.0 and 3.0. On the first row, Rows(-1) throws and the exception is logged, and
    ''' the Finally block still refreshes the buttons.
    ''' </summary>
    Private Sub HandleMoveUp(ByVal c As Object, ByVal e As EventArgs) Handles MoveUpButton.Click
        Try
            Dim swapFrom As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim swapTo As DataGridViewRow = ItemsToImportGrid.Rows(swapFrom.Index - 1)
            Dim tempSortOrderHolder As Double = CDbl(swapFrom.Cells(StringTable.DecodeAt640Len6()).Value)
            swapFrom.Cells(StringTable.DecodeAt640Len6()).Value = swapTo.Cells(StringTable.DecodeAt640Len6()).Value
            swapTo.Cells(StringTable.DecodeAt640Len6()).Value = tempSortOrderHolder
            ItemsToImportGrid.CurrentCell = swapTo.Cells(StringTable.DecodeAt95362Len48())
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt84960Len36(), ex.Message)
        Finally
            UpdateNavigationButtons2()
            ClearAllSelections()

        End Try
    End Sub

    Private Sub HandleMoveToTop(ByVal c As Object, ByVal e As EventArgs) Handles MoveTopButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim firstRow As DataGridViewRow = ItemsToImportGrid.Rows(0)
            ' The current row gets one less than the first row's value; if the first row holds 1,
            ' it gets 0. It sorts first without renumbering other rows, so values can go below
            ' zero.
            currentRow.Cells(StringTable.DecodeAt640Len6()).Value = firstRow.Cells(StringTable.DecodeAt640Len6()).Value - 1
            ItemsToImportGrid.CurrentCell = firstRow.Cells(StringTable.DecodeAt95362Len48())
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt121380Len38(), ex.Message)
        Finally
            UpdateNavigationButtons2()
            ClearAllSelections()

        End Try
    End Sub

    Private Sub HandleMoveToBottom(ByVal c As Object, ByVal e As EventArgs) Handles MoveLastButton.Click
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            Dim lastRow As DataGridViewRow = ItemsToImportGrid.Rows(ItemsToImportGrid.Rows.Count - 1)
            ' The current row gets one more than the last row's value; if the last row holds 5, it
            ' gets 6. No other row changes.
            currentRow.Cells(StringTable.DecodeAt640Len6()).Value = lastRow.Cells(StringTable.DecodeAt640Len6()).Value + 1
            ItemsToImportGrid.CurrentCell = lastRow.Cells(StringTable.DecodeAt95362Len48())
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt84200Len40(), ex.Message)
        Finally
            UpdateNavigationButtons2()
            ClearAllSelections()

        End Try
    End Sub

    Private Sub HandleMoveDown(ByVal c As Object, ByVal e As EventArgs) Handles MoveDownButton.Click
        Try
            Dim swapFrom As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' On the last row, Index + 1 equals Rows.Count and the lookup throws. The exception is
            ' logged and the buttons are still refreshed.
            Dim swapTo As DataGridViewRow = ItemsToImportGrid.Rows(swapFrom.Index + 1)
            Dim tempSortOrderHolder As Double = CDbl(swapFrom.Cells(StringTable.DecodeAt640Len6()).Value)
            swapFrom.Cells(StringTable.DecodeAt640Len6()).Value = swapTo.Cells(StringTable.DecodeAt640Len6()).Value
            swapTo.Cells(StringTable.DecodeAt640Len6()).Value = tempSortOrderHolder
            ItemsToImportGrid.CurrentCell = swapTo.Cells(StringTable.DecodeAt95362Len48())
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt28676Len34(), StringTable.DecodeAt83728Len40(), ex.Message)
        Finally
            UpdateNavigationButtons2()
            ClearAllSelections()

        End Try
    End Sub

    Private Sub HandleExportClick(ByVal c As Object, ByVal e As EventArgs) Handles Add_Button.Click
        ' The checks run in order: a tree node above item level, then no selection in either list,
        ' then an empty destination. Only the first one that fails shows its warning.
        If _isCancelled AndAlso SourceTreeView.SelectedNode IsNot Nothing AndAlso DirectCast(SourceTreeView.SelectedNode, SPTreeNode).NodeType < SPTreeNodeType.ListItem Then
            MessageBox.Show(StringTable.DecodeAt82746Len170(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not _isCancelled AndAlso SourceListView.SelectedItems.Count = 0 AndAlso SearchListView.SelectedItems.Count = 0 Then
            MessageBox.Show(StringTable.DecodeAt79564Len178(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf DestinationURLTextBox.Text.Trim() = String.Empty Then
            MessageBox.Show(StringTable.DecodeAt77154Len66(), StringTable.DecodeAt25012Len32(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Try
                Dim homeDirectory As String
                If _taskSettings.FileOptions.ExportPhysicalFile Then
                    homeDirectory = UrlHelper.NormalizePath(DestinationURLTextBox.Text.Trim())
                Else
                    ' Without a physical file, the target is a fixed subfolder under the
                    ' application data folder, and the destination text is not used.
                    homeDirectory = Path.Combine(ConfigHelpers.AppDataPaths.GetApplicationDataFolder(), StringTable.DecodeAt490Len12())
                End If

                ' A physical destination is accepted only when normalizing leaves the trimmed text
                ' unchanged apart from letter case. Any other text gets the warning, and the
                ' export does not start.
                If Not _taskSettings.FileOptions.ExportPhysicalFile OrElse (String.Compare(DestinationURLTextBox.Text.Trim(), homeDirectory, True, Globalization.CultureInfo.InvariantCulture) = 0) Then

                    ' The folder is recorded before the progress run starts.
                    _lastExportFolder = homeDirectory
                    RunWithProgress(Nothing, StringTable.DecodeAt66958Len32())
                    Refresh()
                    Cursor.Current = Cursors.WaitCursor
                    ItemsToImportGrid.AutoGenerateColumns = False

                    ClearAllSelections()

                    If _taskSettings.GetObjectType() = StringTable.DecodeObjectTypeName() Then
                        ItemsToImportGrid.DataSource = _taskSettings.SessionAttachmentSettings.ContentTable
                        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(StringTable.DecodeAt640Len6()), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        ItemsToImportGrid.DataSource = _taskSettings.ContentSettings.ContentTable
                        ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(StringTable.DecodeAt640Len6()), System.ComponentModel.ListSortDirection.Ascending)
                    End If

                    UpdateNavigationButtons2()

                    Cursor.Current = Cursors.Default
                Else
                    MessageBox.Show(StringTable.DecodeAt68864Len64(), StringTable.DecodeAt75526Len32(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                ' Unlike the other handlers, this one shows failures to the user instead of
                ' writing them to the log.
                MessageBox.Show(ex.Message, StringTable.DecodeAt25012Len32(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

End Class
End Namespace
