' Lets the user browse local drives, workgroups, domain servers, shares and folders in a tree and
' check entries. On OK it collects the permission entries of each checked path into a list view
' owned by the caller. Tree loading and permission gathering both go through ProcessNow, which
' creates a ProcessStatusUpdater whose ProcessStart event lands in ProcessStarted. That handler
' dispatches on the process name to ExpandTreeNode, to the folder walk, or to get_full_path.
' Placeholder children with image key UiText.dfa() mark nodes not yet loaded; ProcessTreeNode
' removes one and sets LinkToolstripItem, so the expand methods build children only once. Results
' reach the list view through AddPermissionItem, which adds each key once, and credentials from
' the login dialog are passed to the share-ACL reads.
#Region " Imports "
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Security.Principal

Imports TaskWizard
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Utility
#End Region

Namespace SharePointConnection
Partial Public Class SourceBrowserForm

#Region " Private Member Variables.. "

    ''' <summary>
    ''' Credentials from the alternate-context login dialog. This stays Nothing until that dialog
    ''' returns OK, and it is passed to the ACL reads in the two-argument NTFSPermission.
    ''' </summary>
    Private _networkcreds As NetworkCredential
    ''' <summary>
    ''' Set once in the constructor. When False, every path goes through the one-argument
    ''' NTFSPermission, so the flag chosen in cmdOK_Click has no effect on the lookup.
    ''' </summary>
    Private flagsharepermission As Boolean
    ''' <summary>
    ''' Tags of checked tree nodes, refilled by get_full_path at the start of each OK click; a
    ''' parent's entry comes before those of its descendants.
    ''' </summary>
    Private NTFSFilepath As New List(Of String)
    ''' <summary>
    ''' Replaced in the constructor by the caller's list view, so the results land in a control the
    ''' caller owns.
    ''' </summary>
    Private permissionListView As New ListView
    Private builder As New AppEnvironmentHost.AclHelper()
    ''' <summary>
    ''' True only right after ProcessTreeNode removed a placeholder child. ExpandTreeNode copies it
    ''' into raiseAgainst, so a node's children are created on its first expansion or selection and
    ''' not again.
    ''' </summary>
    Private LinkToolstripItem As Boolean = False
    ''' <summary>
    ''' Keeps ProcessTreeNode from acting on tree events raised before the Shown handler runs.
    ''' </summary>
    Private Formcalled As Boolean = False

#End Region

#Region " Controls created at runtime.. "

    ''' <summary>
    ''' Declared WithEvents, so each instance that ProcessNow assigns wires its ProcessStart event
    ''' to ProcessStarted. ProcessNow clears the field again once StartProcess returns, so it is
    ''' only set during that call.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater

#End Region

