' Lets the user pick items in a source tree and a destination tree, and adds each
' source-to-destination pair to the task's ExportItems table. That table is bound to
' ExportItemsGrid and ordered by its SNo column. Each add, remove, item count, commit and rollback
' is started by name through processStatusUpdater, and processStatusUpdater_ProcessStart picks the
' worker method from that name. Pending rows in ExportItems and ReferenceSettings are committed
' with AcceptChanges when the dialog closes with OK, and rolled back with RejectChanges on Cancel.
' Tasksettings, SourceWeb and DestinationWeb must be set before Shown, which loads each tree whose
' dirty flag is set.
Imports Pelvera.Windows
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Windows.Forms
Imports System.Reflection
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.DMS.Security
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting.FileSystemManagement
Imports System.Data.OleDb
Imports System.Resources
Imports System.Web
Imports System.IO
Imports Pelvera.Dockit.UIManagement.UserControls
Imports System.Drawing
Imports Pelvera.DMS.UIManagement.Dialogs
Imports Pelvera.Dockit.Library.Utils

Imports Pelvera.Dockit.UIManagement.Extenders
Imports Pelvera.XPlica.Exporting.WebManagement
Imports Pelvera.RibbonLibrary.UIManagement
Imports Pelvera.SharePoint.Remoting.Core.Client.SharePoint
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.SOM
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' Keeps state between a click handler, the process it starts and the process handler in fields,
''' because the handlers have no other channel. _inventoryText, _traversalOption and
''' _selectedNodeWebTemplate are all written on one side and read on the other.
''' </summary>
Public Class SelectItemsDialog

    ''' <summary>
    ''' Its signature matches ExportItems.Add, so Me.Invoke can run the add on the thread that owns
    ''' the form's handle. Invoke returns Object, and callers convert that to Boolean; False means
    ''' the pair was not added.
    ''' </summary>
    Private Delegate Function AddItem(ByVal sourcePath As String, ByVal destinationPath As String, ByVal sourceTitle As String, ByVal sourceListUrl As String, ByVal traversalOption As String, ByVal traversalButton As String, ByVal itemType As Integer, ByVal createRootFolder As Boolean, ByVal createUnavailableFolder As Boolean, ByVal siteCreationOption As Boolean, ByVal siteTemplate As String, ByVal baseType As Integer, ByVal GroupID As String, ByVal applyAll As Boolean, ByVal contains As String, ByVal metadataFile As String, ByVal dateFormat As String, ByVal timeFormat As String, ByVal p18 As Boolean, ByVal updateTemplate As Boolean, ByVal adminCenterURL As String, ByVal sourceWebTemplate As String, ByVal targetWebTemplate As String) As Boolean
    ''' <summary>
    ''' Its signature matches ReferenceSettings.Add, so AddDefaultReferenceFields can add a
    ''' reference row through Me.Invoke.
    ''' </summary>
    Private Delegate Function AddReferenceFields(ByVal sourceListUrl As String, ByVal sourceReference As String, ByVal itemType As Integer) As Boolean
    ''' <summary>
    ''' Wraps EnableNavigationButtons so it can be marshalled with Me.Invoke after the grid is
    ''' unbound.
    ''' </summary>
    Private Delegate Sub GeneralCallBack()
    Private Delegate Sub ClearNodes()
    Private Delegate Sub InsertNodeCallBack(ByVal index As Integer, ByVal node As TreeNode)
    Private Delegate Function AddNodeCallBack(ByVal node As TreeNode) As Integer
#Region "Fields..."

    ''' <summary>
    ''' Owns the ExportItems and ReferenceSettings tables that every handler edits. Most handlers
    ''' use it without checking for Nothing, so it must be assigned before the dialog is shown.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _sourceWeb As SPWebBrowser
    Private _destinationWeb As SPWebBrowser
    ''' <summary>
    ''' Holds the result text of the most recent item count. An inventory branch of
    ''' processStatusUpdater_ProcessStart writes it, and the caller reads it after StartProcess
    ''' returns and copies it into a grid cell or a new export item.
    ''' </summary>
    Private _inventoryText As String = ResourceUtils.GetString("txtInventoryText")
    Private _sourceTopSiteUrl As String
    Private _connectedSourceSiteUrl As String
    Private _destinationTopSiteUrl As String
    Private _connectedDestinationSiteUrl As String
    ''' <summary>
    ''' Traversal option passed to CountItems. ExportItemsGrid_CellContentClick replaces it for one
    ''' count and then resets it to this default resource value.
    ''' </summary>
    Private _traversalOption As String = ResourceUtils.GetString("FoldersFiles")
    ''' <summary>
    ''' True only between Shown and FormClosed.
    ''' </summary>
    Private _canEnumerateNodes As Boolean = False
    ''' <summary>
    ''' Set by Cancel_Button_Click. FormClosing checks it to skip the commit path, and FormClosed
    ''' clears it so a reused dialog starts without a cancel recorded.
    ''' </summary>
    Private isCancelClicked As Boolean = False
    ''' <summary>
    ''' Source list URL of the item most recently added. AddItemsToExport sets it before each add,
    ''' and AddDefaultReferenceFields uses it as the reference key.
    ''' </summary>
    Private _sourceListUrl As String = String.Empty
    Private _destinationListUrl As String = String.Empty
    ''' <summary>
    ''' List template and base type of the last list or folder source. AddDefaultReferenceFields
    ''' reads both to choose the reference string. The web-level branch of AddItemsToExport does not
    ''' assign them, so after a web-level add they still hold the values from the previous list or
    ''' folder add, or their defaults.
    ''' </summary>
    Private _sourceListType As SPListTemplateType
    Private _destinationListType As SPListTemplateType
    Private _sourceBaseType As SPBaseType
    Private _destinationBaseType As SPBaseType

    ''' <summary>
    ''' Declared WithEvents, so when ShowProcessStatusDialog assigns a new instance, VB moves the
    ''' ProcessStart handler to the new object and the dispatch keeps working.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True)
    ''' <summary>
    ''' Filled by the strAddItemsToMigrate count when the source family is at most
    ''' webservicesMOSS2010 and the template can be read. The web-level add copies it onto the node
    ''' and then clears it, so the value is used once.
    ''' </summary>
    Dim _selectedNodeWebTemplate As String = ""
    Dim _templateList As New List(Of String)

    ''' <summary>
    ''' A non-empty list makes FormClosing cancel the close and show the entries as conflicts.
    ''' </summary>
    Private siteandTemplatePair As New List(Of String)


#End Region


