' Moves a task's run-as account and schedule settings between the controller's settings objects
' and this page's controls, and writes a readable summary of the schedule. Settings come from
' Me.Controller, usually cast to Contracts.ITaskSettings. The load routines fill the run-type
' combo, time pickers, interval spinners and weekday checkboxes from the settings, and
' ResetScheduleDefaults puts fixed starting values in the same controls. BuildScheduleDescription
' reads those controls and the settings back to fill lblScheduleDescription, so it should run
' after the controls hold their final values. Two parallel routines, one per tab, show the
' connection account and flag an unrecognised account with a warning icon and balloon tip;
' txtRunAs and _connectAsUser are always set together.
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard

Namespace App.Scheduling
Partial Class ScheduleTaskPage
	Inherits Pelvera.Windows.Application.UI.FormView


    ' Methods
    Private Sub SelectColorByName(ByVal ColorName As String)
        ' A Nothing name leaves the current selection as it is. An empty name, or a name that
        ' matches no item, falls back to EnsureDefaultColor.
        If ColorName IsNot Nothing Then
            If Not String.IsNullOrEmpty(ColorName) Then
                Dim BoolFound As Boolean = False
                ' The first item whose ColorItem.Name equals the name is selected and the loop
                ' stops. An item that fails the cast to ColorItem is logged and skipped, so the
                ' search goes on through the rest of the list.
                For Each Color As Object In Me.cbColor.Items
                    Try
                        Dim CurrentColor As ColorItem = CType(Color, ColorItem)
                        If CurrentColor.Name = ColorName Then
                            BoolFound = True
                            Me.cbColor.SelectedItem = Color
                            Exit For
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColorLogSource(), ResourceStrings.ColorLogMethod(), ex.Message)
                    End Try
                Next
                If Not BoolFound Then
                    Me.EnsureDefaultColor()
                End If
            Else
                Me.EnsureDefaultColor()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the interactive tab (index 0). RefreshProfileLists runs first so the profile combo is
    ''' populated before one of its items is selected.
    ''' </summary>
    Private Sub ShowInteractiveAuthentication()
        Me.TabControl.SelectedIndex = 0
        Me.RefreshProfileLists(False)
        ' The whole panel is hidden when the task kind equals either excluded kind. Because And
        ' does not short-circuit, GetTaskKind is called for both comparisons.
        If Not (CType(Me.Controller, Contracts.ITaskSettings).GetTaskKind() = ResourceStrings.ExcludedTaskKind()) And Not (CType(Me.Controller, Contracts.ITaskSettings).GetTaskKind() = ResourceStrings.ExcludedTaskKindAlternate()) Then
            Me.InteractivePanel.Visible = True
            ' The combo index is the numeric value of the authentication type, so the combo's item
            ' order must follow that enum's order.
            Me.InteractiveAuthenticationCombobox.SelectedIndex = CInt(Me.Controller.GetConnectionSettings().GetAuthenticationType())
            ' There are three cases. The current user is shown as DOMAIN + separator + user. A
            ' known account is selected in the list. Any other name is flagged as a missing
            ' profile.
            If Me.Controller.GetConnectionSettings().UsesCurrentUser() Then
                Me.InteractivePictureBox.Visible = False
                Me.InteractivePictureBox.Tag = String.Empty
                Me.InteractiveProfileList.Text = (Environment.UserDomainName & ResourceStrings.DomainUserSeparator() & Environment.UserName)
                ' In both non-warning branches the password box shows a placeholder text and gets
                ' a matching tag.
                Me.PasswordTextBox.Text = ResourceStrings.PasswordPlaceholder()
                Me.PasswordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag()
            ElseIf Contracts.AccountValidator.IsKnownAccount(Me.Controller.GetConnectionSettings().GetUserName()) Then
                Me.InteractivePictureBox.Visible = False
                Me.InteractivePictureBox.Tag = String.Empty
                Me.SelectComboItem(Me.InteractiveProfileList, Me.Controller.GetConnectionSettings().GetUserName())
                Me.PasswordTextBox.Text = ResourceStrings.PasswordPlaceholder()
                Me.PasswordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag()
            Else
                ' For an unrecognised account the password box gets focus, and the picture box's
                ' Tag is set to the missing-profile marker.
                Me.PasswordTextBox.Focus()
                Me.InteractivePictureBox.Visible = True
                Me.InteractivePictureBox.Tag = ResourceStrings.MissingProfileTag()
                ' The previous selection is cleared first, so no earlier profile stays selected if
                ' SelectComboItem finds no match for the name.
                Me.InteractiveProfileList.SelectedIndex = -1
                Me.SelectComboItem(Me.InteractiveProfileList, Me.Controller.GetConnectionSettings().GetUserName())
                Me.BaloonTip.ToolTipIcon = ToolTipIcon.Warning
                Me.BaloonTip.ToolTipTitle = ResourceStrings.MissingProfileTitle()
                ' The warning text is prefix + user name + suffix, attached to the warning picture
                ' box as its tooltip.
                Me.BaloonTip.SetToolTip(Me.InteractivePictureBox, (ResourceStrings.MissingProfilePrefix() & Me.Controller.GetConnectionSettings().GetUserName() & ResourceStrings.MissingProfileSuffix()))
            End If
        Else
            Me.InteractivePanel.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Mirrors ShowInteractiveAuthentication for the schedule tab (index 1) with its own profile
    ''' list, password box and picture box. It differs in three ways: it refreshes the lists with
    ''' True, has no task-kind check, and does not move focus in the unknown-account branch.
    ''' </summary>
    Private Sub ShowSchedulePage()
        Me.TabControl.SelectedIndex = 1
        Me.RefreshProfileLists(True)
        Me.AuthenticationComboBox.SelectedIndex = CInt(Me.Controller.GetConnectionSettings().GetAuthenticationType())

        If Me.Controller.GetConnectionSettings().UsesCurrentUser() Then
            Me.ProfileList.Text = (Environment.UserDomainName & ResourceStrings.DomainUserSeparator() & Environment.UserName)
            Me.SchedulePasswordTextBox.Text = ResourceStrings.PasswordPlaceholder()
            Me.SchedulePasswordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag()
            Me.ProfilePictureBox.Visible = False
            Me.ProfilePictureBox.Tag = String.Empty
        ElseIf Contracts.AccountValidator.IsKnownAccount(Me.Controller.GetConnectionSettings().GetUserName()) Then
            Me.ProfilePictureBox.Visible = False
            Me.ProfilePictureBox.Tag = String.Empty
            Me.SelectComboItem(Me.ProfileList, Me.Controller.GetConnectionSettings().GetUserName())
            Me.SchedulePasswordTextBox.Text = ResourceStrings.PasswordPlaceholder()
            Me.SchedulePasswordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag()
        Else
            Me.ProfilePictureBox.Visible = True
            Me.ProfilePictureBox.Tag = ResourceStrings.MissingProfileTag()
            Me.ProfileList.SelectedIndex = -1
            Me.SelectComboItem(Me.ProfileList, Me.Controller.GetConnectionSettings().GetUserName())
            Me.BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            Me.BaloonTip.ToolTipTitle = ResourceStrings.MissingProfileTitle()
            Me.BaloonTip.SetToolTip(Me.ProfilePictureBox, (ResourceStrings.MissingProfilePrefix() & Me.Controller.GetConnectionSettings().GetUserName() & ResourceStrings.MissingProfileSuffix()))
        End If
    End Sub

    Private Sub LoadRunAsSettings()
        ' With scheduling enabled, the stored schedule user name is used. Otherwise the run-as
        ' account is built from environment variables.
        If CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EnableSchedule Then
            Me.optCreateSchedule.Checked = True
            Me.txtRunAs.Text = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().UserName
            Me._connectAsUser = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().UserName
            ' A blank or whitespace-only stored name is replaced through UpdateRunAsDefault.
            If String.IsNullOrEmpty(Me.txtRunAs.Text.Trim()) OrElse String.IsNullOrWhiteSpace(Me.txtRunAs.Text) Then
                Me.UpdateRunAsDefault()
            End If
        Else
            ' Run-now is chosen when the controller reports it or when the page is already dirty;
            ' otherwise run-later is chosen.
            If CType(Me.Controller, Contracts.ITaskSettings).IsRunNowSelected() OrElse Me._isDirty Then
                Me.optRunNow.Checked = True
            Else
                Me.optRunLater.Checked = True
            End If
            ' Environ returns an empty string for an undefined variable, so a missing variable
            ' leaves only the separator and the other part.
            Me.txtRunAs.Text = (Environ(ResourceStrings.DomainVariableName()) & ResourceStrings.DomainUserSeparator() & Environ(ResourceStrings.UserVariableName()))
            Me._connectAsUser = (Environ(ResourceStrings.DomainVariableName()) & ResourceStrings.DomainUserSeparator() & Environ(ResourceStrings.UserVariableName()))
        End If
        ' The run-as box is left editable whichever branch ran.
        Me.txtRunAs.ReadOnly = False
    End Sub

    Private Sub ResetScheduleDefaults()
        ' Application.StartupPath has no trailing directory separator, so the runner file name
        ' resource must begin with one.
        Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & ResourceStrings.TaskRunnerFileName()
        Me.optCreateSchedule.Checked = False
        Me.txtRunAs.Text = (Environ(ResourceStrings.DomainVariableName()) & ResourceStrings.DomainUserSeparator() & Environ(ResourceStrings.UserVariableName()))
        Me._connectAsUser = (Environ(ResourceStrings.DomainVariableName()) & ResourceStrings.DomainUserSeparator() & Environ(ResourceStrings.UserVariableName()))
        Me.cmbScheduledTask.SelectedIndex = 0
        ' The default start time is five minutes ahead. For example, 10:00:00 now gives 10:05:00.
        Me.dtpStartTime.Value = DateAdd(DateInterval.Second, 300, Date.Now)
        ' Both interval spinners default to 1 and the idle spinner to 10. Weekly defaults to
        ' Monday only, and monthly defaults to day 1 in day-of-month mode.
        Me.nudDay.Value = CDec(CStr(1))
        Me.nudWeek.Value = CDec(CStr(1))
        Me.chkMon.Checked = True
        Me.chkTue.Checked = False
        Me.chkWed.Checked = False
        Me.chkThu.Checked = False
        Me.chkFri.Checked = False
        Me.chkSat.Checked = False
        Me.chkSun.Checked = False
        Me.optDay.Checked = True
        Me.nudMonthDay.Value = CDec(CStr(1))
        Me.cmbWeekPart.SelectedIndex = 0
        Me.cmbDayOfWeek.SelectedIndex = 0
        Me.dtpOnce.Value = Now
        Me.nudIdle.Value = CDec(CStr(10))
    End Sub

    ''' <summary>
    ''' Builds the summary in three parts: a time prefix, a run-type part chosen from the combo
    ''' text, and a start/end date suffix. Each part depends on the combo index or the combo text.
    ''' </summary>
    Private Sub BuildScheduleDescription()
        Dim Description As String = ""
        Dim ChkMonSplitter As String
        Dim SelectedMonths() As String
        Dim Month As String
        ' Only combo indices 0–3 get a time prefix; higher indices start from an empty
        ' description.
        If Me.cmbScheduledTask.SelectedIndex < 4 Then
            If CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().IsRepeated Then
                Description = ResourceStrings.RepeatEveryText()
                ' A repeat count that divides evenly by 60 is shown in hours, otherwise in
                ' minutes. For example, 120 gives 120 Mod 60 = 0, so 120 / 60 = 2 hours; 90 gives
                ' 30, so "90" minutes. The duration on the following lines uses the same rule.
                If (CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedCount Mod 60) = 0 Then
                    Description = (Description & (CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedCount / 60) & ResourceStrings.HoursText())
                Else
                    Description = (Description & CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedCount & ResourceStrings.MinutesText())
                End If
                Description = Description & ResourceStrings.FromText()
                Description = (Description & Me.dtpStartTime.Value.ToShortTimeString() & ResourceStrings.ForDurationText())
                If (CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedDuration Mod 60) = 0 Then
                    Description = (Description & (CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedDuration / 60) & ResourceStrings.HoursText())
                Else
                    Description = (Description & CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().RepeatedDuration & ResourceStrings.MinutesText())
                End If
            Else
                Description = ResourceStrings.AtText()
                Description = (Description & Me.dtpStartTime.Value.ToShortTimeString())
            End If
        End If
        ' The combo's display text is compared with the resource names. A text that matches none
        ' of them leaves the description as the prefix alone.
        Select Case Me.cmbScheduledTask.Text
            Case ResourceStrings.DailyTaskName()
                Description = Description & ResourceStrings.EveryText()
                ' One day gets the singular wording; any other count is written as a number with
                ' the plural wording.
                If Val(Me.nudDay.Value) = 1 Then
                    Description = Description & ResourceStrings.SingleDayText()
                Else
                    Description = (Description & Val(Me.nudDay.Value) & ResourceStrings.DaysText())
                End If
            Case ResourceStrings.WeeklyTaskName()
                ChkMonSplitter = String.Empty
                ' Days are listed starting from Sunday, and the separator is added only after the
                ' list already holds something. For example, Sunday and Wednesday checked gives
                ' Sun + separator + Wed. With no day checked, the weekly part is left out
                ' entirely.
                ChkMonSplitter = CStr(IIf(Me.chkSun.Checked, Me.chkSun.Text, ""))
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkMon.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkMon.Text, "")
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkTue.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkTue.Text, "")
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkWed.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkWed.Text, "")
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkThu.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkThu.Text, "")
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkFri.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkFri.Text, "")
                ChkMonSplitter = ChkMonSplitter & IIf(Me.chkSat.Checked, IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & Me.chkSat.Text, "")
                If ChkMonSplitter <> "" Then
                    Description = Description & ResourceStrings.EveryText() & ChkMonSplitter & ResourceStrings.OfEveryText()
                    If Val(Me.nudWeek.Value) = 1 Then
                        Description = Description & ResourceStrings.SingleWeekText()
                    Else
                        Description = (Description & Val(Me.nudWeek.Value) & ResourceStrings.WeeksText())
                    End If
                End If
            Case ResourceStrings.MonthlyTaskName()
                Description = Description & ResourceStrings.OnText()
                If Me.optDay.Checked Then
                    Description = (Description & ResourceStrings.DayText() & Val(Me.nudMonthDay.Value))
                ElseIf Me.optWeekPart.Checked Then
                    ' Week-part mode uses the lower-cased week-part text and the first three
                    ' characters of the day name, so each day-of-week item needs at least three
                    ' characters.
                    Description = (Description & ResourceStrings.TheText() & LCase(Me.cmbWeekPart.Text) & ResourceStrings.DayOfWeekSeparator() & Me.cmbDayOfWeek.Text.Substring(0, 3))
                End If
                ChkMonSplitter = ResourceStrings.AllMonthsText()
                ' Months are stored '|'-separated. Twelve or more entries show the all-months
                ' text.
                SelectedMonths = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().SelectedMonths.Split(New Char() {"|"c})
                If SelectedMonths.Length < 12 Then
                    ChkMonSplitter = String.Empty
                    Dim MonthArray() As String = SelectedMonths
                    Dim j As Integer = 0
                    Do While (j < MonthArray.Length)
                        Month = MonthArray(j)
                        ' Each month is trimmed, cut to three characters and proper-cased. For
                        ' example, "JANUARY|march" becomes Jan + separator + Mar. An entry shorter
                        ' than three characters after trimming makes Substring throw.
                        ChkMonSplitter = ChkMonSplitter & (IIf(Not ChkMonSplitter = String.Empty, ResourceStrings.ListSeparator(), "") & StrConv(Month.Trim().Substring(0, 3), VbStrConv.ProperCase))
                        j = j + 1
                    Loop
                End If
                Description = Description & ResourceStrings.OfMonthsText() & ChkMonSplitter
            Case ResourceStrings.OnceTaskName()
                Description = (Description & ResourceStrings.OnText() & Me.dtpOnce.Value.ToShortDateString())
            Case ResourceStrings.StartupTaskName()
                ' The startup, logon and idle cases replace the whole description instead of
                ' appending to it.
                Description = ResourceStrings.StartupDescription()
            Case ResourceStrings.LogonTaskName()
                Description = ResourceStrings.LogonDescription()
            Case ResourceStrings.IdleTaskName()
                Description = ResourceStrings.IdleDescription()
        End Select

        ' Start and end dates are added only for combo indices 0–2. The stored strings are parsed
        ' with CDate and printed in the current culture's short date pattern.
        If Me.cmbScheduledTask.SelectedIndex < 3 Then
            If CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().StartDate <> "" Then
                Description = Description & ResourceStrings.StartingText() & CDate(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().StartDate).ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
            End If
            If CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().HasEndDate And CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EndDate <> "" And CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EndDate <> ResourceStrings.NoEndDateText() Then
                ' The end date is shown only if it falls on or after the start date. For example,
                ' start 1 Mar and end 28 Feb gives DateDiff = -1, so no end date is shown.
                If (DateDiff(DateInterval.Day, CDate(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().StartDate), CDate(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EndDate)) >= 0) And CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().HasEndDate Then
                    Description = Description & ResourceStrings.EndingText() & CDate(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EndDate).ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
                End If
            End If
        End If
        Me.lblScheduleDescription.Text = Description
    End Sub

    ''' <summary>
    ''' Reads the day/week-part option, refreshes the summary, then enables either the day-of-month
    ''' spinner or the week-part and day-of-week combos. Disabled combos get the Control back color
    ''' and enabled ones get Window.
    ''' </summary>
    Private Sub UpdateDayWeekControls()
        Dim OptionDayChecked As Boolean = Me.optDay.Checked
        Me.BuildScheduleDescription()
        Me.nudMonthDay.Enabled = OptionDayChecked
        Me.cmbDayOfWeek.Enabled = Not OptionDayChecked
        Me.cmbDayOfWeek.BackColor = CType(IIf(OptionDayChecked = False, SystemColors.Window, SystemColors.Control), Color)
        Me.cmbWeekPart.Enabled = Not OptionDayChecked
        Me.cmbWeekPart.BackColor = CType(IIf(OptionDayChecked = False, SystemColors.Window, SystemColors.Control), Color)
    End Sub

    Private Sub LoadScheduleSettings()

        Me.optCreateSchedule.Checked = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EnableSchedule
        ' This writes back into the settings. HasPasswordChanged becomes False only when
        ' scheduling is enabled and the OS major version is below 6; every other case sets it
        ' True.
        CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().HasPasswordChanged = (Not CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EnableSchedule) Or Not (Environment.OSVersion.Version.Major < 6)
        ' The run type is forced to RunOnlyOnce before the combo index is computed from it below,
        ' so run-once-only tasks without a schedule open on the once entry.
        If (Not CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().EnableSchedule) And Me.Controller.IsRunOnceOnly() Then
            CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().ScheduleRunType = ScheduleTaskRunType.RunOnlyOnce
        End If

        Me.txtRunAs.Text = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().UserName
        Me._connectAsUser = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().UserName
        ' Run types above 2 map to combo index value − 1, and 0–2 map directly. For example, 5
        ' maps to 4 and 2 maps to 2, while 3 also lands on index 2.
        If CInt(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().ScheduleRunType) > 2 Then
            Me.cmbScheduledTask.SelectedIndex = CInt(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().ScheduleRunType) - 1
        Else
            Me.cmbScheduledTask.SelectedIndex = CInt(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().ScheduleRunType)
        End If
        Me.dtpStartTime.Value = Me.ParseScheduleTime(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().StartTime)

        Select Case CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().ScheduleRunType
            Case ScheduleTaskRunType.RunDaily
                Me.nudDay.Value = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().DaysInterval
                Exit Select
            Case ScheduleTaskRunType.RunWeekly
                Me.nudWeek.Value = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().WeeksInterval
                ' Each checkbox is ticked if its upper-cased label appears anywhere in the stored
                ' weekday string. For example, "MON,WED" ticks the Mon and Wed boxes. The search
                ' is case-sensitive, so stored days must be upper case.
                Dim weekDays As String = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().SelectedWeekDays
                Me.chkMon.Checked = weekDays.IndexOf(Me.chkMon.Text.ToUpper()) > -1
                Me.chkTue.Checked = weekDays.IndexOf(Me.chkTue.Text.ToUpper()) > -1
                Me.chkWed.Checked = weekDays.IndexOf(Me.chkWed.Text.ToUpper()) > -1
                Me.chkThu.Checked = weekDays.IndexOf(Me.chkThu.Text.ToUpper()) > -1
                Me.chkFri.Checked = weekDays.IndexOf(Me.chkFri.Text.ToUpper()) > -1
                Me.chkSat.Checked = weekDays.IndexOf(Me.chkSat.Text.ToUpper()) > -1
                Me.chkSun.Checked = weekDays.IndexOf(Me.chkSun.Text.ToUpper()) > -1
                Exit Select
            Case ScheduleTaskRunType.RunMonthly
                ' The option is set and the dependent controls are enabled before the stored day
                ' is assigned.
                Me.optDay.Checked = True
                Me.UpdateDayWeekControls()
                Me.nudMonthDay.Value = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().DayOfMonth
                Exit Select
            Case ScheduleTaskRunType.RunMonthWeekPart
                Me.optWeekPart.Checked = True
                Me.UpdateDayWeekControls()
                ' The stored week part and weekday values are used directly as combo indices, so
                ' they must be within each combo's item range.
                Me.cmbWeekPart.SelectedIndex = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().WeekPart
                Me.cmbDayOfWeek.SelectedIndex = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().WeekDays
                Exit Select
            Case ScheduleTaskRunType.RunOnlyOnce
                ' The once date comes from the StartDate string parsed with CDate.
                Me.dtpOnce.Value = CDate(CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().StartDate)
                Exit Select
            ' Startup and logon schedules have no extra controls to fill.
            Case ScheduleTaskRunType.RunOnSystemStartup
                Exit Select
            Case ScheduleTaskRunType.RunOnLogon
                Exit Select
            Case ScheduleTaskRunType.RunWhenIdle
                ' The idle interval goes straight into the idle spinner.
                Me.nudIdle.Value = CType(Me.Controller, Contracts.ITaskSettings).GetScheduleSettings().IdleInterval
                Exit Select

        End Select

    End Sub


End Class
End Namespace