#Region " Delegates.. "

    ''' <summary>
    ''' Matches TreeNodeCollection.Add(TreeNode), which returns the new node's index. This lets the
    ''' expand methods hand that Add to Control.Invoke so nodes are added on the tree view's thread.
    ''' </summary>
    Private Delegate Function AddNodeDelegate(ByVal node As TreeNode) As Integer
    Private Delegate Function AddItemDelegate(ByVal item As ListViewItem) As ListViewItem
    Private Delegate Sub VoidAction()
    ''' <summary>
    ''' Wraps TreeNodeCollection.Clear for the same Invoke pattern.
    ''' </summary>
    Private Delegate Sub ClearNodesDelegate()

#End Region

#Region "constructor..."

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal ItemsListview As ListView, Optional ByVal sharepermission As Boolean = False)

        ' This call is required by designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        flagsharepermission = sharepermission
        Me.permissionListView = ItemsListview

        ' Both modes use UiText.due() as the caption and differ only in banner text. The share
        ' option panel and its toolstrip are shown only when share permissions were requested.
        If sharepermission Then

            Me.Text = UiText.due()
            Me.BannerLabel.Text = UiText.duf()

            Me.optionPanel.Visible = True
            Me.ShareToolstrip.Visible = True
        Else

            Me.Text = UiText.due()

            Me.BannerLabel.Text = UiText.dug()
            Me.optionPanel.Visible = False
            Me.ShareToolstrip.Visible = False
        End If

        ' Shows the current Windows identity as domain, UiText.cut() and user name until another
        ' context is chosen.
        Me.ToolstripButton.Text = Environment.UserDomainName & UiText.cut() & Environment.UserName
    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' The first pass collects the checked paths. Each path then gets its own ProcessNow call with
    ''' a {path, flag} pair; NTFSPermission reads flag 1 as both NTFS and share, 2 as NTFS only and
    ''' 3 as share only.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            ' Fills NTFSFilepath from the checked nodes inside ProcessStarted before the check
            ' below reads it.
            ProcessNow(Nothing, UiText.dub())

            ' With nothing checked, setting DialogResult to None keeps the form open after the
            ' error message.
            If NTFSFilepath Is Nothing OrElse NTFSFilepath.Count = 0 Then
                MessageBox.Show(UiText.duc(), UiText.dud(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            For Each s As String In NTFSFilepath

                If flagsharepermission Then

                    If Me.RadNTFS.Checked Then
                        'only ntfs
                        ProcessNow(New Object() {s, 2}, UiText.dtz())
                    ElseIf Me.RadShare.Checked Then
                        ' only share
                        ProcessNow(New Object() {s, 3}, UiText.dtz())
                    Else
                        'both share and ntfs
                        ProcessNow(New Object() {s, 1}, UiText.dtz())
                    End If
                Else

                    ' Without share mode the flag is always 1, but ProcessStarted then calls the
                    ' one-argument NTFSPermission, which lists rights texts rather than user
                    ' names.
                    ProcessNow(New Object() {s, 1}, UiText.dtz())

                End If

            Next

            ' An exception in the loop skips this line, so DialogResult keeps its previous value.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch exp As Exception
        End Try

    End Sub

#End Region

#Region "ProcessStarted"
    ''' <summary>
    ''' Runs for each ProcessNow call; e.ProcessStartInfo is the context passed there. That is a
    ''' TreeNode for UiText.Џ(), an Object array {path, flag} for UiText.dtz() and UiText.dua(), and
    ''' Nothing for UiText.dub().
    ''' </summary>
    Private Sub ProcessStarted(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case UiText.Џ()
                ExpandTreeNode(DirectCast(e.ProcessStartInfo, TreeNode))
            Case UiText.dtz()
                Dim source As String = e.ProcessStartInfo(0).ToString()
                ' Integer.Parse on ToString turns the boxed Integer from cmdOK_Click back into a
                ' number, e.g. 3 becomes "3" and then 3.
                Dim flag As Integer = Integer.Parse(e.ProcessStartInfo(1).ToString())

                Try
                    ' A path that exists neither as a file nor as a folder is skipped without a
                    ' message. One example is the empty Tag of a checked root node.
                    If (IO.File.Exists(source)) Then
                        If flagsharepermission Then
                            NTFSPermission(source, flag)
                        Else
                            NTFSPermission(source)
                        End If
                    Else
                        If (IO.Directory.Exists(source)) Then
                            'Process the folders
                            RecursivelyProcessFolder(source, flag)
                        End If
                    End If
                Catch exp As Exception
                Finally
                    ' Turns off the cancel option that RecursivelyProcessFolder enables, whether
                    ' or not the walk threw.
                    processStatusUpdater.CanCancel = False
                End Try

            Case UiText.dua()

                Dim source As String = e.ProcessStartInfo(0).ToString()
                Dim flag As Integer = Integer.Parse(e.ProcessStartInfo(1).ToString())

                Try
                    If (IO.File.Exists(source)) Then
                        ' Files here always use the one-argument overload, even in share mode;
                        ' folders still pass the flag to RecursivelyProcessFolder.
                        NTFSPermission(source)
                    Else
                        If (IO.Directory.Exists(source)) Then
                            'Process the folders
                            RecursivelyProcessFolder(source, flag)
                        End If
                    End If
                Catch exp As Exception
                Finally
                    processStatusUpdater.CanCancel = False
                End Try

            Case UiText.dub()

                ' Shows the marquee style only while the tree is scanned. The result replaces
                ' NTFSFilepath, which cmdOK_Click reads next.
                processStatusUpdater.MarqueeStyle = True
                NTFSFilepath = get_full_path(SourceTreeView.Nodes)
                processStatusUpdater.MarqueeStyle = False

        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Walks a folder tree depth-first: first the folder's own permissions, then each non-system
    ''' subfolder recursively, then each non-system file, reporting progress per level. Cancellation
    ''' is checked after every entry. Each caller level checks again after its recursive call
    ''' returns, so a cancel unwinds all levels.
    ''' </summary>
    Private Sub RecursivelyProcessFolder(ByVal source As String, Optional ByVal flag As Integer = 1)

        Dim servers() As String = Nothing
        Dim Folderinfo As DirectoryInfo
        Dim Fileinfo As FileInfo
        Dim files() As String = Nothing
        Dim total As Integer
        Dim iValue As Integer = 0
        total = 0
        ' Each level turns cancelling back on, so nested calls keep it enabled until
        ' ProcessStarted's Finally clears it.
        processStatusUpdater.CanCancel = True
        Try
            If flagsharepermission Then
                'call permission lookup based on the flag(Ntfs/share/Both)
                NTFSPermission(source, flag)
            Else
                NTFSPermission(source)
            End If

            servers = Directory.GetDirectories(source)

            files = Directory.GetFiles(source)

            iValue = 0
            ' The progress base counts only the files and subfolders of this level. For example,
            ' with 3 subfolders and 1 file, the first finished subfolder reports CInt(1 / 4 * 100)
            ' = 25.
            total = files.Length + servers.Length

            'Recursively process each folder
        Catch exp As Exception
            ' For an unreadable folder both lists become Nothing. The subfolder loop is then
            ' skipped, and the file loop's outer Catch logs the failed enumeration.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), exp.Message)
            iValue = 0
            total = 0
            servers = Nothing
            files = Nothing
        End Try

        If servers IsNot Nothing Then
            Try
                For Each s As String In servers
                    Try
                        Folderinfo = New DirectoryInfo(s)

                        'ignore system folders
                        If (Folderinfo.Attributes And FileAttributes.System) = FileAttributes.System Then
                        Else
                            'process normal folders
                            RecursivelyProcessFolder(s, flag)
                            ' Skipped system entries are not counted. For example, with 1 system
                            ' folder among 4 entries the last update of that level shows 75.
                            iValue += 1
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dtx() & s & UiText.dty(), CInt(iValue / total * 100))
                        End If

                        Folderinfo = Nothing
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("", UiText.dgs(), ex.Message)
                    End Try
                    ' Checked after each folder, including one whose recursive walk just stopped
                    ' on a cancel, so cancelling stops every level.
                    If processStatusUpdater.IsCancelRequested Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
            End Try
        End If

        Try
            For Each f As String In files
                Try
                    Fileinfo = New FileInfo(f)

                    'ignore system files
                    If (Fileinfo.Attributes And FileAttributes.System) = FileAttributes.System Then
                    Else

                        'process normal files
                        If flagsharepermission Then
                            'call permission lookup based on the flag(Ntfs/share/Both)
                            NTFSPermission(f, flag)
                        Else
                            NTFSPermission(f)
                        End If

                        iValue += 1
                        ' Uses the same base as the folders, so with 3 subfolders and 1 file the
                        ' file step reports 100.
                        processStatusUpdater.OnProcessStatusUpdate(UiText.dtx() & f & UiText.dty(), CInt(iValue / total * 100))
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("", UiText.dgx(), ex.Message)
                Finally
                    Fileinfo = Nothing
                End Try
                If processStatusUpdater.IsCancelRequested Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("", UiText.dgs(), ex.Message)

        Finally
            servers = Nothing
            files = Nothing

        End Try

    End Sub

