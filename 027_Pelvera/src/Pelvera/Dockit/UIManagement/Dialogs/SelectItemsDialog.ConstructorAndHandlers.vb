' Implements the constructor, event handlers and navigation helpers of a dialog where the user
' browses a source tree of folders and favorites and builds a grid of items to import.
' Long-running work goes through a ProcessStatusUpdater: ShowProcessStatusDialog creates it and
' starts a named process, and processStatusUpdater_ProcessStart dispatches on that name to the
' loading, grid, policy, field and total routines. DoEnumeration runs when a node is to be
' populated; it fills the path textbox from the node and starts the source load. A typed path goes
' through SelectTreeNode, which searches the tree by tag and otherwise falls back to
' AddFavoriteNode to add or locate the folder. Several handlers share paired LockWindowUpdate
' calls on the form handle to suppress repainting while the trees change.
Imports Pelvera.Windows.Application.UI
Imports System.IO
Imports System.Drawing
Imports System.Threading
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports Pelvera.DMS
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports System.Web
Imports PelveraTaskScheduler
Imports Microsoft.SharePoint.Client
Imports Pelvera.Dockit.Importing.Model

Imports System.Linq

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Partial Public Class SelectItemsDialog
        Inherits System.Windows.Forms.Form
        Implements Dockit.Importing.Model.IFilesystemImporttoLibrary
        Implements ISPSite

#Region " Windows Form Designer generated code "

        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' The ExecutionDetails column is hidden as soon as the designer has built the grid, so
            ' it never shows before the first load. Selected rows use a fixed RGB background with
            ' black text instead of the system highlight colours.
            ItemsToImportGrid.Columns(ExecutionDetails).Visible = False
            ItemsToImportGrid.DefaultCellStyle.SelectionBackColor = _
                Color.FromArgb(204, 232, 255)
            ItemsToImportGrid.DefaultCellStyle.SelectionForeColor = _
                Color.Black

        End Sub

