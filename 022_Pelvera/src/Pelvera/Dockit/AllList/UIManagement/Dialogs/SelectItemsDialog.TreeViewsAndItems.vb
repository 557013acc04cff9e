' Connects the source SharePoint tree to its view menus, and moves picked tree or list items into
' the task's shared UpdateItems table as update or delete entries. When the source tree raises
' ListChange, the view drop-downs are rebuilt. Clicking a view entry makes it the only checked one
' and reloads the selected node under that view. AddItemsToUpdate and AddItemsToDelete take either
' the tree's selected node or the list view's selected items, depending on
' isExplorerViewSelectedPreviously, add them through Me.Invoke on the form's thread, and gather
' any failures into one message. The RemoveAll methods delete matching rows from the same table;
' every bulk change freezes the grid's redraw and releases it in Finally.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement.Common
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement
Imports System.Web


Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Partial Public Class SelectItemsDialog
    Inherits System.Windows.Forms.Form
#Region "Membets"
#End Region

#Region "Controls"
#End Region

#Region "Select Items to Update ToolStrip Event Handlers"
    ''' <summary>
    ''' Rebuilds the source view menu from the new list's views, all unchecked. It then clears the
    ''' tree's selected view, root site collection and hidden-list flag, so nothing from the
    ''' previous list applies until a view entry is clicked.
    ''' </summary>
    Private Sub SourceTreeView_ListChange(ByVal sender As Object, ByVal e As ViewListChangeEventArgs) Handles SourceTreeView.ListChange
        Try

            SourceViewList.Items.Clear()
            Dim viewMenuItem As ViewMenuItem
            For Each view As ViewModel In e.ViewList
                viewMenuItem = New ViewMenuItem(view, AddressOf SourceViewMenuItem_Click)
                viewMenuItem.Checked = False
                SourceViewList.Items.Add(viewMenuItem)
            Next
            SourceTreeView.SelectedView = Nothing
            SourceTreeView.RootSiteCollectionUrl = Guid.Empty
            SourceTreeView.ShowHiddenLists = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], BrowseViewListLoadError, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the destination view menu the same way, with clicks routed to
    ''' DestinationViewMenuItem_Click. It runs on the same SourceTreeView.ListChange event as the
    ''' handler above but leaves the tree's settings alone.
    ''' </summary>
    Private Sub DestinationTreeView_ListChange(ByVal sender As Object, ByVal e As ViewListChangeEventArgs) Handles SourceTreeView.ListChange
        Try

            DestinationViewList.Items.Clear()
            Dim viewMenuItem As ViewMenuItem
            For Each view As ViewModel In e.ViewList
                viewMenuItem = New ViewMenuItem(view, AddressOf DestinationViewMenuItem_Click)
                viewMenuItem.Checked = False
                DestinationViewList.Items.Add(viewMenuItem)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], UpdateViewListLoadError, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Works like a radio group: the previously checked entry is always unchecked first. A
    ''' different entry becomes current, is checked, and pushes its view, root site collection and
    ''' hidden-list flag to the tree. Clicking the current entry again only unchecks it; it stays
    ''' current, so further clicks on it change nothing until another entry is picked.
    ''' </summary>
    Private Sub SourceViewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim viewMenuItem As ViewMenuItem = DirectCast(sender, ViewMenuItem)
        Try
            ' This is reset on every click, whether or not the selection changes.
            SourceTreeView.IncludeHiddenLists = False
            If Not sourceCurrentViewMenu Is Nothing Then
                sourceCurrentViewMenu.Checked = False
            End If
            If sourceCurrentViewMenu IsNot viewMenuItem Then
                sourceCurrentViewMenu = viewMenuItem
                sourceCurrentViewMenu.Checked = True
                SourceViewPage.Text = viewMenuItem.Text
                SourceTreeView.SelectedView = sourceCurrentViewMenu.View()
                SourceTreeView.RootSiteCollectionUrl = viewMenuItem.RootSiteCollectionUrl()
                SourceTreeView.ShowHiddenLists = viewMenuItem.IsHiddenListClicked

                ' The node is refreshed only after all three tree settings above are set, so the
                ' reload uses the newly chosen view.
                SourceTreeView.RefreshSelectedNode(CType(SourceTreeView.SelectedNode, SPTreeNode))

            End If
            ' The count is refreshed on every click, including clicks that leave the selection
            ' unchanged.
            Call ShowListViewItemsCount()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DocumentLibraryViewListSelectionError, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same check and uncheck logic as the source handler but only updates the menu and
    ''' the page caption; the tree is never touched.
    ''' </summary>
    Private Sub DestinationViewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim viewMenuItem As ViewMenuItem = DirectCast(sender, ViewMenuItem)
        Try
            If Not destinationCurrentViewMenu Is Nothing Then
                destinationCurrentViewMenu.Checked = False
            End If
            If destinationCurrentViewMenu IsNot viewMenuItem Then
                destinationCurrentViewMenu = viewMenuItem
                destinationCurrentViewMenu.Checked = True
                DestinationViewPage.Text = viewMenuItem.Text

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DocumentLibraryViewListSelectionError, ex.Message)
        End Try
    End Sub
