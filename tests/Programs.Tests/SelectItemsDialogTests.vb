Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5 of the importer: picking the items of a task in 027's SelectItemsDialog. The dialog is shown for a task and its
''' destination web (Shown builds the source roots and the destination tree), a folder typed into the source path box
''' becomes a favourite, the destination is typed, and Add puts the folder into the task's items under the library
''' found for that destination; closing stops its enumeration. The web is 032's connection to a site on the SharePoint
''' stand-in (127.0.0.1, a free port) whose library is created in the store.
''' </summary>
Public Class SelectItemsDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "select-items-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _siteUrl = "http://127.0.0.1:" & port & "/sites/importer"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        SiteStore.CreateList(SiteStore.EnsureWeb(_siteUrl, "Importer", "TEST\admin"), "Shared Documents", 101)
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

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' The destination web as the dialog's caller connects it, once 032's request-parity check has let the request manager
    ''' through: its plain constructor, Windows credentials and its protocol managers, then Connect to the site.
    ''' </summary>
    Private Function ConnectWeb() As Web
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        Dim setField = Sub(name As String, value As Object) GetType(HttpRequestManager).GetField(name, flags).SetValue(manager, value)
        setField("_credentials", New NetworkCredential("admin", "admin-pw", "TEST"))
        setField("_provider", StsProvider.Default)
        setField("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In New Type() {GetType(SoapRequestManager), GetType(RestRequestManager), GetType(CSOMRequestManager), GetType(RpcRequestManager)}
            setField("_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        Return New Web(manager.Connect(_siteUrl))
    End Function

    <Fact>
    Public Sub PickedFolderGoesIntoTheTaskUnderTheChosenLibrary()
        Dim source As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(source)
        System.IO.File.WriteAllText(Path.Combine(source, "summary.txt"), "the summary")
        Dim web As Web = ConnectWeb()
        Dim library As RemoteList = web.Lists.Single()
        ' A file-system import task (the type whose items are keyed by source and destination), its items kept in memory.
        Dim task As New TaskSettings("", Res.TASK_COMMAND_LINE)
        task.TaskName = "PickItems"
        task.Site.URL = _siteUrl
        task.IsPagewiseWork = True

        Using dialog As New SelectItemsDialog()
            dialog.Tasksettings = task
            dialog.Web = web
            dialog.Show()
            Dim destinationTree As TreeView = Find(Of TreeView)(dialog, "DestinationTreeView")
            WaitFor(Function() destinationTree.Nodes.Count > 0)
            ' Shown: the destination web and its library, the source roots.
            Assert.Equal("Shared Documents", destinationTree.Nodes(0).Nodes(0).Text)
            Dim sourceTree As TreeView = Find(Of TreeView)(dialog, "SourceTreeView")
            Assert.NotEmpty(sourceTree.Nodes)

            ' The source folder typed and Go clicked (Enter does the same, BlankWizardItemsTests): a favourite of the task, selected.
            Find(Of TextBox)(dialog, "SourcePathTextBox").Text = source
            Find(Of Button)(dialog, "GOButton").PerformClick()
            Assert.Equal(source, CStr(sourceTree.SelectedNode.Tag))
            Assert.Contains(source, task.DockitFavorites.FavoritesLocation())

            ' The destination chosen and typed (a folder of the library), then Add.
            destinationTree.SelectedNode = destinationTree.Nodes(0).Nodes(0)
            Find(Of TextBox)(dialog, "DestinationURLTextBox").Text = library.Url & "/2024"
            Find(Of Button)(dialog, "Add_Button").PerformClick()
            WaitFor(Function() task.ItemsToImport.ContentTable.Rows.Count > 0)

            Dim item As DataRow = task.ItemsToImport.ContentTable.Rows(0)
            Assert.Equal(source, CStr(item(3)))
            Assert.Equal(library.Url & "/2024", CStr(item(4)))
            Assert.Equal(library.GetID().ToString(), CStr(item(11)))
            Assert.Equal("Shared Documents", CStr(item(12)))
            ' The items grid shows the picked folder and its destination.
            Dim grid As DataGridView = Find(Of DataGridView)(dialog, "ItemsToImportGrid")
            WaitFor(Function() grid.Rows.Count > 0)
            Assert.Equal(source, CStr(grid.Rows(0).Cells("SourceDataGridViewColumn").Value))
            Assert.Equal(library.Url & "/2024", CStr(grid.Rows(0).Cells("DestinationDataGridViewColumn").Value))
            ' Its Size column: the folder's content size (the one file's 11 bytes).
            Assert.Equal("11", CStr(grid.Rows(0).Cells("DisplaySize").Value))

            ' F5 on the destination tree's web node loads its library again in place of the placeholder.
            destinationTree.SelectedNode = destinationTree.Nodes(0)
            destinationTree.Focus()
            Assert.True(destinationTree.Focused)
            GetType(Form).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog, New Object() {New KeyEventArgs(Keys.F5)})
            Assert.Equal(New String() {"Shared Documents"}, destinationTree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(node) node.Text).ToArray())
            dialog.Close()
        End Using
    End Sub

End Class
