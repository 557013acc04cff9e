' Drives a modal dialog for the advanced timing options of a scheduled task: start date, optional
' end date, and an optional repeat interval that runs for a set duration. DoDataExchange moves
' values between the controls and the IScheduleAdvancedOptions object given to the constructor, in
' both directions. The caller loads the settings with True before the dialog is shown and writes
' them back with False afterwards. The OK button closes the dialog only when
' ValidateAdvancedOptions passes. Captions come from a resource manager picked once by product
' language.
Imports Pelvera.Windows.Application.Logging
Imports System.ComponentModel
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Windows.Application.Schedule

Public Class ScheduleAdvancedOptionsDialog
    Inherits System.Windows.Forms.Form
    Implements IDataExchange

    ''' <summary>
    ''' Settings object shared with the caller; DoDataExchange reads and writes it directly.
    ''' </summary>
    Private _advancedSettings As IScheduleAdvancedOptions
    ''' <summary>
    ''' Picked once in the constructor, so a later language switch reuses the same resource set.
    ''' </summary>
    Private m_resourceManger As Resources.ResourceManager = Nothing

    Sub New(ByVal settings As IScheduleAdvancedOptions)


        _advancedSettings = settings


        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        If Logging.ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = LanguageID.JAPANESE Then
            ' The Japanese resource set is used only for that language code; every other language
            ' falls back to English.
            m_resourceManger = New Resources.ResourceManager(My.Resources.ScheduleAdvancedOptionsDialog_ja_JA, System.Reflection.Assembly.GetExecutingAssembly())
        Else
            m_resourceManger = New Resources.ResourceManager(My.Resources.ScheduleAdvancedOptionsDialog_en, System.Reflection.Assembly.GetExecutingAssembly())
        End If

        ' Items go in this order so that index 0 means minutes and index 1 means hours, which
        ' DoDataExchange and ValidateAdvancedOptions rely on.
        cmbEvery.Items.Add(m_resourceManger.GetString(My.Resources.ScheduleAdvancedOptionsDialog.cmbEverySelectionMinute))
        cmbEvery.Items.Add(m_resourceManger.GetString(My.Resources.ScheduleAdvancedOptionsDialog.cmbEverySelectionHour))


    End Sub

    ''' <summary>
    ''' True loads the settings into the controls and False stores the control values back into the
    ''' settings.
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean) Implements UI.IDataExchange.DoDataExchange

        If info Then

            dtpStartDate.Value = _advancedSettings.StartDate

            chkEndDate.Checked = _advancedSettings.HasEndDate
            If _advancedSettings.HasEndDate Then

                dtpEndDate.Value = _advancedSettings.EndDate
            End If

            chkRepeatTask.Checked = _advancedSettings.IsRepeated

            If _advancedSettings.IsRepeated Then
                ' A whole number of hours is shown in hours. For example, 120 shows "2" with hours
                ' selected, while 45 shows "45" with minutes selected.
                If _advancedSettings.RepeatedCount Mod 60 = 0 Then
                    nudEvery.Text = _advancedSettings.RepeatedCount / 60
                    cmbEvery.SelectedIndex = 1
                Else
                    nudEvery.Text = _advancedSettings.RepeatedCount
                    cmbEvery.SelectedIndex = 0
                End If


                ' Duration is kept in minutes and split for display, so 150 becomes 2 hours and 30
                ' minutes.
                nudHour.Text = CStr(_advancedSettings.RepeatedDuration \ 60)
                nudMinute.Text = CStr(_advancedSettings.RepeatedDuration Mod 60)

                chkStopTaskIfStillRunning.Checked = _advancedSettings.StopTaskIfStillRunning

            Else

                ' When the task does not repeat, the repeat fields get resource defaults so they
                ' are ready if the user turns repeating on.
                nudEvery.Text = My.Resources.ScheduleAdvancedOptionsDialog.nudEveryTextDefault
                cmbEvery.SelectedIndex = 0

                nudHour.Text = My.Resources.ScheduleAdvancedOptionsDialog.nudHourTextDefault
                nudMinute.Text = My.Resources.ScheduleAdvancedOptionsDialog.nudMinuteTextDefault

                chkStopTaskIfStillRunning.Checked = False

            End If

            ' Syncs the enabled state of the controls with the checkboxes, because setting Checked
            ' may not raise CheckedChanged when the value is unchanged.
            InvalidateEndDate()
            InvalidateRepeatedSettings()
        Else
            _advancedSettings.StartDate = dtpStartDate.Value
            If chkEndDate.Checked Then
                _advancedSettings.HasEndDate = True
                _advancedSettings.EndDate = dtpEndDate.Value
            Else
                ' EndDate keeps its previous value when there is no end date, and the repeat
                ' fields below are left untouched when repeating is off.
                _advancedSettings.HasEndDate = False
            End If

            _advancedSettings.IsRepeated = chkRepeatTask.Checked
            If _advancedSettings.IsRepeated Then

                ' Converts back to minutes, so "2" with hours selected stores 120.
                _advancedSettings.RepeatedCount = Val(nudEvery.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1)
                _advancedSettings.RepeatedDuration = Val(nudHour.Text) * 60 + Val(nudMinute.Text)

                ' A checked box maps to KillJobAtDurationEnd and an unchecked box to
                ' DontKillJobAtDurationEnd.
                _advancedSettings.StopTaskIfStillRunning = IIf(chkStopTaskIfStillRunning.Checked, ScheduleTaskStopType.KillJobAtDurationEnd, ScheduleTaskStopType.DontKillJobAtDurationEnd)

            End If
        End If

    End Sub

    Private Sub chkRepeatTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeatTask.CheckedChanged

        InvalidateRepeatedSettings()
    End Sub

    Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEndDate.CheckedChanged
        InvalidateEndDate()
    End Sub

    Private Sub nudRepeatTask_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudMinute.KeyPress, nudHour.KeyPress, nudEvery.KeyPress

        ' Reads a resource-named member of the sender, then a member of that value, and compares
        ' the result with another resource-named member of the sender. A digit key is swallowed
        ' when the two match. Because VB's And does not short-circuit, all the lookups run for
        ' every key.
        If CallByName(CallByName(sender, My.Resources.ScheduleAdvancedOptionsDialog.SenderTagMember, CallType.Get), My.Resources.ScheduleAdvancedOptionsDialog.TagValueMember, CallType.Get) = CallByName(sender, My.Resources.ScheduleAdvancedOptionsDialog.SenderCompareMember, CallType.Get) And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Public Function ValidateAdvancedOptions() As Boolean
        Dim validate As Boolean = True
        ' The day difference can be negative when the end date is before the start date.
        Dim number_of_days = DateDiff(DateInterval.Day, dtpStartDate.Value, dtpEndDate.Value)
        ' Fails when the end date is before the start date, for example a difference of -2 days.
        ' The same day (difference 0 with matching text) passes.
        If number_of_days <= 0 And Not dtpStartDate.Text = dtpEndDate.Text And chkEndDate.Checked Then
            validate = False
            ' Uses the localized task description as the title when the resource has one,
            ' otherwise the raw description.
            MessageBox.Show(m_resourceManger.GetString(My.Resources.ScheduleAdvancedOptionsDialog.EndTimeCannotBeLessEqualThanStartDate), IIf(String.IsNullOrEmpty(m_resourceManger.GetString(_advancedSettings.ScheduleTaskDescription)), _advancedSettings.ScheduleTaskDescription, m_resourceManger.GetString(_advancedSettings.ScheduleTaskDescription)), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' Runs only if the date check passed, so at most one warning appears. The duration must be
        ' longer than the interval: 1 hour with "every 60 minutes" gives 60 <= 60 and fails, while
        ' 1 h 30 min gives 90 and passes.
        If validate = True And ((Val(nudHour.Text) * 60 + Val(nudMinute.Text) <= Val(nudEvery.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1)) = True And chkRepeatTask.Checked) Then

            validate = False
            MessageBox.Show(m_resourceManger.GetString(My.Resources.ScheduleAdvancedOptionsDialog.DurationLessThanStartTime), IIf(String.IsNullOrEmpty(m_resourceManger.GetString(_advancedSettings.ScheduleTaskDescription)), _advancedSettings.ScheduleTaskDescription, m_resourceManger.GetString(_advancedSettings.ScheduleTaskDescription)), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        Return validate
    End Function

    Sub InvalidateRepeatedSettings()
        Dim enable As Boolean = chkRepeatTask.Checked

        lblEvery.Enabled = enable
        nudEvery.Enabled = enable
        cmbEvery.Enabled = enable
        cmbEvery.BackColor = IIf(enable, SystemColors.Window, SystemColors.Control)
        ' Ensures a unit is chosen once repeating is enabled, so the conversions see minutes and
        ' not -1.
        If enable And cmbEvery.SelectedIndex = -1 Then
            cmbEvery.SelectedIndex = 0
        End If

        lblUntil.Enabled = enable
        lblDuration.Enabled = enable
        nudHour.Enabled = enable
        lblHours.Enabled = enable
        nudMinute.Enabled = enable
        lblMinutes.Enabled = enable

        chkStopTaskIfStillRunning.Enabled = enable
    End Sub

    Sub InvalidateEndDate()

        dtpEndDate.Enabled = chkEndDate.Checked

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' DialogResult is left unset when validation fails, which keeps the modal dialog open for
        ' correction.
        If ValidateAdvancedOptions() Then
            DialogResult = DialogResult.OK

        End If
    End Sub
#Region "Events handles for runtime language change"

    Private Sub UpdateUIControls()


        Try

            If Not m_resourceManger Is Nothing Then

                ' The window title key is the form name joined with a resource suffix. Control
                ' keys are the form name, a resource separator and the control name.
                Me.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.Text)
                lblStartDate.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblStartDate.Name)
                chkEndDate.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & chkEndDate.Name)
                chkRepeatTask.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & chkRepeatTask.Name)
                lblDuration.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblDuration.Name)
                lblEvery.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblEvery.Name)
                lblHours.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblHours.Name)
                lblMinutes.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblMinutes.Name)
                lblUntil.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & lblUntil.Name)
                chkStopTaskIfStillRunning.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & chkStopTaskIfStillRunning.Name)
                cmdOK.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & cmdOK.Name)
                cmdCancel.Text = m_resourceManger.GetString(Me.Name & My.Resources.ScheduleAdvancedOptionsDialog.DirectorySeparatorChar & cmdCancel.Name)

            End If
        Catch ex As Exception
            ' A failed lookup is reported in a message box, and any captions not yet set keep
            ' their old text.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Captions are refreshed whenever the form's visibility, text or enabled state changes, or
    ''' when it is clicked.
    ''' </summary>
    Private Sub OnLanguageChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged, MyBase.TextChanged, MyBase.EnabledChanged, MyBase.Click
        UpdateUIControls()
    End Sub

#End Region

End Class
End Namespace
