Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The runner program (002) running a saved importer task behind its licence check: MigrationProgressForm's
''' importer runner (MigrationRunners.MigrationTaskRunner, part 010's TaskRunner) imports a folder tree of the share
''' into a document library on the SharePoint stand-in, writes the run's activity log and reports its progress to
''' the form's event source. The site is served by the stand-in server (127.0.0.1, a free port) over the store; the
''' runner's connection to it is handed in behind the request-parity check.
''' </summary>
Partial Public Class ImporterRunTests
    Implements IDisposable

    Private Const TaskName As String = "ImportShare"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "importer-run-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _admin As New NetworkCredential("admin", "admin-pw", "TEST")
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Path.Combine(_root, "schedule"))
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
        For Each variable As String In New String() {"SP_STANDIN_ROOT", "PELVERA_DATA_ROOT", VSSSCHEDULEMGR.JobScheduler.StoreVariable}
            Environment.SetEnvironmentVariable(variable, Nothing)
        Next
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' The connection the runner keeps to its library (TaskRunner.TargetConnectAndMigration reuses it while the destination stays there),
    ''' made as the runner makes it once 032's request-parity check has let it through: HttpRequestManager's plain
    ''' constructor, Windows credentials and its protocol managers; then the web and the library of the URL.
    ''' </summary>
    Friend Shared Sub HandConnection(ByVal runner As TaskRunner, ByVal libraryUrl As String, ByVal admin As NetworkCredential)
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As SPRequestManager = CType(FormatterServices.GetUninitializedObject(GetType(SPRequestManager)), SPRequestManager)
        GetType(HttpRequestManager).GetConstructor(flags, Nothing, Type.EmptyTypes, Nothing).Invoke(manager, Nothing)
        Dim setField = Sub(target As Object, type As Type, name As String, value As Object) type.GetField(name, flags).SetValue(target, value)
        setField(manager, GetType(HttpRequestManager), "_credentials", admin)
        setField(manager, GetType(HttpRequestManager), "_provider", StsProvider.Default)
        setField(manager, GetType(HttpRequestManager), "_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In New Type() {GetType(SoapRequestManager), GetType(RestRequestManager), GetType(CSOMRequestManager), GetType(RpcRequestManager)}
            setField(manager, GetType(HttpRequestManager), "_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        manager.DoesAllowMultipleContext = True
        Dim web As Pelvera.SharePoint.Lists.TargetWeb = manager.RetrieveWebReference(libraryUrl, String.Empty, Nothing)
        setField(runner, GetType(TaskRunner), "_destinationRequestManager", manager)
        setField(runner, GetType(TaskRunner), "_web", web)
        setField(runner, GetType(TaskRunner), "_list", web.RetrieveListReference(libraryUrl))
        setField(runner, GetType(TaskRunner), "_previousdestinationPath", libraryUrl)
    End Sub

    Private Function FileText(ByVal serverRelativeUrl As String) As String
        Using context As New ClientContext(_siteUrl)
            Dim content As ClientResult(Of Stream) = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl).OpenBinaryStream()
            context.ExecuteQuery()
            Using reader As New StreamReader(content.Value)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' What MigrationProgressForm does with its importer runner on a saved task whose entry is a folder tree of the share
    ''' (Reports: summary.txt and 2024/q1.txt): create it, open the activity log in logFolder, run the task.
    ''' </summary>
    Private Function ImportReports(ByVal logFolder As String, ByVal reported As List(Of String)) As String
        Dim reports As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(Path.Combine(reports, "2024"))
        System.IO.File.WriteAllText(Path.Combine(reports, "summary.txt"), "the summary")
        System.IO.File.WriteAllText(Path.Combine(reports, "2024", "q1.txt"), "first quarter")
        Dim task As New TaskSettings("", TaskTypeValue.DocumentMigration)
        task.TaskName = TaskName
        task.Site.URL = _siteUrl
        task.Site.Authentication = SPAuthenticationMode.Windows
        task.FolderOptions.CreateUnavailableFolders = True
        Assert.True(task.Save(True))
        ' The task's entry: the folder of the share, whose tree goes into the library.
        System.IO.File.WriteAllLines(task.TaskSettingsCSVFile, New String() { _
            StringResource.SourcePathColumnName & "," & StringResource.DestinationUrlColumnName, _
            """" & reports & """,""" & _siteUrl & "/Shared Documents"""})

        Dim runner As New App.Text.MigrationRunners.MigrationTaskRunner(TaskName, TaskTypeValue.DocumentMigration, _
            "TEST\admin", CInt(SPAuthenticationMode.Windows), _admin, False, False, False)
        HandConnection(runner, _siteUrl & "/Shared Documents", _admin)
        Dim formRunner As App.Text.AppSupport.ITaskRunner = runner
        AddHandler formRunner.TaskRunnerEventSource.ProgressChanged, Sub(sender, e) reported.Add(e.Status())
        Assert.True(formRunner.CreateTaskActivityPersistance(logFolder))
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, formRunner.RunTask(TaskName, False))
        Return reports
    End Function

    <Fact>
    Public Sub ImporterRunnerImportsAFolderTreeIntoALibrary()
        Dim reported As New List(Of String)
        Dim logFolder As String = Path.Combine(_root, "run")
        Dim reports As String = ImportReports(logFolder, reported)

        Assert.Equal("the summary", FileText("/sites/importer/Shared Documents/summary.txt"))
        Assert.Equal("first quarter", FileText("/sites/importer/Shared Documents/2024/q1.txt"))
        ' The activity log has a row for the folder and for each file; the run's statistics count the two files.
        Dim activity As String() = System.IO.File.ReadAllLines(Path.Combine(logFolder, "TaskActivity.jet"))
        Assert.Equal(4, activity.Length)
        ' Each cell keeps its value, quoted: the file's source path stands in its row.
        Assert.Contains(activity, Function(line) line.Contains("""" & Path.Combine(reports, "summary.txt") & """"))
        Dim library As XElement = XElement.Load(Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, TaskName, "TaskStatus.xml")).Element("Library")
        Assert.Equal("2", CStr(library.Attribute("FilesImported")))
        Assert.NotEmpty(reported)
    End Sub

    <Fact>
    Public Sub TheImporterTaskManagerListsTheRunWithItsTotalsOnRefresh()
        ImportReports(Path.Combine(_root, "run"), New List(Of String))

        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.LogGrid.Handle
            window.RefreshButton.PerformClick()

            ' The task, and its run: begun before it ended, the files and folders of the share, the two files imported,
            ' no failure, completed; the row leads the viewer to the run's folder.
            Assert.Equal(TaskName, CStr(window.TaskGrid.Rows(0).Cells(1).Value))
            Assert.Equal(1, window.LogGrid.Rows.Count)
            Dim run As System.Windows.Forms.DataGridViewRow = window.LogGrid.Rows(0)
            Assert.True(CDate(run.Cells(1).Value) <= CDate(run.Cells(2).Value))
            Assert.Equal(New String() {"2", "0", Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully.ToString()}, _
                New String() {CStr(run.Cells("SourceColumn").Value), CStr(run.Cells("ResultColumn").Value), CStr(run.Cells(8).Value)})
            Assert.Equal(Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, TaskName) & Path.DirectorySeparatorChar, CStr(run.Tag))

            ' Viewing the run opens the activity-log dialog on it.
            Dim shownStart As String = Nothing
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each open As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                                           If TypeOf open Is SharePointConnection.ActivityLogDialog AndAlso open.Visible Then
                                               timer.Stop()
                                               GetType(System.Windows.Forms.Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(open, New Object() {EventArgs.Empty})
                                               shownStart = open.Controls.Find("txtStartTime", True)(0).Text
                                               open.Close()
                                               Return
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            window.DoAction(Tasks.Resources2.Action06())
            Assert.Equal(CStr(run.Cells(1).Value), shownStart)
        End Using
    End Sub

End Class
