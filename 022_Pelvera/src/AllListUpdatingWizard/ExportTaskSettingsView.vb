' Drives one wizard page that edits a task's settings object: a task name, whether to run now or
' on a Windows schedule, the schedule's recurrence, and the credential profile and authentication
' mode used for the destination site. On the first Load the settings come from the navigator,
' defaults are applied, and the stored values are copied into the controls. Control events keep
' IsDirty set and refresh the schedule description label. Validate checks the input and may open a
' password dialog before it persists. PersistTaskSettings writes the controls back into the same
' settings object and the credential store, but only while IsDirty is set.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Namespace AllListUpdatingWizard
Partial Public Class ExportTaskSettingsView
    Inherits FormView
    Implements IWizardViewTransition

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the finish button is to be shown on the wizard navigator
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' The finish button appears only on the last page, where the navigator reports an
            ' empty next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the back button is to be shown on the wizard navigator
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' The back button is hidden when there is no previous view, as on the first page of
            ' the wizard.
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the next button is to be shown on the wizard navigator
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            ' This is the inverse of SupportsFinish, so exactly one of Next and Finish is offered
            ' for any navigator state.
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns a value indicating whether the validation method is invoked when
    ''' moving back from this view.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Returns False, so moving back leaves this page without running ValidateTaskInput and
            ' without its message boxes or password dialog.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The settings passed in are only a starting value. Initialize and the first LoadTaskSettings
    ''' both replace mTaskSettings with the navigator's TaskSettings.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal TaskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        ' Passes the view name to FormView.
        MyBase.New(name)
        Me.mTaskSettings = TaskSettings
        ' Controls must exist before the schedule group and the time picker format below can be
        ' set.
        Me.InitializeComponent()
        Me.currentScheduleGroup = grpScheduleDaily
        Me.SetDateTimePickerFormat()
    End Sub

    ''' <summary>
    ''' Does the same setup as the named constructor but has no name to pass to the base class.
    ''' </summary>
    Friend Sub New(ByVal TaskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        Me.mTaskSettings = TaskSettings
        Me.InitializeComponent()
        Me.currentScheduleGroup = grpScheduleDaily
        Me.SetDateTimePickerFormat()
    End Sub
    ''' <summary>
    ''' Holds the name of an existing task when one was loaded, or an empty string for a new task.
    ''' </summary>
    Private loadedTaskName As String = ""
    ''' <summary>
    ''' Guards the one-time part of LoadTaskSettings, so defaults and stored values are copied into
    ''' the controls only once and not again on every Load.
    ''' </summary>
    Private LoadTaskOptions As Boolean = False
    ''' <summary>
    ''' This object is shared with the navigator. Every method on the page reads from it or writes
    ''' to it directly.
    ''' </summary>
    Private mTaskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent. ShowSchedulePanel
    ''' checks for Nothing before hiding the previous group.
    ''' </summary>
    Private currentScheduleGroup As GroupBox
    ''' <summary>
    ''' Holds the run-as account captured at load. ValidateTaskInput compares it with the run-as
    ''' text and with the stored user name to decide whether a password must be asked for.
    ''' </summary>
    Private runAsUser As String
