' Fills and describes the schedule part of a task settings wizard page, moving values between the
' task's ScheduleSettings and the page's run-mode options, run-as box and schedule controls.
' InitializeDefaultScheduleSettings writes a single runner action and resets the schedule controls
' to defaults, while InitializeScheduleSettings copies the first stored trigger back into the
' controls. EnableRunAsLabel picks the run now, run later or create schedule option and fills the
' run-as name, which it keeps both in txtRunAs and in the shared _userName field.
' DisplayScheduleDescription rebuilds lblScheduleDescription from the first trigger plus the
' current control values, so it must run after those controls hold the values it reads.
Imports System.Environment
Imports System.Security.Cryptography
Imports System.Security
Imports System.Security.Permissions
Imports Microsoft.Win32

Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Common.Utility
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Pelvera.Common

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
#Region " Wizard Step2 "

    Partial Friend Class TaskSettingsPage
        Inherits FormView
        Implements IWizardViewTransition

        ''' <summary>
        ''' Chooses the run-mode option and the run-as account. A stored user name is used only when
        ''' the task is a schedule task with scheduling enabled; in every other branch the name is
        ''' rebuilt from two environment variables joined by a separator string.
        ''' </summary>
        Private Sub EnableRunAsLabel()
            If _taskSettings.IsScheduleTask Then
                If _taskSettings.ScheduleSettings.EnableSchedule Then
                    optCreateSchedule.Checked = True
                    txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                    _userName = _taskSettings.ScheduleSettings.UserName
                    ' A stored name that is empty or only whitespace is handed to
                    ' InvalidateRunAsText instead of being left blank without notice.
                    If String.IsNullOrEmpty(txtRunAs.Text.Trim()) OrElse String.IsNullOrWhiteSpace(txtRunAs.Text) Then
                        InvalidateRunAsText()
                    End If
                Else
                    ' Without an enabled schedule, run now is chosen when the task requires a run
                    ' or is new; only an existing task that does not require a run gets run later.
                    If _taskSettings.IsRunRequires Then
                        optRunNow.Checked = True
                    Else
                        If _new Then
                            optRunNow.Checked = True
                        Else
                            optRunLater.Checked = True
                        End If

                    End If
                    ' txtRunAs and _userName are set from the same expression so the text box and
                    ' the field start out equal.
                    txtRunAs.Text = Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj)
                    _userName = Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj)
                End If
            Else
                ' Same rule as the non-scheduled branch above, written as one condition.
                If _taskSettings.IsRunRequires OrElse _new Then
                    optRunNow.Checked = True
                Else
                    optRunLater.Checked = True
                End If
                txtRunAs.Text = CStr(Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj))
                _userName = CStr(Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj))
            End If
            ' The box is left editable in every branch, so the user can overwrite whichever name
            ' was filled in.
            txtRunAs.ReadOnly = False
        End Sub

        ''' <summary>
        ''' Resets the schedule to a known state for a task with no saved schedule, replacing any
        ''' existing action list.
        ''' </summary>
        Private Sub InitializeDefaultScheduleSettings()
            ' provides default value for schedule settings
            Dim actionList As New List(Of PelveraTaskScheduler.ScheduleTaskAction)
            Dim action As New PelveraTaskScheduler.ScheduleTaskAction
            ' The task name is wrapped on both sides by the same resource string, and the runner
            ' path is the application's startup folder plus a fixed suffix, so the action always
            ' points at this installation.
            action.ScheduleTaskRunnerArguments = Dialogs.bo.byt & _taskSettings.TaskName & Dialogs.bo.byt
            action.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & Dialogs.bo.byu
            actionList.Add(action)
            ' Assigning a new one-item list drops any actions held before, so after this call the
            ' schedule has exactly one action.
            _taskSettings.ScheduleSettings.Actions = actionList
            optCreateSchedule.Checked = False
            txtRunAs.Text = CStr(Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj))
            _userName = CStr(Environ(Dialogs.bo.byi) & Dialogs.bo.qi & Environ(Dialogs.bo.byj))
            cmbScheduledTask.SelectedIndex = 0
            ' The start time is set 300 seconds after the current time, so the default first run
            ' lies five minutes ahead rather than in the past.
            dtpStartTime.Value = DateAdd(DateInterval.Second, 300, DateTime.Now())
            nudDay.Value = CStr(1)
            nudWeek.Value = CStr(1)
            ' Monday is the only weekday ticked by default, which keeps the weekly description
            ' from being empty.
            chkMon.Checked = True
            chkTue.Checked = False
            chkWed.Checked = False
            chkThu.Checked = False
            chkFri.Checked = False
            chkSat.Checked = False
            chkSun.Checked = False
            optDay.Checked = True
            nudMonthDay.Value = CStr(1)
            cmbWeekPart.SelectedIndex = 0
            cmbDayOfWeek.SelectedIndex = 0
            dtpOnce.Value = Now
            nudIdle.Value = CStr(10)
        End Sub

        ''' <summary>
        ''' Builds the readable summary from the first trigger and the live control values; the
        ''' combo box index and text decide which parts are added.
        ''' </summary>
        Private Sub DisplayScheduleDescription()
            Try
                Dim daysString As String

                Dim scheduleDescription As String = ""
                If _taskSettings.ScheduleSettings.Triggers IsNot Nothing AndAlso _
                _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim trigger As PelveraTaskScheduler.ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers(0)

                    ' Indexes 0 to 3 get a leading clause: either the repeat interval and duration
                    ' or the start time formatted with a resource format string.
                    If cmbScheduledTask.SelectedIndex < 4 Then
                        If trigger.IsRepeated Then
                            scheduleDescription = Dialogs.bo.bzk
                            ' Whole multiples of 60 are shown divided by 60 with one suffix, other
                            ' values unchanged with another; a RepeatCount of 120 prints 2, a
                            ' RepeatCount of 90 prints 90.
                            If trigger.RepeatCount Mod 60 = 0 Then
                                scheduleDescription &= CStr(trigger.RepeatCount / 60) & Dialogs.bo.bzl
                            Else
                                scheduleDescription &= trigger.RepeatCount & Dialogs.bo.bzm
                            End If
                            scheduleDescription &= Dialogs.bo.bzn & dtpStartTime.Value.ToShortTimeString() & Dialogs.bo.bzo
                            If trigger.RepeatDuration Mod 60 = 0 Then
                                scheduleDescription &= CStr(trigger.RepeatDuration / 60) & Dialogs.bo.bzl
                            Else
                                scheduleDescription &= trigger.RepeatDuration & Dialogs.bo.bzm
                            End If
                        Else
                            scheduleDescription = Dialogs.bo.bzp
                            Dim d As String = dtpStartTime.Value.ToString(Dialogs.bo.bzg)
                            scheduleDescription &= d
                        End If
                    End If

                    ' The branch is chosen by comparing the combo box text with resource strings;
                    ' the last three cases replace the description instead of appending to it.
                    Select Case cmbScheduledTask.Text
                        Case Dialogs.bo.byv
                            scheduleDescription &= Dialogs.bo.bzq
                            ' An interval of exactly 1 uses a fixed phrase; any other value is
                            ' printed as a number followed by a suffix.
                            If Val(nudDay.Value) = 1 Then
                                scheduleDescription &= Dialogs.bo.bzr
                            Else
                                scheduleDescription &= CStr(Val(nudDay.Value)) & Dialogs.bo.bzs
                            End If
                        Case Dialogs.bo.byq
                            daysString = String.Empty
                            ' Ticked day captions are joined with a separator added only once the
                            ' string is non-empty, starting from Sunday; ticking Sunday and
                            ' Wednesday yields their two captions with one separator between them.
                            daysString = CStr(IIf(chkSun.Checked, chkSun.Text, ""))
                            daysString &= IIf(chkMon.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkMon.Text, "")
                            daysString &= IIf(chkTue.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkTue.Text, "")
                            daysString &= IIf(chkWed.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkWed.Text, "")
                            daysString &= IIf(chkThu.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkThu.Text, "")
                            daysString &= IIf(chkFri.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkFri.Text, "")
                            daysString &= IIf(chkSat.Checked, IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & chkSat.Text, "")

                            ' With no day ticked the weekly clause is skipped entirely, though the
                            ' start and end date part below still runs.
                            If daysString = "" Then
                                Exit Select
                            End If
                            scheduleDescription &= Dialogs.bo.bzq & daysString & Dialogs.bo.bzu
                            If Val(nudWeek.Value) = 1 Then
                                scheduleDescription &= Dialogs.bo.bzv
                            Else
                                scheduleDescription &= CStr(Val(nudWeek.Value)) & Dialogs.bo.bzw
                            End If
                        Case Dialogs.bo.byo
                            scheduleDescription &= Dialogs.bo.bzx
                            If optDay.Checked Then
                                scheduleDescription &= Dialogs.bo.bzy & CStr(Val(nudMonthDay.Value))
                            ElseIf optWeekPart.Checked Then
                                ' Substring(0, 3) needs a day name of at least three characters; a
                                ' shorter one throws into the outer handler, which leaves the
                                ' label unchanged.
                                scheduleDescription &= Dialogs.bo.bzz & LCase(cmbWeekPart.Text) & Dialogs.bo.te & cmbDayOfWeek.Text.Substring(0, 3)
                            End If
                            daysString = Dialogs.bo.caa
                            ' Months are stored pipe-separated; only when fewer than 12 entries
                            ' are present are they listed as three-letter proper-case
                            ' abbreviations, otherwise the default resource text stays.
                            Dim monthList As String() = trigger.SelectedMonths.Split("|"c)
                            If monthList.Length < 12 Then
                                daysString = String.Empty
                                For Each mon As String In monthList
                                    If Not String.IsNullOrWhiteSpace(mon) Then
                                        daysString &= IIf(daysString <> String.Empty, Dialogs.bo.bzt, "") & StrConv(mon.Trim().Substring(0, 3), VbStrConv.ProperCase)
                                    End If
                                Next
                            End If

                            scheduleDescription &= Dialogs.bo.qd & daysString
                        Case Dialogs.bo.byw
                            scheduleDescription &= Dialogs.bo.bzx & dtpOnce.Value.ToShortDateString
                        Case Dialogs.bo.byx
                            scheduleDescription = Dialogs.bo.cab
                        Case Dialogs.bo.byy
                            scheduleDescription = Dialogs.bo.cac
                        Case Dialogs.bo.byz
                            scheduleDescription = Dialogs.bo.cad
                    End Select
                    Try
                        ' The start and end date clause is limited to indexes 0 to 2, and its own
                        ' handler logs failures without discarding the text built so far.
                        If cmbScheduledTask.SelectedIndex < 3 Then
                            If trigger.StartDateTime.ToString <> "" Then
                                trigger.StartDateTime.ToString(Dialogs.bo.bzg)
                                scheduleDescription &= Dialogs.bo.cae & trigger.StartDateTime.ToShortDateString
                            End If
                            ' And is not short-circuiting, so every part is evaluated; the end
                            ' date is shown only when HasEndDate is set, the date is neither
                            ' Nothing nor a fixed resource date, and it falls on or after the
                            ' start day.
                            If trigger.StartDateTime.ToString <> "" AndAlso _
                            (trigger.HasEndDate And trigger.EndDateTime <> Nothing And _
                            trigger.EndDateTime <> CDate(Dialogs.bo.caf)) AndAlso _
                            (DateDiff(DateInterval.Day, trigger.StartDateTime, trigger.EndDateTime) >= 0 And trigger.HasEndDate) Then
                                scheduleDescription &= Dialogs.bo.cag & trigger.EndDateTime.ToString(Dialogs.bo.bzg)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.bo.cah, Dialogs.bo.cai, Dialogs.bo.caj, ex.Message)
                    End Try
                End If
                ' Reached only if nothing above threw; the outer handler logs and leaves the
                ' previous label text in place.
                lblScheduleDescription.Text = scheduleDescription
            Catch UnHandledException As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.bo.cak, Dialogs.bo.cai, UnHandledException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The radio state is read once and drives both the description refresh and the enabling of
        ''' the two monthly modes.
        ''' </summary>
        Private Sub InvalidateScheduleTaskMonthly()
            Dim isDay As Boolean = optDay.Checked
            DisplayScheduleDescription()
            nudMonthDay.Enabled = isDay
            cmbDayOfWeek.Enabled = Not isDay
            ' Disabled combo boxes get the Control background and enabled ones the Window
            ' background, so the inactive mode looks greyed out.
            cmbDayOfWeek.BackColor = IIf(Not isDay, SystemColors.Window, SystemColors.Control)
            cmbWeekPart.Enabled = Not isDay
            cmbWeekPart.BackColor = IIf(Not isDay, SystemColors.Window, SystemColors.Control)
        End Sub

        ''' <summary>
        ''' Copies the first stored trigger into the controls; without a trigger only the create
        ''' schedule option is set.
        ''' </summary>
        Private Sub InitializeScheduleSettings()
            Try
                optCreateSchedule.Checked = _taskSettings.ScheduleSettings.EnableSchedule
                Dim requiresAdminPrevilege As Boolean = _taskSettings.ScheduleSettings.EnableSchedule

                Dim osVersion As Integer = System.Environment.OSVersion.Version.Major

                If _taskSettings.ScheduleSettings.Triggers IsNot Nothing AndAlso _
               _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim trigger As PelveraTaskScheduler.ScheduleTrigger = _
                    CType(_taskSettings.ScheduleSettings.Triggers.FirstOrDefault, PelveraTaskScheduler.ScheduleTrigger)
                    If trigger IsNot Nothing Then
                        Dim startTime As DateTime = CType(trigger.StartDateTime, DateTime)

                        ' For a re-imported task whose schedule is disabled the trigger is changed
                        ' to Once, and this change is made on the trigger object held in the task
                        ' settings, not on a copy.
                        If Not _taskSettings.ScheduleSettings.EnableSchedule And _taskSettings.IsTaskReimport Then
                            trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Once
                        End If
                        txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                        _userName = _taskSettings.ScheduleSettings.UserName
                        ' Run-type values up to 2 are used as the combo index directly and larger
                        ' ones are shifted down by one; a value of 4 selects index 3.
                        If trigger.ScheduleRunType > 2 Then
                            cmbScheduledTask.SelectedIndex = trigger.ScheduleRunType - 1
                        Else
                            cmbScheduledTask.SelectedIndex = trigger.ScheduleRunType
                        End If
                        dtpStartTime.Value = startTime

                        Select Case trigger.ScheduleRunType
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Daily
                                nudDay.Value = trigger.DaysInterval
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Weekly
                                nudWeek.Value = trigger.WeeksInterval
                                Dim dayOfTheWeek As String = trigger.SelectedWeekDays.ToUpper
                                ' Each weekday box is ticked when its uppercased caption appears
                                ' anywhere in the uppercased stored day list, so the match ignores
                                ' case and position.
                                chkMon.Checked = ((dayOfTheWeek.IndexOf(chkMon.Text.ToUpper)) > -1)
                                chkTue.Checked = ((dayOfTheWeek.IndexOf(chkTue.Text.ToUpper)) > -1)
                                chkWed.Checked = ((dayOfTheWeek.IndexOf(chkWed.Text.ToUpper)) > -1)
                                chkThu.Checked = ((dayOfTheWeek.IndexOf(chkThu.Text.ToUpper)) > -1)
                                chkFri.Checked = ((dayOfTheWeek.IndexOf(chkFri.Text.ToUpper)) > -1)
                                chkSat.Checked = ((dayOfTheWeek.IndexOf(chkSat.Text.ToUpper)) > -1)
                                chkSun.Checked = ((dayOfTheWeek.IndexOf(chkSun.Text.ToUpper)) > -1)
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Monthly
                                optDay.Checked = True
                                ' The radio is set before InvalidateScheduleTaskMonthly so the
                                ' matching controls are enabled; the description it refreshes is
                                ' built before the day-of-month value below is loaded.
                                InvalidateScheduleTaskMonthly()
                                nudMonthDay.Value = trigger.DaysOfMonth
                            Case PelveraTaskScheduler.ScheduleTaskRunType.MonthlyDOW
                                optWeekPart.Checked = True
                                InvalidateScheduleTaskMonthly()

                                ' A resource substring is removed from the stored week part and
                                ' day values before they are matched against the combo boxes'
                                ' SelectedValue.
                                Dim weekPartSelectedValue As Object = trigger.SelectedWeekParts.Replace(Dialogs.bo.asu, String.Empty)
                                Dim dayOfTheWeek As Object = trigger.SelectedWeekDays.Replace(Dialogs.bo.asu, String.Empty)
                                cmbWeekPart.SelectedValue = weekPartSelectedValue
                                cmbDayOfWeek.SelectedValue = dayOfTheWeek
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Once
                                dtpOnce.Value = startTime
                            Case PelveraTaskScheduler.ScheduleTaskRunType.OnIdle
                                nudIdle.Value = _taskSettings.ScheduleSettings.IdleInterval
                        End Select
                    End If
                End If
            Catch ex As Exception
                ' Any failure is logged with its stack trace, and controls not yet reached keep
                ' the values they had.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.bo.bxq, Dialogs.bo.bzj, ex.Message, ex.StackTrace)
            End Try
        End Sub

    End Class
#End Region
End Namespace
