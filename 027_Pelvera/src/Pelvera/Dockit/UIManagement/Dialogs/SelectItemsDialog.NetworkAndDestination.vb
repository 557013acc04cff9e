' Fills the dialog's source browser and destination view with network domains, the servers in a
' domain, the file shares on a server, and the folders and files under a path, adding each as a
' tree node and a list view row. The enumerators form a drill-down chain. A domain node's text
' names the domain for the server lookup, a server node's text names the server for the share
' lookup, and a share or folder node's Tag holds the path used for folder loading. Tree changes go
' through SourceTreeView.Invoke, and progress and cancellation go through the shared
' processStatusUpdater. LoadDestination sets up the SharePoint destination tree from the task
' settings before loading and expanding it, and GetFileType asks the Windows shell for a file's
' type description.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Dockit.Repositories
Imports Pelvera.Dockit.Repositories.Sharepoint.Management
Imports System.IO
Imports System.Runtime.InteropServices
Imports Pelvera.Dockit.Importing.Model.Sharepoint
Imports Pelvera.Dockit.Repositories.NTFS
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Dockit
Imports Pelvera.SharePoint.Remoting.SharePointManagement
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Exceptions
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement.Dialogs

    Partial Public Class SelectItemsDialog
        Implements Importing.Model.IFilesystemImporttoLibrary, ISPSite

        ''' <summary>
        ''' Lists the domains returned by Network.GetDomains under currentTreeNode. Tree children
        ''' are added only when blnAddTree is set and the node has no children yet. When a list view
        ''' is given, it is cleared and refilled with one row per domain, whether or not tree nodes
        ''' are added.
        ''' </summary>
        Private Sub EnumerateDomains(ByVal currentTreeNode As TreeNode, ByVal blnAddTree As Boolean, ByVal CurrentListView As ListView)
            Dim childFlag As Boolean = False
            Dim SubDirectoryNode As TreeNode
            Dim domains As New List(Of String)
            Dim Network As Windows.Application.Utility.Network
            Dim count As Integer = 0
            Dim totalCount As Integer = 0
            processStatusUpdater.OnProcessStatusUpdate(ProcessStatusUpdater.GettingDomains)

            Try
                Network = New Windows.Application.Utility.Network()
                domains = Network.GetDomains
                count = 0
                totalCount = domains.Count
                ' A node that already has children counts as populated, so enumerating it again
                ' refills only the list view and does not duplicate tree nodes.
                If currentTreeNode.GetNodeCount(False) = 0 Then
                    childFlag = True
                End If

                If Not IsNothing(CurrentListView) Then
                    CurrentListView.Items.Clear()
                    ' The server and share enumerators pass these same SetColHead arguments, while
                    ' folder listings in LoadFilesAndFolders pass 4.
                    SetColHead(2, CurrentListView, False, True)
                End If

                For Each node As String In domains
                    Try
                        If blnAddTree And childFlag Then
                            SubDirectoryNode = New TreeNode(node)
                            SubDirectoryNode.ImageKey = DockitConstants.Domain
                            SubDirectoryNode.SelectedImageKey = DockitConstants.Domain
                            ' A domain carries an empty Tag because it has no path, unlike share
                            ' and folder nodes, whose Tag holds the path later loading uses.
                            SubDirectoryNode.Tag = ""
                            ' This placeholder child gives the new node an expand glyph before its
                            ' real children are enumerated.
                            SubDirectoryNode.Nodes.Add(Nothing, DockitConstants.ConstLoading, Image, Image)
                            count += 1
                            ' The percentage is count over totalCount; totalCount is at least 1
                            ' inside the loop. CInt rounds halves to even, so 1 of 8 gives 12.5
                            ' and shows 12, while 3 of 8 gives 37.5 and shows 38. count rises only
                            ' when a tree node is added.
                            processStatusUpdater.OnProcessStatusUpdate(ProcessStatusUpdater.DomainProcessing & StringFormat.Quotes(node) & ProcessStatusUpdater.Dot, CInt((count / totalCount) * 100))
                            ' Control.Invoke runs Nodes.Add on the thread that owns the tree view
                            ' and waits for it to finish, so the node is in place before the next
                            ' item is processed.
                            SourceTreeView.Invoke(New AddNodeCallBack(AddressOf currentTreeNode.Nodes.Add), New Object() {SubDirectoryNode})
                        End If
                        If Not IsNothing(CurrentListView) Then
                            CurrentListView.Items.Add(node, DockitConstants.Domain).Tag = ""
                        End If
                    Catch ex As Exception
                        ' A failure on one domain is logged and the loop moves on to the next
                        ' domain.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMeassageTitle2, DockitConstants.ItemNotProcess, ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ' If fetching the domain list or clearing the view fails, this single log entry is
                ' written and nothing further is added.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMeassageTitle2, ex.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Lists the servers in the domain named by CurrentTreeNode.Text, following the same tree
        ''' and list view rules as EnumerateDomains.
        ''' </summary>
        Private Sub EnumerateServers(ByVal CurrentTreeNode As TreeNode, ByVal blnAddTree As Boolean, ByVal CurrentListView As ListView)
            Dim chidFlag As Boolean = False
            Dim SubDirectoryNode As TreeNode
            Dim Servers As New List(Of String)
            Dim Network As Windows.Application.Utility.Network
            Dim count As Integer = 0
            Dim totalCount As Integer = 0
            processStatusUpdater.OnProcessStatusUpdate(DockitConstants.ConstLoading)
            Try
                Network = New Windows.Application.Utility.Network()
                Servers = Network.GetServersInDomain(CurrentTreeNode.Text)
                count = 0
                totalCount = Servers.Count
                If CurrentTreeNode.GetNodeCount(False) = 0 Then
                    chidFlag = True
                End If
                If Not IsNothing(CurrentListView) Then
                    CurrentListView.Items.Clear()
                    SetColHead(2, CurrentListView, False, True)
                End If
                For Each Node As String In Servers
                    Try
                        ' The server icon is fetched only once, from the first server processed
                        ' (ServerPath prefix plus server name), and stored under the shared Server
                        ' key, so every later server node and row reuses that image.
                        If Not imgSource.Images.ContainsKey(DockitConstants.Server) Then
                            AddImage(DockitConstants.Server, GetIcon(DockitConstants.ServerPath & Node))
                        End If
                        If blnAddTree And chidFlag Then
                            SubDirectoryNode = New TreeNode(Node)
                            SubDirectoryNode.ImageKey = DockitConstants.Server
                            SubDirectoryNode.SelectedImageKey = DockitConstants.Server
                            SubDirectoryNode.Tag = ""
                            ' This placeholder child makes the server node expandable until its
                            ' shares are enumerated.
                            SubDirectoryNode.Nodes.Add(Nothing, DockitConstants.ClassShare, Image, Image)
                            count += 1
                            processStatusUpdater.OnProcessStatusUpdate(ProcessStatusUpdater.ServerProcessing & StringFormat.Quotes(Node) & ProcessStatusUpdater.Dot, CInt((count / totalCount) * 100))
                            SourceTreeView.Invoke(New AddNodeCallBack(AddressOf CurrentTreeNode.Nodes.Add), New Object() {SubDirectoryNode})
                        End If
                        If Not IsNothing(CurrentListView) Then
                            CurrentListView.Items.Add(Node, DockitConstants.Server).Tag = ""
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, DockitConstants.BYPASSINGERROR, ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, ex.Message)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Lists the file shares of the server named by CurrentTreeNode.Text after opening a login
        ''' session to it. Each share's Tag holds the share path that folder loading takes next.
        ''' </summary>
        Private Sub EnumerateShares(ByVal CurrentTreeNode As TreeNode, ByVal blnAddTree As Boolean, ByVal CurrentListView As ListView)
            Dim childFlag As Boolean = False
            Dim ServerNamespaceHandle As String = String.Empty
            Dim SubDirectoryNode As TreeNode
            Dim shares As New List(Of String)
            Dim Network As Windows.Application.Utility.Network
            Dim count As Integer = 0
            Dim totalCount As Integer = 0
            processStatusUpdater.OnProcessStatusUpdate(DockitConstants.ClassShare)
            Try
                Network = New Windows.Application.Utility.Network()
                Dim Server As String = DockitConstants.ServerPath & CurrentTreeNode.Text
                Dim UserName As String = ""
                Dim Password As String = ""
                Dim ErrorMesage As String = ""
                Dim ConnectionFlag As Boolean

                ' An empty user name and password are passed. ErrorMesage is passed along too and
                ' is written to the log in the Else branch if the session is refused.
                ConnectionFlag = Windows.Application.Utility.Network.CreateLoginSession(Server, UserName, Password, ErrorMesage, True)
                If CurrentTreeNode.GetNodeCount(False) = 0 Then
                    childFlag = True
                End If
                If Not IsNothing(CurrentListView) Then
                    CurrentListView.Items.Clear()
                    SetColHead(2, CurrentListView, False, True)
                End If
                ' Without a session no shares are listed, and the list view, when given, is left
                ' cleared.
                If ConnectionFlag Then
                    ' Only shares of the File type are requested.
                    shares = Network.GetSharesInServer(CurrentTreeNode.Text, Windows.Application.Utility.Network.ShareFolderType.File)
                    count = 0
                    totalCount = shares.Count
                    For Each Node As String In shares
                        Try
                            If Not imgSource.Images.ContainsKey(DockitConstants.Share) Then
                                ' As with servers, one icon is taken from the first share's path
                                ' and then reused for every share.
                                AddImage(DockitConstants.Share, GetIcon(String.Format(DockitConstants.ShareIcon, CurrentTreeNode.Text, Node)))
                            End If
                            If blnAddTree And childFlag Then
                                SubDirectoryNode = New TreeNode(Node)
                                SubDirectoryNode.ImageKey = DockitConstants.Share
                                SubDirectoryNode.SelectedImageKey = DockitConstants.Share
                                ' The path is built from the ShareIcon format with the server and
                                ' share names. It serves as Tag, tooltip and the list row's Tag,
                                ' so selecting either the node or the row yields a path to load.
                                SubDirectoryNode.Tag = String.Format(DockitConstants.ShareIcon, CurrentTreeNode.Text, Node)
                                SubDirectoryNode.ToolTipText = CStr(SubDirectoryNode.Tag)
                                SubDirectoryNode.Nodes.Add(Nothing, DockitConstants.ClassFolder, Image, Image)
                                count += 1
                                processStatusUpdater.OnProcessStatusUpdate(ProcessStatusUpdater.ShareProcessing & StringFormat.Quotes(Node) & ProcessStatusUpdater.Dot, CInt((count / totalCount) * 100))
                                SourceTreeView.Invoke(New AddNodeCallBack(AddressOf CurrentTreeNode.Nodes.Add), New Object() {SubDirectoryNode})
                            End If
                            If Not IsNothing(CurrentListView) Then
                                CurrentListView.Items.Add(Node, DockitConstants.Share).Tag = String.Format(DockitConstants.ShareIcon, CurrentTreeNode.Text, Node)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, ex.Message)
                        End Try
                    Next
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, DockitConstants.ConnectionerrorMessage, ErrorMesage)

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, ex.Message)
            Finally
                Network = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Loads the contents of Path under CurrentTreeNode and into the list view. The passes run
        ''' in order: library folders (shell view only), then subdirectories, then files. Each
        ''' item's failure is logged and skipped. Cancellation is enabled only during the
        ''' subdirectory and file loops and is checked after each item.
        ''' </summary>
        Private Sub LoadFilesAndFolders(ByVal Path As String, ByVal CurrentTreeNode As TreeNode, ByVal CurrentListView As ListView, ByVal blnAddTree As Boolean)
            Dim CurrentDirectory As DirectoryInfo
            Dim SubDirectories As String() = Nothing
            Dim Files As String() = Nothing
            Dim SubDirectoryNode As TreeNode
            Dim count As Integer = 0
            Dim TotalCount As Integer = 0
            Dim ProgressBarFlag As Boolean = True

            Try
                ' Cancellation stays off while the node is being cleared and prepared.
                processStatusUpdater.CanCancel = False
                ' ProgressBarFlag is always True at this point, so the node's existing children,
                ' including its placeholder, are cleared for every node except Favorites, whatever
                ' blnAddTree is.
                If (blnAddTree Or ProgressBarFlag) And CurrentTreeNode.Text <> DockitConstants.Favorites Then
                    SourceTreeView.Invoke(New ClearNodes(AddressOf CurrentTreeNode.Nodes.Clear))
                End If
                If Not IsNothing(CurrentListView) Then
                    SetColHead(4, CurrentListView, False, True)
                    CurrentListView.Items.Clear()
                End If

                ' A Dockit favorites node also gets its entries from GetAllDockitFavoriteNodes, in
                ' addition to the path listing below.
                If CurrentTreeNode.ImageKey.Equals(DockitConstants.DockitFavorites) Then
                    GetAllDockitFavoriteNodes(CurrentTreeNode, CurrentListView)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, ex.Message)
            End Try
            Try
                ' In the shell-style view, a node whose ImageKey lies under the user's Windows
                ' Libraries folder is filled with the folders its library contains.
                If IsShellType() AndAlso CurrentTreeNode.ImageKey.StartsWith(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "\Microsoft\Windows\Libraries")) Then
                    Dim Directories As Dictionary(Of String, Boolean) = GetLibraryFolderProperties(CurrentTreeNode.ImageKey)
                    For Each key As KeyValuePair(Of String, Boolean) In Directories
                        AddImage(key.Key, GetIcon(key.Key))
                        Dim Dir As New DirectoryInfo(key.Key)
                        Dim defaultFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)

                        ' Folders directly under the user profile get the User prefix. For
                        ' example, "<profile>\Documents" is labelled User plus "Documents".
                        If String.Equals(Dir.FullName, System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Dir.Name), StringComparison.InvariantCultureIgnoreCase) Then
                            SubDirectoryNode = New TreeNode(String.Concat(DockitConstants.User, Dir.Name))
                        ElseIf String.Equals(Dir.FullName, System.IO.Path.Combine(defaultFileName.Substring(0, defaultFileName.LastIndexOf("\")), Dir.Name), StringComparison.InvariantCultureIgnoreCase) Then
                            SubDirectoryNode = New TreeNode(String.Concat(DockitConstants.[Public], Dir.Name))
                        Else
                            SubDirectoryNode = New TreeNode(Dir.Name)
                        End If
                        SubDirectoryNode.ImageKey = key.Key
                        SubDirectoryNode.SelectedImageKey = key.Key
                        SubDirectoryNode.Tag = key.Key
                        ' This placeholder is keyed by the folder path and makes each library
                        ' folder expandable.
                        SubDirectoryNode.Nodes.Add(key.Key, DockitConstants.ClassFolder, Image, Image)
                        SourceTreeView.Invoke(New AddNodeCallBack(AddressOf CurrentTreeNode.Nodes.Add), New Object() {SubDirectoryNode})
                    Next
                    ' Clearing this flag stops the subdirectory pass from adding tree nodes, so a
                    ' library's tree children are only the folders added above. List view rows are
                    ' still added.
                    ProgressBarFlag = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageforGettingLibraries, ex.Message)
            End Try
            Try
                ' If enumeration throws, both arrays are set to Nothing and both passes are
                ' skipped. TotalCount is folders plus files, and count is shared by both passes so
                ' the percentage carries on from folders into files. With 3 folders and 5 files,
                ' the last folder shows 3 of 8 (38) and the last file shows 8 of 8 (100).
                SubDirectories = Importing.Model.IO.Directory.GetFolders(Path, System.IO.SearchOption.TopDirectoryOnly).ToArray
                Dim size As Long = 0
                Files = Importing.Model.IO.File.GetFiles(Path, size).ToArray
                count = 0
                TotalCount = CInt(CLng(Files.Length) + CLng(SubDirectories.Length))
            Catch ex As Exception
                count = 0
                TotalCount = 0
                SubDirectories = Nothing
                Files = Nothing
            End Try
            If Not SubDirectories Is Nothing Then
                Try
                    ' Cancellation is allowed from here on and is checked after each folder.
                    processStatusUpdater.CanCancel = True
                    For Each node As String In SubDirectories
                        Try
                            Dim blnGrand As Boolean = False
                            ' A path too long for DirectoryInfo sets blnGrand, so the list row is
                            ' built from GetFileProperties instead of the DirectoryInfo. Other
                            ' failures here are only logged.
                            Try
                                CurrentDirectory = New DirectoryInfo(node)
                                If CurrentDirectory.Parent Is Nothing Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, DockitConstants.PARENDDIRECTORY)
                                End If
                            Catch ex As System.IO.PathTooLongException
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, DockitConstants.ByPassing, node)
                                blnGrand = True
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageTitle, DockitConstants.ByPassing, node)
                            End Try
                            ' System directories are skipped entirely and appear in neither the
                            ' tree nor the list.
                            If Not Importing.Model.IO.Directory.IsSystemDirectory(node) Then
                                If ProgressBarFlag Then
                                    ' Folders under the user profile are handed to GetCurrentNode
                                    ' instead of being built here. Their icon is first registered
                                    ' under the folder path.
                                    If IsShellType() AndAlso node.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)) Then
                                        AddImage(node, GetIcon(node))
                                        GetCurrentNode(CurrentTreeNode, Importing.Model.IO.Directory.GetDirectoryName(node.TrimEnd("\"c)), node, node)
                                    ElseIf IsShellType() AndAlso node.StartsWith(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "\Microsoft\Windows\Libraries")) Then
                                        Try
                                            Dim sFiles As String() = System.IO.Directory.GetFiles(CurrentDirectory.FullName)
                                            For Each file As String In sFiles
                                                Dim fInfo As New System.IO.FileInfo(file)
                                                GetCurrentLibrayNode(fInfo, CurrentTreeNode, CurrentListView)
                                            Next
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, DockitConstants.LoadingDirectoryError, ex.Message)
                                        End Try
                                    Else
                                        AddImage(node, GetIcon(node))
                                        ' The label is the last path segment, found after trimming
                                        ' any trailing backslash. The image key, Tag, tooltip and
                                        ' placeholder all use the full path, so each folder can
                                        ' have its own icon and can be loaded later from its Tag.
                                        SubDirectoryNode = New TreeNode(Importing.Model.IO.Directory.GetDirectoryName(node.TrimEnd("\"c)))
                                        SubDirectoryNode.ImageKey = node
                                        SubDirectoryNode.SelectedImageKey = node
                                        SubDirectoryNode.Tag = node
                                        SubDirectoryNode.ToolTipText = node
                                        SubDirectoryNode.Nodes.Add(node, DockitConstants.ClassFolder, Image, Image)
                                        count += 1
                                        processStatusUpdater.OnProcessStatusUpdate(DockitConstants.SubdirectoryProcess, CInt(count / TotalCount * 100))
                                        SourceTreeView.Invoke(New AddNodeCallBack(AddressOf CurrentTreeNode.Nodes.Add), New Object() {SubDirectoryNode})
                                    End If
                                End If
                                ' List rows are added even when ProgressBarFlag has been cleared
                                ' and no tree node was made.
                                If Not IsNothing(CurrentListView) Then
                                    Try
                                        If blnGrand Then
                                            ' For an over-long path the row uses the generic
                                            ' ClassFolder image and takes its date from
                                            ' GetFileProperties.
                                            Dim li As ListViewItem = CurrentListView.Items.Add(Importing.Model.IO.Directory.GetDirectoryName(node.TrimEnd("\"c)), DockitConstants.ClassFolder)
                                            li.Tag = node

                                            Dim fp As New Importing.Model.IO.FileContentProperties
                                            fp = Importing.Model.IO.File.GetFileProperties(node)

                                            li.SubItems.AddRange(New String() {"", DockitConstants.ConstFolder, CStr(fp.LastWriteTime)})

                                        Else
                                            ' Otherwise the row's image key is the folder path
                                            ' itself.
                                            Dim d1 As ListViewItem = CurrentListView.Items.Add(CurrentDirectory.Name, node)
                                            d1.Tag = node
                                            ' Folder rows leave the size column empty, show the
                                            ' folder type label and use the last-write time.
                                            d1.SubItems.AddRange(New String() {"", DockitConstants.ConstFolder, CStr(CurrentDirectory.LastWriteTime)})
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, DockitConstants.ADDINGLISTVIEWITEM, ex.Message)
                                    End Try
                                End If
                            End If
                            CurrentDirectory = Nothing
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, ex.Message)
                        End Try
                        ' The cancel check runs even after a folder that failed, so a cancel
                        ' request is honoured at the next item.
                        If processStatusUpdater.IsCancelRequested Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, ex.Message)
                End Try
            End If
            ' Files go only into the list view, never into the tree, so this pass is skipped when
            ' no list view is given.
            If Not CurrentListView Is Nothing AndAlso Not Files Is Nothing Then
                Try
                    For Each node As String In Files
                        Try
                            Dim FileInformation As FileInfo
                            Dim NodeDirectory As DirectoryInfo
                            Try
                                FileInformation = New FileInfo(node)
                                NodeDirectory = FileInformation.Directory
                            Catch ex As Exception
                                ' Bypass
                            End Try
                            ' System files are skipped.
                            If Not Importing.Model.IO.File.IsSystemFile(node) Then
                                ' Files under the Libraries folder in the shell view go to the
                                ' string overload of GetCurrentLibrayNode instead of becoming
                                ' ordinary rows.
                                If IsShellType() AndAlso node.StartsWith(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "\Microsoft\Windows\Libraries")) Then
                                    GetCurrentLibrayNode(node, CurrentTreeNode, CurrentListView)
                                Else
                                    Dim key As String = Importing.Model.IO.File.Extention(node)
                                    Dim ifileSize As Long = Importing.Model.IO.File.GetFileLength(node)
                                    ' Files share one image per extension. .exe and .lnk files are
                                    ' keyed by their full path instead, so each gets its own icon.
                                    ' The lowercase comparison means ".EXE" also matches.
                                    If key.ToLower() = ".exe" Or key.ToLower() = ".lnk" Then
                                        key = node
                                    End If

                                    If Not imgSource.Images.ContainsKey(key) Then
                                        AddImage(key, GetIcon(node))
                                    End If

                                    count += 1
                                    ' Shares count and TotalCount with the folder pass, so the
                                    ' percentage continues from where folders left off.
                                    processStatusUpdater.OnProcessStatusUpdate(ProcessStatusUpdater.FileProcessing, CInt((count) / (TotalCount) * 100))

                                    Dim Li As ListViewItem = CurrentListView.Items.Add(Importing.Model.IO.File.Name(node, False), key)
                                    Li.Tag = node
                                    Dim FileProperties As New Importing.Model.IO.FileContentProperties
                                    FileProperties = Importing.Model.IO.File.GetFileProperties(node)
                                    Dim size As String
                                    ' The size is shown in units of 1024 bytes. For example, a
                                    ' 2048-byte file formats 2 with FloatingNumberFormat and then
                                    ' appends File_Size.
                                    size = Format(ifileSize / 1024, DockitConstants.FloatingNumberFormat) & DockitConstants.File_Size
                                    ' If the formatted number comes out empty, the string equals
                                    ' the suffix alone, and the less-than label is shown instead.
                                    size = CType(IIf(size = DockitConstants.File_Size, DockitConstants.LessthanOneByte_FileSize, size), String)
                                    ' File rows show the last-access time, while folder rows show
                                    ' the last-write time.
                                    Li.SubItems.AddRange(New String() {size, GetFileType(node), CStr(FileProperties.LastAccessTime)})
                                End If
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMessageforFile, ex.Message)
                        Finally
                        End Try
                        If processStatusUpdater.IsCancelRequested Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.LoadSubDirectoriesErrorMessageTitle, ex.Message)
                Finally
                    SubDirectories = Nothing
                    Files = Nothing
                End Try

            End If
            ' Cancellation is turned off again once both passes end, whether they finished or were
            ' cancelled.
            processStatusUpdater.CanCancel = False
        End Sub

        ''' <summary>
        ''' Sets up DestinationTreeView from the current web and the task's site settings, then
        ''' loads its domain view, selects it and expands its first node. Any failure is logged
        ''' under the destination error title.
        ''' </summary>
        Private Sub LoadDestination()
            Try

                ' Credentials come from the current web's RequestManager, or are cleared when no
                ' web is set.
                DestinationTreeView.NetworkCredentialsManager = If(_Web IsNot Nothing, _Web.RequestManager, Nothing)
                ' A trailing slash is trimmed so the stored URL has a consistent form.
                DestinationTreeView.SiteUrl = m_TaskSettings.Site.URL.Trim.TrimEnd("/"c)
                DestinationTreeView.SitePath = _Web

                ' When an admin centre URL is set, it replaces SiteUrl and also sets the domain
                ' view's admin URL and the user columns.
                If m_TaskSettings.Site.AdminCenterURL IsNot Nothing AndAlso Not String.IsNullOrEmpty(m_TaskSettings.Site.AdminCenterURL) Then
                    DestinationTreeView.SharepointDomainView.AdminCenterUrl = m_TaskSettings.Site.AdminCenterURL.Trim.TrimEnd("/"c)
                    DestinationTreeView.UserColumnCollection = m_TaskSettings.Site.Users.Columns
                    DestinationTreeView.SiteUrl = m_TaskSettings.Site.AdminCenterURL.Trim.TrimEnd("/"c)
                    DestinationTreeView.AdminCenterUrl = m_TaskSettings.Site.AdminCenterURL.Trim.TrimEnd("/"c)
                    DestinationTreeView.WebApplicationName = (m_TaskSettings.Site.AdminCenterURL.ToLower.Replace("http://", "").Replace("https://", "").Trim.TrimEnd("/"c))
                Else
                    ' Without an admin URL, the admin-related values are reset, so settings from
                    ' an earlier load do not remain.
                    DestinationTreeView.AdminCenterUrl = String.Empty
                    DestinationTreeView.UserColumnCollection.Clear()
                    DestinationTreeView.WebApplicationName = String.Empty
                End If
                ' Loading happens only after every property above is assigned, and expansion only
                ' after the load has created the nodes.
                DestinationTreeView.LoadDomainView()
                DestinationTreeView.Select()
                ExpandFirstNode(DestinationTreeView)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.DestinationCreationErrorTitle, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Expands the first root node when it is a SharepointWebModelNode. If the view has no
        ''' nodes, or the first node is of another type, the cast or index throws and the error is
        ''' logged, leaving the tree unexpanded.
        ''' </summary>
        Private Sub ExpandFirstNode(ByVal view As Repositories.Sharepoint.Management.Views.SharepointDomainView)
            If view IsNot Nothing Then
                Dim Site As Repositories.Sharepoint.Management.SharepointWebModelNode = Nothing
                Try
                    Site = CType(view.Nodes(0), Repositories.Sharepoint.Management.SharepointWebModelNode)
                    If Site IsNot Nothing Then
                        Site.Expand()
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMeassageTitle2, ex.Message)
                End Try
            End If
        End Sub

        Private Sub LoadDestination(ByVal CurrentTreeNode As TreeNode)
        End Sub

        ''' <summary>
        ''' Returns the shell's type description for Filename, or UnknownFileFormat if both shell
        ''' calls throw.
        ''' </summary>
        Public Function GetFileType(ByVal Filename As String) As String
            Dim shfi As SHFILEINFO1 = New SHFILEINFO1()
            Dim FileType As String = DockitConstants.UnknownFileFormat
            Try
                ' The display-name and type-name buffers are pre-filled with null characters,
                ' MAX_PATH and 80 characters long, before SHGetFileInfo writes into them.
                shfi.szDisplayName = New String(Chr(0), MAX_PATH)
                shfi.szTypeName = New String(Chr(0), 80)

                ' The return value is not checked. The result is read from szTypeName.
                Dim nRet As Int32 = SHGetFileInfo(Filename, FILE_ATTRIBUTE_NORMAL, shfi, Len(shfi), &H4410UI)
                FileType = shfi.szTypeName.ToString
            Catch ex As Exception
                ' On an exception, the structure is reset and the call is retried with attribute
                ' value 0 and a different flag set. If the retry also throws, the unknown-format
                ' text is returned and the error is logged.
                Try
                    shfi = Nothing
                    shfi.szDisplayName = New String(Chr(0), MAX_PATH)
                    shfi.szTypeName = New String(Chr(0), 80)
                    Dim nRet As Int32 = SHGetFileInfo(Filename, 0, shfi, Len(shfi), &H410UI)
                    FileType = shfi.szTypeName.ToString
                Catch ex1 As Exception
                    FileType = DockitConstants.UnknownFileFormat
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverityLevel.Middle, DockitConstants.ErrorMesageGetFileType, ex1.Message)
                End Try

            Finally
                shfi = Nothing
            End Try
            Return FileType
        End Function

    End Class

End Namespace
