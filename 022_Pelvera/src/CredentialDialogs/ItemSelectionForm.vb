' Provides a dialog that connects to a remote site using the task's destination site settings and
' the given credential, loads that site's lists into a drop-down, and shows a chosen list's
' folders and items in a tree and list explorer. The user moves selected source items into an
' update queue or a delete queue; both queues are filtered DataViews over one ContentTable held by
' TaskSettings.DestinationsToUpdate, and OK accepts while Cancel rejects the table's pending
' changes. Every long step goes through StartProcess, which creates a ProcessStatusUpdater whose
' ProcessStart event reaches ProcessStartHandler, and that handler dispatches on the process name.
' The Shown handler needs Tasksettings and SourceWeb set beforehand, because it builds the tabs,
' list menu, tree and grid views from them. The nested RemoteSiteConnector builds the connection
' key used by ConnectToSite and opens remote lists, keeping the last opened web in a shared field.
Imports System.Web
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.UI
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI
Imports Connections
Imports CredentialHelpers


Namespace CredentialDialogs
Public Class ItemSelectionForm

    ''' <summary>
    ''' Task settings read and edited in place: DestinationSite supplies the URLs, authentication
    ''' and provider used to connect, and DestinationsToUpdate.ContentTable holds every queued row
    ''' for both grids.
    ''' </summary>
    Private m_settings As TaskSettings
    ''' <summary>
    ''' Credential handed to SiteConnector in ConnectToSite and exposed through SourceCredential.
    ''' </summary>
    Private m_credential As System.Net.NetworkCredential
    Private m_sourceUrlTag As String
    Private m_isAddItemsToUpdate As Boolean
    Private m_isShown As Boolean
    ''' <summary>
    ''' Type of the remote object resolved for the selected list; RemoteListSelection acts only when
    ''' it is List, and the connect branch of ProcessStartHandler also checks it for List or Folder.
    ''' </summary>
    Private m_objectType As RemoteObjectType
    ''' <summary>
    ''' Object resolved by LoadList for the selected list URL; RemoteListSelection casts it to
    ''' ConnectedList.
    ''' </summary>
    Private m_remoteObject As Object
    ''' <summary>
    ''' URL of the chosen list; LoadList and ExploreFolder build on it, and DialogShown may seed it
    ''' from the destination URL with its trailing slashes stripped.
    ''' </summary>
    Private m_selectedListUrl As String
    ''' <summary>
    ''' Maps each visible list title to its URL, filled by LoadAllLists; titles are the menu
    ''' captions, so SelectList looks up by key while SelectListByTitle matches on the value.
    ''' </summary>
    Private m_lists As Dictionary(Of String, String)
    ''' <summary>
    ''' Both views wrap the same ContentTable; their RowFilter expressions decide which rows appear
    ''' in the update grid and which in the delete grid.
    ''' </summary>
    Private m_updateView As DataView
    Private m_deleteView As DataView
    ''' <summary>
    ''' Title of the chosen list; SourceTreeAfterSelect cuts it from the front of node paths.
    ''' </summary>
    Private m_selectedListTitle As String
    ''' <summary>
    ''' True while the source tree has focus; the add buttons then validate the tree's selected node
    ''' instead of requiring a selection in the source list view.
    ''' </summary>
    Private m_isTreeSelection As Boolean
    ''' <summary>
    ''' Only non-Nothing while StartProcess runs; WithEvents rewires ProcessStartHandler to each new
    ''' instance assigned there.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater
    Private m_isDirty As Boolean
    ''' <summary>
    ''' Empty after a successful connect, otherwise the reason ConnectToSite gathered;
    ''' ProcessStartHandler uses a non-empty value to reset the source controls.
    ''' </summary>
    Private m_connectError As String
    ''' <summary>
    ''' Copied from DestinationSite.TargetLibraryUrl at connect time; when non-empty the connect
    ''' branch preselects that list and loads its tree.
    ''' </summary>
    Private m_targetLibraryUrl As String
    ''' <summary>
    ''' Web that all remote calls go through, set by the caller through SourceWeb or replaced by
    ''' ConnectToSite; its request manager is handed to the source tree in LoadTree.
    ''' </summary>
    Private m_sourceWeb As RemoteWeb
    ''' <summary>
    ''' ConnectedList obtained by RemoteListSelection; ExploreFolder resolves typed folder paths
    ''' through it and does nothing while it is Nothing.
    ''' </summary>
    Private m_destinationList As ConnectedList
    Private m_connector As SiteConnector
    ''' <summary>
    ''' The view menu items currently chosen in the source and destination view lists, remembered so
    ''' the previous check mark can be cleared.
    ''' </summary>
    Private m_sourceViewItem As ViewlistMenuItem
    Private m_destinationViewItem As ViewlistMenuItem
    ''' <summary>
    ''' Shared by all instances: the web opened by the last successful
    ''' RemoteSiteConnector.OpenRemoteSite call, kept there so that call's Finally block does not
    ''' dispose it.
    ''' </summary>
    Private Shared s_connectedWeb As RemoteWeb

    Public Property Tasksettings() As TaskSettings
        Get
            Return m_settings
        End Get
        Set(ByVal value As TaskSettings)
            m_settings = value
        End Set
    End Property

    Public Property SourceWeb() As RemoteWeb
        Get
            Return m_sourceWeb
        End Get
        Set(ByVal value As RemoteWeb)
            m_sourceWeb = value
        End Set
    End Property

    Public Property SourceCredential() As System.Net.NetworkCredential
        Get
            Return Me.m_credential
        End Get
        Set(ByVal value As System.Net.NetworkCredential)
            Me.m_credential = value
        End Set
    End Property

    Public Property SourceUrlTag() As String
        Get
            Return m_sourceUrlTag
        End Get
        Set(ByVal value As String)
            m_sourceUrlTag = value
        End Set
    End Property

    Public ReadOnly Property DestinationList() As ConnectedList
        Get
            Return m_destinationList
        End Get
    End Property

    ''' <summary>
    ''' When True, DialogShown selects the update tab and sorts the update grid; otherwise it
    ''' selects the delete tab and sorts the delete grid. The constructor defaults it to True.
    ''' </summary>
    Public Property IsAddItemsToUpdate() As Boolean
        Get
            Return m_isAddItemsToUpdate
        End Get
        Set(ByVal value As Boolean)
            m_isAddItemsToUpdate = value
        End Set
    End Property

    Private Sub OnDialogClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        m_isShown = False
    End Sub

    ''' <summary>
    ''' Selects the list whose url matches the given value.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectListByTitle(ByVal ListTitle As String)
        ' Matches on the dictionary value, the list URL, trimming both sides; on a hit the
        ' argument becomes m_selectedListUrl and the key, the title, becomes m_selectedListTitle
        ' and the button caption. For example, entry ("Docs", "/sites/a/Docs") and argument "
        ' /sites/a/Docs" select Docs. Without a match all three stay unchanged, and the loop
        ' enumerates a copy of m_lists rather than the field itself.
        Dim listCopy As Dictionary(Of String, String) = Nothing

        Try
            If m_lists IsNot Nothing Then
                listCopy = New Dictionary(Of String, String)(m_lists)
                'checks the selectedItem is present in list or not
                For Each value As KeyValuePair(Of String, String) In listCopy
                    If value.Value.Trim() = ListTitle.Trim() Then
                        m_selectedListUrl = ListTitle
                        m_selectedListTitle = value.Key
                        ListDropDownMenuButton.Text = value.Key
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Errors, including a Nothing ListTitle failing on Trim, are logged and leave the
            ' selection as it was.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : loadListByName() ", ex.Message)
        Finally
            If listCopy IsNot Nothing Then
                listCopy = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' add list to menu list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddListsToMenu()
        Dim listTitle As String

        ' Appends one drop-down entry per title, each with the first image of
        ' SelectItemsImageList. It does not clear existing entries; LoadAllLists does that, so
        ' callers run LoadAllLists first to avoid duplicate entries.
        If m_lists IsNot Nothing Then
            For Each listTitle In m_lists.Keys
                ListDropDownMenuButton.DropDownItems.Add(listTitle, SelectItemsImageList.Images(0))
            Next
        End If
    End Sub

    ''' <summary>
    ''' load all list from web service
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAllLists()
        Dim lists As ListCollection = Nothing
        Dim totalCount As Integer = 0
        Dim loadedCount As Integer = 0
        Try
            If m_sourceWeb IsNot Nothing Then
                ' Cancel is allowed here; the loop checks IsCancelRequested after each list, so
                ' cancelling leaves m_lists holding only the lists loaded so far.
                processStatusUpdater.CanCancel = True
                lists = m_sourceWeb.GetLists()
                ' m_lists is replaced only after GetLists succeeds; if the fetch throws, the
                ' previous dictionary and menu entries remain.
                m_lists = New Dictionary(Of String, String)
                totalCount = lists.Count
                ListDropDownMenuButton.DropDownItems.Clear()
                For Each list As ConnectedList In lists
                    ' Skips lists whose BaseType is 1 and hidden lists. The percentage divides by
                    ' the full count, including skipped lists: with 8 lists and 3 loaded, 3 / 8 *
                    ' 100 = 37.5, which CInt rounds to 38, so the bar stays below 100 whenever
                    ' lists are skipped. With zero lists the loop body never runs, so the division
                    ' is never reached.
                    If list.BaseType <> 1 AndAlso (Not list.Hidden) Then
                        loadedCount = loadedCount + 1
                        processStatusUpdater.OnProcessStatusUpdate("Loading List : [" & list.Title & "]", CInt(loadedCount / totalCount * 100))
                        ' Dictionary.Add throws on a duplicate title; the exception is caught
                        ' below, so loading stops at that list and m_lists holds only the earlier
                        ' ones.
                        m_lists.Add(list.Title, list.Url)
                    End If
                    If (processStatusUpdater.IsCancelRequested) Then
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.loadAllList, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected list object.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadList()
        Try
            ' Both the selected URL and m_objectType are passed; on failure the error is only
            ' logged and m_remoteObject keeps its previous value.
            m_remoteObject = m_sourceWeb.GetListByName(m_selectedListUrl, m_objectType)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error in ItemSelectionForm.vb, Function : LoadList().", ex.Message)
        End Try
    End Sub

    Private Sub OkButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' The Ok process makes ProcessStartHandler accept all pending changes of ContentTable,
        ' committing every add and removal made while the dialog was open.
        StartProcess(Nothing, BaseTitle.Ok)
    End Sub

    Private Sub CancelButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        ' Unbinds whichever grid sits on the selected tab, chosen by its literal caption. The
        ' Cancel process then rejects all pending changes of ContentTable, restoring rows marked
        ' Deleted and dropping rows added since the last AcceptChanges.
        If (Me.DestinationTabControl.SelectedTab.Text = "Update items") Then
            Me.UpdateItemsGrid.DataSource = Nothing
        Else
            Me.DeleteItemsGrid.DataSource = Nothing
        End If
        StartProcess(Nothing, BaseTitle.Cancel)
    End Sub

    Private Sub RemoveItemForUpdateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveItemsForUpdateButton.Click
        ''* Get the currently selected item in the DataGridView and remove from paste container
        Dim currentRow As DataGridViewRow = Me.UpdateItemsGrid.CurrentRow
        Dim rowIndex As Integer
        Dim lastRow As Integer
        Dim isBeyondLast As Integer
        Dim selectLast As Integer

        If Not currentRow Is Nothing Then
            rowIndex = currentRow.Index
            ' The key passed to RemoveItem is the value of the second cell of the current row,
            ' converted to a string.
            m_settings.DestinationsToUpdate.RemoveItem(CStr(currentRow.Cells(1).Value))

            ' GetLastRow gives the last row's index, or -1 for an empty grid. If the removed row's
            ' old index lies past the last index read now, the last remaining row is selected:
            ' with rows 0 to 4 and row 4 removed, lastRow becomes 3 and 4 > 3 selects row 3. The
            ' And is bitwise on the 1 and 0 flags.
            lastRow = Me.UpdateItemsGrid.Rows.GetLastRow(DataGridViewElementStates.None)
            If lastRow <> -1 AndAlso rowIndex > lastRow Then
                isBeyondLast = 1
            Else
                isBeyondLast = 0
            End If
            selectLast = isBeyondLast And If(lastRow < Me.UpdateItemsGrid.Rows.Count, 1, 0)

            If (selectLast = 1) Then
                Me.UpdateItemsGrid.Rows(lastRow).Selected = True
            End If
            UpdateItemCountLabels()
        End If
        ' Runs even with no current row, so button states always follow the current counts.
        EnableButtons()
    End Sub

    Private Sub RemoveAllItemsForUpdateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllItemsForUpdateButton.Click
        ''* Clear the Destination Items container
        RemoveAllItemsForUpdate()
    End Sub

    Private Sub RemoveAllItemsForUpdate()
        ' The UpdateItems process deletes the update rows while the grid is unbound. Only
        ' afterwards is the grid rebound to m_updateView and sorted by the hidden SNo column, so
        ' the remaining queue keeps its order.
        StartProcess(Nothing, BaseTitle.UpdateItems)
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        Me.UpdateItemsGrid.AutoGenerateColumns = False
        Me.UpdateItemsGrid.DataSource = Me.m_updateView
        Me.UpdateItemsGrid.Sort(UpdateItemsGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)
        RefreshGrid()
        Cursor.Current = Cursors.Default
        UpdateItemCountLabels()
        EnableButtons()
    End Sub

    Private Sub RemoveAllItemsForDelete()
        Try
            ' Same sequence as RemoveAllItemsForUpdate for the delete queue, sorting by SNoDelete,
            ' with any failure logged.
            StartProcess(Nothing, BaseTitle.DeleteItems)
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            Me.DeleteItemsGrid.AutoGenerateColumns = False
            Me.DeleteItemsGrid.DataSource = Me.m_deleteView
            Me.DeleteItemsGrid.Sort(Me.DeleteItemsGrid.Columns("SNoDelete"), System.ComponentModel.ListSortDirection.Ascending)
            RefreshGrid()
            Cursor.Current = Cursors.Default
            UpdateItemCountLabels()
            EnableButtons()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.DeleteItems, ex.Message)
        End Try
    End Sub

    Private Sub MoveItemUp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ''* Get the current selected row and its previous row
            Dim currentRow As DataGridViewRow = Me.UpdateItemsGrid.CurrentRow
            ' Reads the row at index - 1, so on the first row Rows(-1) throws; the exception is
            ' logged and the order stays unchanged.
            Dim previousRow As DataGridViewRow = Me.UpdateItemsGrid.Rows(currentRow.Index - 1)

            ''*Exchange the Sno values to exchange the position of previous and current rows
            Dim serialNumber As Double = CDbl(currentRow.Cells("SNo").Value)
            currentRow.Cells("SNo").Value = previousRow.Cells("SNo").Value
            previousRow.Cells("SNo").Value = serialNumber
            Me.UpdateItemsGrid.CurrentCell = previousRow.Cells("DestinationDataGridViewColumn")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : moveUpBtn() ", ex.Message)
        Finally
            RefreshGrid()
        End Try
    End Sub

    Private Sub MoveItemToTop(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim firstRow As DataGridViewRow
            Dim currentRow As DataGridViewRow = Me.UpdateItemsGrid.CurrentRow
            firstRow = Me.UpdateItemsGrid.Rows(0)
            ''*Give the current row a Sno value before the first row.
            currentRow.Cells("SNo").Value = firstRow.Cells("SNo").Value - 1
            Me.UpdateItemsGrid.CurrentCell = firstRow.Cells("DestinationDataGridViewColumn")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : moveTopBtn() ", ex.Message)
        Finally
            RefreshGrid()
        End Try
    End Sub

    Private Sub MoveItemToLast(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim currentRow As DataGridViewRow = Me.UpdateItemsGrid.CurrentRow
            ' Mirrors MoveItemToTop using the last row's SNo plus one, so a last value of 7 gives
            ' 8. On an empty grid the index is -1 and the resulting exception is logged.
            Dim lastRow As DataGridViewRow = Me.UpdateItemsGrid.Rows(Me.UpdateItemsGrid.Rows.Count - 1)
            currentRow.Cells("SNo").Value = lastRow.Cells("SNo").Value + 1
            Me.UpdateItemsGrid.CurrentCell = lastRow.Cells("DestinationDataGridViewColumn")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : moveLastBtn() ", ex.Message)
        Finally
            RefreshGrid()
        End Try
    End Sub

    Private Sub MoveItemDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ''* Get the current selected row and its next row
            Dim currentRow As DataGridViewRow = Me.UpdateItemsGrid.CurrentRow
            ' On the last row, index + 1 is out of range and the exception is logged; otherwise
            ' the SNo values are swapped as in MoveItemUp.
            Dim nextRow As DataGridViewRow = Me.UpdateItemsGrid.Rows(currentRow.Index + 1)

            ''*Exchange the Sno values to exchange the position of next and current rows
            Dim serialNumber As Double = CDbl(currentRow.Cells("SNo").Value)
            currentRow.Cells("SNo").Value = nextRow.Cells("SNo").Value
            nextRow.Cells("SNo").Value = serialNumber
            Me.UpdateItemsGrid.CurrentCell = nextRow.Cells("DestinationDataGridViewColumn")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : moveDownBtn() ", ex.Message)
        Finally
            RefreshGrid()
        End Try
    End Sub

    Private Sub SourceTreeEnter(ByVal sender As Object, ByVal e As EventArgs)
        m_isTreeSelection = True
    End Sub

    Private Sub SourceTreeLeave(ByVal sender As Object, ByVal e As EventArgs)
        m_isTreeSelection = False
    End Sub

    Private Sub SourceTreeAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        ' When the event carries no node, the first root node of the source tree is expanded
        ' instead.
        Dim node As ConnectorTreeNode = CType(e.Node, ConnectorTreeNode)
        If (node Is Nothing) Then
            Me.ExpandRootNode(Me.SourceTreeView)
        End If
        ' The folder box shows the node path with the selected list title cut from its front:
        ' title "Docs" and FullPath "Docs\Sub" give "\Sub". A path that does not start with the
        ' title under an ordinal compare is shown whole. Up stays disabled while the selected node
        ' is the tree's TopNode.
        If (Me.SourceTreeView.SelectedNode IsNot Nothing AndAlso (Not String.IsNullOrEmpty(node.FullPath) And Not String.IsNullOrEmpty(m_selectedListTitle))) Then
            If node.FullPath.StartsWith(m_selectedListTitle, StringComparison.Ordinal) Then
                Me.FolderUrlTextBox.Text = node.FullPath.Substring(m_selectedListTitle.Length)
            Else
                Me.FolderUrlTextBox.Text = node.FullPath
            End If
            If (Me.SourceTreeView.TopNode IsNot Nothing) Then
                Me.UpToolStripButton.Enabled = Not Me.SourceTreeView.SelectedNode.Equals(Me.SourceTreeView.TopNode)
            End If
        End If
        ' EnableButtons runs after EnableSourceButtons, so the count-based state it sets on
        ' SourceViewOptions and SourceBrowseLevelOptions is the one that remains.
        UpdateSourceViewPageText()
        EnableSourceButtons()
        EnableButtons()
    End Sub

    Private Sub SourceTreeViewListLoaded(ByVal sender As Object, ByVal e As ViewListLoadedEventArgs) Handles SourceTreeView.ViewListLoaded
        Dim menuItem As ViewlistMenuItem
        Try
            ' Rebuilds the source view menu from the loaded views, all unchecked, with
            ' SourceViewClick as each item's click handler.
            Me.SourceViewList.Items.Clear()

            For Each view As ViewDetail In e.ViewLists
                menuItem = New ViewlistMenuItem(view, AddressOf SourceViewClick)
                menuItem.Checked = False
                Me.SourceViewList.Items.Add(menuItem)
            Next
            ' Clears the view filter held by the tree, so no earlier view applies until
            ' SourceViewClick sets one.
            Me.SourceTreeView.ViewListInfo = Nothing
            Me.SourceTreeView.ViewListId = Guid.Empty
            Me.SourceTreeView.IncludeAllItems = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : SourceTreeView_ViewListLoaded() ", ex.Message)
        End Try
    End Sub

    Private Sub DestinationViewListLoaded(ByVal sender As Object, ByVal e As ViewListLoadedEventArgs)
        Dim menuItem As ViewlistMenuItem
        Try
            Me.DestinationViewList.Items.Clear()

            ' Unlike the source handler, this keeps destination view state only in the menu items
            ' and the page caption; nothing is pushed to a tree.
            For Each view As ViewDetail In e.ViewLists
                menuItem = New ViewlistMenuItem(view, AddressOf DestinationViewClick)
                menuItem.Checked = False
                Me.DestinationViewList.Items.Add(menuItem)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : FillDestinationViewLists() ", ex.Message)
        End Try
    End Sub

    Private Sub SourceViewClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedItem As ViewlistMenuItem = CType(sender, ViewlistMenuItem)
        Try
            ' Clears the previous check first, so clicking the item that is already current only
            ' removes its check mark and the tree keeps its view settings. A different item
            ' becomes current and checked, and its view info, view id and default-view flag are
            ' pushed to the tree before the tree repopulates from the selected node.
            If (m_sourceViewItem IsNot Nothing) Then
                m_sourceViewItem.Checked = False
            End If
            If (m_sourceViewItem IsNot selectedItem) Then
                m_sourceViewItem = selectedItem
                m_sourceViewItem.Checked = True
                Me.SourceViewPage.Text = selectedItem.Text
                Me.SourceTreeView.ViewListInfo = m_sourceViewItem.ViewInfo
                Me.SourceTreeView.ViewListId = selectedItem.ViewId
                Me.SourceTreeView.IncludeAllItems = selectedItem.IsDefaultView
                Me.SourceTreeView.PopulateExplorerResult(CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode))
            End If
            UpdateSourceViewPageText()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : SelectedView_Click() ", ex.Message)
        End Try
    End Sub

    Private Sub DestinationViewClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedItem As ViewlistMenuItem = CType(sender, ViewlistMenuItem)
        Try
            ' Same check-mark handling as SourceViewClick, but only the destination page caption
            ' changes.
            If (m_destinationViewItem IsNot Nothing) Then
                m_destinationViewItem.Checked = False
            End If
            If (m_destinationViewItem IsNot selectedItem) Then
                m_destinationViewItem = selectedItem
                m_destinationViewItem.Checked = True
                Me.DestinationViewPage.Text = selectedItem.Text
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : SelectedView_Click() ", ex.Message)
        End Try
    End Sub

    Private Sub LoadTree(ByVal url As String)
        Try
            ' The tree needs the source web's request manager before PopulateTreeNodes, and the
            ' URL becomes its root folder. Any failure, including a Nothing m_sourceWeb, is logged
            ' and the tree keeps its previous content.
            Me.SourceTreeView.RequestManager = m_sourceWeb.RequestManager
            Me.SourceTreeView.RootFolder = url
            Me.SourceTreeView.PopulateTreeNodes()
            Me.SourceTreeView.Select()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error : ItemSelectionForm.vb, Function : loadItemsAsQueryResult() ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' expand the parent node
    ''' </summary>
    ''' <param name="rootNode"></param>
    ''' <remarks></remarks>
    Private Sub ExpandRootNode(ByVal rootNode As ConnectorTree)
        If (rootNode IsNot Nothing) Then
            Dim firstNode As ConnectorTreeNode = Nothing
            Try
                ' Nodes(0) throws on an empty tree; that exception is logged rather than raised.
                firstNode = CType(rootNode.Nodes(0), ConnectorTreeNode)
                If (firstNode IsNot Nothing) Then
                    firstNode.Expand()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "EBVGE", ex.Message)
            End Try
        End If
    End Sub

    Private Sub RefreshGrid()
    End Sub

    ''' <summary>
    ''' Updates the item count labels of both grids.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateItemCountLabels()
        ' Each label is computed from its grid's row count after a refresh: 3 rows give "3"
        ' followed by the ItemCount text, while zero rows give an empty label rather than a zero
        ' count.
        Me.UpdateItemsGrid.Refresh()
        Me.DeleteItemsGrid.Refresh()
        If Me.UpdateItemsGrid.Rows.Count > 0 Then
            Me.ItemToUpdateCountLabel.Text = Me.UpdateItemsGrid.Rows.Count & BaseTitle.ItemCount
        Else
            Me.ItemToUpdateCountLabel.Text = ""
        End If
        If Me.DeleteItemsGrid.Rows.Count > 0 Then
            Me.ItemToDeleteCountLabel.Text = Me.DeleteItemsGrid.Rows.Count & BaseTitle.ItemCount
        Else
            Me.ItemToDeleteCountLabel.Text = ""
        End If
    End Sub

    Private Function StripTrailingSlash(ByRef url As String) As Boolean
        ' Works on the caller's variable through ByRef: every trailing slash is removed and the
        ' rest is URL-decoded, so "/sites/a%20b//" becomes "/sites/a b". Returns True unless an
        ' exception occurs; a Nothing url, for instance, is logged and returns False.
        Dim isStripped As Boolean = False
        Try
            While (url.EndsWith("/"))
                'if string contains slash at last,we should remove it.
                url = url.Substring(0, (url.LastIndexOf("/")))
            End While
            url = HttpUtility.UrlDecode(url)
            isStripped = True
        Catch ex As Exception
            isStripped = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.StripSlash, ex.Message)
        End Try
        Return isStripped
    End Function

    ''' <summary>
    ''' Removes all rows queued for update.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveUpdateRows()
        Dim contentTable As DataTable = Nothing
        Dim rows As DataRow() = Nothing
        Dim rowIndex As Integer = 0
        Dim rowCount As Integer = 0

        Try
            ' Marquee style shows indeterminate progress because no count is reported. The method
            ' must run inside StartProcess, since processStatusUpdater is Nothing at any other
            ' time.
            processStatusUpdater.MarqueeStyle = True
            contentTable = m_settings.DestinationsToUpdate.ContentTable
            ' Select with the update filter expression returns a snapshot array of the matching
            ' rows, using the same filter as m_updateView.
            rows = contentTable.Select(BaseTitle.UpdateRuleColumn)
            rowCount = rows.Length

            ' Grid painting is locked and the grid unbound so the deletions are not drawn row by
            ' row; the Finally block releases the lock with IntPtr.Zero even when deletion fails.
            ControlInvoker.LockWindowUpdate(Me.UpdateItemsGrid.Handle)
            Me.UpdateItemsGrid.DataSource = Nothing
            Me.Invoke(New RefreshGridCallback(AddressOf RefreshGrid))
            'start row count from last
            rowIndex = rowCount - 1
            While (rowIndex >= 0)
                Dim currentRow As DataRow = rows(rowIndex)
                If (currentRow.RowState <> DataRowState.Deleted) Then
                    currentRow.Delete()
                End If
                rowIndex = rowIndex - 1
            End While
            ' Accepting here makes the removal permanent, so a later Cancel cannot bring these
            ' rows back; it also commits every other pending change of the table.
            m_settings.DestinationsToUpdate.ContentTable.AcceptChanges()

            Me.UpdateItemCountLabels()
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.RemoUpRows, exp.Message)
        Finally
            ControlInvoker.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.MarqueeStyle = False
            contentTable = Nothing
            rows = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes all rows queued for deletion.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveDeleteRows()
        Dim contentTable As DataTable = Nothing
        Dim rows As DataRow() = Nothing
        Dim rowIndex As Integer = 0
        Dim rowCount As Integer = 0

        Try
            processStatusUpdater.MarqueeStyle = True
            contentTable = m_settings.DestinationsToUpdate.ContentTable
            ' Same steps as RemoveUpdateRows with the delete filter, but no AcceptChanges follows:
            ' the rows stay Deleted until OK accepts or Cancel rejects the table's changes.
            rows = contentTable.Select(BaseTitle.DeleteRuleColumn)
            rowCount = rows.Length
            ControlInvoker.LockWindowUpdate(Me.DeleteItemsGrid.Handle)
            Me.DeleteItemsGrid.DataSource = Nothing
            Me.Invoke(New RefreshGridCallback(AddressOf RefreshGrid))
            'start row count from last
            rowIndex = rowCount - 1
            While rowIndex >= 0
                Dim currentRow As DataRow = rows(rowIndex)
                If (currentRow.RowState <> DataRowState.Deleted) Then
                    currentRow.Delete()
                End If
                rowIndex = rowIndex - 1
            End While
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.RemoDelRows, exp.Message)
        Finally
            ControlInvoker.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.MarqueeStyle = False
            contentTable = Nothing
            rows = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Enables the view options for folders and libraries.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableSourceButtons()
        Dim node As ConnectorTreeNode
        ' Both options are enabled only for Folder or Library nodes; with no selected node they
        ' keep their current state.
        node = CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode)
        If (node IsNot Nothing) Then
            Dim isContainer As Boolean = node.NodeType = SPTreeNodeType.Folder Or node.NodeType = SPTreeNodeType.Library
            Me.SourceBrowseLevelOptions.Enabled = isContainer
            Me.SourceViewOptions.Enabled = isContainer
        End If
    End Sub

    ''' <summary>
    ''' process starts for contact tree and list view.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ProcessStartHandler(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim isConnected As Boolean
        Try
            ' Dispatches on the process name given to StartProcess, and names not listed only lead
            ' to EnableButtons. Each branch runs while processStatusUpdater is set, which is why
            ' LoadAllLists and the row removers are reached only from here.
            Select Case e.ProcessName
                Case BaseTitle.AddUpdateItem
                    PopulateSelectedItemstoRules()
                Case BaseTitle.Delete
                    PopulateSelectedItemsToDeleteRules()
                Case BaseTitle.UpdateItems
                    RemoveUpdateRows()
                Case BaseTitle.DeleteItems
                    RemoveDeleteRows()
                Case BaseTitle.Ok
                    Me.processStatusUpdater.OnProcessStatusUpdate(BaseTitle.DoneText)
                    m_settings.DestinationsToUpdate.ContentTable.AcceptChanges()
                Case BaseTitle.Cancel
                    Me.processStatusUpdater.OnProcessStatusUpdate(BaseTitle.Reject)
                    m_settings.DestinationsToUpdate.ContentTable.RejectChanges()
                Case BaseTitle.loadList
                    ' Marquee style is used because LoadList reports no progress. The all-lists
                    ' case instead shows percentages and turns cancel off, and LoadAllLists turns
                    ' it back on once a source web exists.
                    Me.processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(BaseTitle.loadingListMessage)
                    LoadList()
                Case BaseTitle.loadAllList
                    Me.processStatusUpdater.MarqueeStyle = False
                    Me.processStatusUpdater.CanCancel = False
                    processStatusUpdater.OnProcessStatusUpdate(BaseTitle.AllLists)
                    LoadAllLists()
                Case BaseTitle.ExploreFolder
                    ExploreFolder()
                Case BaseTitle.ConCT
                    Me.processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate(BaseTitle.Connct)
                    ' After a successful connect with a known target library URL, the branch loads
                    ' the lists, fills the menu, preselects by URL, and loads the tree when the
                    ' target library differs from the destination URL or the object type is List
                    ' or Folder. Without a target library URL only the list menu is loaded.
                    isConnected = ConnectToSite()
                    processStatusUpdater.OnProcessStatusUpdate(BaseTitle.ConnSouceSite)
                    If isConnected Then
                        If Not String.IsNullOrEmpty(m_targetLibraryUrl) Then
                            LoadAllLists()
                            AddListsToMenu()
                            SelectListByTitle(m_targetLibraryUrl)
                            If (Not String.Equals(m_settings.DestinationSite.TargetLibraryUrl, m_settings.DestinationSite.DestinationUrl, StringComparison.InvariantCulture) Or m_objectType = RemoteObjectType.List Or m_objectType = RemoteObjectType.Folder) Then
                                LoadTree(m_targetLibraryUrl)
                            End If
                        Else
                            LoadListsMenu()
                        End If
                    ElseIf (Not String.IsNullOrEmpty(m_connectError)) Then
                        ListDropDownMenuButton.Text = BaseTitle.Select
                        ListDropDownMenuButton.DropDownItems.Clear()
                        SourceTreeView.Nodes.Clear()
                        SourceListView.Items.Clear()
                        SourceListView.Columns.Clear()
                        SourceListView.Columns.Add(New ConnectorColumnHeader(BaseTitle.Title, 250, SPFieldType.Text))
                    End If
            End Select
            EnableButtons()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.unknown, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the rules when the grids have no rows.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearEmptyRules()
        ' An empty grid clears its rule collection and turns off its import condition; a grid that
        ' has rows leaves its rules untouched.
        If Me.UpdateItemsGrid.Rows.Count <= 0 Then
            m_settings.metadataRules.Clear()
            m_settings.UpdateRuleSettings.ApplyImportCondition = False
        End If
        If Me.DeleteItemsGrid.Rows.Count <= 0 Then
            m_settings.deleteRules.Clear()
            m_settings.DeleteRuleSettings.ApplyImportCondition = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the named process with a status dialog.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="text"></param>
    ''' <remarks></remarks>
    Private Sub StartProcess(ByVal node As TreeNode, ByVal text As String)
        ' A fresh updater is created for every call and dropped afterwards, so its ProcessStart
        ' event reaches ProcessStartHandler only during this call. The node is passed through, and
        ' Refresh repaints the form before the status display starts.
        processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.CurrentThread)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, text, node)
        processStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' True makes the next Shown event reload the list menu from the server, and DialogShown resets
    ''' it to False; the constructor starts it at True.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
        Set(ByVal value As Boolean)
            m_isDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the selected source items to the update list.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddItemsToUpdateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddItemsToUpdateButton.Click
        'Validating whether the source tree view contains any of the items checked
        If (m_isTreeSelection AndAlso Me.SourceTreeView.SelectedNode IsNot Nothing AndAlso _
            (CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode).NodeType = SPTreeNodeType.Workflow _
            OrElse CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode).NodeType = SPTreeNodeType.Rule)) _
        Then
            MessageBox.Show(BaseTitle.SourceFolders, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf ((Not m_isTreeSelection) AndAlso Me.SourceListView.SelectedItems.Count = 0) Then
            MessageBox.Show(BaseTitle.SelectSourceItems, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The AddUpdateItem process fills the queue, and the grid is then rebound to m_updateView
        ' so the new rows appear.
        StartProcess(Nothing, BaseTitle.AddUpdateItem)
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
        Me.UpdateItemsGrid.AutoGenerateColumns = False
        Me.UpdateItemsGrid.DataSource = Me.m_updateView
        UpdateItemCountLabels()
        RefreshGrid()
        Cursor.Current = Cursors.Default
        EnableButtons()
    End Sub

    Private Sub UpdateItemsGridSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateItemsGrid.SelectionChanged
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' Enables the buttons according to the item counts.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableButtons()
        ' The source options and both add buttons depend only on the source list view having
        ' items, not on a selection. Each remove button depends on its own grid having rows.
        Dim hasSourceItems As Boolean = Me.SourceListView.Items.Count > 0
        Dim hasUpdateItems As Boolean = Me.UpdateItemsGrid.RowCount > 0
        Dim hasDeleteItems As Boolean = Me.DeleteItemsGrid.RowCount > 0

        Me.SourceViewOptions.Enabled = hasSourceItems
        Me.SourceBrowseLevelOptions.Enabled = hasSourceItems
        Me.AddItemsToUpdateButton.Enabled = hasSourceItems
        Me.AddItemsToDeleteButton.Enabled = hasSourceItems

        Me.RemoveAllItemsForUpdateButton.Enabled = hasUpdateItems
        Me.RemoveAllItemsForDeleteButton.Enabled = hasDeleteItems

        Me.RemoveItemsForUpdateButton.Enabled = hasUpdateItems
        Me.RemoveItemsForDeleteButton.Enabled = hasDeleteItems
    End Sub

    Private Sub SourceListSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceListView.SelectedIndexChanged
        If SourceListView.SelectedItems.Count > 0 Then
            ' The "Default view" caption gives the folder wording with the selected count; any
            ' other view name is prefixed to that count.
            If ((Me.SourceViewOptions.Text = "Default view")) Then
                SourceViewPage.Text = BaseTitle.Folder & SourceListView.SelectedItems.Count & BaseTitle.Items
            Else
                SourceViewPage.Text = Me.SourceViewOptions.Text & BaseTitle.Selected & SourceListView.SelectedItems.Count & BaseTitle.Items
            End If
        Else
            UpdateSourceViewPageText()
        End If
    End Sub

    Private Sub UpdateSourceViewPageText()
        ' Same wording as SourceListSelectedIndexChanged, but counts every item in the list view.
        If ((Me.SourceViewOptions.Text = "Default view")) Then
            Me.SourceViewPage.Text = BaseTitle.Folder & Me.SourceListView.Items.Count & BaseTitle.Items
        Else
            Me.SourceViewPage.Text = Me.SourceViewOptions.Text & BaseTitle.Selected & Me.SourceListView.Items.Count & BaseTitle.Items
        End If
    End Sub

    ''' <summary>
    ''' process the connect to source site action 
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ConnectToSite() As Boolean
        Dim isConnected As Boolean = False
        ' The previous error is cleared first, so a stale message cannot trigger the reset branch
        ' in ProcessStartHandler.
        m_connectError = String.Empty
        Try
            m_targetLibraryUrl = Me.m_settings.DestinationSite.TargetLibraryUrl
            ' The connector gets the credential, the key from BuildConnectionKey, and the
            ' destination site's authentication and provider. The web it returns becomes
            ' m_sourceWeb, and a Nothing result counts as not connected while leaving the error
            ' empty.
            Me.m_connector = New SiteConnector(Me.m_credential, RemoteSiteConnector.BuildConnectionKey(), Me.m_settings.DestinationSite.Authentication, Me.m_settings.DestinationSite.Provider, Nothing)
            Me.m_connector.UseCsomApi = Me.m_settings.DestinationSite.UseCsomApi

            Dim message As String = ""
            Me.m_sourceWeb = Me.m_connector.ConnectObject(Me.m_settings.DestinationSite.DestinationUrl, message, Nothing)
            If Not (Me.m_sourceWeb Is Nothing) Then
                isConnected = True
            End If
        Catch operationError As OperationException
            ' OperationException is not logged; the most specific text is kept: a SOAP fault's
            ' detail text when it has detail, otherwise the inner exception's message, otherwise
            ' the exception's own message.
            If operationError.InnerException IsNot Nothing Then
                If TypeOf operationError.InnerException Is SoapException Then
                    m_connectError = If(CType(operationError.InnerException, SoapException).Detail Is Nothing, operationError.InnerException.Message, CType(operationError.InnerException, SoapException).Detail.InnerText)
                Else
                    m_connectError = operationError.InnerException.Message
                End If
            Else
                m_connectError = operationError.Message
            End If
        Catch ex As Exception
            m_connectError = ex.Message
            isConnected = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.ConCT, ex.Message)
        End Try
        Return isConnected
    End Function

    Private Sub ListDropDownItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ListDropDownMenuButton.DropDownItemClicked
        SelectList(e.ClickedItem.Text)
    End Sub

    ''' <summary>
    ''' Loads the list with the given title.
    ''' </summary>
    ''' <param name="listTitle"></param>
    ''' <remarks></remarks>
    Private Sub SelectList(ByVal listTitle As String)
        ' Looks up the URL by title; an unknown title or an empty URL does nothing beyond the
        ' checks.
        Dim listUrl As String = Nothing
        Try
            If m_lists IsNot Nothing AndAlso m_lists.ContainsKey(listTitle) Then
                'gets the source path based on the title from the collections.
                m_lists.TryGetValue(listTitle, listUrl)
                If (Not String.IsNullOrEmpty(listUrl)) Then
                    m_selectedListUrl = listUrl
                    m_selectedListTitle = listTitle
                    ' The loadList process resolves the list before the user is asked anything, so
                    ' m_selectedListUrl, m_selectedListTitle and m_remoteObject are updated
                    ' whichever answer is given.
                    StartProcess(Nothing, BaseTitle.loadList)

                    'checks for any items inside the rules collection. if so, the user is asked whether to continue with selecting the source. If 
                    'yes the items in the collection are cleared.
                    If (Tasksettings.DestinationsToUpdate.ContentTable IsNot Nothing) Then
                        If (m_settings.DestinationsToUpdate.ContentTable.Rows.Count > 0) Then
                            If (MessageBox.Show(BaseTitle.Removealreadyexists, BaseTitle.MessageTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes) Then
                                m_settings.DestinationsToUpdate.ContentTable.Clear()
                                UpdateItemCountLabels()
                                ListDropDownMenuButton.Text = listTitle
                                RemoteListSelection(listUrl, listTitle)
                            End If
                        Else
                            ListDropDownMenuButton.Text = listTitle
                            RemoteListSelection(listUrl, listTitle)
                        End If
                    Else
                        ListDropDownMenuButton.Text = listTitle
                        RemoteListSelection(listUrl, listTitle)
                    End If

                    ' The folder box is emptied on every branch, so the next explore starts from
                    ' the list root.
                    Me.FolderUrlTextBox.Text = ""
                End If
                EnableButtons()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.ConnectingSouceSite, ex.Message)
        End Try
    End Sub

    Private Sub RemoteListSelection(ByVal avalue As String, ByVal aTitle As String)
        Try
            ' Acts only when the resolved object is a list: the URL is written back to the
            ' settings as the target library, the object becomes DestinationList, and the tree is
            ' loaded at that URL. An object that is not a ConnectedList makes the cast throw,
            ' which is logged.
            If (Me.m_objectType = RemoteObjectType.List) Then
                Me.m_settings.DestinationSite.TargetLibraryUrl = avalue
                m_destinationList = CType(Me.m_remoteObject, ConnectedList)
                LoadTree(avalue)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.ListSelection, ex.Message)
        End Try
    End Sub

    Private Sub BrowseLevelItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Me.SourceBrowseLevelOptions.Text = e.ClickedItem.Text
    End Sub

    ''' <summary>
    ''' Opens the folder typed in the folder url box.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExploreFolder()
        Dim fullUrl As String
        Dim folderPath As String
        Dim listTitle As String
        Dim objectType As RemoteObjectType
        Dim remoteObject As Object
        Dim webUrl As String = Nothing
        listTitle = Nothing
        folderPath = Nothing
        objectType = Nothing
        remoteObject = Nothing
        fullUrl = Nothing

        Try
            'it gets the selected title and search for the source path in the hash collection.
            folderPath = Me.FolderUrlTextBox.Text
            If String.IsNullOrEmpty(m_selectedListUrl) Then

                webUrl = Me.SourceWebTextBox.Text
                listTitle = ListDropDownMenuButton.Text

                If Not String.IsNullOrEmpty(webUrl) And Not String.IsNullOrEmpty(listTitle) Then
                    'Selected URL path validation.
                    If (folderPath.StartsWith("/")) Then
                        fullUrl = webUrl & "/" & listTitle & folderPath
                    Else
                        fullUrl = webUrl & "/" & listTitle & "/" & folderPath
                    End If
                End If
            Else
                webUrl = m_selectedListUrl
                If Not String.IsNullOrEmpty(webUrl) Then
                    'Selected URL path validation.
                    If Not String.IsNullOrEmpty(folderPath) Then
                        If (folderPath.StartsWith("/")) Then
                            fullUrl = webUrl & folderPath
                        Else
                            fullUrl = webUrl & "/" & folderPath
                        End If
                    Else
                        fullUrl = webUrl
                    End If
                End If
            End If
            ' The URL is resolved through DestinationList, and only a Folder or List result loads
            ' the tree. Any other result shows the no-match message through Invoke on the form's
            ' thread, and with no DestinationList nothing happens.
            If Not m_destinationList Is Nothing Then
                remoteObject = m_destinationList.GetListByName(fullUrl, objectType)
                If (objectType = RemoteObjectType.Folder Or objectType = RemoteObjectType.List) Then
                    LoadTree(fullUrl)
                Else
                    Me.Invoke(Function() MessageBox.Show(BaseTitle.NoMatchingList, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.ExploreBtnClick, ex.Message)
        End Try
    End Sub

    Private Sub FolderUrlTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Explore is enabled only while the folder box has text.
        Me.ExploreButton.Enabled = FolderUrlTextBox.Text.Length > 0
    End Sub

    ''' <summary>
    ''' Adds the selected source items to the delete list.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddItemsToDeleteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddItemsToDeleteButton.Click
        Try
            ' Same checks as AddItemsToUpdateClick; the Delete process then fills the delete
            ' queue, the grid is rebound to m_deleteView, and any failure is logged.
            If (m_isTreeSelection AndAlso Me.SourceTreeView.SelectedNode IsNot Nothing AndAlso _
                (CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode).NodeType = SPTreeNodeType.Workflow _
                OrElse CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode).NodeType = SPTreeNodeType.Rule)) _
            Then
                MessageBox.Show(BaseTitle.SourceFolders, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            ElseIf ((Not m_isTreeSelection) AndAlso Me.SourceListView.SelectedItems.Count = 0) Then
                MessageBox.Show(BaseTitle.SelectSourceItems, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            StartProcess(Nothing, BaseTitle.Delete)
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            Me.DeleteItemsGrid.AutoGenerateColumns = False
            Me.DeleteItemsGrid.DataSource = Me.m_deleteView
            UpdateItemCountLabels()
            RefreshGrid()
            Cursor.Current = Cursors.Default
            EnableButtons()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "AddItemsToDeleteButton", ex.Message)
        End Try
    End Sub

    Private Sub DestinationTabIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationTabControl.TabIndexChanged
        UpdateItemCountLabels()
    End Sub

    Private Sub RemoveItemForDeleteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveItemsForDeleteButton.Click
        Dim currentRow As DataGridViewRow
        Dim rowIndex As Integer
        Dim lastRow As Integer
        Dim isBeyondLast As Integer
        Dim selectLast As Integer

        currentRow = Me.DeleteItemsGrid.CurrentRow

        If Not currentRow Is Nothing Then
            rowIndex = currentRow.Index
            ' Same removal and last-row reselection as RemoveItemForUpdateClick, applied to the
            ' delete grid.
            m_settings.DestinationsToUpdate.RemoveItem(CStr(currentRow.Cells(1).Value))

            lastRow = Me.DeleteItemsGrid.Rows.GetLastRow(DataGridViewElementStates.None)
            If lastRow <> -1 AndAlso rowIndex > lastRow Then
                isBeyondLast = 1
            Else
                isBeyondLast = 0
            End If
            selectLast = isBeyondLast And If(lastRow < Me.DeleteItemsGrid.Rows.Count, 1, 0)

            If (selectLast = 1) Then
                Me.DeleteItemsGrid.Rows(lastRow).Selected = True
            End If
            UpdateItemCountLabels()
        End If
        EnableButtons()
    End Sub

    Private Sub RemoveAllItemsForDeleteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllItemsForDeleteButton.Click
        ''* Clear the Destination Items container.
        RemoveAllItemsForDelete()
    End Sub

    Private Sub RefreshSourceClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshSourceButton.Click
        ' Repopulates the explorer from the selected tree node using the current view and folder
        ' settings.
        Me.SourceTreeView.PopulateExplorerResult(CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode))
        UpdateSourceViewPageText()
        EnableButtons()
    End Sub

    Private Sub SourceViewOptionsItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles SourceViewOptions.DropDownItemClicked
        ' Sets both captions, after which UpdateSourceViewPageText recomputes the page caption
        ' from the chosen option and the list count.
        Me.SourceViewOptions.Text = e.ClickedItem.Text
        Me.SourceViewPage.Text = e.ClickedItem.Text
        UpdateSourceViewPageText()
    End Sub

    Private Sub ShowFoldersOnlyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceFoldersOnlyOption.Click
        ' The three browse options act as one choice. Folders only sets FolderType to Folder with
        ' folders shown, files only sets Item with folders hidden, and both sets Item with folders
        ' shown; each choice repopulates from the selected node.
        Me.SourceFoldersOnlyOption.Checked = True
        Me.SourceFilesOnlyOption.Checked = False
        Me.SourceFoldersAndFilesOption.Checked = False
        Me.SourceTreeView.FolderType = SPTreeNodeType.Folder
        Me.SourceListView.ShowFolders = True
        Me.SourceTreeView.PopulateExplorerResult(CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode))
        UpdateSourceViewPageText()
    End Sub

    Private Sub ShowFilesOnlyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceFilesOnlyOption.Click
        Me.SourceFoldersOnlyOption.Checked = False
        Me.SourceFilesOnlyOption.Checked = True
        Me.SourceFoldersAndFilesOption.Checked = False
        Me.SourceTreeView.FolderType = SPTreeNodeType.Item
        Me.SourceListView.ShowFolders = False
        Me.SourceTreeView.PopulateExplorerResult(CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode))
        UpdateSourceViewPageText()
    End Sub

    Private Sub ShowFoldersAndFilesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceFoldersAndFilesOption.Click
        Me.SourceFoldersOnlyOption.Checked = False
        Me.SourceFilesOnlyOption.Checked = False
        Me.SourceFoldersAndFilesOption.Checked = True
        Me.SourceTreeView.FolderType = SPTreeNodeType.Item
        Me.SourceListView.ShowFolders = True
        Me.SourceTreeView.PopulateExplorerResult(CType(Me.SourceTreeView.SelectedNode, ConnectorTreeNode))
        UpdateSourceViewPageText()
    End Sub

    Public Sub New()

        ''Setting initial values of variables used in the form.
        m_sourceUrlTag = String.Empty
        ' Defaults select the update tab and set IsDirty to True, so the first Shown event loads
        ' the list menu. Fields are set before InitializeComponent creates the controls.
        m_isAddItemsToUpdate = True
        m_isShown = False
        m_objectType = Nothing
        m_remoteObject = Nothing
        m_selectedListUrl = Nothing
        m_lists = Nothing
        m_updateView = Nothing
        m_deleteView = Nothing
        m_selectedListTitle = Nothing
        m_isTreeSelection = False
        m_sourceViewItem = Nothing
        m_destinationViewItem = Nothing
        m_isDirty = True
        m_connectError = Nothing
        InitializeComponent()

    End Sub

    Private Sub ExploreClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExploreButton.Click
        StartProcess(Nothing, BaseTitle.ExploreFolder)
    End Sub

    Private Sub RootSiteClick(ByVal sender As Object, ByVal e As EventArgs) Handles RootSiteToolStripMenuItem.Click
        Dim siteUrl As String = Nothing
        ' Loads the tree from the server-relative URL of the connected web's Site;
        ' ConnectedSiteClick instead uses the connected web's own URL and skips an empty one.
        If m_sourceWeb IsNot Nothing AndAlso m_sourceWeb.ConnectedWeb.Site IsNot Nothing Then
            siteUrl = Me.m_sourceWeb.ConnectedWeb.Site.ServerRelativeUrl.Trim()
            LoadTree(siteUrl)
        End If
    End Sub

    Private Sub ConnectedSiteClick(ByVal sender As Object, ByVal e As EventArgs) Handles ConnectedSiteToolStripMenuItem.Click
        Dim siteUrl As String = Nothing
        If Not m_sourceWeb Is Nothing Then
            siteUrl = m_sourceWeb.ServerRelativeUrl.Trim()
            If Not (String.IsNullOrEmpty(siteUrl)) Then
                LoadTree(siteUrl)
            End If
        End If
    End Sub

    Private Sub UpClick(ByVal sender As Object, ByVal e As EventArgs) Handles UpToolStripButton.Click
        Dim parentNode As ConnectorTreeNode = Nothing
        ' Moves the selection one level up when the node has a parent, then disables Up once the
        ' selection reaches TopNode, the first visible node of the tree.
        If Me.SourceTreeView.SelectedNode IsNot Nothing AndAlso _
            (Me.SourceTreeView.SelectedNode.Parent IsNot Nothing And Me.SourceTreeView.TopNode IsNot Nothing) Then
            parentNode = CType(Me.SourceTreeView.SelectedNode.Parent, ConnectorTreeNode)
            Me.SourceTreeView.SelectedNode = parentNode
            Me.UpToolStripButton.Enabled = Not Me.SourceTreeView.SelectedNode.Equals(Me.SourceTreeView.TopNode)
        End If
    End Sub

    Private Sub DialogShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        m_isShown = True
        Try
            ' An Update or Delete action type removes the other tab, and any other type keeps
            ' both; the tab selected next follows IsAddItemsToUpdate.
            If (m_settings.ActionType = BaseActionType.Update) Then
                TitleLabel.Text = BaseTitle.BasicUpdate
                Me.DestinationTabControl.TabPages.Remove(Me.DeleteItemsPage)
            ElseIf (m_settings.ActionType = BaseActionType.Delete) Then
                TitleLabel.Text = BaseTitle.BasicDelete
                Me.DestinationTabControl.TabPages.Remove(Me.UpdateItemsPage)
            End If

            If (m_isAddItemsToUpdate) Then
                Me.DestinationTabControl.SelectedTab = UpdateItemsPage
            Else
                Me.DestinationTabControl.SelectedTab = DeleteItemsPage
            End If

            ' Reading m_sourceWeb here requires SourceWeb to be set before showing; a Nothing
            ' value throws, and the rest of the setup is skipped after logging.
            Me.SourceWebTextBox.Text = Me.m_sourceWeb.ServerRelativeUrl
            Me.FolderUrlTextBox.Text = ""
            'If first time, loads the source lists and sources.
            If (m_isDirty) Then
                Me.ListDropDownMenuButton.Text = "Select List"
                m_isDirty = False

                If (String.IsNullOrEmpty(m_settings.WebUrl)) Then
                    m_selectedListUrl = m_settings.DestinationSite.DestinationUrl.Trim()
                    If (StripTrailingSlash(m_selectedListUrl)) Then
                        LoadListsMenu()
                        Me.Refresh()
                        Me.Select()
                    End If
                Else
                    LoadListsMenu()
                    SelectListByTitle(m_settings.DestinationSite.TargetLibraryUrl.Trim())
                    LoadTree(m_settings.DestinationSite.TargetLibraryUrl.Trim())
                End If
            Else
                SelectListByTitle(m_settings.DestinationSite.TargetLibraryUrl.Trim())
                LoadTree(m_settings.DestinationSite.TargetLibraryUrl.Trim())
                ListDropDownMenuButton.Text = Me.SourceTreeView.SelectedNode.Text
            End If

            Cursor.Current = Cursors.WaitCursor
            Me.UpdateItemsGrid.AutoGenerateColumns = False
            Me.DeleteItemsGrid.AutoGenerateColumns = False

            ' Both views filter the one ContentTable, so every queue change goes through that
            ' table and shows in whichever grid's filter matches; the views are rebuilt on each
            ' show.
            m_updateView = New DataView(m_settings.DestinationsToUpdate.ContentTable)
            m_updateView.RowFilter = BaseTitle.UpdateRuleColumn

            m_deleteView = New DataView(m_settings.DestinationsToUpdate.ContentTable)
            m_deleteView.RowFilter = BaseTitle.DeleteRuleColumn

            Me.UpdateItemsGrid.DataSource = Me.m_updateView
            Me.DeleteItemsGrid.DataSource = Me.m_deleteView

            ' Only the grid for the active queue is sorted here; the SNo columns drive the order
            ' but stay hidden.
            If (m_isAddItemsToUpdate) Then
                Me.UpdateItemsGrid.Sort(Me.UpdateItemsGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)
            Else
                Me.DeleteItemsGrid.Sort(Me.DeleteItemsGrid.Columns("SNoDelete"), System.ComponentModel.ListSortDirection.Ascending)
            End If

            Me.SNo.Visible = False
            Me.SNoDelete.Visible = False

            RefreshGrid()
            Cursor.Current = Cursors.Default
            UpdateItemCountLabels()
            EnableButtons()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.LoadingDialog, ex.Message)
        End Try
    End Sub

    Private Sub LoadListsMenu()
        ' The menu is cleared inside LoadAllLists, so it is rebuilt rather than appended to.
        StartProcess(Nothing, BaseTitle.loadAllList)

        'Adding lists to menu items
        AddListsToMenu()
    End Sub

    ''' <summary>
    ''' Object Type variable
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ObjectType() As RemoteObjectType
        Get
            Return m_objectType
        End Get
        Set(ByVal value As RemoteObjectType)
            m_objectType = value
        End Set
    End Property

    ''' <summary>
    ''' Remote Object variable
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RemoteObject() As Object
        Get
            Return m_remoteObject
        End Get
        Set(ByVal value As Object)
            m_remoteObject = value
        End Set
    End Property

    ''' <summary>
    ''' Reload all list based on other site
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListRefresh.Click
        ' Same steps as LoadListsMenu: reloads the lists from m_sourceWeb and rebuilds the menu.
        StartProcess(Nothing, BaseTitle.loadAllList)

        'Adding lists to menu items
        AddListsToMenu()
    End Sub

    Private Sub RemoveItemsForUpdateButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveItemsForUpdateButton.Click

    End Sub

    ''' <summary>
    ''' Shared helpers for connecting: one builds the connection key from the constants below, and
    ''' the other opens a list by URL and keeps its web in s_connectedWeb.
    ''' </summary>
    Friend Class RemoteSiteConnector
        Private Const ConnectionIdentity As String = "<connection-identity>"
        Private Const PassPhrase As String = "<passphrase>"
        Private Const SaltValue As String = "<salt>"
        Private Const PasswordIterations As Integer = 367
        Private Const InitVector As String = "<init-vector>"
        Private Const KeySize As Short = 256

        Public Sub New()
        End Sub

        Friend Shared Function OpenRemoteSite(ByVal listUrl As String, ByVal connector As SiteConnector) As ConnectedList
            Dim web As RemoteWeb = Nothing

            Try
                Dim message As String = ""
                ' The web is opened at the list URL and the list is fetched by the same URL. On
                ' success the web is stored in s_connectedWeb before returning, so the Finally
                ' block, which compares against that field, leaves it open. If the list lookup
                ' throws, the web was never stored and is disposed; errors are logged and Nothing
                ' is returned.
                web = connector.ConnectObject(listUrl, message, Nothing)
                Dim connectedList As ConnectedList = web.GetListById(listUrl)
                s_connectedWeb = web
                Return connectedList
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("all_list_manager_ui_ssm", BaseTitle.RemoteListConnection, ex.Message)
                Return Nothing
            Finally
                If (web IsNot Nothing AndAlso web IsNot s_connectedWeb) Then
                    web.Dispose()
                    web = Nothing
                End If
            End Try
        End Function

        Friend Shared Function BuildConnectionKey() As String
            ' Encrypts ConnectionIdentity with AES using the pass phrase, salt, iteration count,
            ' initialization vector and key size above; ConnectToSite passes the result to
            ' SiteConnector as its connection key.
            Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(ConnectionIdentity, PassPhrase, SaltValue, PasswordIterations, InitVector, KeySize)
        End Function
    End Class

    Private Delegate Function NodeRanker(ByVal node As TreeNode) As Integer
    Private Delegate Function PathMatcher(ByVal sourcePath As String, ByVal referenceValue As String, ByVal actionValue As String) As Boolean
    ''' <summary>
    ''' Used with Invoke in the row removers to run RefreshGrid on the form's thread.
    ''' </summary>
    Private Delegate Sub RefreshGridCallback()
    Private Delegate Sub SimpleAction()
    Private Delegate Sub TabPageAction(ByVal page As TabPage)
End Class
End Namespace