#End Region
        ''' <summary>
        ''' Gates DoEnumeration: while False, a node expansion neither loads children nor locks
        ''' window updates.
        ''' </summary>
        Private _canEnumerateNodes As Boolean = False
        ''' <summary>
        ''' Tracks whether the path textbox holds focus. The default is True.
        ''' </summary>
        Private _isTextboxFocused As Boolean = True
        Private _calculatedTotal As Long = 0

        ''' <summary>
        ''' Receives the process name and payload passed to StartProcess by ShowProcessStatusDialog
        ''' or by other callers. It runs the matching routine under the status updater, so each case
        ''' shows its own status text before working. Names that match no case are ignored.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) _
        Handles processStatusUpdater.ProcessStart
            Select Case e.ProcessName
                Case ProcessLoadSource

                    ' For the load processes, ProcessStartInfo must be the TreeNode handed to
                    ' StartProcess. Any other type makes CType throw.
                    Me.LoadSource(CType(e.ProcessStartInfo, TreeNode))

                Case ProcessLoadDestination

                    Me.LoadDestination(CType(e.ProcessStartInfo, TreeNode))

                Case ProcessAddItemsToImport

                    Me.AddItemsToImport()

                Case ProcessRemoveItemsFromImport

                    Me.RemoveAllItemsToImport()

                Case ProcessAlterMovePolicy

                    Me.processStatusUpdater.OnProcessStatusUpdate("Updating Policy options...")
                    ' Accepting the pending changes on the content table commits the grid edits as
                    ' the new baseline for the move policy.
                    m_TaskSettings.ItemsToImport.ContentTable.AcceptChanges()

                Case ProcessAlterKeepPolicy

                    Me.processStatusUpdater.OnProcessStatusUpdate("Updating Policy options...")
                    ' Rejecting the pending changes restores the content table to its last
                    ' accepted state for the keep policy.
                    m_TaskSettings.ItemsToImport.ContentTable.RejectChanges()

                Case ProcessCalculateTargetFields

                    Me.processStatusUpdater.OnProcessStatusUpdate("Calculating target fields...")
                    ' For this case the payload is a String rather than a TreeNode.
                    GetTargetFields(CType(e.ProcessStartInfo, String))

                Case ProcessCalculateTotalCount

                    Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.objectsidentified)
                    ' The progress bar leaves marquee mode here, which lets the total count show
                    ' definite progress.
                    processStatusUpdater.MarqueeStyle = False
                    Me.CalculateTotal()

                Case ProcessThumbnailImage
                    ' The payload is indexed positionally: element 0 is the grid row, element 1
                    ' the show-files flag and element 2 the show-folders flag. A payload with a
                    ' different shape or order fails the casts.
                    Dim parameters = e.ProcessStartInfo
                    Dim row As DataGridViewRow = DirectCast(parameters(0), DataGridViewRow)
                    Dim blnShowFiles As Boolean = CType(parameters(1), Boolean)
                    Dim blnShowFolders As Boolean = CType(parameters(2), Boolean)
                    Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.objectsidentified)
                    processStatusUpdater.MarqueeStyle = True
                    Me.SetDataValues(row, blnShowFiles, blnShowFolders)

                Case ProcessFetchImages

                    Me.FetchImages()

            End Select
        End Sub

        ''' <summary>
        ''' A new updater is created on every call. Because processStatusUpdater is the variable
        ''' that the ProcessStart handler is bound to, assigning a new instance rebinds the handler
        ''' to it, and the process name is then dispatched in processStatusUpdater_ProcessStart. Any
        ''' exception is logged and not rethrown, so a failed start leaves the dialog as it was.
        ''' </summary>
        Private Sub ShowProcessStatusDialog(ByVal rootNode As TreeNode, _
                                            ByVal processName As String)
            Try
                ' Create an instance of the process status updater and start the process
                processStatusUpdater = New ProcessStatusUpdater(True, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.SingleThread)
                ' Refreshing first repaints the form before the status updater starts the process.
                Me.Refresh()
                processStatusUpdater.StartProcess(Me, processName, rootNode)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                         TraceEventType.Error, _
                                                         ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' Prepares a node of either tree for population. For a source node it also sets the path
        ''' textbox and starts the ProcessLoadSource process. For a destination node it only
        ''' brackets the tree in BeginUpdate and EndUpdate.
        ''' </summary>
        Private Sub DoEnumeration(ByVal rootNode As TreeNode)
            ' The window lock is taken only when the handle flag is False and enumeration is
            ' enabled. The unlock at the end uses the same test so that the two calls pair up.
            If Me.handleAvailable = False And Me._canEnumerateNodes = True Then
                ' Lock window updates to avoid flicker
                GridView.LockWindowUpdate(Me.Handle)
            End If
            ' Reset on every call. It becomes True only when a dummy placeholder child is removed
            ' below, which marks a node whose real children still have to be added.
            Me._canAddNodeIntoTree = False
            If _canEnumerateNodes Then
                If Not rootNode Is Nothing Then
                    Try
                        If rootNode.TreeView Is SourceTreeView Then
                            With SourceTreeView
                                ' The list view is emptied before the load, so a failed load
                                ' leaves it blank rather than showing the previous folder.
                                SourceListView.Items.Clear()
                                SourceTreeView.BeginUpdate()
                                SourceListView.BeginUpdate()
                            End With
                        Else
                            DestinationTreeView.BeginUpdate()
                        End If

                        ' A lazily loaded node carries exactly one child whose ImageKey is
                        ' DummyNodeKey. That child is removed so the load can add the real
                        ' children, and a node with any other child count is left unchanged.
                        If rootNode.GetNodeCount(False) = 1 Then
                            Dim node As TreeNode = rootNode.FirstNode

                            If Not node Is Nothing Then
                                If node.ImageKey = DummyNodeKey Then
                                    node.Remove()
                                    Me._canAddNodeIntoTree = True
                                End If
                            End If
                        End If

                        If rootNode.TreeView Is SourceTreeView Then
                            ' Favorites nodes show their Tag as the path. The exception is a tag
                            ' under the per-user application-data start-menu programs folder,
                            ' which shows an empty path instead.
                            If rootNode.FullPath.StartsWith(DockitFavoritesNodeName) Then
                                If Not rootNode.Tag Is Nothing AndAlso rootNode.Tag.ToString().StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & My.Resources.MicrosoftWindowsStartMenuPrograms) = True Then
                                    Me.SourcePathTextBox.Text = String.Empty
                                Else
                                    Me.SourcePathTextBox.Text = CStr(rootNode.Tag)
                                End If

                                ShowProcessStatusDialog(rootNode, FrameworkConstants.ProcessLoadSource)

                            ElseIf rootNode.FullPath.StartsWith(MyComputerNodeName) Then
                                Me.SourcePathTextBox.Text = CStr(rootNode.Tag)

                                ShowProcessStatusDialog(rootNode, FrameworkConstants.ProcessLoadSource)
                            Else
                                ' Other nodes derive the shown path from FullPath. For example, a
                                ' FullPath of MyComputerNodeName followed by ": C:\Data" becomes
                                ' "C:\Data". In shell mode the Desktop root itself shows an empty
                                ' path and nodes below it show their Tag. A path under
                                ' ComputerNodeName has that prefix replaced with ShellNodeName.
                                Dim strNodeFullPath As String = rootNode.FullPath
                                If strNodeFullPath.StartsWith(MyComputerNodeName & ": ") Then
                                    strNodeFullPath = strNodeFullPath.Substring((MyComputerNodeName & ": ").Length)
                                ElseIf IsShellType() AndAlso strNodeFullPath.StartsWith(My.Resources.Desktop) Then
                                    If strNodeFullPath.Equals(My.Resources.Desktop) Then
                                        strNodeFullPath = ""
                                    Else
                                        strNodeFullPath = CType(rootNode.Tag, String)
                                    End If
                                ElseIf strNodeFullPath.StartsWith(ComputerNodeName) Then
                                    ' Removing Computer name from the node
                                    strNodeFullPath = strNodeFullPath.Substring(ComputerNodeName.Length)
                                    strNodeFullPath = My.Resources.ShellNodeName + strNodeFullPath
                                End If
                                Me.SourcePathTextBox.Text = strNodeFullPath
                                ShowProcessStatusDialog(rootNode, FrameworkConstants.ProcessLoadSource)

                            End If

                        End If
                    Catch objException As Exception

                        ' Errors are logged only. The Finally block still ends the tree and list
                        ' updates and resets the cursor, so the controls keep painting.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                                 TraceEventType.Error, _
                                                                 objException.Message)

                    Finally

                        If rootNode.TreeView Is SourceTreeView Then
                            With SourceTreeView
                                SourceTreeView.EndUpdate()
                                SourceListView.EndUpdate()
                            End With
                        Else
                            DestinationTreeView.EndUpdate()
                        End If
                        Cursor.Current = Cursors.Default
                    End Try
                End If
            End If
            If Me.handleAvailable = False And Me._canEnumerateNodes = True Then
                GridView.LockWindowUpdate(System.IntPtr.Zero)
            End If
        End Sub

        ''' <summary>
        ''' Defaults to True through its backing field, so a new dialog starts out dirty.
        ''' </summary>
        Public Property IsDirty() As Boolean
            Get
                Return Me._isDirty
            End Get
            Set(ByVal value As Boolean)
                Me._isDirty = value
            End Set
        End Property

        Public Property CalculatedTotal() As Long
            Get
                Return Me._calculatedTotal
            End Get
            Set(ByVal value As Long)
                Me._calculatedTotal = value
            End Set
        End Property

        Public Property IsItemsModified() As Boolean
            Get
                Return Me._IsModifiedCollection
            End Get
            Set(ByVal value As Boolean)
                Me._IsModifiedCollection = value
            End Set
        End Property


        Private Sub DestinationTreeView_ChangeUICues(ByVal sender As Object, ByVal e As UICuesEventArgs)


        End Sub

        Private Sub SelectItemsDialog_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        End Sub

        ''' <summary>
        ''' Handling this event logs the grid's data error instead of letting the grid show its
        ''' default error dialog.
        ''' </summary>
        Private Sub ItemsToImportGrid_DataError(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ItemsToImportGrid.DataError
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                    TraceEventType.Error, _
                    e.Exception)
        End Sub

        ' Added for QC6990 - 'Do not expand child node when source node is collapsed
        Private Sub SourceTreeView_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles SourceTreeView.BeforeCollapse
            ' Window updates are locked before a source node collapses, so the tree does not
            ' repaint partway through the change.
            GridView.LockWindowUpdate(Me.Handle)
        End Sub

        ' Added for QC6990 - 'Do not expand child node when source node is collapsed
        Private Sub SourceTreeView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterCollapse
            ' The matching unlock happens only while handleAvailable is False.
            If Me.handleAvailable = False Then
                GridView.LockWindowUpdate(System.IntPtr.Zero)
            End If
        End Sub

        ' Added for QC6990 - Get selected item count
        Private Sub SourceListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceListView.SelectedIndexChanged
            Dim selectedRowsCount As Integer = 0
            Dim totalRowsCount As Integer = 0
            Try
                selectedRowsCount = SourceListView.SelectedItems.Count
                totalRowsCount = SourceListView.Items.Count

                ' The label shows the selected count only when something is selected and the list
                ' has focus. Otherwise it shows the total, for example "12 Object(s)". If reading
                ' the counts fails, the label is cleared.
                If selectedRowsCount > 0 And SourceListView.Focused = True Then
                    SourceListItemCountLabel.Refresh()
                    SourceListItemCountLabel.Text = CType(selectedRowsCount, String) + " Object(s) Selected"
                Else
                    SourceListItemCountLabel.Refresh()
                    SourceListItemCountLabel.Text = CType(totalRowsCount, String) + " Object(s)"
                End If
            Catch ex As Exception
                SourceListItemCountLabel.Text = String.Empty
            End Try
        End Sub

        Private Sub ItemsToImportGrid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles ItemsToImportGrid.CellPainting
            ' Every part is painted except Focus, so the grid never draws a focus rectangle on a
            ' cell. Setting Handled stops the default painting.
            e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ContentForeground Or DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.SelectionBackground)
            e.Handled = True
        End Sub

        Private Sub ItemsToImportGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellClick
            Try
                ' RowIndex is -1 for header clicks, which are ignored. Only clicks on cells in
                ' button columns change the folder traversal option.
                If e.RowIndex <> -1 Then
                    If TypeOf (ItemsToImportGrid.Columns(e.ColumnIndex)) Is DataGridViewButtonColumn Then
                        UpdateFolderTraversalOption()
                    End If
                End If
            Catch objException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                                 TraceEventType.Error, _
                                                                 objException.Message)
            End Try
        End Sub

        Private Sub GOButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GOButton.Click
            SelectTreeNode()
        End Sub

        Private Sub SourcePathTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SourcePathTextBox.KeyUp
            If e.KeyCode = Keys.Enter Then
                SelectTreeNode()
            End If
        End Sub

        ''' <summary>
        ''' Looks for a node whose Tag equals the typed path, but only when the text contains
        ''' ComputerNodeName. If no node is found, or that text is absent, it falls back to
        ''' AddFavoriteNode. Any exception, including ones raised in AddFavoriteNode, is logged
        ''' here.
        ''' </summary>
        Private Sub SelectTreeNode()
            Dim nodes As TreeNode()
            Dim path As String
            Dim selectedNode As TreeNode = Nothing

            Try
                If IsShellType() Then
                    If SourcePathTextBox.Text.Contains(ComputerNodeName) Then
                        ' In shell mode the search starts under the ShellName root node and uses
                        ' the text unchanged.
                        nodes = SourceTreeView.Nodes.Find(My.Resources.ShellName, False)
                        path = SourcePathTextBox.Text
                        If nodes.Length <> 0 Then
                            selectedNode = GetTreeNodeFromPathTag(nodes(0), path)
                        End If
                    End If
                Else
                    If SourcePathTextBox.Text.Contains(ComputerNodeName) Then
                        ' Otherwise the root node is found by the first fourteen characters of the
                        ' assembly name, and the text is prefixed with MyComputerNodeName and ": "
                        ' so that it matches the tags under that root. An assembly name shorter
                        ' than fourteen characters makes Substring throw, and the exception is
                        ' logged.
                        nodes = SourceTreeView.Nodes.Find(My.Application.Info.AssemblyName.Substring(0, 14), False)
                        path = MyComputerNodeName & ": " & SourcePathTextBox.Text
                        If nodes.Length <> 0 Then
                            selectedNode = GetTreeNodeFromPathTag(nodes(0), path)
                        End If
                    End If
                End If
                If Not selectedNode Is Nothing Then
                    SourceTreeView.SelectedNode = selectedNode
                Else
                    AddFavoriteNode()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                         TraceEventType.Error, _
                                                         ex.Message)
            End Try

        End Sub


        ' Added for QC: 7000 Recursive loop added to GOButton_Click to select target node
        Private Function GetTreeNodeFromPath(ByVal node As TreeNode, ByVal path As String)
            ' Searches depth-first in pre-order, comparing each descendant's FullPath with path
            ' using invariant culture and ignoring case. It returns the first match or Nothing.
            ' The function has no declared return type, so callers cast the result to TreeNode.
            Dim info As TreeNode = Nothing
            Dim returnNode As TreeNode = Nothing
            For Each info In node.Nodes
                ' Changed for QC: 7002 MyComputer path comparison code changed
                If String.Equals(info.FullPath, path, StringComparison.InvariantCultureIgnoreCase) Then
                    Return info
                End If
                If info.Nodes.Count > 0 Then
                    returnNode = CType(GetTreeNodeFromPath(info, path), TreeNode)
                End If
                If Not returnNode Is Nothing Then
                    Return returnNode
                End If
            Next
            Return returnNode
        End Function
        Private Function GetTreeNodeFromPathTag(ByVal node As TreeNode, ByVal path As String) As TreeNode
            ' The direct children of node are matched by Tag. Deeper levels are searched through
            ' GetTreeNodeFromPath, which compares FullPath instead, so a grandchild matches only
            ' if its FullPath equals path.
            Dim info As TreeNode = Nothing
            Dim returnNode As TreeNode = Nothing
            For Each info In node.Nodes
                ' Changed for QC: 7002 MyComputer path comparison code changed
                If String.Equals(CType(info.Tag, String), path, StringComparison.InvariantCultureIgnoreCase) Then
                    Return info
                End If
                If info.Nodes.Count > 0 Then
                    returnNode = CType(GetTreeNodeFromPath(info, path), TreeNode)
                End If
                If Not returnNode Is Nothing Then
                    Return returnNode
                End If
            Next
            Return returnNode
        End Function

        ' Added for QC: 7006 Adding node to source treeview if user specified path exist
        Private Sub AddFavoriteNode()
            ' Repainting stays locked through the whole lookup and is released at the end. An
            ' exception raised before that point goes to the caller's handler.
            GridView.LockWindowUpdate(Me.Handle)
            Dim favoritesNode As TreeNode = SourceTreeView.Nodes.Find(DockitFavoritesNodeName, False).FirstOrDefault()
            Dim treeitemsNode As TreeNode
            ' Surrounding spaces and trailing backslashes are removed. For example, "
            ' C:\Data\Reports\ " becomes "C:\Data\Reports", and pathname becomes "Reports".
            Dim path As String = SourcePathTextBox.Text.Trim().TrimEnd("\"c)
            Dim expandnode As TreeNode
            Dim treeitemspath As String
            If Pelvera.Dockit.Importing.Model.IO.Directory.Exists(path) Then
                Dim pathname As String = path.Substring(path.LastIndexOf("\") + 1)
                ' When the last segment ends with ComputerNodeName, a backslash is put back before
                ' the favorites lookup. The node's key, image key and Tag still use the trimmed
                ' form.
                If pathname.EndsWith(ComputerNodeName) Then
                    path += "\"
                End If
                Dim sourceNode As TreeNode = GetTreeNodeFromPathTag(favoritesNode, path)
                If IsNothing(sourceNode) Then
                    ' The new favorite node is keyed by Nothing, shows the last path segment as
                    ' its text, and uses the trimmed path as its image key, selected image key and
                    ' Tag. Its tooltip shows path.
                    sourceNode = favoritesNode.Nodes.Add(Nothing, pathname, path.TrimEnd("\"c), path.TrimEnd("\"c))
                    AddImage(path.TrimEnd("\"c), GetIcon(path.TrimEnd("\"c)))
                    sourceNode.ImageKey = path.TrimEnd("\"c)
                    sourceNode.SelectedImageKey = path.TrimEnd("\"c)
                    sourceNode.Tag = path.TrimEnd("\"c)
                    sourceNode.ToolTipText = path

                    ' Favorites is selected first, then the new node. The second check reassigns
                    ' the selection if it did not end on the new node.
                    If Not SourceTreeView.SelectedNode Is favoritesNode Then
                        SourceTreeView.SelectedNode = favoritesNode
                        SourceTreeView.SelectedNode = sourceNode

                    End If
                    If Not SourceTreeView.SelectedNode Is sourceNode Then
                        SourceTreeView.SelectedNode = sourceNode
                    End If
                    Try
                        ' A failure to persist the favorite in the task settings is only logged.
                        ' The node stays in the tree for this session.
                        m_TaskSettings.DockitFavorites.Add(path)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                         TraceEventType.Error, _
                                                         ex.Message)
                    End Try
                Else
                    SourceTreeView.SelectedNode = sourceNode
                End If
            ElseIf path.StartsWith(My.Resources.ShellNodeName) Then
                Dim selectnode As TreeNode
                If IsShellType() Then
                    ' Find(...)(0) assumes that the node exists. An empty result throws
                    ' IndexOutOfRangeException, which propagates to SelectTreeNode.
                    Dim parentnode As TreeNode = SourceTreeView.Nodes.Find(My.Resources.ShellName, False)(0)
                    If Not parentnode Is Nothing Then
                        treeitemsNode = parentnode.Nodes.Find(My.Resources.TreeItems, False)(0)
                    Else
                        treeitemsNode = SourceTreeView.Nodes.Find(My.Resources.TreeItems, True)(0)
                    End If
                Else
                    treeitemsNode = SourceTreeView.Nodes.Find(My.Resources.TreeItems, False)(0)
                End If
                ' Uses the raw textbox text with leading backslashes removed. It is not the
                ' trimmed path used above.
                treeitemspath = SourcePathTextBox.Text.TrimStart("\"c)

                ' Selecting and expanding the tree-items node lets its children load. Expanding
                ' the first path segment then does the same for the next level, and only after
                ' that is the full path looked up. For example, "Docs\Reports" expands "Docs"
                ' before searching for the full path.
                SourceTreeView.SelectedNode = treeitemsNode
                treeitemsNode.Expand()
                If IsShellType() Then
                    If treeitemspath.Contains("\") Then
                        expandnode = GetTreeNodeFromPathTag(treeitemsNode, treeitemspath.Substring(0, treeitemspath.IndexOf("\")))
                    Else
                        expandnode = GetTreeNodeFromPathTag(treeitemsNode, treeitemspath)
                    End If
                Else
                    If treeitemspath.Contains("\") Then
                        ' Outside shell mode, nodes are compared by FullPath, which starts with
                        ' ComputerNodeName. Shell mode compares tags instead.
                        expandnode = CType(GetTreeNodeFromPath(treeitemsNode, ComputerNodeName + treeitemspath.Substring(0, treeitemspath.IndexOf("\"))), TreeNode)
                    Else
                        expandnode = CType(GetTreeNodeFromPath(treeitemsNode, ComputerNodeName + treeitemspath), TreeNode)
                    End If
                End If
                If Not expandnode Is Nothing Then
                    expandnode.Expand()
                End If
                If IsShellType() Then
                    selectnode = GetTreeNodeFromPathTag(treeitemsNode, My.Resources.ShellNodeName + treeitemspath)
                Else
                    selectnode = CType(GetTreeNodeFromPath(treeitemsNode, ComputerNodeName + treeitemspath), TreeNode)
                End If
                If Not selectnode Is Nothing Then
                    SourceTreeView.SelectedNode = selectnode
                Else
                    ' The textbox is disabled while the error message is open and enabled again
                    ' once the message closes.
                    Me.SourcePathTextBox.Enabled = False
                    MessageBox.Show("Path " + path + " does not exist on this machine. Change the path which exist on this machine.", "Invalid Path", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.SourcePathTextBox.Enabled = True

                End If
            Else
                Me.SourcePathTextBox.Enabled = False
                MessageBox.Show("Path " + path + " does not exist on this machine. Change the path which exist on this machine.", "Invalid Path", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.SourcePathTextBox.Enabled = True
            End If

            GridView.LockWindowUpdate(System.IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' Rebuilds the children of the favorites node from the .lnk shortcuts in the Start Menu
        ''' folder of the user profile. Only the direct subfolders of the profile are checked by
        ''' name against the resource. Errors for a single shortcut or folder are logged and the
        ''' scan continues.
        ''' </summary>
        Private Sub ExpandFavNode(ByVal favNode As TreeNode, ByVal blnAddTree As Boolean, ByVal currentlistview As ListView)
            ' The children are cleared through Invoke, so the clear runs on the thread that owns
            ' the tree.
            SourceTreeView.Invoke(New ClearNodes(AddressOf favNode.Nodes.Clear))
            If Not IsNothing(currentlistview) Then
                currentlistview.Items.Clear()
                SetColHead(2, currentlistview, False, True)
            End If


            Dim selectedFolderPath As String
            selectedFolderPath = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Dim dirInfo As New System.IO.DirectoryInfo(selectedFolderPath)
            Dim listitem As ListViewItem
            Dim di As System.IO.DirectoryInfo
            For Each di In dirInfo.GetDirectories
                Try
                    If String.Equals(di.Name, My.Resources.MicrosoftWindowsStartMenu, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim dirInfo3 As System.IO.DirectoryInfo
                        dirInfo3 = New System.IO.DirectoryInfo(di.FullName)
                        Dim fi3 As System.IO.FileInfo
                        For Each fi3 In dirInfo3.GetFiles

                            Try
                                If Dockit.Importing.Model.IO.File.Exists(fi3.FullName) And fi3.Extension.Equals(".lnk", StringComparison.InvariantCultureIgnoreCase) Then

                                    ' A COM shell object is created from a CLSID held in
                                    ' resources, and the shortcut file is opened through it to
                                    ' read its TargetPath.
                                    Dim link As IWshRuntimeLibrary.IWshShortcut = CType(CType(Activator.CreateInstance(System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(New Guid(My.Resources.IWshShell))), IWshRuntimeLibrary.WshShell).CreateShortcut(fi3.FullName), IWshRuntimeLibrary.IWshShortcut)
                                    ' A shortcut pointing at the Desktop becomes a node with the
                                    ' ShellName image and an empty path, and no category image is
                                    ' registered for it.
                                    If link.TargetPath.Equals(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)) Then

                                        GetCurrentNode(favNode, System.IO.Path.GetFileNameWithoutExtension(fi3.FullName), My.Resources.ShellName, "")
                                        If Not IsNothing(currentlistview) Then
                                            listitem = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(fi3.FullName))
                                            listitem.ImageKey = My.Resources.ShellName
                                            listitem.Tag = link.TargetPath
                                            SourceListView.Items.Add(listitem)
                                        End If

                                        Continue For
                                    End If
                                    Dim categoryname As String
                                    ' The image key is the start-menu programs resource followed
                                    ' by the shortcut name. An icon is taken from the target only
                                    ' the first time that key is seen.
                                    categoryname = My.Resources.MicrosoftWindowsStartMenuPrograms & System.IO.Path.GetFileNameWithoutExtension(fi3.FullName)
                                    If Not imgSource.Images.ContainsKey(categoryname) Then
                                        AddImage(categoryname, GetIcon(link.TargetPath))
                                    End If

                                    ' A shortcut with an empty target is kept only when its file
                                    ' name equals the ApplicationLink resource. It then becomes a
                                    ' TreeItems node with an empty Tag. Other shortcuts with empty
                                    ' targets are skipped.
                                    If String.IsNullOrEmpty(link.TargetPath) And String.Equals(fi3.Name, My.Resources.ApplicationLink, StringComparison.InvariantCultureIgnoreCase) Then
                                        categoryname = My.Resources.TreeItems
                                        GetCurrentNode(favNode, System.IO.Path.GetFileNameWithoutExtension(fi3.FullName), categoryname, "")
                                        listitem = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(fi3.FullName))
                                        listitem.ImageKey = categoryname
                                        listitem.Tag = ""
                                        ' Except for the Desktop case, list items are added to
                                        ' SourceListView directly, whether or not currentlistview
                                        ' is Nothing.
                                        SourceListView.Items.Add(listitem)
                                        Continue For
                                    End If
                                    If Not String.IsNullOrEmpty(link.TargetPath) Then
                                        Dim physicaltargetpath As String
                                        ' The node and the list item store the physical folder
                                        ' converted from the shortcut's DOS target, not the raw
                                        ' TargetPath.
                                        physicaltargetpath = Dockit.Importing.Model.IO.Directory.ConvertDosFolderToPhysicalFolder(link.TargetPath)
                                        GetCurrentNode(favNode, System.IO.Path.GetFileNameWithoutExtension(fi3.FullName), categoryname, physicaltargetpath)

                                        listitem = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(fi3.FullName))
                                        listitem.ImageKey = categoryname
                                        listitem.Tag = physicaltargetpath
                                        SourceListView.Items.Add(listitem)
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                    TraceEventType.Error, _
                                    ex.Message)
                            End Try
                        Next
                    End If


                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                        TraceEventType.Error, _
                        ex.Message)
                End Try

            Next


        End Sub

        ''' <summary>
        ''' Fills currentListView with one row per child of node, using each child's Tag as a folder
        ''' path. The rows get the folder name and an icon keyed by the path. Nothing is added when
        ''' currentListView is Nothing.
        ''' </summary>
        Public Sub GetAllDockitFavoriteNodes(ByVal node As TreeNode, ByVal currentListView As ListView)
            Try
                For Each item As TreeNode In node.Nodes
                    Dim listviewitem As New ListViewItem
                    Dim filter As String = String.Empty
                    Dim d As DateTime = DateTime.MinValue

                    Try
                        ' A path that is too long for System.IO falls back to the model IO helpers
                        ' for the name and write time. Any other failure leaves the name empty and
                        ' the date at DateTime.MinValue, and the row is still added.
                        Dim dir As New System.IO.DirectoryInfo(item.Tag.ToString)
                        filter = dir.Name
                        d = dir.LastWriteTime
                    Catch objPathTooLongException As System.IO.PathTooLongException
                        filter = Pelvera.Dockit.Importing.Model.IO.Directory.GetDirectoryName(item.Tag.ToString.TrimEnd("\"c))

                        Dim fileProperties As New Pelvera.Dockit.Importing.Model.IO.FileContentProperties
                        fileProperties = Pelvera.Dockit.Importing.Model.IO.File.GetFileProperties((item.Tag.ToString))
                        d = fileProperties.LastWriteTime
                    Catch ex As Exception

                    End Try

                    If Not IsNothing(currentListView) Then
                        Dim currentListViewItem As ListViewItem = currentListView.Items.Add(filter)
                        AddImage(CType(item.Tag, String), GetIcon(CType(item.Tag, String)))

                        currentListViewItem.ImageKey = CType(item.Tag, String)
                        currentListViewItem.Tag = item.Tag
                        ' Three subitems follow the name: an empty string, the File resource text
                        ' and the last write time converted to a string.
                        currentListViewItem.SubItems.AddRange(New String() {"", My.Resources.File, CType(d, String)})
                    End If

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FrameworkConstants.ApplicationName, _
                                                                 TraceEventType.Error, _
                                                                 ex.Message)
            End Try
        End Sub

        ' Caching user selection of target fields.
        Public Property SelectedTargetFields() As Dictionary(Of String, Pelvera.SharePoint.Lists.ListField)
            Get
                Return _selectedTargetFields
            End Get
            Set(ByVal value As Dictionary(Of String, Pelvera.SharePoint.Lists.ListField))
                _selectedTargetFields = value
            End Set
        End Property

#Region "Variables"


        ''' <summary>
        ''' While False, the collapse and enumeration handlers release the window lock.
        ''' DoEnumeration also takes the lock only while it is False.
        ''' </summary>
        Private handleAvailable As Boolean = False
        Private isExplorerViewSelectedPreviously As Boolean = False
        Private deskNode As TreeNode = Nothing
        Private _canAddNodeIntoTree As Boolean = False
        Private _isDirty As Boolean = True
        Private _IsModifiedCollection As Boolean = False
        ''' <summary>
        ''' Holds the target fields chosen by the user, keyed by String. It is exposed through
        ''' SelectedTargetFields.
        ''' </summary>
        Private _selectedTargetFields As New Dictionary(Of String, Pelvera.SharePoint.Lists.ListField)
        Private _totalItemsCount As Long = 0
        Private _updateCollection As New Dictionary(Of Dockit.Importing.Model.keyRole, Dockit.Importing.Model.UpdateInfo)

        ''' <summary>
        ''' True when the grid row count equals _totalItemsCount. With no rows and a count of 0, it
        ''' is also True.
        ''' </summary>
        Public ReadOnly Property IsCancelledAndUpdateSize() As Boolean
            Get
                Return _totalItemsCount = ItemsToImportGrid.Rows.Count
            End Get
        End Property

#End Region
    End Class
End Namespace
