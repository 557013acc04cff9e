' A wizard page that edits a quick-update task's name, description, run choice (run now, run later
' or create a schedule), one scheduler trigger and a colour category, and writes them into a
' TaskSettings object shared through the wizard navigator. Load calls UpdateView: its first pass
' takes TaskSettings from the navigator, resets every control to defaults and then lays the stored
' trigger over them. Later passes only rebuild the category list, the run-as fields and the
' selected tab. Control events set IsDirty and redraw the schedule description. Validate runs
' DoesPageContainValidData, which ends in Update, and only while IsDirty does Update rebuild the
' trigger and record the category in an XML file.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports System.Windows.Forms.DialogResult
Imports System.Globalization
Imports System.Xml
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Windows.Drawing
Imports System.IO

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews
''' <summary>
''' Implementing IWizardViewTransition lets the hosting wizard ask this page which of Cancel,
''' Finish, Back and Next to offer and whether leaving backwards must validate.
''' </summary>
Public Class TaskSettingsView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Settings being edited; Initialize and the first UpdateView replace it with the navigator's
    ''' TaskSettings, so the constructor argument is only used until then.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _currentScheduleGroupBox As GroupBox
    Dim _originalTaskName As String = ""
    ''' <summary>
    ''' Stays False until UpdateView has done its one full load; afterwards UpdateView skips
    ''' reloading from TaskSettings, so values typed on this page survive a return to it.
    ''' </summary>
    Private _isPartialLoad As Boolean = False
    ''' <summary>
    ''' Copied from the wizard's IsNewTask in Load before UpdateView runs, because EnableRunAsLabel
    ''' reads it to choose run-now for a new task that is not scheduled.
    ''' </summary>
    Private _isNew As Boolean = False
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent.
    ''' </summary>
    Dim currentGroup As GroupBox
    ''' <summary>
    ''' Account name last put into txtRunAs by this page; DoesPageContainValidData compares the box
    ''' and the stored schedule user against it to decide whether a password must be asked for.
    ''' </summary>
    Dim _userName As String

#Region "Constructor"

    ''' <summary>
    ''' Settings are stored before InitializeComponent, and the start time picker is set up only
    ''' afterwards, because its control exists only once InitializeComponent has run.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily
        InitializeStartTimePicker()
    End Sub


    ''' <summary>
    ''' Same setup as the public constructor but with no view name, so the base class's
    ''' parameterless constructor runs.
    ''' </summary>
    Friend Sub New(ByVal settings As TaskSettings)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily
        InitializeStartTimePicker()
    End Sub

#End Region
#Region "IWizardViewTransition Implementation"
    ''' <summary>
    ''' Cancel is always offered, whichever position this page holds in the wizard.
    ''' </summary>
    ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish and Next are exact opposites: Finish only when the navigator has no next
            ' view. VB's = treats a Nothing name as equal to String.Empty, so a Nothing name also
            ' counts as no next view.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back does not run Validate, so an empty or clashing task name does not stop
            ' the user from leaving backwards.
            Return False
        End Get
    End Property
#End Region

#Region "Public Methods"

    Public Sub UpdateView()
        Dim selectedCategoryName As String = Nothing
        ' The chosen category is read by name before DeserializeActiveGroups clears cbColor;
        ' without this a reload would drop the choice and leave the blank entry selected.
        If cbColor.SelectedItem IsNot Nothing Then
            selectedCategoryName = CType(cbColor.SelectedItem, ColorInfo).Name
        End If
        DeserializeActiveGroups()
        ' On the first pass selectedCategoryName is Nothing, so this call does nothing and the
        ' stored category is applied inside the full load instead.
        SetCategoryColor(selectedCategoryName)
        ' The full load runs only once. Later calls only rebuild the colour list (keeping its
        ' selection), the run-as fields and the visible tab.
        If Not _isPartialLoad Then
            ' The navigator must implement ITaskContext, since DirectCast throws if it does not.
            _taskSettings = DirectCast(Navigator, ITaskContext).TaskSettings

            SetCategoryColor(_taskSettings)
            ' Defaults are written first and InitializeScheduleSettings then overlays the stored
            ' trigger, so any control the stored trigger does not cover keeps its default.
            InitializeDefaultScheduleSettings()
            If _taskSettings.TaskName <> String.Empty Then
                txtExportTaskName.Text = _taskSettings.TaskName
                _originalTaskName = _taskSettings.TaskName
                ' An existing task's name is locked; DoesPageContainValidData then skips every
                ' name rule, including the duplicate-name check that would otherwise match the
                ' task itself.
                txtExportTaskName.ReadOnly = True
                txtDescription.Text = _taskSettings.Description
            Else
                txtExportTaskName.Text = ""
                _originalTaskName = ""
            End If
            InitializeScheduleSettings()
            ' When scheduling is on but no scheduler task under ScheduleTaskName exists, the page
            ' is marked dirty so the next Update rebuilds and saves the schedule even if the user
            ' changes nothing.
            If Not _taskSettings.ScheduleSettings.IsTaskExists(_taskSettings.ScheduleSettings.ScheduleTaskName) _
            AndAlso _taskSettings.ScheduleSettings.EnableSchedule Then
                IsDirty = True
            End If
            _isPartialLoad = True
        End If
        ' EnableRunAsLabel runs on every pass and checks one of the three run options, which
        ' raises chkEnableSchedule_CheckedChanged and so also sets IsDirty.
        EnableRunAsLabel()

        If _taskSettings.ScheduleSettings.EnableSchedule Then
            ' Tab 1 holds the schedule controls and tab 0 the rest;
            ' chkEnableSchedule_CheckedChanged uses the same two indexes.
            TabControl.SelectedIndex = 1
        Else
            TabControl.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows a message and returns False at the first rule that fails; on success it calls Update
    ''' itself, so validating also copies the page into TaskSettings.
    ''' </summary>
    Public Function DoesPageContainValidData() As Boolean
        Dim dialogTitle As String = ADGlobal.gn

        ' IsDirty is set before any check, so the Update that ends a successful validation always
        ' runs SaveScheduleSettings.
        IsDirty = True
        If txtExportTaskName.Text.Trim().Length = 0 Then
            MessageBox.Show(ADGlobal.abe, _
                            dialogTitle, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Return False
        ElseIf Not txtExportTaskName.ReadOnly Then
            If txtExportTaskName.Text.Trim.Length > 100 Then
                MessageBox.Show(ADGlobal.abf, _
                        dialogTitle, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                Return False
            ElseIf txtExportTaskName.Text.Trim() = ADGlobal.abg Or txtExportTaskName.Text.Trim() = ADGlobal.abh Then
                MessageBox.Show(ADGlobal.abi, _
                       dialogTitle, _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Exclamation)
                Return False
            ElseIf txtExportTaskName.Text.Trim().StartsWith(ADGlobal.abg) Then
                MessageBox.Show(ADGlobal.abj, _
                        dialogTitle, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                Return False
            ElseIf txtExportTaskName.Text.Trim().Contains(ADGlobal.abg) Then
                MessageBox.Show(ADGlobal.abk, _
                        dialogTitle, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Exclamation)
                Return False
            ElseIf Not TaskManagerBase.IsValidFileName(txtExportTaskName.Text.Trim) Then
                MessageBox.Show(Me, String.Format(ADGlobal.abl, ADGlobal.abm), dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            ElseIf TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim()) Then
                MessageBox.Show(ADGlobal.abn + txtExportTaskName.Text.Trim + ADGlobal.cab, _
                       dialogTitle, _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
        End If
        If optCreateSchedule.Checked Then
            ' IsTaskExists is asked twice, once with its default second argument and once with
            ' False; the clash message appears only when the second finds the name and the first
            ' does not. A locked name gets the ADGlobal.abp text, while an editable one gets
            ' ADGlobal.abq and the name box takes focus.
            If Not _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim) AndAlso _
            _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then
                If txtExportTaskName.ReadOnly Then
                    MessageBox.Show(ADGlobal.abo + txtExportTaskName.Text.Trim + ADGlobal.abp, dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(ADGlobal.abo + txtExportTaskName.Text.Trim + ADGlobal.abq, dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                End If
                Return False
            End If
            If txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show(ADGlobal.abr, dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf ValidateWeeklySettings() = 0 Then
                MessageBox.Show(ADGlobal.abs, dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf ValidateMonthlySettings() = 0 Then
                MessageBox.Show(ADGlobal.abt, dialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf txtRunAs.Text.Trim() <> _userName Or _taskSettings.ScheduleSettings.UserName <> _userName Or String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password) Then
                Using loginDialog As New Pelvera.Dockit.UIManagement.Dialogs.SchedulePasswordDialog(_taskSettings.ScheduleSettings)
                    If loginDialog.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                        IsDirty = True
                        Update()
                        Return True
                    Else
                        Return False
                    End If
                End Using
            End If
        End If
        Update()
        Return True
    End Function

    ''' <summary>
    ''' Name, description and IsRunRequires are always copied. The run choice, IsScheduleTask and
    ''' the trigger are written only while IsDirty, which is cleared first, so a second call with no
    ''' edits in between leaves the trigger alone.
    ''' </summary>
    Public Sub Update()
        _taskSettings.TaskName = txtExportTaskName.Text.Trim()
        _taskSettings.Description = txtDescription.Text.Trim()
        _taskSettings.IsRunRequires = optRunNow.Checked

        If IsDirty Then
            TaskManagerBase.RunTaskNow = optRunNow.Checked
            IsDirty = False
            If optCreateSchedule.Checked Then
                _taskSettings.IsScheduleTask = True
            Else
                _taskSettings.IsScheduleTask = False
            End If
            SaveScheduleSettings()
        End If
    End Sub

    ''' <summary>
    ''' Create-schedule is checked only when both IsScheduleTask and EnableSchedule are set.
    ''' Otherwise run-now is chosen for a task that requires running or is new, and run-later for
    ''' the rest.
    ''' </summary>
    Private Sub EnableRunAsLabel()
        If _taskSettings.IsScheduleTask AndAlso _
              _taskSettings.ScheduleSettings.EnableSchedule Then
            optCreateSchedule.Checked = True
            txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
            _userName = _taskSettings.ScheduleSettings.UserName
        Else
            If _taskSettings.IsRunRequires Or _isNew Then
                optRunNow.Checked = True
            Else
                optRunLater.Checked = True
            End If
            ' For an unscheduled task the run-as name is rebuilt from two environment values
            ' joined by ADGlobal.xk, ignoring any user stored in ScheduleSettings.
            txtRunAs.Text = Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx)
            _userName = Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx)
        End If
        txtRunAs.ReadOnly = False
    End Sub

#End Region

#Region "Overriden methods"

    Public Overrides Sub Initialize()
        MyBase.Initialize()
        ' The navigator must implement ITaskContext; this replaces the settings handed to the
        ' constructor.
        _taskSettings = DirectCast(Navigator, ITaskContext).TaskSettings
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        ' The parent form must be a QuickUpdateTaskWizard. _isNew is read before UpdateView
        ' because EnableRunAsLabel depends on it.
        _isNew = DirectCast(MyBase.ParentForm, QuickUpdateTaskWizard).WizardBaseObject.IsNewTask
        Me.UpdateView()
    End Sub

    Public Overrides Function Validate() As Boolean
        ' Validation also saves, because DoesPageContainValidData ends by calling Update.
        Return DoesPageContainValidData()
    End Function

    Public Overrides Sub Save()
        Update()
        MyBase.Save()
    End Sub

#End Region

#Region "Private Methods"

    Private Sub txtExportTaskName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        ' Any edit of the name marks the page dirty, so the next Update rewrites the schedule
        ' action with the new name.
        IsDirty = True
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        ' Changing the schedule type swaps the visible options group and redraws the description.
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' Handles all three run options, so one click usually runs it twice, once for the option being
    ''' cleared and once for the one being checked. Both runs agree because only
    ''' optCreateSchedule.Checked decides the result.
    ''' </summary>
    Private Sub chkEnableSchedule_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRunLater.CheckedChanged, optCreateSchedule.CheckedChanged, optRunNow.CheckedChanged
        Dim enable As Boolean = optCreateSchedule.Checked
        IsDirty = True
        If enable Then
            TabControl.SelectedIndex = 1
            InvalidateRunAsText()
        Else
            TabControl.SelectedIndex = 0
        End If
        ScheduleSettingsBox.Visible = enable
        ScheduleSettingsBox.Enabled = enable
        ScheduleSettingsPanel.Enabled = enable
        If enable Then InvalidateScheduleSettings()
        If enable Then
            ' While scheduling, the run-as box is disabled for a destination site using claims
            ' authentication; in every other case it stays enabled.
            txtRunAs.Enabled = Not (_taskSettings.DestinationSite.Authentication = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Claims)
        Else
            txtRunAs.Enabled = True
        End If
    End Sub

    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        Dim loginDialog As New Pelvera.Dockit.UIManagement.Dialogs.SchedulePasswordDialog(_taskSettings.ScheduleSettings)
        If loginDialog.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            ' HasPasswordChanged is set only on OK; Cancel leaves both the flag and IsDirty as
            ' they were.
            _taskSettings.ScheduleSettings.HasPasswordChanged = True
        End If
        loginDialog.Dispose()
    End Sub

    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Dim monthSelectionDialog As New ScheduleMonthOptionsDialog(_taskSettings.ScheduleSettings)
        ' DoDataExchange is called with True before the dialog opens and with False only after OK,
        ' so the False direction never runs on Cancel.
        monthSelectionDialog.DoDataExchange(True)
        If monthSelectionDialog.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK Then
            IsDirty = True
            monthSelectionDialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If

        monthSelectionDialog.Dispose()
        monthSelectionDialog = Nothing
    End Sub

    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWed.CheckedChanged, chkTue.CheckedChanged, chkThu.CheckedChanged, chkSun.CheckedChanged, chkSat.CheckedChanged, chkMon.CheckedChanged, chkFri.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudWeek.ValueChanged, nudMonthDay.ValueChanged, nudIdle.ValueChanged, nudDay.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudWeek.KeyPress, nudMonthDay.KeyPress, nudIdle.KeyPress, nudDay.KeyPress
        IsDirty = True
        ' Reads two properties of the sender through late binding, using names held in ADGlobal,
        ' and swallows a digit key when they are equal; other keys and unequal values pass
        ' through.
        If CallByName(CallByName(sender, ADGlobal.gy, CallType.Get), ADGlobal.abc, CallType.Get) = CallByName(sender, ADGlobal.abd, CallType.Get) And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWeekPart.SelectedIndexChanged, cmbDayOfWeek.SelectedIndexChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        IsDirty = True
        ' Switching between day-of-month and week-part mode toggles which monthly controls are
        ' enabled and redraws the description.
        InvalidateScheduleTaskMonthly()
    End Sub

    ''' <summary>
    ''' Puts every schedule control back to a fixed default and rebuilds the single scheduler
    ''' action. Each assignment raises that control's change handler, so the page ends up dirty with
    ''' a fresh description.
    ''' </summary>
    Private Sub InitializeDefaultScheduleSettings()
        Dim listScheduleTaskAction As New List(Of PelveraTaskScheduler.ScheduleTaskAction)
        Dim runnerAction As New PelveraTaskScheduler.ScheduleTaskAction
        ' The runner arguments are the task name wrapped in ADGlobal.zk on both sides and the path
        ' is the startup folder plus ADGlobal.zl; for a task without a name yet
        ' SaveScheduleSettings rebuilds this with the final name.
        runnerAction.ScheduleTaskRunnerArguments = ADGlobal.zk + _taskSettings.TaskName + ADGlobal.zk
        runnerAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath + ADGlobal.zl
        listScheduleTaskAction.Add(runnerAction)
        _taskSettings.ScheduleSettings.Actions = listScheduleTaskAction
        optCreateSchedule.Checked = False
        txtRunAs.Text = Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx)
        _userName = Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx)
        cmbScheduledTask.SelectedIndex = 0
        ' The default start is 300 seconds after now: a page opened at 10:00:00 shows 10:05:00.
        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, DateTime.Now)
        nudDay.Value = 1
        nudWeek.Value = 1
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
        dtpOnce.Value = Now()
        nudIdle.Value = 10
    End Sub

    ''' <summary>
    ''' Builds the label from the first stored trigger together with the current control values;
    ''' with no triggers the label is emptied. Repeat values and months come from the stored trigger
    ''' while days, weeks and times come from the controls, so the text can mix saved values with
    ''' values not yet saved.
    ''' </summary>
    Private Sub DisplayScheduleDescription()
        Try
            Dim scheduleText As String = ""
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim trigger As PelveraTaskScheduler.ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers(0)

                    ' Indexes 0 to 3 start with a time phrase; the remaining types set their whole
                    ' text in the Select below.
                    If cmbScheduledTask.SelectedIndex < 4 Then
                        If trigger.IsRepeated Then
                            scheduleText = ADGlobal.aad
                            ' Minutes divisible by 60 are shown divided: RepeatCount 120 gives "2"
                            ' followed by ADGlobal.aae, while 90 gives "90" followed by
                            ' ADGlobal.aaf. RepeatDuration below follows the same rule.
                            If trigger.RepeatCount Mod 60 = 0 Then
                                scheduleText += trigger.RepeatCount / 60 & ADGlobal.aae
                            Else
                                scheduleText += trigger.RepeatCount & ADGlobal.aaf
                            End If
                            scheduleText += ADGlobal.aag
                            scheduleText += dtpStartTime.Value.ToShortTimeString + ADGlobal.aah
                            If trigger.RepeatDuration Mod 60 = 0 Then
                                scheduleText += trigger.RepeatDuration / 60 & ADGlobal.aae
                            Else
                                scheduleText += trigger.RepeatDuration & ADGlobal.aaf
                            End If
                        Else
                            scheduleText = ADGlobal.aai + dtpStartTime.Value.ToString(ADGlobal.zz)
                        End If
                    End If

                    ' The type is matched by the combo's text against ADGlobal constants, not by
                    ' its index. The zo, zp and zq cases assign rather than append, replacing any
                    ' time phrase.
                    Select Case cmbScheduledTask.Text
                        Case ADGlobal.zm
                            scheduleText += ADGlobal.aaj
                            If Val(nudDay.Value) = 1 Then
                                scheduleText += ADGlobal.aak
                            Else
                                scheduleText += CStr(Val(nudDay.Value)) + ADGlobal.aal
                            End If
                        Case ADGlobal.zh
                            Dim weekDays As String = String.Empty
                            ' Checked day captions are joined with ADGlobal.qo, starting from
                            ' Sunday: Sunday and Wednesday checked give chkSun.Text, qo,
                            ' chkWed.Text. When no day is checked, no weekly part is added.
                            weekDays = CStr(IIf(chkSun.Checked, chkSun.Text, ""))
                            weekDays &= IIf(chkMon.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkMon.Text, "")
                            weekDays &= IIf(chkTue.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkTue.Text, "")
                            weekDays &= IIf(chkWed.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkWed.Text, "")
                            weekDays &= IIf(chkThu.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkThu.Text, "")
                            weekDays &= IIf(chkFri.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkFri.Text, "")
                            weekDays &= IIf(chkSat.Checked, IIf(weekDays <> String.Empty, ADGlobal.qo, "") & chkSat.Text, "")
                            If weekDays = "" Then Exit Select
                            scheduleText += ADGlobal.aaj + weekDays + ADGlobal.aam
                            If Val(nudWeek.Value) = 1 Then
                                scheduleText += ADGlobal.aan
                            Else
                                scheduleText += CStr(Val(nudWeek.Value)) + ADGlobal.aao
                            End If
                        Case ADGlobal.zd
                            scheduleText += ADGlobal.aap
                            If optDay.Checked Then
                                scheduleText += ADGlobal.aaq + CStr(Val(nudMonthDay.Value))
                            ElseIf optWeekPart.Checked Then
                                scheduleText += ADGlobal.aar + LCase(cmbWeekPart.Text) + ADGlobal.Ң + cmbDayOfWeek.Text.Substring(0, 3)
                            End If
                            Dim months As String = ADGlobal.aas
                            ' SelectedMonths is a '|'-separated list. Twelve or more pieces keep
                            ' the ADGlobal.aas text, and fewer list each non-blank name as its
                            ' first three letters in proper case: "JANUARY|MARCH|" splits into
                            ' three pieces and yields "Jan", qo, "Mar", skipping the blank piece.
                            Dim monthArray = trigger.SelectedMonths.Split("|"c)
                            If (monthArray.Length < 12) Then
                                months = String.Empty
                                For Each m As String In monthArray
                                    If Not String.IsNullOrWhiteSpace(m) Then
                                        months &= IIf(months <> String.Empty, ADGlobal.qo, "") & StrConv(m.Trim().Substring(0, 3), VbStrConv.ProperCase)
                                    End If
                                Next
                            End If
                            scheduleText += ADGlobal.aat & months
                        Case ADGlobal.zn
                            scheduleText += ADGlobal.aap & dtpOnce.Value.ToShortDateString
                        Case ADGlobal.zo
                            scheduleText = ADGlobal.aau
                        Case ADGlobal.zp
                            scheduleText = ADGlobal.aav
                        Case ADGlobal.zq
                            scheduleText = ADGlobal.aaw
                    End Select

                    'Add Start and end date

                    Try
                        ' Start and end dates are appended only for indexes 0 to 2. The end date
                        ' is added only when HasEndDate is set, EndDateTime is not CStr(ADGlobal.zc),
                        ' and the end falls on or after the start day.
                        If cmbScheduledTask.SelectedIndex < 3 Then
                            If trigger.StartDateTime.ToString <> "" Then
                                trigger.StartDateTime.ToString(ADGlobal.zz)
                                scheduleText += ADGlobal.aax & trigger.StartDateTime.ToShortDateString
                            End If
                            If trigger.StartDateTime.ToString <> "" Then
                                If trigger.HasEndDate And trigger.EndDateTime <> CStr(ADGlobal.zc) Then
                                    ' Whole days are compared: an end on the start day gives 0 and
                                    ' is shown, while an end one day earlier gives -1 and is left
                                    ' out.
                                    If (DateDiff(DateInterval.Day, trigger.StartDateTime, trigger.EndDateTime) >= 0 And trigger.HasEndDate) Then
                                        Dim endDate As String = trigger.EndDateTime.ToString(ADGlobal.zz)
                                        scheduleText += ADGlobal.aay & endDate
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure while adding dates is logged here, so the text built so far
                        ' still reaches the label.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.aaz, ADGlobal.aba, ADGlobal.abb, ex.Message)
                    End Try
                End If
            End If

            lblScheduleDescription.Text = scheduleText
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.aba, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Day-of-month and week-part modes exclude each other: the day number is enabled for optDay
    ''' and the two combos otherwise. A disabled combo gets the Control background and an enabled
    ''' one the Window background.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()
        Dim isDayChecked As Boolean = optDay.Checked
        DisplayScheduleDescription()
        nudMonthDay.Enabled = isDayChecked
        cmbDayOfWeek.Enabled = Not isDayChecked
        cmbDayOfWeek.BackColor = IIf(isDayChecked, SystemColors.Control, SystemColors.Window)
        cmbWeekPart.Enabled = Not isDayChecked
        cmbWeekPart.BackColor = IIf(isDayChecked, SystemColors.Control, SystemColors.Window)
    End Sub

    ''' <summary>
    ''' The previous options group is hidden before a new one is picked, so at most one group is
    ''' visible. Indexes 4 and 5 show none, and only indexes 0 to 3 enable the start time and
    ''' Advanced controls, and then only while create-schedule is checked.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim showStartTime As Boolean = True
        IsDirty = True
        If currentGroup IsNot Nothing Then
            currentGroup.Visible = False
        End If
        Select Case cmbScheduledTask.SelectedIndex
            Case 0
                currentGroup = grpScheduleDaily
            Case 1
                currentGroup = grpScheduleWeekly
            Case 2
                currentGroup = grpScheduleMonthly
            Case 3
                currentGroup = grpScheduleOnce
            Case 4, 5
                currentGroup = Nothing
            Case 6
                currentGroup = grpScheduleIdle
        End Select

        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                showStartTime = True
            Case 4, 5, 6
                showStartTime = False
        End Select
        lblStartTime.Enabled = optCreateSchedule.Checked And showStartTime
        dtpStartTime.Enabled = optCreateSchedule.Checked And showStartTime
        cmdAdvanced.Enabled = optCreateSchedule.Checked And showStartTime
        If currentGroup IsNot Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Copies the first stored trigger into the controls. When scheduling is off, the stored
    ''' trigger's run type is itself set to Once, so the combo opens on Once and that object is
    ''' changed too, not just the display.
    ''' </summary>
    Private Sub InitializeScheduleSettings()
        Try
            optCreateSchedule.Checked = _taskSettings.ScheduleSettings.EnableSchedule
            Dim scheduleEnabled As Boolean = _taskSettings.ScheduleSettings.EnableSchedule
            Dim vistaMajorVersion As Integer = Environment.OSVersion.Version.Major

            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim trigger As PelveraTaskScheduler.ScheduleTrigger = Enumerable.FirstOrDefault(_taskSettings.ScheduleSettings.Triggers)
                    If Not trigger Is Nothing Then

                        Dim startTime As Object = trigger.StartDateTime
                        If Not _taskSettings.ScheduleSettings.EnableSchedule Then
                            trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Once
                        End If
                        txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                        _userName = _taskSettings.ScheduleSettings.UserName
                        ' Run types above 2 move down one index because WeekPartDay (3) shares the
                        ' monthly entry at index 2: WeekPartDay gives 2, Once (4) gives 3 and Idle
                        ' (7) gives 6.
                        If trigger.ScheduleRunType > 2 Then
                            cmbScheduledTask.SelectedIndex = trigger.ScheduleRunType - 1
                        Else
                            cmbScheduledTask.SelectedIndex = trigger.ScheduleRunType
                        End If

                        dtpStartTime.Value = startTime
                        Select Case trigger.ScheduleRunType
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Daily '0
                                nudDay.Value = trigger.DaysInterval
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Weekly '1
                                nudWeek.Value = trigger.WeeksInterval
                                Dim weekDays As String = trigger.SelectedWeekDays
                                ' A day is ticked when its upper-cased caption occurs anywhere in
                                ' SelectedWeekDays, which SaveScheduleSettings stores upper-cased.
                                chkMon.Checked = weekDays.IndexOf(chkMon.Text.ToUpper) > -1
                                chkTue.Checked = weekDays.IndexOf(chkTue.Text.ToUpper) > -1
                                chkWed.Checked = weekDays.IndexOf(chkWed.Text.ToUpper) > -1
                                chkThu.Checked = weekDays.IndexOf(chkThu.Text.ToUpper) > -1
                                chkFri.Checked = weekDays.IndexOf(chkFri.Text.ToUpper) > -1
                                chkSat.Checked = weekDays.IndexOf(chkSat.Text.ToUpper) > -1
                                chkSun.Checked = weekDays.IndexOf(chkSun.Text.ToUpper) > -1
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Monthly '2
                                optDay.Checked = True
                                InvalidateScheduleTaskMonthly()
                                nudMonthDay.Value = trigger.DaysOfMonth
                            Case PelveraTaskScheduler.ScheduleTaskRunType.WeekPartDay '3
                                optWeekPart.Checked = True
                                InvalidateScheduleTaskMonthly()
                                ' Separators (ADGlobal.zs) are removed before the values are
                                ' matched against the combos' SelectedValue.
                                Dim weekPart As Object = trigger.SelectedWeekParts.Replace(ADGlobal.zs, String.Empty)
                                Dim daysOfWeek As Object = trigger.SelectedWeekDays.Replace(ADGlobal.zs, String.Empty)
                                cmbWeekPart.SelectedValue = weekPart
                                cmbDayOfWeek.SelectedValue = daysOfWeek
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Once '4
                                dtpOnce.Value = startTime
                            Case PelveraTaskScheduler.ScheduleTaskRunType.Idle ' 7
                                nudIdle.Value = _taskSettings.ScheduleSettings.IdleInterval
                        End Select
                    End If
                End If
            End If

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.aac, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the runner action with the current task name, copies the run choice and run-as
    ''' name, writes the chosen type into the trigger, then records the category. Any exception is
    ''' logged and the rest of the save is skipped, including SerializeGroups.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Try
            Dim scheduledTrigger As PelveraTaskScheduler.ScheduleTrigger
            Dim scheduleTriggerList As List(Of PelveraTaskScheduler.ScheduleTrigger)
            Dim listScheduleTaskAction As New List(Of PelveraTaskScheduler.ScheduleTaskAction)
            Dim runnerAction As New PelveraTaskScheduler.ScheduleTaskAction
            runnerAction.ScheduleTaskRunnerArguments = ADGlobal.zk + _taskSettings.TaskName + ADGlobal.zk
            runnerAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath + ADGlobal.zl
            listScheduleTaskAction.Add(runnerAction)
            _taskSettings.ScheduleSettings.Actions = listScheduleTaskAction
            _taskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked
            ' An empty run-as box leaves the stored user name unchanged.
            If txtRunAs.Text <> "" Then
                _taskSettings.ScheduleSettings.UserName = (txtRunAs.Text)
            End If
            scheduleTriggerList = New List(Of PelveraTaskScheduler.ScheduleTrigger)
            scheduledTrigger = New PelveraTaskScheduler.ScheduleTrigger
            ' The first existing trigger is edited in place. The freshly built trigger is kept
            ' only when Triggers is Nothing or empty, at 1491.
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    scheduledTrigger = _taskSettings.ScheduleSettings.Triggers(0)
                End If
            End If
            scheduledTrigger.EnableSchedule = optCreateSchedule.Checked
            Select Case cmbScheduledTask.Text
                Case ADGlobal.zm 'Daily - 0
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Daily
                    scheduledTrigger.DaysInterval = Val(nudDay.Value)
                Case ADGlobal.zh 'Weekly - 1
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Weekly
                    scheduledTrigger.WeeksInterval = nudWeek.Value
                    Dim weekDays As String = String.Empty
                    weekDays = CStr(IIf(chkSun.Checked, ADGlobal.zr, ""))
                    ' Joins the ADGlobal day codes with ADGlobal.zs, starting from Sunday, in the
                    ' same way as the description, and stores them upper-cased for
                    ' InitializeScheduleSettings to search.
                    weekDays &= CStr(IIf(chkMon.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zt, ""))
                    weekDays &= CStr(IIf(chkTue.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zu, ""))
                    weekDays &= CStr(IIf(chkWed.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zv, ""))
                    weekDays &= CStr(IIf(chkThu.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zw, ""))
                    weekDays &= CStr(IIf(chkFri.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zx, ""))
                    weekDays &= CStr(IIf(chkSat.Checked, IIf(weekDays <> String.Empty, ADGlobal.zs, "") & ADGlobal.zy, ""))
                    scheduledTrigger.SelectedWeekDays = weekDays.ToUpper
                Case ADGlobal.zd 'Montly - 2
                    ' Monthly saves either a day number (Monthly) or a week part and weekday taken
                    ' from the combo texts (WeekPartDay), depending on optDay.
                    If optDay.Checked Then
                        scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Monthly
                        scheduledTrigger.DaysOfMonth = CStr(Val(nudMonthDay.Value))
                    Else
                        scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.WeekPartDay
                        scheduledTrigger.SelectedWeekParts = cmbWeekPart.Text
                        scheduledTrigger.SelectedWeekDays = cmbDayOfWeek.Text
                    End If
                Case ADGlobal.zn 'Once - 3
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Once
                    scheduledTrigger.StartDateTime = dtpOnce.Value
                Case ADGlobal.zo 'Onlogon - 4
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.OnWindowsLogon
                Case ADGlobal.zp 'Now - 5
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.RunNow
                Case ADGlobal.zq 'Idle - 6
                    scheduledTrigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Idle
                    _taskSettings.ScheduleSettings.IdleInterval = nudIdle.Value
            End Select

            Select Case cmbScheduledTask.SelectedIndex
                Case 0, 1, 2
                    ' For daily, weekly and monthly the start becomes today's date joined with the
                    ' picker's time through the ADGlobal.aaa format. For Once it is dtpOnce's date
                    ' with the picker's time, replacing the value set above. Types 4 to 6 keep the
                    ' trigger's previous start.
                    scheduledTrigger.StartDateTime = Convert.ToDateTime(String.Format(ADGlobal.aaa, DateTime.Today.Date.ToShortDateString, dtpStartTime.Value.ToString(ADGlobal.zz)))
                Case 3
                    scheduledTrigger.StartDateTime = Convert.ToDateTime(String.Format(ADGlobal.aaa, dtpOnce.Value.Date.ToShortDateString, dtpStartTime.Value.ToString(ADGlobal.zz)))
            End Select
            If _taskSettings.ScheduleSettings.Triggers Is Nothing OrElse _taskSettings.ScheduleSettings.Triggers.Count = 0 Then
                scheduleTriggerList.Add(scheduledTrigger)
                _taskSettings.ScheduleSettings.Triggers = scheduleTriggerList
            End If
            'Retrieving categories(Based on User's choice)
            SerializeGroups()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.aab, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the task under its chosen category in the category XML file. The task's entry is
    ''' removed from the first ADGlobal.sa element that lists it, then a new ADGlobal.zi element
    ''' holding the name goes under the first ADGlobal.sa element whose ADGlobal.ph attribute equals
    ''' the category. With an empty colour list nothing is written.
    ''' </summary>
    Private Sub SerializeGroups()
        If cbColor.Items.Count > 0 Then
            Try
                Dim colorEntry As ColorInfo
                Dim catValue As String
                colorEntry = CType(cbColor.SelectedItem, ColorInfo)
                _taskSettings.CategoryName = colorEntry.Name
                catValue = Pelvera.DMS.TaskManager.CategoryFilePath
                If Not File.Exists(catValue) Then
                    ' A missing file is first created with an empty root, so the Load below has a
                    ' document to read.
                    CreateFile(catValue)
                End If
                Dim doc As New XmlDocument
                ' With no resolver, loading the file fetches no external DTDs or entities.
                doc.XmlResolver = Nothing
                doc.Load(catValue)
                Dim nodelist As XmlNodeList = doc.GetElementsByTagName(ADGlobal.sa)
                If Not nodelist Is Nothing Then
                    Dim recordExists As Boolean = False
                    Dim fullCount As Integer = 0
                    Dim toBeSerializedNode As XmlNode
                    ' fullCount counts ADGlobal.sa elements up to the one holding the task's
                    ' entry, so the removal can find that element again by position. Only the
                    ' first match is removed.
                    For Each node As XmlElement In nodelist
                        For Each childnode As XmlElement In node.ChildNodes
                            If childnode.InnerText = _taskSettings.TaskName Then
                                toBeSerializedNode = childnode
                                recordExists = True
                                Exit For
                            End If
                        Next
                        If recordExists = True Then
                            doc.DocumentElement.GetElementsByTagName(ADGlobal.sa)(fullCount).RemoveChild(toBeSerializedNode)
                            Exit For
                        End If
                        fullCount += 1
                    Next
                End If
                If Not nodelist Is Nothing Then
                    Dim count As Integer = 0
                    For Each childnode As XmlElement In nodelist
                        If childnode.Attributes.Item(ADGlobal.ph).Value = _taskSettings.CategoryName Then
                            Dim nodeWriter As XmlWriter

                            ' The navigator's AppendChild writer adds what it writes as the
                            ' element's last child; the node exists only after the writer is
                            ' closed. If no element matches the category, the task is removed
                            ' above and not re-added.
                            nodeWriter = doc.DocumentElement.GetElementsByTagName(ADGlobal.sa)(count).CreateNavigator.AppendChild
                            nodeWriter.WriteElementString(ADGlobal.zi, _taskSettings.TaskName)
                            nodeWriter.Flush()
                            nodeWriter.Close()
                            Exit For
                        End If
                        count += 1
                    Next
                End If
                doc.Save(catValue)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.zj, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes an XML declaration and an empty root element named ADGlobal.а. Closing the
    ''' XmlTextWriter also closes the FileStream under it, which releases the file for the later
    ''' Load.
    ''' </summary>
    Private Sub CreateFile(ByVal filePath As String)
        Dim stream As FileStream = File.Create(filePath)
        Dim textWriter As New XmlTextWriter(stream, Nothing)

        textWriter.WriteStartDocument()
        textWriter.WriteStartElement(ADGlobal.а)
        textWriter.WriteEndElement()
        textWriter.WriteEndDocument()
        textWriter.Flush()
        textWriter.Close()
    End Sub

    ''' <summary>
    ''' Returns -1 when the weekly type is not selected, 1 when at least one day is ticked, and 0
    ''' when none is.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = ADGlobal.zh Then
            Return IIf(chkMon.Checked Or chkTue.Checked Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked Or chkSun.Checked, 1, 0)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Only for monthly by day: the day is valid if the text made by joining it, one entry of the
    ''' first trigger's list and the current year with ADGlobal.zg passes IsDate for at least one
    ''' entry. The list is reached late-bound through the names ADGlobal.ze and ADGlobal.zf, split
    ''' on '|'.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        Dim isDayValid As Boolean = True

        If cmbScheduledTask.Text = ADGlobal.zd And _
        optDay.Checked = True Then

            ' With no trigger list or an empty one, the day is accepted without a check.
            If _taskSettings.ScheduleSettings.Triggers IsNot Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim trigger As Object
                Dim months() As String
                trigger = _taskSettings.ScheduleSettings.Triggers(0)
                ' When the late-bound list is Nothing, -1 is returned, so validation goes on
                ' without checking the day.
                If CallByName(trigger, ADGlobal.ze, CallType.Get) IsNot Nothing Then
                    months = CType(CallByName(CallByName(trigger, ADGlobal.ze, CallType.Get), ADGlobal.zf, CallType.Get, New Char() {"|"c}), String())
                    Dim i As Integer = 0
                    For i = 0 To months.Length() - 1
                        If IsDate(nudMonthDay.Text + ADGlobal.zg + Trim(months(i)) + ADGlobal.zg & Year(Now) _
                    ) Then
                            Exit For
                        End If
                    Next
                    ' The loop leaves early at the first accepted entry; if none is accepted i
                    ' ends at months.Length, which marks the day invalid. With three entries and
                    ' none accepted, i ends at 3, which is greater than 2.
                    If i > months.Length() - 1 Then
                        isDayValid = False
                    End If
                Else
                    Return -1
                End If
            End If

            Return IIf(isDayValid, 1, 0)
        Else
            Return -1
        End If
    End Function

    Private Function ParseDateTime(ByVal dateValue As String) As DateTime
        Dim parsedValue As DateTime = Date.Now
        Try
            parsedValue = DateTime.ParseExact(dateValue, ADGlobal.zc, Nothing)
        Catch ex As Exception
            parsedValue = DateTime.Now
        End Try
        Return parsedValue
    End Function

    Private Function ParseDate(ByVal dateValue As String) As DateTime
        Dim parsedValue As DateTime = Date.Now
        Try
            parsedValue = DateTime.ParseExact(dateValue, ADGlobal.fx, CultureInfo.InvariantCulture)
        Catch ex As Exception
            parsedValue = DateTime.Now
        End Try
        Return parsedValue
    End Function

    Private Function ParseStartTime(ByVal timeValue As String) As DateTime
        Dim parsedValue As DateTime = Date.Now
        Try
            parsedValue = DateTime.ParseExact(timeValue, ADGlobal.zb, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            parsedValue = DateTime.Now
        End Try
        Return parsedValue
    End Function

    ''' <summary>
    ''' Shows the start picker in the current culture's short time pattern, so only the time of day
    ''' is displayed and edited; a failure is logged and the default format kept.
    ''' </summary>
    Private Function InitializeStartTimePicker()
        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.za, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' When scheduling is chosen and the box differs (ignoring case) from the current account,
    ''' built from two environment values joined by ADGlobal.xk, the box is reset to that account
    ''' and a balloon with ADGlobal.yy is shown for 5000 ms, five seconds.
    ''' </summary>
    Private Sub InvalidateRunAsText()
        Try
            If optCreateSchedule.Checked Then
                txtRunAs.ReadOnly = False
                If Not String.Equals(txtRunAs.Text, Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx), StringComparison.InvariantCultureIgnoreCase) Then
                    txtRunAs.Text = Environ(ADGlobal.yw) + ADGlobal.xk + Environ(ADGlobal.yx)
                    'To show the balloontip regarding takes the own account if the user changes the username
                    BaloonTip.SetToolTip(txtRunAs, ADGlobal.yy)
                    BaloonTip.Show(ADGlobal.yy, txtRunAs, 5000)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yz, ex.Message)
        End Try
    End Sub

    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim index As Integer = sender.FindStringExact(find)
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.xf, ex.Message)
        End Try
    End Sub

    Private Sub ShowBaloonTip()

    End Sub

    ''' <summary>
    ''' After OK the category list is reloaded so categories added in the dialog appear, and the
    ''' dialog's choice is selected by name; a name missing from the reload falls back to the blank
    ''' entry.
    ''' </summary>
    Private Sub btnCatogory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCatogory.Click
        Dim category As New Pelvera.XPlica.UIManagement.Dialogs.CategoriesList(False)
        If category.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            DeserializeActiveGroups()
            SetCategoryColor(category.SelectedCategory.Name)
        End If
        category.Dispose()
    End Sub

    ''' <summary>
    ''' A Nothing name leaves the selection alone. An empty name or one not in cbColor goes to
    ''' BlankSet, which selects the blank entry only if it has to add it.
    ''' </summary>
    Private Sub SetCategoryColor(ByVal CategoryName As String)
        If CategoryName IsNot Nothing Then
            If Not String.IsNullOrEmpty(CategoryName) Then
                Dim foundColor As Boolean = False
                For Each item As Object In cbColor.Items
                    Try
                        If DirectCast(item, ColorInfo).Name = CategoryName Then
                            foundColor = True
                            cbColor.SelectedItem = item
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yv, ex.Message)
                    End Try
                Next
                If Not foundColor Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws each entry as a colour swatch and its name. The swatch is 15 pixels wide, inset
    ''' 2 pixels and 5 pixels shorter than the row, so a 20-pixel row gets a 15-pixel swatch. The
    ''' name starts 5 pixels to its right and is centred vertically.
    ''' </summary>
    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try
            If e.Index >= 0 Then
                Dim changecolor As ColorInfo = CType(cbColor.Items(e.Index), ColorInfo)
                e.DrawBackground()
                Dim rcBox As New Rectangle
                rcBox.X = e.Bounds.X + 2
                rcBox.Y = e.Bounds.Y + 2
                rcBox.Width = 15
                rcBox.Height = e.Bounds.Height - 5
                Using swatchBrush As New SolidBrush(changecolor.Color)
                    e.Graphics.FillRectangle(swatchBrush, rcBox)
                End Using
                e.Graphics.DrawRectangle(SystemPens.WindowText, rcBox)
                Dim br As Brush = SystemBrushes.WindowText
                e.Graphics.DrawString(changecolor.Name, Font, br, rcBox.X + rcBox.Width + 5, e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2)
                ' The focus rectangle is drawn unless the item's state includes NoFocusRect.
                If (e.State And System.Windows.Forms.DrawItemState.NoFocusRect) = 0 Then ' If control has focus, draw the focus rectangle
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yu, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refills cbColor from CategoryManager's map of names to colour strings. An entry whose colour
    ''' ColorConverter cannot parse is logged and skipped. After the refill BlankSet adds and
    ''' selects the blank entry unless a category already has its name, so callers must reselect a
    ''' category afterwards.
    ''' </summary>
    Private Sub DeserializeActiveGroups()
        Try
            cbColor.Items.Clear()
            Dim userInfos As Dictionary(Of String, String) = CategoryManager.DeserializeGroups()
            For Each userentry As KeyValuePair(Of String, String) In userInfos
                Try
                    Dim categoryColor As Color = Nothing
                    categoryColor = New ColorConverter().ConvertFromString(userentry.Value)
                    Dim key As String = userentry.Key
                    cbColor.Items.Add(New ColorInfo(categoryColor, key))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.ys, ex.Message)
                End Try
            Next
            BlankSet()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yt, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a white entry named ADGlobal.pe exists. It is selected only when it has to be
    ''' added; if such an entry is already in the list, the current selection is left unchanged.
    ''' </summary>
    Private Sub BlankSet()
        Dim empBlank As New ColorInfo(Color.White, ADGlobal.pe)
        Dim isBlankAvailable As Boolean = False
        For Each item As Object In cbColor.Items
            Try
                If DirectCast(item, ColorInfo).Name = ADGlobal.pe Then
                    isBlankAvailable = True
                    Exit For
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yr, ex.Message)
            End Try
        Next

        If Not isBlankAvailable Then
            cbColor.Items.Add(empBlank)
            cbColor.SelectedItem = empBlank
        End If
    End Sub

    ''' <summary>
    ''' Same matching as the string overload, but the name comes from the settings' CategoryName;
    ''' Nothing settings leave the selection alone.
    ''' </summary>
    Private Sub SetCategoryColor(ByVal currentSettings As TaskSettings)
        If currentSettings IsNot Nothing Then
            If Not String.IsNullOrEmpty(currentSettings.CategoryName) Then
                Dim foundColor As Boolean = False
                For Each item As Object In cbColor.Items
                    Try
                        If DirectCast(item, ColorInfo).Name = currentSettings.CategoryName Then
                            foundColor = True
                            cbColor.SelectedItem = item
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADGlobal.xe, ADGlobal.yq, ex.Message)
                    End Try
                Next

                If Not foundColor Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If


    End Sub

#End Region
End Class
End Namespace
