Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The other version's connection dialogs of the importer (027 Dialogs): SharePointConnectForm (a site's content as
''' folders, files, lists), PermissionsForm (a target list's site permissions and principals) and FileBrowserForm (local
''' items picked for a task's destination), against a site of the SharePoint stand-in (127.0.0.1, a free port; its store
''' read through the client library). Their connection is refused by 032's request-parity check (hidden key values), so
''' each test starts behind it: the dialog is handed the site's context, or its tree the connection, as the dialog hands
''' them on once connected.
''' </summary>
Public Class ImportConnectionDialogsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "connection-dialogs-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly SiteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer
    Private ReadOnly _credentials As New NetworkCredential("admin", "admin-pw", "TEST")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        SiteUrl = "http://127.0.0.1:" & port & "/sites/importer"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        Dim web As StoreWeb = SiteStore.EnsureWeb(SiteUrl, "Importer", "TEST\admin")
        Dim library As StoreList = SiteStore.CreateList(web, "Shared Documents", 101)
        library.NewItem(1, library.RootUrl & "/2024")
        library.NewItem(0, library.RootUrl & "/summary.txt")
        library.Save()
        Dim tasks As StoreList = SiteStore.CreateList(web, "Tasks", 100)
        CType(tasks.NewItem(0, tasks.RootUrl & "/1_.000")("Values"), JObject)("Title") = "Call the team"
        tasks.Save()
        ' A group of readers with its role on the site, beside the owner the site was made with (full control).
        Dim site As StoreSite = web.Site
        Dim groupId As Integer = site.NewPrincipalId()
        site.Groups.Add(New JObject(New JProperty("Id", groupId), New JProperty("Title", "Site Readers"), New JProperty("Description", ""), New JProperty("OwnerId", 1), New JProperty("Users", New JArray())))
        Dim reader As JObject = site.RoleDefinitions.OfType(Of JObject)().First(Function(role) CInt(role("RoleTypeKind")) = 2)
        web.RoleAssignments.Add(New JObject(New JProperty("PrincipalId", groupId), New JProperty("RoleDefinitionIds", New JArray(reader("Id")))))
        site.Save()
        web.Save()
        System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile), _
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        _server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The dialog's runner (a WithEvents field), started with a process and the site's context.</summary>
    Private Sub RunBehindConnection(ByVal form As Form, ByVal runnerName As String, ByVal processName As String)
        Dim runner As WizardViews.BackgroundTask = CType(form.GetType().GetProperty(runnerName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), WizardViews.BackgroundTask)
        Dim context As New ConnectionTypes.SiteContext(SiteUrl, _credentials)
        runner.RunProcess(form, processName, New Object() {context})
    End Sub

    ''' <summary>032's connection once its request-parity check has let it through: its plain constructor, the
    ''' credentials, Windows sign-in and its protocol managers (as SelectItemsDialogTests builds it).</summary>
    Private Function ConnectionBehindParity() As HttpRequestManager
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        Dim setField = Sub(name As String, value As Object) GetType(HttpRequestManager).GetField(name, flags).SetValue(manager, value)
        setField("_credentials", _credentials)
        setField("_provider", StsProvider.Default)
        setField("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In New Type() {GetType(SoapRequestManager), GetType(RestRequestManager), GetType(CSOMRequestManager), GetType(RpcRequestManager)}
            setField("_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        Return manager
    End Function

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub ConnectFormSortsTheSitesContentIntoFoldersFilesAndLists()
        Using dialog As New Dialogs.SharePointConnectForm(True, False)
            dialog.Show()
            RunBehindConnection(dialog, "SummaryTask", App.Wizard.Strings2.dot())
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal(New String() {"Shared Documents", "Tasks"}, dialog.ListNames.OrderBy(Function(name) name).ToArray())
            Assert.Equal(New String() {"2024"}, dialog.FolderNames.ToArray())
            Assert.Equal(New String() {"summary.txt"}, dialog.FileNames.ToArray())
            Assert.Equal(New String() {"Call the team"}, dialog.OtherNames.ToArray())
        End Using
        ' The migration-log flavour: only the libraries' folders and files.
        Using dialog As New Dialogs.SharePointConnectForm(False, True)
            dialog.Show()
            RunBehindConnection(dialog, "SummaryTask", App.Wizard.Strings2.dou())
            Assert.Equal(New String() {"2024"}, dialog.SiteFolderNames.ToArray())
            Assert.Equal(New String() {"summary.txt"}, dialog.SiteFileNames.ToArray())
            Assert.Empty(dialog.ListNames)
        End Using
    End Sub

    <Fact>
    Public Sub PermissionsFormReadsTheSitesPermissionLevelsAndPrincipals()
        Dim targets As New Dictionary(Of String, String) From {{"Tasks", SiteUrl & "/Lists/Tasks"}}
        Using dialog As New Dialogs.PermissionsForm(targets, False, True, False, False)
            dialog.Show()
            Dim taskLists As ComboBox = CType(dialog.Controls.Find("cboTaskList", True)(0), ComboBox)
            Assert.Equal(New Object() {"Tasks"}, taskLists.Items.Cast(Of Object)().ToArray())
            ' List permissions: the owner given full control directly, the group by its role.
            RunBehindConnection(dialog, "_TaskListAssignObj", App.Wizard.Strings2.dnc())
            Assert.Equal(New String() {"TEST\admin"}, dialog.DirectUsers.ToArray())
            Assert.Equal(New String() {"Site Readers"}, dialog.Readers.ToArray())
            Assert.Empty(dialog.Owners)
            ' Item permissions: the site's users and groups.
            RunBehindConnection(dialog, "_TaskListAssignObj", App.Wizard.Strings2.dnd())
            Assert.Equal(New String() {"TEST\admin"}, dialog.ExtraUsers.ToArray())
            Assert.Equal(New String() {"Site Readers"}, dialog.ExtraGroups.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub FileBrowserAddsTheLocalFolderUnderTheTypedDestination()
        Dim source As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(source)
        System.IO.File.WriteAllText(Path.Combine(source, "summary.txt"), "the summary")
        Dim manager As HttpRequestManager = ConnectionBehindParity()
        Dim task As New ImportModel.ContentSource("", Res.TASK_COMMAND_LINE)
        task.TaskName = "BrowseItems"
        task.Site.URL = SiteUrl
        task.IsPagewiseWork = True

        Using dialog As New Dialogs.FileBrowserForm()
            dialog.SetWizardContext(New SourceModels.WizardContext(task))
            dialog.SetDataService(DataConnections.DatabaseConnection.ForWeb(manager.Connect(SiteUrl), _credentials))
            dialog.Show()
            ' The tree's own connection (Shown) is refused; it is connected and its root expanded as LoadRemoteTree does.
            dialog.RemoteTree.SetConnection(manager)
            dialog.RemoteTree.SetRootUrl(SiteUrl)
            dialog.RemoteTree.LoadTree()
            WaitFor(Function() dialog.RemoteTree.Nodes.Count > 0)
            dialog.RemoteTree.Nodes(0).Expand()
            WaitFor(Function() dialog.RemoteTree.Nodes(0).Nodes.Cast(Of TreeNode)().Any(Function(node) node.Text = "Shared Documents"))
            Dim libraryNode As TreeNode = dialog.RemoteTree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = "Shared Documents")
            dialog.RemoteTree.SelectedNode = libraryNode
            Dim libraryUrl As String = dialog.NameTextBox.Text
            Assert.EndsWith("/Shared Documents", libraryUrl)

            ' The local folder typed and browsed to (a custom location), a destination typed beneath the library, Go.
            dialog.LocationTextBox.Text = source
            dialog.BrowseLocationButton.PerformClick()
            Assert.Equal(source, CStr(dialog.LocalTree.SelectedNode.Tag))
            dialog.NameTextBox.Text = libraryUrl & "/2024"
            dialog.GoButton.PerformClick()
            WaitFor(Function() task.ItemsToImport.ContentTable.Rows.Count > 0)

            Dim item As DataRow = task.ItemsToImport.ContentTable.Rows(0)
            Assert.Equal(source, CStr(item(3)))
            Assert.Equal(libraryUrl & "/2024", CStr(item(4)))
            Assert.Equal("Shared Documents", CStr(item(12)))
            Assert.Equal(1, dialog.ItemGrid.Rows.Count)
            dialog.OkButton.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' FileBrowserForm: F5 on the custom-folders root (the folders browsed to by path) keeps those folders; nothing could
    ''' load them again.
    ''' </summary>
    <Fact>
    Public Sub FileBrowserKeepsTheBrowsedFoldersWhenTheirRootIsRefreshed()
        Dim source As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(source)
        Dim manager As HttpRequestManager = ConnectionBehindParity()
        Dim task As New ImportModel.ContentSource("", Res.TASK_COMMAND_LINE)
        task.TaskName = "BrowseItems"
        task.Site.URL = SiteUrl

        Using dialog As New Dialogs.FileBrowserForm()
            dialog.SetWizardContext(New SourceModels.WizardContext(task))
            dialog.SetDataService(DataConnections.DatabaseConnection.ForWeb(manager.Connect(SiteUrl), _credentials))
            dialog.Show()
            dialog.LocationTextBox.Text = source
            dialog.BrowseLocationButton.PerformClick()
            Dim customRoot As TreeNode = dialog.LocalTree.SelectedNode.Parent
            dialog.LocalTree.SelectedNode = customRoot
            ' As F5 on the focused local tree does (FileBrowserForm_KeyUp).
            dialog.RefreshNode(dialog.LocalTree.SelectedNode)

            Assert.Equal(New String() {source}, customRoot.Nodes.Cast(Of TreeNode)().Select(Function(node) CStr(node.Tag)).ToArray())
        End Using
    End Sub

End Class
