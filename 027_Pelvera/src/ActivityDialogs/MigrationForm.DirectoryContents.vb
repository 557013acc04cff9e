' Builds the migration form's source and destination views. LoadDirectoryContents clears a source
' tree node and fills it with one child per visible subfolder, and fills an optional list view
' with folders and files, reporting progress through processStatusUpdater and letting the user
' cancel. A special folder under ApplicationData is handled on two levels: its flagged entries
' become tree nodes, or its files are handed to AddFileItem and AddFileEntry.
' RefreshDestinationTree, LoadEntriesIntoNode and LoadItemsIntoNode fill the destination tree.
' Each new tree node gets one placeholder child so it shows an expand glyph before its real
' contents are loaded. Tree changes go through Control.Invoke on the owning tree.
Imports System.IO
Imports Pelvera.Windows.Application.Logging


Namespace ActivityDialogs
Partial Public Class MigrationForm
    Inherits System.Windows.Forms.Form
    Implements App2.IProcessStatusHost, MappingWizard.ILocalizable

    ''' <summary>
    ''' Populate Source Tree View.
    ''' </summary>
    Private Sub LoadDirectoryContents(ByVal folderPath As String, ByVal pnode As TreeNode, ByVal plistview As ListView,
                                       ByVal getAllItems As Boolean)
        Dim dirsInPath As String() = Nothing
        Dim filesInPath As String() = Nothing
        Dim currentCount As Integer = 0
        Dim totalCount As Integer = 0

        ' Starts True and is cleared only after the flagged-entry branch below finishes without
        ' error. When False, the directory loop still fills the list view but adds no tree nodes.
        Dim isConsiderFolderPath As Boolean = True

        Try
            ' Cancelling is switched off while the node and list are reset, and switched on only
            ' once the directory loop starts.
            processStatusUpdater.CanCancel = False
            ' isConsiderFolderPath is still True here, so whether the node is cleared depends only
            ' on its text differing from duc.
            If (getAllItems Or isConsiderFolderPath) And (Not pnode.Text = TaskWizard.ResourceStrings.duc) Then
                ' Invoke runs the clear on the thread that owns SourceTreeView, so the caller may
                ' be a worker thread.
                Me.SourceTreeView.Invoke(New ClearNodesDelegate(AddressOf pnode.Nodes.Clear))

            End If
            If Not IsNothing(plistview) Then
                BuildListColumns(4, plistview, False, True)
                plistview.Items.Clear()
            End If
            ' A node whose ImageKey equals dsh has its items listed by PopulateItemsList before
            ' the normal enumeration runs.
            If pnode.ImageKey.Equals(TaskWizard.ResourceStrings.dsh) Then
                PopulateItemsList(pnode, plistview)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dva, ex.Message)
        End Try
        Try
            ' Here the node's ImageKey holds a path. When it lies under ApplicationData plus dvb,
            ' the children come from ReadFlaggedEntries rather than from the folder listing. Only
            ' the dictionary keys (paths) are used; the Boolean values are ignored.
            If IsVistaOrLater() AndAlso pnode.ImageKey.StartsWith(
                    System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & TaskWizard.ResourceStrings.dvb) Then
                Dim OneDrivePaths As Dictionary(Of String, Boolean) = ReadFlaggedEntries(pnode.ImageKey)


                For Each OneDrivePath As KeyValuePair(Of String, Boolean) In OneDrivePaths
                    AddImage(OneDrivePath.Key, GetFileIcon(OneDrivePath.Key))

                    Dim dirInfo As New DirectoryInfo(OneDrivePath.Key)
                    Dim CommonDesktop As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)

                    Dim NewSourcetreenode As TreeNode
                    ' A path directly under the user profile gets the dvc prefix. For example, if
                    ' the profile is C:\Users\A, the entry C:\Users\A\Docs is labelled dvc &
                    ' "Docs", while C:\Users\A\X\Docs falls through to the plain name. The
                    ' comparison ignores case.
                    If String.Equals(dirInfo.FullName,
                                        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile),
                                                    dirInfo.Name),
                                        StringComparison.InvariantCultureIgnoreCase) Then
                        NewSourcetreenode = New TreeNode(TaskWizard.ResourceStrings.dvc & dirInfo.Name)
                    ElseIf String.Equals(dirInfo.FullName,
                                            Path.Combine(CommonDesktop.Substring(0, CommonDesktop.LastIndexOf(TaskWizard.ResourceStrings.Κ)),
                                                        dirInfo.Name),
                                            StringComparison.InvariantCultureIgnoreCase) Then
                        NewSourcetreenode = New TreeNode(TaskWizard.ResourceStrings.dvd & dirInfo.Name)
                    Else
                        NewSourcetreenode = New TreeNode(dirInfo.Name)
                    End If
                    ' ImageKey, SelectedImageKey and Tag all hold the full path. AddImage
                    ' registered the icon under that same key just above.
                    NewSourcetreenode.ImageKey = OneDrivePath.Key
                    NewSourcetreenode.SelectedImageKey = OneDrivePath.Key
                    NewSourcetreenode.Tag = OneDrivePath.Key

                    NewSourcetreenode.Nodes.Add(OneDrivePath.Key, TaskWizard.ResourceStrings.dve, TaskWizard.ResourceStrings.dsv, TaskWizard.ResourceStrings.dsv)
                    Me.SourceTreeView.Invoke(
                        New AddNodeDelegate(AddressOf pnode.Nodes.Add), NewSourcetreenode)
                Next
                isConsiderFolderPath = False
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dvf, ex.Message)
        End Try


        Try
            ' If either enumeration throws, both arrays are reset to Nothing and the counts to
            ' zero. Neither loop below then runs, and the node stays as cleared above.
            dirsInPath = FileSystemUtilities.DirectoryCounter.EnumerateDirectories(folderPath, SearchOption.TopDirectoryOnly).ToArray()
            Dim sourcePath As String = folderPath
            Dim totalSize As Long = 0
            filesInPath = FileSystemUtilities.FileUtilities.EnumerateFiles(sourcePath, totalSize).ToArray()
            currentCount = 0
            ' totalCount covers folders and files alike. Progress is counted only inside loops
            ' over these arrays, so the divisions below never run with a zero count. Skipped
            ' hidden entries and entries routed elsewhere don't advance currentCount, so the last
            ' percentage can stay below 100.
            totalCount = filesInPath.Length + dirsInPath.Length
        Catch ex As Exception
            currentCount = 0
            totalCount = 0
            dirsInPath = Nothing
            filesInPath = Nothing
        End Try

        If dirsInPath IsNot Nothing Then
            Try
                processStatusUpdater.CanCancel = True
                For Each dirInPath As String In dirsInPath
                    Try
                        Dim PathTooLong As Boolean = False

                        Dim dirInfo As DirectoryInfo
                        ' A PathTooLongException sets the flag so the list uses GetDetails in
                        ' place of dirInfo. Any other failure leaves dirInfo as Nothing; later
                        ' uses of it then throw, and the surrounding Try blocks log the error.
                        Try
                            dirInfo = New DirectoryInfo(dirInPath)
                            ' A folder with no parent is a drive root. It is only logged and is
                            ' still processed.
                            If dirInfo.Parent Is Nothing Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dvg, TaskWizard.ResourceStrings.dvh)
                            End If
                        Catch ie1 As PathTooLongException
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dvi,
                                                                          TaskWizard.ResourceStrings.dvj, dirInPath)
                            PathTooLong = True
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dvi,
                                                                          TaskWizard.ResourceStrings.dvj, dirInPath)
                        End Try

                        ' Hidden directory condition

                        If FileSystemUtilities.DirectoryCounter.IsHidden(dirInPath) Then
                            ' Hidden folders get neither a tree node nor a list row.
                            GoTo NextDirectory ' Immediately continue with next directory without adding to SourceTree
                        End If

                        If isConsiderFolderPath Then
                            ' Folders under the user profile go through AddTreeNode, with the path
                            ' passed as both the image key and the tag.
                            If IsVistaOrLater() AndAlso dirInPath.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)) Then
                                AddImage(dirInPath, GetFileIcon(dirInPath))
                                AddTreeNode(pnode, FileSystemUtilities.DirectoryCounter.GetFolderName(dirInPath.TrimEnd("\"c)), dirInPath, dirInPath)
                            ElseIf IsVistaOrLater() AndAlso dirInPath.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & TaskWizard.ResourceStrings.dvb) Then
                                Try
                                    For Each strFile As String In System.IO.Directory.GetFiles(dirInfo.FullName)
                                        Dim fileIfo As New FileInfo(strFile)
                                        AddFileItem(fileIfo, pnode, plistview)
                                    Next
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre,
                                                                     TaskWizard.ResourceStrings.dva,
                                                                     TaskWizard.ResourceStrings.dvk, ex.Message)
                                End Try
                            Else
                                AddImage(dirInPath, GetFileIcon(dirInPath))
                                Dim NewSourcetreenode As New TreeNode(
                                    FileSystemUtilities.DirectoryCounter.GetFolderName(dirInPath.TrimEnd("\"c)))
                                NewSourcetreenode.ImageKey = dirInPath
                                NewSourcetreenode.SelectedImageKey = dirInPath
                                NewSourcetreenode.Tag = dirInPath
                                NewSourcetreenode.ToolTipText = dirInPath

                                NewSourcetreenode.Nodes.Add(dirInPath, TaskWizard.ResourceStrings.dve, TaskWizard.ResourceStrings.dsv, TaskWizard.ResourceStrings.dsv)
                                ' Worked example: 3 folders and 5 files give totalCount = 8. After
                                ' the first folder, CInt(1/8*100) = CInt(12.5) = 12, because CInt
                                ' rounds halves to the even number.
                                currentCount += 1
                                processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.duo,
                                                                           CInt(((currentCount)/(totalCount))*100))
                                Me.SourceTreeView.Invoke(
                                    New AddNodeDelegate(AddressOf pnode.Nodes.Add), NewSourcetreenode)
                            End If
                        End If
                        If Not IsNothing(plistview) Then
                            Try
                                ' The too-long branch uses the generic image key dup and
                                ' GetDetails for the date, because dirInfo could not be built for
                                ' that path.
                                If (PathTooLong) Then
                                    Dim itm1 As ListViewItem =
                                            plistview.Items.Add(FileSystemUtilities.DirectoryCounter.GetFolderName(dirInPath.TrimEnd("\"c)), TaskWizard.ResourceStrings.dup)
                                    itm1.Tag = dirInPath
                                    Dim finfo As New FileSystemUtilities.FileDetails
                                    finfo = FileSystemUtilities.FileUtilities.GetDetails(dirInPath)
                                    itm1.SubItems.AddRange(New String() {"", TaskWizard.ResourceStrings.drw, finfo.LastWriteTime})
                                Else

                                    ' The image key is the folder path, which AddImage registered
                                    ' above only on the Else branch. The second column is left
                                    ' empty because folders show no size.
                                    Dim litm1 As ListViewItem = plistview.Items.Add(dirInfo.Name, dirInPath)
                                    litm1.Tag = dirInPath
                                    litm1.SubItems.AddRange(New String() {"", TaskWizard.ResourceStrings.drw, dirInfo.LastWriteTime})
                                End If

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre,
                                                                         TaskWizard.ResourceStrings.dva,
                                                                         TaskWizard.ResourceStrings.dvl, ex.Message)
                            End Try
                        End If

NextDirectory:
                        ' The label jumps here for hidden folders, so any path out of the
                        ' iteration clears dirInfo before the cancel check.
                        dirInfo = Nothing
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dva, ex.Message)
                    End Try

                    ' Cancellation is checked once per folder, after that folder is fully handled,
                    ' so a started folder is always finished.
                    If processStatusUpdater.IsCancelRequested Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dva, ex.Message)
            End Try
        End If

        ' Files appear only in the list view, never in the tree, so without a list view the file
        ' pass is skipped entirely.
        If Not plistview Is Nothing Then
            If Not filesInPath Is Nothing Then
                Try
                    For Each fileInPath As String In filesInPath
                        Dim currentFileInfo As FileInfo
                        Try
                            Dim pathTooLong As Boolean = False
                            Try
                                currentFileInfo = New FileInfo(fileInPath)
                                If currentFileInfo.Directory Is Nothing Then
                                End If
                            Catch ex As Exception
                            End Try
                            ' Hidden file condition
                            If FileSystemUtilities.FileUtilities.IsHidden(fileInPath) Then
                                ' Hidden files are skipped, and the jump still passes through the
                                ' cancel check at NextFile.
                                GoTo NextFile
                            End If
                            If (IsVistaOrLater() AndAlso fileInPath.StartsWith(
                                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & TaskWizard.ResourceStrings.dvb)) Then
                                ' Files under ApplicationData plus dvb are handed to AddFileEntry
                                ' and bypass the icon, progress and column logic below.
                                AddFileEntry(fileInPath, pnode, plistview)
                                GoTo NextFile
                            End If
                            Dim filekey As String = FileSystemUtilities.FileUtilities.GetExtension(fileInPath)
                            Dim filesize As Long = FileSystemUtilities.FileUtilities.GetSize(fileInPath)

                            ' For the dvn and dvo extensions the icon key becomes the full path,
                            ' so each such file gets its own image. All other files share one
                            ' image per extension, added only the first time that key is missing
                            ' from imgSource.
                            If (filekey.ToLower = TaskWizard.ResourceStrings.dvn) Or (filekey.ToLower = TaskWizard.ResourceStrings.dvo) Then
                                filekey = fileInPath
                            End If
                            If Not imgSource.Images.ContainsKey(filekey) Then
                                AddImage(filekey, GetFileIcon(fileInPath))
                            End If
                            currentCount += 1
                            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.dvp,
                                                                       CInt(((currentCount)/(totalCount))*100))
                            Dim itm As ListViewItem = plistview.Items.Add(
                                FileSystemUtilities.FileUtilities.GetName(fileInPath, False), filekey)
                            itm.Tag = fileInPath
                            Dim finfo As New FileSystemUtilities.FileDetails
                            finfo = FileSystemUtilities.FileUtilities.GetDetails(fileInPath)
                            ' Columns are filled in this order: formatted size, shell type name
                            ' from GetFileTypeName, modified time.
                            itm.SubItems.AddRange(
                                New String() {FileSystemUtilities.FileUtilities.FormatSize(filesize), GetFileTypeName(fileInPath),
                                              finfo.ModifiedTime})

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre,
                                                                     TaskWizard.ResourceStrings.dvq, ex.Message)
                        Finally
                            currentFileInfo = Nothing
                        End Try
NextFile:
                        ' Cancellation is checked after each file, including skipped ones.
                        If processStatusUpdater.IsCancelRequested Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dva, ex.Message)
                Finally
                    ' The arrays are released only on this path. When plistview or filesInPath is
                    ' Nothing they simply go out of scope.
                    dirsInPath = Nothing
                    filesInPath = Nothing
                End Try
            End If
        End If
        ' Cancelling is switched off on every exit from this method, including after a cancelled
        ' loop.
        Me.processStatusUpdater.CanCancel = False
    End Sub


    ''' <summary>
    ''' Fills the destination tree and expands it to the configured root path.
    ''' </summary>
    Private Sub RefreshDestinationTree()
        Try
            ' When there is no active automation, fillNodes receives Nothing in place of a
            ' RequestManager.
            DestinationTreeView.fillNodes(If(m_VActiveAutomation IsNot Nothing, m_VActiveAutomation.RequestManager, Nothing))
            ' Trailing slashes are trimmed before the lookup, so "a/b//" is searched as "a/b".
            DestinationTreeView.FindNearestPath(ImportData.ActiveProfileSettings.SiteUrl.Trim().TrimEnd("/"c))

            If Not (ImportData.ActiveProfileSettings.RootPath Is Nothing) AndAlso Not String.IsNullOrEmpty(ImportData.ActiveProfileSettings.RootPath) Then
                ' The root path is written to both RequestManager and the tree, then used to find
                ' the access node for the account user and the nearest matching node.
                DestinationTreeView.RequestManager.FinalTreeLocation = ImportData.ActiveProfileSettings.RootPath.Trim().TrimEnd("/"c)
                DestinationTreeView.FindCurrentAccessNode(ImportData.ActiveProfileSettings.Account.UserName)
                DestinationTreeView.FindNearestPath(ImportData.ActiveProfileSettings.RootPath.Trim().TrimEnd("/"c))
                DestinationTreeView.FinalTreeLocation = ImportData.ActiveProfileSettings.RootPath.Trim().TrimEnd("/"c)
                ' Currentaccessnode keeps a lowercased form of the root path, with dux replaced by
                ' duy, so lookups against it are case-insensitive.
                DestinationTreeView.Currentaccessnode = ImportData.ActiveProfileSettings.RootPath.ToLower().Replace(TaskWizard.ResourceStrings.dux, TaskWizard.ResourceStrings.duy).Trim().TrimEnd("/"c)
            Else
                'in case of fresh profile force reset the location and expanded directory
                DestinationTreeView.FinalTreeLocation = String.Empty
                ' With no root path, the saved location, the expanded list and the access node are
                ' all cleared, so nothing from an earlier profile is reopened.
                DestinationTreeView.ExpandList.Clear()
                DestinationTreeView.Currentaccessnode = String.Empty

            End If

            ' Nodes are sorted before the tree takes focus and its first root node is expanded.
            DestinationTreeView.SortTrees()

            DestinationTreeView.Select()
            'This will help to get the focus for Tree view 
            ExpandRootNode(DestinationTreeView)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.duz, ex.Message)
        End Try
    End Sub

    Private Sub ExpandRootNode(ByVal SenderTV As TreeControls.DestinationTreeView2)
        If SenderTV IsNot Nothing Then
            Dim t_rootNode As TreeControls.DestinationTreeNode = Nothing
            Try
                ' An empty tree makes Nodes(0) throw, and a first node that isn't a
                ' DestinationTreeNode makes CType throw. Both are logged and leave the tree
                ' unexpanded.
                t_rootNode = CType(SenderTV.Nodes(0), TreeControls.DestinationTreeNode)
                If t_rootNode IsNot Nothing Then
                    t_rootNode.Expand()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.duw, ex.Message)
            End Try
        End If
    End Sub

    Private Sub ResetNodeState(ByVal p_node As TreeNode)

    End Sub


    ''' <summary>
    ''' Populates the destination treeview with the available entries.
    ''' </summary>
    ''' <param name="p_node">Node that receives the entries.</param>
    Private Sub LoadEntriesIntoNode(ByVal p_node As TreeNode)


        Dim blnrefresh As Boolean = False

        processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.dut)
        ' The node is emptied on the tree's own thread before entries are re-added, so repeated
        ' loads don't duplicate children.
        Me.DestinationTreeView.Invoke(New ClearNodesDelegate(AddressOf p_node.Nodes.Clear))

        Try

            m_VActiveAutomation.Dispose()

            Dim tDriveVault As ImportModel.IconEntry

            Dim TreeNode As TreeNode


            For Each tDriveVault In m_VActiveAutomation.Entries
                Try


                    ' Only entries whose Kind is 1 and that are not hidden become nodes. The rest
                    ' are skipped silently.
                    If tDriveVault.Kind = 1 AndAlso tDriveVault.IsHidden = False Then


                        TreeNode = New TreeNode(tDriveVault.DisplayName)


                        TreeNode.ImageKey = TaskWizard.ResourceStrings.iju
                        TreeNode.SelectedImageKey = TaskWizard.ResourceStrings.iju
                        ' Tag holds the entry's Url string, while LoadItemsIntoNode stores the
                        ' source object itself in Tag.
                        TreeNode.Tag = tDriveVault.Url
                        ' The placeholder child has no key, unlike the source tree's placeholders,
                        ' which use the path as the key.
                        TreeNode.Nodes.Add(Nothing, TaskWizard.ResourceStrings.duo, TaskWizard.ResourceStrings.dsv, TaskWizard.ResourceStrings.dsv)
                        Me.DestinationTreeView.Invoke(New AddNodeDelegate(AddressOf p_node.Nodes.Add), TreeNode)

                    End If


                Catch ex As Exception
                    ' A failing entry is logged and the loop moves on to the next one.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.duu, ex.Message)
                End Try
            Next


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.duv, ex.Message)
        End Try

    End Sub

    Private Sub LoadItemsIntoNode(ByVal p_node As TreeNode, ByVal pFolderInfos As ImportModel.IImportSource)
        Dim blnrefresh As Boolean = False

        ' Unlike LoadEntriesIntoNode, this load can be cancelled. The check comes after each child
        ' is added, so every child added so far stays in the tree.
        processStatusUpdater.CanCancel = True

        processStatusUpdater.OnProcessStatusUpdate(TaskWizard.ResourceStrings.duo)

        Me.DestinationTreeView.Invoke(New ClearNodesDelegate(AddressOf p_node.Nodes.Clear))

        Try

            Dim rootfo As ImportModel.ItemListIndex = pFolderInfos.Children

            For Each p_ArchivefolderInfo As ImportModel.IImportSource In pFolderInfos.Children()

                Try


                    Dim TreeNode As TreeNode = New TreeNode(p_ArchivefolderInfo.DisplayName)


                    TreeNode.ImageKey = TaskWizard.ResourceStrings.dup
                    TreeNode.SelectedImageKey = TaskWizard.ResourceStrings.dup
                    ' The child's IImportSource is kept in Tag, so expanding that node can call
                    ' its Children in turn.
                    TreeNode.Tag = p_ArchivefolderInfo
                    TreeNode.Nodes.Add(Nothing, TaskWizard.ResourceStrings.duq, TaskWizard.ResourceStrings.dsv, TaskWizard.ResourceStrings.dsv)
                    Me.DestinationTreeView.Invoke(New AddNodeDelegate(AddressOf p_node.Nodes.Add), TreeNode)

                    If processStatusUpdater.IsCancelRequested Then
                        Exit For
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dur, ex.Message)

                End Try

            Next

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dus, ex.Message)

        Finally

            ' Finally switches cancelling off even when enumerating Children throws.
            processStatusUpdater.CanCancel = False

        End Try

    End Sub

    Public Function GetFileTypeName(ByVal sPath As String) As String
        Dim lResult As Integer
        Dim fi As SHFILEINFO1
        Dim fa As UInteger
        Dim fl As UInteger
        fi = New SHFILEINFO1
        ' dtv is the result whenever neither shell call returns normally.
        GetFileTypeName = TaskWizard.ResourceStrings.dtv
        Try
            ' The name buffers are pre-filled with 260 and 80 null characters before the call.
            ' Len(fi) passes the structure's size to SHGetFileInfo.
            fi.szDisplayName = New String(Microsoft.VisualBasic.ChrW(0), 260)
            fi.szTypeName = New String(Microsoft.VisualBasic.ChrW(0), 80)
            fa = &H80
            fl = &H4410
            ' The call's return value is stored but not checked; the type name is read from the
            ' structure whatever the result.
            lResult = SHGetFileInfo(sPath, fa, fi, Len(fi), fl)
            Return fi.szTypeName.ToString
        Catch ex As Exception
            Try
                ' The retry uses attributes 0 and flags &H410, which is the first call's &H4410
                ' with the &H4000 bit cleared.
                fi = New SHFILEINFO1
                fi.szDisplayName = New String(Microsoft.VisualBasic.ChrW(0), 260)
                fi.szTypeName = New String(Microsoft.VisualBasic.ChrW(0), 80)
                fa = 0
                fl = &H410
                lResult = SHGetFileInfo(sPath, fa, fi, Len(fi), fl)
                Return fi.szTypeName.ToString
            Catch e1 As Exception
                ' When the retry also throws, the error is logged and the function returns dtv.
                GetFileTypeName = TaskWizard.ResourceStrings.dtv
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre, TaskWizard.ResourceStrings.dun, e1.Message)
            End Try
        Finally
            lResult = 0
            fi = Nothing
        End Try
    End Function


End Class
End Namespace
