' Shows a login dialog that lets the user either run as the current Windows account or enter
' another account, optionally picked from stored credential profiles. Opening the dialog fills the
' profile list and picks a mode from the incoming user name. The password box's Tag is the shared
' flag between handlers: when it equals StoredPasswordTag, the box holds only a placeholder, and
' the real password comes from the stored profile. Any edit to the box clears that flag. On OK the
' entries are validated, the real password is resolved, and the profile is saved if asked.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage
Imports System.Net

Namespace App.CredentialPrompts


    Public Class LoginDialog
        Implements ICredentialDialog

#Region " Declarations "

        ''' <summary>
        ''' Only stored and returned through CredentialChanged. Nothing in this class sets it.
        ''' </summary>
        Private _credentialChanged As Boolean = False

#End Region

#Region " RefPoint2Conn "

        Public Property UseCurrentUserContext() As Boolean Implements ICredentialDialog.UseCurrentUserContext
            Get
                Return optCurrentUserContext.Checked
            End Get
            Set(ByVal Value As Boolean)
                optCurrentUserContext.Checked = Value
            End Set
        End Property

        Public Property UserName() As String Implements ICredentialDialog.UserName
            Get
                Return profileListCombo.Text
            End Get
            Set(ByVal Value As String)
                profileListCombo.Text = Value
            End Set
        End Property

        Public Property StoreCurrentUserCredential() As Boolean Implements ICredentialDialog.StoreCurrentUserCredential
            Get
                Return chkRememberMe.Checked
            End Get
            Set(ByVal Value As Boolean)
                chkRememberMe.Checked = Value
            End Set
        End Property

        Public Property CredentialChanged() As Boolean Implements ICredentialDialog.CredentialChanged
            Get
                Return _credentialChanged
            End Get
            Set(ByVal Value As Boolean)
                _credentialChanged = Value
            End Set
        End Property

        ''' <summary>
        ''' Resolves credentials in order: the process's default credentials, then the stored
        ''' profile when the password box still carries the stored tag, then a NetworkCredential
        ''' split into user and domain when the name parses.
        ''' </summary>
        Public ReadOnly Property Credential() As System.Net.ICredentials Implements ICredentialDialog.Credential
            Get
                If UseCurrentUserContext Then
                    Return System.Net.CredentialCache.DefaultCredentials
                Else
                    Dim domain As String = String.Empty
                    Dim password As String
                    Dim parsedUserName As String = String.Empty

                    password = Me.txtPassword.Text

                    ' The tag survives only while the placeholder is untouched, because
                    ' txtPassword_TextChanged clears it on any edit.
                    If String.Compare(CStr(Me.txtPassword.Tag), StoredPasswordTag, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        Return AppUtilities.CredentialProfiles.GetStoredCredential(profileListCombo.Text)
                    ElseIf AppUtilities.CredentialParser.TryParseUserName(profileListCombo.Text, parsedUserName, domain) Then
                        Return New System.Net.NetworkCredential(parsedUserName, password, domain)
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("LoginDialog", "Can't connect to the Sharepoint Server", _
                                                                 "Please enter proper login details.")
                        ' An unparsable name is logged and passed on as entered, with no domain,
                        ' together with the entered password.
                        Return New System.Net.NetworkCredential(profileListCombo.Text, password)
                    End If
                End If
            End Get
        End Property


#End Region

#Region " Methods "

        'Controls that allow updating external user
        'credentials
#Region " Using External User Details "

        Private Sub optUseUserContext_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUseUserContext.CheckedChanged
            ' One switch enables or disables every control used for entering another account's
            ' details.
            Dim _enabled As Boolean = optUseUserContext.Checked
            UserNameLabel.Enabled = _enabled
            PasswordLabel.Enabled = _enabled
            ExampleLabel.Enabled = _enabled
            profileListCombo.Enabled = _enabled
            txtPassword.Enabled = _enabled
            chkRememberMe.Enabled = _enabled
            Me.ProfileBrowseButton.Enabled = _enabled
        End Sub

        Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
            ' The profile dialog is modal and is disposed as soon as it closes. The list is then
            ' reloaded so a profile added there shows up at once.
            Using addnewProfile As New CredentialDialog
                addnewProfile.ShowDialog(Me)
            End Using

            'Refresh the combobox
            UpdateProfileList()
        End Sub


#End Region

#Region " Handling OK "

        Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            If ValidateSelections() Then
                If Not Me.UseCurrentUserContext Then

                    Dim password As String
                    Dim selectedUserName As String = Me.UserName
                    password = txtPassword.Text

                    ' The box still shows the placeholder, so the real password is taken from the
                    ' stored profile through Credential. The cast assumes that path returns a
                    ' NetworkCredential.
                    If String.Compare(NewPasswordText, password, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        Dim storedCredential As NetworkCredential = CType(Me.Credential, NetworkCredential)
                        password = storedCredential.Password
                    End If

                    ' An existing profile is updated in place and a new name is added, so a name
                    ' never gets two profiles.
                    If chkRememberMe.Checked Then
                        If AppUtilities.CredentialProfiles.ProfileExists(selectedUserName) Then
                            AppUtilities.CredentialProfiles.UpdateProfile(selectedUserName, password)
                        Else
                            AppUtilities.CredentialProfiles.AddProfile(selectedUserName, password)
                        End If
                    End If
                End If
                ' Reached whenever validation passes, whether or not the profile was saved.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End Sub

#End Region

#Region " Handling Form "

        ''' <summary>
        ''' Checks the name only when the other-account option is on; the current-user mode always
        ''' passes.
        ''' </summary>
        Private Function ValidateSelections() As Boolean

            If optUseUserContext.Checked Then
                ' The name is trimmed first, so surrounding spaces count neither as a name nor as
                ' a separator position.
                Dim enteredName As String = Me.profileListCombo.Text.Trim()
                Dim firstIndex As Integer = enteredName.IndexOf("\"c)
                Dim lastIndex As Integer = enteredName.IndexOf("@"c)
                Dim maxLength As Integer = enteredName.Length - 1

                ' The user name cannot be empty. 
                If String.IsNullOrEmpty(enteredName) Then
                    MessageBox.Show("Please enter the user name.", "Login", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return False
                ElseIf firstIndex = 0 OrElse enteredName.LastIndexOf("\"c) = maxLength OrElse lastIndex = 0 OrElse enteredName.LastIndexOf("@"c) = maxLength Then
                    MessageBox.Show("Please enter the valid user name in this format <domain\username> or <username@domain.com>.", Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
            End If
            Return True
        End Function

        Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

#End Region

#Region " Combobox change events "

        Private Sub Login_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
            ' Refresh the combobox
            Me.Refresh()
            UpdateProfileList()
            Dim currentUser As String = String.Concat(System.Environment.UserDomainName, "\", System.Environment.UserName)
            ' A matching or empty name selects current-user mode. Both sides of Or are always
            ' evaluated.
            If (String.Compare(currentUser, UserName, StringComparison.InvariantCultureIgnoreCase) = 0) Or String.IsNullOrEmpty(UserName) Then
                UseCurrentUserContext = True
            Else
                optUseUserContext.Checked = True
                If (AppUtilities.CredentialProfiles.ProfileExists(profileListCombo.Text)) Then
                    ' If password is already stored for the user, find the current
                    ' user and select it - if not , set the password text box as
                    ' BLANK
                    FindUser(profileListCombo, UserName)
                    ' Text is set before Tag because setting Text raises TextChanged, which clears
                    ' the Tag; the reverse order would lose the stored flag.
                    Me.txtPassword.Text = NewPasswordText
                    Me.txtPassword.Tag = StoredPasswordTag
                Else
                    'set the user name in the profilelistcombo, discard the stored
                    'password and  focus the password field
                    Me.profileListCombo.Text = UserName
                    ' No stored password exists for this name, so focus goes to the password box
                    ' for typing.
                    Me.txtPassword.Focus()
                End If
            End If
        End Sub

        Private Sub FindUser(ByVal CurrentComboBox As System.Windows.Forms.ComboBox, ByVal searchName As String)

            Try
                ' FindStringExact returns -1 when no item matches, so a missing name clears the
                ' selection.
                Dim current As Integer = CurrentComboBox.FindStringExact(searchName)
                If (CurrentComboBox.Items.Count > 0) Then
                    CurrentComboBox.SelectedIndex = current
                End If
            Catch ex As Exception
                ' Failures are logged and swallowed, so a lookup problem never stops the dialog.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Login: ", "Find User Method", ex.Message)
            End Try

        End Sub

        Private Sub UpdateProfileList()
            ' The list is cleared first so reloading never duplicates names.
            profileListCombo.Items.Clear()
            profileListCombo.Items.AddRange(AppUtilities.CredentialProfiles.GetProfileNames(False))
        End Sub

        Private Sub profileListCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles profileListCombo.KeyPress
            ' Typing a name empties the password, and through TextChanged drops the stored flag. A
            ' hand-typed name therefore never reuses a stored password.
            txtPassword.Text = ""
        End Sub

        Private Sub profileListCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles profileListCombo.SelectedIndexChanged
            'Assign the previously stored password 
            FindUser(profileListCombo, profileListCombo.Text)
            ' Again Text before Tag, so the stored flag set on the next line is not wiped by
            ' TextChanged.
            txtPassword.Text = NewPasswordText
            txtPassword.Tag = StoredPasswordTag
        End Sub

        Private Sub profileListCombo_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles profileListCombo.SelectionChangeCommitted
            'set the password as BLANK when the user changes his selection In Use another user profile.
            txtPassword.Text = ""
        End Sub

        Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
            ' Any change to the password, including one made in code, marks it as typed rather
            ' than stored.
            Me.txtPassword.Tag = ""
        End Sub

#End Region

#End Region

#Region " Constructor "

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(ByVal showRememberMe As Boolean)
            Me.New()
            ' Hiding the remember-me box also shrinks the form to 370 by 301 to close the empty
            ' space.
            Me.chkRememberMe.Visible = showRememberMe
            If Not showRememberMe Then
                ' Reduce the size of the form
                Me.Size = CType(New Point(370, 301), Size)
            End If
        End Sub

#End Region

    End Class
End Namespace
