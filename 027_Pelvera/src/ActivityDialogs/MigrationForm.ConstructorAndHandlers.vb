' Lays out the migration form's list columns, keeps the import grid's move and remove buttons in
' step with its rows, loads source tree nodes on demand, checks an import path against the
' selected destination node, and clears, commits or rolls back the shared items table from
' ImportData.Instance(). Long work goes through a ProcessStatusUpdater: StartProcessForNode
' creates one and starts a named process, and OnProcessStart receives its ProcessStart event and
' dispatches on that name. Several steps suspend drawing with GridHelper.LockWindowUpdate, and
' each lock is meant to be released by a later call with IntPtr.Zero, so the lock and unlock calls
' must stay paired. The formLoaded and isNavigating flags decide whether node loading locks
' drawing at all.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports TaskWizard
Imports Contracts
Imports App2
Imports ImportSources
Imports DestinationNodes
Imports MappingWizard

Namespace ActivityDialogs
Partial Public Class MigrationForm
    Inherits System.Windows.Forms.Form
    Implements ICheckDirtyManager, ILocalizable
    ''' <summary>
    ''' Stays False until the form has loaded; LoadSourceNode returns without loading anything while
    ''' it is False.
    ''' </summary>
    Dim formLoaded As Boolean = False
    Dim CallAfterItemsUpdated As Boolean = True
    ''' <summary>
    ''' Backing value for CalculatedTotal; ClearImportItems resets it to 0 after emptying the items
    ''' table.
    ''' </summary>
    Dim remainingSpace As Int64 = 0
    ''' <summary>
    ''' While True, LoadSourceNode and OnDestinationTreeAfterSelect leave window locking alone.
    ''' </summary>
    Dim isNavigating As Boolean = False
    Dim suppressTreeSelection As Boolean = False
    ''' <summary>
    ''' LoadSourceNode resets this to False and sets it to True only when it removes a node's dummy
    ''' placeholder child.
    ''' </summary>
    Dim lockedFromCodeWithoutChangingCursor As Boolean = False
    ''' <summary>
    ''' Backing value for IsDirty; starts True, so the form reports itself dirty until something
    ''' clears it.
    ''' </summary>
    Private refreshPending As Boolean = True
    Private isMigrating As Boolean = False
    Private targetFields As New Dictionary(Of String, TargetField)
    ''' <summary>
    ''' Compared with the grid's row count by IsCancelledAndUpdateSize.
    ''' </summary>
    Private itemCount As Long = 0
    Private updateMap As New Dictionary(Of ItemKey, ItemUpdate)

    ''' <summary>
    ''' Chooses between three layouts by effective column count, and returns early when the current
    ''' headers already match. Example: columncount 3 with IsDestinationCheck False becomes 4, and a
    ''' 420-pixel list gives each column CInt(400 / 4) = 100 pixels. With IsFileCheck True that
    ''' yields Name, FileType, FileSize and Version; otherwise it yields Name, ItemSize, FileType,
    ''' ModifiedDate and Type. Counts other than 2 to 5 leave the columns unchanged.
    ''' </summary>
    Public Sub BuildListColumns(ByVal columncount As Integer, ByVal listView As ListView, ByVal IsFileCheck As Boolean, ByVal IsDestinationCheck As Boolean)
        ' Runs on every call, so any active sort is dropped even when the columns are kept.
        listView.ListViewItemSorter = Nothing
        ' A non-destination list gets one extra column, which becomes the trailing Type column in
        ' both the 2-3 and 4-5 layouts.
        columncount = columncount + IIf(IsDestinationCheck, 0, 1)
        Dim columnHdr As ColumnHeader
        Dim actualWidth As Integer
        ' Twenty pixels are held back before the width is split evenly; right-aligned and
        ' left-aligned columns get the same width.
        actualWidth = CInt((listView.Width - 20) / (columncount))
        Select Case columncount
            Case 2, 3
                ' If Number of column is 2 or 3 we have to show name,size,type
                If listView.Columns.Count = columncount Then
                    Exit Sub
                End If
                listView.Columns.Clear()


                columnHdr = listView.Columns.Add(ResourceStrings.NameColumnText(), actualWidth, HorizontalAlignment.Left)
                columnHdr.Tag = ResourceStrings.TextColumnTag()

                columnHdr = listView.Columns.Add(ResourceStrings.SizeColumnText(), actualWidth, HorizontalAlignment.Left)
                columnHdr.Tag = ResourceStrings.TextColumnTag()
                If Not IsDestinationCheck Then
                    columnHdr = listView.Columns.Add(ResourceStrings.TypeColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.TextColumnTag()
                End If
            Case 4, 5
                ' If Number of columns is 4 or 5 we have to show file type check and version also.

                ' If columns are already present and add folder is not checked no need for changes

                If listView.Columns.Count = columncount Then
                    ' if destination add version is added or removed


                    If (listView.Columns(listView.Columns.Count - 1).Text = ResourceStrings.VersionColumnText()) Then
                        If IsFileCheck Then
                            Exit Sub
                        End If
                    Else
                        If Not IsFileCheck Then
                            Exit Sub
                        End If

                    End If
                End If
                ' if add folder is not checked add folder we have to show the following columns


                listView.Columns.Clear()
                If IsFileCheck Then
                    ' Each header's Tag carries the column kind from ResourceStrings (text,
                    ' numeric or date), next to its caption.
                    columnHdr = listView.Columns.Add(ResourceStrings.NameColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.TextColumnTag()

                    columnHdr = listView.Columns.Add(ResourceStrings.FileTypeColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.TextColumnTag()


                    columnHdr = listView.Columns.Add(ResourceStrings.FileSizeColumnText(), actualWidth, HorizontalAlignment.Right)
                    columnHdr.Tag = ResourceStrings.NumericColumnTag()

                    columnHdr = listView.Columns.Add(ResourceStrings.VersionColumnText(), actualWidth, HorizontalAlignment.Right)
                    columnHdr.Tag = ResourceStrings.NumericColumnTag()

                Else
                    ' files and folder with numeric check also
                    columnHdr = listView.Columns.Add(ResourceStrings.NameColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.TextColumnTag()


                    columnHdr = listView.Columns.Add(ResourceStrings.ItemSizeColumnText(), actualWidth, HorizontalAlignment.Right)
                    columnHdr.Tag = ResourceStrings.NumericColumnTag()


                    columnHdr = listView.Columns.Add(ResourceStrings.FileTypeColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.TextColumnTag()

                    columnHdr = listView.Columns.Add(ResourceStrings.ModifiedDateColumnText(), actualWidth, HorizontalAlignment.Left)
                    columnHdr.Tag = ResourceStrings.DateColumnTag()

                    If Not IsDestinationCheck Then
                        columnHdr = listView.Columns.Add(ResourceStrings.TypeColumnText(), actualWidth, HorizontalAlignment.Left)
                        columnHdr.Tag = ResourceStrings.TextColumnTag()
                    End If

                End If

        End Select
    End Sub

    ''' <summary>
    ''' When called off the UI thread, it first marshals LoadItemIcons onto the UI thread. It then
    ''' walks every row of the items table and stores a bitmap of the file's icon in the small-image
    ''' column. A row whose icon lookup throws is logged and skipped, so one bad file name does not
    ''' stop the rest.
    ''' </summary>
    Private Sub LoadRowBitmaps()
        Dim row As DataRow
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshDelegate(AddressOf LoadItemIcons))

        Else
            For Each row In ImportData.Instance().ItemsView().Rows
                Try
                    row(ResourceStrings.SmallImageColumnName()) = GetFileIcon(CStr(row(ResourceStrings.FileNameColumnName()))).ToBitmap
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.UpdateImageListText(), ex.Message)
                End Try
            Next
        End If


        For Each row In ImportData.Instance().ItemsView().Rows
            Try
                row(ResourceStrings.SmallImageColumnName()) = GetFileIcon(CStr(row(ResourceStrings.FileNameColumnName()))).ToBitmap
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.UpdateImageListText(), ex.Message)
            End Try
        Next


    End Sub


    ''' <summary>
    ''' Remove and Remove All need at least one row, and all four move buttons need at least two.
    ''' The current row's position then turns off the directions it cannot move in. Example: with 5
    ''' rows and row 4 current, Down and Last are disabled while Top and Up stay enabled.
    ''' </summary>
    Private Sub UpdateMoveButtons()

        If ItemsToImportGrid.RowCount = 0 Then
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
        Else
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
        End If

        If ItemsToImportGrid.RowCount < 2 Then
            MoveTopButton.Enabled = False
            MoveUpButton.Enabled = False
            MoveDownButton.Enabled = False
            MoveLastButton.Enabled = False
        Else
            Dim currentRow As DataGridViewRow

            currentRow = ItemsToImportGrid.CurrentRow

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

    ''' <summary>
    ''' Clearing the source tree's root asks for confirmation and then empties the tree, the list
    ''' and the stored source listing. Clearing any other node gives it a single dummy child and
    ''' reloads it through LoadSourceNode, which removes that placeholder and starts loading the
    ''' real contents. Answering No returns before the item-count label is refreshed.
    ''' </summary>
    Public Sub ClearSourceNode(ByVal node As TreeNode)
        If node IsNot Nothing Then
            If String.Equals(node.FullPath, ResourceStrings.SourceRootPathText(), StringComparison.InvariantCultureIgnoreCase) And node.TreeView Is SourceTreeView Then
                Dim result As DialogResult = MessageBox.Show(ResourceStrings.ClearSourceMessageText(), ResourceStrings.ClearSourceCaptionText(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result <> DialogResult.Yes Then
                    Exit Sub
                End If
                node.Nodes.Clear()
                SourceListView.Items.Clear()
                ImportData.SourceListing().Clear()
            Else
                node.Nodes.Clear()
                ' The dummy child is found by its DummyIconKey image key, which LoadSourceNode
                ' checks before removing it.
                node.Nodes.Add(Nothing, ResourceStrings.DummyNodeText(), ResourceStrings.DummyIconKey())
                LoadSourceNode(node)
            End If
            SourceListItemCountLabel.Text = CStr(SourceListView.Items.Count) & ResourceStrings.ItemCountSuffixText()
        End If
    End Sub

    ''' <summary>
    ''' Matches the given name against each DriveInfo.Name ignoring case, so the name must use that
    ''' format (for example a trailing separator, as in "C:\") to match. Any exception while listing
    ''' drives is logged and counts as not fixed.
    ''' </summary>
    Private Function IsFixedDrive(ByVal drive As String) As Boolean
        Try
            Dim Lx_Drivearray As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()

            For Each d As System.IO.DriveInfo In Lx_Drivearray
                If String.Equals(drive, d.Name, StringComparison.InvariantCultureIgnoreCase) And d.DriveType = System.IO.DriveType.Fixed Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.IsFixedDriveText(), ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True and sets targetFolder to the selected destination node's server-relative URL
    ''' when the path equals that node's path, or when the path resolves to an existing item under
    ''' it. The caller gets path back trimmed and URL-decoded because it is passed ByRef.
    ''' targetFolder is left unchanged whenever the result is False. Messages are shown through
    ''' Me.Invoke, so the function may run on a worker thread.
    ''' </summary>
    Private Function TryResolveImportPath(ByRef path As String, ByRef targetFolder As String) As Boolean
        Dim subResult As Boolean = False
        Try



            If Not String.IsNullOrEmpty(path) Then


                ' Removes trailing separators one at a time by cutting at the last occurrence, so
                ' several separators in a row at the end are all stripped.
                While path.EndsWith(ResourceStrings.BackslashText())
                    path = path.Substring(0, path.LastIndexOf(ResourceStrings.BackslashText()))
                End While

                ' URL-decoding turns escapes such as %20, and also '+', into spaces before the
                ' path is compared.
                path = System.Web.HttpUtility.UrlDecode(path)
                Dim destPath As String
                destPath = String.Empty
                If (DestinationTreeView.SelectedNode IsNot Nothing) Then
                    destPath = (CType(DestinationTreeView.SelectedNode, DestinationTreeNode)).Path()
                End If
                ' A case-insensitive invariant comparison, so a path that differs from the
                ' destination path only in case counts as the destination itself and skips the
                ' existence check.
                If (String.Compare(path, destPath, True, System.Globalization.CultureInfo.InvariantCulture) <> 0) Then
                    Dim request As ImportModel.IImportSource
                    request = Nothing

                    Try

                        ' The lookup depends on the node type. A Shelf node looks the item up in
                        ' its own folder contents. A ShelfFolder node uses the first child of type
                        ' Shelf. Any other node goes through ShellCacheAccess.GetItemRequest
                        ' directly.
                        If (CType(DestinationTreeView.SelectedNode, DestinationTreeNode).NodeType = DestinationNodeType.Shelf) Then
                            Dim itemsRequest As ImportResult = ShellCacheAccess.RequestManager.CreateFolderContentRequest(destPath, "", Nothing)

                            request = itemsRequest.GetItemRequest(path)
                        ElseIf (CType(DestinationTreeView.SelectedNode, DestinationTreeNode).NodeType = DestinationNodeType.ShelfFolder) Then

                            Dim selectedNode As TreeNode
                            ' If no child is a Shelf, request stays Nothing and the path is
                            ' treated as not found.
                            For Each selectedNode In DestinationTreeView.SelectedNode.Nodes
                                If (CType(selectedNode, DestinationTreeNode).NodeType = DestinationNodeType.Shelf) Then
                                    Dim itemsRequest1 As ImportResult = ShellCacheAccess.RequestManager.CreateFolderContentRequest(CType(selectedNode, DestinationTreeNode).Path(), "", Nothing)

                                    request = itemsRequest1.GetItemRequest(path)
                                    Exit For
                                End If
                            Next

                        Else
                            request = ShellCacheAccess.GetItemRequest(path)
                        End If

                        If (request IsNot Nothing AndAlso request.Exists()) Then
                            targetFolder = CType(DestinationTreeView.SelectedNode, DestinationTreeNode).GetDocKITServerRelativeUrl()
                            subResult = True
                        Else
                            subResult = False
                            ' Invoke runs the message on the UI thread and waits for it to finish
                            ' before the function returns False.
                            Me.Invoke(New ResultCallback(Of DialogResult)(AddressOf ShowInfoMessage))
                        End If
                    Catch ex As Exception
                        ' Errors during the lookup go to the user through an ErrorReporter owned
                        ' by this form, not just to the log.
                        Dim reporter As ErrorReporter
                        reporter = New ErrorReporter()
                        reporter.OwnerForm = Me
                        reporter.ReportedException = ex
                        Me.Invoke(New ResultCallback(Of DialogResult)(AddressOf reporter.ShowExceptionMessage))
                        subResult = False
                    End Try


                Else
                    targetFolder = CType(DestinationTreeView.SelectedNode, DestinationTreeNode).GetDocKITServerRelativeUrl()
                    subResult = True
                End If
            Else
                subResult = False
                ' An empty or Nothing path is reported with the completion message and is never
                ' compared.
                Me.Invoke(New ResultCallback(Of DialogResult)(AddressOf ShowCompletionMessage))
            End If
        Catch ex As Exception
            ' An outer failure is only logged, and the function returns whatever subResult held at
            ' that point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), "TryResolveImportPath", ex.Message)
        End Try
        Return subResult
    End Function

    ''' <summary>
    ''' Declared WithEvents, so OnProcessStart's Handles clause follows each new instance assigned
    ''' in StartProcessForNode, and the replaced instance stops raising into this form.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater

    ''' <summary>
    ''' Marks every row of the items table as deleted while the grid is unbound and its drawing is
    ''' suspended, then resets the total and refreshes the size label. Because Delete only marks
    ''' rows that existed before the last AcceptChanges, a later Rollback process can restore them
    ''' with RejectChanges, while ClearPreview commits the removal.
    ''' </summary>
    Private Sub ClearImportItems()


        Dim rowsColl As DataRowCollection

        Dim table As DataTable = Nothing
        rowsColl = Nothing
        Dim count As Integer = 0
        Dim i As Integer = 0
        Dim itemsCount As Integer = 0
        Dim Index As Integer = 0
        Dim row As DataRow

        Try


            processStatusUpdater.MarqueeStyle = True
            table = ImportData.Instance().ItemsView()
            rowsColl = table.Rows
            itemsCount = rowsColl.Count
            count = itemsCount

            ' Drawing of the grid is suspended here and released in the Finally block, so a
            ' failure part-way through still unlocks it.
            GridHelper.LockWindowUpdate(ItemsToImportGrid.Handle)

            If Me.InvokeRequired Then

                Me.Invoke(New RefreshDelegate(AddressOf ClearItemsGrid))
            Else
                ItemsToImportGrid.DataSource = Nothing

            End If
            ' Called through Invoke even when already on the UI thread, so the buttons reflect the
            ' empty grid before rows are removed.
            Me.Invoke(New VoidAction(AddressOf UpdateMoveButtons))

            ' Walks from the last index down, because deleting a newly added row removes it from
            ' the collection and shifts the rows after it. Going backwards keeps each lower index
            ' valid.
            Index = itemsCount - 1

            While (Index >= 0)

                Try
                    If Index <> -1 Then

                        row = rowsColl(Index)

                        ' Rows already marked deleted are left alone; a failure on one row is
                        ' logged and the loop moves on to the next index.
                        If row.RowState <> DataRowState.Deleted Then

                            row.Delete()


                        End If

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.ClearImportItemsText(), ex.Message)
                End Try

                Index = Index - 1

            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.ClearImportItemsText1(), ex.Message)
        Finally
            Try

                GridHelper.LockWindowUpdate(IntPtr.Zero)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.ClearImportItemsText2(), ex.Message)
            End Try

            processStatusUpdater.MarqueeStyle = False

            remainingSpace = 0

            UpdateTotalSizeLabel2()
        End Try
    End Sub


    ''' <summary>
    ''' The payload in ProcessStartInfo depends on the process name. The drive and folder processes
    ''' pass a tree node, the file search passes a string, and the import start passes an indexable
    ''' object whose items are the grid row, Lisshelf and isDestinationSerach in that order. A name
    ''' that matches no case is ignored.
    ''' </summary>
    Private Sub OnProcessStart(ByVal sender As Object, ByVal processInfo As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case processInfo.ProcessName
            Case ResourceStrings.AddDriveProcessText()
                DispatchNodeLoad(processInfo.ProcessStartInfo)
            Case ResourceStrings.AddFolderProcessText()
                ResetNodeState(processInfo.ProcessStartInfo)

            Case ResourceStrings.ClearItemsViewProcessText()
                ClearItemsView()

            Case ResourceStrings.ImportItemsProcessText()
                ClearImportItems()

            Case ResourceStrings.ClearPreviewProcessText()
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ClearReviewMessageText())
                ' AcceptChanges makes the deletions from ClearImportItems permanent, and
                ' RejectChanges in the next case undoes them.
                ImportData.Instance().ItemsView().AcceptChanges()
            Case ResourceStrings.RollbackProcessText()
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.RollbackMessageText())
                ImportData.Instance().ItemsView().RejectChanges()

            Case ResourceStrings.SearchFileProcessText()
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SearchingFilesMessageText())

                CacheDocumentType(CStr(processInfo.ProcessStartInfo))

            Case ResourceStrings.CalculateSizeProcessText()
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SearchingItemsMessageText())
                processStatusUpdater.MarqueeStyle = False
                SumItemSizes()

            Case ResourceStrings.StartImportProcessText()
                Dim parameters As Object
                parameters = processInfo.ProcessStartInfo

                ' The items are read by position through late binding, so the order used by
                ' whoever starts this process must match.
                Dim gridRow As System.Windows.Forms.DataGridViewRow = CType(parameters, Object)(0)
                Dim Lisshelf As Boolean = CType(parameters, Object)(1)
                Dim isDestinationSerach As Boolean = CType(parameters, Object)(2)
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SearchingItemsMessageText())
                processStatusUpdater.MarqueeStyle = True

                UpdateItemRow(gridRow, Lisshelf, isDestinationSerach)

            Case ResourceStrings.UpdateImageListText()
                LoadRowBitmaps()


        End Select


    End Sub

    ''' <summary>
    ''' A new single-thread updater is created for every call, and the form is repainted before the
    ''' named process starts with the node as its argument. Failures to start are logged and not
    ''' raised to the caller.
    ''' </summary>
    Private Sub StartProcessForNode(ByVal node As System.Windows.Forms.TreeNode, ByVal processName As String)
        Try

            processStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.SingleThread)

            Me.Refresh()

            processStatusUpdater.StartProcess(Me, processName, node)


            Return
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.StartProcessText(), ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' When not navigating, drawing of the whole form is locked, and the matching unlock runs at
    ''' the end. The early return for an unloaded form takes no lock, so none is left held. For a
    ''' source node it clears the list, removes a lone dummy child, fills the path box from the node
    ''' and starts the drive-loading process. For a destination node only the dummy removal happens
    ''' between BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub LoadSourceNode(ByVal node As System.Windows.Forms.TreeNode)

        If Not (isNavigating) And (formLoaded) Then
            GridHelper.LockWindowUpdate(Me.Handle)
        End If

        lockedFromCodeWithoutChangingCursor = False

        If (formLoaded = False) Then
            Return
        End If

        If Not node Is Nothing Then

            Try
                If (node.TreeView Is SourceTreeView) Then
                    SourceListView.Items.Clear()
                    SourceTreeView.BeginUpdate()
                    SourceListView.BeginUpdate()
                Else

                    DestinationTreeView.BeginUpdate()

                End If

                ' A node whose only child carries the dummy icon key has not been loaded yet, and
                ' the placeholder is removed before real children arrive.
                If node.GetNodeCount(False) = 1 Then
                    Dim dummy As TreeNode
                    dummy = node.FirstNode
                    If (Not (dummy Is Nothing)) Then
                        If (dummy.ImageKey = ResourceStrings.DummyIconKey()) Then
                            dummy.Remove()
                            lockedFromCodeWithoutChangingCursor = True
                        End If
                    End If
                End If

                If (node.TreeView Is SourceTreeView) Then

                    If node.FullPath.StartsWith(ResourceStrings.ShortPathText()) Then
                        ' A tag that points inside the application-data folder leaves the path box
                        ' empty; any other tag is shown as it is.
                        If Not (node.Tag Is Nothing) AndAlso (node.Tag.ToString.StartsWith(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & ResourceStrings.AppDataFolderText())) Then
                            SourcePathTextBox.Text = String.Empty
                        Else
                            SourcePathTextBox.Text = CStr(node.Tag)
                        End If
                        StartProcessForNode(node, ResourceStrings.AddDriveProcessText())
                    ElseIf node.FullPath.StartsWith(ResourceStrings.ShortPath1Text()) Then
                        SourcePathTextBox.Text = CStr(node.Tag)
                        StartProcessForNode(node, ResourceStrings.AddDriveProcessText())
                    Else
                        Dim fullPath As String
                        fullPath = node.FullPath
                        If fullPath.StartsWith(ResourceStrings.MyComputerText()) Then
                            ' The MyComputerText prefix is cut off, so a full path made of that
                            ' prefix followed by "D:\Data" shows as "D:\Data".
                            fullPath = fullPath.Substring(ResourceStrings.MyComputerText().Length)
                        ElseIf IsVistaOrLater() AndAlso fullPath.StartsWith(ResourceStrings.DeveloperReleaseText()) Then
                            ' On Vista or later, the root of this branch shows an empty path and
                            ' any deeper node shows its Tag.
                            If fullPath.Equals(ResourceStrings.DeveloperReleasePathText()) Then
                                fullPath = ""
                            Else
                                fullPath = CStr(node.Tag)
                            End If
                        ElseIf fullPath.StartsWith(ResourceStrings.MyDocumentsFolderNameText()) Then
                            fullPath = fullPath.Substring(ResourceStrings.MyDocumentsFolderNameText().Length())
                            ' The displayed name prefix for the documents folder is replaced by
                            ' the MyDocumentsFolderPathText prefix, and the rest of the path is
                            ' kept.
                            fullPath = ResourceStrings.MyDocumentsFolderPathText() & fullPath

                        End If

                        SourcePathTextBox.Text = fullPath
                        StartProcessForNode(node, ResourceStrings.AddDriveProcessText())
                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.LoadSourceNodeText(), ex.Message)
            Finally
                ' EndUpdate mirrors the BeginUpdate chosen above, so each tree and list is resumed
                ' exactly once even after an error.
                If (node.TreeView Is SourceTreeView) Then
                    SourceTreeView.EndUpdate()
                    SourceListView.EndUpdate()
                Else
                    DestinationTreeView.EndUpdate()
                End If

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        End If

        If Not (isNavigating) And (formLoaded) Then
            GridHelper.LockWindowUpdate(IntPtr.Zero)
        End If
    End Sub

