' Shows the progress of one export task that runs on a dedicated worker thread, and closes itself
' when the run ends. OnShown starts the worker and a stopwatch. StartExecution, running on the
' worker, prepares the persistence folder, validates the task through TaskManager, turns the
' result into a message and the process exit code, and then posts ExportCompleted to close the
' form with OK. While the run goes on, handlers for the event source move progress data onto the
' form's thread. Closing the form by any other route while the worker is alive asks the user
' whether to cancel.
Imports System.IO
Imports System.Net
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports AppHost
Imports ExportWizard
Imports Logging
Imports MessageResourcesNamespace

Namespace ActivityLogExport
Public Class ExportProgressForm
    ''' <summary>
    ''' Started in OnShown together with the worker and stopped by ExportCompleted or
    ''' NotifyCompletion; the timer reads it only while it runs, so the elapsed labels stop changing
    ''' at completion.
    ''' </summary>
    Dim watch As New Stopwatch

#Region "Private Variables"

    ''' <summary>
    ''' Created with the form but started only in OnShown; a Thread can be started once, so each
    ''' form instance serves a single run.
    ''' </summary>
    Private myThread As New Threading.Thread(AddressOf StartExecution)

    ''' <summary>
    ''' Delegates passed to Invoke/BeginInvoke so that these methods run on the form's thread when
    ''' called from the worker.
    ''' </summary>
    Private ExportComplete As New CompletionCallback(AddressOf ExportCompleted)
    Private EnableStartBtn As New EnabledSetter(AddressOf EnableControls)

    ''' <summary>
    ''' True while the expanded layout with the detail panel is showing; ToggleShowDetail flips it.
    ''' </summary>
    Private ShowDetail As Boolean = False

    Friend _taskName As String
    Friend _sourceRoot As String
    Friend _sourceLocation As String
    Friend _startTime As DateTime
    Friend _endTime As DateTime
    Friend _persistenceFolder As String
    Friend _destinationLocation As String
    Friend _resultMessage As String
    Friend _taskResult As RunTaskResult
    Friend _reportTitle As String
    Friend _sourceUser As String
    Friend _sourceDomain As String
    Friend _destinationUser As String
    Friend _sourceDisplayName As String
    Friend _destinationDisplayName As String
    Friend _sourceCredentials As ICredentials
    Friend _useSourceCredentials As Boolean = False
    Friend _sourceStsProvider As StsProvider = Nothing
    Friend _destinationStsProvider As StsProvider = Nothing
    Friend _sourceSiteUrl As String = String.Empty
    Friend _destinationSiteUrl As String = String.Empty
    Friend _sourceListName As String
    Friend _sourceItemTitle As String
    Friend _destinationListName As String
    Friend _destinationCredentials As ICredentials
    Friend _sourceVerified As Boolean = False
    Friend _destinationVerified As Boolean = True

    Private IsUIShutdown As Boolean = False
    Private myTaskDefinition As TaskSettings
    Friend _currentRow As DataRow = Nothing
    Friend _exportInProgress As Boolean = False
    ''' <summary>
    ''' Named system semaphore with initial and maximum count 1, so only one holder at a time among
    ''' all code that opens the same name.
    ''' </summary>
    Friend _singleInstanceSemaphore As Threading.Semaphore = New System.Threading.Semaphore(1, 1, Strings2.ExportSemaphoreName())
    Friend _errorOccurred As Boolean = False
    Friend _lastErrorText As String = ""

    ''' <summary>
    ''' WithEvents binds the Handles clauses below to whatever source EventSourceProvider assigns;
    ''' assigning a new source detaches them from the old one.
    ''' </summary>
    Private WithEvents eventSource As IExportEventSource

#End Region

#Region "Constructor"

    Public Sub New(ByVal taskDefinition As TaskSettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        myTaskDefinition = taskDefinition
    End Sub


#End Region

#Region "Form Events"

    ''' <summary>
    ''' A close with DialogResult OK, set by the completion paths, always proceeds. Otherwise a live
    ''' worker is paused while the user answers. Yes plus a successful CancelTask ends the worker
    ''' and closes through NotifyCompletion. Any other outcome cancels the close and resumes the
    ''' worker. If the worker has already ended, the close proceeds.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            e.Cancel = False

        Else

            If myThread.IsAlive = True Then


                myThread.Suspend()

                Dim response As DialogResult = MessageBox.Show(Strings2.CancelTaskPrompt(), Strings2.CancelTaskCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                If response = Windows.Forms.DialogResult.Yes Then
                    If TaskManager.CancelTask() = True Then
                        ' The worker is resumed before Abort, because aborting a suspended thread
                        ' raises ThreadStateException; Join then waits for StartExecution's
                        ' Finally block to finish.
                        myThread.Resume()
                        myThread.Abort()
                        myThread.Join()

                        e.Cancel = False
                        Me.Invoke(EnableStartBtn, False)

                        Me.Invoke(New EventHandler(AddressOf NotifyCompletion))

                    Else
                        e.Cancel = True
                        myThread.Resume()

                    End If


                Else
                    e.Cancel = True
                    myThread.Resume()

                End If

            End If


        End If

    End Sub

    ''' <summary>
    ''' Starts the worker once the form is first shown, so the handlers have a window handle to
    ''' Invoke on; a failure to start is logged, and the base OnShown still runs.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        Try

            myThread.Name = Strings2.ExportThreadName()
            myThread.Priority = Threading.ThreadPriority.AboveNormal
            myThread.Start()
            watch.Start()
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.OnShownLogContext(), ex.Message)

        Finally
            MyBase.OnShown(e)

        End Try
    End Sub

