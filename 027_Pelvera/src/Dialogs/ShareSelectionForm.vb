' Shows a tree of this computer's drives, network domains, servers and shares, and folders the
' user adds, then on OK walks every checked path and gathers NTFS account names into Owners, share
' account names into Shares and effective-rights strings into Permissions. Every tree load and
' scan goes through RunTask, which starts a fresh BackgroundTask with a key string and an
' argument; ScanTask_BackgroundTaskCompleted then dispatches on that key to LoadNode, the scan
' routines or GetCheckedPaths. Children load lazily: a node first gets one placeholder child with
' image key Strings2.cyy, and SelectNode removes it and sets loadChildren so the loaders add real
' nodes. Nothing loads until Shown has set isShown.
Imports App.Wizard
Imports LoggerProvider

Namespace Dialogs
Public Class ShareSelectionForm

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' The loaders pass these delegates to SourceTreeView.Invoke so that node collections change on
    ''' the thread that owns the tree. AddNodeDelegate matches TreeNodeCollection.Add(TreeNode),
    ''' which returns the new node's index.
    ''' </summary>
    Private Delegate Sub ClearNodesDelegate()
    Private Delegate Function AddNodeDelegate(ByVal node As TreeNode) As Integer

    Private Delegate Sub RefreshDelegate()

#End Region
    ''' <summary>
    ''' bLocalOnly picks the scan style. In local mode OptionPanel is shown so its radios choose the
    ''' permission mode, and ScanPath reads NTFS and share names through ReadItemPermissions.
    ''' Otherwise ScanPath gathers rights strings through ReadLocalPermissions. The title is the
    ''' same in both cases and only the banner text differs.
    ''' </summary>
    Sub New(Optional ByVal bLocalOnly As Boolean = False, Optional ByVal bAllSharepointDomain As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.localOnly = bLocalOnly
        Me.allSharePointDomain = bAllSharepointDomain

        If bLocalOnly = True Then
            Me.Text = (Strings2.dph())
            Me.BannerLabel.Text = (Strings2.dpi())
            OptionPanel.Visible = True
        Else
            Me.Text = (Strings2.dph())
            Me.BannerLabel.Text = (Strings2.dpj())
            OptionPanel.Visible = False
        End If

        ShareToolStrip.Visible = True

    End Sub
    ''' <summary>
    ''' One reader serves every permission read: account names, share checks, share permissions and
    ''' effective rights.
    ''' </summary>
    Private permissionReader As New ApplicationHost.AclReader
    ''' <summary>
    ''' Passed to IsPathShared and ReadSharePermissions. It starts as an empty NetworkCredential,
    ''' CurrentContextItem resets it to one, and DifferentContextItem replaces it with the dialog's
    ''' credential.
    ''' </summary>
    Private credential As New System.Net.NetworkCredential
    ''' <summary>
    ''' The three result lists are filled only through Contains checks, so each holds distinct
    ''' strings. This form never clears them, so a second OK press adds to what an earlier one
    ''' gathered.
    ''' </summary>
    Private ownerList As New System.Collections.Generic.List(Of String)
    Private shareList As New System.Collections.Generic.List(Of String)
    Private permissionList As New System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' Filled by the Strings2.dpe task from GetCheckedPaths, then read by cmdOK_Click.
    ''' </summary>
    Private selectedPaths As New System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' Standard shell and Win32 values used by GetIcon and GetFileTypeName. MAX_PATH also fixes the
    ''' DisplayName buffer size in ShellFileInfo.
    ''' </summary>
    Const SHGFI_ICON As Integer = 256
    Const SHGFI_SMALLICON As Integer = 1
    Const FILE_ATTRIBUTE_NORMAL As Integer = 128
    Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' Set True by SelectNode only when it has just removed a placeholder child. LoadNode copies it
    ''' as its permission to add nodes.
    ''' </summary>
    Private loadChildren As Boolean = False
    ''' <summary>
    ''' SelectNode does nothing while this is False, so tree events raised before the form is shown
    ''' start no tasks.
    ''' </summary>
    Private isShown As Boolean = False
    Private progressValue As Integer
    Private progressTotal As Integer
    Private progressStep As Integer
    Private storedCredentials As System.Net.ICredentials
    ''' <summary>
    ''' Replaced on every RunTask call and set back to Nothing afterwards. Because the field is
    ''' WithEvents, each new task's completion event reaches the Handles method below. That handler
    ''' and the loaders call methods on this field, so they rely on the completion event being
    ''' raised before RunProcess returns.
    ''' </summary>
    Private WithEvents ScanTask As WizardViews.BackgroundTask
    Private localOnly As Boolean
    Private allSharePointDomain As Boolean
    ''' <summary>
    ''' Reset at the start of cmdOK_Click and set only by the Strings2.dne branch of the completion
    ''' handler. It decides whether OK closes the dialog.
    ''' </summary>
    Private scanFailed As Boolean = False
    ''' <summary>
    ''' These properties return the live lists, not copies. Assigning a new list redirects all later
    ''' scans, because ReadItemPermissions adds through Owners and Shares and, in mode 2, directly
    ''' to ownerList.
    ''' </summary>
    Public Property Owners() As List(Of String)
        Get
            Return ownerList
        End Get
        Set(ByVal Value As List(Of String))
            ownerList = Value
        End Set
    End Property
    Public Property Shares() As List(Of String)
        Get
            Return shareList
        End Get
        Set(ByVal Value As List(Of String))
            shareList = Value
        End Set
    End Property

    Public Property Permissions() As List(Of String)
        Get
            Return permissionList
        End Get
        Set(ByVal value As List(Of String))
            permissionList = value
        End Set
    End Property
    ''' <summary>
    ''' Runs in two phases. The first task collects the checked node tags. Then one Strings2.dne
    ''' task runs per path, carrying a mode number that ReadItemPermissions interprets: 1 reads
    ''' owners and shares, 2 reads owners only, and any other value reads shares only.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.scanFailed = False
            Me.RunTask(Nothing, Strings2.dpe)
            ' An empty list means nothing was checked. Setting DialogResult to None keeps the
            ' dialog open so the user can check something.
            If Me.selectedPaths Is Nothing OrElse Me.selectedPaths.Count = 0 Then
                System.Windows.Forms.MessageBox.Show(Strings2.dpf, Strings2.dpg, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Return
            End If
            For Each srcPath As String In Me.selectedPaths
                ' Only local mode honours the radios. For example, with ShareRadio checked each
                ' path is sent as {path, 3}. Remote mode always sends 1, which ScanPath ignores
                ' for directories, but a checked file is still passed to ReadItemPermissions by
                ' the dne branch.
                If Me.localOnly Then
                    If NtfsRadio.Checked Then
                        Me.RunTask(New Object() {srcPath, 2}, Strings2.dne)
                    ElseIf ShareRadio.Checked Then
                        Me.RunTask(New Object() {srcPath, 3}, Strings2.dne)
                    Else
                        Me.RunTask(New Object() {srcPath, 1}, Strings2.dne)
                    End If
                Else
                    Me.RunTask(New Object() {srcPath, 1}, Strings2.dne)
                End If
            Next
            ' Only exceptions that escape ReadItemPermissions or ScanPath set scanFailed. Errors
            ' that those methods catch themselves still let the dialog close with OK.
            If Me.scanFailed Then
                Me.DialogResult = Windows.Forms.DialogResult.None
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The Case keys match the second argument callers give RunTask. ProcessStartInfo is cast to what those
    ''' callers pass first: a TreeNode for Ф, and a path-and-mode Object array for dne.
    ''' </summary>
    Private Sub ScanTask_BackgroundTaskCompleted(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles ScanTask.BackgroundTaskCompleted
        ' Strings2.dnf has the same argument shape as dne. It differs in that files go to
        ' ReadLocalPermissions and that errors are swallowed without setting scanFailed.
        Select Case e.ProcessName
            Case Strings2.Ф
                Me.LoadNode(CType(e.ProcessStartInfo, TreeNode))
            Case Strings2.dne
                ' ProcessStartInfo is indexed late-bound as an Object array {path, mode}. The mode
                ' goes through ToString and Integer.Parse, so a boxed Integer or a numeric string
                ' both work.
                Dim folderPath As String = e.ProcessStartInfo()(0).ToString
                Dim isShared As Integer = Integer.Parse(e.ProcessStartInfo()(1).ToString)
                Try
                    ' The file test comes first. A path that is neither an existing file nor an
                    ' existing directory, such as an empty root Tag, is silently skipped.
                    If System.IO.File.Exists(folderPath) Then
                        Me.ReadItemPermissions(folderPath, isShared)
                    ElseIf System.IO.Directory.Exists(folderPath) Then
                        Me.ScanPath(folderPath, isShared)
                    End If
                Catch ex As Exception
                    Me.scanFailed = True
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dax, ex.Message)
                    System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Finally
                End Try
            Case Strings2.dnf
                Dim localpath As String = e.ProcessStartInfo()(0).ToString
                Dim isShared As Integer = Integer.Parse(e.ProcessStartInfo()(1).ToString)
                Try
                    If System.IO.File.Exists(localpath) Then
                        Me.ReadLocalPermissions(localpath)
                    ElseIf System.IO.Directory.Exists(localpath) Then
                        Me.ScanPath(localpath, isShared)
                    End If
                Catch ex As Exception
                Finally
                End Try
            Case Strings2.dpe
                ' The marquee style is used while the tree is walked, since no total count is
                ' known for a progress bar.
                Me.ScanTask.SetMarqueeStyle(True)
                selectedPaths = Me.GetCheckedPaths(SourceTreeView.Nodes)
                Me.ScanTask.SetMarqueeStyle(False)
        End Select
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first. It reads permissions for the directory itself, then recurses
    ''' into each non-system subdirectory, then reads each non-system file. idunnoGod is forwarded
    ''' unchanged as the mode for ReadItemPermissions. If the first read or the listing throws, the
    ''' Catch below clears dirs and files, so that directory's contents are not walked.
    ''' </summary>
    Private Sub ScanPath(ByVal itemPath As String, Optional ByVal idunnoGod As Integer = 1)
        Dim dirs() As String = Nothing
        Dim files() As String = Nothing
        Dim allItemToMigrate As Integer = 0
        Dim totalItemToMigrate As Integer = 0
        Me.ScanTask.__nf0af8cc65dc0498c2851cd99(False)
        Try
            If Me.localOnly Then
                Me.ReadItemPermissions(itemPath, idunnoGod)
            Else
                Me.ReadLocalPermissions(itemPath)
            End If

            dirs = System.IO.Directory.GetDirectories(itemPath)
            files = System.IO.Directory.GetFiles(itemPath)
            allItemToMigrate = 0
            ' Progress is per level. The counter is local, covers both loops and restarts in each
            ' recursive call. For example, 3 subdirectories and 2 files give a total of 5: after
            ' the second subdirectory the status shows 2/5*100 = 40, and after the first file it
            ' shows 80.
            totalItemToMigrate = files.Length + dirs.Length
        Catch ex As Exception
            allItemToMigrate = 0
            totalItemToMigrate = 0
            dirs = Nothing
            files = Nothing
        End Try

        If dirs IsNot Nothing Then

            Try
                Me.ScanTask.__nf0af8cc65dc0498c2851cd99(True)
                For Each folderPath As String In dirs
                    Try
                        Dim childDirInfo As New System.IO.DirectoryInfo(folderPath)
                        ' Items flagged System are neither scanned nor counted, so progress can
                        ' stop short of 100. For example, 4 subdirectories with one System and no
                        ' files end at 3/4*100 = 75.
                        If (childDirInfo.Attributes And IO.FileAttributes.System) = 0 Then
                            Me.ScanPath(folderPath, idunnoGod)

                            allItemToMigrate += 1
                            Me.ScanTask.ShowStatusText(Strings2.dmv, (allItemToMigrate / totalItemToMigrate * 100))
                        End If
                        childDirInfo = Nothing
                    Catch ex As Exception
                        ' Errors on one child are logged and the loop moves on, so a single
                        ' unreadable folder does not stop its siblings.
                        LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dax, ex.Message)
                    End Try

                    ' Cancel is checked after each item. Exit For leaves only this level's loop;
                    ' the file loop below and the callers check again on their own.
                    If Me.ScanTask.CancelRequested() Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dax, ex.Message)
            End Try
        End If

        Try
            Me.ScanTask.__nf0af8cc65dc0498c2851cd99(True)
            For Each filepath As String In files
                Dim newinfo As System.IO.FileInfo
                Try
                    newinfo = New System.IO.FileInfo(filepath)
                    If (newinfo.Attributes And IO.FileAttributes.System) = 0 Then
                        If Me.localOnly Then
                            Me.ReadItemPermissions(filepath, idunnoGod)
                        Else
                            Me.ReadLocalPermissions(filepath)
                        End If

                        allItemToMigrate += 1
                        Me.ScanTask.ShowStatusText(Strings2.dmw, (allItemToMigrate / totalItemToMigrate * 100))
                    End If

                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dbc, ex.Message)
                Finally
                    newinfo = Nothing
                End Try
                If Me.ScanTask.CancelRequested() Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dax, ex.Message)
        Finally
            dirs = Nothing
            files = Nothing
        End Try
        Me.ScanTask.__nf0af8cc65dc0498c2851cd99(False)

    End Sub
    ''' <summary>
    ''' itemUsername holds the server name that ResolveServerName derives from the path. It is used
    ''' both to resolve SIDs to account names and to query share permissions. IsPathShared runs
    ''' outside the Try, so its exceptions reach the caller, where the dne branch sets scanFailed.
    ''' It also fills realsharepath by reference for ReadSharePermissions.
    ''' </summary>
    Private Sub ReadItemPermissions(ByVal filepath As String, ByVal IsShared As Integer)
        Dim itemUsername As String = String.Empty
        Dim realsharepath As String = String.Empty
        itemUsername = permissionReader.ResolveServerName(filepath)
        Dim issucess As Boolean = permissionReader.IsPathShared(filepath, itemUsername, Me.credential, realsharepath)
        Try
            If IsShared = 1 Then
                For Each rule As System.Security.AccessControl.FileSystemAccessRule In permissionReader.GetAccessRules(filepath)
                    Dim NTFSUsername As String
                    ' The cast requires every rule from GetAccessRules to carry a
                    ' SecurityIdentifier. An NTAccount reference throws InvalidCastException,
                    ' which the Catch below turns into a message box.
                    NTFSUsername = permissionReader.ResolveAccountName(itemUsername, CType(rule.IdentityReference, System.Security.Principal.SecurityIdentifier))
                    ' The Contains check keeps Owners distinct when many items grant the same
                    ' account.
                    If Not Me.Owners.Contains(NTFSUsername) Then
                        Me.Owners.Add(NTFSUsername)
                    End If
                Next
                ' Share names are read only when IsPathShared returned True.
                ' Otherwise mode 1 yields NTFS owners alone.
                If issucess Then
                    Dim shareUsername As String = String.Empty
                    ' Only the keys of the returned collection, the account names, are kept.
                    For Each usern As String In permissionReader.ReadSharePermissions(itemUsername, realsharepath, Me.credential, shareUsername).Keys
                        If Not Me.Shares.Contains(usern) Then
                            Me.Shares.Add(usern)
                        End If
                    Next
                End If
            ElseIf IsShared = 2 Then
                For Each rule As System.Security.AccessControl.FileSystemAccessRule In permissionReader.GetAccessRules(filepath)
                    Dim NTFSUsername As String
                    NTFSUsername = permissionReader.ResolveAccountName(itemUsername, CType(rule.IdentityReference, System.Security.Principal.SecurityIdentifier))
                    If Not Me.ownerList.Contains(NTFSUsername) Then
                        Me.ownerList.Add(NTFSUsername)
                    End If
                Next
            Else
                If issucess Then
                    Dim shareUsername As String = String.Empty
                    For Each usern As String In permissionReader.ReadSharePermissions(itemUsername, realsharepath, Me.credential, shareUsername).Keys
                        If Not Me.Shares.Contains(usern) Then
                            Me.Shares.Add(usern)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors inside the Try are shown as an information box and swallowed, so the scan
            ' continues and scanFailed stays False.
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Stores rights, not account names. For each access rule it asks for the effective rights of
    ''' that rule's identity and adds the enum's text. For example, two rules that both yield
    ''' FullControl produce one "FullControl" entry, while combined flags give comma-joined text.
    ''' GetAccessRules is not wrapped here, so its exceptions go to ScanPath's Try blocks.
    ''' </summary>
    Private Sub ReadLocalPermissions(ByVal localpath As String)
        For Each rule As System.Security.AccessControl.FileSystemAccessRule In permissionReader.GetAccessRules(localpath)
            Dim accessright As System.Security.AccessControl.FileSystemRights = permissionReader.ReadEffectiveRights(localpath, "", rule.IdentityReference.Value.ToString)
            If Not Me.permissionList.Contains(accessright.ToString) Then
                Me.permissionList.Add(accessright.ToString)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns to an empty credential. The button caption is read late-bound from sender's
    ''' ToolTipText, so sender must be a menu item that has that property.
    ''' </summary>
    Private Sub CurrentContextItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentContextItem.Click
        credential = New System.Net.NetworkCredential
        CredentialButton.Text = sender.ToolTipText
    End Sub

    Private Sub DifferentContextItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DifferentContextItem.Click
        ' The credential and caption change only when the dialog returns OK; cancelling keeps the
        ' previous context.
        Dim defaultCred As New CredentialDialog(False)
        If defaultCred.ShowDialog() = Windows.Forms.DialogResult.OK Then
            credential = defaultCred.Kvmqi
            CredentialButton.Text = defaultCred.gim
        End If
    End Sub
    ''' <summary>
    ''' Pre-order recursion over the whole tree. A checked parent and a checked child are both
    ''' listed, so a folder and its subfolder can each be scanned, and duplicates are kept. Root
    ''' nodes carry an empty Tag, which the dne branch skips because neither File.Exists nor
    ''' Directory.Exists accepts it.
    ''' </summary>
    Private Function GetCheckedPaths(ByVal node As TreeNodeCollection) As List(Of String)
        Dim objColl As New List(Of String)
        For Each objNode As TreeNode In node
            If objNode.Checked Then
                objColl.Add(CStr(objNode.Tag))
            End If
            objColl.AddRange(Me.GetCheckedPaths(objNode.Nodes))
        Next
        Return objColl
    End Function
    Private Sub SourcePathBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourcePathBox.TextChanged
        ' A whitespace-only path keeps AddButton disabled.
        AddButton.Enabled = Not String.IsNullOrEmpty(SourcePathBox.Text.Trim)
    End Sub

    ''' <summary>
    ''' Chooses the loader from the node's ImageKey, which the loaders themselves assign: the
    ''' computer root loads drives, the network root loads domains, a node keyed Strings2.dbr loads
    ''' servers, and one keyed Strings2.dbm loads shares. The folder root keyed Strings2.cyc loads
    ''' nothing. Shares, folders and added folders fall to Case Else.
    ''' </summary>
    Private Sub LoadNode(ByVal node As TreeNode)

        Dim bCancelTreeLoading As Boolean = False
        ' Despite its name, True here means the loaders may add nodes.
        bCancelTreeLoading = loadChildren

        Select Case node.ImageKey
            Case Strings2.dcc
                Me.LoadDrives(node, bCancelTreeLoading)
            Case Strings2.dcd
                Me.LoadDomains(node, bCancelTreeLoading)
            Case Strings2.cyc

            Case Strings2.dbr
                Me.LoadServers(node, bCancelTreeLoading)
            Case Strings2.dbm
                Me.LoadShares(node, bCancelTreeLoading)

            Case Strings2.czt, Strings2.czu, Strings2.czv, Strings2.czw, Strings2.czx
                ' Drive nodes carry DriveInfo.Name in Tag. A drive that is not ready, for example
                ' an empty optical drive, gets a warning instead of a load.
                Dim drObj As New IO.DriveInfo(node.Tag)
                If drObj.IsReady = True Then
                    Me.LoadFolders(drObj.Name, node, bCancelTreeLoading)
                Else
                    MessageBox.Show(String.Format(Strings2.dce, node.Tag), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case Else
                ' The path is rebuilt from FullPath, which begins with the root node's text:
                ' Strings2.czq under the computer root and Strings2.czr under the network root.
                ' Under the network root the leading part is replaced with Strings2.czc and the
                ' text from the first Strings2.cqn onward.
                Dim path As String = node.FullPath
                If path.StartsWith(Strings2.czq) Then
                    path = path.Substring(Strings2.cza.Length)
                ElseIf path.StartsWith(Strings2.czr) Then
                    path = path.Substring(Strings2.czb.Length)
                    path = Strings2.czc & path.Substring(path.IndexOf(Strings2.cqn))
                ElseIf path.StartsWith(Strings2.daw) Then
                    ' Added folders have no placeholder child, so loadChildren stays False for
                    ' them. The node-count test lets their first selection still load children.
                    path = CStr(node.Tag)
                    bCancelTreeLoading = bCancelTreeLoading OrElse node.GetNodeCount(False) = 0
                End If
                Me.LoadFolders(path, node, bCancelTreeLoading)
        End Select
    End Sub
    ''' <summary>
    ''' A missing icon falls back to the system Application icon, so every key used as an ImageKey
    ''' still has an image. Failures are logged rather than thrown.
    ''' </summary>
    Private Sub AddIcon(ByVal sType As String, ByVal oIcon As System.Drawing.Icon)
        Try
            If oIcon IsNot Nothing Then
                Me.IconImages.Images.Add(sType, oIcon)
            Else
                Me.IconImages.Images.Add(sType, System.Drawing.SystemIcons.Application)
            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dcj, sType, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Icon.FromHandle does not take ownership of the shell's handle, so the icon is cloned before
    ''' DestroyIcon frees the handle, and the returned clone stays valid. Any exception leaves
    ''' Nothing, which AddIcon replaces with the Application icon.
    ''' </summary>
    Private Function GetIcon(ByVal sPath As String) As System.Drawing.Icon
        Dim SHITEM As IntPtr
        Dim SHFI As ShellFileInfo
        Dim fileIcon As System.Drawing.Icon

        Try
            SHITEM = CType(SHGetFileInfoA(sPath, FILE_ATTRIBUTE_NORMAL, SHFI, _
            System.Runtime.InteropServices.Marshal.SizeOf(SHFI), _
            SHGFI_ICON Or SHGFI_SMALLICON Or DirectoryAttribute), IntPtr)

            fileIcon = System.Drawing.Icon.FromHandle(CType(SHFI.IconHandle, IntPtr))
            fileIcon = CType(fileIcon.Clone(), System.Drawing.Icon)
            DestroyIcon(CType(SHFI.IconHandle, IntPtr))
        Catch ex As Exception
            fileIcon = Nothing
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dal, ex.Message)
        Finally
            SHITEM = Nothing
            SHFI = Nothing
        End Try

        Return fileIcon
    End Function
    ''' <summary>
    ''' Both strings are pre-filled to the exact fixed sizes that ShellFileInfo marshals, 260 and 80
    ''' characters. On any exception the result falls back to Strings2.czt.
    ''' </summary>
    Public Function GetFileTypeName(ByVal sPath As String) As String
        Dim SHITEM As Integer
        Dim SHFI As ShellFileInfo
        Dim sFileType As String = Strings2.czt

        Try
            SHFI.DisplayName = New String(Chr(0), MAX_PATH)
            SHFI.TypeName = New String(Chr(0), 80)

            SHITEM = SHGetFileInfoA(sPath, FILE_ATTRIBUTE_NORMAL, SHFI, _
            Len(SHFI), EncryptedAttribute Or ReparsePointAttribute Or DirectoryAttribute)
            sFileType = SHFI.TypeName.ToString()
        Catch ex As Exception
            sFileType = Strings2.czt
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dak, ex.Message)
        Finally
            SHITEM = Nothing
            SHFI = Nothing
        End Try

        Return sFileType

    End Function

    Private Sub LoadDrives(ByVal node As TreeNode, ByVal bCancelLoading As Boolean)
        Dim blnLoad As Boolean = False
        Dim cNode As TreeNode
        Dim allDrives() As System.IO.DriveInfo
        Dim sFullPath As String = ""
        Dim sDriveType As String = ""
        ' blnLoad is True only when the node has no children left, which means SelectNode has just
        ' removed the placeholder. Together with bCancelLoading this keeps repeated selects and
        ' expands from adding drives twice. Icons are still cached for each drive type even when
        ' no node is added.
        Me.ScanTask.ShowStatusText(Strings2.dbv)
        If node.GetNodeCount(False) = 0 Then
            blnLoad = True
        End If
        Try
            allDrives = System.IO.DriveInfo.GetDrives
            For Each driveObj As IO.DriveInfo In allDrives
                Try
                    Select Case driveObj.DriveType
                        Case IO.DriveType.Unknown, IO.DriveType.NoRootDirectory
                            sDriveType = Strings2.czt
                        Case IO.DriveType.Removable
                            sDriveType = Strings2.czu
                        Case IO.DriveType.Fixed
                            sDriveType = Strings2.czv
                        Case IO.DriveType.Network
                            sDriveType = Strings2.czw
                        Case IO.DriveType.CDRom
                            sDriveType = Strings2.czx
                        Case IO.DriveType.Ram
                            sDriveType = Strings2.dbw
                    End Select
                    sFullPath = driveObj.Name
                    ' One icon per drive type, fetched from the first drive of that type.
                    If Not Me.IconImages.Images.ContainsKey(sDriveType) Then
                        Me.AddIcon(sDriveType, Me.GetIcon(sFullPath))
                    End If
                    ' Only the display text loses the trailing Strings2.cqn; Tag keeps the full
                    ' DriveInfo.Name for the DriveInfo lookup in LoadNode.
                    If sFullPath.EndsWith(Strings2.cqn) Then
                        sFullPath = sFullPath.Substring(0, sFullPath.Length - 1)
                    End If
                    If bCancelLoading And blnLoad Then
                        cNode = New TreeNode(sFullPath)
                        cNode.ImageKey = sDriveType
                        cNode.SelectedImageKey = sDriveType
                        cNode.Tag = driveObj.Name
                        ' The placeholder child gives the node an expander and is what SelectNode
                        ' looks for to trigger the first load.
                        cNode.Nodes.Add(Nothing, Strings2.dbg, Strings2.cyy, Strings2.cyy)
                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf node.Nodes.Add), New Object() {cNode})
                    End If
                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dca, ex.Message)
                End Try
            Next
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dcb, ex.Message)
        Finally
            allDrives = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' GetDomains returns 0 on success; any other code is logged along with the code. Domain nodes
    ''' get ImageKey Strings2.dbr, which LoadNode routes to LoadServers.
    ''' </summary>
    Private Sub LoadDomains(ByVal node As TreeNode, ByVal bCancelLoading As Boolean)
        Dim blnLoad As Boolean = False
        Dim objNet As Pelvera.Utilities.Network
        Dim domainArr() As String = New String(-1) {}
        Dim intRes As Long = 0
        Dim itemCount As Integer = 0
        Dim totalItemCount As Integer = 0
        Dim cNode As TreeNode
        Me.ScanTask.ShowStatusText(Strings2.dbq)
        If node.GetNodeCount(False) = 0 Then
            blnLoad = True
        End If

        Try
            objNet = New Pelvera.Utilities.Network
            intRes = objNet.GetDomains(domainArr)

            If intRes = 0 Then
                itemCount = 0
                totalItemCount = domainArr.Length
                For Each domainName As String In domainArr
                    Try
                        If bCancelLoading And blnLoad Then
                            cNode = New TreeNode(domainName)
                            cNode.ImageKey = Strings2.dbr
                            cNode.SelectedImageKey = Strings2.dbr
                            cNode.Tag = ""
                            cNode.Nodes.Add(Nothing, Strings2.dbl, Strings2.cyy, Strings2.cyy)
                            itemCount += 1
                            ' The VB / operator divides as floating point, so with 4 domains the
                            ' status reads 25, 50, 75 and 100 rather than 0.
                            Me.ScanTask.ShowStatusText(Strings2.dbs & TextUtilities.FilterQuoter.Quotes(domainName) & Strings2.csv, (itemCount / totalItemCount * 100))
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf node.Nodes.Add), New Object() {cNode})

                        End If
                    Catch ex As Exception
                        LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbt, Strings2.dbu, ex.Message)
                    End Try
                Next
            Else
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbt, Strings2.dbk, intRes)
            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbt, ex.Message)
        Finally
            objNet = Nothing
            domainArr = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' The domain is passed as the node's display text. Server nodes get ImageKey Strings2.dbm,
    ''' which LoadNode routes to LoadShares, and a placeholder child.
    ''' </summary>
    Private Sub LoadServers(ByVal node As TreeNode, ByVal bCancelLoading As Boolean)
        Dim blnLoad As Boolean = False
        Dim objNet As Pelvera.Utilities.Network
        Dim intTotalServerItems As Integer
        Dim serverArray As String() = New String() {}
        Dim intRes As Integer
        Dim intTotalItems As Integer = 0
        Dim cNode As TreeNode

        Me.ScanTask.ShowStatusText(Strings2.dbl)
        If node.GetNodeCount(False) = 0 Then
            blnLoad = True
        End If

        Try
            objNet = New Pelvera.Utilities.Network
            intRes = objNet.GetServersInDomain(node.Text, serverArray)
            If intRes = 0 Then
                intTotalItems = 0
                intTotalServerItems = serverArray.Length
                For Each servername As String In serverArray
                    Try
                        If Not Me.IconImages.Images.ContainsKey(Strings2.dbm) Then
                            Me.AddIcon(Strings2.dbm, Me.GetIcon(Strings2.czc & servername))
                        End If

                        If bCancelLoading And blnLoad Then
                            cNode = New TreeNode(servername)
                            cNode.ImageKey = Strings2.dbm
                            cNode.SelectedImageKey = Strings2.dbm
                            cNode.Tag = ""
                            cNode.Nodes.Add(Nothing, Strings2.dbd, Strings2.cyy, Strings2.cyy)
                            intTotalItems = intTotalItems + 1
                            Me.ScanTask.ShowStatusText(Strings2.dbn & TextUtilities.FilterQuoter.Quotes(servername) & Strings2.csv, intTotalItems / intTotalServerItems * 100)
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf node.Nodes.Add), New Object() {cNode})
                        End If
                    Catch ex As Exception
                        LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbo, Strings2.dbp, ex.Message)
                    End Try
                Next
            Else
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbo, Strings2.dbk, intRes)
            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbo, ex.Message)
        Finally
            objNet = Nothing
            serverArray = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Lists the disk shares of the server named by the node text. Each share node's Tag is built
    ''' from Strings2.dbf with server and share name; that Tag is what GetCheckedPaths returns when
    ''' the share is checked. Share nodes fall to LoadNode's Case Else, which derives the folder
    ''' path from FullPath.
    ''' </summary>
    Private Sub LoadShares(ByVal node As TreeNode, ByVal bCancelLoading As Boolean)
        Dim blnLoad As Boolean = False
        Dim objNet As Pelvera.Utilities.Network
        Dim intTotalServerItems As Integer
        Dim serverArray As String() = New String() {}
        Dim intRes As Integer
        Dim intTotalItems As Integer = 0
        Dim cNode As TreeNode

        Me.ScanTask.ShowStatusText(Strings2.dbd)
        If node.GetNodeCount(False) = 0 Then
            blnLoad = True
        End If

        Try
            objNet = New Pelvera.Utilities.Network

            intRes = objNet.GetSharesInServer(node.Text, Pelvera.Utilities.Network.ShareFolderType.ShareDisk, serverArray)
            If intRes = 0 Then
                intTotalItems = 0
                intTotalServerItems = serverArray.Length
                For Each Sharename As String In serverArray
                    Try
                        If Not Me.IconImages.Images.ContainsKey(Strings2.dbe) Then
                            Me.AddIcon(Strings2.dbe, Me.GetIcon(String.Format(Strings2.dbf, node.Text, Sharename)))
                        End If
                        If bCancelLoading And blnLoad Then
                            cNode = New TreeNode(Sharename)
                            cNode.ImageKey = Strings2.dbe
                            cNode.SelectedImageKey = Strings2.dbe
                            cNode.Tag = String.Format(Strings2.dbf, node.Text, Sharename)
                            cNode.Nodes.Add(Nothing, Strings2.dbg, Strings2.cyy, Strings2.cyy)
                            intTotalItems = intTotalItems + 1
                            Me.ScanTask.ShowStatusText(Strings2.dbh & TextUtilities.FilterQuoter.Quotes(Sharename) & Strings2.csv, intTotalItems / intTotalServerItems * 100)
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf node.Nodes.Add), New Object() {cNode})
                        End If
                    Catch ex As Exception
                        LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbi, ex.Message)
                    End Try
                Next
            Else
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbj, Strings2.dbk, intRes)
            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dbj, ex.Message)
        Finally
            objNet = Nothing
            serverArray = Nothing
        End Try
    End Sub
    Private Sub LoadFolders(ByVal dirPath As String, ByVal node As TreeNode, ByVal bCancelLoading As Boolean)
        Dim dirs() As String = Nothing
        Dim files() As String = Nothing
        Dim cNode As TreeNode
        Dim allItemtoMigrate As Integer = 0
        Dim totalItemToMigrate As Integer = 0

        Try
            Me.ScanTask.__nf0af8cc65dc0498c2851cd99(False)

            ' The folder root itself, matched by its text Strings2.daw, is never cleared. For
            ' other nodes the existing children are cleared before reloading, which removes any
            ' leftovers before the fresh list is added.
            bCancelLoading = bCancelLoading And (node.Text <> Strings2.daw)
            If bCancelLoading Then
                SourceTreeView.Invoke(New ClearNodesDelegate(AddressOf node.Nodes.Clear))
            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dax, ex.Message)
        End Try
        Try

            dirs = System.IO.Directory.GetDirectories(dirPath)
            files = System.IO.Directory.GetFiles(dirPath)
            allItemtoMigrate = 0
            ' Only directories become nodes and only they are counted; files are listed but not
            ' shown.
            totalItemToMigrate = dirs.Length
        Catch ex As Exception
            allItemtoMigrate = 0
            totalItemToMigrate = 0
            dirs = Nothing
            files = Nothing
        End Try

        If dirs IsNot Nothing Then
            Try

                Me.ScanTask.__nf0af8cc65dc0498c2851cd99(True)

                For Each folderPath As String In dirs
                    Try
                        Dim childDirInfo As New System.IO.DirectoryInfo(folderPath)

                        ' System-flagged directories fall into the empty branch and are neither
                        ' added nor counted.
                        If (childDirInfo.Attributes And IO.FileAttributes.System) <> 0 Then
                        ElseIf bCancelLoading Then
                            cNode = New TreeNode(childDirInfo.Name)
                            cNode.ImageKey = Strings2.cye
                            cNode.SelectedImageKey = Strings2.cye
                            cNode.Tag = childDirInfo.FullName
                            ' The placeholder is keyed by the folder's full path and uses the
                            ' Strings2.cyy image, so selecting the folder later triggers its own
                            ' lazy load.
                            cNode.Nodes.Add(childDirInfo.FullName, Strings2.day, Strings2.cyy, Strings2.cyy)
                            allItemtoMigrate += 1
                            Me.ScanTask.ShowStatusText(Strings2.dam, (allItemtoMigrate / totalItemToMigrate * 100))
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf node.Nodes.Add), New Object() {cNode})

                        End If

                        childDirInfo = Nothing

                    Catch ex As Exception
                        LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dax, ex.Message)
                    End Try

                    If Me.ScanTask.CancelRequested() Then
                        Exit For
                    End If

                Next
            Catch ex As Exception
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.dax, ex.Message)

            End Try
        End If

        Me.ScanTask.__nf0af8cc65dc0498c2851cd99(False)

    End Sub
    Private Sub ShareSelectionForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' isShown must be set before LoadRootNodes, because selecting and expanding the computer
        ' node there raises the events that load its drives.
        isShown = True
        Me.LoadRootNodes()
        Me.Refresh()
        Me.Select()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds three roots keyed Strings2.dcc, Strings2.dcd and Strings2.cyc, whose texts begin
    ''' every FullPath that LoadNode and SelectNode inspect. Only the computer and network roots get
    ''' a placeholder, so the folder root stays empty until AddButton adds to it. Selecting
    ''' computerNode raises AfterSelect, which removes the placeholder and loads drives. The
    ''' following Expand raises AfterExpand, finds the placeholder gone, and adds nothing.
    ''' </summary>
    Private Sub LoadRootNodes()
        SourceTreeView.Nodes.Clear()
        Me.AddIcon(Strings2.dcc, Me.GetIcon(Strings2.czc & My.Computer.Name))
        Me.AddIcon(Strings2.cyc, Nothing)

        Dim networkNode As TreeNode
        Dim folderRootNode As TreeNode
        Dim computerNode As TreeNode = Me.SourceTreeView.Nodes.Add(Strings2.dcc, Strings2.czq, Strings2.dcc, Strings2.dcc)
        computerNode.Tag = ""
        networkNode = Me.SourceTreeView.Nodes.Add(Strings2.dcd, Strings2.czr, Strings2.dcd, Strings2.dcd)
        networkNode.Tag = ""
        folderRootNode = Me.SourceTreeView.Nodes.Add(Strings2.cyc, Strings2.daw, Strings2.cyc, Strings2.cyc)
        folderRootNode.Tag = ""
        computerNode.Nodes.Add(Strings2.dcf, Strings2.dcg, Strings2.cyy)

        networkNode.Nodes.Add(Strings2.dch, Strings2.dci, Strings2.cyy)
        SourceTreeView.SelectedNode = computerNode
        computerNode.Expand()

    End Sub
    ''' <summary>
    ''' Expand and select both route here, so a node can reach SelectNode twice; the placeholder
    ''' test makes only the first call load.
    ''' </summary>
    Private Sub SourceTreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterExpand
        Me.SelectNode(e.Node)
    End Sub
    Private Sub SourceTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterSelect
        Me.SelectNode(e.Node)
    End Sub
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' The folder root is found by its key, Strings2.cyc, which LoadRootNodes assigns.
        Dim rootNode As TreeNode = SourceTreeView.Nodes.Find(Strings2.cyc, False)(0)
        Dim enteredPath As String = SourcePathBox.Text.Trim
        ' Trailing backslashes are removed so that, for example, "D:\Data\" and "D:\Data" map to
        ' the same node key.
        Dim folderPath As String = enteredPath.TrimEnd("\"c)
        Dim folderName As String

        Dim treeNode As TreeNode

        If System.IO.Directory.Exists(folderPath) Then
            folderName = folderPath.Substring(folderPath.LastIndexOf(Strings2.cqn) + 1)
            If folderName.EndsWith(Strings2.cyd) Then
                folderPath = folderPath + Strings2.cqn
            End If
            ' The node key is the path, so adding an existing path just selects that node again.
            ' Selecting either node raises AfterSelect, which lists its folders.
            If Not rootNode.Nodes.ContainsKey(folderPath) Then

                treeNode = rootNode.Nodes.Add(folderPath, folderName, Strings2.cye, Strings2.cye)
                treeNode.Tag = folderPath
                rootNode.Expand()
                SourceTreeView.SelectedNode = treeNode
            Else
                treeNode = (rootNode.Nodes.Find(folderPath, False)(0))
                rootNode.Expand()

                SourceTreeView.SelectedNode = treeNode
            End If
        Else
            System.Windows.Forms.MessageBox.Show(Strings2.cyf & folderPath & Strings2.cyg, Strings2.cyh, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' loadChildren is reset on every call and set only when exactly one child remains and it is a
    ''' Strings2.cyy placeholder. That first visit is therefore the only one that lets LoadNode add
    ''' nodes. The path box shows the node's Tag when FullPath starts with Strings2.cyz, and
    ''' otherwise shows FullPath with the Strings2.cza or Strings2.czb prefix replaced.
    ''' </summary>
    Private Sub SelectNode(ByVal node As TreeNode)
        Me.loadChildren = False
        If Not Me.isShown Then
            Return
        End If
        If node Is Nothing Then
            Return
        End If
        Try
            If node.GetNodeCount(False) = 1 Then
                Dim abcNode As TreeNode = node.FirstNode()
                If Not abcNode Is Nothing AndAlso abcNode.ImageKey = Strings2.cyy Then
                    abcNode.Remove()
                    Me.loadChildren = True

                End If
            End If
            If node.TreeView Is Me.SourceTreeView Then
                If node.FullPath.StartsWith(Strings2.cyz) Then

                    Me.SourcePathBox.Text = CStr(node.Tag)
                    Me.RunTask(node, Strings2.Ф)
                Else
                    Dim abcPath As String = node.FullPath
                    If abcPath.StartsWith(Strings2.cza) Then
                        abcPath = abcPath.Substring(Strings2.cza.Length)
                    ElseIf abcPath.StartsWith(Strings2.czb) Then
                        abcPath = abcPath.Substring(Strings2.czb.Length)
                        abcPath = Strings2.czc & abcPath
                    End If
                    Me.SourcePathBox.Text = abcPath
                    Me.RunTask(node, Strings2.Ф)
                End If

            End If
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk, Strings2.czd, ex.Message)
        Finally
            Me.SourceTreeView.EndUpdate()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' culture carries the dispatch key and defaultValue the argument that the completion handler
    ''' receives. The field is cleared after RunProcess returns, so each call uses its own task.
    ''' </summary>
    Private Sub RunTask(ByVal defaultValue As Object, ByVal culture As String)
        Me.ScanTask = New WizardViews.BackgroundTask(True, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.SingleThreadUsage)
        Me.Refresh()
        Me.ScanTask.RunProcess(Me, culture, defaultValue)
        Me.ScanTask = Nothing
    End Sub
    ''' <summary>
    ''' Field order and the fixed string sizes of 260 and 80 follow the shell's ANSI file-info
    ''' record, which SHGetFileInfoA fills by reference.
    ''' </summary>
    Public Structure ShellFileInfo
        Public IconHandle As Integer
        Public IconIndex As Integer
        Public Attributes As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=MAX_PATH), VBFixedString(MAX_PATH)> Public DisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80), VBFixedString(80)> Public TypeName As String
    End Structure
    ''' <summary>
    ''' A VB Declare without a charset marshals strings as ANSI, which matches the A entry point and
    ''' the ByValTStr fields.
    ''' </summary>
    Public Declare Function SHGetFileInfoA Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As ShellFileInfo, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Integer

    ''' <summary>
    ''' These values are OR-ed into the uFlags argument of SHGetFileInfoA by GetIcon and
    ''' GetFileTypeName, not into its file-attribute argument.
    ''' </summary>
    Public Const ReparsePointAttribute As Short = &H400S
    Public Const DirectoryAttribute As Short = &H10S
    Public Const EncryptedAttribute As Short = &H4000S
End Class
End Namespace
