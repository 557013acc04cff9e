' Fills the source browser's tree and list from three places: the shell desktop, the machine's
' drives and library files. LoadSource routes a selected tree node by its ImageKey, or by its Tag
' and FullPath when no key matches, and passes _canAddNodeIntoTree so that loaders build child
' tree nodes only when asked. Loaders register icons through AddImage under string keys that later
' become the ImageKey of the nodes and items they create, so a key and the node that uses it must
' be the same string. Tree changes go through SourceTreeView.Invoke with the two delegates, and
' each new node gets a placeholder child so it shows an expand sign. Per-item failures are logged
' and the item is skipped, so one bad entry does not stop the rest.
Option Strict Off
Option Explicit On

Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting.SharePoint2013
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.UIManagement.Dialogs
#Region "Source Selection Dialog Class"
    Partial Public Class SelectItemsDialog
        Inherits System.Windows.Forms.Form
        Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary, ISPSite


        ''' <summary>
        ''' Matches TreeNodeCollection.Clear so a node's own Clear can be handed to Control.Invoke
        ''' and run on the tree's thread.
        ''' </summary>
        Private Delegate Sub ClearNodes()
        ''' <summary>
        ''' Matches TreeNodeCollection.Add(TreeNode); the Integer that Add returns is dropped by
        ''' relaxed delegate conversion.
        ''' </summary>
        Private Delegate Sub AddNodeCallBack(node As TreeNode)


        ''' <summary>
        ''' Rebuilds the shell icon set, then walks the desktop namespace. Each folder-like item is
        ''' classified into a name, image key and path, and becomes a child of currentTreeNode (only
        ''' when blnAddTree) and an item in SourceListView. Plain file-system items go only to the
        ''' list.
        ''' </summary>
        Private Sub LoadShellItems(currentTreeNode As TreeNode, blnAddTree As Boolean, currentlistview As ListView)
            Try
                Dim strDesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                ' The first nine images are read before the Clear below, so the image list must
                ' already hold at least nine; otherwise Item throws and the outer Catch logs and
                ' abandons the whole load.
                Dim imgDesktop As Object = imgSource.Images.Item(0)
                Dim imgRecycleBin As Object = imgSource.Images.Item(1)
                Dim imgControlPanel As Object = imgSource.Images.Item(2)
                Dim imgUserName As Object = imgSource.Images.Item(3)
                Dim imgDocuments As Object = imgSource.Images.Item(4)
                Dim imgPrinter As Object = imgSource.Images.Item(5)
                Dim imgNetwork As Object = imgSource.Images.Item(6)
                Dim imginternet As Object = imgSource.Images.Item(7)
                Dim imgMyComputer As Object = imgSource.Images.Item(8)
                ' Clearing drops every icon added by earlier loads; only the nine saved images are
                ' put back, each under a key from bo.
                imgSource.Images.Clear()
                ' A late-bound call of the member named by bo.yj() on the Images collection, with
                ' a key and a saved image. The same key strings, such as bo.tr() and bo.ub(),
                ' reappear below as ImageKey values and in LoadSource's Select Case.
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.uh(), imgDesktop)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.tr(), imgRecycleBin)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.xr(), imgControlPanel)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.wu(), imgUserName)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.yk(), imgDocuments)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.yl(), imgPrinter)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.yd(), imgNetwork)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.ym(), imginternet)
                CallByName(imgSource.Images, bo.yj(), CallType.Method, bo.tu(), imgMyComputer)
                ' The desktop icon is registered under bo.to(), the key that LoadSource uses to
                ' route the desktop node back into this method.
                AddImage(bo.to(), GetIcon(strDesktopPath))
                deskNode.ImageKey = bo.to()
                deskNode.SelectedImageKey = bo.to()
                ' The Clear is marshalled to the tree's thread and bound to this node's own child
                ' collection. Child nodes are rebuilt only when the tree is to be filled.
                If blnAddTree Then
                    ' Clearing first stops a second expansion from doubling the children, and it
                    ' also removes the placeholder child that GetCurrentNode gave this node.
                    SourceTreeView.Invoke(New ClearNodes(AddressOf currentTreeNode.Nodes.Clear))
                End If
                If Not (IsNothing(currentlistview)) Then
                    currentlistview.Items.Clear()
                    SetColHead(2, currentlistview, False, False)
                End If
                'bind the desktop pname to shell .nameSpace
                Dim fldDesktop As Shell32.Folder = New Shell32.Shell().NameSpace(Shell32.ShellSpecialFolderConstants.ssfDESKTOP)
                ' Links are skipped. For folders, the branches below set strName; file-system
                ' non-folders are listed directly. An item that leaves strName empty adds nothing
                ' further.
                For Each fldi As Shell32.FolderItem In fldDesktop.Items()
                    Try

                        Dim strPath As String = ""
                        Dim strName As String = ""
                        Dim strImageKey As String = ""

                        'Skip browsable shell object if they are shortcuts
                        If fldi.IsLink = True Then
                            Continue For
                        End If

                        If fldi.IsFolder Then

                            'If the foreach item called clsid by using these indetifiers Then getknown folder must be passed
                            If fldi.Path.StartsWith(bo.yo()) Then
                                ' TrimStart removes only leading colons, so the rest of the path
                                ' must parse as a GUID. If it does not, the constructor throws,
                                ' and the inner Catch logs the item and skips it.
                                Dim FolderId As Guid = New Guid(fldi.Path.TrimStart(":"c))
                                strPath = GetKnownFolder(FolderId)

                                If fldi.Path.ToString.Equals(bo.yp(), StringComparison.InvariantCultureIgnoreCase) Then 'My Computer
                                    ' This path exists only to fetch an icon and is cleared
                                    ' afterwards, so the node and item get an empty Tag. Their key
                                    ' bo.ub() is what LoadSource routes to EnumerateDrives.
                                    strPath = bo.tw() & System.Environment.MachineName
                                    strName = fldi.Name
                                    strImageKey = bo.ub()
                                    AddImage(bo.ub(), GetIcon(strPath))
                                    strPath = ""
                                ElseIf fldi.Path.ToString.Equals(bo.yq(), StringComparison.InvariantCultureIgnoreCase) Then 'IsShared Documents
                                        ' These two entries are left out of both the tree and the
                                        ' list.
                                        Continue For
                                    ElseIf fldi.Path.ToString.Equals(bo.yr(), StringComparison.InvariantCultureIgnoreCase) Then 'IsuserDocuments
                                        Continue For
                                    ElseIf fldi.Path.ToString.Equals(bo.ys(), StringComparison.InvariantCultureIgnoreCase) Then 'ApplicationData folder
                                        strPath = ""
                                        ' The path built here serves as both image key and Tag.
                                        ' Its prefix is checked at the end of this loop and in
                                        ' GetCurrentNode to hide the path column and the tooltip.
                                        strPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & bo.uj()
                                        strName = fldi.Name
                                        strImageKey = strPath
                                        AddImage(strPath, GetIcon(strPath))
                                    ElseIf fldi.Path.ToString.Equals(bo.yt(), StringComparison.InvariantCultureIgnoreCase) Or fldi.Path.ToString.Equals(bo.yu(), StringComparison.InvariantCultureIgnoreCase) Then 'Recycle Bin
                                        strPath = ""
                                        strName = fldi.Name
                                        ' With key bo.tr(), GetCurrentNode also gives the node the
                                        ' Name bo.tr(), and LoadSource sends it to
                                        ' EnumerateDomains.
                                        strImageKey = bo.tr()
                                        AddImage(bo.tr(), GetIcon(strPath))
                                    ElseIf fldi.Path.ToString.Equals(bo.yv(), StringComparison.InvariantCultureIgnoreCase) Then 'current systm user name
                                        strPath = ""
                                        ' The user's Personal folder becomes the Tag, so selecting
                                        ' this entry loads that folder.
                                        strPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                                        strName = fldi.Name
                                        strImageKey = bo.yw()
                                        AddImage(bo.yw(), GetIcon(strPath))
                                    ElseIf fldi.Path.ToString.Equals(bo.yx(), StringComparison.InvariantCultureIgnoreCase) Then 'Printer folder
                                        strPath = ""
                                        strName = fldi.Name
                                        strImageKey = bo.yy()
                                        ' The printer entry is logged and still added, with an
                                        ' empty path.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss(), bo.yz(), fldi.Name)
                                        AddImage(bo.yy(), GetIcon(strPath))
                                    Else
                                        ' A GUID folder that matches none of the known paths is
                                        ' logged with its name and path, then skipped.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss(), bo.za(), bo.zb() & fldi.Name, bo.zc() & fldi.Path)
                                        Continue For
                                    End If
                            Else
                                ' Browsable items share the single icon key bo.zd(). Non-browsable
                                ' items, in both inner branches, are keyed by their own path, so
                                ' each one gets its own icon.
                                If fldi.IsBrowsable Then 'Important: Check this statement to process only browsable shell object 
                                    strPath = ""
                                    strPath = fldi.Path
                                    strName = fldi.Name
                                    strImageKey = bo.zd()
                                    AddImage(bo.zd(), GetIcon(strPath))
                                Else
                                    If fldi.Path.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)) Then
                                        strPath = ""
                                        strPath = fldi.Path
                                        strName = fldi.Name
                                        strImageKey = fldi.Path
                                        AddImage(fldi.Path, GetIcon(fldi.Path))
                                    Else
                                        strPath = ""
                                        strPath = fldi.Path
                                        strName = fldi.Name
                                        strImageKey = fldi.Path
                                        AddImage(fldi.Path, GetIcon(strPath))
                                    End If
                                End If
                            End If

                        ElseIf fldi.IsFileSystem Then

                            'Fie and Folder addition in listview
                            Dim item As New ListViewItem(fldi.Name)
                            'Add images to the imagelist
                            AddImage(fldi.Path, GetIcon(fldi.Path))
                            ' File items are keyed and tagged by their full path. They never reach
                            ' the tree, because strName stays empty.
                            item.ImageKey = fldi.Path
                            item.Tag = fldi.Path
                            item.SubItems.AddRange(New String() {"", fldi.Path})
                            SourceListView.Items.Add(item)
                        End If

                        ' Only the folder branches fill strName, so this block runs for shell
                        ' folders and not for plain files.
                        If String.IsNullOrEmpty(strName) = False Then
                            'call the getCurrentnode for adding the desktop node 
                            If blnAddTree Then
                                ' A tree child is created only when the caller asked for tree
                                ' building; the list item below is added either way.
                                GetCurrentNode(currentTreeNode, strName, strImageKey, strPath)
                            End If
                            Dim item As New ListViewItem(strName)
                            item.ImageKey = strImageKey
                            item.Tag = strPath
                            ' Entries under the ApplicationData path plus bo.uj() get no
                            ' sub-items, so no path column is shown for them. Every other entry
                            ' gets an empty column followed by its path.
                            If strPath.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & bo.uj()) = False Then
                                item.SubItems.AddRange(New String() {"", strPath})
                            End If
                            SourceListView.Items.Add(item)
                        End If
                    Catch ex As Exception
                        ' A failure on one desktop item is logged with its name and the loop
                        ' continues with the next item.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss(), bo.ze(), fldi.Name, ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ' Reached only for failures outside the per-item loop, such as missing images or
                ' shell binding; nothing more is loaded.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss, bo.zf(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds a node whose text, image key and Tag come from the arguments and hands it to the
        ''' tree's thread. tagValue must not be Nothing, since StartsWith is called on it; the
        ''' callers here pass an empty string instead.
        ''' </summary>
        Private Sub GetCurrentNode(currentTreeNode As TreeNode, txtValue As String, ImgKey As String, tagValue As String)
            Dim newnode As New TreeNode
            newnode.Text = txtValue
            newnode.ImageKey = ImgKey
            newnode.SelectedImageKey = ImgKey
            newnode.Tag = tagValue
            ' ApplicationData entries get an empty tooltip; every other node shows its Tag path as
            ' the tooltip.
            If tagValue.StartsWith(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & bo.uj()) Then
                newnode.ToolTipText = ""

            Else
                newnode.ToolTipText = tagValue
            End If
            'Recycle bin is added in tree view
            If String.Equals(bo.tr(), ImgKey, StringComparison.InvariantCultureIgnoreCase) Then
                ' Giving the node a Name lets it be found by key in its parent's Nodes collection,
                ' for example through Find or ContainsKey.
                newnode.Name = bo.tr()
            End If

            ' Nodes.Add(key, text, imageKey, selectedImageKey) with no key. LoadShellItems clears
            ' this placeholder before it fills real children.
            newnode.Nodes.Add(Nothing, bo.yi, bo.uh(), bo.uh()) 'Adds a temporary node since a node that has children should have the "+" expand sign turned on. 
            SourceTreeView.Invoke(New AddNodeCallBack(AddressOf currentTreeNode.Nodes.Add), New Object() {newnode}) 'adds the new node unde rthe existing tree 
        End Sub

        ''' <summary>
        ''' Adds a library file as a tree node and, when a list is given, as a list item. The node
        ''' and item are keyed by the library's full path, but their Tag is the library's default
        ''' folder, so later loads open that folder.
        ''' </summary>
        Private Sub GetCurrentLibrayNode(ByVal libfileName As FileInfo, ByVal currentNode As TreeNode, ByVal currentListview As ListView)
            Try
                Dim dicfolder As Dictionary(Of String, Boolean) = GetLibraryFolderProperties(libfileName.FullName)
                Dim defaultfolder As String = String.Empty
                If dicfolder.ContainsValue(True) = True Then
                    ' The default folder is the first entry whose value is True, in dictionary
                    ' enumeration order; for example, {A: False, B: True} gives B. With no True
                    ' entry the Tag stays empty.
                    defaultfolder = dicfolder.FirstOrDefault(Function(z) z.Value.Equals(True)).Key
                End If
                AddImage(libfileName.FullName, GetIcon(libfileName.FullName))
                GetCurrentNode(currentNode, IO.Path.GetFileNameWithoutExtension(libfileName.FullName), libfileName.FullName, defaultfolder)
                If Not (IsNothing(currentListview)) Then
                    Dim items As ListViewItem
                    AddImage(libfileName.FullName, GetIcon(libfileName.FullName))
                    items = New ListViewItem
                    ' Items.Add(text, imageKey) takes the name without its extension and the icon
                    ' registered above under the full path.
                    items = currentListview.Items.Add(IO.Path.GetFileNameWithoutExtension(libfileName.Name), libfileName.FullName)
                    items.Tag = defaultfolder
                    ' The sub-items are an empty column, bo.yg() as the type text, and the file's
                    ' last write time.
                    items.SubItems.AddRange(New String() {"", bo.yg(), CStr(libfileName.LastWriteTime)})
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss, bo.yh, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Does the same as the FileInfo overload, but starts from a path string. The display name
        ''' comes from Importing.Model.IO.File.Name and the date from GetFileProperties instead of
        ''' FileInfo.
        ''' </summary>
        Private Sub GetCurrentLibrayNode(ByVal libfileFullPath As String, ByVal currentNode As TreeNode, ByVal currentListview As ListView)
            Try

                Dim dicfolder As Dictionary(Of String, Boolean) = GetLibraryFolderProperties(libfileFullPath)
                Dim defaultfolder As String = String.Empty
                If dicfolder.ContainsValue(True) = True Then
                    defaultfolder = dicfolder.FirstOrDefault(Function(z) z.Value.Equals(True)).Key
                End If

                AddImage(libfileFullPath, GetIcon(libfileFullPath))
                GetCurrentNode(currentNode, IO.Path.GetFileNameWithoutExtension(libfileFullPath), libfileFullPath, defaultfolder)
                If Not (IsNothing(currentListview)) Then
                    Dim items As ListViewItem
                    AddImage(libfileFullPath, GetIcon(libfileFullPath))
                    items = New ListViewItem
                    items = currentListview.Items.Add(Pelvera.Dockit.Importing.Model.IO.File.Name(libfileFullPath, False), libfileFullPath)
                    items.Tag = defaultfolder
                    Dim itm As New Pelvera.Dockit.Importing.Model.IO.FileContentProperties

                    itm = Pelvera.Dockit.Importing.Model.IO.File.GetFileProperties(libfileFullPath)

                    items.SubItems.AddRange(New String() {"", bo.yg(), CStr(itm.LastWriteTime)})
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss, bo.yh, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Chooses a loader for the selected node. Known image keys go to the shell, drive, domain,
        ''' favourite, server and share loaders; anything else is treated as a file-system path
        ''' taken from the node's Tag or derived from its FullPath.
        ''' </summary>
        Private Sub LoadSource(CurrentTreeNode As TreeNode)
            Dim BlnAddTree As Boolean = False
            ' A local copy is used so that the bo.uk() branch below can force tree building for
            ' this call alone, without changing the field.
            BlnAddTree = _canAddNodeIntoTree
            Select Case CurrentTreeNode.ImageKey

                Case bo.to()
                    LoadShellItems(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.ub()
                    EnumerateDrives(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.tr()
                    EnumerateDomains(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.yd()
                    ExpandFavNode(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.xr()
                    EnumerateServers(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.xm()
                    EnumerateShares(CurrentTreeNode, BlnAddTree, SourceListView)
                Case bo.vh(), bo.vi(), bo.vj(), bo.vk(), bo.vl()
                    ' For these keys the Tag must hold a drive root that DriveInfo accepts; an
                    ' invalid root throws here, since LoadSource has no Try.
                    Dim drinfo As New DriveInfo(CurrentTreeNode.Tag)
                    If drinfo.IsReady Then
                        LoadFilesAndFolders(drinfo.Name, CurrentTreeNode, SourceListView, BlnAddTree)
                    Else
                        ' delRetry runs on the form's thread. ListView.Clear then removes columns
                        ' as well as items, unlike Items.Clear.
                        Me.Invoke(delRetry)
                        If Not (IsNothing(SourceListView)) Then
                            SourceListView.Clear()
                        End If
                    End If
                Case Else
                    ' Nodes whose Tag passes IsFixedDrive are loaded as drive roots the same way
                    ' as above, and the path logic below is skipped.
                    If IsFixedDrive(CurrentTreeNode.Tag) Then
                        Dim drinfo As New DriveInfo(CurrentTreeNode.Tag)
                        If drinfo.IsReady Then
                            LoadFilesAndFolders(drinfo.Name, CurrentTreeNode, SourceListView, BlnAddTree)
                        Else
                            Me.Invoke(delRetry)
                            If Not (IsNothing(SourceListView)) Then
                                SourceListView.Clear()
                            End If
                        End If
                        Return
                    End If
                    ' FullPath joins the node texts from the root with the tree's PathSeparator,
                    ' so the display text of each ancestor decides which prefix matches.
                    Dim StrPath As String = CurrentTreeNode.FullPath
                    If StrPath.StartsWith(bo.vd()) Then
                        ' The match is tested on bo.vd(), but the number of characters removed is
                        ' the length of bo.uc().
                        StrPath = StrPath.Substring(bo.uc().Length)
                    ElseIf StrPath.StartsWith(bo.ye()) Then
                        StrPath = CurrentTreeNode.Tag
                    ElseIf StrPath.StartsWith(bo.ve()) Then
                        StrPath = StrPath.Substring(bo.tx().Length)
                        ' After cutting bo.tx().Length characters, the part from the first bo.qi()
                        ' onward is kept and bo.tw() is put in front of it.
                        StrPath = bo.tw() & StrPath.Substring(StrPath.IndexOf(bo.qi()))
                    ElseIf StrPath.StartsWith(bo.yf()) Then
                        StrPath = CurrentTreeNode.Tag
                    ElseIf StrPath.StartsWith(bo.uk()) Then
                        StrPath = CurrentTreeNode.Tag
                        ' Nodes under this prefix always get their children built, whatever
                        ' _canAddNodeIntoTree says.
                        BlnAddTree = True
                    ElseIf StrPath.Equals(bo.vp()) Then
                        StrPath = CurrentTreeNode.Tag
                    End If
                    ' When no prefix matches, the raw FullPath itself is passed on as the folder
                    ' to load.
                    LoadFilesAndFolders(StrPath, CurrentTreeNode, SourceListView, BlnAddTree)
            End Select
        End Sub

        ''' <summary>
        ''' Lists every drive from DriveInfo.GetDrives with its type, total size and free space.
        ''' Tree children are added only when the node had none before.
        ''' </summary>
        Private Sub EnumerateDrives(currentTreeNode As TreeNode, blnAddTree As Boolean, currentListView As ListView)
            Dim blnCheckTree As Boolean = False
            processStatusUpdater.OnProcessStatusUpdate(bo.xv)
            Try
                Dim drives As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
                Dim NewNode As TreeNode
                Dim NewItem As ListViewItem
                Dim strType As String = ""
                Dim strPath As String = ""
                ' Checking the child count before adding keeps repeated expansions from
                ' duplicating drive nodes, since this method does not clear the tree.
                If currentTreeNode.GetNodeCount(False) = 0 Then blnCheckTree = True
                If Not IsNothing(currentListView) Then
                    currentListView.Items.Clear()
                    SetColHead(4, currentListView, True, True)
                End If
                For Each dr As DriveInfo In drives
                    Try
                        If dr.DriveType = DriveType.Unknown Or dr.DriveType = DriveType.NoRootDirectory Then
                            strType = bo.vh()
                        ElseIf dr.DriveType = DriveType.Removable Then
                            strType = bo.vi()
                        ElseIf dr.DriveType = DriveType.Fixed Then
                            strType = bo.vj()
                        ElseIf dr.DriveType = DriveType.Network Then
                            strType = bo.vk()
                        ElseIf dr.DriveType = DriveType.CDRom Then
                            strType = bo.vl()
                        ElseIf dr.DriveType = DriveType.Ram Then
                            strType = bo.xw()
                        End If
                        strPath = dr.Name
                        AddImage(strPath, GetIcon(strPath))
                        ' One trailing bo.qi() is cut from the path used in the display name. The
                        ' node and item keep dr.Name uncut as their key and Tag.
                        If strPath.EndsWith(bo.qi) Then
                            strPath = strPath.Substring(0, strPath.Length - 1)
                        End If
                        Dim strName As String = dr.Name
                        If dr.DriveType = DriveType.Fixed Then
                            ' Fixed drives are shown as bo.te() plus the volume label (or bo.xx()
                            ' when there is no label), then bo.xy(), the cut path and bo.xz(). IIf
                            ' evaluates both branches, which is harmless here because both are
                            ' plain strings.
                            strName = IIf(Not dr.VolumeLabel Is Nothing And Not String.IsNullOrEmpty(dr.VolumeLabel), bo.te() & dr.VolumeLabel, bo.xx()) &
                                bo.xy() & strPath & bo.xz()
                        End If
                        If blnAddTree And blnCheckTree Then
                            NewNode = New TreeNode(strName)
                            NewNode.ImageKey = dr.Name
                            NewNode.SelectedImageKey = dr.Name
                            NewNode.Tag = dr.Name
                            ' The placeholder child gives the drive node an expand sign before its
                            ' contents are read.
                            NewNode.Nodes.Add(Nothing, bo.xg, bo.uh(), bo.uh()) 'Adds a temporary node since a node that has children should have the "+" expand sign turned on. 
                            SourceTreeView.Invoke(New AddNodeCallBack(AddressOf currentTreeNode.Nodes.Add), New Object() {NewNode}) 'adds the new node under the existing tree 
                        End If
                        If Not IsNothing(currentListView) Then
                            NewItem = New ListViewItem(strName)
                            NewItem.ImageKey = dr.Name
                            NewItem.Tag = dr.Name
                            NewItem.SubItems.Add(strType)
                            If Err.Number Then NewItem.SubItems.Add(bo.ya)
                            ' A drive that is not ready shows bo.qc instead of its sizes, which
                            ' it cannot report.
                            NewItem.SubItems.Add(If(dr.IsReady, Pelvera.Dockit.Importing.Model.IO.File.StrFormatByteSize(dr.TotalSize), bo.qc()))
                            If Err.Number Then NewItem.SubItems.Add(bo.qc)
                            ' AvailableFreeSpace is the space available to the current user, which
                            ' can be less than the drive's total free space. StrFormatByteSize
                            ' turns the byte count into display text.
                            NewItem.SubItems.Add(If(dr.IsReady, Pelvera.Dockit.Importing.Model.IO.File.StrFormatByteSize(dr.AvailableFreeSpace), bo.qc()))
                            If Err.Number Then NewItem.SubItems.Add(bo.qc)
                            SourceListView.Items.Add(NewItem)
                        End If
                    Catch ex As Exception
                        ' A drive that throws, for example while its label is being read, is
                        ' logged and left out, and the loop moves on to the next drive.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss(), bo.yb(), ex.Message)
                    End Try
                Next dr
            Catch exp_Enumdrives As Exception
                ' Reached if GetDrives itself fails, or if an error occurs before the loop; no
                ' drives are listed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.ss, bo.yc(), exp_Enumdrives.Message)
            Finally
            End Try
        End Sub


    End Class
#End Region
End Namespace
