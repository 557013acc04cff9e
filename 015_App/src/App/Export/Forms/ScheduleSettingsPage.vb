' Wizard page that edits one export task: its name, description, category group, source-site
' credentials, and whether it runs now or as a scheduled task with a recurrence. Load fills the
' profile and group lists, then PopulateFromTask copies the shared TaskSettings into the controls.
' It does that only on the first display, and the credentials and run mode on every display.
' Change handlers set IsDirty and rebuild the schedule description label. ValidateInput checks the
' input and ends in ApplyChanges, which copies the controls back into TaskSettings only while
' IsDirty. It then writes the schedule fields and the task's group membership in Categories.xml.
' CurrentView tracks which recurrence group box is shown.
Imports System.IO
Imports System.Xml
Imports System.Globalization
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports AppEnvironment
Imports Logging
Imports SearchResultsUI
Imports ActivityReports
Imports Scheduling

Namespace App.Export.Forms
Partial Public Class ScheduleSettingsPage
    Implements Global.Wizard.IWizardPage

#Region "Declaration"

    ''' <summary>
    ''' Cancel is offered on this page in every state.
    ''' </summary>
    Public ReadOnly Property SupportsCancel As Boolean _
        Implements Global.Wizard.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean _
        Implements Global.Wizard.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator names no next view, so this page acts as
            ' the last step exactly when nothing follows it.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack As Boolean _
        Implements Global.Wizard.IWizardPage.SupportsBack
        Get
            ' Back and Next depend only on whether the navigator has a neighbouring view name, not
            ' on anything entered on this page.
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean _
        Implements Global.Wizard.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack As Boolean _
        Implements Global.Wizard.IWizardPage.ValidateOnBack
        Get
            ' Returning False marks this page as not needing ValidateInput when the user moves
            ' back.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Name as loaded by PopulateFromTask; it is empty for a task that has no name yet.
    ''' </summary>
    Dim CurrentTaskName As String = ""
    ''' <summary>
    ''' Guards PopulateFromTask so the controls are filled from TaskSettings only on the first
    ''' display. Later displays keep the user's edits to name, description, group and schedule.
    ''' </summary>
    Dim TaskLoaded As Boolean = False
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent. ManageScheduleView
    ''' checks for Nothing before hiding it.
    ''' </summary>
    Dim CurrentView As GroupBox
    ''' <summary>
    ''' Shared settings object that this page reads and writes. The constructor stores the one
    ''' passed in, but Initialize and PopulateFromTask replace it with the ExportNavigator's
    ''' instance.
    ''' </summary>
    Dim TaskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Run-as account as last loaded into txtRunAs. ValidateInput compares the current text and the
    ''' stored user name against it to decide whether the password dialog must be shown.
    ''' </summary>
    Dim CurrRunAsAcc As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' TaskSettings is assigned before InitializeComponent. CurrentView is set before any handler
    ''' can call ManageScheduleView, so the first switch hides the daily box. The warning image is a
    ''' 16x16 bitmap copy of the system icon, and the Using block disposes only the temporary Icon.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        TaskSettings = settings
        InitializeComponent()
        CurrentView = grpScheduleDaily
        UpdateDateTimeFormat()
        Using warningIcon As New Icon(SystemIcons.Warning, 16, 16)
            ProfilePictureBox.Image = warningIcon.ToBitmap()
        End Using
    End Sub

    ''' <summary>
    ''' Same setup as the public constructor, but it passes no view name to the base class and gives
    ''' no warning image to ProfilePictureBox.
    ''' </summary>
    Friend Sub New(ByVal settings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        TaskSettings = settings
        InitializeComponent()
        CurrentView = grpScheduleDaily
        UpdateDateTimeFormat()
    End Sub

#End Region

#Region "Form View"

    ''' <summary>Used when view gets controls focus</summary>
    Public Sub PopulateFromTask() Implements Global.Wizard.IWizardPage.UpdateDisplay

        'Load TaskSetting data From Navigator if not loaded

        If TaskLoaded = False Then

            ' CType raises an exception if the navigator is not an ExportNavigator. From here on,
            ' this page edits the navigator's own settings object.
            TaskSettings = CType(Navigator, ExportNavigator).TaskSettings

            ' Resetting every control to defaults first means that fields the stored run type does
            ' not cover still hold sensible values. For example, a Daily task leaves the weekly
            ' boxes at Monday only.
            InitScheduleTaskSettings()

            'Assign Task Names

            If TaskSettings.GetTaskName() <> String.Empty Then
                ' An existing task name is locked. Because the name checks in ValidateInput run
                ' only when txtExportTaskName is not ReadOnly, a loaded task skips the length,
                ' reserved-name, extension, character and duplicate tests.
                Me.txtExportTaskName.Text = TaskSettings.GetTaskName()
                Me.CurrentTaskName = TaskSettings.GetTaskName()
                Me.txtExportTaskName.ReadOnly = True
            Else
                Me.txtExportTaskName.Text = ""
                Me.CurrentTaskName = ""
            End If

            txtDescription.Text = TaskSettings.Description

            'Load schedule Settings

            InitScheduleTaskGUI()

            ' The settings say the task is scheduled, but TaskExists(name, True) finds no such
            ' task. The page is then marked dirty and HasPasswordChanged is set. ValidateInput
            ' will offer the password dialog if the stored password is blank or equals the literal
            ' it compares against, and ApplyChanges will rewrite the schedule settings.
            If ScheduleTaskSettings.TaskExists(TaskSettings.ScheduleSettings.ScheduleTaskName, True) = False AndAlso TaskSettings.ScheduleSettings.EnableSchedule Then
                IsDirty = True
                TaskSettings.ScheduleSettings.HasPasswordChanged = True
            End If

            'assign group name

            If TaskSettings.Category <> String.Empty Then
                ' The category is matched by exact name. If no item matches, the "[None]" entry
                ' that FillGroupList selected stays selected.
                For Each item As GroupItem In Me.GroupList.Items
                    If item.Name = TaskSettings.Category Then
                        Me.GroupList.SelectedItem = item
                        Exit For
                    End If
                Next
            End If

            TaskLoaded = True
        End If

        ' This block runs on every display, not only the first, so the credential option always
        ' mirrors TaskSettings.SourceSite as it is now.
        If TaskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
            Me.UseCurrentUserContextOption.Checked = True
            ProfilePictureBox.Visible = False
            ' The Tag string records whether the warning icon belongs to the current profile.
            ' UseStoredProfileOption_CheckedChanged shows the icon again only when Tag is not
            ' blank.
            Me.ProfilePictureBox.Tag = String.Empty
        Else
            Me.UseStoredProfileOption.Checked = True
            ' A stored profile that still exists is selected by name and the warning stays hidden.
            If CredentialHelper.ProfileExists(TaskSettings.SourceSite.DomainUserName) Then
                ProfilePictureBox.Visible = False
                Me.ProfilePictureBox.Tag = String.Empty

                Selectcombo(ProfileList, TaskSettings.SourceSite.DomainUserName)
            Else
                ' Tag is set to "show" so that switching the credential option away and back makes
                ' the warning icon visible again.
                ProfilePictureBox.Visible = True
                ProfilePictureBox.Tag = "show"
                Me.TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Warning
                Me.TaskSettingsToolTip.ToolTipTitle = "ë¶ä"
                Me.TaskSettingsToolTip.SetToolTip(ProfilePictureBox, "The profile name, '" & TaskSettings.SourceSite.DomainUserName & "' does not exist. Please scroll the profiles list and select a valid profile.")
                ' Set unavailable, default to an empty profile
                ProfileList.SelectedIndex = -1
                ' Selectcombo sets the index from FindStringExact, which gives -1 when the name is
                ' missing. The list therefore ends with no selection unless the name appears in it
                ' after all.
                Selectcombo(ProfileList, TaskSettings.SourceSite.DomainUserName)

            End If

        End If

        ' Runs last, so the run-now or schedule choice and txtRunAs come from the stored schedule
        ' settings on every display, replacing what InitScheduleTaskGUI or the user put there.
        ReadTaskSettings()

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, after showing a message. The
    ''' order is: task name (only while it is editable), then the stored profile, then the schedule
    ''' rules, then the password prompt. Success always ends in ApplyChanges, so a True result means
    ''' TaskSettings has been updated.
    ''' </summary>
    Public Function ValidateInput() As Boolean Implements Global.Wizard.IWizardPage.ValidateView

        Dim objAppPaths As New AppPaths()
        Dim strCaption As String = "Scheduled Task"

        ' Forcing IsDirty makes the ApplyChanges call at the end do its full write even if nothing
        ' was edited.
        IsDirty = True

        'If task name is empty
        If txtExportTaskName.Text.Trim.Length = 0 Then
            MessageBox.Show("Task name cannot be empty. Please enter a valid task name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        If txtExportTaskName.ReadOnly = False Then
            'TaskName should not exceed more than 100 characters
            If txtExportTaskName.Text.Trim.Length > 100 Then
                MessageBox.Show("Task name cannot be longer than 100 characters. Please provide a valid task name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' These comparisons ignore case, so any spelling of the reserved name is caught
            ' here.
            If String.Equals(txtExportTaskName.Text.Trim, "DEFAULT", StringComparison.OrdinalIgnoreCase) Or String.Equals(txtExportTaskName.Text.Trim, "DEFAULT.SPLX", StringComparison.OrdinalIgnoreCase) Then
                MessageBox.Show("Task name 'Default' is reserved. Please choose a different name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            'If task name is prefixed with .splx then show message to user
            If txtExportTaskName.Text.Trim.StartsWith(".splx") Then
                MessageBox.Show("Task name cannot be prefixed with '.splx'. Please remove the prefix and provide a valid task name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            'If task name contains the extension .splx then show a warning message 
            If txtExportTaskName.Text.Trim.Contains(".splx") Then
                MessageBox.Show("The task name provided contains the given file extension (.splx) to a certain extent. Please provide a valid task name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            '*** validate the Task Name for special charecters
            If Not AppPaths.IsValidTaskName(txtExportTaskName.Text.Trim()) Then
                MessageBox.Show(Me, String.Format("The {0} name contains invalid characters. Please provide a valid {0} name.", "task"), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtExportTaskName.Select()
                Return False
            End If

            'check for the duplicate task name
            If AppPaths.TaskExists(txtExportTaskName.Text.Trim) Then
                MessageBox.Show("A task with name '" & txtExportTaskName.Text.Trim & "' already exists. Please choose a different name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtExportTaskName.Select()
                Return False
            End If
        End If

        ' The profile is required only with the stored-profile option. The current-user option
        ' needs no list selection.
        If UseStoredProfileOption.Checked Then
            Dim ProfileName As String = Me.ProfileList.Text.Trim()
            If String.IsNullOrEmpty(ProfileName) Then
                ShowControlError(ProfileList, "Please select a valid profile", ProductInfo.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If Me.optCreateSchedule.Checked Then

            ' The two TaskExists calls differ only in their second argument. A name found with
            ' False but not with True gets a warning. For a locked existing task the message says
            ' its settings cannot be changed from here. For a new name the user is asked for
            ' another one and focus returns to the name box.
            If ScheduleTaskSettings.TaskExists(Me.txtExportTaskName.Text.Trim, True) = False AndAlso ScheduleTaskSettings.TaskExists(Me.txtExportTaskName.Text.Trim, False) Then
                If txtExportTaskName.ReadOnly Then
                    MessageBox.Show("The scheduled task, '" & Me.txtExportTaskName.Text.Trim & "' was added manually through a script or the Task Scheduler. You won't be able to modify the settings. Either edit the job manually or choose a different task name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show("The scheduled task, '" & Me.txtExportTaskName.Text.Trim() & "' already exists. Please choose a different name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtExportTaskName.Select()
                End If
                Return False
            End If

            'If run as user name is empty
            If txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show("Run as user name cannot be empty. Please enter a valid user name.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            'TaskScheduler requires at least one day must be selected for weekly schedule task
            If Me.EnableWeeklyScheduleDays() = 0 Then
                MessageBox.Show("Atleast one week day must be selected.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            'TaskScheduler requires at least one month must be selected for monthly schedule task
            If Me.EnableMonthlyScheduleDays() = 0 Then
                MessageBox.Show("Atleast one month should be selected.", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            'If run as user name or password is changed then ask for password 
            If (txtRunAs.Text.Trim <> CurrRunAsAcc Or TaskSettings.ScheduleSettings.UserName <> CurrRunAsAcc Or TaskSettings.ScheduleSettings.HasPasswordChanged) AndAlso (TaskSettings.ScheduleSettings.Password = "VT0brZ" Or TaskSettings.ScheduleSettings.Password.Trim.Length = 0) Then
                Dim ObjPasswordDialog As New PasswordDialog(TaskSettings.ScheduleSettings)
                ' Only the OK path copies the dialog values with DoDataExchange(False) and applies
                ' the changes. Cancelling returns False, so the wizard stays on this page.
                If ObjPasswordDialog.ShowDialog(Me.FindForm) = DialogResult.OK Then
                    IsDirty = True
                    ObjPasswordDialog.DoDataExchange(False)
                    ObjPasswordDialog.Dispose()
                    ObjPasswordDialog = Nothing
                    ApplyChanges()
                    Return True
                End If
                ObjPasswordDialog.Dispose()
                ObjPasswordDialog = Nothing
                Return False
            End If
        End If
        ApplyChanges()

        Return True
    End Function

    ''' <summary>
    ''' Name and description are copied on every call. Everything else is written only while
    ''' IsDirty, which is then cleared, so a Save right after a successful ValidateInput does not
    ''' write the schedule a second time.
    ''' </summary>
    Public Sub ApplyChanges()

        TaskSettings.SetTaskName(txtExportTaskName.Text.Trim())
        TaskSettings.Description = txtDescription.Text.Trim()

        If IsDirty Then
            ' Records the run-now choice through AppPaths so that it is stored apart from
            ' TaskSettings.
            AppPaths.SetRunNow(optRunNow.Checked)
            IsDirty = False

            If UseCurrentUserContextOption.Checked Then
                TaskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                TaskSettings.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                TaskSettings.SourceSite.SaveCredentials = False
            ElseIf UseStoredProfileOption.Checked Then
                TaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                TaskSettings.SourceSite.DomainUserName = ProfileList.Text
                TaskSettings.SourceSite.SaveCredentials = True

                Dim ProfileName As String = ProfileList.Text
                ' This case is only logged: the profile is missing, its name equals the default
                ' profile name ignoring case, and the default profile is not configured. The
                ' selection is saved anyway.
                If Not CredentialHelper.ProfileExists(ProfileName) AndAlso String.Equals(CredentialHelper.GetDefaultProfileName(), ProfileName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not CredentialHelper.IsDefaultProfileConfigured() Then
                    LogManager.Instance().WriteToLog("Export", "ApplyChanges", "The selected profile is not available.")
                End If
            End If

            ' Writing the schedule fields also calls SaveGroupInfo, so category membership is
            ' saved only while IsDirty.
            WriteTasksSettingsFromForm()
        End If

    End Sub

#End Region

#Region "Properties and Methods"

    ''' <summary>Load form fields</summary>
    Private Sub ReadTaskSettings()

        If TaskSettings.ScheduleSettings.EnableSchedule Then
            Me.optCreateSchedule.Checked = True
            Me.txtRunAs.Text = TaskSettings.ScheduleSettings.UserName
            CurrRunAsAcc = TaskSettings.ScheduleSettings.UserName
        Else
            Me.optRunNow.Checked = True
            Me.txtRunAs.Text = Environ("USERDOMAIN") & "\" & Environ("username")
            CurrRunAsAcc = Environ("USERDOMAIN") & "\" & Environ("username")
        End If

        ' The spsShared provider cannot use a stored profile, so that option is disabled and the
        ' current-user context is forced.
        If TaskSettings.SourceSite.Provider = StsProvider.spsShared Then
            EnableUseStoreProfileLogin(False)
            Me.UseCurrentUserContextOption.Checked = True
        Else
            EnableUseStoreProfileLogin(True)
        End If

        ' Run-as is read-only whenever the task must run as the logged-on user (see
        ' CurrentLoginUserRequirement).
        Me.txtRunAs.ReadOnly = CurrentLoginUserRequirement

    End Sub

    ''' <summary>
    ''' Takes the navigator's settings object so any later call edits the same TaskSettings as the
    ''' rest of the wizard.
    ''' </summary>
    Public Overloads Overrides Sub Initialize()
        MyBase.Initialize()

        TaskSettings = CType(Navigator, ExportNavigator).TaskSettings

    End Sub

    ''' <summary>
    ''' Both lists must be filled before PopulateFromTask, because it selects the stored profile and
    ''' category inside them.
    ''' </summary>
    Public Overloads Overrides Sub Load()
        MyBase.Load()

        'Initialize available profiles
        ReadProfileList()
        FillGroupList()
        PopulateFromTask()

    End Sub

    ''' <summary>
    ''' Delegates to ValidateInput, so a successful Validate has already applied the changes to
    ''' TaskSettings.
    ''' </summary>
    Public Overloads Overrides Function Validate() As Boolean
        Return Me.ValidateInput

    End Function

    ''' <summary>
    ''' ApplyChanges runs before MyBase.Save so the updated values are already in TaskSettings when
    ''' the base save runs.
    ''' </summary>
    Public Overloads Overrides Sub Save()
        ApplyChanges()
        MyBase.Save()

    End Sub

    Private Sub txtExportTaskName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True

    End Sub

    ''' <summary>
    ''' Changing the recurrence type swaps the visible group box and refreshes the time controls and
    ''' the description.
    ''' </summary>
    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        ManageScheduleView()
    End Sub

    ''' <summary>
    ''' Shared by all three run-mode buttons. Because a radio switch raises CheckedChanged on both
    ''' the old and the new button, this body runs twice per click, and both runs read the final
    ''' state of optCreateSchedule. The current-user option's caption depends on the mode and the
    ''' provider.
    ''' </summary>
    Private Sub optRunLater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRunLater.CheckedChanged, optRunNow.CheckedChanged, optCreateSchedule.CheckedChanged
        Dim mloadSchedule As Boolean = Me.optCreateSchedule.Checked
        IsDirty = True
        WebSsoLinkLabel.Visible = False

        If mloadSchedule Then
            If TaskSettings.SourceSite.Provider = StsProvider.spsShared Then
                Me.UseCurrentUserContextOption.Text = "SharePoint impersonation"
                WebSsoLinkLabel.Visible = True
                Me.UseCurrentUserContextOption.Checked = True
            Else
                Me.UseCurrentUserContextOption.Text = "SharePoint server Admin"
            End If

            ' Going into schedule mode may force the run-as account to the current user, depending
            ' on the credential option.
            VerifySPAdminRight()

        Else
            Me.UseCurrentUserContextOption.Text = "Current User Credential"
        End If

        ScheduleSettingsBox.Visible = mloadSchedule
        ScheduleSettingsBox.Enabled = mloadSchedule
        ScheduleSettingsPanel.Enabled = mloadSchedule

        ' The recurrence view is rebuilt only in schedule mode. Otherwise the whole settings box
        ' is hidden and disabled.
        If mloadSchedule Then ManageScheduleView()

    End Sub

    ''' <summary>
    ''' HasPasswordChanged is set only on OK, which feeds the password-prompt condition in
    ''' ValidateInput.
    ''' </summary>
    Private Sub cmdPassword_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPassword.Click

        Dim ObjPasswordDialog As PasswordDialog = New PasswordDialog(TaskSettings.ScheduleSettings)

        If ObjPasswordDialog.ShowDialog(Me.FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            TaskSettings.ScheduleSettings.HasPasswordChanged = True
            ObjPasswordDialog.DoDataExchange(False)
        End If
        ObjPasswordDialog.Dispose()
        ObjPasswordDialog = Nothing

    End Sub

    ''' <summary>
    ''' DoDataExchange(True) is called before the dialog opens and DoDataExchange(False) only after
    ''' OK. The description is rebuilt afterwards because it reads the repeat count and duration
    ''' from ScheduleSettings.
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim ObjAdvancedSettings As AdvancedScheduleDialog = New AdvancedScheduleDialog(TaskSettings.ScheduleSettings)
        ObjAdvancedSettings.DoDataExchange(True)
        If ObjAdvancedSettings.ShowDialog(Me.FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            ObjAdvancedSettings.DoDataExchange(False)
            UpdateScheduleDescription()
        End If
        ObjAdvancedSettings.Dispose()
        ObjAdvancedSettings = Nothing
    End Sub

    ''' <summary>
    ''' The selected months are kept in ScheduleSettings.SelectedMonths, a "|"-separated list. Both
    ''' the month-day check in ValidateInput and the description read that list.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Dim ObjSelectedMonths As New SelectMonthsDialog(TaskSettings.ScheduleSettings)
        ObjSelectedMonths.DoDataExchange(True)
        If ObjSelectedMonths.ShowDialog(Me.FindForm) = DialogResult.OK Then
            IsDirty = True
            ObjSelectedMonths.DoDataExchange(False)
            UpdateScheduleDescription()
        End If
        ObjSelectedMonths.Dispose()
        ObjSelectedMonths = Nothing
    End Sub

    ''' <summary>
    ''' Each weekday box marks the page dirty and redraws the description, which lists the ticked
    ''' days from Sunday to Saturday.
    ''' </summary>
    Private Sub chkSun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMon.CheckedChanged, chkTue.CheckedChanged, chkWed.CheckedChanged, chkThu.CheckedChanged, chkFri.CheckedChanged, chkSat.CheckedChanged, chkSun.CheckedChanged
        IsDirty = True
        UpdateScheduleDescription()
    End Sub
    ''' <summary>
    ''' All four numeric boxes share this handler, so any interval change marks the page dirty and
    ''' refreshes the description.
    ''' </summary>
    Private Sub nudIdle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudIdle.ValueChanged, nudDay.ValueChanged, nudMonthDay.ValueChanged, nudWeek.ValueChanged
        IsDirty = True
        UpdateScheduleDescription()
    End Sub

    Private Sub nudDay_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudIdle.KeyPress, nudDay.KeyPress, nudWeek.KeyPress, nudMonthDay.KeyPress
        IsDirty = True

        ' Once the text already equals the box's Maximum, further digits are swallowed. With a
        ' maximum of 31 and text "31", typing 5 is ignored instead of producing "315". Maximum is
        ' read late-bound from the sender.
        If sender.Maximum.ToString = sender.Text And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStartTime.ValueChanged
        IsDirty = True
        UpdateScheduleDescription()

    End Sub

    ''' <summary>
    ''' Also handles KeyUp so the description follows times typed from the keyboard, not only values
    ''' changed with the mouse.
    ''' </summary>
    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        IsDirty = True
        UpdateScheduleDescription()

    End Sub

    Private Sub cmbDayOfWeek_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
        IsDirty = True
        UpdateScheduleDescription()

    End Sub

    ''' <summary>
    ''' Switching between a fixed day and a week-part pattern enables one set of monthly controls
    ''' and disables the other.
    ''' </summary>
    Private Sub optDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDay.CheckedChanged, optWeekPart.CheckedChanged
        IsDirty = True
        AllowEmptyDayCombo()

    End Sub

    ''' <summary>
    ''' Runs when either credential option changes and when the stored-profile option is enabled or
    ''' disabled. The profile controls are active only when that option is both enabled and checked.
    ''' The warning icon additionally needs a non-blank Tag.
    ''' </summary>
    Private Sub UseStoredProfileOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseStoredProfileOption.CheckedChanged, UseStoredProfileOption.EnabledChanged, UseCurrentUserContextOption.CheckedChanged
        Dim ShowCurrentProfileCredentials As Boolean

        ShowCurrentProfileCredentials = UseStoredProfileOption.Enabled And UseStoredProfileOption.Checked
        ProfileList.Enabled = ShowCurrentProfileCredentials
        ProfilePictureBox.Visible = If(String.IsNullOrWhiteSpace(CStr(ProfilePictureBox.Tag)), False, ShowCurrentProfileCredentials)

        ManageProfileButton.Enabled = ShowCurrentProfileCredentials
        VerifySPAdminRight()

    End Sub

    ''' <summary>
    ''' The typed profile name is saved before ReadProfileList, which resets the selection to index
    ''' 0. Selectcombo then restores the name, or clears the selection if the dialog removed that
    ''' profile.
    ''' </summary>
    Private Sub ManageProfileButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManageProfileButton.Click
        Dim objManage As ConnectionDialog
        Dim ProfileName As String

        objManage = New ConnectionDialog
        objManage.ShowDialog(Me)
        objManage.Dispose()

        ProfileName = ProfileList.Text

        ReadProfileList()

        Selectcombo(ProfileList, ProfileName)
        OnProfileChanged()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Tag and visibility follow whether the chosen profile exists, so the icon state set by
    ''' PopulateFromTask is replaced on each selection.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        IsDirty = True

        ' Reset icon according to specific user
        If (CredentialHelper.ProfileExists(ProfileList.Text)) Then
            ProfilePictureBox.Visible = False
            ProfilePictureBox.Tag = String.Empty
        Else
            ProfilePictureBox.Visible = True
            ProfilePictureBox.Tag = "show"
        End If
        OnProfileChanged()
    End Sub

    ''' <summary>
    ''' The session dialog receives the source site URL, or an empty string when no URL is set.
    ''' </summary>
    Private Sub WebSsoLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
        Dim url As String = String.Empty

        If Not String.IsNullOrWhiteSpace(TaskSettings.SourceSite.URL) Then
            url = TaskSettings.SourceSite.URL
        End If

        Using objform As New SessionState(url)

            objform.ShowDialog(Me)

        End Using

    End Sub

#End Region

#Region "Schedule Task"

#Region "CreatingXMLFile"

    ''' <summary>
    ''' Creates the categories file with only an empty "Jobs" root. With no encoding given,
    ''' XmlTextWriter writes UTF-8, and Close also closes the FileStream.
    ''' </summary>
    Private Sub CreateXMLFile(ByVal XMLFile As String)

        Dim filestream As FileStream = File.Create(XMLFile)
        Dim oWriter As New XmlTextWriter(filestream, Nothing)

        oWriter.WriteStartDocument()
        oWriter.WriteStartElement("Jobs")
        oWriter.WriteEndElement()
        oWriter.WriteEndDocument()
        oWriter.Flush()
        oWriter.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Returns 1 for Weekly with at least one day ticked, 0 for Weekly with none, and -1 for any
    ''' other recurrence type.
    ''' </summary>
    Private Function EnableWeeklyScheduleDays() As Integer

        Dim blnEnable As Boolean = True
        If cmbScheduledTask.Text = "Weekly" Then
            If chkMon.Checked = False AndAlso _
            chkTue.Checked = False AndAlso _
            chkWed.Checked = False AndAlso _
            chkThu.Checked = False AndAlso _
             chkFri.Checked = False AndAlso _
            chkSat.Checked = False AndAlso _
            chkSun.Checked = False Then
                blnEnable = False
            End If
            Return IIf(blnEnable, 1, 0)
        End If
        Return -1

    End Function

    ''' <summary>
    ''' Returns 1 or 0 only for Monthly with the day option, and -1 otherwise. For each selected
    ''' month it builds "day/month/current year" and tests it with IsDate under the current culture.
    ''' A completed For loop leaves index equal to Length, which means no month has that day. An
    ''' empty month list splits into one blank entry, which also gives 0.
    ''' </summary>
    Private Function EnableMonthlyScheduleDays() As Integer

        Dim Enable As Boolean = True, strDay As String = ""

        If cmbScheduledTask.Text = "Monthly" And optDay.Checked Then
            Dim index As Integer, arrDays() As String
            arrDays = TaskSettings.ScheduleSettings.SelectedMonths.Split("|"c)
            For index = 0 To arrDays.Length - 1
                strDay = nudMonthDay.Text & "/" & Trim(arrDays(index)) & "/" & Year(Now)
                If IsDate(strDay) Then
                    Exit For
                End If
            Next
            If index > arrDays.Length - 1 Then
                Enable = False
            End If
            Return IIf(Enable, 1, 0)
        End If
        Return -1

    End Function

#End Region

#Region "Schedule Task Run Methods"

    ''' <summary>
    ''' Parses with the current culture's short date pattern "d". Any failure returns the current
    ''' date and time instead of throwing.
    ''' </summary>
    Private Function ParseShortDate(ByVal DateVal As String) As Date

        Dim ConvertedDate As Date = Date.Now
        Try
            ConvertedDate = Date.ParseExact(DateVal, "d", Nothing)
        Catch ex As Exception
            ConvertedDate = Date.Now
        End Try
        Return ConvertedDate

    End Function

    ''' <summary>
    ''' Expects month/day/year with two-digit month and day in invariant culture, for example
    ''' "03/07/2024" style input. Anything else falls back to now.
    ''' </summary>
    Private Function ParseDate(ByVal DateVal As String) As Date

        Dim ConvertedDate As Date = Date.Now
        Try
            ConvertedDate = Date.ParseExact(DateVal, "MM/dd/yyyy", CultureInfo.InvariantCulture)
        Catch ex As Exception
            ConvertedDate = Date.Now
        End Try
        Return ConvertedDate

    End Function

    ''' <summary>
    ''' Reads the invariant "HH:mm:ss" form that WriteTasksSettingsFromForm writes. With no date in
    ''' the text, the result carries today's date. A failed parse returns the current time.
    ''' </summary>
    Private Function ParseTime(ByVal DateVal As String) As Date

        Dim ConvertedDate As Date = Date.Now
        Try
            ConvertedDate = Date.ParseExact(DateVal, "HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            ConvertedDate = Date.Now
        End Try
        Return ConvertedDate

    End Function

    ''' <summary>
    ''' Shows only the time in the start-time picker, using the current culture's short time
    ''' pattern. Any failure is logged and the picker keeps its designer format.
    ''' </summary>
    Private Function UpdateDateTimeFormat()

        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            LogManager.Instance().WriteToLog("Export", "UpdateDateTimeFormat", ex.Message)
        End Try

    End Function

#End Region

#Region "Schedule Task GUI"

    Private Sub ReadProfileList()

        Me.ProfileList.Items.Clear()
        ' The list is rebuilt from scratch, so a previous selection is lost and the first profile
        ' becomes selected.
        Me.ProfileList.Items.AddRange(CredentialHelper.ReadProfileList(True))

        If Me.ProfileList.Items.Count > 0 Then
            Me.ProfileList.SelectedIndex = 0          ' Select currently selected user, by default
        End If

    End Sub

    ''' <summary>
    ''' Builds the category combo from Categories.xml. Every "Job" element that carries a Category
    ''' attribute becomes an item, with its Color attribute parsed by ColorConverter. "[None]" is
    ''' appended last and selected by default. Any exception is logged and ends the fill early,
    ''' which leaves out "[None]". This includes a Category without a Color attribute.
    ''' </summary>
    Private Sub FillGroupList()

        Try

            Dim strAppPath As String = AppPaths.GetDataFolder() & "\Categories.xml"

            GroupList.Items.Clear()

            If System.IO.File.Exists(strAppPath) Then

                Using tReader As New XmlTextReader(strAppPath)
                    ' With no resolver, the reader does not load external entities or DTDs
                    ' referenced by the file.
                    tReader.XmlResolver = Nothing
                    Dim GroupNodeList As XmlNodeList
                    Dim xmlDoc As XmlDocument
                    xmlDoc = New XmlDocument
                    xmlDoc.Load(tReader)
                    ' GetElementsByTagName also returns the nested per-task "Job" entries that
                    ' SaveGroupInfo writes. The Category attribute test skips those entries.
                    GroupNodeList = xmlDoc.GetElementsByTagName("Job")
                    If GroupNodeList IsNot Nothing Then
                        For Each GroupNode As XmlElement In GroupNodeList
                          If GroupNode.HasAttribute("Category") Then
                            Dim GroupName As String
                            Dim CategoryColor As Color = New Color
                            GroupName = GroupNode.Attributes("Category").Value
                            Dim converter As New ColorConverter()
                            CategoryColor = CType(converter.ConvertFromString(GroupNode.Attributes("Color").Value), Color)
                            GroupList.Items.Add(New GroupItem(CategoryColor, GroupName))
                          End If
                        Next
                    End If
                End Using

            End If

            GroupList.Items.Add(New GroupItem(Color.White, "[None]"))
            'Set default selected value
            For Each item As GroupItem In GroupList.Items
                'compare name
                If item.Name = "[None]" Then
                    'Set selected group
                    GroupList.SelectedItem = item
                    Exit For
                End If
            Next

        Catch ex As Exception

            LogManager.Instance().WriteToLog("Export", "FillGroupList", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Defaults used before stored values are applied: not scheduled, run as the current user,
    ''' first recurrence type, start five minutes from now, Monday only, monthly day 1, idle 10.
    ''' These assignments fire the change handlers, which set IsDirty and redraw the description.
    ''' </summary>
    Private Sub InitScheduleTaskSettings()

        ' Points ScheduleTaskSettings at the application's data folder before any TaskExists
        ' lookup uses it.
        ScheduleTaskSettings.SetFilePath(String.Concat(System.Windows.Forms.Application.StartupPath, "\data"))
        Me.optCreateSchedule.Checked = False
        Me.txtRunAs.Text = Environ("USERDOMAIN") & "\" & Environ("username")

        CurrRunAsAcc = Environ("USERDOMAIN") & "\" & Environ("username")
        Me.cmbScheduledTask.SelectedIndex = 0
        Me.dtpStartTime.Value = DateAdd(DateInterval.Second, 300, System.DateTime.Now)
        Me.nudDay.Value = 1
        Me.nudWeek.Value = 1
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
        nudIdle.Value = 10

    End Sub

    ''' <summary>
    ''' Builds the label text in three parts. First a time prefix for the first four recurrence
    ''' types, then a part chosen by the combo text, then start and end dates for the first three
    ''' types. For example, Daily every 2 days, not repeated, at 9:00 reads "Scheduled to run at
    ''' 9:00 AM every 2 days", with the time in the culture's short format.
    ''' </summary>
    Private Sub UpdateScheduleDescription()

        'Variable declaration
        Dim WeekDays As String = "" : Dim Months As String, MonthNames() As String, ScheduleDescription As String = ""

        If Me.cmbScheduledTask.SelectedIndex < 4 Then

            'property settings
            If TaskSettings.ScheduleSettings.IsRepeated Then

                ScheduleDescription = "Scheduled to run every "
                ' Counts divisible by 60 are shown in hours, using VB's "/" division, so 120 gives
                ' "2 hour(s)" while 90 stays "90 minutes". The duration below follows the same
                ' rule.
                If TaskSettings.ScheduleSettings.RepeatedCount Mod 60 = 0 Then
                    ScheduleDescription = ScheduleDescription & (TaskSettings.ScheduleSettings.RepeatedCount / 60) & " hour(s)"
                Else
                    ScheduleDescription = ScheduleDescription & TaskSettings.ScheduleSettings.RepeatedCount & " minutes"
                End If
                ScheduleDescription = ScheduleDescription & " starting at "
                ScheduleDescription = ScheduleDescription & dtpStartTime.Value.ToShortTimeString & " to "
                If TaskSettings.ScheduleSettings.RepeatedDuration Mod 60 = 0 Then
                    ScheduleDescription = ScheduleDescription & (TaskSettings.ScheduleSettings.RepeatedDuration / 60) & " hour(s)"
                Else
                    ScheduleDescription = ScheduleDescription & TaskSettings.ScheduleSettings.RepeatedDuration & " minutes"
                End If
            Else
                ScheduleDescription = "Scheduled to run at "
                ScheduleDescription = ScheduleDescription & dtpStartTime.Value.ToShortTimeString()
            End If

        End If

        Select Case Me.cmbScheduledTask.Text
            Case "Daily"
                ScheduleDescription = ScheduleDescription & " every "
                If Val(Me.nudDay.Value) = 1 Then
                    ScheduleDescription = ScheduleDescription & "day"
                Else
                    ScheduleDescription = ScheduleDescription & Val(Me.nudDay.Value) & " days"
                End If

            Case "Weekly"
                WeekDays = String.Empty
                ' Days are joined from Sunday to Saturday with ", " using the checkbox captions.
                ' If no day is ticked, the weekly part is left out.
                WeekDays = IIf(Me.chkSun.Checked, Me.chkSun.Text, "")
                WeekDays = WeekDays & IIf(Me.chkMon.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkMon.Text), "")
                WeekDays = WeekDays & IIf(Me.chkTue.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkTue.Text), "")
                WeekDays = WeekDays & IIf(Me.chkWed.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkWed.Text), "")
                WeekDays = WeekDays & IIf(Me.chkThu.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkThu.Text), "")
                WeekDays = WeekDays & IIf(Me.chkFri.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkFri.Text), "")
                WeekDays = WeekDays & IIf(Me.chkSat.Checked, (IIf(WeekDays <> String.Empty, ", ", "") & Me.chkSat.Text), "")
                If WeekDays <> "" Then
                    ScheduleDescription = ScheduleDescription & " every "
                    ScheduleDescription = ScheduleDescription & WeekDays & " of "
                    If Val(Me.nudWeek.Value) = 1 Then
                        ScheduleDescription = ScheduleDescription & "week"
                    Else
                        ScheduleDescription = ScheduleDescription & Val(Me.nudWeek.Value) & " weeks"
                    End If
                End If

            Case "Monthly"
                ScheduleDescription = ScheduleDescription & " on day "
                If optDay.Checked Then
                    ScheduleDescription = ScheduleDescription & " " & Val(Me.nudMonthDay.Value)
                ElseIf optWeekPart.Checked Then
                    ' Only the first three characters of the day caption are used, so "Monday"
                    ' becomes "Mon".
                    ScheduleDescription = ScheduleDescription & " the " & LCase(Me.cmbWeekPart.Text) & " " & Me.cmbDayOfWeek.Text.Substring(0, 3)
                End If
                Months = "Jan, Feb, Mar, Apr, May, Jun, Jul, Aug, Sep, Oct, Nov, Dec"
                ' When all twelve months are chosen, the fixed list is kept. Otherwise each entry
                ' is trimmed, cut to three letters and proper-cased, so "MARCH|june" becomes "Mar,
                ' Jun". No entries leaves an empty list after " of ".
                MonthNames = TaskSettings.ScheduleSettings.SelectedMonths.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
                If MonthNames.Length < 12 Then
                    Months = String.Empty
                    For Each Month As String In MonthNames
                        Months = Months & IIf(Months <> String.Empty, ", ", "") & StrConv(Month.Trim.Substring(0, 3), VbStrConv.ProperCase)
                    Next
                End If
                ScheduleDescription = ScheduleDescription & " of " & Months

            Case "One time only"
                ScheduleDescription = ScheduleDescription & " on day "
                ScheduleDescription = ScheduleDescription & dtpOnce.Value.ToShortDateString()

            ' These types replace the whole text. The time prefix was never built for them because
            ' their index is 4 or more.
            Case "At System start up"
                ScheduleDescription = "Scheduled to run at system start up"

            Case "At Logon"
                ScheduleDescription = "Scheduled to run at every logon"

            Case "When idle"
                ScheduleDescription = "Scheduled to run when idle"
        End Select

        If Me.cmbScheduledTask.SelectedIndex < 3 Then
            If Me.TaskSettings.ScheduleSettings.StartDate <> "" Then
                ' StartDate is a string converted with the current culture, the same culture CStr
                ' used when WriteTasksSettingsFromForm stored it.
                ScheduleDescription = ScheduleDescription & " starting on " & CType(Me.TaskSettings.ScheduleSettings.StartDate, Date).ToShortDateString
            End If

            If Me.TaskSettings.ScheduleSettings.HasEndDate And Me.TaskSettings.ScheduleSettings.EndDate <> "" And Me.TaskSettings.ScheduleSettings.EndDate <> String.Empty Then
                ' The end date is shown only when it falls on or after the start date, counted in
                ' whole days.
                If DateDiff(DateInterval.Day, CType(Me.TaskSettings.ScheduleSettings.StartDate, Date), CType(Me.TaskSettings.ScheduleSettings.EndDate, Date)) >= 0 And Me.TaskSettings.ScheduleSettings.HasEndDate Then
                    ScheduleDescription = ScheduleDescription & " and ending on " & CType(Me.TaskSettings.ScheduleSettings.EndDate, Date).ToShortDateString
                End If
            End If
        End If
        Me.lblScheduleDescription.Text = ScheduleDescription

    End Sub

    ''' <summary>
    ''' The fixed-day box and the week-part combos are mutually exclusive. Disabled combos get the
    ''' Control background so the inactive choice looks greyed.
    ''' </summary>
    Private Sub AllowEmptyDayCombo()

        Dim IsDayOptionEnabled As Boolean = Me.optDay.Checked
        UpdateScheduleDescription()
        Me.nudMonthDay.Enabled = IsDayOptionEnabled
        Me.cmbDayOfWeek.Enabled = Not IsDayOptionEnabled
        Me.cmbDayOfWeek.BackColor = CType(IIf(Not IsDayOptionEnabled, SystemColors.Window, SystemColors.Control), Color)
        Me.cmbWeekPart.Enabled = Not IsDayOptionEnabled
        Me.cmbWeekPart.BackColor = CType(IIf(Not IsDayOptionEnabled, SystemColors.Window, SystemColors.Control), Color)

    End Sub

    ''' <summary>
    ''' Maps the combo index to a group box: 0 Daily, 1 Weekly, 2 Monthly, 3 One time, 4 and 5 none,
    ''' 6 Idle. Start time and Advanced are enabled only for indices 0 to 3 and only in schedule
    ''' mode.
    ''' </summary>
    Private Sub ManageScheduleView()

        Dim blnTimeVisible As Boolean = True

        IsDirty = True

        ' The previous box is hidden first so that only one recurrence box is ever visible.
        If CurrentView IsNot Nothing Then

            CurrentView.Visible = False

        End If

        Select Case Me.cmbScheduledTask.SelectedIndex

            Case 0
                CurrentView = Me.grpScheduleDaily

            Case 1
                CurrentView = Me.grpScheduleWeekly

            Case 2
                CurrentView = Me.grpScheduleMonthly

            Case 3
                CurrentView = Me.grpScheduleOnce

            Case 4 To 5
                CurrentView = Nothing

            Case 6
                CurrentView = Me.grpScheduleIdle

        End Select

        Select Case Me.cmbScheduledTask.SelectedIndex

            Case 0 To 3
                blnTimeVisible = True

            Case 4 To 6
                blnTimeVisible = False

        End Select

        Me.lblStartTime.Enabled = Me.optCreateSchedule.Checked And blnTimeVisible
        Me.dtpStartTime.Enabled = Me.optCreateSchedule.Checked And blnTimeVisible
        Me.cmdAdvanced.Enabled = Me.optCreateSchedule.Checked And blnTimeVisible
        If Not CurrentView Is Nothing Then

            CurrentView.Visible = True
            CurrentView.BringToFront()
            ' The box is visible even outside schedule mode, but it is enabled only when a
            ' schedule is being created.
            CurrentView.Enabled = Me.optCreateSchedule.Checked
        End If

        UpdateScheduleDescription()

    End Sub

    Private Sub InitScheduleTaskGUI()

        Me.optCreateSchedule.Checked = Me.TaskSettings.ScheduleSettings.EnableSchedule
        ' Prompting for the password is pre-armed when no schedule is stored or the OS major
        ' version is 6 or higher. This feeds the condition checked in ValidateInput.
        Me.TaskSettings.ScheduleSettings.HasPasswordChanged = Not Me.TaskSettings.ScheduleSettings.EnableSchedule Or Environment.OSVersion.Version.Major >= 6
        Me.txtRunAs.Text = Me.TaskSettings.ScheduleSettings.UserName
        CurrRunAsAcc = Me.TaskSettings.ScheduleSettings.UserName
        ' Stored run types above 2 are shifted down by one to get the combo index. Stored 2 and 3
        ' both select index 2, and stored 4 selects index 3.
        If Me.TaskSettings.ScheduleSettings.ScheduleRunType > 2 Then

            Me.cmbScheduledTask.SelectedIndex = Me.TaskSettings.ScheduleSettings.ScheduleRunType - 1

        Else

            Me.cmbScheduledTask.SelectedIndex = Me.TaskSettings.ScheduleSettings.ScheduleRunType

        End If

        Me.dtpStartTime.Value = ParseTime(TaskSettings.ScheduleSettings.StartTime)

        Select Case Me.TaskSettings.ScheduleSettings.ScheduleRunType

            Case ScheduleTaskRunType.Daily

                Me.nudDay.Value = Me.TaskSettings.ScheduleSettings.DaysInterval

            Case ScheduleTaskRunType.Weekly
                Me.nudWeek.Value = Me.TaskSettings.ScheduleSettings.WeeksInterval

                Dim WeekDays As String = Me.TaskSettings.ScheduleSettings.SelectedWeekDays

                ' A box is ticked when its upper-cased caption appears anywhere in the stored
                ' upper-case list, for example in "MONDAY|FRIDAY".
                Me.chkMon.Checked = WeekDays.IndexOf(Me.chkMon.Text.ToUpper) > -1
                Me.chkTue.Checked = WeekDays.IndexOf(Me.chkTue.Text.ToUpper) > -1
                Me.chkWed.Checked = WeekDays.IndexOf(Me.chkWed.Text.ToUpper) > -1
                Me.chkThu.Checked = WeekDays.IndexOf(Me.chkThu.Text.ToUpper) > -1
                Me.chkFri.Checked = WeekDays.IndexOf(Me.chkFri.Text.ToUpper) > -1
                Me.chkSat.Checked = WeekDays.IndexOf(Me.chkSat.Text.ToUpper) > -1
                Me.chkSun.Checked = WeekDays.IndexOf(Me.chkSun.Text.ToUpper) > -1

            Case ScheduleTaskRunType.Monthly

                ' optDay is set before AllowEmptyDayCombo so the day box is enabled before its
                ' value is assigned.
                Me.optDay.Checked = True
                AllowEmptyDayCombo()
                Me.nudMonthDay.Value = Me.TaskSettings.ScheduleSettings.DayOfMonth

            Case ScheduleTaskRunType.MonthlyDaysOfWeek

                Me.optWeekPart.Checked = True
                AllowEmptyDayCombo()
                Me.cmbWeekPart.SelectedIndex = Me.TaskSettings.ScheduleSettings.WeekPart
                Me.cmbDayOfWeek.SelectedIndex = Me.TaskSettings.ScheduleSettings.WeekDays

            Case ScheduleTaskRunType.OneTime

                ' The StartDate string is converted to a Date with the current culture as it is
                ' assigned to the picker.
                Me.dtpOnce.Value = Me.TaskSettings.ScheduleSettings.StartDate

            Case ScheduleTaskRunType.AtStartup

            Case ScheduleTaskRunType.AtLogon

            Case ScheduleTaskRunType.WhenIdle

                Me.nudIdle.Value = Me.TaskSettings.ScheduleSettings.IdleInterval

        End Select

    End Sub

#End Region

#Region "Schedule Task Get Methods"

    ''' <summary>
    ''' Copies the controls into ScheduleSettings. The schedule name always mirrors the task name.
    ''' Run-as changes only when txtRunAs has text. The branch follows the combo's display text, so
    ''' captions and case labels must match. Fields of other recurrence types keep their earlier
    ''' values.
    ''' </summary>
    Private Sub WriteTasksSettingsFromForm()

        TaskSettings.ScheduleSettings.ScheduleTaskName = TaskSettings.GetTaskName()

        ScheduleTaskSettings.SetFilePath(String.Concat(System.Windows.Forms.Application.StartupPath, "\data"))
        TaskSettings.ScheduleSettings.EnableSchedule = Me.optCreateSchedule.Checked
        If Me.txtRunAs.Text <> "" Then TaskSettings.ScheduleSettings.UserName = Me.txtRunAs.Text
        Select Case Me.cmbScheduledTask.Text
            Case "Daily"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
                TaskSettings.ScheduleSettings.DaysInterval = CInt(Val(Me.nudDay.Value))
            Case "Weekly"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly
                TaskSettings.ScheduleSettings.WeeksInterval = Convert.ToInt32(Me.nudWeek.Value)
                Dim WeekDays As String = String.Empty
                WeekDays = IIf(Me.chkSun.Checked, "Sunday", "")
                WeekDays = WeekDays & IIf(Me.chkMon.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Monday"), "")
                WeekDays = WeekDays & IIf(Me.chkTue.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Tuesday"), "")
                WeekDays = WeekDays & IIf(Me.chkWed.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Wednesday"), "")
                WeekDays = WeekDays & IIf(Me.chkThu.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Thursday"), "")
                WeekDays = WeekDays & IIf(Me.chkFri.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Friday"), "")
                WeekDays = WeekDays & IIf(Me.chkSat.Checked, (IIf(WeekDays <> String.Empty, "|", "") & "Saturday"), "")
                ' Days are stored as full names joined by "|" and upper-cased. For example, Monday
                ' and Friday ticked gives "MONDAY|FRIDAY", the form InitScheduleTaskGUI searches.
                TaskSettings.ScheduleSettings.SelectedWeekDays = WeekDays.ToUpper
            Case "Monthly"
                If Me.optDay.Checked Then
                    TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly
                    TaskSettings.ScheduleSettings.DayOfMonth = CInt(Val(Me.nudMonthDay.Value))
                Else
                    TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.MonthlyDaysOfWeek
                    TaskSettings.ScheduleSettings.WeekPart = Me.cmbWeekPart.SelectedIndex
                    TaskSettings.ScheduleSettings.WeekDays = Me.cmbDayOfWeek.SelectedIndex
                End If
            Case "One time only"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.OneTime
                ' CStr formats with the current culture, so a later read must use the same culture
                ' to get the date back.
                TaskSettings.ScheduleSettings.StartDate = CStr(Me.dtpOnce.Value)
            Case "At System start up"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtStartup
            Case "At Logon"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtLogon
            Case "When idle"
                TaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.WhenIdle
                TaskSettings.ScheduleSettings.IdleInterval = Convert.ToInt32(Me.nudIdle.Value)
        End Select

        ' Start time is written only for indices 0 to 3 in the invariant "HH:mm:ss" form that
        ' ParseTime reads. The startup, logon and idle types keep the stored time.
        Select Case Me.cmbScheduledTask.SelectedIndex
            Case 0 To 2
                TaskSettings.ScheduleSettings.StartTime = Me.dtpStartTime.Value.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
            Case 3
                TaskSettings.ScheduleSettings.StartTime = Me.dtpStartTime.Value.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
        End Select

        'Save Group Info
        SaveGroupInfo()

    End Sub

    ''' <summary>
    ''' Moves the task into its chosen category in Categories.xml, creating the file if needed. The
    ''' first pass removes the first child whose text equals the task name. The second pass appends
    ''' a "Job" entry under the first category element named like TaskSettings.Category. The file is
    ''' saved, and errors are logged.
    ''' </summary>
    Private Sub SaveGroupInfo()

        If Me.GroupList.Items.Count > 0 Then
            Try
                Dim GroupNodeList As XmlNodeList
                ' If nothing is selected, SelectedGroup is Nothing and reading Name throws. The
                ' catch below logs it and the file stays unchanged.
                Dim SelectedGroup As GroupItem = DirectCast(Me.GroupList.SelectedItem, GroupItem)

                TaskSettings.Category = SelectedGroup.Name

                Dim xmlDoc As XmlDocument, strXMLFile As String = AppPaths.GetDataFolder() & "\Categories.xml"
                If Not System.IO.File.Exists(strXMLFile) Then
                    CreateXMLFile(strXMLFile)
                End If
                xmlDoc = New XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(strXMLFile)

                ' This list also holds the per-task entries because they share the "Job" tag.
                ' intIndex counts through them in the same document order that the DocumentElement
                ' lookup below uses.
                GroupNodeList = xmlDoc.GetElementsByTagName("Job")

                If GroupNodeList IsNot Nothing Then
                    Dim blnFound As Boolean = False, intIndex As Integer = 0
                    Dim nodeVal As XmlNode = Nothing
                    For Each GroupNode As XmlElement In GroupNodeList

                        For Each node As XmlNode In GroupNode.ChildNodes
                            If node.InnerText = TaskSettings.GetTaskName() Then
                                nodeVal = node
                                blnFound = True
                                Exit For
                            End If

                        Next
                        If blnFound Then

                            Dim RemoveParentNode As XmlNode
                            RemoveParentNode = xmlDoc.DocumentElement.GetElementsByTagName("Job")(intIndex)
                            RemoveParentNode.RemoveChild(nodeVal)

                            Exit For
                        End If
                        intIndex += 1
                    Next

                End If
                If GroupNodeList IsNot Nothing Then
                    Dim intIndex As Integer = 0
                    For Each GroupNode As XmlElement In GroupNodeList
                        If GroupNode.HasAttribute("Category") AndAlso GroupNode.GetAttribute("Category") = TaskSettings.Category Then
                            Dim CreateNewNode As XmlWriter
                            ' For "[None]" no category element usually matches, so the task is
                            ' only removed from its old group.
                            CreateNewNode = xmlDoc.DocumentElement.GetElementsByTagName("Job")(intIndex).CreateNavigator.AppendChild()
                            CreateNewNode.WriteElementString("Job", TaskSettings.GetTaskName())
                            CreateNewNode.Flush()
                            CreateNewNode.Close()
                            Exit For
                        End If
                        intIndex += 1
                    Next

                End If

                xmlDoc.Save(strXMLFile)
            Catch ex As Exception
                LogManager.Instance().WriteToLog("Export", "Error in FillCategoryInfo", ex.Message)
            End Try
        End If

    End Sub
#End Region

#Region "Profiles"

    ''' <summary>
    ''' True when a stored profile is selected or the provider is spsShared. In both cases the
    ''' scheduled task must run as the logged-on user.
    ''' </summary>
    Private ReadOnly Property CurrentLoginUserRequirement() As Boolean
        Get
            Return (UseStoredProfileOption.Checked Or TaskSettings.SourceSite.Provider = StsProvider.spsShared)
        End Get
    End Property

    Private Sub VerifySPAdminRight()
        Try
            If optCreateSchedule.Checked Then
                'Before go to schedule view we need to verify the user options issue
                txtRunAs.ReadOnly = (optCreateSchedule.Checked And CurrentLoginUserRequirement)

                'Checking profile option, before schedule option combines...

                If CurrentLoginUserRequirement AndAlso Not String.Equals(txtRunAs.Text, String.Concat(Environ("USERDOMAIN"), "\", Environ("username")), StringComparison.InvariantCultureIgnoreCase) Then
                    txtRunAs.Text = String.Concat(Environ("USERDOMAIN"), "\", Environ("username"))

                    TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Info
                    TaskSettingsToolTip.ToolTipTitle = "Export"
                    TaskSettingsToolTip.SetToolTip(txtRunAs, "The task will now be created as the current user.")
                    TaskSettingsToolTip.Show("The task will now be created as the current user.", txtRunAs, 5000)

                End If

            End If

        Catch ex As Exception
            LogManager.Instance().WriteToLog("Export", "VerifySPAdminAccess", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 for an unknown value, so the selection is cleared rather than
    ''' left on the previous item. An empty list is left alone.
    ''' </summary>
    Private Sub Selectcombo(ByVal cntControl As ComboBox, ByVal value As String)

        Try
            Dim int As Integer = cntControl.FindStringExact(value)

            If cntControl.Items.Count > 0 Then
                cntControl.SelectedIndex = int
            End If

        Catch ex As Exception
            LogManager.Instance().WriteToLog("Export", "Selectcombo", ex.Message)
        End Try

    End Sub

    Private Sub OnProfileChanged()

    End Sub

    ''' <summary>
    ''' Changing Enabled raises EnabledChanged, which UseStoredProfileOption_CheckedChanged handles
    ''' to update the profile controls.
    ''' </summary>
    Private Sub EnableUseStoreProfileLogin(ByVal enable As Boolean)

        Me.UseStoredProfileOption.Enabled = enable

    End Sub

#End Region

    Private Sub EditGroupListButton_Click(sender As Object, e As EventArgs) Handles EditGroupListButton.Click

    End Sub

    ''' <summary>
    ''' Owner-draw handler for the group combo: a colour swatch framed by a window-text border, then
    ''' the item name. Index -1, an empty edit area, draws nothing.
    ''' </summary>
    Private Sub GroupList_DrawItem(sender As Object, e As DrawItemEventArgs) Handles GroupList.DrawItem

        Try

            If e.Index >= 0 Then
                Dim ObjItem As GroupItem = DirectCast(Me.GroupList.Items(e.Index), GroupItem)

                ' Variables (drawing related)

                Dim rectColor As Rectangle
                Dim textColor As Brush

                ' Initialize the variables

                e.DrawBackground()

                rectColor = New Rectangle ' Encapsulates the combo

                ' Compute the dimensions of the color box
                rectColor.X = e.Bounds.X + 2
                rectColor.Y = e.Bounds.Y + 2
                rectColor.Width = 15
                ' The swatch is 15 wide and 5 shorter than the item. An item 20 high gives a 15 by
                ' 15 swatch at X+2, Y+2.
                rectColor.Height = e.Bounds.Height - 5

                ' Draw the color rectangle
                Using ColorBrush As New SolidBrush(ObjItem.Color)
                    e.Graphics.FillRectangle(ColorBrush, rectColor)
                End Using
                ' The text begins at rect.X + 15 + 5. For Bounds.X of 0 that is 22,
                ' which is 5 px right of the swatch. It is centered vertically as (Height −
                ' Font.Height) / 2.
                e.Graphics.DrawRectangle(SystemPens.WindowText, rectColor)

                ' Set the brush for writing the item text based on the item state

                textColor = SystemBrushes.WindowText

                ' Write the item text

                e.Graphics.DrawString(ObjItem.Name, Me.Font, textColor, rectColor.X + rectColor.Width + 5, CSng(e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2))

                ' Draw the focus rectangle

                If (e.State And DrawItemState.NoFocusRect) = 0 Then

                    ' The focus rectangle is skipped when the item state includes NoFocusRect.
                    e.DrawFocusRectangle()

                End If
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("Export", "GroupList_DrawItem", ex.Message)
        End Try

    End Sub

End Class
End Namespace
