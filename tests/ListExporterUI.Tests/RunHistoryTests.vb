' Job 3's last step through 008's task history (App.Retention.TaskHistoryForm): viewing a run's activity log opens the
' list exporter's per-run activity dialog (015's ItemImport.TaskActivityForm) on that run, with the history window as
' its navigator over the runs.
Public Class RunHistoryTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = System.IO.Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    <Fact>
    Public Sub ViewingARunOpensTheActivityDialogOnThatRunAndNextMovesToTheLaterRun()
        Dim logFolder As String = System.IO.Path.GetTempPath()
        Dim shown As New List(Of String)
        Using history As New App.Retention.TaskHistoryForm()
            history.Show()
            Dim grid As DataGridView = history.TaskHistoryGridView
            ' Rows as the history lists them: the latest run first; each row's Tag is the run's activity log.
            grid.Rows(grid.Rows.Add("Orders", "ListExport", "10:00", "10:05", "0:05", "latest", False, "alice")).Tag = logFolder
            grid.Rows(grid.Rows.Add("Orders", "ListExport", "09:00", "09:02", "0:02", "earlier", False, "alice")).Tag = logFolder
            grid.CurrentCell = grid.Rows(1).Cells("TaskNameColumn")
            grid.Rows(1).Selected = True

            TaskManagerDialogTests.ClickAndAnswer(Of ItemImport.TaskActivityForm)(history.ViewActivityLogButton,
                Sub(dialog)
                    ' The dialog fills in the run on its first activation, which Mono under Xvfb does not raise.
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                    shown.Add(dialog.txtTaskName.Text & " " & dialog.txtStartTime.Text & " " & dialog.cmdNext.Enabled.ToString())
                    dialog.cmdNext.PerformClick()
                    shown.Add(dialog.txtTaskName.Text & " " & dialog.txtStartTime.Text & " " & dialog.cmdNext.Enabled.ToString())
                    dialog.Close()
                End Sub)
        End Using
        Assert.Equal({"Orders 09:00 True", "Orders 10:00 False"}, shown)
    End Sub

    ''' <summary>The task manager's own history panel: View Activity Log opens the same dialog on the run selected there.</summary>
    <Fact>
    Public Sub TaskManagerViewActivityLogOpensTheActivityDialogOnTheSelectedRun()
        Dim shown As String = Nothing
        Using window As New App.TaskTree.MainForm()
            Dim grid As DataGridView = window.TaskHistoryGridView
            Dim handle As IntPtr = grid.Handle
            grid.Rows(grid.Rows.Add("10:00", "10:05", "0:05", "latest", False, "alice")).Tag = System.IO.Path.GetTempPath()
            grid.Rows(grid.Rows.Add("09:00", "09:02", "0:02", "earlier", False, "alice")).Tag = System.IO.Path.GetTempPath()
            grid.CurrentCell = grid.Rows(1).Cells("StartTimeColumn")

            TaskManagerDialogTests.ClickAndAnswer(Of ItemImport.TaskActivityForm)(window.ViewActivityLogButton,
                Sub(dialog)
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                    shown = dialog.txtStartTime.Text & " " & dialog.txtRemarks.Text
                    dialog.Close()
                End Sub)
        End Using
        Assert.Equal("09:00 earlier", shown)
    End Sub

End Class