#Region " Methods "
    ''' <summary>
    ''' Called from Load each time the page is shown. The first pass copies the model into the
    ''' controls. Every pass refreshes the schedule options, both credential panes and the selected
    ''' tab.
    ''' </summary>
    Public Sub LoadTaskSettings()
        If LoadTaskOptions = False Then
            ' Pulls the navigator's current TaskSettings. This relies on the navigator
            ' implementing BdcRecordLookup.ITaskWizardNavigator, and the cast throws if it does
            ' not.
            Me.mTaskSettings = CType(Navigator, BdcRecordLookup.ITaskWizardNavigator).TaskSettings


            ' Defaults are written first. InitializeScheduleUserContext then overwrites them with
            ' the stored values, so any field the stored run type does not touch keeps its
            ' default.
            Me.SetTaskOptions()


            ' A stored task name means the task is being edited. The name box becomes read-only,
            ' and ValidateTaskInput then skips every name rule.
            If Me.mTaskSettings.TaskName <> String.Empty Then
                Me.txtExportTaskName.Text = Me.mTaskSettings.TaskName
                loadedTaskName = Me.mTaskSettings.TaskName
                Me.txtExportTaskName.ReadOnly = True
            Else
                Me.txtExportTaskName.Text = ""
                loadedTaskName = ""
            End If
            Me.InitializeScheduleUserContext()
            ' If the schedule is enabled in the settings but the scheduled task cannot be found,
            ' the page is marked dirty and HasPasswordChanged is set. Saving then rewrites the
            ' schedule, and the password prompt in ValidateTaskInput is reached.
            If ScheduleTaskSettings.IsTaskExists(Me.mTaskSettings.ScheduleSettings.ScheduleTaskName, True) = False AndAlso Me.mTaskSettings.ScheduleSettings.EnableSchedule = True Then
                Me.IsDirty = True
                Me.mTaskSettings.ScheduleSettings.HasPasswordChanged = True
            End If

            ' Set last, so an exception thrown above leaves the flag False and the next Load
            ' retries the full initialization.
            LoadTaskOptions = True
        End If
        ' Runs on every Load, so the run-now or schedule option and the run-as text are reset from
        ' the model each time the page is shown.
        Me.InitializeScheduleOptions()
        ' Both authentication combos start at index 0. The two calls below then select the model's
        ' mode, and a change from 0 raises SelectedIndexChanged, which sets which credential
        ' controls are shown.
        Me.AuthenticationComboBox.SelectedIndex = 0
        Me.InteractiveAuthenticationCombobox.SelectedIndex = 0
        ' The schedule pane is set up before the interactive pane. Each switches the tab, and the
        ' tab selection that follows overrides both switches.
        Me.SetTaskScheduleUserContext()
        Me.SetTaskInteractiveUserContext()

        ' The tab that finally shows matches the stored schedule flag: tab 1 for the schedule, tab
        ' 0 for interactive runs.
        If (Me.mTaskSettings.ScheduleSettings.EnableSchedule) Then
            Me.TabControl.SelectedIndex = 1
        Else
            Me.TabControl.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Fills the interactive credential pane from DestinationSite. It handles three cases: the
    ''' current Windows account, an existing stored profile, or a profile name that is missing from
    ''' the credential store.
    ''' </summary>
    Private Sub SetTaskInteractiveUserContext()
        'Schedule task page font looks little bigger when rendered with the JA culture info 
        'if the tab control selectedindex is set next to 0, in schedule task page the moving source and destination labels goes upwards when moving to schedule task page. As a work around issue i have made the selected index to 0.
        Me.TabControl.SelectedIndex = 0

        ' Reloads the interactive profile list from the store and selects its first entry. The
        ' branches below then replace that selection.
        Me.SetConfiguredProfilesCombo(False)
        Me.InteractivePanel.Visible = True
        ' Converts the authentication enum straight to a combo index. This assumes the enum order
        ' matches the index mapping in PersistTaskSettings: 0 Windows, 1 WindowIntegrated, 2 NTLM,
        ' 3 Forms.
        Me.InteractiveAuthenticationCombobox.SelectedIndex = CInt(mTaskSettings.DestinationSite.Authentication)
        If mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Default Then

            Me.InteractivePictureBox.Visible = False
            Me.InteractivePictureBox.Tag = String.Empty
            Me.InteractiveProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
            Me.PasswordTextBox.Text = "***"
            Me.PasswordTextBox.Tag = Web.SharePoint.WebPartBase.EncryptionKey
        ElseIf CredentialHelpers.CredentialStore.Exists(mTaskSettings.DestinationSite.UserContextName) = True Then
            Me.InteractivePictureBox.Visible = False
            Me.InteractivePictureBox.Tag = String.Empty
            ' The lookup is case-insensitive through FindStringExact. If the list has entries but
            ' the name is not among them, the selection is cleared.
            ComboBoxFindExact(Me.InteractiveProfileList, mTaskSettings.DestinationSite.UserContextName)
            Me.PasswordTextBox.Text = "***"
            Me.PasswordTextBox.Tag = Web.SharePoint.WebPartBase.EncryptionKey
        Else
            ' The profile name is unknown to the store. The warning icon and tooltip name the
            ' missing profile, and focus goes to the password box for re-entry.
            Me.PasswordTextBox.Focus()
            Me.InteractivePictureBox.Visible = True
            Me.InteractivePictureBox.Tag = ImageWarning
            ' The selection is cleared before the exact search. A missing name then leaves the
            ' list with nothing selected rather than the first entry that
            ' SetConfiguredProfilesCombo picked.
            Me.InteractiveProfileList.SelectedIndex = -1
            ComboBoxFindExact(Me.InteractiveProfileList, mTaskSettings.DestinationSite.UserContextName)

            Me.BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            Me.BaloonTip.ToolTipTitle = My.Resources.ProfileNotExists
            ' The tooltip text is the first resource fragment, then the profile name, then the
            ' second fragment. For example, a profile "CORP\svc" is placed between the two
            ' resource texts.
            Me.BaloonTip.SetToolTip(Me.InteractivePictureBox, My.Resources.CredentialNotFoundBaloonTip1 & mTaskSettings.DestinationSite.UserContextName & My.Resources.CredentialNotFoundBaloonTip2)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SetTaskInteractiveUserContext for the schedule tab, using ProfileList,
    ''' SchedulePasswordTextBox and ProfilePictureBox. It works from the same DestinationSite
    ''' values.
    ''' </summary>
    Private Sub SetTaskScheduleUserContext()
        Me.TabControl.SelectedIndex = 1

        ' Repopulating the list selects index 0, which raises ProfileList_SelectedIndexChanged and
        ' sets IsDirty.
        Me.SetConfiguredProfilesCombo(True)
        Me.AuthenticationComboBox.SelectedIndex = CInt(mTaskSettings.DestinationSite.Authentication)
        If mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Default Then
            Me.ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
            Me.SchedulePasswordTextBox.Text = "***"
            Me.SchedulePasswordTextBox.Tag = Web.SharePoint.WebPartBase.EncryptionKey
            Me.ProfilePictureBox.Visible = False
            Me.ProfilePictureBox.Tag = String.Empty
        ElseIf CredentialHelpers.CredentialStore.Exists(mTaskSettings.DestinationSite.UserContextName) = True Then
            Me.ProfilePictureBox.Visible = False
            Me.ProfilePictureBox.Tag = String.Empty
            ComboBoxFindExact(Me.ProfileList, mTaskSettings.DestinationSite.UserContextName)
            Me.SchedulePasswordTextBox.Text = "***"
            Me.SchedulePasswordTextBox.Tag = Web.SharePoint.WebPartBase.EncryptionKey
        Else
            Me.ProfilePictureBox.Visible = True
            Me.ProfilePictureBox.Tag = ImageWarning
            ' As in the interactive pane, the selection is cleared so that a profile name missing
            ' from the store does not leave the first profile silently selected.
            Me.ProfileList.SelectedIndex = -1
            ComboBoxFindExact(Me.ProfileList, mTaskSettings.DestinationSite.UserContextName)

            Me.BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            Me.BaloonTip.ToolTipTitle = My.Resources.ProfileNotExists
            Me.BaloonTip.SetToolTip(Me.ProfilePictureBox, My.Resources.CredentialNotFoundBaloonTip1 & mTaskSettings.DestinationSite.UserContextName & My.Resources.CredentialNotFoundBaloonTip2)
        End If
    End Sub

    ''' <summary>
    ''' Returns False after the first failing check, with a warning already shown. On success it
    ''' persists the settings and returns True. Because IsDirty is set at the start, any call that
    ''' passes validation writes the full settings.
    ''' </summary>
    Public Function ValidateTaskInput() As Boolean
        ' AppPaths is used here for its TaskExists lookup on the entered name.
        Dim screen As New CredentialHelpers.AppPaths
        Dim title As String = My.Resources.ValidationFailedTitle

        ' Marks the page changed before any check, so PersistTaskSettings, when reached, always
        ' rewrites the credential and schedule data.
        Me.IsDirty = True

        ' An empty or whitespace-only name fails whether or not the box is read-only.
        If Me.txtExportTaskName.Text.Trim().Length = 0 Then
            MessageBox.Show(My.Resources.TaskName, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        ' The remaining name rules apply only to a new task. An edited task's name is read-only
        ' and was accepted when it was created.
        If Me.txtExportTaskName.ReadOnly = False Then

            ' The limit applies to the trimmed text, so 100 characters plus surrounding spaces
            ' still passes.
            If Me.txtExportTaskName.Text.Trim().Length > 100 Then
                MessageBox.Show(My.Resources.TaskNameMaxExceeds, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' An exact match with the product name or the legacy task name gets its own message,
            ' with the product name put in place of "{0}".
            If Me.txtExportTaskName.Text.Trim = TaskBase.ProductName Or Me.txtExportTaskName.Text.Trim() = TaskBase.ProductLegacyTaskName Then
                MessageBox.Show(My.Resources.TaskNameProductName.Replace("{0}", TaskBase.ProductName), title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' StartsWith is tested before Contains. A name such as the product name followed by "
            ' Export" gets the starts-with message, and a name with the product name in the middle
            ' gets the contains message.
            If Me.txtExportTaskName.Text.Trim().StartsWith(TaskBase.ProductName) Then
                MessageBox.Show(My.Resources.TaskNameStartsWithProductName, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If Me.txtExportTaskName.Text.Trim().Contains(TaskBase.ProductName) Then
                MessageBox.Show(My.Resources.TaskNameContainsProductName, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' Characters that AppPaths.IsValidName rejects fail here. Focus returns to the name
            ' box for correction.
            If Not CredentialHelpers.AppPaths.IsValidName(Me.txtExportTaskName.Text.Trim()) Then
                MessageBox.Show(Me, String.Format(My.Resources.TaskNameValidation, My.Resources.TaskSpecialCharacter), title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtExportTaskName.Select()
                Return False
            End If

            ' A name that AppPaths already knows as a task is rejected, with the name placed
            ' between two resource fragments in the message.
            If screen.TaskExists(Me.txtExportTaskName.Text.Trim()) Then
                MessageBox.Show(My.Resources.TaskNameExists & Me.txtExportTaskName.Text.Trim() & My.Resources.TaskNameExists1, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtExportTaskName.Select()
                Return False
            End If

        End If
        ' Credentials are checked unless the destination uses interactive sign-in. The profile
        ' name comes from the schedule list when scheduling and from the interactive list
        ' otherwise.
        If (Me.mTaskSettings.DestinationSite.UserContextType <> SiteCredentialType.Interactive) Then

            Dim profileName As String = If(Me.optCreateSchedule.Checked, Me.ProfileList.Text.Trim(), Me.InteractiveProfileList.Text.Trim())
            If String.IsNullOrEmpty(profileName) Then
                MessageBox.Show(My.Resources.Profilevalidation, Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' The password check reads PasswordTextBox. An empty box fails even though the
            ' default-account path fills it with "***".
            If String.IsNullOrEmpty(Me.PasswordTextBox.Text.Trim()) Then
                MessageBox.Show(My.Resources.PasswordValidation, Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If Me.optCreateSchedule.Checked = True Then
            ' Fails when the name is found by the one-argument IsTaskExists but not by the call
            ' with False. The message ending depends on whether the task is being edited, and only
            ' a new name gets focus back.
            If ScheduleTaskSettings.IsTaskExists(Me.txtExportTaskName.Text.Trim()) = True Then
                If ScheduleTaskSettings.IsTaskExists(Me.txtExportTaskName.Text.Trim(), False) = False Then
                    If Me.txtExportTaskName.ReadOnly = True Then
                        MessageBox.Show(My.Resources.TaskNameTaskExists & Me.txtExportTaskName.Text.Trim() & My.Resources.TaskNameTaskExists1, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show(My.Resources.TaskNameTaskExists & Me.txtExportTaskName.Text.Trim() & My.Resources.TaskNameTaskExists2, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.txtExportTaskName.Select()
                    End If
                    Return False
                End If
            End If

            If Me.txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show(My.Resources.RunAs, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' ValidateWeekDays returns -1 when the schedule is not Weekly. Only 0, meaning Weekly
            ' with no day ticked, fails here.
            If Me.ValidateWeekDays() = 0 Then
                MessageBox.Show(My.Resources.WeekDay, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' Likewise, -1 means the check does not apply. 0 means the day of the month falls in
            ' none of the selected months.
            If Me.ValidateMonths() = 0 Then
                MessageBox.Show(My.Resources.Month, title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            'The following check helps us understand user has clicked (Forgot or Change Password button) or not
            If (Me.txtRunAs.Text.Trim() <> runAsUser OrElse Me.mTaskSettings.ScheduleSettings.UserName <> runAsUser OrElse ((Me.mTaskSettings.ScheduleSettings.HasPasswordChanged AndAlso Me.mTaskSettings.ScheduleSettings.Password = "") Or Me.mTaskSettings.ScheduleSettings.Password.Trim().Length = 0)) Then
                ' The dialog edits ScheduleSettings directly. On OK, DoDataExchange(False) writes
                ' the entered account data back before PersistTaskSettings saves it. Cancel
                ' returns False, so the wizard stays on this page.
                Dim screen2 As New SchedulePasswordDialog(Me.mTaskSettings.ScheduleSettings)
                If screen2.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
                    Me.IsDirty = True
                    screen2.DoDataExchange(False)
                    screen2.Dispose()
                    screen2 = Nothing
                    Me.PersistTaskSettings()
                    ' Returns at once, so the PersistTaskSettings call at the end of the function
                    ' is not reached a second time on this path.
                    Return True
                Else
                    screen2.Dispose()
                    screen2 = Nothing
                    Return False
                End If
            End If
        End If

        ' Reached when the page is not scheduling, or when scheduling and none of the password
        ' conditions apply.
        Me.PersistTaskSettings()
        Return True
    End Function

    ''' <summary>
    ''' Copies the controls into mTaskSettings. The task name is always written. Credentials,
    ''' authentication mode and schedule are written only while IsDirty is set, and IsDirty is
    ''' cleared first, so a second call with no new edits changes nothing more.
    ''' </summary>
    Public Sub PersistTaskSettings()

        Me.mTaskSettings.TaskName = Me.txtExportTaskName.Text.Trim()
        If Me.IsDirty Then
            ' Passes the run-now state to AppPaths.IsCopyToClipBoard each time dirty settings are
            ' saved.
            CredentialHelpers.AppPaths.IsCopyToClipBoard(optRunNow.Checked)
            Me.IsDirty = False

            If Me.optCreateSchedule.Checked = True Then
                'here we made check to split the logic to set schedule options. if the defualt user credential is choose then this block should executed. otherwise the else block should be executed.
                If String.Equals(Me.ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("***", Me.SchedulePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    'set here to default
                    Me.mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Default
                    Me.mTaskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                    Me.mTaskSettings.DestinationSite.SaveCredential = False
                Else
                    Me.mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Provided
                    ' Any other profile name is saved as a provided credential, and SaveCredential
                    ' is turned on.
                    Me.mTaskSettings.DestinationSite.UserContextName = Me.ProfileList.Text

                    Me.mTaskSettings.DestinationSite.SaveCredential = True

                    Me.mTaskSettings.DestinationSite.Provider = StsProvider.None

                    'Added the code to update the sharepoint schedule credentials in credential secure store 
                    Dim profilename As String = Me.ProfileList.Text
                    ' A new schedule profile is saved with whatever is in the password box. An
                    ' existing profile is left unchanged here, unlike the interactive path, which
                    ' updates it.
                    If Not CredentialHelpers.CredentialStore.Exists(profilename) Then
                        CredentialHelpers.CredentialStore.Save(Me.ProfileList.Text, (Me.SchedulePasswordTextBox.Text))
                        ' A failed save is logged but does not stop the settings from being
                        ' persisted.
                        If Not CredentialHelpers.CredentialStore.LastSaveSucceeded() Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Usage.Product.DefaultErrorSource, My.Resources.CredentialSavingError, My.Resources.ErrorCheck)
                        End If
                    End If

                    ' Maps the combo index to the authentication mode. Any index other than 0, 1
                    ' or 2, including -1 when nothing is selected, becomes Forms with the
                    ' form-based provider.
                    If Me.AuthenticationComboBox.SelectedIndex = 0 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.Windows
                    ElseIf Me.AuthenticationComboBox.SelectedIndex = 1 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.WindowIntegrated
                    ElseIf Me.AuthenticationComboBox.SelectedIndex = 2 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.NTLM
                    Else
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.Formbased
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.Forms
                    End If

                End If
            Else : If Me.mTaskSettings.DestinationSite.UserContextType <> SiteCredentialType.Interactive Then
                    ' In the interactive pane the same default-account test uses
                    ' InteractiveProfileList and PasswordTextBox.
                    If String.Equals(Me.InteractiveProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("***", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        Me.mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Default
                        Me.mTaskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                        Me.mTaskSettings.DestinationSite.SaveCredential = False

                    Else
                        Me.mTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Provided
                        Me.mTaskSettings.DestinationSite.UserContextName = Me.InteractiveProfileList.Text
                        Dim profileName As String = Me.InteractiveProfileList.Text
                        Dim Password As String = Me.PasswordTextBox.Text
                        If String.Compare("***", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            Password = "***"
                        Else
                            Password = Me.PasswordTextBox.Text
                        End If

                        ' The "***" marker is never written to the store. An existing profile is
                        ' updated only when a real password was typed, and a missing one is saved
                        ' only then.
                        If CredentialHelpers.CredentialStore.Exists(profileName) Then
                            If String.Compare("***", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                CredentialHelpers.CredentialStore.Update(profileName, Password)
                            End If
                        ElseIf String.Compare("***", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                            CredentialHelpers.CredentialStore.Save(profileName, Password)
                        End If



                        Me.mTaskSettings.DestinationSite.SaveCredential = True
                        ' A save failure is logged only when the profile is still missing
                        ' afterwards and its name equals the store's global credential name.
                        If CredentialHelpers.CredentialStore.Exists(profileName) = False AndAlso String.Equals(CredentialHelpers.CredentialStore.GlobalCredentialName(), profileName, StringComparison.InvariantCultureIgnoreCase) Then
                            If CredentialHelpers.CredentialStore.LastSaveSucceeded() = False Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Usage.Product.DefaultErrorSource, My.Resources.CredentialSavingError, My.Resources.ErrorCheck)
                            End If
                        End If


                    End If

                    ' The same index-to-mode mapping as the schedule pane. It runs for both
                    ' default and provided credentials.
                    If Me.InteractiveAuthenticationCombobox.SelectedIndex = 0 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.Windows
                    ElseIf Me.InteractiveAuthenticationCombobox.SelectedIndex = 1 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.WindowIntegrated
                    ElseIf Me.InteractiveAuthenticationCombobox.SelectedIndex = 2 Then
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.None
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.NTLM
                    Else
                        Me.mTaskSettings.DestinationSite.Provider = StsProvider.Formbased
                        Me.mTaskSettings.DestinationSite.Authentication = SPAuthenticationMode.Forms
                    End If
                End If
            End If

            ' Runs only on the dirty path, after the credential fields, so the schedule model is
            ' refreshed together with them.
            Me.SetScheduleOptions()
        End If


    End Sub

    ''' <summary>
    ''' Sets the run-now or schedule option and the run-as text from the model, and resets the
    ''' runAsUser baseline. Without a schedule, both default to the current USERDOMAIN\USERNAME
    ''' environment values.
    ''' </summary>
    Private Sub InitializeScheduleOptions()
        If Me.mTaskSettings.ScheduleSettings.EnableSchedule = True Then
            Me.optCreateSchedule.Checked = True
            Me.txtRunAs.Text = Me.mTaskSettings.ScheduleSettings.UserName
            runAsUser = Me.mTaskSettings.ScheduleSettings.UserName
        Else
            Me.optRunNow.Checked = True
            Me.txtRunAs.Text = Environ("USERDOMAIN") + "\" + Environ("USERNAME")
            runAsUser = Environ("USERDOMAIN") + "\" + Environ("USERNAME")
        End If
        ' The run-as box is editable in both branches. Changing it away from runAsUser causes
        ' ValidateTaskInput to show the password dialog.
        Me.txtRunAs.ReadOnly = False
    End Sub

#End Region

#Region " Overridden Methods "
    ''' <summary>
    ''' Initializes the view. This method is recursive.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Initialize()

        'code change to initialize the navigator from the view runtime. 
        MyBase.Initialize()
        ' Swaps in the navigator's settings object, so later reads and writes on this page go to
        ' the wizard's shared instance rather than the one given to the constructor.
        Me.mTaskSettings = CType(Navigator, BdcRecordLookup.ITaskWizardNavigator).TaskSettings
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()

        ' Base loading happens first, then the page fills its controls from the model.
        Me.LoadTaskSettings()

    End Sub

    Public Overrides Function Validate() As Boolean
        ' Validation shows message boxes and may open a password dialog. Its success path already
        ' persists the settings.
        Return ValidateTaskInput()
    End Function

    Public Overrides Sub Save()
        ' Writes the controls into the model before the base Save runs.
        Me.PersistTaskSettings()
        MyBase.Save()
    End Sub

#End Region

#Region " Control Event Handlers "
    ''' <summary>
    ''' Any edit to the name marks the page dirty, so PersistTaskSettings writes the full settings
    ''' on the next save.
    ''' </summary>
    Private Sub txtExportTaskName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        Me.IsDirty = True
    End Sub

    Private Sub OptionsChanged(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles optRunNow.CheckedChanged, _
                                                                    optCreateSchedule.CheckedChanged, _
                                                                    optRunLater.CheckedChanged
        ' The index is set to -1 and then back. That raises SelectedIndexChanged even when the
        ' mode has not changed, which re-applies the UserContextPanel enable state. The count
        ' check skips this while the combo has no items.
        If Me.InteractiveAuthenticationCombobox.Items.Count >= 1 Then
            'here the combobox is made two times change to make the userprofile selected index and load the profiles relatedd to session files option selected in export and crawl pages.
            Me.InteractiveAuthenticationCombobox.SelectedIndex = -1
            Me.InteractiveAuthenticationCombobox.SelectedIndex = CInt(Me.mTaskSettings.DestinationSite.Authentication)
        End If
        Dim IsSelected As Boolean = Me.optCreateSchedule.Checked
        Me.IsDirty = True

        ' Choosing the schedule option switches to tab 1. The destination panel is shown unless
        ' the task's Name equals the product name, and the run-as account is reset to the current
        ' user.
        If IsSelected Then
            Me.TabControl.SelectedIndex = 1
            If Me.mTaskSettings.Name <> TaskBase.ProductName Then
                Me.SharePointPanel.Visible = True
            Else
                Me.SharePointPanel.Visible = False
            End If
            Me.DisplayRunAsUser()
        Else
            Me.TabControl.SelectedIndex = 0
        End If
        ' The schedule box is shown, shown but disabled, or hidden as a whole, following the
        ' schedule option.
        Me.ScheduleSettingsBox.Visible = IsSelected
        Me.ScheduleSettingsBox.Enabled = IsSelected
        Me.ScheduleSettingsPanel.Enabled = IsSelected

        ' Re-runs ShowSchedulePanel, so the recurrence group and the start-time controls pick up
        ' the new enabled state.
        If IsSelected Then Me.ScheduleTypeChanged(Nothing, EventArgs.Empty)
    End Sub

    Private Sub PasswordButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click

        ' The dialog works on ScheduleSettings. OK sets HasPasswordChanged and writes the dialog's
        ' values back. The dialog is disposed whether or not OK was pressed.
        Dim screen As New SchedulePasswordDialog(Me.mTaskSettings.ScheduleSettings)
        If screen.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            Me.IsDirty = True
            Me.mTaskSettings.ScheduleSettings.HasPasswordChanged = True
            screen.DoDataExchange(False)
        End If
        screen.Dispose()
        screen = Nothing

    End Sub

    Private Sub AdvanceButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim screen As New ScheduleAdvancedOptionsDialog(Me.mTaskSettings.ScheduleSettings)
        ' DoDataExchange(True) loads the current settings into the dialog. DoDataExchange(False)
        ' on OK copies them back. The description is rebuilt because it shows the repeat interval
        ' and the date range taken from these settings.
        screen.DoDataExchange(True)
        If screen.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            Me.IsDirty = True
            screen.DoDataExchange(False)
            Me.DisplayScheduleDescription()
        End If
        screen.Dispose()
        screen = Nothing
    End Sub

    Private Sub SelectMonthsButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        ' The month selection is kept in ScheduleSettings.SelectedMonths.
        ' DisplayScheduleDescription and ValidateMonths read it from there, not from a control on
        ' this page.
        Dim screen As New ScheduleMonthOptionsDialog(Me.mTaskSettings.ScheduleSettings)

        screen.DoDataExchange(True)
        If screen.ShowDialog(Me.FindForm) = Windows.Forms.DialogResult.OK Then
            Me.IsDirty = True
            screen.DoDataExchange(False)
            Me.DisplayScheduleDescription()
        End If
        screen.Dispose()
        screen = Nothing
    End Sub

    Private Sub WeekDayOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMon.CheckedChanged, chkTue.CheckedChanged, chkWed.CheckedChanged, chkThu.CheckedChanged, chkFri.CheckedChanged, chkSat.CheckedChanged, chkSun.CheckedChanged
        Me.IsDirty = True
        Me.DisplayScheduleDescription()
    End Sub

    Private Sub ScheduleOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMonthDay.ValueChanged, nudDay.ValueChanged, nudIdle.ValueChanged, nudWeek.ValueChanged
        Me.IsDirty = True
        Me.DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' When a spinner's current value is 0, a typed digit is discarded. The sender is an Object, so
    ''' sender.Value is resolved late-bound and works only for controls that expose Value.
    ''' </summary>
    Private Sub ScheduleOptionCharacterKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudWeek.KeyPress, nudIdle.KeyPress, nudDay.KeyPress, nudMonthDay.KeyPress
        Me.IsDirty = True
        If sender.Value = 0 And Char.IsNumber(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub ScheduleStartchanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        Me.IsDirty = True
        Me.DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' KeyUp refreshes the description as the time is typed, without waiting for ValueChanged.
    ''' </summary>
    Private Sub ValidateStartTime(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        Me.IsDirty = True
        Me.DisplayScheduleDescription()
    End Sub

    Private Sub ScheduleTypeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        ' Every schedule type change goes through ShowSchedulePanel, which also marks the page
        ' dirty and rebuilds the description.
        Me.ShowSchedulePanel()
    End Sub

    Private Sub ScheduleMonthlyOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWeekPart.SelectedIndexChanged, cmbDayOfWeek.SelectedIndexChanged
        Me.IsDirty = True
        Me.DisplayScheduleDescription()
    End Sub

    'this function makes the selection of weekday is enabled based on the day selection
    Private Sub ScheduleMonthlyDayOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        Me.IsDirty = True
        ' EnableMonthlyControls switches between the day-of-month spinner and the week-part
        ' combos, and refreshes the description.
        Me.EnableMonthlyControls()
    End Sub

    Private Sub ProfileManageButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageProfileButton.Click
        Dim selectedProfile As String
        ' Profiles may be added or removed in the manager. The list is reloaded afterwards and the
        ' earlier text is restored by exact match. A profile that was deleted leaves no selection.
        Dim screen As New CredentialDialogs.ProfileManagerDialog()
        screen.ShowDialog(Me)
        screen.Dispose()
        'here we are going to fetch the current credentials newly added
        selectedProfile = Me.ProfileList.Text
        ' Reloading selects the first profile and raises SelectedIndexChanged. ComboBoxFindExact
        ' then moves the selection back to the remembered name.
        Me.SetConfiguredProfilesCombo(True)
        ComboBoxFindExact(Me.ProfileList, selectedProfile)
        Me.TaskProfileSave()
        'here we made changes to re-check the changes status when new credential is added
        Me.IsDirty = True
    End Sub

    'here we made changes to re-check the changes status because when user select existing profile then the ischange property is change status to false.
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        Me.IsDirty = True
        ' The warning icon shows only when the chosen profile is the task's stored context name
        ' and that name is missing from the credential store. Any other choice hides it. For
        ' example, picking "CORP\svc" when the context is "corp\SVC" and no such profile is stored
        ' shows the warning, because the comparison ignores case.
        If Me.ProfileList.SelectedIndex > -1 AndAlso String.Equals(Me.ProfileList.SelectedItem.ToString(), Me.mTaskSettings.DestinationSite.UserContextName, StringComparison.InvariantCultureIgnoreCase) Then
            'here we made changes to avoid the warning image when user selects the current process user name either in ddl or text box.
            If CredentialHelpers.CredentialStore.Exists(Me.mTaskSettings.DestinationSite.UserContextName) = False Then
                Me.ProfilePictureBox.Visible = True
                Me.ProfilePictureBox.Tag = ImageWarning
            Else
                Me.ProfilePictureBox.Visible = False
                Me.ProfilePictureBox.Tag = String.Empty
            End If
        Else
            Me.ProfilePictureBox.Visible = False
            Me.ProfilePictureBox.Tag = String.Empty
        End If
        Me.TaskProfileSave()
    End Sub

    Private Sub InteractiveProfileManageButtonClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InteractiveManageProfile.Click
        Dim selectedProfile As String
        ' Same refresh-and-reselect sequence as ProfileManageButton_Clicked, applied to the
        ' interactive list.
        Dim screen As New CredentialDialogs.ProfileManagerDialog()
        screen.ShowDialog(Me)
        screen.Dispose()
        'here we are going to fetch the current credentials newly added
        selectedProfile = Me.InteractiveProfileList.Text
        Me.SetConfiguredProfilesCombo(False)
        ComboBoxFindExact(Me.InteractiveProfileList, selectedProfile)
        Me.TaskProfileSave()
        'here we made changes to re-check the changes status when new credential is added
        Me.IsDirty = True
    End Sub

    Private Sub InteractiveProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InteractiveProfileList.SelectedIndexChanged
        Me.IsDirty = True
        ' Same warning rule as the schedule list, shown on InteractivePictureBox.
        If Me.InteractiveProfileList.SelectedIndex > -1 AndAlso String.Equals(Me.InteractiveProfileList.SelectedItem.ToString(), Me.mTaskSettings.DestinationSite.UserContextName, StringComparison.InvariantCultureIgnoreCase) Then
            'here we made changes to avoid the warning image when user selects the current process user name either in ddl or text box.
            If CredentialHelpers.CredentialStore.Exists(Me.mTaskSettings.DestinationSite.UserContextName) = False Then
                Me.InteractivePictureBox.Visible = True
                Me.InteractivePictureBox.Tag = ImageWarning
            Else
                Me.InteractivePictureBox.Visible = False
                Me.InteractivePictureBox.Tag = String.Empty
            End If
        Else
            Me.InteractivePictureBox.Visible = False
            Me.InteractivePictureBox.Tag = String.Empty
        End If
        Me.TaskProfileSave()
    End Sub

#End Region

#Region " Utility Methods "
    ''' <summary>
    ''' Sets the default schedule options
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTaskOptions()

        ' The scheduler runner path is the application startup folder joined with "\" and
        ' EngineUI.ScheduleTaskRunnerEXE. SetScheduleOptions sets it again on save.
        ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & "\" & EngineUI.ScheduleTaskRunnerEXE

        Me.optCreateSchedule.Checked = False

        Me.txtRunAs.Text = Environ("USERDOMAIN") + "\" + Environ("USERNAME")
        runAsUser = Environ("USERDOMAIN") + "\" + Environ("USERNAME")

        ' Index 0 is the daily entry, matching the daily group that the constructors make current.
        Me.cmbScheduledTask.SelectedIndex = 0

        'Here we set Start time to 5 minutes of current time
        Me.dtpStartTime.Value = DateAdd(DateInterval.Second, 5 * 60, Date.Now)

        ' Defaults: every 1 day, every 1 week on Monday only, the day-of-month option on day 1,
        ' the first week part and day of week, a one-time date of now, and an idle wait of 10.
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
    ''' Builds the summary label from resource fragments. It has a start-time or repeat prefix, a
    ''' part chosen by the schedule type's text, and a date range for the recurring types. Cases
    ''' match on the combo text, so combo items must equal the resource strings exactly.
    ''' </summary>
    Private Sub DisplayScheduleDescription()
        Dim lblScheduleDescriptionText As String = "", lblTempText As String = "", lblMonthList() As String
        Dim tempMonthItem As String

        ' Indices 0 to 3 are Daily, Weekly, Monthly and One time, which have a start time. The
        ' logon, startup and idle types replace the whole text further down.
        If Me.cmbScheduledTask.SelectedIndex < 4 Then
            If mTaskSettings.ScheduleSettings.IsRepeated Then
                lblScheduleDescriptionText = My.Resources.Rep
                ' Minutes are shown as hours when they divide evenly. A RepeatedCount of 120 gives
                ' "2" followed by the Hours text, and 90 gives "90" followed by the Minutes text.
                ' RepeatedDuration uses the same rule.
                If mTaskSettings.ScheduleSettings.RepeatedCount Mod 60 = 0 Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & mTaskSettings.ScheduleSettings.RepeatedCount / 60 & My.Resources.Hours
                Else
                    lblScheduleDescriptionText = lblScheduleDescriptionText & mTaskSettings.ScheduleSettings.RepeatedCount & My.Resources.Minutes
                End If
                lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Between & dtpStartTime.Value.ToShortTimeString & My.Resources.And
                If mTaskSettings.ScheduleSettings.RepeatedDuration Mod 60 = 0 Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & mTaskSettings.ScheduleSettings.RepeatedDuration / 60 & My.Resources.Hours
                Else
                    lblScheduleDescriptionText = lblScheduleDescriptionText & mTaskSettings.ScheduleSettings.RepeatedDuration & My.Resources.Minutes
                End If
            Else
                lblScheduleDescriptionText = My.Resources.Starts & dtpStartTime.Value.ToShortTimeString
            End If
        End If

        ' No Case matches when the text equals none of the resource strings. Only the prefix, and
        ' any date range, then reach the label.
        Select Case Me.cmbScheduledTask.Text
            Case My.Resources.Daily
                lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Every

                If Val(Me.nudDay.Value) = 1 Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Day
                Else
                    lblScheduleDescriptionText = lblScheduleDescriptionText & Val(Me.nudDay.Value) & My.Resources.Days
                End If

            Case My.Resources.Weekly
                Dim Days As String = String.Empty

                ' Days are joined Sunday first, each after the first preceded by the comma
                ' resource. For example, ticking Wednesday and Sunday gives the Sunday box's text,
                ' then comma, then the Wednesday box's text.
                Days = IIf(Me.chkSun.Checked = True, Me.chkSun.Text, "")
                Days = Days & IIf(Me.chkMon.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkMon.Text, "")
                Days = Days & IIf(Me.chkTue.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkTue.Text, "")
                Days = Days & IIf(Me.chkWed.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkWed.Text, "")
                Days = Days & IIf(Me.chkThu.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkThu.Text, "")
                Days = Days & IIf(Me.chkFri.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkFri.Text, "")
                Days = Days & IIf(Me.chkSat.Checked = True, IIf(Days <> String.Empty, My.Resources.comma, "") & Me.chkSat.Text, "")

                ' With no day ticked the weekly part is left out entirely, and ValidateTaskInput
                ' reports the missing day separately.
                If Days <> "" Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Every & Days & My.Resources.ON

                    If Val(Me.nudWeek.Value) = 1 Then
                        lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Week
                    Else
                        lblScheduleDescriptionText = lblScheduleDescriptionText & Val(Me.nudWeek.Value) & My.Resources.Weeks
                    End If
                End If

            Case My.Resources.Monthly
                lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.ON

                If Me.optDay.Checked = True Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Day & Val(Me.nudMonthDay.Value)
                ElseIf Me.optWeekPart.Checked = True Then
                    ' Uses the first three characters of the day-of-week text. An item shorter
                    ' than three characters would make Substring throw.
                    lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.The & LCase(Me.cmbWeekPart.Text) & My.Resources.FirstDayOfTheWeek & Me.cmbDayOfWeek.Text.Substring(0, 3)
                End If

                lblTempText = My.Resources.OfTheMonths
                ' SelectedMonths is a "|"-separated list. With 12 entries the OfTheMonths text is
                ' used. With fewer, each entry is trimmed, cut to three letters and put in proper
                ' case, so "JANUARY|march" gives "Jan", comma, "Mar".
                lblMonthList = CType(mTaskSettings.ScheduleSettings.SelectedMonths, String).Split("|"c)

                If lblMonthList.Length < 12 Then
                    lblTempText = String.Empty
                    For Each tempMonthItem In lblMonthList
                        lblTempText = lblTempText & IIf(lblTempText <> String.Empty, My.Resources.comma, "") & StrConv(tempMonthItem.Trim().Substring(0, 3), VbStrConv.ProperCase)
                    Next
                End If
                lblScheduleDescriptionText &= My.Resources.Colon & lblTempText

            Case My.Resources.One_Time
                lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.ON & Me.dtpOnce.Value.ToShortDateString

            Case My.Resources.At_Logon
                lblScheduleDescriptionText = My.Resources.At_Logon_Desc

            Case My.Resources.At_System_startup
                lblScheduleDescriptionText = My.Resources.At_System_startup_desc

            Case My.Resources.When_Idle
                lblScheduleDescriptionText = My.Resources.When_Idle_Desc

        End Select

        ' Only Daily, Weekly and Monthly show the date range. The end date is added only when
        ' HasEndDate is set, the end date is neither blank nor the literal "MM/dd/yyyy", and it is
        ' not before the start date.
        If Me.cmbScheduledTask.SelectedIndex < 3 Then
            If mTaskSettings.ScheduleSettings.StartDate <> "" Then
                lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.Between_Period & CDate(mTaskSettings.ScheduleSettings.StartDate).ToShortDateString
            End If

            If mTaskSettings.ScheduleSettings.HasEndDate And mTaskSettings.ScheduleSettings.EndDate <> "" And mTaskSettings.ScheduleSettings.EndDate <> "MM/dd/yyyy" Then
                ' CDate parses with the current culture, so stored dates must be in a form that
                ' culture accepts.
                If DateDiff(DateInterval.Day, CDate(mTaskSettings.ScheduleSettings.StartDate), CDate(mTaskSettings.ScheduleSettings.EndDate)) >= 0 And mTaskSettings.ScheduleSettings.HasEndDate Then
                    lblScheduleDescriptionText = lblScheduleDescriptionText & My.Resources.And & CDate(mTaskSettings.ScheduleSettings.EndDate).ToShortDateString
                End If
            End If
        End If
        Me.lblScheduleDescription.Text = lblScheduleDescriptionText

    End Sub

    Private Sub EnableMonthlyControls()
        ' When the day option is on, the day spinner is enabled and the week-part combos are
        ' disabled and greyed with the Control back color. Otherwise the combos are enabled with
        ' the Window color and the spinner is disabled.
        Dim lblSelected As Boolean = Me.optDay.Checked
        ' The description is rebuilt before the enable states change, because it reads only which
        ' option is checked.
        DisplayScheduleDescription()

        Me.nudMonthDay.Enabled = lblSelected
        Me.cmbDayOfWeek.Enabled = Not lblSelected
        Me.cmbDayOfWeek.BackColor = CType(IIf(lblSelected = False, SystemColors.Window, SystemColors.Control), System.Drawing.Color)
        Me.cmbWeekPart.Enabled = Not lblSelected
        Me.cmbWeekPart.BackColor = CType(IIf(lblSelected = False, SystemColors.Window, SystemColors.Control), System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' Hides the previous recurrence group and shows the one for the selected index: 0 daily, 1
    ''' weekly, 2 monthly, 3 once, 4 and 5 none, 6 idle. Start time and the advanced settings are
    ''' enabled only for 0 to 3, and only while scheduling.
    ''' </summary>
    Private Sub ShowSchedulePanel()
        Dim lblEnableStartTimes As Boolean = True
        Me.IsDirty = True
        If currentScheduleGroup IsNot Nothing Then
            currentScheduleGroup.Visible = False
        End If

        ' An index outside 0 to 6, such as -1, changes neither variable, so the previous group is
        ' shown again and the start-time controls stay enabled.
        Select Case Me.cmbScheduledTask.SelectedIndex
            Case 0
                currentScheduleGroup = grpScheduleDaily
            Case 1
                currentScheduleGroup = grpScheduleWeekly
            Case 2
                currentScheduleGroup = grpScheduleMonthly
            Case 3
                currentScheduleGroup = grpScheduleOnce
            Case 4, 5
                currentScheduleGroup = Nothing
            Case 6
                currentScheduleGroup = Me.grpScheduleIdle
        End Select

        Select Case Me.cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                lblEnableStartTimes = True
            Case 4, 5, 6
                lblEnableStartTimes = False
        End Select

        ' Disabled whenever the schedule option is off, whatever the type. OptionsChanged calls
        ' this method again when the option changes.
        Me.lblStartTime.Enabled = Me.optCreateSchedule.Checked And lblEnableStartTimes
        Me.dtpStartTime.Enabled = Me.optCreateSchedule.Checked And lblEnableStartTimes
        Me.cmdAdvanced.Enabled = Me.optCreateSchedule.Checked And lblEnableStartTimes

        If currentScheduleGroup IsNot Nothing Then
            currentScheduleGroup.Visible = True
            currentScheduleGroup.BringToFront()
            currentScheduleGroup.Enabled = Me.optCreateSchedule.Checked
        End If

        Me.DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Displays the schedule options from Configuration file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeScheduleUserContext()

        Me.optCreateSchedule.Checked = Me.mTaskSettings.ScheduleSettings.EnableSchedule

        ' The password counts as changed when no schedule is enabled, or on operating systems
        ' reporting a major version of 6 or higher, whatever the stored state.
        Me.mTaskSettings.ScheduleSettings.HasPasswordChanged = Not Me.mTaskSettings.ScheduleSettings.EnableSchedule Or Environment.OSVersion.Version.Major >= 6
        Me.txtRunAs.Text = Me.mTaskSettings.ScheduleSettings.UserName
        runAsUser = Me.mTaskSettings.ScheduleSettings.UserName

        ' The combo has a single Monthly entry for both monthly run types, so enum values above
        ' Monthly are shifted down one index. For example, an enum value of 5 selects combo index
        ' 4, while Daily through Monthly map one to one.
        If Me.mTaskSettings.ScheduleSettings.ScheduleRunType > ScheduleTaskRunType.Monthly Then
            Me.cmbScheduledTask.SelectedIndex = CInt(Me.mTaskSettings.ScheduleSettings.ScheduleRunType) - 1
        Else
            Me.cmbScheduledTask.SelectedIndex = CInt(Me.mTaskSettings.ScheduleSettings.ScheduleRunType)
        End If
        ' StartTime is parsed with the shared schedule format. A value that cannot be parsed shows
        ' the current time.
        Me.dtpStartTime.Value = ConvertToDateTime(Me.mTaskSettings.ScheduleSettings.StartTime)

        Select Case Me.mTaskSettings.ScheduleSettings.ScheduleRunType
            Case ScheduleTaskRunType.Daily
                Me.nudDay.Value = Me.mTaskSettings.ScheduleSettings.DaysInterval

            Case ScheduleTaskRunType.Weekly
                Me.nudWeek.Value = Me.mTaskSettings.ScheduleSettings.WeeksInterval

                Dim lblScheduleDescriptionText As String = Me.mTaskSettings.ScheduleSettings.SelectedWeekDays

                ' A day is ticked when its upper-cased checkbox text occurs anywhere in
                ' SelectedWeekDays. SetScheduleOptions stores upper-cased day resources, so the
                ' two only agree when the checkbox texts match those resources.
                Me.chkMon.Checked = lblScheduleDescriptionText.IndexOf(Me.chkMon.Text.ToUpper) > -1
                Me.chkTue.Checked = lblScheduleDescriptionText.IndexOf(Me.chkTue.Text.ToUpper) > -1
                Me.chkWed.Checked = lblScheduleDescriptionText.IndexOf(Me.chkWed.Text.ToUpper) > -1
                Me.chkThu.Checked = lblScheduleDescriptionText.IndexOf(Me.chkThu.Text.ToUpper) > -1
                Me.chkFri.Checked = lblScheduleDescriptionText.IndexOf(Me.chkFri.Text.ToUpper) > -1
                Me.chkSat.Checked = lblScheduleDescriptionText.IndexOf(Me.chkSat.Text.ToUpper) > -1
                Me.chkSun.Checked = lblScheduleDescriptionText.IndexOf(Me.chkSun.Text.ToUpper) > -1

            Case ScheduleTaskRunType.Monthly
                ' The option is set before EnableMonthlyControls, so the spinner is enabled when
                ' the stored day is written into it.
                Me.optDay.Checked = True
                Me.EnableMonthlyControls()
                Me.nudMonthDay.Value = Me.mTaskSettings.ScheduleSettings.DayOfMonth

            Case ScheduleTaskRunType.MonthDayOfWeek
                Me.optWeekPart.Checked = True
                Me.EnableMonthlyControls()
                ' The stored enums become combo indices directly, matching the CType casts in
                ' SetScheduleOptions.
                Me.cmbWeekPart.SelectedIndex = CInt(Me.mTaskSettings.ScheduleSettings.WeekPart)
                Me.cmbDayOfWeek.SelectedIndex = CInt(Me.mTaskSettings.ScheduleSettings.WeekDays)

            Case ScheduleTaskRunType.Once
                ' A one-time run keeps its date in StartDate, written by SetScheduleOptions with
                ' CStr and read back here with CDate in the current culture.
                Me.dtpOnce.Value = CDate(Me.mTaskSettings.ScheduleSettings.StartDate)

            Case ScheduleTaskRunType.AtLogon

            Case ScheduleTaskRunType.AtStartup

            Case ScheduleTaskRunType.OnIdle
                Me.nudIdle.Value = Me.mTaskSettings.ScheduleSettings.IdleInterval
        End Select
    End Sub

    ''' <summary>
    ''' Sets the schedule model values from Options and management UI controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetScheduleOptions()

        ' The scheduled task is named after the wizard task. This is the name that
        ' LoadTaskSettings checks with IsTaskExists.
        Me.mTaskSettings.ScheduleSettings.ScheduleTaskName = Me.mTaskSettings.TaskName
        ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & "\" & EngineUI.ScheduleTaskRunnerEXE

        Me.mTaskSettings.ScheduleSettings.EnableSchedule = Me.optCreateSchedule.Checked
        ' An empty run-as box keeps the stored user name.
        If Not Me.txtRunAs.Text = "" Then
            Me.mTaskSettings.ScheduleSettings.UserName = Me.txtRunAs.Text
        End If

        Dim lblSchTaskDescription As String = Me.cmbScheduledTask.Text

        Select Case lblSchTaskDescription
            Case My.Resources.Daily
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
                Me.mTaskSettings.ScheduleSettings.DaysInterval = CInt(Val(Me.nudDay.Value))

            Case My.Resources.Weekly
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly
                Me.mTaskSettings.ScheduleSettings.WeeksInterval = CInt(Me.nudWeek.Value)

                Dim weekDays As String = String.Empty
                weekDays = IIf(Me.chkSun.Checked = True, My.Resources.sun, "")
                weekDays = weekDays & IIf(Me.chkMon.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.mon, "")
                weekDays = weekDays & IIf(Me.chkTue.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.tue, "")
                weekDays = weekDays & IIf(Me.chkWed.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.wed, "")
                weekDays = weekDays & IIf(Me.chkThu.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.thu, "")
                weekDays = weekDays & IIf(Me.chkFri.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.fri, "")
                weekDays = weekDays & IIf(Me.chkSat.Checked = True, IIf(weekDays <> String.Empty, My.Resources.comma, "") & My.Resources.sat, "")

                Me.mTaskSettings.ScheduleSettings.SelectedWeekDays = weekDays.ToUpper

            Case My.Resources.Monthly
                ' Monthly stores either a day of the month or a week part with a day of the week,
                ' depending on which option is checked.
                If Me.optDay.Checked = True Then
                    Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly
                    Me.mTaskSettings.ScheduleSettings.DayOfMonth = CInt(Val(Me.nudMonthDay.Value))
                Else
                    Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.MonthDayOfWeek
                    Me.mTaskSettings.ScheduleSettings.WeekPart = CType(Me.cmbWeekPart.SelectedIndex, ScheduleTaskWeekPart)
                    Me.mTaskSettings.ScheduleSettings.WeekDays = CType(Me.cmbDayOfWeek.SelectedIndex, ScheduleTaskWeekDays)
                End If

            Case My.Resources.One_Time
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Once
                ' The one-time date is stored as a current-culture string of the picker value,
                ' including its time.
                Me.mTaskSettings.ScheduleSettings.StartDate = CStr(Me.dtpOnce.Value)

            Case My.Resources.At_Logon
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtLogon
            Case My.Resources.At_System_startup
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.AtStartup
            Case My.Resources.When_Idle
                Me.mTaskSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.OnIdle
                Me.mTaskSettings.ScheduleSettings.IdleInterval = CInt(Me.nudIdle.Value)
        End Select

        ' Start time is written only for indices 0 to 3. The logon, startup and idle types keep
        ' whatever StartTime was stored before.
        Select Case Me.cmbScheduledTask.SelectedIndex
            Case 0, 1, 2
                Me.mTaskSettings.ScheduleSettings.StartTime = Me.dtpStartTime.Value.ToString(ScheduleSharedConstants.ScheduleTimeFormat)
            Case 3
                Me.mTaskSettings.ScheduleSettings.StartTime = Me.dtpStartTime.Value.ToString(ScheduleSharedConstants.ScheduleTimeFormat)
        End Select

    End Sub

    ''' <summary>
    ''' Returns 1 when the weekly schedule has at least one day ticked, 0 when it has none, and -1
    ''' when the schedule is not weekly.
    ''' </summary>
    Private Function ValidateWeekDays() As Integer
        If Me.cmbScheduledTask.Text = My.Resources.Weekly Then
            Dim lblIsWeekDaySelected As Boolean = True
            lblIsWeekDaySelected = IIf(Me.chkMon.Checked = False And Me.chkTue.Checked = False And Me.chkWed.Checked = False And Me.chkThu.Checked = False And Me.chkFri.Checked = False And Me.chkSat.Checked = False And Me.chkSun.Checked = False, False, True)

            Return IIf(lblIsWeekDaySelected = False, 0, 1)
        End If
        Return -1
    End Function

    Private Function ValidateMonths() As Integer
        'Checks whether selected months have values
        If Me.cmbScheduledTask.Text = My.Resources.Monthly And Me.optDay.Checked Then
            Dim isValid As Boolean = True
            Dim Months() As String = (CType(mTaskSettings.ScheduleSettings.SelectedMonths, String)).Split("|"c)
            Dim intMonth As Integer
            For intMonth = 0 To Months.Length - 1
                ' Builds day, separator, month, separator and current year, and stops at the first
                ' string that IsDate accepts. Day 31 with "February|April" fails for both, and day
                ' 29 with February alone passes only in a leap year.
                If IsDate(Me.nudMonthDay.Text & My.Resources.dateseperator & Trim(Months(intMonth)) & My.Resources.dateseperator & CStr(DateAndTime.Year(DateAndTime.Now))) Then
                    Exit For
                End If
            Next
            ' If the loop ran to the end without finding a date, intMonth is past the last index
            ' and the months are invalid. A single valid month is enough to pass.
            If intMonth > Months.Length - 1 Then
                isValid = False
            End If

            Return IIf(isValid = False, 0, 1)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Parses a fixed "MM/dd/yyyy" string with a Nothing format provider, which means the current
    ''' culture. Any parse failure returns the current time instead of throwing.
    ''' </summary>
    Private Function ConvertToDate(ByVal value As String) As Date
        Dim lblDate As Date = Now
        Try
            lblDate = DateTime.ParseExact(value, "MM/dd/yyyy", Nothing)
        Catch ex As Exception
            lblDate = Now
        End Try
        Return lblDate
    End Function

    ''' <summary>
    ''' Parses with the pattern in the yyyyMMdd resource under the invariant culture, and falls back
    ''' to the current time on any failure.
    ''' </summary>
    Private Function ToDateTime(ByVal value As String) As Date
        Dim lblDate As Date = Now
        Try
            lblDate = DateTime.ParseExact(value, My.Resources.yyyyMMdd, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            lblDate = Now
        End Try
        Return lblDate
    End Function

    ''' <summary>
    ''' Reads stored start times in the shared schedule format, assuming local time. Invalid or
    ''' empty input returns the current time.
    ''' </summary>
    Private Function ConvertToDateTime(ByVal lblTime As String) As Date
        Dim lblDate As Date = Now
        Try
            lblDate = DateTime.ParseExact(lblTime, ScheduleSharedConstants.ScheduleTimeFormat, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            lblDate = Now
        End Try
        Return lblDate
    End Function

    ''' <summary>
    ''' Shows only the time in the start picker, using the current culture's short time pattern. A
    ''' failure is logged and the default format stays.
    ''' </summary>
    Private Function SetDateTimePickerFormat() As Object
        Try
            Me.dtpStartTime.Format = DateTimePickerFormat.Custom
            Me.dtpStartTime.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Usage.Product.DefaultErrorSource, "SetDateTimePickerFormat()", ex.Message)
        End Try
    End Function

    'loads the configured profiles into the schedule or the interactive profile list
    Private Sub SetConfiguredProfilesCombo(ByVal isSchedule As Boolean)
        ' Both lists come from GetCredentials(True). Selecting index 0 after the reload raises the
        ' list's SelectedIndexChanged handler, which marks the page dirty and may change the
        ' warning icon.
        If isSchedule Then
            Me.ProfileList.Items.Clear()
            Me.ProfileList.Items.AddRange(CredentialHelpers.CredentialStore.GetCredentials(True))
            If Me.ProfileList.Items.Count > 0 Then
                Me.ProfileList.SelectedIndex = 0
            End If
        Else
            Me.InteractiveProfileList.Items.Clear()
            Me.InteractiveProfileList.Items.AddRange(CredentialHelpers.CredentialStore.GetCredentials(True))
            If Me.InteractiveProfileList.Items.Count > 0 Then
                Me.InteractiveProfileList.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' While scheduling, a run-as account other than the current USERDOMAIN\USERNAME is replaced
    ''' with the current one. A balloon then explains this for 5000 ms, and the change leads
    ''' ValidateTaskInput to ask for a password.
    ''' </summary>
    Private Sub DisplayRunAsUser()
        Try
            If Me.optCreateSchedule.Checked = True Then
                Me.txtRunAs.ReadOnly = False
                If Not String.Equals(Me.txtRunAs.Text, Environ("USERDOMAIN") + "\" + Environ("USERNAME"), StringComparison.InvariantCultureIgnoreCase) Then
                    Me.txtRunAs.Text = Environ("USERDOMAIN") + "\" + Environ("USERNAME")
                    Me.BaloonTip.SetToolTip(Me.txtRunAs, My.Resources.BaloonTipRunAsPwdEMessage)
                    Me.BaloonTip.Show(My.Resources.BaloonTipRunAsPwdEMessage, Me.txtRunAs, 5000)
                End If

            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Usage.Product.DefaultErrorSource, "DisplayRunAsUser()", ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxFindExact(ByVal cmbProfileName As System.Windows.Forms.ComboBox, ByVal itemName As String)
        Try
            ' FindStringExact ignores case and returns -1 when no item matches. That clears the
            ' selection on a non-empty list, and an empty list is left untouched.
            Dim selectedNdx As Integer = cmbProfileName.FindStringExact(itemName)
            If cmbProfileName.Items.Count > 0 Then
                cmbProfileName.SelectedIndex = selectedNdx
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Usage.Product.DefaultErrorSource, "ComboBoxFindExact()", ex.Message)
        End Try
    End Sub

#End Region

    Private Sub lnkProfileSso_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
        Dim webAppUrl As String = String.Empty
        ' A blank destination URL is passed as an empty string to the session cache dialog. The
        ' dialog is disposed when the Using block ends.
        If Not String.IsNullOrWhiteSpace(mTaskSettings.DestinationSite.DestinationUrl) Then
            webAppUrl = mTaskSettings.DestinationSite.DestinationUrl
        End If

        Using webAuthDlg As New Authentication.SessionCache(webAppUrl)
            webAuthDlg.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Points the balloon warning at ProfilePictureBox, naming the task's stored profile between
    ''' the two resource fragments.
    ''' </summary>
    Private Sub SchedulePasswordTextBox_Click(sender As Object, e As EventArgs)
        BaloonTip.ToolTipIcon = ToolTipIcon.Warning
        BaloonTip.ToolTipTitle = My.Resources.ProfileNotExists
        BaloonTip.SetToolTip(ProfilePictureBox, My.Resources.CredentialNotFoundBaloonTip1 & mTaskSettings.DestinationSite.UserContextName & My.Resources.CredentialNotFoundBaloonTip2)

    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ' Index 3 is the Forms mode in the PersistTaskSettings mapping. It hides the profile and
        ' password fields and offers the web sign-in link instead.
        If AuthenticationComboBox.SelectedIndex = 3 Then
            Me.SchedulePasswordTextBox.Visible = False
            Me.SchedulePasswordLabel.Visible = False
            Me.ProfileLabel.Visible = False
            Me.ProfileList.Visible = False
            Me.ProfilePictureBox.Visible = (False)
            Me.ManageProfileButton.Visible = False
            Me.WebSsoLinkLabel.Visible = True
        Else

            Me.SchedulePasswordTextBox.Visible = True
            Me.SchedulePasswordLabel.Visible = True
            Me.ProfileLabel.Visible = True
            Me.ProfileList.Visible = True
            ' Back in a non-Forms mode, the warning icon shows only when the stored context name
            ' is missing from the credential store.
            Me.ProfilePictureBox.Visible = (CredentialHelpers.CredentialStore.Exists(mTaskSettings.DestinationSite.UserContextName) = False)
            Me.ManageProfileButton.Visible = True
            Me.WebSsoLinkLabel.Visible = False
        End If
    End Sub

    Private Sub InteractiveAuthenticationCombobox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InteractiveAuthenticationCombobox.SelectedIndexChanged
        'code changes to disable the usrer credential panel when user selected  sso authenmtications..
        If Me.InteractiveAuthenticationCombobox.SelectedIndex = 3 Then
            ' Only the enabled state changes. The interactive profile and password values stay in
            ' their controls and are still read by validation and PersistTaskSettings.
            UserContextPanel.Enabled = False
            Return
        Else
            UserContextPanel.Enabled = True
        End If


    End Sub

End Class
End Namespace
