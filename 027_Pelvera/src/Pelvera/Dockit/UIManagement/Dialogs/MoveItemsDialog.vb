' Lets the user pick which source files to move (none, files without warnings, files with warnings
' too, or all files), a target folder and folder options, and writes these choices into a
' TaskSettings object. The wizard constructor edits the settings it is given and closes on OK. The
' toolbar constructor builds its own settings and, on OK, runs the move on a worker thread through
' a TaskRunner. The runner's events reach the form through Invoke, and DoneProcessing restores the
' controls when the move ends. While a move runs, Cancel is disabled, and FormClosing uses that
' state to refuse closing.
Option Strict On
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Importing.Model.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class MoveItemsDialog

    ''' <summary>
    ''' Holds the move options. The wizard constructor receives it from the caller, and the toolbar
    ''' constructor creates it. OKButton_Click writes the control values into it, and MoveProcess
    ''' hands it to the TaskRunner.
    ''' </summary>
    Private _taskSettings As Pelvera.Dockit.Importing.Model.TaskSettings
    ''' <summary>
    ''' Set only by the toolbar constructor and stays Nothing in wizard mode. MoveProcess, which
    ''' only runs in toolbar mode, builds the move log path from it.
    ''' </summary>
    Private _activityLogPath As String
    ''' <summary>
    ''' True for the wizard constructor. It decides whether OK closes the form or starts a move, and
    ''' whether a missing target folder can be accepted after a question.
    ''' </summary>
    Private _isDialogMode As Boolean
    ''' <summary>
    ''' Empty until MoveProcess reads the runner's log file path. DoneProcessing and
    ''' OpenActivityLogButton_Click use it.
    ''' </summary>
    Private _moveActivityLogFile As String = String.Empty

#Region " Constructor "
    ''' <summary>
    ''' Wizard mode: the layout shows the "do not move" option and hides the delete-existing-file
    ''' checkbox. OK only stores the choices.
    ''' </summary>
    Public Sub New(ByVal settings As Model.TaskSettings)
        MyBase.New()

        _isDialogMode = True
        _taskSettings = settings
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        LoadByClickingFromWizard()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Toolbar mode defaults to moving files without warnings, so MoveItemsDialog_Load checks
    ''' optMoveFilesNoWarnings unless the option is changed first.
    ''' </summary>
    Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal activityLogPath As String)
        MyBase.New()
        _isDialogMode = False
        _activityLogPath = activityLogPath
        _taskSettings = New Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType, _activityLogPath & STR.dzo())
        _taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveFilesWithoutWarnings
        InitializeComponent()
        LoadByClickingFromToolBar()
    End Sub

#End Region

#Region " Button Events "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FolderBrowserButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click
        ' Starts the browser at the typed path. If the browser is cancelled, the text box keeps
        ' its value.
        MoveFolderBrowserDialog.SelectedPath = txtTargetLocation.Text
        If (MoveFolderBrowserDialog.ShowDialog() = DialogResult.OK) Then
            txtTargetLocation.Text = MoveFolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Only wizard mode closes the form in the Finally block. In toolbar mode the form stays
        ' open to show progress.
        Dim isMovedFileExists As Boolean = _isDialogMode
        Try
            If (optMoveFilesNoWarnings.Checked) Then
                _taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveFilesWithoutWarnings
            ElseIf (optMoveFilesIncludeWarnings.Checked) Then
                _taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveFilesWithWarnings
            ElseIf (optMoveAllFiles.Checked) Then
                _taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveAllFiles
            End If


            ' When "do not move" (or no option) is selected, the target and all folder flags are
            ' cleared instead of read from the controls.
            If (optMoveFilesNoWarnings.Checked = True Or optMoveFilesIncludeWarnings.Checked = True Or optMoveAllFiles.Checked = True) Then
                If ValidateFolderPath() Then
                    _taskSettings.SourceMoveItem.CreateUnavailableFolders = CreateUnavailableFoldersCheckBox.Checked
                    _taskSettings.SourceMoveItem.TargetLocation = txtTargetLocation.Text
                Else
                    ' Cleared before Return because the Finally block still runs. This keeps the
                    ' form open so the user can correct the path.
                    isMovedFileExists = False
                    Return
                End If
                _taskSettings.SourceMoveItem.CreateTimeStampFolder = CreateCurrentTimeStampFolderCheckbox.Checked
                _taskSettings.SourceMoveItem.DeleteExistingFile = DeleteTheFileAlreadyExistsCheckbox.Checked
            Else
                _taskSettings.SourceMoveItem.TargetLocation = String.Empty
                _taskSettings.SourceMoveItem.CreateUnavailableFolders = False
                _taskSettings.SourceMoveItem.CreateTimeStampFolder = False
                _taskSettings.SourceMoveItem.DeleteExistingFile = False
            End If
            If Not _isDialogMode Then
                ' Grows the form from its toolbar height of 308 to make room for the progress bar
                ' and action label. DoneProcessing does not shrink it back.
                Me.Height = 352
                MoveProgress.Visible = True
                ActionLabel.Visible = True
                OKButton.Visible = False
                OpenActivityLogButton.Visible = False
                ' Disables Cancel, among other controls, so MoveItemsDialog_FormClosing blocks
                ' closing until DoneProcessing re-enables it.
                InvalidateControls(False)
                Dim moveThread As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MoveProcess))
                moveThread.Start()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR.akj(), _
            STR.akk(), ex.Message)
        Finally
            If isMovedFileExists Then
                Me.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the trimmed text is already a full, normalized path. For example,
    ''' "C:\Backup" passes, but "Backup" expands against the current directory and "C:\a\..\b"
    ''' becomes "C:\b", so both fail the case-insensitive comparison. Text that GetFullPath rejects,
    ''' such as empty text, throws, shows the error message and returns False.
    ''' </summary>
    Private Function ValidateFolderPath() As Boolean
        Try
            Dim directory As String = System.IO.Path.GetFullPath(txtTargetLocation.Text.Trim)
            Dim comp As Int32
            comp = String.Compare(txtTargetLocation.Text.Trim, directory, True, System.Globalization.CultureInfo.InvariantCulture)
            If (comp = 0) Then 'Path Valid
                ' A missing folder needs attention only when "create unavailable folders" is
                ' unchecked. An existing folder, or permission to create one, goes straight to
                ' Return True.
                If (Not System.IO.Directory.Exists(txtTargetLocation.Text) AndAlso Not CreateUnavailableFoldersCheckBox.Checked) Then
                    If _isDialogMode Then
                        Dim result As DialogResult = MessageBox.Show(STR.akg(), Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                        ' Yes turns on folder creation and accepts the path. No accepts the path
                        ' without it. Cancel rejects the path. Any other result falls through to
                        ' Return True.
                        If (result = System.Windows.Forms.DialogResult.Yes) Then
                            Me.CreateUnavailableFoldersCheckBox.Checked = True
                            Return True
                        ElseIf (result = System.Windows.Forms.DialogResult.No) Then
                            Return True
                        ElseIf (result = System.Windows.Forms.DialogResult.Cancel) Then
                            Return False
                        Else
                        End If
                    Else
                        ' The toolbar mode asks no question: a missing folder without folder
                        ' creation is always rejected.
                        MessageBox.Show(STR.akh(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If
                Return True
            Else
                MessageBox.Show(txtTargetLocation.Text & STR.aki(), STR.κ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch exception As Exception
            MessageBox.Show(txtTargetLocation.Text & STR.te() & exception.Message, STR.κ(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return False
    End Function

    Private Sub MoveItemsDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is disabled only while a move runs, so the form cannot be closed until
        ' DoneProcessing re-enables it.
        e.Cancel = Not Me.btnCancel.Enabled
    End Sub

#End Region

#Region " Form Events "

    Private Sub MoveItemsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtTargetLocation.Text = Pelvera.DMS.TaskManager.BackupFolderPath
        ' Checking a radio button raises its CheckedChanged handler, which enables or disables the
        ' target controls to match the stored option.
        If (Me._taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveFilesWithoutWarnings) Then
            optMoveFilesNoWarnings.Checked = True
        ElseIf (Me._taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveFilesWithWarnings) Then
            optMoveFilesIncludeWarnings.Checked = True
        ElseIf (Me._taskSettings.SourceMoveItem.MoveOption = Model.SourceMoveItem.MoveOptions.MoveAllFiles) Then
            optMoveAllFiles.Checked = True
        End If
        txtTargetLocation.Text = Me._taskSettings.SourceMoveItem.TargetLocation
        If (Me._taskSettings.SourceMoveItem.CreateUnavailableFolders = True) Then
            Me.CreateUnavailableFoldersCheckBox.Checked = True
        Else
            Me.CreateUnavailableFoldersCheckBox.Checked = False
        End If
        If (Me._taskSettings.SourceMoveItem.CreateTimeStampFolder = True) Then
            Me.CreateCurrentTimeStampFolderCheckbox.Checked = True
        Else
            Me.CreateCurrentTimeStampFolderCheckbox.Checked = False
        End If
        If (Me._taskSettings.SourceMoveItem.DeleteExistingFile = True) Then
            Me.DeleteTheFileAlreadyExistsCheckbox.Checked = True
        Else
            Me.DeleteTheFileAlreadyExistsCheckbox.Checked = False
        End If
    End Sub

    Private Sub MoveItemsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' For one task type, the form shows a message and sets DialogResult to Cancel, which
        ' closes the form when it is shown modally.
        If _taskSettings IsNot Nothing AndAlso _taskSettings.TaskType = STR.Ψ() Then
            MessageBox.Show(STR.ake(), STR.akf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Unlike DisableControls and EnableControls, this also toggles the option buttons and Cancel.
    ''' It leaves the timestamp and delete-existing-file checkboxes unchanged.
    ''' </summary>
    Private Sub InvalidateControls(ByVal enabledOption As Boolean)
        Me.FileOptionsLabel.Enabled = enabledOption
        Me.optMoveAllFiles.Enabled = enabledOption
        Me.optMoveFilesIncludeWarnings.Enabled = enabledOption
        Me.optMoveFilesNoWarnings.Enabled = enabledOption

        Me.lblTarget.Enabled = enabledOption
        Me.txtTargetLocation.Enabled = enabledOption
        Me.FolderBrowserButton.Enabled = enabledOption

        Me.CreateUnavailableFoldersCheckBox.Enabled = enabledOption
        Me.btnCancel.Enabled = enabledOption
    End Sub

    ''' <summary>
    ''' Used when "do not move" is chosen: no target or folder option applies.
    ''' </summary>
    Private Sub DisableControls()
        lblTarget.Enabled = False
        txtTargetLocation.Enabled = False
        FolderBrowserButton.Enabled = False
        CreateUnavailableFoldersCheckBox.Enabled = False
        CreateCurrentTimeStampFolderCheckbox.Enabled = False
        DeleteTheFileAlreadyExistsCheckbox.Enabled = False
    End Sub

    Private Sub EnableControls()
        lblTarget.Enabled = True
        txtTargetLocation.Enabled = True
        FolderBrowserButton.Enabled = True
        CreateUnavailableFoldersCheckBox.Enabled = True
        CreateCurrentTimeStampFolderCheckbox.Enabled = True
        DeleteTheFileAlreadyExistsCheckbox.Enabled = True
    End Sub

    Private Sub LoadByClickingFromWizard()
        Me.Height = 325
        Me.Text = STR.akd()
        OKButton.Text = STR.ќ()
        btnCancel.Text = STR.Ё()
        ActionLabel.Visible = False
        MoveProgress.Visible = False
        optDoNotMove.Visible = True
        OpenActivityLogButton.Visible = False
        DeleteTheFileAlreadyExistsCheckbox.Visible = False
    End Sub

    Private Sub LoadByClickingFromToolBar()
        Me.Height = 308
        OKButton.Text = STR.ajs()
        btnCancel.Text = STR.nq()
        ActionLabel.Visible = False
        MoveProgress.Visible = False
        CreateCurrentTimeStampFolderCheckbox.Visible = False
        TitleLabel.Text = STR.akc()
    End Sub

