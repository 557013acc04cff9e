' Edits the advanced options of a schedule through a dialog bound to an IScheduleAdvancedOptions
' object supplied by the constructor. DoDataExchange(True) fills the controls from that object,
' and DoDataExchange(False) writes the edited values back to it. The two Invalidate methods enable
' or disable controls to match the two check boxes. They run after loading and again whenever
' either box changes. OK sets DialogResult only when ValidateAdvancedOptions passes.
Option Explicit On 

Imports System.Threading

Namespace Pelvera.XPlica
#Region " Class : ScheduleAdvancedOptionsDialog "
    Partial Public Class ScheduleAdvancedOptionsDialog
        Implements IDataExchange

#Region " Form Declarations "

        ''' <summary>
        ''' The loading code, the saving code and the captions of the validation warnings all read
        ''' this one settings object.
        ''' </summary>
        Dim _advancedSettings As IScheduleAdvancedOptions

#End Region


#Region " Methods "

        Public Sub New(ByVal settings As IScheduleAdvancedOptions)
            MyBase.New()

            _advancedSettings = settings
            InitializeComponent()
        End Sub

#End Region

#Region " Implementation methods "

        Public Sub DoDataExchange(ByVal info As Boolean) _
                               Implements IDataExchange.DoDataExchange
            ' True copies the settings into the controls, and False copies the controls back into
            ' the settings.
            If info Then
                dtpStartDate.Value = CDate(_advancedSettings.StartDate)
                chkEndDate.Checked = _advancedSettings.HasEndDate
                If _advancedSettings.HasEndDate Then dtpEndDate.Value = CDate(_advancedSettings.EndDate)
                chkRepeatTask.Checked = _advancedSettings.IsRepeated
                If _advancedSettings.IsRepeated Then
                    ' A count divisible by 60 is shown as a multiple of the second unit. For
                    ' example, 120 shows "2" with index 1, while 90 shows "90" with index 0. A
                    ' count of 0 also takes this branch and shows "0" with index 1.
                    If _advancedSettings.RepeatedCount Mod 60 = 0 Then
                        nudEvery.Text = CStr(_advancedSettings.RepeatedCount / 60)
                        cmbEvery.SelectedIndex = 1
                    Else
                        nudEvery.Text = CStr(_advancedSettings.RepeatedCount)
                        cmbEvery.SelectedIndex = 0
                    End If
                    ' Splits the total into whole hours and leftover minutes, so 150 becomes 2 and
                    ' 30.
                    nudHour.Text = CStr(CInt(_advancedSettings.RepeatedDuration \ 60))
                    nudMinute.Text = CStr(CInt(_advancedSettings.RepeatedDuration Mod 60))
                    chkStopTaskIfStillRunning.Checked = _
                                        _advancedSettings.StopTaskIfStillRunning <> 0
                Else
                    ' Defaults are shown while repetition is off, so checking the box later starts
                    ' from 10 at index 0 with a duration of 1:00.
                    nudEvery.Text = "10"
                    cmbEvery.SelectedIndex = 0
                    nudHour.Text = "1"
                    nudMinute.Text = "0"
                    chkStopTaskIfStillRunning.Checked = False
                End If
                ' Syncs the enabled state of the controls with the loaded check boxes.
                InvalidateEndDate()
                InvalidateRepeatedSettings()

            Else
                _advancedSettings.StartDate = CStr(dtpStartDate.Value)
                ' When the end date is unchecked, EndDate is not written, so its earlier value
                ' stays in the settings.
                If chkEndDate.Checked Then
                    _advancedSettings.HasEndDate = True
                    _advancedSettings.EndDate = CStr(dtpEndDate.Value)
                Else
                    _advancedSettings.HasEndDate = False

                End If

                _advancedSettings.IsRepeated = chkRepeatTask.Checked
                ' Repetition fields are only saved while repetition is on; otherwise their earlier
                ' values are kept.
                If _advancedSettings.IsRepeated Then
                    ' Val reads the leading number of the text, so empty or non-numeric input
                    ' becomes 0. Index 1 multiplies the count by 60.
                    _advancedSettings.RepeatedCount = CInt(Val(nudEvery.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1))
                    _advancedSettings.RepeatedDuration = CInt(Val(nudHour.Text) * 60 + Val(nudMinute.Text))
                    _advancedSettings.StopTaskIfStillRunning = _
                    CType(IIf(chkStopTaskIfStillRunning.Checked, _
                                ScheduleTaskStopType.KillJobAtDurationEnd, _
                                ScheduleTaskStopType.DontKillJobAtDurationEnd), _
                                ScheduleTaskStopType)
                End If

            End If
        End Sub
        Private Sub chkRepeatTask_CheckedChanged(ByVal sender As System.Object, _
                                                 ByVal e As System.EventArgs) _
                                             Handles chkRepeatTask.CheckedChanged
            InvalidateRepeatedSettings()
        End Sub
        Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, _
                                                    ByVal e As System.EventArgs) _
                                        Handles chkEndDate.CheckedChanged
            InvalidateEndDate()
        End Sub
        Private Sub nudRepeatTask_KeyPress(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                              Handles nudHour.KeyPress, nudMinute.KeyPress, nudEvery.KeyPress
            ' Tag holds each box's maximum digit count and is read late-bound. Once that length is
            ' reached, further digit keys are swallowed, but other keys still pass through.
            If sender.Text.length = sender.tag And Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub
#End Region

#Region " Validation Methods "
        Public Function ValidateAdvancedOptions() As Boolean
            Dim bValidate As Boolean = True
            'Validate start date and end date
            Dim lDateDiff As Long

            ' Both checks below use non-short-circuit And, so every operand is evaluated.
            lDateDiff = DateDiff(DateInterval.Day, dtpStartDate.Value, dtpEndDate.Value)
            ' Identical displayed dates are accepted even though the day difference is 0.
            If lDateDiff <= 0 And dtpStartDate.Text <> dtpEndDate.Text And chkEndDate.Checked Then
                bValidate = False
                MessageBox.Show("The end date must be later than the start date.", _
                    _advancedSettings.ScheduleTaskDescription, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            'Validate duration time for repetition task
            If bValidate _
                And Val(nudHour.Text) * 60 + Val(nudMinute.Text) <= _
                    Val(nudEvery.Text) * IIf(cmbEvery.SelectedIndex = 1, 60, 1) _
                And chkRepeatTask.Checked = True _
            Then '"[DURATION] of repeated tasks cannot be greater than [EVERY] time."
                ' For example, a duration of 1 hour 0 minutes against an interval of 1 at index 1
                ' gives 60 <= 60, so the options are rejected.
                bValidate = False
                MessageBox.Show("The duration must be greater than the repetition interval.", _
                    _advancedSettings.ScheduleTaskDescription, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return bValidate
        End Function
#End Region

#Region " Invalidate Schedule Dialog Controls "

        Public Sub InvalidateRepeatedSettings()
            Dim bEnable As Boolean = chkRepeatTask.Checked
            lblEvery.Enabled = bEnable
            nudEvery.Enabled = bEnable

            cmbEvery.Enabled = bEnable
            ' The combo's back colour is set by hand so that it looks disabled.
            cmbEvery.BackColor = CType(IIf(bEnable, SystemColors.Window, SystemColors.Control), _
                                                                                System.Drawing.Color)
            ' Makes sure a unit is selected whenever the interval can be edited.
            If bEnable And cmbEvery.SelectedIndex = -1 Then cmbEvery.SelectedIndex = 0

            lblUntil.Enabled = bEnable
            lblDuration.Enabled = bEnable
            nudHour.Enabled = bEnable
            lblHours.Enabled = bEnable
            nudMinute.Enabled = bEnable
            lblMinutes.Enabled = bEnable
            chkStopTaskIfStillRunning.Enabled = bEnable

        End Sub
        Public Sub InvalidateEndDate()
            dtpEndDate.Enabled = chkEndDate.Checked
        End Sub
#End Region

        Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles cmdOK.Click
            ' DialogResult is left unset when validation fails, so a modally shown dialog stays
            ' open for correction.
            If ValidateAdvancedOptions() Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

    End Class
#End Region
End Namespace
