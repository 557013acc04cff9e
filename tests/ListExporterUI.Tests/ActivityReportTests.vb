' Job 6 (activity reports of a run): 008's task history opens the per-run activity dialog (015's
' ItemImport.TaskActivityForm) with the list exporter's report of that run (015's ActivityReports.ActivityLogReport):
' its pages follow the run's copy of the task, and its summary page reads the data sets the run left in its folder.
Imports System.IO
Imports Pelvera.SPListX.Exporting.Model

Public Class ActivityReportTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    ''' <summary>
    ''' A run's folder as the run leaves it, under the report's file and table names (placeholders of hidden names): the
    ''' copy of the task (physical files exported), the site activities and the folder statistics data sets.
    ''' </summary>
    Private Shared Function WriteRun() As String
        Dim runFolder As String = Path.Combine(Path.GetTempPath(), "v15a-run-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(runFolder)
        Dim task As TaskSettings = TaskSettings.CreateTaskSettings("", "ListExport")
        task.TaskName = "Orders"
        task.SetTaskLocation(runFolder & "cur")
        task.FileOptions.ExportPhysicalFile = True
        task.Save()
        Dim siteActivities As New DataSet("Run")
        siteActivities.Tables.Add("cwi").Columns.Add("dcq", GetType(Integer))
        siteActivities.Tables("cwi").Rows.Add(3)
        siteActivities.Tables.Add("dad").Columns.Add("das", GetType(String))
        siteActivities.Tables("dad").Rows.Add("Shared Documents")
        siteActivities.WriteXml(runFolder & "cwh", XmlWriteMode.WriteSchema)
        Dim folderStatistics As New DataSet("Run")
        Dim folders As DataTable = folderStatistics.Tables.Add("dao")
        folders.Columns.Add("dat", GetType(String))
        folders.Columns.Add("dbt", GetType(Integer))
        folders.Rows.Add("Shared Documents", 1)
        folderStatistics.WriteXml(runFolder & "dab", XmlWriteMode.WriteSchema)
        Return runFolder
    End Function

    <Fact>
    Public Sub ViewingARunShowsItsReportInTheActivityDialog()
        Dim runFolder As String = WriteRun()
        Dim pages As New List(Of String)
        Dim summary As New List(Of String)
        Using history As New App.Retention.TaskHistoryForm()
            history.Show()
            Dim grid As DataGridView = history.TaskHistoryGridView
            grid.Rows(grid.Rows.Add("Orders", "ListExport", "10:00", "10:05", "0:05", "done", True, "alice")).Tag = runFolder
            grid.CurrentCell = grid.Rows(0).Cells("TaskNameColumn")
            grid.Rows(0).Selected = True

            TaskManagerDialogTests.ClickAndAnswer(Of ItemImport.TaskActivityForm)(history.ViewActivityLogButton,
                Sub(dialog)
                    ' The dialog builds its pages and loads the first on its first activation, which Mono under Xvfb does not raise.
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                    For Each tab As TabPage In dialog.TaskActivityPageContainer.TabPages
                        pages.Add(tab.Text)
                    Next
                    Dim summaryPage As App.Grid.IPageView = DirectCast(dialog.TaskActivityPageContainer.TabPages(0).Controls(0), App.Grid.IPageView)
                    For Each row As DataGridViewRow In DirectCast(summaryPage.ContentView, DataGridView).Rows
                        summary.Add(CStr(row.Cells(0).Value))
                    Next
                    dialog.Close()
                End Sub)
        End Using
        Directory.Delete(runFolder, True)
        ' The report's pages, with the file summary page (cul) that the run's task asks for.
        Assert.Equal({"crx", "crv", "cum", "cul", "crr", "crt", "crh", "cup", "cun"}, pages)
        ' The summary page: the run's overview, its physical files block and the folders heading (the per-folder blocks
        ' select the folder's statistics by a hidden filter, which the placeholder does not form).
        Assert.Equal({"ddi", "ddj", "ddk", "ddl", "ddm", "ddn", "ddo", "ddp", "", "ddq", "ddr", "dds", "ddt", "ddu", "ddv", "ddw", "", "ddx"}, summary)
    End Sub

End Class
