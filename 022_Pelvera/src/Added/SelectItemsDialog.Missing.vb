' The item-selection dialog's (Dialogs/SelectItemsDialog) half that no file of the first commit holds:
' its constructor, its Shown set-up, the handlers that its designer's controls name (each calls the
' dialog's own method in .2/.3, as its twin CredentialDialogs/ItemSelectionForm does), the process-status
' step that runs them, and the names its halves read. Texts are placeholders (their own names); the grid's
' column names are the designer's; the action values are those the runner reads ("Delete" deletes).
Imports System.ComponentModel
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Properties
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Partial Public Class SelectItemsDialog

#Region " Names "
        Private Const [Module] As String = NameOf(SelectItemsDialog)
        Private Const AddItemButtonOnClickError As String = NameOf(AddItemButtonOnClickError)
        Private Const AddItemsOnUpdateCheckedNodeError As String = NameOf(AddItemsOnUpdateCheckedNodeError)
        Private Const AddItemsOnUpdateListItemCheckedNodeError As String = NameOf(AddItemsOnUpdateListItemCheckedNodeError)
        Private Const BrowseViewListLoadError As String = NameOf(BrowseViewListLoadError)
        Private Const DeleteItemButtonOnClickError As String = NameOf(DeleteItemButtonOnClickError)
        Private Const DeleteItemListEnumeratingStatusText As String = NameOf(DeleteItemListEnumeratingStatusText)
        Private Const DeleteItemsOnUpdateCheckedNodeError As String = NameOf(DeleteItemsOnUpdateCheckedNodeError)
        Private Const DeleteItemsOnUpdateListItemCheckedNodeError As String = NameOf(DeleteItemsOnUpdateListItemCheckedNodeError)
        Private Const DestinationPathError As String = NameOf(DestinationPathError)
        Private Const DocumentLibraryViewListSelectionError As String = NameOf(DocumentLibraryViewListSelectionError)
        Private Const ExpandNodeError As String = NameOf(ExpandNodeError)
        Private Const ItemListEnumeratingStatusText As String = NameOf(ItemListEnumeratingStatusText)
        Private Const LoadSourceError As String = NameOf(LoadSourceError)
        Private Const RemoveAllItemsToDeleteError As String = NameOf(RemoveAllItemsToDeleteError)
        Private Const RemoveAllItemsToUpdateError As String = NameOf(RemoveAllItemsToUpdateError)
        Private Const UpdateViewListLoadError As String = NameOf(UpdateViewListLoadError)
        Private Const ItemsCount As String = NameOf(ItemsCount)
        Private Const ManyItemsCannotAdded As String = NameOf(ManyItemsCannotAdded)
        Private Const RetrieveListsProcess As String = NameOf(RetrieveListsProcess)
        Private Const ExploreFolderProcess As String = NameOf(ExploreFolderProcess)

        ''' <summary>The item grids' columns (the designer's names).</summary>
        Private Const SNO_COLUMN As String = "SNo"
        Private Const SNO_DELETE_COLUMN As String = "SNoDelete"
        Private Const DESTINATION As String = "DestinationDataGridViewColumn"

        ''' <summary>An item's action, as the runner reads it: "Delete" deletes the item, any other value updates it.</summary>
        Private Const UpdateChanges As String = "Update"
        Private Const DeleteChanges As String = "Delete"
#End Region

        Private Delegate Sub GeneralCallBack()
        Private Delegate Sub SelectTabCallBack(ByVal page As TabPage)
        Private Delegate Function AddItem(ByVal destinationPath As String, ByVal referenceValue As String, ByVal actionValue As String) As Boolean

        Private _sourceWeb As SPWeb
        Private _destinationList As SPList
        Private sourceCurrentViewMenu As ViewMenuItem
        Private destinationCurrentViewMenu As ViewMenuItem

        Public Sub New()
            _isAddItemsToUpdate = True
            _isDirty = True
            InitializeComponent()
        End Sub

#Region " Properties the pages read "
        Public Property IsDirty() As Boolean
            Get
                Return _isDirty
            End Get
            Set(ByVal value As Boolean)
                _isDirty = value
            End Set
        End Property

        Public Property ObjectType() As RemoteObjectType
            Get
                Return _objectType
            End Get
            Set(ByVal value As RemoteObjectType)
                _objectType = value
            End Set
        End Property

        Public Property RemoteObject() As Object
            Get
                Return _remoteObject
            End Get
            Set(ByVal value As Object)
                _remoteObject = value
            End Set
        End Property