#End Region

#Region " Radio Button Events "

    Private Sub optDoNotMove_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDoNotMove.CheckedChanged
        DisableControls()
    End Sub

    Private Sub optMoveExcludeWarningFiles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMoveFilesNoWarnings.CheckedChanged
        EnableControls()
    End Sub

    Private Sub optIncludeWarningFiles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMoveFilesIncludeWarnings.CheckedChanged
        EnableControls()
    End Sub

    Private Sub optMoveAllFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMoveAllFiles.CheckedChanged
        EnableControls()
    End Sub

#End Region

#Region " Progress Control Events "

    Private Delegate Sub UpdateCheckSumCallBack(ByVal checkSumSet As DataSet)
    Private Delegate Sub DoneProcessingEventHandler()

    Private doneMoveProcess As New DoneProcessingEventHandler(AddressOf DoneProcessing)
    Private enableEndTask As New EnableEndTaskCallBack(AddressOf EnableEndTaskButton)
    Private Delegate Sub EnableEndTaskCallBack(ByVal bEnabled As Boolean)
    Private Delegate Sub ChangeProgressBarStyleCallBack(ByVal style As System.Windows.Forms.ProgressBarStyle)
    Private Delegate Sub StatusUpdateCallBack(ByVal sender As Object, ByVal e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs)

    ''' <summary>
    ''' Assigning the WithEvents field detaches the Handles handlers below from the previous source
    ''' and attaches them to this one. MoveProcess replaces it with the runner's own source.
    ''' </summary>
    Public WriteOnly Property TaskRunnerEventSource() As Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource
        Set(ByVal Value As Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource)
            eventSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Always goes through Invoke, so it can be raised from any thread. The worker waits until the
    ''' progress bar style has changed.
    ''' </summary>
    Private Sub eventSource_TaskRunnerMarquee(ByVal sender As Object, ByVal marquee As Boolean) Handles eventSource.TaskRunnerMarquee
        If marquee Then
            MoveProgress.Invoke(New ChangeProgressBarStyleCallBack(AddressOf ChangeProgressBarStyle), New Object() {ProgressBarStyle.Marquee})
        Else
            MoveProgress.Invoke(New ChangeProgressBarStyleCallBack(AddressOf ChangeProgressBarStyle), New Object() {ProgressBarStyle.Blocks})
        End If
    End Sub

    Private Sub eventSource_TaskRunnerStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs) Handles eventSource.TaskRunnerStatusUpdate
        Try
            ' Raised from the move thread, so the update is marshalled to the form's thread.
            If Me.InvokeRequired Then
                ' Calls this same handler again on the form's thread, where InvokeRequired is
                ' False. That second call does the update.
                Me.Invoke(New StatusUpdateCallBack(AddressOf eventSource_TaskRunnerStatusUpdate), New Object() {sender, e})
                Return
            End If
            ActionLabel.Text = e.ActionName
            MoveProgress.Value = e.OverallPercentageCompleted
        Catch exception As Exception
        End Try
    End Sub

    Private Sub eventSource_TaskRunnerCancel(ByVal sender As Object, ByVal canAllowCancel As Boolean) Handles eventSource.TaskRunnerCancel
        'Do nothing
    End Sub

    ''' <summary>
    ''' Runs on the worker thread started by OKButton_Click.
    ''' </summary>
    Private Sub MoveProcess()
        Dim ieModule As Pelvera.DocKIT.ITaskRunner = Nothing
        Dim moveProcessInstance As Dockit.Importing.ProcessManagement.IMoveFile = Nothing
        ' -1 matches neither Terminated nor Complete. If the runner cannot be built or the move
        ' throws, the final update below carries an empty action name.
        Dim result As Dockit.Importing.ProcessManagement.MoveProcessResult = CType(-1, Dockit.Importing.ProcessManagement.MoveProcessResult)
        Try
            ieModule = New Dockit.Importing.ProcessManagement.TaskRunner(_taskSettings)

            ' Subscribes to the runner's events before the move starts, so status and marquee
            ' events raised during MoveProcess reach the handlers.
            eventSource = ieModule.TaskRunnerEventSource
            ' Requires TaskRunner to implement IMoveFile. Otherwise the InvalidCastException is
            ' logged and the result stays -1.
            moveProcessInstance = DirectCast(ieModule, Dockit.Importing.ProcessManagement.IMoveFile)
            result = moveProcessInstance.MoveProcess(_activityLogPath & STR.π())
        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR.ajy(), _
             STR.ajz(), exception.Message)
        Finally
            If moveProcessInstance IsNot Nothing Then
                ' Reads the log path even after a failure, so DoneProcessing can still offer the
                ' log when one was written.
                _moveActivityLogFile = moveProcessInstance.MoveActivityLogFile
            End If
        End Try

        Try
            If result = Dockit.Importing.ProcessManagement.MoveProcessResult.Terminated Then
                ' Sends a final 100 percent update whose action text depends on how the move
                ' ended. It is marshalled like any other status event.
                eventSource.OnTaskRunnerStatusUpdate(STR.agw(), String.Empty, String.Empty, 100, 0, "", "", "", "")
            ElseIf result = Dockit.Importing.ProcessManagement.MoveProcessResult.Complete Then
                eventSource.OnTaskRunnerStatusUpdate(STR.aka(), String.Empty, String.Empty, 100, 0, "", "", "", "")
            Else
                eventSource.OnTaskRunnerStatusUpdate("", String.Empty, String.Empty, 100, 0, "", "", "", "")
            End If
        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR.ajy(), _
            STR.akb(), exception.Message)
        Finally
            ' Runs DoneProcessing on the form's thread, whether or not the move or the final
            ' update threw.
            Me.Invoke(doneMoveProcess)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the toolbar layout after a move. The action label stays visible with the last
    ''' status, and the log button appears only if the log file exists.
    ''' </summary>
    Private Sub DoneProcessing()
        OKButton.Visible = True
        MoveProgress.Visible = False
        OpenActivityLogButton.Visible = Pelvera.Dockit.Importing.Model.IO.File.Exists(_moveActivityLogFile)
        InvalidateControls(True)
    End Sub

    Private Sub CloseMe(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EnableEndTaskButton(ByVal bEnabled As Boolean)
        'Do nothing
    End Sub

    Private Sub ChangeProgressBarStyle(ByVal style As System.Windows.Forms.ProgressBarStyle)
        MoveProgress.Style = style
    End Sub
#End Region

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses follow whichever source is assigned through
    ''' TaskRunnerEventSource or by MoveProcess.
    ''' </summary>
    Private WithEvents eventSource As Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource

    Private Sub OpenActivityLogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenActivityLogButton.Click
        Try
            If System.IO.File.Exists(_moveActivityLogFile) Then
                ' Starting a process with a file path opens it in the program associated with its
                ' type. Any failure is reported with the quoted path.
                Process.Start(_moveActivityLogFile)
            End If
        Catch exception As Exception
            MessageBox.Show(STR.ajw() & StringFormat.Quotes(_moveActivityLogFile) & STR.ajx() & exception.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
