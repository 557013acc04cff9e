' Drives one export-wizard page where the user names the task, chooses manual or scheduled
' running, edits schedule details and picks the accounts used for the source and destination
' sites. Initialize and PopulateFromTask both take the task settings from the navigator's export
' host. Load fills the three profile combos first and then calls PopulateFromTask, which loads the
' name and schedule only on the first visit but rebuilds the schedule-user and credential sections
' on every visit. Validate runs ValidatePage, and Save runs StoreSettings, which writes
' credentials and schedule back into currentTask only while IsDirty is set. SaveCredentials relies
' on authenticationType, so LoadCredentials must have run before a save.
Namespace ExportWizard
    Partial Public Class AuthenticationSchedulePage
        Implements WizardViews.IWizardPageView

        ''' <summary>
        ''' Passes the view name to the base view and stores the settings before the designer
        ''' controls are built. Initialize and the first PopulateFromTask both replace currentTask
        ''' with the host's TaskSettings, so this object is only in use until then.
        ''' </summary>
        Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
            MyBase.New(viewName)
            currentTask = settings
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Calls no base constructor explicitly, so the base's parameterless constructor runs and
        ''' no view name is given.
        ''' </summary>
        Friend Sub New(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
            currentTask = settings
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Offers Finish only when the navigator has no next view, so this page finishes the wizard
        ''' only when it is last.
        ''' </summary>
        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
            Get
                ' VB string equality treats Nothing as equal to String.Empty, so a missing
                ' previous view name also disables Back.
                Return Not (Navigator.PreviousViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
            Get
                ' Mirrors SupportsFinish: Next and Finish are never offered together, because
                ' exactly one of them is true for any next view name.
                Return Not (Navigator.NextViewName = String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' Reports that this page does not ask to be validated when the user moves back.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Runs on every Load. The first part sets the warnings checkbox and the schedule controls
        ''' from the task type. The isLoaded block copies stored values into the controls only once,
        ''' so returning to the page keeps the user's edits. LoadScheduleUser and LoadCredentials
        ''' always run, so the run-mode radios and credential groups are rebuilt from currentTask
        ''' each time.
        ''' </summary>
        Public Sub PopulateFromTask()
            ' handle the display and load logic here
            If currentTask.GetTaskType().Contains(Strings2.dql()) Then
                ' Every branch here hides ContinueWithWarningsCheck. Only when the type contains
                ' dql and neither ftm nor ftn, and retry is set to no, are the run-mode radios and
                ' schedule group also disabled. Their checked state is left as it was.
                If Not (currentTask.GetTaskType().Contains(Strings2.ftm()) Or currentTask.GetTaskType().Contains(Strings2.ftn())) Then
                    Me.ContinueWithWarningsCheck.Visible = False
                    If (currentTask.retry.[option] = Pelvera.XPlica.Exporting.Model.RetrySettings.retry.no) Then
                        Me.NoScheduleRadio.Enabled = False
                        Me.ScheduledRunRadio.Enabled = False
                        Me.ScheduleSettingsGroup.Enabled = False
                    End If
                Else
                    Me.ContinueWithWarningsCheck.Visible = False
                End If

            Else
                Me.ContinueWithWarningsCheck.Visible = False
                Me.ContinueWithWarningsCheck.Checked = False
            End If
            ' isLoaded keeps the following block to the first visit. Without it, going back and
            ' forward would overwrite the user's edits with stored values.
            If Not isLoaded Then
                ' Replaces any settings object passed to the constructor with the host's live
                ' TaskSettings. Every later read and write on this page then goes to the host's
                ' object.
                currentTask = CType(Navigator, ActivityLogExport.IExportTaskHost).TaskSettings
                Me.ContinueWithWarningsCheck.Checked = Me.currentTask.Metadata.DoesContinueWithWarnings
                ' SetDefaults fills every schedule control first, so fields for run types that are
                ' not stored still have values. LoadSchedule then overwrites only the fields that
                ' belong to the stored run type.
                SetDefaults()
                ' A stored task name locks the name box. ValidatePage uses ReadOnly to skip the
                ' name rules for such an existing task, and to pick the message wording in the
                ' schedule-exists check.
                If Me.currentTask.GetTaskName() <> String.Empty Then
                    Me.TaskNameTextBox.Text = Me.currentTask.GetTaskName()
                    originalTaskName = Me.currentTask.GetTaskName()
                    Me.TaskNameTextBox.ReadOnly = True
                Else
                    Me.TaskNameTextBox.Text = ""
                    originalTaskName = ""
                End If
                LoadSchedule()
                ' Check schduled task existed in the scheduled task list
                If Not Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(Me.currentTask.ScheduleSettings.ScheduleTaskName, True) Then
                    ' This is reached when the schedule is enabled but IsTaskExists finds no task
                    ' under the stored schedule name. Marking the page dirty makes StoreSettings
                    ' write the schedule again. Setting HasPasswordChanged lets ValidatePage open
                    ' the password dialog if no password is stored.
                    If Me.currentTask.ScheduleSettings.EnableSchedule Then
                        Me.IsDirty = True
                        Me.currentTask.ScheduleSettings.HasPasswordChanged = True
                    End If
                End If

                ' Set only after the first full load succeeds. An exception above leaves it False,
                ' so the next Load tries the whole load again.
                isLoaded = True
            End If

            'Set common credential section
            LoadScheduleUser()

            ' Set advanced credential section
            LoadCredentials()


        End Sub

        ''' <summary>
        ''' Checks run in a fixed order, and the first failure shows a warning and returns False so
        ''' the page stays open. When the schedule needs a password, the check may end early by
        ''' opening the settings dialog.
        ''' </summary>
        Public Function ValidatePage() As Boolean
            Dim accountSettings As New AppHost.AccountSettingsStore
            Dim msgCaption As String = _
                Strings2.euc()

            ' Set before any check, so after a successful validation StoreSettings always writes
            ' credentials and schedule, even if nothing was edited.
            Me.IsDirty = True
            ' The name must contain something other than whitespace. This holds for both new and
            ' read-only names.
            If Me.TaskNameTextBox.Text.Trim().Length = 0 Then
                MessageBox.Show(Strings2.fsz(), msgCaption, _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' The name rules below apply only to a new name. A locked name loaded from the task is
            ' accepted as it stands.
            If Not Me.TaskNameTextBox.ReadOnly Then
                ' The length is measured after trimming. For example, 100 characters are accepted
                ' and 101 are rejected.
                If TaskNameTextBox.Text.Trim.Length > 100 Then
                    MessageBox.Show(Strings2.fta(), msgCaption, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf TaskNameTextBox.Text.Trim = Strings2.eil() Or TaskNameTextBox.Text.Trim = Strings2.emj() Then
                    MessageBox.Show(Strings2.ftb(), msgCaption, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf Me.TaskNameTextBox.Text.Trim.Contains(Strings2.eil()) Then
                    MessageBox.Show(Strings2.ftc(), msgCaption, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf Not AppHost.AccountSettingsStore.CanBeFileName(Me.TaskNameTextBox.Text.Trim) Then
                    MessageBox.Show(Me, String.Format(Strings2.eio(), Strings2.ftd()), msgCaption, _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.TaskNameTextBox.Select()
                    Return False
                ElseIf AppHost.AccountSettingsStore.TaskExists(Me.TaskNameTextBox.Text.Trim) Then
                    MessageBox.Show(String.Concat(Strings2.fte(), Me.TaskNameTextBox.Text.Trim, Strings2.ftf()), msgCaption, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.TaskNameTextBox.Select()
                    Return False
                End If
            End If

            ' Need to validate schedule settings only when enabled schedule
            If Me.ScheduledRunRadio.Checked Then
                ' Only a task that IsTaskExists rejects with flag True but finds with flag False
                ' causes an error here. If the True lookup finds the task, no message is shown. A
                ' locked name gets one message, and a new name gets another plus focus on the box.
                If Not Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(Me.TaskNameTextBox.Text.Trim, True) Then
                    If Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(Me.TaskNameTextBox.Text.Trim, False) Then
                        If Me.TaskNameTextBox.ReadOnly Then
                            MessageBox.Show(String.Concat(Strings2.ftg(), Me.TaskNameTextBox.Text.Trim, Strings2.fth()), msgCaption, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show(String.Concat(Strings2.ftg(), Me.TaskNameTextBox.Text.Trim, Strings2.fti()), msgCaption, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Me.TaskNameTextBox.Select()
                        End If
                        Return False
                    End If
                End If
                ' A scheduled run needs a schedule user name, even if it is only whitespace that
                ' trimming removes.
                If Me.ScheduleUserNameTextBox.Text.Trim.Length = 0 Then
                    MessageBox.Show(Strings2.ftj(), msgCaption, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                ElseIf Me.ValidateWeekDays() = 0 Then
                    ' ValidateWeekDays returns 0 only for a weekly run with no day ticked. The -1
                    ' it returns for other run types does not match 0, so those run types pass
                    ' this check.
                    MessageBox.Show(Strings2.ftk(), msgCaption, _
                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf Me.ValidateMonthDay() = 0 Then
                    ' ValidateMonthDay returns 0 only for a day-of-month monthly run where no
                    ' selected month forms a valid date with the chosen day. Other run types
                    ' return -1 and pass.
                    MessageBox.Show(Strings2.ftl(), msgCaption, _
                     MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf (Not (Me.ScheduleUserNameTextBox.Text.Trim = scheduleUser) Or Not (currentTask.ScheduleSettings.UserName = scheduleUser) Or _
                        currentTask.ScheduleSettings.HasPasswordChanged) AndAlso (currentTask.ScheduleSettings.Password = Strings2.eil() Or currentTask.ScheduleSettings.Password.Trim.Length = 0) Then
                    ' This is reached when the account differs from the snapshot in scheduleUser,
                    ' or a password change is flagged, and the stored password is blank or equals
                    ' the reserved string. On OK the dialog's values go into ScheduleSettings and
                    ' StoreSettings runs at once before returning True. StoreSettings sets the
                    ' warnings flag itself, so skipping the block below loses nothing. On Cancel
                    ' the page stays open.
                    Dim scheduleSettingsView As New ScheduleDialogs.ScheduleSettingsDialog(currentTask.ScheduleSettings)
                    If scheduleSettingsView.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                        Me.IsDirty = True
                        scheduleSettingsView.DoDataExchange(False)
                        scheduleSettingsView.Dispose()
                        scheduleSettingsView = Nothing
                        StoreSettings()
                        Return True
                    Else
                        scheduleSettingsView.Dispose()
                        scheduleSettingsView = Nothing
                        Return False
                    End If
                End If
            End If

            ' Task types containing eia or ªΕ never continue with warnings, whatever the hidden
            ' checkbox holds. All other types take the checkbox value.
            If (currentTask.GetTaskType().Contains(Strings2.eia()) Or _
                currentTask.GetTaskType().Contains(Strings2.ªΕ())) Then
                currentTask.Metadata.DoesContinueWithWarnings = False
            Else
                currentTask.Metadata.DoesContinueWithWarnings = Me.ContinueWithWarningsCheck.Checked
            End If
            Return True
        End Function

        ''' <summary>
        ''' Copies the page into currentTask. The task name and warnings flag are always written,
        ''' while run-now, credentials and schedule are written only while IsDirty is set.
        ''' </summary>
        Public Sub StoreSettings()
            ' Set before SaveSchedule, which copies GetTaskName() into ScheduleTaskName.
            currentTask.SetTaskName(Me.TaskNameTextBox.Text.Trim)
            If currentTask.GetTaskType().Contains(Strings2.eia()) Or _
                currentTask.GetTaskType().Contains(Strings2.ªΕ()) Then
                currentTask.Metadata.DoesContinueWithWarnings = False
            Else
                currentTask.Metadata.DoesContinueWithWarnings = Me.ContinueWithWarningsCheck.Checked
            End If
            ' SaveCredentials runs before SaveSchedule, and both read the control values as they
            ' are now. SetRunNow gets True exactly when the manual-run radio is checked.
            If Me.IsDirty Then
                AppHost.AccountSettingsStore.SetRunNow((Me.ManualRunRadio.Checked))
                SaveCredentials()
                SaveSchedule()

                ' Clearing the flag means a second Save with no further edits does not write
                ' credentials and schedule again.
                Me.IsDirty = False
            End If
            Me.currentTask.SetTaskName(Me.TaskNameTextBox.Text.Trim)
        End Sub


#Region " Class specific code "

        ''' <summary>
        ''' The task being edited. After Initialize or the first PopulateFromTask, it is the host's
        ''' object rather than a copy.
        ''' </summary>
        Private currentTask As Pelvera.XPlica.Exporting.Model.TaskSettings
        ''' <summary>
        ''' Recomputed by DetectAuthenticationType on every LoadCredentials and read by
        ''' SaveCredentials. Until a load has run, it stays Default.
        ''' </summary>
        Dim authenticationType As MigrationAuthenticationProvidersType = MigrationAuthenticationProvidersType.Default
        Private originalTaskName As String = ""
        Dim isLoaded As Boolean = False
        ''' <summary>
        ''' The options group currently shown for the selected run type. ShowRunTypeOptions checks
        ''' for Nothing before hiding it, because run types 4 and 5 have no group.
        ''' </summary>
        Private activeOptionsGroup As System.Windows.Forms.GroupBox = DailyOptionsGroup

        ''' <summary>
        ''' Snapshot of the schedule user shown at load. ValidatePage compares the text box and the
        ''' stored user against it to detect an account change that needs a new password.
        ''' </summary>
        Dim scheduleUser As String

        ''' <summary>
        ''' Default means both sites use the same non-federated provider, Federated means both are
        ''' federated, and Mixed means the two providers differ.
        ''' </summary>
        Private Enum MigrationAuthenticationProvidersType
            [Default]
            Federated
            Mixed
        End Enum

#End Region


#Region " Code Clean Tag "

        ''' <summary>
        ''' An enabled schedule shows its stored user. Otherwise the box shows two environment
        ''' variables joined by the dqh separator. In both cases scheduleUser is set to the same
        ''' text, so ValidatePage sees no change until the user edits the box.
        ''' </summary>
        Private Sub LoadScheduleUser()
            If currentTask.ScheduleSettings.EnableSchedule Then
                ScheduledRunRadio.Checked = True
                ScheduleUserNameTextBox.Text = currentTask.ScheduleSettings.UserName
                scheduleUser = currentTask.ScheduleSettings.UserName
            Else
                ManualRunRadio.Checked = True
                ScheduleUserNameTextBox.Text = Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ())
                scheduleUser = Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ())
            End If
            ' Reads the credential radios as they are at this moment. LoadCredentials runs after
            ' this, and its radio changes go through handlers that call SyncScheduleUser and may
            ' update the box again.
            ScheduleUserNameTextBox.ReadOnly = UsesOtherAccount
            Return
        End Sub

        ''' <summary>
        ''' Enables the custom-account panel for the Default layout. SyncScheduleUser then applies
        ''' the schedule-user rule that UsesOtherAccount decides.
        ''' </summary>
        Private Sub EnableCustomCredentials(ByVal enabled As Boolean)
            CustomCredentialsPanel.Enabled = enabled

            'SharePoint Federated Authentication
            SyncScheduleUser()
            Return
        End Sub

        Private Sub EnableMixedCredentials(ByVal enabled As Boolean)
            MixedAccountCombo.Enabled = enabled
            ' The warning icon can show only while its Tag holds a message. LoadCredentials sets
            ' the Tag only when a saved account is not a stored profile. For example, an empty Tag
            ' keeps the icon hidden even when enabled is True.
            MixedWarningIcon.Visible = If(String.IsNullOrWhiteSpace(CStr(MixedWarningIcon.Tag)), False, enabled)
            MixedAccountButton.Enabled = enabled
            'SharePoint Federated Authentication
            SyncScheduleUser()
        End Sub

        ''' <summary>
        ''' Sets authenticationType to Default before reading the sites. If reading a provider
        ''' throws, for example because a site is Nothing, the error is logged and Default remains.
        ''' </summary>
        Private Sub DetectAuthenticationType()
            Try
                authenticationType = MigrationAuthenticationProvidersType.Default
                Dim sourceProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider = currentTask.SourceSite.Provider
                Dim destinationProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider = currentTask.DestinationSite.Provider
                ' Case destinationProvider compares the two providers for equality. Equal
                ' federated providers give Federated, other equal providers give Default, and any
                ' difference gives Mixed.
                Select Case sourceProvider
                    Case destinationProvider
                        If sourceProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated Then
                            authenticationType = MigrationAuthenticationProvidersType.Federated
                        Else
                            authenticationType = MigrationAuthenticationProvidersType.Default
                        End If
                    Case Else
                        authenticationType = MigrationAuthenticationProvidersType.Mixed
                End Select
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsy(), objException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the credential groups that match authenticationType and selects radios and
        ''' profiles from the saved site settings. Names missing from the profile store get a
        ''' warning icon whose Tag and tooltip carry the name. Any exception is logged and leaves
        ''' the groups as they were.
        ''' </summary>
        Private Sub LoadCredentials()
            Try
                DetectAuthenticationType()
                Select Case authenticationType
                    Case MigrationAuthenticationProvidersType.Federated
                        FederatedAuthGroup.Visible = True
                        MixedCredentialsGroup.Visible = False
                        CredentialsGroup.Visible = False
                        FederatedLoginRadio.Text = Strings2.fsr()
                        FederatedAuthGroup.Text = Strings2.fss()
                    Case MigrationAuthenticationProvidersType.Mixed
                        FederatedAuthGroup.Visible = True
                        MixedCredentialsGroup.Visible = True
                        CredentialsGroup.Visible = False
                        ' SendToBack moves a control to the end of the panel's child collection.
                        ' If the source is federated, the federated group ends up after the mixed
                        ' group. If the destination is federated, the mixed group ends up after
                        ' the federated group. The index test skips the move when the order is
                        ' already right.
                        Dim federatedIndex As Integer = AuthenticationPanel.Controls.GetChildIndex(FederatedAuthGroup)
                        Dim mixedIndex As Integer = AuthenticationPanel.Controls.GetChildIndex(MixedCredentialsGroup)
                        Dim username As String = String.Empty
                        If currentTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated Then
                            If federatedIndex < mixedIndex Then
                                FederatedAuthGroup.SendToBack()
                            End If
                            FederatedLoginRadio.Text = Strings2.fsr()
                            ' With a federated source, the mixed group picks the destination
                            ' account. A destination that uses the current user gives an empty
                            ' name and so selects the current-user radio below.
                            username = CStr(IIf(currentTask.DestinationSite.UseCurrentlyLoggedOnUser, String.Empty, currentTask.DestinationSite.UserContextName))
                            FederatedAuthGroup.Text = Strings2.fst()
                            MixedCredentialsGroup.Text = Strings2.fsu()
                        ElseIf currentTask.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated Then
                            If federatedIndex > mixedIndex Then
                                MixedCredentialsGroup.SendToBack()
                            End If
                            FederatedLoginRadio.Text = Strings2.fsr()
                            ' With a federated destination, the same logic runs for the source:
                            ' its saved account, or an empty name when it uses the current user.
                            username = CStr(IIf(currentTask.SourceSite.UseCurrentlyLoggedOnUser, String.Empty, currentTask.SourceSite.UserContextName))
                            FederatedAuthGroup.Text = Strings2.fsv()
                            MixedCredentialsGroup.Text = Strings2.fsw()
                        End If
                        ' Three outcomes: an empty name selects the current-user radio, and a
                        ' stored profile selects that profile. Any other name keeps the custom
                        ' radio, shows the warning, and leaves the combo with no selection,
                        ' because SelectProfile sets the index to -1 when nothing matches.
                        If String.IsNullOrWhiteSpace(username) Then
                            MixedCurrentUserRadio.Checked = True
                            MixedWarningIcon.Visible = False
                            MixedWarningIcon.Tag = String.Empty
                        ElseIf AppHost.CredentialStore.ProfileExists(username) Then
                            MixedCustomUserRadio.Checked = True
                            MixedWarningIcon.Visible = False
                            MixedWarningIcon.Tag = String.Empty
                            SelectProfile(MixedAccountCombo, username)
                        Else
                            MixedCustomUserRadio.Checked = True
                            MixedWarningIcon.Visible = True
                            MixedWarningIcon.Tag = Strings2.fso()
                            HintToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
                            HintToolTip.ToolTipTitle = Strings2.elg()
                            HintToolTip.SetToolTip(MixedWarningIcon, String.Concat(Strings2.fsp(), username, Strings2.fsq()))
                            MixedAccountCombo.SelectedIndex = -1
                            SelectProfile(MixedAccountCombo, username)
                        End If
                    Case MigrationAuthenticationProvidersType.Default
                        FederatedAuthGroup.Visible = False
                        MixedCredentialsGroup.Visible = False
                        CredentialsGroup.Visible = True
                        ' In the Default layout, if either site uses the current user, both sites
                        ' are shown as current user. Each site's account is checked against the
                        ' profile store separately only when neither site uses the current user.
                        If currentTask.SourceSite.UseCurrentlyLoggedOnUser OrElse currentTask.DestinationSite.UseCurrentlyLoggedOnUser Then
                            CurrentUserRadio.Checked = True
                            SourceWarningIcon.Visible = False
                            SourceWarningIcon.Tag = String.Empty
                            DestinationWarningIcon.Visible = False
                            DestinationWarningIcon.Tag = String.Empty
                        Else
                            CustomUserRadio.Checked = True
                            If AppHost.CredentialStore.ProfileExists(currentTask.SourceSite.UserContextName) Then
                                SourceWarningIcon.Visible = False
                                SourceWarningIcon.Tag = String.Empty
                                SelectProfile(SourceAccountCombo, currentTask.SourceSite.UserContextName)
                            Else
                                SourceWarningIcon.Visible = True
                                SourceWarningIcon.Tag = Strings2.fso()
                                HintToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
                                HintToolTip.ToolTipTitle = Strings2.elg()
                                HintToolTip.SetToolTip(SourceWarningIcon, _
                                               String.Concat(Strings2.fsp(), currentTask.SourceSite.UserContextName, Strings2.fsq()))
                                SourceAccountCombo.SelectedIndex = -1
                                SelectProfile(SourceAccountCombo, currentTask.SourceSite.UserContextName)
                            End If
                            If AppHost.CredentialStore.ProfileExists(currentTask.DestinationSite.UserContextName) Then
                                DestinationWarningIcon.Visible = False
                                DestinationWarningIcon.Tag = String.Empty
                                SelectProfile(DestinationAccountCombo, currentTask.DestinationSite.UserContextName)
                            Else
                                DestinationWarningIcon.Visible = True
                                DestinationWarningIcon.Tag = Strings2.fso()
                                HintToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
                                HintToolTip.ToolTipTitle = Strings2.elg()
                                HintToolTip.SetToolTip(DestinationWarningIcon, _
                                               String.Concat(Strings2.fsp(), currentTask.DestinationSite.UserContextName, Strings2.fsq()))
                                DestinationAccountCombo.SelectedIndex = -1
                                SelectProfile(DestinationAccountCombo, currentTask.DestinationSite.UserContextName)
                            End If
                        End If
                End Select
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsx(), objException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the account choice into both sites according to the authenticationType found at
        ''' the last load. A current-user choice stores the domain and user name joined by dqh, with
        ''' SaveCredential False. A custom choice stores the combo text with SaveCredential True.
        ''' </summary>
        Private Sub SaveCredentials()
            Try
                Dim destinationUser As String
                Dim sourceUser As String
                Dim mixedDestinationUser As String
                Dim mixedSourceUser As String
                Select Case authenticationType
                    Case MigrationAuthenticationProvidersType.Default
                        If CurrentUserRadio.Checked Then
                            currentTask.SourceSite.UseCurrentlyLoggedOnUser = True
                            currentTask.SourceSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                            currentTask.SourceSite.SaveCredential = False

                            currentTask.DestinationSite.UseCurrentlyLoggedOnUser = True
                            currentTask.DestinationSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                            currentTask.DestinationSite.SaveCredential = False
                        Else
                            sourceUser = SourceAccountCombo.Text
                            currentTask.SourceSite.UseCurrentlyLoggedOnUser = False
                            currentTask.SourceSite.UserContextName = sourceUser
                            currentTask.SourceSite.SaveCredential = True
                            ' A custom name that is not a stored profile, but that HasUserName
                            ' accepts and that is not the current user, is still saved and is only
                            ' logged.
                            If Not AppHost.CredentialStore.ProfileExists(sourceUser) AndAlso AppHost.CredentialStore.HasUserName(sourceUser) AndAlso Not AppHost.CredentialStore.IsCurrentUser(sourceUser) Then
                                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsj(), Strings2.fsk(), sourceUser)
                            End If
                            destinationUser = DestinationAccountCombo.Text
                            currentTask.DestinationSite.UseCurrentlyLoggedOnUser = False
                            currentTask.DestinationSite.UserContextName = destinationUser
                            currentTask.DestinationSite.SaveCredential = True
                            If Not AppHost.CredentialStore.ProfileExists(destinationUser) AndAlso AppHost.CredentialStore.HasUserName(destinationUser) AndAlso Not AppHost.CredentialStore.IsCurrentUser(destinationUser) Then
                                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsj(), Strings2.fsl(), destinationUser)
                            End If
                        End If
                    Case MigrationAuthenticationProvidersType.Federated
                        currentTask.SourceSite.UseCurrentlyLoggedOnUser = True
                        currentTask.SourceSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                        currentTask.SourceSite.SaveCredential = False

                        currentTask.DestinationSite.UseCurrentlyLoggedOnUser = True
                        currentTask.DestinationSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                        currentTask.DestinationSite.SaveCredential = False
                    ' In the Mixed layout the federated side always uses the current user. The
                    ' other side follows the mixed radios. If neither radio is checked, that
                    ' side's settings are left unchanged.
                    Case MigrationAuthenticationProvidersType.Mixed
                        If currentTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated Then
                            currentTask.SourceSite.UseCurrentlyLoggedOnUser = True
                            currentTask.SourceSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                            currentTask.SourceSite.SaveCredential = False
                            If MixedCurrentUserRadio.Checked Then
                                currentTask.DestinationSite.UseCurrentlyLoggedOnUser = True
                                currentTask.DestinationSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                                currentTask.DestinationSite.SaveCredential = False
                            ElseIf MixedCustomUserRadio.Checked Then
                                currentTask.DestinationSite.UseCurrentlyLoggedOnUser = False
                                currentTask.DestinationSite.UserContextName = MixedAccountCombo.Text
                                currentTask.DestinationSite.SaveCredential = True
                                mixedDestinationUser = MixedAccountCombo.Text
                                If Not AppHost.CredentialStore.ProfileExists(mixedDestinationUser) AndAlso AppHost.CredentialStore.HasUserName(mixedDestinationUser) AndAlso Not AppHost.CredentialStore.IsCurrentUser(mixedDestinationUser) Then
                                    Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsj(), Strings2.fsm(), mixedDestinationUser)
                                End If
                            End If
                        ElseIf currentTask.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Federated Then
                            currentTask.DestinationSite.UseCurrentlyLoggedOnUser = True
                            currentTask.DestinationSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                            currentTask.DestinationSite.SaveCredential = False
                            If MixedCurrentUserRadio.Checked Then
                                currentTask.SourceSite.UseCurrentlyLoggedOnUser = True
                                currentTask.SourceSite.UserContextName = String.Concat(System.Environment.UserDomainName, Strings2.dqh(), System.Environment.UserName)
                                currentTask.SourceSite.SaveCredential = False
                            ElseIf MixedCustomUserRadio.Checked Then
                                currentTask.SourceSite.UseCurrentlyLoggedOnUser = False
                                currentTask.SourceSite.UserContextName = MixedAccountCombo.Text
                                currentTask.SourceSite.SaveCredential = True
                                mixedSourceUser = MixedAccountCombo.Text
                                If Not AppHost.CredentialStore.ProfileExists(mixedSourceUser) AndAlso AppHost.CredentialStore.HasUserName(mixedSourceUser) AndAlso Not AppHost.CredentialStore.IsCurrentUser(mixedSourceUser) Then
                                    Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsj(), Strings2.fsm(), mixedSourceUser)
                                End If
                            End If
                        End If
                End Select
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.fsn(), objException.Message)
            End Try
        End Sub

#End Region


        ''' <summary>
        ''' Takes the task settings from the navigator, which must implement IExportTaskHost or the
        ''' cast throws.
        ''' </summary>
        Public Overrides Sub Initialize() Implements WizardViews.IWizardPageView.Initialize
            MyBase.Initialize()
            currentTask = CType(Navigator, ActivityLogExport.IExportTaskHost).TaskSettings
        End Sub

        Public Overrides Sub Load() Implements WizardViews.IWizardPageView.Load
            ' handle the display and load logic here
            MyBase.Load()
            ' Profiles are loaded before PopulateFromTask, so SelectProfile can find the saved
            ' account names in the combos.
            LoadCredentialProfiles()
            Me.PopulateFromTask()
        End Sub

        Public Overrides Function Validate() As Boolean Implements WizardViews.IWizardPageView.Validate
            Return Me.ValidatePage()
        End Function

        ''' <summary>
        ''' The task settings are updated before the base Save runs.
        ''' </summary>
        Public Overrides Sub Save() Implements WizardViews.IWizardPageView.Save
            Me.StoreSettings()
            MyBase.Save()
        End Sub

