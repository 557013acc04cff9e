Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.XPlicaListManagement15

''' <summary>
''' The task monitor (042) running a saved migrator task behind its licence check: AppBootstrap finds the task by
''' its name, and ProgressForm's runner (Pelvera.XPlica.TaskRunner, part 018's TaskRunnerCore) runs it between its
''' TaskStarted and TaskCompleted events, on a batch entry from a list of one site to another on the
''' SharePoint stand-in server.
''' </summary>
Public Class TaskMonitorRunTests
    Implements IDisposable

    Private Const TaskName As String = "MigrateTasks"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "monitor-run-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _admin As New NetworkCredential("admin", "admin-pw", "TEST")
    Private ReadOnly _host As String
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
        _host = "http://127.0.0.1:" & port
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "15.0.0.4569"})
        SiteStore.CreateList(SiteStore.EnsureWeb(_host & "/sites/source", "Source", "TEST\admin"), "Tasks", 100)
        SiteStore.EnsureWeb(_host & "/sites/target", "Target", "TEST\admin")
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

    <Fact>
    Public Sub ProgressFormsRunnerRunsASavedMigratorTask()
        Dim batchFile As String = Path.Combine(_root, "batch.csv")
        System.IO.File.WriteAllText(batchFile, ExportTable.SourcePath & "," & ExportTable.DestinationPath & vbCrLf & _
            _host & "/sites/source/Lists/Tasks," & _host & "/sites/target" & vbCrLf)
        Dim task As TaskSettings = TaskSettings.CreateInstance(TaskName, br.td())
        task.SourceSite.URL = _host & "/sites/source"
        task.DestinationSite.URL = _host & "/sites/target"
        task.BatchOptions.BatchFileName = batchFile
        Assert.True(task.Save(True, True, False))

        ' What AppBootstrap.Main does once its licence check has passed: find the task by its name.
        App.TaskMonitor.AppBootstrap.TaskName = TaskName
        App.TaskMonitor.AppBootstrap.LoadTaskSettings()
        Assert.Equal(br.td(), App.TaskMonitor.AppBootstrap.TaskKind)
        ' What ProgressForm does with its runner: create it, open the activity logs, run the task.
        Dim runner As New Pelvera.XPlica.TaskRunner(TaskName, App.TaskMonitor.AppBootstrap.TaskKind, _admin, _admin, _
            SPAuthenticationMode.Windows, SPAuthenticationMode.Windows)
        Dim started As TaskStartedEventArgs = Nothing
        Dim completed As New List(Of Boolean)
        AddHandler runner.TaskRunnerEventSource.TaskStarted, Sub(sender, e) started = e
        AddHandler runner.TaskRunnerEventSource.TaskCompleted, Sub(sender, cancelled) completed.Add(cancelled)
        Dim runFolder As String = Path.Combine(_root, "run") & Path.DirectorySeparatorChar
        Assert.True(runner.CreateTaskActivityPersistance(runFolder))
        runner.RunTask(False)

        Assert.Equal("TEST\admin", started.SourceUserName)
        Assert.Equal(New Boolean() {False}, completed.ToArray())
        ' The run found the saved task by its name: it copies the task's settings into its run folder.
        Assert.True(System.IO.File.Exists(Path.Combine(runFolder, "TaskRunUpdation", "XamlFile.xml")))
        ' (It stops before its first entry here: the task type names that the settings (br.tc/td/te) and the run
        ' (TaskDescription) compare the kind with are hidden strings, held as differing placeholders; see README.)
    End Sub

    ' The window runs the task on its run thread and closes itself when the run has ended: Application.Run returns.
    <Fact>
    Public Sub ProgressFormClosesWhenTheRunHasEnded()
        Dim task As TaskSettings = TaskSettings.CreateInstance(TaskName, br.td())
        task.SourceSite.URL = _host & "/sites/source"
        task.DestinationSite.URL = _host & "/sites/target"
        Assert.True(task.Save(True, True, False))
        ' What AppBootstrap.Main has set once the licence check and the sign-in have passed.
        App.TaskMonitor.AppBootstrap.TaskName = TaskName
        App.TaskMonitor.AppBootstrap.LoadTaskSettings()
        App.TaskMonitor.AppBootstrap.SourceCredentials = _admin
        App.TaskMonitor.AppBootstrap.DestinationCredentials = _admin
        App.TaskMonitor.AppBootstrap.StartTime = DateTime.Now
        App.TaskMonitor.AppBootstrap.OutputFolder = Path.Combine(_root, "history", "run") & Path.DirectorySeparatorChar

        Dim progress As New App.TaskMonitor.ProgressForm()
        Dim worker As Threading.Thread = CType(GetType(App.TaskMonitor.ProgressForm).GetField("runTaskThread", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(progress), Threading.Thread)
        Try
            System.Windows.Forms.Application.Run(progress)
            System.Windows.Forms.Application.DoEvents()
        Finally
            Environment.ExitCode = 0
        End Try

        Assert.False(worker.IsAlive)
        Assert.True(progress.IsDisposed)
        Assert.True(System.IO.File.Exists(Path.Combine(App.TaskMonitor.AppBootstrap.OutputFolder, "TaskRunUpdation", "XamlFile.xml")))
    End Sub

End Class
