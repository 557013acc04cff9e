' Validates and saves the task settings page of the wizard, and loads the category colour list and
' the credential controls from a TaskSettings object. Validate runs its checks in a fixed order.
' At the first failure it shows a message box and returns False; otherwise it calls Update and
' Save, or opens SchedulePasswordDialog when the schedule credentials need confirming. Save copies
' the name, description and run option into _taskSettings. Only while IsDirty is set does it write
' the site credentials and authentication, from either the schedule controls or the interactive
' controls, and then it writes the item list to the task settings folder. DeserializeActiveGroups,
' SetCategoryColor and BlankSet share cbColor, while LoadScheduleTask and LoadNonScheduleTask pick
' the tab and fill the profile controls that Save later reads.
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.AllList
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Partial Friend Class TaskSettingsPage
        Inherits FormView

        ''' <summary>
        ''' Returns True only after every check that applies to the current mode passes. The base
        ''' validation runs first, and each later failing check shows its own message and returns
        ''' False before anything is saved. The one exception is IsDirty, which is set before any
        ''' page check runs.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            If Not MyBase.Validate() Then
                Return False
            End If
            Dim dmtm As New DMS.TaskManager()
            ' The caption defaults to bo.bwx() and is replaced by bo.caq() for reimport task
            ' creation. Every later message box in this method uses it, except the two profile and
            ' password messages.
            Dim captionText As String = bo.bwx()
            Dim validate_TaskName As Boolean = False

            ' Setting the flag here makes the Save call at the end perform the credential and
            ' schedule writes; a failed check returns with the flag still set.
            IsDirty = True
            ' For reimport task creation with an editable name, the trimmed name must differ from
            ' _originalTaskName, and only then do the name rules below apply; a read-only name
            ' skips them. In every other case the name rules run whenever the textbox is editable.
            If _taskSettings.IsTaskReimport And _taskSettings.IsReimportTaskCreation Then
                captionText = bo.caq()
                If Not txtExportTaskName.ReadOnly Then
                    validate_TaskName = False
                    If txtExportTaskName.Text.Trim() = _originalTaskName Then
                        MessageBox.Show(bo.car(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    Else
                        validate_TaskName = True
                    End If
                Else
                    validate_TaskName = False
                End If
            Else
                validate_TaskName = Not txtExportTaskName.ReadOnly
            End If

            ' An empty or whitespace-only name is rejected in every mode, even when the field is
            ' read-only, because this check sits outside validate_TaskName.
            If txtExportTaskName.Text.Trim().Length = 0 Then
                MessageBox.Show(bo.cas(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            Else
                If validate_TaskName Then
                    ' The length is measured after trimming, so "  abc  " counts as 3 characters
                    ' and 100 is the largest accepted length.
                    If txtExportTaskName.Text.Trim().Length > 100 Then
                        MessageBox.Show(bo.cat(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    ' Exact matches against the bo.aqv() and bo.aqw() values are tested before the
                    ' prefix and substring tests on bo.aqv(), so each case gets its own message.
                    If txtExportTaskName.Text.Trim() = bo.aqv() Or txtExportTaskName.Text.Trim() = bo.aqw() Then
                        MessageBox.Show(bo.cau(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    ' A name starting with bo.aqv() would also fail the Contains test below; the
                    ' order only decides which message the user sees.
                    If txtExportTaskName.Text.Trim().StartsWith(bo.aqv()) Then
                        MessageBox.Show(bo.cav(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False

                    End If

                    If txtExportTaskName.Text.Trim().Contains(bo.aqv()) Then
                        MessageBox.Show(bo.caw(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False

                    End If

                    ' The file-name rule is checked before the existence lookup, so IsTaskExists
                    ' only sees names that pass it. On failure, focus returns to the name box.
                    If Not DMS.TaskManager.IsValidFileName(txtExportTaskName.Text.Trim()) Then
                        MessageBox.Show(Me, String.Format(bo.cax(), bo.cay()), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtExportTaskName.Select()
                        Return False
                    End If

                    ' A name already used by a task is refused. The message is bo.caz(), then the
                    ' trimmed name, then bo.cba().
                    If DMS.TaskManager.IsTaskExists(txtExportTaskName.Text.Trim()) Then
                        MessageBox.Show(bo.caz() & txtExportTaskName.Text.Trim() & bo.cba(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtExportTaskName.Select()
                        Return False
                    End If
                End If
                ' Task types other than bo.bwh() and bo.aao() need an interactive profile and a
                ' password. The text is trimmed, so whitespace alone counts as empty, and these
                ' two messages use the product short name as caption.
                If Not _taskSettings.TaskType = bo.bwh() And Not _taskSettings.TaskType = bo.aao() Then
                    If String.IsNullOrEmpty(InteractiveProfileList.Text.Trim()) Then
                        MessageBox.Show(bo.cbb(), Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    If String.IsNullOrEmpty(PasswordTextBox.Text.Trim()) Then
                        MessageBox.Show(bo.cbc(), Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                End If
                ' Scheduled-task name, run-as, weekly, monthly and password checks apply only when
                ' the schedule option is selected.
                If optCreateSchedule.Checked Then
                    ' The name is refused when the default IsTaskExists overload finds no
                    ' scheduled task but the overload called with False does. The message ends
                    ' with bo.cbe() for a read-only name and bo.cbf() for an editable one, and
                    ' only the editable case moves focus to the name box.
                    If Not _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim()) Then
                        If _taskSettings.ScheduleSettings.IsTaskExists(txtExportTaskName.Text.Trim(), False) Then
                            If txtExportTaskName.ReadOnly Then
                                MessageBox.Show(bo.cbd() & txtExportTaskName.Text.Trim() & bo.cbe(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                MessageBox.Show(bo.cbd() & txtExportTaskName.Text.Trim() & bo.cbf(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                txtExportTaskName.Select()
                            End If
                            Return False

                        End If
                    End If
                    ' With an empty run-as field and authentication index 3, the field and
                    ' _userName are both filled from two environment variables joined by bo.qi().
                    ' The empty check just below then passes. Save maps index 3 to AzureAD.
                    If txtRunAs.Text.Trim().Length = 0 AndAlso AuthenticationComboBox.SelectedIndex = 3 Then
                        txtRunAs.Text = Environ(bo.byi()) & bo.qi() & Environ(bo.byj())
                        _userName = Environ(bo.byi()) & bo.qi() & Environ(bo.byj())
                    End If

                    If txtRunAs.Text.Trim().Length = 0 Then
                        MessageBox.Show(bo.ªª(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If

                    ' ValidateWeeklySettings and ValidateMonthlySettings count as failing only
                    ' when they return 0; any other value passes.
                    If ValidateWeeklySettings() = 0 Then
                        MessageBox.Show(bo.cbg(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    If ValidateMonthlySettings() = 0 Then
                        MessageBox.Show(bo.cbh(), captionText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    ' The password dialog opens when the run-as text differs from _userName, the
                    ' stored schedule user differs from _userName, or no schedule password is
                    ' stored. OK marks the page dirty, calls Update and returns True without
                    ' calling Save in this method; any other result returns False.
                    If txtRunAs.Text.Trim() <> _userName Or _taskSettings.ScheduleSettings.UserName <> _userName Or String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password) Then
                        Using sch As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
                            If sch.ShowDialog(FindForm()) = DialogResult.OK Then
                                IsDirty = True
                                Update()
                                Return True
                            Else
                                Return False
                            End If
                        End Using
                    End If
                End If
                ' Normal success path: Update runs before Save, and Save then writes the settings
                ' and clears IsDirty.
                Update()
                Save()
                Return True
            End If
        End Function

        ''' <summary>
        ''' The name, description and run-now flag are copied on every call. The credential,
        ''' authentication and schedule block runs only when IsDirty is set, and IsDirty is cleared
        ''' on entering that block and again at the end.
        ''' </summary>
        Public Overrides Sub Save()
            _taskSettings.TaskName = txtExportTaskName.Text.Trim()
            _taskSettings.Description = txtDescription.Text.Trim()
            _taskSettings.IsRunRequires = optRunNow.Checked

            If IsDirty Then
                ' RunTaskNow is set through the DMS.TaskManager type itself rather than on
                ' _taskSettings.
                DMS.TaskManager.RunTaskNow = optRunNow.Checked
                IsDirty = False
                If optCreateSchedule.Checked Then
                    _taskSettings.IsScheduleTask = True
                    ' The logged-on user is used only when the profile text equals UserDomainName,
                    ' bo.qi() and UserName, compared case-insensitively, and the password box
                    ' holds the bo.aoi() value. For example, the matching profile text with any
                    ' other password text falls into the stored-profile branch.
                    If String.Equals(ProfileList.Text, Environment.UserDomainName & bo.qi() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) _
                            AndAlso String.Compare(bo.aoi(), SchedulePasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        _taskSettings.Site.UseCurrentlyLoggedOnUser = True
                        _taskSettings.Site.DomainUserName = Environment.UserDomainName & bo.qi() & Environment.UserName
                        _taskSettings.Site.SaveCredentials = False
                    Else
                        _taskSettings.Site.UseCurrentlyLoggedOnUser = False
                        _taskSettings.Site.DomainUserName = ProfileList.Text
                        _taskSettings.Site.SaveCredentials = True
                        _taskSettings.Site.Provider = StsProvider.Windows
                        ' A profile not yet stored is queued with LazyAddProfile and committed at
                        ' once. A failed commit is only logged, and Save carries on.
                        If Not DMS.ProfileManagerBase.IsProfileExists(ProfileList.Text) Then
                            DMS.ProfileManagerBase.LazyAddProfile(ProfileList.Text, SchedulePasswordTextBox.Text)
                            If Not DMS.ProfileManagerBase.CommitLazyAdd() Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.bxs(), bo.bxt())
                            End If
                        End If
                    End If
                    ' Index mapping: 0 is NTLM, 1 is Basic, 2 is Kerberos, and any other index,
                    ' including -1, is AzureAD with the AzureAD provider. LoadScheduleTask assigns
                    ' SelectedIndex straight from Site.Authentication, so a round trip depends on
                    ' these indices matching the enum values.
                    If AuthenticationComboBox.SelectedIndex = 0 Then
                        _taskSettings.Site.Provider = StsProvider.Windows
                        _taskSettings.Site.Authentication = SPAuthenticationMode.NTLM
                    Else
                        If AuthenticationComboBox.SelectedIndex = 1 Then
                            _taskSettings.Site.Provider = StsProvider.Windows
                            _taskSettings.Site.Authentication = SPAuthenticationMode.Basic
                        Else
                            If AuthenticationComboBox.SelectedIndex = 2 Then
                                _taskSettings.Site.Provider = StsProvider.Windows
                                _taskSettings.Site.Authentication = SPAuthenticationMode.Kerberos
                            Else
                                _taskSettings.Site.Provider = StsProvider.AzureAD
                                _taskSettings.Site.Authentication = SPAuthenticationMode.AzureAD
                            End If
                        End If
                    End If

                Else
                    ' Without a schedule, credentials come from the interactive controls, and only
                    ' for task types other than bo.bwh() and bo.aao(); for those two types Site is
                    ' left unchanged.
                    _taskSettings.IsScheduleTask = False
                    If Not _taskSettings.TaskType = bo.bwh() And Not _taskSettings.TaskType = bo.aao() Then
                        If String.Equals(InteractiveProfileList.Text, Environment.UserDomainName & bo.qi() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) _
                            AndAlso String.Compare(bo.aoi(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            _taskSettings.Site.UseCurrentlyLoggedOnUser = True
                            _taskSettings.Site.DomainUserName = Environment.UserDomainName & bo.qi() & Environment.UserName
                            _taskSettings.Site.SaveCredentials = False
                        Else
                            _taskSettings.Site.UseCurrentlyLoggedOnUser = False
                            _taskSettings.Site.DomainUserName = InteractiveProfileList.Text
                            Dim profilename As String = InteractiveProfileList.Text
                            Dim profilepassword As String = PasswordTextBox.Text
                            ' Both branches end with profilepassword equal to the box text, unless
                            ' the box matched the bo.aoi() value only case-insensitively; then the
                            ' exact bo.aoi() value is used instead.
                            If String.Compare(bo.aoi(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                                profilepassword = bo.aoi()
                            Else
                                profilepassword = PasswordTextBox.Text
                            End If
                            ' An existing profile has its password updated only when the box holds
                            ' something other than the bo.aoi() value. A missing profile is queued
                            ' with LazyAddProfile.
                            If DMS.ProfileManagerBase.IsProfileExists(profilename) Then
                                If String.Compare(bo.aoi(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                                    DMS.ProfileManagerBase.UpdateProfile(profilename, profilepassword)
                                End If
                            Else
                                DMS.ProfileManagerBase.LazyAddProfile(profilename, profilepassword)
                            End If

                            _taskSettings.Site.SaveCredentials = True
                            ' The queued add is committed only while the profile is still missing
                            ' and the pending LazyUserName matches profilename case-insensitively.
                            ' A failed commit is logged, not raised.
                            If Not DMS.ProfileManagerBase.IsProfileExists(profilename) Then
                                If String.Equals(DMS.ProfileManagerBase.LazyUserName, profilename, StringComparison.InvariantCultureIgnoreCase) Then
                                    If Not DMS.ProfileManagerBase.CommitLazyAdd() Then
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.bxs(), bo.bxt())
                                    End If
                                End If
                            End If
                        End If
                        ' Same index-to-authentication mapping as the schedule branch, read from
                        ' the interactive combobox. LoadNonScheduleTask sets this index from
                        ' Site.Authentication.
                        If InteractiveAuthenticationCombobox.SelectedIndex = 0 Then
                            _taskSettings.Site.Provider = StsProvider.Windows
                            _taskSettings.Site.Authentication = SPAuthenticationMode.NTLM
                        Else
                            If InteractiveAuthenticationCombobox.SelectedIndex = 1 Then
                                _taskSettings.Site.Provider = StsProvider.Windows
                                _taskSettings.Site.Authentication = SPAuthenticationMode.Basic
                            Else
                                If InteractiveAuthenticationCombobox.SelectedIndex = 2 Then
                                    _taskSettings.Site.Provider = StsProvider.Windows
                                    _taskSettings.Site.Authentication = SPAuthenticationMode.Kerberos
                                Else
                                    _taskSettings.Site.Provider = StsProvider.AzureAD
                                    _taskSettings.Site.Authentication = SPAuthenticationMode.AzureAD
                                End If
                            End If
                        End If

                    End If
                End If
                ' SaveScheduleSettings runs after either branch, but only when IsDirty was set on
                ' entry.
                SaveScheduleSettings()
            End If

            ' Writing the item list happens regardless of IsDirty. Exceptions from creating the
            ' folder or saving the items are logged with their message and not rethrown.
            Try
                If _taskSettings Is Nothing = False Then
                    If Not Directory.Exists(_taskSettings.TaskSettingsFolderPath) Then
                        Directory.CreateDirectory(_taskSettings.TaskSettingsFolderPath)
                    End If
                    ' Reimport tasks save ReimportItems to the reimport CSV path, and other tasks
                    ' save ItemsToImport to the normal CSV path. Each path is assigned just before
                    ' its Save call.
                    If _taskSettings.IsTaskReimport Then
                        _taskSettings.ReimportItems.ReimportItemPath = _taskSettings.TaskSettingsReimportCSVFile
                        _taskSettings.ReimportItems.Save()
                    Else
                        _taskSettings.ItemsToImport.ContentFileName = _taskSettings.TaskSettingsCSVFile
                        _taskSettings.ItemsToImport.Save()
                    End If

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.cak(), bo.Ώ(), ex.Message)
            End Try
            ' TaskSettingsPath is set after the item save. IsDirty is then cleared, so a second
            ' Save with no new validation skips the credential and schedule block.
            _taskSettings.TaskSettingsPath = DMS.TaskManager.TasksFolderPath
            IsDirty = False
        End Sub


        ''' <summary>
        ''' Rebuilds cbColor from CategoryManager.DeserializeGroups, using each key as the category
        ''' name and parsing each value with ColorConverter. An entry that fails to parse is logged
        ''' and skipped without affecting the others. If DeserializeGroups itself throws, the list
        ''' stays cleared and BlankSet is not reached.
        ''' </summary>
        Private Sub DeserializeActiveGroups()
            Try
                cbColor.Items.Clear()

                Dim result As Dictionary(Of String, String) = CategoryManager.DeserializeGroups()
                For Each item As KeyValuePair(Of String, String) In result
                    Try
                        Dim tempColor As New Color
                        tempColor = CType(New ColorConverter().ConvertFromString(item.Value), Color)
                        Dim tempname As String = item.Key
                        cbColor.Items.Add(New ColorInfo(tempColor, tempname))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.cao(), ex.Message)
                    End Try
                Next

                'Insert blank item
                BlankSet()
            Catch ex As Exception
                ' Reached only for failures outside the per-entry handler, such as clearing the
                ' list or deserializing the groups.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.cap(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a white ColorInfo named bo.aul() and selects it only when no item already has that
        ''' name. If the entry exists, the current selection is left unchanged. An item that is not
        ''' a ColorInfo fails the cast, is logged, and the scan moves on.
        ''' </summary>
        Private Sub BlankSet()
            Dim bc As New ColorInfo(Color.White, bo.aul())
            Dim b As Boolean = False
            For Each C As Object In cbColor.Items
                Try
                    If (CType(C, ColorInfo)).Name = bo.aul() Then
                        b = True
                        Exit For
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.can(), ex.Message)

                End Try


            Next
            ' Only a newly added blank entry becomes selected, so callers relying on BlankSet to
            ' select it get that only on the first call.
            If Not b Then
                cbColor.Items.Add(bc)
                cbColor.SelectedItem = bc
            End If
        End Sub

        ''' <summary>
        ''' Selects the first cbColor item whose name equals tasksettings.CategoryName, compared
        ''' case-sensitively. An empty or unmatched name falls back to BlankSet, and a Nothing
        ''' argument leaves cbColor untouched.
        ''' </summary>
        Private Sub SetCategoryColor(ByVal tasksettings As TaskSettings)
            If tasksettings IsNot Nothing Then
                If Not String.IsNullOrEmpty(tasksettings.CategoryName) Then

                    Dim id As Boolean = False

                    For Each item As Object In cbColor.Items
                        Try
                            If (CType(item, ColorInfo)).Name = tasksettings.CategoryName Then
                                id = True
                                cbColor.SelectedItem = item
                                Exit For
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.cam(), ex.Message)
                        End Try
                    Next
                    If Not id Then
                        BlankSet()
                    End If
                Else
                    BlankSet()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same lookup as the TaskSettings overload but taking the name directly. Nothing does
        ''' nothing, and an empty string falls back to BlankSet.
        ''' </summary>
        Private Sub SetCategoryColor(ByVal CategoryName As String)
            If CategoryName IsNot Nothing Then
                If Not String.IsNullOrEmpty(CategoryName) Then
                    Dim id As Boolean = False

                    For Each item As Object In cbColor.Items
                        Try
                            If (CType(item, ColorInfo)).Name = CategoryName Then
                                id = True
                                cbColor.SelectedItem = item
                                Exit For
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.cal(), ex.Message)
                        End Try
                    Next
                    If Not id Then
                        BlankSet()
                    End If
                Else
                    BlankSet()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shows the first tab and loads profiles with False. For task types other than bo.bwh()
        ''' and bo.aao() it fills the interactive controls from _taskSettings.Site; for those two
        ''' types it hides the interactive panel.
        ''' </summary>
        Private Sub LoadNonScheduleTask()
            TabControl.SelectedIndex = 0
            LoadProfiles(False)
            If Not _taskSettings.TaskType = bo.bwh() And Not _taskSettings.TaskType = bo.aao() Then
                InteractivePanel.Visible = True
                ' The combobox index comes straight from the Site.Authentication value; Save maps
                ' it back with 0 as NTLM, 1 as Basic and 2 as Kerberos.
                InteractiveAuthenticationCombobox.SelectedIndex = _taskSettings.Site.Authentication
                ' The logged-on user gets the same profile text and bo.aoi() password pair that
                ' Save tests, so saving without edits keeps UseCurrentlyLoggedOnUser True.
                If _taskSettings.Site.UseCurrentlyLoggedOnUser Then
                    InteractivePictureBox.Visible = False
                    InteractivePictureBox.Tag = String.Empty
                    InteractiveProfileList.Text = Environment.UserDomainName & bo.qi() & Environment.UserName
                    PasswordTextBox.Text = bo.aoi()
                    PasswordTextBox.Tag = bo.aoj()
                Else
                    ' A stored profile is selected and its box gets the bo.aoi() value, so saving
                    ' without edits leaves its stored password as it is.
                    If DMS.ProfileManagerBase.IsProfileExists(_taskSettings.Site.DomainUserName) Then
                        InteractivePictureBox.Visible = False
                        InteractivePictureBox.Tag = String.Empty
                        FindAndSelectProfile(InteractiveProfileList, _taskSettings.Site.DomainUserName)
                        PasswordTextBox.Text = bo.aoi()
                        PasswordTextBox.Tag = bo.aoj()
                    Else
                        ' A profile missing from the store shows the warning picture, with
                        ' bo.byf() in its Tag and a balloon tip naming the user. The password box
                        ' gets focus and keeps its current text.
                        PasswordTextBox.Focus()
                        InteractivePictureBox.Visible = True
                        InteractivePictureBox.Tag = bo.byf()
                        InteractiveProfileList.SelectedIndex = -1
                        FindAndSelectProfile(InteractiveProfileList, _taskSettings.Site.DomainUserName)
                        BaloonTip.ToolTipIcon = ToolTipIcon.Warning
                        BaloonTip.ToolTipTitle = bo.ang()
                        BaloonTip.SetToolTip(InteractivePictureBox, bo.byd() & _taskSettings.Site.DomainUserName & bo.bye())
                    End If
                End If
            Else
                InteractivePanel.Visible = False
            End If

        End Sub

        ''' <summary>
        ''' Schedule counterpart of LoadNonScheduleTask: it shows the second tab, loads profiles
        ''' with True and fills the schedule profile controls. Unlike the interactive version, it
        ''' does this for every task type and does not focus the password box when the profile is
        ''' missing.
        ''' </summary>
        Private Sub LoadScheduleTask()
            TabControl.SelectedIndex = 1
            LoadProfiles(True)
            AuthenticationComboBox.SelectedIndex = _taskSettings.Site.Authentication
            ' As in the interactive version, this pair of profile text and bo.aoi() is what Save
            ' checks to keep using the logged-on user.
            If _taskSettings.Site.UseCurrentlyLoggedOnUser Then
                ProfileList.Text = Environment.UserDomainName & bo.qi() & Environment.UserName
                SchedulePasswordTextBox.Text = bo.aoi()
                SchedulePasswordTextBox.Tag = bo.aoj()
                ProfilePictureBox.Visible = False
                ProfilePictureBox.Tag = String.Empty
            Else
                If DMS.ProfileManagerBase.IsProfileExists(_taskSettings.Site.DomainUserName) Then
                    ProfilePictureBox.Visible = False
                    ProfilePictureBox.Tag = String.Empty
                    FindAndSelectProfile(ProfileList, _taskSettings.Site.DomainUserName)
                    SchedulePasswordTextBox.Text = bo.aoi()
                    SchedulePasswordTextBox.Tag = bo.aoj()
                Else
                    ' A missing profile shows the warning picture, with bo.byf() in its Tag, and a
                    ' balloon tip built from bo.byd(), the user name and bo.bye().
                    ProfilePictureBox.Visible = True
                    ProfilePictureBox.Tag = bo.byf()
                    ProfileList.SelectedIndex = -1
                    FindAndSelectProfile(ProfileList, _taskSettings.Site.DomainUserName)
                    BaloonTip.ToolTipIcon = ToolTipIcon.Warning
                    BaloonTip.ToolTipTitle = bo.ang()
                    BaloonTip.SetToolTip(ProfilePictureBox, bo.byd() & _taskSettings.Site.DomainUserName & bo.bye())
                End If
            End If
        End Sub


    End Class
End Namespace
