' A user control that gathers a user name, through an editable combo of stored profile names, and
' a password, and tells callers whether the current Windows account should be used. Load fills the
' combo with the current domain and user name and with the profile names from the credential
' store. The password box shows a placeholder, and its Tag marks whether that placeholder is still
' untouched. Every text change clears the Tag, so code that resets the placeholder must set Text
' before Tag. The Tag is what separates the current-user context from typed credentials.
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Common

Namespace ActivityLogReports
Public Class CredentialDialog

    Inherits System.Windows.Forms.UserControl
    Implements ICredentialDialogAdvanced

    Private defaultProfileName As String

    Private _storeCurrent As Boolean

    Private _profileStored As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub CredentialDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Text assignment raises TextChanged, which clears the Tag, so the Tag line must stay
        ' after it or the untouched marker is lost.
        Me.Refresh()
        ProfileList.Text = Environment.UserDomainName + MY_LITERALS.DOMAIN_ACCOUNT_SEPERATOR + Environment.UserName
        PasswordTextBox.Text = Literals.PASSWORD_INDICATIOR
        PasswordTextBox.Tag = MY_LITERALS.PASSWORD_INDICATIOR
        PopulateProfiles()
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing a user name drops the placeholder, and through TextChanged the Tag too, so
        ' UseCurrentUserContext turns False until a profile is picked again.
        PasswordTextBox.Text = ""
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        ' Selecting a list entry restores the placeholder. A stored profile's password is never
        ' loaded into the box.
        SetProfileCredentials(ProfileList, ProfileList.Text)
        PasswordTextBox.Text = Literals.PASSWORD_INDICATIOR
        PasswordTextBox.Tag = MY_LITERALS.PASSWORD_INDICATIOR
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        PasswordTextBox.Text = ""
    End Sub

    Public Property UserName() As String Implements ICredentialDialog.UserName
        Get
            Return ProfileList.Text
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property

    Public Property SelectedProfile() As String
        Get
            ' Returns Nothing when no list entry is selected.
            Return ProfileList.SelectedItem
        End Get
        Set(ByVal value As String)
            defaultProfileName = value
            SetProfileCredentials(ProfileList, value)
        End Set
    End Property

    Public Property UseCurrentUserContext() As Boolean Implements ICredentialDialog.UseCurrentUserContext
        Get
            Dim currentUser As String = Environment.UserDomainName + MY_LITERALS.DOMAIN_ACCOUNT_SEPERATOR + Environment.UserName
            ' True only when both hold: the combo shows the current account, compared
            ' case-insensitively, and the password box still holds the untouched placeholder.
            ' Editing either one makes it False.
            If String.Compare(currentUser, ProfileList.Text, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso
                String.Compare(PasswordTextBox.Tag, MY_LITERALS.PASSWORD_INDICATIOR, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                PasswordTextBox.Text = Literals.PASSWORD_INDICATIOR
                PasswordTextBox.Tag = MY_LITERALS.PASSWORD_INDICATIOR
            Else
                ' Clearing the text also clears the Tag through TextChanged, which ends the
                ' current-user context.
                PasswordTextBox.Text = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks run in order and stop at the first failure, each with its own message box: an empty
    ''' trimmed name; a name that starts or ends with the domain separator or the local-machine
    ''' prefix, such as a domain typed with no account after it; then an empty password. The
    ''' placeholder counts as a password here.
    ''' </summary>
    Private Function IsValid() As Boolean

        Dim enteredUser As String = ProfileList.Text.Trim()

        If String.IsNullOrEmpty(enteredUser) Then
            MessageBox.Show(MY_LITERALS.ENTER_USERNAME, MY_LITERALS.REQUIRED_VALUE_NOTIFIER, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If (enteredUser.StartsWith(MY_LITERALS.DOMAIN_ACCOUNT_SEPERATOR) Or enteredUser.EndsWith(MY_LITERALS.DOMAIN_ACCOUNT_SEPERATOR) Or
            enteredUser.StartsWith(MY_LITERALS.LOCAL_MACHINE_ACCOUNT_PREFIX) Or enteredUser.EndsWith(MY_LITERALS.LOCAL_MACHINE_ACCOUNT_PREFIX)) Then
            MessageBox.Show(MY_LITERALS.INVALID_FORMAT, MY_LITERALS.INVALID_FORMAT_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If String.IsNullOrEmpty(PasswordTextBox.Text) Then
            MessageBox.Show(MY_LITERALS.ENTER_PASSWORD, MY_LITERALS.REQUIRED_VALUE_NOTIFIER, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True
    End Function

    Private Sub SetProfileCredentials(ByVal profileCombo As ComboBox, ByVal profileName As String)

        Try
            ' FindStringExact returns -1 when no entry matches. Setting SelectedIndex to -1 clears
            ' the selection instead of failing.
            Dim index As Integer = profileCombo.FindStringExact(profileName)
            ' With an empty list no index is assigned, so the combo keeps its current text.
            If profileCombo.Items.Count > 0 Then
                profileCombo.SelectedIndex = index
            End If
        Catch ex As System.Exception
            '-- Write to log
            Logging.LogService.Instance.WriteToLog("ProxyPasswordUI.SetProfileCredentials()", "The profile with the name '{0}' was not found in the store.", ex.Message)
        End Try
    End Sub

    Private Sub PopulateProfiles()
        ProfileList.Items.Clear()
        ' Called again after the browse dialog closes, so the list is rebuilt from the store each
        ' time.
        ProfileList.Items.AddRange(Contracts.CredentialStore.GetProfileNames(False))
    End Sub

    Private Sub StoreCredentialToProfile()

        Dim enteredUser As String = ProfileList.Text.Trim()
        Dim password As String = PasswordTextBox.Text

        ' AmendProfile runs only for an existing profile whose password was edited (the Tag is no
        ' longer the marker). Every other case calls CreateProfile with whatever the password box
        ' holds.
        If Contracts.CredentialStore.IsProfileExists(enteredUser) AndAlso String.Compare(MY_LITERALS.PASSWORD_INDICATIOR, PasswordTextBox.Tag, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
            Contracts.CredentialStore.AmendProfile(enteredUser, password)
        Else
            Contracts.CredentialStore.CreateProfile(enteredUser, password)
        End If

    End Sub

    Public Property StoreCurrentUserCredential() As Boolean Implements ICredentialDialog.StoreCurrentUserCredential
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            _storeCurrent = value
        End Set
    End Property

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Runs on programmatic changes as well as typing, which is why the placeholder code sets
        ' Tag after Text.
        PasswordTextBox.Tag = ""
    End Sub

    Private Sub ProfileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim frmPass As New CollectRequests.SiteBrowserDialog()
        frmPass.ShowDialog(Me)
        frmPass.Dispose()
        ' Reloads the names so the combo matches the store as it stands once the dialog closes.
        PopulateProfiles()
    End Sub

End Class
End Namespace
