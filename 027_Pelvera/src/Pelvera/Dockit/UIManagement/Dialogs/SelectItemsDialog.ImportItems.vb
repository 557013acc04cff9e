' Holds the item-selection dialog's import-list logic: adding filesystem selections to the import
' table, clearing that table, checking the SharePoint destination, and keeping the list columns
' and grid buttons in step. AddItemsToImport first runs ValidateDestinationPath, which fills the
' site, list ID and list title it passes with each item to m_TaskSettings.ItemsToImport.Add. Both
' AddItemsToImport and RemoveAllItemsToImport detach ItemsToImportGrid from its data source and
' lock its window updates while they change the rows, and both release the lock in a Finally
' block. Progress and busy state go through the shared processStatusUpdater field. Message boxes
' and grid calls are sent through Me.Invoke so they run on the form's thread.
Imports Pelvera.DMS
Imports System.Data
Imports System.IO
Imports TaskScheduler.Common.DockitTask.Model
Imports System.Text
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public Partial Class SelectItemsDialog
        Inherits Form
        Implements IFilesystemImporttoLibrary, ISPSite

        ''' <summary>
        ''' Rebuilds the columns of a source or destination list view to suit what it shows. A
        ''' destination view (ABlnIsSource False) gets one more column for the file path, so 4
        ''' becomes 5. Every column gets an equal share of the width minus 20 pixels. For example, a
        ''' 620-pixel view with 5 columns gives (620 - 20) / 5 = 120 each. Each column's Tag holds a
        ''' resource value that marks it as text, size or date.
        ''' </summary>
        Public Sub SetColHead(ByVal intColumnHeaderCount As Integer, ByVal LvSource As ListView, ByVal bIsDrive As Boolean, ByVal ABlnIsSource As Boolean)
            ' Detaches any sorter so a comparer set up for the old columns is not left on the view
            ' while the columns are replaced.
            LvSource.ListViewItemSorter = Nothing
            intColumnHeaderCount += IIf(ABlnIsSource, 0, 1)
            Dim intColWidth = CInt((LvSource.Width - 20) / intColumnHeaderCount)
            Select Case intColumnHeaderCount
                ' Two or three columns is the site layout: Name and Site, plus File Path for a
                ' destination view. The view is rebuilt only when its column count differs from
                ' the count asked for.
                Case 2, 3
                    If LvSource.Columns.Count <> intColumnHeaderCount Then
                        LvSource.Columns.Clear()
                        LvSource.Columns.Add(My.Resources.colName, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        LvSource.Columns.Add(My.Resources.colSite, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        If Not ABlnIsSource Then LvSource.Columns.Add(My.Resources.colFilePath, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                    End If
                ' Four or five columns is the filesystem layout, with one set of columns for
                ' drives and another for folder contents.
                Case 4, 5
                    ' The rebuild is skipped only when the column count already matches and the
                    ' kind of the last column matches the request. A last column of Drive matches
                    ' a drive request, and any other last column matches a non-drive request.
                    If LvSource.Columns.Count = intColumnHeaderCount Then
                        If LvSource.Columns(LvSource.Columns.Count - 1).Text = My.Resources.colDrive Then
                            If bIsDrive Then Exit Sub 'No change in colhead
                        ElseIf Not bIsDrive Then
                            Exit Sub 'No change in colhead
                        End If
                    End If
                    LvSource.Columns.Clear()
                    ' The drive layout always adds four columns, even for a destination view whose
                    ' requested count became 5.
                    If bIsDrive Then
                        LvSource.Columns.Add(My.Resources.colName, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        LvSource.Columns.Add(My.Resources.colType, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        LvSource.Columns.Add(My.Resources.colSize, intColWidth, HorizontalAlignment.Right).Tag = My.Resources.size
                        LvSource.Columns.Add(My.Resources.colDrive, intColWidth, HorizontalAlignment.Right).Tag = My.Resources.size
                    Else
                        LvSource.Columns.Add(My.Resources.colName, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        LvSource.Columns.Add(My.Resources.colFileSize, intColWidth, HorizontalAlignment.Right).Tag = My.Resources.size
                        LvSource.Columns.Add(My.Resources.colType, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                        LvSource.Columns.Add(My.Resources.colLastModified, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.date
                        If Not ABlnIsSource Then LvSource.Columns.Add(My.Resources.colFilePath, intColWidth, HorizontalAlignment.Left).Tag = My.Resources.text
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Writes an icon bitmap into the icon column of each import row, taken from the row's
        ''' path. A row that fails is logged and skipped, so one bad path does not stop the others.
        ''' </summary>
        Private Sub FetchImages()
            ' From another thread the rows are filled through Me.Invoke on the form's thread. The
            ' loop after this If block then runs again on whichever thread called the method.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              For Each r As DataRow In m_TaskSettings.ItemsToImport.ContentTable.Rows
                                  Try
                                      r(Constants.COLUMN_ICON) = GetIcon(CStr(r(Constants.COLUMN_PATH))).ToBitmap()
                                  Catch ex As Exception
                                      ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_FETCHIMAGES, ex.Message)
                                  End Try
                              Next
                          End Sub)
            Else
                For Each r As DataRow In m_TaskSettings.ItemsToImport.ContentTable.Rows
                    Try
                        r(Constants.COLUMN_ICON) = GetIcon(CStr(r(Constants.COLUMN_PATH))).ToBitmap()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_FETCHIMAGES, ex.Message)
                    End Try
                Next
            End If
            For Each r As DataRow In m_TaskSettings.ItemsToImport.ContentTable.Rows
                Try
                    r(Constants.COLUMN_ICON) = GetIcon(CStr(r(Constants.COLUMN_PATH))).ToBitmap()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_FETCHIMAGES, ex.Message)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Enables the grid's remove and move buttons from the row count and the position of the
        ''' current row.
        ''' </summary>
        Private Sub EnableNavigationButtons()
            If ItemsToImportGrid.RowCount = 0 Then
                btnRemove.Enabled = False
                btnRemoveAll.Enabled = False
            Else
                btnRemove.Enabled = True
                btnRemoveAll.Enabled = True
            End If
            ' With fewer than two rows nothing can be reordered. The early exit also means
            ' CurrentRow is read only when rows exist.
            If ItemsToImportGrid.RowCount < 2 Then
                MoveTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = False
                MoveLastButton.Enabled = False
                Exit Sub
            End If
            Dim SelectedRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' The first row cannot move up and the last row cannot move down. Any row in between
            ' enables all four move buttons.
            If SelectedRow.Index = 0 Then
                MoveTopButton.Enabled = False
                MoveUpButton.Enabled = False
                MoveDownButton.Enabled = True
                MoveLastButton.Enabled = True
            ElseIf SelectedRow.Index = ItemsToImportGrid.Rows.Count - 1 Then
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
        End Sub

        ''' <summary>
        ''' A null node does nothing. The label's item count is refreshed afterwards in both
        ''' branches, unless the user declines the confirmation.
        ''' </summary>
        Public Sub Reload(ByVal rootNode As TreeNode)
            If Not rootNode Is Nothing Then
                ' Only the source tree's root node takes this path. The full path is compared
                ' without regard to case. Because this uses And rather than AndAlso, both
                ' conditions are always evaluated.
                If String.Equals(rootNode.FullPath, My.Resources.rootNodeName, StringComparison.InvariantCultureIgnoreCase) And rootNode.TreeView Is SourceTreeView Then
                    ' Clearing the root also empties the source list and the saved favorites, so
                    ' the user must answer Yes first. Any other answer leaves everything as it
                    ' was.
                    If MessageBox.Show(My.Resources.reloadCommandConfirmationMessage, My.Resources.warningCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
                    rootNode.Nodes.Clear()
                    SourceListView.Items.Clear()
                    m_TaskSettings.DockitFavorites.Clear()
                Else
                    ' Any other node has its children replaced by a single loading placeholder
                    ' before DoEnumeration is called on it.
                    rootNode.Nodes.Clear()
                    rootNode.Nodes.Add(Nothing, My.Resources.loading, My.Resources.loadingImageKey)
                    DoEnumeration(rootNode)
                End If
                SourceListItemCountLabel.Text = CStr(SourceListView.Items.Count) + My.Resources.itemsText
            End If
        End Sub

        ''' <summary>
        ''' Adds the selected filesystem items to the import table. It does nothing unless the
        ''' destination validates. When the list view has no selection, or the explorer view was
        ''' used last, it adds the tree's selected node. Otherwise it adds each selected list item.
        ''' Paths that fail are collected in FailedToImportList and reported once at the end.
        ''' </summary>
        Private Sub AddItemsToImport()
            Dim FailedToImportList As New StringBuilder()
            Dim iCurrentCount As Integer = 0, iTotalCount As Integer = 0 'Keep track of current and total values.
            Dim destinationPath As String
            Dim UnsupportedExtensionsList As New List(Of String)
            Dim destSite As String = String.Empty
            Dim destListID As String = String.Empty
            Dim destListTitle As String = String.Empty

            processStatusUpdater.OnProcessStatusUpdate(Constants.COMMAND_ADD)
            iTotalCount = SourceListView.SelectedItems.Count
            ' Entries in this list are checked against the type sub-items, not against file names.
            ' A selected item whose type appears here is classed as a folder, never as a file.
            UnsupportedExtensionsList.AddRange(New String() {"exe", "com", "bat", "msi", "dll", "sys", "ocx", "ini", "lnk", My.Resources.filesystemFolderType})
            Dim AddedStatus As Boolean, CollectionValue As String, FileCollectionName As String
            Try
                destinationPath = DestinationURLTextBox.Text.Trim
                ' ValidateDestinationPath may also trim and URL-decode destinationPath, because
                ' the parameter is ByRef. The decoded path is what every added row receives.
                If ValidateDestinationPath(destinationPath, destSite, destListID, destListTitle) Then
                    CollectionValue = My.Resources.filesystemFolderCollectionName
                    FileCollectionName = My.Resources.ClientCollectionValue
                    GridView.LockWindowUpdate(ItemsToImportGrid.Handle)
                    ' The grid is detached while rows are added, and EnableNavigationButtons is
                    ' then run on the form's thread to match the detached grid.
                    ItemsToImportGrid.DataSource = Nothing 'Disconnect the view to update the collection value
                    Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))
                    If isExplorerViewSelectedPreviously Or SourceListView.SelectedItems.Count = 0 Then 'Explorer view or right click context via explorer view
                        Dim sourceNode As TreeNode = SourceTreeView.SelectedNode
                        If Not sourceNode Is Nothing Then
                            If Not sourceNode.Tag Is Nothing Then
                                If sourceNode.Tag <> String.Empty Then
                                    processStatusUpdater.OnProcessStatusUpdate(Constants.COMMAND_ADD, 0)
                                    ' A directory that is not a drive root takes its icon from
                                    ' imgSource, keyed by its path. A drive root or a file falls
                                    ' through to the next branch, which classifies it again and
                                    ' builds its icon with GetIcon.
                                    If Pelvera.Dockit.Importing.Model.IO.Directory.Exists(sourceNode.Tag.ToString) AndAlso Not sourceNode.Tag.ToString.EndsWith(My.Resources.filesystemDrive) Then 'If directory or file
                                        Dim lSize As Long = 0
                                        ' The Add call runs on the form's thread. The size it
                                        ' returns is added to _calculatedTotal only when Add
                                        ' reports success.
                                        AddedStatus = CBool(Me.Invoke(New AddItem(AddressOf m_TaskSettings.ItemsToImport.Add), imgSource.Images(sourceNode.Tag.ToString), sourceNode.Tag, destinationPath, False, FileCollectionName, CollectionValue, My.Resources.default_NotImplemented, lSize, destListID, destListTitle, destSite, processStatusUpdater))
                                        If AddedStatus Then _calculatedTotal += lSize
                                    Else
                                        If Pelvera.Dockit.Importing.Model.IO.Directory.Exists(sourceNode.Tag.ToString) Then
                                            CollectionValue = My.Resources.filesystemFolderCollectionName
                                            FileCollectionName = My.Resources.ClientCollectionValue
                                        ElseIf Pelvera.Dockit.Importing.Model.IO.File.Exists(sourceNode.Tag.ToString) Then
                                            CollectionValue = My.Resources.filesystemFileCollectionName
                                            FileCollectionName = My.Resources.ServerCollectionValue
                                        Else : Exit Sub
                                        End If
                                        Dim lSize As Long = 0
                                        AddedStatus = CBool(Me.Invoke(New AddItem(AddressOf m_TaskSettings.ItemsToImport.Add), GetIcon(CStr(sourceNode.Tag)).ToBitmap(), sourceNode.Tag, destinationPath, False, FileCollectionName, CollectionValue, My.Resources.default_NotImplemented, lSize, destListID, destListTitle, destSite, processStatusUpdater))
                                        If AddedStatus Then _calculatedTotal += lSize
                                    End If
                                    If Not AddedStatus Then 'Failed to add, add to the error string.
                                        FailedToImportList.AppendLine(CStr(sourceNode.Tag))
                                    Else
                                        ' After each successful add the grid and totals are
                                        ' refreshed, and the collection is flagged as changed.
                                        ShowDataGridvalues()
                                        CalculateAndDisplay()
                                        _IsModifiedCollection = True
                                    End If
                                    processStatusUpdater.OnProcessStatusUpdate(Constants.COMMAND_ADD, 100) 'Reset the status
                                End If
                            End If
                        End If
                    Else 'Advanced view or right click context via advanced view
                        For Each li As ListViewItem In SourceListView.SelectedItems
                            iCurrentCount += 1
                            ' The percentage is rounded by CInt. For example, the 2nd of 3 items
                            ' gives 2 / 3 * 100 = 66.67, which is reported as 67.
                            processStatusUpdater.OnProcessStatusUpdate(Constants.COMMAND_ADD, CInt(iCurrentCount / iTotalCount * 100))
                            ' Items showing the drive or CFSRoot image key are passed over
                            ' silently. They are neither added nor listed as failures.
                            If Not String.Equals(li.ImageKey, Constants.FilesystemImporttoLibraryImageKey_Drive, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(li.ImageKey, Constants.FilesystemImporttoLibraryImageKey_CFSRoot, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Sub-items 2 and 1 are the type column positions in the folder
                                ' and drive layouts that SetColHead builds. An item with three or
                                ' fewer sub-items is classed as a folder.
                                If li.SubItems.Count > 2 AndAlso Not UnsupportedExtensionsList.Contains(li.SubItems(2).Text.Trim) AndAlso Not UnsupportedExtensionsList.Contains(li.SubItems(1).Text.Trim) Then 'FILE
                                    CollectionValue = My.Resources.filesystemFileCollectionName
                                    FileCollectionName = My.Resources.ServerCollectionValue
                                Else 'FOLDER
                                    CollectionValue = My.Resources.filesystemFolderCollectionName
                                    FileCollectionName = My.Resources.ClientCollectionValue
                                End If
                                ' An existing directory whose type column equals the folder type
                                ' replaces the classification above. Such a directory uses the
                                ' imgSource icon keyed by its path.
                                If Pelvera.Dockit.Importing.Model.IO.Directory.Exists(CStr(li.Tag)) AndAlso li.SubItems.Count > 2 AndAlso String.Equals(li.SubItems(2).Text.Trim, My.Resources.filesystemFolderType, StringComparison.InvariantCultureIgnoreCase) Then 'FOLDER
                                    CollectionValue = My.Resources.filesystemFolderCollectionName
                                    FileCollectionName = My.Resources.ClientCollectionValue
                                    Dim lSize As Long = 0
                                    AddedStatus = CBool(Me.Invoke(New AddItem(AddressOf m_TaskSettings.ItemsToImport.Add), imgSource.Images(li.Tag), li.Tag, destinationPath, False, FileCollectionName, CollectionValue, My.Resources.default_NotImplemented, lSize, destListID, destListTitle, destSite, processStatusUpdater))
                                    If AddedStatus Then _calculatedTotal += lSize
                                Else
                                    If Pelvera.Dockit.Importing.Model.IO.Directory.Exists(CStr(li.Tag)) Then
                                        CollectionValue = My.Resources.filesystemFolderCollectionName
                                        FileCollectionName = My.Resources.ClientCollectionValue
                                    ElseIf Pelvera.Dockit.Importing.Model.IO.File.Exists(CStr(li.Tag)) Then
                                        CollectionValue = My.Resources.filesystemFileCollectionName
                                        FileCollectionName = My.Resources.ServerCollectionValue
                                    Else
                                        ' A path that no longer exists on disk is recorded as a
                                        ' failure and the loop moves on to the next item.
                                        FailedToImportList.AppendLine(CStr(li.Tag))
                                        Continue For
                                    End If
                                    Dim lSize As Long = 0
                                    AddedStatus = CBool(Me.Invoke(New AddItem(AddressOf m_TaskSettings.ItemsToImport.Add), GetIcon(CStr(li.Tag)).ToBitmap(), li.Tag, destinationPath, False, FileCollectionName, CollectionValue, My.Resources.default_NotImplemented, lSize, destListID, destListTitle, destSite, processStatusUpdater))
                                    If AddedStatus Then _calculatedTotal += lSize
                                End If
                                If Not AddedStatus Then 'Failed to add, add to the error string.
                                    FailedToImportList.AppendLine(CStr(li.Tag))
                                Else
                                    ShowDataGridvalues()
                                    CalculateAndDisplay()
                                    _IsModifiedCollection = True
                                End If
                            End If
                        Next
                    End If
                    ' Failed items are counted by line. Ten or more failed items get the generic
                    ' message instead of the list of paths.
                    Dim failedItemCount As Integer = FailedToImportList.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length
                    ' For example, three failed paths give a count of 3, which brings up the
                    ' NotAddedfilesDialog delegate through GetDialogResult. A count of 0 shows
                    ' nothing.
                    If failedItemCount > 0 And failedItemCount < 10 Then
                        Me.Invoke(New NotAddedfilesDialog(AddressOf GetDialogResult))
                    ElseIf failedItemCount >= 10 Then
                        Me.Invoke(Function() MessageBox.Show(processStatusUpdater.UpdaterUI, My.Resources.notAddedItemsMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
                    End If
                End If
            Catch ex As Exception
                ' Exceptions are logged and not rethrown, so the caller cannot tell an interrupted
                ' add from a completed one.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_ADDITEMSTOIMPORT, ex.Message)
            Finally
                ' Runs on every exit, including the early Exit Sub, so the grid's window updates
                ' are always unlocked.
                GridView.LockWindowUpdate(IntPtr.Zero)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True only when the tag equals a drive's name, ignoring case, and that drive is
        ''' fixed. DriveInfo names carry a trailing backslash, so a tag without one does not match.
        ''' Any error while listing drives is logged and the result is False.
        ''' </summary>
        Private Function IsFixedDrive(tagvalue As String) As Boolean
            Try
                For Each drive As DriveInfo In DriveInfo.GetDrives()
                    If String.Equals(tagvalue, drive.Name, StringComparison.InvariantCultureIgnoreCase) And (drive.DriveType = DriveType.Fixed) Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_ISFIXEDDRIVE, ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Checks the destination URL against the selected destination tree node and, on success,
        ''' returns the site, list ID and list title through the ByRef parameters. Those parameters
        ''' are written only on success. An empty path, a failed lookup or an exception returns
        ''' False after showing a message box on the form's thread.
        ''' </summary>
        Private Function ValidateDestinationPath(ByRef destinationPath As String, ByRef Site As String, ByRef ListId As String, ByRef ListTitle As String) As Boolean
            Dim successfulValidation = False
            Try
                If Not String.IsNullOrEmpty(destinationPath) Then
                    ' Each pass cuts the text from the last separator onward. A path that ends in
                    ' a separator therefore loses every trailing separator before it is decoded.
                    While destinationPath.EndsWith(My.Resources.urlSeparator)
                        destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf(My.Resources.urlSeparator))
                    End While
                    destinationPath = System.Web.HttpUtility.UrlDecode(destinationPath)
                    Dim SelectedNodeDestinationpath As String = String.Empty

                    If DestinationTreeView.SelectedNode IsNot Nothing Then
                        SelectedNodeDestinationpath = DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).GetUrl()
                    End If

                    ' When the typed path differs from the node's URL, ignoring case, the web is
                    ' resolved remotely. When the two match, the details are read from the tree
                    ' nodes with no remote call.
                    If Not System.String.Compare(destinationPath, SelectedNodeDestinationpath, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        Try
                            Dim w As RemoteWeb = Nothing
                            ' For a selected file, and for a folder that has at least one file
                            ' child, the web is reached through the file object at the node's URL.
                            ' A folder with no file child leaves w as Nothing, and that leads to
                            ' the review-destination message.
                            If DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).Type = Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.File Then
                                Dim errorMessage As String = String.Empty
                                w = _Web.RequestManager.GetFileObject(SelectedNodeDestinationpath, errorMessage, Nothing).EnsureWeb(destinationPath)
                            ElseIf DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).Type = Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.Folder Then
                                For Each nd As TreeNode In DestinationTreeView.SelectedNode.Nodes
                                    If DirectCast(nd, SharePointTreeNode).Type = Pelvera.SharePoint.Remoting.ROMDefinitionManagement.SecurableObjectType.File Then
                                        Dim errorMessage As String = String.Empty
                                        w = _Web.RequestManager.GetFileObject(SelectedNodeDestinationpath, errorMessage, Nothing).EnsureWeb(destinationPath)
                                        Exit For
                                    End If
                                Next
                            Else
                                w = _Web.EnsureWeb(destinationPath)
                            End If
                            ' Validation succeeds only when a web was found and it resolves to a
                            ' list. The list's title and ID then become the outputs.
                            If w IsNot Nothing AndAlso w.TryGetList() Then
                                Site = DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).GetSite()
                                ListTitle = w.GetList().GetTitle()
                                ListId = w.GetList().GetID().ToString
                                successfulValidation = True
                            Else
                                successfulValidation = False
                                Me.Invoke(Function() MessageBox.Show(My.Resources.reviewValidDestinaltinFolderMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information))
                            End If
                        Catch ex As Exception
                            Me.Invoke(Function() MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error))
                            successfulValidation = False
                        End Try
                    Else
                        Site = DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).GetSite()
                        ' A node of this type is itself the list and supplies its own title and
                        ' ID. Any other node type takes them from its parent node.
                        If DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).Type = FILE_ATTRIBUTE_NORMAL Then
                            ListTitle = DestinationTreeView.SelectedNode.Text
                            ListId = DirectCast(DestinationTreeView.SelectedNode, SharePointTreeNode).ItemID.ToString
                        Else
                            ListTitle = DestinationTreeView.SelectedNode.Parent.Text
                            ListId = DirectCast(DestinationTreeView.SelectedNode.Parent, SharePointTreeNode).ItemID.ToString
                        End If
                        successfulValidation = True
                    End If

                Else
                    successfulValidation = False
                    Me.Invoke(Function() MessageBox.Show(My.Resources.warningSelectDestinationText, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information))
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, NameOf(ValidateDestinationPath), ex.Message)
                successfulValidation = False
                Me.Invoke(Function() MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error))
            End Try
            Return successfulValidation
        End Function

        ''' <summary>
        ''' Deletes every row of the import table, resets the running size total and refreshes the
        ''' totals. The status bar runs in marquee style until the Finally block.
        ''' </summary>
        Private Sub RemoveAllItemsToImport()
            Dim rows As DataRowCollection = Nothing
            Dim i As Integer = 0
            Try
                processStatusUpdater.MarqueeStyle = True
                rows = m_TaskSettings.ItemsToImport.ContentTable.Rows
                Dim j As Integer = rows.Count
                GridView.LockWindowUpdate(ItemsToImportGrid.Handle)
                ' Detaching the data source has to happen on the form's thread, so a call from
                ' another thread is marshalled through Me.Invoke.
                If Me.InvokeRequired = True Then
                    Me.Invoke(Sub()
                                  ItemsToImportGrid.DataSource = Nothing 'Disconnect the view to update the collection 
                              End Sub)
                Else
                    ItemsToImportGrid.DataSource = Nothing 'Disconnect the view to update the collection 
                End If
                Me.Invoke(New GeneralCallBack(AddressOf EnableNavigationButtons))
                ' Rows are deleted from the last index down. Deleting a newly added DataRow
                ' removes it from the collection, so a forward loop would shift the remaining rows
                ' and skip some. With 3 rows, i takes the values 2, 1 and 0.
                i = j - 1
                While i >= 0
                    Try
                        If i <> -1 Then
                            With rows(i)
                                ' A row that is already marked Deleted is left alone, because
                                ' calling Delete on it again would throw.
                                If .RowState <> DataRowState.Deleted Then
                                    .Delete()
                                End If
                            End With
                        End If
                    Catch ex As Exception
                        ' A failing row is logged and the loop goes on, so the other rows are
                        ' still removed.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_DELETEROW, ex.Message)
                    End Try
                    i -= 1
                End While
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNTION_REMOVEALLITEMSTOIMPORT, ex.Message)
            Finally
                Try
                    GridView.LockWindowUpdate(IntPtr.Zero)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MODULE_NAME, Constants.FUNCTION_REMOVEALLITEMSTOIMPORT, ex.Message)
                End Try
                processStatusUpdater.MarqueeStyle = False
                ' The total is reset even if the deletion failed partway through.
                _calculatedTotal = 0 'Reset
                CalculateAndDisplay()
            End Try
        End Sub

        ''' <summary>
        ''' Shared progress reporter: AddItemsToImport sends it status and percentages and passes it
        ''' to each Add call, and RemoveAllItemsToImport switches its marquee style. Its UpdaterUI
        ''' is the owner of the many-failures message box.
        ''' </summary>
        Private WithEvents processStatusUpdater As ProcessStatusUpdater

    End Class
End Namespace
