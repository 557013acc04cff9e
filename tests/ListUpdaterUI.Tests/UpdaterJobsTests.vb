Imports System.Reflection
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

''' <summary>
''' The list updater's jobs through the screens that its start (starts/ListUpdater) opens, behind its licence check
''' (Startup.Run).
''' </summary>
Public Class UpdaterJobsTests

    ''' <summary>
    ''' Job 4, a run's results: "task type results folder" opens the results viewer in its window with one tab per
    ''' page, statistics first, loaded from the counts that the engine (023's TaskRunnerCore) saved in the run's activity
    ''' log folder, and the settings page's source, the run's copy of the task, beside them; the window's save command
    ''' (after its file dialog) writes the pages to a workbook. A folder that holds no run opens nothing.
    ''' </summary>
    <Fact>
    Public Sub ResultsArgumentsShowTheRunsStatisticsAndSaveThemToAWorkbook()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListResults_" & Guid.NewGuid().ToString("N"))
        Dim logFolder As String = Path.Combine(root, "ActivityLogFolder")
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Try
            ' A run of a saved library task that does not reach its list (no connection is handed in behind the request-parity
            ' check): the engine counts the row's error and saves the counts and its copy of the task.
            Dim lookupFile As String = Path.Combine(root, "contacts.csv")
            IO.File.WriteAllText(lookupFile, "CSV_ID,Status" & vbCrLf & "1,Done" & vbCrLf)
            Dim task As TaskSettings = TaskSettings.CreateInstance("", "LibraryTaskTypeName")
            task.TaskName = "UpdateContacts"
            task.DestinationSite.URL = "http://127.0.0.1/sites/results"
            task.DestinationSite.TargetLibraryUrl = "Lists/Contacts"
            task.BatchOptions.BatchFileName = lookupFile
            task.Lookup.MetadataFile = lookupFile
            Assert.True(task.Save(True))
            Dim runner As New Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerCore("UpdateContacts", "LibraryTaskTypeName", Nothing, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Windows, Nothing)
            Assert.True(runner.CreateTaskActivityPersistance(root))
            runner.RunTask("UpdateContacts", False)
            runner.CloseTaskActivityPersistance()

            Dim workbook As String = Path.Combine(root, "results.xlsx")
            Dim tabs As String() = Nothing
            Dim statisticsRows As Integer = -1
            Dim ticks As Integer = 0
            Using timer As New Timer()
                timer.Interval = 200
                AddHandler timer.Tick, Sub()
                                           Dim window As CredentialDialogs.TaskActivityForm = Application.OpenForms.OfType(Of CredentialDialogs.TaskActivityForm)().FirstOrDefault()
                                           If window Is Nothing OrElse tabs IsNot Nothing Then Return
                                           ticks += 1
                                           If ticks = 1 Then
                                               ' No window manager under Xvfb: the window's activation (which loads it) is raised here.
                                               GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, New Object() {EventArgs.Empty})
                                               Return
                                           End If
                                           ' A page loads behind the window's progress dialog: wait until it is gone.
                                           If Application.OpenForms.Cast(Of Form)().Any(Function(open) open.GetType().Name = "ProcessStatusDialog") Then Return
                                           Dim pages As TabControl = window.TaskActivityPageContainer
                                           If pages.TabPages.Count = 0 AndAlso ticks < 25 Then Return
                                           Dim statistics As DataGridView = AllControls(pages.TabPages(0)).OfType(Of DataGridView)().First()
                                           If statistics.Rows.Count = 0 AndAlso ticks < 25 Then Return
                                           statisticsRows = statistics.Rows.Count
                                           tabs = pages.TabPages.Cast(Of TabPage)().Select(Function(page) page.Text).ToArray()
                                           ' The save command after its file dialog (Mono's file dialog can't be answered here).
                                           Dim saver As Object = window.GetType().GetField("activityViewContentAccessors", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window)
                                           CallByName(saver, "Serialize", CallType.Method, tabs(0), workbook)
                                           window.DialogResult = DialogResult.Cancel
                                       End Sub
                timer.Start()
                Assert.True(ListUpdater.Startup.Run({"UpdateContacts", "LibraryTaskTypeName", "results", logFolder}))
                timer.Stop()
            End Using
            Assert.Equal({"UpdateTaskStatistics", "UpdateTaskIgnoredActivity", "UpdateTaskErrorActivityDetails", "UpdateTaskRecordLevelActivity", "UpdateTaskSettings", "UpdateTaskResolutionToCommonErrors"}, tabs)
            Assert.Equal(1, statisticsRows)
            ' The statistics sheet (a run without lists: its no-activity row) and the detailed log's, whose rows are read
            ' through Jet OLE DB (none under Mono).
            Assert.Equal({"TaskStatisticsSheetName", "TaskActivityDetailsSheetName"}, OpenXmlManager.Getsheets(workbook).ToArray())
            Assert.Equal(lookupFile, TaskSettings.CreateInstance("UpdateContacts", "LibraryTaskTypeName", Path.Combine(logFolder, "TaskOptionsFileName")).BatchOptions.BatchFileName)
            Assert.False(ListUpdater.Startup.Run({"UpdateContacts", "LibraryTaskTypeName", "results", Path.Combine(root, "NoRun")}))
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Job 6, a schedule: the library wizard for a new task, on its last page (the task settings), with a daily
    ''' schedule; Finish saves the task as scheduled and hands the schedule to the scheduler (its stand-in keeps the job).
    ''' </summary>
    <Fact>
    Public Sub LibraryWizardsSettingsPageSchedulesTheTaskDaily()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListSchedule_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Path.Combine(root, "Scheduler"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim ticks As Integer = 0
        Try
            Using timer As New Timer()
                timer.Interval = 300
                AddHandler timer.Tick, Sub()
                                           Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault()
                                           If wizard Is Nothing Then Return
                                           ticks += 1
                                           Select Case ticks
                                               Case 1
                                                   DirectCast(wizard.Navigator, INavigator).ActivateView("SettingsView")
                                               Case 2
                                                   Dim page As TaskSettingsView = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of TaskSettingsView)().Single()
                                                   page.txtExportTaskName.Text = "DailyUpdate"
                                                   page.optCreateSchedule.Checked = True
                                                   ' The first kind of schedule, daily, every day.
                                                   page.cmbScheduledTask.SelectedIndex = 0
                                               Case 3
                                                   DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                               Case 10
                                                   wizard.DialogResult = DialogResult.Cancel
                                           End Select
                                       End Sub
                timer.Start()
                Assert.True(ListUpdater.Startup.Run({"DailyUpdate", "LibraryTaskTypeName", "Update"}))
                timer.Stop()
            End Using
            Assert.True(TaskSettings.CreateInstance("DailyUpdate", "LibraryTaskTypeName").IsScheduleTask)
            Dim job As XElement = XDocument.Load(Directory.GetFiles(Path.Combine(root, "Scheduler")).Single()).Root.Elements("Job").Single()
            Assert.Equal("DailyUpdate", job.Attribute("Name").Value)
            Assert.Equal("0", job.Element("Trigger").Attribute("Type").Value)
            Assert.Equal("1", job.Element("Trigger").Attribute("Interval").Value)
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Job 5, mapping templates: the library wizard for a saved task, on its mapping templates page, lists the user
    ''' and domain templates saved in the program's config folder (after the "no template" entry); the user template
    ''' chosen there is kept in the task on Finish.
    ''' </summary>
    <Fact>
    Public Sub MappingTemplatesPageListsTheSavedTemplatesAndKeepsTheChosenOne()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListTemplates_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim userTemplates As String() = Nothing
        Dim domainTemplates As String() = Nothing
        Dim ticks As Integer = 0
        Try
            Dim userFolder As String = Path.Combine(root, "Config", "UserTemplateFolder")
            Directory.CreateDirectory(userFolder)
            File.WriteAllText(Path.Combine(userFolder, "Staff.xml"), "<Mapping />")
            Directory.CreateDirectory(Path.Combine(root, "Config", "LookupDomainConfigFolder"))
            Dim task As TaskSettings = TaskSettings.CreateInstance("", "LibraryTaskTypeName")
            task.TaskName = "Contacts"
            task.ActionType = Pelvera.DocKIT.AllList.BaseActionType.Update
            Assert.True(task.Save(True))

            Using timer As New Timer()
                timer.Interval = 300
                AddHandler timer.Tick, Sub()
                                           Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault()
                                           If wizard Is Nothing Then Return
                                           ticks += 1
                                           Select Case ticks
                                               Case 1
                                                   DirectCast(wizard.Navigator, INavigator).ActivateView("MappingTemplate")
                                               Case 2
                                                   Dim page As MappingTemplates = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of MappingTemplates)().Single()
                                                   userTemplates = page.cboUserMapping.Items.Cast(Of String)().ToArray()
                                                   domainTemplates = page.cboDomainMapping.Items.Cast(Of String)().ToArray()
                                                   page.YestoUser.Checked = True
                                                   page.cboUserMapping.SelectedIndex = 1
                                               Case 3
                                                   DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                               Case 10
                                                   wizard.DialogResult = DialogResult.Cancel
                                           End Select
                                       End Sub
                timer.Start()
                Assert.True(ListUpdater.Startup.Run({"Contacts", "LibraryTaskTypeName"}))
                timer.Stop()
            End Using
            Assert.Equal({"DomainNamespace", "Staff.xml"}, userTemplates)
            Assert.Equal({"DomainNamespace"}, domainTemplates)
            Dim saved As TaskSettings = TaskSettings.CreateInstance("Contacts", "LibraryTaskTypeName")
            Assert.Equal("Staff.xml", saved.Lookup.UserTemplateName)
            Assert.Equal("", saved.Lookup.DomainTemplateName)
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Job 5, column mapping: the library wizard for a saved task, on its column mapping page, lists the mapping
    ''' templates (the program's own, written on first use, and the default) and a row per mapped column (the lookup's
    ''' metadata column Status to the list's Status); the template chosen there and the rows are kept in the task on Finish.
    ''' </summary>
    <Fact>
    Public Sub ColumnMappingPageKeepsTheChosenTemplateAndTheMappedColumns()
        Dim root As String = Path.Combine(Path.GetTempPath(), "allListMapping_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", root)
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = root
        Dim templates As String() = Nothing
        Dim statusRow As String() = Nothing
        Dim ticks As Integer = 0
        Try
            Dim task As TaskSettings = TaskSettings.CreateInstance("", "LibraryTaskTypeName")
            task.TaskName = "Contacts"
            task.ActionType = Pelvera.DocKIT.AllList.BaseActionType.Update
            task.Metadata.Columns.Add("Status")
            Assert.True(task.Save(True))

            Using timer As New Timer()
                timer.Interval = 300
                AddHandler timer.Tick, Sub()
                                           Dim wizard As TaskWizardForm = Application.OpenForms.OfType(Of TaskWizardForm)().FirstOrDefault()
                                           If wizard Is Nothing Then Return
                                           ticks += 1
                                           If ticks = 1 Then
                                               DirectCast(wizard.Navigator, INavigator).ActivateView("UpdateColumnMapping")
                                               Return
                                           End If
                                           Dim page As UpdateViews.ColumnMapping = wizard.Controls.Find("ContainerPanel", True).Single().Controls.OfType(Of UpdateViews.ColumnMapping)().Single()
                                           Select Case ticks
                                               Case 2
                                                   templates = page.columnMappingCombo.Items.Cast(Of String)().ToArray()
                                                   page.columnMappingCombo.SelectedItem = "Default"
                                               Case 3
                                                   statusRow = {page.ControlPanel.Controls("cbosource1").Text, page.ControlPanel.Controls("cbotarget1").Text}
                                                   DirectCast(wizard.Controls.Find("FinishButton", True).Single(), Button).PerformClick()
                                               Case 10
                                                   wizard.DialogResult = DialogResult.Cancel
                                           End Select
                                       End Sub
                timer.Start()
                Assert.True(ListUpdater.Startup.Run({"Contacts", "LibraryTaskTypeName"}))
                timer.Stop()
            End Using
            Assert.Equal({"Default2", "Default"}, templates)
            Assert.Equal({"Status", "Status"}, statusRow)
            Assert.True(File.Exists(Path.Combine(root, "Config", "ColumnMappingTemplates", "Default2", "Default2.XML")))
            Dim saved As TaskSettings = TaskSettings.CreateInstance("Contacts", "LibraryTaskTypeName")
            Assert.Equal("Default", saved.Lookup.TemplateName)
            Assert.Equal(MetadataOptions.ColumnMapping, saved.Lookup.MetadataOption)
            Assert.Contains(saved.Metadata.columnMapping, Function(mapping) mapping.Source = "Status" AndAlso mapping.Target = "Status")
        Finally
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
            ErrorLog.ActiveErrorLogWriter = Nothing
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
            Try
                Directory.Delete(root, True)
            Catch
            End Try
        End Try
    End Sub

    Friend Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

End Class
