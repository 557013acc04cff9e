' Edits the move settings of a ContentSource and, in the client mode, also runs the move. The
' first constructor edits an existing ContentSource in place; OK writes the controls back into its
' MoveSettings and closes the form. The second constructor builds a new ContentSource; OK writes
' the settings and then starts DoMove on a worker thread. DoMove creates a ValidationResultStore,
' subscribes to its TaskEventSource, and calls MoveProcess on it. Progress events are marshalled
' back to the UI thread, and OnMoveCompleted re-enables the form and offers the activity log if
' one was written. settingsOnly, movingProcessor and moveActivityLogFilePath are the state that
' Load, OK, DoMove and OnMoveCompleted share.
Imports ActivityStore
Imports __nd696e69bc17857f94b8e2375
Imports __n4370ac6811d367845a9fd8b9
Imports TaskWizard
Imports Pelvera.DocKIT.Importing.ProcessManagement
Imports Pelvera.Windows.Application.Logging

Namespace SharePointConnection
Public Class MoveFilesForm

    ''' <summary>
    ''' Because eventSource is declared WithEvents, assigning it detaches the Handles methods below
    ''' from the old source and attaches them to the new one.
    ''' </summary>
    Public WriteOnly Property TaskRunnerEventSource() As TaskEventSource
        Set(ByVal value As TaskEventSource)
            eventSource = value
        End Set
    End Property
    ''' <summary>
    ''' These delegate types are passed to Control.Invoke so that code started on the move thread
    ''' runs on the form's UI thread.
    ''' </summary>
    Private Delegate Sub CompletionCallback()
    Private Delegate Sub CheckSumCallback(ByVal checkSumSet As System.Data.DataSet)
    Private Delegate Sub ProgressStyleCallback(ByVal style As System.Windows.Forms.ProgressBarStyle)
    Private Delegate Sub EnabledCallback(ByVal bEnabled As Boolean)
    Private Delegate Sub StatusUpdateCallback(ByVal sender As Object, ByVal statusInfo As TaskStatusInfo)
    ''' <summary>
    ''' Holds the scriptId from the client-move constructor and prefixes both the ContentSource name
    ''' and the log name passed to MoveProcess; it stays Nothing in settings-only mode.
    ''' </summary>
    Private moveLogfile As String
    Private settingsOnly As Boolean
    ''' <summary>
    ''' Filled in by DoMove once a move ends; while it is empty, File.Exists returns False, so the
    ''' activity log button stays hidden.
    ''' </summary>
    Private moveActivityLogFilePath As String = String.Empty
    ''' <summary>
    ''' Built once so that DoMove's Finally block can hand OnMoveCompleted to the UI thread with
    ''' Invoke.
    ''' </summary>
    Private moveCompletedCallback As CompletionCallback = New CompletionCallback(AddressOf OnMoveCompleted)
    Private setControlStatusCallback As EnabledCallback = New EnabledCallback(AddressOf SetControlStatus)
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' 
    ''' <remarks></remarks>
    Public Sub New(ByVal aboutToMoveProcessor As ContentSource)
        MyBase.New()
        ' In settings-only mode, changes go straight into the caller's ContentSource and OK closes
        ' the form without moving anything.
        settingsOnly = True
        movingProcessor = aboutToMoveProcessor
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeControls()
    End Sub

    Public Sub New(ByVal prodId As String, ByVal mnemonic As String, ByVal scriptId As String)
        MyBase.New()
        settingsOnly = False
        moveLogfile = scriptId
        ' The third argument is scriptId joined with a UiText suffix.
        movingProcessor = New ContentSource(prodId, mnemonic, String.Concat(moveLogfile, UiText.dsb()))
        ' Defaulting to MoveFilesNoWarnings makes MoveForm_Load check that radio button when the
        ' form opens.
        movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveFilesNoWarnings
        InitializeComponent()
        InitializeClientMoveControls()
    End Sub

    Private Sub FolderBrowserButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click
        ' Seeds the dialog with the typed path so that browsing starts from the current target.
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        If MoveFolderBrowserDialog.ShowDialog = DialogResult.OK Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' Starts as settingsOnly, so Finally closes only the settings-only form; the client form
        ' must stay open to show progress.
        Dim performMove As Boolean = settingsOnly
        Try
            ' When none of these three is checked, as with optDoNotMove, MoveOptions keeps its
            ' previous value and the Else branch below clears the location fields.
            If optMoveFilesNoWarnings.Checked Then
                movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveFilesNoWarnings
            ElseIf optMoveFilesIncludeWarnings.Checked Then
                movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveFilesIncludeWarnings
            ElseIf optMoveAllFiles.Checked Then
                movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveAllFiles
            End If

            If optMoveFilesNoWarnings.Checked Or optMoveFilesIncludeWarnings.Checked Or optMoveAllFiles.Checked Then

                ' IsMoveLocationValid can tick CreateUnavailableFoldersCheckBox when the user
                ' answers Yes, so the checkbox must be read only after validation.
                If IsMoveLocationValid() Then
                    movingProcessor.MoveSettings.MoveUnavailableFolders = CreateUnavailableFoldersCheckBox.Checked
                    movingProcessor.MoveSettings.MoveLocation = txtTargetLocation.Text
                Else
                    ' Exit Sub still runs the Finally block; clearing performMove first keeps the
                    ' form open so the user can correct the path.
                    performMove = False
                    Exit Sub
                End If

                movingProcessor.MoveSettings.DeleteDestinationFile = DeleteTheFileAlreadyExistsCheckbox.Checked
                movingProcessor.MoveSettings.ShouldCreateNewFolderForEachMove = CreateCurrentTimeStampFolderCheckbox.Checked
            Else
                movingProcessor.MoveSettings.MoveLocation = String.Empty
                movingProcessor.MoveSettings.MoveUnavailableFolders = False
                movingProcessor.MoveSettings.DeleteDestinationFile = False
                movingProcessor.MoveSettings.MoveFile = False
            End If

            ' Disabling btnCancel through SwitchUserInterfaceControls also makes
            ' MoveForm_FormClosing refuse to close the form until OnMoveCompleted enables it
            ' again.
            If Not settingsOnly Then
                Me.Height = 352
                Me.MoveProgress.Visible = True
                Me.ActionLabel.Visible = True
                Me.OKButton.Visible = False
                Me.OpenActivityLogButton.Visible = False
                SwitchUserInterfaceControls(False)
                Dim oMoveThread As New Threading.Thread(AddressOf DoMove)
                oMoveThread.Start()
            End If

        Catch ex As Exception
            ' The error is only logged; in settings-only mode, Finally still closes the form.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.drz(), UiText.dsa(), ex.Message)
        Finally
            If performMove Then
                Me.Close()
            End If
        End Try
    End Sub

    Private Function IsMoveLocationValid() As Boolean
        Try
            ' Accepts only text that is already a full path. "C:\Moves" equals its own GetFullPath
            ' and passes; "Moves" expands to a path under the current directory, so the compare
            ' fails and the warning at 144 leads to False at 149.
            Dim path As String = System.IO.Path.GetFullPath(txtTargetLocation.Text.Trim)

            If String.Compare(txtTargetLocation.Text.Trim, path, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then

                ' The folder is missing and will not be auto-created. In settings-only mode the
                ' user chooses: Yes turns on auto-create, No accepts the missing folder, Cancel
                ' rejects the path. In client mode the path is refused outright.
                If Not System.IO.Directory.Exists(txtTargetLocation.Text) AndAlso _
                    CreateUnavailableFoldersCheckBox.Checked = False Then
                    If settingsOnly Then

                    Dim serviceAns As DialogResult = MessageBox.Show(UiText.drw(), Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                    Select Case serviceAns
                        Case DialogResult.Yes
                            CreateUnavailableFoldersCheckBox.Checked = True
                            Return True
                        Case DialogResult.No
                            Return True
                        Case DialogResult.Cancel
                            Return False
                        Case Else
                            Return True
                    End Select
                    Else
                        MessageBox.Show(UiText.drx(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                Else
                    Return True
                End If
            Else
                MessageBox.Show(Me.txtTargetLocation.Text & UiText.dry(), UiText.dcy(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' GetFullPath throws on empty or malformed paths; the message includes the typed text
            ' and the function falls through to return False.
            MessageBox.Show(Me.txtTargetLocation.Text & UiText.cup() & ex.Message, UiText.dcy(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return False
    End Function

    Private Sub MoveForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Tied to btnCancel so that the window cannot be closed by any route while a move has the
        ' controls disabled.
        e.Cancel = Not btnCancel.Enabled
    End Sub

    Private Sub MoveForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtTargetLocation.Text = CredentialLookup.DefaultLocation()
        ' Checking a radio button here raises its CheckedChanged handler, which sets whether the
        ' option controls are enabled; if MoveOptions matches none of the three, no button is
        ' checked here.
        If movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveFilesNoWarnings Then
            optMoveFilesNoWarnings.Checked = True
        ElseIf movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveFilesIncludeWarnings Then
            optMoveFilesIncludeWarnings.Checked = True
        ElseIf movingProcessor.MoveSettings.MoveOptions = FileMoveConstants.MoveOptions.MoveAllFiles Then
            optMoveAllFiles.Checked = True
        End If

        ' Replaces the default location set at 157 with the stored MoveLocation.
        txtTargetLocation.Text = movingProcessor.MoveSettings.MoveLocation

        If movingProcessor.MoveSettings.MoveUnavailableFolders = True Then
            CreateUnavailableFoldersCheckBox.Checked = True
        Else
            CreateUnavailableFoldersCheckBox.Checked = False
        End If

        If movingProcessor.MoveSettings.ShouldCreateNewFolderForEachMove Then
            CreateCurrentTimeStampFolderCheckbox.Checked = True
        Else
            CreateCurrentTimeStampFolderCheckbox.Checked = False
        End If

        If movingProcessor.MoveSettings.DeleteDestinationFile Then
            DeleteTheFileAlreadyExistsCheckbox.Checked = True
        Else
            DeleteTheFileAlreadyExistsCheckbox.Checked = False
        End If
    End Sub

    Private Sub MoveForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If movingProcessor IsNot Nothing Then
            ' Casts to ConfigurationSource to read SourceType; for the matching type the user is
            ' told, and setting DialogResult closes a form shown with ShowDialog.
            If CType(movingProcessor, ConfigurationSource).SourceType = UiText.dch() Then
                MessageBox.Show(UiText.dru(), UiText.drv(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to lock the inputs while DoMove runs and to unlock them afterwards; the timestamp and
    ''' delete checkboxes are left as they are.
    ''' </summary>
    Private Sub SwitchUserInterfaceControls(ByVal bEnabled As Boolean)
        Me.FileOptionsLabel.Enabled = bEnabled
        Me.optMoveAllFiles.Enabled = bEnabled
        Me.optMoveFilesIncludeWarnings.Enabled = bEnabled
        Me.optMoveFilesNoWarnings.Enabled = bEnabled
        Me.lblTarget.Enabled = bEnabled
        Me.txtTargetLocation.Enabled = bEnabled
        Me.FolderBrowserButton.Enabled = bEnabled
        Me.CreateUnavailableFoldersCheckBox.Enabled = bEnabled
        Me.btnCancel.Enabled = bEnabled
    End Sub
    ''' <summary>
    ''' Called when optDoNotMove changes, so no target or file options can be edited while nothing
    ''' is to be moved.
    ''' </summary>
    Private Sub DisableControlsToModifyOptions()
        Me.lblTarget.Enabled = False
        Me.txtTargetLocation.Enabled = False
        Me.FolderBrowserButton.Enabled = False
        Me.CreateUnavailableFoldersCheckBox.Enabled = False
        Me.CreateCurrentTimeStampFolderCheckbox.Enabled = False
        Me.DeleteTheFileAlreadyExistsCheckbox.Enabled = False
    End Sub

    Private Sub EnableControlsToModifyOptions()
        Me.lblTarget.Enabled = True
        Me.txtTargetLocation.Enabled = True
        Me.FolderBrowserButton.Enabled = True
        Me.CreateUnavailableFoldersCheckBox.Enabled = True
        Me.CreateCurrentTimeStampFolderCheckbox.Enabled = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Enabled = True
    End Sub
    ''' <summary>
    ''' Settings-only layout: the optDoNotMove option is shown, and the progress controls and the
    ''' delete checkbox are hidden.
    ''' </summary>
    Private Sub InitializeControls()
        Me.Height = 325
        Me.Text = UiText.drt()
        Me.OKButton.Text = UiText.cxo()
        Me.btnCancel.Text = UiText.cxm()
        Me.ActionLabel.Visible = False
        Me.MoveProgress.Visible = False
        Me.optDoNotMove.Visible = True
        Me.OpenActivityLogButton.Visible = False
        Me.DeleteTheFileAlreadyExistsCheckbox.Visible = False
    End Sub
    ''' <summary>
    ''' Modify Form to handle the client move mode
    ''' </summary>
    Private Sub InitializeClientMoveControls()
        ' Client-move layout: the timestamp-folder checkbox is hidden, and the OK and Cancel
        ' captions differ from the settings-only layout.
        Me.Height = 308
        Me.OKButton.Text = UiText.dbu()
        Me.btnCancel.Text = UiText.czl()
        Me.ActionLabel.Visible = False
        Me.MoveProgress.Visible = False
        Me.CreateCurrentTimeStampFolderCheckbox.Visible = False
        Me.TitleLabel.Text = UiText.drs()
    End Sub
    Private Sub optDoNotMove_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDoNotMove.CheckedChanged
        Me.DisableControlsToModifyOptions()
    End Sub

    Private Sub optMoveFilesNoWarnings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMoveFilesNoWarnings.CheckedChanged
        Me.EnableControlsToModifyOptions()
    End Sub

    Private Sub optMoveFilesIncludeWarnings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMoveFilesIncludeWarnings.CheckedChanged
        Me.EnableControlsToModifyOptions()
    End Sub

    Private Sub optMoveAllFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMoveAllFiles.CheckedChanged
        Me.EnableControlsToModifyOptions()
    End Sub

