Imports System.Reflection

' The windows of this assembly's tests share one display and one GDI+: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Job 4 of the importer UI through 006's windows: viewing a run opens 027's activity-log dialog with
' 027's viewers - the task manager (Tasks.MainForm) with MappingWizard.ActivityLogExporter, whose summary page reads
' the run's activity log; the run history window (ActivityLogViewer.ActivityLogViewerForm) with
' ActivityExport.ActivityLogView, whose first page reports the run's task history.
Public Class ActivityViewerJoinTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    ''' <summary>The run's folder with an activity log of three libraries (the log's names are the string table's placeholders).</summary>
    Private Shared Function NewRunFolder(Optional ByVal invoicesFolderUploads As Integer = 0) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "t27x-run-" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Dim entry As Func(Of String, Object, Integer, XElement) =
            Function(name, uploadSize, folderUploads) New XElement("Stat",
                New XAttribute("IdentifierName_", "ProductStat_"), New XAttribute("Listname_", name),
                New XAttribute("UploadFileCount_", 3), New XAttribute("RecordFiles_", 1), New XAttribute("UploadFileSize_", uploadSize),
                New XAttribute("DownloadFileCount_", ""), New XAttribute("DownloadRecordFile_Count", ""),
                New XAttribute("UploadFileCount_Lib", 0), New XAttribute("DownloadFileCount_Lib", 0), New XAttribute("DownloadFileSize_Count", 0),
                New XAttribute("UploadFileSize_Lib", 0), New XAttribute("DownloadFileSize_Count_Lib", 0), New XAttribute("RecordFiles_Lib", 0),
                New XAttribute("DownloadFileSize_Lib", 0), New XAttribute("FolderUploadFileCount", folderUploads), New XAttribute("FolderDownloadFileCount", 0))
        ' An entry whose size is no number is listed but adds nothing to the totals.
        Dim log As New XElement("ActivityLog", entry("Contracts", 2, 0), entry("Invoices", 3, invoicesFolderUploads), entry("Broken", "many", 0))
        log.Save(folder & "Log_")
        Return folder
    End Function

    <Fact>
    Public Sub ViewingARunShowsTheSummaryOfItsActivityLogWithTotalsBelowTheLibraries()
        Dim folder As String = NewRunFolder()
        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.LogGrid.Handle
            Dim row As New DataGridViewRow()
            row.CreateCells(window.LogGrid, Nothing, "10:00", "10:05", "0:05", "", "", "", "remarks", "", Nothing, True)
            row.Tag = folder
            ' An unread run is shown bold.
            row.DefaultCellStyle.Font = New Font(window.LogGrid.Font, FontStyle.Bold)
            window.LogGrid.Rows.Add(row)
            window.LogGrid.CurrentCell = window.LogGrid.Rows(0).Cells(1)

            Dim tabs As New List(Of String)
            Dim reportRows As New List(Of String)
            Dim canSave As Boolean = False
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms
                        Dim dialog As SharePointConnection.ActivityLogDialog = TryCast(open, SharePointConnection.ActivityLogDialog)
                        If dialog IsNot Nothing AndAlso dialog.Visible Then
                            timer.Stop()
                            Try
                                ' No window manager under Xvfb activates the dialog: its activation is raised here.
                                GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                                Dim pages As TabControl = CType(dialog.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
                                For Each page As TabPage In pages.TabPages
                                    tabs.Add(page.Text)
                                Next
                                Dim report As DataGridView = CType(CType(pages.TabPages(0).Controls(0), WizardFramework.GridContainer).ContentView, DataGridView)
                                For Each reportRow As DataGridViewRow In report.Rows
                                    If Not reportRow.IsNewRow Then reportRows.Add(String.Join("|", reportRow.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                                Next
                                Dim viewer As FieldInfo = GetType(SharePointConnection.ActivityLogDialog).GetField("ActivityViewBase", BindingFlags.NonPublic Or BindingFlags.Instance)
                                canSave = CType(viewer.GetValue(dialog), AppEnvironmentHost.FormBase).CanSaveAs()
                            Finally
                                dialog.Close()
                            End Try
                            Return
                        End If
                    Next
                End Sub
            timer.Start()

            window.DoAction(Tasks.Resources2.Action06())

            Assert.Equal(New String() {"SummaryViewName", "ErrorListViewName", "SecondaryLogViewName", "PrimaryLogViewName", "ReportViewName", "SettingsViewName"}, tabs.ToArray())
            ' One numbered row per library of the log, then the totals row (the uploaded sizes of the readable entries: 2 + 3 KB).
            Assert.Equal(4, reportRows.Count)
            Assert.EndsWith("Contracts", reportRows(0).Split("|"c)(0))
            Assert.EndsWith("Invoices", reportRows(1).Split("|"c)(0))
            Assert.EndsWith("Broken", reportRows(2).Split("|"c)(0))
            Assert.StartsWith("TotalUsage_Lib_Folder_I|", reportRows(3))
            Assert.EndsWith("5 KB", reportRows(3).Split("|"c)(1))
            Assert.True(canSave)
        End Using
    End Sub

    <Fact>
    Public Sub ASummaryShowsTheFolderColumnWhenOnlyALaterLibraryHasFolderCounts()
        ' The first library has no folder counts; the second has two folder uploads.
        Dim folder As String = NewRunFolder(2)
        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.LogGrid.Handle
            Dim row As New DataGridViewRow()
            row.CreateCells(window.LogGrid, Nothing, "10:00", "10:05", "0:05", "", "", "", "remarks", "", Nothing, True)
            row.Tag = folder
            window.LogGrid.Rows.Add(row)
            window.LogGrid.CurrentCell = window.LogGrid.Rows(0).Cells(1)

            Dim headers As New List(Of String)
            Dim report As New List(Of String)
            OnActivityLogDialogShown(
                Sub(dialog)
                    Dim pages As TabControl = CType(dialog.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
                    Dim grid As DataGridView = CType(CType(pages.TabPages(0).Controls(0), WizardFramework.GridContainer).ContentView, DataGridView)
                    headers.AddRange(grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))
                    report.AddRange(RowTexts(grid))
                End Sub)

            window.DoAction(Tasks.Resources2.Action06())

            ' The folder column follows the name, upload and download columns on every row, the totals included.
            Assert.Equal("FileSize_", headers(3))
            Assert.Equal(4, report.Count)
            Assert.Equal("0OpeningBrace_0ClosingBrace_", report(0).Split("|"c)(3))
            Assert.Equal("2OpeningBrace_0ClosingBrace_", report(1).Split("|"c)(3))
            Assert.Equal("2OpeningBrace_Total0ClosingBrace_", report(3).Split("|"c)(3))
        End Using
    End Sub

    ''' <summary>Runs code on the activity-log dialog once a window's command has shown it modally, then closes it.</summary>
    Private Shared Sub OnActivityLogDialogShown(ByVal action As Action(Of SharePointConnection.ActivityLogDialog))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    Dim dialog As SharePointConnection.ActivityLogDialog = TryCast(open, SharePointConnection.ActivityLogDialog)
                    If dialog IsNot Nothing AndAlso dialog.Visible Then
                        timer.Stop()
                        Try
                            ' No window manager under Xvfb activates the dialog: its activation is raised here.
                            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                            action(dialog)
                        Finally
                            dialog.Close()
                        End Try
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    Private Shared Function RowTexts(ByVal grid As DataGridView) As List(Of String)
        Dim texts As New List(Of String)
        For Each row As DataGridViewRow In grid.Rows
            If Not row.IsNewRow Then texts.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))
        Next
        Return texts
    End Function

    <Fact>
    Public Sub ViewingARunsHistoryReportsItsTaskHistoryWithTheSelectedLibraries()
        ' The run's task history as the run leaves it: the task's row and its (here empty) libraries.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "t27a-history-" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Using schedule As New DataSet("History")
            schedule.Tables.Add("TaskHistoryTableName").Columns.Add("TotalSelectedLibsColumn", GetType(Integer))
            schedule.Tables(0).Rows.Add(4)
            schedule.Tables.Add("VersioningHistoryTableName").Columns.Add("UrlColumn")
            schedule.WriteXml(folder & "TaskScheduleHistoryFileName", XmlWriteMode.WriteSchema)
        End Using
        Using libraries As New DataSet("Libraries")
            libraries.Tables.Add("HistoryTableName").Columns.Add("UrlColumn")
            libraries.WriteXml(folder & "TaskHistoryDataFileName", XmlWriteMode.WriteSchema)
        End Using

        Using window As New ActivityLogViewer.ActivityLogViewerForm()
            Dim handle As IntPtr = window.LogGrid.Handle
            Dim row As New DataGridViewRow()
            row.CreateCells(window.LogGrid)
            row.Cells(window.LogGrid.Columns("TaskNameColumn").Index).Value = "Archive"
            row.Cells(window.LogGrid.Columns("TaskTypeColumn").Index).Value = "Versioning"
            row.Cells(window.LogGrid.Columns("StartTimeColumn").Index).Value = "10:00"
            row.Cells(window.LogGrid.Columns("EndTimeColumn").Index).Value = "10:05"
            row.Cells(window.LogGrid.Columns("ElapsedTimeColumn").Index).Value = "0:05"
            row.Cells(window.LogGrid.Columns("RemarksColumn").Index).Value = ""
            row.Cells(window.LogGrid.Columns("UnlockColumn").Index).Value = True
            row.Tag = folder
            window.LogGrid.Rows.Add(row)
            window.LogGrid.CurrentCell = window.LogGrid.Rows(0).Cells(window.LogGrid.Columns("TaskNameColumn").Index)

            Dim tabs As New List(Of String)
            Dim report As New List(Of String)
            OnActivityLogDialogShown(
                Sub(dialog)
                    Dim pages As TabControl = CType(dialog.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
                    For Each page As TabPage In pages.TabPages
                        tabs.Add(page.Text)
                    Next
                    report.AddRange(RowTexts(CType(CType(pages.TabPages(0).Controls(0), WizardFramework.GridContainer).ContentView, DataGridView)))
                End Sub)

            ' The window's "view history" button.
            window.ViewHistoryButton.PerformClick()

            Assert.Equal(5, tabs.Count)
            Assert.Equal("TaskHistoryTableName", tabs(0))
            ' The summary above the libraries: header, versioning header, totals; the selected libraries from the task's row.
            Assert.Equal(15, report.Count)
            Assert.Equal("SummaryTotalHeader||", report(0))
            Assert.Equal("TotalLibrariesLabel|0|", report(2))
            Assert.Equal("SelectedItemsLabel|4|", report(6))
        End Using
    End Sub

End Class
