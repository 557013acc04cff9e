' Runs one task's validation on a background thread and shows its progress, with the option of
' ending it early. The caller first calls StartTask, which reads the task parameters, refuses a
' task that is already running as a scheduled task, asks for credentials, builds taskRunner and
' hooks its event source. OnShown then starts the worker, RunHTMLStatus, which uses Invoke to run
' CreateExportActivity on the UI thread, validates the task, maps the result to a message and
' closes the form with OK. Progress events update the labels, panels and bars by cycle. OnClosing
' asks for confirmation while the worker is still alive, and on Yes it cancels the task and aborts
' the worker.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.ComponentModel

Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports TaskWizard

Namespace SharePointConnection
    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' 	An UI form used to show remaining progress of scheduled task.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class TaskProgressForm

#Region " Constructor & Destructor "
        ''' <summary>
        ''' The content source is kept so that StartTask and RunHTMLStatus can read its parameters,
        ''' task options and configuration.
        ''' </summary>
        Public Sub New(ByVal taskSource As ImportModel.ContentSource)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            objTaskData = taskSource
        End Sub
#End Region

#Region " Class Declaration "
        ''' <summary>
        ''' These delegate types exist so that the worker thread can reach UI-thread methods through
        ''' Me.Invoke.
        ''' </summary>
        Private Delegate Sub CompletionCallback()
        Private Delegate Sub ChecksumSetHandler(ByVal checkSumSet As System.Data.DataSet)
        Private Delegate Sub ProgressStyleHandler(ByVal style As System.Windows.Forms.ProgressBarStyle)
        Private Delegate Sub EnableButtonHandler(ByVal bEnabled As Boolean)
#End Region