#End Region

#Region " Item filters "
        ''' <summary>The task's items whose action column (the fourth, where UpdateItems.Add puts the action) holds value.</summary>
        Private Function ActionFilter(ByVal value As String) As String
            Dim actionColumn As String = _taskSettings.UpdateItems.ContentTable.Columns(3).ColumnName
            Return String.Format("[{0}] = '{1}'", actionColumn, value)
        End Function

        Private ReadOnly Property UpdateItems As String
            Get
                Return ActionFilter(UpdateChanges)
            End Get
        End Property

        Private ReadOnly Property DeleteItems As String
            Get
                Return ActionFilter(DeleteChanges)
            End Get
        End Property
#End Region

#Region " Process status "
        ''' <summary>Runs a step of the dialog on this thread, with the status window showing text.</summary>
        Private Sub ShowProcessStatusDialog(ByVal node As TreeNode, ByVal text As String)
            processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.ReuseExistingThreadAlways)
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, text, node)
            processStatusUpdater = Nothing
        End Sub

        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            Try
                Select Case e.ProcessName
                    Case ItemListEnumeratingStatusText
                        AddItemsToUpdate()
                    Case DeleteItemListEnumeratingStatusText
                        AddItemsToDelete()
                    Case Resources.INFO_REMOVING_ITEMS
                        RemoveAllItemsToUpdate()
                    Case Resources.INFO_REMOVING_DELETE_ITEMS
                        RemoveAllItemsToDelete()
                    Case Resources.DATA_VALIDATION
                        processStatusUpdater.OnProcessStatusUpdate(Resources.DATA_VALIDATION)
                        _taskSettings.UpdateItems.ContentTable.AcceptChanges()
                    Case Resources.CANCEL_ACTION
                        processStatusUpdater.OnProcessStatusUpdate(Resources.CANCEL_ACTION)
                        _taskSettings.UpdateItems.ContentTable.RejectChanges()
                    Case RetrieveListsProcess
                        RetrieveSharePointLists()
                    Case ExploreFolderProcess
                        GetRemoteObject()
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], e.ProcessName, ex.Message)
            End Try
        End Sub
#End Region

#Region " Buttons and counts "
        Private Sub ActivateButtons()
            Dim hasSourceItems As Boolean = Me.SourceListView.Items.Count > 0
            Dim hasUpdateItems As Boolean = Me.UpdateItemsGrid.RowCount > 0
            Dim hasDeleteItems As Boolean = Me.DeleteItemsGrid.RowCount > 0

            Me.AddItemsToUpdateButton.Enabled = hasSourceItems
            Me.AddItemsToDeleteButton.Enabled = hasSourceItems
            Me.RemoveAllItemsForUpdateButton.Enabled = hasUpdateItems
            Me.RemoveAllItemsForDeleteButton.Enabled = hasDeleteItems
            Me.RemoveItemsForUpdateButton.Enabled = hasUpdateItems
            Me.RemoveItemsForDeleteButton.Enabled = hasDeleteItems
        End Sub

        Private Sub ShowListViewItemsCount()
            Dim count As Integer = If(SourceListView.SelectedItems.Count > 0, SourceListView.SelectedItems.Count, SourceListView.Items.Count)
            SourceViewPage.Text = count & ItemsCount
        End Sub

        Private Sub BindItemGrids()
            _updateView = New DataView(_taskSettings.UpdateItems.ContentTable)
            _updateView.RowFilter = UpdateItems
            _deleteView = New DataView(_taskSettings.UpdateItems.ContentTable)
            _deleteView.RowFilter = DeleteItems
            UpdateItemsGrid.AutoGenerateColumns = False
            DeleteItemsGrid.AutoGenerateColumns = False
            UpdateItemsGrid.DataSource = _updateView
            DeleteItemsGrid.DataSource = _deleteView
        End Sub
#End Region

