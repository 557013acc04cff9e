' Lets the user name an export task and choose whether it runs now, later or on a schedule, and
' keeps that choice in the TaskSettings held by the wizard navigator. Initialize and Load take the
' settings from the navigator. The first Load resets every control to defaults and then
' ApplySettings copies the stored ScheduleSettings in; later Loads only refresh the run-as box and
' the tab. Control events set IsDirty and rebuild the readable schedule text through
' setScheduleDescription, while DesignScheduleSettings swaps the options panel tracked in
' _previousGroupBox. Validate runs the name, day, month and account checks, may open the password
' dialog, and then saves; SaveTaskSettings writes the controls back through SetScheduleSettings
' only while IsDirty is set.
Imports System.Globalization
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.UI
Imports AllListUpdatingWizard
Imports BdcRecordLookup
Imports CredentialHelpers

Namespace SiteWizard
Partial Public Class ExportTaskPage
    Inherits FormView
    Implements IWizardViewTransition


#Region " Constructor "
    ''' <summary>
    ''' Creates UI for to dos task settings
    ''' </summary>
    ''' <param name="designerId">UI indentifier</param>
    ''' <param name="taskSettings"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal designerId As String, ByVal taskSettings As TaskSettings)
        ' The designer identifier goes to the base view. The TaskSettings passed here are replaced
        ' from the navigator in Initialize and again on the first LoadTaskSettings.
        MyBase.New(designerId)
        _todosTaskSettings = taskSettings
        InitializeComponent()
        ' Assigned only after InitializeComponent, because the group boxes exist only once it has
        ' run. It marks the daily panel as the one DesignScheduleSettings will hide next.
        _previousGroupBox = grpScheduleDaily
        SetShortTimeFormat()
    End Sub
    ''' <summary>
    ''' Same setup as the designer constructor, but the base view is built with its parameterless
    ''' constructor.
    ''' </summary>
    Friend Sub New(ByVal taskSettings As TaskSettings)
        _todosTaskSettings = taskSettings
        InitializeComponent()
        _previousGroupBox = grpScheduleDaily
        SetShortTimeFormat()
    End Sub

#End Region

#Region " IWizardViewTransition Members "
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back and Next follow the navigator's view names; an empty name means there is no
            ' such neighbour.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back never runs ValidateInput, so a half-filled page can be left without
            ' warnings.
            Return False
        End Get
    End Property
#End Region


#Region " Properties declaration "
    ''' <summary>
    ''' The task model shared with the navigator. SaveTaskSettings and SetScheduleSettings write
    ''' into it, and ApplySettings reads from it.
    ''' </summary>
    Dim _todosTaskSettings As TaskSettings
    ''' <summary>
    ''' Guards the one-time reset-and-apply step in LoadTaskSettings, so returning to the page keeps
    ''' the user's edits.
    ''' </summary>
    Dim _hasInitialized As Boolean = False
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent. DesignScheduleSettings
    ''' checks for Nothing before hiding it.
    ''' </summary>
    Dim _previousGroupBox As GroupBox
    ''' <summary>
    ''' Name read from the settings on first load, or empty for a new task.
    ''' </summary>
    Dim _todosTaskName As String = ""
    ''' <summary>
    ''' Run-as account as last loaded. ValidateInput compares the typed account with it to decide
    ''' whether a password must be asked for.
    ''' </summary>
    Private m_scheduleTasksUsername As String

#End Region

