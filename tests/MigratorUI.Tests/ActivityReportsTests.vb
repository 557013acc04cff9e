Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The run's activity and results from the publish wizard's run page (039 ExportWizard.TaskRunView → ActivityLogExport
' ExportProgressForm, then "View Task Log" → MetadataViewer.TaskActivityForm with the run's ActivityLogEntry and its log
' tables ActivityLogExport.ActivityLogReport2), behind the program's licence check as the migrator's start is: the
' program data root is a folder of this test's own.
Public Class ActivityReportsTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.GetTempPath()
    End Sub

    ' Job 3: the page runs the saved task, "View Task Log" opens the viewer on the run: the run's values, one tab per log
    ' table page, and the first page (the summary) filled by its table – here the run left no result file, so the
    ' summary says there is no data.
    <Fact>
    Public Sub RunPageShowsTheRunsActivityInTheViewer()
        Dim task As TaskSettings = TaskSettings.CreateInstance("PublishLog", "Default")
        Assert.True(task.Save(True, True, False))

        Dim tabs As New List(Of String)()
        Dim shownTaskName As String = Nothing
        Dim summaryFirstCell As Object = Nothing
        Dim viewerOpened As Boolean = False

        Using host As New Form(), page As New ExportWizard.TaskRunView("en-US", task)
            page.Dock = DockStyle.Fill
            host.Controls.Add(page)
            host.Show()

            page.RunButton.PerformClick()
            Assert.True(page.ViewLogButton.Visible)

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
                    ' The display has no window manager, so the window is never activated: raise it as activation does
                    ' (the viewer then shows the run, adds the pages and loads the first one on its status dialog).
                    GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(viewer, New Object() {EventArgs.Empty})
                    shownTaskName = viewer.TaskNameValue.Text
                    tabs.AddRange(viewer.TaskActivityPageContainer.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
                    If tabs.Count > 0 Then
                        Dim summary As DataGridView = AllControls(viewer.TaskActivityPageContainer.TabPages(0)).OfType(Of DataGridView)().FirstOrDefault()
                        If summary IsNot Nothing AndAlso summary.Rows.Count > 0 Then summaryFirstCell = summary.Rows(0).Cells(0).Value
                    End If
                    viewer.Close()
                End Sub
            watcher.Start()

            page.ViewLogButton.PerformClick()
            watcher.Dispose()
        End Using

        Assert.True(viewerOpened)
        Assert.Equal("PublishLog", shownTaskName)
        Assert.Equal({"Summary", "SourceSite", "ProblematicDocuments", "ResolutionTip", "ActivityLog", "LibraryComparison", "TaskReport"}, tabs.ToArray())
        Assert.Equal("NoDataMessage", summaryFirstCell)
    End Sub

    ' Job 4, the report pages' toolbars: on the resolution tip page the tip button shows and hides the tip browser (the
    ' handler the report wires to it, ActivityLogReport2.ColumnsAndRows.vb ToggleDetailPanel).
    <Fact>
    Public Sub ResolutionTipButtonShowsAndHidesTheTipBrowser()
        Dim report As New ActivityLogExport.ActivityLogReport2("PublishLog", "Default")
        Dim tipPage As GridControls.ToolbarGridPage = report.TaskActivityPages.OfType(Of GridControls.ToolbarGridPage)().Single(Function(p) p.PageViewName = "ResolutionTip")
        Using host As New Form()
            host.Controls.Add(tipPage)
            host.Show()
            Dim tipButton As ToolStripButton = CType(tipPage.ShowResolutionTipControl, ToolStripButton)
            Dim tipBrowser As WebBrowser = CType(tipPage.ResolutionTipBrowserControl, WebBrowser)

            tipButton.Checked = True
            Assert.True(tipBrowser.Visible)
            tipButton.Checked = False
            Assert.False(tipBrowser.Visible)
        End Using
    End Sub

    Private Shared Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Yield parent
        For Each child As Control In parent.Controls
            For Each descendant As Control In AllControls(child)
                Yield descendant
            Next
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