#Region "NTFS permission(FileServermetadata list)"

    ''' <summary>
    ''' Flag 1 lists the identities of the rules from GetFileAdviceandOwner, resolved by
    ''' GetPermissionUserName against the path from GetPath, and then tries the share-side lookup.
    ''' Flag 2 does only the first part, and any other flag only the second. Every name goes through
    ''' AddPermissionItem, so a name found in both sources appears once and keeps the image it was
    ''' first added with (0 in the both case).
    ''' </summary>
    Private Sub NTFSPermission(ByVal filePath As String, ByVal flag As Integer)

        Dim sb As String = String.Empty
        Dim sc As String
        sc = builder.GetPath(filePath)
        Dim check As Boolean = False

        Try

            If flag = 1 Then

                For Each Rule As FileSystemAccessRule In Me.builder.GetFileAdviceandOwner(filePath)

                    Dim user As String = Me.builder.GetPermissionUserName(sc, CType(Rule.IdentityReference, SecurityIdentifier))

                    AddPermissionItem(user, 0)
                Next
                ' If TryReadDescretionaryAcls succeeds, sb is handed on to
                ' GetListofUniquePermissionUsers, whose dictionary keys become the listed names.
                check = builder.TryReadDescretionaryAcls(filePath, sc, _networkcreds, sb)
                If check = True Then

                    Dim owner1 As String = String.Empty

                    For Each KA As String In builder.GetListofUniquePermissionUsers(sc, sb, _networkcreds, owner1).Keys

                        AddPermissionItem(KA, 2)
                    Next
                    Return
                End If
            Else
                If flag = 2 Then

                    For Each Rule As FileSystemAccessRule In Me.builder.GetFileAdviceandOwner(filePath)

                        Dim user As String = Me.builder.GetPermissionUserName(sc, CType(Rule.IdentityReference, SecurityIdentifier))

                        AddPermissionItem(user, 2)

                    Next
                    ' The NTFS-only case stops here, so flag 2 never uses _networkcreds.
                    Return
                End If

                ' Reached for flag 3, or any value other than 1 or 2: only the share-side lookup
                ' runs.
                check = builder.TryReadDescretionaryAcls(filePath, sc, _networkcreds, sb)
                If check = True Then

                    Dim owner1 As String = String.Empty

                    For Each KA As String In builder.GetListofUniquePermissionUsers(sc, sb, _networkcreds, owner1).Keys

                        AddPermissionItem(KA, 2)
                    Next

                End If

            End If

        Catch ex As Exception
            ' Me.Invoke shows the message box on the form's thread whichever thread runs this.
            ' Because the exception ends here, the caller's loop goes on with the next entry.
            Me.Invoke(Function() MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1))
        End Try

    End Sub

#End Region

#Region "NTFSPermission MetametadataListing"

    ''' <summary>
    ''' Lists rights rather than user names. For each Allow rule it asks GetUserRights for the
    ''' rule's identity on this path and adds the rights text as an item. Deny rules are ignored,
    ''' and identical rights from different identities end up as one entry.
    ''' </summary>
    Private Sub NTFSPermission(ByVal filePath As String)
        Dim rights As FileSystemRights

        For Each Rule As FileSystemAccessRule In builder.GetFileAdviceandOwner(filePath)

            If Rule.AccessControlType = AccessControlType.Allow Then

                rights = builder.GetUserRights(Rule.IdentityReference.Value, filePath, True)
                ' Expands generic bits into the specific rights they stand for. For example,
                ' GENERIC_READ alone adds &H120089, the same value as FILE_GENERIC_READ.
                rights = rights Or NormalizeRights(rights)
                'drop the generic bits
                rights = CType(CInt(rights) << 8, FileSystemRights)
                rights = CType(CInt(rights) >> 8, FileSystemRights)

                ' When the text of the combined value equals UiText.dtw(), FullControl is shown in
                ' its place.
                If String.Equals(rights.ToString(), UiText.dtw()) Then
                    rights = FileSystemRights.FullControl
                End If

                ' The rights text is the item key, so AddPermissionItem adds each distinct text
                ' once.
                AddPermissionItem(rights.ToString(), 0)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds the key once to the list view and its first group, on the list view's thread. The
    ''' caller's list view must have at least one group.
    ''' </summary>
    Private Sub AddPermissionItem(ByVal key As String, ByVal imageIndex As Integer)
        ' When called off the list view's thread, the method calls itself again through Invoke
        ' with the same arguments and returns. The key check and the add below therefore run on
        ' the control's thread.
        If permissionListView.InvokeRequired Then
            permissionListView.Invoke(New Action(Of String, Integer)(AddressOf AddPermissionItem), New Object() {key, imageIndex})
            Return
        End If
        ' Items are keyed by text, so a key coming from several rules or paths is kept once and
        ' the first image index wins.
        If Not permissionListView.Items.ContainsKey(key) Then
            Dim listItem As ListViewItem = permissionListView.Items.Add(key, key, imageIndex)
            permissionListView.Groups(0).Items.Add(listItem)
        End If
    End Sub

#End Region

#Region "MapGenericNTFSRightsToFileSystemRights"

    ''' <summary>
    ''' GENERIC_READ is the sign bit of an Integer, so the bit tests in NormalizeRights use And with
    ''' &lt;&gt; 0.
    ''' </summary>
    Public Enum GenericRights As Integer
        GENERIC_READ = &H80000000
        GENERIC_WRITE = &H40000000
        GENERIC_EXECUTE = &H20000000
        GENERIC_ALL = &H10000000
    End Enum

    ''' <summary>
    ''' The values that NormalizeRights rebuilds from FileSystemRights flags. For example,
    ''' ExecuteFile &amp;H20, ReadAttributes &amp;H80, ReadPermissions &amp;H20000 and Synchronize
    ''' &amp;H100000 add up to &amp;H1200A0.
    ''' </summary>
    Public Enum MappedGenericRights As Integer
        FILE_GENERIC_EXECUTE = &H1200A0
        FILE_GENERIC_READ = &H120089
        FILE_GENERIC_WRITE = &H120116
        FILE_GENERIC_ALL = &H1F01FF
    End Enum

    ''' <summary>
    ''' Each generic bit present in things adds its set of specific rights, and the sets combine.
    ''' For example, GENERIC_READ with GENERIC_WRITE yields &amp;H120089 Or &amp;H120116 =
    ''' &amp;H12019F. The result holds only specific bits; the caller Ors it back onto its input.
    ''' </summary>
    Public Shared Function NormalizeRights(ByVal things As FileSystemRights) As FileSystemRights
        Dim mappedRights As FileSystemRights = 0

        If (things And CType(GenericRights.GENERIC_EXECUTE, FileSystemRights)) <> 0 Then
            mappedRights = mappedRights Or FileSystemRights.ExecuteFile Or FileSystemRights.ReadAttributes Or FileSystemRights.ReadPermissions Or FileSystemRights.Synchronize
        End If
        If (things And CType(GenericRights.GENERIC_READ, FileSystemRights)) <> 0 Then
            mappedRights = mappedRights Or FileSystemRights.ReadData Or FileSystemRights.ReadExtendedAttributes Or FileSystemRights.ReadAttributes Or FileSystemRights.ReadPermissions Or FileSystemRights.Synchronize
        End If
        If (things And CType(GenericRights.GENERIC_WRITE, FileSystemRights)) <> 0 Then
            mappedRights = mappedRights Or FileSystemRights.WriteData Or FileSystemRights.AppendData Or FileSystemRights.WriteExtendedAttributes Or FileSystemRights.WriteAttributes Or FileSystemRights.ReadPermissions Or FileSystemRights.Synchronize
        End If
        If (things And CType(GenericRights.GENERIC_ALL, FileSystemRights)) <> 0 Then
            ' FullControl is &H1F01FF, equal to FILE_GENERIC_ALL.
            mappedRights = mappedRights Or FileSystemRights.FullControl
        End If

        Return mappedRights
    End Function