#Region " Event handlers "
        Private Sub TaskNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskNameTextBox.TextChanged
            Me.IsDirty = True
        End Sub

        Private Sub ScheduleRunTypeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScheduleRunTypeCombo.SelectedIndexChanged
            ShowRunTypeOptions()
        End Sub

        ''' <summary>
        ''' All three run-mode radios share this handler, so it runs for both the radio that was
        ''' cleared and the one that was checked. Its results depend only on ScheduledRunRadio, so
        ''' running it twice gives the same state.
        ''' </summary>
        Private Sub RunMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScheduledRunRadio.CheckedChanged, NoScheduleRadio.CheckedChanged, ManualRunRadio.CheckedChanged
            'Setting isDirty as true when user modifies data.
            Dim enabled As Boolean
            enabled = Me.ScheduledRunRadio.Checked
            Me.IsDirty = True
            If enabled Then
                Me.MixedCurrentUserRadio.Text = Strings2.fsh()
                Me.CurrentUserRadio.Text = Strings2.fsh()
                ' Re-applies the schedule-user rule whenever scheduling is turned on, because the
                ' rule only acts while ScheduledRunRadio is checked.
                SyncScheduleUser()
            Else
                Me.MixedCurrentUserRadio.Text = Strings2.fsi()
                Me.CurrentUserRadio.Text = Strings2.fsi()
            End If
            Me.ScheduleSettingsGroup.Enabled = enabled
            Me.ScheduleSettingsPanel.Enabled = enabled
            If enabled Then ShowRunTypeOptions()
        End Sub

        Private Sub CredentialsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CredentialsButton.Click
            ' Show Dialog
            Dim scheduleSettingsView As New ScheduleDialogs.ScheduleSettingsDialog(currentTask.ScheduleSettings)
            If scheduleSettingsView.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                Me.Refresh()
                Me.IsDirty = True
                currentTask.ScheduleSettings.HasPasswordChanged = True
                scheduleSettingsView.DoDataExchange(False)
            End If
            scheduleSettingsView.Dispose()
            scheduleSettingsView = Nothing
        End Sub

        Private Sub StartTimeSettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartTimeSettingsButton.Click
            Dim scheduleAdvancedSettings As New ScheduleDialogs.ScheduleAdvancedDialog(currentTask.ScheduleSettings)
            ' The dialog is loaded from ScheduleSettings before it is shown, and copied back only
            ' on OK. The summary is then rebuilt because it reads repeat and date settings from
            ' ScheduleSettings.
            scheduleAdvancedSettings.DoDataExchange(True)
            If scheduleAdvancedSettings.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                Me.Refresh()
                Me.IsDirty = True
                scheduleAdvancedSettings.DoDataExchange(False)
                UpdateScheduleSummary()
            End If
            scheduleAdvancedSettings.Dispose()
            scheduleAdvancedSettings = Nothing
        End Sub


        Private Sub MonthlyDetailsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MonthlyDetailsButton.Click
            Dim scheduleMonthlySettings As New ScheduleDialogs.ScheduleMonthlyDialog(currentTask.ScheduleSettings)
            ' Follows the same load, show, and copy-back order as the advanced dialog. This dialog
            ' edits monthly settings such as SelectedMonths, which UpdateScheduleSummary and
            ' ValidateMonthDay read.
            scheduleMonthlySettings.DoDataExchange(True)
            If scheduleMonthlySettings.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                Me.IsDirty = True
                scheduleMonthlySettings.DoDataExchange(False)
                UpdateScheduleSummary()
            End If
            scheduleMonthlySettings.Dispose()
            scheduleMonthlySettings = Nothing
        End Sub


        Private Sub WeekDay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SundayCheck.CheckedChanged, SaturdayCheck.CheckedChanged, FridayCheck.CheckedChanged, _
        ThursdayCheck.CheckedChanged, WednesdayCheck.CheckedChanged, TuesdayCheck.CheckedChanged, MondayCheck.CheckedChanged
            Me.IsDirty = True
            Me.UpdateScheduleSummary()
        End Sub

        Private Sub Interval_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DayOfMonthNumeric.ValueChanged, DaysIntervalNumeric.ValueChanged, IdleIntervalNumeric.ValueChanged, WeeksIntervalNumeric.ValueChanged
            Me.IsDirty = True
            Me.UpdateScheduleSummary()
        End Sub

        Private Sub Interval_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DayOfMonthNumeric.KeyPress, DaysIntervalNumeric.KeyPress, IdleIntervalNumeric.KeyPress, WeeksIntervalNumeric.KeyPress
            Me.IsDirty = True
            ' Reads two values from the sender through late-bound property names and compares
            ' them. When they are equal and the key is a digit, the key is marked handled, so the
            ' control does not receive that digit.
            If CallByName(CallByName(sender, Strings2.ets(), CallType.Get), Strings2.fsf(), CallType.Get) = CallByName(sender, Strings2.fsg(), CallType.Get) And Char.IsNumber(e.KeyChar) = True Then
                e.Handled = True
            End If
        End Sub

        Private Sub StartTimePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimePicker.ValueChanged
            Me.IsDirty = True
            Me.UpdateScheduleSummary()
        End Sub

        ''' <summary>
        ''' Typing into the picker updates the summary too, not only committed value changes.
        ''' </summary>
        Private Sub StartTimePicker_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StartTimePicker.KeyUp
            Me.IsDirty = True
            Me.UpdateScheduleSummary()
        End Sub

        Private Sub MonthlyCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeekDayCombo.SelectedIndexChanged, WeekPartCombo.SelectedIndexChanged
            Me.IsDirty = True
            Me.UpdateScheduleSummary()
        End Sub

        Private Sub MonthlyOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeekPartRadio.CheckedChanged, DayOfMonthRadio.CheckedChanged
            Me.IsDirty = True
            Me.UpdateMonthlyOptions()
        End Sub