#End Region

#Region "LoadSources and its Dependent Procedures"
    ''' <summary>
    ''' Order matters here. The request manager is loaded first, and the root URL is set before
    ''' LoadRootNode so that the root node is built from that URL. Select then gives the tree focus.
    ''' A failure is only logged, so the caller continues as if the load succeeded.
    ''' </summary>
    Private Sub LoadSource(ByVal rootUrl As String)
        Try

            Me.SourceTreeView.LoadWeb(_sourceWeb.RequestManager)
            Me.SourceTreeView.RootWebUrl = rootUrl
            Me.SourceTreeView.LoadRootNode()
            Me.SourceTreeView.Select()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], LoadSourceError, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Expands only the first top-level node. If the tree has no nodes, Nodes(0) throws and the
    ''' error is logged as ExpandNodeError rather than passed up. A Nothing view does nothing.
    ''' </summary>
    Private Sub ExpandFirstNode(ByVal view As SPTreeView)
        If Not view Is Nothing Then
            Dim rootNode As SPTreeNode = Nothing
            Try
                rootNode = CType(view.Nodes(0), SPTreeNode)
                If Not rootNode Is Nothing Then
                    rootNode.Expand()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], ExpandNodeError, ex.Message)
            End Try
        End If
    End Sub
#End Region

#Region "Dialog Navigation Event Handlers"
    Private Sub EnableNavigationButtons()
        ' The Move buttons order the update grid's rows (the page they stand on): Top and Up need a row
        ' above the current one, Down and Last a row below it; with no current row all four are off.
        Dim currentRow As DataGridViewRow = UpdateItemsGrid.CurrentRow
        ' Example: with 5 rows and the current row at index 4, Top and Up are on but Down and Last
        ' are off, since 4 < 4 is false. With a single row at index 0, all four buttons are off.
        Dim index As Integer = If(currentRow Is Nothing, -1, currentRow.Index)
        MoveTopButton.Enabled = index > 0
        MoveUpButton.Enabled = index > 0
        MoveDownButton.Enabled = index >= 0 AndAlso index < UpdateItemsGrid.Rows.Count - 1
        MoveLastButton.Enabled = MoveDownButton.Enabled
    End Sub

#End Region

#Region "Update Item Count"
    ''' <summary>
    ''' The grids are refreshed first so the counts match the table. Three rows give "3" followed by
    ''' the ItemsCount text. An empty grid clears its label instead of showing zero.
    ''' </summary>
    Private Sub ShowItemCount()
        UpdateItemsGrid.Refresh()
        DeleteItemsGrid.Refresh()
        'Show item to update count
        If UpdateItemsGrid.Rows.Count > 0 Then
            ItemToUpdateCountLabel.Text = UpdateItemsGrid.Rows.Count & ItemsCount
        Else
            ItemToUpdateCountLabel.Text = ""
        End If
        'Show item to delete count
        If DeleteItemsGrid.Rows.Count > 0 Then
            ItemToDeleteCountLabel.Text = DeleteItemsGrid.Rows.Count & ItemsCount
        Else
            ItemToDeleteCountLabel.Text = ""
        End If
    End Sub
#End Region

#Region "CallBacks from Update Items Page"
    ''' <summary>
    ''' Only Folder, Document and Calendar nodes are added, each through UpdateItems.Add(url, text,
    ''' UpdateChanges). A False result records the URL as one line in errorMessageBuilder. Nodes of
    ''' other types are logged and skipped and are not counted as failures.
    ''' </summary>
    Private Sub AddItemsToUpdate()
        Dim errorMessageBuilder As New System.Text.StringBuilder
        Dim errorButtonMessage As String = String.Empty
        Dim currentNodeNumber As Integer = 0
        Dim totalNodeCount As Integer = 0
        processStatusUpdater.OnProcessStatusUpdate(ItemListEnumeratingStatusText)
        Try
            ' The tab switch goes through the tab control's own Invoke, so it runs on that
            ' control's thread.
            Me.DestinationTabControl.Invoke(New SelectTabCallBack(AddressOf Me.DestinationTabControl.SelectTab), New Object() {Me.UpdateItemsPage})
            GridView.LockWindowUpdate(UpdateItemsGrid.Handle)
            ' The grid is unbound and frozen while the shared table gains rows.
            UpdateItemsGrid.DataSource = Nothing

            Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))

            ' In explorer view only the tree's single selected node is added; otherwise every
            ' selected list view item is added.
            If isExplorerViewSelectedPreviously = True Then
                Dim selectedNode As SPTreeNode = CType(SourceTreeView.SelectedNode, SPTreeNode)

                If Not selectedNode Is Nothing Then
                    Select Case selectedNode.SharePointTreeNodeType
                        Case Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Document, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Calendar
                            ' A single node reports progress only as 0 and then 100.
                            processStatusUpdater.OnProcessStatusUpdate(ItemListEnumeratingStatusText, 0)
                            If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.UpdateItems.Add), New Object() {selectedNode.SharePointItemUrl, selectedNode.Text, UpdateChanges})) Then
                                errorMessageBuilder.AppendLine(selectedNode.SharePointItemUrl)
                            End If
                            processStatusUpdater.OnProcessStatusUpdate(ItemListEnumeratingStatusText, 100)
                        Case Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], AddItemsOnUpdateCheckedNodeError, selectedNode.SharePointItemUrl, selectedNode.SharePointTreeNodeType)
                    End Select
                End If
            Else
                With Me.SourceListView
                    totalNodeCount = .SelectedItems.Count
                    For Each item As SPListViewItem In .SelectedItems
                        currentNodeNumber = currentNodeNumber + 1
                        ' Example: with 3 selected items, CInt rounds 33.3, 66.7 and 100 to 33, 67
                        ' and 100. totalNodeCount cannot be zero here, because the loop body runs
                        ' only when there are items.
                        processStatusUpdater.OnProcessStatusUpdate(ItemListEnumeratingStatusText, CInt(currentNodeNumber / totalNodeCount * 100))
                        Dim currentNode As SPTreeNode = CType(item.Tag, SPTreeNode)
                        ' An exception from one item is logged and its message kept, and the loop
                        ' goes on. Only the last message survives. The cast on the line above is
                        ' outside this Try, so a Tag that is not an SPTreeNode ends the whole loop
                        ' through the outer Catch.
                        Try
                            Select Case currentNode.SharePointTreeNodeType
                                Case Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Document, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Calendar
                                    If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.UpdateItems.Add), New Object() {CType(item.Tag, SPTreeNode).SharePointItemUrl, currentNode.Text, UpdateChanges})) Then
                                        errorMessageBuilder.AppendLine(CType(item.Tag, SPTreeNode).SharePointItemUrl)
                                    End If
                                Case Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], AddItemsOnUpdateListItemCheckedNodeError, currentNode.SharePointItemUrl, currentNode.SharePointTreeNodeType)

                            End Select
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], AddItemsOnUpdateListItemCheckedNodeError, ex.Message)
                            errorButtonMessage = ex.Message
                        End Try
                    Next
                End With
            End If

            ' Failed items are counted by line. Ten or more failed items show the generic
            ' ManyItemsCannotAdded message instead of the list of URLs.
            Dim failedItemCount As Integer = errorMessageBuilder.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length
            ' Example: 3 failed URLs show the URL list, and 12 show the generic message. The last
            ' caught exception message is shown only when no Add call returned False.
            If failedItemCount > 0 And failedItemCount < 10 Then
                Me.Invoke(Function() errorMessageBuilder.ShowAsDialog())
            ElseIf failedItemCount >= 10 Then
                Me.Invoke(Function() MessageBox.Show(processStatusUpdater.UpdaterUI, ManyItemsCannotAdded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
            Else

                If errorButtonMessage <> String.Empty Then
                    Me.Invoke(Function() errorButtonMessage.ShowAsDialog())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], AddItemButtonOnClickError, ex.Message)
        Finally
            ' IntPtr.Zero releases the redraw lock. This is done in Finally so an error does not
            ' leave the grid frozen.
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors AddItemsToUpdate but uses the delete page, DeleteChanges and the delete-specific log
    ''' entries. Both methods add to the same UpdateItems table, and the change kind tells the
    ''' entries apart.
    ''' </summary>
    Private Sub AddItemsToDelete()
        Dim errorMessageBuilder As New System.Text.StringBuilder
        Dim errorButtonMessage As String = String.Empty
        Dim currentNodeNumber As Integer = 0
        Dim totalNodeCount As Integer = 0
        processStatusUpdater.OnProcessStatusUpdate(DeleteItemListEnumeratingStatusText)
        Try
            Me.DestinationTabControl.Invoke(New SelectTabCallBack(AddressOf Me.DestinationTabControl.SelectTab), New Object() {Me.DeleteItemsPage})
            GridView.LockWindowUpdate(DeleteItemsGrid.Handle)
            DeleteItemsGrid.DataSource = Nothing

            Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))

            If isExplorerViewSelectedPreviously = True Then
                Dim selectedNode As SPTreeNode = CType(SourceTreeView.SelectedNode, SPTreeNode)

                If Not selectedNode Is Nothing Then
                    Select Case selectedNode.SharePointTreeNodeType
                        Case Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Document, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Calendar
                            processStatusUpdater.OnProcessStatusUpdate(DeleteItemListEnumeratingStatusText, 0)
                            If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.UpdateItems.Add), New Object() {selectedNode.SharePointItemUrl, selectedNode.Text, DeleteChanges})) Then
                                errorMessageBuilder.AppendLine(selectedNode.SharePointItemUrl)
                            End If
                            processStatusUpdater.OnProcessStatusUpdate(DeleteItemListEnumeratingStatusText, 100)
                        Case Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DeleteItemsOnUpdateCheckedNodeError, selectedNode.SharePointItemUrl, selectedNode.SharePointTreeNodeType)
                    End Select
                End If
            Else
                With Me.SourceListView
                    totalNodeCount = .SelectedItems.Count
                    For Each item As SPListViewItem In .SelectedItems
                        currentNodeNumber = currentNodeNumber + 1
                        processStatusUpdater.OnProcessStatusUpdate(DeleteItemListEnumeratingStatusText, CInt(currentNodeNumber / totalNodeCount * 100))
                        ' As in the update loop, this cast is outside the per-item Try, so a bad
                        ' Tag ends the loop through the outer Catch.
                        Dim currentNode As SPTreeNode = CType(item.Tag, SPTreeNode)
                        Try
                            Select Case currentNode.SharePointTreeNodeType
                                Case Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Document, Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Calendar
                                    If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.UpdateItems.Add), New Object() {CType(item.Tag, SPTreeNode).SharePointItemUrl, currentNode.Text, DeleteChanges})) Then
                                        errorMessageBuilder.AppendLine(CType(item.Tag, SPTreeNode).SharePointItemUrl)
                                    End If
                                Case Else
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DeleteItemsOnUpdateListItemCheckedNodeError, currentNode.SharePointItemUrl, currentNode.SharePointTreeNodeType)

                            End Select
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DeleteItemsOnUpdateListItemCheckedNodeError, ex.Message)
                            errorButtonMessage = ex.Message
                        End Try
                    Next
                End With
            End If
            ' Uses the same thresholds as the update path: 1 to 9 failed URLs are listed, and 10
            ' or more give ManyItemsCannotAdded.
            Dim failedItemCount As Integer = errorMessageBuilder.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length
            If failedItemCount > 0 And failedItemCount < 10 Then
                Me.Invoke(Function() errorMessageBuilder.ShowAsDialog())
            ElseIf failedItemCount >= 10 Then
                Me.Invoke(Function() MessageBox.Show(processStatusUpdater.UpdaterUI, ManyItemsCannotAdded, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
            Else
                If errorButtonMessage <> String.Empty Then
                    Me.Invoke(Function() errorButtonMessage.ShowAsDialog())
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DeleteItemButtonOnClickError, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
#End Region

#Region "Removing Items to Update and Items to Delete"
    ''' <summary>
    ''' Strips every trailing slash, then URL-decodes, writing the result back through ByRef.
    ''' Example: "a/b%20c//" becomes "a/b%20c/", then "a/b%20c", then "a/b c". A lone "/" becomes an
    ''' empty string. The function returns False only when an exception is raised, such as for a
    ''' Nothing path.
    ''' </summary>
    Private Function ValidateDestinationPath(ByRef destinationPath As String) As Boolean
        ValidateDestinationPath = False
        Try
            While (destinationPath.EndsWith("/"))
                destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf("/"))
            End While
            destinationPath = HttpUtility.UrlDecode(destinationPath)
            ValidateDestinationPath = True
        Catch ex As Exception
            ValidateDestinationPath = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], DestinationPathError, ex.Message)
        End Try
    End Function
    Private Sub RemoveAllItemsToUpdate()
        Dim items() As DataRow = Nothing
        Dim rowIndex As Integer = 0
        Try
            processStatusUpdater.MarqueeStyle = True
            ' Select with the UpdateItems filter returns only the update-page rows of the shared
            ' table, so delete-page rows stay in place.
            items = _taskSettings.UpdateItems.ContentTable.Select(UpdateItems)
            Dim itemslength As Integer = items.Length
            GridView.LockWindowUpdate(UpdateItemsGrid.Handle)
            UpdateItemsGrid.DataSource = Nothing

            Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))

            ' Select returned a separate array, so deleting rows from the table does not shift it.
            ' Rows already in the Deleted state are skipped, because calling Delete on them again
            ' would throw.
            rowIndex = itemslength - 1
            Do While (rowIndex >= 0)
                Dim dr As DataRow = items(rowIndex)
                If dr.RowState <> DataRowState.Deleted Then
                    dr.Delete()
                End If
                rowIndex = rowIndex - 1
            Loop
            ' AcceptChanges removes the deleted rows for good and marks every remaining row as
            ' Unchanged. This covers the whole table, including pending changes on delete-page
            ' rows.
            _taskSettings.UpdateItems.ContentTable.AcceptChanges()


            ShowItemCount()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], RemoveAllItemsToUpdateError, ex.Message)
        Finally

            GridView.LockWindowUpdate(IntPtr.Zero)
            ' The marquee is reset and the grid unlocked in Finally, so both are restored even
            ' after a failure.
            processStatusUpdater.MarqueeStyle = False
            items = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors RemoveAllItemsToUpdate but uses the DeleteItems filter and the delete grid. The same
    ''' table-wide AcceptChanges then also settles pending update-page rows.
    ''' </summary>
    Private Sub RemoveAllItemsToDelete()
        Dim items() As DataRow = Nothing
        Dim rowIndex As Integer = 0
        Try
            processStatusUpdater.MarqueeStyle = True
            items = _taskSettings.UpdateItems.ContentTable.Select(DeleteItems)
            Dim itemsLength As Integer = items.Length
            GridView.LockWindowUpdate(DeleteItemsGrid.Handle)
            DeleteItemsGrid.DataSource = Nothing

            Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))

            rowIndex = itemsLength - 1
            Do While (rowIndex >= 0)
                Dim dr As DataRow = items(rowIndex)
                If dr.RowState <> DataRowState.Deleted Then
                    dr.Delete()
                End If
                rowIndex = rowIndex - 1
            Loop
            _taskSettings.UpdateItems.ContentTable.AcceptChanges()

            ShowItemCount()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog([Module], RemoveAllItemsToDeleteError, ex.Message)
        Finally

            GridView.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.MarqueeStyle = False
            items = Nothing
        End Try

    End Sub
#End Region

#Region "Update Tool Strip Invalidating Based on the Source Search"
    ''' <summary>
    ''' Both source tool menus are enabled only for Document or Folder nodes. Calendar nodes, which
    ''' the add methods accept, switch them off. With no selected node, both menus keep their
    ''' previous state.
    ''' </summary>
    Private Sub InvalidateSourceToolBar()

        Dim selectedNode As SPTreeNode = CType(SourceTreeView.SelectedNode, SPTreeNode)

        If Not selectedNode Is Nothing Then
            Dim enableStateForToolMenu As Boolean = selectedNode.SharePointTreeNodeType = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Document Or selectedNode.SharePointTreeNodeType = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.Folder
            SourceBrowseLevelOptions.Enabled = enableStateForToolMenu
            SourceViewOptions.Enabled = enableStateForToolMenu
        End If
    End Sub
#End Region

#Region "ProgressUpdateEventHandler Generation"
#End Region

End Class
End Namespace