#End Region

    ''' <summary>
    ''' Chooses how to build a node's children from its ImageKey. The first root lists drives and
    ''' the second lists workgroups; workgroup nodes list domain servers, server nodes list shares,
    ''' and drive-type keys list a drive's root folders. Any other node is treated as a folder whose
    ''' path comes from FullPath or Tag.
    ''' </summary>
    Private Sub ExpandTreeNode(ByVal nodeToProcess As TreeNode)
        Dim raiseAgainst As Boolean = LinkToolstripItem

        Select Case nodeToProcess.ImageKey

            Case UiText.dek()
                RaiseExpandComputerSubNodes(nodeToProcess, raiseAgainst)
            Case UiText.dec()
                RaiseExpandWorkgroupSubNodes(nodeToProcess, raiseAgainst)
            Case UiText.dhm()
                RaiseExpandDomainSubNodes(nodeToProcess, raiseAgainst)
            Case UiText.dhh()
                RaiseExpandServerSubNodes(nodeToProcess, raiseAgainst)

            ' These five keys are the ones RaiseExpandComputerSubNodes gives drive nodes. A Ram
            ' drive gets UiText.dhr(), which is not among them, so it goes to Case Else.
            Case UiText.dfp(), UiText.dfq(), UiText.dfr(), UiText.dfs(), UiText.dft()

                ' Drive nodes keep the full drive name in Tag, while a trailing UiText.cut() was
                ' removed from their text.
                Dim nodeDrive As New DriveInfo(CStr(nodeToProcess.Tag))
                ' A drive that is not ready gets no children; the message is shown on the form's
                ' thread through Me.Invoke.
                If nodeDrive.IsReady Then
                    RecursivelyProcessFolder(nodeDrive.Name, nodeToProcess, raiseAgainst)
                Else
                    Me.Invoke(Function() MessageBox.Show(String.Format(UiText.eyb(), nodeToProcess.Tag), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
                End If
            Case Else

                ' Under the UiText.dfm() root, the first UiText.del().Length characters are cut
                ' off. Under UiText.dfn(), UiText.deg().Length characters are cut, UiText.def() is
                ' put in front and the text before the first UiText.cut() is dropped. Under
                ' UiText.dgr(), the node's Tag is used.
                Dim foldername As String = nodeToProcess.FullPath
                If foldername.StartsWith(UiText.dfm()) Then
                    foldername = foldername.Substring(UiText.del().Length)
                ElseIf foldername.StartsWith(UiText.dfn()) Then
                    foldername = foldername.Substring(UiText.deg().Length)
                    foldername = UiText.def() & foldername.Substring(foldername.IndexOf(UiText.cut()))
                ElseIf foldername.StartsWith(UiText.dgr()) Then
                    foldername = CStr(nodeToProcess.Tag)
                    ' Nodes under this root hold their path in Tag, and forcing raiseAgainst
                    ' reloads them on every expand or select.
                    raiseAgainst = True
                End If
                RecursivelyProcessFolder(foldername, nodeToProcess, raiseAgainst)
        End Select
    End Sub

    ''' <summary>
    ''' Adds img under key, or the stock application icon when img is Nothing, as when GetIcon
    ''' failed; any failure to add is logged.
    ''' </summary>
    Private Sub InsertImageToImgList(ByVal key As String, ByVal img As Icon)

        Try
            If (Not img Is Nothing) Then
                imgSource.Images.Add(key, img)
                Return
            End If
            imgSource.Images.Add(key, System.Drawing.SystemIcons.Application)

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dib(), key, exp.Message)
        End Try

    End Sub

#Region " GetIcon APIs .. "

    ' Structure containing a portion of file information. 
    '    'dwAttributes', see the SFGAO_ values
    '    'szDisplayName', The string display name for your file.
    '    'szTypeName', The type string for the file

    Public Structure SHFILEINFO
        ''' <summary>
        ''' Field order and string sizes follow the shell's SHFILEINFO layout, which SHGetFileInfoA
        ''' fills in place; GetIcon reads hIcon back as an icon handle.
        ''' </summary>
        Public hIcon As Integer              ' : the handle to the icon that represents the file
        Public iIcon As Integer              ' : the index of the icon image within the system image list
        Public dwAttributes As Integer       ' : SFGAO_ flags
        'the name of the file as it appears in the Windows Shell
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH), VBFixedString(MAX_PATH)> Public szDisplayName As String
        ' the type of the file, e.g. "Text Document"
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80), VBFixedString(80)> Public szTypeName As String
    End Structure

    Private Const SHGFI_ICON As Integer = &H100    ' get the icon handle
    Private Const SHGFI_SMALLICON As Integer = &H1 ' get small icon
    'winnt.h
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const TypeNameFlag As Short = &H400  ' get string representation of the type
    Public Const FlagSmall As Short = &H10      ' pszPath need not exist, use the given attributes
    Public Const FlagOverlay As Short = &H4000  ' get system image list index of icon
    'windef.h
    Private Const MAX_PATH As Integer = 260

    ''' <summary>
    ''' A Declare without Unicode or Auto marshals strings as ANSI, which matches the A entry point
    ''' and the ByValTStr fields.
    ''' </summary>
    Public Declare Function SHGetFileInfoA Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Frees the native icon handle once GetIcon has cloned it into a managed Icon.
    ''' </summary>
    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Integer

#End Region

    Private Sub UseCurrentlyLoggedOnUserItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UseCurrentlyLoggedOnUserItem.Click
        ' Shows the current Windows identity in the same domain, UiText.cut(), user form as the
        ' constructor.
        ToolstripButton.Text = Environment.UserDomainName & UiText.cut() & Environment.UserName
    End Sub

    ''' <summary>
    ''' Prefills the current identity and requests Active Directory authentication. Only an OK
    ''' result replaces _networkcreds and the displayed name, so cancelling keeps the previous
    ''' context.
    ''' </summary>
    Private Sub UseDifferentContextItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UseDifferentContextItem.Click
        Dim form As New LoginForm(True)
        form.UserName = Environment.UserDomainName & UiText.cut() & Environment.UserName
        form.ShowInTaskbar = False
        form.Authentication = SPAuthenticationMode.ActiveDirectory
        If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            _networkcreds = CType(form.Credentials, NetworkCredential)
            ToolstripButton.Text = form.UserName
        End If
    End Sub

