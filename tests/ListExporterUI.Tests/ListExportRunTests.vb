Imports System.IO

' Job 3 from the list-exporter task manager (008 App.TaskTree.MainForm): Run starts the task runner on the selected
' saved task (the program's "run" verb: 013's engine ListExporter.RunTask), tracked under the task's name while it runs;
' the run is recorded in the task's history.
Public Class ListExportRunTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    <Fact>
    Public Sub RunHandsTheSelectedTaskToTheEngineInARunnerOfItsOwn()
        Dim taskName As String = "u15-run-" & Guid.NewGuid().ToString("N")
        Dim saved As Pelvera.SPListX.Exporting.Model.TaskSettings = Pelvera.SPListX.Exporting.Model.TaskSettings.CreateTaskSettings(String.Empty, App.Strings.StringTable.ExportTaskViewType())
        saved.SetTaskName(taskName)
        Assert.True(saved.Save())
        Dim taskFolder As String = Path.GetDirectoryName(saved.GetSettingsPath())
        Dim runFolder As String = Nothing
        Try
            Using window As New App.TaskTree.MainForm()
                Dim handle As IntPtr = window.Handle
                ' The saved task's row, as the window adds a task the wizard saved.
                ' The row is in the tree when its type cell's style is set under a placeholder column name, which
                ' throws (TaskTree/MainForm.TaskTreeLoading.vb:244).
                Try
                    GetType(App.TaskTree.MainForm).GetMethod("LoadTaskBase", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, New Object() {taskName})
                Catch ex As Reflection.TargetInvocationException When TypeOf ex.InnerException Is ArgumentException
                End Try
                Dim tree As DataGridView = DirectCast(window.Controls.Find("TaskTreeGridView", True)(0), DataGridView)
                tree.Rows(tree.Rows.Count - 1).Selected = True
                window.RunNowButton.Enabled = True

                window.RunNowButton.PerformClick()
                ' While the task runs, Run is disabled.
                Assert.False(window.RunNowButton.Enabled)
                Dim until As DateTime = DateTime.Now.AddSeconds(60)
                While Not window.RunNowButton.Enabled AndAlso DateTime.Now < until
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                End While
                Assert.True(window.RunNowButton.Enabled)
            End Using
            ' The run is in the task's history (012's TaskHistoryBase over the runs' folders), with the engine's result
            ' (Failed here: it counts the task's items through OLE DB) and its folder, into which the engine's run copied
            ' the task's settings.
            Using history As New Pelvera.SPListX.TaskHistoryBase(taskName, saved.GetExportMode())
                Dim run As Object() = Assert.Single(history.TaskHistoryTable.Rows.Cast(Of Data.DataRow)()).ItemArray
                Assert.Equal(taskName, run(0))
                Assert.Equal(Pelvera.SPListX.RunTaskResult.Failed.ToString(), run(4))
                runFolder = CStr(run(8))
            End Using
            Assert.Single(Directory.GetFiles(runFolder).Where(Function(f) File.ReadAllText(f) = File.ReadAllText(saved.GetSettingsPath())))
        Finally
            Directory.Delete(taskFolder, True)
            If runFolder IsNot Nothing Then Directory.Delete(Path.GetDirectoryName(runFolder), True)
        End Try
    End Sub

End Class
