Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

' The tests of this assembly share the program's module state, the data root and the error log.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The runner program (002) running a saved list-updater task behind its licence check: Startup loads the
''' task's settings and opens MigrationProgressForm, whose list runner (023's engine TaskRunnerCore) updates the items of a
''' list on the SharePoint stand-in from the task's CSV file.
''' </summary>
Public Class ListUpdaterRunTests
    Implements IDisposable

    Private Const TaskName As String = "UpdateContacts"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "runner-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _admin As New NetworkCredential("admin", "admin-pw", "TEST")
    ' The site on the stand-in server (a free port of this machine): the engine's Connect asks its version over HTTP.
    Private ReadOnly SiteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        SiteUrl = "http://127.0.0.1:" & port & "/sites/runner"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "15.0.4569.1000"})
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

    ''' <summary>
    ''' Runs 002's progress form until its worker has ended. The worker ends the run with Application.Exit, which posts
    ''' WM_QUIT to this thread's queue after the form has closed: it is taken here, not by the next test's dialog.
    ''' </summary>
    Friend Shared Sub RunToTheEnd(ByVal progress As App.Text.MigrationProgressForm)
        Dim worker As Threading.Thread = CType(GetType(App.Text.MigrationProgressForm).GetField("_taskThread", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(progress), Threading.Thread)
        System.Windows.Forms.Application.Run(progress)
        worker.Join(TimeSpan.FromSeconds(30))
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Function StatusOf(ByVal id As Integer) As String
        Using context As New ClientContext(SiteUrl)
            Dim item As ListItem = context.Web.Lists.GetByTitle("Contacts").GetItemById(id)
            context.Load(item)
            context.ExecuteQuery()
            Return CStr(item("Status"))
        End Using
    End Function

    <Fact>
    Public Sub ProgressFormRunsASavedListUpdaterTask()
        Dim web = SiteStore.EnsureWeb(SiteUrl, "Runner", "TEST\admin")
        SiteStore.CreateList(web, "Contacts", 100)
        Using context As New ClientContext(SiteUrl)
            Dim list As List = context.Web.Lists.GetByTitle("Contacts")
            list.Fields.AddFieldAsXml("<Field Type=""Text"" DisplayName=""Status"" Name=""Status"" />", True, AddFieldOptions.DefaultValue)
            For Each title As String In New String() {"Alpha", "Beta"}
                Dim item As ListItem = list.AddItem(New ListItemCreationInformation())
                item("Title") = title
                item("Status") = "Open"
                item.Update()
            Next
            context.ExecuteQuery()
        End Using
        IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
            "[ { ""LoginName"": ""TEST\\admin"", ""Password"": ""admin-pw"", ""Provider"": ""windows"" } ]")
        Dim batchFile As String = Path.Combine(_root, "batch.csv")
        IO.File.WriteAllText(batchFile, "CSV_ID,Status" & vbCrLf & "2,Closed" & vbCrLf & "1,Done" & vbCrLf)
        ' ListManagement.LibraryTaskTypeName, as the library wizard saves it: VB sees the class twice, under both casings of its namespace.
        Dim task As TaskSettings = TaskSettings.CreateInstance("", "LibraryTaskTypeName")
        task.TaskName = TaskName
        task.DestinationSite.URL = SiteUrl
        task.DestinationSite.TargetLibraryUrl = "Lists/Contacts"
        task.BatchOptions.BatchFileName = batchFile
        task.Lookup.MetadataFile = batchFile
        task.Metadata.ReferenceOption = True
        task.Metadata.ReferenceColumn = "CSV_ID"
        task.Metadata.ItemAction = ItemActionOptions.UpdateWithTracking
        Assert.True(task.Save(True))

        ' What Startup.Main does once its licence check has passed and the user is signed in.
        App.Text.Startup._taskName = TaskName
        App.Text.Startup.LoadTaskSettings()
        Assert.Equal(SiteUrl, App.Text.Startup._siteUrl)
        App.Text.Startup._userName = "TEST\alice"
        App.Text.Startup._credentials = Nothing
        App.Text.Startup._startTime = Date.Now
        App.Text.Startup._logFolder = Path.Combine(_root, "run")
        Dim progress As New App.Text.MigrationProgressForm()
        FolderActionsRunTests.HandConnection(progress, _admin)
        RunToTheEnd(progress)

        Assert.Equal("Done", StatusOf(1))
        Assert.Equal("Closed", StatusOf(2))
        Dim history As New DataSet()
        history.ReadXml(Directory.GetFiles(App.Text.Startup._logFolder)(0))
        Assert.Equal(App.Text.StringTable.CompletedText(), history.Tables(0).Rows(0)("Remarks"))
    End Sub

End Class