#Region "Functions"
    ''' <summary>
    ''' Searches the tree depth-first, including below unchecked nodes, and adds a checked node's
    ''' Tag before those of its descendants. For example, a checked folder A with a checked
    ''' subfolder B gives [A.Tag, B.Tag]. cmdOK_Click then walks A, which already covers B, and
    ''' walks B again, and AddPermissionItem's key check keeps the list free of repeats.
    ''' </summary>
    Private Function get_full_path(ByVal root As TreeNodeCollection) As List(Of String)
        Dim temp As New List(Of String)
        For Each item As TreeNode In root

            If item.Checked Then
                ' Root nodes have an empty Tag, so checking one adds an empty path, which
                ' ProcessStarted skips.
                temp.Add(CStr(item.Tag))
            End If
            temp.AddRange(get_full_path(item.Nodes))
        Next
        Return temp
    End Function

#End Region

#Region " TextChanged. "

    ''' <summary>
    ''' Enables or disables the Add button depending on whether a path has been entered.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SourcePathTextBox_TextChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles SourcePathTextBox.TextChanged

        ' Trim means whitespace-only text keeps Add disabled.
        AddButton.Enabled = (Not String.IsNullOrEmpty(SourcePathTextBox.Text.Trim))

    End Sub
#End Region

#Region " GetIcon.. "
    ''' <summary>
    ''' Returns the icon for the given location
    ''' </summary>
    ''' <param name="location"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetIcon(ByVal location As String) As Icon
        ' Asks the shell for the small icon of location; FlagSmall lets the path be described by
        ' the given attributes. If the call leaves hIcon at 0, Icon.FromHandle throws, and the
        ' method logs the error and returns Nothing, which InsertImageToImgList replaces with the
        ' application icon.
        Dim iconHandle As IntPtr
        Dim fileInfo As SHFILEINFO = New SHFILEINFO
        Dim retIcon As Icon = Nothing

        Try
            iconHandle = New IntPtr(SHGetFileInfoA(location, _
                        FILE_ATTRIBUTE_NORMAL, _
                        fileInfo, _
                        Marshal.SizeOf(fileInfo), _
                        SHGFI_ICON Or FlagSmall Or SHGFI_SMALLICON _
                       ))
            ' Icon.FromHandle does not take ownership of the handle, so the Clone makes a copy
            ' that survives DestroyIcon.
            retIcon = CType(System.Drawing.Icon.FromHandle(New IntPtr(fileInfo.hIcon)).Clone(), Icon)

            DestroyIcon(New IntPtr(fileInfo.hIcon))
        Catch ex As Exception
            retIcon = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgg(), ex.Message)
        Finally
            iconHandle = IntPtr.Zero
            fileInfo = New SHFILEINFO

        End Try
        Return retIcon
    End Function


    ''' <summary>
    ''' Returns the Filetype for the given location
    ''' </summary>
    ''' <param name="location"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFileTypeName(ByVal location As String) As String
        ' Returned unchanged when the shell call throws.
        Dim ItemTypeString As String = UiText.dfp()       'fallback display name
        Dim iconHandle As Integer
        Dim fileInfo As SHFILEINFO = New SHFILEINFO

        Try
            ' Null-filled strings of the declared lengths give the marshaller full-size buffers;
            ' the type name comes back up to its first null character.
            fileInfo.szDisplayName = New String(ControlChars.NullChar, MAX_PATH)
            fileInfo.szTypeName = New String(ControlChars.NullChar, 80)

            iconHandle = SHGetFileInfoA(location, FILE_ATTRIBUTE_NORMAL, fileInfo, Len(fileInfo), _
            FlagOverlay Or TypeNameFlag Or FlagSmall)

            ItemTypeString = fileInfo.szTypeName.ToString

        Catch ex As Exception
            ItemTypeString = UiText.dfp()
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgf(), ex.Message)

        Finally
            iconHandle = 0
            fileInfo = New SHFILEINFO
        End Try

        Return ItemTypeString

    End Function
#End Region