#Region " Dialog "
        Private Sub SelectItemsDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            Try
                If _taskSettings.ActionType = BaseActionType.Update Then
                    Me.DestinationTabControl.TabPages.Remove(Me.DeleteItemsPage)
                ElseIf _taskSettings.ActionType = BaseActionType.Delete Then
                    Me.DestinationTabControl.TabPages.Remove(Me.UpdateItemsPage)
                End If
                If _isAddItemsToUpdate Then
                    If Me.DestinationTabControl.TabPages.Contains(Me.UpdateItemsPage) Then Me.DestinationTabControl.SelectedTab = Me.UpdateItemsPage
                ElseIf Me.DestinationTabControl.TabPages.Contains(Me.DeleteItemsPage) Then
                    Me.DestinationTabControl.SelectedTab = Me.DeleteItemsPage
                End If

                If _sourceWeb IsNot Nothing Then
                    Me.SourceWebTextBox.Text = _sourceWeb.ServerRelativeUrl
                    If _isDirty Then
                        _isDirty = False
                        ShowProcessStatusDialog(Nothing, RetrieveListsProcess)
                        AddListNames()
                    End If
                    Dim targetUrl As String = _taskSettings.DestinationSite.TargetLibraryUrl
                    If Not String.IsNullOrEmpty(targetUrl) Then
                        OpenList(targetUrl)
                    End If
                End If

                BindItemGrids()
                UpdateItemsGrid.Sort(UpdateItemsGrid.Columns(SNO_COLUMN), ListSortDirection.Ascending)
                DeleteItemsGrid.Sort(DeleteItemsGrid.Columns(SNO_DELETE_COLUMN), ListSortDirection.Ascending)
                ShowItemCount()
                ActivateButtons()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], LoadSourceError, ex.Message)
            End Try
        End Sub
#End Region

