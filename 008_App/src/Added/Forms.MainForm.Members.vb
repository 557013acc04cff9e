Imports System.IO

Namespace Forms
    ' Members of the launcher window that its files call and that no file holds.
    Partial Public Class MainForm

        ' Controls of another layout version that the usage display and the commands set.
        Private ReadOnly pgwworkbooks As New UsageIndicator()
        Private ReadOnly pgWAQuota As New UsageIndicator()
        Private ReadOnly lblStorage As New Label()
        Private ReadOnly lblAttachments As New Label()
        Private ReadOnly cmdImport As New Button()
        Private ReadOnly cmbExportTask As New ComboBox()
        Private ReadOnly CmdImportSettings As New Button()
        Private ReadOnly CmdExportSettings As New Button()

        Private currentIndex As Integer

        ''' <summary>Marks the selected run as read (012's run navigator), as the task manager does.</summary>
        Public Sub SetFlagAsRead() Implements IActivityLogController.SetFlagAsRead
            Unread = False
        End Sub
        Private rowCount As Integer
        Private currentProcessName As String = String.Empty
        Private runnerMonitor As RunnerMonitor

        ''' <summary>Key of a task row: its name, its type and the user it runs as.</summary>
        Private Partial Structure NamePair
            Public Key As String
            Public Value As String
            Public Description As String
            Public Property TaskName As String
                Get
                    Return Key
                End Get
                Set(ByVal value As String)
                    Key = value
                End Set
            End Property
            Public Property TaskType As String
                Get
                    Return Me.Value
                End Get
                Set(ByVal value As String)
                    Me.Value = value
                End Set
            End Property
            Public Property RunAsUser As String
                Get
                    Return Description
                End Get
                Set(ByVal value As String)
                    Description = value
                End Set
            End Property
        End Structure

        ''' <summary>
        ''' Runs one of the program's commands: the tool of that name beside the program, with its
        ''' argument. The process is tracked until it exits, so the window is not closed under it.
        ''' </summary>
        Private Sub RunAction(ByVal action As String, ByVal argument As String)
            Try
                Dim taskProcess As New Process()
                taskProcess.StartInfo = New ProcessStartInfo(Path.Combine(AppEnvironment.ApplicationPath(), action), argument)
                taskProcess.EnableRaisingEvents = True
                AddHandler taskProcess.Exited, Sub(sender, e) OnTaskProcessExited(action, taskProcess)
                runnerMonitor = New RunnerMonitor()
                taskProcess.Start()
                TrackProcess(action, taskProcess)
            Catch ex As Exception
                ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource, action, ex.Message)
            End Try
        End Sub

        ''' <summary>Tasks › "Cleanup Task History" (field runButton; no handler named it): the run history's retention
        ''' window, as the task manager's Cleanup History opens it.</summary>
        Private Sub ShowCleanupHistoryDialog(ByVal sender As Object, ByVal e As EventArgs) Handles runButton.Click
            Using cleanup As New Retention.RetentionCleanupForm()
                cleanup.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>
        ''' Run Task (Tasks › Run Task, the tool bar's Run): the selected task runs in its task runner (TaskRunCommand),
        ''' tracked under the task's name until it exits (HandleProcessExited).
        ''' </summary>
        Private Sub RunSelectedTask(ByVal sender As Object, ByVal e As EventArgs) Handles RunMenuItem.Click, pasteButton.Click, editButton.Click
            LoadSelectedTask()
            Dim name As String = TaskName
            If String.IsNullOrEmpty(name) OrElse IsScheduledTask(name) Then Return
            Try
                TrackProcess(name, TaskRunCommand.Start(name, AddressOf HandleProcessExited))
            Catch ex As Exception
                ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource, name, ex.Message)
            End Try
        End Sub

        Private Sub OnTaskProcessExited(ByVal taskName As String, ByVal taskProcess As Process)
            If InvokeRequired Then
                Invoke(New ProcessExitedHandler(AddressOf OnTaskProcessExited), taskName, taskProcess)
                Return
            End If
            UntrackProcess(taskName, taskProcess)
            UpdateCommandState()
        End Sub

        ''' <summary>Commands that need a selected task follow the selection.</summary>
        Private Sub UpdateCommandState()
            Dim hasSelection As Boolean = ActivityGrid.SelectedRows.Count > 0
            cmdImport.Enabled = hasSelection
            cmbExportTask.Enabled = hasSelection
        End Sub

        ''' <summary>"Refresh List" (helpButton, on the strip over the run grid; hidden and disabled in the designer):
        ''' RefreshItemList, the tasks of the selected category reloaded.</summary>
        Private Sub OnRefreshListClick(ByVal sender As Object, ByVal e As EventArgs) Handles helpButton.Click
            RefreshItemList()
        End Sub

        ''' <summary>Shows the saved task in the status bar while it loads.</summary>
        Private Sub ShowTaskLoader(ByVal taskName As String)
            OnProcessStatusUpdate(String.Concat(ResourceText.StatusLoadingTask, TextHelper.ToDisplayText(taskName), ResourceText.CloseParen))
        End Sub

        ''' <summary>A scheduled task is noted in the status bar.</summary>
        Private Sub AddScheduleTaskSpecificMessage(ByVal taskName As String)
            OnProcessStatusUpdate(String.Concat(StringTable.TaskStatusPrefix(), taskName))
        End Sub

        Private Sub SetDefaultButton()
            AcceptButton = Nothing
        End Sub

        ''' <summary>A context-menu item runs the command of its name on the selected task.</summary>
        Private Sub OnMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(CType(sender, ToolStripMenuItem).Text, "")
        End Sub

    End Class
End Namespace