#Region " Expand nodes .. "

    ''' <summary>
    ''' Lists every drive from DriveInfo.GetDrives. One child per drive, with a placeholder child,
    ''' is added only when the node had no children and raiseAgainst is True. One icon per drive
    ''' type is cached under the type key, taken from the first drive of that type.
    ''' </summary>
    Private Sub RaiseExpandComputerSubNodes(ByVal nodeToExpand As TreeNode, ByVal raiseAgainst As Boolean)
        Dim raiseExpandNodeEventIsRequired As Boolean = False
        Dim driveNode As TreeNode
        Dim availableDrives As DriveInfo()
        Dim nodeText As String
        Dim driveType As String = ""
        nodeText = ""

        processStatusUpdater.OnProcessStatusUpdate(UiText.dhq())

        ' Zero children means the placeholder was just removed or the node was never filled;
        ' existing children stop a second set from being added.
        If nodeToExpand.GetNodeCount(False) = 0 Then
            raiseExpandNodeEventIsRequired = True
        End If

        'Use the list of drives retrieved through the DriveInfo.GetDrives() function.
        Try
            availableDrives = DriveInfo.GetDrives()

            For Each drive As DriveInfo In availableDrives
                Try
                    Select Case drive.DriveType
                        ' Unknown and NoRootDirectory share UiText.dfp(), the same value
                        ' GetFileTypeName falls back to.
                        Case IO.DriveType.Unknown, IO.DriveType.NoRootDirectory
                            driveType = UiText.dfp()
                        Case IO.DriveType.Removable
                            driveType = UiText.dfq()
                        Case IO.DriveType.Fixed
                            driveType = UiText.dfr()
                        Case IO.DriveType.Network
                            driveType = UiText.dfs()
                        Case IO.DriveType.CDRom
                            driveType = UiText.dft()
                        Case IO.DriveType.Ram
                            driveType = UiText.dhr()
                    End Select
                    nodeText = drive.Name
                    If Not imgSource.Images.ContainsKey(driveType) Then
                        InsertImageToImgList(driveType, GetIcon(nodeText))
                    End If

                    ' Only the display text loses the trailing UiText.cut(); Tag keeps drive.Name,
                    ' which ExpandTreeNode turns back into a DriveInfo.
                    If nodeText.EndsWith(UiText.cut()) Then
                        nodeText = nodeText.Substring(0, nodeText.Length - 1)
                    End If

                    If raiseAgainst And raiseExpandNodeEventIsRequired Then
                        driveNode = New TreeNode(nodeText)
                        driveNode.ImageKey = driveType
                        driveNode.SelectedImageKey = driveType
                        driveNode.Tag = drive.Name

                        'Add a dummy item to enable the +/- tag on expanding the new drive node
                        driveNode.Nodes.Add(Nothing, UiText.dhb(), UiText.dfa(), UiText.dfa())

                        ' The delegate is bound to this node's Nodes collection, and Invoke runs
                        ' its Add on the tree view's thread.
                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf nodeToExpand.Nodes.Add), New Object() {driveNode})

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhv(), ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhw(), ex.Message)
        Finally
            availableDrives = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Names come from Network.GetDomains. Each becomes a child with image key UiText.dhm(), an
    ''' empty Tag and a placeholder, so expanding it later reaches RaiseExpandDomainSubNodes.
    ''' Progress counts added names against the total; for example, 4 names report 25, 50, 75 and
    ''' 100.
    ''' </summary>
    Private Sub RaiseExpandWorkgroupSubNodes(ByVal localSourceTreeNode As TreeNode, ByVal raiseAgainst As Boolean)
        Dim raiseExpandNodeEventIsRequired As Boolean = False
        Dim _UpperIndex, _LowerIndex As Integer
        Dim nodeServer As TreeNode
        Dim alWorkgroups As New List(Of String)
        Dim nferWorkgroups As Network
        Dim iCount As Long = 0
        _LowerIndex = 0
        _UpperIndex = 0

        processStatusUpdater.OnProcessStatusUpdate(UiText.dhl())

        If localSourceTreeNode.GetNodeCount(False) = 0 Then
            raiseExpandNodeEventIsRequired = True
        End If

        Try
            nferWorkgroups = New Network
            alWorkgroups = nferWorkgroups.GetDomains()

            If iCount = 0 Then
                _LowerIndex = 0
                _UpperIndex = alWorkgroups.Count
                For Each sWorkGroupName As String In alWorkgroups

                    Try
                        If raiseAgainst And raiseExpandNodeEventIsRequired Then
                            nodeServer = New TreeNode(sWorkGroupName)
                            nodeServer.ImageKey = UiText.dhm()
                            nodeServer.SelectedImageKey = UiText.dhm()
                            nodeServer.Tag = ""
                            nodeServer.Nodes.Add(Nothing, UiText.dhg(), UiText.dfa(), UiText.dfa())

                            _LowerIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dhn() & Pelvera.Windows.Application.Text.StringFormat.Quotes(sWorkGroupName) & UiText.cxw(), CInt(_LowerIndex / _UpperIndex * 100))
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf localSourceTreeNode.Nodes.Add), New Object() {nodeServer})

                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dho(), UiText.dhp(), ex.Message)
                    End Try
                Next
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dho(), UiText.dtv(), iCount)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dho(), ex.Message)
        Finally
            nferWorkgroups = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lists the servers of the domain named by the node's text through GetServersInDomain. Each
    ''' child gets image key UiText.dhh(), so its expansion goes to RaiseExpandServerSubNodes.
    ''' </summary>
    Private Sub RaiseExpandDomainSubNodes(ByVal localSourceTreeNode As TreeNode, ByVal raiseAgainst As Boolean)
        Dim raiseExpandNodeEventIsRequired As Boolean = False
        Dim nferDomains As Network
        Dim _UpperIndex, _LowerIndex As Integer
        Dim nodeServer As TreeNode
        Dim alDomains As New List(Of String)
        _LowerIndex = 0
        _UpperIndex = 0

        processStatusUpdater.OnProcessStatusUpdate(UiText.dhg())
        If localSourceTreeNode.GetNodeCount(False) = 0 Then
            raiseExpandNodeEventIsRequired = True
        End If

        Try
            nferDomains = New Network
            alDomains = nferDomains.GetServersInDomain(localSourceTreeNode.Text)
            _LowerIndex = 0
            _UpperIndex = alDomains.Count
            For Each sADomainName As String In alDomains
                Try

                    ' The server icon is fetched before the raiseAgainst test, from the first
                    ' server's name prefixed with UiText.def(), so it is cached even when no nodes
                    ' are added.
                    If Not imgSource.Images.ContainsKey(UiText.dhh()) Then
                        InsertImageToImgList(UiText.dhh(), GetIcon(UiText.def() & sADomainName))
                    End If

                    If raiseAgainst And raiseExpandNodeEventIsRequired Then
                        nodeServer = New TreeNode(sADomainName)
                        nodeServer.ImageKey = UiText.dhh()
                        nodeServer.SelectedImageKey = UiText.dhh()
                        nodeServer.Tag = ""
                        nodeServer.Nodes.Add(Nothing, UiText.dgy(), UiText.dfa(), UiText.dfa())

                        _LowerIndex += 1
                        processStatusUpdater.OnProcessStatusUpdate(UiText.dhi() & Pelvera.Windows.Application.Text.StringFormat.Quotes(sADomainName) & UiText.cxw(), CInt(_LowerIndex / _UpperIndex * 100))
                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf localSourceTreeNode.Nodes.Add), New Object() {nodeServer})
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhj(), UiText.dhk(), ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhj(), ex.Message)
        Finally
            nferDomains = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Opens a login session to the server named by the node's text and lists its disk shares.
    ''' Children are added only when that call returned True; a False result is logged and nothing
    ''' is added. A share node's Tag, built with UiText.dha(), is what get_full_path returns when
    ''' that share is checked.
    ''' </summary>
    Private Sub RaiseExpandServerSubNodes(ByVal localSourceTreeNode As TreeNode, ByVal raiseAgainst As Boolean)
        Dim raiseExpandNodeEventIsRequired As Boolean = False
        Dim nferShares As Network
        Dim domainUserName As String
        Dim _UpperIndex, _LowerIndex As Integer
        Dim nodeShared As TreeNode
        Dim alShares As New List(Of String)
        domainUserName = String.Empty
        _LowerIndex = 0
        _UpperIndex = 0

        processStatusUpdater.OnProcessStatusUpdate(UiText.dgy())
        If localSourceTreeNode.GetNodeCount(False) = 0 Then
            raiseExpandNodeEventIsRequired = True
        End If

        Dim loginresult As Boolean

        Try
            nferShares = New Network
            loginresult = Network.CreateLoginSession(UiText.def() & localSourceTreeNode.Text, "", "", domainUserName, True)

            alShares = nferShares.GetSharesInServer(localSourceTreeNode.Text, Network.ShareFolderType.Disk)

            If loginresult Then

                _LowerIndex = 0
                _UpperIndex = alShares.Count
                For Each sShareName As String In alShares

                    Try

                        'Insert image at run-time
                        If Not imgSource.Images.ContainsKey(UiText.dgz()) Then
                            InsertImageToImgList(UiText.dgz(), GetIcon(String.Format(UiText.dha(), localSourceTreeNode.Text, sShareName)))
                        End If

                        If raiseAgainst And raiseExpandNodeEventIsRequired Then
                            nodeShared = New TreeNode(sShareName)
                            nodeShared.ImageKey = UiText.dgz()
                            nodeShared.SelectedImageKey = UiText.dgz()
                            nodeShared.Tag = String.Format(UiText.dha(), localSourceTreeNode.Text, sShareName)
                            nodeShared.Nodes.Add(Nothing, UiText.dhb(), UiText.dfa(), UiText.dfa())

                            _LowerIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dhc() & Pelvera.Windows.Application.Text.StringFormat.Quotes(sShareName) & UiText.cxw(), CInt(_LowerIndex / _UpperIndex * 100))
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf localSourceTreeNode.Nodes.Add), New Object() {nodeShared})

                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhd(), ex.Message)
                    End Try
                Next
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhe(), UiText.dhf(), loginresult)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dhe(), ex.Message)
        Finally
            nferShares = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Processes the next level of subfolders inside a given folder, 
    ''' if isFullLoadRequested is true. Sets the tag property for each new node added to the
    ''' passed path.
    ''' </summary>
    ''' <param name="path">The path of the folder to be processed</param>
    ''' <param name="parentFolderNode">The parent node to which new nodes are to be added</param>
    ''' <param name="isFullLoadRequested">True, if the subnodes have to be loaded</param>
    ''' <remarks></remarks>
    Private Sub RecursivelyProcessFolder(ByVal path As String, _
    ByVal parentFolderNode As TreeNode, _
    ByVal isFullLoadRequested As Boolean)
        ' Called from ExpandTreeNode with raiseAgainst as isFullLoadRequested, and lists only one
        ' level. Each non-system subfolder gets a placeholder keyed by its full path, so deeper
        ' levels load on demand. Files are read alongside but do not become nodes.
        Dim servers() As String = Nothing
        Dim foldersList As DirectoryInfo
        Dim files() As String = Nothing
        Dim subNode As TreeNode
        Dim total As Integer
        Dim iValue As Integer = 0
        total = 0

        Try
            processStatusUpdater.CanCancel = False
            ' The UiText.dgr() root itself never reloads here, so folders added to it through
            ' AddButton are not cleared.
            isFullLoadRequested = isFullLoadRequested And _
            Not (parentFolderNode.Text = UiText.dgr())

            If isFullLoadRequested Then
                'reset the tree view before reloading the path
                'this would enable the user to get the folder levels in sorted order
                SourceTreeView.Invoke(New ClearNodesDelegate(AddressOf parentFolderNode.Nodes.Clear))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
        End Try

        Try
            servers = Directory.GetDirectories(path)

            files = Directory.GetFiles(path)

            iValue = 0
            ' total counts subfolders only. For example, 5 subfolders step the progress through
            ' 20, 40 and on to 100, with gaps where system folders are skipped.
            total = servers.Length
        Catch exp As Exception
            ' For a path that cannot be read nothing is added; since the children were already
            ' cleared, the node is left empty.
            iValue = 0
            total = 0
            servers = Nothing
            files = Nothing
        End Try

        If servers IsNot Nothing Then
            Try
                processStatusUpdater.CanCancel = True

                For Each server As String In servers

                    Try
                        foldersList = New DirectoryInfo(server)

                        'ignore system folders
                        If (foldersList.Attributes And FileAttributes.System) = FileAttributes.System Then
                        ElseIf isFullLoadRequested Then

                            'process normal folders
                            subNode = New TreeNode(foldersList.Name)
                            subNode.ImageKey = UiText.dee()
                            subNode.SelectedImageKey = UiText.dee()
                            subNode.Tag = foldersList.FullName

                            ' The placeholder's image UiText.dfa() is what ProcessTreeNode looks
                            ' for before loading this subfolder.
                            subNode.Nodes.Add(foldersList.FullName, UiText.dgt(), UiText.dfa(), UiText.dfa())
                            iValue += 1
                            processStatusUpdater.OnProcessStatusUpdate(UiText.dgh(), CInt(iValue / total * 100))
                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf parentFolderNode.Nodes.Add), New Object() {subNode})
                        End If
                        foldersList = Nothing
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
                    End Try

                    If processStatusUpdater.IsCancelRequested Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dgs(), ex.Message)
            End Try

        End If

        ' Turns cancelling off after the walk, however the loop ended.
        processStatusUpdater.CanCancel = False
    End Sub

