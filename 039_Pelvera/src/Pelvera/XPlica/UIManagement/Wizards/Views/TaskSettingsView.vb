' Provides a wizard page that edits one migration task: its name, description, category, whether
' it runs now, later or on a schedule, the run-as account, and which credentials connect to the
' source and destination sites. Load fills the profile lists and calls UpdateView, which copies
' the shared TaskSettings into the controls once, guarded by _isPartialLoad, and rebuilds the
' connect layout on every call. Validate runs DoesPageContainValidData, which checks the name and
' schedule and may open a password dialog. Save and that dialog path both call Update, which
' writes the controls back into TaskSettings and saves connect, schedule and category data only
' while IsDirty is set. Most control handlers set IsDirty and refresh the schedule description, so
' edits reach the settings object on the next Update.
Imports Pelvera.XPlica.UIManagement.Constants
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' A wizard page hosted by a FormView-based form. Implementing IWizardViewTransition lets the
''' wizard ask this page which of Cancel, Finish, Back and Next to offer.
''' </summary>
Public Class TaskSettingsView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Passes the view name to the base FormView. The settings object stored here is replaced in
    ''' Initialize and again in UpdateView by the one held by the navigator's ITaskContext.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Same as the named constructor, but uses the base class's parameterless constructor, so no
    ''' view name is set.
    ''' </summary>
    Friend Sub New(ByVal settings As Exporting.Model.TaskSettings)
        _taskSettings = settings
        InitializeComponent()
    End Sub


    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is offered on this page in every state.
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered either on the last page, where the navigator reports no next view,
            ' or when the parent form's wizard object is not new. In the second case an existing
            ' task can be finished from here without visiting later pages.
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm())
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when the navigator names a following view.
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' False means moving back does not run DoesPageContainValidData, so a half-filled page
            ' can be left backwards without an error message.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Fills the page from the task settings. The first call loads names, category and schedule,
    ''' and later calls only refresh the category list, the run-as text and the connect layout. Load
    ''' calls it after LoadProfiles, so the profile lists already hold their entries when
    ''' InvalidateConnectBoxes selects a profile.
    ''' </summary>
    Public Sub UpdateView()

        ' For upgrade tasks that are neither QuickMove nor QuickCopy and whose retry option is NA,
        ' running later or on a schedule is not offered. Nothing in this class turns the two
        ' option buttons back on afterwards.
        If (_taskSettings.TaskType.Contains(TaskTypes.Upgrade)) Then
            If Not (_taskSettings.TaskType.Contains(TaskTypes.QuickMove) Or _taskSettings.TaskType.Contains(TaskTypes.QuickCopy)) Then
                If _taskSettings.retry.option = Exporting.Model.RetrySettings.retry.NA Then
                    optRunLater.Enabled = False
                    optCreateSchedule.Enabled = False
                    ScheduleSettingsBox.Enabled = False
                End If
            End If
        End If

        ' This rebuilds the category list on every call, keeping its selection. The selection is
        ' taken from the settings on the first load below.
        Dim selectedCategoryName As String = Nothing
        ' The name must be read here, because DeserializeActiveGroups clears the items and the old
        ' selection is lost with them. With no selection the name stays Nothing, and the string
        ' overload of SetCategoryColor then leaves BlankSet's choice in place.
        If cbColor.SelectedItem IsNot Nothing Then
            selectedCategoryName = DirectCast(cbColor.SelectedItem, ColorInfo).Name
        End If
        DeserializeActiveGroups()
        SetCategoryColor(selectedCategoryName)
        ' Everything inside this block runs only on the first call. _isPartialLoad is set at the
        ' end of the block, so later calls, such as a return to this page, do not overwrite what
        ' the user typed.
        If Not _isPartialLoad Then
            ' The navigator's ITaskContext holds the settings object shared by all wizard pages,
            ' so the page is rebound to it before anything is read.
            _taskSettings = (DirectCast(Navigator, ITaskContext)).TaskSettings
            SetCategoryColor(_taskSettings)
            ' Defaults must come first. InitializeScheduleSettings below overlays only what the
            ' stored trigger supplies, so for a task with no trigger the default schedule controls
            ' remain. Setting the controls fires their change handlers, which set IsDirty.
            InitializeDefaultScheduleSettings()
            ' An existing task keeps its name. The box becomes read-only, and
            ' DoesPageContainValidData then skips the length, reserved-name, character and
            ' duplicate checks for it.
            If _taskSettings.TaskName <> String.Empty Then
                txtExportTaskName.Text = _taskSettings.TaskName
                _originalTaskName = _taskSettings.TaskName
                txtExportTaskName.ReadOnly = True
            Else
                txtExportTaskName.Text = ""
                _originalTaskName = ""
            End If
            InitializeScheduleSettings()
            ' If scheduling is enabled in the settings but ScheduleSettings reports no task under
            ' its ScheduleTaskName, the page is marked dirty. The next Update then writes the
            ' schedule settings again.
            If (Not _taskSettings.ScheduleSettings.IsTaskExists(_taskSettings.ScheduleSettings.ScheduleTaskName) AndAlso _taskSettings.ScheduleSettings.EnableSchedule) Then
                IsDirty = True
            End If
            _isPartialLoad = True
        End If
        ' EnableRunAsLabel and InvalidateConnectBoxes run on every call, so the run-as text and
        ' the credential layout follow the current settings each time the page is shown.
        EnableRunAsLabel()
        InvalidateConnectBoxes()
    End Sub

    ''' <summary>
    ''' Rebuilds the category combo box from the dictionary returned by
    ''' CategoryManager.DeserializeGroups. The key becomes the title and the value is parsed as a
    ''' color string by ColorConverter. An entry whose color cannot be parsed is logged and skipped
    ''' while the others still load. If reading the dictionary itself fails, the error is logged and
    ''' BlankSet is not reached, so the list stays empty.
    ''' </summary>
    Private Sub DeserializeActiveGroups()
        Try
            Me.cbColor.Items.Clear()
            Dim Groups As Dictionary(Of String, String) = Pelvera.Dockit.AllList.CategoryManager.DeserializeGroups
            For Each grp As KeyValuePair(Of String, String) In Groups
                Try
                    Dim c As New System.Drawing.Color
                    c = New System.Drawing.ColorConverter().ConvertFromString(grp.Value)
                    Dim Title As String = grp.Key
                    Me.cbColor.Items.Add(New ColorInfo(c, Title))
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.ProcessGroup, ex.Message)
                End Try
            Next
            BlankSet()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.DeserializeGroups, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the list holds a white entry named TextConstants.Blank. The entry is added and
    ''' selected only when it is missing. If the loaded groups already contain a Blank title,
    ''' nothing is added and the selection is left as it was. After the Clear in
    ''' DeserializeActiveGroups that means no item is selected.
    ''' </summary>
    Private Sub BlankSet()
        Dim gi As ColorInfo = New ColorInfo(Color.White, TextConstants.Blank)
        Dim empty_category As Boolean = False
        For Each o As Object In Me.cbColor.Items
            Try
                If (DirectCast(o, ColorInfo).Name = TextConstants.Blank) Then
                    empty_category = True
                    Exit For
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.BlankSet, ex.Message)
            End Try
        Next
        ' Example: three groups load and none is named Blank. The white entry is then appended as
        ' the fourth item and becomes the selection.
        If Not empty_category Then
            Me.cbColor.Items.Add(gi)
            Me.cbColor.SelectedItem = gi
        End If
    End Sub

    ''' <summary>
    ''' Selects the combo entry whose name equals the task's Category. A null settings object
    ''' changes nothing. An empty or unmatched category falls back to BlankSet, and because
    ''' DeserializeActiveGroups has usually added the Blank entry already, that fallback then keeps
    ''' the current selection.
    ''' </summary>
    Private Sub SetCategoryColor(ByVal tasksettings As Exporting.Model.TaskSettings)
        If Not tasksettings Is Nothing Then
            If (Not String.IsNullOrEmpty(tasksettings.Category)) Then
                Dim category_found As Boolean = False
                For Each o As Object In Me.cbColor.Items
                    Try
                        ' The comparison is an exact, case-sensitive string match against the
                        ' ColorInfo name. An item that is not a ColorInfo throws on the cast, is
                        ' logged, and the search moves on to the next item.
                        If (DirectCast(o, ColorInfo).Name = tasksettings.Category) Then
                            category_found = True
                            Me.cbColor.SelectedItem = o
                            Exit For
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.SetCategoryColor, ex.Message)
                    End Try
                Next
                If Not category_found Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the TaskSettings overload but takes a category name directly. It is used to
    ''' restore a selection after the list is rebuilt. Nothing returns at once, and an empty or
    ''' unknown name falls back to BlankSet.
    ''' </summary>
    Private Sub SetCategoryColor(ByVal CategoryName As String)
        If Not CategoryName Is Nothing Then
            If (Not String.IsNullOrEmpty(CategoryName)) Then
                Dim category_found As Boolean = False
                For Each o As Object In Me.cbColor.Items
                    Try
                        If (DirectCast(o, ColorInfo).Name = CategoryName) Then
                            category_found = True
                            Me.cbColor.SelectedItem = o
                            Exit For
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.SetCategoryColor2, ex.Message)
                    End Try
                Next
                If Not category_found Then
                    BlankSet()
                End If
            Else
                BlankSet()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure. Each failure shows an exclamation
    ''' message and returns False, which the wizard receives through Validate.
    ''' </summary>
    Public Function DoesPageContainValidData() As Boolean

        Dim _TaskManagerBase As New TaskManagerBase
        Dim title As String = TaskManagerBase.LocalText.NewTask
        ' The page is marked dirty before any check runs, so a page that passes always has its
        ' connect, schedule and category data written by the next Update.
        IsDirty = True
        ' A blank or whitespace-only name is rejected even when the box is read-only.
        If txtExportTaskName.Text.Trim.Length = 0 Then
            MessageBox.Show(ErrorMessages.TaskNameError, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The checks in this block apply only to a name the user can edit, that is, a new task.
        If Not txtExportTaskName.ReadOnly Then
            ' The limit counts trimmed characters. A 101-character name fails, and a 100-character
            ' name with surrounding spaces passes.
            If txtExportTaskName.Text.Trim.Length > 100 Then
                MessageBox.Show(ErrorMessages.TaskNameLengthLimt, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' The two reserved names are rejected when they match exactly. The next check also
            ' rejects any name that merely contains TotalTask, for example TotalTask copied onto a
            ' longer name.
            If (txtExportTaskName.Text.Trim = TextConstants.TotalTask Or txtExportTaskName.Text.Trim = TextConstants.AllTask) Then
                MessageBox.Show(ErrorMessages.TaskNameValidity, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If txtExportTaskName.Text.Trim.Contains(TextConstants.TotalTask) Then
                MessageBox.Show(ErrorMessages.TaskNameAccessibility, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' TaskManagerBase.IsValidFileName decides which characters are allowed. On failure the
            ' message is shown with this page as owner, and focus returns to the name box.
            If (Not TaskManagerBase.IsValidFileName(txtExportTaskName.Text.Trim)) Then
                MessageBox.Show(Me, String.Format(TextConstants.InvalidCharsFormat, ErrorMessages.InvalidTaskChars), title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
            ' A name already used by another task is rejected. The message wraps the trimmed name
            ' between two fixed texts.
            If TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim) Then
                MessageBox.Show(ErrorMessages.TaskNameRedundancyStart & txtExportTaskName.Text.Trim & ErrorMessages.TaskNameRedundancyEnd, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtExportTaskName.Select()
                Return False
            End If
        End If
        ' The schedule checks apply only when Create Schedule is chosen. A run-now or run-later
        ' task skips them all.
        If optCreateSchedule.Checked Then
            ' This fails when the one-argument lookup finds no scheduled task with this name but
            ' the lookup with False does find one. The message ending differs for an existing
            ' read-only name and for a new name, and only a new name gets focus back.
            If (Not _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim)) AndAlso _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then
                If txtExportTaskName.ReadOnly Then
                    MessageBox.Show(ErrorMessages.ScheduleTaskNot & txtExportTaskName.Text.Trim & ErrorMessages.ScheduleTaskNotReoccur, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(ErrorMessages.ScheduleTaskNot & txtExportTaskName.Text.Trim & ErrorMessages.ScheduleTaskNotNew, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtExportTaskName.Select()
                End If
                Return False
            End If
            ' A scheduled task needs a run-as account. Whitespace alone counts as empty.
            If txtRunAs.Text.Trim.Length = 0 Then
                MessageBox.Show(ErrorMessages.InvalidUser, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' ValidateWeeklySettings returns 0 only for a weekly schedule with no day ticked. Its
            ' -1 for other schedule types passes this check.
            If ValidateWeeklySettings() = 0 Then
                MessageBox.Show(ErrorMessages.InvalidWeek, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' ValidateMonthlySettings returns 0 only when the chosen day of the month exists in
            ' none of the stored months. Its -1 passes here.
            If ValidateMonthlySettings() = 0 Then
                MessageBox.Show(ErrorMessages.InvalidDate, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' The password dialog opens when the run-as account changed or no schedule password is
            ' stored. After OK it
            ' saves through Update and returns, and Update applies the same in-progress reset that
            ' appears below.
            If txtRunAs.Text.Trim <> _userName Or _taskSettings.ScheduleSettings.UserName <> _userName Or String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password) Then
                ' The dialog is given the task's ScheduleSettings object, and the Using block
                ' disposes it on every path out.
                Using f As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
                    ' Cancelling the dialog fails validation, so the page is not accepted.
                    If f.ShowDialog(CType(Me.FindForm(), IWin32Window)) <> DialogResult.OK Then
                        Return False
                    Else
                        ' IsDirty is set again so that Update takes its dirty branch and writes
                        ' connect, schedule and category data at once. The True result then skips
                        ' the rest of this function.
                        IsDirty = True
                        Update()
                        Return True
                    End If
                End Using
            End If
        End If

        ' For tasks marked MoveInProgress or CopyInProgress, continuing with warnings is switched
        ' off. Update applies the same rule, so it holds whichever of the two runs.
        If (_taskSettings.TaskType.Contains(TaskTypes.MoveInProgress) Or _taskSettings.TaskType.Contains(TaskTypes.CopyInProgress)) Then
            _taskSettings.Metadata.DoesContinueWithWarnings = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies the page into the shared TaskSettings. Name, description and run-now are copied on
    ''' every call. The connect settings, schedule settings and category file are written only while
    ''' IsDirty is set, and the flag is cleared afterwards, so a second Update with no edits in
    ''' between writes nothing more.
    ''' </summary>
    Public Sub Update()

        _taskSettings.TaskName = txtExportTaskName.Text.Trim
        _taskSettings.Description = txtDescription.Text.Trim
        _taskSettings.IsRunRequires = optRunNow.Checked
        If (_taskSettings.TaskType.Contains(TaskTypes.MoveInProgress) Or _taskSettings.TaskType.Contains(TaskTypes.CopyInProgress)) Then
            _taskSettings.Metadata.DoesContinueWithWarnings = False
        End If
        If IsDirty Then
            ' Run-now is also recorded on TaskManagerBase, not only on the task.
            TaskManagerBase.RunTaskNow = optRunNow.Checked
            If (optCreateSchedule.Checked) Then
                _taskSettings.IsScheduleTask = True
            Else
                _taskSettings.IsScheduleTask = False
            End If
            ' Connect settings are saved first and schedule settings second. SaveScheduleSettings
            ' ends by calling SerializeGroups, so the task's category is stored only through this
            ' dirty branch.
            SaveConnectSettings()
            SaveScheduleSettings()
            IsDirty = False
        End If
        _taskSettings.TaskName = txtExportTaskName.Text.Trim
    End Sub

    Private Sub EnableRunAsLabel()
        If (_taskSettings.IsScheduleTask AndAlso _taskSettings.ScheduleSettings.EnableSchedule) Then
            optCreateSchedule.Checked = True
            txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
            _userName = _taskSettings.ScheduleSettings.UserName
        Else
            optRunNow.Checked = True
            txtRunAs.Text = Environment.UserDomainName & "\" & Environment.UserName
            _userName = Environment.UserDomainName & "\" & Environment.UserName
        End If
        ' The run-as box is locked whenever stored credentials are required; see
        ' CurrentLoginUserRequirement.
        txtRunAs.ReadOnly = CurrentLoginUserRequirement
    End Sub

    ''' <summary>
    ''' Turns the per-site profile panel of the both-sites layout on or off. The run-as text is then
    ''' rechecked, because the stored-profile choice may force the current account.
    ''' </summary>
    Private Sub EnableSourceAndDestinationProfileControls(ByVal enabled As Boolean)
        UserProfileForSharePointBothPanel.Enabled = enabled
        InvalidateRunAsText()
    End Sub

    ''' <summary>
    ''' The warning picture is shown only when the profile controls are enabled and
    ''' InvalidateConnectBoxes has left a non-blank Tag on it, which it does when the stored profile
    ''' was not found.
    ''' </summary>
    Private Sub EnableProfileControls(ByVal enabled As Boolean)
        ProfileList.Enabled = enabled
        ProfilePictureBox.Visible = If(String.IsNullOrWhiteSpace(ProfilePictureBox.Tag), False, enabled)
        ManageProfileButton.Enabled = enabled
        InvalidateRunAsText()
    End Sub

    ''' <summary>
    ''' The connect layouts the page can show. The choice comes from comparing the source and
    ''' destination STS providers.
    ''' </summary>
    Private Enum MigrationAuthenticationProvidersType As Integer
        [Default] = 0
        Federated = 1
        Mixed = 2
    End Enum

    ''' <summary>
    ''' Both sites on the Federated provider give Federated. Both on the same non-federated provider
    ''' give Default, and any two different providers give Mixed. For example, a federated source
    ''' with a non-federated destination gives Mixed. The value is reset to Default first, so an
    ''' exception while reading the sites leaves Default.
    ''' </summary>
    Private Sub EvaluateMigrationProviderType()
        Try
            _migrationProviderType = MigrationAuthenticationProvidersType.[Default]

            Dim sourceStsProvider As [StsProvider] = _taskSettings.SourceSite.Provider
            Dim destinationStsProvider As [StsProvider] = _taskSettings.DestinationSite.Provider


            If sourceStsProvider = destinationStsProvider Then
                If sourceStsProvider = StsProvider.Federated Then
                    _migrationProviderType = MigrationAuthenticationProvidersType.Federated
                Else
                    _migrationProviderType = MigrationAuthenticationProvidersType.[Default]
                End If
            Else
                ' Mixed
                _migrationProviderType = MigrationAuthenticationProvidersType.Mixed
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.EvaluateMigrationProvider, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Set by EvaluateMigrationProviderType during InvalidateConnectBoxes and read by
    ''' SaveConnectSettings. Saving therefore follows whatever layout was last shown.
    ''' </summary>
    Private _migrationProviderType As MigrationAuthenticationProvidersType = MigrationAuthenticationProvidersType.[Default]
    ''' <summary>
    ''' Re-evaluates the provider type and shows the matching group box: the both-sites box for
    ''' Default, the Office 365 box for Federated, or both single boxes for Mixed. It then sets the
    ''' credential options and profile selections from the settings. Any exception is logged and may
    ''' leave the layout partly applied.
    ''' </summary>
    Private Sub InvalidateConnectBoxes()

        Try
            EvaluateMigrationProviderType()
            Select Case _migrationProviderType
                Case MigrationAuthenticationProvidersType.[Default]
                    ConnectToOffice365Box.Visible = False
                    ConnectToSharePointBox.Visible = False
                    ConnectToSharePointBothBox.Visible = True
                    ' If either site uses the logged-on user, the prompt option is chosen for
                    ' both, and both warning pictures are hidden and their tags cleared.
                    If (_taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True OrElse _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True) Then
                        PromptMeForUserContextOption.Checked = True
                        SourceProfilePictureBox.Visible = False
                        SourceProfilePictureBox.Tag = String.Empty
                        DestinationProfilePictureBox.Visible = False
                        DestinationProfilePictureBox.Tag = String.Empty
                    Else
                        UseStoredProfilesOption.Checked = True
                        'Source
                        If ProfileManagerBase.IsProfileExists(_taskSettings.SourceSite.UserContextName) Then
                            SourceProfilePictureBox.Visible = False
                            SourceProfilePictureBox.Tag = String.Empty
                            FindAndSelectProfile(SourceProfileList, _taskSettings.SourceSite.UserContextName)
                        Else
                            SourceProfilePictureBox.Visible = True
                            SourceProfilePictureBox.Tag = ResourceImages.WarningIcon
                            TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Warning
                            TaskSettingsToolTip.ToolTipTitle = ToolTipConstants.Warning
                            TaskSettingsToolTip.SetToolTip(SourceProfilePictureBox, TextConstants.UserContextNameAvail & _taskSettings.SourceSite.UserContextName & TextConstants.UserContextNameNotAvail)
                            SourceProfileList.SelectedIndex = -1
                            FindAndSelectProfile(SourceProfileList, _taskSettings.SourceSite.UserContextName)
                        End If
                        'Destination
                        If ProfileManagerBase.IsProfileExists(_taskSettings.DestinationSite.UserContextName) Then
                            DestinationProfilePictureBox.Visible = False
                            DestinationProfilePictureBox.Tag = String.Empty
                            FindAndSelectProfile(DestinationProfileList, _taskSettings.DestinationSite.UserContextName)
                        Else
                            DestinationProfilePictureBox.Visible = True
                            DestinationProfilePictureBox.Tag = ResourceImages.WarningIcon
                            TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Warning
                            TaskSettingsToolTip.ToolTipTitle = ToolTipConstants.Warning
                            TaskSettingsToolTip.SetToolTip(DestinationProfilePictureBox, TextConstants.UserContextNameAvail & _taskSettings.DestinationSite.UserContextName & TextConstants.UserContextNameNotAvail)
                            DestinationProfileList.SelectedIndex = -1
                            FindAndSelectProfile(DestinationProfileList, _taskSettings.DestinationSite.UserContextName)
                        End If
                    End If
                    Exit Select

                ' When both sites are federated, this page offers no profile choice.
                ' SaveConnectSettings always stores the logged-on user for both sites in this
                ' case.
                Case MigrationAuthenticationProvidersType.Federated
                    ConnectToOffice365Box.Visible = True
                    ConnectToSharePointBox.Visible = False
                    ConnectToSharePointBothBox.Visible = False
                    UsePersistentWebSsoOption.Text = LocalText.UsePersistantWebSsoOption1
                    ConnectToOffice365Box.Text = TextConstants.ConnectToOffice365
                    Exit Select

                ' Exactly one site is federated here. The Office 365 box serves that site, and the
                ' SharePoint box with its profile list serves the other site.
                Case MigrationAuthenticationProvidersType.Mixed
                    ConnectToOffice365Box.Visible = True
                    ConnectToSharePointBox.Visible = True
                    ConnectToSharePointBothBox.Visible = False
                    ' Only the child order of ConnectPanel is changed. With a federated source,
                    ' the Office 365 box is sent to the back when it comes before the SharePoint
                    ' box. With a federated destination, the SharePoint box is sent to the back
                    ' when it comes after the Office 365 box.
                    Dim indexConnectToOffice365Box As Integer = ConnectPanel.Controls.GetChildIndex(ConnectToOffice365Box)
                    Dim indexConnectToSharePointBox As Integer = ConnectPanel.Controls.GetChildIndex(ConnectToSharePointBox)
                    Dim userProfileName As String = String.Empty
                    If _taskSettings.SourceSite.Provider = StsProvider.Federated Then
                        If indexConnectToOffice365Box < indexConnectToSharePointBox Then
                            ConnectToOffice365Box.SendToBack()
                        End If
                        UsePersistentWebSsoOption.Text = LocalText.UsePersistantWebSsoOption1
                        ' The profile name is taken from the non-federated destination. It is
                        ' empty when that site uses the logged-on user.
                        userProfileName = DirectCast(IIf(_taskSettings.DestinationSite.UseCurrentlyLoggedOnUser, String.Empty, _taskSettings.DestinationSite.UserContextName), String)
                        ConnectToOffice365Box.Text = TextConstants.Source365
                        ConnectToSharePointBox.Text = TextConstants.Destination2010
                    ElseIf _taskSettings.DestinationSite.Provider = StsProvider.Federated Then
                        If indexConnectToOffice365Box > indexConnectToSharePointBox Then
                            ConnectToSharePointBox.SendToBack()
                        End If
                        UsePersistentWebSsoOption.Text = LocalText.UsePersistantWebSsoOption1
                        ' This mirrors the federated-source branch: the profile comes from the
                        ' non-federated source.
                        userProfileName = DirectCast(IIf(_taskSettings.SourceSite.UseCurrentlyLoggedOnUser, String.Empty, _taskSettings.SourceSite.UserContextName), String)
                        ConnectToOffice365Box.Text = TextConstants.Destination365
                        ConnectToSharePointBox.Text = TextConstants.Source2010
                    End If

                    ' The profile name has three outcomes: blank chooses the logged-on user, a
                    ' known profile is selected, and an unknown profile shows a warning with no
                    ' selection. If the providers differ but neither is Federated, neither branch
                    ' above runs, the name stays empty and the logged-on user is chosen.
                    If String.IsNullOrWhiteSpace(userProfileName) Then
                        UseCurrentUserContextOption.Checked = True
                        ProfilePictureBox.Visible = False
                        ProfilePictureBox.Tag = String.Empty
                    ElseIf ProfileManagerBase.IsProfileExists(userProfileName) Then
                        UseStoredProfileOption.Checked = True
                        ProfilePictureBox.Visible = False
                        ProfilePictureBox.Tag = String.Empty
                        FindAndSelectProfile(ProfileList, userProfileName)
                    Else
                        UseStoredProfileOption.Checked = True
                        ProfilePictureBox.Visible = True
                        ProfilePictureBox.Tag = ResourceImages.WarningIcon
                        TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Warning
                        TaskSettingsToolTip.ToolTipTitle = ToolTipConstants.Warning
                        TaskSettingsToolTip.SetToolTip(ProfilePictureBox, TextConstants.UserContextNameAvail & userProfileName & TextConstants.UserContextNameNotAvail)
                        ProfileList.SelectedIndex = -1
                        FindAndSelectProfile(ProfileList, userProfileName)
                    End If
                    Exit Select
            End Select
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.InvalidateConnectBoxes, ex.Message)
        End Try
    End Sub

    Private Sub SaveConnectSettings()

        Try
            Select Case _migrationProviderType
                Case MigrationAuthenticationProvidersType.[Default]
                    If PromptMeForUserContextOption.Checked Then
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                        _taskSettings.SourceSite.SaveCredential = False
                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                        _taskSettings.DestinationSite.SaveCredential = False
                    Else
                        ' The list's Text is stored as the profile name. If nothing is selected,
                        ' that may be an empty string.
                        Dim selectedSourceProfile As String = SourceProfileList.Text
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                        _taskSettings.SourceSite.UserContextName = selectedSourceProfile
                        _taskSettings.SourceSite.SaveCredential = True

                        Dim selectedDestinationProfile As String = DestinationProfileList.Text
                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                        _taskSettings.DestinationSite.UserContextName = selectedDestinationProfile
                        _taskSettings.DestinationSite.SaveCredential = True
                    End If
                    Exit Select

                ' Both sites federated: the logged-on user is stored for both sites, whatever the
                ' controls show.
                Case MigrationAuthenticationProvidersType.Federated

                    _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                    _taskSettings.SourceSite.SaveCredential = False

                    _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                    _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                    _taskSettings.DestinationSite.SaveCredential = False

                    Exit Select

                Case MigrationAuthenticationProvidersType.Mixed

                    ' The federated site always gets the logged-on user, and only the other site
                    ' follows the option buttons. If neither option is checked, the other site
                    ' keeps its previous values. If neither site is federated, nothing is written
                    ' in the Mixed case.
                    If _taskSettings.SourceSite.Provider = StsProvider.Federated Then
                        _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                        _taskSettings.SourceSite.SaveCredential = False

                        If UseCurrentUserContextOption.Checked Then
                            _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                            _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                            _taskSettings.DestinationSite.SaveCredential = False
                        ElseIf UseStoredProfileOption.Checked Then
                            _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                            _taskSettings.DestinationSite.UserContextName = ProfileList.Text
                            _taskSettings.DestinationSite.SaveCredential = True

                            Dim selectedProfile As String = ProfileList.Text
                        End If
                    ElseIf _taskSettings.DestinationSite.Provider = StsProvider.Federated Then

                        _taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                        _taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                        _taskSettings.DestinationSite.SaveCredential = False

                        If UseCurrentUserContextOption.Checked Then
                            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                            _taskSettings.SourceSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                            _taskSettings.SourceSite.SaveCredential = False
                        ElseIf UseStoredProfileOption.Checked Then
                            _taskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                            _taskSettings.SourceSite.UserContextName = ProfileList.Text
                            _taskSettings.SourceSite.SaveCredential = True

                            Dim selectedProfile As String = ProfileList.Text
                        End If
                    End If
                    Exit Select

            End Select
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.SaveConnectSettings, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records the task under its category in the category XML file. The task's element is first
    ''' removed from the first group that holds it, and a new one is then appended under the group
    ''' whose Title equals the selected category. Example: groups A and B exist, the task sits in B,
    ''' and A is selected. The element is removed from B at index 1 and appended to A at index 0. If
    ''' no group has the selected title, such as Blank, the task ends up in no group.
    ''' </summary>
    Private Sub SerializeGroups()

        If (Me.cbColor.Items.Count > 0) Then
            Try
                Dim info As ColorInfo = Me.cbColor.SelectedItem
                ' The task's Category is assigned only here, so it changes only when a dirty
                ' Update runs.
                _taskSettings.Category = info.Name
                Dim filePath As String = Pelvera.DMS.TaskManager.CategoryFilePath
                ' A missing file is first created with an empty root element so that Load can
                ' parse it.
                If Not File.Exists(filePath) Then
                    CreateFile(filePath)
                End If
                Dim document As XmlDocument = New XmlDocument()
                document.Load(filePath)
                Dim deleteNodes As XmlNodeList = document.GetElementsByTagName(FileConstants.Group)
                If Not deleteNodes Is Nothing Then
                    Dim deleteNode As XmlNode = Nothing
                    Dim found As Boolean = False
                    Dim dNodeIndex As Integer = 0
                    ' The search matches each group's child elements by exact inner text against
                    ' the task name and stops at the first match.
                    For Each node As XmlElement In deleteNodes
                        For Each childNode As XmlElement In node.ChildNodes
                            If childNode.InnerText = _taskSettings.TaskName Then
                                deleteNode = childNode
                                found = True
                                Exit For
                            End If
                        Next
                        If found Then
                            ' The index counts groups in the order GetElementsByTagName returns
                            ' them. It is used to find the same group again in the list taken from
                            ' the root element.
                            document.DocumentElement.GetElementsByTagName(FileConstants.Group)(dNodeIndex).RemoveChild(deleteNode)
                            Exit For
                        End If
                        dNodeIndex = dNodeIndex + 1
                    Next
                End If
                If Not deleteNodes Is Nothing Then
                    Dim index As Integer = 0
                    For Each node As XmlElement In deleteNodes
                        ' If a group has no Title attribute, Attributes returns Nothing and the
                        ' call throws. The exception is logged, and the file is left unsaved,
                        ' without either edit.
                        If node.Attributes(FileConstants.Title).Value = _taskSettings.Category Then
                            ' The navigator's AppendChild returns a writer that adds a new child
                            ' under the group. The element is committed when the writer is closed.
                            Dim writer As System.Xml.XmlWriter = document.DocumentElement.GetElementsByTagName(FileConstants.Group)(index).CreateNavigator.AppendChild
                            writer.WriteElementString(FileConstants.Task, _taskSettings.TaskName)
                            writer.Flush()
                            writer.Close()
                            Exit For
                        End If
                        index = index + 1
                    Next
                End If
                ' The file is written once, after both the removal and the append.
                document.Save(filePath)

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.SerializeGroups, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes an XML declaration and an empty root element. XmlTextWriter with no encoding writes
    ''' UTF-8, and closing the writer also closes the file stream.
    ''' </summary>
    Private Sub CreateFile(filePath As String)
        Dim stream As FileStream = File.Create(filePath)
        Dim writer As XmlTextWriter = New XmlTextWriter(stream, Nothing)
        writer.WriteStartDocument()
        writer.WriteStartElement(FileConstants.Exist_Categories)
        writer.WriteEndElement()   'Empty subtnode
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()
    End Sub

    ''' <summary>
    ''' Rebinds the page to the settings object shared through the navigator's ITaskContext,
    ''' replacing the one given to the constructor.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        _taskSettings = (DirectCast(Navigator, ITaskContext)).TaskSettings
    End Sub

    ''' <summary>
    ''' Profiles are loaded before UpdateView because InvalidateConnectBoxes selects entries in
    ''' those lists. The description is copied on every Load.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        LoadProfiles()
        UpdateView()
        Me.txtDescription.Text = _taskSettings.Description
    End Sub

    ''' <summary>
    ''' The wizard's validation is exactly the page check, including its message boxes and the
    ''' password dialog.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Return DoesPageContainValidData()
    End Function

    ''' <summary>
    ''' Saving from this page marks the task as upgraded before Update copies the controls into it.
    ''' </summary>
    Public Overrides Sub Save()
        _taskSettings.IsUpgradedTask = True
        Update()
        MyBase.Save()
    End Sub

    ''' <summary>
    ''' Text set by code during UpdateView also fires this, so loading the name marks the page
    ''' dirty.
    ''' </summary>
    Private Sub txtExportTaskName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Switching schedule type changes which group box is shown and marks the page dirty.
    ''' </summary>
    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' This handles all three run options. In a radio group, CheckedChanged fires for the button
    ''' being cleared as well as the one being checked, so one switch runs this twice. With a
    ''' schedule chosen, the logged-on-user options get their scheduled caption, the run-as text is
    ''' rechecked, and the run-as text is copied into ScheduleSettings.UserName.
    ''' </summary>
    Private Sub chkEnableSchedule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRunNow.CheckedChanged, optCreateSchedule.CheckedChanged, optRunLater.CheckedChanged
        Dim enableSchedule As Boolean = optCreateSchedule.Checked
        IsDirty = True
        If enableSchedule Then
            Me.UseCurrentUserContextOption.Text = ResourceText.UseLoggedInUser
            Me.PromptMeForUserContextOption.Text = ResourceText.UseLoggedInUser
            InvalidateRunAsText()
        Else
            Me.UseCurrentUserContextOption.Text = ResourceText.UseLoggedInUserOffline
            Me.PromptMeForUserContextOption.Text = ResourceText.UseLoggedInUserOffline
        End If
        ScheduleSettingsBox.Enabled = enableSchedule
        ScheduleSettingsPanel.Enabled = enableSchedule
        If enableSchedule = True Then
            InvalidateScheduleSettings()
        End If
        If (enableSchedule) Then
            _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
        End If
    End Sub

    ''' <summary>
    ''' The dialog edits the task's ScheduleSettings. Only OK marks the page dirty, and the dialog
    ''' is disposed either way.
    ''' </summary>
    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        Dim f As SchedulePasswordDialog = New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
        If f.ShowDialog(CType(Me.FindForm(), IWin32Window)) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
        End If
        f.Dispose()
    End Sub

    ''' <summary>
    ''' DoDataExchange is called with True before the dialog opens and with False only after OK. The
    ''' description is then rebuilt from the updated settings.
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim scheduleOptions As Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog = New Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog(_taskSettings.ScheduleSettings)
        scheduleOptions.DoDataExchange(True)
        If scheduleOptions.ShowDialog(CType(Me.FindForm(), IWin32Window)) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            scheduleOptions.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        scheduleOptions.Dispose()
        scheduleOptions = Nothing
    End Sub

    ''' <summary>
    ''' This follows the same exchange pattern as the advanced dialog. The months chosen here feed
    ''' the monthly description and ValidateMonthlySettings.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Dim selectMonths As ScheduleMonthOptionsDialog = New ScheduleMonthOptionsDialog(_taskSettings.ScheduleSettings)
        selectMonths.DoDataExchange(True)
        If selectMonths.ShowDialog(CType(Me.FindForm(), IWin32Window)) = DialogResult.OK Then
            IsDirty = True
            selectMonths.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        selectMonths.Dispose()
        selectMonths = Nothing
    End Sub

    ''' <summary>
    ''' Each weekday box marks the page dirty and refreshes the description.
    ''' </summary>
    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTue.CheckedChanged, chkThu.CheckedChanged, chkSun.CheckedChanged, chkSat.CheckedChanged, chkMon.CheckedChanged, chkFri.CheckedChanged, chkWed.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' A change to any of the four numeric boxes marks the page dirty and refreshes the
    ''' description.
    ''' </summary>
    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDay.ValueChanged, nudWeek.ValueChanged, nudMonthDay.ValueChanged, nudIdle.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' The sender is used late-bound. Once the box's text equals its maximum, further digit keys
    ''' are swallowed. For example, with a maximum of 31 and the text 31, typing 5 is ignored.
    ''' </summary>
    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudDay.KeyPress, nudWeek.KeyPress, nudMonthDay.KeyPress, nudIdle.KeyPress
        IsDirty = True
        If ((sender.Maximum.ToString = sender.Text) And Char.IsNumber(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Start-time edits refresh the description, which shows the picker's current time.
    ''' </summary>
    Private Sub dtpStartTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Key releases are handled as well, so the description can refresh while the user is typing in
    ''' the time picker.
    ''' </summary>
    Private Sub dtpStartTime_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Changing the week part or the day of the week updates the monthly description.
    ''' </summary>
    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWeekPart.SelectedIndexChanged, cmbDayOfWeek.SelectedIndexChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Switching between day-of-month and week-part mode enables the matching monthly controls.
    ''' </summary>
    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDay.CheckedChanged, optWeekPart.CheckedChanged
        IsDirty = True
        InvalidateScheduleTaskMonthly()
    End Sub

    ''' <summary>
    ''' Resets the schedule to defaults: one action that starts the run-task program in the startup
    ''' folder with the quoted task name, for example "My Task" kept as a single argument, and no
    ''' schedule option chosen. The start time is five minutes (300 seconds) ahead, daily and weekly
    ''' intervals are 1, only Monday is ticked, monthly mode uses day 1, and the idle wait is 10.
    ''' </summary>
    Private Sub InitializeDefaultScheduleSettings()
        Dim taskList As List(Of PelveraTaskScheduler.ScheduleTaskAction) = New List(Of PelveraTaskScheduler.ScheduleTaskAction)()
        Dim taskScheduleAction As PelveraTaskScheduler.ScheduleTaskAction = New PelveraTaskScheduler.ScheduleTaskAction()
        taskScheduleAction.ScheduleTaskRunnerArguments = """" & _taskSettings.TaskName & """"
        taskScheduleAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\" & Constants.GetXPlicaRunTaskName
        taskList.Add(taskScheduleAction)
        _taskSettings.ScheduleSettings.Actions = taskList
        optCreateSchedule.Checked = False
        txtRunAs.Text = Environment.UserDomainName & "\" & Environment.UserName
        _userName = Environment.UserDomainName & "\" & Environment.UserName
        ' Selecting index 0 shows the daily group through cmbScheduledTask_SelectedIndexChanged
        ' when the index actually changes.
        cmbScheduledTask.SelectedIndex = 0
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
        dtpOnce.Value = Now
        nudIdle.Value = 10
    End Sub

    ''' <summary>
    ''' Builds the schedule label from the first stored trigger combined with the live controls.
    ''' With no triggers the label is cleared. The combo's text chooses the branch, so the item
    ''' texts must equal the LocalText schedule names.
    ''' </summary>
    Private Sub DisplayScheduleDescription()
        Try
            Dim result As String = ""
            Dim t As PelveraTaskScheduler.ScheduleTrigger
            If (Not _taskSettings.ScheduleSettings.Triggers Is Nothing) AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                t = _taskSettings.ScheduleSettings.Triggers(0)
                ' Indexes below 4 are daily, weekly, monthly and once, which carry a start time. A
                ' repeated trigger shows its interval and duration in hours when they divide by
                ' 60, otherwise in minutes. For example, 120 gives 2 hours and 90 gives 90
                ' minutes.
                If cmbScheduledTask.SelectedIndex < 4 Then
                    If t.IsRepeated = True Then
                        result = LocalText.Task
                        If (t.RepeatCount Mod 60 = 0) Then
                            result = result & (t.RepeatCount / 60) & LocalText.hourstask
                        Else
                            result = result & t.RepeatCount & LocalText.minutestask
                        End If
                        result = result & LocalText.every
                        result = result & dtpStartTime.Value.ToShortTimeString & LocalText.ending
                        If (t.RepeatDuration Mod 60 = 0) Then
                            result = result & (t.RepeatDuration / 60) & LocalText.hourstask
                        Else
                            result = result & t.RepeatDuration & LocalText.minutestask
                        End If
                    Else
                        result = LocalText.TaskAt
                        result = result & dtpStartTime.Value.ToString(ConstantDateFormats.EngShortDateSpace)
                    End If
                End If
                Dim SelectedWeekDays As String
                Select Case cmbScheduledTask.Text
                    Case LocalText.IDailyRunSchedule
                        result = result + LocalText.daily
                        If Val(nudDay.Value) = 1 Then
                            result = result + LocalText.every_day
                        Else
                            result = result + Val(nudDay.Value).ToString & LocalText.days
                        End If
                        Exit Select
                    Case LocalText.IWeeklyRunSchedule
                        SelectedWeekDays = String.Empty
                        ' The weekday list is built Sunday first from the checkbox captions,
                        ' joined by LocalText.Withspace. Ticking Monday and Wednesday gives the
                        ' Mon caption, the separator, then the Wed caption.
                        SelectedWeekDays = DirectCast(IIf(chkSun.Checked, chkSun.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkMon.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkMon.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkTue.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkTue.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkWed.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkWed.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkThu.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkThu.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkFri.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkFri.Text, String.Empty), String)
                        SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkSat.Checked, IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & chkSat.Text, String.Empty), String)
                        ' With no day ticked, the weekly part is left out and only the time prefix
                        ' remains.
                        If SelectedWeekDays = "" Then Exit Select
                        result = result & LocalText.daily & SelectedWeekDays & LocalText.ones
                        If Val(nudWeek.Value) = 1 Then
                            result = result + LocalText.every_week
                        Else
                            result = result + Val(nudWeek.Value).ToString & LocalText.weeks
                        End If
                        Exit Select
                    Case LocalText.IMonthlyRunSchedule
                        result = result & LocalText.monthly
                        If optDay.Checked Then
                            result = result & LocalText.day & LocalText.space & Val(nudMonthDay.Value).ToString
                        ElseIf optWeekPart.Checked Then
                            result = result & LocalText.Theresult & LCase(cmbWeekPart.Text) & LocalText.space & cmbDayOfWeek.Text.Substring(0, 3)
                        End If
                        ' The months come from the trigger, not from the controls. A list with
                        ' fewer than 12 parts prints the first three letters of each non-blank
                        ' month in proper case, so "january|march" gives Jan and Mar. Otherwise
                        ' the all-months text is used.
                        SelectedWeekDays = LocalText.allmonths
                        Dim selectedMonths() As String
                        selectedMonths = t.SelectedMonths.Split("|"c)
                        If selectedMonths.Length < 12 Then
                            SelectedWeekDays = String.Empty
                            For Each eachMonth As String In selectedMonths
                                If Not String.IsNullOrWhiteSpace(eachMonth) Then
                                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(SelectedWeekDays <> String.Empty, LocalText.Withspace, String.Empty) & (StrConv(eachMonth.Trim.Substring(0, 3), VbStrConv.ProperCase, 0)), String)
                                End If
                            Next
                        End If
                        result = result & LocalText.ofthe & SelectedWeekDays
                        Exit Select
                    Case LocalText.IOnceScheduleTask
                        result = result + LocalText.monthly + dtpOnce.Value.ToShortDateString
                        Exit Select
                    ' Startup, logon and idle schedules replace the whole text, dropping any time
                    ' prefix built above.
                    Case LocalText.IAtStartupScheduleTask
                        result = LocalText.startsyste
                        Exit Select
                    Case LocalText.IAtLogonScheduleTask
                        result = LocalText.startsuser
                        Exit Select
                    Case LocalText.IOnIdleScheduleTask
                        result = LocalText.whenidle
                        Exit Select
                End Select
                Try
                    ' Start and end dates are added only for daily, weekly and monthly schedules.
                    If cmbScheduledTask.SelectedIndex < 3 Then
                        If (t.StartDateTime.ToString <> "") Then
                            t.StartDateTime.ToString(ConstantDateFormats.EngShortDateSpace)
                            result = result & LocalText.start & t.StartDateTime.ToShortDateString
                        End If
                        ' The end date is shown only when the trigger has one, it is set and not
                        ' the empty constant, and it is not before the start day. For example, a
                        ' start on the 10th with an end on the 9th gives a DateDiff of -1, and the
                        ' end is left out.
                        If t.HasEndDate And t.EndDateTime <> Nothing And t.EndDateTime <> TimeEmptyConstants.DateTimeEmpty AndAlso (DateDiff(DateInterval.Day, t.StartDateTime, t.EndDateTime) >= 0 And t.HasEndDate = True) Then
                            Dim endtime As String = t.EndDateTime.ToString(ConstantDateFormats.EngShortDateSpace)
                            result = result + LocalText.endends + endtime
                        End If
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SupportedModules.CreateAndEditTask, ExceptionMessages.DisplaySchedDesc, LocalText.DisplaySchedDesc, ex.Message)
                End Try
            End If
            lblScheduleDescription.Text = result
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.DisplaySchedDesc, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Day mode enables the day-of-month box and disables both week-part combos with a
    ''' control-colored background. Week-part mode reverses this. The description is refreshed
    ''' first.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()
        Dim enableDay As Boolean = optDay.Checked
        DisplayScheduleDescription()
        nudMonthDay.Enabled = enableDay
        cmbDayOfWeek.Enabled = Not enableDay
        cmbDayOfWeek.BackColor = DirectCast(IIf(enableDay, SystemColors.Control, SystemColors.Window), System.Drawing.Color)
        cmbWeekPart.Enabled = Not enableDay
        cmbWeekPart.BackColor = DirectCast(IIf(enableDay, SystemColors.Control, SystemColors.Window), System.Drawing.Color)
    End Sub

    ''' <summary>
    ''' Shows the group box for the selected schedule type and hides the previous one. Startup and
    ''' logon have no group. The start time and the advanced button apply only to indexes 0 to 3,
    ''' and every control stays disabled unless Create Schedule is checked. Each call also marks the
    ''' page dirty.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim selectTime As Boolean = True
        Me.IsDirty = True
        If Not Me.currentGroup Is Nothing Then
            Me.currentGroup.Visible = False
        End If
        Select Case cmbScheduledTask.SelectedIndex
            Case 0 'Daily
                Me.currentGroup = grpScheduleDaily
                Exit Select
            Case 1 ' Weekly
                Me.currentGroup = grpScheduleWeekly
                Exit Select
            Case 2 'monthly 
                Me.currentGroup = grpScheduleMonthly
                Exit Select
            Case 3 'One Time
                Me.currentGroup = grpScheduleOnce
                Exit Select
            Case 4 'At system start up
                Me.currentGroup = Nothing
                Exit Select
            Case 5 'When i logon
                Me.currentGroup = Nothing
                Exit Select
            Case 6  'When system is idle
                Me.currentGroup = grpScheduleIdle
                Exit Select
        End Select

        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                selectTime = True
            Case 4, 5, 6
                selectTime = False
        End Select
        lblStartTime.Enabled = optCreateSchedule.Checked And selectTime
        dtpStartTime.Enabled = optCreateSchedule.Checked And selectTime
        Me.cmdAdvanced.Enabled = optCreateSchedule.Checked And selectTime
        If Not Me.currentGroup Is Nothing Then
            Me.currentGroup.Visible = True
            Me.currentGroup.BringToFront()
            Me.currentGroup.Enabled = optCreateSchedule.Checked
        End If
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Loads the controls from the first stored trigger. With no trigger the defaults stay.
    ''' Failures are logged, and controls already set keep their values.
    ''' </summary>
    Private Sub InitializeScheduleSettings()
        Try
            optCreateSchedule.Checked = _taskSettings.ScheduleSettings.EnableSchedule
            Dim CanEnabled As Boolean = _taskSettings.ScheduleSettings.EnableSchedule
            Dim OSVersion As Integer = Environment.OSVersion.Version.Major
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                Dim selected_trigger As PelveraTaskScheduler.ScheduleTrigger = _taskSettings.ScheduleSettings.Triggers.FirstOrDefault()
                If selected_trigger IsNot Nothing Then
                    Dim startdate As Object = selected_trigger.StartDateTime
                    ' For a reimported task whose schedule is disabled, the stored trigger object
                    ' itself is switched to a one-time run.
                    If (Not _taskSettings.ScheduleSettings.EnableSchedule) And _taskSettings.IsTaskReimport Then
                        selected_trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IOnceScheduleTask
                    End If
                    txtRunAs.Text = _taskSettings.ScheduleSettings.UserName
                    _userName = _taskSettings.ScheduleSettings.UserName

                    ' Enum values up to 2 map directly to the combo index, and higher values move
                    ' down by one. Value 5 therefore selects index 4, and value 3 lands on the
                    ' same index as value 2.
                    If selected_trigger.ScheduleRunType > 2 Then
                        cmbScheduledTask.SelectedIndex = CType(CType(selected_trigger.ScheduleRunType, Integer) - 1, Integer)
                    Else
                        cmbScheduledTask.SelectedIndex = CType(selected_trigger.ScheduleRunType, Integer)
                    End If

                    dtpStartTime.Value = startdate
                    Select Case selected_trigger.ScheduleRunType
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IDailyRunSchedule
                            nudDay.Value = selected_trigger.DaysInterval
                            Exit Select
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IWeeklyRunSchedule
                            nudWeek.Value = selected_trigger.WeeksInterval
                            ' A day is ticked when its upper-cased checkbox caption appears
                            ' anywhere in the upper-cased stored string.
                            Dim selectedDaysCode As String = selected_trigger.SelectedWeekDays.ToUpper()
                            chkMon.Checked = (selectedDaysCode.IndexOf(chkMon.Text.ToUpper()) > -1)
                            chkTue.Checked = (selectedDaysCode.IndexOf(chkTue.Text.ToUpper()) > -1)
                            chkWed.Checked = (selectedDaysCode.IndexOf(chkWed.Text.ToUpper()) > -1)
                            chkThu.Checked = (selectedDaysCode.IndexOf(chkThu.Text.ToUpper()) > -1)
                            chkFri.Checked = (selectedDaysCode.IndexOf(chkFri.Text.ToUpper()) > -1)
                            chkSat.Checked = (selectedDaysCode.IndexOf(chkSat.Text.ToUpper()) > -1)
                            chkSun.Checked = (selectedDaysCode.IndexOf(chkSun.Text.ToUpper()) > -1)
                            Exit Select
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IMonthlyRunSchedule
                            ' The option is set before InvalidateScheduleTaskMonthly so the
                            ' monthly controls are enabled to match.
                            optDay.Checked = True
                            InvalidateScheduleTaskMonthly()
                            nudMonthDay.Value = selected_trigger.DaysOfMonth
                            Exit Select
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IMonthlyDOWRunSchedule
                            optWeekPart.Checked = True
                            InvalidateScheduleTaskMonthly()
                            ' Separators are removed from the stored texts before they are matched
                            ' against the combos' SelectedValue.
                            Dim selected_week_parts As Object = selected_trigger.SelectedWeekParts.Replace(TextConstants.Seperator, String.Empty)
                            Dim selected_week_days As Object = selected_trigger.SelectedWeekDays.Replace(TextConstants.Seperator, String.Empty)
                            cmbWeekPart.SelectedValue = selected_week_parts
                            cmbDayOfWeek.SelectedValue = selected_week_days
                            Exit Select
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IOnceScheduleTask
                            dtpOnce.Value = startdate
                            Exit Select
                        Case PelveraTaskScheduler.ScheduleTaskRunType.IOnIdleScheduleTask
                            ' The idle interval is stored as a string and converted to Decimal for
                            ' the numeric box.
                            nudIdle.Value = CDec(_taskSettings.ScheduleSettings.IdleInterval)
                            Exit Select
                    End Select
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.InitializeScheduleSettings, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the schedule controls into ScheduleSettings. It rebuilds the single run action, sets
    ''' the enable flag and the user, edits the first trigger in place or creates one, sets the
    ''' start date and time, and finally writes the category file. An exception is logged and skips
    ''' every later step, SerializeGroups included.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Try
            Dim taskList As List(Of PelveraTaskScheduler.ScheduleTaskAction) = New List(Of PelveraTaskScheduler.ScheduleTaskAction)()
            Dim taskScheduleAction As PelveraTaskScheduler.ScheduleTaskAction = New PelveraTaskScheduler.ScheduleTaskAction()
            taskScheduleAction.ScheduleTaskRunnerArguments = """" & _taskSettings.TaskName & """"
            taskScheduleAction.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & "\" & Constants.GetXPlicaRunTaskName
            taskList.Add(taskScheduleAction)

            _taskSettings.ScheduleSettings.Actions = taskList

            _taskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked

            ' A blank run-as box keeps the previously stored user.
            If txtRunAs.Text <> "" Then
                _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
            End If

            Dim triggerList As List(Of PelveraTaskScheduler.ScheduleTrigger) = New List(Of PelveraTaskScheduler.ScheduleTrigger)()
            Dim trigger As PelveraTaskScheduler.ScheduleTrigger = New PelveraTaskScheduler.ScheduleTrigger()

            If (Not _taskSettings.ScheduleSettings.Triggers Is Nothing) AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                trigger = _taskSettings.ScheduleSettings.Triggers(0)
            End If
            ' The trigger's own flag is always set to True. Whether the schedule is active is
            ' carried by ScheduleSettings.EnableSchedule above.
            trigger.EnableSchedule = True

            Select Case cmbScheduledTask.Text
                Case LocalText.IDailyRunSchedule
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IDailyRunSchedule
                    trigger.DaysInterval = Val(nudDay.Value)
                    Exit Select
                Case LocalText.IWeeklyRunSchedule
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IWeeklyRunSchedule
                    trigger.WeeksInterval = Convert.ToInt32(nudWeek.Value)
                    Dim SelectedWeekDays As String = String.Empty
                    ' Days are stored Sunday first, joined by TextConstants.Seperator and
                    ' upper-cased. Ticking Monday and Friday gives the upper-cased mon text, the
                    ' separator, then the fri text.
                    SelectedWeekDays = DirectCast(IIf(chkSun.Checked, LocalText.sun, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkMon.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.mon, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkTue.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.tue, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkWed.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.wed, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkThu.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.thu, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkFri.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.fri, String.Empty), String)
                    SelectedWeekDays = SelectedWeekDays & DirectCast(IIf(chkSat.Checked, IIf(SelectedWeekDays <> String.Empty, TextConstants.Seperator, String.Empty) & LocalText.sat, String.Empty), String)
                    trigger.SelectedWeekDays = SelectedWeekDays.ToUpper()
                    Exit Select
                Case LocalText.IMonthlyRunSchedule
                    ' Day mode stores the day number. Week-part mode stores both combos' texts,
                    ' which InitializeScheduleSettings later matches by SelectedValue once the
                    ' separators are removed.
                    If optDay.Checked Then
                        trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IMonthlyRunSchedule
                        trigger.DaysOfMonth = Val(nudMonthDay.Value)
                    Else
                        trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IMonthlyDOWRunSchedule
                        trigger.SelectedWeekParts = cmbWeekPart.Text
                        trigger.SelectedWeekDays = cmbDayOfWeek.Text
                    End If
                    Exit Select
                Case LocalText.IOnceScheduleTask
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IOnceScheduleTask
                    trigger.StartDateTime = dtpOnce.Value
                    Exit Select
                Case LocalText.IAtStartupScheduleTask
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IAtStartupScheduleTask
                    Exit Select
                Case LocalText.IAtLogonScheduleTask
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IAtLogonScheduleTask
                    Exit Select
                Case LocalText.IOnIdleScheduleTask
                    trigger.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.IOnIdleScheduleTask
                    _taskSettings.ScheduleSettings.IdleInterval = CType(nudIdle.Value, String)
                    Exit Select
            End Select

            ' Daily, weekly and monthly schedules start today at the picker's time. A one-time
            ' schedule combines the once date with the picker's time, replacing the date-only
            ' value set above. The other schedule types keep their existing start. The composed
            ' string is read back by Convert.ToDateTime under the current culture.
            Select Case cmbScheduledTask.SelectedIndex
                Case 0, 1, 2
                    Dim newStartDateTime As Date = DateTime.Today.Date
                    Dim newStartDateTimeTime As String = dtpStartTime.Value.ToString(ConstantDateFormats.EngShortDateTime)
                    Dim newDateTimeStart As Date = Convert.ToDateTime(String.Format(ConstantDateFormats.EngShortDateTimeString, newStartDateTime.ToShortDateString, newStartDateTimeTime))
                    trigger.StartDateTime = newDateTimeStart
                    Exit Select
                Case 3
                    Dim newDate As Date = dtpOnce.Value.Date
                    Dim newTime As String = dtpStartTime.Value.ToString(ConstantDateFormats.EngShortDateTime)
                    Dim newDateTime As Date = Convert.ToDateTime(String.Format(ConstantDateFormats.EngShortDateTimeString, newDate.ToShortDateString, newTime))
                    trigger.StartDateTime = newDateTime
                    Exit Select
            End Select
            ' An existing trigger list already holds the trigger edited above, so a new list is
            ' attached only when none existed or it was empty.
            If _taskSettings.ScheduleSettings.Triggers Is Nothing OrElse _taskSettings.ScheduleSettings.Triggers.Count = 0 Then
                triggerList.Add(trigger)
                _taskSettings.ScheduleSettings.Triggers = triggerList
            End If
            ' The category file is written last, after the schedule fields are complete.
            SerializeGroups()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.SaveScheduleSettings, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns -1 when the schedule is not weekly, 1 when at least one day is ticked, and 0 when
    ''' none is.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = LocalText.IWeeklyRunSchedule Then
            Return CType(IIf(chkMon.Checked OrElse chkTue.Checked OrElse chkWed.Checked OrElse chkThu.Checked OrElse chkFri.Checked OrElse chkSat.Checked OrElse chkSun.Checked, 1, 0), Integer)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' This returns -1 unless Monthly by day is chosen, 1 when the day exists in at least one
    ''' selected month and 0 otherwise. With no triggers stored, it returns -1.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        If cmbScheduledTask.Text = LocalText.IMonthlyRunSchedule And optDay.Checked Then
            Dim b As Boolean = True
            Dim daylist() As String
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                ' The trigger is held as Object, so SelectedMonths is resolved at run time.
                Dim t As Object = _taskSettings.ScheduleSettings.Triggers(0)
                If Not t.SelectedMonths Is Nothing Then
                    daylist = t.SelectedMonths.Split(New Char() {"|"c})
                    Dim i As Integer
                    For i = 0 To daylist.Length - 1
                        ' Each month is tried as day/month/current year and checked with IsDate
                        ' under the current culture. Example: day 31 with months "February|April"
                        ' is not a date for either month, so the loop ends with i at 2.
                        If IsDate(nudMonthDay.Text + "/" + Trim(daylist(i)) + "/" + CStr(Year(Now()))) Then Exit For
                    Next
                    ' A For loop that finishes without Exit For leaves i one past the last index.
                    ' That means no month holds the chosen day.
                    If i > daylist.Length - 1 Then
                        b = False
                    End If
                    Return CInt(IIf(b, 1, 0))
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
    ''' Parses with the TimeEmptyConstants.DateTimeEmpty value as the exact format. Any parse
    ''' failure returns the current time.
    ''' </summary>
    Private Function ParseDateTime(ByVal dateValue As String) As DateTime
        Dim d As DateTime = DateTime.Now
        Try
            d = DateTime.ParseExact(dateValue, TimeEmptyConstants.DateTimeEmpty, Nothing)
        Catch ex As Exception
            d = DateTime.Now
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Parses with the English short general format under the invariant culture, and returns the
    ''' current time on failure.
    ''' </summary>
    Private Function ParseDate(ByVal dateValue As String) As DateTime
        Dim d As DateTime = DateTime.Now
        Try
            d = DateTime.ParseExact(dateValue, ConstantDateFormats.EngShortDateGeneral, CultureInfo.InvariantCulture)
        Catch ex As Exception
            d = DateTime.Now
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Parses a time in the English short time format, assuming local time, and returns the current
    ''' time on failure.
    ''' </summary>
    Private Function ParseStartTime(ByVal timeValue As String) As DateTime
        Dim validTime As DateTime = DateTime.Now
        Try
            validTime = DateTime.ParseExact(timeValue, ConstantDateFormats.EngShortTime, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            validTime = DateTime.Now
        End Try
        Return validTime
    End Function

    ''' <summary>
    ''' Makes the start picker show only the current culture's short time pattern. A failure is
    ''' logged, and the function returns Nothing.
    ''' </summary>
    Private Function InitializeStartTimePicker() As Object
        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.InitStartPicker, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The settings object shared with the other wizard pages. Update and the save helpers write to
    ''' it directly.
    ''' </summary>
    Private _taskSettings As Exporting.Model.TaskSettings

    Private _currentScheduleGroupBox As GroupBox
    ''' <summary>
    ''' Holds the task name shown on the first load, or an empty string for a new task.
    ''' </summary>
    Private _originalTaskName As String = ""
    ''' <summary>
    ''' Becomes True after the first UpdateView, so later calls skip reloading the settings.
    ''' </summary>
    Private _isPartialLoad As Boolean = False
    ''' <summary>
    ''' The schedule group box currently shown. InvalidateScheduleSettings hides it before showing
    ''' the next one.
    ''' </summary>
    Private currentGroup As GroupBox = Me.grpScheduleDaily

    ''' <summary>
    ''' True when stored credentials are chosen. That is the stored-profiles option in the
    ''' both-sites layout, and otherwise either the stored-profile option or the persistent web SSO
    ''' option. While it is True and scheduling is on, the run-as account is locked to the current
    ''' Windows user.
    ''' </summary>
    Private ReadOnly Property CurrentLoginUserRequirement() As Boolean
        Get
            Dim currentLoginUserRequirement__1 As Boolean
            If (ConnectToSharePointBothBox.Visible) Then
                currentLoginUserRequirement__1 = UseStoredProfilesOption.Checked
            Else
                currentLoginUserRequirement__1 = UseStoredProfileOption.Checked OrElse UsePersistentWebSsoOption.Checked
            End If
            Return currentLoginUserRequirement__1
        End Get
    End Property

    Private Sub InvalidateRunAsText()
        Try
            If optCreateSchedule.Checked Then
                txtRunAs.[ReadOnly] = CurrentLoginUserRequirement

                If CurrentLoginUserRequirement AndAlso Not String.Equals(txtRunAs.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) Then
                    txtRunAs.Text = Environment.UserDomainName & "\" & Environment.UserName
                    TaskSettingsToolTip.ToolTipIcon = ToolTipIcon.Info
                    TaskSettingsToolTip.ToolTipTitle = ToolTipConstants.ScheduleUser
                    TaskSettingsToolTip.SetToolTip(txtRunAs, ToolTipConstants.UserNameChange)
                    TaskSettingsToolTip.Show(ToolTipConstants.UserNameChange, txtRunAs, 5000)
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.InvalidateRunAsText, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The run-as account shown on load. DoesPageContainValidData compares it with the box and with
    ''' the stored user to decide whether to ask for a password.
    ''' </summary>
    Private _userName As String

    ''' <summary>
    ''' Choosing a profile in the single or source list marks the page dirty and clears the page's
    ''' error display.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged, SourceProfileList.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Fills all three profile lists from the same array and selects each list's first entry when
    ''' there is one. The argument passed to GetProfiles is fixed at True.
    ''' </summary>
    Private Sub LoadProfiles()
        Dim profiles As String() = ProfileManagerBase.GetProfiles(True)
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(profiles)
        If Me.ProfileList.Items.Count > 0 Then
            Me.ProfileList.SelectedIndex = 0
        End If
        Me.SourceProfileList.Items.Clear()
        Me.SourceProfileList.Items.AddRange(profiles)
        If Me.SourceProfileList.Items.Count > 0 Then
            Me.SourceProfileList.SelectedIndex = 0
        End If
        Me.DestinationProfileList.Items.Clear()
        Me.DestinationProfileList.Items.AddRange(profiles)
        If Me.DestinationProfileList.Items.Count > 0 Then
            Me.DestinationProfileList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 for an unknown name, so a missing profile clears the selection
    ''' rather than keeping the old one. An empty list is left untouched.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim profileItemIndex As Integer = sender.FindStringExact(find)
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = profileItemIndex
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.FindAndSelectProfie, ex.Message)
        End Try
    End Sub

    Private Sub ProfileListDestination_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationProfileList.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Profiles may change in the dialog, so all lists are reloaded. The dialog's user is
    ''' reselected after OK, and otherwise the previous text. LoadProfiles resets every list to its
    ''' first entry, so only this list is reselected by name.
    ''' </summary>
    Private Sub ManageProfileButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageProfileButton.Click
        Dim manager As New Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog()
        Dim selectedProfileName As String = Nothing
        If (manager.ShowDialog(Me) = DialogResult.OK) Then
            selectedProfileName = manager.UserName
        Else
            selectedProfileName = Me.ProfileList.Text
        End If
        manager.Dispose()
        LoadProfiles()
        FindAndSelectProfile(Me.ProfileList, selectedProfileName)
        Me.ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Same as the single-profile manager, but the selection is restored in the source list.
    ''' </summary>
    Private Sub SourceManageProfileButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceProfileManageButton.Click
        Dim manager As New Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog()
        Dim selectedProfileName As String = Nothing
        If (manager.ShowDialog(Me) = DialogResult.OK) Then
            selectedProfileName = manager.UserName
        Else
            selectedProfileName = Me.SourceProfileList.Text
        End If
        manager.Dispose()
        LoadProfiles()
        FindAndSelectProfile(Me.SourceProfileList, selectedProfileName)
        Me.ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Same as the single-profile manager, but the selection is restored in the destination list.
    ''' </summary>
    Private Sub DestinationManageProfileButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationProfileManageButton.Click
        Dim manager As New Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog()
        Dim selectedProfileName As String = Nothing
        If (manager.ShowDialog(Me) = DialogResult.OK) Then
            selectedProfileName = manager.UserName
        Else
            selectedProfileName = Me.DestinationProfileList.Text
        End If
        manager.Dispose()
        LoadProfiles()
        FindAndSelectProfile(Me.DestinationProfileList, selectedProfileName)
        Me.ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Both options of the both-sites layout share this handler. The profile panel is enabled only
    ''' for stored profiles.
    ''' </summary>
    Private Sub SharePointConnectBothOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseStoredProfilesOption.CheckedChanged, PromptMeForUserContextOption.CheckedChanged
        EnableSourceAndDestinationProfileControls(UseStoredProfilesOption.Checked)
    End Sub

    Private Sub UseStoredProfileOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseStoredProfileOption.CheckedChanged
        EnableProfileControls(UseStoredProfileOption.Checked)
    End Sub

    ''' <summary>
    ''' Opens the web SSO dashboard for the source site URL, or for an empty URL when none is set.
    ''' </summary>
    Private Sub WebSsoLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
        Dim siteCollectionUrl As String = String.Empty
        If Not String.IsNullOrWhiteSpace(_taskSettings.SourceSite.URL) Then
            siteCollectionUrl = _taskSettings.SourceSite.URL
        End If
        Using webSsoDashboard As New WebSsoDashboardDialog(siteCollectionUrl)
            webSsoDashboard.ShowDialog(Me)
        End Using
    End Sub
    ''' <summary>
    ''' After OK the category list is rebuilt, since categories may have changed, and the chosen
    ''' category is selected by name.
    ''' </summary>
    Private Sub btnCatogory_Click(sender As Object, e As EventArgs) Handles btnCatogory.Click
        Dim obj As CategoriesList = New CategoriesList(False)
        Dim res As DialogResult = obj.ShowDialog(CType(Me, IWin32Window))
        If (res = System.Windows.Forms.DialogResult.OK) Then
            DeserializeActiveGroups()
            SetCategoryColor(obj.SelectedCategory.Name)
        End If
        obj.Dispose()
    End Sub
    ''' <summary>
    ''' Owner-draws each category entry: a 15-pixel color swatch inset by 2 pixels, its height 5
    ''' less than the item's, followed by the name 5 pixels to its right and centered vertically.
    ''' For example, an item 17 high with a 13-high font puts the text 2 pixels below the item's
    ''' top.
    ''' </summary>
    Private Sub cbColor_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try
            If e.Index >= 0 Then
                Dim info As ColorInfo = Me.cbColor.Items(e.Index)
                e.DrawBackground()
                Dim r As New Rectangle
                r.X = e.Bounds.X + 2
                r.Y = e.Bounds.Y + 2
                r.Width = 15
                r.Height = e.Bounds.Height() - 5
                Using swatchBrush As New SolidBrush(info.Color)
                    e.Graphics.FillRectangle(swatchBrush, r)
                End Using
                e.Graphics.DrawRectangle(System.Drawing.SystemPens.WindowText, r)
                Dim myBrush As Brush = System.Drawing.SystemBrushes.WindowText
                e.Graphics.DrawString(info.Name, Me.Font, myBrush, r.X + r.Width + 5, e.Bounds.Y + ((e.Bounds.Height() - Me.Font.Height()) / 2))

                If ((e.State And DrawItemState.Focus) = DrawItemState.Focus) Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettingsView", ExceptionMessages.ColorChange, ex.Message)
        End Try
    End Sub

    Private Sub cbColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbColor.SelectedIndexChanged

    End Sub
    Private Sub lblCategories_Click(sender As Object, e As EventArgs) Handles lblCategories.Click

    End Sub
End Class
End Namespace
