' Shows one wizard page for a migration or export task. It gathers the task name, description,
' colour category, source and destination credentials, and the choice to run now, run later or run
' on a schedule. Load fills the credential controls from the task settings, loads the stored
' profiles and then calls UpdateView. UpdateView reloads the categories every time, but loads the
' name and the schedule only once, guarded by _isPartialLoad. Validate runs
' DoesPageContainValidData. Save runs Update, which writes the controls back into the shared
' TaskSettings object. When IsDirty is set, Update also runs SaveConnectSettings and then
' SaveScheduleSettings, which ends by writing the category XML file. Nearly every control event
' sets IsDirty, and the schedule controls also rebuild the schedule description label.
#Region "Imports"

Imports System.ComponentModel
Imports System.Globalization

Imports System.Xml

Imports Pelvera.Dockit.AllList
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports PelveraTaskScheduler

#End Region

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Partial Public Class TaskSettingsBatchView
    Inherits FormView

    Implements IWizardViewTransition

#Region "Declarations"

    ''' <summary>
    ''' The settings object that the whole page reads and writes. The constructor stores the one it
    ''' is given, but Initialize and the first full pass of UpdateView replace it with the
    ''' navigator's ITaskContext.TaskSettings, so edits land on the navigator's object.
    ''' </summary>
    Private _taskSettings As TaskSettings

    ''' <summary>
    ''' Holds the result of EvaluateMigrationProviderType. SaveConnectSettings reads it right after
    ''' calling that method, so the value only matters for the duration of one save.
    ''' </summary>
    Private _migrationProviderType As MigrationAuthenticationProvidersType = MigrationAuthenticationProvidersType.Default
    Private _currentScheduleGroupBox As GroupBox
    ''' <summary>
    ''' Task name placed, in quotes, into the scheduled action's arguments. UpdateView sets it from
    ''' the loaded task name. DoesPageContainValidData sets it to the typed name when scheduling is
    ''' chosen, so SaveScheduleSettings uses the name that will actually be saved.
    ''' </summary>
    Private _originalTaskName As String = ""
    ''' <summary>
    ''' False until UpdateView has done its first full load. After that, later calls skip reloading
    ''' the name and schedule, so values the user typed are not overwritten when the page is shown
    ''' again.
    ''' </summary>
    Private _isPartialLoad As Boolean = False
    ''' <summary>
    ''' Provider values captured in Load. When a provider is SysSts, that side's authentication
    ''' combo is forced to index 3 and its credential panel is disabled.
    ''' </summary>
    Private _sourceProvider As StsProvider = StsProvider.Default
    Private _destProvider As StsProvider = StsProvider.Default
    ''' <summary>
    ''' Copied into HasSharedCredentials on the matching site in Update, but only when index 3
    ''' (federated) is chosen for that side.
    ''' </summary>
    Private _hasActiveCredentialSource As Boolean
    Private _hasActiveCredentialDestination As Boolean
    ''' <summary>
    ''' Set to grpScheduleDaily in the constructors, after InitializeComponent.
    ''' InvalidateScheduleSettings assigns it and checks for Nothing before hiding the previous
    ''' group.
    ''' </summary>
    Private currentGroup As GroupBox
    ''' <summary>
    ''' Run As account recorded at load. DoesPageContainValidData compares both the Run As box and
    ''' the stored schedule user with it, and prompts for a schedule password when either differs.
    ''' </summary>
    Private _userName As String

    ''' <summary>
    ''' Result of comparing source and destination providers. Default means both match and neither
    ''' is SysSts. Federated means both are SysSts. Mixed means the two differ.
    ''' </summary>
    Private Enum MigrationAuthenticationProvidersType As Integer
        [Default] = 0
        Federated = 1
        Mixed = 2
    End Enum

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Stores the settings before InitializeComponent. Afterwards it points currentGroup at the
    ''' daily group, so the first call to InvalidateScheduleSettings has a group to hide.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily
    End Sub

    ''' <summary>
    ''' Same setup as the public constructor but without a view name, so the base class is built
    ''' through its parameterless constructor.
    ''' </summary>
    Friend Sub New(ByVal settings As TaskSettings)
        _taskSettings = settings
        InitializeComponent()
        currentGroup = grpScheduleDaily
    End Sub

#End Region

#Region "Overrides"

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered on the last page of the wizard, when there is no next view name, or when
    ''' the wizard object is not new, meaning an existing task is being edited. The
    ''' non-short-circuit Or evaluates both tests.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
        End Get
    End Property

    ''' <summary>
    ''' Back and Next follow the navigator: each button is offered only when a neighbouring view
    ''' name is not empty.
    ''' </summary>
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

    ''' <summary>
    ''' Going back does not run Validate, so an unfinished page never blocks moving to an earlier
    ''' view.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Called at the end of Load, on every showing of the page. The category list and Run As state
    ''' are refreshed on each call; the task name and schedule load only on the first call.
    ''' </summary>
    Public Sub UpdateView()

        ' A dynamic batch subtask that is not one of the two export types, with a retry option of
        ' none, may not run later or on a schedule. Both options are disabled and the schedule box
        ' is hidden. In every other case the controls are left as they are.
        If _taskSettings.TaskType.Contains(TaskType.TaskItemDynamicBatchSubTask) AndAlso Not (_taskSettings.TaskType.Contains(TaskType.ExportWithTaskName) Or _taskSettings.TaskType.Contains(TaskType.ExportWithoutTaskName)) Then
            If _taskSettings.retry.option = RetrySettings.retry.none Then
                optRunLater.Enabled = False
                optCreateSchedule.Enabled = False
                ScheduleSettingsBox.Visible = False
            End If
        End If

        ' To make disable RunLater/Schedule if it is new batch subtask.

        Dim selectedCategoryName As String = Nothing
        ' DeserializeActiveGroups clears the combo, so the currently selected category name is
        ' saved first and restored by name afterwards. If nothing was selected, the name stays
        ' Nothing and the string overload of SetCategoryColor changes nothing.
        If cbColor.SelectedItem IsNot Nothing Then
            selectedCategoryName = DirectCast(cbColor.SelectedItem, ColorInfo).Name
        End If
        DeserializeActiveGroups()
        SetCategoryColor(selectedCategoryName)

        If Not _isPartialLoad Then
            ' Picks up the navigator's current settings before anything is read from them, because
            ' the wizard may have changed them on earlier pages.
            _taskSettings = CType(Navigator, ITaskContext).TaskSettings

            ' On the first load, the task's stored category replaces the selection restored just
            ' above.
            SetCategoryColor(_taskSettings)

            ' Defaults are applied first, so that InitializeScheduleSettings only overwrites what
            ' the saved first trigger actually holds. Without a trigger, the defaults remain.
            InitializeDefaultScheduleSettings()

            ' A task that already has a name cannot be renamed. Making the box read-only also
            ' makes DoesPageContainValidData skip every name check except the empty check.
            If _taskSettings.TaskName <> String.Empty Then
                txtExportTaskName.Text = _taskSettings.TaskName
                _originalTaskName = _taskSettings.TaskName
                txtExportTaskName.ReadOnly = True
            Else
                txtExportTaskName.Text = ""
                _originalTaskName = ""
            End If

            InitializeScheduleSettings()

            ' Marks the view dirty if a previous task is lost from the system
            '
            ' NOTE: Handles a special case where . . .
            '
            '   If a previously defined task schedule was accidentally deleted
            '   from the Windows task schedule, the wizard will still be able
            '   to display the original settings but will not enable the Save
            '   and Finish buttons until a change is made to one of the schedule
            '   settings.
            '
            '       Let's say the scheduler settings were configured to run on
            '       Monday at 5:00 PM.  The task (or scheduled settings) will
            '       still exist in the task schedule (Scheduled Tasks control
            '       panel), commonly located in Control Panel \ Performance and
            '       Maintenance if the viewing setting for windows is set to
            '       "Classic View". The user may manually delete a scheduled
            '       task on the same control panel.  Thus, the wizard will be
            '       able to show the intended task schedule but since no changes
            '       are being marked in the view, the "Save" and "Finish" buttons
            '       are disabled.  Now, by changing one of the schedule options,
            '       i.e., start at 6:00 PM instead of 5:00 PM, the task is marked
            '       dirty and the "Finish" button is enabled for saving.
            '
            If Not _taskSettings.ScheduleSettings.IsTaskExists(_taskSettings.ScheduleSettings.ScheduleTaskName) AndAlso _taskSettings.ScheduleSettings.EnableSchedule Then
                IsDirty = True
            End If

            ' Marks the full load as done, so later calls only refresh categories and the Run As
            ' label.
            _isPartialLoad = True

        End If

        ' Runs on every call, so the run option and the Run As text are set again from
        ' _taskSettings each time the page is shown.
        EnableRunAsLabel()
    End Sub

    'Load the colors and the category names into combobox
    Private Sub DeserializeActiveGroups()
        ' Rebuilds the category combo from CategoryManager's name-to-colour dictionary and then
        ' makes sure a Blank entry exists. If one entry's colour text cannot be converted, only
        ' that entry is logged and skipped. A failure outside the loop is logged by the outer
        ' Catch, and BlankSet is then not reached.
        Try
            cbColor.Items.Clear()
            Dim datas As Dictionary(Of String, String)
            datas = CategoryManager.DeserializeGroups()

            Dim kvpair As KeyValuePair(Of String, String)
            For Each kvpair In datas

                Try
                    Dim itemColor As System.Drawing.Color
                    itemColor = New System.Drawing.Color
                    ' ColorConverter parses the stored text, such as a known colour name. Text it
                    ' cannot parse throws, and the inner Catch handles that one entry.
                    itemColor = New System.Drawing.ColorConverter().ConvertFromString(kvpair.Value)

                    Dim str As String
                    str = kvpair.Key

                    cbColor.Items.Add(New ColorInfo(itemColor, str))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "DeserializeGroups", ex.Message)
                End Try
            Next
            BlankSet()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "DeserializeGroups", ex.Message)
        End Try
    End Sub

    'add a blank ColorInfo item for deselection of colors
    Private Sub BlankSet()
        ' Adds a white item named Blank only when no item with that name exists, and selects it
        ' only in that case. If a Blank item is already present, the current selection is left
        ' unchanged. An item that is not a ColorInfo is logged and the scan goes on.
        Dim blankColor As ColorInfo
        blankColor = New ColorInfo(System.Drawing.Color.White, "Blank")

        'check whether we already have a Blank
        Dim haveBlank As Boolean = False
        For Each obj As Object In cbColor.Items
            Try
                If DirectCast(obj, ColorInfo).Name = "Blank" Then
                    haveBlank = True
                    Exit For
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "BlankSet", ex.Message)
            End Try
        Next

        'If no blank available add one
        If haveBlank = False Then
            cbColor.Items.Add(blankColor)
            cbColor.SelectedItem = blankColor
        End If
    End Sub

    'Set the back ground color of selected category
    Private Sub SetCategoryColor(ByVal tasksettings As TaskSettings)
        ' Selects the item whose name equals the task's category. An empty category, or a name not
        ' in the list, falls to BlankSet. Because DeserializeActiveGroups has already added Blank,
        ' that call adds nothing, and whatever was selected stays selected. Nothing settings are
        ' ignored.
        If Not tasksettings Is Nothing Then
            If Not String.IsNullOrEmpty(tasksettings.Category) Then
                'check wether the category exists in the list
                Dim match As Boolean = False
                For Each obj As Object In cbColor.Items
                    Try
                        If DirectCast(obj, ColorInfo).Name = tasksettings.Category Then
                            match = True
                            cbColor.SelectedItem = obj
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "SetCategoryColor", ex.Message)
                    End Try
                Next

                'if the category item is not found select blank
                If Not match Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    'Set the back ground color of selected category
    Private Sub SetCategoryColor(ByVal CategoryName As String)
        ' Same matching as the TaskSettings overload, but by category name. This is the overload
        ' used to restore the previous selection and to pick the category returned by the
        ' categories dialog.
        If Not CategoryName Is Nothing Then
            If Not String.IsNullOrEmpty(CategoryName) Then
                'check wether the category exists in the list
                Dim match As Boolean = False
                For Each obj As Object In cbColor.Items
                    Try
                        If DirectCast(obj, ColorInfo).Name = CategoryName Then
                            match = True
                            cbColor.SelectedItem = obj
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "SetCategoryColor", ex.Message)
                    End Try
                Next

                'if the category item is not found select blank
                If Not match Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order. The first failure shows a message box and returns False, so the
    ''' wizard stays on this page. IsDirty is set before any check, so a following Save always runs
    ''' the connect, schedule and category saves inside Update.
    ''' </summary>
    Public Function DoesPageContainValidData() As Boolean
        Dim taskManager As New TaskManagerBase
        Dim caption As String = ExportTaskCaption
        IsDirty = True
        ' Limit on the trimmed name length. A 100-character name passes and a 101-character name
        ' fails.
        Const MaxExportTaskSize As Integer = 100

        If txtExportTaskName.Text.Trim.Length = 0 Then
            MessageBox.Show(ErrorCaption23, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Name checks apply only to a new task. For an existing task the box is read-only and its
        ' name is kept.
        If Not txtExportTaskName.ReadOnly Then
            If txtExportTaskName.Text.Trim.Length > MaxExportTaskSize Then
                MessageBox.Show(ErrorCaption32, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The name may not equal either reserved folder text. It also may not contain
            ' allFoldersText at all, which the next check covers. Both sides of the Or are always
            ' evaluated.
            If txtExportTaskName.Text.Trim = allFoldersText Or txtExportTaskName.Text.Trim = allFoldersListText Then
                MessageBox.Show(ErrorCaption33, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If txtExportTaskName.Text.Trim.Contains(allFoldersText) Then
                MessageBox.Show(ErrorCaption34, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If Not TaskManagerBase.IsValidFileName(txtExportTaskName.Text.Trim) Then
                MessageBox.Show(Me, String.Format(ErrorMessage4, ErrorCaption35), caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If

            ' Stops a new task from taking the name of a task that already exists. Focus returns
            ' to the name box so the user can change it.
            If TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim) Then
                MessageBox.Show(ErrorCaption36 & txtExportTaskName.Text.Trim & ErrorCaption37, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
        End If

        ' Extra checks apply only when a schedule is chosen. Run now and run later skip straight
        ' to the batch subtask rule below.
        If optCreateSchedule.Checked Then
            _originalTaskName = txtExportTaskName.Text.Trim
            ' The save is refused when the one-argument IsTaskExists returns False and the
            ' overload called with False returns True. The message ending depends on whether the
            ' name can still be edited, and only an editable name gets focus back.
            If Not _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim) AndAlso _
                _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then
                If txtExportTaskName.ReadOnly Then
                    MessageBox.Show(ErrorCaption38 & txtExportTaskName.Text.Trim & ErrorCaption39, _
                                        caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(ErrorCaption38 & txtExportTaskName.Text.Trim & ErrorCaption40, _
                                        caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                End If
                Return False
            End If

            If txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show(ErrorCaption41, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' ValidateWeeklySettings returns -1 when Weekly is not selected. Only a result of 0,
            ' meaning Weekly with no day ticked, counts as a failure. The monthly check below
            ' works the same way.
            If ValidateWeeklySettings() = 0 Then
                MessageBox.Show(ErrorCaption42, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If ValidateMonthlySettings() = 0 Then
                MessageBox.Show(ErrorCaption43, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The schedule password dialog is required when the Run As text differs from the
            ' account loaded at start, when the stored schedule user differs from it, or when no
            ' password is stored. For example, an unchanged account with a stored password skips
            ' the dialog.
            If ((txtRunAs.Text.Trim <> _userName) Or _
              (_taskSettings.ScheduleSettings.UserName <> _userName) Or _
              (String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password))) Then

                Using spd As New Pelvera.Dockit.UIManagement.Dialogs.SchedulePasswordDialog(_taskSettings.ScheduleSettings)

                    ' OK commits the page at once through Update and returns True here. Update
                    ' applies the same batch subtask rule as the lines below. Cancel returns False
                    ' and the page stays open.
                    If spd.ShowDialog(FindForm()) = DialogResult.OK Then
                        IsDirty = True
                        Update()
                        Return True
                    Else
                        Return False
                    End If
                End Using
            End If
        End If
        ' Batch subtasks, dynamic or not, never continue with warnings, whatever the earlier pages
        ' set.
        If _taskSettings.TaskType.Contains(TaskType.TaskItemDynamicBatchSubTask) Or _taskSettings.TaskType.Contains(TaskType.TaskItemBatchSubTask) Then
            _taskSettings.Metadata.DoesContinueWithWarnings = False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies the page into _taskSettings. The per-site credentials, name, description and run flag
    ''' are written on every call. The schedule, connection and category saves happen only while
    ''' IsDirty is set, and IsDirty is then cleared. A second call in a row, such as the password
    ''' path in DoesPageContainValidData followed by Save, therefore skips the second save.
    ''' </summary>
    Public Sub Update()
        Dim profileName As String = SourceProfileList.Text.Trim
        Dim password As String = SourcePasswordTextBox.Text
        _taskSettings.Description = txtDescription.Text.Trim

        ' Index 3 is federated sign-in. The site gets the SysSts provider, and the current Windows
        ' user name is recorded as its context without being flagged as UseCurrentlyLoggedOnUser.
        ' No credential is saved, and shared credentials follow _hasActiveCredentialSource.
        ' Indices 0 to 2 must keep the same order as the mapping in Load.
        If SourceAuthenticationCombo.SelectedIndex = 3 Then
            _taskSettings.SourceSite.Provider = StsProvider.SysSts
            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
            _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
            _taskSettings.SourceSite.SaveCredential = False
            _taskSettings.SourceSite.HasSharedCredentials = _hasActiveCredentialSource
            _taskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Federated
        Else
            _taskSettings.SourceSite.Provider = StsProvider.Default
            _taskSettings.SourceSite.HasSharedCredentials = False
            ' Any index outside 0 to 2, including -1 when nothing is selected, keeps the
            ' sharepointsamples mode set on this line.
            _taskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.sharepointsamples
            Select Case SourceAuthenticationCombo.SelectedIndex
                Case 0
                    _taskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.sharepointsamples
                Case 1
                    _taskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.SysAd
                Case 2
                    _taskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.SelAd
            End Select

            ' Load puts WindowsTaskPassword into the password box as a placeholder. When the
            ' profile is the current DOMAIN plus separator plus user, compared without regard to
            ' case, and the placeholder is untouched, the site runs as the logged-on user.
            ' Anything else is treated as a named profile.
            If String.Equals(SourceProfileList.Text, Environment.UserDomainName & UserNameSeparator & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(WindowsTaskPassword, SourcePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                ' Use the currently logged on user context.
                _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                _taskSettings.SourceSite.SaveCredential = False
            Else
                _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                _taskSettings.SourceSite.UserContextName = SourceProfileList.Text

                profileName = SourceProfileList.Text
                password = SourcePasswordTextBox.Text
                ' A password still equal to the placeholder means the user did not type a new one,
                ' so the stored profile is left alone. Otherwise the profile is updated when it
                ' exists, or lazily added when it does not.
                If String.Compare(WindowsTaskPassword, password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                    If ProfileManagerBase.IsProfileExists(profileName) Then
                        ProfileManagerBase.UpdateProfile(profileName, password)
                    Else
                        ProfileManagerBase.LazyAddProfile(profileName, password)
                    End If
                End If
                _taskSettings.SourceSite.SaveCredential = True
            End If
        End If

        ' The destination side repeats the source logic with the target combo, destination profile
        ' and destination password. Keep both sides in step when changing either one.
        profileName = DestinationProfileList.Text
        password = DestinationPasswordTextBox.Text

        If TargetAuthenticationCombo.SelectedIndex = 3 Then
            _taskSettings.DestinationSite.Provider = StsProvider.SysSts
            _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
            _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
            _taskSettings.DestinationSite.SaveCredential = False
            _taskSettings.DestinationSite.HasSharedCredentials = _hasActiveCredentialDestination
            _taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Federated
        Else
            _taskSettings.DestinationSite.Provider = StsProvider.Default
            _taskSettings.DestinationSite.HasSharedCredentials = False
            _taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.sharepointsamples
            Select Case TargetAuthenticationCombo.SelectedIndex
                Case 0
                    _taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.sharepointsamples
                Case 1
                    _taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.SysAd
                Case 2
                    _taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.SelAd
            End Select

            If String.Equals(DestinationProfileList.Text, Environment.UserDomainName & UserNameSeparator & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(WindowsTaskPassword, DestinationPasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                'use the curently logged on user context
                _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                _taskSettings.DestinationSite.SaveCredential = False
            Else
                _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                _taskSettings.DestinationSite.UserContextName = DestinationProfileList.Text

                profileName = DestinationProfileList.Text
                password = DestinationPasswordTextBox.Text
                If String.Compare(WindowsTaskPassword, password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                    If ProfileManagerBase.IsProfileExists(profileName) Then
                        ProfileManagerBase.UpdateProfile(profileName, password)
                    Else
                        ProfileManagerBase.LazyAddProfile(profileName, password)
                    End If
                End If
                _taskSettings.DestinationSite.SaveCredential = True
            End If
        End If

        ' The name must be stored before SaveScheduleSettings runs below, because SerializeGroups
        ' files the task under its category using _taskSettings.TaskName.
        _taskSettings.TaskName = txtExportTaskName.Text.Trim
        _taskSettings.Description = txtDescription.Text.Trim
        ' Set on every call, even when nothing is dirty. The schedule flag below is only updated
        ' on the dirty path.
        _taskSettings.IsRunRequires = optRunNow.Checked

        If _taskSettings.TaskType.Contains(TaskType.TaskItemDynamicBatchSubTask) Or _taskSettings.TaskType.Contains(TaskType.TaskItemBatchSubTask) Then
            _taskSettings.Metadata.DoesContinueWithWarnings = False
        End If


        If IsDirty Then
            ' The value is assigned through the type name, so it is shared state that outlives
            ' this page rather than part of _taskSettings.
            TaskManagerBase.RunTaskNow = optRunNow.Checked

            If optCreateSchedule.Checked Then
                _taskSettings.IsScheduleTask = True
            Else
                _taskSettings.IsScheduleTask = False
            End If

            'Save the Connect Site information
            SaveConnectSettings()

            'Save the Schedule settings
            SaveScheduleSettings()

            IsDirty = False
        End If
        _taskSettings.TaskName = txtExportTaskName.Text.Trim

    End Sub

    ''' <summary>
    ''' If the task is scheduled and its schedule is enabled, the schedule option is ticked and the
    ''' stored schedule user is shown. Otherwise Run now is ticked and the current user is built
    ''' from the UserDomain and UserName environment variables. Ticking an option fires
    ''' chkEnableSchedule_CheckedChanged, which may put the current user into Run As, but the
    ''' assignment after it puts the stored user back.
    ''' </summary>
    Private Sub EnableRunAsLabel()

        If _taskSettings.IsScheduleTask AndAlso _taskSettings.ScheduleSettings.EnableSchedule Then
            optCreateSchedule.Checked = True
            txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
            _userName = _taskSettings.ScheduleSettings.UserName
        Else
            optRunNow.Checked = True
            txtRunAs.Text = Environ("UserDomain") & UserNameSeparator & Environ("UserName")
            _userName = Environ("UserDomain") & UserNameSeparator & Environ("UserName")
        End If
        txtRunAs.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Only refreshes the Run As text through InvalidateRunAsText.
    ''' </summary>
    Private Sub EnableSourceAndDestinationProfileControls(ByVal enabled As Boolean)
        InvalidateRunAsText()
    End Sub
    ''' <summary>
    ''' Compares the providers already written by Update. For example, source SysSts with target
    ''' Default gives Mixed, both SysSts gives Federated, and both Default gives Default. An
    ''' exception is logged and leaves the Default value set at the start.
    ''' </summary>
    Private Sub EvaluateMigrationProviderType()
        Try
            _migrationProviderType = MigrationAuthenticationProvidersType.Default
            Dim source As StsProvider = _taskSettings.SourceSite.Provider
            Dim target As StsProvider = _taskSettings.DestinationSite.Provider

            If source = target Then
                If source = StsProvider.SysSts Then
                    _migrationProviderType = MigrationAuthenticationProvidersType.Federated
                Else
                    _migrationProviderType = MigrationAuthenticationProvidersType.Default
                End If
            Else
                _migrationProviderType = MigrationAuthenticationProvidersType.Mixed
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "EvaluateMigrationProviderType", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the credentials for each site according to the provider combination. With Default, the
    ''' current-user option applies to both sites; otherwise both use their stored profiles. With
    ''' Federated, both sites use the logged-on user. With Mixed, the SysSts side uses the logged-on
    ''' user and the other side follows the radio buttons. If neither radio button is ticked, that
    ''' side keeps what Update wrote. Any exception is logged and the remaining assignments are
    ''' skipped.
    ''' </summary>
    Private Sub SaveConnectSettings()
        Try
            EvaluateMigrationProviderType()
            Select Case _migrationProviderType
                Case MigrationAuthenticationProvidersType.Default
                    If UseCurrentUserContextOption.Checked Then
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                        _taskSettings.SourceSite.SaveCredential = False

                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                        _taskSettings.DestinationSite.SaveCredential = False

                    Else
                        Dim profileName As String = SourceProfileList.Text
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                        _taskSettings.SourceSite.UserContextName = profileName
                        _taskSettings.SourceSite.SaveCredential = True

                        'checking the profile is valid then
                        If ProfileManagerBase.IsProfileExists(profileName) Then
                            If String.Compare(WindowsTaskPassword, SourcePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                ProfileManagerBase.UpdateProfile(profileName, SourcePasswordTextBox.Text)
                            End If
                        Else
                            ProfileManagerBase.LazyAddProfile(profileName, SourcePasswordTextBox.Text)
                        End If

                        ' If the profile is still not reported as existing after the lazy add,
                        ' CommitLazyAdd is called. A False result is only logged with the side's
                        ' label, and the site keeps naming that profile.
                        If Not ProfileManagerBase.IsProfileExists(profileName) Then
                            If Not ProfileManagerBase.CommitLazyAdd() Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "NEW_PROFILE", New Object() {SourceLogName, profileName})
                            End If
                        End If

                        profileName = DestinationProfileList.Text
                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                        _taskSettings.DestinationSite.UserContextName = profileName
                        _taskSettings.DestinationSite.SaveCredential = True

                        'checking the profile is valid then
                        If ProfileManagerBase.IsProfileExists(profileName) Then
                            If String.Compare(WindowsTaskPassword, DestinationPasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                ProfileManagerBase.UpdateProfile(profileName, DestinationPasswordTextBox.Text)
                            End If
                        Else
                            ProfileManagerBase.LazyAddProfile(profileName, DestinationPasswordTextBox.Text)
                        End If

                        If Not ProfileManagerBase.IsProfileExists(profileName) Then
                            If Not ProfileManagerBase.CommitLazyAdd() Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "NEW_PROFILE", New Object() {DestinationLogName, profileName})
                            End If
                        End If

                    End If

                Case MigrationAuthenticationProvidersType.Federated
                    _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                    _taskSettings.SourceSite.SaveCredential = False
                    _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                    _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                    _taskSettings.DestinationSite.SaveCredential = False
                Case MigrationAuthenticationProvidersType.Mixed
                    ' In the mixed case the SysSts side always uses the logged-on user. Only the
                    ' other side offers a choice between the current user and a stored profile.
                    If _taskSettings.SourceSite.Provider = StsProvider.SysSts Then
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                        _taskSettings.SourceSite.SaveCredential = False
                        If UseCurrentUserContextOption.Checked Then
                            _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                            _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                            _taskSettings.DestinationSite.SaveCredential = False
                        ElseIf UseStoredProfileOption.Checked Then
                            _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                            _taskSettings.DestinationSite.UserContextName = DestinationProfileList.Text
                            _taskSettings.DestinationSite.SaveCredential = True
                            'checking the profile is valid then
                            Dim profName As String = DestinationProfileList.Text
                            If ProfileManagerBase.IsProfileExists(profName) Then
                                If String.Compare(WindowsTaskPassword, DestinationPasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                    ProfileManagerBase.UpdateProfile(profName, DestinationPasswordTextBox.Text)
                                End If
                            Else
                                ProfileManagerBase.LazyAddProfile(profName, DestinationPasswordTextBox.Text)
                            End If

                            If Not ProfileManagerBase.IsProfileExists(profName) Then
                                If Not ProfileManagerBase.CommitLazyAdd() Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "NEW_PROFILE", New Object() {DestinationLogName, profName})
                                End If
                            End If
                        End If
                    ElseIf _taskSettings.DestinationSite.Provider = StsProvider.SysSts Then
                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                        _taskSettings.DestinationSite.SaveCredential = False
                        If UseCurrentUserContextOption.Checked Then
                            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                            _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                            _taskSettings.SourceSite.SaveCredential = False
                        ElseIf UseStoredProfileOption.Checked Then
                            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                            _taskSettings.SourceSite.UserContextName = SourceProfileList.Text
                            _taskSettings.SourceSite.SaveCredential = True
                            'checking the profile is valid then
                            Dim profName As String = SourceProfileList.Text
                            If ProfileManagerBase.IsProfileExists(profName) Then
                                If String.Compare(WindowsTaskPassword, SourcePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                    ProfileManagerBase.UpdateProfile(profName, SourcePasswordTextBox.Text)
                                End If
                            Else
                                ProfileManagerBase.LazyAddProfile(profName, SourcePasswordTextBox.Text)
                            End If

                            If Not ProfileManagerBase.IsProfileExists(profName) Then
                                If Not ProfileManagerBase.CommitLazyAdd() Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "NEW_PROFILE", New Object() {SourceLogName, profName})
                                End If
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "SaveConnectSettings", ex.Message)
        End Try

    End Sub

    'Saves the color and the category name to the file
    Private Sub SerializeGroups()
        ' Runs only when the combo has items. It records the selected category name in
        ' _taskSettings and then moves the task inside the category XML file. First the task's
        ' entry under its old category is removed, then a new entry is appended under the element
        ' whose category attribute matches. If no selection exists, or any step throws, the error
        ' is logged and the file is not saved.
        If cbColor.Items.Count > 0 Then
            Try
                Dim selectedColor As ColorInfo = DirectCast(cbColor.SelectedItem, ColorInfo)

                'Save the name of the category to tasksettings
                _taskSettings.Category = selectedColor.Name

                Dim sPath As String = Pelvera.DMS.TaskManager.CategoryFilePath

                ' A missing file is first created with an empty root, so that Load below has a
                ' document to read.
                If Not System.IO.File.Exists(sPath) Then
                    CreateFile(sPath)
                End If

                Dim oXmlDocument As New XmlDocument
                ' With no resolver, XmlDocument does not fetch external DTDs or entities while
                ' loading the file.
                oXmlDocument.XmlResolver = Nothing
                oXmlDocument.Load(sPath)

                'Update category value and add entries if needed
                'remove the task if available
                Dim oXmlElementList As XmlNodeList = oXmlDocument.GetElementsByTagName(enumHash)
                Dim blnElementFound As Boolean
                Dim lngElPosition As Integer
                Dim oXmlNode As XmlNode
                If Not oXmlElementList Is Nothing Then
                    blnElementFound = False
                    lngElPosition = 0
                    ' Finds the first category element that has a child whose text equals the task
                    ' name. lngElPosition counts the elements scanned, so the same element can be
                    ' reached again by index for the removal. Only that first occurrence is
                    ' removed.
                    For Each oXmlElement As XmlElement In oXmlElementList
                        'checking all the names of each element
                        For Each oChildXmlElement As XmlElement In oXmlElement.ChildNodes
                            If oChildXmlElement.InnerText = _taskSettings.TaskName Then
                                oXmlNode = oChildXmlElement
                                blnElementFound = True
                                Exit For
                            End If
                        Next
                        If blnElementFound Then
                            'Remove the child
                            oXmlDocument.DocumentElement.GetElementsByTagName(enumHash).Item(lngElPosition).RemoveChild(oXmlNode)
                            Exit For
                        Else
                            'increase the index number
                            lngElPosition = lngElPosition + 1
                        End If
                    Next
                End If

                'set the value
                If Not oXmlElementList Is Nothing Then
                    Dim intIndex As Integer = 0
                    For Each oXmlElement As XmlElement In oXmlElementList
                        ' An element that lacks this attribute throws. The outer Catch logs it,
                        ' and the document is not saved, so the removal above is lost too.
                        Dim catvalue As String = oXmlElement.Attributes(attCat).Value
                        If catvalue = _taskSettings.Category Then
                            Dim writernew As System.Xml.XmlWriter

                            ' The navigator writer adds its content into the matching category
                            ' element when it is closed. The task is therefore appended to the
                            ' first element whose category equals the selection. If no element
                            ' matches, for example Blank, the task ends up in no category.
                            writernew = oXmlDocument.DocumentElement.GetElementsByTagName(enumHash)(intIndex).CreateNavigator().AppendChild()
                            writernew.WriteElementString(tagTask, _taskSettings.TaskName)
                            writernew.Flush()
                            writernew.Close()
                            Exit For
                        Else
                            intIndex = intIndex + 1
                        End If
                    Next
                End If

                oXmlDocument.Save(sPath)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "SerializeGroups", ex.Message)
            End Try
        End If
    End Sub

    'Creates the xml file for the categories
    Private Sub CreateFile(ByVal filePath As String)
        ' Writes an XML declaration and an empty root element so that a later XmlDocument.Load
        ' succeeds. Passing Nothing as the encoding makes XmlTextWriter use UTF-8, and closing the
        ' writer also closes the file stream.
        Dim fs As System.IO.FileStream = System.IO.File.Create(filePath)
        Dim writer As New XmlTextWriter(fs, Nothing)
        writer.WriteStartDocument()
        writer.WriteStartElement(CATEGORIES)
        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()
    End Sub

    ''' <summary>
    ''' Replaces the settings passed to the constructor with the navigator's, before Load reads
    ''' them.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        _taskSettings = CType(Navigator, ITaskContext).TaskSettings
    End Sub

    ''' <summary>
    ''' Fills the credential controls from _taskSettings and then calls UpdateView. Window updates
    ''' are locked for the whole time and unlocked at the end with IntPtr.Zero.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()

        ' Reduce flicker when moving between checkbox settings so the view
        ' doesn't scroll back to top of window
        GridView.LockWindowUpdate(Me.Handle)

        txtDescription.Text = _taskSettings.Description

        ' These texts are provisional. LoadProfiles selects the first stored profile when there is
        ' one, and the branches below set the final text for each side.
        SourceProfileList.Text = Environment.UserDomainName & UserNameSeparator & Environment.UserName
        DestinationProfileList.Text = Environment.UserDomainName & UserNameSeparator & Environment.UserName

        _sourceProvider = _taskSettings.SourceSite.Provider

        _destProvider = _taskSettings.DestinationSite.Provider
        LoadProfiles()

        ' A SysSts source is always shown as index 3 with its credentials disabled. Other
        ' providers map the authentication mode to the index used by Update: 0 sharepointsamples,
        ' 1 SysAd, 2 SelAd, 3 Federated. Setting the index fires the combo handler, which also
        ' marks the page dirty.
        If _sourceProvider = StsProvider.SysSts Then
            SourceAuthenticationCombo.SelectedIndex = 3
            sourcecredpanel.Enabled = False
        Else
            Select Case _taskSettings.SourceSite.AuthenticationMode
                Case SPAuthenticationMode.sharepointsamples
                    SourceAuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.SysAd
                    SourceAuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.SelAd
                    SourceAuthenticationCombo.SelectedIndex = 2
                Case SPAuthenticationMode.Federated
                    SourceAuthenticationCombo.SelectedIndex = 3
            End Select

            ' For the logged-on user, or for a stored profile that still exists, the password box
            ' shows the placeholder and its Tag marks the password as hidden. Update uses the
            ' placeholder to tell that no new password was typed. An unknown profile name is shown
            ' as text, and focus moves to the password box so one can be entered.
            If _taskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                SourceProfileList.Text = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                SourcePasswordTextBox.Text = WindowsTaskPassword
                SourcePasswordTextBox.Tag = HiddenPasswordValue
            Else
                'checking the profile is valid then
                If ProfileManagerBase.IsProfileExists(_taskSettings.SourceSite.UserContextName) Then
                    FindAndSelectProfile(SourceProfileList, _taskSettings.SourceSite.UserContextName)
                    SourcePasswordTextBox.Text = WindowsTaskPassword
                    SourcePasswordTextBox.Tag = HiddenPasswordValue
                Else
                    SourceProfileList.Text = _taskSettings.SourceSite.UserContextName
                    SourcePasswordTextBox.Focus()
                End If
            End If
        End If

        ' The destination mirrors the source mapping, using TargetAuthenticationCombo,
        ' DestCredPanel and the destination profile controls.
        If _destProvider = StsProvider.SysSts Then
            TargetAuthenticationCombo.SelectedIndex = 3
            DestCredPanel.Enabled = False
        Else
            Select Case _taskSettings.DestinationSite.AuthenticationMode
                Case SPAuthenticationMode.sharepointsamples
                    TargetAuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.SysAd
                    TargetAuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.SelAd
                    TargetAuthenticationCombo.SelectedIndex = 2
                Case SPAuthenticationMode.Federated
                    TargetAuthenticationCombo.SelectedIndex = 3
            End Select

            If _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser Then
                DestinationProfileList.Text = Environment.UserDomainName & UserNameSeparator & Environment.UserName
                DestinationPasswordTextBox.Text = WindowsTaskPassword
                DestinationPasswordTextBox.Tag = HiddenPasswordValue
            Else
                'checking the profile is valid then
                If ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
                    FindAndSelectProfile(DestinationProfileList, _taskSettings.DestinationSite.UserContextName)
                    DestinationPasswordTextBox.Text = WindowsTaskPassword
                    DestinationPasswordTextBox.Tag = HiddenPasswordValue
                Else
                    DestinationProfileList.Text = _taskSettings.DestinationSite.UserContextName
                    DestinationPasswordTextBox.Focus()
                End If
            End If
        End If

        ' UpdateView runs after the credentials are filled, so the category, name and schedule
        ' load on top of them.
        UpdateView()
        GridView.LockWindowUpdate(IntPtr.Zero)
    End Sub

    Public Overrides Function Validate() As Boolean
        Return DoesPageContainValidData()
    End Function

    ''' <summary>
    ''' Update copies the controls into _taskSettings before the base class saves.
    ''' </summary>
    Public Overrides Sub Save()
        Update()
        MyBase.Save()
    End Sub


#End Region

#Region "Private Method and Functions"

    Private Sub txtExportTaskName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' Shared by all three run options. Switching options unchecks one button and checks another,
    ''' so this runs twice, and each run reads optCreateSchedule at that moment. Choosing a schedule
    ''' retitles the current-user option, resets Run As and shows the schedule group for the
    ''' selected type.
    ''' </summary>
    Private Sub chkEnableSchedule_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRunLater.CheckedChanged, optRunNow.CheckedChanged, optCreateSchedule.CheckedChanged
        Dim enable As Boolean = optCreateSchedule.Checked
        IsDirty = True
        If enable Then
            UseCurrentUserContextOption.Text = USE_SPECIFIED_USER_CONTEXT
            InvalidateRunAsText()
        Else
            UseCurrentUserContextOption.Text = USE_LOGGED_ON_USER_CONTEXT
        End If


        ScheduleSettingsBox.Visible = enable
        ScheduleSettingsPanel.Visible = enable

        If enable Then
            InvalidateScheduleSettings()
        End If
    End Sub

    ''' <summary>
    ''' The dialog edits _taskSettings.ScheduleSettings directly. Only OK marks the page dirty.
    ''' </summary>
    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        Dim schedulePassword As New Pelvera.Dockit.UIManagement.Dialogs.SchedulePasswordDialog(_taskSettings.ScheduleSettings)
        If schedulePassword.ShowDialog(FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' DoDataExchange is called with True before the dialog is shown. It is called with False only
    ''' after OK, so Cancel skips the second exchange and the description refresh.
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim advancedOptions As New Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog(_taskSettings.ScheduleSettings)
        advancedOptions.DoDataExchange(True)
        If advancedOptions.ShowDialog(FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            advancedOptions.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        advancedOptions = Nothing
    End Sub

    ''' <summary>
    ''' Same exchange pattern as the advanced dialog, applied to the months dialog. The schedule
    ''' description is rebuilt only after OK.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Dim monthsOptions As New Pelvera.Windows.Application.Schedule.ScheduleMonthOptionsDialog(_taskSettings.ScheduleSettings)
        monthsOptions.DoDataExchange(True)
        If monthsOptions.ShowDialog(FindForm) = DialogResult.OK Then
            IsDirty = True
            monthsOptions.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        monthsOptions = Nothing
    End Sub

    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSun.CheckedChanged, chkSat.CheckedChanged, chkFri.CheckedChanged, chkThu.CheckedChanged, chkWed.CheckedChanged, chkTue.CheckedChanged, chkMon.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudIdle.ValueChanged, nudWeek.ValueChanged, nudMonthDay.ValueChanged, nudDay.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Marks the page dirty, then swallows a digit key when the control's text length equals its
    ''' current value. For example, a value of 1 showing "1" blocks the digit, while 10 showing "10"
    ''' allows it. Text and Value are read late-bound from the sender.
    ''' </summary>
    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudIdle.KeyPress, nudWeek.KeyPress, nudMonthDay.KeyPress, nudDay.KeyPress
        IsDirty = True
        If sender.Text.Length = sender.Value And Char.IsNumber(e.KeyChar) Then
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
        InvalidateScheduleTaskMonthly()
    End Sub

    ''' <summary>
    ''' Index 3, federated, disables the source credential panel, and any other index enables it.
    ''' The target handler below does the same for the destination panel.
    ''' </summary>
    Private Sub SourceAuthenticationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceAuthenticationCombo.SelectedIndexChanged
        If SourceAuthenticationCombo.SelectedIndex = 3 Then
            sourcecredpanel.Enabled = False
        Else
            sourcecredpanel.Enabled = True
        End If
        IsDirty = True
    End Sub

    Private Sub TargetAuthenticationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetAuthenticationCombo.SelectedIndexChanged
        If TargetAuthenticationCombo.SelectedIndex = 3 Then
            DestCredPanel.Enabled = False
        Else
            DestCredPanel.Enabled = True
        End If
        IsDirty = True
    End Sub


#Region "Scheduled Task"


#Region "Schedule Settings"

    ''' <summary>
    ''' Gives every schedule control a starting value before any saved schedule is applied. The
    ''' action runs the scheduler runner from the application's startup folder, with the task name
    ''' in quotes so a name containing spaces stays one argument. The start time is 300 seconds,
    ''' five minutes, after now. Daily, weekly and monthly intervals start at 1, with Monday as the
    ''' weekly day. The idle wait is 10.
    ''' </summary>
    Private Sub InitializeDefaultScheduleSettings()


        Dim actions As New List(Of ScheduleTaskAction)

        Dim item As New ScheduleTaskAction
        item.ScheduleTaskRunnerArguments = """" & _originalTaskName & """"
        item.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\" & ScheduleTaskRunnerFileName

        actions.Add(item)

        _taskSettings.ScheduleSettings.Actions = actions

        optCreateSchedule.Checked = False

        txtRunAs.Text = Environ("UserDomain") & UserNameSeparator & Environ("UserName")
        _userName = Environ("UserDomain") & UserNameSeparator & Environ("UserName")


        cmbScheduledTask.SelectedIndex = 0


        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, Date.Now)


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


        dtpOnce.Value = DateAndTime.Now


        nudIdle.Value = 10

    End Sub

    ''' <summary>
    ''' Rebuilds the human-readable schedule text from the first trigger and the current controls.
    ''' With no triggers the label is set to an empty string. Any exception outside the date part is
    ''' logged, and the label then keeps its old text.
    ''' </summary>
    Private Sub DisplayScheduleDescription()

        Try

            Dim str As String = ""
            Dim selWeekDays As String
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    Dim Schedule As ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers.Item(0)

                    ' Indices 0 to 3 cover daily, weekly, monthly and once. These get a repeat
                    ' phrase or a fixed start time in front. Startup, logon and idle replace the
                    ' whole text further down.
                    If cmbScheduledTask.SelectedIndex < 4 Then
                        If Schedule.IsRepeated Then
                            str = ResourceErrorStrings.RepeatTask
                            ' Repeat values that divide by 60 are shown in hours. For example, 120
                            ' becomes "2" followed by the hours text, while 90 stays "90" followed
                            ' by the minutes text. The duration is shown the same way.
                            If (Schedule.RepeatCount Mod 60) = 0 Then
                                str = str & CStr(Schedule.RepeatCount / 60) & GridView.RepeatTime
                            Else
                                str = str & Schedule.RepeatCount & GridView.RepeatMinutes
                            End If
                            str = str & ResourceErrorStrings.RepeatTaskTime
                            str = str & dtpStartTime.Value.ToShortTimeString & ResourceErrorStrings.RepeatTaskDuration
                            If (Schedule.RepeatDuration Mod 60) = 0 Then
                                str = str & CStr(Schedule.RepeatDuration / 60) & GridView.RepeatTime
                            Else
                                str = str & Schedule.RepeatDuration & GridView.RepeatMinutes
                            End If

                        Else
                            str = ResourceErrorStrings.AtTask
                            Dim selTime As String = dtpStartTime.Value.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                            str = str + selTime

                        End If
                    End If
                    ' The cases compare the combo's display text with these literal strings.
                    ' Renaming a combo item without changing the text here drops that description.
                    Select Case cmbScheduledTask.Text
                        Case "Daily"
                            str = str & ResourceErrorStrings.TaskEvery
                            If (Val(nudDay.Value) = 1) Then
                                str = str & GridView.Day
                            Else
                                str = str & CStr(Val(nudDay.Value)) & ScheduleControl.Days
                            End If
                        Case "Weekly"
                            ' Ticked day captions are joined with the list delimiter, starting
                            ' from Sunday. If no day is ticked, Exit Select leaves only the time
                            ' part of the text.
                            selWeekDays = String.Empty
                            selWeekDays = CStr(IIf(chkSun.Checked, chkSun.Text, ""))
                            selWeekDays = selWeekDays & IIf(chkMon.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkMon.Text, "")
                            selWeekDays = selWeekDays & IIf(chkTue.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkTue.Text, "")
                            selWeekDays = selWeekDays & IIf(chkWed.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkWed.Text, "")
                            selWeekDays = selWeekDays & IIf(chkThu.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkThu.Text, "")
                            selWeekDays = selWeekDays & IIf(chkFri.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkFri.Text, "")
                            selWeekDays = selWeekDays & IIf(chkSat.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & chkSat.Text, "")

                            If selWeekDays = "" Then Exit Select
                            str = str & ResourceErrorStrings.TaskEvery & selWeekDays & ResourceErrorStrings.AtWeek
                            If (Val(nudWeek.Value) = 1) Then
                                str = str & GridView.Week
                            Else
                                str = str & CStr(Val(nudWeek.Value)) & ScheduleControl.Weeks
                            End If
                        Case "Monthly"
                            str = str + ResourceErrorStrings.Occur

                            If optDay.Checked Then
                                str = str + ResourceErrorStrings.TaskOption & Val(nudMonthDay.Value)
                            ElseIf optWeekPart.Checked Then
                                str = str + ResourceErrorStrings.TaskOption1 & LCase(cmbWeekPart.Text) & ResourceErrorStrings.TaskOn & cmbDayOfWeek.Text.Substring(0, 3)
                            End If

                            Dim selMonths As String = ScheduleControl.Months
                            ' Months are stored separated by "|". Fewer than 12 entries are listed
                            ' as three-letter proper-case names; for example, "January|March"
                            ' gives "Jan" and "Mar" joined by the delimiter. Twelve or more show
                            ' the general months text instead.
                            Dim aryMonths As String() = Schedule.SelectedMonths.Split("|"c)

                            If aryMonths.Length < 12 Then
                                selMonths = String.Empty
                                For Each item As String In aryMonths
                                    If Not String.IsNullOrWhiteSpace(item) Then
                                        selMonths = selMonths & (IIf(selMonths <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & StrConv(item.Trim().Substring(0, 3), VbStrConv.ProperCase))
                                    End If
                                Next
                            End If
                            str += ResourceErrorStrings.TaskMonths & selMonths

                        Case "One time only"
                            str = str & ResourceErrorStrings.Occur & dtpOnce.Value.ToShortDateString()
                        Case "At system startup"
                            str = ResourceErrorStrings.TaskSystem
                        Case "At logon"
                            str = ResourceErrorStrings.TaskLogon
                        Case "When idle"
                            str = ResourceErrorStrings.TaskIdle
                    End Select

                    ' The date part has its own Try, so an error there is logged but still leaves
                    ' the text built so far to be shown. It applies to daily, weekly and monthly
                    ' only.
                    Try
                        If cmbScheduledTask.SelectedIndex < 3 Then

                            If Schedule.StartDateTime.ToString() <> "" Then
                                Dim startTime As String = Schedule.StartDateTime.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                                str = str + ResourceErrorStrings.StartDate & Schedule.StartDateTime.ToShortDateString()
                            End If

                            If Schedule.HasEndDate And _
                                   Schedule.EndDateTime <> CDate("") And _
                                   Schedule.EndDateTime <> CDate(ResourceScheduleSetting.DefaultDateValue) Then
                                If DateDiff(DateInterval.Day, Schedule.StartDateTime, Schedule.EndDateTime) >= 0 And Schedule.HasEndDate Then
                                    Dim endTime As String = Schedule.EndDateTime.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                                    str = str & ResourceErrorStrings.EndDate & endTime
                                End If

                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceScheduleMessages.DialogTitle, ResourceScheduleMessages.schedultDescGen, New Object() {ResourceScheduleMessages.updateControls, ex.Message})
                    End Try
                End If
            End If

            lblScheduleDescription.Text = str
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", ResourceScheduleMessages.schedultDescGen, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The day-of-month option enables the day number. The week-part option enables the week-part
    ''' and weekday combos instead, and disabled combos get the Control back colour.
    ''' DisplayScheduleDescription runs before the enabling changes, so it uses the option states as
    ''' they are at the time of the call.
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
    ''' Hides the group shown before and shows the one that matches the schedule type: 0 daily, 1
    ''' weekly, 2 monthly, 3 once, 6 idle. Startup and logon (4 and 5) have no group. The start time
    ''' and advanced button work only for types 0 to 3 and only while a schedule is chosen. An index
    ''' outside these cases leaves currentGroup unchanged, so the group just hidden is shown again.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim visible As Boolean = True
        IsDirty = True

        If Not currentGroup Is Nothing Then
            currentGroup.Visible = False
        End If

        Select Case cmbScheduledTask.SelectedIndex
            Case 0 : currentGroup = grpScheduleDaily ' Daily
            Case 1 : currentGroup = grpScheduleWeekly ' Weekly
            Case 2 : currentGroup = grpScheduleMonthly ' Monthly
            Case 3 : currentGroup = grpScheduleOnce ' Once
            Case 4, 5 : currentGroup = Nothing ' At system startup,At logon
            Case 6 : currentGroup = grpScheduleIdle ' When idle
        End Select
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3 ' At specific startup
                visible = True
            Case 4, 5, 6
                visible = False
        End Select

        lblStartTime.Enabled = optCreateSchedule.Checked And visible
        dtpStartTime.Enabled = optCreateSchedule.Checked And visible
        cmdAdvanced.Enabled = optCreateSchedule.Checked And visible

        If Not currentGroup Is Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If

        DisplayScheduleDescription()
    End Sub


    ''' <summary>
    ''' Puts the saved schedule into the controls. Only the first trigger is read, and with no
    ''' trigger the defaults stay. An exception, such as a stored interval outside a NumericUpDown's
    ''' range, is logged and stops the rest of the loading.
    ''' </summary>
    Private Sub InitializeScheduleSettings()
        Try
            optCreateSchedule.Checked = _taskSettings.ScheduleSettings.EnableSchedule

            Dim enable As Boolean = _taskSettings.ScheduleSettings.EnableSchedule
            Dim versionMajor As Integer = Environment.OSVersion.Version.Major

            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim Schedule As ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers.FirstOrDefault

                If Not Schedule Is Nothing Then
                    Dim startTime As Date = Schedule.StartDateTime
                    ' When the schedule is disabled, the stored trigger itself is switched to
                    ' Once. This changes _taskSettings as well as the display.
                    If Not _taskSettings.ScheduleSettings.EnableSchedule Then
                        Schedule.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Once
                    End If
                    txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                    _userName = _taskSettings.ScheduleSettings.UserName

                    ' Run types follow the numbering in SaveScheduleSettings, where both monthly
                    ' kinds (2 and 3) share combo index 2. Values above 2 are therefore shifted
                    ' down by one. For example, 3 (nth weekday) becomes 2, 4 (once) becomes 3, and
                    ' 7 (idle) becomes 6.
                    If Schedule.ScheduleRunType > 2 Then
                        cmbScheduledTask.SelectedIndex = Schedule.ScheduleRunType - 1
                    Else
                        cmbScheduledTask.SelectedIndex = Schedule.ScheduleRunType
                    End If

                    dtpStartTime.Value = startTime
                    Select Case Schedule.ScheduleRunType
                        Case ScheduleTaskRunType.Daily ' Daily
                            nudDay.Value = Schedule.DaysInterval
                        Case ScheduleTaskRunType.Weekly ' Weekly
                            nudWeek.Value = Schedule.WeeksInterval
                            ' A day is ticked when its upper-cased caption appears anywhere in the
                            ' upper-cased stored list. The stored list holds full day names, so a
                            ' caption that is the full name or a prefix of it matches.
                            Dim selectedDays As String = Schedule.SelectedWeekDays.ToUpper
                            chkMon.Checked = selectedDays.IndexOf(chkMon.Text.ToUpper) > -1
                            chkTue.Checked = selectedDays.IndexOf(chkTue.Text.ToUpper) > -1
                            chkWed.Checked = selectedDays.IndexOf(chkWed.Text.ToUpper) > -1
                            chkThu.Checked = selectedDays.IndexOf(chkThu.Text.ToUpper) > -1
                            chkFri.Checked = selectedDays.IndexOf(chkFri.Text.ToUpper) > -1
                            chkSat.Checked = selectedDays.IndexOf(chkSat.Text.ToUpper) > -1
                            chkSun.Checked = selectedDays.IndexOf(chkSun.Text.ToUpper) > -1
                        Case ScheduleTaskRunType.Monthly ' Monthly
                            optDay.Checked = True
                            InvalidateScheduleTaskMonthly()
                            nudMonthDay.Value = Schedule.DaysOfMonth

                        Case ScheduleTaskRunType.MonthlyNthWeekDay ' MonthlyNthWeekDay
                            optWeekPart.Checked = True
                            InvalidateScheduleTaskMonthly()
                            ' The delimiter is stripped from the stored week part and weekday
                            ' before they are matched against the combos' SelectedValue.
                            Dim selectedWeekPart As String = Schedule.SelectedWeekParts.Replace(ScheduleSettings.LIST_DELIMITER, String.Empty)
                            Dim selectedDayOfWeek As String = Schedule.SelectedWeekDays.Replace(ScheduleSettings.LIST_DELIMITER, String.Empty)
                            cmbWeekPart.SelectedValue = selectedWeekPart
                            cmbDayOfWeek.SelectedValue = selectedDayOfWeek
                        Case ScheduleTaskRunType.Once ' Once
                            dtpOnce.Value = startTime
                        Case ScheduleTaskRunType.OnIdle
                            nudIdle.Value = _taskSettings.ScheduleSettings.IdleInterval
                    End Select
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", ResourceManageTask.InitializeScheduleSettings_ERROR, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the schedule controls into the first trigger, or into a new one when there is none,
    ''' and marks the trigger enabled. The runner action is rebuilt with _originalTaskName, and the
    ''' Run As name is kept only when it is not empty. Run types are 0 daily, 1 weekly, 2 monthly by
    ''' day, 3 monthly by nth weekday, 4 once, 5 startup, 6 logon and 7 idle. The method ends by
    ''' saving the task's category.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Dim selWeekDays As String
        Dim actions As New List(Of ScheduleTaskAction)

        Dim item As New ScheduleTaskAction
        item.ScheduleTaskRunnerArguments = """" & _originalTaskName & """"
        item.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\" & ScheduleTaskRunnerFileName

        actions.Add(item)

        _taskSettings.ScheduleSettings.Actions = actions


        _taskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked

        If txtRunAs.Text <> "" Then
            _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
        End If
        Dim triggers As New List(Of ScheduleTrigger)
        Dim Schedule As New ScheduleTrigger
        If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
            If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Schedule = _taskSettings.ScheduleSettings.Triggers.Item(0)
            End If
        End If
        Schedule.EnableSchedule = True

        Select Case cmbScheduledTask.Text
            Case "Daily"
                Schedule.ScheduleRunType = 0
                Schedule.DaysInterval = Val(nudDay.Value)

            Case "Weekly"
                Schedule.ScheduleRunType = 1
                Schedule.WeeksInterval = nudWeek.Value
                selWeekDays = String.Empty
                ' Stores full English day names, starting from Sunday and upper-cased. Monday and
                ' Friday ticked, for example, give MONDAY, the delimiter, then FRIDAY.
                ' InitializeScheduleSettings matches checkbox captions against these names.
                selWeekDays = CStr(IIf(chkSun.Checked, "Sunday", ""))
                selWeekDays = selWeekDays & IIf(chkMon.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Monday", "")
                selWeekDays = selWeekDays & IIf(chkTue.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Tuesday", "")
                selWeekDays = selWeekDays & IIf(chkWed.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Wednesday", "")
                selWeekDays = selWeekDays & IIf(chkThu.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Thursday", "")
                selWeekDays = selWeekDays & IIf(chkFri.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Friday", "")
                selWeekDays = selWeekDays & IIf(chkSat.Checked, IIf(selWeekDays <> String.Empty, ScheduleSettings.LIST_DELIMITER, "") & "Saturday", "")
                Schedule.SelectedWeekDays = selWeekDays.ToUpper()

            Case "Monthly"
                If optDay.Checked Then
                    Schedule.ScheduleRunType = 2
                    Schedule.DaysOfMonth = Val(nudMonthDay.Value)
                Else
                    Schedule.ScheduleRunType = 3
                    Schedule.SelectedWeekParts = cmbWeekPart.Text
                    Schedule.SelectedWeekDays = cmbDayOfWeek.Text
                End If

            Case "One time only"
                Schedule.ScheduleRunType = 4
                Schedule.StartDateTime = dtpOnce.Value

            Case "At system startup"
                Schedule.ScheduleRunType = 5

            Case "At logon"
                Schedule.ScheduleRunType = 6

            Case "When idle"
                Schedule.ScheduleRunType = 7
                _taskSettings.ScheduleSettings.IdleInterval = nudIdle.Value
        End Select
        ' Daily, weekly and monthly start today, at the start picker's time. Once starts on the
        ' once picker's date at that time, replacing the value set in the case above. Both are
        ' formatted in the current culture and parsed back with Convert.ToDateTime. Startup, logon
        ' and idle keep their previous start.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2 ' At specific startup
                Dim startDateString As String = Date.Today.Date.ToShortDateString
                Dim startTimeString As String = dtpStartTime.Value.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                Dim schStartDateTime As Date = Convert.ToDateTime(String.Format(ResourceManageTask.dayTimeFormat, startDateString, startTimeString))
                Schedule.StartDateTime = schStartDateTime
            Case 3 ' Once
                Dim startDateString As String = dtpOnce.Value.Date.ToShortDateString
                Dim startTimeString As String = dtpStartTime.Value.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern)
                Dim schStartDateTime As Date = Convert.ToDateTime(String.Format(ResourceManageTask.dayTimeFormat, startDateString, startTimeString))
                Schedule.StartDateTime = schStartDateTime
        End Select

        ' When a first trigger already exists, it was edited in place above. A new list is
        ' therefore assigned only when the settings had no trigger list or an empty one.
        If _taskSettings.ScheduleSettings.Triggers Is Nothing OrElse _taskSettings.ScheduleSettings.Triggers.Count = 0 Then
            triggers.Add(Schedule)
            _taskSettings.ScheduleSettings.Triggers = triggers
        End If

        SerializeGroups()
    End Sub

    ''' <summary>
    ''' Returns 1 for Weekly with at least one day ticked, 0 for Weekly with no day ticked, and -1
    ''' when Weekly is not selected. The caller only rejects 0.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = "Weekly" Then
            Return IIf(chkMon.Checked OrElse _
                        chkTue.Checked OrElse _
                        chkWed.Checked OrElse _
                        chkThu.Checked OrElse _
                        chkFri.Checked OrElse _
                        chkSat.Checked OrElse _
                        chkSun.Checked, 1, 0)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Checks monthly-by-day only. For each selected month it tests the day, month and current year
    ''' as a date, and passes if any one of them is a real date. For example, day 31 with only
    ''' February and April gives 0, while adding March gives 1. Day 29 of February passes only in a
    ''' leap year. Without a trigger or a month list, the result is -1.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        If cmbScheduledTask.Text = "Monthly" And optDay.Checked Then
            Dim isValid As Boolean = True

            If (_taskSettings.ScheduleSettings.Triggers IsNot Nothing) AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim Schedule As Object = _taskSettings.ScheduleSettings.Triggers(0)
                If Schedule.SelectedMonths IsNot Nothing Then
                    Dim aryMonths As String() = Schedule.SelectedMonths.Split("|"c)
                    Dim i As Integer = 0
                    For i = 0 To aryMonths.Length - 1
                        If IsDate(nudMonthDay.Text & MonthDayDelimiter & Trim(aryMonths(i)) & MonthDayDelimiter & Year(Now)) Then
                            Exit For
                        End If
                    Next i
                    ' When no month matched, the For loop ends with i one past the last index.
                    ' That is how the loop signals that every month failed.
                    If i > aryMonths.Length - 1 Then
                        isValid = False
                    End If
                    Return IIf(isValid, 1, 0)
                Else
                    Return -1
                End If
            End If
        Else
            Return -1
        End If
        Return -1

    End Function


    ''' <summary>
    ''' Parses with the DefaultDateValue format and the current culture. Text that does not match
    ''' gives the current time instead of an error.
    ''' </summary>
    Private Function ParseDateTime(ByVal dateValue As String) As Date
        Dim regDate As Date = Date.Now
        Try
            regDate = Date.ParseExact(dateValue, ResourceScheduleSetting.DefaultDateValue, Nothing)
        Catch ex As Exception
            regDate = Date.Now
        End Try

        Return regDate
    End Function

    ''' <summary>
    ''' Same fallback as ParseDateTime, but with the TaskStartDateFormat format and the invariant
    ''' culture.
    ''' </summary>
    Private Function ParseDate(ByVal dateValue As String) As Date
        Dim regDate As Date = Date.Now
        Try
            regDate = Date.ParseExact(dateValue, ResourceScheduleSetting.TaskStartDateFormat, CultureInfo.InvariantCulture)
        Catch ex As Exception
            regDate = Date.Now
        End Try

        Return regDate
    End Function

    ''' <summary>
    ''' Parses a start time with the invariant culture and treats it as local time. If parsing
    ''' fails, the current time is returned.
    ''' </summary>
    Private Function ParseStartTime(ByVal timeValue As String) As Date
        Dim regDate As Date = Date.Now
        Try
            regDate = Date.ParseExact(timeValue, ResourceErrorStrings.TaskStartTimeFormat, CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            regDate = Date.Now
        End Try

        Return regDate
    End Function

    ''' <summary>
    ''' Makes the start picker show only the time, in the current culture's short time pattern. A
    ''' failure is logged.
    ''' </summary>
    Private Function InitializeStartTimePicker()
        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", ResourceErrorStrings.TaskStartTimeFormatError, ex.Message)
        End Try

    End Function

#End Region
#End Region

    ''' <summary>
    ''' While a schedule is chosen, Run As is forced to the current domain and user from the
    ''' environment variables. If the text differed, ignoring case, an info tooltip appears for 5000
    ''' ms. After such a change Run As no longer matches _userName, so validation will ask for the
    ''' schedule password.
    ''' </summary>
    Private Sub InvalidateRunAsText()
        Try
            If optCreateSchedule.Checked Then
                txtRunAs.ReadOnly = True
                If String.Equals(txtRunAs.Text, Environ("UserDomain") & _
                                    UserNameSeparator & _
                                    Environ("UserName"), StringComparison.InvariantCultureIgnoreCase) = False Then

                    txtRunAs.Text = Environ("UserDomain") & _
                                    UserNameSeparator & _
                                    Environ("UserName")

                    TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Info
                    TaskSettingsToolTip.ToolTipTitle = "Export Task Settings"

                    TaskSettingsToolTip.SetToolTip(txtRunAs, ErrorMessageTask1)
                    TaskSettingsToolTip.Show(ErrorMessageTask1, txtRunAs, 5000)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", ErrorMessage6, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing another source profile marks the page dirty and clears any error shown. The
    ''' destination list uses the same pattern.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceProfileList.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub


    ''' <summary>
    ''' Both lists get the same stored profiles, including whatever GetProfiles(True) returns. Each
    ''' list selects its first entry when it is not empty, which replaces any text typed earlier.
    ''' </summary>
    Private Sub LoadProfiles()
        Dim profiles() As String = ProfileManagerBase.GetProfiles(True)

        SourceProfileList.Items.Clear()
        SourceProfileList.Items.AddRange(profiles)
        If SourceProfileList.Items.Count > 0 Then
            SourceProfileList.SelectedIndex = 0
        End If

        ' Copy for the destination connection interface
        DestinationProfileList.Items.Clear()
        DestinationProfileList.Items.AddRange(profiles)
        If DestinationProfileList.Items.Count > 0 Then
            DestinationProfileList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' FindStringExact matches the whole text without regard to case and returns -1 when nothing
    ''' matches. Setting -1 clears the selection, and an empty list is left untouched.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim foundIndex As Integer
            foundIndex = sender.FindStringExact(find)
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = foundIndex
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "FindAndSelectProfile", ex.Message)
        End Try
    End Sub

    Private Sub ProfileListDestination_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationProfileList.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    'Open the CategoriesList dailog box where user can manage the categories.
    Private Sub btnCatogory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCatogory.Click
        ' After OK the category list is reloaded, because it may have changed, and the category
        ' chosen in the dialog is selected by name.
        Dim categoryDialog As New CategoriesList(False)
        If categoryDialog.ShowDialog(Me) = DialogResult.OK Then
            DeserializeActiveGroups()
            SetCategoryColor(categoryDialog.SelectedCategory.Name)
        End If
    End Sub

    'Draws the color and the category name in the comboBox
    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        ' Owner-draws each category item as a colour swatch followed by its name. An index of -1,
        ' the edit area with nothing selected, draws nothing.
        Try
            If e.Index >= 0 Then
                'itemInfo object used to store information about each element in the combo box
                Dim itemInfo As ColorInfo = CType(cbColor.Items(e.Index), ColorInfo)

                'Draw the background of the item.
                e.DrawBackground()

                'Create a square filled with the items color to draw next to the text
                Dim rect As New Rectangle

                'Set the square dimensions
                rect.X = e.Bounds.X + 2
                ' The swatch is inset 2 px and is 15 px wide, with its height 5 px less than the
                ' item's. The text starts 5 px right of the swatch and is centred vertically. For
                ' example, a 21 px item with a 13 px font puts the text 4 px down.
                rect.Y = e.Bounds.Y + 2
                rect.Width = 15
                rect.Height = e.Bounds.Height - 5

                'Fill the square with the items color
                Using swatchBrush As New SolidBrush(itemInfo.Color)
                    e.Graphics.FillRectangle(swatchBrush, rect)
                End Using

                'Draw a black border around the square
                e.Graphics.DrawRectangle(SystemPens.WindowText, rect)

                'Declare and set the brush to be used for drawing the items text
                Dim brush As Brush = SystemBrushes.WindowText

                'Draw the text next to the square
                e.Graphics.DrawString(itemInfo.Name, Font, brush, rect.X + rect.Width + 5, e.Bounds.Y + ((e.Bounds.Height - Font.Height) / 2))

                'Draw the focus rectangle if the mouse hovers over an item
                If (e.State And DrawItemState.NoFocusRect) = 0 Then
                    ' The focus rectangle is drawn unless the item state asks for none.
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsBatchView.Designer", "cbColor_DrawItem", ex.Message)
        End Try
    End Sub

    Private Sub cbColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbColor.SelectedIndexChanged

    End Sub

    Private Sub lblCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCategories.Click

    End Sub

#Region "Profile Options"

    ''' <summary>
    ''' On OK the profile named in the dialog is used; otherwise the current text is kept. The list
    ''' is reloaded in both cases and the name selected again. A name no longer in the list leaves
    ''' nothing selected.
    ''' </summary>
    Private Sub SourceProfileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceProfileBrowseButton.Click
        Dim pf As New ProfileManagerDialog
        Dim s As String
        If pf.ShowDialog(Me) = DialogResult.OK Then
            s = pf.UserName
        Else
            s = SourceProfileList.Text
        End If
        LoadProfiles()
        FindAndSelectProfile(SourceProfileList, s)
        ClearError()
        IsDirty = True
    End Sub

    Private Sub DestinationProfileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationProfileBrowseButton.Click
        Dim pf As New ProfileManagerDialog
        Dim s As String
        If pf.ShowDialog(Me) = DialogResult.OK Then
            s = pf.UserName
        Else
            s = DestinationProfileList.Text
        End If
        LoadProfiles()
        FindAndSelectProfile(DestinationProfileList, s)
        ClearError()
        IsDirty = True
    End Sub

#End Region

    ''' <summary>
    ''' These two radio buttons enable or disable both credential panels together.
    ''' SaveConnectSettings also reads them to choose between the logged-on user and stored
    ''' profiles.
    ''' </summary>
    Private Sub UseStoredProfileOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseStoredProfileOption.CheckedChanged
        SourceUserCredentialPanel.Enabled = True
        DestinationUserCredentialPanel.Enabled = True
    End Sub

    Private Sub UseCurrentUserContextOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCurrentUserContextOption.CheckedChanged
        SourceUserCredentialPanel.Enabled = False
        DestinationUserCredentialPanel.Enabled = False
    End Sub

#End Region

End Class
End Namespace