#Region " Member Variables"

        ''' <summary>
        ''' The thread is created with the form but only started in OnShown. A .NET Thread can be
        ''' started once, so each form instance runs the task once.
        ''' </summary>
        Private m_htmlStatusRunner As Thread = New Thread(AddressOf RunHTMLStatus)
        ''' <summary>
        ''' The worker invokes this at the end of RunHTMLStatus so that the form closes with OK on
        ''' the UI thread.
        ''' </summary>
        Private m_MoverInvoke As CompletionCallback = New CompletionCallback(AddressOf CloseWithSuccess)
        ''' <summary>
        ''' OnClosing and the ProcessExecutionEnded handler invoke this with a Boolean that becomes
        ''' the End Task button's Enabled state.
        ''' </summary>
        Private m_checkSumProcessEnds As EnableButtonHandler = New EnableButtonHandler(AddressOf m_taskRunner_ProcessEnds)

        ' Task details
        Friend m_taskName As String
        ''' <summary>
        ''' Holds the taskId passed to StartTask.
        ''' </summary>
        Friend m_operationType As String
        ''' <summary>
        ''' Stamped at the start of StartTask and reused for the activity folder name and the
        ''' preparation date label.
        ''' </summary>
        Friend m_prepExecuteStartTime As DateTime
        ''' <summary>
        ''' Overwritten with the current time by every SetFinalResult call.
        ''' </summary>
        Friend m_checkSumExecuteStartTime As DateTime
        ''' <summary>
        ''' Built in StartTask from the activity root, task name and start time.
        ''' CreateExportActivity deletes and recreates this folder.
        ''' </summary>
        Friend m_checkSumFolder As String
        Friend m_dtInputframeFilepath As String
        ''' <summary>
        ''' Holds the latest status text stored by SetFinalResult, and is read again in
        ''' RunHTMLStatus's Finally block.
        ''' </summary>
        Friend m_errorMessage As String
        ''' <summary>
        ''' RunHTMLStatus resets this to Completed before validation runs.
        ''' </summary>
        Friend m_checkSumresult As RunTaskResult

        ' Credentials
        Private m_auditUser As String
        ''' <summary>
        ''' Set either from the login form or to the default credentials when the task is already
        ''' running. StartTask passes it to ValidationResultStore.
        ''' </summary>
        Private m_userCreds As ICredentials
        Private m_taskRow As System.Data.DataRow = Nothing

        ''' <summary>
        ''' Becomes True only when StartTask finds the scheduled task already running.
        ''' </summary>
        Friend m_bRecentlyCreated As Boolean = False
        ''' <summary>
        ''' StartTask sets this to True and hands it to ValidationResultStore.
        ''' </summary>
        Private m_connectionFlag As Boolean = False

        ''' <summary>
        ''' Read from the task parameters, then possibly replaced by the mode chosen in LoginForm.
        ''' It is passed on as an Integer.
        ''' </summary>
        Friend m_authenticationMode As SPAuthenticationMode = 0
        Friend m_provider As StsProvider = 0
        Friend m_authenticationUsed As String = String.Empty
        ''' <summary>
        ''' StartTask ANDs this with Environment.UserInteractive, so it becomes False in
        ''' non-interactive sessions.
        ''' </summary>
        Private m_bCanShowLoginDlg As Boolean = True
        Private m_bUserCanceled As Boolean = False

        ''' <summary>
        ''' Because the field is WithEvents, assigning it attaches the Handles methods below to the
        ''' new source and detaches them from any previous one.
        ''' </summary>
        Private WithEvents eventSource As AppEnvironmentHost.TaskEventSource
#End Region

#Region " Override Methods"

        ''' <summary>
        ''' A close with DialogResult OK goes through without a prompt. Otherwise the user is asked
        ''' only while the worker is alive. If neither holds, e.Cancel is left as received and the
        ''' close proceeds.
        ''' </summary>
        Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
            If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then
                e.Cancel = False
            ElseIf Me.m_htmlStatusRunner.IsAlive Then
                ' The worker is held while the confirmation box is open and resumed on every
                ' branch.
                m_htmlStatusRunner.Suspend()
                Dim dresult As DialogResult = MessageBox.Show(UiText.AreYouSureToEndTask, _
                    UiText.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button2)
                ' Because of AndAlso, CancelTask runs only after Yes. A False result from
                ' CancelTask keeps the form open just like No does.
                If dresult = DialogResult.Yes AndAlso Me.taskRunner.CancelTask() Then
                    ' In .NET Framework, aborting a suspended thread throws ThreadStateException,
                    ' so the worker is resumed first.
                    m_htmlStatusRunner.Resume()
                    m_htmlStatusRunner.Abort()
                    ' Join blocks the UI thread until the worker has finished, including its
                    ' Finally block.
                    m_htmlStatusRunner.Join()
                    e.Cancel = False
                    ' Invoke runs synchronously when called from the UI thread, so the End Task
                    ' button is disabled before the close.
                    Me.Invoke(Me.m_checkSumProcessEnds, New Object() {False})
                    ' CloseTaskForm sets DialogResult to OK, so this nested close takes the first
                    ' branch of OnClosing without prompting.
                    Me.Invoke(New EventHandler(AddressOf CloseTaskForm))
                Else
                    e.Cancel = True
                    m_htmlStatusRunner.Resume()
                End If
            End If
        End Sub

        ''' <summary>
        ''' The worker is started here rather than in the constructor because its Me.Invoke calls
        ''' need the form's window handle.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            Try
                m_htmlStatusRunner.Name = "CHECKSUM THREAD"
                m_htmlStatusRunner.Priority = ThreadPriority.AboveNormal
                m_htmlStatusRunner.Start()
            Catch ex As Exception
                ' A failure to start the thread is only logged. The Finally block still raises the
                ' base Shown event.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.OnShown, ex.Message)
            Finally
                MyBase.OnShown(e)
            End Try
        End Sub
#End Region

#Region " Event Methods"

        ''' <summary>
        ''' Assigning a source rebinds the WithEvents handlers in the same way that StartTask's
        ''' assignment does.
        ''' </summary>
        Public WriteOnly Property TaskRunnerEventSource() As AppEnvironmentHost.TaskEventSource
            Set(ByVal Value As AppEnvironmentHost.TaskEventSource)
                eventSource = Value
            End Set
        End Property

        Private Sub m_TaskRunner_TaskExecutionEnded(ByVal sender As Object, ByVal bStatus As Boolean) Handles eventSource.TaskExecutionEnded

        End Sub

        ''' <summary>
        ''' The Static variable keeps the last percentage shown across calls and across cycles. The
        ''' title and percent label change only when the percentage differs. For example, if
        ''' preparation ends at 40 and cycle 1 also reports 40, MigProgressLabel is not updated
        ''' until the value moves to 41.
        ''' </summary>
        Private Sub m_TaskRunner_TaskProgressInfo(ByVal sender As Object, ByVal evtArgs As AppEnvironmentHost.TaskProgressEventArgs) Handles eventSource.TaskProgressInfo
            Static m_intItemNumber As Integer
            Try
                ' Any exception raised while updating, such as a percentage outside a bar's range,
                ' is swallowed by the empty Catch, so the remaining updates for that event are
                ' skipped.
                Me.StatusLabel.Text = evtArgs.Status()
                Me.ItemstoPrepareLabel.Text = evtArgs.ItemsToPrepare()
                Me.ItemsProcessedLabel.Text = evtArgs.ItemsProcessed()
                Me.ErrorsLabel.Text = evtArgs.Errors()
                Me.ItemsIgnoredLabel.Text = evtArgs.ItemsIgnored()
                Me.RemainingLabel.Text = evtArgs.Remaining()

                ' Cycle 0 drives the preparation bar. Cycles 1 and 2 drive the migration bar.
                If evtArgs.Cycle() = 0 Then

                    ' Set Main Window Preparation Percentage
                    If evtArgs.Percentage() > 0 Then
                        Me.PreparationProgress.Value = evtArgs.Percentage()
                    End If

                    ' PreparationProgress
                    With Me
                        If m_intItemNumber <> evtArgs.Percentage() Then
                            .Text = m_taskName & UiText.PreparationCycle
                            .PrepProgressLabel.Text = evtArgs.Percentage() & UiText.PerCentCompleted
                            m_intItemNumber = evtArgs.Percentage()
                        End If
                    End With
                    ' Every progress event re-enables End Task, including after
                    ' ProcessExecutionEnded has disabled it.
                    Me.cmdEndTask.Enabled = True

                ElseIf evtArgs.Cycle() = 1 Then

                    ' Green marks preparation as done and orange marks migration as active,
                    ' following the Load colours of orange and red.
                    Me.PreparingPanel.BackColor = Color.Green
                    Me.MigrationPanel.BackColor = Color.Orange

                    ' Set MainWindow ProgressBar Value
                    If evtArgs.Percentage() > 0 Then
                        Me.MigrationProgress.Value = evtArgs.Percentage()
                    End If

                    With Me
                        If m_intItemNumber <> evtArgs.Percentage() Then
                            .Text = Me.m_taskName & UiText.PreparationCycle
                            .MigProgressLabel.Text = evtArgs.Percentage() & UiText.PerCentCompleted
                            m_intItemNumber = evtArgs.Percentage()
                        End If
                    End With
                    Me.cmdEndTask.Enabled = True

                ElseIf evtArgs.Cycle() = 2 Then
                    ' Cycle 2 also forces the preparation bar and label to 100 percent and shows
                    ' the optional text.
                    Me.PreparingPanel.BackColor = Color.Green
                    Me.MigrationPanel.BackColor = Color.Orange
                    Me.PreparationProgress.Value = 100
                    Me.PrepProgressLabel.Text = 100 & UiText.PerCentCompleted
                    Me.OptionalLabel.Text = UiText.OptionalLabel

                    ' Set MainWindow ProgressBar Value
                    If evtArgs.Percentage() > 0 Then
                        Me.MigrationProgress.Value = evtArgs.Percentage()
                    End If

                    With Me
                        If m_intItemNumber <> evtArgs.Percentage() Then
                            .Text = Me.m_taskName & UiText.PreparationCycle
                            .MigProgressLabel.Text = evtArgs.Percentage() & UiText.PerCentCompleted
                            m_intItemNumber = evtArgs.Percentage()
                        End If
                    End With
                    Me.cmdEndTask.Enabled = True
                End If
            Catch ex As Exception
            End Try

        End Sub

        Private Sub m_taskRunner_CheckSumEnded(ByVal sender As Object, ByVal dtFinalCheckSums As Boolean) Handles eventSource.ProcessExecutionEnded
            ' The event can arrive on a non-UI thread, so the Boolean is marshalled through Invoke
            ' to set End Task's Enabled state.
            Me.Invoke(Me.m_checkSumProcessEnds, New Object() {dtFinalCheckSums})
        End Sub

        Private Sub cmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEndTask.Click
            ' Abort, unlike OK, makes OnClosing ask for confirmation while the worker is still
            ' running.
            Me.DialogResult = DialogResult.Abort
            Me.Close()
        End Sub
#End Region

#Region " Public Methods"

#Region " StartTask "

        'Used for Manual run of Imports/exports
        Public Function StartTask(ByVal taskName As String, ByVal taskId As String) As Boolean
            ' StartTask must be called, and return True, before the form is shown, because
            ' RunHTMLStatus uses the taskRunner it creates. It returns True only after a login
            ' dialog returns OK and the runner is built. It returns False when the task is already
            ' running, when the user cancels, or when any exception occurs.
            m_prepExecuteStartTime = DateTime.Now
            m_taskName = taskName
            m_operationType = taskId
            m_connectionFlag = True
            Me.m_provider = objTaskData.GetParameters().GetStsProvider()
            Me.m_authenticationUsed = objTaskData.GetParameters().GetAuthenticationUsed()
            Me.m_authenticationMode = objTaskData.GetParameters().GetAuthenticationMode()

            ' Set Current Directory to appropriate path
            Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.GetApplicationPath()
            ' The flag becomes True only when a login dialog returns OK, and only then is the
            ' runner created.
            Dim concurrentProcess As Boolean = False
            Try
                ' The folder name combines the activity root, the task name and the start time
                ' through a format string.
                m_checkSumFolder = String.Format(UiText.ScanActivityFolderFormatString, _
                    AppEnvironmentHost.CredentialLookup.GetActivityRoot(), taskName, m_prepExecuteStartTime)
                m_auditUser = objTaskData.GetParameters().GetUserName()
                ' A blank or whitespace-only user name falls back to the domain and user name
                ' joined by UiText.BackSlash.
                If m_auditUser.Trim() = String.Empty Then
                    m_auditUser = Environment.UserDomainName & UiText.BackSlash & Environment.UserName
                End If
                SetFinalResult(UiText.Starting, False)

                ' fix for : Prevent Concurrent Updates
                ScheduleTaskSettings.AssociateProductScheduleHandle(AppEnvironmentHost.CredentialLookup.GetProductHandle(), AppEnvironmentHost.CredentialLookup.GetScheduleHandle())
                ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & UiText.ExtensionOfExeFile
                ' The task is rejected only when a scheduled task with this name both exists and
                ' is currently running. The flag stays False, so StartTask returns False.
                If ScheduleTaskSettings.IsTaskExists(m_taskName, True) AndAlso ScheduleTaskSettings.IsTaskRunning(m_taskName) Then
                    concurrentProcess = False

                    Me.m_bRecentlyCreated = True

                    ' Set the user name property for details page
                    m_auditUser = Environment.UserDomainName & UiText.BackSlash & Environment.UserName
                    Me.m_userCreds = CredentialCache.DefaultCredentials
                    SetFinalResult(UiText.AlreadyRunning, True)
                Else
                    ' Show username and password screen if using SQL authentication
                    Me.m_bCanShowLoginDlg = Me.m_bCanShowLoginDlg And Environment.UserInteractive

                    ' On the MOSS path, the dialog's result decides only whether to proceed.
                    ' m_userCreds keeps whatever value it already held.
                    If (m_provider = StsProvider.MOSS) Then
                        '' If it is MOSS STS then shows customized LoginForm and accepts user credential 
                        Using frmObj As LoginDialogs.MossLoginForm = New LoginDialogs.MossLoginForm(m_authenticationUsed)
                            ' If it is MOSS passthrough and if user presses cancel button then exit
                            ' from importing.
                            frmObj.SetCaption(UiText.BrowseLocation)
                            If frmObj.ShowDialog() = DialogResult.OK Then
                                concurrentProcess = True
                                SetFinalResult(UiText.Starting, False)
                            Else
                                SetFinalResult(UiText.UserCanceled, True)
                            End If
                        End Using
                    Else
                        ' To show domain authentication based form in 2003 and ntlm

                        Dim frm As New LoginForm(False)
                        ' The login form is prefilled with the audit user and the current
                        ' authentication mode.
                        frm.Text = UiText.LoginInformation
                        frm.ShowInTaskbar = False
                        frm.StartPosition = FormStartPosition.CenterParent
                        frm.UserName = m_auditUser ' sets the User name property of the login form
                        frm.Authentication = m_authenticationMode
                        If frm.ShowDialog() = DialogResult.OK Then
                            'set the concurrentProcess as true
                            concurrentProcess = True

                            ' Setting the user authentication
                            m_userCreds = frm.Credentials
                            ' The user may change the mode in the dialog, and the chosen mode is
                            ' what the runner receives.
                            m_authenticationMode = frm.Authentication
                            ' CType throws InvalidCastException if the credentials are not a
                            ' NetworkCredential. The outer Catch then logs the error and StartTask
                            ' returns False.
                            Dim objNetworkCred As NetworkCredential = CType(m_userCreds, NetworkCredential)
                            m_auditUser = objNetworkCred.UserName

                        Else
                            ' if user selected cancel then logs that user is cancelled the task
                            SetFinalResult(UiText.UserCanceled, True)
                        End If
                        ' The dialog is closed and disposed whichever button the user pressed.
                        If Not frm Is Nothing Then
                            frm.Close()
                            frm.Dispose()
                            frm = Nothing
                        End If
                    End If
                End If

                ' This is the only path that returns True.
                If (concurrentProcess = True) Then
                    ' ServicePointManager is process-wide, so this callback applies to every later
                    ' HTTPS connection made by the process.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AppEnvironmentHost.CredentialLookup.ValidateServerCertificate)
                    taskRunner = New ValidationResultStore(taskName, _
                        taskId, m_auditUser, CInt(m_authenticationMode), m_userCreds, m_connectionFlag, _
                        objTaskData.GetTaskOptions(), CType(Me.objTaskData, AppEnvironmentHost.ConfigurationSource).GetConfiguration())
                    ' Assigning the runner's event source attaches this form's Handles methods to
                    ' it.
                    eventSource = Me.taskRunner.TaskRunnerEventSource
                    Return True
                End If

            Catch ex As Exception
                ' The exception is logged and execution falls through to Return False.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.Configure, ex.Message)
            End Try

            Return False
        End Function
#End Region

#End Region

#Region " Other Private Methods"

#Region " CreateExportActivity"
        ''' <summary>
        ''' The worker runs this on the UI thread through Invoke. It resets the display, recreates
        ''' the activity folder and asks the runner to set up persistence there. It returns the
        ''' runner's answer, or False on any exception. On False, RunHTMLStatus skips validation and
        ''' keeps Completed as the result.
        ''' </summary>
        Private Function CreateExportActivity() As Boolean
            Dim HtmlHelperInitialize As Boolean = False
            Try
                ' Refresh repaints the form before the slower folder work starts.
                Me.Refresh()
                Me.PreparationDateLabel.Text = m_prepExecuteStartTime.ToLongDateString() & UiText.AtLabel & m_prepExecuteStartTime.ToLongTimeString()
                Me.PreparationProgress.Value = 0
                Me.StatusLabel.Text = UiText.Initializing
                If IO.Directory.Exists(Me.m_checkSumFolder) Then
                    ' Any existing folder with the same path is deleted recursively, along with
                    ' its contents, before being recreated.
                    IO.Directory.Delete(Me.m_checkSumFolder, True)
                End If
                IO.Directory.CreateDirectory(Me.m_checkSumFolder)
                HtmlHelperInitialize = taskRunner.CreateTaskActivityPersistance(Me.m_checkSumFolder)
                Me.cmdEndTask.Enabled = True
            Catch ex As Exception
                HtmlHelperInitialize = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.CreateActivity, ex.Message)
            End Try

            Return HtmlHelperInitialize
        End Function
#End Region

#Region " RunHTMLStatus "

        Private Sub RunHTMLStatus()
            ' The default of Completed stands if CreateExportActivity fails or validation throws.
            m_checkSumresult = RunTaskResult.Completed

            Try
                ' Invoke returns Object, so CBool converts the Boolean result of
                ' CreateExportActivity.
                If CBool(Me.Invoke(New Func(Of Boolean)(AddressOf Me.CreateExportActivity))) Then
                    Me.m_checkSumresult = Me.taskRunner.ValidateTaskSettings(CType(Me.objTaskData, AppEnvironmentHost.ConfigurationSource))
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.RunHtmlStatusText, m_checkSumresult.ToString())
                End If

                ' Any result not listed here leaves m_errorMessage at its previous value, for
                ' example the Starting text set in StartTask.
                Select Case m_checkSumresult
                    Case RunTaskResult.Canceled
                        m_errorMessage = UiText.UserCanceledScan
                    Case RunTaskResult.Completed
                        m_errorMessage = UiText.UserCompletedScan
                    Case RunTaskResult.Error
                        m_errorMessage = UiText.CompletedWithErrors
                    Case RunTaskResult.FailedBeforeStart
                        m_errorMessage = UiText.UserCanceled
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.RunHtmlStatusText, ex.Message)
            Finally
                ' The Finally block also runs when OnClosing aborts the thread. It logs the final
                ' message, closes persistence and closes the form.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.HTMLEXPORTER, UiText.RunHtmlStatusText, m_errorMessage)
                SetFinalResult(m_errorMessage, True)
                Me.taskRunner.CloseTaskActivityPersistance()
                ' Closing goes through the UI thread with DialogResult OK, so OnClosing does not
                ' prompt.
                Me.Invoke(Me.m_MoverInvoke)
            End Try
        End Sub

#End Region

        Private Sub CloseWithSuccess()
            ' Setting OK before Close makes OnClosing take its first branch.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub CloseTaskForm(ByVal sender As Object, ByVal e As System.EventArgs)
            ' This does the same as CloseWithSuccess but has an EventHandler signature, so
            ' OnClosing can invoke it.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub m_taskRunner_ProcessEnds(ByVal bValue As Boolean)
            Me.cmdEndTask.Enabled = bValue
        End Sub

#End Region


        Public Sub SetFinalResult(ByVal resStr As String, Optional ByVal completed As Boolean = False)
            ' The completion time is stamped on each call, so it reflects the last status set.
            Me.m_checkSumExecuteStartTime = DateTime.Now

            ' Enhance Log Details after Completion
            ' Set String Local Information
            Me.m_errorMessage = resStr

        End Sub

        ' Draw markers below Start and Stop
        Private Sub PaintStartStopControls(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
            ' The seven points outline a right-pointing chevron about 40 by 40 pixels in the
            ' panel's own coordinates.
            Dim myPoints(6) As Point
            myPoints(0) = New Point(0, 0)
            myPoints(1) = New Point(15, 15)
            myPoints(2) = New Point(15, 25)
            myPoints(3) = New Point(0, 40)
            myPoints(4) = New Point(25, 40)
            myPoints(5) = New Point(40, 20)
            myPoints(6) = New Point(25, 0)
            ' HighQuality smoothing anti-aliases the slanted edges of the fill and the outline.
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            e.Graphics.FillPolygon(Brushes.LightGray, myPoints)
            e.Graphics.DrawPolygon(Pens.Black, myPoints)
        End Sub

        Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
            ' This panel is drawn with the same chevron as Panel2.
            Dim myPoints(6) As Point
            myPoints(0) = New Point(0, 0)
            myPoints(1) = New Point(15, 15)
            myPoints(2) = New Point(15, 25)
            myPoints(3) = New Point(0, 40)
            myPoints(4) = New Point(25, 40)
            myPoints(5) = New Point(40, 20)
            myPoints(6) = New Point(25, 0)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            e.Graphics.FillPolygon(Brushes.LightGray, myPoints)
            e.Graphics.DrawPolygon(Pens.Black, myPoints)
        End Sub

        Private Sub Panel30_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel30.Paint
            ' This panel is drawn with the same chevron as Panel2 and Panel3.
            Dim myPoints(6) As Point
            myPoints(0) = New Point(0, 0)
            myPoints(1) = New Point(15, 15)
            myPoints(2) = New Point(15, 25)
            myPoints(3) = New Point(0, 40)
            myPoints(4) = New Point(25, 40)
            myPoints(5) = New Point(40, 20)
            myPoints(6) = New Point(25, 0)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            e.Graphics.FillPolygon(Brushes.LightGray, myPoints)
            e.Graphics.DrawPolygon(Pens.Black, myPoints)
        End Sub

        Private Sub ContainerPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ContainerPanel.Paint
            ' The rectangle starts at (10,10) with size W-10 by H-10, is shrunk by 10 in each
            ' direction, then inflated by 5 on every side. For a 200 by 100 panel this gives
            ' (5,5,190,90), a 5-pixel margin all round.
            Dim rect As New Rectangle(New Point(10, 10), New Size(Me.ContainerPanel.Width - 10, Me.ContainerPanel.Height - 10))
            rect.Width -= 10
            rect.Height -= 10
            rect.Inflate(5, 5)
            ControlPaint.DrawBorder3D(e.Graphics, rect, Border3DStyle.Etched)
        End Sub

        Private Sub TaskProgressForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Preparation starts as the active phase in orange and migration as pending in red.
            ' The cycle 1 and 2 progress events turn them green and orange.
            Me.PreparingPanel.BackColor = Color.Orange
            Me.PreparationLabel.ForeColor = Color.White
            Me.MigrationPanel.BackColor = Color.Red
            Me.MigrationLabel.ForeColor = Color.White
        End Sub

    End Class
End Namespace
