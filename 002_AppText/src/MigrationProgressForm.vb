' Runs one long task on a dedicated worker thread and shows its progress on this form, exiting the
' application when the task ends. The constructor picks a runner and binds its event source, and
' OnShown starts the worker and the stopwatch. ExecuteTask calls PrepareTask on the form's thread,
' runs the task, and maps the result into Startup._lastError. It then saves history and invokes
' OnTaskCompleted. Progress and cancel events arrive on the raising thread and are re-invoked onto
' the form. Closing while the worker is alive asks the user first, and only a confirmed, accepted
' cancel aborts the worker.
Imports System.Globalization

Partial Public Class MigrationProgressForm
    ''' <summary>
    ''' Being WithEvents, assigning this field moves every Handles clause below to the new source,
    ''' so the handlers follow whichever runner or source was set last.
    ''' </summary>
    Private WithEvents _taskEvents As AppSupport.TaskEventSource
    ''' <summary>
    ''' Started in OnShown and stopped by OnTaskCompleted or OnTaskCancelled; ElapsedTimer_Tick
    ''' refreshes the time label only while it is running.
    ''' </summary>
    Private _elapsedWatch As New Stopwatch
    ''' <summary>
    ''' Created with the form but started only in OnShown; IsAlive on this thread decides whether
    ''' closing needs confirmation.
    ''' </summary>
    Private _taskThread As New System.Threading.Thread(AddressOf ExecuteTask)
    Private Delegate Sub SetProgressStyleHandler(ByVal style As ProgressBarStyle)
    ''' <summary>
    ''' Invoked on the form's thread as the last step of ExecuteTask's Finally block.
    ''' </summary>
    Private _completionCallback As New CompletionHandler(AddressOf OnTaskCompleted)
    Private Delegate Sub SetCancelEnabledHandler(ByVal bEnabled As Boolean)
    ''' <summary>
    ''' Cached delegate passed to Invoke by OnClosing and OnCancelStateChanged to toggle the
    ''' end-task button.
    ''' </summary>
    Private _setCancelEnabled As New SetCancelEnabledHandler(AddressOf SetCancelEnabled)
    Const CancelMessage As String = "Task canceled by the user. Finishing process... Please wait..."

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Titles without the marker get a list runner; titles with it get a migration runner that
        ' also takes the user name, the auth mode as an Integer, and the suppression and
        ' already-running flags. Either way, its event source is bound so the handlers below
        ' receive its events.
        If Not Startup._taskTitle.Contains(StringTable.TaskTitleMarker()) Then
            Me._taskRunner = New TaskRunners.ListTaskRunner(Startup._taskName, Startup._taskTitle, Startup._credentials, Startup._authMode)
            Me._taskEvents = Me._taskRunner.TaskRunnerEventSource
        Else
            Me._taskRunner = New MigrationRunners.MigrationTaskRunner(Startup._taskName, Startup._taskTitle, Startup._userName, CType(Startup._authMode, Integer), _
                Startup._credentials, False, Startup._isSuppressed, Startup._taskAlreadyRunning)
            Me._taskEvents = Me._taskRunner.TaskRunnerEventSource
        End If

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' With no live worker, or in a non-interactive session, nothing is changed and the close
        ' goes ahead.
        If _taskThread.IsAlive Then

            If Environment.UserInteractive Then
                ' The worker is held while the question is shown, and it is resumed on both
                ' branches.
                _taskThread.Suspend()
                ' AndAlso means CancelTask is asked only after a Yes; a No, or a False from
                ' CancelTask, keeps the form open.
                If MessageBox.Show(StringTable.CloseConfirmText(), "DocKIT TaskRunner Console", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = _
                        DialogResult.Yes AndAlso _taskRunner.CancelTask() Then
                    'aborts the current long running task
                    _taskThread.Resume()
                    ' The worker is resumed before Abort, because aborting a suspended thread
                    ' raises ThreadStateException.
                    _taskThread.Abort()
                    ' Join blocks until the worker has ended, before the button is disabled and
                    ' the application exits through OnTaskCancelled.
                    _taskThread.Join()
                    e.Cancel = False
                    Me.Invoke(_setCancelEnabled, False)
                    Me.Invoke(New EventHandler(AddressOf OnTaskCancelled))
                Else
                    e.Cancel = True
                    _taskThread.Resume()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The worker starts only after the form is shown, so its window handle exists for the worker's
    ''' Invoke calls. A start failure is logged, and the Finally block still raises the Shown event.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            _taskThread.Name = StringTable.TaskThreadName()
            _taskThread.Priority = System.Threading.ThreadPriority.AboveNormal
            _taskThread.Start()
            _elapsedWatch.Start()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Me.Name, StringTable.StartErrorText(), ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    ''' <summary>
    ''' Replacing the source detaches the Handles methods from the previous one and attaches them to
    ''' this value.
    ''' </summary>
    Public WriteOnly Property EventSource() As AppSupport.TaskEventSource
        Set(ByVal value As AppSupport.TaskEventSource)
            Me._taskEvents = value
        End Set
    End Property

