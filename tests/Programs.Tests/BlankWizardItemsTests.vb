Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.Dockit.UIManagement.Wizard.Navigators
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5 of the importer through the blank wizard: its items page opens SelectItemsDialog on the task and the web the
''' navigator holds; a folder and its destination picked there (Add, OK) go into the task's items, the page shows them,
''' and Finish saves the task with its items file, which 002's importer runner then imports. The wizard is opened as a task manager command does (host, session,
''' navigator; ShowDialog) and driven by a timer. The navigator's web is 032's connection to a site on the SharePoint
''' stand-in (127.0.0.1, a free port), made behind the request-parity check, as no page of the wizard connects one.
''' </summary>
Public Class BlankWizardItemsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "blank-items-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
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
        File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile), _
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

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then Return CType(child, Button)
            Dim inner As Button = FindButton(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>The web as the wizard's caller would hand it, connected behind 032's request-parity check.</summary>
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
    Public Sub ItemsPickedOnTheItemsPageAreSavedWithTheTask()
        Dim source As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "summary.txt"), "the summary")
        Dim web As Web = ConnectWeb()
        Dim destination As String = web.Lists.Single().Url & "/2024"
        ' A file-system import task (the type whose items are keyed by source and destination).
        Dim task As New TaskSettings("", Res.TASK_COMMAND_LINE)
        Dim session As New TaskWizard.TaskConfigurator With {.TaskName = "", .TaskType = Res.TASK_COMMAND_LINE, .ISNewTask = True, .ApplicationPath = _root}
        Dim pages As New List(Of String)
        Dim itemsShown As Integer = -1
        Dim dialogStep As Integer = 0
        Dim busy As Boolean = False
        Dim handled As Control = Nothing
        Dim result As DialogResult

        Using host As New WizardContainer()
            host.TaskSettings = task
            host.WizardBaseObject = session
            host.Navigator = New BlankTaskNavigator(host.ContainerPanel, task) With {.Web = web}
            Dim started As DateTime = DateTime.Now
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If busy Then Return
                    busy = True
                    Try
                        If DateTime.Now - started > TimeSpan.FromSeconds(90) Then
                            timer.Stop()
                            For Each open As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                                open.DialogResult = DialogResult.Abort
                            Next
                            Return
                        End If
                        Dim dialog As SelectItemsDialog = Application.OpenForms.OfType(Of SelectItemsDialog)().FirstOrDefault()
                        ' A progress dialog (ProcessStatusUpdater, modal) is up: wait until it is done.
                        If Application.OpenForms.Cast(Of Form)().Any(Function(open) open IsNot host AndAlso open IsNot dialog AndAlso open.Visible AndAlso open.Modal) Then Return
                        If dialog IsNot Nothing Then
                            Dim destinationTree As TreeView = Find(Of TreeView)(dialog, "DestinationTreeView")
                            If dialogStep = 1 AndAlso destinationTree.Nodes.Count > 0 AndAlso destinationTree.Nodes(0).Nodes.Count > 0 Then
                                ' The source folder typed and entered, the library chosen and a folder of it typed, then Add.
                                Dim pathBox As TextBox = Find(Of TextBox)(dialog, "SourcePathTextBox")
                                pathBox.Text = source
                                GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pathBox, New Object() {New KeyEventArgs(Keys.Enter)})
                                destinationTree.SelectedNode = destinationTree.Nodes(0).Nodes(0)
                                Find(Of TextBox)(dialog, "DestinationURLTextBox").Text = destination
                                dialogStep = 2
                                Find(Of Button)(dialog, "Add_Button").PerformClick()
                            ElseIf dialogStep = 2 AndAlso task.ItemsToImport.ContentTable.Rows.Count > 0 Then
                                dialogStep = 3
                                Find(Of Button)(dialog, "OK_Button").PerformClick()
                            End If
                            Return
                        End If
                        If Not host.Visible OrElse host.ContainerPanel.Controls.Count = 0 Then Return
                        Dim page As Control = host.ContainerPanel.Controls(0)
                        If page Is handled Then Return
                        Select Case page.GetType().Name
                            Case "URLSelectionPage"
                                Find(Of TextBox)(page, "SiteUrlTextBox").Text = _siteUrl
                            Case "ItemsSelectionPage"
                                If dialogStep = 0 Then
                                    dialogStep = 1
                                    Dim selectItems As Button = Find(Of Button)(page, "SelectItemsButton")
                                    page.BeginInvoke(New Action(AddressOf selectItems.PerformClick))
                                End If
                                If dialogStep < 3 Then Return
                                itemsShown = Find(Of DataGridView)(page, "ItemsDataGridView").Rows.Count
                            Case "TaskSettingsPage"
                                Dim settingsPage As Pelvera.Dockit.UIManagement.Wizard.Pages.TaskSettingsPage = CType(page, Pelvera.Dockit.UIManagement.Wizard.Pages.TaskSettingsPage)
                                settingsPage.txtExportTaskName.Text = "Reports import"
                                settingsPage.InteractiveProfileList.Text = "CONTOSO\importer"
                                For Each box As Control In settingsPage.InteractiveProfileList.Parent.Controls
                                    If TypeOf box Is TextBox AndAlso CType(box, TextBox).UseSystemPasswordChar Then box.Text = "importer-pw"
                                Next
                        End Select
                        handled = page
                        pages.Add(page.GetType().Name)
                        Dim nextButton As Button = FindButton(host, "Next >")
                        If nextButton.Enabled Then
                            nextButton.PerformClick()
                        Else
                            timer.Stop()
                            FindButton(host, "Finish").PerformClick()
                        End If
                    Finally
                        busy = False
                    End Try
                End Sub
            timer.Start()
            Try
                result = host.ShowDialog()
            Finally
                timer.Dispose()
            End Try
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(New String() {"URLSelectionPage", "ItemsSelectionPage", "MappingLoadPage", "ColumnMappingPage", "FilterConditionsPage", "MappingPage",
                                   "FileOptionsPage", "PostMigrationSettingsPage", "TaskSettingsPage"}, pages)
        ' The dialog put the folder into the task under the chosen library's folder; the page showed it.
        Dim item As DataRow = task.ItemsToImport.ContentTable.Rows.Cast(Of DataRow)().Single()
        Assert.Equal(source, CStr(item(Res.COL_SOURCE_PATH)))
        Assert.Equal(destination, CStr(item(Res.COL_DESTINATION_PATH)))
        Assert.Equal("Shared Documents", CStr(item(Res.COL_LIST_TITLE)))
        Assert.Equal(1, itemsShown)
        ' Finish saved the task and its items file: a header line and a line per item.
        Dim saved As New TaskSettings("Reports import", Res.TASK_COMMAND_LINE)
        Assert.Equal(_siteUrl, saved.Site.URL)
        Assert.Equal(2, File.ReadAllLines(saved.TaskSettingsCSVFile).Length)
        ' 002's importer runner (MigrationRunners.MigrationTaskRunner, as its progress form creates it) runs the saved task:
        ' the items file is its entry list, and the folder's file arrives in the library's folder (there already).
        Using context As New Microsoft.SharePoint.Client.ClientContext(_siteUrl)
            context.Web.Lists.GetByTitle("Shared Documents").RootFolder.Folders.Add("2024")
            context.ExecuteQuery()
        End Using
        Dim admin As New NetworkCredential("admin", "admin-pw", "TEST")
        Dim runner As New App.Text.MigrationRunners.MigrationTaskRunner("Reports import", Res.TASK_COMMAND_LINE, "TEST\admin", CInt(SPAuthenticationMode.Windows), admin, False, False, False)
        ImporterRunTests.HandConnection(runner, web.Lists.Single().Url, admin)
        Dim formRunner As App.Text.AppSupport.ITaskRunner = runner
        Assert.True(formRunner.CreateTaskActivityPersistance(Path.Combine(_root, "run")))
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, formRunner.RunTask("Reports import", False))
        Using context As New Microsoft.SharePoint.Client.ClientContext(_siteUrl)
            Dim content As Microsoft.SharePoint.Client.ClientResult(Of Stream) = context.Web.GetFileByServerRelativeUrl("/sites/importer/Shared Documents/2024/summary.txt").OpenBinaryStream()
            context.ExecuteQuery()
            Assert.Equal("the summary", New StreamReader(content.Value).ReadToEnd())
        End Using
    End Sub

End Class
