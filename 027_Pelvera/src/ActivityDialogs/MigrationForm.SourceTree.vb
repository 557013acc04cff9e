' Builds and drives the source side of a migration dialog: a tree of shell locations, a list view
' of desktop contents, and a grid of queued import items ordered by an order column. The tree
' roots are a documents root, then either a user-folder root or computer and documents roots
' depending on the OS major version, then a desktop root filled from the imported folder list.
' Roots and added nodes get a placeholder child so they show an expand glyph before their contents
' load. Most node additions go through SourceTreeView.Invoke, icons are cached in imgSource by
' key, isNavigating is raised while the tree is rebuilt, and most failures are logged rather than
' raised.
Imports System.Globalization
Imports MappingWizard
Imports Shell32
Imports TaskWizard
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Importing
Imports Pelvera.Windows.Application.Logging


Namespace ActivityDialogs
Partial Public Class MigrationForm : Inherits Form : Implements App2.ISourceTreeHost, ILocalizable

    ''' <summary>
    ''' Sends the current grid row to the end by giving it an order one greater than the last row's,
    ''' then re-sorting. Example: if the last row has order 7, the current row gets 8 and sorts
    ''' after it.
    ''' </summary>
    Private Sub RenumberItems(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' On an empty grid, Rows(-1) throws and the error is only logged.
            Dim lastRow As DataGridViewRow = ItemsToImportGrid.Rows(ItemsToImportGrid.Rows.Count - 1)
            Dim lastIndex As Integer = lastRow.Index
            ' The cell values are Objects, so the addition relies on late binding and requires a
            ' numeric order value in the last row.
            currentRow.Cells(ResourceStrings.OrdColumn()).Value = lastRow.Cells(ResourceStrings.OrdColumn()).Value + 1
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.OrdColumn()), ComponentModel.ListSortDirection.Ascending)
            ' The row count is unchanged and the moved row now holds the largest order, so after
            ' the ascending sort it sits at the old last index. That is why the index is saved
            ' before sorting rather than the row reference reused.
            lastRow = ItemsToImportGrid.Rows(lastIndex)
            ' Moving the current cell keeps the selection on the row the user just moved.
            ItemsToImportGrid.CurrentCell = lastRow.Cells(ResourceStrings.ImportMappedColumn())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.RenumberItemsSource(), ex.Message)
        Finally
            ' Runs even after a logged failure, so the move buttons always reflect the grid's
            ' final state.
            UpdateMoveButtons()
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the order values of the current row and the row below, then re-sorts, so the current
    ''' row lands at the index the next row held. Example: orders 3 and 4 become 4 and 3, and after
    ''' sorting the moved row is at the old nextIndex.
    ''' </summary>
    Private Sub MoveItemDown(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim currentRow As DataGridViewRow = ItemsToImportGrid.CurrentRow
            ' On the last row, Index + 1 is out of range; the exception is caught and logged and
            ' nothing moves.
            Dim nextRow As DataGridViewRow = ItemsToImportGrid.Rows(currentRow.Index + 1)
            Dim nextIndex As Integer = nextRow.Index
            ' The order is held as Double, so the order cell must hold a value convertible to
            ' Double.
            Dim currentOrder As Double = currentRow.Cells(ResourceStrings.OrdColumn()).Value
            currentRow.Cells(ResourceStrings.OrdColumn()).Value = nextRow.Cells(ResourceStrings.OrdColumn()).Value
            nextRow.Cells(ResourceStrings.OrdColumn()).Value = currentOrder
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.OrdColumn()), ComponentModel.ListSortDirection.Ascending)
            nextRow = ItemsToImportGrid.Rows(nextIndex)
            ItemsToImportGrid.CurrentCell = nextRow.Cells(ResourceStrings.ImportMappedColumn())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.MoveItemDownSource(), ex.Message)
        Finally
            UpdateMoveButtons()
        End Try
    End Sub

    ''' <summary>
    ''' Checks the source and destination selections in order and shows the first applicable
    ''' warning; only when every check passes does it fill the import grid.
    ''' </summary>
    Private Sub ImportSelectedItems(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim SelectedNode As DestinationTreeNode = Nothing
        If DestinationTreeView.SelectedNode IsNot Nothing Then
            SelectedNode = DestinationTreeView.SelectedNode
        End If
        ' While suppressTreeSelection is set, a source node whose Tag is an empty string cannot be
        ' imported from. The documents root built below has such a Tag, as do all roots from
        ' PopulateSourceTree.
        If suppressTreeSelection AndAlso SourceTreeView.SelectedNode IsNot Nothing AndAlso SourceTreeView.SelectedNode.Tag IsNot Nothing AndAlso SourceTreeView.SelectedNode.Tag = "" Then
            MessageBox.Show(ResourceStrings.CannotPerformImport(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Not suppressTreeSelection AndAlso SourceTreeView.SelectedNode IsNot Nothing AndAlso (SourceTreeView.SelectedNode.ImageKey = ResourceStrings.DocumentsKey() Or SourceTreeView.SelectedNode.ImageKey = ResourceStrings.PicturesKey()) Then
            MessageBox.Show(ResourceStrings.CannotPerformImport(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (SelectedNode Is Nothing) Then
            MessageBox.Show(ResourceStrings.SelectDestinationContext(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DestinationTreeView.Focus()
        ElseIf (String.Compare(SelectedNode.GetPath().Trim(), DestinationURLTextBox.Text.Trim(), True, CultureInfo.InvariantCulture) = 0 AndAlso Not (
            (SelectedNode.NodeKind = NodeType.XML_MAP) Or (
            SelectedNode.NodeKind = NodeType.DX_FILES))) Then
            MessageBox.Show(ResourceStrings.SelectDestinationContext(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DestinationTreeView.Focus()
        Else
            ' The status updater starts and the form is refreshed before the slow binding, so the
            ' user sees the prepare message.
            processStatusUpdater.StartProcess(Me, ResourceStrings.PrepareGrid(), Nothing)
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            ' AutoGenerateColumns is turned off so only the grid's configured columns appear when
            ' the added-items list is bound.
            ItemsToImportGrid.AutoGenerateColumns = False
            ItemsToImportGrid.DataSource = ImportData.GetImportList().GetAddedItems()
            ' Sorting by the order column gives the same ordering that the renumber and move
            ' handlers maintain.
            ItemsToImportGrid.Sort(ItemsToImportGrid.Columns(ResourceStrings.OrdColumn()), ComponentModel.ListSortDirection.Ascending)
            UpdateTotalSizeLabel2()
            UpdateMoveButtons()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Records the supported versions for the shell cache entry that matches the file's extension,
    ''' keyed by the entry's path in targetFields.
    ''' </summary>
    Private Function CacheDocumentType(ByVal fileName As String) As Object
        Try
            ' The extension is the text after the last dot separator. Example: "report.docx" gives
            ' "docx"; with no dot, LastIndexOf returns -1, so the whole name is looked up.
            Dim entry As IconEntry = ShellCacheAccess.GetInstance().FindEntry(fileName.Substring(fileName.LastIndexOf(ResourceStrings.Dot()) + 1))
            If entry IsNot Nothing Then
                ' targetFields is created on first use rather than up front.
                If targetFields Is Nothing Then
                    targetFields = New Dictionary(Of String, SupportedVersions)
                End If
                ' The first entry recorded for a path wins; later lookups that resolve to the same
                ' path are ignored.
                If Not targetFields.ContainsKey(entry.GetPath()) Then
                    targetFields.Add(entry.GetPath(), entry.GetSupportedVersions())
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.CacheDocumentTypeSource(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Also refreshes the move buttons, then enables Remove exactly when one or more grid rows are
    ''' selected.
    ''' </summary>
    Private Sub UpdateRemoveButton(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateMoveButtons()
        If ItemsToImportGrid.SelectedRows.Count > 0 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Registers an icon in imgSource under imageKey, or the application icon when none is given,
    ''' and logs any failure with the key.
    ''' </summary>
    Private Sub AddImage(ByVal imageKey As String, ByVal icon As System.Drawing.Icon)
        Try
            If icon IsNot Nothing Then
                ' The first icon stored under a key is kept; a later icon for the same key is not
                ' added.
                If imgSource.Images.ContainsKey(imageKey) = False Then
                    imgSource.Images.Add(imageKey, icon)
                End If
                ' The passed icon is disposed whether or not it was stored, so callers must not
                ' use it after this call.
                icon.Dispose()
            Else
                ' This branch adds the application icon without checking whether the key is
                ' already present.
                imgSource.Images.Add(imageKey, SystemIcons.Application)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.AddIconSource(), imageKey, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the OS major version is 6 or higher. The tree builders use it to choose between a
    ''' user-folder root and separate computer and documents roots.
    ''' </summary>
    Private Function IsVistaOrLater() As Boolean
        Return (System.Environment.OSVersion.Version.Major >= 6)
    End Function

    ''' <summary>
    ''' Builds the root nodes through Invoke, so it can be called from a thread other than the
    ''' tree's. It returns the user-folder node, which is Nothing on older OS versions or when
    ''' creating that node failed.
    ''' </summary>
    Public Function BuildSourceTree() As TreeNode
        Dim userFolderNode As TreeNode = Nothing
        Try
            ' Raised for the whole rebuild, so selection changes made below can be told apart from
            ' user navigation.
            isNavigating = True
            Dim desktopPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            SourceTreeView.Nodes.Clear()
            ' The computer icon is fetched by combining the computer-path prefix with this
            ' machine's name, and the user-folder icon comes from the desktop directory.
            AddImage(ResourceStrings.ComputerKey(), GetFileIcon(ResourceStrings.ComputerPathPrefix() & My.Computer.Name))
            AddImage(ResourceStrings.MyDocumentsKey(), Nothing)
            AddImage(ResourceStrings.UserFolderKey(), GetFileIcon(desktopPath))
            Dim MyDocuments As TreeNode = New TreeNode(ResourceStrings.MyDocumentsText())
            MyDocuments.Name = ResourceStrings.MyDocumentsKey()
            MyDocuments.ImageKey = ResourceStrings.MyDocumentsKey()
            MyDocuments.SelectedImageKey = ResourceStrings.MyDocumentsKey()
            ' An empty Tag marks this root as a place that cannot be imported from.
            MyDocuments.Tag = ""
            MyDocuments.ToolTipText = ""
            ' The placeholder child gives the root an expand glyph before its real children are
            ' loaded.
            MyDocuments.Nodes.Add(ResourceStrings.EmptyKey(), ResourceStrings.EmptyName(), ResourceStrings.DummyImageKey())
            ' Invoke runs Nodes.Add on the tree's owning thread and waits for it to finish before
            ' the next node is built.
            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf SourceTreeView.Nodes.Add), New Object() {MyDocuments})
            If (IsVistaOrLater()) Then
                ' A failure while building the user-folder root is logged on its own, so the
                ' desktop root is still added.
                Try
                    userFolderNode = New TreeNode(ResourceStrings.UserFolderText())
                    userFolderNode.Name = ResourceStrings.UserFolderKey()
                    userFolderNode.ImageKey = ResourceStrings.UserFolderKey()
                    userFolderNode.SelectedImageKey = ResourceStrings.UserFolderKey()
                    ' Unlike the documents root, this root's Tag is its key, so the empty-Tag
                    ' import check does not apply to it.
                    userFolderNode.Tag = ResourceStrings.UserFolderKey()
                    userFolderNode.ToolTipText = ""
                    userFolderNode.Nodes.Add(ResourceStrings.UserFolderDummyKey(), ResourceStrings.UserFolderDummyText(), ResourceStrings.DummyImageKey())
                    SourceTreeView.Invoke(New AddNodeDelegate(AddressOf SourceTreeView.Nodes.Add), New Object() {userFolderNode})
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.AddUserFolderSource(), ex.Message)
                End Try
            Else
                Dim ComputerNode As TreeNode = New TreeNode(ResourceStrings.ComputerText())
                ComputerNode.Name = ResourceStrings.ComputerKey()
                ComputerNode.ImageKey = ResourceStrings.ComputerKey()
                ComputerNode.SelectedImageKey = ResourceStrings.ComputerKey()
                ComputerNode.Tag = ResourceStrings.ComputerKey()
                ComputerNode.ToolTipText = ""
                ComputerNode.Nodes.Add(ResourceStrings.ComputerDummyKey(), ResourceStrings.ComputerDummyText(), ResourceStrings.DummyImageKey())
                SourceTreeView.Invoke(New AddNodeDelegate(AddressOf SourceTreeView.Nodes.Add), New Object() {ComputerNode})
                Dim DocumentsNode As TreeNode = New TreeNode(ResourceStrings.DocumentsText())
                DocumentsNode.Name = ResourceStrings.DocumentsKey()
                DocumentsNode.ImageKey = ResourceStrings.DocumentsKey()
                DocumentsNode.SelectedImageKey = ResourceStrings.DocumentsKey()
                DocumentsNode.Tag = ResourceStrings.DocumentsKey()
                DocumentsNode.ToolTipText = ""
                DocumentsNode.Nodes.Add(ResourceStrings.DocumentsDummyKey(), ResourceStrings.DocumentsDummyText(), ResourceStrings.DummyImageKey())
                SourceTreeView.Invoke(New AddNodeDelegate(AddressOf SourceTreeView.Nodes.Add), New Object() {DocumentsNode})
            End If
            ' The desktop icon slot gets the application icon, since AddImage substitutes it when
            ' no icon is passed.
            AddImage(ResourceStrings.DesktopKey(), Nothing)
            Dim m_Desktop As TreeNode = New TreeNode(ResourceStrings.DesktopText())
            m_Desktop.Name = ResourceStrings.DesktopKey()
            m_Desktop.ImageKey = ResourceStrings.DesktopKey()
            m_Desktop.SelectedImageKey = ResourceStrings.DesktopKey()
            ' The desktop root's Tag is its display text, not its key.
            m_Desktop.Tag = ResourceStrings.DesktopText()
            m_Desktop.ToolTipText = ""
            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf SourceTreeView.Nodes.Add), New Object() {m_Desktop})
            ' Desktop children come from the imported folder list, not from the shell desktop.
            LoadFolderNodes(m_Desktop)
            ' On older OS versions userFolderNode is Nothing, so this clears the selection.
            SourceTreeView.SelectedNode = userFolderNode
            SourceTreeView.SelectedNode = userFolderNode
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateTreeSource(), ex.Message)
        Finally
            ' Cleared in Finally so a logged failure cannot leave the form stuck in navigation
            ' mode.
            isNavigating = False
        End Try
        Return userFolderNode
    End Function

    ''' <summary>
    ''' Builds the same roots as BuildSourceTree, but adds them directly without Invoke, so it must
    ''' run on the tree's thread. Here every root gets an empty Tag.
    ''' </summary>
    Private Sub PopulateSourceTree()
        Dim MyPicture As TreeNode = Nothing
        Try
            isNavigating = True
            Dim m_Desktop As TreeNode = New TreeNode
            Dim desktopPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            SourceTreeView.Nodes.Clear()
            AddImage(ResourceStrings.ComputerKey(), GetFileIcon(ResourceStrings.ComputerPathPrefix() & My.Computer.Name))
            AddImage(ResourceStrings.MyDocumentsKey(), Nothing)
            AddImage(ResourceStrings.UserFolderKey(), GetFileIcon(desktopPath))
            ' This Nodes.Add overload sets key, text, image key and selected image key in one
            ' call.
            Dim MyDocuments As TreeNode = SourceTreeView.Nodes.Add(ResourceStrings.MyDocumentsKey(), ResourceStrings.MyDocumentsText(), ResourceStrings.MyDocumentsKey(), ResourceStrings.MyDocumentsKey())
            MyDocuments.Nodes.Add(ResourceStrings.EmptyKey(), ResourceStrings.EmptyName(), ResourceStrings.DummyImageKey())
            MyDocuments.Tag = ""
            If (IsVistaOrLater()) Then
                MyPicture = SourceTreeView.Nodes.Add(ResourceStrings.UserFolderKey(), ResourceStrings.UserFolderText(), ResourceStrings.UserFolderKey(), ResourceStrings.UserFolderKey())
                MyPicture.Nodes.Add(ResourceStrings.UserFolderDummyKey(), ResourceStrings.UserFolderDummyText(), ResourceStrings.DummyImageKey())
                MyPicture.Tag = ""
            Else
                Dim computerNode As TreeNode = SourceTreeView.Nodes.Add(ResourceStrings.ComputerKey(), ResourceStrings.ComputerText(), ResourceStrings.ComputerKey(), ResourceStrings.ComputerKey())
                computerNode.Tag = ""
                Dim documentsNode As TreeNode = SourceTreeView.Nodes.Add(ResourceStrings.DocumentsKey(), ResourceStrings.DocumentsText(), ResourceStrings.DocumentsKey(), ResourceStrings.DocumentsKey())
                documentsNode.Tag = ""
                ' Placeholders are added after both roots exist, so each root shows an expand
                ' glyph.
                computerNode.Nodes.Add(ResourceStrings.ComputerDummyKey(), ResourceStrings.ComputerDummyText(), ResourceStrings.DummyImageKey())
                documentsNode.Nodes.Add(ResourceStrings.DocumentsDummyKey(), ResourceStrings.DocumentsDummyText(), ResourceStrings.DummyImageKey())
                ' On older OS versions the computer root is selected and expanded as the starting
                ' view.
                SourceTreeView.SelectedNode = computerNode
                computerNode.Expand()
            End If
            AddImage(ResourceStrings.DesktopKey(), Nothing)
            m_Desktop = SourceTreeView.Nodes.Add(ResourceStrings.DesktopKey(), ResourceStrings.DesktopText(), ResourceStrings.DesktopKey(), ResourceStrings.DesktopKey())
            m_Desktop.Tag = ""
            LoadFolderNodes(m_Desktop)
            ' On newer OS versions the user-folder root becomes the starting view instead. If
            ' adding it failed above, MyPicture is Nothing and the resulting exception is logged.
            If (IsVistaOrLater()) Then
                SourceTreeView.SelectedNode = MyPicture
                MyPicture.Expand()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateTreeSource(), ex.Message)
        Finally
            isNavigating = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child under parentNode for each row in the imported folder list, using the row's
    ''' path as the node's Tag and the default image key.
    ''' </summary>
    Private Sub LoadFolderNodes(ByVal parentNode As TreeNode)
        Try
            ' Each row has its own Try, so one bad row is logged and the rest are still added.
            For Each folderRow As DataRow In ImportData.GetFolderList().GetDataTable().Rows
                Try
                    Dim NameOfNode As String = ""
                    Dim SelectedFolderPath As String = ""
                    Try
                        ' The path is read from the column named by MyDocumentsText.
                        SelectedFolderPath = folderRow(ResourceStrings.MyDocumentsText()).ToString
                        ' The node name is the text after the last separator. Trailing backslashes
                        ' are trimmed only to locate that separator; the substring is taken from
                        ' the untrimmed path.
                        NameOfNode = SelectedFolderPath.Substring(SelectedFolderPath.TrimEnd("\"c).LastIndexOf(ResourceStrings.Backslash()) + 1)
                    Catch nameException As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateTreeSource(), SelectedFolderPath & ResourceStrings.FolderNameError(), nameException.Message)
                    End Try
                    AddTreeNode(parentNode, NameOfNode, ResourceStrings.DefaultKey(), SelectedFolderPath)
                Catch rowException As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateDesktopRowSource(), rowException.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateDesktopSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repopulates parentNode from the shell desktop namespace. Folders become tree nodes and list
    ''' items; plain file-system items become list items only. List items are added to
    ''' SourceListView; targetList is only cleared and given columns.
    ''' </summary>
    Private Sub LoadDesktopItems(ByVal parentNode As TreeNode, ByVal reload As Boolean, ByVal targetList As ListView)
        Try
            ' Clearing goes through Invoke so it runs on the tree's thread, the same as the
            ' additions made later by AddTreeNode.
            SourceTreeView.Invoke(New ClearNodesDelegate(AddressOf parentNode.Nodes.Clear))
            If Not IsNothing(targetList) Then
                targetList.Items.Clear()
                ' Columns are rebuilt only when a target list is supplied.
                BuildListColumns(2, targetList, False, False)
            End If
            ' The shell application object is created by COM activation from the class id in the
            ' resource string and cast to Shell32.Shell.
            Dim clsid As New Guid(ResourceStrings.ShellClsid())
            Dim shellApp As Shell32.Shell = DirectCast(Activator.CreateInstance(Type.GetTypeFromCLSID(clsid)), Shell32.Shell)
            Dim m_parentFolder As Shell32.Folder = shellApp.NameSpace(ShellSpecialFolderConstants.ssfDESKTOP)
            ' Each item has its own Try, so a failing item is logged by name and the loop
            ' continues.
            For Each desktopItem As Shell32.FolderItem In m_parentFolder.Items
                Try
                    Dim MyFolder As String = ""
                    Dim NameOfNode As String = ""
                    Dim SearchProfileNodeName As String = ""
                    Dim CompareFolder As String = ""
                    ' Shortcuts are skipped entirely.
                    If (desktopItem.IsLink) Then
                        Continue For
                    End If
                    If desktopItem.IsFolder Then
                        ' Items whose path starts with the namespace prefix are matched against
                        ' known namespace paths. A path that is not a valid GUID after its leading
                        ' colons are trimmed throws and is logged as an item failure.
                        If desktopItem.Path.StartsWith(ResourceStrings.CsidlPrefix()) Then
                            Dim folderId As New Guid(desktopItem.Path.TrimStart(":"c))
                            MyFolder = GetKnownFolderPath(folderId)
                            ' The computer item's icon comes from the machine path, but MyFolder
                            ' is then cleared, so its tree node and list item carry an empty path.
                            If (desktopItem.Path.ToString.Equals(ResourceStrings.MyComputerPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                MyFolder = ResourceStrings.ComputerPathPrefix() & System.Environment.MachineName
                                NameOfNode = desktopItem.Name
                                SearchProfileNodeName = ResourceStrings.ComputerKey()
                                CompareFolder = ""
                                AddImage(ResourceStrings.ComputerKey(), GetFileIcon(MyFolder))
                                MyFolder = ""
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.RecycleBinPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                Continue For
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.NetworkPlacesPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                Continue For
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.ApplicationDataPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                MyFolder = ""
                                MyFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.AppDataSubFolder()
                                NameOfNode = desktopItem.Name
                                SearchProfileNodeName = MyFolder
                                CompareFolder = MyFolder
                                AddImage(MyFolder, GetFileIcon(MyFolder))
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.ControlPanelPath(), StringComparison.InvariantCultureIgnoreCase) Or desktopItem.Path.ToString.Equals(ResourceStrings.ControlPanelPath2(), StringComparison.InvariantCultureIgnoreCase)) Then
                                MyFolder = ""
                                NameOfNode = desktopItem.Name
                                SearchProfileNodeName = ResourceStrings.DocumentsKey()
                                CompareFolder = MyFolder
                                AddImage(ResourceStrings.DocumentsKey(), GetFileIcon(MyFolder))
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.MyDocumentsPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                MyFolder = ""
                                MyFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                                NameOfNode = desktopItem.Name
                                SearchProfileNodeName = ResourceStrings.PersonalKey()
                                CompareFolder = MyFolder
                                AddImage(ResourceStrings.PersonalKey(), GetFileIcon(MyFolder))
                            ElseIf (desktopItem.Path.ToString.Equals(ResourceStrings.PrintersPath(), StringComparison.InvariantCultureIgnoreCase)) Then
                                MyFolder = ""
                                NameOfNode = desktopItem.Name
                                SearchProfileNodeName = ResourceStrings.PrinterKey()
                                CompareFolder = MyFolder
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateFunctionSource(), desktopItem.Name)
                                AddImage(ResourceStrings.PrinterKey(), GetFileIcon(MyFolder))
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ItemNotAddedSource(), ResourceStrings.ItemNotAdded() & desktopItem.Name, ResourceStrings.CsidlPathLabel() & desktopItem.Path)
                                Continue For
                            End If

                        ElseIf desktopItem.IsBrowsable Then
                            MyFolder = ""
                            MyFolder = desktopItem.Path
                            NameOfNode = desktopItem.Name
                            SearchProfileNodeName = ResourceStrings.NetworkNeighbourhoodKey()
                            CompareFolder = desktopItem.Path
                            AddImage(ResourceStrings.NetworkNeighbourhoodKey(), GetFileIcon(MyFolder))
                        ElseIf desktopItem.Path.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)) Then
                            MyFolder = ""
                            MyFolder = desktopItem.Path
                            NameOfNode = desktopItem.Name
                            SearchProfileNodeName = desktopItem.Path
                            CompareFolder = desktopItem.Path
                            AddImage(desktopItem.Path, GetFileIcon(desktopItem.Path))
                        Else
                            MyFolder = ""
                            MyFolder = desktopItem.Path
                            NameOfNode = desktopItem.Name
                            SearchProfileNodeName = ResourceStrings.DefaultKey()
                            CompareFolder = desktopItem.Path
                            AddImage(ResourceStrings.DefaultKey(), GetFileIcon(MyFolder))
                        End If

                    ElseIf desktopItem.IsFileSystem Then
                        Dim m_listViewItem As ListViewItem = New ListViewItem(desktopItem.Name)
                        AddImage(desktopItem.Path, GetFileIcon(desktopItem.Path))
                        m_listViewItem.ImageKey = desktopItem.Path
                        m_listViewItem.Tag = desktopItem.Path
                        m_listViewItem.SubItems.AddRange(New String() {"", desktopItem.Path})
                        SourceListView.Items.Add(m_listViewItem)
                    End If
                    ' Every folder branch that did not skip the item sets a name, so the item is
                    ' added to both the tree and the list with the same image key and path.
                    If Not String.IsNullOrEmpty(NameOfNode) Then
                        AddTreeNode(parentNode, NameOfNode, SearchProfileNodeName, MyFolder)
                        Dim Children As ListViewItem = New ListViewItem(NameOfNode)
                        Children.ImageKey = SearchProfileNodeName
                        Children.Tag = MyFolder
                        ' Items under the application-data subfolder get no path sub-items,
                        ' matching AddTreeNode's empty tooltip for the same paths.
                        If MyFolder.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.AppDataSubFolder()) Then
                        Else
                            Children.SubItems.AddRange(New String() {"", MyFolder})
                        End If
                        SourceListView.Items.Add(Children)
                    End If
                Catch itemException As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateItemSource(), desktopItem.Name, itemException.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateFileFolderSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a child node with a placeholder child and adds it under parentNode through Invoke.
    ''' The path is stored in the Tag and usually shown as the tooltip.
    ''' </summary>
    Private Sub AddTreeNode(ByVal parentNode As TreeNode, ByVal nodeText As String, ByVal nodeImageKey As String, ByVal nodePath As String)
        Dim newNode As TreeNode = New TreeNode(nodeText)
        newNode.ImageKey = nodeImageKey
        newNode.SelectedImageKey = nodeImageKey
        newNode.Tag = nodePath
        ' Paths under the application-data subfolder get no tooltip, so the path is not displayed.
        If nodePath.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ResourceStrings.AppDataSubFolder()) Then
            newNode.ToolTipText = ""
        Else
            newNode.ToolTipText = nodePath
        End If
        ' Nodes using the documents image key also get the documents name, so they can be found by
        ' that key.
        If String.Equals(ResourceStrings.DocumentsKey(), nodeImageKey, StringComparison.InvariantCultureIgnoreCase) Then
            newNode.Name = ResourceStrings.DocumentsKey()
        End If
        ' The placeholder gives the node an expand glyph before its children are loaded.
        newNode.Nodes.Add(Nothing, ResourceStrings.DummyText(), ResourceStrings.DummyImageKey(), ResourceStrings.DummyImageKey())
        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf parentNode.Nodes.Add), New Object() {newNode})
    End Sub

    ''' <summary>
    ''' Adds a file as a tree node and, when targetList is given, as a list item. Both carry the
    ''' first flagged extension from ReadFlaggedEntries, or an empty string when none is flagged.
    ''' </summary>
    Private Sub AddFileItem(ByVal file As System.IO.FileInfo, ByVal parentNode As TreeNode, ByVal targetList As ListView)
        Try
            Dim isSupported As Dictionary(Of String, Boolean) = ReadFlaggedEntries(file.FullName)
            Dim ext As String = String.Empty
            ' FirstOrDefault is reached only when some entry is True, so a matching key is
            ' expected. IsMarkedEntry decides which entry is taken.
            If isSupported.ContainsValue(True) Then
                ext = isSupported.FirstOrDefault(AddressOf IsMarkedEntry).Key()
            End If
            AddImage(file.FullName, GetFileIcon(file.FullName))
            ' The full file name is passed as the image key and the extension as the path, so the
            ' node's Tag and tooltip hold the extension.
            AddTreeNode(parentNode, IO.Path.GetFileNameWithoutExtension(file.FullName), file.FullName, ext)
            If Not IsNothing(targetList) Then
                ' The icon under this key is already stored above, so this call only fetches an
                ' icon and disposes it.
                AddImage(file.FullName, GetFileIcon(file.FullName))
                Dim m_item As ListViewItem = New ListViewItem
                ' The second argument of this Items.Add overload is the image key, so the list
                ' item shows the icon cached under the file's full name.
                m_item = targetList.Items.Add(IO.Path.GetFileNameWithoutExtension(file.Name), file.FullName)
                m_item.Tag = ext
                ' The modified time is converted with CStr and so follows the current culture's
                ' date format.
                m_item.SubItems.AddRange(New String() {"", ResourceStrings.FileSizeText(), CStr(file.LastWriteTime)})
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.PopulateFileSource(), ex.Message)
        End Try
    End Sub

End Class

End Namespace