#Region "Event Handlers"

    Private Sub OnStateChanged(ByVal sender As Object, ByVal bEnabled As Boolean) _
        Handles _taskEvents.StateChanged
    End Sub

    ''' <summary>
    ''' Stage 0 drives the preparation bar, and stages 1 and 2 drive the migration bar. Any other
    ''' stage updates only the labels.
    ''' </summary>
    Private Sub OnProgressChanged(ByVal sender As Object, ByVal e As AppSupport.ProgressEventArgs) _
        Handles _taskEvents.ProgressChanged

        ' Static locals keep the last percent shown between calls on this form, so the title and
        ' percent labels are rewritten only when the value changes.
        Static lastPreparationPercent As Integer
        Static lastMigrationPercent As Integer

        Try
            ' Raised on the task's worker: the labels and bars are set on the form's thread.
            If Me.InvokeRequired Then
                ' Re-enters this method on the form's thread with the same arguments and returns,
                ' so everything below runs only there; the worker waits until the update is done.
                Me.Invoke(New EventHandler(Of AppSupport.ProgressEventArgs)(AddressOf OnProgressChanged), sender, e)
                Return
            End If


            Me.StatusLabel.Text = CType(IIf(_taskRunner.IsTaskSoftCancelSignaled, StringTable.CancellingText(), _
                e.Status()), String)

            Me.StatusLabel.Text = e.Status()
            ' The counter labels are copied straight from the event arguments on every update,
            ' whatever the stage.
            Me.ItemsToPrepareLabel.Text = e.ItemsToPrepare()
            Me.ItemsProcessedLabel.Text = e.ItemsProcessed()
            Me.ErrorsLabel.Text = e.Errors()
            Me.ItemsIgnoredLabel.Text = e.ItemsIgnored()
            Me.RemainingLabel.Text = e.Remaining()

            If e.Stage() = 0 Then
                ' A percent of 0 or less leaves the bar as it was. A value outside the bar's range
                ' throws, and the Catch logs it, skipping the rest of this update.
                If e.Percent() > 0 Then
                    Me.PreparationProgress.Value = e.Percent()
                End If
                ' For example, a repeat of 40 after 40 changes nothing, while 41 sets the label to
                ' "41" plus the suffix and stores 41.
                If lastPreparationPercent <> e.Percent() Then
                    ' The title becomes the task name followed by " - ", for example "Sync - " for
                    ' a task named Sync.
                    Me.Text = String.Format(CultureInfo.CurrentUICulture, "{0} - ", Startup._taskName)
                    Me.PrepProgressLabel.Text = CStr(e.Percent()) & StringTable.PercentSuffix()
                    lastPreparationPercent = e.Percent()
                End If
                Me.CmdEndTask.Enabled = True

            ElseIf e.Stage() = 1 Then

                ' Entering the migration stage pins preparation at 100 percent and recolours the
                ' panels: preparation green, migration orange.
                Me.PreparationProgress.Value = 100
                Me.PrepProgressLabel.Text = CStr(100) & StringTable.PercentSuffix()

                Me.PreparingPanel.BackColor = Color.Green
                Me.MigrationPanel.BackColor = Color.Orange
                If e.Percent() > 0 Then
                    Me.MigrationProgress.Value = e.Percent()
                End If
                ' lastMigrationPercent is shared with stage 2. If stage 2 opens at the same
                ' percent stage 1 ended on, the label is not rewritten.
                If lastMigrationPercent <> e.Percent() Then
                    Me.Text = String.Format(CultureInfo.CurrentUICulture, "{0} - ", Startup._taskName)
                    Me.MigProgressLabel.Text = CStr(e.Percent()) & StringTable.PercentSuffix()
                    lastMigrationPercent = e.Percent()
                End If
                Me.CmdEndTask.Enabled = True

            ElseIf e.Stage() = 2 Then

                ' Stage 2 repeats the stage 1 display and also shows the optional-stage text.
                Me.PreparingPanel.BackColor = Color.Green
                Me.MigrationPanel.BackColor = Color.Orange

                Me.PreparationProgress.Value = 100
                Me.PrepProgressLabel.Text = CStr(100) & StringTable.PercentSuffix()
                Me.OptionalLabel.Text = StringTable.OptionalStageText()

                If e.Percent() > 0 Then
                    Me.MigrationProgress.Value = e.Percent()
                End If
                If lastMigrationPercent <> e.Percent() Then
                    Me.Text = String.Format(CultureInfo.CurrentUICulture, "{0} - ", Startup._taskName)
                    Me.MigProgressLabel.Text = CStr(e.Percent()) & StringTable.PercentSuffix()
                    lastMigrationPercent = e.Percent()
                End If
                Me.CmdEndTask.Enabled = True

            End If

        Catch ex As Exception
            ' Display errors are only logged, so a failed update never reaches the task.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                            Me.Name, StringTable.ProgressErrorText(), ex.Message)
        End Try

    End Sub
    Private Sub OnCancelStateChanged(ByVal sender As Object, ByVal bEnabled As Boolean) _
        Handles _taskEvents.CancelStateChanged
        Try
            If Me.InvokeRequired Then
                ' Same marshalling as OnProgressChanged, with the enabled flag passed through.
                Me.Invoke(New AppSupport.EnabledChangedHandler(AddressOf OnCancelStateChanged), sender, bEnabled)
                Return
            End If
            Me.StatusLabel.Text = StringTable.CancellingText()
            ' This already runs on the form's thread here, so Invoke calls SetCancelEnabled
            ' directly.
            Me.Invoke(_setCancelEnabled, New Object() {bEnabled})
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
        Me.Name, StringTable.CancelStateErrorText(), ex.Message)
        End Try
    End Sub

    Private Sub OnHistoryReported(ByVal sender As Object, ByVal e As AppSupport.HistoryEventArgs) _
        Handles _taskEvents.HistoryReported
        ' Runs on whichever thread raised the event. It updates the shared user name before the
        ' message is saved to the task history.
        Startup._userName = e.UserName()
        Startup.SaveTaskHistory(e.Message(), True)
    End Sub

