' Drives one wizard page where a task is named, colored, given credentials and optionally
' scheduled, reading from and writing back into a shared TaskSettings2 object. Load fills the
' color list first, then copies the settings into the controls once, and picks the tab and
' schedule choice each time the page is shown. Validate checks the name, profile, password and
' schedule fields, and may open a password dialog before the wizard moves on. Save then writes the
' controls back into the settings, creating the task and the scheduler profile only while IsDirty
' is set. The color helpers rebuild and select entries in cbColor, and SelectTaskColor relies on
' LoadColors having run first.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.IO
Imports App2
Imports Contracts
Imports TaskWizard

Namespace App.Scheduling
Partial Friend Class ScheduleTaskPage
	Inherits Pelvera.Windows.Application.UI.FormView
	Implements Pelvera.Windows.Application.UI.IWizardViewTransition

	''' <summary>
	''' Name shown when the page first loaded; Validate compares the edited name against it to tell
	''' whether an editable name was actually changed.
	''' </summary>
	Private strTempTaskName As String = ""

	''' <summary>
	''' Constructs a new <c>ScheduleTaskPage</c> object based on given view name.
	''' </summary>
	''' <param name="viewName">The name of the view to be instantiated.</param>
	''' <param name="SettingsObject">The TaskSettings for the given task.</param>
	''' <remarks></remarks>
	Public Sub New(ByVal viewName As String, ByVal SettingsObject As TaskSettings2)
		' The settings passed here are only used until Load replaces them with the navigator's
		' copy.
		MyBase.New(viewName)
		_TaskSettings = SettingsObject
		InitializeComponent()
		' _authGroup starts out pointing at the daily schedule group.
		_authGroup = grpScheduleDaily
	End Sub
	''' <summary>
	''' Gets whether the Back button is supported in the wizard.
	''' </summary>
	''' <value></value>
	''' <remarks> Property is to implement the IWizardViewTransition.SupportsBack property</remarks>
	Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
		Get
			' Back is offered only when the navigator has a non-empty previous view name.
			Return IIf(Navigator.PreviousViewName = String.Empty, False, True)
		End Get
	End Property
	''' <summary>
	''' Gets whether the Cancel button is supported in the wizard.
	''' </summary>
	''' <value></value>
	''' <remarks> Property is to implement the IWizardViewTransition.SupportsCancel property</remarks>
	Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
		Get
			Return True
		End Get
	End Property
	''' <summary>
	''' Gets whether the Finish button is supported in the wizard.
	''' </summary>
	''' <value></value>
	''' <remarks> Property is to implement the IWizardViewTransition.SupportsFinish property</remarks>
	Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
		Get
			' Finish is offered when there is no next view, or when WizardForm reports that this
			' form is not the last view in the tree.
			Return (Navigator.NextViewName = String.Empty Or Not WizardForm.IsLastViewInTree(Me.ParentForm))
		End Get
	End Property
	''' <summary>
	''' Gets whether the Next button is supported in the wizard.
	''' </summary>
	''' <value></value>
	''' <remarks> Property is to implement the IWizardViewTransition.SupportsNext property</remarks>
	Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
		Get
			' Next is offered only when the navigator has a non-empty next view name.
			Return IIf(Navigator.NextViewName = String.Empty, False, True)
		End Get
	End Property
	''' <summary>
	''' Gets whether pressing the Back button should validate the view.
	''' </summary>
	''' <value></value>
	''' <remarks> Property is to implement the IWizardViewTransition.ValidateOnBack property</remarks>
	Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
		Get
			Return False
		End Get
	End Property
	Public Overrides Sub Load()
		MyBase.Load()
		' Colors must be loaded before SelectTaskColor below, because that method searches
		' cbColor.Items for the saved color name.
		LoadColors()
		If Not (_isInteractiveSelected) Then
			' CType throws InvalidCastException if the navigator is not a MainNavigator.
			_TaskSettings = CType(Navigator, MainNavigator).Tasksettings
			' A new task starts dirty, so Save creates it even if the user changes nothing on this
			' page.
			_isDirty = CType(Me.ParentForm, WizardForm).WizardBaseObject.IsNewTask
			SelectTaskColor(_TaskSettings)
			ResetScheduleDefaults()
			If _TaskSettings.Name <> String.Empty Then
				txtExportTaskName.Text = _TaskSettings.Name
				strTempTaskName = _TaskSettings.Name
				txtDescription.Text = _TaskSettings.Description
				' The name can be edited only when both a task and a list are selected. Validate
				' uses ReadOnly to decide whether the name rules apply.
				If _TaskSettings.IsTaskSelected() And _TaskSettings.IsListSelected() Then
					txtExportTaskName.ReadOnly = False
				Else
					txtExportTaskName.ReadOnly = True
				End If
			Else
				txtExportTaskName.Text = ""
				strTempTaskName = ""
			End If
			LoadScheduleSettings()
			_isInteractiveSelected = True
		End If
		LoadRunAsSettings()
		' Both authentication choices go to index 0 only when nothing is selected yet. Save maps
		' index 0 to Active Directory, and a mode already chosen is kept.
		If AuthenticationComboBox.SelectedIndex < 0 Then AuthenticationComboBox.SelectedIndex = 0
		If InteractiveAuthenticationCombobox.SelectedIndex < 0 Then InteractiveAuthenticationCombobox.SelectedIndex = 0
		ShowSchedulePage()
		ShowInteractiveAuthentication()
		If _TaskSettings.ScheduleTask.EnableSchedule Then
			' Tab 1 is shown when the saved schedule is enabled, otherwise tab 0.
			TabControl.SelectedIndex = 1
		Else
			Me.TabControl.SelectedIndex = 0
		End If
		If _TaskSettings.TemplateBasedOn.IsRemoteLocalizationExportSelected Then
			Me.cmbScheduledTask.SelectedIndex = 3
		Else
			' Run types 0 to 2 map straight to combo indexes, and larger types are shifted down by
			' one. For example, type 4 selects index 3, and both type 2 and type 3 select index 2.
			If _TaskSettings.ScheduleTask.ScheduleRunType > 2 Then
				cmbScheduledTask.SelectedIndex = _TaskSettings.ScheduleTask.ScheduleRunType - 1
			Else
				cmbScheduledTask.SelectedIndex = _TaskSettings.ScheduleTask.ScheduleRunType
			End If
		End If
	End Sub
	Public Overrides Function Validate() As Boolean
		If Not MyBase.Validate() Then Return False

		Dim conflictCheck As New AppPaths()
		Dim strErrorMessage As String = ResourceStrings.ValidationTitle()
		Dim IsTaskNameChanged As Boolean = False
		' IsDirty is set before any check, so Save's dirty branch runs after any validation
		' attempt, even a failed one.
		Me.IsDirty = True

		' When both a task and a list are selected, the error title changes. An editable name must
		' also differ from the loaded one: an unchanged name is refused, and a read-only name
		' counts as unchanged.
		If (_TaskSettings.IsTaskSelected() And _TaskSettings.IsListSelected()) Then
			strErrorMessage = ResourceStrings.TaskNameTitle()
			If txtExportTaskName.ReadOnly Then
				IsTaskNameChanged = False
			Else
				IsTaskNameChanged = False
				If txtExportTaskName.Text.Trim() = strTempTaskName Then
					MessageBox.Show(ResourceStrings.SameTaskNameMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Return False
				Else
					IsTaskNameChanged = True
				End If
			End If
		Else
			' In every other case, the name is treated as changed whenever the box is editable.
			IsTaskNameChanged = Not txtExportTaskName.ReadOnly
		End If

		' The empty-name check applies whether or not the name counts as changed.
		If (txtExportTaskName.Text.Trim().Length = 0) Then
			MessageBox.Show(ResourceStrings.EmptyTaskNameMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Return False
		End If

		' The remaining name rules apply only to a changed name, and they are checked in this
		' order. The StartsWith test comes before the broader Contains test, so a name that begins
		' with the default profile name gets the more specific message.
		If IsTaskNameChanged Then
			' The limit is measured after trimming, so 101 characters plus surrounding spaces is
			' refused and exactly 100 passes.
			If (txtExportTaskName.Text.Trim.Length > 100) Then
				MessageBox.Show(ResourceStrings.TaskNameTooLongMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

			If txtExportTaskName.Text.Trim() = ResourceStrings.DefaultProfileName() Or txtExportTaskName.Text.Trim() = ResourceStrings.RemoteLocalizationTaskName() Then
				MessageBox.Show(ResourceStrings.ReservedTaskNameMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

			If txtExportTaskName.Text.Trim().StartsWith(ResourceStrings.DefaultProfileName()) Then
				MessageBox.Show(ResourceStrings.TaskNameStartsWithDefaultMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

			If txtExportTaskName.Text.Trim().Contains(ResourceStrings.DefaultProfileName()) Then
				MessageBox.Show(ResourceStrings.TaskNameContainsDefaultMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

			If Not AppPaths.IsValidName(txtExportTaskName.Text.Trim) Then
				MessageBox.Show(Me, String.Format(ResourceStrings.InvalidTaskNameFormat(), ResourceStrings.TaskKeyword()), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				txtExportTaskName.Select()
				Return False
			End If

			If (AppPaths.IsTaskExists(txtExportTaskName.Text.Trim)) Then
				MessageBox.Show(ResourceStrings.TaskExistsPrefix() & txtExportTaskName.Text.Trim() & ResourceStrings.TaskExistsSuffix(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				txtExportTaskName.Select()
				Return False
			End If

		End If

		'Skip username/password validations for wiki export and verify map export
		If _TaskSettings.SelectedExportOption <> ResourceStrings.WikiExportOption() And _TaskSettings.SelectedExportOption <> ResourceStrings.VerifyMapExportOption() Then
			Dim strProfileNames As String = InteractiveProfileList.Text.Trim()
			If (String.IsNullOrEmpty(strProfileNames)) Then
				MessageBox.Show(ResourceStrings.NoProfileSelectedMessage(), Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If
			If (String.IsNullOrEmpty(PasswordTextBox.Text.Trim())) Then
				MessageBox.Show(ResourceStrings.NoPasswordMessage(), Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			End If

		End If


		If optCreateSchedule.Checked Then
			' A name that is not found by IsTaskExists with True but is found with False is
			' refused. Only the editable-name message moves the focus back to the name box.
			If Not (ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, True)) Then
				If ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then
					If txtExportTaskName.ReadOnly Then
						MessageBox.Show(ResourceStrings.TaskScheduledPrefix() & txtExportTaskName.Text.Trim() & ResourceStrings.TaskScheduledReadOnlySuffix(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Else
						MessageBox.Show(ResourceStrings.TaskScheduledPrefix() & txtExportTaskName.Text.Trim() & ResourceStrings.TaskScheduledSuffix(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
						txtExportTaskName.Select()
					End If
					Return False
				End If
			End If

			If txtRunAs.Text.Trim.Length = 0 Then
				If AuthenticationComboBox.SelectedIndex = 3 Then
					txtRunAs.Text = Environ(ResourceStrings.UserDomainVariable()) & ResourceStrings.DomainSeparator() & Environ(ResourceStrings.UserNameVariable())
					_connectAsUser = Environ(ResourceStrings.UserDomainVariable()) & ResourceStrings.DomainSeparator() & Environ(ResourceStrings.UserNameVariable())
				End If
			End If

			If txtRunAs.Text.Trim.Length = 0 Then
				MessageBox.Show(ResourceStrings.NoRunAsUserMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Return False
			Else
				' A result of 0 from either helper stops validation with a warning.
				If GetWeeklyDaysState() = 0 Then
					MessageBox.Show(ResourceStrings.NoScheduleTimeMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Return False
				End If

				If GetMonthDayValidity() = 0 Then
					MessageBox.Show(ResourceStrings.NoDayOfWeekMessage(), strErrorMessage, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Return False
				End If

				' The password dialog opens only when the run-as user differs from _connectAsUser,
				' the stored user name differs, or the password was changed, and the stored
				' password is also blank or equal to the default profile name.
				If (txtRunAs.Text.Trim() <> _connectAsUser Or
					_TaskSettings.ScheduleTask.UserName <> _connectAsUser Or
					_TaskSettings.ScheduleTask.HasPasswordChanged) AndAlso
					(_TaskSettings.ScheduleTask.Password = ResourceStrings.DefaultProfileName() Or _TaskSettings.ScheduleTask.Password.Trim().Length = 0) Then
					Dim pwdDialog As New SchedulePasswordDialog(_TaskSettings.ScheduleTask)
					' Pressing OK copies the dialog's data back and accepts the page at once.
					' Cancelling keeps the wizard on this page.
					If pwdDialog.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
						Me.IsDirty = True
						pwdDialog.DoDataExchange(False)
						pwdDialog = Nothing
						Me.Update()
						Return True
					Else
						pwdDialog = Nothing
						Return False
					End If
				End If
			End If
		End If


		Me.Update()
		Return True
	End Function
	Public Overrides Sub Save()
		' Name, description and the run-now flag are written on every Save, dirty or not.
		_TaskSettings.Name = txtExportTaskName.Text.Trim()
		_TaskSettings.Description = txtDescription.Text.Trim()
		_TaskSettings.IsRunNow = optRunNow.Checked

		If Me.IsDirty Then
			' The task is created only once per dirty period, because IsDirty is cleared right
			' after.
			AppPaths.CreateNewTask(optRunNow.Checked)

			Me.IsDirty = False

			If optCreateSchedule.Checked Then
				' When the current Windows account is chosen with the saved-password marker
				' (compared without case), the scheduler uses the default profile without standard
				' authentication.
				If String.Equals(ProfileList.Text, Environment.UserDomainName & ResourceStrings.DomainSeparator() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ResourceStrings.SavedPasswordMarker(), SchedulePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
					_TaskSettings.SchedulerProfile.IsDefaultProfile = True
					_TaskSettings.SchedulerProfile.ProfileName = Environment.UserDomainName & ResourceStrings.DomainSeparator() & Environment.UserName
					_TaskSettings.SchedulerProfile.UseStandardAuthentication = False
				Else
					Dim strScheduleProfileName As String
					_TaskSettings.SchedulerProfile.IsDefaultProfile = False
					_TaskSettings.SchedulerProfile.ProfileName = ProfileList.Text
					_TaskSettings.SchedulerProfile.UseStandardAuthentication = True
					_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
					strScheduleProfileName = ProfileList.Text
					' The password is stored only for non-default profiles. A failed SaveProfile
					' is logged and Save continues.
					If Not AccountValidator.IsDefaultProfile(strScheduleProfileName) Then
						AccountValidator.SetPassword(ProfileList.Text, SchedulePasswordTextBox.Text)
						If Not AccountValidator.SaveProfile() Then
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.ErrorCategory(), ResourceStrings.ProfileSaveFailedMessage())
						End If
					End If
					'set auth mode based on active directory or office 365 or office365 dedicated
					If AuthenticationComboBox.SelectedIndex = 0 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.ActiveDirectory
					ElseIf AuthenticationComboBox.SelectedIndex = 1 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Office365
					ElseIf AuthenticationComboBox.SelectedIndex = 2 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Office365Dedicated
					Else
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.ADFS20
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Claims
					End If
				End If
			Else
				' Without a schedule, the wizard and verify-map exports leave the scheduler
				' profile untouched, matching the checks Validate skips for them.
				If _TaskSettings.SelectedExportOption <> ResourceStrings.WikiExportOption() And _TaskSettings.SelectedExportOption <> ResourceStrings.VerifyMapExportOption() Then
					If String.Equals(InteractiveProfileList.Text, Environment.UserDomainName & ResourceStrings.DomainSeparator() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ResourceStrings.SavedPasswordMarker(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
						_TaskSettings.SchedulerProfile.IsDefaultProfile = True
						_TaskSettings.SchedulerProfile.ProfileName = Environment.UserDomainName & ResourceStrings.DomainSeparator() & Environment.UserName
						_TaskSettings.SchedulerProfile.UseStandardAuthentication = False
					Else
						_TaskSettings.SchedulerProfile.IsDefaultProfile = False
						_TaskSettings.SchedulerProfile.ProfileName = InteractiveProfileList.Text
						Dim ProfileName As String = InteractiveProfileList.Text
						Dim strProfilePwd As String = PasswordTextBox.Text
						' A password matching the marker in any letter case is replaced by the
						' exact marker string.
						If String.Compare(ResourceStrings.SavedPasswordMarker(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
							strProfilePwd = ResourceStrings.SavedPasswordMarker()
						Else
							strProfilePwd = PasswordTextBox.Text
						End If
						' A default profile is renamed only when a real password was typed. Any
						' other profile just receives the password.
						If AccountValidator.IsDefaultProfile(ProfileName) Then
							If String.Compare(ResourceStrings.SavedPasswordMarker(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
								AccountValidator.ChangeProfileName(ProfileName, strProfilePwd)
							End If
						Else
							AccountValidator.SetPassword(ProfileName, strProfilePwd)
						End If
						_TaskSettings.SchedulerProfile.UseStandardAuthentication = True
						If Not AccountValidator.IsDefaultProfile(ProfileName) Then
							' SaveProfile runs only when AccountValidator's current profile is
							' this one, compared without case. Failure is only logged.
							If String.Equals(AccountValidator.CurrentProfileName, ProfileName, StringComparison.InvariantCultureIgnoreCase) Then
								'Check is to handle valid/invalid profile password
								If Not AccountValidator.SaveProfile() Then
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.ErrorCategory(), ResourceStrings.ProfileSaveFailedMessage())
								End If
							End If
						End If
					End If
					If InteractiveAuthenticationCombobox.SelectedIndex = 0 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.ActiveDirectory
					ElseIf InteractiveAuthenticationCombobox.SelectedIndex = 1 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Office365
					ElseIf InteractiveAuthenticationCombobox.SelectedIndex = 2 Then
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.AuthServicesProvider
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Office365Dedicated
					Else
						_TaskSettings.SchedulerProfile.STSPrvdr = StsProvider.ADFS20
						_TaskSettings.SchedulerProfile.SPAuthMode = SPAuthenticationMode.Claims
					End If
				End If
			End If

			' Schedule settings are applied after the scheduler profile is set, and only on the
			' dirty path.
			ApplyScheduleSettings()
		End If
		' This runs whether or not the page was dirty. Errors while creating the folder or saving
		' the settings are logged, and the task list is then not added to the all-list XML.
		If (_TaskSettings.SelectedExportOption.StartsWith(ResourceStrings.AllListExportOption())) Then
			Try
				If Not (_TaskSettings Is Nothing) Then
					' CreateDirectory is called only when the folder is missing.
					If Not Directory.Exists(_TaskSettings.AllListFolderLocation) Then
						Directory.CreateDirectory(_TaskSettings.AllListFolderLocation)
					End If

					' Map settings get the map export location before they are saved.
					If _TaskSettings.SelectedExportOption = ResourceStrings.VerifyMapExportOption() Then
						_TaskSettings.MapSettings.TargetLocation = _TaskSettings.MapExportLocation
						_TaskSettings.MapSettings.SaveSettings()
					End If
					' Task settings are saved only when a task is selected.
					If _TaskSettings.IsTaskSelected() Then
						_TaskSettings.TaskSettings.TaskTargetLocation = _TaskSettings.TaskExportLocation
						_TaskSettings.TaskSettings.SaveSettings()
					End If
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.AllListTitle(), ResourceStrings.ErrorCaption(), ex.Message)
				' On any error the method returns here, so IsDirty stays as it was and no list
				' entry is written.
				Return
			End Try
			' The task list is registered under the selected profile name, and the page is marked
			' clean afterwards.
			_TaskSettings.AddTaskListToAllListXML(AppPaths.GetSelectedProfileName())
			Me.IsDirty = False


		End If
	End Sub
	''' <summary>
	''' Rebuilds the color list from ColorPalette.GetColors, where each key is the display name and
	''' each value is a string parsed by ColorConverter. After rebuilding, the earlier selection is
	''' restored by name when that name still exists.
	''' </summary>
	Private Sub LoadColors()
		Try
			' The selection is remembered by name because Items.Clear drops the old ColorItem
			' objects.
			Dim previousName As String = Nothing
			If TypeOf cbColor.SelectedItem Is ColorItem Then
				previousName = CType(cbColor.SelectedItem, ColorItem).Name
			End If
			cbColor.Items.Clear()
			Dim colors As Dictionary(Of String, String) = ColorPalette.GetColors()
			For Each pair As KeyValuePair(Of String, String) In colors
				Try
					Dim itemColor As Color = Nothing
					Dim converter As New ColorConverter()
					' A value ColorConverter cannot parse throws an exception. That entry is
					' logged and skipped, and the remaining colors still load.
					itemColor = CType(converter.ConvertFromString(pair.Value), Color)
					Dim colorName As String = pair.Key
					cbColor.Items.Add(New ColorItem(itemColor, colorName))
				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.ColorParseFailedMessage(), ex.Message)
				End Try
			Next
			' The default entry is added after the palette, so it appears last whenever the
			' palette does not already contain it.
			EnsureDefaultColor()
			' A restored previous selection overrides the default that EnsureDefaultColor may have
			' just selected.
			If previousName IsNot Nothing Then
				For Each item As Object In cbColor.Items
					If TypeOf item Is ColorItem AndAlso CType(item, ColorItem).Name = previousName Then
						cbColor.SelectedItem = item
						Exit For
					End If
				Next
			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.ColorLoadFailedMessage(), ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Adds a white entry under the default color name only when no item already has that name, and
	''' selects it only in that case. If the default already exists, the current selection is left
	''' as it is.
	''' </summary>
	Private Sub EnsureDefaultColor()
		Dim defaultItem As New ColorItem(Color.White, ResourceStrings.DefaultColorName())
		Dim found As Boolean = False
		For Each item As Object In cbColor.Items
			Try
				' A non-ColorItem entry makes CType throw. The exception is logged and the search
				' goes on with the next item.
				Dim current As ColorItem = CType(item, ColorItem)
				If current.Name = ResourceStrings.DefaultColorName() Then
					found = True
					Exit For
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.DefaultColorFailedMessage(), ex.Message)
			End Try
		Next
		If Not found Then
			cbColor.Items.Add(defaultItem)
			cbColor.SelectedItem = defaultItem
		End If
	End Sub
	''' <summary>
	''' Selects the entry whose Name equals the task's saved color. Nothing happens when settings is
	''' Nothing.
	''' </summary>
	Private Sub SelectTaskColor(ByVal settings As TaskSettings2)
		If settings IsNot Nothing Then
			If Not String.IsNullOrEmpty(settings.TaskColor) Then
				Dim found As Boolean = False
				For Each item As Object In cbColor.Items
					Try
						Dim current As ColorItem = CType(item, ColorItem)
						If current.Name = settings.TaskColor Then
							found = True
							cbColor.SelectedItem = item
							Exit For
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProductName(), ResourceStrings.ColorSelectFailedMessage(), ex.Message)
					End Try
				Next
				' No match falls back to EnsureDefaultColor. If the default entry already exists,
				' that call changes nothing, so the previous selection stays.
				If Not found Then
					EnsureDefaultColor()
				End If
			Else
				' An empty or missing saved color is handled the same way as an unmatched one.
				EnsureDefaultColor()
			End If
		End If
	End Sub
End Class
End Namespace