#Region "Controls for Task Runner"

    ''' <summary>
    ''' Event Source to publish progress details of the move process.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Private WithEvents eventSource As TaskEventSource

    ''' <summary>
    ''' This method gets called once the move process starts.
    ''' This method makes the ProgressBar control turn to indeterminate state.
    ''' 
    ''' ProgressBar control goes back to Block style once the process completes
    ''' execution.
    ''' </summary>
    ''' <param name="sender">The Object on which the event was raised.</param>
    ''' <param name="started">
    ''' True when the process starts execution.
    ''' 
    ''' False when the process completes execution.
    ''' </param>
    Private Sub taskRunner_OnTaskStatus(ByVal sender As Object, ByVal started As Boolean) Handles eventSource.OnTaskStatus
        ' The event arrives on the move thread, so the style change is run on the progress bar's
        ' own thread.
        If started Then
            Me.MoveProgress.Invoke(New ProgressStyleCallback(AddressOf SetProgressBarStyle), ProgressBarStyle.Marquee)
        Else
            Me.MoveProgress.Invoke(New ProgressStyleCallback(AddressOf SetProgressBarStyle), ProgressBarStyle.Blocks)
        End If
    End Sub

    ''' <summary>
    ''' Updates the status message label with the string passed by
    ''' the running process.
    ''' </summary>
    ''' <param name="sender">The Object on which the event was raised.</param>
    ''' <param name="statusInfo">
    ''' The object which holds the update message and
    ''' the current progress value.
    ''' </param>
    ''' <remarks></remarks>
    Private Sub eventSource_OnTaskStatusUpdate(ByVal sender As Object, ByVal statusInfo As TaskStatusInfo) Handles eventSource.OnTaskStatusUpdate
        ' Called from the move thread, the method re-invokes itself synchronously on the UI
        ' thread; the second call then takes the normal path below.
        If Me.InvokeRequired Then
            Me.Invoke(New StatusUpdateCallback(AddressOf eventSource_OnTaskStatusUpdate), sender, statusInfo)
            Return
        End If
        Try
            ActionLabel.Text = statusInfo.Message


            ' The empty Catch discards errors here, such as a ProgressValue outside the bar's
            ' Minimum to Maximum range.
            MoveProgress.Value = statusInfo.ProgressValue
        Catch
        End Try

    End Sub

    Private Sub eventSource_OnTaskUserInterfaceResponsibility(ByVal sender As Object, ByVal userInterfaceResponsibility As Boolean) Handles eventSource.OnTaskUserInterfaceResponsibility

    End Sub

#End Region

    ''' <summary>
    ''' This method runs in a separate thread. In this method, the process
    ''' which performs the actual move is invoked.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoMove()

        ' Runs on the worker thread started by OKButton_Click, so it must not touch controls
        ' directly.
        Dim printProcessor As MoveProcessor = Nothing

        Dim remoteProcessor As TaskRunner = Nothing

        ' -1 matches neither named result, so a failure before MoveProcess returns leads to the
        ' blank final status below.
        Dim processResult As MoveProcessResult = CType(-1, MoveProcessResult)

        Dim connectionDetailMessage As String = ""

        Try
            remoteProcessor = New ValidationResultStore(movingProcessor)

            ' Assigned before MoveProcess runs so that the status handlers receive every event
            ' raised during the move.
            Me.eventSource = remoteProcessor.TaskRunnerEventSource

            ' A ValidationResultStore that is not a MoveProcessor throws InvalidCastException
            ' here, which the Catch logs.
            printProcessor = DirectCast(CObj(remoteProcessor), MoveProcessor)

            processResult = printProcessor.MoveProcess(String.Concat(moveLogfile, UiText.drn()))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dro(), UiText.drp(), ex.Message)
        Finally
            If Not printProcessor Is Nothing Then
                ' Read even when the move threw, as long as the cast succeeded, so a partial
                ' activity log can still be offered.
                moveActivityLogFilePath = printProcessor.MoveActivityLogFile
            End If
        End Try


        Try
            If processResult = MoveProcessResult.DocumentsWereMoved Then
                ' Each outcome sends a final status at progress 100: a message for documents
                ' moved, another for none moved, and an empty one otherwise.
                Me.eventSource.UpdateStatus(UiText.cul(), String.Empty, String.Empty, 100, 0, "", "", "", "")
            ElseIf processResult = MoveProcessResult.NoDocumentsWereMoved Then
                Me.eventSource.UpdateStatus(UiText.drq(), String.Empty, String.Empty, 100, 0, "", "", "", "")
            Else
                Me.eventSource.UpdateStatus("", String.Empty, String.Empty, 100, 0, "", "", "", "")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.dro(), UiText.drr(), ex.Message)
        Finally
            ' Invoke blocks this thread until OnMoveCompleted has run on the UI thread, and being
            ' in Finally it runs however the move ended.
            Me.Invoke(moveCompletedCallback, Nothing)
        End Try
    End Sub


    Private Sub OnMoveCompleted()
        OKButton.Visible = True
        MoveProgress.Visible = False
        ' The log button appears only if the move produced a file at the recorded path.
        OpenActivityLogButton.Visible = System.IO.File.Exists(moveActivityLogFilePath)
        ' Re-enabling btnCancel here is also what lets the form close again.
        SwitchUserInterfaceControls(True)
    End Sub

    Private Sub ActivityLogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SetControlStatus(ByVal bEnabled As Boolean)
    End Sub

    Private Sub SetProgressBarStyle(ByVal style As System.Windows.Forms.ProgressBarStyle)
        MoveProgress.Style = style
    End Sub
    Private Sub OpenActivityLogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenActivityLogButton.Click
        Try
            If System.IO.File.Exists(moveActivityLogFilePath) Then
                ' Opens the log with the program associated with its file type; any failure is
                ' shown together with the quoted path.
                Diagnostics.Process.Start(moveActivityLogFilePath)
            End If
        Catch ex As Exception
            MessageBox.Show(UiText.drl() & Pelvera.Windows.Application.Text.StringFormat.Quotes(moveActivityLogFilePath) & UiText.drm() & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
