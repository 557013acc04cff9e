Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The activity-log report pages (039 ActivityLogExport.ActivityLogReport) in the task activity viewer
' (MetadataViewer.TaskActivityForm), opened for a run's log entry as the publish wizard's run page opens its viewer
' (ExportWizard.TaskRunView.LoadActivityLogViewerDialog), behind the program's licence check as the migrator's start is:
' the program data root is a folder of this test's own.
Public Class ActivityLogReportPagesTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.GetTempPath()
    End Sub

    ' Job 4: the viewer shows the report's pages; the summary page gets its columns when it is selected, and its error
    ' button (on at first; the user turns errors off) fills it again from the run's activity log
    ' (ActivityLogReport.ColumnsAndRows.vb RunPrimaryExport → .LoadActivityRows.vb LoadActivityRows). The run's log is an Access file that Mono
    ' can't open, so the fill writes its "no activity rows" row.
    <Fact>
    Public Sub SummaryPageErrorButtonFillsThePageFromTheRunsLog()
        Dim tabs As New List(Of String)()
        Dim overviewColumns As Integer = -1
        Dim summaryColumns As Integer = -1
        Dim summaryRow As Object = Nothing

        ShowReport(
            Sub(container)
                tabs.AddRange(container.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
                overviewColumns = GridOf(container.TabPages(0)).Columns.Count

                container.SelectedIndex = tabs.IndexOf("SummaryPageTitle")
                Dim summaryPage As GridControls.ToolbarGridPage = CType(container.SelectedTab.Controls(0), GridControls.ToolbarGridPage)
                Dim summaryGrid As DataGridView = GridOf(container.SelectedTab)
                summaryColumns = summaryGrid.Columns.Count
                CType(summaryPage.ErrorControl, ToolStripButton).Checked = False
                If summaryGrid.Rows.Count > 0 Then summaryRow = summaryGrid.Rows(0).Cells(1).Value
            End Sub)

        Assert.Equal({"OverviewPageTitle", "TasksPageTitle", "SummaryPageTitle", "HistoryPageTitle", "SchedulePageTitle", "ActivityPageTitle",
                      "SourcesPageTitle", "TargetsPageTitle", "SettingsPageTitle", "HelpPageTitle", "AboutPageTitle"}, tabs.ToArray())
        Assert.Equal(2, overviewColumns)
        Assert.Equal(13, summaryColumns)
        Assert.Equal("NoActivityRows", summaryRow)
    End Sub

    ''' <summary>Opens the viewer on the report for a run of the task, as the run page does, and hands its page container
    ''' to check once the viewer has shown the pages and loaded the first.</summary>
    Private Sub ShowReport(ByVal check As Action(Of TabControl))
        Dim report As New ActivityLogExport.ActivityLogReport("ReportTask", "Default")
        Dim entry As ActivityLogExport.ActivityLogEntry = CType(Activator.CreateInstance(GetType(ActivityLogExport.ActivityLogEntry), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                                            New Object() {"ReportTask", "Default", "", "", "", "", _folder & Path.DirectorySeparatorChar}, Nothing), ActivityLogExport.ActivityLogEntry)
        Dim viewerOpened As Boolean = False
        Dim ticks As Integer = 0
        Dim watcher As New Timer() With {.Interval = 200}
        AddHandler watcher.Tick,
            Sub()
                ticks += 1
                Dim viewer As MetadataViewer.TaskActivityForm = Application.OpenForms.OfType(Of MetadataViewer.TaskActivityForm)().FirstOrDefault()
                If viewer Is Nothing AndAlso ticks < 100 Then Return
                watcher.Stop()
                If viewer Is Nothing Then Return
                viewerOpened = True
                Try
                    ' The display has no window manager: raise the activation that shows the pages and loads the first.
                    GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(viewer, New Object() {EventArgs.Empty})
                    check(viewer.TaskActivityPageContainer)
                Finally
                    viewer.Close()
                End Try
            End Sub
        watcher.Start()

        Dim task As TaskSettings = TaskSettings.CreateInstance("ReportTask", "Default")
        Using host As New Form(), page As New ExportWizard.TaskRunView("en-US", task)
            host.Controls.Add(page)
            host.Show()
            page.LoadActivityLogViewerDialog(entry, report)
        End Using
        watcher.Dispose()
        Assert.True(viewerOpened)
    End Sub

    Private Shared Function GridOf(ByVal page As TabPage) As DataGridView
        Return AllControls(page).OfType(Of DataGridView)().First()
    End Function

    Private Shared Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Yield parent
        For Each child As Control In parent.Controls
            For Each descendant As Control In AllControls(child)
                Yield descendant
            Next
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
