' A wizard page for choosing how a scheduled task signs in to SharePoint: either the online source
' with the current Windows identity, or a named credential profile with a password. UpdateView
' loads the task's SharePoint storage into the controls. Update writes the controls back, and
' stores or checks the profile password through AccountValidator. DoesPageContainValidData stops
' the user from leaving while a specified credential has no profile name. Throughout the page, a
' password box holding StoredPasswordMask means "keep the stored password", and the event handlers
' set or clear that mask as the profile selection changes.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Management
Imports Pelvera.RibbonLibrary
Imports Pelvera.DocKIT
Imports TaskWizard
Imports Contracts
Imports App2
Imports ActivityDialogs

Namespace App.Scheduling
Partial Friend Class CredentialsPage
#Region "Member Variables"

    ''' <summary>
    ''' Refreshed from storage on each UpdateView, and decides which branch fills the controls.
    ''' </summary>
    Dim sharePointSource As StsProvider = StsProvider.None
    Dim taskSettings As TaskSettings2
    Dim currentUserName As String
    Dim currentDomainName As String
    Dim storedPassword As String
    Dim promptForCredentials As Boolean
#End Region

#Region "Constructor"
    Friend Sub New( _
                        ByVal settings As TaskSettings2)

        ' Only a starting value: UpdateView replaces it with the host's settings, and Update
        ' writes to whichever object is current at that time.
        taskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub


#End Region

#Region "Overridden Methods"
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        GridHelper.ShowRoundedCorners(Me.Handle)
        ' Re-reading the host's settings here means edits made on other pages of the same host are
        ' seen before the controls are filled.
        taskSettings = CType(GetSettingsHost(), ConfigureTaskSettings).Tasksettings
        sharePointSource = taskSettings.GetSharePointStorage().GetSharePointSource()
        ' The list is rebuilt before any selection is made, so BindCombo below can find the stored
        ' profile name.
        BindProfiles()
        If sharePointSource = StsProvider.Online Then
            IsOnlineCheckBox.Checked = True
            ProfileList.Text = String.Concat(Environment.UserDomainName, ResourceStrings.DomainUserSeparator(), Environment.UserName)
        Else
            IsOnlineCheckBox.Checked = False

            ' The current Windows identity plus the mask is the exact pair that Update later
            ' recognises to keep the NTLM-for-Office-365 flag set.
            If taskSettings.GetSharePointStorage().IsNtlmForOffice365() Then
                ProfileList.Text = String.Concat(Environment.UserDomainName, ResourceStrings.DomainUserSeparator(), Environment.UserName)
                PasswordTextBox.Text = ResourceStrings.StoredPasswordMask()
                PasswordTextBox.Tag = ResourceStrings.StoredPasswordTag()
                SpecifiedCredentialRadioButton.Checked = True
            Else

                SpecifiedCredentialRadioButton.Checked = True
                ' A known profile is selected, with the mask standing in for its saved password.
                ' An unknown name is shown as typed, and focus moves to the password box so a
                ' password can be entered.
                If AccountValidator.ProfileExists(taskSettings.GetSharePointStorage().GetProfileName()) Then
                    BindCombo(ProfileList, taskSettings.GetSharePointStorage().GetProfileName())
                    PasswordTextBox.Text = ResourceStrings.StoredPasswordMask()
                    PasswordTextBox.Tag = ResourceStrings.StoredPasswordTag()
                Else
                    ProfileList.Text = taskSettings.GetSharePointStorage().GetProfileName()
                    PasswordTextBox.Focus()
                End If
            End If

        End If
    End Sub

    Public Overrides Sub Update()
        MyBase.Update()

        If IsOnlineCheckBox.Checked Then
            taskSettings.GetSharePointStorage().SetSharePointSource(StsProvider.Online)
            taskSettings.GetSharePointStorage().SetNtlmForOffice365(False)
            ' The profile name is cleared and then set to the current identity, so the final
            ' stored name is always DOMAIN, separator, user.
            taskSettings.GetSharePointStorage().SetProfileName(String.Empty)

            taskSettings.GetSharePointStorage().SetUseProfileCredential(False)
            taskSettings.GetSharePointStorage().SetProfileName(String.Concat(Environment.UserDomainName, ResourceStrings.DomainUserSeparator(), Environment.UserName))
            taskSettings.GetSharePointStorage().SetPromptCredentials(promptForCredentials)

        Else
            taskSettings.GetSharePointStorage().SetSharePointSource(StsProvider.None)
            taskSettings.GetSharePointStorage().SetPromptCredentials(False)

            If SpecifiedCredentialRadioButton.Checked Then
                ' Both checks ignore case. For example, if the text equals "CORP" plus the
                ' separator plus "jdoe" for that logged-on user, and the box still shows the mask,
                ' the NTLM path is chosen and no profile password is touched.
                If (String.Equals(ProfileList.Text, String.Concat(Environment.UserDomainName, ResourceStrings.DomainUserSeparator(), Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ResourceStrings.StoredPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    taskSettings.GetSharePointStorage().SetNtlmForOffice365(True)
                    taskSettings.GetSharePointStorage().SetProfileName(String.Concat(Environment.UserDomainName, ResourceStrings.DomainUserSeparator(), Environment.UserName))
                    taskSettings.GetSharePointStorage().SetUseProfileCredential(False)
                Else
                    taskSettings.GetSharePointStorage().SetNtlmForOffice365(False)
                    taskSettings.GetSharePointStorage().SetProfileName(ProfileList.Text)
                    Dim password As String
                    Dim profilememoryName As String = ProfileList.Text
                    password = PasswordTextBox.Text
                    ' The mask means "unchanged", so storedPassword is used in its place; this
                    ' keeps the literal mask text from being saved as a password.
                    If String.Compare(ResourceStrings.StoredPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        password = storedPassword
                    Else
                        password = PasswordTextBox.Text
                    End If

                    ' An existing profile goes through ValidateCredential and a new name through
                    ' UpdateOrAddCredential. Neither result is checked here, so Update carries on
                    ' either way.
                    If AccountValidator.ProfileExists(profilememoryName) Then
                        AccountValidator.ValidateCredential(profilememoryName, password)
                    Else
                        AccountValidator.UpdateOrAddCredential(profilememoryName, password)
                    End If

                    taskSettings.GetSharePointStorage().SetUseProfileCredential(True)

                    ' Rebuilding the list makes a newly added profile appear in the dropdown.
                    BindProfiles()
                End If
            End If
        End If

        ' The host is marked dirty whichever branch ran.
        GetSettingsHost().SetDirty(Me)

    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If MyBase.DoesPageContainValidData() = False Then
            Return False
        End If

        ' Trim makes a name of only spaces count as empty. The check applies only in
        ' specified-credential mode.
        If SpecifiedCredentialRadioButton.Checked AndAlso Trim(ProfileList.Text) = String.Empty Then
            SetErrorMessage(ProfileList, ResourceStrings.ProfileRequiredMessage())
            If ProfileList.CanFocus Then
                ProfileList.Focus()
            End If
            Return False
        End If

        Return True
    End Function
#End Region

    Public ReadOnly Property UserName() As String
        Get
            Return currentUserName
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return currentDomainName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return storedPassword
        End Get
    End Property

#Region "Designer Event Handlers"

    ''' <summary>
    ''' Any keystroke in the profile box removes the mask, so Update saves the typed password
    ''' instead of reusing the stored one.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' We should not take into consideration the Key Press Event. If user enters some Key we simply reset the Pass word Text Box.
        PasswordTextBox.Text = ""


    End Sub

    ''' <summary>
    ''' Picking a listed profile puts the mask back, which tells Update to reuse that profile's
    ''' stored password.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        UpdateDirtyState(True)
        InitializeProvider(ProfileList)
        BindCombo(ProfileList, ProfileList.Text)
        PasswordTextBox.Text = ResourceStrings.StoredPasswordMask()
        PasswordTextBox.Tag = ResourceStrings.StoredPasswordTag()
    End Sub

    ''' <summary>
    ''' Clearing the items drops the current selection, so callers that need one must re-select it
    ''' through BindCombo.
    ''' </summary>
    Private Sub BindProfiles()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AccountValidator.GetProfileListing(False))
    End Sub

    Private Sub BindCombo(ByVal profilecombo As ComboBox, ByVal profilename As String)
        Try
            ' FindStringExact returns -1 when there is no match, and setting that index clears the
            ' selection. Any exception is written to the error log and not rethrown.
            Dim index As Integer = profilecombo.FindStringExact(profilename)
            If profilecombo.Items.Count > 0 Then
                profilecombo.SelectedIndex = index
            End If
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SourcePageLogSource(), ResourceStrings.BindComboLogAction(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog can add or remove profiles, so the list is rebuilt after it closes. The page is
    ''' marked dirty even if nothing changed.
    ''' </summary>
    Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Dim ProfileForm As New ProfileDialog
        ProfileForm.ShowDialog(Me)
        ProfileForm.Dispose()
        BindProfiles()
        UpdateDirtyState(True)
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        UpdateDirtyState(True)
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        'set text to empty so that the new password is taken in the next update.
        PasswordTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Handles both the radio button and the online checkbox. The credential panel is enabled only
    ''' while a specified credential is chosen.
    ''' </summary>
    Private Sub SpecifiedCredentialRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpecifiedCredentialRadioButton.CheckedChanged, IsOnlineCheckBox.CheckedChanged
        UserContextPanel.Enabled = SpecifiedCredentialRadioButton.Checked
        EnaleShowWarmingOnPrmptCred()
        UpdateDirtyState(True)
    End Sub


    ''' <summary>
    ''' Refreshes the prompt-related state through EnaleShowWarmingOnPrmptCred and marks the page
    ''' dirty, in the same way as the credential handler above.
    ''' </summary>
    Private Sub ImportDropDown_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnaleShowWarmingOnPrmptCred()
        UpdateDirtyState(True)
    End Sub

#End Region


End Class
End Namespace