#End Region

#Region "Form Shown Event"
    ''' <summary>
    ''' populates the source tree nodes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Set before LoadSourceNodes so the select and expand events it raises are processed.
        Formcalled = True

        LoadSourceNodes()

        Me.Refresh()
        Me.Select()
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region " Load nodes.. "
    ''' <summary>
    ''' Loads the root nodes for the source tree
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadSourceNodes()
        ' Builds three root nodes: key UiText.dek() for drives, key UiText.dec() for workgroups,
        ' and key UiText.deb() for folders added through AddButton. Only the first two get a
        ' placeholder, so the third shows no expander until AddButton adds a child.
        SourceTreeView.Nodes.Clear()

        ' Nothing is passed for the UiText.deb() image, so it falls back to the application icon.
        InsertImageToImgList(UiText.dek(), GetIcon(UiText.def() & My.Computer.Name))
        InsertImageToImgList(UiText.deb(), Nothing)

        Dim computerNode, myDocumentsnode As TreeNode
        Dim desktopNode As TreeNode = SourceTreeView.Nodes.Add(UiText.dek(), UiText.dfm(), UiText.dek(), UiText.dek())
        desktopNode.Tag = ""

        computerNode = SourceTreeView.Nodes.Add(UiText.dec(), UiText.dfn(), UiText.dec(), UiText.dec())
        computerNode.Tag = ""

        myDocumentsnode = SourceTreeView.Nodes.Add(UiText.deb(), UiText.dgr(), UiText.deb(), UiText.deb())
        myDocumentsnode.Tag = ""

        ' Add a temporary node to enable the Expand '+' option
        desktopNode.Nodes.Add(UiText.dhx(), UiText.dhy(), UiText.dfa())
        computerNode.Nodes.Add(UiText.dhz(), UiText.dia(), UiText.dfa())

        ' Selecting the first root raises AfterSelect, which removes its placeholder and loads the
        ' drives. The Expand that follows finds no placeholder, so LinkToolstripItem stays False
        ' and nothing is added twice.
        SourceTreeView.SelectedNode = desktopNode
        desktopNode.Expand()
    End Sub
