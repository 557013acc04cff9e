Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports SharePointServer

''' <summary>
''' Starts the SharePoint stand-in server on a free port of 127.0.0.1 over a fresh store and seeds one
''' site collection: /sites/test ("Test Site") with the sub-site "Projects", the versioned library
''' "Shared Documents" (folder "Reports" holding summary.txt in two versions), the versioned list
''' "Tasks", the group "Project Members" and two accounts: TEST\alice (Windows) and bob (forms).
''' The server reports a SharePoint 2003-family version (6.0), the one for which the request manager
''' takes its SOAP and RPC paths for every call (2007 and later send browsing through CSOM).
''' </summary>
Public NotInheritable Class StandInSite
    Implements IDisposable

    Public Const WindowsLogin As String = "alice"
    Public Const WindowsDomain As String = "TEST"
    Public Const WindowsPassword As String = "alice-pw"
    Public Const FormsLogin As String = "bob"
    Public Const FormsPassword As String = "bob-pw"

    Private ReadOnly _server As StandInServer
    Private ReadOnly _logFolder As String

    Public ReadOnly Property Root As String
    Public ReadOnly Property Port As Integer
    Public ReadOnly Property SiteUrl As String

    Public Sub New()
        Root = Path.Combine(Path.GetTempPath(), "sp-standin-tests-" & Guid.NewGuid().ToString("N"))
        Port = FreePort()
        SiteUrl = "http://127.0.0.1:" & Port & "/sites/test"
        ' The server points the client-library store at Root (SP_STANDIN_ROOT) before anything is seeded.
        _server = New StandInServer(New ServerOptions With {.Port = Port, .Root = Root, .Version = "6.0.2.8165"})
        Seed()
        _server.Start()

        _logFolder = Path.Combine(Root, "_log")
        Directory.CreateDirectory(_logFolder)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "SharePointServer.Tests"
        writer.ProductLongName = "SharePoint stand-in tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = _logFolder
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    Private Sub Seed()
        Dim web As StoreWeb = SiteStore.EnsureWeb(SiteUrl, "Test Site", WindowsDomain & "\" & WindowsLogin)
        SiteStore.EnsureWeb(SiteUrl & "/projects", "Projects")
        Dim site As StoreSite = web.Site
        Dim alice As JObject = site.UserByLogin(WindowsDomain & "\" & WindowsLogin)
        Dim carol As JObject = site.EnsureUser(WindowsDomain & "\carol", "Carol Jones", "carol@test.local")
        Dim members As New JObject From {{"Id", site.NewPrincipalId()}, {"Title", "Project Members"}, {"Description", "Members of the projects"},
                                        {"OwnerId", alice("Id")}, {"Users", New JArray(carol("Id"))}}
        site.Groups.Add(members)
        site.Save()
        web.RoleAssignments.Add(New JObject From {{"PrincipalId", members("Id")}, {"RoleDefinitionIds", New JArray(1073741827)}})
        web.Save()

        Dim docs As StoreList = SiteStore.CreateList(web, "Shared Documents", 101)
        docs.Json("EnableVersioning") = True
        docs.Fields.Add("<Field ID=""{6c3e2a7e-9a45-4c1b-9a4b-2f1d3c4b5a61}"" Name=""Category"" StaticName=""Category"" DisplayName=""Category"" Type=""Text"" />")
        StoreAccess.PutFile(docs, "/sites/test/Shared Documents/Reports/summary.txt", Text.Encoding.UTF8.GetBytes("first draft"), alice, "draft")
        StoreAccess.Values(docs.ItemByUrl("/sites/test/Shared Documents/Reports/summary.txt"))("Category") = "Quarterly"
        StoreAccess.PutFile(docs, "/sites/test/Shared Documents/Reports/summary.txt", Text.Encoding.UTF8.GetBytes("final text"), alice, "final")
        docs.Save()

        Dim tasks As StoreList = SiteStore.CreateList(web, "Tasks", 107)
        tasks.Json("EnableVersioning") = True
        tasks.Fields.Add("<Field ID=""{c15b34c3-ce7d-490a-b133-3f4de8801b76}"" Name=""Status"" StaticName=""Status"" DisplayName=""Status"" Type=""Choice"" />")
        Dim task As JObject = tasks.NewItem(0, "/sites/test/Lists/Tasks/1_.000")
        StoreAccess.Values(task)("Title") = "Prepare budget"
        StoreAccess.Values(task)("Status") = "Not Started"
        StoreAccess.Values(task)("Author") = StoreAccess.UserRef(site, alice)
        StoreAccess.Values(task)("Editor") = StoreAccess.UserRef(site, alice)
        StoreAccess.SnapshotIfVersioned(tasks, task)
        StoreAccess.Values(task)("Status") = "Completed"
        tasks.Save()

        File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), Authenticator.AccountsFile),
            New JArray(New JObject From {{"LoginName", WindowsDomain & "\" & WindowsLogin}, {"Password", WindowsPassword}, {"Provider", "windows"}},
                       New JObject From {{"LoginName", FormsLogin}, {"Password", FormsPassword}, {"Provider", "forms"}}).ToString())
    End Sub

    ''' <summary>
    ''' A request manager as the program's public constructor leaves it once its request-parity check
    ''' has passed (the tests begin behind that check): the given credentials, the Default provider,
    ''' and Windows or Forms sign-in, with its SOAP, REST, CSOM and RPC managers built on them.
    ''' </summary>
    Public Shared Function CreateManager(ByVal credentials As NetworkCredential, ByVal mode As SPAuthenticationMode) As HttpRequestManager
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        SetField(manager, "_credentials", credentials)
        SetField(manager, "_provider", StsProvider.Default)
        SetField(manager, "_isFormsAuthAcceptable", mode = SPAuthenticationMode.Forms)
        SetField(manager, "_authenticationMode", If(mode = SPAuthenticationMode.Forms, AuthenticationManagement.AuthenticationMode.Forms, AuthenticationManagement.AuthenticationMode.Windows))
        SetField(manager, "_remoteManagerSoap", Activator.CreateInstance(GetType(SoapRequestManager), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerRest", Activator.CreateInstance(GetType(RestRequestManager), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerCsom", Activator.CreateInstance(GetType(CSOMRequestManager), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerRpc", Activator.CreateInstance(GetType(RpcRequestManager), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Object() {manager}, Nothing))
        Return manager
    End Function

    Public Function Windows(Optional ByVal password As String = WindowsPassword) As HttpRequestManager
        Return CreateManager(New NetworkCredential(WindowsLogin, password, WindowsDomain), SPAuthenticationMode.Windows)
    End Function

    Public Function Forms(Optional ByVal password As String = FormsPassword) As HttpRequestManager
        Return CreateManager(New NetworkCredential(FormsLogin, password), SPAuthenticationMode.Forms)
    End Function

    Private Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        Dim field As FieldInfo = GetType(HttpRequestManager).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        field.SetValue(target, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
