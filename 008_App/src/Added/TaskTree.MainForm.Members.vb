Imports System.IO

Namespace TaskTree
    ' State and members of the list-exporter task manager that its files use and that no file holds.
    Partial Public Class MainForm

        Private Delegate Sub UpdateTreeDelegate(ByVal taskName As String, ByVal taskProcess As Process)

        Private withoutCancel As Boolean
        Private isLeftButtonDown As Boolean
        Private SelectedTaskName As String = String.Empty
        Private TotalNoOfTasksIterated As Integer

        ''' <summary>The history's run count: the history loader sets it under this name, the navigator and the log
        ''' commands read mHistoryCount.</summary>
        Private Property totalNoOfTasks As Integer
            Get
                Return mHistoryCount
            End Get
            Set(ByVal value As Integer)
                mHistoryCount = value
            End Set
        End Property

        ''' <summary>The selected run: the history's selection handler sets it under this name, the navigator
        ''' (LoadHistoryDetails, next/previous) reads mHistoryIndex.</summary>
        Private Property prevTaskHistoryRowIndex As Integer
            Get
                Return mHistoryIndex
            End Get
            Set(ByVal value As Integer)
                mHistoryIndex = value
            End Set
        End Property
        Private cancelController As CancelController

        ''' <summary>Marks the selected run as read (IActionHandler).</summary>
        Public Sub SetFlagAsRead() Implements IActionHandler.SetFlagAsRead
            Unread = False
        End Sub

        ''' <summary>
        ''' Key of a task row: its name, its type and owner. The type has a field of its own (the constructor's second
        ''' value is the row's run status or file, TaskTree/MainForm.TaskTreeLoading.vb): empty until LoadSelectedTask reads it from the
        ''' task's settings.
        ''' </summary>
        Private Partial Structure TaskKey
            Private _taskType As String
            Public ReadOnly Property TaskName As String
                Get
                    Return ApplicationName
                End Get
            End Property
            Public Property TaskType As String
                Get
                    Return _taskType
                End Get
                Set(ByVal value As String)
                    _taskType = value
                End Set
            End Property
            Public Property TaskOwner As String
                Get
                    Return strongName
                End Get
                Set(ByVal value As String)
                    strongName = value
                End Set
            End Property
        End Structure

        ''' <summary>
        ''' Runs one of the program's commands: the tool of that name beside the program, with its
        ''' argument. The process is tracked until it exits, so the window is not closed under it.
        ''' </summary>
        Private Sub DirectoryUsageLog(ByVal command As String, ByVal argument As String)
            ' The view-activity-log command opens the selected run's activity dialog, as the history window's twin
            ' command does (Retention.TaskHistoryForm.DoCommand).
            If command = ResourceStrings.ActivityLogCommand() Then
                If TaskHistoryGridView.CurrentRow IsNot Nothing Then LoadActivityLogViewerDialog(Me, New ActivityReports.ActivityLogReport(TaskName, TaskType, ActivityLogPath))
                Return
            End If
            Try
                Dim taskProcess As New Process()
                taskProcess.StartInfo = New ProcessStartInfo(Path.Combine(AppPaths.ApplicationPath(), command), argument)
                taskProcess.EnableRaisingEvents = True
                AddHandler taskProcess.Exited, AddressOf OnProcessExited
                taskProcess.Start()
                TrackProcessStart(command, taskProcess)
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), command, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Run (Task › Run, the tool bar's Run): the selected task runs in its task runner (TaskRunCommand), tracked
        ''' under the task's name; Delete and Run stay disabled until the runner exits (OnProcessExited).
        ''' </summary>
        Private Sub RunSelectedTask(ByVal sender As Object, ByVal e As EventArgs) Handles RunNowMenuItem.Click, RunNowButton.Click
            LoadSelectedTask()
            Dim taskName As String = mCurrentTaskName
            If String.IsNullOrEmpty(taskName) OrElse IsTaskRunning(taskName) Then Return
            Try
                TrackProcessStart(taskName, TaskRunCommand.Start(taskName, AddressOf OnProcessExited))
                UpdateTaskCommandState(taskName, True)
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), taskName, ex.Message)
            End Try
        End Sub

        Private Sub HandleProcessExit(ByVal taskName As String, ByVal taskProcess As Process)
            TrackProcessStop(taskName, taskProcess)
            UpdateTaskCommandState(taskName)
        End Sub

        Private Sub LoadProcessFile(ByVal taskName As String)
            LoadProcessFiles(New List(Of String) From {taskName})
        End Sub

        ''' <summary>Adds the saved task to the tree.</summary>
        Private Sub LoadTaskBase(ByVal taskName As String)
            AddTaskRow(LoadTaskInfo(taskName, GetTaskFilePath(taskName)), GetTaskFilePath(taskName), Nothing)
        End Sub

        ''' <summary>The log commands need a selected run of the history.</summary>
        Private Sub SetOpenLogMenuItem()
            Dim hasRun As Boolean = TaskHistoryGridView.SelectedRows.Count > 0
            ViewActivityLogMenuItem.Enabled = hasRun
            ViewActivityLogButton.Enabled = hasRun
            OpenLogFolderButton.Enabled = TaskHistoryGridView.Rows.Count > 0
        End Sub

        Private Sub ResizeHistoryColumns()
            TaskHistoryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            TaskHistoryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        End Sub

        ''' <summary>Tools › Cleanup History and the tool bar's Cleanup History (no handler named them): the run history's
        ''' retention window, Retention.RetentionCleanupForm, which nothing else opens.</summary>
        Private Sub ShowCleanupHistoryDialog(ByVal sender As Object, ByVal e As EventArgs) Handles CleanupHistoryMenuItem.Click, CleanupHistoryButton.Click
            Using cleanup As New Retention.RetentionCleanupForm()
                cleanup.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>The history strip's Refresh: the selected task's run list reloaded from the history store (LoadTaskHistory).</summary>
        Private Sub ReloadTaskHistory(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTaskHistoryButton.Click
            LoadSelectedTask()
            LoadTaskHistory(TaskName)
        End Sub

        ''' <summary>The history strip's Open Log Folder: the selected run's folder, the path its history row holds
        ''' (LoadHistoryDetails), opened as the run's activity dialog opens it.</summary>
        Private Sub OpenRunLogFolder(ByVal sender As Object, ByVal e As EventArgs) Handles OpenLogFolderButton.Click
            If TaskHistoryGridView.CurrentRow IsNot Nothing Then Process.Start(ActivityLogPath)
        End Sub

        ''' <summary>Tools › web single sign-on dashboard opens the site sign-in dashboard (027's SsoDashboardForm, which
        ''' starts its companion program), as the viewers of 022, 027 and 039 open it.</summary>
        Private Sub ShowWebSsoDashboard(ByVal sender As Object, ByVal e As EventArgs) Handles WebSingleSignonDashboardToolStripMenuItem.Click
            Using dashboard As New Pelvera.Dockit.UIManagement.Dialogs.WebSsoDashboardDialog(String.Empty)
                dashboard.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>A task-state menu item sets the state shown for the selected task.</summary>
        Private Sub OnTaskStateMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            If TaskTreeGridView.SelectedRows.Count > 0 Then
                TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).Cells(ResourceStrings.TaskStateColumnName()).Value = item.Text
            End If
        End Sub

    End Class
End Namespace
