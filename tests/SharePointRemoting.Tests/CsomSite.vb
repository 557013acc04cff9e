Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports SharePointServer

''' <summary>
''' A SharePoint 2010 site on the stand-in server (127.0.0.1, free port, fresh store under
''' SP_STANDIN_ROOT), so that the program's request manager takes its client object model (CSOM)
''' path. Only the site collection root is created in the store directly; its library, list,
''' document and item are created through the client object model itself.
''' </summary>
Public NotInheritable Class CsomSite
    Implements IDisposable

    Public Const Login As String = "alice"
    Public Const Domain As String = "TEST"
    Public Const Password As String = "alice-pw"
    Public Const LibraryTitle As String = "Shared Documents"
    Public Const ListTitle As String = "Tasks"
    Public Const GroupTitle As String = "Readers"

    Private ReadOnly _server As StandInServer
    Private ReadOnly _previousRoot As String

    Public ReadOnly Property Root As String
    Public ReadOnly Property SiteUrl As String

    Public Sub New()
        Root = Path.Combine(Path.GetTempPath(), "sp-remoting-tests-" & Guid.NewGuid().ToString("N"))
        _previousRoot = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT")
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Root)
        Dim port As Integer = FreePort()
        SiteUrl = "http://127.0.0.1:" & port & "/sites/test"
        _server = New StandInServer(New ServerOptions With {.Port = port, .Root = Root, .Version = "14.0.0.7015"})

        SiteStore.EnsureWeb(SiteUrl, "Test Site", Domain & "\" & Login)
        IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), Authenticator.AccountsFile),
            New JArray(New JObject From {{"LoginName", Domain & "\" & Login}, {"Password", Password}, {"Provider", "windows"}}).ToString())
        SeedThroughClientObjectModel()
        _server.Start()

        Dim logFolder As String = Path.Combine(Root, "_log")
        Directory.CreateDirectory(logFolder)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "SharePointRemoting.Tests"
        writer.ProductLongName = "Remote object model tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = logFolder
    End Sub

    Private Sub SeedThroughClientObjectModel()
        Using context As New ClientContext(SiteUrl)
            context.Credentials = New NetworkCredential(Login, Password, Domain)
            Dim library As List = context.Web.Lists.Add(New ListCreationInformation With {.Title = LibraryTitle, .TemplateType = 101})
            Dim tasks As List = context.Web.Lists.Add(New ListCreationInformation With {.Title = ListTitle, .TemplateType = 100})
            context.ExecuteQuery()

            library.RootFolder.Files.Add(New FileCreationInformation With {.Url = "readme.txt", .Content = Text.Encoding.UTF8.GetBytes("seeded text"), .Overwrite = True})
            Dim item As ListItem = tasks.AddItem(New ListItemCreationInformation())
            item("Title") = "Prepare budget"
            item.Update()
            Dim second As ListItem = tasks.AddItem(New ListItemCreationInformation())
            second("Title") = "Review contract"
            second.Update()
            Dim readers As Group = context.Web.SiteGroups.Add(New GroupCreationInformation With {.Title = GroupTitle})
            readers.Users.AddUser(context.Web.CurrentUser)
            Dim binding As New RoleDefinitionBindingCollection(context)
            binding.Add(context.Web.RoleDefinitions.GetByName("Read"))
            context.Web.RoleAssignments.Add(readers, binding)
            context.ExecuteQuery()
        End Using
    End Sub

    Friend Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>
    ''' The request manager as the program's public constructor leaves it once its request-parity
    ''' check has passed (the tests begin behind that check): Windows credentials and sign-in, the
    ''' Default provider, and its SOAP, REST, CSOM and RPC managers built on it.
    ''' </summary>
    Public Function CreateManager() As HttpRequestManager
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        SetField(manager, "_credentials", New NetworkCredential(Login, Password, Domain))
        SetField(manager, "_provider", StsProvider.Default)
        SetField(manager, "_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        SetField(manager, "_remoteManagerSoap", Activator.CreateInstance(GetType(SoapRequestManager), flags, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerRest", Activator.CreateInstance(GetType(RestRequestManager), flags, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerCsom", Activator.CreateInstance(GetType(CSOMRequestManager), flags, Nothing, New Object() {manager}, Nothing))
        SetField(manager, "_remoteManagerRpc", Activator.CreateInstance(GetType(RpcRequestManager), flags, Nothing, New Object() {manager}, Nothing))
        Return manager
    End Function

    Private Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        GetType(HttpRequestManager).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", _previousRoot)
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