#End Region

#Region " Private member functions "
        ''' <summary>
        ''' Fills every schedule control with a starting value and points the schedule store at a
        ''' file path under the startup folder. The start time is now plus 300 seconds; for example,
        ''' a page opened at 10:00:00 starts at 10:05:00. Intervals are 1, only Monday is ticked,
        ''' the day of month is 1, and the idle interval is 10.
        ''' </summary>
        Private Sub SetDefaults()
            Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.SetTaskFilePath(System.Windows.Forms.Application.StartupPath & _
                                                                                              Strings2.dqg())
            ' Set the default values for the schedule task
            Me.ScheduledRunRadio.Checked = False
            Me.ScheduleUserNameTextBox.Text = Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ())
            ' Variable used to validate the schedule user during other tab selection 
            scheduleUser = Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ())
            ' Index 0 is the run type that ShowRunTypeOptions maps to DailyOptionsGroup.
            Me.ScheduleRunTypeCombo.SelectedIndex = 0
            Me.StartTimePicker.Value = DateAdd(DateInterval.Second, 300, Date.Now)
            Me.DaysIntervalNumeric.Value = CDec(CStr(1))
            Me.WeeksIntervalNumeric.Value = CDec(CStr(1))
            Me.MondayCheck.Checked = True
            Me.TuesdayCheck.Checked = False
            Me.WednesdayCheck.Checked = False
            Me.ThursdayCheck.Checked = False
            Me.FridayCheck.Checked = False
            Me.SaturdayCheck.Checked = False
            Me.SundayCheck.Checked = False
            Me.DayOfMonthRadio.Checked = True
            Me.DayOfMonthNumeric.Value = CDec(CStr(1))
            Me.WeekPartCombo.SelectedIndex = 0
            Me.WeekDayCombo.SelectedIndex = 0
            Me.OneTimeDatePicker.Value = Now
            Me.IdleIntervalNumeric.Value = CDec(CStr(10))
        End Sub

        ''' <summary>
        ''' Builds the summary label in three parts: a time prefix for combo indexes 0 to 3, then a
        ''' part chosen by the run type's display text, then start and end dates for indexes 0 to 2.
        ''' Three run types replace everything built so far with fixed text.
        ''' </summary>
        Private Sub UpdateScheduleSummary()
            Dim strStatus As String = ""
            If ScheduleRunTypeCombo.SelectedIndex < 4 Then
                If currentTask.ScheduleSettings.IsRepeated Then
                    strStatus = Strings2.frj()
                    ' A repeat value divisible by 60 is shown divided by 60 with the frk suffix,
                    ' and any other value is shown as it is with the frl suffix. For example, 120
                    ' shows as 2 with frk, and 90 shows as 90 with frl.
                    If (currentTask.ScheduleSettings.RepeatedCount Mod 60) = 0 Then
                        strStatus = strStatus & CStr(currentTask.ScheduleSettings.RepeatedCount / 60) & Strings2.frk()
                    Else
                        strStatus = strStatus & CStr(currentTask.ScheduleSettings.RepeatedCount) & Strings2.frl()
                    End If
                    strStatus &= Strings2.frm()
                    strStatus = strStatus & Me.StartTimePicker.Value.ToShortTimeString() & Strings2.frn()
                    If (currentTask.ScheduleSettings.RepeatedDuration Mod 60) = 0 Then
                        strStatus = strStatus & CStr(currentTask.ScheduleSettings.RepeatedDuration / 60) & Strings2.frk()
                    Else
                        strStatus = strStatus & CStr(currentTask.ScheduleSettings.RepeatedDuration) & Strings2.frl()
                    End If
                Else
                    strStatus = Strings2.fro() & Me.StartTimePicker.Value.ToShortTimeString()
                End If
            End If

            Select Case Me.ScheduleRunTypeCombo.Text
                Case Strings2.ªү()
                    strStatus &= Strings2.frp()
                    If (Val(Me.DaysIntervalNumeric.Value) = 1) Then
                        strStatus &= Strings2.frq()
                    Else
                        strStatus = strStatus & CStr(Val(Me.DaysIntervalNumeric.Value)) & Strings2.frr()
                    End If
                Case Strings2.ªҮ()
                    Dim weekDays As String = String.Empty
                    weekDays = CStr(IIf(Me.SundayCheck.Checked = True, Me.SundayCheck.Text, ""))
                    ' Ticked day captions are joined in Sunday-first order, with frs added only
                    ' once the string is non-empty. For example, Monday and Friday give the Monday
                    ' caption, frs, then the Friday caption. With no day ticked, the weekly part
                    ' is left out.
                    weekDays = CStr(weekDays & IIf(Me.MondayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.MondayCheck.Text, ""))
                    weekDays = CStr(weekDays & IIf(Me.TuesdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.TuesdayCheck.Text, ""))
                    weekDays = CStr(weekDays & IIf(Me.WednesdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.WednesdayCheck.Text, ""))
                    weekDays = CStr(weekDays & IIf(Me.ThursdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.ThursdayCheck.Text, ""))
                    weekDays = CStr(weekDays & IIf(Me.FridayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.FridayCheck.Text, ""))
                    weekDays = CStr(weekDays & IIf(Me.SaturdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.frs(), "") & Me.SaturdayCheck.Text, ""))
                    If weekDays <> "" Then
                        strStatus = strStatus & Strings2.frp() & weekDays & Strings2.frt()
                        If (Val(Me.WeeksIntervalNumeric.Value) = 1) Then
                            strStatus &= Strings2.fru()
                        Else
                            strStatus = strStatus & CStr(Val(Me.WeeksIntervalNumeric.Value)) & Strings2.frv()
                        End If
                    End If
                Case Strings2.ªң()
                    strStatus &= Strings2.frw()
                    If Me.DayOfMonthRadio.Checked Then
                        strStatus = strStatus & Strings2.frx() & CStr(Val(Me.DayOfMonthNumeric.Value))
                    ElseIf Me.WeekPartRadio.Checked Then
                        strStatus = strStatus & Strings2.fry() & LCase(Me.WeekPartCombo.Text) & Strings2.dqx() & Me.WeekDayCombo.Text.Substring(0, 3)
                    End If
                    Dim monthsStr As String = Strings2.frz()
                    ' SelectedMonths is split on the bar character. Fewer than 12 entries list
                    ' each month's first three letters in proper case, for example "JANUARY|march"
                    ' gives Jan, frs, Mar. Twelve entries keep the frz text.
                    Dim mons As String() = currentTask.ScheduleSettings.SelectedMonths.Split("|"c)
                    If mons.Length < 12 Then
                        monthsStr = String.Empty
                        For Each mon As String In mons
                            monthsStr = CStr(monthsStr & (IIf(monthsStr <> String.Empty, Strings2.frs(), "") & StrConv(mon.Trim.Substring(0, 3), VbStrConv.ProperCase)))
                        Next
                    End If
                    strStatus = String.Concat(strStatus, Strings2.dyo(), monthsStr)
                Case Strings2.ªӘ()
                    strStatus = strStatus & Strings2.frw() & Me.OneTimeDatePicker.Value.ToShortDateString()
                Case Strings2.ªә()
                    strStatus = Strings2.fsa()
                Case Strings2.ªӨ()
                    strStatus = Strings2.fsb()
                Case Strings2.ªө()
                    strStatus = Strings2.fsc()
            End Select

            If ScheduleRunTypeCombo.SelectedIndex < 3 Then
                If currentTask.ScheduleSettings.StartDate <> "" Then
                    strStatus = strStatus & Strings2.fsd() & CDate(currentTask.ScheduleSettings.StartDate).ToShortDateString()
                End If
                If (currentTask.ScheduleSettings.HasEndDate And currentTask.ScheduleSettings.EndDate <> "" And currentTask.ScheduleSettings.EndDate <> Strings2.ªҢ()) Then
                    ' An end date is added only if it falls on or after the start date. For
                    ' example, a start on the 5th and an end on the 3rd gives DateDiff -2, so no
                    ' end date is shown.
                    If DateDiff(DateInterval.Day, CDate(currentTask.ScheduleSettings.StartDate), CDate(currentTask.ScheduleSettings.EndDate)) >= 0 And currentTask.ScheduleSettings.HasEndDate Then
                        strStatus = strStatus & Strings2.fse() & CDate(currentTask.ScheduleSettings.EndDate).ToShortDateString()
                    End If
                End If
            End If
            Me.ScheduleSummaryLabel.Text = strStatus

        End Sub

        ''' <summary>
        ''' The day-of-month numeric and the week-part combos are enabled exclusively of each other.
        ''' The combos' back colors switch between Window and Control so they also look enabled or
        ''' disabled.
        ''' </summary>
        Private Sub UpdateMonthlyOptions()
            Dim dayOfMonthSelected As Boolean = Me.DayOfMonthRadio.Checked
            Me.UpdateScheduleSummary()
            Me.DayOfMonthNumeric.Enabled = dayOfMonthSelected
            Me.WeekDayCombo.Enabled = Not dayOfMonthSelected
            Me.WeekDayCombo.BackColor = CType(IIf(dayOfMonthSelected = False, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control), System.Drawing.Color)
            Me.WeekPartCombo.Enabled = Not dayOfMonthSelected
            Me.WeekPartCombo.BackColor = CType(IIf(dayOfMonthSelected = False, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.Control), System.Drawing.Color)
        End Sub

        ''' <summary>
        ''' Hides the previous options group and shows the group for the selected index: 0 daily, 1
        ''' weekly, 2 monthly, 3 one-time, 4 and 5 none, 6 idle. The start-time controls are enabled
        ''' only for indexes 0 to 3 while scheduling is on. An index of -1 matches no case, so the
        ''' previous group is shown again.
        ''' </summary>
        Private Sub ShowRunTypeOptions()
            Dim valid As Boolean = True
            Me.IsDirty = True
            If activeOptionsGroup IsNot Nothing Then activeOptionsGroup.Visible = False
            Select Case ScheduleRunTypeCombo.SelectedIndex
                Case 0 : Me.activeOptionsGroup = Me.DailyOptionsGroup
                Case 1 : Me.activeOptionsGroup = Me.WeeklyOptionsGroup
                Case 2 : Me.activeOptionsGroup = Me.MonthlyOptionsGroup
                Case 3 : Me.activeOptionsGroup = Me.OneTimeOptionsGroup
                    'The following conditions are not having any advanced settings
                Case 4, 5 : Me.activeOptionsGroup = Nothing
                Case 6 : Me.activeOptionsGroup = Me.IdleOptionsGroup
            End Select
            Select Case ScheduleRunTypeCombo.SelectedIndex
                Case 0, 1, 2, 3 : valid = True
                Case 4, 5, 6 : valid = False
            End Select
            Me.StartTimeLabel.Enabled = Me.ScheduledRunRadio.Checked And valid
            Me.StartTimePicker.Enabled = Me.ScheduledRunRadio.Checked And valid
            Me.StartTimeSettingsButton.Enabled = Me.ScheduledRunRadio.Checked And valid

            If Me.activeOptionsGroup IsNot Nothing Then
                activeOptionsGroup.Visible = True
                activeOptionsGroup.BringToFront()
                activeOptionsGroup.Enabled = ScheduledRunRadio.Checked
            End If
            Me.UpdateScheduleSummary()
        End Sub


        ''' <summary>
        ''' Copies ScheduleSettings into the controls. HasPasswordChanged starts True when the
        ''' schedule is disabled or when the OS major version is 6 or higher.
        ''' </summary>
        Private Sub LoadSchedule()
            Me.ScheduledRunRadio.Checked = currentTask.ScheduleSettings.EnableSchedule
            currentTask.ScheduleSettings.HasPasswordChanged = Not currentTask.ScheduleSettings.EnableSchedule Or System.Environment.OSVersion.Version.Major >= 6
            Me.ScheduleUserNameTextBox.Text = currentTask.ScheduleSettings.UserName
            scheduleUser = currentTask.ScheduleSettings.UserName
            ' Stored run types above 2 move down one combo position. For example, stored value 3
            ' gives index 2, and stored value 2 also gives index 2, so two run types share the
            ' monthly entry. SaveSchedule tells them apart again by the day-of-month radio.
            If currentTask.ScheduleSettings.ScheduleRunType > 2 Then
                'to fix the schedule option combobox
                Me.ScheduleRunTypeCombo.SelectedIndex = (CInt(currentTask.ScheduleSettings.ScheduleRunType) - 1)
            Else
                Me.ScheduleRunTypeCombo.SelectedIndex = CInt(currentTask.ScheduleSettings.ScheduleRunType)
            End If
            ' ParseTime falls back to the current time if the stored start time does not match the
            ' ªҜ format.
            Me.StartTimePicker.Value = ParseTime(currentTask.ScheduleSettings.StartTime)

            Select Case currentTask.ScheduleSettings.ScheduleRunType
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Daily
                    Me.DaysIntervalNumeric.Value = currentTask.ScheduleSettings.DaysInterval
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Weekly
                    Me.WeeksIntervalNumeric.Value = currentTask.ScheduleSettings.WeeksInterval
                    Dim daysofweek As String = currentTask.ScheduleSettings.SelectedWeekDays
                    ' A day is ticked when its caption in upper case occurs anywhere in the stored
                    ' day string. SaveSchedule stores the string upper-cased.
                    Me.MondayCheck.Checked = (daysofweek.IndexOf(Me.MondayCheck.Text.ToUpper()) > -1)
                    Me.TuesdayCheck.Checked = (daysofweek.IndexOf(Me.TuesdayCheck.Text.ToUpper()) > -1)
                    Me.WednesdayCheck.Checked = daysofweek.IndexOf(Me.WednesdayCheck.Text.ToUpper()) > -1
                    Me.ThursdayCheck.Checked = (daysofweek.IndexOf(Me.ThursdayCheck.Text.ToUpper()) > -1)
                    Me.FridayCheck.Checked = (daysofweek.IndexOf(Me.FridayCheck.Text.ToUpper()) > -1)
                    Me.SaturdayCheck.Checked = (daysofweek.IndexOf(Me.SaturdayCheck.Text.ToUpper()) > -1)
                    Me.SundayCheck.Checked = (daysofweek.IndexOf(Me.SundayCheck.Text.ToUpper()) > -1)
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Monthly
                    ' The radio is set and the monthly controls are toggled before the value is
                    ' applied, so the matching controls are enabled when they receive it.
                    Me.DayOfMonthRadio.Checked = True
                    Me.UpdateMonthlyOptions()
                    Me.DayOfMonthNumeric.Value = CDec(currentTask.ScheduleSettings.DayOfMonth)
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.MonthlyRelative
                    Me.WeekPartRadio.Checked = True
                    Me.UpdateMonthlyOptions()
                    Me.WeekPartCombo.SelectedIndex = CInt(currentTask.ScheduleSettings.WeekPart)
                    Me.WeekDayCombo.SelectedIndex = CInt(currentTask.ScheduleSettings.WeekDays)
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OneTime
                    Me.OneTimeDatePicker.Value = CDate(currentTask.ScheduleSettings.StartDate)
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnStartUp
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnLogon
                Case Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.WhenIdle
                    Me.IdleIntervalNumeric.Value = CDec(currentTask.ScheduleSettings.IdleInterval)
            End Select
        End Sub

        ''' <summary>
        ''' Writes the control values into ScheduleSettings. The run type comes from the combo text,
        ''' and for monthly runs the day-of-month radio chooses between Monthly and MonthlyRelative.
        ''' An empty user-name box leaves the stored user unchanged.
        ''' </summary>
        Private Sub SaveSchedule()
            currentTask.ScheduleSettings.ScheduleTaskName = currentTask.GetTaskName()
            Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.SetTaskFilePath(System.Windows.Forms.Application.StartupPath & _
                                                                                              Strings2.dqg())

            currentTask.ScheduleSettings.EnableSchedule = Me.ScheduledRunRadio.Checked
            If Me.ScheduleUserNameTextBox.Text <> "" Then
                currentTask.ScheduleSettings.UserName = Me.ScheduleUserNameTextBox.Text
            End If
            Dim strScheduleOn As String = (Me.ScheduleRunTypeCombo.Text)
            Dim weekDays As String
            Select Case strScheduleOn
                Case Strings2.ªү()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Daily
                    currentTask.ScheduleSettings.DaysInterval = CInt(Val(Me.DaysIntervalNumeric.Value))
                Case Strings2.ªҮ()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Weekly
                    currentTask.ScheduleSettings.WeeksInterval = CInt(Me.WeeksIntervalNumeric.Value)
                    weekDays = String.Empty
                    ' Ticked days are joined in Sunday-first order, with the ªұ separator added
                    ' only after the first day, and stored upper-cased. LoadSchedule finds them
                    ' again by an upper-case substring search.
                    weekDays = CStr(IIf(Me.SundayCheck.Checked = True, Strings2.ªҰ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.MondayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªҲ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.TuesdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªҳ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.WednesdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªҸ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.ThursdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªҹ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.FridayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªҺ(), ""))
                    weekDays = CStr(weekDays & IIf(Me.SaturdayCheck.Checked = True, IIf(weekDays <> String.Empty, Strings2.ªұ(), "") & Strings2.ªһ(), ""))
                    currentTask.ScheduleSettings.SelectedWeekDays = weekDays.ToUpper
                Case Strings2.ªң()
                    If Me.DayOfMonthRadio.Checked Then
                        currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Monthly
                        currentTask.ScheduleSettings.DayOfMonth = CInt(Val(Me.DayOfMonthNumeric.Value))
                    Else
                        currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.MonthlyRelative
                        currentTask.ScheduleSettings.WeekPart = CType(Me.WeekPartCombo.SelectedIndex, Pelvera.Windows.Application.Schedule.ScheduleTaskWeekPart)
                        currentTask.ScheduleSettings.WeekDays = CType(Me.WeekDayCombo.SelectedIndex, Pelvera.Windows.Application.Schedule.ScheduleTaskWeekDays)
                    End If
                Case Strings2.ªӘ()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OneTime
                    ' The one-time date is stored with CStr, which uses the current culture.
                    ' LoadSchedule reads it back with CDate under the same culture.
                    currentTask.ScheduleSettings.StartDate = CStr(OneTimeDatePicker.Value)
                Case Strings2.ªә()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnStartUp
                Case Strings2.ªӨ()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnLogon
                Case Strings2.ªө()
                    currentTask.ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.WhenIdle
                    currentTask.ScheduleSettings.IdleInterval = CInt(Me.IdleIntervalNumeric.Value)
            End Select
            ' Start time is written with the same ªҜ format that ParseTime reads. Indexes 4 to 6
            ' leave the previously stored start time as it was.
            Select Case Me.ScheduleRunTypeCombo.SelectedIndex
                Case 0, 1, 2
                    currentTask.ScheduleSettings.StartTime = Me.StartTimePicker.Value.ToString(Strings2.ªҜ())
                Case 3
                    currentTask.ScheduleSettings.StartTime = Me.StartTimePicker.Value.ToString(Strings2.ªҜ())
            End Select
        End Sub


        ''' <summary>
        ''' Returns 1 for a weekly run with at least one day ticked, 0 for a weekly run with none,
        ''' and -1 for any other run type. ValidatePage rejects only 0.
        ''' </summary>
        Private Function ValidateWeekDays() As Integer
            If Me.ScheduleRunTypeCombo.Text = Strings2.ªҮ() Then
                Dim hasWeekDay As Boolean = True
                hasWeekDay = Not (Me.MondayCheck.Checked = False And Me.TuesdayCheck.Checked = False And Me.WednesdayCheck.Checked = False And Me.ThursdayCheck.Checked = False And Me.FridayCheck.Checked = False And Me.SaturdayCheck.Checked = False And Me.SundayCheck.Checked = False)
                Return CType(IIf(hasWeekDay = True, 1, 0), Integer)
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Applies only to a monthly run by day number. The check passes as soon as the day, one
        ''' selected month and the current year, joined by Strings2.PathSeparator(), form a string
        ''' that IsDate accepts. For example, with 3 months and none accepted, the loop ends with
        ''' cnt 3, which is above 2, so the result is 0.
        ''' </summary>
        Private Function ValidateMonthDay() As Integer
            If Me.ScheduleRunTypeCombo.Text = Strings2.ªң() And Me.DayOfMonthRadio.Checked Then
                Dim hasValidDay As Boolean = True
                Dim monthsStr As String = currentTask.ScheduleSettings.SelectedMonths
                Dim mons As String() = monthsStr.Split("|"c)
                Dim cnt As Integer
                For cnt = 0 To mons.Length - 1
                    If IsDate(Me.DayOfMonthNumeric.Text & Strings2.PathSeparator() & Trim(mons(cnt)) & Strings2.PathSeparator() & CStr(Year(Now))) = True Then
                        Exit For
                    End If
                Next
                If cnt > mons.Length - 1 Then
                    hasValidDay = False
                End If
                Return CType(IIf(hasValidDay = True, 1, 0), Integer)
            Else
                Return -1
            End If
        End Function


        ''' <summary>
        ''' Parses with the ªҢ format using the current culture. Any failure, including a Nothing
        ''' input, returns the current date and time instead of throwing.
        ''' </summary>
        Private Function ParseDate(ByVal val As String) As DateTime
            Dim retVal As DateTime = System.DateTime.Now
            Try
                retVal = System.DateTime.ParseExact(val, Strings2.ªҢ(), Nothing)
            Catch ex As System.Exception
                retVal = System.DateTime.Now
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Same as ParseDate but uses the ªҝ format under the invariant culture, so the result does
        ''' not depend on regional settings.
        ''' </summary>
        Private Function ParseDateInvariant(ByVal val As String) As DateTime
            Dim retVal As DateTime = System.DateTime.Now
            Try
                retVal = System.DateTime.ParseExact(val, Strings2.ªҝ(), System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As System.Exception
                retVal = System.DateTime.Now
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Times are parsed with the invariant culture and treated as local time. A bad or missing
        ''' value gives the current time, so the picker always receives a valid date.
        ''' </summary>
        Private Function ParseTime(ByVal val As String) As DateTime
            Dim retVal As DateTime = System.DateTime.Now
            Try
                retVal = System.DateTime.ParseExact(val, Strings2.ªҜ(), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
            Catch ex As System.Exception
                retVal = System.DateTime.Now
            End Try
            Return retVal
        End Function

        ''' <summary>
        ''' Switches the start-time picker to a custom format set to the current culture's short
        ''' time pattern. Failures are logged.
        ''' </summary>
        Private Function SetTimeFormat() As Object
            Try
                'Set the time picker format to custom
                Me.StartTimePicker.Format = DateTimePickerFormat.Custom
                'Set the time picker custom format
                Me.StartTimePicker.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.ªқ(), objException.Message)
            End Try
        End Function

#End Region


#Region " Code Clean Tag "

        ''' <summary>
        ''' In the Default layout, the custom-user radio decides the result. In the other layouts, a
        ''' checked mixed custom radio or federated login radio gives True. For example, the
        ''' Federated layout with FederatedLoginRadio checked gives True.
        ''' </summary>
        Private ReadOnly Property UsesOtherAccount() As Boolean
            Get
                If CredentialsGroup.Visible Then
                    Return CustomUserRadio.Checked
                ElseIf MixedCustomUserRadio.Checked OrElse FederatedLoginRadio.Checked Then
                    Return True
                End If

                Return False
            End Get
        End Property

        ''' <summary>
        ''' Acts only while scheduling is on. When another account is in use, the schedule-user box
        ''' is locked, and if it differs in a case-insensitive comparison from the
        ''' environment-derived user, it is overwritten. A tooltip then appears for 5000
        ''' milliseconds.
        ''' </summary>
        Private Sub SyncScheduleUser()
            Try
                'SharePoint Federated Authentication
                If ScheduledRunRadio.Checked Then
                    ScheduleUserNameTextBox.ReadOnly = Me.UsesOtherAccount
                    If (Me.UsesOtherAccount) Then
                        If Not String.Equals(ScheduleUserNameTextBox.Text, (Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ())), StringComparison.InvariantCultureIgnoreCase) Then
                            ScheduleUserNameTextBox.Text = (Environ(Strings2.ªҒ()) & Strings2.dqh() & Environ(Strings2.ªғ()))
                            HintToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
                            HintToolTip.ToolTipTitle = Strings2.ªҖ()
                            HintToolTip.SetToolTip(ScheduleUserNameTextBox, Strings2.ªҗ())
                            HintToolTip.Show(Strings2.ªҗ(), ScheduleUserNameTextBox, 5000)
                        End If
                    End If
                End If
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.ªҚ(), objException.Message)
            End Try
        End Sub

        Private Sub ProfileSettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
            ClearError()
        End Sub

        ''' <summary>
        ''' Fills all three account combos from one array of stored profile names and selects the
        ''' first when any exist. Called again after profile management, this resets each combo to
        ''' index 0 and drops the previous choice.
        ''' </summary>
        Private Sub LoadCredentialProfiles()
            Dim credNames() As String = AppHost.CredentialStore.GetStoredProfileNames(True)

            Me.MixedAccountCombo.Items.Clear()
            Me.MixedAccountCombo.Items.AddRange(credNames)
            If Me.MixedAccountCombo.Items.Count > 0 Then
                Me.MixedAccountCombo.SelectedIndex = 0
            End If

            Me.SourceAccountCombo.Items.Clear()
            Me.SourceAccountCombo.Items.AddRange(credNames)
            If Me.SourceAccountCombo.Items.Count > 0 Then
                Me.SourceAccountCombo.SelectedIndex = 0
            End If

            Me.DestinationAccountCombo.Items.Clear()
            Me.DestinationAccountCombo.Items.AddRange(credNames)
            If Me.DestinationAccountCombo.Items.Count > 0 Then
                Me.DestinationAccountCombo.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' FindStringExact returns -1 when no item matches, so an unknown name clears the
        ''' selection. The Count test keeps an empty combo from being given an index.
        ''' </summary>
        Private Sub SelectProfile(ByVal cbo As System.Windows.Forms.ComboBox, ByVal selectedCred As String)
            Try
                Dim indexCred As Integer
                indexCred = cbo.FindStringExact(selectedCred)
                If cbo.Items.Count > 0 Then
                    cbo.SelectedIndex = indexCred
                End If
            Catch objException As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.ªҐ(), Strings2.ªґ(), objException.Message)
            End Try
        End Sub

        Private Sub AccountSettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
            ClearError()
        End Sub

        ''' <summary>
        ''' After the profile manager closes, the combos are refilled so that added or removed
        ''' profiles appear. The page is then marked dirty, so the account choice is saved again.
        ''' </summary>
        Private Sub ManageProfiles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MixedAccountButton.Click, DestinationAccountButton.Click, SourceAccountButton.Click
            Dim profileManager As New MetadataViewer.ProfileManagerForm
            profileManager.ShowDialog(Me)
            profileManager.Dispose()
            LoadCredentialProfiles()
            ClearError()
            Me.IsDirty = True
        End Sub


        ''' <summary>
        ''' Both Default-layout radios share this handler. It always passes the custom radio's
        ''' state, so the result is the same whichever radio raised the event.
        ''' </summary>
        Private Sub CredentialOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomUserRadio.CheckedChanged, CurrentUserRadio.CheckedChanged
            EnableCustomCredentials(CustomUserRadio.Checked)
        End Sub

        Private Sub MixedCustomUserRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MixedCustomUserRadio.CheckedChanged
            EnableMixedCredentials(MixedCustomUserRadio.Checked)
        End Sub

        ''' <summary>
        ''' Opens the site connector with the source site URL, or with an empty string when the URL
        ''' is blank. The Using block disposes the form after the dialog closes.
        ''' </summary>
        Private Sub SiteInfoLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SiteInfoLinkLabel.LinkClicked
            Dim siteUrl As String = String.Empty
            If Not String.IsNullOrWhiteSpace(currentTask.SourceSite.URL) Then
                siteUrl = currentTask.SourceSite.URL
            End If
            Using siteConnector As New MetadataViewer.SiteConnectorForm(siteUrl)
                siteConnector.ShowDialog(Me)
            End Using
        End Sub
#End Region

    End Class
End Namespace
