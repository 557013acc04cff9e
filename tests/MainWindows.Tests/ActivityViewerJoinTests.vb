Imports System.Reflection

' The windows of this assembly's tests share one display and one GDI+: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Job 4 of the importer UI (issue 17) through the task manager window (006 Tasks.MainForm): viewing a run
' opens 027's activity-log dialog with 027's viewer (ActivityExport.ActivityLogExporter), whose report page
' reads the run's activity log.
Public Class ActivityViewerJoinTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    ''' <summary>The run's folder with an activity log of two tasks (the log's names are the string table's placeholders).</summary>
    Private Shared Function NewRunFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "t27a-run-" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(folder)
        Dim entry As Func(Of String, Integer, XElement) =
            Function(name, withCN) New XElement("Task",
                New XAttribute("TaskNameAttribute", name), New XAttribute("ItemCount1Attribute", 3), New XAttribute("ItemCount2Attribute", 1),
                New XAttribute("ItemSizeAttribute", 2048), New XAttribute("CreatedItemsAttribute", 2), New XAttribute("UpdatedItemsAttribute", 1),
                New XAttribute("SourceCount1Attribute", 3), New XAttribute("SourceCount2Attribute", 1), New XAttribute("DestinationCount1Attribute", 3),
                New XAttribute("DestinationCount2Attribute", 1), New XAttribute("DestinationSizeAttribute", 2048),
                New XAttribute("WithCNAttribute", withCN), New XAttribute("WithCAAttribute", 0))
        Dim log As New XElement("ActivityLog", entry("Contracts", 2), New XElement("Note"), entry("Invoices", 3))
        log.Save(folder & "ActivityLogFileName")
        Return folder
    End Function

    <Fact>
    Public Sub ViewingARunShowsTheReportOfItsActivityLogWithTotalsAboveTheTasks()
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

            Assert.Equal(New String() {"ActivityReportMethodName", "SITE_WISE_ACTIVITIES", "VIRTUAL_SERVER_ACTIVITIES"}, tabs.ToArray())
            ' Totals row, blank row, one numbered row per task of the log (the element without a task name is no entry).
            Assert.Equal(4, reportRows.Count)
            Assert.StartsWith("TotalRowLabel|", reportRows(0))
            Assert.Contains("WithCNLabel5TotalWithCALabel0", reportRows(0))
            Assert.EndsWith("Contracts", reportRows(2).Split("|"c)(0))
            Assert.EndsWith("Invoices", reportRows(3).Split("|"c)(0))
            Assert.Contains("WithCNLabel3WithCALabel0", reportRows(3))
            Assert.True(canSave)
        End Using
    End Sub

End Class