#Region " Events "
    ''' <summary>
    ''' This method is used to apply the task settings to UI
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadTaskSettings()
        ' Only the first Load resets and fills the controls; later Loads skip straight to the
        ' run-as and tab steps.
        If Not _hasInitialized Then

            _todosTaskSettings = CType(Navigator, ITaskWizardNavigator).TaskSettings
            ' Defaults are set first, so ApplySettings only has to overwrite the fields that the
            ' stored run type uses.
            resetSettingsControls()
            If Not _todosTaskSettings.TaskName = String.Empty Then
                txtExportTaskName.Text = _todosTaskSettings.TaskName
                _todosTaskName = _todosTaskSettings.TaskName
                ' An existing task keeps its name, and a read-only name box makes ValidateInput
                ' skip all name checks.
                txtExportTaskName.ReadOnly = True
            Else
                txtExportTaskName.Text = ""
                _todosTaskName = ""
            End If
            ApplySettings()

            ' A schedule that is enabled in the settings but has no matching task under the True
            ' lookup is treated as changed. Saving then reconfigures it, and ValidateInput asks
            ' for the password.
            If Not ScheduleTaskSettings.IsTaskExists(_todosTaskSettings.ScheduleSettings.ScheduleTaskName, True) AndAlso _todosTaskSettings.ScheduleSettings.EnableSchedule Then
                Me.IsDirty = True
                _todosTaskSettings.ScheduleSettings.HasPasswordChanged = True
            End If

            _hasInitialized = True
        End If
        ' Runs on every Load, so the run-as box is reloaded from the stored settings each time the
        ' page is shown.
        SetRunAsOptions()

        ' Tab 1 holds the schedule controls and is shown whenever the settings have scheduling on.
        If _todosTaskSettings.ScheduleSettings.EnableSchedule Then
            TabControl.SelectedIndex = 1
        Else
            TabControl.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' This method is used to validate the UI
    ''' </summary>
    ''' <returns>Returns true if the UI is validated succesfully, otherwise returns false</returns>
    ''' <remarks></remarks>
    Public Function ValidateInput() As Boolean
        Dim manager As New AppPaths
        Dim headertext As String = ResourceStrings.Front_SplashHeader
        ' Setting the page dirty here means a successful validation always reaches the reconfigure
        ' and SetScheduleSettings step in SaveTaskSettings.
        Me.IsDirty = True
        If txtExportTaskName.Text.Trim().Length = 0 Then
            MessageBox.Show(ResourceStrings.Schedule_BlankTaskName, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' Name rules apply only to a new task; a read-only name came from existing settings.
            If Not txtExportTaskName.ReadOnly Then
                If txtExportTaskName.Text.Trim().Length > 100 Then
                    System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_MaxNumeberTaskNameText, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If txtExportTaskName.Text.Trim() = "todos" Or txtExportTaskName.Text.Trim() = "TODOS" Then
                    System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_ReservedNameText, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If txtExportTaskName.Text.Trim().StartsWith("todos") Then
                    System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_PrefixText, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If txtExportTaskName.Text.Trim().Contains("todos") Then
                    System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_PrefixTextNotAllowed, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                ' Characters are checked before the duplicate lookup, so the lookup only sees
                ' names that passed IsValidTaskName.
                If Not AppPaths.IsValidTaskName(txtExportTaskName.Text.Trim) Then
                    System.Windows.Forms.MessageBox.Show(Me, String.Format(ResourceStrings.Schedule_TaskNameInvalidCharacter, ResourceStrings.Schedule_TaskNameInvalidCharacters), headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                    Return False
                End If
                'checking the auto export task name exists or not
                If manager.IsAutoExportExists(txtExportTaskName.Text.Trim()) Then
                    System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_DuplicateTaskText & txtExportTaskName.Text.Trim & ResourceStrings.Schedule_ChooseDifferentTaskText, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                    Return False
                End If
            End If
            If optCreateSchedule.Checked Then
                ' A name found only under the False lookup, and not under True, is refused. The
                ' message differs for an existing read-only name and a new one, and only a new
                ' name gets focus back.
                If Not ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, True) Then
                    If ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then

                        If txtExportTaskName.ReadOnly Then
                            System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_ExportTaskText & txtExportTaskName.Text.Trim & ResourceStrings.Schedule_ExportTaskText2, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            System.Windows.Forms.MessageBox.Show(ResourceStrings.Schedule_ExportTaskText & txtExportTaskName.Text.Trim & ResourceStrings.Schedule_ScheduleTaskText, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtExportTaskName.Select()
                        End If
                        Return False
                    End If
                End If

                ' A blank run-as account stops validation before the day and month checks.
                If txtRunAs.Text.Trim.Length = 0 Then
                    MessageBox.Show(ResourceStrings.Schedule_ErrorUserNameNotProvided, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Else
                    ' The helper returns -1 for non-weekly schedules, so only a weekly schedule
                    ' with no ticked day fails here.
                    If GetValidWeekDayCount() = 0 Then
                        MessageBox.Show(ResourceStrings.Schedule_WeekDaysNotSelectedMessage, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    ' Likewise, -1 comes back for anything but a monthly day-of-month schedule; 0
                    ' means no selected month gives a valid date for the chosen day.
                    If GetValidMonthCount() = 0 Then
                        MessageBox.Show(ResourceStrings.Schedule_MonthNotSelectedMessage, headertext, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                End If

                ' The password dialog opens only when the account looks changed and the stored
                ' password is blank or equal to the literal compared here. The account looks
                ' changed when the typed name differs from the loaded one, the stored name differs
                ' from it, or a password change is flagged. With no change, or with another
                ' password, control falls through to the save below.
                If (txtRunAs.Text.Trim <> m_scheduleTasksUsername Or _todosTaskSettings.ScheduleSettings.UserName <> m_scheduleTasksUsername Or _todosTaskSettings.ScheduleSettings.HasPasswordChanged) AndAlso (_todosTaskSettings.ScheduleSettings.Password = "todos" Or _todosTaskSettings.ScheduleSettings.Password.Trim.Length = 0) Then
                    Dim frmPasswordSetting As New SchedulePasswordDialog(_todosTaskSettings.ScheduleSettings)
                    ' On OK the dialog values are copied into ScheduleSettings before saving; on
                    ' cancel validation fails and nothing is saved. The dialog is disposed on both
                    ' paths.
                    If frmPasswordSetting.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
                        Me.IsDirty = True
                        frmPasswordSetting.DoDataExchange(False)
                        frmPasswordSetting.Dispose()
                        frmPasswordSetting = Nothing
                        Me.SaveTaskSettings()
                        Return True
                    Else
                        frmPasswordSetting.Dispose()
                        frmPasswordSetting = Nothing
                        Return False
                    End If
                End If
            End If
        End If
        ' Reached for run-now and run-later tasks, and for schedules that need no password prompt.
        Me.SaveTaskSettings()
        Return True
    End Function

    ''' <summary>
    ''' Applies the modification in schedule setting in the UI to task settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveTaskSettings()

        ' The name is copied even when nothing is dirty, so Save after a successful Validate still
        ' leaves the trimmed name in the settings.
        _todosTaskSettings.TaskName = txtExportTaskName.Text.Trim
        ' IsDirty is cleared before SetScheduleSettings, so the second SaveTaskSettings call made
        ' by Save right after Validate does no reconfiguration.
        If Me.IsDirty Then
            ' The run-now choice is passed to AppPaths.ConfigureToDosTask before the schedule
            ' fields are written.
            AppPaths.ConfigureToDosTask(optRunNow.Checked)
            Me.IsDirty = False
            SetScheduleSettings()
        End If

    End Sub

    Private Sub SetRunAsOptions()

        If _todosTaskSettings.ScheduleSettings.EnableSchedule Then
            ' The option is checked first, so its CheckedChanged handler, which may overwrite the
            ' run-as box, runs before the text below is written and the stored account is what
            ' remains.
            optCreateSchedule.Checked = True
            txtRunAs.Text = _todosTaskSettings.ScheduleSettings.UserName
            m_scheduleTasksUsername = _todosTaskSettings.ScheduleSettings.UserName
        Else
            optRunNow.Checked = True
            txtRunAs.Text = Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME")
            m_scheduleTasksUsername = Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME")
        End If
        ' The box is editable in both modes.
        txtRunAs.ReadOnly = False
    End Sub
#End Region


#Region " IUIViewEvents Members - Override "

    ''' <summary>
    ''' This method is overridden to get the TaskSettings details
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Initialize()

        ' The base initialization runs first. The navigator is cast to ITaskWizardNavigator, so
        ' this page needs a navigator of that type.
        MyBase.Initialize()
        _todosTaskSettings = CType(Navigator, ITaskWizardNavigator).TaskSettings

    End Sub

    ''' <summary>
    ''' This method is overridden to Applies the saved settings to UI
    ''' </summary>
    ''' <remarks>Must use this overriden property to avoid unexpected behaviour</remarks>
    Public Overrides Sub Load()

        MyBase.Load()

        ' Called after the base load, so the controls are ready before LoadTaskSettings fills
        ' them.
        LoadTaskSettings()
    End Sub

    ''' <summary>
    ''' This method is overridden to Validates the UI
    ''' </summary>
    ''' <returns>If the UI is validated succesfully, otherwise returns false</returns>
    ''' <remarks> Must use this overriden property to avoid unexpected behaviour</remarks>
    Public Overrides Function Validate() As Boolean
        ' Validation also saves, because ValidateInput ends by calling SaveTaskSettings on
        ' success.
        Return ValidateInput()
    End Function

    ''' <summary>
    ''' This method is overridden to Saves the modifications in UI to task settings
    ''' </summary>
    ''' <remarks> Must use this overriden property to avoid unexpected behaviour</remarks>
    Public Overrides Sub Save()

        ' Settings are written before the base save runs.
        SaveTaskSettings()
        MyBase.Save()

    End Sub
