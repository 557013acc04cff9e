' Builds the network credentials for a SharePoint connection from a dialog, choosing either the
' current Windows user's default credentials or an account typed or picked from stored profiles.
' When the form is first shown, it fills the profile list and picks a mode from the preset
' UserName. The password box's Tag marks whether the password belongs to a stored profile, and the
' Credentials property reads that marker to choose how it builds its result. Any edit to the
' password text clears the marker, so the marker must be set after the text.
Imports System.Net
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard
Namespace SharePointConnection
Public Class CredentialsForm

    Public Property UseCurrentUserContext() As Boolean
        Get
            Return optCurrentUserContext.Checked
        End Get
        Set(ByVal value As Boolean)
            optCurrentUserContext.Checked = value

        End Set
    End Property

    Public Property UserName() As String
        Get
            Return ProfileList.Text
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Uses stored-profile credentials when the marker is present; otherwise it splits the typed
    ''' name into account and domain. If splitting fails, it logs and falls back to the default
    ''' credentials.
    ''' </summary>
    Public ReadOnly Property Credentials() As System.Net.ICredentials
        Get
            If UseCurrentUserContext Then
                Return CredentialCache.DefaultCredentials
            End If
            Dim domain As String = String.Empty, password As String, accountName As String = String.Empty
            password = txtPassword.Text

            If String.Compare(CStr(txtPassword.Tag), UiText.cxa(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return AppEnvironmentHost.ProfileHelper.GetProfileCredential(ProfileList.Text)
            Else
                If AppEnvironmentHost.CredentialLookup.SplitUserAndDomain(ProfileList.Text, accountName, domain) Then
                    Return New NetworkCredential(accountName, password, domain)
                End If
            End If
            ' Fallback to default network
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.cxb(), UiText.cxh(), UiText.cxi())
            Return CredentialCache.DefaultCredentials
        End Get
    End Property


    ''' <summary>
    ''' Handles both option buttons, so account fields are enabled only while the explicit-account
    ''' option is checked.
    ''' </summary>
    Private Sub optUseUserContext_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUseUserContext.CheckedChanged, optCurrentUserContext.CheckedChanged
        Dim c As Boolean = optUseUserContext.Checked
        Label2.Enabled = c : Label3.Enabled = c : StoredProfilePanel.Enabled = c : txtPassword.Enabled = c
        ExampleLabel.Enabled = c
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateForm() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks only in explicit-account mode, rejecting an empty name or one that starts or ends
    ''' with either separator string. Current-user mode always passes.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Dim success As Boolean = True
        Dim uname As String = String.Empty
        If optUseUserContext.Checked Then
            uname = ProfileList.Text
            If String.IsNullOrEmpty(uname) Then
                MessageBox.Show(UiText.cxd(), _
                                UiText.cuy(), MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
                Return False
            End If
            If uname.StartsWith(UiText.cut()) Or uname.EndsWith(UiText.cut()) Or uname.StartsWith(UiText.cxe()) Or uname.EndsWith(UiText.cxe()) Then
                MessageBox.Show(UiText.cxf(), _
                            UiText.cxg(), MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
                Return False
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' The static flag keeps list population and mode selection to the first Shown event, even if
    ''' the form is shown again.
    ''' </summary>
    Private Sub Credentials_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Static loadCompleted As Boolean = False
        Dim currentUser As String, profileName As String
        Me.Refresh()
        If Not loadCompleted Then
            PopulateCredentials()
            loadCompleted = True
            ' Builds the current Windows identity in the same separator form as a profile name, so
            ' it can be compared with UserName without regard to case.
            currentUser = Environment.UserDomainName & UiText.cut() & Environment.UserName
            profileName = UserName
            If String.Compare(currentUser, profileName, True) = 0 Or String.IsNullOrEmpty(profileName) Then
                UseCurrentUserContext = True
            Else
                optUseUserContext.Checked = True
                If AppEnvironmentHost.ProfileHelper.ProfileExists(profileName) Then
                    SetSelectedProfile(ProfileList, profileName)
                    ' The text is set before the Tag because setting the text raises TextChanged,
                    ' which clears the Tag.
                    txtPassword.Text = UiText.cwz()
                    txtPassword.Tag = UiText.cxa()
                Else
                    ' An unknown name is kept as typed, and focus moves to the password so the
                    ' user can enter one.
                    ProfileList.Text = profileName
                    txtPassword.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub PopulateCredentials()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetStoredProfileNames(False))
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when there is no match, so setting SelectedIndex to -1 clears the
    ''' selection. Any exception is logged rather than raised.
    ''' </summary>
    Private Sub SetSelectedProfile(ByVal cmb As ComboBox, ByVal ProfileName As String)
        Try
            Dim i As Integer = cmb.FindStringExact(ProfileName)
            If cmb.Items.Count > 0 Then
                cmb.SelectedIndex = i
            End If
        Catch idEx As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.cxb(), UiText.cxc(), idEx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The profile manager may add or remove profiles, so the list is reloaded after it closes.
    ''' </summary>
    Private Sub CtlProfileBrowse1_DeleteProfile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Using m_AccountManagement As New CredentialManagerForm
            m_AccountManagement.ShowDialog(Me)
        End Using
        PopulateCredentials()
    End Sub

    ''' <summary>
    ''' Typing a name clears the password, and TextChanged then also drops the stored-profile
    ''' marker.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        txtPassword.Text = ""
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SetSelectedProfile(ProfileList, ProfileList.Text)
        ' Marks the password as belonging to the selected stored profile. The order is the same as
        ' on first show, so the marker survives.
        txtPassword.Text = UiText.cwz()
        txtPassword.Tag = UiText.cxa()
    End Sub
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        txtPassword.Text = ""
    End Sub

    ''' <summary>
    ''' Any change to the password text, including a user edit, means it is no longer the stored
    ''' profile's password.
    ''' </summary>
    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        txtPassword.Tag = ""
    End Sub
End Class
End Namespace