#Region "ICheckDirtyManager Members"

    ''' <summary>
    ''' Reads and writes refreshPending directly, so the form starts out reporting itself dirty.
    ''' </summary>
    Public Property IsDirty() As Boolean Implements ICheckDirtyManager.IsDirty
        Get
            Return refreshPending
        End Get
        Set(ByVal Value As Boolean)
            refreshPending = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Exposes remainingSpace; ClearImportItems sets it back to 0.
    ''' </summary>
    Public Property CalculatedTotal() As Long
        Get
            Return remainingSpace
        End Get
        Set(ByVal Value As Long)
            remainingSpace = Value
        End Set
    End Property

    Public Property IsItemsModified() As Boolean
        Get
            Return isMigrating
        End Get
        Set(ByVal Value As Boolean)
            isMigrating = Value
        End Set
    End Property

    ''' <summary>
    ''' True when itemCount equals the number of grid rows; with both at zero, an empty grid also
    ''' reports True.
    ''' </summary>
    Public ReadOnly Property IsCancelledAndUpdateSize() As Boolean
        Get
            Return itemCount = ItemsToImportGrid.Rows.Count
        End Get
    End Property


    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The index column stays bound to the grid but is not shown.
        ItemsToImportGrid.Columns(ResourceStrings.IndexColumnName()).Visible = False

        ' The fixed selection background with black text replaces the default selection colours,
        ' so selected rows keep dark text.
        ItemsToImportGrid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(&HCC, &HE8, &HFF)
        ItemsToImportGrid.DefaultCellStyle.SelectionForeColor = Color.Black

    End Sub

    Private Sub OnUICuesChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs)

    End Sub

    ''' <summary>
    ''' Does nothing on resize, so column widths set by BuildListColumns stay as they were until it
    ''' runs again.
    ''' </summary>
    Private Sub OnFormSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

    End Sub

    Private Sub OnItemsGridDataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        ' The data error is only logged; the event is not marked as handled here.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ClassNameText(), ResourceStrings.ItemsGridDataErrorText(), e.Exception)


    End Sub

    Private Sub OnSourceTreeBeforeSelect2(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' Locks drawing of the whole form; it stays locked until a later call passes IntPtr.Zero,
        ' such as the ones in LoadSourceNode or OnDestinationTreeAfterSelect.
        GridHelper.LockWindowUpdate(Me.Handle)

    End Sub

    Private Sub OnDestinationTreeAfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If Not (isNavigating) Then
            GridHelper.LockWindowUpdate(IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' The label shows the selected count only when at least one item is selected and the list has
    ''' focus; otherwise it shows the total. Example: 3 of 10 selected with focus shows 3, and
    ''' without focus it shows 10. A failure blanks the label.
    ''' </summary>
    Private Sub OnSourceListSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selectedItemCount As Integer = 0
        Dim unSelectedCount As Integer = 0

        Try
            selectedItemCount = SourceListView.SelectedItems.Count()
            unSelectedCount = SourceListView.Items.Count
            If selectedItemCount > 0 And SourceListView.Focused Then
                SourceListItemCountLabel.Refresh()
                SourceListItemCountLabel.Text = CStr(selectedItemCount) & ResourceStrings.SelectedCountSuffixText()
            Else
                SourceListItemCountLabel.Refresh()
                SourceListItemCountLabel.Text = CStr(unSelectedCount) & ResourceStrings.ItemCountSuffixText()
            End If
        Catch e1 As Exception

            SourceListItemCountLabel.Text = String.Empty
        End Try

    End Sub

    Private Sub OnItemsGridCellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        ' Paints every part except the focus rectangle, and Handled stops the default painting, so
        ' the grid never draws a focus outline on a cell.
        e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ContentForeground Or DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.SelectionBackground)
        e.Handled = True

    End Sub

    Private Sub OnItemsGridCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Try

            ' Header clicks come with a row index of -1 and are ignored; only clicks on a button
            ' column open the import options.
            If e.RowIndex <> -1 Then


                Dim column As DataGridViewColumn
                column = ItemsToImportGrid.Columns(e.ColumnIndex)
                If TypeOf column Is DataGridViewButtonColumn Then
                    ShowImportOptions()
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridClassNameText(), ResourceStrings.CellClickText(), ex.Message)
        End Try
    End Sub

    Private Sub OnCommandInvoked(ByVal sender As Object, ByVal e As System.EventArgs)

        LocateSourceNode()
    End Sub

    ''' <summary>
    ''' Pressing Enter does the same as OnCommandInvoked, locating the source node from the current
    ''' input.
    ''' </summary>
    Private Sub OnFormKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            LocateSourceNode()

        End If
    End Sub

End Class

End Namespace
