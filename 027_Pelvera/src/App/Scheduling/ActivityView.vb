' Provides a wizard page that runs a validation of the current task's settings and then shows the
' resulting activity log. Load takes the task settings from the navigator. For an existing task
' that has run before, it restores the last-run stamp and shows the view panel. It also makes sure
' the task log folder exists and reopens mapping files. The validate button runs RunTaskDialog and
' caches its name, type, times, duration and report in fields, which the view button later passes
' to ImportResultsForm. Save writes the log folder and the cached last-run time back into the
' settings.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports App2
Imports Contracts
Imports TaskWizard
Imports ActivityDialogs
Imports MappingWizard
Imports FileSystemUtilities

Namespace App.Scheduling
Partial Public Class ActivityView
    Inherits FormView
    Implements IActivityViewHost
    Implements IWizardViewTransition

    ''' <summary>
    ''' The constructor sets this, but Load replaces it with the navigator's settings, so the
    ''' constructor argument only matters until Load runs.
    ''' </summary>
    Dim _task As TaskSettings2
    Dim _taskName As String
    Dim _taskType As String
    ''' <summary>
    ''' Load overwrites this from the wizard object; while it is True, Load does not restore the
    ''' previous run stamp.
    ''' </summary>
    Dim _isNewTask As Boolean = True

    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings2)
        MyBase.New(viewName)
        _task = taskSettings
        InitializeComponent()
    End Sub

    Private Sub ValidateSettingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValidateSettingsButton.Click
        Dim validationView As New RunTaskDialog(_task)

        ' The panel stays hidden if PrepareValidation fails or the dialog is cancelled; it is
        ' shown again only after an OK result.
        ViewActivityPanel.Visible = False

        If validationView.PrepareValidation(CType(_task, ITaskSettings).TaskName, CType(_task, ITaskSettings).TaskType) Then

            If (validationView.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                Try

                    ViewActivityPanel.Visible = True
                    ' Any result other than Failed is shown with the success text.
                    If validationView.Result = RunTaskResult.Failed Then
                        StatusLabel.Text = FileUtil.GetStatusText(RunTaskResult.Failed)
                        StatusLabel.ForeColor = Color.Brown
                    Else
                        StatusLabel.Text = FileUtil.GetStatusText(RunTaskResult.Success)
                        StatusLabel.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    End If
                    _taskName = validationView._taskName
                    _taskType = validationView._taskType
                    ' Start and end times are kept as strings, and later code parses them back
                    ' with Date.TryParse.
                    _lastRunTime = CStr(validationView._startTime)
                    _lastEndTime = CStr(validationView._endTime)
                    ' For example, a start of 10:00:00 and an end of 10:01:30 give 1 minute 30
                    ' seconds, which the view button formats as 0 hours, 1 minute, 30 seconds.
                    _duration = validationView._endTime.Subtract(validationView._startTime)
                    ReportRTB = validationView.RTB1
                    ReportString = validationView._reportPath
                    Dim lastRunDT As Date = Date.Now
                    Date.TryParse(_lastRunTime, lastRunDT)
                    ' The start time is stored in the settings right away, so the label shows the
                    ' task's own stored form of it.
                    CType(_task, ITaskSettings).SetLastRunTime(_lastRunTime)
                    lastValidationLabel.Visible = True
                    LastRunTimeStamp.Visible = True
                    LastRunTimeStamp.Text = CType(_task, ITaskSettings).LastRunTime
                Catch ex As Exception
                    ' Failures are only logged; the panel was already made visible above, so it
                    ' stays shown.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Convert.ToString(Me.Name), Convert.ToString(My.Resources.can_not_view_validate_settings), ex.Message)
                End Try

            Else
                ViewActivityPanel.Visible = False
            End If
        End If

    End Sub
    Private Sub ViewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewButton.Click

        Dim actLogDetails As New TaskKey(_taskName, _taskType)
        ' Only the Hours, Minutes and Seconds parts of the duration are passed, so any whole-day
        ' part is not shown.
        Dim actLogDetailsExtension As New ActivityLogEntry(_taskName, _taskType, _lastRunTime, _lastEndTime, String.Format(My.Resources.ValidationDuration, _duration.Hours, _duration.Minutes, _duration.Seconds), ReportRTB, ReportString)
        Dim _fConfigPath As String = ""

        Dim actLogView As ImportResultsForm = New ImportResultsForm
        actLogView.TaskName = actLogDetailsExtension.TaskName
        actLogView.TaskType = actLogDetailsExtension.TaskType
        ' Picks the file the results form reads. Convert-back and mirror tasks use the destination
        ' output, update tasks use the update output, and other tasks use a mapping file chosen by
        ' SME_is_TFM. ContentFileName changes only when the candidate name is non-empty, and only
        ' the first two branches also set the sheet name.
        If CType(_task, ITaskSettings).TaskType = My.Resources.ConvertTypeBack OrElse CType(_task, ITaskSettings).TaskType = My.Resources.ConvertTypeMirror Then
            If FileUtilities.IsFileNameNotEmpty(_task.DestinationSite.OutputFileName) Then
                _task.ContentFileName = _task.DestinationSite.OutputFileName
                _task.ContentSheetName = _task.DestinationSite.OutputSheetName
            End If
        ElseIf CType(_task, ITaskSettings).TaskType = My.Resources.UpdateType Then
            If FileUtilities.IsFileNameNotEmpty(_task.UpdateInfo.OutputFileName) Then
                _task.ContentFileName = _task.UpdateInfo.OutputFileName
                _task.ContentSheetName = _task.UpdateInfo.OutputSheetName
            End If
        ElseIf CType(_task, ITaskSettings).SME_is_TFM Then
            _fConfigPath = CType(_task, ITaskSettings).TemplateMapping
            If FileUtilities.IsFileNameNotEmpty(_fConfigPath) Then
                _task.ContentFileName = _fConfigPath
            End If
        Else
            _fConfigPath = CType(_task, ITaskSettings).ItemTemplateMapping
            If FileUtilities.IsFileNameNotEmpty(_fConfigPath) Then
                _task.ContentFileName = _fConfigPath
            End If

        End If

        ' Runs after the content file is chosen and before the settings are handed to the form as
        ' its PagewiseReader.
        _task.CleanDocumentInstances()

        _task.SetItemsToImportMode(True)
        actLogView.PagewiseReader = _task
        actLogView.ItemsToImportMode = True
        ' Uses the same path format Load uses for ReportString: the log folder plus the task name.
        actLogView.ActivityLogPath = String.Format(My.Resources.ActivityLogFilePath, AppPaths.GetLogFolderPath(), _taskName)
        Dim lastRunDT As Date = Date.Now
        ' If _lastRunTime is missing or cannot be parsed, lastRun keeps the current time.
        Date.TryParse(_lastRunTime, lastRunDT)
        actLogView.lastRun = lastRunDT

        actLogView.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        actLogView.Dispose()

        CType(_task, ITaskSettings).SetLastRunTime(_lastRunTime)
        lastValidationLabel.Visible = True
        LastRunTimeStamp.Visible = True
        LastRunTimeStamp.Text = CType(_task, ITaskSettings).LastRunTime

    End Sub

    ''' <summary>
    ''' This has no Handles clause. Digits and control keys such as Backspace pass through; setting
    ''' Handled discards every other key.
    ''' </summary>
    Private Sub DepartmentId_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Allow only numeric value.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Shows the viewer modally, owned by this view, and disposes the dialog once it closes.
    ''' </summary>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As ITaskController, ByVal viewer As IActivityViewer) Implements IActivityViewHost.LoadActivityLogViewerDialog

        'Load the viewer and show it in a dialog.
        Dim dialog As New ActivityLogDialog(controller, viewer)
        dialog.Text = My.Resources.activity_log_viewer
        dialog.BannerText = My.Resources.activity_log_viewer_banner
        dialog.ShowDialog(Me)
        dialog.Dispose()
        dialog = Nothing

    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try

            ' If the navigator or parent form is not of the expected type, the cast throws and the
            ' catch below logs it.
            _task = CType(Me.Navigator, IWizardDialogViewNavigator).TaskSettings

            _isNewTask = CType(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask

            If Not (_task Is Nothing) Then
                ' Restores state only for an existing task with a recorded run time. The status
                ' text is blanked because only the time is restored.
                If _isNewTask = False And Not String.IsNullOrEmpty(CType(_task, ITaskSettings).LastRunTime) Then

                    lastValidationLabel.Visible = True
                    LastRunTimeStamp.Visible = True
                    LastRunTimeStamp.Text = CType(_task, ITaskSettings).LastRunTime
                    ViewActivityPanel.Visible = True
                    _taskName = CType(_task, ITaskSettings).TaskName
                    _taskType = CType(_task, ITaskSettings).TaskType
                    _lastRunTime = CType(_task, ITaskSettings).LastRunTime
                    ReportString = String.Format(My.Resources.ActivityLogFilePath, AppPaths.GetLogFolderPath(), _taskName)
                    StatusLabel.Text = ""

                End If

                ' CreateDirectory also creates any missing parent folders.
                If (Not (System.IO.Directory.Exists(CType(_task, ITaskSettings).TaskLogFolderPath))) Then
                    System.IO.Directory.CreateDirectory(CType(_task, ITaskSettings).TaskLogFolderPath)
                End If
                ' Convert-back and mirror tasks need their item template mapping reopened and its
                ' connection refreshed before use.
                If CType(_task, ITaskSettings).TaskType = My.Resources.ConvertTypeBack OrElse CType(_task, ITaskSettings).TaskType = My.Resources.ConvertTypeMirror Then
                    _task.ItemTemplateSite.OpenMappingFile(CType(_task, ITaskSettings).ItemTemplateMapping)
                    _task.ItemTemplateSite.RefreshConnection()
                End If
                ' For encrypted tasks, the related site is reopened from the template mapping.
                If _task.IsEncrypted Then
                    _task.RelatedSite.OpenMappingFile(CType(_task, ITaskSettings).TemplateMapping)
                    _task.RelatedSite.RefreshConnection()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Convert.ToString(Me.Name), Convert.ToString(My.Resources.can_not_load_detail), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every validation pass marks the view dirty before the base check runs.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        IsDirty = True
        Return MyBase.Validate()

    End Function

    ''' <summary>
    ''' Writes the cached _lastRunTime even if no run happened in this session; in that case it
    ''' holds whatever Load restored, or Nothing.
    ''' </summary>
    Public Overrides Sub Save()

        MyBase.Update()
        CType(_task, ITaskSettings).SetLogFolderPath(AppPaths.GetLogFolderPath())
        CType(_task, ITaskSettings).SetLastRunTime(_lastRunTime)

        IsDirty = False
    End Sub

    ''' <summary>
    ''' Holds the last start time as text, taken from CStr of the dialog's start time or from the
    ''' settings in Load.
    ''' </summary>
    Dim _lastRunTime As String
    Private _lastEndTime As String
    Private _duration As TimeSpan
    Private ReportRTB As Object
    Private ReportString As String

    Public Shadows ReadOnly Property SupportsBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view.
            Return (Me.Navigator.PreviousViewName <> [String].Empty)
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsCancel As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return (True)
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsFinish As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or always when the view is not hosted in a
            ' wizard dialog.
            Return (Me.Navigator.NextViewName = [String].Empty) Or (Not WizardForm.IsWizardDialog(Me.ParentForm))
        End Get
    End Property

    Public Shadows ReadOnly Property SupportsNext As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when a next view exists.
            Return (Me.Navigator.NextViewName <> [String].Empty)
        End Get
    End Property

    Public Shadows ReadOnly Property ValidateOnBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back skips Validate, so going back does not set IsDirty.
            Return False
        End Get
    End Property
End Class
End Namespace