#End Region

#Region "After Node Expand"
    Private Sub SourceTreeView_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterExpand

        ' Expand and select both go through ProcessTreeNode, whose placeholder check lets
        ' whichever comes first do the loading.
        ProcessTreeNode(e.Node)

    End Sub

#End Region

#Region "After Node selection"

    Private Sub SourceTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SourceTreeView.AfterSelect

        ProcessTreeNode(e.Node)

    End Sub

#End Region

    ''' <summary>
    ''' Puts an existing folder typed in the text box under the UiText.deb() root, keyed by its
    ''' path, so adding it again just selects the existing node. For example, "D:\Data\\" is trimmed
    ''' to "D:\Data", and the display text is whatever follows the last UiText.cut().
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim myDocRoot As TreeNode = SourceTreeView.Nodes.Find(UiText.deb(), False)(0)

        Dim location As String = SourcePathTextBox.Text.Trim
        Dim validLocation As String
        Dim myItem As TreeNode
        Dim displayText As String

        Dim trimchar(0) As Char
        trimchar(0) = "\"c
        validLocation = location.TrimEnd(trimchar)

        If IO.Directory.Exists(validLocation) Then

            'Ensure that only the folder names are added to the folder tree
            displayText = validLocation.Substring(validLocation.LastIndexOf(UiText.cut()) + 1)
            ' When the last segment ends with UiText.ded(), UiText.cut() is put back on the key
            ' and Tag, while the display text stays unchanged.
            If displayText.EndsWith(UiText.ded()) Then
                validLocation &= UiText.cut()
            End If

            'check whether this item has to be added as a node to the My docs selection
            If Not myDocRoot.Nodes.ContainsKey(validLocation) Then
                myItem = myDocRoot.Nodes.Add(validLocation, displayText, UiText.dee(), UiText.dee())

                myItem.Tag = validLocation
                myDocRoot.Expand()
                ' Selecting the node raises AfterSelect and so reaches ExpandTreeNode. For a
                ' FullPath under the UiText.dgr() root, that method uses the Tag and loads
                ' subfolders even without a placeholder.
                SourceTreeView.SelectedNode = myItem
            Else
                myItem = myDocRoot.Nodes.Find(validLocation, False)(0)
                myDocRoot.Expand()
                SourceTreeView.SelectedNode = myItem
            End If

        Else
            MessageBox.Show(UiText.deh() & validLocation & UiText.dei(), UiText.dej(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

#Region "ProcessTreeNode"

    ''' <summary>
    ''' Runs on every expand and select once the form is shown. A node whose only child has image
    ''' key UiText.dfa() holds a placeholder; removing it sets LinkToolstripItem so that
    ''' ExpandTreeNode builds the children. The text box is then filled from Tag or from the
    ''' adjusted FullPath, and the node goes through ProcessNow.
    ''' </summary>
    Private Sub ProcessTreeNode(ByVal nodeToProcess As TreeNode)

        ' Reset on each call so that only a placeholder removed in this call lets children be
        ' added.
        LinkToolstripItem = False

        If Not Formcalled Then Exit Sub

        If nodeToProcess IsNot Nothing Then

            Try
                If nodeToProcess.GetNodeCount(False) = 1 Then
                    'If the first item is the dummy, then remove it
                    'so that the process operation on the nodes 
                    'including this and its sub nodes can be executed.
                    Dim refNode As TreeNode = nodeToProcess.FirstNode
                    If refNode IsNot Nothing AndAlso refNode.ImageKey = UiText.dfa() Then
                        refNode.Remove()
                        LinkToolstripItem = True
                    End If
                End If

                If nodeToProcess.TreeView Is SourceTreeView Then

                    ' For this prefix the node's stored Tag is shown instead of a path derived
                    ' from FullPath.
                    If nodeToProcess.FullPath.StartsWith(UiText.dfb()) Then
                        'add the selected folder to the text box
                        SourcePathTextBox.Text = CStr(nodeToProcess.Tag)
                        ProcessNow(nodeToProcess, UiText.Џ())

                    Else
                        Dim foldername As String = nodeToProcess.FullPath

                        ' Strips the root text: under UiText.del() it is dropped, and under
                        ' UiText.deg() it is replaced by UiText.def().
                        If foldername.StartsWith(UiText.del()) Then
                            foldername = foldername.Substring(UiText.del().Length)
                        ElseIf foldername.StartsWith(UiText.deg()) Then
                            foldername = foldername.Substring(UiText.deg().Length)
                            foldername = UiText.def() & foldername
                        End If
                        SourcePathTextBox.Text = foldername

                        ProcessNow(nodeToProcess, UiText.Џ())

                    End If
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dew(), UiText.dfc(), ex.Message)
            Finally
                SourceTreeView.EndUpdate()
                Cursor.Current = Cursors.Default
            End Try
        End If

    End Sub
#End Region

#Region "ProcessNOw"
    ''' <summary>
    ''' Each call makes a fresh ProcessStatusUpdater. Assigning the WithEvents field hooks
    ''' ProcessStarted, StartProcess is given processname and context, and clearing the field
    ''' unhooks it again. cmdOK_Click reads NTFSFilepath right after its first call, and that list
    ''' is filled inside ProcessStarted.
    ''' </summary>
    Private Sub ProcessNow(ByVal context As Object, ByVal processname As String)
        processStatusUpdater = New ProcessStatusUpdater( _
                                True, _
                                ProcessStartThreadUsage.IsLongProcess _
                                )

        Me.Refresh()

        processStatusUpdater.StartProcess(Me, processname, context)

        processStatusUpdater = Nothing

    End Sub

#End Region

#Region "radiobutton changed.."

    Private Sub RadShare_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadBoth.CheckedChanged, RadShare.CheckedChanged, RadNTFS.CheckedChanged
        ' ShareToolstrip is enabled for Share and Both (flags 3 and 1), whose lookups reach
        ' TryReadDescretionaryAcls with _networkcreds; NTFS only (flag 2) never uses those
        ' credentials.
        ShareToolstrip.Enabled = (Not RadNTFS.Checked)
    End Sub

#End Region
End Class
End Namespace
