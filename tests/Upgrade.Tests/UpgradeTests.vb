Imports System.IO
Imports System.Threading
Imports Pelvera.Windows.Application.Logging
Imports Xunit

' The data root, the log writer and the scheduler store are process-wide state.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The upgrade wizard's job: the progress page upgrades the chosen tasks of an older version into the
''' current tasks folder (after the program's licence check, which the wizard pages run behind).
''' </summary>
Public Class UpgradeTests
    Implements IDisposable

    Private ReadOnly _folder As String

    Public Sub New()
        _folder = Path.Combine(Path.GetTempPath(), "upgrade-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_folder, "Current"))
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, _folder)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "Upgrade"
        writer.ProductLongName = "Upgrade Tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = _folder
        ' As the program sets it at start: the page's worker reports progress from its own thread.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Nothing)
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The wizard's callback: the report page follows when the upgrade has finished.</summary>
    Private Class Completion
        Implements Global.Callbacks.ICallbackHandler

        Public ReadOnly Performed As New ManualResetEventSlim(False)

        Public Sub Perform() Implements Global.Callbacks.ICallbackHandler.Perform
            Performed.Set()
        End Sub

        Public Sub Finish() Implements Global.Callbacks.ICallbackHandler.Finish
        End Sub
    End Class

    <Fact>
    Public Sub OldImportTaskIsUpgradedWithItsMappingAndLoadsBack()
        ' An older version's tasks folder with one import task that sets metadata from a file.
        Dim oldTasks As String = Path.Combine(_folder, "Old", "Tasks")
        Dim oldTask As New Pelvera.Dockit.Importing.Model.OldTaskSettings("", "LegacyImport")
        oldTask.TaskName = "Alpha"
        oldTask.TaskSettingsPath = Path.Combine(oldTasks, "Alpha")
        oldTask.Metadata.MetadataFile = "C:\Data\alpha.xlsx"
        oldTask.Metadata.MetadataSheet = "Sheet1"
        oldTask.Metadata.ImportFileCreatedDate = True
        Assert.True(oldTask.Save(False))
        ' Its naming rules (character-mapping profiles) beside the tasks.
        File.WriteAllText(Path.Combine(oldTasks, "NamingRules.XML"), "<Profiles><Profile Name=""Legacy"" /></Profiles>")

        ' What the location and selection pages leave in the shared options.
        Dim options As New Global.Options.AppOptions()
        options._targetPath = oldTasks
        options._outputFolder = Path.Combine(_folder, "Old", "Output")
        options._fontSize = 5
        options._parameters.Add("Alpha", "Alpha_new")

        Dim completion As New Completion()
        Dim page As New Global.Upgrade.UpgradeProgressView("Progress", options, completion)
        ' StartUpgrade calls RunUpgradeThread, which starts the page's worker; here it is called on a thread of its own.
        Dim worker As New Thread(AddressOf page.RunUpgradeThread)
        worker.Start()
        Assert.True(completion.Performed.Wait(TimeSpan.FromMinutes(2)), "the upgrade did not finish")

        Dim reportRow As DataRow = options._resultTable.Rows.Find("Alpha")
        Assert.NotNull(reportRow)
        Assert.Equal(Pelvera.DMS.Constants.DMS_ACTIVITY_ERRORS_STATUS_SUCCESS, reportRow("Status").ToString())
        Assert.Equal("Alpha_new", reportRow("DestinationName").ToString())

        ' The upgraded task loads from the current tasks folder, its metadata now mapped through a template.
        Dim upgraded As New Pelvera.Dockit.Importing.Model.TaskSettings("Alpha_new", "LegacyImport")
        Assert.Equal(Pelvera.DMS.Constants.SOURCE_TASK_NAME & "Alpha", upgraded.SourceTaskName)
        Assert.Equal("C:\Data\alpha.xlsx", upgraded.MappingMetadata.MetadataFile)
        Assert.Equal("Sheet1", upgraded.MappingMetadata.MetadataSheet)
        Assert.Equal(Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseMappingTemplate, upgraded.MappingMetadata.ColumnMappingOptions)
        Assert.Equal("Alpha_new", upgraded.MappingMetadata.TemplateName)

        Dim template As Pelvera.DMS.Controls.MappingSettings = Pelvera.DMS.Controls.MappingSettings.CreateInstance("Alpha_new", False)
        Assert.True(Pelvera.DMS.Controls.MappingSettings.IsSavedExistingTemplate)
        Assert.True(template.MetadataSettings.ImportFileCreatedDate)

        ' The naming rules follow into the current config folder.
        Assert.True(File.Exists(Path.Combine(Pelvera.DMS.TaskManager.ConfigFolderPath, "NamingRules.XML")))
    End Sub

    ''' <summary>
    ''' The wizard as its window runs it: Next from the first page, the older version's folder on
    ''' the location page, the selection page lists its tasks, and the last page upgrades them and
    ''' hands on to the report.
    ''' </summary>
    <Fact>
    Public Sub WindowLeadsFromTheFolderChoiceToTheReport()
        Dim oldTask As New Pelvera.Dockit.Importing.Model.OldTaskSettings("", "LegacyImport")
        oldTask.TaskName = "Alpha"
        oldTask.TaskSettingsPath = Path.Combine(_folder, "Old", Global.Upgrade.StringTable.dz(), "Alpha")
        Assert.True(oldTask.Save(False))

        Using window As New Global.Hosting.MainWindow()
            window.Show()
            window.NextNavigationButton.PerformClick()
            window.MainPanel.Controls.OfType(Of Global.Upgrade.OverviewView)().Single().LocationTextBox.Text = Path.Combine(_folder, "Old")
            window.NextNavigationButton.PerformClick()
            Dim selection As Global.Upgrade.UpgradeSelectionView = window.MainPanel.Controls.OfType(Of Global.Upgrade.UpgradeSelectionView)().Single()
            Assert.Equal("Alpha", selection.ItemsGridView.Rows(0).Cells(1).Value)
            window.NextNavigationButton.PerformClick()
            Dim deadline As DateTime = DateTime.Now.AddMinutes(2)
            Do Until window.MainPanel.Controls.OfType(Of Global.Upgrade.UpgradeReportView)().Any() OrElse DateTime.Now > deadline
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(50)
            Loop
            Dim report As Global.Upgrade.UpgradeReportView = window.MainPanel.Controls.OfType(Of Global.Upgrade.UpgradeReportView)().Single()
            Assert.Equal("Alpha", DirectCast(report.ReportGrid.DataSource, DataTable).Rows(0)("TaskName"))
            Assert.True(window.FinishNavigationButton.Enabled)
        End Using
        Assert.True(Directory.Exists(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Alpha")))
    End Sub

    ''' <summary>An older version's task whose settings file can't be read is reported as failed, not as upgraded.</summary>
    <Fact>
    Public Sub OldTaskWithAnUnreadableSettingsFileIsReportedAsFailed()
        Dim oldTasks As String = Path.Combine(_folder, "Old", "Tasks")
        Directory.CreateDirectory(Path.Combine(oldTasks, "Alpha"))
        File.WriteAllText(Path.Combine(oldTasks, "Alpha", "Details.XML"), "<TaskSettings><Details")

        Dim options As New Global.Options.AppOptions()
        options._targetPath = oldTasks
        options._outputFolder = Path.Combine(_folder, "Old", "Output")
        options._fontSize = 5
        options._parameters.Add("Alpha", "Alpha_new")
        Dim completion As New Completion()
        Dim page As New Global.Upgrade.UpgradeProgressView("Progress", options, completion)
        Dim worker As New Thread(AddressOf page.RunUpgradeThread)
        worker.Start()
        Assert.True(completion.Performed.Wait(TimeSpan.FromMinutes(2)), "the upgrade did not finish")

        Dim reportRow As DataRow = options._resultTable.Rows.Find("Alpha")
        Assert.NotNull(reportRow)
        Assert.Equal(Pelvera.DMS.Constants.DMS_ACTIVITY_ERRORS_STATUS_FAILURE, reportRow("Status").ToString())
    End Sub

    ''' <summary>
    ''' A task of the current version that lies in the current tasks folder, upgraded under a new name: its settings
    ''' are copied into the new task's folder and load from there.
    ''' </summary>
    <Fact>
    Public Sub CurrentTaskInTheTasksFolderIsUpgradedUnderANewName()
        Dim task As New Pelvera.Dockit.Importing.Model.TaskSettings("", "LegacyImport")
        task.TaskName = "Alpha"
        task.MappingMetadata.MetadataFile = "C:\Data\alpha.xlsx"
        Assert.True(task.Save(False))

        Dim options As New Global.Options.AppOptions()
        options._targetPath = Pelvera.DMS.TaskManager.TasksFolderPath
        options._outputFolder = Path.Combine(_folder, "Old", "Output")
        options._displayName = Path.Combine(_folder, "Old")
        options._fontSize = 6
        options._parameters.Add("Alpha", "Alpha_new")
        Dim completion As New Completion()
        Dim page As New Global.Upgrade.UpgradeProgressView("Progress", options, completion)
        Dim worker As New Thread(AddressOf page.RunUpgradeThread)
        worker.Start()
        Assert.True(completion.Performed.Wait(TimeSpan.FromMinutes(2)), "the upgrade did not finish")

        Assert.Equal(Pelvera.DMS.Constants.DMS_ACTIVITY_ERRORS_STATUS_SUCCESS, options._resultTable.Rows.Find("Alpha")("Status").ToString())
        Dim upgraded As New Pelvera.Dockit.Importing.Model.TaskSettings("Alpha_new", "LegacyImport")
        Assert.Equal("C:\Data\alpha.xlsx", upgraded.MappingMetadata.MetadataFile)
    End Sub
End Class
