' A scheduling dialog that edits an IScheduleRepetition held from construction:
' DoDataExchange(True) copies its start, end and repeat settings into the controls, and
' DoDataExchange(False) writes the controls back into the same object. The check boxes drive
' UpdateEndDateControls and UpdateRepeatControls to enable or disable the dependent inputs.
' OkButton_Click runs ValidateInput first and closes the dialog with OK only when it passes, so
' the caller can read the settings after a successful close.
Namespace App.Scheduling.UI
Public Class ScheduleOption
    Implements MacroDialogs.IDataExchange

    Private Vars As IScheduleRepetition
    Public Sub New(ByVal V As IScheduleRepetition)
        Vars = V
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' True loads the controls from Vars; False stores them back, and leaves the repeat fields of
    ''' Vars untouched when repeating is off.
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean) Implements MacroDialogs.IDataExchange.DoDataExchange
        If (info) Then
            StartDatePicker.Value = Vars.StartDate
            chkEndDate.Checked = Vars.HasEndDate
            If (Vars.HasEndDate) Then
                EndDatePicker.Value = Vars.EndDate
            End If

            chkRepeatTask.Checked = Vars.IsRepeated
            If (Vars.IsRepeated) Then
                ' Counts that divide evenly by 60 are shown in the larger unit at index 1, so 120
                ' shows as 2 with index 1, while 90 stays as 90 with index 0.
                If (Vars.RepeatedCount Mod 60 = 0) Then
                    EveryUpDown.Text = (Vars.RepeatedCount / 60)
                    cmbEvery.SelectedIndex = 1
                Else
                    EveryUpDown.Text = CStr(Vars.RepeatedCount)
                    cmbEvery.SelectedIndex = 0
                End If
                ' The duration is split into whole hours and remaining minutes, so 150 shows as 2
                ' and 30.
                HourUpDown.Text = (Vars.RepeatedDuration \ 60)
                MinuteUpDown.Text = (Vars.RepeatedDuration Mod 60)
                chkStopTaskIfStillRunning.Checked = (Vars.StopTaskIfStillRunning <> 0)
            Else
                ' With repeating off, the controls get fixed defaults so that ticking the box
                ' later starts from 1, index 0 and a 1h0m duration.
                EveryUpDown.Text = "1"
                cmbEvery.SelectedIndex = 0
                HourUpDown.Text = "1"
                MinuteUpDown.Text = "0"
                chkStopTaskIfStillRunning.Checked = False
            End If
            ' Enabling runs after the check boxes are set, because setting Checked to an unchanged
            ' value may not raise CheckedChanged.
            UpdateEndDateControls()
            UpdateRepeatControls()
        Else
            Vars.StartDate = StartDatePicker.Value
            If (chkEndDate.Checked) Then
                Vars.HasEndDate = True
                Vars.EndDate = EndDatePicker.Value
            Else
                Vars.HasEndDate = False
            End If

            Vars.IsRepeated = chkRepeatTask.Checked
            If (Vars.IsRepeated) Then
                ' This reverses the load: index 1 multiplies by 60, so 2 at index 1 stores 120.
                Vars.RepeatedCount = Val(EveryUpDown.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1)
                Vars.RepeatedDuration = (Val(HourUpDown.Text) * 60) + Val(MinuteUpDown.Text)
                Dim StopTaskIfStillRunningType As Pelvera.Office.Application.Schedule.ScheduleTaskStopType = IIf(chkStopTaskIfStillRunning.Checked, _
                    Pelvera.Office.Application.Schedule.ScheduleTaskStopType.KillJobAtDurationEnd, Pelvera.Office.Application.Schedule.ScheduleTaskStopType.DontKillJobAtDurationEnd)
                Vars.StopTaskIfStillRunning = StopTaskIfStillRunningType
            End If
        End If
    End Sub

    Private Sub chkRepeatTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeatTask.CheckedChanged
        UpdateRepeatControls()
    End Sub

    Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEndDate.CheckedChanged
        UpdateEndDateControls()
    End Sub

    Private Sub NumericUpDown_KeyPress( _
        ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MinuteUpDown.KeyPress, HourUpDown.KeyPress, EveryUpDown.KeyPress
        ' A digit keystroke is marked handled, and so dropped, when two property values read from
        ' the sender by name compare equal.
        If CallByName(CallByName(sender, MacroDialogs.LocalizedText.И(), CallType.Get), MacroDialogs.LocalizedText.Й(), CallType.Get) = CallByName(sender, MacroDialogs.LocalizedText.К(), CallType.Get) And Char.IsNumber(e.KeyChar) Then e.Handled = True
    End Sub

    Public Function ValidateInput() As Boolean
        Dim bReturn As Boolean = True
        Dim lngDays As Long
        lngDays = DateDiff(DateInterval.Day, StartDatePicker.Value, EndDatePicker.Value)
        ' The end date is rejected only when its day is not after the start and the picker texts
        ' differ, and only while the end-date box is ticked.
        If (lngDays <= 0 And Not StartDatePicker.Text = EndDatePicker.Text) And chkEndDate.Checked Then
            bReturn = False
            MessageBox.Show("End Date should be greater than Start Date.", Vars.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Both sides use the same scaling as DoDataExchange: 1h0m against every 2 at index 1
        ' compares 60 with 120, which fails this check.
        If (bReturn AndAlso ((Val(HourUpDown.Text) * 60) + Val(MinuteUpDown.Text)) <= (Val(EveryUpDown.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1))) And chkRepeatTask.Checked Then
            bReturn = False
            MessageBox.Show("Invalid Task Duration. Duration should be less than repeated time.", Vars.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return bReturn
    End Function

    Public Sub UpdateRepeatControls()
        Dim bEnabled As Boolean = chkRepeatTask.Checked
        lblEvery.Enabled = bEnabled
        EveryUpDown.Enabled = bEnabled
        cmbEvery.Enabled = bEnabled
        cmbEvery.BackColor = CType(IIf(bEnabled, SystemColors.Window, SystemColors.Control), System.Drawing.Color)
        ' A repeat unit is always selected while the section is enabled, so the index-1 test in
        ' saving never sees -1.
        If (bEnabled And cmbEvery.SelectedIndex = -1) Then
            cmbEvery.SelectedIndex = 0
        End If

        lblUntil.Enabled = bEnabled
        DurationLabel.Enabled = bEnabled
        HourUpDown.Enabled = bEnabled
        lblHours.Enabled = bEnabled
        MinuteUpDown.Enabled = bEnabled
        lblMinutes.Enabled = bEnabled

        chkStopTaskIfStillRunning.Enabled = bEnabled
    End Sub

    Public Sub UpdateEndDateControls()
        EndDatePicker.Enabled = chkEndDate.Checked
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' If validation fails, DialogResult is not set and the dialog stays open with the message
        ' shown.
        If (ValidateInput()) Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
End Namespace
