Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.XPlicaListManagement15

''' <summary>
''' Job 4 of the migrator UI, the re-import run: a task saved by the re-import filter (039 ReImportFilter's OK: the ticked
''' entries in the task's re-import file, the task marked as created through the re-import feature) run by the task
''' monitor's runner (042 ProgressForm's Pelvera.XPlica.TaskRunner, part 018's TaskRunnerCore) takes the re-import path.
''' </summary>
Public Class MigratorReimportRunTests
    Implements IDisposable

    Private Const TaskName As String = "ReimportTasks"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "migrator-reimport-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _admin As New NetworkCredential("admin", "admin-pw", "TEST")
    Private ReadOnly _host As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _host = "http://127.0.0.1:" & port
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "15.0.0.4569"})
        SiteStore.CreateList(SiteStore.EnsureWeb(_host & "/sites/source", "Source", "TEST\admin"), "Tasks", 100)
        SiteStore.CreateList(SiteStore.EnsureWeb(_host & "/sites/source", "Source", "TEST\admin"), "Issues", 100)
        SiteStore.EnsureWeb(_host & "/sites/target", "Target", "TEST\admin")
        System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile), _
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        _server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        For Each variable As String In New String() {"SP_STANDIN_ROOT", "PELVERA_DATA_ROOT"}
            Environment.SetEnvironmentVariable(variable, Nothing)
        Next
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub SavedReimportTaskRunsItsTickedEntries()
        Dim task As TaskSettings = TaskSettings.CreateInstance(TaskName, br.td())
        task.SourceSite.URL = _host & "/sites/source"
        task.DestinationSite.URL = _host & "/sites/target"
        Assert.True(task.Save(True, True, False))
        ' What the re-import filter's OK saves: the entries (one unticked) in the task's re-import file, the task marked.
        Dim entries As DataTable = task.ReimportItems.ContentTable
        For Each entry As String() In {New String() {"True", "1", "Tasks"}, New String() {"False", "2", "Issues"}}
            Dim row As DataRow = entries.NewRow()
            row(XPlicaList.IncludeColumnName) = CBool(entry(0))
            row(XPlicaList.DestinationIndexColumnName) = entry(1)
            row(XPlicaList.SourcePathColumnName) = _host & "/sites/source/Lists/" & entry(2)
            row(XPlicaList.DestinationPathColumnName) = _host & "/sites/target"
            entries.Rows.Add(row)
        Next
        Directory.CreateDirectory(task.TaskSettingsFolderPath & task.ReImportStagingAreaFolderName)
        task.IsTaskReimport = True
        task.CreatedThroughReimportFeature = True
        task.ReimportItems.FileName = task.TaskSettingsReimportCSVFile
        task.ReimportItems.Save()
        Assert.True(task.Save(False, False, False))

        ' What 042 does: find the task by its name, and ProgressForm's runner runs it.
        App.TaskMonitor.AppBootstrap.TaskName = TaskName
        App.TaskMonitor.AppBootstrap.LoadTaskSettings()
        Dim runner As New Pelvera.XPlica.TaskRunner(TaskName, App.TaskMonitor.AppBootstrap.TaskKind, _admin, _admin, _
            SPAuthenticationMode.Windows, SPAuthenticationMode.Windows)
        Dim runFolder As String = Path.Combine(_root, "run") & Path.DirectorySeparatorChar
        Assert.True(runner.CreateTaskActivityPersistance(runFolder))
        runner.RunTask(False)

        ' The run took the re-import path: it copied the task's re-import file (the ticked entry only) into its run folder.
        Dim copied As String = Path.Combine(runFolder, "TaskRunUpdation", "ReimportSettings.csv")
        Assert.True(System.IO.File.Exists(copied))
        Assert.False(System.IO.File.Exists(Path.Combine(runFolder, "TaskRunUpdation", "ExportSettings.csv")))
        Dim lines As String() = System.IO.File.ReadAllLines(copied)
        Assert.Equal(2, lines.Length)
        Assert.Contains("/sites/source/Lists/Tasks", lines(1))
    End Sub

End Class
