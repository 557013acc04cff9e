' Runs one long task on a separate thread and shows its progress until the application exits. The
' constructor builds a TaskRunner from AppBootstrap settings and subscribes to its event source.
' OnShown starts the thread and the stopwatch. RunTask prepares the output folder, runs the task,
' records the outcome and the exit code, and then posts CloseTaskRunner back to the window's
' thread. Runner events update the labels and bars, with the bar style and button state passed to
' the window's thread through Invoke. Closing the window while the thread is alive suspends the
' thread and asks the user to confirm, then either cancels and aborts the task or resumes it.
Imports System.Threading
Imports System.IO
Imports Pelvera.XPlica

Partial Public Class ProgressForm
    Inherits System.Windows.Forms.Form
    'hold the reference to the object which will be used to run the task.
    Private converter As TaskRunner

    'hold the reference to the Stop watch object to calculate the time taken to run the task
    Private myStopWatch As System.Diagnostics.Stopwatch = New Stopwatch()
    'hold the reference to the thread object which will be used to run the task.
    Private runTaskThread As New Thread(New ThreadStart(AddressOf RunTask))
    'hold the reference to the Delegate object which closes the window once the task is over
    Private closeWindow As New CompletionCallback(AddressOf CloseTaskRunner)
    'hold the reference to the Delegate object which enables or disables the cancel button
    Private setTaskCancelEnable As New EnabledSetter(AddressOf SetTaskCancelButtonEnable)

    'Specifies whether to show expand the window or not.
    Private bShowDetails As Boolean = False

    ''' <summary>
    ''' Last overall percentage written into the title bar. It starts at 0, so the title first
    ''' changes when a non-zero overall value arrives.
    ''' </summary>
    Private mOverallProgress As Integer

    ''' <summary>
    ''' Because it is WithEvents, assigning a new source moves every Handles subscription below onto
    ''' that source.
    ''' </summary>
    Private WithEvents TaskResultsEventSource As ITaskRunnerEventSource

    ''' <summary>
    ''' These delegates let the worker thread hand UI changes to the window's thread through Invoke
    ''' or BeginInvoke.
    ''' </summary>
    Private Delegate Sub CompletionCallback()
    Private Delegate Sub ProgressStyleSetter(ByVal style As System.Windows.Forms.ProgressBarStyle)
    Private Delegate Sub EnabledSetter(ByVal bEnabled As Boolean)

    Public Sub New()
        InitializeComponent()
        ' The starting form size matches the collapsed size that ChangeFormWidth restores (535 by
        ' 286).
        OverallProgressPanel.Size = New Size(519, 60)
        Me.Size = New Size(535, 286)
        ' The layout depends on whether TaskKind contains this table string. The progress handler
        ' and the start handler repeat the same test, so all three must stay in step.
        If Not AppBootstrap.TaskKind.Contains(StringTable.TextAt852Len8()) Then
            ProcessPanel.Visible = True
            BulkRtxPanel.Visible = False
            ElapsedTimeLabel.Visible = False
            TimeLabel.Visible = False
            ShowDetailsButton.Visible = True
        Else
            ProcessPanel.Visible = False
            BulkRtxPanel.Visible = True
            BulkActionText.Clear()
            BulkDestinationText.Clear()
            BulkSourceText.Clear()
            DetailTextBox.Clear()
            ElapsedTimeLabel.Visible = True
            TimeLabel.Visible = True
            ShowDetailsButton.Visible = False
        End If
        ' The runner is created before its event source is read on the next line, and that read
        ' attaches every Handles method.
        converter = New TaskRunner(AppBootstrap.TaskName, AppBootstrap.TaskKind, AppBootstrap.SourceCredentials, AppBootstrap.DestinationCredentials, AppBootstrap.SourceAuthMode, AppBootstrap.DestinationAuthMode)
        TaskResultsEventSource = converter.TaskRunnerEventSource
    End Sub

    ''' <summary>
    ''' Setting this replaces the runner's own source, so progress handlers then listen to the new
    ''' object instead.
    ''' </summary>
    Public WriteOnly Property EventSource() As ITaskRunnerEventSource
        Set(ByVal value As ITaskRunnerEventSource)
            TaskResultsEventSource = value
        End Set
    End Property

    ''' <summary>
    ''' True switches the bar to marquee, which shows no measurable progress. False switches it back
    ''' to blocks. Invoke blocks the raising thread until the window's thread has applied the style.
    ''' </summary>
    Private Sub SetProgressMode(ByVal sender As Object, ByVal status As Boolean) Handles TaskResultsEventSource.ProgressModeChanged
        If (status = True) Then
            ExportProgressBar.Invoke(New ProgressStyleSetter(AddressOf SetProgressBarStyle), New Object() {ProgressBarStyle.Marquee})
        Else
            ExportProgressBar.Invoke(New ProgressStyleSetter(AddressOf SetProgressBarStyle), New Object() {ProgressBarStyle.Blocks})
        End If
    End Sub

    ''' <summary>
    ''' If any assignment throws, for example a value outside a bar's range, the rest of the update
    ''' is skipped. Only the current percentage is logged.
    ''' </summary>
    Private Sub TaskRunnerForm_IncrementFilesCounter(ByVal sender As Object, ByVal e As TaskProgressChangedEventArgs) Handles TaskResultsEventSource.ProgressChanged
        Try
            If Not AppBootstrap.TaskKind.Contains(StringTable.TextAt852Len8()) Then
                ActionNameLabel.Text = e.ActionName
                SourceProcessLabel.Text = e.SourceDescription
                DestinationProcessLabel.Text = e.DestinationDescription
            Else
                BulkActionText.Text = e.ActionName
                BulkSourceText.Text = e.BulkSourceDescription
                BulkDestinationText.Text = e.DestinationDescription
                DetailTextBox.AppendText(e.SourceDescription)
            End If
            ProcessPercentageLabel.Text = e.CurrentTaskProgress & "%"
            TotalItemsToProcessLabel.Text = e.TotalItemsToProcess.ToString(StringTable.NumberFormat())
            TotalItemsMigratedLabel.Text = String.Format(StringTable.ItemsMigratedFormat(), e.CompletedItemsProcessedSizeInKb.ToString(StringTable.NumberFormat()), e.ItemsProcessedSizeInKb.ToString(StringTable.NumberFormat()))
            ItemsProcessedLabel.Text = String.Format(StringTable.ItemsProcessedFormat(), e.TotalItemsProcessed.ToString(StringTable.NumberFormat()), e.TotalItemsToProcess.ToString(StringTable.NumberFormat()))
            ' Kilobytes are turned into megabytes with one decimal. For example, 2560 KB gives
            ' 2.5, and 1000 KB gives 0.9765 rounded to 1.0.
            SizeProcessedLabel.Text = Math.Round(e.TotalDataSizeInKb / 1024, 1).ToString(StringTable.SizeFormat())
            ExportProgressBar.Value = e.CurrentTaskProgress
            OverallProgressBar.Value = e.OverallTaskProgress

            'refresh the parent process count
            If mOverallProgress <> e.OverallTaskProgress Then
                ' The title is rebuilt only when the overall percentage actually changes, not on
                ' every item event.
                Me.Text = String.Concat(CStr(e.OverallTaskProgress), StringTable.PercentCompleteText(), AppBootstrap.TaskName, StringTable.RunningText())
                'update the Overall progress valud so the the change in value can be observed
                mOverallProgress = e.OverallTaskProgress
            End If
        Catch exc As Exception
            LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.ProgressUpdateContext(), StringTable.ProgressUpdateErrorText() & e.CurrentTaskProgress)
        End Try

    End Sub


    Private Sub SetExportTaskResult(ByVal sender As Object, ByVal isProcessCancelled As Boolean) Handles TaskResultsEventSource.TaskCompleted
        ' The cancelled flag becomes the End Task button's enabled state. A cancelled run leaves
        ' the button enabled, and any other run disables it.
        Me.Invoke(setTaskCancelEnable, New Object() {isProcessCancelled})
    End Sub

    Private Sub TaskRunnerStarted(ByVal sender As Object, ByVal e As TaskStartedEventArgs) Handles TaskResultsEventSource.TaskStarted
        If Not AppBootstrap.TaskKind.Contains(StringTable.TextAt852Len8()) Then
            ' User names are copied only for the non-bulk layout. The status is recorded with
            ' False here, while RunTask's final record passes True.
            AppBootstrap.SourceUserName = e.SourceUserName
            AppBootstrap.DestinationUserName = e.DestinationUserName
        End If
        AppBootstrap.RecordTaskHistory(e.StatusMessage, False)
    End Sub

    Private Sub ContainerPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ContainerPanel.Paint
        Dim borderStyle As Border3DStyle
        Dim g As Graphics = e.Graphics
        borderStyle = Border3DStyle.Etched
        ' The rectangle starts at ActionPanel's location and uses the container's size. It is
        ' shrunk by 10, then inflated by 5 on each side. For example, a 500 by 200 container with
        ' ActionPanel at (12,8) becomes 490 by 190, then a 500 by 200 rectangle at (7,3).
        Dim borderRect As New Rectangle(ActionPanel.Location, ContainerPanel.Size)
        borderRect.Width = borderRect.Width - 10
        borderRect.Height = borderRect.Height - 10
        borderRect.Inflate(5, 5)
        ControlPaint.DrawBorder3D(g, borderRect, borderStyle)
    End Sub

    Private Sub EndTaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndTaskButton.Click
        Close()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'suspend the Export thread till the time the user presses the YES Button
        If runTaskThread.IsAlive Then
            ' The task is paused while the question is open, so it cannot advance or finish under
            ' the dialog. The default button is No.
            runTaskThread.Suspend()

            If DialogResult.Yes = MessageBox.Show(StringTable.CancelConfirmationMessage(), StringTable.ApplicationTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) Then
                If converter.CancelTask() Then
                    ' The thread is resumed before Abort because aborting a suspended thread
                    ' throws. Join then waits until the thread has really ended.
                    runTaskThread.Resume()
                    runTaskThread.Abort()
                    runTaskThread.Join()
                    e.Cancel = False
                    Me.Invoke(setTaskCancelEnable, New Object() {False})
                    Me.Invoke(New EventHandler(AddressOf CloseApplication))
                Else
                    ' The runner refused to cancel, so the window stays open and the task carries
                    ' on.
                    e.Cancel = True
                    runTaskThread.Resume()
                End If
            Else
                e.Cancel = True
                runTaskThread.Resume()
            End If

        End If
    End Sub

    ''' <summary>
    ''' The thread starts only after the form is visible, so the Refresh calls in PrepareForm act on
    ''' a shown window. A start failure is only logged, and the base OnShown still runs.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            runTaskThread.Name = StringTable.TaskThreadName()
            runTaskThread.Priority = ThreadPriority.AboveNormal
            runTaskThread.Start()
            myStopWatch.Start()
        Catch ex As Exception
            LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.ThreadStartErrorMessage(), ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    ''' <summary>
    ''' Called on the task thread by RunTask. Returns True only when the runner accepts the output
    ''' folder for its activity persistence. Any exception gives False, and then the task is not
    ''' run.
    ''' </summary>
    Private Function PrepareForm() As Boolean
        Dim isPrepared As Boolean = False
        Try
            Me.Refresh()
            Me.Text = String.Concat(AppBootstrap.TaskName, StringTable.RunningText())
            StartTimeLabel.Text = String.Concat(AppBootstrap.StartTime.ToLongDateString(), StringTable.TextAt26Len2(), AppBootstrap.StartTime.ToLongTimeString())
            StartTimeLabel.Refresh()
            OverallProgressBar.Value = 0
            ActionNameLabel.Text = StringTable.PreparingText()
            ActionNameLabel.Refresh()
            If Not Directory.Exists(AppBootstrap.OutputFolder) Then
                Directory.CreateDirectory(AppBootstrap.OutputFolder)
            End If
            isPrepared = converter.CreateTaskActivityPersistance(AppBootstrap.OutputFolder)
            EndTaskButton.Enabled = True
        Catch ex As Exception
            isPrepared = False
            LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.PrepareErrorContext(), ex.Message)
        End Try
        Return isPrepared
    End Function

    Private Sub RunTask()
        ' The result starts as Failed, so if preparation fails the failure text and exit code are
        ' still set.
        Dim result As RunTaskResult = RunTaskResult.Failed
        Try
            If PrepareForm() Then
                result = converter.RunTask(AppBootstrap.IsScheduledRun)
                LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.RunTaskContext(), result.ToString())
            End If
            Select Case result
                Case RunTaskResult.Success
                    AppBootstrap.LastError = StringTable.TaskSucceededText()
                Case RunTaskResult.Aborted
                    AppBootstrap.LastError = StringTable.TaskAbortedText()
                Case RunTaskResult.Failed
                    AppBootstrap.LastError = StringTable.TaskFailedText()
                Case RunTaskResult.Cancelled
                    AppBootstrap.LastError = StringTable.TaskCancelledText()
                Case RunTaskResult.CompletedWithErrors
                    AppBootstrap.LastError = StringTable.TaskCompletedWithErrorsText()
            End Select
            ' The enum's numeric value becomes the process exit code.
            Environment.ExitCode = CInt(result)
        Catch ex As Exception
            LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.RunTaskContext(), ex.Message)
        Finally
            ' The Finally block always logs and records LastError, closes persistence and posts
            ' the close, whatever happened above.
            LoggerFactory.GetLogger().WriteToLog(StringTable.LogSourceName(), StringTable.RunTaskContext(), AppBootstrap.LastError)
            AppBootstrap.RecordTaskHistory(AppBootstrap.LastError, True)
            converter.CloseTaskActivityPersistance()
            ' CloseTaskRunner closes the window (Application.Exit), so it runs on the window's
            ' thread, once this thread has ended.
            Me.BeginInvoke(closeWindow)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the window's thread, posted by RunTask's Finally block.
    ''' </summary>
    Private Sub CloseTaskRunner()
        ' The run thread ends right after posting this; closing while it is alive would ask to cancel it.
        runTaskThread.Join()
        myStopWatch.Stop()
        DetailTextBox.Clear()
        DetailTextBox.Dispose()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Invoked from OnClosing after a confirmed and accepted cancellation. It exits without waiting
    ''' on the thread again.
    ''' </summary>
    Private Sub CloseApplication(ByVal sender As Object, ByVal e As System.EventArgs)
        myStopWatch.Stop()
        Application.Exit()
    End Sub

    Private Sub SetTaskCancelButtonEnable(ByVal bEnabled As Boolean)
        EndTaskButton.Enabled = bEnabled
    End Sub

    Private Sub SetProgressBarStyle(ByVal style As ProgressBarStyle)
        ExportProgressBar.Style = style
    End Sub

    ''' <summary>
    ''' Toggles the form height between 286 and 414 while the width stays 535. bShowDetails records
    ''' which state is current, so each click reverses the last one.
    ''' </summary>
    Private Sub ChangeFormWidth()
        'check wether the details panel is shown or not
        If bShowDetails = True Then
            ShowDetailsButton.Text = StringTable.ShowDetailsText()
            Me.Size = New Size(535, 286)
            bShowDetails = False
            DetailPanel.Visible = False
        Else
            ShowDetailsButton.Text = StringTable.HideDetailsText()
            Me.Size = New Size(535, 414)
            bShowDetails = True
            DetailPanel.Visible = True
        End If
    End Sub

    Private Sub ElapsedTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElapsedTimer.Tick
        Dim elapsed As TimeSpan
        Try
            ' After the stopwatch stops, the labels keep the last elapsed time shown.
            If myStopWatch.IsRunning Then
                elapsed = myStopWatch.Elapsed
                ' The format receives days, hours, minutes and seconds in that order. For example,
                ' 1 hour 2 minutes 5 seconds passes 0, 1, 2, 5.
                TimeLabel.Text = String.Format(StringTable.ElapsedTimeFormat(), elapsed.Days, elapsed.Hours, elapsed.Minutes, elapsed.Seconds)
                ElapsedTimeValueLabel.Text = String.Format(StringTable.ElapsedTimeFormat(), elapsed.Days, elapsed.Hours, elapsed.Minutes, elapsed.Seconds)
            End If
        Catch ex As Exception
            ' A formatting failure blanks both labels rather than leaving a partial value.
            TimeLabel.Text = String.Empty
            ElapsedTimeValueLabel.Text = String.Empty
        End Try
    End Sub

    Private Sub DetailTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailTextBox.TextChanged
        ' Every change to the detail text moves input focus to that box.
        DetailTextBox.Focus()
    End Sub

    Private Sub ShowDetailsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDetailsButton.Click
        ChangeFormWidth()
    End Sub

End Class
