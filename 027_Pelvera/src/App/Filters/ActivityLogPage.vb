' Wizard page that prepares activity-log and email settings, runs a validation task and shows its
' activity log. UpdateView takes the wizard's task settings into taskSettings, which every later
' handler reads and Update writes back through. The validate button runs the task in a progress
' form and copies its results into the private fields. The view button then packs those fields
' into a log item and opens the viewer dialog, so it shows data only after a validation run that
' ended with OK.
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.UIManagement.Resources
Imports Pelvera.DocKIT.DAL
Imports Pelvera.DocKIT

Namespace App.Filters
Partial Public Class ActivityLogPage
    Implements AppEnvironmentHost.IActivityLogEntry

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


#Region " Methods "
    ''' <summary>
    ''' The caller's controller and viewer go straight to the dialog; caption and banner come from
    ''' shared resource strings.
    ''' </summary>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As AppEnvironmentHost.IActivityLogController, ByVal viewer As AppEnvironmentHost.IActivityLogViewer) Implements AppEnvironmentHost.IActivityLogEntry.LoadActivityLogViewerDialog
        Dim dlg As New SharePointConnection.ActivityLogDialog(controller, viewer)
        dlg.Text = Pelvera.DocKIT.UIManagement.Resources.Caption.ACTIVITYLOGDIALOGCAPTIONS
        dlg.BannerText = Pelvera.DocKIT.UIManagement.Resources.Messages.ACTIVITYLOG
        dlg.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' explicitly.
        dlg.Dispose()
        dlg = Nothing
    End Sub
#End Region


#Region "Private Fields"

    Private taskSettings As DocKITTasksettings
    Private activityLogFile As String
    Private activityLogFormat As String
    Private startTimeText As String
    Private endTimeText As String
    Private elapsedTime As TimeSpan
    Private outputPath As String
    Private resultMessage As String
#End Region

#Region "Control Overrides"
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' A wizard that is not an ImportWizard makes the cast throw; the Catch below logs the
            ' message and leaves the page as it is.
            taskSettings = CType(Wizard, ImportModel.ImportWizard).Tasksettings

            If Not taskSettings Is Nothing Then
                ' The log folder must exist before the settings below are initialized or a task
                ' writes into it.
                If Not Directory.Exists(taskSettings.ActivityLogPath) Then
                    Directory.CreateDirectory(taskSettings.ActivityLogPath)
                End If

                ' The log settings are set up only when the activity log level equals the
                ' error-logs constant.
                If taskSettings.ActivityLogLevel = Resources.LOG_LEVEL_ERROR_LOGS Then
                    taskSettings.Logsettings.SetLogLevel(taskSettings.LogLevel)
                    taskSettings.Logsettings.Initialize()
                End If

                ' Email settings get the action for source documents only when files are to be
                ' processed.
                If taskSettings.DoProcessFiles Then
                    taskSettings.Emailsettings.AssignAction(taskSettings.ActionOnSourceDocument)
                    taskSettings.Emailsettings.Initialize()
                End If

            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("EmailActivityLogOptions", "", ex.Message)
        End Try
    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean

        ' Status is called with True here and with False in Update.
        Status(True)

        Return MyBase.DoesPageContainValidData
    End Function

    Public Overrides Sub Update()

        MyBase.Update()

        ' UpdateView sets taskSettings from the wizard; it stays Nothing when the wizard has none.
        If Not taskSettings Is Nothing Then
            ' The log path comes from CredentialLookup, so it can replace the folder that
            ' UpdateView created.
            taskSettings.ActivityLogPath = AppEnvironmentHost.CredentialLookup.GetDirectoryPath()
            Wizard.Controller.ApplicationPath = taskSettings.ApplicationPath
        End If

        Status(False)
    End Sub
#End Region


    Private Sub ValidateSettingsButton_Click(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles ValidateSettingsButton.Click
        If taskSettings Is Nothing Then
            Return
        End If
        Dim dlg As New SharePointConnection.TaskProgressForm(taskSettings)
        ' The panel is hidden first so results from an earlier run stay hidden if this run is
        ' refused or cancelled.
        ViewActivityPanel.Visible = False

        ' When StartTask returns False no dialog is shown and the stored fields keep their earlier
        ' values.
        If dlg.StartTask(taskSettings.UserMailAddress, taskSettings.ActivityLogLevel) Then

            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ViewActivityPanel.Visible = True
                ' A run that completed with errors gets the statistics message in brown; any other
                ' OK result gets the plain message in the normal text colour.
                If dlg.Result = RunTaskResult.CompletedWithErrors Then
                    StatusLabel.Text = Messages.EMAILTEST_RESULT_STATISTICS
                    StatusLabel.ForeColor = Color.Brown
                Else
                    StatusLabel.Text = Messages.EMAILTEST_RESULT
                    StatusLabel.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                End If

                activityLogFile = dlg.ActivityLogFile
                activityLogFormat = dlg.ActivityLogFormat
                ' CStr turns each DateTime into text using the current culture's format.
                startTimeText = CStr(dlg.StartTime)
                endTimeText = CStr(dlg.EndTime)
                ' For a start of 10:00:00 and an end of 11:02:05 the span is 1:02:05, which
                ' ViewButton_Click splits into hours, minutes and seconds.
                elapsedTime = dlg.EndTime.Subtract(dlg.StartTime)
                outputPath = dlg.OutputPath
                resultMessage = dlg.ResultMessage
            Else
                ViewActivityPanel.Visible = False
            End If
        End If
        dlg.Dispose()
    End Sub

    Private Sub ViewButton_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles ViewButton.Click
        Dim logViewerDataInput As ActivityExport.ActivityLogItem
        ' These fields are set only by a validation run that ended with OK; before one, they hold
        ' Nothing and a zero span.
        Dim logViewer As New ActivityExport.ActivityLogViewerArgs(activityLogFile, activityLogFormat)

        logViewerDataInput = New ActivityExport.ActivityLogItem(activityLogFile, activityLogFormat, startTimeText, endTimeText, _
                                                             String.Format(Messages.EMAILTEST_RESULT_STATISTICS_DURATION, elapsedTime.Hours, elapsedTime.Minutes, elapsedTime.Seconds), _
                                                             resultMessage, outputPath)

        ' The log item is passed as the controller and the viewer arguments as the viewer.
        LoadActivityLogViewerDialog(logViewerDataInput, logViewer)
    End Sub

    Private Sub NumericField_KeyPress(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Any key that is neither a digit nor a control key such as Backspace is marked handled,
        ' so it never reaches the field.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

End Class

End Namespace
