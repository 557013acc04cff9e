Imports System.Reflection
Imports SP = Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.UIManagement.Wizards
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

''' <summary>
''' Job 1, a batch update task from a CSV lookup file: the list updater's start (starts/ListUpdater, behind its licence
''' check) opens the library wizard for a new task of the library type with the action Update (TaskWizardManager →
''' LibraryTaskWizard → BatchTaskNavigator); its pages are walked by Next and Finish saves the task; program 002 then runs
''' the saved task (Startup's task loading → MigrationProgressForm → its list runner) against the SharePoint stand-in.
''' </summary>
Public Class BatchUpdateJobTests

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ' The site on the stand-in server that the test starts (a free port of this machine): the engine's Connect asks its
    ' version over HTTP.
    Private Shared SiteUrl As String
    Private Const TaskName As String = "UpdateContacts"

    ''' <summary>
    ''' The lookup file page reads the CSV file (its columns listed, the key column chosen), the column mapping page lists
    ''' a row per lookup column, the options page updates the matching items, the settings page names the task; Finish
    ''' saves it with the file and the options; 002 runs it and each item named by the file's key gets its new value.
    ''' </summary>
    <Fact>
    Public Sub BatchWizardSavesTheTaskAndTheRunnerUpdatesTheListItems()
        Dim root As String = Path.Combine(Path.GetTempPath(), "alllistbatch_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(root, "data"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(root, "store"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(root, "log")
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        SiteUrl = "http://127.0.0.1:" & port & "/sites/batch"
        Dim server As New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(root, "store"), .Version = "15.0.4569.1000"})
        server.Start()
        Try
            Dim web = SiteStore.EnsureWeb(SiteUrl, "Batch", "TEST\admin")
            SiteStore.CreateList(web, "Contacts", 100)
            Using context As New SP.ClientContext(SiteUrl)
                Dim list As SP.List = context.Web.Lists.GetByTitle("Contacts")
                list.Fields.AddFieldAsXml("<Field Type=""Text"" DisplayName=""Status"" Name=""Status"" />", True, SP.AddFieldOptions.DefaultValue)
                For Each title As String In New String() {"Alpha", "Beta"}
                    Dim item As SP.ListItem = list.AddItem(New SP.ListItemCreationInformation())
                    item("Title") = title
                    item("Status") = "Open"
                    item.Update()
                Next
                context.ExecuteQuery()
            End Using
            IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile),
                "[ { ""LoginName"": ""TEST\\admin"", ""Password"": ""admin-pw"", ""Provider"": ""windows"" } ]")
            ' The lookup file (the page reads it under its lower-cased name, MappingLoadOption.vb:613: a lower-case folder
            ' here): its key column (CSV_ID, the lookup model's ID column) names each row's item.
            Dim lookupFile As String = Path.Combine(root, "contacts.csv")
            IO.File.WriteAllText(lookupFile, "CSV_ID,Status" & vbCrLf & "2,Closed" & vbCrLf & "1,Done" & vbCrLf)

            Dim shown As New List(Of String)
            Dim busy As Boolean = False
            Dim extracting As Boolean = False
            Dim ticks As Integer = 0
            Using timer As New Timer()
                timer.Interval = 300
                AddHandler timer.Tick,
                    Sub()
                        Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                        If box IsNot Nothing Then
                            shown.Add("message")
                            box.Close()
                            Return
                        End If
                        Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault()
                        If wizard Is Nothing OrElse busy Then Return
                        busy = True
                        Try
                            ticks += 1
                            Dim page As Control = wizard.Controls.Find("ContainerPanel", True).Single().Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.Visible)
                            Dim nextButton As Button = DirectCast(wizard.Controls.Find("NextButton", True).Single(), Button)
                            If ticks > 40 Then
                                wizard.DialogResult = DialogResult.Cancel
                                Return
                            End If
                            If page Is Nothing OrElse (shown.Count > 0 AndAlso shown(shown.Count - 1).StartsWith(page.GetType().Name)) Then Return
                            Select Case True
                                Case TypeOf page Is MappingLoadOption
                                    Dim lookup As MappingLoadOption = DirectCast(page, MappingLoadOption)
                                    ' The batch wizard has no site or list page (BatchTaskNavigator.vb:108-115, Update: lookup
                                    ' file, mapping, templates, options, rules, settings; the RemoteConnectionView that :220
                                    ' resets is built by no CreateFormView case): the window that opens it on its connected site
                                    ' and list is not in the first commit, so the test sets the two values that it hands in.
                                    Dim settings As TaskSettings = DirectCast(wizard.Navigator, ITaskContext).TaskSettings
                                    settings.DestinationSite.URL = SiteUrl
                                    settings.DestinationSite.TargetLibraryUrl = "Lists/Contacts"
                                    ' Browse: what follows its file dialog (MappingLoadOption.vb:661-677; Mono's file dialog can't be answered here).
                                    lookup.txtFileName.Text = lookupFile
                                    If Not lookup.cmdViewExtractedMetadata.Enabled Then
                                        If extracting Then Return
                                        extracting = True
                                        wizard.BeginInvoke(New MethodInvoker(Sub() GetType(MappingLoadOption).GetMethod("ExtractMetadataFile", Flags).Invoke(lookup, Nothing)))
                                        Return
                                    End If
                                    lookup.ReferenceComboBox.SelectedItem = "CSV_ID"
                                    shown.Add("MappingLoadOption " & String.Join(",", lookup.LBColumns.CheckedItems.Cast(Of String)()))
                                Case TypeOf page Is UpdateViews.ColumnMapping
                                    Dim mapping As UpdateViews.ColumnMapping = DirectCast(page, UpdateViews.ColumnMapping)
                                    shown.Add("ColumnMapping " & String.Join(",", Enumerable.Range(1, 2).Select(Function(row) mapping.ControlPanel.Controls("cbosource" & row).Text & ">" & mapping.ControlPanel.Controls("cbotarget" & row).Text)))
                                Case TypeOf page Is FileVersionStatusView
                                    Dim options As FileVersionStatusView = DirectCast(page, FileVersionStatusView)
                                    options.UpdateWithVersionOption.Checked = True
                                    shown.Add("FileVersionStatusView")
                                Case TypeOf page Is TaskSettingsView
                                    Dim last As TaskSettingsView = DirectCast(page, TaskSettingsView)
                                    last.txtExportTaskName.Text = TaskName
                                    shown.Add("TaskSettingsView")
                                    DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                    Return
                                Case Else
                                    shown.Add(page.GetType().Name)
                            End Select
                            nextButton.PerformClick()
                        Catch ex As Exception
                            shown.Add("error " & ex.ToString())
                            wizard.DialogResult = DialogResult.Cancel
                        Finally
                            busy = False
                        End Try
                    End Sub
                timer.Start()
                Dim saved As Boolean = ListUpdater.Startup.Run({TaskName, "LibraryTaskTypeName", "Update"})
                timer.Stop()
                Assert.True(saved, String.Join(" | ", shown))
            End Using
            Assert.Equal({"MappingLoadOption CSV_ID,Status", "ColumnMapping CSV_ID>CSV_ID,Status>Status", "MappingTemplates", "FileVersionStatusView", "UpdateRulesPageView", "TaskSettingsView"}, shown)

            Dim task As TaskSettings = TaskSettings.CreateInstance(TaskName, "LibraryTaskTypeName")
            Assert.Equal(lookupFile, task.BatchOptions.BatchFileName)
            Assert.Equal("CSV_ID", task.Metadata.ReferenceColumn)
            Assert.Equal(ItemActionOptions.UpdateWithTracking, task.Metadata.ItemAction)

            ' Program 002 behind its licence check and sign-in: Startup loads the task, its progress form runs it.
            App.Text.Startup._taskName = TaskName
            App.Text.Startup.LoadTaskSettings()
            Assert.Equal(SiteUrl, App.Text.Startup._siteUrl)
            App.Text.Startup._userName = "TEST\admin"
            App.Text.Startup._credentials = Nothing
            App.Text.Startup._startTime = Date.Now
            App.Text.Startup._logFolder = Path.Combine(root, "run")
            Dim progress As New App.Text.MigrationProgressForm()
            ' The connection the form's list runner makes once 032's request-parity check has let it through.
            Dim manager As HttpRequestManager = CType(GetType(HttpRequestManager).GetConstructor(Flags Or BindingFlags.Public, Nothing, Type.EmptyTypes, Nothing).Invoke(Nothing), HttpRequestManager)
            GetType(HttpRequestManager).GetField("_provider", Flags).SetValue(manager, StsProvider.Default)
            GetType(HttpRequestManager).GetField("_authenticationMode", Flags).SetValue(manager, Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
            GetType(HttpRequestManager).GetField("_credentials", Flags).SetValue(manager, New Net.NetworkCredential("admin", "admin-pw", "TEST"))
            GetType(Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerBase).GetField("_destinationRequestManager", Flags).SetValue(GetType(App.Text.MigrationProgressForm).GetField("_taskRunner", Flags).GetValue(progress), manager)
            Dim worker As Threading.Thread = CType(GetType(App.Text.MigrationProgressForm).GetField("_taskThread", Flags).GetValue(progress), Threading.Thread)
            Application.Run(progress)
            worker.Join(TimeSpan.FromSeconds(30))
            Application.DoEvents()

            Assert.Equal("Done", StatusOf(1))
            Assert.Equal("Closed", StatusOf(2))

            ' The run's results (the start's results verb on the run's activity log folder): the statistics page lists the
            ' run's list and its counts, and the settings page's source, the run's copy of the task, reads back.
            Dim runLogFolder As String = Path.Combine(root, "run", "ActivityLogFolder")
            Dim statistics As String() = Nothing
            Dim ticks2 As Integer = 0
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Dim window As CredentialDialogs.TaskActivityForm = Application.OpenForms.OfType(Of CredentialDialogs.TaskActivityForm)().FirstOrDefault()
                                           If window Is Nothing OrElse statistics IsNot Nothing Then Return
                                           ticks2 += 1
                                           If ticks2 = 1 Then
                                               GetType(Form).GetMethod("OnActivated", Flags).Invoke(window, New Object() {EventArgs.Empty})
                                               Return
                                           End If
                                           If Application.OpenForms.Cast(Of Form)().Any(Function(open) open.GetType().Name = "ProcessStatusDialog") Then Return
                                           Dim pages As TabControl = window.TaskActivityPageContainer
                                           Dim grid As DataGridView = If(pages.TabPages.Count = 0, Nothing, UpdaterJobsTests.AllControls(pages.TabPages(0)).OfType(Of DataGridView)().FirstOrDefault())
                                           If (grid Is Nothing OrElse grid.Rows.Count = 0) AndAlso ticks2 < 40 Then Return
                                           statistics = If(grid Is Nothing, New String() {}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(row) String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Select(Function(cell) CStr(If(cell.Value, ""))))).ToArray())
                                           window.DialogResult = DialogResult.Cancel
                                       End Sub
                timer.Start()
                Assert.True(ListUpdater.Startup.Run({TaskName, "LibraryTaskTypeName", "results", runLogFolder}))
                timer.Stop()
            End Using
            Assert.Contains("LCFLibrary|Contacts", statistics)
            Assert.Contains("CountFile|2", statistics)
            Dim runCopy As TaskSettings = TaskSettings.CreateInstance(TaskName, "LibraryTaskTypeName", Path.Combine(runLogFolder, "TaskOptionsFileName"))
            Assert.Equal(lookupFile, runCopy.BatchOptions.BatchFileName)
        Finally
            server.Dispose()
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    Private Shared Function StatusOf(ByVal id As Integer) As String
        Using context As New SP.ClientContext(SiteUrl)
            Dim item As SP.ListItem = context.Web.Lists.GetByTitle("Contacts").GetItemById(id)
            context.Load(item)
            context.ExecuteQuery()
            Return CStr(item("Status"))
        End Using
    End Function

End Class