#End Region

#Region "TaskProgress Event Handlers"

    ''' <summary>
    ''' Events raised before this is assigned reach none of the handlers below.
    ''' </summary>
    Public WriteOnly Property EventSourceProvider() As IExportEventSource
        Set(ByVal value As IExportEventSource)
            eventSource = value
        End Set
    End Property

    ''' <summary>
    ''' True switches the bar to an indeterminate marquee and False back to blocks; Invoke is used
    ''' because the event may arrive off the form's thread.
    ''' </summary>
    Private Sub ExportProgress_ActionStarted(ByVal sender As Object, ByVal e As Boolean) Handles eventSource.ActionStarted

        If e = True Then
            ExportProgressBar.Invoke(New ProgressStyleSetter(AddressOf SetProgressBarStyle), ProgressBarStyle.Marquee)
        Else
            ExportProgressBar.Invoke(New ProgressStyleSetter(AddressOf SetProgressBarStyle), ProgressBarStyle.Blocks)
        End If

    End Sub

    Private Sub ExportProgress_MessageNotification(ByVal sender As Object, ByVal e As MessageEventArgs) Handles eventSource.MessageNotification
        ' Static keeps the last overall percentage between calls and starts at 0, so a first
        ' report of 0 leaves the title showing the starting text set by
        ' CreateTranscriptsDirectory.
        Static hasBegun As Integer
        ' Raised on the run's worker: the labels and bars are set on the form's thread.
        If Me.InvokeRequired Then
            Me.Invoke(New EventHandler(Of MessageEventArgs)(AddressOf ExportProgress_MessageNotification), sender, e)
            Return
        End If
        Try

            ' When the source root contains the marker, the action, source and destination labels
            ' keep their text; counts and bars still update.
            If _sourceRoot.Contains(Strings2.NoProgressMarker()) = False Then
                ActionNameLabel.Text = e.CurrentAction()
                SourceProcessLabel.Text = e.SourceDetails()
                DestinationProcessLabel.Text = e.DestinationDetails()
            End If

            ProcessPercentageLabel.Text = e.CurrentPercentage() & Strings2.PercentSuffix()
            TotalItemsToProcessLabel.Text = e.TotalItems().ToString(Strings2.CountFormat())
            TotalItemsMigratedLabel.Text = String.Format(Strings2.MigratedItemsFormat(), e.ItemsMigrated().ToString(Strings2.CountFormat()), e.ItemsFailed().ToString(Strings2.CountFormat()))
            ItemsProcessedLabel.Text = String.Format(Strings2.ProcessedItemsFormat(), e.ItemsProcessed().ToString(Strings2.CountFormat()), e.TotalItems().ToString(Strings2.CountFormat()))
            ' Bytes reported are shown in units of 1024 with one decimal, e.g. 5632 gives 5.5.
            SizeProcessedLabel.Text = Math.Round(e.DataProcessed() / 1024.0, 1).ToString(Strings2.SizeFormat())
            ' A value outside the bar's Minimum–Maximum range raises an exception; the Catch logs
            ' the current percentage, and the run is not stopped.
            ExportProgressBar.Value = e.CurrentPercentage()
            OverallProgressBar.Value = e.OverallPercentage()
            ' The title is rewritten only when the overall percentage changes; e.g. reports of 42,
            ' 42, 43 rewrite it at the first 42 and at 43.
            If hasBegun <> e.OverallPercentage() Then
                Me.Text = e.OverallPercentage() & Strings2.TitleSeparator() & _taskName & Strings2.TitleSuffix()
                hasBegun = e.OverallPercentage()
            End If

        Catch ex As Exception

            LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.MessageNotificationLogContext(), Strings2.ProgressValueLogPrefix() & e.CurrentPercentage())

        End Try
    End Sub

    Private Sub ExportProgress_ImportNotification(ByVal sender As Object, ByVal bStarted As Boolean) Handles eventSource.ImportNotification

        ' The End Task button is enabled while the import reports it has started, and disabled
        ' when it reports False.
        Me.Invoke(EnableStartBtn, bStarted)
    End Sub

    Private Sub ExportProgress_RunTaskFinished(ByVal sender As Object, ByVal e As TaskStatusEventArgs) Handles eventSource.RunTaskFinished
        ' The same marker check as in MessageNotification keeps the display name and item title
        ' from being taken.
        If _sourceRoot.Contains(Strings2.NoProgressMarker()) = False Then
            _sourceDisplayName = e.SourceDisplayName()
            _sourceItemTitle = e.SourceItemTitle()
        End If

        ' StartExecution's Finally calls RecordCompletion again, so if this runs earlier, its end
        ' time and message are replaced.
        RecordCompletion(e.StatusMessage())

    End Sub


#End Region

#Region "UI Controls Event Handlers"

    Private Sub PaintMe(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MainPanel.Paint


        Dim myGraphics As Graphics = e.Graphics
        Dim myEtchedStyle As Border3DStyle = Border3DStyle.Etched


        ' Shrinking by 10 and inflating by 5 on each side keeps the size and moves the origin up
        ' and left by 5; e.g. 500x300 at (20,30) becomes 500x300 at (15,25).
        Dim r As New Rectangle(ActionPanel.Location, MainPanel.Size)
        r.Width = r.Width - 10
        r.Height = r.Height - 10
        r.Inflate(5, 5)


        ControlPaint.DrawBorder3D(myGraphics, r, myEtchedStyle)


    End Sub

    Private Sub EndTaskButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndTaskButton.Click
        Me.Close()
    End Sub


#End Region

#Region "Functions"

    'Creates the export transcripts directory
    Private Function CreateTranscriptsDirectory() As Boolean
        ' Resets the window's labels and bars on the form's thread, recreates the persistence
        ' folder, and registers it with TaskManager. The result is TaskManager's answer, or False
        ' after any exception.
        Dim NewDirectory As Boolean = False

        Try
            ' Called on the form's worker (StartExecution): the controls are set on the form's thread.
            Me.Invoke(New MethodInvoker(Sub()
            Me.Refresh()

            Me.Text = _taskName & Strings2.StartingTitleSuffix()
            StartTimeLabel.Text = _startTime.ToLongDateString() & Strings2.DateTimeSeparator() & _startTime.ToLongTimeString()

            StartTimeLabel.Refresh()
            OverallProgressBar.Value = 0
            ActionNameLabel.Text = Strings2.PreparingActionText()
            ActionNameLabel.Refresh()
                                        End Sub))
            If Directory.Exists(_persistenceFolder) Then
                ' Without the recursive flag, Directory.Delete removes only an empty folder; a
                ' non-empty one raises IOException, which the Catch turns into False, so
                ' validation is skipped.
                Directory.Delete(_persistenceFolder)
            End If


            If Directory.Exists(_persistenceFolder) = False Then
                Directory.CreateDirectory(_persistenceFolder)

            End If

            NewDirectory = TaskManager.CreateTaskActivityPersistance(_persistenceFolder)
            ' End Task becomes usable only once persistence is ready.
            Me.Invoke(EnableStartBtn, True)


        Catch ex As Exception
            NewDirectory = False
            LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.CreateFolderLogContext(), ex.Message)
        End Try

        Return NewDirectory
    End Function

    ''' <summary>
    ''' Worker entry point started by OnShown; _taskResult is set to Success here, and no other
    ''' shown code changes it.
    ''' </summary>
    Private Sub StartExecution()

        Dim result As RunTaskResult = RunTaskResult.Success
        _taskResult = RunTaskResult.Success

        Try

            If CreateTranscriptsDirectory() Then

                result = TaskManager.ValidateTask(myTaskDefinition, _taskName, _sourceRoot)
                LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.StartExecutionLogContext(), result.ToString())

            End If

            ' A value not listed here leaves _resultMessage as it was.
            Select Case result

                Case RunTaskResult.Failed
                    _resultMessage = Strings2.FailedResultMessage()

                Case RunTaskResult.PartiallySucceeded
                    _resultMessage = Strings2.PartialResultMessage()

                Case RunTaskResult.Success
                    _resultMessage = Strings2.SuccessResultMessage()

                Case RunTaskResult.Warning
                    _resultMessage = Strings2.WarningResultMessage()

                Case RunTaskResult.None
                    _resultMessage = Strings2.NoResultMessage()

            End Select
            ' The exit code receives the enum's numeric value.
            Environment.ExitCode = result


        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.StartExecutionLogContext(), ex.Message)

        Finally
            ' Finally also runs when the worker is aborted on cancel, so the message is logged,
            ' completion is recorded and persistence is closed in every case.
            LogManager.GetLogger().WriteToLog(Strings2.ProgressFormLogSource(), Strings2.StartExecutionLogContext(), _resultMessage)
            RecordCompletion(_resultMessage, True)
            TaskManager.CloseTaskActivityPersistance()
            ' On the form's thread; not waited for, as a cancel's Close waits (Join) for this worker to end.
            Me.BeginInvoke(ExportComplete)

        End Try


    End Sub


    ''' <summary>
    ''' Stamps the end time and stores the message; a failure is written to errorLog.
    ''' </summary>
    Public Sub RecordCompletion(ByVal resultstring As String, Optional ByVal capture As Boolean = False)
        Try
            _endTime = DateTime.Now
            _resultMessage = resultstring

        Catch ex As Exception

            errorLog.WriteToLog(Strings2.RecordCompletionLogSource(), Strings2.RecordCompletionLogContext(), ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Builds the text logger in errorLog and sets its product identity, signaling and path from
    ''' AccountSettingsStore; returns False on any exception.
    ''' </summary>
    Private Function InitErrorLogging() As Boolean

        Dim bSuccess As Boolean = False

        Try
            errorLog = LogManager.CreateLogger(Pelvera.Windows.Application.Logging.LogFileType.Text)

            errorLog.ProductName = MessageResources.ProductName
            errorLog.ProductLongName = MessageResources.ProductLongName
            errorLog.ProductVersion = MessageResources.ProductVersion
            errorLog.GatewaySignalName = Strings2.GatewaySignalName()
            errorLog.EnableSignaling = True

            errorLog.ErrorLogPath = AccountSettingsStore.GetErrorLogPath()

            bSuccess = True

        Catch ex As Exception

            bSuccess = False

        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' Requires errorLog to exist; on failure the exception text is kept in _resultMessage and
    ''' False is returned.
    ''' </summary>
    Private Function SetErrorLogPath(ByVal logPath As String) As Boolean

        Dim bSuccess As Boolean = False

        Try

            errorLog.ErrorLogPath = logPath

            bSuccess = True

        Catch ex As Exception

            bSuccess = False
            _resultMessage = ex.Message

        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Posted by StartExecution; setting OK before Close lets OnClosing close the form without the
    ''' cancel prompt.
    ''' </summary>
    Private Sub ExportCompleted()

        watch.Stop()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' The cancel path's counterpart of ExportCompleted, with an EventHandler signature so it can
    ''' be invoked as an EventHandler.
    ''' </summary>
    Private Sub NotifyCompletion(ByVal sender As Object, ByVal e As EventArgs)
        watch.Stop()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub


    Private Sub EnableControls(ByVal bEnabled As Boolean)
        Me.EndTaskButton.Enabled = bEnabled

    End Sub

    Private Sub SetProgressBarStyle(ByVal style As ProgressBarStyle)
        Me.ExportProgressBar.Style = style
    End Sub

    ''' <summary>
    ''' Switches between the compact 535x286 layout and the expanded 535x414 one that shows
    ''' DetailPanel.
    ''' </summary>
    Private Sub ToggleShowDetail()

        If ShowDetail Then


            Me.ShowDetailsButton.Text = ""
            Me.Size = New Size(535, 286)
            ShowDetail = False
            DetailPanel.Visible = False


        Else
            Me.ShowDetailsButton.Text = ""

            Me.Size = New Size(535, 414)
            ShowDetail = True
            DetailPanel.Visible = True


        End If
    End Sub

#End Region

#Region "Timer Control event handlers"

    ''' <summary>
    ''' Format arguments 0–3 are days, hours, minutes and seconds; e.g. 3723 seconds gives 0, 1, 2,
    ''' 3. Any formatting error blanks both labels.
    ''' </summary>
    Private Sub ElapsedTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ElapsedTimer.Tick
        Try
            If watch.IsRunning Then
                Dim ts As TimeSpan = watch.Elapsed
                ElapsedTimeValueLabel.Text = String.Format(Strings2.ElapsedTimeFormat(), ts.Days, ts.Hours, ts.Minutes, ts.Seconds)
                ElapsedTimeDetailLabel.Text = String.Format(Strings2.ElapsedTimeFormat(), ts.Days, ts.Hours, ts.Minutes, ts.Seconds)
            End If
        Catch ex As Exception
            ElapsedTimeValueLabel.Text = String.Empty
            ElapsedTimeDetailLabel.Text = String.Empty
        End Try
    End Sub

#End Region

#Region "Button"
    Private Sub ShowDetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDetailsButton.Click

        ToggleShowDetail()

    End Sub
#End Region

    ''' <summary>
    ''' Delegate types matching the callbacks that are marshalled to the form's thread.
    ''' </summary>
    Private Delegate Sub CompletionCallback()
    Private Delegate Sub ProgressStyleSetter(ByVal style As ProgressBarStyle)
    Private Delegate Sub EnabledSetter(ByVal bEnabled As Boolean)
End Class
End Namespace