#End Region

#Region " Control Events "
    Private Sub txtExportLocation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        ' Handles the task-name box; any edit marks the page for reconfiguration on save.
        Me.IsDirty = True
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        ' Switching schedule type swaps the visible options panel and rebuilds the description.
        DesignScheduleSettings()
    End Sub

    Private Sub optCreateSchedule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRunLater.CheckedChanged, optRunNow.CheckedChanged, optCreateSchedule.CheckedChanged
        ' Shared by all three run options. Switching radios raises it for the option losing the
        ' check and the one gaining it; each call reads optCreateSchedule, so the last call
        ' decides the final state.
        Dim schedule As Boolean = optCreateSchedule.Checked
        Me.IsDirty = True

        If schedule Then
            TabControl.SelectedIndex = 1
            ' Choosing to schedule may reset the run-as box to the current user and show a balloon
            ' explaining why.
            ShowBaloonTipRunAs()
        Else
            TabControl.SelectedIndex = 0
        End If

        ' Schedule controls are hidden and disabled together for run-now and run-later.
        ScheduleSettingsBox.Visible = schedule
        ScheduleSettingsBox.Enabled = schedule
        ScheduleSettingsPanel.Enabled = schedule
        If schedule Then
            DesignScheduleSettings()
        End If
    End Sub

    Private Sub cmdPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        ' The dialog edits the shared ScheduleSettings. HasPasswordChanged is flagged only on OK,
        ' which later makes ValidateInput treat the account as changed.
        Dim frmPasswordSetting As New SchedulePasswordDialog(_todosTaskSettings.ScheduleSettings)
        If frmPasswordSetting.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            Me.IsDirty = True
            _todosTaskSettings.ScheduleSettings.HasPasswordChanged = True
            frmPasswordSetting.DoDataExchange(False)
        End If
        ' Disposed whether the dialog was accepted or cancelled.
        frmPasswordSetting.Dispose()
        frmPasswordSetting = Nothing
    End Sub

    Private Sub cmdAdvanced_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim frmAdvancedSetting As New ScheduleAdvancedOptionsDialog(_todosTaskSettings.ScheduleSettings)

        ' DoDataExchange(True) pushes the current settings into the dialog; DoDataExchange(False)
        ' on OK pulls the edited values back.
        frmAdvancedSetting.DoDataExchange(True)
        If frmAdvancedSetting.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
            Me.Refresh()

            Me.IsDirty = True
            frmAdvancedSetting.DoDataExchange(False)
            ' The repeat and start/end parts of the description come from ScheduleSettings, so it
            ' is rebuilt after the advanced options change.
            setScheduleDescription()
        End If
        frmAdvancedSetting.Dispose()
        frmAdvancedSetting = Nothing
    End Sub

    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        ' Selected months live in ScheduleSettings.SelectedMonths, which both the description and
        ' GetValidMonthCount read.
        Dim frmMonthSetting As New ScheduleMonthOptionsDialog(_todosTaskSettings.ScheduleSettings)
        frmMonthSetting.DoDataExchange(True)
        If frmMonthSetting.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
            Me.IsDirty = True
            frmMonthSetting.DoDataExchange(False)
            setScheduleDescription()
        End If
        frmMonthSetting.Dispose()
        frmMonthSetting = Nothing
    End Sub
    ''' <summary>
    ''' One handler for all seven day boxes; the description lists the ticked ones in
    ''' Sunday-to-Saturday order.
    ''' </summary>
    Private Sub chkDays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSun.CheckedChanged, chkWed.CheckedChanged, chkTue.CheckedChanged, chkThu.CheckedChanged, chkSat.CheckedChanged, chkMon.CheckedChanged, chkFri.CheckedChanged
        Me.IsDirty = True
        setScheduleDescription()
    End Sub

    ''' <summary>
    ''' Covers the day, week, day-of-month and idle spinners. The idle value is not part of the
    ''' description but still marks the page dirty.
    ''' </summary>
    Private Sub nudDay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMonthDay.ValueChanged, nudDay.ValueChanged, nudWeek.ValueChanged, nudIdle.ValueChanged
        Me.IsDirty = True
        setScheduleDescription()
    End Sub