#End Region
    Private Sub ContainerPanel_Paint( _
        ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles ContainerPanel.Paint

        Dim g As Graphics = e.Graphics
        Dim sunken As Border3DStyle = Border3DStyle.Etched

        ' For a 300x200 panel, the rectangle starts at (10,10) with size 290x190, shrinks to
        ' 280x180, and Inflate(5,5) makes it (5,5) with size 290x190. That leaves the etched
        ' border 5 pixels inside each edge.
        Dim r As New Rectangle(New Point(10, 10), _
            New Size(Me.ContainerPanel.Width - 10, Me.ContainerPanel.Height - 10))
        r.Width = r.Width - 10
        r.Height = r.Height - 10
        r.Inflate(5, 5)

        ControlPaint.DrawBorder3D(g, r, sunken)

    End Sub

    ''' <summary>
    ''' Draws a 32-pixel black ring at (2,2), then fills a 30-pixel light gray disc at (3,3) that
    ''' covers the inner half of the 2-pixel pen.
    ''' </summary>
    Private Sub DrawCircle1( _
                    ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.PaintEventArgs)

        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen( _
                            System.Drawing.Brushes.Black, 2)
        e.Graphics.DrawEllipse(myPen, New Rectangle(2, 2, 32, 32))
        e.Graphics.FillEllipse(Brushes.LightGray, New Rectangle(3, 3, 30, 30))

    End Sub

    Private Sub DrawCircle2( _
                ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs _
                )

        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen( _
                            System.Drawing.Brushes.Black, 2)
        e.Graphics.DrawEllipse(myPen, New Rectangle(2, 2, 32, 32))
        e.Graphics.FillEllipse(Brushes.LightGray, New Rectangle(3, 3, 30, 30))

    End Sub

    Private Sub DrawCircle3(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs _
                                                    )


        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim myPen As System.Drawing.Pen = New System.Drawing.Pen( _
                            System.Drawing.Brushes.Black, 2)
        e.Graphics.DrawEllipse(myPen, New Rectangle(2, 2, 32, 32))
        e.Graphics.FillEllipse(Brushes.LightGray, New Rectangle(3, 3, 30, 30))

    End Sub

    ''' <summary>
    ''' Closing goes through OnClosing, so a running task still needs confirmation.
    ''' </summary>
    Private Sub CmdEndTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles CmdEndTask.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the display, makes sure the log folder exists, and returns whether the runner created
    ''' its activity persistence there. Any exception yields False, so ExecuteTask skips RunTask.
    ''' </summary>
    Private Function PrepareTask() As Boolean
        Dim retVal As Boolean = False
        Try
            Me.Refresh()
            Me.Text = String.Format(CultureInfo.CurrentUICulture, "{0} - ", Startup._taskName)
            ' The long date and time strings follow the current culture; only the joining format
            ' is invariant.
            Me.PreparationDateLabel.Text = String.Format(CultureInfo.InvariantCulture, "{0}{1}{2}", _
                    Startup._startTime.ToLongDateString(), StringTable.TextAt40x2(), _
                        Startup._startTime.ToLongTimeString())
            Me.PreparationProgress.Value = 0
            Me.StatusLabel.Text = StringTable.PreparingText()
            If Not System.IO.Directory.Exists(Startup._logFolder) Then
                ' CreateDirectory also creates any missing parent folders.
                System.IO.Directory.CreateDirectory(Startup._logFolder)
            End If
            retVal = Me._taskRunner.CreateTaskActivityPersistance(Startup._logFolder)
            Me.CmdEndTask.Enabled = True
        Catch ex As Exception
            retVal = False
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            Me.Name, StringTable.PrepareErrorText(), ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Body of the worker thread, run once from OnShown.
    ''' </summary>
    Private Sub ExecuteTask()
        ' If PrepareTask returns False, this initial value stays and no RunTask call is made.
        Dim result As Pelvera.DocKIT.RunTaskResult = 0
        Try

            ' PrepareTask sets the form's controls, so it runs on the form's thread.
            If CBool(Me.Invoke(New Func(Of Boolean)(AddressOf Me.PrepareTask))) Then
                ' A RunTask exception skips the result mapping and goes to the Catch and then the
                ' Finally block.
                result = Me._taskRunner.RunTask(Startup._taskName, Startup._taskAlreadyRunning)
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                            Me.Name, _
                                                StringTable.RunTaskLogText(), result.ToString)


            End If

            ' Each listed outcome stores its message in Startup._lastError; an outcome not listed
            ' leaves the previous value there.
            Select Case result

                Case Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully
                    Startup._lastError = StringTable.CompletedText()

                Case Pelvera.DocKIT.RunTaskResult.CompletedWithErrors
                    Startup._lastError = StringTable.CompletedWithErrorsText()

                Case Pelvera.DocKIT.RunTaskResult.NotFiringInThisScenario
                    Startup._lastError = StringTable.NotFiringText()

                Case Pelvera.DocKIT.RunTaskResult.ObtainLockException
                    Startup._lastError = StringTable.LockFailedText()

                Case Pelvera.DocKIT.RunTaskResult.CancelledByUser
                    Startup._lastError = StringTable.CancelledText()

            End Select

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                        Me.Name, StringTable.RunTaskLogText(), _
                            ex.Message)
        Finally

            ' Runs even after an exception, so the log and history always get whatever _lastError
            ' holds at that point.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                        Me.Name, StringTable.RunTaskLogText(), Startup._lastError)
            Startup.SaveTaskHistory(Startup._lastError, True)
            ' Activity persistence is closed here only for a lock failure or the not-firing
            ' outcome.
            If _
                result = Pelvera.DocKIT.RunTaskResult.ObtainLockException Or _
                    result = Pelvera.DocKIT.RunTaskResult.NotFiringInThisScenario Then
                Me._taskRunner.CloseTaskActivityPersistance()
            End If

            ' OnTaskCompleted closes the forms (Application.Exit), so it runs on the form's thread.
            Me.Invoke(Me._completionCallback)

        End Try

    End Sub
    Private Delegate Sub CompletionHandler()

    ''' <summary>
    ''' Stopping the stopwatch freezes the elapsed label, since the timer checks IsRunning.
    ''' </summary>
    Private Sub OnTaskCompleted()
        Me._elapsedWatch.Stop()
        System.Windows.Forms.Application.Exit()
    End Sub
    ''' <summary>
    ''' Cancel counterpart of OnTaskCompleted, invoked from OnClosing once the worker has been
    ''' aborted and joined.
    ''' </summary>
    Private Sub OnTaskCancelled(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._elapsedWatch.Stop()
        System.Windows.Forms.Application.Exit()
    End Sub
    Private Sub ElapsedTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles ElapsedTimer.Tick
        Try
            If _elapsedWatch.IsRunning Then
                Dim elapsedTime As TimeSpan = _elapsedWatch.Elapsed
                ' For 1 day, 2 hours, 3 minutes and 4 seconds, the label shows
                ' "01d:02hrs:03m:04s"; hours stay within 0 to 23 because days are shown
                ' separately.
                PreparationElapsedTimeLabel.Text = String.Format("{0:00}d:{1:00}hrs:{2:00}m:{3:00}s", _
                    elapsedTime.Days, elapsedTime.Hours, elapsedTime.Minutes, _
                            elapsedTime.Seconds)
            End If
        Catch ex As Exception
            ' A formatting failure blanks the label instead of raising from the timer.
            Me.PreparationElapsedTimeLabel.Text = String.Empty
        End Try
    End Sub


    Private Sub SetCancelEnabled(ByVal bEnabled As Boolean)
        Me.CmdEndTask.Enabled = bEnabled
    End Sub
    ''' <summary>
    ''' Initial colours: preparation orange and migration red. Stage 1 or 2 updates later turn them
    ''' green and orange.
    ''' </summary>
    Private Sub MigrationProgressForm_Load( _
        ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.PreparingPanel.BackColor = Color.Orange
        Me.PreparationLabel.ForeColor = Color.White
        Me.MigrationPanel.BackColor = Color.Red
        Me.MigrationLabel.ForeColor = Color.White

    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles Panel2.Paint
        ' Seven points make a 40x40 pointed outline, filled light gray and traced in black.
        Dim myImage As Drawing.Point() = New Point(6) {}
        myImage(0) = New Point(0, 0)
        myImage(1) = New Point(15, 15)
        myImage(2) = New Point(15, 25)
        myImage(3) = New Point(0, 40)
        myImage(4) = New Point(25, 40)
        myImage(5) = New Point(40, 20)
        myImage(6) = New Point(25, 0)
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        e.Graphics.FillPolygon(Brushes.LightGray, myImage)
        e.Graphics.DrawPolygon(Pens.Black, myImage)
        e.Graphics.Dispose()
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles Panel3.Paint

        ' Same shape and drawing as Panel2_Paint.
        Dim myImage As Drawing.Point() = New Point(6) {}
        myImage(0) = New Point(0, 0)
        myImage(1) = New Point(15, 15)
        myImage(2) = New Point(15, 25)
        myImage(3) = New Point(0, 40)
        myImage(4) = New Point(25, 40)
        myImage(5) = New Point(40, 20)
        myImage(6) = New Point(25, 0)
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        e.Graphics.FillPolygon(Brushes.LightGray, myImage)
        e.Graphics.DrawPolygon(Pens.Black, myImage)
        e.Graphics.Dispose()

    End Sub

    Private Sub Panel30_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles Panel30.Paint
        ' Same shape and drawing as Panel2_Paint.
        Dim myImage As Drawing.Point() = New Point(6) {}
        myImage(0) = New Point(0, 0)
        myImage(1) = New Point(15, 15)
        myImage(2) = New Point(15, 25)
        myImage(3) = New Point(0, 40)
        myImage(4) = New Point(25, 40)
        myImage(5) = New Point(40, 20)
        myImage(6) = New Point(25, 0)
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        e.Graphics.FillPolygon(Brushes.LightGray, myImage)
        e.Graphics.DrawPolygon(Pens.Black, myImage)
        e.Graphics.Dispose()
    End Sub
End Class