#Region " Control handlers "
        ''' <summary>
        ''' Shows the list at listUrl (its view URL, as the list menu holds it, or its own URL) in the tree: the menu's button
        ''' names it, it is the task's list, and Explore opens its folders. A URL of no list of the web is shown as it is.
        ''' </summary>
        Private Sub OpenList(ByVal listUrl As String)
            _destinationList = Nothing
            For Each list As SPList In _sourceWeb.GetSharePointLists()
                If String.Equals(list.DefaultViewUrl, listUrl, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(list.AbsoluteUrl, listUrl, StringComparison.OrdinalIgnoreCase) Then
                    _destinationList = list
                End If
            Next
            If _destinationList Is Nothing Then
                LoadSource(listUrl)
                Return
            End If
            SetListName(_destinationList.DefaultViewUrl)
            _destinationListUrl = _destinationList.AbsoluteUrl
            _taskSettings.DestinationSite.TargetLibraryUrl = _destinationListUrl
            FolderUrlTextBox.Text = String.Empty
            LoadSource(_destinationListUrl)
        End Sub

        Private Sub ListDropDownMenuButton_DropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ListDropDownMenuButton.DropDownItemClicked
            Dim listUrl As String = Nothing
            If _listDetails IsNot Nothing AndAlso _listDetails.TryGetValue(e.ClickedItem.Text, listUrl) Then
                OpenList(listUrl)
                ShowListViewItemsCount()
                ActivateButtons()
            End If
        End Sub

        Private Sub AddItemsToUpdateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddItemsToUpdateButton.Click
            ShowProcessStatusDialog(Nothing, ItemListEnumeratingStatusText)
            BindItemGrids()
            ShowItemCount()
            ActivateButtons()
        End Sub

        Private Sub AddItemsToDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddItemsToDeleteButton.Click
            ShowProcessStatusDialog(Nothing, DeleteItemListEnumeratingStatusText)
            BindItemGrids()
            ShowItemCount()
            ActivateButtons()
        End Sub

        Private Sub RemoveAllItemsForDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveAllItemsForDeleteButton.Click
            RemoveAllDeleteItems()
        End Sub

        ''' <summary>The delete grid's half of btnRemove_Click: removes the current item from the task.</summary>
        Private Sub RemoveItemsForDeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveItemsForDeleteButton.Click
            Dim selectedRow As DataGridViewRow = DeleteItemsGrid.CurrentRow
            If selectedRow IsNot Nothing Then
                Dim currentIndex As Integer = selectedRow.Index
                _taskSettings.UpdateItems.Remove(CType(selectedRow.Cells(1).Value, String))
                Dim lastIndex As Integer = DeleteItemsGrid.Rows.GetLastRow(DataGridViewElementStates.None)
                If lastIndex <> -1 AndAlso currentIndex > lastIndex And lastIndex < DeleteItemsGrid.Rows.Count Then
                    DeleteItemsGrid.Rows(lastIndex).Selected = True
                End If
                ShowItemCount()
            End If
            ActivateButtons()
        End Sub

        Private Sub RootSiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RootSiteToolStripMenuItem.Click
            If _sourceWeb IsNot Nothing Then
                LoadSource(_sourceWeb.TopSiteUrl)
            End If
        End Sub

        Private Sub ConnectedSiteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConnectedSiteToolStripMenuItem.Click
            If _sourceWeb IsNot Nothing AndAlso Not String.IsNullOrEmpty(_sourceWeb.Url) Then
                LoadSource(_sourceWeb.Url.Trim())
            End If
        End Sub

        Private Sub btnListRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnListRefresh.Click
            ShowProcessStatusDialog(Nothing, RetrieveListsProcess)
            AddListNames()
        End Sub

        Private Sub SourceListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SourceListView.SelectedIndexChanged
            ShowListViewItemsCount()
            InvalidateSourceToolBar()
            ActivateButtons()
        End Sub

        Private Sub UpdateItemsGrid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateItemsGrid.SelectionChanged
            ShowItemCount()
            EnableNavigationButtons()
        End Sub

        Private Sub UpToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UpToolStripButton.Click
            If SourceTreeView.SelectedNode IsNot Nothing AndAlso SourceTreeView.SelectedNode.Parent IsNot Nothing AndAlso SourceTreeView.TopNode IsNot Nothing Then
                SourceTreeView.SelectedNode = SourceTreeView.SelectedNode.Parent
                UpToolStripButton.Enabled = Not SourceTreeView.SelectedNode.Equals(SourceTreeView.TopNode)
            End If
        End Sub

        ''' <summary>Opens the folder typed under the chosen list (a tree path's "\" as "/"), when it is a folder or a list of the web.</summary>
        Private Sub ExploreButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExploreButton.Click
            Dim folderPath As String = FolderUrlTextBox.Text.Replace("\"c, "/"c)
            Dim listUrl As String = If(_destinationListUrl, String.Empty)
            If String.IsNullOrEmpty(listUrl) Then Exit Sub
            If Not ValidateDestinationPath(listUrl) Then Exit Sub
            If String.IsNullOrEmpty(folderPath) Then
                _destinationUrl = listUrl
            ElseIf folderPath.StartsWith("/") Then
                _destinationUrl = listUrl & folderPath
            Else
                _destinationUrl = listUrl & "/" & folderPath
            End If
            ShowProcessStatusDialog(Nothing, ExploreFolderProcess)
            If _objectType = RemoteObjectType.Folder Or _objectType = RemoteObjectType.List Then
                LoadSource(_destinationUrl)
            End If
        End Sub

        Private Sub RefreshSourceButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshSourceButton.Click
            SourceTreeView.RefreshSelectedNode(CType(SourceTreeView.SelectedNode, SPTreeNode))
            ShowListViewItemsCount()
            ActivateButtons()
        End Sub

        Private Sub SourceFoldersOnlyOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SourceFoldersOnlyOption.Click
            ShowSourceItems(True, False)
        End Sub

        Private Sub SourceFilesOnlyOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SourceFilesOnlyOption.Click
            ShowSourceItems(False, True)
        End Sub

        Private Sub SourceFoldersAndFilesOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SourceFoldersAndFilesOption.Click
            ShowSourceItems(True, True)
        End Sub

        ''' <summary>Shows folders, files or both in the source list, and reloads the selected node.</summary>
        Private Sub ShowSourceItems(ByVal folders As Boolean, ByVal files As Boolean)
            SourceFoldersOnlyOption.Checked = folders And Not files
            SourceFilesOnlyOption.Checked = files And Not folders
            SourceFoldersAndFilesOption.Checked = folders And files
            SourceTreeView.IncludeChildFolders = folders
            SourceTreeView.IncludeChildFiles = files
            SourceListView.ShowFolders = folders
            SourceTreeView.RefreshSelectedNode(CType(SourceTreeView.SelectedNode, SPTreeNode))
            ShowListViewItemsCount()
        End Sub
#End Region

    End Class

End Namespace
