' Hosts one step of the export wizard, which runs an export task and then offers its activity log.
' The Run button opens a modal progress form built from the task settings. When that form closes
' with OK, the run's result, times and folders are copied into this view's fields. The View Log
' button becomes visible only after such a run, and it passes those saved values to the log viewer
' dialog. The navigation properties read the shared Navigator to decide which wizard buttons are
' available.
Namespace ExportWizard
Public Class TaskRunView
    Implements WizardViews.IWizardView, AppHost.IActivityLogNode


    ''' <summary>
    ''' These run details stay unset until a run finishes with OK, and View Log reads them
    ''' afterwards.
    ''' </summary>
    Private _taskName As String
    Private _startTime As String
    Private _endTime As String
    Private _elapsedTime As TimeSpan
    Private _resultMessage As String
    Private _sourceRoot As String
    Private _persistenceFolder As String

    ''' <summary>
    ''' Supplies TaskId and TaskHistoryId to both the progress form and the log objects.
    ''' </summary>
    Dim _taskSetting As Pelvera.XPlica.Exporting.Model.TaskSettings

    Public Sub New(ByVal culture As String, taskSetting As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(culture)
        ' The settings are stored before InitializeComponent runs.
        _taskSetting = taskSetting
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardView.SupportsBack
        Get
            ' An empty previous view name means this is the first page, so Back is off.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardView.SupportsFinish
        Get
            ' Finish and Next test the same name, so exactly one of them is offered.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardView.ValidateOnBack
        Get
            Return False
        End Get
    End Property



    Private Sub RunTask(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunButton.Click
        Dim progressForm As New ActivityLogExport.ExportProgressForm(_taskSetting)


        ' If Initialize returns False, no dialog is shown and the labels stay as they were.
        If progressForm.Initialize(_taskSetting.TaskId, _taskSetting.TaskHistoryId) Then
            If progressForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.ViewLogButton.Visible = True
                Me.ResultLabel.Visible = True
                ' A count mismatch shows brown warning text, and any other result shows the
                ' log-location text.
                If progressForm._taskResult = Pelvera.XPlica.RunTaskResult.CountMismatch Then
                    Me.ResultLabel.Text = "Source data is not matched."
                    Me.ResultLabel.ForeColor = Color.Brown
                Else
                    Me.ResultLabel.Text = "Activity Log is available at "
                End If
                Me._startTime = CStr(progressForm._startTime)
                Me._endTime = CStr(progressForm._endTime)
                Me._resultMessage = progressForm._resultMessage
                Me._taskName = progressForm._taskName
                Me._sourceRoot = progressForm._sourceRoot
                Me._persistenceFolder = progressForm._persistenceFolder
                ' Elapsed time is taken from the unconverted values, so a run from 10:00:00 to
                ' 10:01:30 gives 0 hours, 1 minute and 30 seconds.
                Me._elapsedTime = progressForm._endTime.Subtract(progressForm._startTime)
            Else
                ' Closing with anything but OK hides the log button, while ResultLabel keeps its
                ' previous state.
                Me.ViewLogButton.Visible = False
            End If
        End If

    End Sub

    Private Sub ViewTaskLog(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLogButton.Click
        Dim activityLogController As ActivityLogExport.ActivityLogEntry
        Dim logTableController As ActivityLogExport.ActivityLogReport2 = New ActivityLogExport.ActivityLogReport2(_taskSetting.TaskId, _taskSetting.TaskHistoryId)
        ' The elapsed time is passed as separate hours, minutes and seconds into the resource
        ' format string.
        activityLogController = New ActivityLogExport.ActivityLogEntry(_taskSetting.TaskId, _taskSetting.TaskHistoryId, _startTime, _endTime, String.Format(My.Resources.ElapsedTimeFormat, _elapsedTime.Hours, _elapsedTime.Minutes, _elapsedTime.Seconds), _resultMessage, _persistenceFolder)
        LoadActivityLogViewerDialog(activityLogController, logTableController)
    End Sub

    Public Sub LoadActivityLogViewerDialog(ByVal controller As AppHost.IActivityLogController, ByVal viewer As AppHost.IActivityLogViewer) Implements AppHost.IActivityLogNode.LoadActivityLogViewerDialog
        Dim logDialog As New MetadataViewer.TaskActivityForm(controller, viewer)
        ' The dialog is modal with this view as owner, and it is disposed once it closes.
        logDialog.ShowDialog(Me)
        logDialog.Dispose()
        logDialog = Nothing
    End Sub

End Class
End Namespace
