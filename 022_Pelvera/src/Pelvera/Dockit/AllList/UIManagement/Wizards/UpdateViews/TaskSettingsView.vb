' Drives one wizard page that names a task, files it under a colour-coded category, chooses
' between running now, later or on a schedule, and captures the credentials and trigger the run
' will use. Initialize picks up the wizard's TaskSettings, Load fills the controls through
' UpdateView, and the many change handlers set IsDirty and refresh the schedule summary label.
' Validate runs DoesPageContainValidData, which calls Update on success, and Save calls Update
' again. IsDirty gates the heavy part of Update, so only a dirty call rewrites credentials, the
' trigger and the category XML file. The page both reads and writes _taskSettings, including its
' ScheduleSettings, DestinationSite and CategoryName.
Imports System.Windows.Forms
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports PelveraTaskScheduler
Imports System.IO
Imports System.Xml
Imports RibbonLibrary
Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
''' <summary>
''' Answers the wizard's transition queries from the navigator's neighbouring page names and from
''' whether the task is new; Cancel is always offered and Back is never gated by validation.
''' </summary>
Public Class TaskSettingsView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Copied from the wizard's IsNewTask in Initialize; a new task defaults to the Run Now option
    ''' and is not offered Finish while a next page exists.
    ''' </summary>
    Private _isNew As Boolean = False
    Private _taskSettings As TaskSettings
    Private _currentScheduleGroupBox As GroupBox
    Private _originalTaskName As String = ""
    ''' <summary>
    ''' False until the first UpdateView finishes its full load; afterwards UpdateView only
    ''' refreshes categories and credential controls, so coming back to the page does not reload the
    ''' stored settings over the user's edits.
    ''' </summary>
    Private _isPartialLoad As Boolean = False
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent.
    ''' InvalidateScheduleSettings checks for Nothing before hiding it.
    ''' </summary>
    Private currentGroup As GroupBox
    ''' <summary>
    ''' The run-as account shown when the page loaded; DoesPageContainValidData compares the edited
    ''' run-as text and the stored schedule user with it to decide whether the schedule password
    ''' dialog must appear.
    ''' </summary>
    Private _userName As String

    ''' <summary>
    ''' The view name goes to the FormView base; the daily group is the starting group because index
    ''' 0 of the schedule combo selects it in InvalidateScheduleSettings.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily

        InitializeStartTimePicker()

    End Sub

    ''' <summary>
    ''' Same setup as the public constructor but without a view name; InitializeComponent has to run
    ''' before the group and the time picker are touched, since both are designer-created controls.
    ''' </summary>
    Friend Sub New(ByVal settings As TaskSettings)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily

        InitializeStartTimePicker()
    End Sub

#Region "Page Properties"
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Or evaluates both sides; with a next page present, Finish is still offered when
            ' _isNew is False, so an existing task can finish from this page.
            Return Navigator.NextViewName = String.Empty Or _isNew = False
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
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
            ' Returning False means leaving by Back is not gated by the message-box checks in
            ' DoesPageContainValidData.
            Return False
        End Get
    End Property
#End Region

    Public Sub UpdateView()
        'EDT#195
        Dim selectedCategoryName As String = Nothing
        ' The current category is captured first, because DeserializeActiveGroups clears and
        ' rebuilds cbColor and would otherwise lose the user's choice.
        If cbColor.SelectedItem IsNot Nothing Then
            selectedCategoryName = CType(cbColor.SelectedItem, ColorInfo).Name
        End If
        DeserializeActiveGroups()
        ' Restores that pick by name; a Nothing name, meaning nothing was selected, leaves the
        ' blank entry that DeserializeActiveGroups selected.
        SetCategoryColor(selectedCategoryName)
        ' First full load only: settings are read from the navigator's task context, a saved
        ' category that is found replaces the remembered pick, all schedule controls are reset to
        ' defaults, and then the saved trigger is laid over them.
        If (Not _isPartialLoad) Then
            _taskSettings = CType(Me.Navigator, ITaskContext).TaskSettings
            SetCategoryColor(_taskSettings)
            ' Defaults go in before InitializeScheduleSettings so any field the saved trigger does
            ' not cover, such as the weekday boxes of a daily schedule, still holds a value; this
            ' call also rebuilds the scheduler action from the current TaskName.
            InitializeDefaultScheduleSettings()

            ' An existing task name is locked read-only, which also switches off the name checks
            ' in DoesPageContainValidData that only apply while the box is editable.
            If _taskSettings.TaskName <> String.Empty Then
                txtExportTaskName.Text = _taskSettings.TaskName
                _originalTaskName = _taskSettings.TaskName
                txtExportTaskName.ReadOnly = True
                txtDescription.Text = _taskSettings.Description
            Else
                txtExportTaskName.Text = ""
                _originalTaskName = ""
            End If
            InitializeScheduleSettings()
            ' An enabled schedule for which ScheduleSettings.IsTaskExists finds nothing under
            ' ScheduleTaskName marks the page dirty, so the next Update rewrites the schedule even
            ' if the user changes nothing.
            If Not _taskSettings.ScheduleSettings.IsTaskExists(_taskSettings.ScheduleSettings.ScheduleTaskName) AndAlso _taskSettings.ScheduleSettings.EnableSchedule Then
                IsDirty = True
            End If
            _isPartialLoad = True
        End If

        EnableRunAsLabel()

        ' Without a stored context name, the current domain and user name joined by ad.xk are
        ' used; both Load methods then look that name up as a profile.
        If String.IsNullOrEmpty(_taskSettings.DestinationSite.UserContextName) Then
            _taskSettings.DestinationSite.UserContextName = String.Join(ad.xk, Environment.UserDomainName, Environment.UserName)
        End If

        'Data Sharing Fix
        AuthenticationComboBox.SelectedIndex = 0
        ' Both authentication combos are put on their first entry before the two Load methods
        ' apply the stored mode, so neither starts from an index left by an earlier visit.
        InteractiveAuthenticationCombobox.SelectedIndex = 0
        'Data Sharing Fix - end

        LoadScheduleTask()
        ' Each Load method switches TabControl to its own tab while filling it, so the tab finally
        ' shown is chosen explicitly below from EnableSchedule.
        LoadNonScheduleTask()

        'Page load with Schedule task Tab
        If _taskSettings.ScheduleSettings.EnableSchedule Then
            Me.TabControl.SelectedIndex = 1
        Else
            Me.TabControl.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Fills the interactive credential tab for three cases: logged-in user, known profile, or
    ''' missing profile. The combo index is the Authentication enum's numeric value, and Update maps
    ''' indices back as 0 Windows, 1 Anonymous, 2 Forms and anything else Web, so the combo items
    ''' follow that order.
    ''' </summary>
    Private Sub LoadNonScheduleTask()
        Me.TabControl.SelectedIndex = 0
        LoadProfiles(False)
        InteractivePanel.Visible = True
        InteractiveAuthenticationCombobox.SelectedIndex = CInt(_taskSettings.DestinationSite.Authentication)

        If _taskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedinUser Then
            InteractivePictureBox.Visible = False
            InteractivePictureBox.Tag = String.Empty
            InteractiveProfileList.Text = String.Join(ad.xk, Environment.UserDomainName, Environment.UserName)
            ' The password box gets ad.xc with Tag ad.xd rather than a real password; Update
            ' compares the box with ad.xc, and a match together with the current user name maps
            ' back to LoggedinUser without saving a credential.
            PasswordTextBox.Text = ad.xc
            PasswordTextBox.Tag = ad.xd
        ElseIf ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
            InteractivePictureBox.Visible = False
            InteractivePictureBox.Tag = String.Empty
            FindAndSelectProfile(InteractiveProfileList, _taskSettings.DestinationSite.UserContextName)
            PasswordTextBox.Text = ad.xc
            PasswordTextBox.Tag = ad.xd
        Else
            ' The stored profile is missing: the warning icon is shown and tagged ad.byc, the
            ' selection is cleared, and an exact match is tried, which finds nothing and leaves
            ' SelectedIndex at -1 so the user has to pick or create a profile. The tooltip embeds
            ' the missing name between ad.bya and ad.byb.
            PasswordTextBox.Focus()
            InteractivePictureBox.Visible = True
            InteractivePictureBox.Tag = ad.byc
            InteractiveProfileList.SelectedIndex = -1
            FindAndSelectProfile(InteractiveProfileList, _taskSettings.DestinationSite.UserContextName)
            BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            BaloonTip.ToolTipTitle = ad.ªκ
            BaloonTip.SetToolTip(InteractivePictureBox, ad.bya & _taskSettings.DestinationSite.UserContextName & ad.byb)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors LoadNonScheduleTask for the scheduled tab, filling ProfileList,
    ''' SchedulePasswordTextBox and ProfilePictureBox with the same three cases; Update reads these
    ''' controls rather than the interactive ones when Create Schedule is chosen.
    ''' </summary>
    Private Sub LoadScheduleTask()
        Me.TabControl.SelectedIndex = 1
        LoadProfiles(True)
        AuthenticationComboBox.SelectedIndex = CInt(_taskSettings.DestinationSite.Authentication)

        If _taskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedinUser Then
            ProfileList.Text = String.Join(ad.xk, Environment.UserDomainName, Environment.UserName)
            SchedulePasswordTextBox.Text = ad.xc
            SchedulePasswordTextBox.Tag = ad.xd
            ProfilePictureBox.Visible = False
            ProfilePictureBox.Tag = String.Empty
        ElseIf ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then

            ProfilePictureBox.Visible = False
            ProfilePictureBox.Tag = String.Empty
            FindAndSelectProfile(ProfileList, _taskSettings.DestinationSite.UserContextName)
            SchedulePasswordTextBox.Text = ad.xc
            SchedulePasswordTextBox.Tag = ad.xd
        Else
            ProfilePictureBox.Visible = True
            ProfilePictureBox.Tag = ad.byc
            ProfileList.SelectedIndex = -1
            FindAndSelectProfile(ProfileList, _taskSettings.DestinationSite.UserContextName)
            BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            BaloonTip.ToolTipTitle = ad.ªκ
            BaloonTip.SetToolTip(ProfilePictureBox, ad.bya & _taskSettings.DestinationSite.UserContextName & ad.byb)
        End If
    End Sub

    ''' <summary>
    ''' Shows a message and returns False at the first failing check, otherwise calls Update and
    ''' returns True, so a successful validation already writes the page into _taskSettings. IsDirty
    ''' is set first so that this Update does the full credential and schedule write even if no
    ''' control was touched.
    ''' </summary>
    Public Function DoesPageContainValidData() As Boolean
        Dim iReturn = False
        Dim strCaption = ad.gn
        Dim iScheduleTaskWeeklyFlag As Integer = -1
        Dim iScheduleTaskMonthlyFlag As Integer = -1

        IsDirty = True 'EDT#344

        ' An empty or whitespace-only name fails for new and existing tasks alike; Exit Function
        ' returns the default False.
        If txtExportTaskName.Text.Trim().Length = 0 Then
            MessageBox.Show(ad.abe, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            iReturn = False
            Exit Function
        End If

        ' Name rules apply only to an editable name: at most 100 characters after trimming, so 101
        ' fails; not equal to ad.abg or ad.abh; not starting with or containing ad.abg; a valid
        ' file name per TaskManagerBase; and not already taken by another task.
        If txtExportTaskName.ReadOnly = False Then
            If txtExportTaskName.Text.Trim().Length > 100 Then
                MessageBox.Show(ad.abf, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            'EDT#1965
            If txtExportTaskName.Text.Trim() = ad.abg Or txtExportTaskName.Text.Trim() = ad.abh Then
                MessageBox.Show(ad.abi, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If txtExportTaskName.Text.Trim().StartsWith(ad.abg) Then
                MessageBox.Show(ad.abj, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If txtExportTaskName.Text.Trim().Contains(ad.abg) Then
                MessageBox.Show(ad.abk, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            'EDT#1965 end

            If TaskManagerBase.IsValidFileName(txtExportTaskName.Text.Trim()) = False Then
                MessageBox.Show(Me, String.Format(ad.abl, ad.abm), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
            If TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim()) = True Then
                MessageBox.Show(ad.abn & txtExportTaskName.Text.Trim & ad.cab, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
        End If

        ' Unless the task type is ad.ahc, the interactive profile and password must both be
        ' filled, and this check runs whichever run option is chosen.
        If Not _taskSettings.TaskType = ad.ahc Then
            If String.IsNullOrEmpty(InteractiveProfileList.Text.Trim()) Then
                MessageBox.Show(ad.bye, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If String.IsNullOrEmpty(PasswordTextBox.Text.Trim()) Then
                MessageBox.Show(ad.byf, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        If optCreateSchedule.Checked Then

            ' Rejects a name that the one-argument IsTaskExists does not find but the overload
            ' called with False does; a locked name gets the ad.abp message, an editable one gets
            ' ad.abq and also receives focus.
            If Not _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim()) AndAlso _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim(), False) Then

                If txtExportTaskName.ReadOnly = True Then
                    MessageBox.Show(ad.abo & txtExportTaskName.Text.Trim() & ad.abp, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(ad.abo & txtExportTaskName.Text.Trim() & ad.abq, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                End If

                Return False
            End If

            If txtRunAs.Text.Trim().Length() = 0 Then
                MessageBox.Show(ad.abr, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Both helpers return -1 when their check does not apply to the chosen schedule type,
            ' 1 when it passes and 0 when it fails; only 0 blocks the page.
            iScheduleTaskWeeklyFlag = ValidateWeeklySettings()
            If iScheduleTaskWeeklyFlag = 0 Then
                MessageBox.Show(ad.abs, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            iScheduleTaskMonthlyFlag = ValidateMonthlySettings()
            If iScheduleTaskMonthlyFlag = 0 Then
                MessageBox.Show(ad.abt, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The dialog appears when the run-as account changed or no schedule password is stored.
            ' OK saves and accepts the page; Cancel rejects it without saving.
            If txtRunAs.Text.Trim() <> _userName Or _taskSettings.ScheduleSettings.UserName <> _userName Or String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password) Then
                'EDT#1624 - Scheduler not working 
                Using objSchedulePasswordDialog As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
                    ' The Using block disposes the dialog whichever button closes it.
                    If objSchedulePasswordDialog.ShowDialog(FindForm()) = DialogResult.OK Then
                        IsDirty = True
                        Update()
                        Return True
                    Else

                        Return False
                    End If
                End Using

            End If
        End If

        ' Reached when no schedule is chosen, or when the schedule needs no password prompt.
        Update()
        Return True

    End Function

    ''' <summary>
    ''' Name, description and the Run Now flag are copied on every call, while credentials,
    ''' authentication and the schedule are written only while IsDirty is True. The flag is cleared
    ''' on entering that block, so a second call with no edits in between copies only those three
    ''' values.
    ''' </summary>
    Public Sub Update()
        _taskSettings.TaskName = txtExportTaskName.Text.Trim()
        _taskSettings.Description = txtDescription.Text.Trim()
        _taskSettings.IsRunRequires = optRunNow.Checked

        If IsDirty = True Then
            'EDT# 194 Issue 1: Don't prompt "Create a Schedule" when User chooses "Run Now" option in Datasheet view (Should show only the Task Options)Issue 2: If User choose's "Don't Save" option then he should be shown the "Create a Schedule" option again.  (These issues arised because in ExportToSingleCSVTaskArguments, the xml file got exported with CurentGroup name while the arguments were being added.)
            TaskManagerBase.RunTaskNow = optRunNow.Checked
            IsDirty = False
            ' Scheduled runs take their identity from ProfileList and SchedulePasswordTextBox: the
            ' current user with the ad.xc password becomes LoggedinUser with no saved credential;
            ' any other name becomes a ContextName with SaveCredential True. A profile that is not
            ' yet known is added and committed at once, and a failed commit is only logged.
            If optCreateSchedule.Checked Then
                _taskSettings.IsScheduleTask = True
                If String.Equals(ProfileList.Text, String.Join(ad.xk, Environment.UserDomainName, Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ad.xc, SchedulePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    _taskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedinUser
                    _taskSettings.DestinationSite.UserContextName = String.Join(ad.xk, Environment.UserDomainName, Environment.UserName)
                    _taskSettings.DestinationSite.SaveCredential = False
                Else
                    _taskSettings.DestinationSite.UserContextType = SiteCredentialType.ContextName
                    _taskSettings.DestinationSite.UserContextName = ProfileList.Text
                    _taskSettings.DestinationSite.SaveCredential = True

                    _taskSettings.DestinationSite.Provider = StsProvider.Soap
                    If Not ProfileManagerBase.IsProfileExists(ProfileList.Text) Then
                        ProfileManagerBase.LazyAddProfile(ProfileList.Text, SchedulePasswordTextBox.Text)

                        If Not ProfileManagerBase.CommitLazyAdd() Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.ro, ad.xm)
                        End If
                    End If
                End If

                ' Worked mapping: index 0 gives Soap with Windows, 1 Soap with Anonymous, 2 Soap
                ' with Forms, and 3 or an unselected -1 falls to the Else and gives Web with Web,
                ' replacing the Soap provider set above.
                If AuthenticationComboBox.SelectedIndex = 0 Then
                    _taskSettings.DestinationSite.Provider = StsProvider.Soap
                    _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Windows
                ElseIf AuthenticationComboBox.SelectedIndex = 1 Then
                    _taskSettings.DestinationSite.Provider = StsProvider.Soap
                    _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Anonymous
                ElseIf AuthenticationComboBox.SelectedIndex = 2 Then
                    _taskSettings.DestinationSite.Provider = StsProvider.Soap
                    _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Forms
                Else
                    _taskSettings.DestinationSite.Provider = StsProvider.Web
                    _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Web
                End If
            Else
                ' Run Now and Run Later take their identity from the interactive controls instead;
                ' for task type ad.byd DestinationSite is left untouched.
                _taskSettings.IsScheduleTask = False
                If _taskSettings.TaskType <> ad.byd Then
                    If String.Equals(InteractiveProfileList.Text, String.Join(ad.xk, Environment.UserDomainName, Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ad.xc, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        _taskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedinUser
                        _taskSettings.DestinationSite.UserContextName = String.Join(ad.xk, Environment.UserDomainName, Environment.UserName)
                        _taskSettings.DestinationSite.SaveCredential = False
                    Else
                        _taskSettings.DestinationSite.UserContextType = SiteCredentialType.ContextName
                        _taskSettings.DestinationSite.UserContextName = InteractiveProfileList.Text

                        Dim profileName As String = InteractiveProfileList.Text
                        Dim profilePassword As String = PasswordTextBox.Text

                        ' profilePassword keeps ad.xc when the box matches it in any letter case;
                        ' for an existing profile such a match leaves the stored password as it
                        ' is, while any other text updates it.
                        If String.Compare(ad.xc, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            profilePassword = ad.xc
                        Else
                            profilePassword = PasswordTextBox.Text
                        End If

                        If ProfileManagerBase.IsProfileExists(profileName) Then
                            If String.Compare(ad.xc, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                ProfileManagerBase.UpdateProfile(profileName, profilePassword)
                            End If
                        Else
                            ' A new profile is only queued here. It is committed below when it
                            ' still does not exist and ProfileManagerBase.LazyUserName names it; a
                            ' failed commit goes to the error log and the save carries on.
                            ProfileManagerBase.LazyAddProfile(profileName, profilePassword)
                        End If

                        _taskSettings.DestinationSite.SaveCredential = True

                        If ProfileManagerBase.IsProfileExists(profileName) = False AndAlso String.Equals(ProfileManagerBase.LazyUserName, profileName, StringComparison.InvariantCultureIgnoreCase) Then
                            If Not ProfileManagerBase.CommitLazyAdd() Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.ro, ad.xm)
                            End If
                        End If
                    End If


                    ' Same index-to-mode mapping as the scheduled branch, read from
                    ' InteractiveAuthenticationCombobox.
                    If InteractiveAuthenticationCombobox.SelectedIndex = 0 Then
                        _taskSettings.DestinationSite.Provider = StsProvider.Soap
                        _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Windows
                    ElseIf InteractiveAuthenticationCombobox.SelectedIndex = 1 Then
                        _taskSettings.DestinationSite.Provider = StsProvider.Soap
                        _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Anonymous
                    ElseIf InteractiveAuthenticationCombobox.SelectedIndex = 2 Then
                        _taskSettings.DestinationSite.Provider = StsProvider.Soap
                        _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Forms
                    Else
                        _taskSettings.DestinationSite.Provider = StsProvider.Web
                        _taskSettings.DestinationSite.Authentication = SPAuthenticationMode.Web
                    End If
                End If
            End If

            ' Runs for every dirty Update, Run Now and Run Later included, so the action list, the
            ' trigger and the category file are rewritten whichever option is chosen.
            SaveScheduleSettings()
        End If
    End Sub

    ''' <summary>
    ''' An enabled scheduled task selects Create Schedule with the stored user. Otherwise a new task
    ''' or one flagged IsRunRequires selects Run Now and anything else Run Later, with run-as built
    ''' from the Environ values ad.yw and ad.yx joined by ad.xk. Checking a radio button that was
    ''' not already checked raises chkEnableSchedule_CheckedChanged, which switches tabs and marks
    ''' the page dirty.
    ''' </summary>
    Private Sub EnableRunAsLabel()
        If _taskSettings.IsScheduleTask AndAlso _taskSettings.ScheduleSettings.EnableSchedule Then
            optCreateSchedule.Checked = True
            txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
            _userName = _taskSettings.ScheduleSettings.UserName
        Else
            If _taskSettings.IsRunRequires Or _isNew Then
                optRunNow.Checked = True
            Else
                optRunLater.Checked = True
            End If
            txtRunAs.Text = Environ(ad.yw) & ad.xk & Environ(ad.yx)
            _userName = Environ(ad.yw) & ad.xk & Environ(ad.yx)

        End If
        ' Run-as stays editable in every case; the other handlers only toggle its Enabled state.
        txtRunAs.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Has to run before Load. The parent form is cast to LibraryTaskWizard, so hosting the page in
    ''' any other form throws InvalidCastException, and _taskSettings is taken from the navigator's
    ''' ITaskContext.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()

        _isNew = CType(Me.ParentForm, LibraryTaskWizard).WizardBaseObject.IsNewTask
        _taskSettings = CType(Me.Navigator, ITaskContext).TaskSettings
    End Sub

    ''' <summary>
    ''' Delegates to UpdateView, whose _isPartialLoad gate makes later visits lighter than the
    ''' first.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        UpdateView()
    End Sub

    ''' <summary>
    ''' Validation is also the commit step, because DoesPageContainValidData calls Update when every
    ''' check passes.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Return DoesPageContainValidData()
    End Function

    ''' <summary>
    ''' Update runs before the base Save so that _taskSettings already holds the page's values when
    ''' the base class acts.
    ''' </summary>
    Public Overrides Sub Save()
        Update()
        MyBase.Save()
    End Sub

    ''' <summary>
    ''' Any name edit marks the page dirty, so the next Update rewrites the schedule action and the
    ''' category entry with the new name.
    ''' </summary>
    Private Sub txtExportTaskName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' Shared by the three run-option radio buttons; moving from one option to another raises it
    ''' once for the box that clears and once for the box that becomes checked. Setting the
    ''' authentication combo to -1 and back forces its SelectedIndexChanged to run even when the
    ''' stored index is unchanged, which recomputes the visibility of the credential controls.
    ''' </summary>
    Private Sub chkEnableSchedule_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optCreateSchedule.CheckedChanged, optRunLater.CheckedChanged, optRunNow.CheckedChanged
        If AuthenticationComboBox.Items.Count >= 1 Then
            AuthenticationComboBox.SelectedIndex = -1
            AuthenticationComboBox.SelectedIndex = CInt(_taskSettings.DestinationSite.Authentication)
        End If

        Dim bIsScheduled As Boolean = optCreateSchedule.Checked
        IsDirty = True

        If bIsScheduled Then
            Me.TabControl.SelectedIndex = 1

            ' The panel is hidden for task type ad.byd and shown for any other type.
            If Not _taskSettings.TaskType = ad.byd Then
                SharePointPanel.Visible = True
            Else
                SharePointPanel.Visible = False
            End If
            ' InvalidateRunAsText resets the run-as box to the current environment user, so
            ' choosing Create Schedule replaces a differing run-as value before it is copied into
            ' ScheduleSettings.UserName below.
            InvalidateRunAsText()
        Else
            Me.TabControl.SelectedIndex = 0
        End If
        ScheduleSettingsBox.Visible = bIsScheduled
        ScheduleSettingsBox.Enabled = bIsScheduled
        ScheduleSettingsPanel.Enabled = bIsScheduled
        If bIsScheduled Then
            InvalidateScheduleSettings()
        End If


        If bIsScheduled Then
            _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
        End If

        If bIsScheduled Then
            ' Web mode, index 3, disables the run-as box while scheduling; Run Now and Run Later
            ' always leave it enabled, the same rule AuthenticationComboBox_SelectedIndexChanged
            ' applies.
            txtRunAs.Enabled = Not (AuthenticationComboBox.SelectedIndex = 3)
        Else
            txtRunAs.Enabled = True
        End If

    End Sub

    'Align to schedule settings of task manager
    'After changing settings,user can edit these settings.so should not validate within this form/ view.
    'Bug fix#1039
    Private Sub cmdPassword_Click(sender As Object, e As EventArgs) Handles cmdPassword.Click
        ' The dialog receives _taskSettings.ScheduleSettings; on OK the page is repainted and
        ' marked dirty so the next Update saves the schedule.
        Dim objSchedulePasswordDialog As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
        If (objSchedulePasswordDialog.ShowDialog(FindForm()) = DialogResult.OK) Then
            Me.Refresh()
            IsDirty = True
        End If
        objSchedulePasswordDialog.Dispose()
    End Sub
    'Bug fix#1039


    Private Sub cmdSelectMonths_Click(sender As Object, e As EventArgs) Handles cmdSelectMonths.Click
        ' DoDataExchange(True) runs before the dialog opens, and DoDataExchange(False) only after
        ' OK, followed by a summary refresh that reads the month list from the stored trigger;
        ' Cancel skips both the second exchange and the dirty flag.
        Dim monthOptionsDialog As New ScheduleMonthOptionsDialog(_taskSettings.ScheduleSettings)
        monthOptionsDialog.DoDataExchange(True)
        If (monthOptionsDialog.ShowDialog(FindForm()) = DialogResult.OK) Then
            IsDirty = True
            monthOptionsDialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        monthOptionsDialog.Dispose()
        monthOptionsDialog = Nothing
    End Sub

    ''' <summary>
    ''' Each weekday box change rebuilds the summary, which lists the ticked days in
    ''' Sunday-to-Saturday order.
    ''' </summary>
    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkWed.CheckedChanged, chkTue.CheckedChanged, chkThu.CheckedChanged, chkSun.CheckedChanged, chkSat.CheckedChanged, chkMon.CheckedChanged, chkFri.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudOptions_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudMonthDay.ValueChanged, nudWeek.ValueChanged, nudDay.ValueChanged, nudIdle.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Late-bound: reads the sender's ad.gy member, then that object's ad.abc member, and compares
    ''' it with the sender's ad.abd member; when they are equal, a digit key is swallowed by setting
    ''' Handled, while non-digit keys always pass.
    ''' </summary>
    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles nudMonthDay.KeyPress, nudWeek.KeyPress, nudDay.KeyPress, nudIdle.KeyPress

        IsDirty = True
        If CallByName(CallByName(sender, ad.gy, CallType.Get), ad.abc, CallType.Get) = CallByName(sender, ad.abd, CallType.Get) And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStartTime.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dtpStartTime.KeyUp
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Switching between a fixed day of the month and a week part enables the matching inputs and
    ''' refreshes the summary.
    ''' </summary>
    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        IsDirty = True
        InvalidateScheduleTaskMonthly()
    End Sub

    ''' <summary>
    ''' After the profile manager closes, the list is reloaded, which selects its first profile, and
    ''' then the name picked in the dialog is searched exactly, or the previously shown name on
    ''' Cancel. If that name is gone, FindAndSelectProfile leaves no selection.
    ''' </summary>
    Private Sub ManageProfileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ManageProfileButton.Click
        Dim dialog As New ProfileManagerDialog
        Dim userName As String

        If dialog.ShowDialog(Me) = DialogResult.OK Then
            userName = dialog.UserName
        Else
            userName = ProfileList.Text
        End If
        dialog.Dispose()

        LoadProfiles(True)
        FindAndSelectProfile(ProfileList, userName)

        ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' The warning icon comes back only when the chosen item is the stored context name and
    ''' ProfileManagerBase no longer knows that profile; any other choice hides it and clears the
    ''' error state.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
        IsDirty = True
        If ProfileList.SelectedIndex > -1 AndAlso String.Equals(ProfileList.SelectedItem.ToString(), _taskSettings.DestinationSite.UserContextName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
            ProfilePictureBox.Visible = True
            ProfilePictureBox.Tag = ad.byc
        Else
            ProfilePictureBox.Visible = False
            ProfilePictureBox.Tag = String.Empty
        End If
        ClearError()
    End Sub

    ''' <summary>
    ''' Same flow as ManageProfileButton_Click, applied to the interactive list.
    ''' </summary>
    Private Sub InteractiveManageProfileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveManageProfile.Click
        Dim dialog As New ProfileManagerDialog
        Dim userName As String

        If dialog.ShowDialog(Me) = DialogResult.OK Then
            userName = dialog.UserName
        Else
            userName = InteractiveProfileList.Text
        End If
        dialog.Dispose()

        LoadProfiles(False)
        FindAndSelectProfile(InteractiveProfileList, userName)

        ClearError()
        IsDirty = True
    End Sub
    Private Sub InteractiveProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveProfileList.SelectedIndexChanged
        IsDirty = True
        If InteractiveProfileList.SelectedIndex > -1 AndAlso String.Equals(InteractiveProfileList.SelectedItem.ToString(), _taskSettings.DestinationSite.UserContextName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
            InteractivePictureBox.Visible = True
            InteractivePictureBox.Tag = ad.byc
        Else
            InteractivePictureBox.Visible = False
            InteractivePictureBox.Tag = String.Empty
        End If
        ClearError()
    End Sub

    ' for Monthly ,Hourly ,Daily,weekly radiobuttons 
    Private Sub InitializeDefaultScheduleSettings()
        ' Replaces any stored actions with a single action whose arguments wrap TaskName in ad.zk
        ' and whose path is the startup folder plus ad.zl. Each control set below raises its
        ' change handler, which marks the page dirty and refreshes the summary.
        Dim listAction As New List(Of ScheduleTaskAction)
        Dim scheduleAction As New ScheduleTaskAction
        scheduleAction.ScheduleTaskRunnerArguments = ad.zk & _taskSettings.TaskName & ad.zk
        scheduleAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & ad.zl
        listAction.Add(scheduleAction)
        _taskSettings.ScheduleSettings.Actions = listAction

        optCreateSchedule.Checked = False

        txtRunAs.Text = Environ(ad.yw) & ad.xk & Environ(ad.yx)
        _userName = Environ(ad.yw) & ad.xk & Environ(ad.yx)

        cmbScheduledTask.SelectedIndex = 0
        ' Start time defaults to 300 seconds from now; opened at 14:02:10, the picker shows 14:07
        ' in the culture's short time format.
        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, Date.Now)
        ' Defaults: every 1 day or every 1 week, Monday only, the 1st of the month through the day
        ' option, the first entry of both week-part combos, and an idle value of 10.
        nudDay.Value = CDec(CStr(1))
        nudWeek.Value = CDec(CStr(1))
        chkMon.Checked = True
        chkTue.Checked = False
        chkWed.Checked = False
        chkThu.Checked = False
        chkFri.Checked = False
        chkSat.Checked = False
        chkSun.Checked = False
        optDay.Checked = True
        nudMonthDay.Value = CDec(CStr(1))
        cmbWeekPart.SelectedIndex = 0
        cmbDayOfWeek.SelectedIndex = 0
        dtpOnce.Value = Now
        nudIdle.Value = CDec(CStr(10))
    End Sub

    'To display the schedule setting while changing settings
    Private Sub DisplayScheduleDescription()
        ' Builds the summary label from two sources: repeat and month data come from the stored
        ' first trigger, everything else from the live controls. Nothing is shown unless a trigger
        ' exists. An exception in the end-date part is logged separately and the label is still
        ' set, while any other exception is logged and leaves the label unchanged.
        Try
            Dim strDailyFreq As String
            Dim scheduleText As String = ""
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim trigger As ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers(0)
                Select Case cmbScheduledTask.SelectedIndex
                    ' Entries 0 to 3, the types with a start time, get a repeat or start-time
                    ' prefix. Repeat values divisible by 60 are divided: RepeatCount 120 shows 2
                    ' followed by ad.aae, while 90 shows 90 followed by ad.aaf; RepeatDuration is
                    ' treated the same way.
                    Case Is < 4
                        If trigger.IsRepeated Then
                            scheduleText = ad.aad
                            If trigger.RepeatCount Mod 60 = 0 Then
                                scheduleText += CStr(trigger.RepeatCount / 60) & ad.aae
                            Else
                                scheduleText += trigger.RepeatCount & ad.aaf
                            End If

                            scheduleText += ad.aag & dtpStartTime.Value.ToShortTimeString & ad.aah
                            If trigger.RepeatDuration Mod 60 = 0 Then
                                scheduleText += CStr(trigger.RepeatDuration / 60) & ad.aae
                            Else
                                scheduleText += trigger.RepeatDuration & ad.aaf
                            End If
                        Else
                            scheduleText = ad.aai & dtpStartTime.Value.ToString(ad.zz)

                        End If
                    Case Else
                End Select

                ' Branches on the combo's displayed text, which has to equal one of ad.zm, ad.zh,
                ' ad.zd, ad.zn, ad.zo, ad.zp or ad.zq; the last three replace the text built so
                ' far instead of appending to it.
                Select Case cmbScheduledTask.Text
                    Case ad.zm
                        scheduleText += ad.aaj
                        If Val(nudDay.Value) = 1 Then
                            scheduleText += ad.aak
                        Else
                            scheduleText += CStr(Val(nudDay.Value)) & ad.aal
                        End If

                    Case ad.zh
                        strDailyFreq = String.Empty
                        ' Days are listed Sunday first, with ad.qo only between entries; with Sun
                        ' and Wed ticked, the two captions are joined by a single ad.qo. With no
                        ' day ticked, the weekly part is left out.
                        strDailyFreq = IIf(chkSun.Checked = True, chkSun.Text, "")
                        strDailyFreq &= IIf(chkMon.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkMon.Text, "")
                        strDailyFreq &= IIf(chkTue.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkTue.Text, "")
                        strDailyFreq &= IIf(chkWed.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkWed.Text, "")
                        strDailyFreq &= IIf(chkThu.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkThu.Text, "")
                        strDailyFreq &= IIf(chkFri.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkFri.Text, "")
                        strDailyFreq &= IIf(chkSat.Checked = True, IIf(strDailyFreq <> String.Empty, ad.qo, "") & chkSat.Text, "")
                        If strDailyFreq = "" Then
                            Exit Select
                        End If
                        scheduleText += ad.aaj & strDailyFreq & ad.aam

                        If Val(nudWeek.Value) = 1 Then
                            scheduleText += ad.aan
                        Else
                            scheduleText += CStr(Val(nudWeek.Value)) & ad.aao
                        End If

                    Case ad.zd
                        scheduleText += ad.aap
                        If optDay.Checked Then
                            scheduleText &= ad.aaq & Val(nudMonthDay.Value)
                        ElseIf optWeekPart.Checked Then
                            scheduleText &= ad.aar & LCase(cmbWeekPart.Text) & ad.Ң & cmbDayOfWeek.Text.Substring(0, 3)
                        End If
                        Dim strScheduleMonths As String = ad.aas
                        ' SelectedMonths is split on '|'. Fewer than 12 parts lists each non-blank
                        ' month as its first three letters in proper case, so "JANUARY|MARCH"
                        ' becomes Jan and Mar joined by ad.qo; 12 or more parts keep ad.aas. A
                        ' part shorter than three characters throws and is caught by the outer
                        ' handler.
                        Dim arrMonths() As String = trigger.SelectedMonths.Split("|"c)
                        If arrMonths.Length < 12 Then
                            strScheduleMonths = String.Empty
                            For Each strMonth As String In arrMonths
                                If Not String.IsNullOrWhiteSpace(strMonth) Then strScheduleMonths &= IIf(strScheduleMonths <> String.Empty, ad.qo, "") & StrConv(strMonth.Trim.Substring(0, 3), VbStrConv.ProperCase)
                            Next
                        End If
                        scheduleText &= ad.aat & strScheduleMonths

                    Case ad.zn
                        scheduleText += ad.aap & dtpOnce.Value.ToShortDateString
                    Case ad.zo
                        scheduleText = ad.aau
                    Case ad.zp
                        scheduleText = ad.aav
                    Case ad.zq
                        scheduleText = ad.aaw
                    Case Else
                End Select
                Try
                    ' The start date is appended only for entries 0 to 2; the end date follows
                    ' when HasEndDate is set, EndDateTime differs from CDate(ad.zc), and the end
                    ' falls on or after the start day.
                    If cmbScheduledTask.SelectedIndex < 3 Then
                        If Not trigger.StartDateTime.ToString() = "" Then
                            Dim temp As String = trigger.StartDateTime.ToString(ad.zz())
                            scheduleText += ad.aax & trigger.StartDateTime.ToShortDateString
                        End If
                        If Not trigger.StartDateTime.ToString() = "" Then
                            If trigger.HasEndDate And trigger.EndDateTime <> CDate(ad.zc) Then
                                If DateDiff(DateInterval.Day, trigger.StartDateTime, trigger.EndDateTime) >= 0 And trigger.HasEndDate = True Then
                                    Dim strEnd = trigger.EndDateTime.ToString(ad.zz())
                                    scheduleText += ad.aay & strEnd
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.aaz, ad.aba, New Object() {ad.abb, ex.Message})
                End Try
            End If
            lblScheduleDescription.Text = scheduleText
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.aba, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The fixed-day option enables the day number; the week-part option enables both combos and
    ''' gives them the window background, otherwise they get SystemColors.Control.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()
        Dim enable As Boolean = optDay.Checked
        DisplayScheduleDescription()
        nudMonthDay.Enabled = enable
        cmbDayOfWeek.Enabled = Not enable
        cmbDayOfWeek.BackColor = IIf(Not enable, SystemColors.Window, SystemColors.Control)
        cmbWeekPart.Enabled = Not enable
        cmbWeekPart.BackColor = IIf(Not enable, SystemColors.Window, SystemColors.Control)
    End Sub

    ''' <summary>
    ''' Shows the detail group for the chosen entry: 0 daily, 1 weekly, 2 monthly, 3 once, 4 and 5
    ''' no group, 6 idle. Start time and Advanced are enabled only for entries 0 to 3 and only while
    ''' Create Schedule is checked. An index of -1 matches no case, so the group just hidden is
    ''' shown again and the start time stays enabled.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim enableStartTime As Boolean = True

        IsDirty = True

        If Not currentGroup Is Nothing Then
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
                enableStartTime = True
            Case 4, 5, 6
                enableStartTime = False
        End Select

        lblStartTime.Enabled = optCreateSchedule.Checked And enableStartTime
        dtpStartTime.Enabled = optCreateSchedule.Checked And enableStartTime
        cmdAdvanced.Enabled = optCreateSchedule.Checked And enableStartTime

        If Not currentGroup Is Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If

        DisplayScheduleDescription()

    End Sub

    'deserialize taskscheduler conent and display corresponding value
    Private Sub InitializeScheduleSettings()
        ' Copies the stored schedule into the controls, reading only the first trigger. A disabled
        ' schedule has that trigger's run type set to Once. Failures are logged with the stack
        ' trace, and any controls not yet reached keep the defaults set earlier.
        Try
            optCreateSchedule.Checked = _taskSettings.ScheduleSettings.EnableSchedule

            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim trigger As ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers.FirstOrDefault
                If trigger IsNot Nothing Then
                    Dim dtStartTime = trigger.StartDateTime

                    If Not _taskSettings.ScheduleSettings.EnableSchedule Then
                        trigger.ScheduleRunType = ScheduleTaskRunType.Once
                    End If

                    txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                    _userName = _taskSettings.ScheduleSettings.UserName

                    ' Stored run types above 2 shift down by one: values 2 and 3 both select entry
                    ' 2, and a value of 7 selects entry 6.
                    If CInt(trigger.ScheduleRunType) > 2 Then
                        cmbScheduledTask.SelectedIndex = CInt(trigger.ScheduleRunType) - 1
                    Else
                        cmbScheduledTask.SelectedIndex = CInt(trigger.ScheduleRunType)
                    End If

                    dtpStartTime.Value = dtStartTime

                    Select Case trigger.ScheduleRunType
                        Case ScheduleTaskRunType.Daily
                            nudDay.Value = CInt(trigger.DaysInterval)
                        Case ScheduleTaskRunType.Weekly
                            nudWeek.Value = CDec(trigger.WeeksInterval)
                            ' Each weekday box is matched by searching for its upper-cased caption
                            ' inside the stored day string, so the stored names have to contain
                            ' the captions.
                            Dim selectedDaysOfWeek As String = trigger.SelectedWeekDays.ToUpper()
                            chkMon.Checked = selectedDaysOfWeek.IndexOf(chkMon.Text.ToUpper()) > -1
                            chkTue.Checked = selectedDaysOfWeek.IndexOf(chkTue.Text.ToUpper()) > -1
                            chkWed.Checked = selectedDaysOfWeek.IndexOf(chkWed.Text.ToUpper()) > -1
                            chkThu.Checked = selectedDaysOfWeek.IndexOf(chkThu.Text.ToUpper()) > -1
                            chkFri.Checked = selectedDaysOfWeek.IndexOf(chkFri.Text.ToUpper()) > -1
                            chkSat.Checked = selectedDaysOfWeek.IndexOf(chkSat.Text.ToUpper()) > -1
                            chkSun.Checked = selectedDaysOfWeek.IndexOf(chkSun.Text.ToUpper()) > -1
                        Case ScheduleTaskRunType.DayOfMonth
                            optDay.Checked = True
                            ' InvalidateScheduleTaskMonthly runs before the value is set, so the
                            ' inputs for the chosen option are enabled first.
                            InvalidateScheduleTaskMonthly()
                            nudMonthDay.Value = CDec(trigger.DaysOfMonth)
                        Case ScheduleTaskRunType.WeekPartOfMonth
                            optWeekPart.Checked = True
                            InvalidateScheduleTaskMonthly()
                            ' The separator ad.zs is stripped before the stored values are
                            ' assigned as the combos' SelectedValue.
                            Dim selectedWeekParts As Object = trigger.SelectedWeekParts.Replace(ad.zs, String.Empty)
                            Dim selectedWeekDay As Object = trigger.SelectedWeekDays.Replace(ad.zs, String.Empty)
                            cmbWeekPart.SelectedValue = selectedWeekParts
                            cmbDayOfWeek.SelectedValue = selectedWeekDay
                        Case ScheduleTaskRunType.Once
                            dtpOnce.Value = dtStartTime
                        Case ScheduleTaskRunType.Idle
                            nudIdle.Value = CDec(_taskSettings.ScheduleSettings.IdleInterval)
                        Case Else
                    End Select
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.aac, New Object() {ex.Message, ex.StackTrace})
        End Try

    End Sub

    ''' <summary>
    ''' Writes the controls back into ScheduleSettings: a fresh action list, the enable flag, the
    ''' run-as user when it is not empty, and the first trigger, which is edited in place or newly
    ''' created. Exceptions are logged and swallowed, so Update carries on without knowing the save
    ''' failed.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Try
            Dim selectedDays As String

            Dim listAction As New List(Of ScheduleTaskAction)
            Dim scheduleAction As New ScheduleTaskAction
            scheduleAction.ScheduleTaskRunnerArguments = ad.zk & _taskSettings.TaskName & ad.zk
            scheduleAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & ad.zl
            listAction.Add(scheduleAction)
            _taskSettings.ScheduleSettings.Actions = listAction
            _taskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked
            If txtRunAs.Text <> "" Then
                _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
            End If

            Dim listSchedule As New List(Of ScheduleTrigger)
            Dim trigger As New ScheduleTrigger
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                trigger = _taskSettings.ScheduleSettings.Triggers(0)
            End If

            trigger.EnableSchedule = optCreateSchedule.Checked
            ' Picks the run type by the combo's text. Weekly days are stored as ad.zr to ad.zy in
            ' Sunday-to-Saturday order, joined by ad.zs and upper-cased, which is the string
            ' InitializeScheduleSettings later searches for the box captions.
            Select Case cmbScheduledTask.Text
                Case ad.zm
                    trigger.ScheduleRunType = ScheduleTaskRunType.Daily
                    trigger.DaysInterval = CInt(Val(nudDay.Value))

                Case ad.zh
                    trigger.ScheduleRunType = ScheduleTaskRunType.Weekly
                    trigger.WeeksInterval = CInt(nudWeek.Value)

                    selectedDays = String.Empty
                    selectedDays = IIf(chkSun.Checked = True, ad.zr, "")
                    selectedDays &= IIf(chkMon.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zt, "")
                    selectedDays &= IIf(chkTue.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zu, "")
                    selectedDays &= IIf(chkWed.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zv, "")
                    selectedDays &= IIf(chkThu.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zw, "")
                    selectedDays &= IIf(chkFri.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zx, "")
                    selectedDays &= IIf(chkSat.Checked = True, IIf(selectedDays <> String.Empty, ad.zs, "") & ad.zy, "")

                    trigger.SelectedWeekDays = selectedDays.ToUpper

                Case ad.zd
                    If optDay.Checked Then
                        trigger.ScheduleRunType = ScheduleTaskRunType.DayOfMonth
                        trigger.DaysOfMonth = Val(nudMonthDay.Value)
                    Else
                        trigger.ScheduleRunType = ScheduleTaskRunType.WeekPartOfMonth
                        trigger.SelectedWeekParts = cmbWeekPart.Text
                        trigger.SelectedWeekDays = cmbDayOfWeek.Text
                    End If
                Case ad.zn
                    trigger.ScheduleRunType = ScheduleTaskRunType.Once
                    trigger.StartDateTime = dtpOnce.Value
                Case ad.zo
                    trigger.ScheduleRunType = ScheduleTaskRunType.AtLogOn
                Case ad.zp
                    trigger.ScheduleRunType = ScheduleTaskRunType.AtSystemStartUp
                Case ad.zq
                    trigger.ScheduleRunType = ScheduleTaskRunType.Idle
                    _taskSettings.ScheduleSettings.IdleInterval = nudIdle.Value
            End Select

            ' The start date-time is rebuilt by formatting a date and the picker's time through
            ' ad.aaa and parsing the result. Entries 0 to 2 use today's date; entry 3 uses the
            ' Once picker's date and replaces the StartDateTime set from dtpOnce above. Entries 4
            ' to 6 keep the trigger's previous start.
            Select Case cmbScheduledTask.SelectedIndex
                Case 0 To 2
                    Dim startDate = Date.Today.[Date]
                    Dim startTime = dtpStartTime.Value.ToString(ad.zz)
                    Dim combinedDateAndTime = Convert.ToDateTime(String.Format(ad.aaa, startDate.ToShortDateString, startTime))
                    trigger.StartDateTime = combinedDateAndTime
                Case 3
                    Dim startDate = dtpOnce.Value.[Date]
                    Dim startTime = dtpStartTime.Value.ToString(ad.zz)
                    Dim combinedDateAndTime = Convert.ToDateTime(String.Format(ad.aaa, startDate.ToShortDateString, startTime))
                    trigger.StartDateTime = combinedDateAndTime
                Case Else
            End Select

            ' An existing first trigger was edited in place above, so only a missing or empty list
            ' needs the new trigger attached.
            If _taskSettings.ScheduleSettings.Triggers Is Nothing OrElse _taskSettings.ScheduleSettings.Triggers.Count = 0 Then
                listSchedule.Add(trigger)
                _taskSettings.ScheduleSettings.Triggers = listSchedule
            End If
            SerializeGroups()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.aab, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when cbColor has entries. The task name is removed from the first ad.sa category
    ''' holding a child with that text, then appended as an ad.zi element to the category whose
    ''' ad.ph attribute equals the chosen name, so saving again moves the task between categories.
    ''' If no category matches, the task ends up in none.
    ''' </summary>
    Private Sub SerializeGroups()
        If cbColor.Items.Count > 0 Then
            Try
                Dim selectedColor As ColorInfo = CType(cbColor.SelectedItem, ColorInfo)
                _taskSettings.CategoryName = selectedColor.Name
                Dim categoryFilePath As String = Pelvera.DMS.TaskManager.CategoryFilePath

                If Not System.IO.File.Exists(categoryFilePath) Then
                    CreateFile(categoryFilePath)
                End If

                Dim categoryDocument As New XmlDocument()
                categoryDocument.Load(categoryFilePath)
                Dim xnodeList As XmlNodeList = categoryDocument.GetElementsByTagName(ad.sa)

                If Not xnodeList Is Nothing Then

                    Dim nodeFound As Boolean = False
                    Dim categoryIndex As Integer = 0
                    For Each xmlCategory As XmlElement In xnodeList

                        Dim tasknodeToRemove As System.Xml.XmlNode

                        For Each xmlController As XmlElement In xmlCategory.ChildNodes()
                            If xmlController.InnerText = _taskSettings.TaskName Then
                                tasknodeToRemove = xmlController
                                nodeFound = True
                                Exit For
                            End If
                        Next

                        ' The removal happens just before leaving the loop, so the node lists are
                        ' not walked after the document changes, and only the first match across
                        ' all categories is removed.
                        If nodeFound = True Then
                            categoryDocument.DocumentElement.GetElementsByTagName(ad.sa)(categoryIndex).RemoveChild(tasknodeToRemove)
                            Exit For
                        End If

                        categoryIndex += 1
                    Next
                End If

                ' Categories are addressed by their position counted in xnodeList and looked up
                ' again under the root element; a category without the ad.ph attribute throws, the
                ' error is logged, and the document is not saved.
                If Not xnodeList Is Nothing Then
                    Dim categoryIndex As Integer = 0
                    For Each xmlCategory As XmlElement In xnodeList
                        If xmlCategory.Attributes(ad.ph).Value = _taskSettings.CategoryName Then
                            Dim writer As System.Xml.XmlWriter = categoryDocument.DocumentElement.GetElementsByTagName(ad.sa)(categoryIndex).CreateNavigator().AppendChild()
                            writer.WriteElementString(ad.zi, _taskSettings.TaskName)
                            writer.Flush()
                            writer.Close()
                            Exit For
                        End If

                        categoryIndex += 1
                    Next
                End If

                categoryDocument.Save(categoryFilePath)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.zj, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes a new file holding only an XML declaration and an empty root element ad.а; closing
    ''' the XmlTextWriter also closes the FileStream, and a Nothing encoding makes the writer use
    ''' UTF-8.
    ''' </summary>
    Private Sub CreateFile(filePath As String)
        Dim fs As FileStream = File.Create(filePath)
        Dim textWriter As New XmlTextWriter(fs, Nothing)
        textWriter.WriteStartDocument()
        textWriter.WriteStartElement(ad.а)
        textWriter.WriteEndElement()
        textWriter.WriteEndDocument()
        textWriter.Flush()
        textWriter.Close()
    End Sub

    ''' <summary>
    ''' Returns -1 when the schedule is not weekly, 1 when at least one weekday is ticked, and 0
    ''' when none is.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        Dim iWeekChkBoxCount As Integer = -1
        If cmbScheduledTask.Text = ad.zh Then
            iWeekChkBoxCount = IIf(chkMon.Checked = True Or chkTue.Checked = True _
                            Or chkWed.Checked = True Or chkThu.Checked = True _
                            Or chkFri.Checked = True Or chkSat.Checked = True _
                            Or chkSun.Checked = True, 1, 0)
        End If
        Return iWeekChkBoxCount
    End Function

    ''' <summary>
    ''' Applies only to a monthly schedule on the fixed-day option. Each entry of the stored month
    ''' list, read late-bound through ad.ze and ad.zf with '|', is joined with the day number and
    ''' the current year through ad.zg and tested with IsDate; the result is 1 if any entry forms a
    ''' date and 0 if none does. An empty array runs no iterations, leaves iMonthIndex at 0, which
    ''' is above -1, and returns 0. Without a trigger or month data the result is -1.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        Dim iMonthCount As Integer = -1
        If cmbScheduledTask.Text = ad.zd And optDay.Checked Then
            Dim bFlag As Boolean = True
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim schedulerTrigger As Object = _taskSettings.ScheduleSettings.Triggers(0)
                If Not CallByName(schedulerTrigger, ad.ze, CallType.Get) Is Nothing Then
                    Dim strMonths() As String = CType(CallByName(CallByName(schedulerTrigger, ad.ze, CallType.Get), ad.zf, CallType.Method, New Char() {"|"c}), String())

                    Dim iMonthIndex As Integer = 0
                    For iMonthIndex = 0 To strMonths.Length - 1
                        If IsDate(nudMonthDay.Text & ad.zg & Trim(strMonths(iMonthIndex)) & ad.zg & Year(Now())) Then
                            Exit For
                        End If
                    Next
                    If iMonthIndex > strMonths.Length - 1 Then
                        bFlag = False
                    End If
                    iMonthCount = IIf(bFlag = True, 1, 0)
                Else
                    iMonthCount = -1
                End If

            End If
        Else
            iMonthCount = -1
        End If
        Return iMonthCount
    End Function

    ''' <summary>
    ''' Any text that does not match ad.zc yields the current time, so a failed parse looks the same
    ''' as a value of now.
    ''' </summary>
    Private Function ParseDateTime(dateValue As String) As Date
        Dim tempDate As DateTime = Date.Now
        Try
            tempDate = DateTime.ParseExact(dateValue, ad.zc, Nothing)
        Catch ex As Exception
            tempDate = Date.Now
        End Try
        Return tempDate
    End Function

    ''' <summary>
    ''' Same fallback to the current time, parsing with ad.fx under the invariant culture.
    ''' </summary>
    Private Function ParseDate(dateValue As String) As Date
        Dim tempDate As DateTime = Date.Now
        Try
            tempDate = DateTime.ParseExact(dateValue, ad.fx, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            tempDate = Date.Now
        End Try
        Return tempDate
    End Function

    ''' <summary>
    ''' Same fallback, parsing with ad.bkj under the invariant culture and reading the value as
    ''' local time.
    ''' </summary>
    Private Function ParseStartTime(timeValue As String) As Date
        Dim tempDate As DateTime = Date.Now
        Try
            tempDate = DateTime.ParseExact(timeValue, ad.bkj, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            tempDate = Date.Now
        End Try
        Return tempDate
    End Function

    ''' <summary>
    ''' The start-time picker shows only the current culture's short time pattern;
    ''' SaveScheduleSettings takes the date part from elsewhere when it combines the two.
    ''' </summary>
    Private Function InitializeStartTimePicker()
        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.za, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Both lists are filled from GetProfiles(True) with their first profile selected, so callers
    ''' that need a particular profile call FindAndSelectProfile afterwards.
    ''' </summary>
    Private Sub LoadProfiles(ByVal isScheduledTask As Boolean)
        If isScheduledTask Then
            Me.ProfileList.Items.Clear()
            Me.ProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(True))
            If ProfileList.Items.Count > 0 Then
                ProfileList.SelectedIndex = 0
            End If
        Else
            Me.InteractiveProfileList.Items.Clear()
            Me.InteractiveProfileList.Items.AddRange(ProfileManagerBase.GetProfiles(True))
            If InteractiveProfileList.Items.Count > 0 Then
                InteractiveProfileList.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only while Create Schedule is checked: a run-as value that differs, ignoring case, from the
    ''' Environ user built from ad.yw, ad.xk and ad.yx is replaced by it, and a balloon tip shows
    ''' ad.yy for 5000 ms.
    ''' </summary>
    Private Sub InvalidateRunAsText()
        Try

            If optCreateSchedule.Checked Then
                txtRunAs.ReadOnly = False
                If Not String.Equals(txtRunAs.Text, Environ(ad.yw) & ad.xk & Environ(ad.yx), StringComparison.InvariantCultureIgnoreCase) Then

                    txtRunAs.Text = Environ(ad.yw) & ad.xk & Environ(ad.yx)
                    BaloonTip.SetToolTip(txtRunAs, ad.yy)
                    BaloonTip.Show(ad.yy, txtRunAs, 5000)

                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.yz, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' FindStringExact ignores case and returns -1 when nothing matches, which clears the
    ''' selection; an empty list is left untouched.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim index As Integer = sender.FindStringExact(find)
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.xf, ex.Message)
        End Try
    End Sub

    Private Sub ShowBaloonTip()
    End Sub
    ''' <summary>
    ''' Opens the dashboard at the destination URL, or with an empty URL when none is set or it
    ''' holds only whitespace; the Using block disposes the dialog.
    ''' </summary>
    Private Sub WebSsoLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
        'Build the Web SSO dashboard url.          
        Dim dashboardUrl As String = String.Empty

        If Not String.IsNullOrWhiteSpace(_taskSettings.DestinationSite.DestinationUrl) Then
            dashboardUrl = _taskSettings.DestinationSite.DestinationUrl
        End If

        'Launch the Web SSO dashboard
        Using dashboardDialog As WebSsoDashboardDialog = New WebSsoDashboardDialog(dashboardUrl)
            dashboardDialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the warning tooltip for the profile icon from the stored context name, with the
    ''' same icon, title and text as the missing-profile branch of LoadScheduleTask.
    ''' </summary>
    Private Sub ProfilePictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        BaloonTip.ToolTipIcon = ToolTipIcon.Warning
        BaloonTip.ToolTipTitle = ad.ªκ
        BaloonTip.SetToolTip(ProfilePictureBox, ad.bya & _taskSettings.DestinationSite.UserContextName & ad.byb)
    End Sub

    ''' <summary>
    ''' Web mode, index 3, hides the profile and password controls and shows the dashboard link
    ''' instead; the warning icon appears only outside web mode and only when the stored context
    ''' profile is missing.
    ''' </summary>
    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        SchedulePasswordTextBox.Visible = Not AuthenticationComboBox.SelectedIndex = 3
        SchedulePasswordLabel.Visible = Not AuthenticationComboBox.SelectedIndex = 3
        ProfileLabel.Visible = Not AuthenticationComboBox.SelectedIndex = 3
        ProfileList.Visible = Not AuthenticationComboBox.SelectedIndex = 3
        ProfilePictureBox.Visible = Not AuthenticationComboBox.SelectedIndex = 3 AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName)
        ManageProfileButton.Visible = Not AuthenticationComboBox.SelectedIndex = 3
        WebSsoLinkLabel.Visible = AuthenticationComboBox.SelectedIndex = 3
        If optCreateSchedule.Checked Then
            txtRunAs.Enabled = Not (AuthenticationComboBox.SelectedIndex = 3)
        Else
            txtRunAs.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Web mode disables the interactive user-context panel, and any other index, -1 included,
    ''' enables it.
    ''' </summary>
    Private Sub InteractiveAuthenticationCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveAuthenticationCombobox.SelectedIndexChanged
        If InteractiveAuthenticationCombobox.SelectedIndex = 3 Then

            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Owner-draws each category entry as a colour swatch followed by its name. The swatch is 15 px
    ''' wide, inset 2 px, and 5 px shorter than the item; the text starts 5 px to its right and is
    ''' centred vertically, so an item 20 px high with a 13 px font draws the text 3.5 px below the
    ''' top. Index -1 draws nothing.
    ''' </summary>
    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try
            If e.Index >= 0 Then
                Dim itemColor As ColorInfo
                itemColor = CType(cbColor.Items(e.Index), ColorInfo)

                e.DrawBackground()
                Dim colorRect As Rectangle = Rectangle.Empty
                colorRect.X = e.Bounds.X + 2
                colorRect.Y = e.Bounds.Y + 2
                colorRect.Width = 15
                colorRect.Height = e.Bounds.Height - 5
                Using swatchBrush As New SolidBrush(itemColor.Color)
                    e.Graphics.FillRectangle(swatchBrush, colorRect)
                End Using
                e.Graphics.DrawRectangle(SystemPens.WindowText, colorRect)

                Dim txtBrush As Brush = SystemBrushes.WindowText
                e.Graphics.DrawString(itemColor.Name, Font, txtBrush, colorRect.X + colorRect.Width + 5, e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2)

                If (e.State And DrawItemState.NoFocusRect) = 0 Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.bxz, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After the categories dialog returns OK, the list is rebuilt and the chosen category is
    ''' selected by name; Cancel keeps the current list.
    ''' </summary>
    Private Sub btnCategory_Click(sender As Object, e As EventArgs) Handles btnCategory.Click
        Dim objCategories As New CategoriesList(False)

        If objCategories.ShowDialog(Me) = DialogResult.OK Then

            DeserializeActiveGroups()
            SetCategoryColor(objCategories.SelectedCategory.Name)
        End If
        objCategories.Dispose()
    End Sub
    'EDT#195
    Private Sub SetCategoryColor(CategoryName As String)
        ' Nothing leaves the selection unchanged. An empty or unknown name falls to BlankSet,
        ' which selects the blank entry only when it has to add it, so after
        ' DeserializeActiveGroups an unknown name keeps whatever was already selected.
        If (CategoryName IsNot Nothing) Then
            If Not String.IsNullOrEmpty(CategoryName) Then
                Dim nameFound As Boolean = False
                For Each item In cbColor.Items
                    Try
                        If (CType(item, ColorInfo).Name = CategoryName) Then
                            nameFound = True
                            cbColor.SelectedItem = item
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.yv, ex.Message)
                    End Try
                Next
                If (nameFound = False) Then
                    BlankSet()
                End If
            Else
                BlankSet()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds cbColor from CategoryManager's map of names to colour strings, converting each
    ''' string with ColorConverter; a string that cannot be converted skips only that entry. A blank
    ''' entry is then added and selected.
    ''' </summary>
    Private Sub DeserializeActiveGroups()
        Try

            cbColor.Items.Clear()
            Dim groups As Dictionary(Of String, String) = CategoryManager.DeserializeGroups()
            Dim GroupColor As Color = Nothing
            For Each group As KeyValuePair(Of String, String) In groups
                Try

                    GroupColor = DirectCast((New System.Drawing.ColorConverter).ConvertFromString(group.Value), Color)
                    Dim key As String = group.Key

                    cbColor.Items.Add(New ColorInfo(GroupColor, key))

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.ys, ex.Message)
                End Try
            Next
            BlankSet()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.yt, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a white entry named ad.pe and selects it, but only when no entry of that name exists
    ''' yet; when one exists, the current selection is left alone.
    ''' </summary>
    Private Sub BlankSet()

        Dim blankColor As ColorInfo = New ColorInfo(Color.White, ad.pe)
        Dim nameFound As Boolean = False
        For Each item In cbColor.Items
            Try
                If (CType(item, ColorInfo).Name = ad.pe) Then
                    nameFound = True
                    Exit For
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.yr, ex.Message)
            End Try
        Next
        If (nameFound = False) Then
            cbColor.Items.Add(blankColor)
            cbColor.SelectedItem = blankColor
        End If

    End Sub
    ''' <summary>
    ''' Same matching as the overload that takes a name, keyed on settings.CategoryName; Nothing
    ''' settings change nothing.
    ''' </summary>
    Private Sub SetCategoryColor(ByVal settings As TaskSettings)
        If settings IsNot Nothing Then
            If Not String.IsNullOrEmpty(settings.CategoryName) Then
                Dim nameFound As Boolean = False
                For Each item In cbColor.Items
                    Try
                        If (CType(item, ColorInfo).Name = settings.CategoryName) Then
                            nameFound = True
                            cbColor.SelectedItem = item
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ad.xe, ad.yq, ex.Message)
                    End Try
                Next
                If (nameFound = False) Then
                    BlankSet()

                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    Private Sub WebSsoLinkLabel_LinkClicked(sender As Object, e As EventArgs)

    End Sub
End Class
End Namespace