#Region "properties..."
    Public Property Tasksettings() As TaskSettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As TaskSettings)
            _taskSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the browser and caches its connected URL and top-level site URL, with trailing
    ''' slashes, backslashes and spaces trimmed. For example, a URL ending in "/a/ " is stored as
    ''' ending in "/a".
    ''' </summary>
    Public Property SourceWeb As SPWebBrowser
        Get
            Return _sourceWeb
        End Get
        Set(ByVal value As SPWebBrowser)
            Try
                _sourceWeb = value
                _connectedSourceSiteUrl = _sourceWeb.ConnectedSiteUrl
                _connectedSourceSiteUrl = _connectedSourceSiteUrl.TrimEnd("/"c, "\"c, " "c)
                ' GetTopSiteUrl may make a request through the browser's RequestManager. If it
                ' throws, the Catch falls back to the untrimmed connected URL. A Nothing value
                ' throws inside the Try and again in the Catch, so the exception reaches the
                ' caller.
                _sourceTopSiteUrl = TopLevelSiteExtender.GetTopSiteUrl(_sourceWeb.ConnectedSiteUrl, _sourceWeb.RequestManager)
                _sourceTopSiteUrl = _sourceTopSiteUrl.TrimEnd("/"c, "\"c, " "c)
            Catch ex As Exception
                _sourceTopSiteUrl = _sourceWeb.ConnectedSiteUrl
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Same caching as SourceWeb, for the destination browser. On failure, both the connected URL
    ''' and the exception message are logged before the fallback is used.
    ''' </summary>
    Public Property DestinationWeb As SPWebBrowser
        Get
            Return _destinationWeb
        End Get
        Set(ByVal value As SPWebBrowser)
            Try
                _destinationWeb = value
                _connectedDestinationSiteUrl = _destinationWeb.ConnectedSiteUrl
                _connectedDestinationSiteUrl = _connectedDestinationSiteUrl.TrimEnd("/"c, "\"c, " "c)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ResourceUtils.GetString("ExportDestinationUrl"))
                _destinationTopSiteUrl = TopLevelSiteExtender.GetTopSiteUrl(_destinationWeb.ConnectedSiteUrl, _destinationWeb.RequestManager)
                _destinationTopSiteUrl = _destinationTopSiteUrl.TrimEnd("/"c, "\"c, " "c)
            Catch ex As Exception
                _destinationTopSiteUrl = _destinationWeb.ConnectedSiteUrl
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, _destinationWeb.ConnectedSiteUrl)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
            End Try
        End Set
    End Property

#End Region



    ''' <summary>
    ''' Setting the dirty flags means a reused dialog reloads both trees on the next Shown, since
    ''' FormClosing empties them.
    ''' </summary>
    Private Sub SelectItemsDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _isSourceDirty = True
        _isTargetDirty = True
        ' Clears the cancel and enumeration flags so the next show and close of a reused dialog
        ' start from a clean state.
        isCancelClicked = False
        _canEnumerateNodes = False

    End Sub

    ''' <summary>
    ''' Loads each tree whose dirty flag is set, source first. Then it binds the grid to ExportItems
    ''' sorted by SNo and updates the move buttons for the current row.
    ''' </summary>
    Private Sub SelectItemsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        _canEnumerateNodes = True
        If _isSourceDirty Then
            _isSourceDirty = False
            ' Compares the source browser's connected URL with the task's destination site URL,
            ' trimmed, without a trailing '/', and ignoring case. The result only chooses the flag
            ' passed to CloneTreeView through LoadSource.
            If Not _sourceWeb Is Nothing AndAlso String.Equals(_sourceWeb.ConnectedSiteUrl.Trim().TrimEnd("/"c), _taskSettings.DestinationSite.URL.Trim().TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) Then
                LoadSource(_taskSettings.SourceSite.URL, True)
            Else
                LoadSource(_taskSettings.SourceSite.URL, False)
            End If
            ' Repaints and reactivates the form after a load, which may take a while.
            Refresh()
            MyBase.Select()
        End If

        ' The destination loads after the source because LoadDestination can reuse
        ' SourceTreeView's tree when the two sites match, and that tree must already exist.
        If _isTargetDirty Then
            _isTargetDirty = False
            LoadDestination(_taskSettings.DestinationSite.URL)
            Refresh()
            MyBase.Select()
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ExportItemsGrid.AutoGenerateColumns = False
        ' Binding to ContentTable and sorting on SNo makes the grid's row order follow the SNo
        ' values. The move buttons depend on this, because they only change SNo values.
        ExportItemsGrid.RowTemplate.Height = 40

        ExportItemsGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        ExportItemsGrid.DataSource = _taskSettings.ExportItems.ContentTable
        ExportItemsGrid.Sort(ExportItemsGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)
        ' SNo stays as a column for sorting, but the user does not see it.
        SNo.Visible = False
        EnableNavigationButtons()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Set first so FormClosing sees a cancel and skips the commit path.
        isCancelClicked = True
        ' Unbinds the grid before the rollback process runs. The RemoveSelectedItem branch of
        ' processStatusUpdater_ProcessStart calls RejectChanges on both tables.
        ExportItemsGrid.DataSource = Nothing
        ShowProcessStatusDialog(Nothing, ResourceUtils.GetString("RemoveSelectedItem", True))
        Me.SourceTreeView.CollapseAllNodes()
        Me.DestinationTreeView.CollapseAllNodes()
    End Sub

    ''' <summary>
    ''' The "Remove" process runs RemoveSelectedItemsFromMigrate, which removes only the grid's
    ''' current row.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnRemove.Click
        ShowProcessStatusDialog(Nothing, "Remove")
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
        ' RemoveAllItemsFromMigrate leaves the grid unbound, so the lines below rebind and re-sort
        ' it.
        ShowProcessStatusDialog(Nothing, ResourceUtils.GetString("RemoveAll", True))
        Refresh()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ExportItemsGrid.AutoGenerateColumns = False

        ExportItemsGrid.DataSource = _taskSettings.ExportItems.ContentTable
        ExportItemsGrid.Sort(ExportItemsGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)
        EnableNavigationButtons()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Swaps the SNo values of the current row and the row above, and the SNo sort moves the item
    ''' up one place. For example, SNo 3 above SNo 4 with the lower row current gives the current
    ''' row 3 and the other row 4. On the first row, Rows(-1) throws and the exception is logged,
    ''' although EnableNavigationButtons normally disables this button there.
    ''' </summary>
    Private Sub MoveUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpButton.Click
        Try
            Dim currentRow As DataGridViewRow = ExportItemsGrid.CurrentRow
            Dim previousRow As DataGridViewRow
            previousRow = ExportItemsGrid.Rows(currentRow.Index - 1)

            Dim currentOrder As Double
            ' SNo values are read as Double. The swap exchanges the two values, so the set of
            ' values in the table does not change.
            currentOrder = CDbl(currentRow.Cells("SNo").Value)

            currentRow.Cells("SNo").Value = previousRow.Cells("SNo").Value
            previousRow.Cells("SNo").Value = currentOrder

            ' Moves the current cell to the position above, where the moved item is shown after
            ' the re-sort.
            ExportItemsGrid.CurrentCell = previousRow.Cells("SourceDataGridViewColumn")


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Runs whether or not the swap succeeded, so the buttons always match the new current
            ' row.
            EnableNavigationButtons()
        End Try

    End Sub

    ''' <summary>
    ''' Gives the current row an SNo one below the first row's value, so the sort puts it first. For
    ''' example, a first SNo of 1 makes the current row 0. Repeated use can produce negative values,
    ''' and the sort handles them.
    ''' </summary>
    Private Sub MoveTopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveTopButton.Click
        Try
            Dim currentRow As DataGridViewRow = ExportItemsGrid.CurrentRow
            Dim firstRow As DataGridViewRow = ExportItemsGrid.Rows(0)

            currentRow.Cells("SNo").Value = firstRow.Cells("SNo").Value - 1
            ExportItemsGrid.CurrentCell = firstRow.Cells("SourceDataGridViewColumn")

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            EnableNavigationButtons()
        End Try
    End Sub

    ''' <summary>
    ''' Gives the current row an SNo one above the last row's value, so the sort puts it last. For
    ''' example, a last SNo of 7 gives 8.
    ''' </summary>
    Private Sub MoveLastButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLastButton.Click
        Try
            Dim currentRow As DataGridViewRow = ExportItemsGrid.CurrentRow
            Dim lastRow As DataGridViewRow
            lastRow = ExportItemsGrid.Rows(ExportItemsGrid.Rows.Count - 1)


            currentRow.Cells("SNo").Value = lastRow.Cells("SNo").Value + 1
            ExportItemsGrid.CurrentCell = lastRow.Cells("SourceDataGridViewColumn")

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            EnableNavigationButtons()
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of MoveUpButton_Click: swaps SNo with the next row. On the last row, Rows(Index + 1)
    ''' throws and the exception is logged.
    ''' </summary>
    Private Sub MoveDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownButton.Click
        Try
            Dim currentRow As DataGridViewRow = ExportItemsGrid.CurrentRow
            Dim nextRow As DataGridViewRow = ExportItemsGrid.Rows(currentRow.Index + 1)

            Dim currentOrder As Double
            currentOrder = CDbl(currentRow.Cells("SNo").Value)

            currentRow.Cells("SNo").Value = nextRow.Cells("SNo").Value
            nextRow.Cells("SNo").Value = currentOrder

            ExportItemsGrid.CurrentCell = nextRow.Cells("SourceDataGridViewColumn")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            EnableNavigationButtons()
        End Try
    End Sub

    Private Sub Add_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        ' The lblAddToMigrateList process runs AddItemsToExport, which unbinds the grid. The lines
        ' below rebind and re-sort it so new rows appear in SNo order.
        ShowProcessStatusDialog(Nothing, ResourceUtils.GetString("lblAddToMigrateList", receivedString:=True))
        Refresh()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ExportItemsGrid.AutoGenerateColumns = False

        ExportItemsGrid.DataSource = _taskSettings.ExportItems.ContentTable
        ExportItemsGrid.Sort(ExportItemsGrid.Columns("SNo"), System.ComponentModel.ListSortDirection.Ascending)

        EnableNavigationButtons()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub ExportItemsGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportItemsGrid.SelectionChanged
        ' CanFocus is False while the form is hidden or disabled, so selection changes raised
        ' during binding in that state do not update the buttons.
        If Me.CanFocus Then
            EnableNavigationButtons()
        End If
    End Sub

    ''' <summary>
    ''' A click in the Contains column counts the content for that row's item and writes the count
    ''' text into the cell. The kind of count is chosen by comparing GroupIDColumn with resource
    ''' values. A click in DeleteColumn removes the current row.
    ''' </summary>
    Private Sub ExportItemsGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ExportItemsGrid.CellContentClick
        Dim column As DataGridViewColumn = ExportItemsGrid.Columns(e.ColumnIndex)
        Try
            If column.Name = "Contains" Then
                ' GroupIDColumn holds the traversal group that AddItemsToExport computed for the
                ' item, so the same resource values select the counting process here.
                If ExportItemsGrid.Rows(e.RowIndex).Cells("GroupIDColumn").Value = ResourceUtils.GetString("ContentObjects1", True) Then
                    processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("RetrievingContent", True))
                    Dim traversalOption As String = CStr(ExportItemsGrid.Rows(e.RowIndex).Cells("Traversal").Value)
                    ' Takes the part of the row's Traversal text before the last strbraceOpen
                    ' marker as the traversal option for this count. An empty prefix keeps the
                    ' current option.
                    If traversalOption.Contains(ResourceUtils.GetString("strbraceOpen", True)) Then
                        Dim text As String = traversalOption.Substring(0, traversalOption.LastIndexOf(ResourceUtils.GetString("strbraceOpen", True)))
                        If Not String.IsNullOrEmpty(text) Then
                            _traversalOption = text
                        End If
                    End If
                    ' The source URL becomes the process's start info. The strAddItemsToMigrate
                    ' branch resolves the URL, counts, and sets _inventoryText before this handler
                    ' continues.
                    processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("strAddItemsToMigrate"), ExportItemsGrid.Rows(e.RowIndex).Cells("SourceDataGridViewColumn").Value)
                    ExportItemsGrid.Rows(e.RowIndex).Cells("Contains").Value = _inventoryText
                    ' Resets the option so a later count or add does not inherit this row's
                    ' traversal.
                    _traversalOption = ResourceUtils.GetString("FoldersFiles")
                ElseIf (ExportItemsGrid.Rows(e.RowIndex).Cells("GroupIDColumn").Value = ResourceUtils.GetString("ContentObjects2", True)) OrElse (ExportItemsGrid.Rows(e.RowIndex).Cells("GroupIDColumn").Value = ResourceUtils.GetString("ContentObjects3", True)) Then
                    processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("RetrievingContent", True))
                    ' A String start info sends the AddListItemsToMigrate branch through
                    ' GetNodeInfo to read the remote node's ItemCount.
                    processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("AddListItemsToMigrate", True), ExportItemsGrid.Rows(e.RowIndex).Cells("SourceDataGridViewColumn").Value)
                    ExportItemsGrid.Rows(e.RowIndex).Cells("Contains").Value = _inventoryText
                ElseIf (ExportItemsGrid.Rows(e.RowIndex).Cells("GroupIDColumn").Value = ResourceUtils.GetString("ContentObjects4", True)) Then
                    processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("RetrievingContent", True))
                    ' The strAddWebItemsToMigrate branch only sets _inventoryText when the URL
                    ' resolves to a web. Otherwise the cell receives the previous count text.
                    processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("strAddWebItemsToMigrate"), ExportItemsGrid.Rows(e.RowIndex).Cells("SourceDataGridViewColumn").Value)
                    ExportItemsGrid.Rows(e.RowIndex).Cells("Contains").Value = _inventoryText

                End If
            ElseIf column.Name = "DeleteColumn" Then
                ' Clicking a cell makes its row current before this event, and
                ' RemoveSelectedItemsFromMigrate removes the current row.
                ShowProcessStatusDialog(Nothing, "Remove")
            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod.Name, MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The request manager, top-level URL and icon are assigned before CloneTreeView is called.
    ''' Afterwards the tree is focused and its first node expanded. Any failure is logged, and the
    ''' tree is left as it was at that point.
    ''' </summary>
    Private Sub LoadSource(ByVal sourceUrl As String, ByVal doesClone As Boolean)
        Try
            SourceTreeView.RequestManager = _sourceWeb.RequestManager

            SourceTreeView.TopLevelSiteUrl = sourceUrl.Trim.TrimEnd("/"c)
            SourceTreeView.ImageKey = ResourceUtils.GetString("strIconModule")
            If doesClone Then
                SourceTreeView.CloneTreeView(True)
            Else
                SourceTreeView.CloneTreeView(False)
            End If

            SourceTreeView.Select()
            ExpandFirstNode(SourceTreeView.TreeView)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the destination tree in one of three ways: initialise from the connected site URL,
    ''' share the source tree, or clone a new tree. Failures are logged only.
    ''' </summary>
    Private Sub LoadDestination(ByVal destinationUrl As String)

        Try
            ' For a destination browser with this flag, the tree is initialised with the connected
            ' site URL as both arguments. No request manager or top-level URL is assigned on this
            ' path.
            If _destinationWeb.IsNintexWebBrowser Then
                If Not String.IsNullOrEmpty(_destinationWeb.NintexServerUrl) Then
                    Dim serverUrl As String = _destinationWeb.NintexServerUrl
                End If
                DestinationTreeView.NintexDataInitialize(_destinationWeb.ConnectedSiteUrl, _destinationWeb.ConnectedSiteUrl)
            Else
                DestinationTreeView.RequestManager = _destinationWeb.RequestManager
                DestinationTreeView.TopLevelSiteUrl = destinationUrl.Trim.TrimEnd("/"c)
                DestinationTreeView.ImageKey = ResourceUtils.GetString("strIconModule")

                ' When the source's connected URL equals the destination URL, the destination
                ' takes the source's tree instead of cloning a second copy. This requires
                ' LoadSource to have run first.
                If Not _sourceWeb Is Nothing AndAlso String.Equals(_sourceWeb.ConnectedSiteUrl.Trim().TrimEnd("/"c), destinationUrl.Trim().TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) Then
                    DestinationTreeView.TreeView = SourceTreeView.GetTreeView()
                    DestinationTreeView.Select()
                Else
                    DestinationTreeView.CloneTreeView(False)
                    DestinationTreeView.Select()
                    ExpandFirstNode(DestinationTreeView.TreeView)
                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Expands the first root node if it is an SPWebDirectory. An empty tree throws on Nodes(0),
    ''' and a root of another type throws InvalidCastException. Both are logged. A Nothing view is
    ''' skipped.
    ''' </summary>
    Private Sub ExpandFirstNode(ByVal view As System.Windows.Forms.TreeView)
        If Not view Is Nothing Then
            Dim childNode As SPWebDirectory = Nothing
            Try
                childNode = CType(view.Nodes(0), SPWebDirectory)
                If Not childNode Is Nothing Then
                    childNode.Expand()
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Enables the move buttons by the current row's position. With fewer than two rows, all four
    ''' are off. On the first row only Down and Last are on, on the last row only Top and Up are on,
    ''' and in between all four are on. For example, with three rows and index 2 current, Top and Up
    ''' are on. With no current row the buttons are left unchanged.
    ''' </summary>
    Private Sub EnableNavigationButtons()
        Try
            If ExportItemsGrid.RowCount < 2 Then
                MoveTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = False
                MoveLastButton.Enabled = False
            Else
                Dim currentRow As DataGridViewRow = ExportItemsGrid.CurrentRow
                If Not currentRow Is Nothing Then
                    If currentRow.Index = 0 Then
                        MoveTopButton.Enabled = False
                        MoveUpButton.Enabled = False
                        MoveDownButton.Enabled = True
                        MoveLastButton.Enabled = True
                    ElseIf currentRow.Index = ExportItemsGrid.Rows.Count - 1 Then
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
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs as the lblAddToMigrateList process. It takes the selections in both trees and adds one
    ''' export item per selected source, or per list-view item. Each item gets a traversal group
    ''' chosen from its type and the destination's base type. Item types that do not fit the
    ''' destination are rejected. Failed adds and rejected destinations are reported at the end.
    ''' </summary>
    Private Sub AddItemsToExport()
        Dim arrValue As New StringBuilder
        Dim foldername As String = String.Empty
        Dim strDestinationPath As String = String.Empty
        Dim strSourcepath As String = String.Empty
        Dim condition As String = String.Empty
        Dim traversal As String
        ' Default count text for the new items. Each branch replaces it when the pair is new.
        Dim InventorytextVal As String = ResourceUtils.GetString("strFoundsInventory")
        processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("ReadingSelectedItems", True))
        Try

            ' These early returns are inside the Try, so the Finally still calls
            ' LockWindowUpdate(IntPtr.Zero), even though no lock was taken.
            If SourceTreeView.GetDirectory() Is Nothing Then
                MessageBox.Show(ResourceUtils.GetString("NoItemSelected", True), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            If DestinationTreeView.GetDirectory() Is Nothing Then
                MessageBox.Show(ResourceUtils.GetString("SelectDestinationSite", True), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            strDestinationPath = Me.DestinationTreeView.GetDirectory.Url
            Dim DestSelectedNode As SPWebDirectory = Nothing
            DestSelectedNode = Me.DestinationTreeView.GetDirectory
            Dim selectedNode As SPWebDirectory = Nothing
            selectedNode = Me.SourceTreeView.GetDirectory

            ' When a list, library or folder goes into a CustomList, the destination path is
            ' rebuilt by resolving ItemName against ParentUrl with standard URI rules. A base
            ' ending in "/site/" plus "Tasks" gives ".../site/Tasks", while a base ending in
            ' "/site" would replace the last segment and give ".../Tasks".
            If selectedNode.ItemType = SPTreeNodeType.CustomList OrElse selectedNode.ItemType = SPTreeNodeType.DocumentLibrary OrElse selectedNode.ItemType = SPTreeNodeType.Folder Then
                If DestSelectedNode.ItemType = SPTreeNodeType.CustomList Then
                    strDestinationPath = New Uri(New Uri(DestSelectedNode.ParentUrl), DestSelectedNode.ItemName).OriginalString
                End If
            End If

            ' Normalises strDestinationPath in place. The trimmed, decoded path is the one used
            ' for every Find and Add below.
            If ValidateDestinationPath(strDestinationPath) Then
                'This window lock technique prevents the SPControl List grid from being visible inbetween delete and insert operations.
                GridView.LockWindowUpdate(ExportItemsGrid.Handle)
                ' Unbinding keeps the grid from reacting to each row as it is added. With no rows
                ' bound, the Invoke call below turns all move buttons off.
                ExportItemsGrid.DataSource = Nothing
                Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))

                Dim curNodeItemType As Integer
                Dim conditionSpecified As Boolean = False
                ' Collects the text of the destination node when the source type is not allowed
                ' under it. This triggers the warning after the branches.
                Dim invalidDestNode As New StringBuilder
                Dim selectedDestinationNode As SPWebDirectory = Me.DestinationTreeView.GetDirectory
                ' In list view, each selected list item is added on its own. All of them share the
                ' tree node's list URL and type, and the destination must be a library or a list.
                If SourceTreeView.IsListViewActive Then

                    If selectedDestinationNode.ItemType = SPTreeNodeType.DocumentLibrary OrElse selectedDestinationNode.ItemType = SPTreeNodeType.CustomList Then
                        For Each item As ListViewItem In SourceTreeView.GetSelectedListItems()
                            _sourceListType = selectedNode.ListTemplateType
                            _sourceBaseType = selectedNode.BaseType
                            _sourceListUrl = selectedNode.ListUrl
                            Dim childNode As SPWebDirectory = CType(item.Tag, SPWebDirectory)

                            curNodeItemType = childNode.ItemType

                            ' Find returning Nothing means the source and destination pair is new.
                            ' Only then are the traversal group and count text computed.
                            If _taskSettings.ExportItems.Find(childNode.Url, strDestinationPath) Is Nothing Then

                                ' The item type is compared with numbers parsed by CDbl from
                                ' resource strings, and the destination BaseType name is compared
                                ' with resource strings. The first match sets traversal, which is
                                ' passed to Add as GroupID.
                                If curNodeItemType = CDbl(ResourceUtils.GetString("ItemsToMigrate", True)) OrElse curNodeItemType = CDbl(ResourceUtils.GetString("txtSourcePath", True)) OrElse curNodeItemType = CDbl(ResourceUtils.GetString("lblSource", True)) Then
                                    traversal = ResourceUtils.GetString("ContentObjects1", True)
                                ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                    traversal = ResourceUtils.GetString("ContentObjects2", True)
                                ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                    traversal = ResourceUtils.GetString("ContentObjects3", True)
                                ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFile")) Then
                                    traversal = ResourceUtils.GetString("ContentObjects4", True)
                                ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                    traversal = ResourceUtils.GetString("FoldersFilesFolders", True)
                                ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                    traversal = ResourceUtils.GetString("Folders", True)
                                End If

                                ' List-view items are added with empty count text, and no counting
                                ' process runs for them.
                                InventorytextVal = ""
                            End If

                            ' Argument order follows the AddItem delegate: traversal goes in the
                            ' GroupID slot and InventorytextVal in the contains slot. A False
                            ' result records the URL as invalid. A True result adds the default
                            ' reference for the source list.
                            If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.ExportItems.Add), childNode.Url, strDestinationPath, item.Text, _sourceListUrl, ResourceUtils.GetString("SubFolders", True), "", curNodeItemType, False, False, False, ResourceUtils.GetString("SelectedItems", True), Convert.ToInt16(selectedDestinationNode.BaseType), traversal, False, InventorytextVal, "", "", "", False, False, "", "", "")) Then
                                arrValue.AppendLine(childNode.Url)
                            Else
                                AddDefaultReferenceFields(_sourceListUrl, curNodeItemType)
                            End If
                        Next

                    Else
                        ' A destination that is not a list or library rejects the whole list-view
                        ' selection.
                        conditionSpecified = True
                        invalidDestNode.Append(selectedDestinationNode.Text)
                    End If
                Else
                    ' Tree-selection path: the selected tree node is the only source, and its type
                    ' chooses the rules below.
                    selectedNode = SourceTreeView.GetDirectory
                    curNodeItemType = Convert.ToInt16(selectedNode.ItemType)

                    If selectedNode IsNot Nothing Then
                        conditionSpecified = False
                        Select Case selectedNode.ItemType
                            Case SPTreeNodeType.CustomList, SPTreeNodeType.DocumentLibrary
                                ' A list or library source may go into a list, library, site
                                ' collection or web application. A library source into a site
                                ' collection or web application is rejected by the inner check,
                                ' and Exit Select skips the add.
                                If selectedDestinationNode.ItemType = SPTreeNodeType.CustomList OrElse selectedDestinationNode.ItemType = SPTreeNodeType.DocumentLibrary OrElse selectedDestinationNode.ItemType = SPTreeNodeType.SiteCollection OrElse selectedDestinationNode.ItemType = SPTreeNodeType.WebApplication Then
                                    If selectedNode.ItemType = SPTreeNodeType.DocumentLibrary Then
                                        If (selectedDestinationNode.ItemType = SPTreeNodeType.SiteCollection OrElse selectedDestinationNode.ItemType = SPTreeNodeType.WebApplication) Then
                                            conditionSpecified = True
                                            invalidDestNode.Append(selectedDestinationNode.Text)
                                            Exit Select
                                        End If
                                    End If
                                    _sourceListType = selectedNode.ListTemplateType
                                    _sourceBaseType = selectedNode.BaseType
                                    _sourceListUrl = selectedNode.ListUrl
                                    Dim temp As SPWebDirectory = selectedDestinationNode
                                    ' Under a site collection or web application, BaseType is
                                    ' taken from the source node for both the traversal choice and
                                    ' the Add call.
                                    If selectedDestinationNode.ItemType = SPTreeNodeType.SiteCollection OrElse selectedDestinationNode.ItemType = SPTreeNodeType.WebApplication Then
                                        temp = selectedNode
                                    End If

                                    If _taskSettings.ExportItems.Find(selectedNode.Url, strDestinationPath) Is Nothing Then

                                        If curNodeItemType = CDbl(ResourceUtils.GetString("ItemsToMigrate", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("txtSourcePath", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("lblSource", True)) Then

                                            traversal = ResourceUtils.GetString("ContentObjects1", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And temp.BaseType.ToString() <> ResourceUtils.GetString("ContentObjects2", True) Then

                                            traversal = ResourceUtils.GetString("ContentObjects2", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And temp.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("ContentObjects3", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFile")) Then
                                            traversal = ResourceUtils.GetString("ContentObjects4", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And temp.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                            traversal = ResourceUtils.GetString("FoldersFilesFolders", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And temp.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("Folders", True)
                                        End If

                                        ' Folder traversals are added without a count. Other
                                        ' traversals start a counting process, and its text
                                        ' becomes the item's contains value.
                                        If traversal = ResourceUtils.GetString("FoldersFilesFolders", True) OrElse traversal = ResourceUtils.GetString("Folders", True) Then
                                            InventorytextVal = ""
                                        Else
                                            If selectedNode.ItemType = SPTreeNodeType.CustomList Then
                                                ' A CustomList passes the node itself as start info,
                                                ' so the handler uses the node's ListCount. Other
                                                ' nodes pass the URL and take the web-count path.
                                                processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("AddListItemsToMigrate", True), selectedNode)
                                                InventorytextVal = _inventoryText
                                            Else
                                                processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("strAddWebItemsToMigrate"), selectedNode.Url)
                                                InventorytextVal = _inventoryText
                                            End If
                                        End If

                                    End If

                                    ' The value Chr(34) & Chr(34) is a two-character string of
                                    ' double quotes passed as traversalButton. The File resource
                                    ' is used as the traversal option.
                                    If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.ExportItems.Add), selectedNode.Url, strDestinationPath, selectedNode.Text, _sourceListUrl, ResourceUtils.GetString("File", True), Chr(34) & Chr(34), curNodeItemType, False, False, False, ResourceUtils.GetString("SelectedItems", True), Convert.ToInt16(temp.BaseType), traversal, False, InventorytextVal, "", "", "", False, False, "", "", "")) Then
                                        arrValue.AppendLine(selectedNode.Url)
                                    Else
                                        AddDefaultReferenceFields(_sourceListUrl, curNodeItemType)
                                    End If
                                Else
                                    conditionSpecified = True
                                    invalidDestNode.Append(selectedDestinationNode.Text)
                                End If

                            Case SPTreeNodeType.Folder
                                ' A folder may only go into a library or a list.
                                If selectedDestinationNode.ItemType = SPTreeNodeType.DocumentLibrary OrElse selectedDestinationNode.ItemType = SPTreeNodeType.CustomList Then
                                    _sourceListType = selectedNode.ListTemplateType
                                    _sourceBaseType = selectedNode.BaseType
                                    Me._sourceListUrl = selectedNode.ListUrl

                                    If _taskSettings.ExportItems.Find(selectedNode.Url, strDestinationPath) Is Nothing Then

                                        If curNodeItemType = CDbl(ResourceUtils.GetString("ItemsToMigrate", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("txtSourcePath", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("lblSource", True)) Then
                                            traversal = ResourceUtils.GetString("ContentObjects1", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                            traversal = ResourceUtils.GetString("ContentObjects2", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("ContentObjects3", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFile")) Then
                                            traversal = ResourceUtils.GetString("ContentObjects4", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                            traversal = ResourceUtils.GetString("FoldersFilesFolders", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("Folders", True)
                                        End If
                                        InventorytextVal = ""
                                    End If

                                    If Not CBool(Me.Invoke(New AddItem(AddressOf _taskSettings.ExportItems.Add), selectedNode.Url, strDestinationPath, selectedNode.Text, _sourceListUrl, ResourceUtils.GetString("SubFolders", True), "", curNodeItemType, False, False, False, ResourceUtils.GetString("SelectedItems", True), Convert.ToInt16(selectedDestinationNode.BaseType), traversal, False, InventorytextVal, "", "", "", False, False, "", "", "")) Then
                                        arrValue.AppendLine(selectedNode.Url)
                                    Else
                                        AddDefaultReferenceFields(_sourceListUrl, curNodeItemType)
                                    End If
                                Else
                                    conditionSpecified = True
                                    invalidDestNode.Append(selectedDestinationNode.Text)
                                End If

                            Case SPTreeNodeType.Web, SPTreeNodeType.SiteCollection, SPTreeNodeType.WebApplication
                                ' Web, site collection and web application sources need a
                                ' destination of one of those three types. The source URL itself
                                ' is used as the list URL for the item and for its reference.
                                If selectedDestinationNode.ItemType = SPTreeNodeType.SiteCollection OrElse selectedDestinationNode.ItemType = SPTreeNodeType.WebApplication OrElse selectedDestinationNode.ItemType = SPTreeNodeType.Web Then
                                    _sourceListUrl = selectedNode.Url
                                    Dim strTraversal As String = String.Empty
                                    Dim gtraversalOption As String = String.Empty
                                    Dim clicked As String = String.Empty
                                    If _taskSettings.ExportItems.Find(selectedNode.Url, strDestinationPath) Is Nothing Then

                                        If curNodeItemType = CDbl(ResourceUtils.GetString("ItemsToMigrate", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("txtSourcePath", True)) OrElse _
                                            curNodeItemType = CDbl(ResourceUtils.GetString("lblSource", True)) Then
                                            traversal = ResourceUtils.GetString("ContentObjects1", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                            traversal = ResourceUtils.GetString("ContentObjects2", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("strHeaderLib")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("ContentObjects3", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFile")) Then
                                            traversal = ResourceUtils.GetString("ContentObjects4", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects1", True) Then
                                            traversal = ResourceUtils.GetString("FoldersFilesFolders", True)
                                        ElseIf curNodeItemType = CDbl(ResourceUtils.GetString("lblFolder")) And selectedDestinationNode.BaseType.ToString() = ResourceUtils.GetString("ContentObjects2", True) Then
                                            traversal = ResourceUtils.GetString("Folders", True)
                                        End If

                                        ' With this destination flag, the user is asked for an
                                        ' admin center URL. The entered value is passed to Add in
                                        ' the adminCenterURL slot, and it stays empty when the
                                        ' prompt is dismissed.
                                        If _destinationWeb Is Nothing = False AndAlso _destinationWeb.IsNintexWebBrowser = True Then
                                            Dim getAdminCenterURL As AdminCenterURL = New AdminCenterURL
                                            ' Only an OK result copies the entered URL.
                                            If getAdminCenterURL.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                                strTraversal = getAdminCenterURL.URL
                                            End If
                                            getAdminCenterURL.Dispose()

                                        End If
                                        Select Case traversal

                                            Case ResourceUtils.GetString("FoldersFilesFolders", True), ResourceUtils.GetString("Folders", True)
                                                InventorytextVal = ""

                                            Case Else
                                                ' This count can also set _selectedNodeWebTemplate,
                                                ' which the next block copies onto the node.
                                                processStatusUpdater.StartProcess(Me, ResourceUtils.GetString("strAddItemsToMigrate"), selectedNode.Url)
                                                InventorytextVal = _inventoryText

                                        End Select

                                    End If
                                    Try
                                        If _sourceWeb Is Nothing = False Then
                                            ' For families up to webservicesMOSS2010, the template
                                            ' read during the count replaces the node's
                                            ' WebTemplate, and the field is cleared so a later add
                                            ' cannot reuse it. Any exception here is ignored, and
                                            ' the node keeps its template.
                                            If _sourceWeb.WebVersion.Family <= SPVersionFamily.webservicesMOSS2010 Then
                                                selectedNode.WebTemplate = _selectedNodeWebTemplate
                                                _selectedNodeWebTemplate = ""
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Dim itemAdded As Boolean = False

                                    ' The webservicesMOSS2007 family is added with an empty site
                                    ' template. Other families pass the Classic resource. Both
                                    ' pass the source and destination web templates.
                                    If _sourceWeb.WebVersion.Family = SPVersionFamily.webservicesMOSS2007 Then
                                        itemAdded = Me.Invoke(New AddItem(AddressOf _taskSettings.ExportItems.Add), selectedNode.Url, strDestinationPath, selectedNode.Text, _sourceListUrl, ResourceUtils.GetString("blank_subsite", True), Chr(34) & Chr(34), curNodeItemType, False, False, True, "", Convert.ToInt16(selectedDestinationNode.BaseType), traversal, False, InventorytextVal, "", "", "", False, False, strTraversal, selectedNode.WebTemplate, selectedDestinationNode.WebTemplate)
                                    Else
                                        itemAdded = Me.Invoke(New AddItem(AddressOf _taskSettings.ExportItems.Add), selectedNode.Url, strDestinationPath, selectedNode.Text, _sourceListUrl, ResourceUtils.GetString("blank_subsite", True), Chr(34) & Chr(34), curNodeItemType, False, False, True, ResourceUtils.GetString("Classic", True), Convert.ToInt16(selectedDestinationNode.BaseType), traversal, False, InventorytextVal, "", "", "", False, False, strTraversal, selectedNode.WebTemplate, selectedDestinationNode.WebTemplate)
                                    End If
                                    If Not itemAdded Then
                                        arrValue.AppendLine(selectedNode.Url)

                                    Else
                                        AddDefaultReferenceFields(_sourceListUrl, curNodeItemType)
                                    End If
                                Else
                                    conditionSpecified = True
                                    invalidDestNode.Append(selectedDestinationNode.Text)
                                End If

                            Case Else
                                ' Other source node types are logged with their URL and type, and
                                ' nothing is added.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, selectedNode.Url, selectedNode.ItemType)
                        End Select
                    End If
                End If
                Dim strResultStatus As String = String.Empty
                ' The warning text depends on whether the rejected source was a library or folder,
                ' or some other type.
                If conditionSpecified = True OrElse invalidDestNode.Length > 0 Then
                    If selectedNode.ItemType = SPTreeNodeType.DocumentLibrary OrElse selectedNode.ItemType = SPTreeNodeType.Folder Then
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceUtils.GetString("MessageTraversalNotallowed", True), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceUtils.GetString("MessageItemAddTraversalAllowed", True), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If
                    strResultStatus = ResourceUtils.GetString("NotAddedItem")
                End If

                ' Counts the failed URLs by splitting on newlines and dropping empty entries.
                ' Between 1 and 9 failures are listed in the message, for example three URLs on
                ' three lines. Ten or more get a shorter message without the list.
                Dim invalidPathCount As Integer = arrValue.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length
                If invalidPathCount > 0 And invalidPathCount < 10 Then
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceUtils.GetString("MessSelectedPathIsInvalid") + arrValue.ToString, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    strResultStatus = ResourceUtils.GetString("invalidpath") & strResultStatus & ResourceUtils.GetString("CannotAdd2") + arrValue.ToString

                ElseIf invalidPathCount >= 10 Then
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceUtils.GetString("MessSelectedPathInvalidView", True), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    strResultStatus = strResultStatus & ResourceUtils.GetString("SomeInvalidpath")
                ElseIf Not foldername = String.Empty Then
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceUtils.GetString("CannotAdd1") + foldername, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    strResultStatus = strResultStatus & ResourceUtils.GetString("CannotAdd4") + foldername

                End If
                If String.IsNullOrEmpty(strResultStatus) Then
                End If

            End If

        Catch ex As Exception
            ' Logs with the process name as the method name, because this method runs as that
            ' process.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", ResourceUtils.GetString("lblAddToMigrateList", receivedString:=True), ex.Message)
        Finally
            'This window unlock technique completes the display of the exported items in the SPControl List grid that was made invisible inbetween delete and insert operations.
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every trailing '/' one at a time and then URL-decodes the path. For example, "a/b//"
    ''' becomes "a/b", and "%20" or '+' becomes a space. It returns False only when these steps
    ''' throw, such as for a Nothing path.
    ''' </summary>
    Private Function ValidateDestinationPath(ByRef destinationPath As String) As Boolean
        Dim isValid As Boolean = True
        Try

            While (destinationPath.EndsWith("/"))
                destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf("/"))
            End While

            destinationPath = HttpUtility.UrlDecode(destinationPath)

            Dim strMessage As String = String.Empty
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
            isValid = False
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Adds one reference row per added item. For a source whose base type is not DocumentLibrary,
    ''' the reference string starts from SourceMigrationReference, or strMOSSUrl for the
    ''' webservicesMOSS2007 family. The list template then either appends a resource value or
    ''' replaces the string. For a DocumentLibrary base type, only site-level item types get a
    ''' reference, and it uses the unmodified default string.
    ''' </summary>
    Private Sub AddDefaultReferenceFields(ByVal sourceListUrl As String, ByVal itemType As Integer)
        Dim strSourceReference As String = ResourceUtils.GetString("SourceMigrationReference")
        Try
            If Me._sourceBaseType <> SPBaseType.DocumentLibrary Then
                If _sourceWeb.WebVersion.Family = SPVersionFamily.webservicesMOSS2007 Then
                    strSourceReference = ResourceUtils.GetString("strMOSSUrl", True)
                End If
                ' Announcements, IssueTracking, Tasks and GanttTasks append to the string.
                ' DiscussionBoard, Contacts and Links replace it. Events and any other template
                ' keep it unchanged.
                Select Case _sourceListType
                    Case SPListTemplateType.Announcements
                        strSourceReference += ResourceUtils.GetString("strPictureLib", True)
                    Case SPListTemplateType.DiscussionBoard
                        strSourceReference = ResourceUtils.GetString("strWikiPageLib", True)
                    Case SPListTemplateType.Contacts
                        strSourceReference = ResourceUtils.GetString("strDocLib", True)
                    Case SPListTemplateType.IssueTracking
                        strSourceReference += ResourceUtils.GetString("strFormLib", True)
                    Case SPListTemplateType.Tasks
                        strSourceReference += ResourceUtils.GetString("strFormLib", True)
                    Case SPListTemplateType.GanttTasks
                        strSourceReference += ResourceUtils.GetString("strFormLib", True)
                    Case SPListTemplateType.Links
                        strSourceReference = ResourceUtils.GetString("WebPageLibrary", True)
                    Case SPListTemplateType.Events
                End Select
                ' The URL is trimmed of trailing separators so it matches the key that
                ' RemoveListFromReferenceSettings later passes to Remove.
                sourceListUrl = sourceListUrl.TrimEnd("\"c, "/"c)

                Me.Invoke(New AddReferenceFields(AddressOf _taskSettings.ReferenceSettings.Add), sourceListUrl, strSourceReference, itemType)
            Else
                If itemType = SPTreeNodeType.SiteCollection Or itemType = SPTreeNodeType.WebApplication Or itemType = SPTreeNodeType.Web Then
                    Me.Invoke(New AddReferenceFields(AddressOf _taskSettings.ReferenceSettings.Add), sourceListUrl, strSourceReference, itemType)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every ExportItems row and then every reference row. Rows that were added since the
    ''' last AcceptChanges leave the collection at once, so the loop runs from the end to keep
    ''' indexes valid. Committed rows stay marked Deleted until AcceptChanges, which lets Cancel's
    ''' RejectChanges bring them back. The grid is left unbound for the caller to rebind.
    ''' </summary>
    Private Sub RemoveAllItemsFromMigrate()
        Dim dataRows As DataRowCollection = Nothing
        Dim currentIndex As Integer = 0
        Try
            dataRows = _taskSettings.ExportItems.ContentTable.Rows
            Dim rowCount As Integer = dataRows.Count
            'This window lock technique prevents the SPControl List grid from being visible inbetween delete and insert operations.
            GridView.LockWindowUpdate(ExportItemsGrid.Handle)
            ExportItemsGrid.DataSource = Nothing
            Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))
            currentIndex = rowCount - 1
            While currentIndex >= 0
                Dim row As DataRow = dataRows.Item(currentIndex)
                ' Rows already marked Deleted are skipped.
                If row.RowState <> DataRowState.Deleted Then
                    row.Delete()
                End If
                currentIndex = currentIndex - 1
            End While
            RemoveAllListReferences()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            'This window unlock technique completes the display of the exported items in the SPControl List grid that was made invisible inbetween delete and insert operations.
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Same reverse delete loop, applied to the reference table.
    ''' </summary>
    Private Sub RemoveAllListReferences()
        Dim dataRows As DataRowCollection = Nothing
        Dim currentIndex As Integer = 0

        Try
            dataRows = _taskSettings.ReferenceSettings.ContentTable.Rows

            currentIndex = dataRows.Count - 1

            While currentIndex >= 0
                Dim row As DataRow = dataRows.Item(currentIndex)
                If row.RowState <> DataRowState.Deleted Then
                    row.Delete()
                End If
                currentIndex = currentIndex - 1
            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Removes a list's reference only when no export item still has that source list URL. The
    ''' filter is the strsourcelistUrl resource, then the URL with each single quote doubled so a
    ''' quote stays inside the literal, then the sbrace resource.
    ''' </summary>
    Private Sub RemoveListFromReferenceSettings(ByVal url As String)
        Try
            Dim rows() As DataRow = _taskSettings.ExportItems.ContentTable.Select(ResourceUtils.GetString("strsourcelistUrl") + url.Replace("'", "''") + ResourceUtils.GetString("sbrace"))
            ' Select returns only current rows, so an item deleted just before this call is not
            ' counted.
            If rows.Length = 0 Then
                _taskSettings.ReferenceSettings.Remove(url)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the process name. The inventory names count content and set _inventoryText.
    ''' The other names run add, remove-all, remove-current, commit and rollback. Every process
    ''' first gets a marquee bar and a cancel option.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True
        processStatusUpdater.CanCancel = True


        Dim processName As String = e.ProcessName
        Select Case processName
            Case ResourceUtils.GetString("strAddItemsToMigrate")
                processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("ItemInventory", True), 0)
                Dim selectedNode As String = CType(e.ProcessStartInfo, String)
                Dim TempselectedNode As String = String.Empty
                ' Resolves the URL to a browser for that node. Nothing leaves _inventoryText
                ' empty.
                Dim _webTemplateType As SPWebBrowser = _sourceWeb.RequestManager.GetNodeInfo(selectedNode, TempselectedNode, Nothing)
                Dim hostName As String
                Dim Web2 As SPMetadataRemoteUpdater
                Dim SOMout2 As String
                Dim SOM_webtemplate2 As String
                Try
                    If Not _webTemplateType Is Nothing Then
                        ' For families up to webservicesMOSS2010, the web template is read only
                        ' when the services check passes and the updater reports that it can
                        ' update system metadata. Any failure is ignored.
                        If _webTemplateType.WebVersion.Family <= SPVersionFamily.webservicesMOSS2010 Then
                            hostName = ""
                            If SPFeatureVerifier.VerifyXPlicaServicesExistence(_webTemplateType.ConnectedSiteUrl, _webTemplateType.LibraryUrl, _sourceWeb.RequestManager, _webTemplateType.WebVersion, hostName) Then

                                Web2 = New SPMetadataRemoteUpdater(_webTemplateType.ConnectedSiteUrl, _webTemplateType.LibraryUrl, _webTemplateType.RequestManager, _webTemplateType.WebVersion)
                                If Not Web2 Is Nothing Then
                                    If Web2.CanUpdateSystemMetadata Then
                                        SOMout2 = String.Empty
                                        SOM_webtemplate2 = Web2.GetWebTemplate(_webTemplateType.ConnectedSiteUrl, SOMout2)
                                        _selectedNodeWebTemplate = SOM_webtemplate2
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex0 As Exception
                End Try


                If _webTemplateType Is Nothing Then
                    _inventoryText = String.Empty
                Else
                ' The master page and theme options are passed as True only when their setting is
                ' Export.
                _webTemplateType.CountItems(processStatusUpdater, _traversalOption, IIf(_taskSettings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.Export, True, False), IIf(_taskSettings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.Export, True, False))

                ' Fills the three placeholders with content, item-list and file counts from the
                ' browser after CountItems.
                _inventoryText = String.Format(ResourceUtils.GetString("FoundsInventoryItemsLists", True), _webTemplateType.ContentCount, _webTemplateType.ItemListCount, _webTemplateType.VSFileCount)
                End If

            Case ResourceUtils.GetString("AddListItemsToMigrate", True)
                ' The start info may be a tree node or a URL string. A Nothing start info throws
                ' on GetType.
                If e.ProcessStartInfo.GetType() Is GetType(SPWebDirectory) Then
                    Dim fld As SPWebDirectory = CType(e.ProcessStartInfo, SPWebDirectory)
                    _inventoryText = String.Format(ResourceUtils.GetString("FoundsInventoryItems", True), 1, fld.ListCount)
                Else
                    Dim selectedNode As String = CType(e.ProcessStartInfo, String)
                    Dim TempselectedNode As String = ""
                    ' Resolves the URL through GetNodeInfo to its remote node and formats that
                    ' node's ItemCount. The first placeholder is always 1.
                    Dim web As SPRemoteNode = _sourceWeb.RequestManager.GetNodeInfo(selectedNode, TempselectedNode, Nothing).GetRemoteNode(selectedNode)
                    _inventoryText = String.Format(ResourceUtils.GetString("FoundsInventoryItems", True), 1, web.ItemCount)
                End If
            Case ResourceUtils.GetString("strAddWebItemsToMigrate")
                Dim response As Object
                Dim S0 As RequestManagement.RemoteObjectType = RequestManagement.RemoteObjectType.None
                Dim selectedNode As String = CType(e.ProcessStartInfo, String)
                Dim itemsCount As Integer = 0
                Dim TempselectedNode As String = ""
                ' TraverseObjects returns the object and sets S0 to its type through a ByRef
                ' argument.
                response = _sourceWeb.RequestManager.GetNodeInfo( _
                    selectedNode, TempselectedNode, Nothing).GetRemoteNode(selectedNode).GetTraverser().TraverseObjects( _
                        selectedNode, S0)
                ' Only a web gets new count text, which adds one to the counted items. For any
                ' other type, _inventoryText keeps its earlier value.
                If S0 = RequestManagement.RemoteObjectType.Web Then
                    Dim wb As IGenericWeb = CType(response, IGenericWeb)
                    wb.CountItems(wb, itemsCount)
                    _inventoryText = String.Format(ResourceUtils.GetString("FoundsInventorySiteItems", True), itemsCount + 1)
                End If
            Case ResourceUtils.GetString("lblAddToMigrateList", receivedString:=True)
                AddItemsToExport()

            Case ResourceUtils.GetString("RemoveAll", True)
                RemoveAllItemsFromMigrate()

            ' Runs on the OK close from FormClosing. AcceptChanges commits the pending adds and
            ' deletes, so a later Cancel cannot roll them back.
            Case ResourceUtils.GetString("CancelAdd", True)
                processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("CanceAddProcess", True))
                _taskSettings.ExportItems.ContentTable.AcceptChanges()
                If Not _taskSettings.ReferenceSettings.ContentTable Is Nothing Then
                    _taskSettings.ReferenceSettings.ContentTable.AcceptChanges()
                End If
            ' Cancel runs this: ExportItems and the references return to their last accepted state.
            Case ResourceUtils.GetString("RemoveSelectedItem", True)
                processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("RemoveSelectedProcess", True))
                _taskSettings.ExportItems.ContentTable.RejectChanges()
                If Not _taskSettings.ReferenceSettings.ContentTable Is Nothing Then
                    _taskSettings.ReferenceSettings.ContentTable.RejectChanges()
                End If

            Case "Remove"
                ' Removes the grid's current row and its list reference when that reference is no
                ' longer used.
                RemoveSelectedItemsFromMigrate()

        End Select

    End Sub

    ''' <summary>
    ''' Creates a new updater for each process. WithEvents keeps ProcessStart attached, and rootNode
    ''' becomes the start info. Every caller in this class passes Nothing.
    ''' </summary>
    Private Sub ShowProcessStatusDialog(ByVal rootNode As TreeNode, ByVal processName As String)

        processStatusUpdater = New ProcessStatusUpdater(True)
        Refresh()

        processStatusUpdater.StartProcess(Me, processName, rootNode)

    End Sub
    ''' <summary>
    ''' Both flags start True so the first Shown loads both trees. The public properties let the
    ''' owner force a reload before the next show.
    ''' </summary>
    Private _isSourceDirty As Boolean = True
    Private _isTargetDirty As Boolean = True

    Public Property IsSourceDirty() As Boolean
        Get
            Return _isSourceDirty
        End Get

        Set(ByVal value As Boolean)
            _isSourceDirty = value
        End Set
    End Property

    Public Property IsTargetDirty() As Boolean
        Get
            Return _isTargetDirty
        End Get

        Set(ByVal value As Boolean)
            _isTargetDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Removes only the grid's current row, although the code loops over a list. The item is
    ''' removed by its source and destination URLs, and then the list's reference is dropped if
    ''' nothing else uses it. A DBNull source list URL is replaced by the EmptyFieldsEmptyString
    ''' resource before the reference lookup.
    ''' </summary>
    Private Sub RemoveSelectedItemsFromMigrate()
        Dim selectedRows As New List(Of DataGridViewRow)()
        Dim removedDesination As String = String.Empty

        Try
            processStatusUpdater.OnProcessStatusUpdate(ResourceUtils.GetString("RemoveSelectedItemsStatus", True))

            processStatusUpdater.MarqueeStyle = True

            'This window lock technique prevents the SPControl List grid from being visible inbetween delete and insert operations.
            GridView.LockWindowUpdate(ExportItemsGrid.Handle)
            If ExportItemsGrid.CurrentRow IsNot Nothing Then
                selectedRows.Add(ExportItemsGrid.CurrentRow)
            End If

            For Each selectedRow As DataGridViewRow In selectedRows
                removedDesination = CStr(IIf(DBNull.Value.Equals(selectedRow.Cells("SourceListUrlColumn").Value), ResourceUtils.GetString("EmptyFieldsEmptyString", True), selectedRow.Cells("SourceListUrlColumn").Value))
                ' Removal comes before the reference check so the removed row no longer matches
                ' the Select filter in RemoveListFromReferenceSettings.
                _taskSettings.ExportItems.Remove(CStr(selectedRow.Cells("SourceDataGridViewColumn").Value), CStr(selectedRow.Cells("DestinationDataGridViewColumn").Value))
                RemoveListFromReferenceSettings(removedDesination)

            Next
            ' Turns Remove off once the grid has no rows left.
            btnRemove.Enabled = ExportItemsGrid.Rows.Count > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectItemsDialog", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            'This window unlock technique completes the display of the exported items in the SPControl List grid that was made invisible inbetween delete and insert operations.
            GridView.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.MarqueeStyle = False
            selectedRows = Nothing
        End Try
    End Sub

    Private Sub SelectItemsDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim isOkayToClose As Boolean = False

        ' A close by any way other than OK (the close box, for example) is a cancel.
        If isCancelClicked = False AndAlso Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            Cancel_Button_Click(Cancel_Button, EventArgs.Empty)
        End If

        ' When Cancel has not run, the close is blocked if siteandTemplatePair has entries.
        ' Otherwise the result is set to OK and the pending rows are committed.
        If isCancelClicked = False Then
            If (siteandTemplatePair.Count <= 0) Then
                isOkayToClose = True
            Else

                ' Each entry is put on its own line after the ProjectConflict resource text.
                Dim strtemplatepairs As String
                For Each item As String In siteandTemplatePair
                    strtemplatepairs = strtemplatepairs & Environment.NewLine & item
                Next
                ' Setting the result to Cancel and e.Cancel to True keeps the dialog open with the
                ' pending rows uncommitted.
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                MessageBox.Show(ResourceUtils.GetString("ProjectConflict") & Environment.NewLine & strtemplatepairs, ResourceUtils.GetString("siteTemplateMigrtiion"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isOkayToClose = False
                e.Cancel = True
            End If
            If isOkayToClose Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                ' The CancelAdd process calls AcceptChanges on both tables, so the commit happens
                ' here and not in OK_Button_Click.
                ShowProcessStatusDialog(Nothing, ResourceUtils.GetString("CancelAdd", True))
            End If
        End If

        ' These deletes run only when the close goes ahead.
        If Not e.Cancel Then
            Me.SourceTreeView.DeleteAllNodes()
            Me.DestinationTreeView.DeleteAllNodes()
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only collapses the trees. The commit happens in FormClosing once the OK close goes
        ' ahead.
        Me.SourceTreeView.CollapseAllNodes()
        Me.DestinationTreeView.CollapseAllNodes()

    End Sub

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so the destination tree control exists before it reloads
        ' with root nodes.
        DestinationTreeView.ReLoadWithRootNodes(True)
    End Sub


End Class
End Namespace