#Region "NumericKeypress"

    ''' <summary>
    ''' The sender is used late-bound, so this relies on Option Strict being off. Once the spinner's
    ''' text is as long as its Tag value, further digit keys are swallowed; non-digit keys always
    ''' pass through.
    ''' </summary>
    Private Sub NumericKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudIdle.KeyPress, nudWeek.KeyPress, nudMonthDay.KeyPress, nudDay.KeyPress
        Me.IsDirty = True
        If sender.Text.Length = sender.Tag And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Key releases are handled too, so edits typed into the time picker also refresh the
    ''' description.
    ''' </summary>
    Private Sub dtpStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        Me.IsDirty = True
        setScheduleDescription()
    End Sub

    Private Sub dtpStartDate_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        Me.IsDirty = True
        setScheduleDescription()
    End Sub

    ''' <summary>
    ''' The week part and the weekday both feed the monthly description.
    ''' </summary>
    Private Sub cmbDayOfWeek_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
        Me.IsDirty = True
        setScheduleDescription()
    End Sub

    Private Sub optWeekPart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        Me.IsDirty = True
        ' Switching between day-of-month and week-part enables the matching controls.
        setMonthlyOptions()
    End Sub

#End Region

#Region " Methods declaration "


    Private Sub resetSettingsControls()

        ' The runner path is a shared setting on ScheduleTaskSettings and points at the task
        ' runner executable in the application startup folder.
        Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & "\Pelvera.DocsTaskRunner.exe"
        optCreateSchedule.Checked = False
        txtRunAs.Text = Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME")
        m_scheduleTasksUsername = Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME")
        ' Index 0 selects the daily panel; if this changes the index, the SelectedIndexChanged
        ' handler runs DesignScheduleSettings.
        cmbScheduledTask.SelectedIndex = 0
        ' The default start time is 300 seconds, five minutes, after now.
        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, System.DateTime.Now)
        nudDay.Value = 1
        nudWeek.Value = 1
        ' Monday is the only weekday ticked by default, so a new weekly schedule passes
        ' GetValidWeekDayCount.
        chkMon.Checked = True
        chkTue.Checked = False
        chkWed.Checked = False
        chkThu.Checked = False
        chkFri.Checked = False
        chkSat.Checked = False
        chkSun.Checked = False

        optDay.Checked = True
        nudMonthDay.Value = 1
        cmbWeekPart.SelectedIndex = 0
        cmbDayOfWeek.SelectedIndex = 0
        dtpOnce.Value = Now
        ' Default idle wait, kept unless ApplySettings loads an idle schedule.
        nudIdle.Value = 10
    End Sub


    ''' <summary>
    ''' Builds the one-line summary in lblScheduleDescription from the controls and
    ''' ScheduleSettings: a time prefix, then a run-type clause, then start and end dates.
    ''' </summary>
    Private Sub setScheduleDescription()

        Dim scheduleDescription As String = ""
        Dim weekDays As String
        Dim selectedPartOfMonth As String

        ' Indexes 0 to 3 (daily, weekly, monthly, once, as mapped in DesignScheduleSettings) get a
        ' time prefix; log-on, startup and idle do not.
        If cmbScheduledTask.SelectedIndex < 4 Then
            If _todosTaskSettings.ScheduleSettings.IsRepeated Then
                scheduleDescription = ResourceStrings.Schedule_Repeat

                ' Whole hours are shown in hours: a RepeatedCount of 120 gives "2" followed by the
                ' hours text, while 90 stays "90" followed by the minutes text.
                If _todosTaskSettings.ScheduleSettings.RepeatedCount Mod 60 = 0 Then
                    scheduleDescription &= (_todosTaskSettings.ScheduleSettings.RepeatedCount / 60) & ResourceStrings.Schedule_Hours
                Else
                    scheduleDescription &= _todosTaskSettings.ScheduleSettings.RepeatedCount & ResourceStrings.Schedule_Minutes
                End If
                scheduleDescription &= ResourceStrings.Schedule_Between
                scheduleDescription &= dtpStartTime.Value.ToShortTimeString & ResourceStrings.Schedule_And

                ' The duration follows the same rule, so 180 shows as 3 hours.
                If _todosTaskSettings.ScheduleSettings.RepeatedDuration Mod 60 = 0 Then
                    scheduleDescription &= (_todosTaskSettings.ScheduleSettings.RepeatedDuration / 60) & ResourceStrings.Schedule_Hours
                Else
                    scheduleDescription &= _todosTaskSettings.ScheduleSettings.RepeatedDuration & ResourceStrings.Schedule_Minutes
                End If

            Else
                scheduleDescription = ResourceStrings.Schedule_Run
                scheduleDescription &= dtpStartTime.Value.ToShortTimeString
            End If
        End If

        ' Cases compare against the localized combo texts, so the combo items must match these
        ' resource strings exactly.
        Select Case cmbScheduledTask.Text
            Case ResourceStrings.Schedule_DailyOptionText
                scheduleDescription = scheduleDescription & ResourceStrings.Schedule_Every
                ' A one-day interval uses the singular text without a number; 3 gives "3" and the
                ' plural text.
                If Val(nudDay.Value) = 1 Then
                    scheduleDescription = scheduleDescription & ResourceStrings.Schedule_DayText
                Else
                    scheduleDescription = scheduleDescription & Val(nudDay.Value) & ResourceStrings.Schedule_DaysText
                End If
            Case ResourceStrings.Schedule_WeeklyOptionText
                weekDays = String.Empty
                ' Days are joined with the comma resource, adding a separator only after the first
                ' ticked day. With none ticked, the weekly clause is left out.
                weekDays = IIf(chkSun.Checked, chkSun.Text, "")
                weekDays &= IIf(chkMon.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkMon.Text, "")
                weekDays &= IIf(chkTue.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkTue.Text, "")
                weekDays &= IIf(chkWed.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkWed.Text, "")
                weekDays &= IIf(chkThu.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkThu.Text, "")
                weekDays &= IIf(chkFri.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkFri.Text, "")
                weekDays &= IIf(chkSat.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & chkSat.Text, "")
                If weekDays <> "" Then
                    scheduleDescription = scheduleDescription & ResourceStrings.Schedule_Every & weekDays & ResourceStrings.Schedule_Of
                    If Val(nudWeek.Value) = 1 Then
                        scheduleDescription = scheduleDescription & ResourceStrings.Schedule_Week
                    Else
                        scheduleDescription = scheduleDescription & Val(nudWeek.Value) & ResourceStrings.Schedule_Weeks
                    End If
                End If
            Case ResourceStrings.Schedule_MonthlyOptionText

                scheduleDescription = scheduleDescription & ResourceStrings.Schedule_On

                If optDay.Checked Then
                    scheduleDescription = scheduleDescription & ResourceStrings.Schedule_Day & Val(nudMonthDay.Value)
                ElseIf optWeekPart.Checked Then
                    ' The weekday is cut to its first three characters and the week part is
                    ' lower-cased.
                    scheduleDescription = scheduleDescription & ResourceStrings.Schedule_The & LCase(cmbWeekPart.Text) & ResourceStrings.Schedule_ThisText & cmbDayOfWeek.Text.Substring(0, 3)
                End If

                weekDays = ResourceStrings.Schedule_EveryMonthText

                ' When fewer than 12 '|'-separated entries are stored, each is listed by its first
                ' three letters in proper case, so "JANUARY|MARCH" becomes Jan and Mar joined by
                ' the comma resource. With 12 entries the every-month text is used.
                Dim selectedMonths As String() = _todosTaskSettings.ScheduleSettings.SelectedMonths.Split("|"c)
                If selectedMonths.Length < 12 Then
                    weekDays = String.Empty
                    For Each selectedPartOfMonth In selectedMonths
                        weekDays = weekDays & IIf(weekDays <> String.Empty, ResourceStrings.Schedule_Comma, "") & StrConv(selectedPartOfMonth.Trim.Substring(0, 3), VbStrConv.ProperCase)
                    Next
                End If
                scheduleDescription = scheduleDescription & ResourceStrings.Schedule_InTheMonthsText & weekDays
            Case ResourceStrings.Schedule_RunOnceOnOptionText
                scheduleDescription = scheduleDescription & ResourceStrings.Schedule_On & dtpOnce.Value.ToShortDateString
            Case ResourceStrings.Schedule_LogOnOptionText
                ' Log-on, startup and idle replace the whole text, so any prefix is discarded.
                scheduleDescription = ResourceStrings.Schedule_RunAtLogOn
            Case ResourceStrings.Schedule_AtApplicationStartupOptionText
                scheduleDescription = ResourceStrings.Schedule_AtApplicationStartup
            Case ResourceStrings.Schedule_WhenComputerIsIdleOptionText
                scheduleDescription = ResourceStrings.Schedule_OnlyWhenComputerIsIdle
        End Select

        ' Stored dates are read with CDate, which follows the current culture.
        If cmbScheduledTask.SelectedIndex < 3 Then 'Repeat setting is not available for run once, Log On or Start Up option.
            If _todosTaskSettings.ScheduleSettings.StartDate <> "" Then
                scheduleDescription = scheduleDescription & ResourceStrings.Schedule_StartingStartDate & CDate(_todosTaskSettings.ScheduleSettings.StartDate).ToShortDateString
            End If

            ' The end date is shown only when it is enabled, non-empty, not the no-end-date
            ' marker, and not before the start date. An end equal to the start gives a difference
            ' of 0 and is shown.
            If _todosTaskSettings.ScheduleSettings.HasEndDate And _todosTaskSettings.ScheduleSettings.EndDate <> "" And _todosTaskSettings.ScheduleSettings.EndDate <> ResourceStrings.Schedule_NoEndDateString Then
                If DateDiff(DateInterval.Day, CDate(_todosTaskSettings.ScheduleSettings.StartDate), CDate(_todosTaskSettings.ScheduleSettings.EndDate)) >= 0 And _todosTaskSettings.ScheduleSettings.HasEndDate Then
                    scheduleDescription = scheduleDescription & ResourceStrings.Schedule_UntilEndDate & CDate(_todosTaskSettings.ScheduleSettings.EndDate).ToShortDateString
                End If
            End If
        End If
        lblScheduleDescription.Text = scheduleDescription
    End Sub

    Private Sub setMonthlyOptions()
        ' True means day-of-month mode: the day spinner is enabled, and the week-part combos are
        ' disabled and greyed with the control colour.
        Dim enabled As Boolean = optDay.Checked

        setScheduleDescription()
        nudMonthDay.Enabled = enabled
        cmbDayOfWeek.Enabled = Not enabled
        cmbDayOfWeek.BackColor = IIf(enabled, SystemColors.Control, SystemColors.Window)
        cmbWeekPart.Enabled = Not enabled
        cmbWeekPart.BackColor = IIf(enabled, SystemColors.Control, SystemColors.Window)

    End Sub

    ''' <summary>
    ''' Shows the options panel for the selected schedule type, hiding the one shown before, and
    ''' enables the time controls to match.
    ''' </summary>
    Private Sub DesignScheduleSettings()
        Dim enabled As Boolean = True
        ' Every panel switch, including the one triggered while loading, marks the page dirty.
        Me.IsDirty = True

        ' Nothing is stored after a log-on or startup selection, since those types have no panel.
        If _previousGroupBox IsNot Nothing Then
            _previousGroupBox.Visible = False
        End If

        ' Index map: 0 daily, 1 weekly, 2 monthly, 3 once, 4 and 5 no panel, 6 idle.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0
                _previousGroupBox = grpScheduleDaily
            Case 1
                _previousGroupBox = grpScheduleWeekly
            Case 2
                _previousGroupBox = grpScheduleMonthly
            Case 3
                _previousGroupBox = grpScheduleOnce
            Case 4, 5
                _previousGroupBox = Nothing
            Case 6
                _previousGroupBox = grpScheduleIdle
        End Select

        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                enabled = True
            Case 4, 5, 6
                enabled = False
        End Select

        ' Start time and advanced options apply only to the first four types, and only while
        ' scheduling is on.
        lblStartTime.Enabled = optCreateSchedule.Checked And enabled
        dtpStartTime.Enabled = optCreateSchedule.Checked And enabled
        cmdAdvanced.Enabled = optCreateSchedule.Checked And enabled

        If _previousGroupBox IsNot Nothing Then
            _previousGroupBox.Visible = True
            _previousGroupBox.BringToFront()
            ' The panel stays visible but disabled when the task is not scheduled.
            _previousGroupBox.Enabled = optCreateSchedule.Checked
        End If
        setScheduleDescription()
    End Sub

    ''' <summary>
    ''' Copies the stored ScheduleSettings into the controls; called once from LoadTaskSettings
    ''' after the defaults are set.
    ''' </summary>
    Private Sub ApplySettings()
        'Create Schedule
        optCreateSchedule.Checked = _todosTaskSettings.ScheduleSettings.EnableSchedule
        ' The password-changed flag starts true when scheduling is off or the OS major version is
        ' 6 or higher. It is false only for an enabled schedule on a lower major version.
        _todosTaskSettings.ScheduleSettings.HasPasswordChanged = Not _todosTaskSettings.ScheduleSettings.EnableSchedule Or Environment.OSVersion.Version.Major >= 6
        txtRunAs.Text = _todosTaskSettings.ScheduleSettings.UserName
        m_scheduleTasksUsername = _todosTaskSettings.ScheduleSettings.UserName
        ' The combo has one Monthly entry for both monthly run types, so run types above the first
        ' monthly one shift down by one. A run type of value 4 selects index 3.
        If _todosTaskSettings.ScheduleSettings.ScheduleRunType > ScheduleTaskRunType.Monthly_Type_1_DayMonth Then
            cmbScheduledTask.SelectedIndex = _todosTaskSettings.ScheduleSettings.ScheduleRunType - 1
        Else
            cmbScheduledTask.SelectedIndex = _todosTaskSettings.ScheduleSettings.ScheduleRunType
        End If
        ' An unparsable stored time falls back to the current time through GetScheduleTime.
        dtpStartTime.Value = GetScheduleTime(_todosTaskSettings.ScheduleSettings.StartTime)
        Select Case _todosTaskSettings.ScheduleSettings.ScheduleRunType
            Case ScheduleTaskRunType.Daily
                nudDay.Value = _todosTaskSettings.ScheduleSettings.DaysInterval
            Case ScheduleTaskRunType.Weekly
                nudWeek.Value = _todosTaskSettings.ScheduleSettings.WeeksInterval
                ' Each box is ticked when its upper-cased caption occurs anywhere in the stored
                ' day string, which SetScheduleSettings writes upper-cased from resource day
                ' names.
                Dim weekDays As String = _todosTaskSettings.ScheduleSettings.SelectedWeekDays
                chkMon.Checked = weekDays.IndexOf(chkMon.Text.ToUpper) > -1
                chkTue.Checked = weekDays.IndexOf(chkTue.Text.ToUpper) > -1
                chkWed.Checked = weekDays.IndexOf(chkWed.Text.ToUpper) > -1
                chkThu.Checked = weekDays.IndexOf(chkThu.Text.ToUpper) > -1
                chkFri.Checked = weekDays.IndexOf(chkFri.Text.ToUpper) > -1
                chkSat.Checked = weekDays.IndexOf(chkSat.Text.ToUpper) > -1
                chkSun.Checked = weekDays.IndexOf(chkSun.Text.ToUpper) > -1
            Case ScheduleTaskRunType.Monthly_Type_1_DayMonth
                optDay.Checked = True
                ' Called after setting the option, so the day-of-month spinner is enabled before
                ' its value is set.
                setMonthlyOptions()
                nudMonthDay.Value = _todosTaskSettings.ScheduleSettings.DayOfMonth
            Case ScheduleTaskRunType.Monthly_Type_2_WeekPartMonth
                optWeekPart.Checked = True
                setMonthlyOptions()
                cmbWeekPart.SelectedIndex = _todosTaskSettings.ScheduleSettings.WeekPart
                cmbDayOfWeek.SelectedIndex = _todosTaskSettings.ScheduleSettings.WeekDays
            Case ScheduleTaskRunType.Once
                ' StartDate is a string and is converted to a date implicitly in the current
                ' culture.
                dtpOnce.Value = _todosTaskSettings.ScheduleSettings.StartDate
            ' Log-on and startup have no extra fields to load.
            Case ScheduleTaskRunType.LogOn
            Case ScheduleTaskRunType.Startup
            Case ScheduleTaskRunType.IdleComputer
                nudIdle.Value = _todosTaskSettings.ScheduleSettings.IdleInterval
        End Select
    End Sub

    ''' <summary>
    ''' Writes the controls back into ScheduleSettings; called only from SaveTaskSettings while the
    ''' page is dirty.
    ''' </summary>
    Private Sub SetScheduleSettings()
        ' The schedule takes the same name as the task, and LoadTaskSettings later uses it for its
        ' existence check.
        _todosTaskSettings.ScheduleSettings.ScheduleTaskName = _todosTaskSettings.TaskName
        ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & "\Pelvera.DocsTaskRunner.exe"
        _todosTaskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked
        ' A blank run-as box keeps the previously stored account.
        If txtRunAs.Text <> "" Then
            _todosTaskSettings.ScheduleSettings.UserName = txtRunAs.Text
        End If
        Select Case cmbScheduledTask.Text
            Case ResourceStrings.Schedule_DailyOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
                _todosTaskSettings.ScheduleSettings.DaysInterval = CInt(Val(nudDay.Value))
            Case ResourceStrings.Schedule_WeeklyOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly
                _todosTaskSettings.ScheduleSettings.WeeksInterval = Convert.ToInt32(nudWeek.Value)
                Dim weekDays As String
                weekDays = String.Empty
                ' Day names come from resources joined by the week-days separator and are stored
                ' upper-cased, the form ApplySettings searches.
                weekDays = IIf(chkSun.Checked, ResourceStrings.Schedule_Sunday, "")
                weekDays &= IIf(chkMon.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Monday, "")
                weekDays &= IIf(chkTue.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Tuesday, "")
                weekDays &= IIf(chkWed.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Wednesday, "")
                weekDays &= IIf(chkThu.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Thursday, "")
                weekDays &= IIf(chkFri.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Friday, "")
                weekDays &= IIf(chkSat.Checked, IIf(weekDays <> String.Empty, ResourceStrings.Schedule_WeekDaysSeparator, "") & ResourceStrings.Schedule_Saturday, "")

                _todosTaskSettings.ScheduleSettings.SelectedWeekDays = weekDays.ToUpper()
            Case ResourceStrings.Schedule_MonthlyOptionText
                If optDay.Checked Then
                    _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly_Type_1_DayMonth
                    _todosTaskSettings.ScheduleSettings.DayOfMonth = CInt(Val(nudMonthDay.Value))
                Else
                    _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly_Type_2_WeekPartMonth
                    _todosTaskSettings.ScheduleSettings.WeekPart = cmbWeekPart.SelectedIndex
                    _todosTaskSettings.ScheduleSettings.WeekDays = cmbDayOfWeek.SelectedIndex
                End If
            Case ResourceStrings.Schedule_RunOnceOnOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Once
                ' The once date is stored as a string through an implicit conversion in the
                ' current culture.
                _todosTaskSettings.ScheduleSettings.StartDate = dtpOnce.Value
            Case ResourceStrings.Schedule_LogOnOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.LogOn
            Case ResourceStrings.Schedule_AtApplicationStartupOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Startup
            Case ResourceStrings.Schedule_WhenComputerIsIdleOptionText
                _todosTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.IdleComputer
                _todosTaskSettings.ScheduleSettings.IdleInterval = Convert.ToInt32(nudIdle.Value)
        End Select

        ' Start time is stored as 24-hour HH:mm for indexes 0 to 3; other types keep whatever
        ' StartTime held before.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2
                _todosTaskSettings.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
            Case 3
                _todosTaskSettings.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
        End Select
    End Sub

    ''' <summary>
    ''' Gets no of days selected
    ''' </summary>
    ''' <returns>No of days selected</returns>
    ''' <remarks></remarks>
    Private Function GetValidWeekDayCount() As Integer
        ' Not a real count: 1 when weekly with any day ticked, 0 when weekly with none, and -1
        ' when the schedule is not weekly.
        If cmbScheduledTask.Text = ResourceStrings.Schedule_WeeklyOptionText Then
            Dim valid As Boolean = True

            valid = chkMon.Checked OrElse chkTue.Checked OrElse chkWed.Checked OrElse chkThu.Checked OrElse chkFri.Checked OrElse chkSat.Checked OrElse chkSun.Checked

            Return IIf(valid, 1, 0)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Gets no of months selected
    ''' </summary>
    ''' <returns>No of months selected</returns>
    ''' <remarks></remarks>
    Private Function GetValidMonthCount() As Integer
        ' Applies only to monthly by day of month; week-part schedules and other types return -1.
        If cmbScheduledTask.Text = ResourceStrings.Schedule_MonthlyOptionText And optDay.Checked Then
            Dim enabled As Boolean = True
            Dim dateText As String
            Dim monthValue As Integer
            For monthValue = 0 To _todosTaskSettings.ScheduleSettings.SelectedMonths.Split("|"c).Length - 1
                ' Each selected month is joined with the day spinner text and the current year
                ' using the slash resource, and the loop stops at the first string IsDate accepts.
                ' A day that no selected month has, such as 30 with only February, finds no valid
                ' date.
                dateText = nudMonthDay.Text & ResourceStrings.Schedule_Slash & Trim(_todosTaskSettings.ScheduleSettings.SelectedMonths.Split("|"c)(monthValue)) & ResourceStrings.Schedule_Slash & DateAndTime.Year(DateAndTime.Now)
                If IsDate(dateText) Then
                    Exit For
                End If
            Next
            ' When the loop runs to the end without Exit For, monthValue ends one past the last
            ' index, which is how the no-valid-month case is detected.
            If monthValue > _todosTaskSettings.ScheduleSettings.SelectedMonths.Split("|"c).Length - 1 Then
                enabled = False
            End If
            Return CInt(IIf(enabled, 1, 0))
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Get the date time value.
    ''' </summary>
    ''' <param name="startDate"></param>
    ''' <returns>date and time value</returns>
    ''' <remarks></remarks>
    Private Function GetScheduleDate(ByVal startDate As String) As System.DateTime
        ' Parses with the long-date resource format and the current culture. Any failure,
        ' including a Nothing argument, returns the current time instead of throwing.
        Try
            Return DateTime.ParseExact(startDate, ResourceStrings.Schedule_LongDate, Nothing)
        Catch ex As Exception
            Return DateTime.Now
        End Try
    End Function

    ''' <summary>
    ''' Get the date time value.
    ''' </summary>
    ''' <param name="startDate"></param>
    ''' <returns>date and time value</returns>
    ''' <remarks></remarks>
    Private Function GetTaskSettingDate(ByVal startDate As String) As System.DateTime
        ' Same fallback, but the ISO short-date resource format is parsed with the invariant
        ' culture.
        Try
            Return DateTime.ParseExact(startDate, ResourceStrings.Schedule_ShortDateISO, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return DateTime.Now
        End Try
    End Function

    ''' <summary>
    ''' Get the date time value.
    ''' </summary>
    ''' <param name="startTime"></param>
    ''' <returns>date and time value</returns>
    ''' <remarks></remarks>
    Private Function GetScheduleTime(ByVal startTime As String) As System.DateTime
        ' Stored times are parsed in the invariant culture and treated as local. ApplySettings
        ' relies on the fallback to now when a time is missing or malformed.
        Try
            Return DateTime.ParseExact(startTime, ResourceStrings.Schedule_ShortTimeFormatISO, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            Return DateTime.Now
        End Try
    End Function
    Private Function SetShortTimeFormat()
        Try
            'This method is make sure that the ShortDate and Short Time date format are same as in the local desktop settings.
            dtpStartTime.Format = DateTimePickerFormat.Custom
            ' The picker shows the current culture's short time pattern. Failures are logged under
            ' the TasksScheduleUI source rather than thrown.
            dtpStartTime.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TasksScheduleUI", "SetShortTimeFormat", ex.Message)
        End Try
    End Function

    Private Sub ShowBaloonTipRunAs()
        Try
            If optCreateSchedule.Checked Then
                txtRunAs.ReadOnly = Not True
                If Not String.Equals(txtRunAs.Text, Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME"), System.StringComparison.InvariantCultureIgnoreCase) Then
                    txtRunAs.Text = Environment.GetEnvironmentVariable("USERDOMAIN") & "\" & Environment.GetEnvironmentVariable("USERNAME")
                    BaloonTip.SetToolTip(txtRunAs, ResourceStrings.Schedule_ToolTipForChangedCredentials)
                    BaloonTip.Show(ResourceStrings.Schedule_ToolTipForChangedCredentials, txtRunAs, 5000)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TasksScheduleUI", "ShowBaloonTipRunAs", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loops CurosrPosition Combobox to select the passes item
    ''' </summary>
    ''' <param name="cmbCombobox"></param>
    ''' <param name="strCompare"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxSelectedIndex(ByVal cmbCombobox As ComboBox, ByVal strCompare As String)
        ' FindStringExact returns -1 when no item matches, which clears the selection. Nothing is
        ' set on an empty list, and exceptions are logged.
        Try
            Dim index As Integer = cmbCombobox.FindStringExact(strCompare)
            If cmbCombobox.Items.Count > 0 Then
                cmbCombobox.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TasksScheduleUI", "ComboBoxSelectedIndex", ex.Message)
        End Try
    End Sub

    Private Sub LoadWorkflowCollection()

    End Sub
#End Region

End Class
End Namespace
