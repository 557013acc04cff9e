Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 4 of the importer UI: a run's results. Part 010's runner imports a folder into a library on the
''' SharePoint stand-in and leaves its statistics and activity logs; 027's results viewer
''' (Pelvera.Dockit.UIManagement.TaskActivityViewer) shows them in the window that hosts the results viewers
''' (022's CredentialDialogs.TaskActivityForm, in which the list updater's start shows its own viewer for a run;
''' no importer start or command creates this viewer: README says so), and its save writes the
''' task result workbook.
''' </summary>
Public Class TaskActivityViewerTests
    Implements IDisposable

    Private Const TaskName As String = "ImportReports"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "u27v-results-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _admin As New NetworkCredential("admin", "admin-pw", "TEST")
    Private ReadOnly _siteUrl As String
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

    ''' <summary>The runner's connection to its library, as ImporterRunTests hands it in behind the request-parity check.</summary>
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

    Private Shared Function RowTexts(ByVal grid As DataGridView) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(row) Not row.IsNewRow).Select(
            Function(row) String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Select(Function(cell) Convert.ToString(cell.Value, Globalization.CultureInfo.InvariantCulture)))).ToList()
    End Function

    <Fact>
    Public Sub ARunsResultsShowItsStatisticsAndSaveToAWorkbook()
        Dim share As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(share)
        System.IO.File.WriteAllText(Path.Combine(share, "summary.txt"), "the summary")
        System.IO.File.WriteAllText(Path.Combine(share, "q1.txt"), "first quarter")
        Dim task As New TaskSettings("", TaskTypeValue.DocumentMigration)
        task.TaskName = TaskName
        task.Site.URL = _siteUrl
        task.Site.Authentication = SPAuthenticationMode.Windows
        task.FolderOptions.CreateUnavailableFolders = True
        Assert.True(task.Save(True))
        System.IO.File.WriteAllLines(task.TaskSettingsCSVFile, New String() { _
            StringResource.SourcePathColumnName & "," & StringResource.DestinationUrlColumnName, _
            """" & share & """,""" & _siteUrl & "/Shared Documents"""})
        Dim runner As New App.Text.MigrationRunners.MigrationTaskRunner(TaskName, TaskTypeValue.DocumentMigration, _
            "TEST\admin", CInt(SPAuthenticationMode.Windows), _admin, False, False, False)
        HandConnection(runner, _siteUrl & "/Shared Documents")
        Dim formRunner As App.Text.AppSupport.ITaskRunner = runner
        Dim logFolder As String = Path.Combine(_root, "run") & Path.DirectorySeparatorChar
        Assert.True(formRunner.CreateTaskActivityPersistance(logFolder.TrimEnd(Path.DirectorySeparatorChar)))
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, formRunner.RunTask(TaskName, False))

        ' The run as the window moves through it, and the importer's results viewer.
        Dim run As New ActivityExport.ActivityLogItem(TaskName, TaskTypeValue.DocumentMigration, "10:00", "10:01", "0:01", String.Empty, logFolder)
        Dim viewer As New Pelvera.Dockit.UIManagement.TaskActivityViewer(TaskName, TaskTypeValue.DocumentMigration)
        Dim workbook As String = Path.Combine(_root, "results.xlsx")
        Dim tabs As String() = Nothing
        Dim statistics As List(Of String) = Nothing
        Dim ticks As Integer = 0
        Using window As New CredentialDialogs.TaskActivityForm(run, viewer), timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If Not window.Visible OrElse statistics IsNot Nothing Then Return
                    ticks += 1
                    ' A page that never loads (its progress dialog stays): the window closes, so the test fails instead of waiting.
                    If ticks > 60 Then window.DialogResult = DialogResult.Abort : Return
                    If ticks = 1 Then
                        ' No window manager under Xvfb: the window's activation (which loads its first page) is raised here.
                        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, New Object() {EventArgs.Empty})
                        Return
                    End If
                    If Application.OpenForms.Cast(Of Form)().Any(Function(open) open.GetType().Name = "ProcessStatusDialog") Then Return
                    Dim pages As TabControl = CType(window.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
                    Dim rows As List(Of String) = RowTexts(AllGrids(pages.TabPages(0)).First())
                    If rows.Count = 0 AndAlso ticks < 25 Then Return
                    tabs = pages.TabPages.Cast(Of TabPage)().Select(Function(page) page.Text).ToArray()
                    statistics = rows
                    ' The save command after its file dialog (Mono's file dialog can't be answered here).
                    CallByName(viewer, "Serialize", CallType.Method, tabs(0), workbook)
                    window.DialogResult = DialogResult.Cancel
                End Sub
            timer.Start()
            window.ShowDialog()
        End Using

        ' The viewer's pages in its constructor's order, the summary page second.
        Assert.Equal({"constTaskStatistics", "constSummary", "constErrored", "constConflict", "constTaskSettings", "constResolutionTips"}, tabs)
        ' Status | objects | files | versions | locations: the two files imported into the one library, then the sources' totals.
        Assert.Equal({"Imported|2|2||1", "Errors|0|0||0", "Ignored|0|0||0", "Total|2|2||1"}, statistics.ToArray())
        ' Save writes the task result sheet (the run leaves no task-result XML: its fetch error row).
        Assert.Equal({"SheetName"}, Pelvera.Windows.Application.Data.OpenXmlManager.Getsheets(workbook).ToArray())
    End Sub

    ''' <summary>
    ''' The detailed page lists the run's activity log by the kind of each row's result, as the runner writes it (a
    ''' negative result an error, the warning and skipped results, else success); its Errors button leaves the errors
    ''' out. The log is written in the runner's layout (TaskRunner.TrackProcess) with its cells in double quotes.
    ''' </summary>
    <Fact>
    Public Sub DetailedPageListsTheLogByResultAndItsErrorsButtonLeavesErrorsOut()
        Dim logFolder As String = Path.Combine(_root, "run") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(logFolder)
        Dim quoted = Function(values As Object()) String.Join(",", values.Select(Function(value) """" & Convert.ToString(value, Globalization.CultureInfo.InvariantCulture) & """"))
        Dim entry = Function(file As String, result As Integer) quoted({"2024-01-02 10:00:00", 1, "C:\share\" & file, _siteUrl & "/Shared Documents/" & file, "", 1.5, result, "", "Status", "", ""})
        System.IO.File.WriteAllLines(logFolder & "TaskActivity.jet", {
            quoted({"LoggingTime", "SN", "SourcePath", "DestinationPath", "Version", "Size", "Result", "Remarks", "Status", "Info"}),
            entry("done.txt", 0), entry("failed.txt", -12), entry("warned.txt", CInt(ActivityResult.Warning)), entry("skipped.txt", CInt(ActionResult.MetadataImportSkipped))}, Text.Encoding.Unicode)

        Dim run As New ActivityExport.ActivityLogItem(TaskName, TaskTypeValue.DocumentMigration, "10:00", "10:01", "0:01", String.Empty, logFolder)
        Dim viewer As New Pelvera.Dockit.UIManagement.TaskActivityViewer(TaskName, TaskTypeValue.DocumentMigration)
        Dim allRows As List(Of String) = Nothing
        Dim withoutErrors As List(Of String) = Nothing
        Dim ticks As Integer = 0
        Using window As New CredentialDialogs.TaskActivityForm(run, viewer), timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If Not window.Visible OrElse withoutErrors IsNot Nothing Then Return
                    ticks += 1
                    ' A page that never loads (its progress dialog stays): the window closes, so the test fails instead of waiting.
                    If ticks > 60 Then window.DialogResult = DialogResult.Abort : Return
                    If ticks = 1 Then
                        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, New Object() {EventArgs.Empty})
                        Return
                    End If
                    If Application.OpenForms.Cast(Of Form)().Any(Function(open) open.GetType().Name = "ProcessStatusDialog") Then Return
                    Dim pages As TabControl = CType(window.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
                    If ticks = 2 Then
                        ' The detailed page loads when its tab is chosen.
                        pages.SelectedIndex = 3
                        Return
                    End If
                    Dim rows As List(Of String) = RowTexts(AllGrids(pages.SelectedTab).First())
                    If allRows Is Nothing Then
                        If rows.Count = 0 AndAlso ticks < 25 Then Return
                        allRows = rows
                        AllControls(pages.SelectedTab).OfType(Of ToolStrip)().First().Items.OfType(Of ToolStripButton)().First().PerformClick()
                        Return
                    End If
                    withoutErrors = rows
                    window.DialogResult = DialogResult.Cancel
                End Sub
            timer.Start()
            window.ShowDialog()
        End Using

        Assert.Equal(4, allRows.Count)
        Assert.Equal(3, withoutErrors.Count)
        Assert.DoesNotContain(withoutErrors, Function(row) row.Contains("failed.txt"))
        Assert.Contains(withoutErrors, Function(row) row.Contains("skipped.txt"))
    End Sub

    ''' <summary>
    ''' Save writes the task result workbook when the run's library check in its task result file carries no required
    ''' or actual name (both attributes are optional: the report shows them blank).
    ''' </summary>
    <Fact>
    Public Sub SaveWritesTheTaskResultWhoseLibraryCheckHasNoNames()
        Dim logFolder As String = Path.Combine(_root, "run") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(logFolder)
        Call New Xml.Linq.XElement("TaskResult", New Xml.Linq.XElement("LibraryPathVerification",
            New Xml.Linq.XAttribute("ConnectedDashedName", "true"), New Xml.Linq.XAttribute("CreatedDashedName", "1"),
            New Xml.Linq.XAttribute("ExisitingDashedName", "true"), New Xml.Linq.XAttribute("LibraryExistingDashedName", "Yes"),
            New Xml.Linq.XAttribute("LibraryCreatedDashedName", "No"))).Save(logFolder & "DashedTaskResult")

        Dim run As New ActivityExport.ActivityLogItem(TaskName, TaskTypeValue.DocumentMigration, "10:00", "10:01", "0:01", String.Empty, logFolder)
        Dim viewer As New Pelvera.Dockit.UIManagement.TaskActivityViewer(TaskName, TaskTypeValue.DocumentMigration)
        Dim workbook As String = Path.Combine(_root, "results.xlsx")
        Dim saved As Boolean = False
        Dim ticks As Integer = 0
        Using window As New CredentialDialogs.TaskActivityForm(run, viewer), timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If Not window.Visible OrElse saved Then Return
                    ticks += 1
                    If ticks > 60 Then window.DialogResult = DialogResult.Abort : Return
                    If ticks = 1 Then
                        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, New Object() {EventArgs.Empty})
                        Return
                    End If
                    If Application.OpenForms.Cast(Of Form)().Any(Function(open) open.GetType().Name = "ProcessStatusDialog") Then Return
                    saved = True
                    CallByName(viewer, "Serialize", CallType.Method, "constTaskStatistics", workbook)
                    window.DialogResult = DialogResult.Cancel
                End Sub
            timer.Start()
            window.ShowDialog()
        End Using

        Assert.True(saved)
        Assert.True(System.IO.File.Exists(workbook))
        Assert.Equal({"SheetName"}, Pelvera.Windows.Application.Data.OpenXmlManager.Getsheets(workbook).ToArray())
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

    Private Shared Function AllGrids(ByVal parent As Control) As IEnumerable(Of DataGridView)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) If(TypeOf child Is DataGridView, {CType(child, DataGridView)}, AllGrids(child)))
    End Function

End Class
