' Lets the user pick or type the account used for the export and exposes it through
' ICredentialsView. On load, the user name defaults to the current Windows domain and user. The
' password box then shows a mask, and its Tag marks the mask as standing for the current user's
' own logon rather than a typed password. Any edit to the password clears that Tag, so
' UseCurrentUserContext stays true only until the user types a password or picks another name. The
' combo box is filled from the application's credential store and is reloaded after the profile
' manager dialog closes.
Imports Pelvera.Windows.Management
Imports Pelvera.SharePoint.Remoting
Namespace ActivityLogExport
Public Class CredentialsControl
    Implements ICredentialsView

    Private m_SelectedUserName As String
    Private m_StoreCurrentUserCredential As Boolean
    ''' <summary>
    ''' Set to True by password edits and list selections; only the CredentialChanged setter clears
    ''' it again.
    ''' </summary>
    Private m_CredentialChanged As Boolean

    Private Sub OnControlLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Refresh()
        ' Builds the same domain, separator and user string that UseCurrentUserContext compares
        ' against, so the control starts in current-user mode.
        UserNameComboBox.Text = Environment.UserDomainName & ExportWizard.Strings2.DomainSeparator() & Environment.UserName
        PasswordTextBox.Text = ExportWizard.Strings2.PasswordMask()
        ' Tag is set after Text because setting Text raises TextChanged, which empties the Tag; in
        ' the other order the current-user marker would be wiped at once.
        PasswordTextBox.Tag = ExportWizard.Strings2.CurrentUserTag()
        LoadCredentials()
    End Sub

    Private Sub UserNameComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserNameComboBox.KeyPress
        ' Any keystroke in the user name blanks the password, and TextChanged then drops the
        ' current-user marker, so a typed name never keeps the mask.
        PasswordTextBox.Text = ""
    End Sub

    Private Sub UserNameComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectedIndexChanged
        SelectCredential(UserNameComboBox, UserNameComboBox.Text)
        PasswordTextBox.Text = ExportWizard.Strings2.PasswordMask()
        ' Text before Tag again, for the same TextChanged reason as on load.
        PasswordTextBox.Tag = ExportWizard.Strings2.CurrentUserTag()
        m_CredentialChanged = True
    End Sub

    Private Sub UserNameComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectionChangeCommitted
        PasswordTextBox.Text = ""
    End Sub

    Public Property UserName() As String Implements ICredentialsView.UserName
        Get
            Return UserNameComboBox.Text
        End Get
        Set(ByVal value As String)
            UserNameComboBox.Text = value
        End Set
    End Property

    Public Property SelectedUserName() As String
        Get
            ' SelectedItem is Nothing when no item is selected, so this can return Nothing even
            ' while Text holds a typed name.
            Return UserNameComboBox.SelectedItem
        End Get
        Set(ByVal value As String)
            m_SelectedUserName = value
            ' When this changes the selected index, SelectedIndexChanged fires, which resets the
            ' password mask and sets CredentialChanged.
            SelectCredential(UserNameComboBox, value)
        End Set
    End Property

    Public Property UseCurrentUserContext() As Boolean Implements ICredentialsView.UseCurrentUserContext
        Get
            Dim sCurrentUserName As String = Environment.UserDomainName & ExportWizard.Strings2.DomainSeparator() & Environment.UserName
            ' True only when the name matches the logged-on account, ignoring case, and the
            ' password box still carries the marker; a typed password gives False even for that
            ' same account.
            If String.Compare(sCurrentUserName, UserNameComboBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso String.Compare(PasswordTextBox.Tag, ExportWizard.Strings2.CurrentUserTag(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                PasswordTextBox.Text = ExportWizard.Strings2.PasswordMask()
                PasswordTextBox.Tag = ExportWizard.Strings2.CurrentUserTag()
            Else
                ' Emptying the text also clears the Tag through TextChanged, so the getter then
                ' returns False.
                PasswordTextBox.Text = String.Empty
            End If
        End Set
    End Property

    Private Function ValidateCredential() As Boolean
        Dim sUserName As String = UserNameComboBox.Text.Trim()
        If String.IsNullOrEmpty(sUserName) Then
            MessageBox.Show(ExportWizard.Strings2.UserNameRequiredMessage(), ExportWizard.Strings2.CredentialCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If
        If sUserName.StartsWith(ExportWizard.Strings2.DomainSeparator()) Or sUserName.EndsWith(ExportWizard.Strings2.DomainSeparator()) Or sUserName.StartsWith(ExportWizard.Strings2.AlternateSeparator()) Or sUserName.EndsWith(ExportWizard.Strings2.AlternateSeparator()) Then
            MessageBox.Show(ExportWizard.Strings2.InvalidUserNameMessage(), ExportWizard.Strings2.InvalidUserNameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If
        If String.IsNullOrEmpty(PasswordTextBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.PasswordRequiredMessage(), ExportWizard.Strings2.CredentialCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If
        Return True
    End Function

    Private Sub SelectCredential(ByVal pCredentialListComboBox As ComboBox, ByVal sCredentialName As String)
        Try
            ' FindStringExact ignores case and returns -1 when nothing matches; with items
            ' present, that -1 clears the selection instead of keeping the old one.
            Dim nIndex As Integer = pCredentialListComboBox.FindStringExact(sCredentialName)
            ' An empty list is left untouched, because there is nothing to select.
            If pCredentialListComboBox.Items.Count > 0 Then
                pCredentialListComboBox.SelectedIndex = nIndex
            End If
        Catch ex As Exception
            ' Failures are logged and swallowed, so callers such as the SelectedUserName setter
            ' never see them.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.CredentialLogSource(), ExportWizard.Strings2.SelectCredentialError(), ex.Message)
        End Try
    End Sub

    Private Sub LoadCredentials()
        ' Cleared first so a reload after the profile manager doesn't list names twice.
        UserNameComboBox.Items.Clear()
        UserNameComboBox.Items.AddRange(AppHost.CredentialStore.GetCredentialNames(False))
    End Sub

    Private Sub SaveCredential()
        Dim sUserName As String = UserNameComboBox.Text.Trim()
        Dim sPassword As String = PasswordTextBox.Text
        If AppHost.CredentialStore.CredentialExists(sUserName) Then
            If String.Compare(ExportWizard.Strings2.CurrentUserTag(), PasswordTextBox.Tag, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                AppHost.CredentialStore.UpdateCredential(sUserName, sPassword)
            Else
                AppHost.CredentialStore.AddCredential(sUserName, sPassword)
            End If
        Else
            AppHost.CredentialStore.AddCredential(sUserName, sPassword)
        End If
    End Sub

    Public Property StoreCurrentUserCredential() As Boolean Implements ICredentialsView.StoreCurrentUserCredential
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            m_StoreCurrentUserCredential = value
        End Set
    End Property

    Public Property CredentialChanged() As Boolean Implements ICredentialsView.CredentialChanged
        Get
            Return m_CredentialChanged
        End Get
        Set(ByVal value As Boolean)
            m_CredentialChanged = value
        End Set
    End Property

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Every password change drops the current-user marker, including the mask written by code,
        ' so code that wants the marker must set Tag after Text.
        PasswordTextBox.Tag = ""
        m_CredentialChanged = True
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim objCredentialManagerForm As MetadataViewer.ProfileManagerForm
        objCredentialManagerForm = New MetadataViewer.ProfileManagerForm
        ' The dialog is modal, so disposal and the reload wait until it closes; the reload picks
        ' up profiles added or removed there.
        objCredentialManagerForm.ShowDialog(Me)
        objCredentialManagerForm.Dispose()
        LoadCredentials()
    End Sub

    Private Sub UserNameComboBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserNameComboBox.KeyDown
        ' Closing the drop-down on each key keeps typing in the edit part rather than in the open
        ' list.
        UserNameComboBox.DroppedDown = False
    End Sub

End Class
End Namespace
