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
''' Job 3 as 027 runs a task with live progress: the check window SharePointConnection.TaskProgressForm, opened as its
''' callers open it (ReImportFilter's TaskValidationToolDialog, the wizard's last page): created with the saved task,
''' StartTask (the sign-in, answered as a user would) and ShowDialog; the shown form runs the task on its own thread
''' against the SharePoint stand-in (127.0.0.1, a free port), shows the runner's statuses as they come and closes at the
''' run's end. The runner's connection is handed in behind 032's request-parity check, as in ImporterRunTests.
''' </summary>
Public Class ImportRunProgressTests
    Implements IDisposable

    Private Const TaskName As String = "CheckShare"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "import-run-progress-" & Guid.NewGuid().ToString("N"))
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

    ''' <summary>The runner's connection to the library, made behind the request-parity check (as ImporterRunTests).</summary>
    Private Sub HandConnection(ByVal runner As TaskRunner, ByVal libraryUrl As String)
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As SPRequestManager = CType(FormatterServices.GetUninitializedObject(GetType(SPRequestManager)), SPRequestManager)
        GetType(HttpRequestManager).GetConstructor(flags, Nothing, Type.EmptyTypes, Nothing).Invoke(manager, Nothing)
        Dim setField = Sub(target As Object, type As Type, name As String, value As Object) type.GetField(name, flags).SetValue(target, value)
        setField(manager, GetType(HttpRequestManager), "_credentials", _admin)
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

    <Fact>
    Public Sub ProgressWindowRunsASavedTaskWithLiveStatusesAndWritesItsHistory()
        Dim reports As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(reports)
        System.IO.File.WriteAllText(Path.Combine(reports, "summary.txt"), "the summary")
        System.IO.File.WriteAllText(Path.Combine(reports, "plan.txt"), "the plan")
        Dim task As New TaskSettings("", TaskTypeValue.DocumentMigration)
        task.TaskName = TaskName
        task.Site.URL = _siteUrl
        task.Site.Authentication = SPAuthenticationMode.Windows
        task.Site.DomainUserName = "TEST\admin"
        Assert.True(task.Save(True))
        System.IO.File.WriteAllLines(task.TaskSettingsCSVFile, New String() { _
            StringResource.SourcePathColumnName & "," & StringResource.DestinationUrlColumnName, _
            """" & reports & """,""" & _siteUrl & "/Shared Documents"""})

        Dim workingDirectory As String = Environment.CurrentDirectory
        Dim statuses As New List(Of String)
        Dim statusThreads As New HashSet(Of Integer)
        Dim activityFolder As String = Nothing
        Try
            Using form As New SharePointConnection.TaskProgressForm(New ImportModel.ContentSource(TaskName, TaskTypeValue.DocumentMigration))
                Dim statusLabel As Label = CType(form.Controls.Find("StatusLabel", True)(0), Label)
                AddHandler statusLabel.TextChanged, Sub()
                                                        statuses.Add(statusLabel.Text)
                                                        statusThreads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                                                    End Sub
                Dim answer As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler answer.Tick, Sub()
                                            For Each open As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                                                Dim login As SharePointConnection.LoginForm = TryCast(open, SharePointConnection.LoginForm)
                                                If login IsNot Nothing AndAlso login.Visible Then
                                                    answer.Stop()
                                                    login.UserName = "TEST\admin"
                                                    login.Controls.Find("txtPassword", True)(0).Text = "admin-pw"
                                                    CType(login.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                                    Exit For
                                                End If
                                            Next
                                        End Sub
                answer.Start()
                Assert.True(form.StartTask(TaskName, TaskTypeValue.DocumentMigration))
                answer.Dispose()
                Dim runner As TaskRunner = CType(GetType(SharePointConnection.TaskProgressForm).GetField("taskRunner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), TaskRunner)
                HandConnection(runner, _siteUrl & "/Shared Documents")

                Assert.Equal(DialogResult.OK, form.ShowDialog())
                Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, form.Result)
                ' Live: the runner's statuses reached the window one after another, each set on the window's own thread.
                Assert.True(statuses.Distinct().Count() > 2, String.Join(" | ", statuses))
                Assert.Equal(New Integer() {Threading.Thread.CurrentThread.ManagedThreadId}, statusThreads.ToArray())
                Assert.Equal(100, CType(form.Controls.Find("MigrationProgress", True)(0), ProgressBar).Value)

                ' The run's history: the check's folder (its name from a hidden format, under the program's folder, where
                ' StartTask sets the working directory) holds the activity log, a row per file, and the task's history its status.
                activityFolder = Path.GetFullPath(form.OutputPath)
                Assert.Equal(3, System.IO.File.ReadAllLines(Path.Combine(activityFolder, "TaskActivity.jet")).Length)
                Dim library As XElement = XElement.Load(Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, TaskName, "TaskStatus.xml")).Element("Library")
                Assert.Equal("2", CStr(library.Attribute("TotalFile")))
            End Using
        Finally
            Environment.CurrentDirectory = workingDirectory
            If activityFolder IsNot Nothing Then Directory.Delete(activityFolder, True)
        End Try

        ' A check: the library stays as it was.
        Using context As New ClientContext(_siteUrl)
            Dim files As FileCollection = context.Web.GetFolderByServerRelativeUrl("/sites/importer/Shared Documents").Files
            context.Load(files)
            context.ExecuteQuery()
            Assert.Equal(0, files.Count)
        End Using
    End Sub

End Class
