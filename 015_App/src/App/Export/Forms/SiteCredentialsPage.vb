' Wizard page that collects the credentials and authentication mode for the export's source site,
' moving them between the combo boxes and the password box and TaskSettings.SourceSite. Load fills
' the controls from the settings. Validate checks the user name and builds a NetworkCredential,
' which Save later reads. Save writes the mode back and either flags the logged-on user or adds or
' updates a stored credential profile. Combo index 3 is the Office365/ADFS choice: it skips the
' user checks, and the stored-profile panel is disabled while it is selected.
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.Exporting.Services
Imports Pelvera.SPListX.Shared
Imports AppEnvironment
Imports Logging

Namespace App.Export.Forms
Public Class SiteCredentialsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    Private settings As TaskSettings
    Private _userName As String
    Private _domainName As String
    ''' <summary>
    ''' Copied from the settings in Load and set from the combo in Validate; Save writes it back
    ''' before it checks the combo.
    ''' </summary>
    Private providerMode As StsProvider = StsProvider.None

    Private _password As String

    ''' <summary>
    ''' Set only by Validate and read by Save when the password box still shows the PasswordString
    ''' placeholder, so Validate must run before Save for a stored profile.
    ''' </summary>
    Private credential As NetworkCredential


    Public Sub New(ByVal titleText As String, ByVal oSettings As TaskSettings)
        MyBase.New(titleText)
        settings = oSettings
        InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' An empty previous view name means this is the first page, so there is nothing to go
            ' back to.
            If Navigator.PreviousViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            ' An empty next view name marks the last page, where SupportsFinish is True instead.
            If Navigator.NextViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            If Navigator.NextViewName = String.Empty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return _userName
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return _domainName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return _password
        End Get
    End Property

    Public Overrides Sub Load()
        Try

            ' The combo is filled before the profile lookups below, so LoadComboSelectedIndex can
            ' find the saved profile among its items.
            PopulateProfileComboBox()

            providerMode = settings.SourceSite.Provider

            ' Office365 sites always use index 3 and only show the current Windows user, so the
            ' rest of the setup is skipped.
            If providerMode = StsProvider.Office365 Then
                AuthenticationModeCombo.SelectedIndex = 3
                ProfileList.Text = Environment.UserDomainName & SlashSeparator & Environment.UserName
                Exit Sub
            End If

            Select Case settings.SourceSite.AuthenticationMode
                Case SPAuthenticationMode.AutoDetect
                    AuthenticationModeCombo.SelectedIndex = 0
                Case SPAuthenticationMode.NTLM
                    AuthenticationModeCombo.SelectedIndex = 1
                Case SPAuthenticationMode.Claim
                    AuthenticationModeCombo.SelectedIndex = 2
                Case SPAuthenticationMode.ADFS
                    AuthenticationModeCombo.SelectedIndex = 3
            End Select
            ' When the logged-on user or a stored profile is used, the real password is never
            ' shown. The placeholder text goes in the box and the Tag is set to WindowsString.
            If (settings.SourceSite.UseCurrentlyLoggedOnUser = True) Then
                ProfileList.Text = Environment.UserDomainName & SlashSeparator & Environment.UserName
                PasswordTextBox.Text = PasswordString
                PasswordTextBox.Tag = WindowsString
            ElseIf (CredentialHelper.IsCredentialProfileExists(settings.SourceSite.DomainUserName) = True) Then
                LoadComboSelectedIndex(ProfileList, settings.SourceSite.DomainUserName)
                PasswordTextBox.Text = PasswordString
                PasswordTextBox.Tag = WindowsString
            Else
                ' A user with no stored profile still gets the name filled in, but the password
                ' must be typed again, so focus goes to the password box.
                ProfileList.Text = settings.SourceSite.DomainUserName
                PasswordTextBox.Focus()
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(SPListX.Export, ProvideDetailLoadError, ex.Message)
        Finally
            ' The base Load runs in Finally, so it happens even when filling the controls throws.
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            settings.SourceSite.Provider = providerMode

            ' Index 3 forces ADFS with the Office365 provider and the current Windows user, and it
            ' never saves credentials, so the profile and password controls are ignored.
            If AuthenticationModeCombo.SelectedIndex = 3 Then
                settings.SourceSite.Provider = StsProvider.Office365
                settings.SourceSite.UseCurrentlyLoggedOnUser = False
                settings.SourceSite.DomainUserName = Environment.UserDomainName & SlashSeparator & Environment.UserName
                settings.SourceSite.SaveCredentials = False

                settings.SourceSite.AuthenticationMode = SPAuthenticationMode.ADFS
                Exit Sub
            End If

            ' This default covers any index outside 0 to 2, such as -1 when nothing is selected.
            settings.SourceSite.AuthenticationMode = SPAuthenticationMode.AutoDetect
            Select Case AuthenticationModeCombo.SelectedIndex
                Case 0
                    settings.SourceSite.AuthenticationMode = SPAuthenticationMode.AutoDetect
                Case 1
                    settings.SourceSite.AuthenticationMode = SPAuthenticationMode.NTLM
                Case 2
                    settings.SourceSite.AuthenticationMode = SPAuthenticationMode.Claim
            End Select

            If (String.Equals(ProfileList.Text,
                              Environment.UserDomainName & SlashSeparator & Environment.UserName,
                              StringComparison.InvariantCultureIgnoreCase)) _
                AndAlso (String.Compare(PasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then

                settings.SourceSite.UseCurrentlyLoggedOnUser = True
                settings.SourceSite.DomainUserName = Environment.UserDomainName & SlashSeparator & Environment.UserName
                settings.SourceSite.SaveCredentials = False
            Else
                settings.SourceSite.UseCurrentlyLoggedOnUser = False
                settings.SourceSite.DomainUserName = ProfileList.Text
                settings.SourceSite.DomainUserNameToPerformTrialSearch = ProfileList.Text

                Dim userName As String = ProfileList.Text
                Dim password As String = PasswordTextBox.Text
                ' The placeholder means the password was not retyped, so the real one comes from
                ' the credential that Validate loaded from the stored profile.
                If (String.Compare(PasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    password = credential.Password
                Else
                    password = PasswordTextBox.Text
                End If

                ' Every save of a non-current user writes the profile. An existing profile gets
                ' the new password, and a new one is added, so the list can change.
                If CredentialHelper.IsCredentialProfileExists(userName) Then
                    CredentialHelper.UpdateCredentialProfile(userName, password)
                Else
                    CredentialHelper.AddCredentialProfile(userName, password)
                End If
                settings.SourceSite.SaveCredentials = True
                ' The list is refilled so that a profile added just now shows up in the combo.
                PopulateProfileComboBox()
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(SPListX.Export, ProvideDetailSaveError, ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        Try
            ' Exit Try jumps past the user-name checks to the final Return True, so Office365
            ' always passes validation.
            If AuthenticationModeCombo.SelectedIndex = 3 Then
                providerMode = StsProvider.Office365
                Exit Try
            Else
                providerMode = StsProvider.None
            End If

            _userName = ProfileList.Text.Trim()
            ' IIf returns Object, so the chosen provider is converted on assignment. The result
            ' matches the providerMode just set.
            settings.SourceSite.Provider = IIf(AuthenticationModeCombo.SelectedIndex = 3, StsProvider.Office365, StsProvider.None)

            If String.IsNullOrEmpty(_userName) Then
                ShowMessage(ProfileList, UsernamEmptyMessage, NeedInput, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            ElseIf ((_userName.Trim.StartsWith(SlashSeparator)) Or (_userName.Trim.EndsWith(SlashSeparator)) Or (_userName.Trim.StartsWith(atSymbol)) Or (_userName.Trim.EndsWith(atSymbol))) Then
                ShowMessage(ProfileList, UsernamEmptyMessage1, NeedInput, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            If (String.Equals(ProfileList.Text,
                                Environment.UserDomainName & SlashSeparator & Environment.UserName,
                                StringComparison.InvariantCultureIgnoreCase)) _
                AndAlso (String.Compare(PasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then

                credential = CredentialCache.DefaultNetworkCredentials
            ElseIf (String.Compare(PasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                credential = CredentialHelper.GetCredentialProfile(_userName)
            Else
                _password = PasswordTextBox.Text
                AppPaths.DecomposeUserDomian(ProfileList.Text, _userName, _domainName)
                credential = New NetworkCredential(_userName, _password, _domainName)
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(SPListX.Export, ProvideDetailValidateError, ex.Message)
            ' Any exception, for example from the profile lookup, is logged and fails validation,
            ' so the page does not move on.
            Return False
        End Try
        Return True

    End Function

    Private Sub PopulateProfileComboBox()
        ' Clearing the items first stops a repeated call from listing each profile twice.
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(CredentialHelper.GetCredentialProfiles(False))
    End Sub

    Private Sub LoadComboSelectedIndex(ByVal box As ComboBox, ByVal item As String)
        Try
            Dim index As Integer
            ' FindStringExact returns -1 when the name is not in the list, which clears the
            ' selection. The count check only skips the assignment on an empty list.
            index = box.FindStringExact(item)
            If box.Items.Count > 0 Then
                box.SelectedIndex = index
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ResourceProvider.GetImportTaskLoadError, ProvideGenericLoadError, ex.Message)
        End Try
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        Refresh()
        ' Any typing in the password box clears the WindowsString tag, which marks the password as
        ' entered by hand.
        PasswordTextBox.Tag = ""
        IsDirty = True
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ProfileList.KeyPress
        Refresh()
        ' Typing in the profile box blanks the password, so a stored profile's placeholder cannot
        ' stay next to a different user name.
        PasswordTextBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
        ' Picking a name that has a stored profile fills in the placeholder instead of asking for
        ' the password.
        If CredentialHelper.IsCredentialProfileExists(ProfileList.Text) Then
            LoadComboSelectedIndex(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = PasswordString
            PasswordTextBox.Tag = WindowsString
        End If
        Refresh()
        IsDirty = True
    End Sub

    Private Sub ProfileList_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedValueChanged
        IsDirty = True
        Refresh()
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        IsDirty = True
        PasswordTextBox.Text = ""
        Refresh()
    End Sub

    Private Sub ComboBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.TextChanged
        IsDirty = True
        Refresh()
    End Sub

    Private Sub Label1_LinkClicked(ByVal sender As Object, ByVal e As EventArgs)
        Process.Start(KnowledgeBaseArticleLinkText, AppPaths.HelpUrl() & SharePointLoginControlSubTopicLink)
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileManagerButton.Click

        Dim f As New SearchResultsUI.ConnectionDialog
        f.ShowDialog(Me)
        f.Dispose()

        ' The current text is kept before the dialog's changes are reloaded, because clearing the
        ' items can reset it. The name is then selected again if it still exists.
        Dim profileName As String = ProfileList.Text

        PopulateProfileComboBox()
        Refresh()
        LoadComboSelectedIndex(ProfileList, profileName)
        IsDirty = True
    End Sub

    Private Sub RadioButtonEvt(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
    End Sub

    Private Sub AuthenticationModeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationModeCombo.SelectedIndexChanged
        ' The stored-profile panel is disabled for index 3 because Save and Validate never read
        ' those controls in Office365 mode.
        If AuthenticationModeCombo.SelectedIndex = 3 Then
            StoredProfilePanel.Enabled = False
        Else
            StoredProfilePanel.Enabled = True
        End If
        IsDirty = True
    End Sub
End Class
End Namespace
