' Lets the user pick a target from a combo list and gathers permission principals for it into
' public lists (users, roles, readers, contributors, owners, extra users and groups), which the
' caller reads once the dialog is done. Clicking OK turns the chosen entry into a site URL and
' list name, or a folder name, and starts a BackgroundTask. The work then continues in the
' BackgroundTaskCompleted handler, which dispatches on the process name and may queue further runs
' that return to the same handler. List and item modes read a table and either copy its first
' column or open each listed web and queue role-assignment or principal reads. Folder and library
' modes read a table of paths and queue access-rule scans of file-system entries, using the
' credentials set through the split-button menus.
Imports System.IO
Imports System.Net
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.UI
Imports App.Wizard
Imports ReportData
Imports SourceModels
Imports ConnectionTypes
Imports LoggerProvider
Imports ApplicationHost
Imports WizardViews
Imports RemoteSiteModel
Namespace Dialogs
Public Class PermissionsForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only the instance currently held in this WithEvents field raises into the completed handler.
    ''' Assigning a new instance, as TaskListAssign does, detaches the previous one.
    ''' </summary>
    Private WithEvents _TaskListAssignObj As New BackgroundTask(False)
    ''' <summary>
    ''' Shared reader used by every load routine for role assignments, principals, file-system
    ''' access rules, account names and effective rights.
    ''' </summary>
    Private _AclReader As New AclReader()
    ''' <summary>
    ''' Connection created in the list/item branch of the completed handler to open each row's web;
    ''' it is recreated on each such run.
    ''' </summary>
    Private _StatusStrip As ClientConnection
    ''' <summary>
    ''' Holds the message of a failed role-assignment or principal read from the completed handler.
    ''' </summary>
    Dim _ExceptionError As String
    Dim oSPOWeb As Microsoft.SharePoint.Client.Web
    Dim _index As Integer
    Dim _PercentageComplete As Integer
    Dim _PercentageProgress As Integer
    Dim SiteCollectionURL As String
    Dim _ObjectType As RemoteObjectType = RemoteObjectType.None
    Dim _ObjectModel As Object = Nothing
    ''' <summary>
    ''' Credential used to open webs and build site contexts. SpDifferentContextItem_Click replaces
    ''' it and CurrentContextItem_Click resets it.
    ''' </summary>
    Dim _SiteCredential As ICredentials = CredentialCache.DefaultCredentials
    ''' <summary>
    ''' Credential passed to ReadSharePermissions; DifferentContextItem_Click sets it from the
    ''' credential dialog.
    ''' </summary>
    Dim _SiteNetworkCredential As NetworkCredential = New NetworkCredential
    Dim _SiteUrl As String
    Dim _ClientId As String
    ''' <summary>
    ''' Mode flags from the constructor. Folder or library selects the path-scanning branch and list
    ''' or item the site-reading branch; folder and list also choose the per-row process inside
    ''' those branches.
    ''' </summary>
    Dim _AssignFolderPermission As Boolean
    Dim _AssignListPermission As Boolean
    Dim _AssignLibraryPermission As Boolean
    Dim _AssignItemPermission As Boolean

    Private _Users As New List(Of String)
    Private _Roles As New List(Of String)
    Private _DirectUsers As New List(Of String)
    Private _Readers As New List(Of String)
    Private _Contributors As New List(Of String)
    Private _Owners As New List(Of String)
    Private _ExtraUsers As New List(Of String)
    Private _ExtraGroups As New List(Of String)
    ''' <summary>
    ''' Key is the text shown in TaskListCombo; value is the process info handed to WizardContext
    ''' and compared in cmdOK_Click.
    ''' </summary>
    Dim _targetTaskLists As New Dictionary(Of String, String)

    Public Sub New(ByVal SPOLibrary As Dictionary(Of String, String), Optional ByVal bAssignFolderPermission As Boolean = False, Optional ByVal bAssignListPermission As Boolean = False, Optional ByVal bAssignLibraryPermission As Boolean = False, Optional ByVal bAssignItemPermission As Boolean = False)
        MyBase.New()
        InitializeComponent()
        ' Keeps the caller's dictionary reference, so Form_Load lists whatever it holds when the
        ' form loads.
        _targetTaskLists = SPOLibrary
        _AssignFolderPermission = bAssignFolderPermission
        _AssignListPermission = bAssignListPermission
        _AssignLibraryPermission = bAssignLibraryPermission
        _AssignItemPermission = bAssignItemPermission
        Me.Text = Strings2.dnp()
        ' Banner priority is folder, then library, then list, then item. If several flags are set
        ' the first wins; with none set the designer text stays.
        If bAssignFolderPermission Then
            BannerLabel.Text = Strings2.dnq()
        ElseIf bAssignLibraryPermission Then
            BannerLabel.Text = Strings2.dnr()
        ElseIf bAssignListPermission Then
            BannerLabel.Text = Strings2.hlx()
        ElseIf bAssignItemPermission Then
            BannerLabel.Text = Strings2.dns()
        End If
        ' SpToolStrip is also the one shown when no flag is set.
        If bAssignFolderPermission Or bAssignLibraryPermission Then
            ShareToolStrip.Visible = True
            SpToolStrip.Visible = False
        Else
            ShareToolStrip.Visible = False
            SpToolStrip.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Account names from folder and library scans. The access-rule path adds each name once, while
    ''' the table-copy branch appends rows as they come. The setter replaces the list later appends
    ''' go into.
    ''' </summary>
    Public Property Users() As List(Of String)
        Get
            Return _Users
        End Get
        Set(value As List(Of String))
            _Users = value
        End Set
    End Property


    ''' <summary>
    ''' Distinct string forms of effective rights; a flags value prints as names joined by commas,
    ''' such as "ReadAndExecute, Synchronize".
    ''' </summary>
    Public Property Roles() As List(Of String)
        Get
            Return _Roles
        End Get
        Set(value As List(Of String))
            _Roles = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with assignment code 0 from LoadSitePermissions, or first-column values read in
    ''' list mode.
    ''' </summary>
    Public Property DirectUsers() As List(Of String)
        Get
            Return _DirectUsers
        End Get
        Set(value As List(Of String))
            _DirectUsers = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with assignment code 1.
    ''' </summary>
    Public Property Readers() As List(Of String)
        Get
            Return _Readers
        End Get
        Set(value As List(Of String))
            _Readers = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with assignment code 2.
    ''' </summary>
    Public Property Contributors() As List(Of String)
        Get
            Return _Contributors
        End Get
        Set(value As List(Of String))
            _Contributors = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with any assignment code other than 0, 1 or 2.
    ''' </summary>
    Public Property Owners() As List(Of String)
        Get
            Return _Owners
        End Get
        Set(value As List(Of String))
            _Owners = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with code 0 from LoadExtraPrincipals, or first-column values read in item mode.
    ''' </summary>
    Public Property ExtraUsers() As List(Of String)
        Get
            Return _ExtraUsers
        End Get
        Set(value As List(Of String))
            _ExtraUsers = value
        End Set
    End Property


    ''' <summary>
    ''' Principals with any non-zero code from LoadExtraPrincipals.
    ''' </summary>
    Public Property ExtraGroups() As List(Of String)
        Get
            Return _ExtraGroups
        End Get
        Set(value As List(Of String))
            _ExtraGroups = value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' With no selection, DialogResult None keeps a modal dialog open and only the error
            ' box shows.
            If String.IsNullOrEmpty(TaskListCombo.Text.ToString()) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                MessageBox.Show(Strings2.dnm(), Strings2.dnn(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Dim ContextText As String = TaskListCombo.Text.ToString()
                Dim SPOProcessInfo As String
                ' A combo text that is not a key leaves SPOProcessInfo as Nothing, and the
                ' WizardContext is still built with it.
                Dim isFound = _targetTaskLists.TryGetValue(ContextText, SPOProcessInfo)
                Dim spobjectinfo = New WizardContext(ContextText, SPOProcessInfo)
                If spobjectinfo IsNot Nothing Then
                    Dim SPOFolderName = String.Empty
                    Dim SPOFolderPath = String.Empty
                    ' When the info equals Strings2.dno(), only a target name is taken and the
                    ' path stays empty. Otherwise the pair is web URL and list name, which the dng
                    ' and dnj branches read as elements 0 and 1.
                    If SPOProcessInfo = Strings2.dno() Then
                        SPOFolderName = spobjectinfo.GetImportItems().GetTargetName()
                    Else
                        SPOFolderName = spobjectinfo.GetLocation().GetWebUrl()
                        SPOFolderPath = spobjectinfo.GetLocation().GetListName()
                    End If
                    ' Folder or library mode requests dnj, which reads a table of paths. List or
                    ' item mode requests dng, which reads a table of webs or principals.
                    If _AssignFolderPermission Or _AssignLibraryPermission Then
                        TaskListAssign(New Object() {SPOFolderName, SPOFolderPath}, Strings2.dnj())
                    Else
                        TaskListAssign(New Object() {SPOFolderName, SPOFolderPath}, Strings2.dng())
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure keeps the dialog open and shows the message under the form title.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Continues whatever process just finished. e.ProcessStartInfo() is the object array given to
    ''' RunProcess, and branches below start further processes that come back here, so one OK click
    ''' can fan out into many runs.
    ''' </summary>
    Private Sub _TaskListAssignObj_BackgroundTaskCompleted(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles _TaskListAssignObj.BackgroundTaskCompleted
        Select Case e.ProcessName
            Case Strings2.dnc()
                Try
                    ' Element 0 must be a SiteContext, as queued by the dng branch.
                    LoadSitePermissions(CType(e.ProcessStartInfo()(0), SiteContext))
                Catch tse As SharePointException
                    If Not tse.InnerException Is Nothing Then
                    Else
                        _ExceptionError = tse.Message
                    End If
                Catch ex As ApplicationException
                    ' Application errors go to the error log rather than _ExceptionError.
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.cus(), Strings2.cvb(), ex.Message)
                Catch ex As Exception
                    _ExceptionError = ex.Message
                End Try
            Case Strings2.dnd()
                Try
                    LoadExtraPrincipals(CType(e.ProcessStartInfo()(0), SiteContext))
                Catch tse As SharePointException
                    If Not tse.InnerException Is Nothing Then
                    Else
                        _ExceptionError = tse.Message
                    End If
                Catch ex As ApplicationException
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.cus(), Strings2.cvb(), ex.Message)
                Catch ex As Exception
                    _ExceptionError = ex.Message
                End Try
            Case Strings2.dne()
                ' Element 1 must be an integer string. Integer.Parse runs before the Try, so a bad
                ' value leaves this handler uncaught.
                Dim Folderpath = e.ProcessStartInfo()(0).ToString()
                Dim Typecode = Integer.Parse(e.ProcessStartInfo()(1).ToString())
                Try
                    ' A file is scanned directly and a directory together with its immediate
                    ' entries. A path that is neither is skipped, and errors here are swallowed.
                    If File.Exists(Folderpath) Then
                        TaskListAssignListItemInFolder(Folderpath, Typecode)
                    ElseIf Directory.Exists(Folderpath) Then
                        TaskListAssignListItems(Folderpath, Typecode)
                    End If
                Catch ex As Exception
                End Try
            Case Strings2.dnf()
                Dim Folderpath = e.ProcessStartInfo()(0).ToString()
                Try
                    ' For a file, its effective-rights strings go to Roles; a directory is scanned
                    ' with type code 1.
                    If File.Exists(Folderpath) Then
                        TaskListAssignFolderListItems(Folderpath)
                    ElseIf Directory.Exists(Folderpath) Then
                        TaskListAssignListItems(Folderpath, 1)
                    End If
                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dbc(), ex.Message)
                End Try
            Case Strings2.dng()
                ' Marquee progress while the list is read; LoadSitePermissions and
                ' LoadExtraPrincipals turn it off once a count is known.
                _TaskListAssignObj.SetMarqueeStyle(True)
                _TaskListAssignObj.ShowStatusText(Strings2.crq())
                Dim SiteURL = e.ProcessStartInfo()(0).ToString()
                Dim ListName = e.ProcessStartInfo()(1).ToString()
                Try
                    Dim TargetList As New ReportTableReader
                    ' When ReadList returns False, every output list stays unchanged.
                    If TargetList.ReadList(SiteURL, ListName, False) Then
                        ' A table with the cxh column lists webs, and each one is opened and its
                        ' principals read in a nested run. Otherwise the first column itself is
                        ' taken as principal names.
                        If TargetList.GetTable().Columns.Contains(Strings2.cxh()) Then
                            Dim listItem As SiteItemInfo = Nothing
                            _StatusStrip = New ClientConnection(_SiteCredential, ActivityExport.bs.ble(), StsProvider.Office365, Nothing)
                            For Each TaskListRow As DataRow In TargetList.GetTable().Rows
                                ' The previous row's item is disposed before the next connect, so
                                ' at most one is held; the last one is disposed after the loop.
                                If listItem IsNot Nothing Then
                                    listItem.Dispose()
                                    listItem = Nothing
                                End If
                                listItem = _StatusStrip.ConnectToWeb(TaskListRow(Strings2.cxh()).ToString(), "")
                                If listItem IsNot Nothing Then
                                    ' The context is built with _SiteCredential from the row's
                                    ' object URL and queued as element 0 for dnc in list mode or
                                    ' dnd in item mode. With neither flag, nothing is queued.
                                    Dim listContext As SiteContext = _AclReader.GetSiteContext(listItem.GetObjectUrl(), _SiteCredential)
                                    If _AssignListPermission Then
                                        _TaskListAssignObj.RunProcess(Me, Strings2.dnc(), New Object() {listContext})
                                    ElseIf _AssignItemPermission Then
                                        _TaskListAssignObj.RunProcess(Me, Strings2.dnd(), New Object() {listContext})
                                    End If
                                End If
                            Next
                            If listItem IsNot Nothing Then
                                listItem.Dispose()
                                listItem = Nothing
                            End If
                        Else
                            For Each TaskListRow As DataRow In TargetList.GetTable().Rows
                                If _AssignListPermission Then
                                    ' List mode fills DirectUsers and any other mode ExtraUsers;
                                    ' rows are appended without a duplicate check.
                                    _DirectUsers.Add(TaskListRow(0).ToString())
                                Else
                                    _ExtraUsers.Add(TaskListRow(0).ToString())
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.dnh(), Strings2.dni(), ex.Message)
                End Try
            Case Strings2.dnj()
                _TaskListAssignObj.SetMarqueeStyle(True)
                _TaskListAssignObj.ShowStatusText(Strings2.crq())
                Dim SiteURL = e.ProcessStartInfo()(0).ToString()
                Dim LibName = e.ProcessStartInfo()(1).ToString()
                Try
                    Dim TargetList As New ReportTableReader
                    If TargetList.ReadList(SiteURL, LibName, False) Then
                        ' A table with the cxl column lists paths, and each row starts its own
                        ' TaskListAssign with the path and Strings2.dnk() as element 1: dne in
                        ' folder mode, dnf otherwise. Tables without that column copy their first
                        ' column into Users in either mode.
                        If TargetList.GetTable().Columns.Contains(Strings2.cxl()) Then
                            For Each TaskListRow As DataRow In TargetList.GetTable().Rows
                                If _AssignFolderPermission Then
                                    TaskListAssign(New Object() {TaskListRow(Strings2.cxl()).ToString(), Strings2.dnk()}, Strings2.dne())
                                Else
                                    TaskListAssign(New Object() {TaskListRow(Strings2.cxl()).ToString(), Strings2.dnk()}, Strings2.dnf())
                                End If
                            Next
                        Else
                            For Each TaskListRow As DataRow In TargetList.GetTable().Rows
                                If _AssignFolderPermission Then
                                    _Users.Add(TaskListRow(0).ToString())
                                Else
                                    _Users.Add(TaskListRow(0).ToString())
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog(Strings2.dnh(), Strings2.dnl(), ex.Message)
                End Try
        End Select

    End Sub
    Private Sub LoadSitePermissions(ByVal sourceContext As SiteContext, Optional ByVal SiteUrl As String = "", Optional ByVal _credential As System.Net.ICredentials = Nothing)
        Try
            _TaskListAssignObj.SetMarqueeStyle(False)

            Dim Tasklistassign As String = String.Empty
            ' ReadRoleAssignments returns a principal-to-code map and reports failure through the
            ' ByRef string. A non-empty string means the map is ignored and the URL and message
            ' are logged.
            Dim TListDictionary = _AclReader.ReadRoleAssignments(sourceContext, Tasklistassign)
            If String.IsNullOrEmpty(Tasklistassign) Then
                ' Set the row count as zero
                _index = 0
                ' Set the total row count
                _PercentageComplete = TListDictionary.Count
                ' Entries are appended without a duplicate check, so a principal read from two
                ' contexts lands twice in the same list.
                For Each TaskListKeyValue In TListDictionary
                    _index += 1
                    ' VB "/" divides in floating point and the Integer assignment rounds. Entry 1
                    ' of 3 gives 33.3, stored as 33, and entry 3 of 3 gives 100. An empty map
                    ' never enters the loop, so there is no division by zero.
                    _PercentageProgress = ((_index / _PercentageComplete) * 100)
                    If TaskListKeyValue.Value = 0 Then
                        _DirectUsers.Add(TaskListKeyValue.Key)
                    ElseIf TaskListKeyValue.Value = 1 Then
                        _Readers.Add(TaskListKeyValue.Key)
                    ElseIf TaskListKeyValue.Value = 2 Then
                        _Contributors.Add(TaskListKeyValue.Key)
                    Else
                        _Owners.Add(TaskListKeyValue.Key)
                    End If
                    _TaskListAssignObj.ShowStatusText(Strings2.dna(), ((_index / _PercentageComplete) * 100))
                    ' Cancel is checked after the current entry is stored, so cancelling keeps
                    ' partial results.
                    If _TaskListAssignObj.CancelRequested() Then
                        Exit For
                    End If
                Next
            Else
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.dmy(), Strings2.dnb(), sourceContext.Url, Tasklistassign)
            End If
        Catch ex As Exception
            ' Errors are shown here and not rethrown, so the completed handler's Catch blocks
            ' never see them.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub LoadExtraPrincipals(ByVal sourceContext As SiteContext, Optional ByVal SiteUrl As String = "", Optional ByVal _credential As System.Net.ICredentials = Nothing)
        Try
            _TaskListAssignObj.SetMarqueeStyle(False)
            Dim Tasklistassign As String = String.Empty
            Dim TListDictionary = _AclReader.ReadPrincipals(sourceContext, Tasklistassign)

            If String.IsNullOrEmpty(Tasklistassign) Then
                _index = 0
                ' Set the total row count
                _PercentageComplete = TListDictionary.Count
                ' Code 0 means a user and any other code a group. Names already present are
                ' skipped, so principals from many webs merge without repeats.
                For Each TaskListKeyValue In TListDictionary
                    _index += 1
                    _PercentageProgress = ((_index / _PercentageComplete) * 100)
                    If TaskListKeyValue.Value = 0 Then
                        If Not _ExtraUsers.Contains(TaskListKeyValue.Key) Then
                            _ExtraUsers.Add(TaskListKeyValue.Key)
                        End If
                    Else
                        If Not _ExtraGroups.Contains(TaskListKeyValue.Key) Then
                            _ExtraGroups.Add(TaskListKeyValue.Key)
                        End If
                    End If
                    _TaskListAssignObj.ShowStatusText(Strings2.dmx(), ((_index / _PercentageComplete) * 100))
                    If _TaskListAssignObj.CancelRequested() Then
                        Exit For
                    End If
                Next
            Else
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.dmy(), Strings2.dmz(), sourceContext.Url, Tasklistassign)
            End If
        Catch ex As Exception
            ' As in LoadSitePermissions, errors end in a message box and are not rethrown.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Context menu for selecting the current user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SpCurrentContextItem_Click(sender As Object, e As EventArgs) Handles SpCurrentContextItem.Click
        ' CallByName reads the sender's property named by Strings2.dmu() late-bound, so any menu
        ' item exposing it works. The credential is not touched here, unlike in
        ' CurrentContextItem_Click.
        SpCredentialSplitButton.Text = CStr(CallByName(sender, Strings2.dmu(), CallType.Get))
    End Sub


    ''' <summary>
    ''' Context menu for selecting the different user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SpDifferentContextItem_Click(sender As Object, e As EventArgs) Handles SpDifferentContextItem.Click
        Dim credentials As New CredentialDialog(False)
        If credentials.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Kvmqi becomes the credential used for web connections and site contexts in list and
            ' item mode.
            _SiteCredential = credentials.Kvmqi
            SpCredentialSplitButton.Text = credentials.gim
        End If
    End Sub


    ''' <summary>
    ''' Scans the folder itself, then each immediate entry once without recursing: each entry goes
    ''' to a routine that reads only that entry's own rules.
    ''' </summary>
    Private Sub TaskListAssignListItems(ByVal _folderPath As String, Optional ByVal _Typecode As Integer = 1)
        Dim directories As String() = Nothing
        Dim files As String() = Nothing
        Dim processedItemCount As Integer = 0
        Dim totalItemCount As Integer = 0
        ' Set True here and False at the end. Each step below catches its own exceptions, so the
        ' closing call is reached even when a scan fails.
        _TaskListAssignObj.__nf0af8cc65dc0498c2851cd99(True)
        Try
            TaskListAssignListItemInFolder(_folderPath, _Typecode)
            directories = Directory.GetDirectories(_folderPath)
            files = Directory.GetFiles(_folderPath)
            processedItemCount = 0
            ' The total counts every entry, including system ones. With 3 files and 2 directories
            ' it is 5, so after both directories the status shows 2/5 = 40. Skipped system entries
            ' are never counted as processed, so the status can end under 100.
            totalItemCount = files.Length + directories.Length
        Catch ex As Exception
            ' If listing fails, both arrays become Nothing. The directory block is skipped, and
            ' the file loop then throws into its outer Catch, which logs the error.
            processedItemCount = 0
            totalItemCount = 0
            directories = Nothing
            files = Nothing
        End Try
        Dim subFolderPath As String
        If Not directories Is Nothing Then
            Try
                _TaskListAssignObj.__nf0af8cc65dc0498c2851cd99(True)
                For Each subFolderPath In directories
                    Try
                        Dim subfolder As New DirectoryInfo(subFolderPath)
                        If (subfolder.Attributes And FileAttributes.System) <> 0 Then
                        Else
                            ' Folder mode collects users per entry with the caller's type code;
                            ' other modes collect role strings.
                            If _AssignFolderPermission Then
                                TaskListAssignListItemInFolder(subFolderPath, _Typecode)
                            Else
                                TaskListAssignFolderListItems(subFolderPath)
                            End If
                            processedItemCount += 1
                            _TaskListAssignObj.ShowStatusText(Strings2.dmv(), CInt((processedItemCount / totalItemCount) * 100))
                        End If
                        subfolder = Nothing
                    Catch ex As Exception
                        LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dax(), ex.Message)
                    End Try
                    ' A cancel here ends only the directory loop; the file loop checks again after
                    ' its first file.
                    If _TaskListAssignObj.CancelRequested() Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                LogManager.GetErrorLogWriter().WriteToLog(Strings2.cyk(), Strings2.dax(), ex.Message)
            End Try
        End If
        Dim filePath As String
        Try
            For Each filePath In files
                Dim targetfile As FileInfo
                Try
                    targetfile = New FileInfo(filePath)
                    If (targetfile.Attributes And FileAttributes.System) <> 0 Then
                    Else
                        If _AssignFolderPermission Then
                            TaskListAssignListItemInFolder(filePath, _Typecode)
                        Else
                            TaskListAssignFolderListItems(filePath)
                        End If
                        processedItemCount += 1
                        _TaskListAssignObj.ShowStatusText(Strings2.dmw(), CInt((processedItemCount / totalItemCount) * 100))
                    End If
                Catch ex As Exception
                    LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dbc(), ex.Message)
                Finally
                    targetfile = Nothing
                End Try
                If _TaskListAssignObj.CancelRequested() Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogManager.GetErrorLogWriter().WriteToLog("", Strings2.dax(), ex.Message)
        Finally
            directories = Nothing
            files = Nothing
        End Try
        _TaskListAssignObj.__nf0af8cc65dc0498c2851cd99(False)
    End Sub
    Private Sub TaskListAssignListItemInFolder(ByVal _folderPath As String, ByVal _Typecode As Integer)
        Dim loginfo As Boolean
        Dim ErrorText As String = String.Empty
        Dim successInfo As String = String.Empty
        Try
            If _Typecode = 1 Then
                For Each folderUser As FileSystemAccessRule In _AclReader.GetAccessRules(_folderPath)
                    'Collect all the users
                    Dim UserName As String = _AclReader.ResolveAccountName(successInfo, CType(folderUser.IdentityReference, SecurityIdentifier))
                    If Not _Users.Contains(UserName) Then
                        _Users.Add(UserName)
                    End If
                Next
                If loginfo Then
                    Dim RoleText As String = String.Empty
                    For Each SPOUsername As String In _AclReader.ReadSharePermissions(successInfo, ErrorText, _SiteNetworkCredential, RoleText).Keys
                        If Not _Users.Contains(SPOUsername) Then
                            _Users.Add(SPOUsername)
                        End If
                    Next
                    Return
                End If
            ElseIf _Typecode = 2 Then
                ' Type code 2 also collects users, one name per account; two rules for the same
                ' account add a single name.
                For Each foldergrouplist As FileSystemAccessRule In _AclReader.GetAccessRules(_folderPath)
                    Dim folderUserName = _AclReader.ResolveAccountName(successInfo, CType(foldergrouplist.IdentityReference, SecurityIdentifier))
                    If Not _Users.Contains(folderUserName) Then
                        _Users.Add(folderUserName)
                    End If
                Next
            Else
                If loginfo Then
                    Dim group As String = String.Empty
                    For Each SPOUsername As String In _AclReader.ReadSharePermissions(successInfo, ErrorText, _SiteNetworkCredential, group).Keys
                        If Not _Users.Contains(SPOUsername) Then
                            _Users.Add(SPOUsername)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ' Errors are shown, not rethrown, so callers carry on with the next entry.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Has no Try, so failures propagate to the caller: TaskListAssignListItems logs per entry and
    ''' the dnf branch logs once.
    ''' </summary>
    Private Sub TaskListAssignFolderListItems(ByVal _folderPath As String)
        Dim folderrights As System.Security.AccessControl.FileSystemRights

        For Each folderUser As FileSystemAccessRule In _AclReader.GetAccessRules(_folderPath)
            ' Two accounts with equal rights add one string, since Roles keeps distinct values.
            folderrights = _AclReader.ReadEffectiveRights(_folderPath, "", folderUser.IdentityReference.Value.ToString)
            If Not _Roles.Contains(folderrights.ToString()) Then
                _Roles.Add(folderrights.ToString())
            End If
        Next
    End Sub

    Private Sub CurrentContextItem_Click(sender As Object, e As EventArgs) Handles CurrentContextItem.Click
        CredentialSplitButton.Text = CStr(CallByName(sender, Strings2.dmu(), CallType.Get))
        ' Restores both credentials to the process defaults, so later reads use the logged-on
        ' account.
        _SiteCredential = CredentialCache.DefaultCredentials
        _SiteNetworkCredential = New NetworkCredential
    End Sub

    Private Sub DifferentContextItem_Click(sender As Object, e As EventArgs) Handles DifferentContextItem.Click
        Dim credentials As New CredentialDialog(False)
        If credentials.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Kvmqi must be a NetworkCredential, or the cast throws out of this handler. Only
            ' _SiteNetworkCredential changes; _SiteCredential keeps its value.
            _SiteNetworkCredential = CType(credentials.Kvmqi, NetworkCredential)
            CredentialSplitButton.Text = credentials.gim
        End If
    End Sub

    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Combo entries appear in the dictionary's enumeration order.
        For Each group As KeyValuePair(Of String, String) In _targetTaskLists
            TaskListCombo.Items.Add(group.Key)
        Next
    End Sub

    Private Sub TaskListAssign(ByVal requestObject As Object, ByVal requestType As String)
        ' Assigning the WithEvents field attaches the BackgroundTaskCompleted handler to this new
        ' instance. Every request therefore gets its own task object.
        _TaskListAssignObj = New BackgroundTask(True, ProcessStartThreadUsage.NewThread)
        ' Repaints the form before the new task starts its run.
        Me.Refresh()
        _TaskListAssignObj.RunProcess(Me, requestType, requestObject)
    End Sub
End Class
End Namespace
