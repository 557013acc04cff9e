' Runs a credentials dialog that collects a user name, password, authentication mode and site
' address and exposes them to its caller through ICredentialsView. The caller sets it up with
' ConfigurePrompt and the properties, and the user picks a stored name from UserNameBox or types a
' new one. OK runs ValidateInput, then SaveCredential writes to CredentialStore, and only then
' does the dialog close. PasswordBox.Tag is shared state: it holds the current-user tag only while
' the box shows the current-user placeholder text. Any edit to the password text clears the tag,
' and UseCurrentUserContext and SaveCredential read it to tell a placeholder from a typed
' password.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataViewer
Partial Public Class CredentialsForm
    Implements ICredentialsView

    Private SelectedUserValue As String
    Private StoreCurrentUserCredentialValue As Boolean

    Public Sub New()
        InitializeComponent()
        AddHandler Shown, AddressOf CredentialsForm_Shown
    End Sub

    Private Sub UserNameBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserNameBox.KeyPress
        ' Typing in the user name makes any password already in the box stale, so it is cleared.
        PasswordBox.Text = String.Empty
    End Sub

    Private Sub UserNameBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameBox.SelectedIndexChanged
        ' Snaps the selection to the list entry whose text matches exactly, then shows the
        ' placeholder. Text is set before Tag because setting Text raises TextChanged, which
        ' clears Tag.
        SelectItem(UserNameBox, UserNameBox.Text)
        PasswordBox.Text = Strings2.CurrentUserCredentialText()
        PasswordBox.Tag = Strings2.CurrentUserCredentialTag()
    End Sub

    Private Sub UserNameBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameBox.SelectionChangeCommitted
        ' Clears the password when the user commits a choice from the list.
        PasswordBox.Text = String.Empty
    End Sub

    Private Sub PasswordBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordBox.TextChanged
        ' Any change to the password text, typed or set in code, drops the current-user marker, so
        ' code that sets the placeholder must set Tag after Text.
        PasswordBox.Tag = String.Empty
    End Sub
    Private Sub ManageUsersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageUsersButton.Click
        Using RC As New ProfileManagerForm
            RC.ShowDialog(Me)
        End Using

        ' Reloads the list after the modal profile dialog closes, so users added or removed there
        ' appear.
        LoadUsers()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' DialogResult is set only on valid input, so a failed check leaves the dialog open for
        ' correction.
        If ValidateInput() Then
            SaveCredential()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Function ValidateInput() As Boolean


        Dim UsrName As String = UserNameBox.Text.Trim

        If String.IsNullOrEmpty(UsrName) Then
            MessageBox.Show(Strings2.GetUserNameRequiredMessage(), Strings2.GetCredentialsTitle(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        ' Rejects a trimmed name that begins or ends with either separator, such as a domain part
        ' with nothing after the domain separator.
        If UsrName.StartsWith(Strings2.GetDomainSeparator()) Or UsrName.EndsWith(Strings2.GetDomainSeparator()) Or UsrName.StartsWith(Strings2.GetUpnSeparator()) Or UsrName.EndsWith(Strings2.GetUpnSeparator()) Then
            MessageBox.Show(Strings2.GetInvalidUserNameMessage(), Strings2.GetInvalidUserNameTitle(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        'Bug# 3292 - Even if we pass an Empty password, it is not authenticating pass values to the 
        'user if 'auto complete' is turned on
        If String.IsNullOrEmpty(PasswordBox.Text) Then
            ' The placeholder text is not empty, so a current-user selection passes this check.
            MessageBox.Show(Strings2.GetPasswordRequiredMessage(), Strings2.GetCredentialsTitle(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        Return True
    End Function

    Private Sub SelectItem(ByVal Cmb As ComboBox, ByVal Text As String)
        Try
            Dim Index As Integer = Cmb.FindStringExact(Text)
            ' If no entry matches, FindStringExact gives -1, which clears the selection. An empty
            ' list is skipped, and any exception is logged instead of being raised.
            If Cmb.Items.Count > 0 Then Cmb.SelectedIndex = Index
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogModuleName(), Strings2.GetLogMethodName(), ex.Message)
        End Try
    End Sub

    Private Sub LoadUsers()
        ' Clears the list before adding, so repeated calls do not duplicate entries.
        UserNameBox.Items.Clear()
        UserNameBox.Items.AddRange(CredentialStore.GetAll(False))
    End Sub

    Private Sub SaveCredential()

        Dim UsrName As String
        Dim Password As String

        UsrName = UserNameBox.Text.Trim
        Password = PasswordBox.Text
        ' A stored name is updated only when the tag is not the current-user tag, meaning the
        ' password was typed. CStr of a missing Tag gives Nothing, which compares as different, so
        ' a cleared tag counts as typed. A stored name still showing the placeholder is left
        ' untouched, and an unknown name is added.
        If CredentialStore.CredentialExists(UsrName) AndAlso String.Compare(Strings2.CurrentUserCredentialTag(), CStr(PasswordBox.Tag), StringComparison.InvariantCultureIgnoreCase) <> 0 Then
            CredentialStore.UpdateCredentialInternal(UsrName, Password)
        ElseIf Not CredentialStore.CredentialExists(UsrName) Then
            CredentialStore.AddCredential(UsrName, Password)
        End If
    End Sub

    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.BrowsableAttribute(False)> _
    Property UserName() As String Implements ICredentialsView.UserName
        Get
            Return UserNameBox.Text
        End Get
        Set(ByVal value As String)
            UserNameBox.Text = value
        End Set
    End Property

    Public Property SelectedUser As String Implements ICredentialsView.SelectedUser
        Get
            ' Gives Nothing when no list entry is selected, for example after a typed name that
            ' matches no entry.
            Return CStr(UserNameBox.SelectedItem)
        End Get
        Set(ByVal value As String)
            SelectedUserValue = value
        End Set
    End Property

    Public Property SiteUrl As String Implements ICredentialsView.SiteUrl
        Get
            Return SiteUrlBox.Text
        End Get
        Set(ByVal value As String)
            SiteUrlBox.Text = value
        End Set
    End Property

    <System.ComponentModel.Bindable(True)> _
    <System.ComponentModel.BrowsableAttribute(False)> _
    Property UseCurrentUserContext() As Boolean Implements ICredentialsView.UseCurrentUserContext
        Get
            Dim CurrentUserContext As String

            ' Builds the signed-in account as domain, separator, user name, which is the form
            ' stored names are compared against.
            CurrentUserContext = Environment.UserDomainName & Strings2.GetDomainSeparator() & Environment.UserName
            ' True only when both conditions hold, compared case-insensitively: the box names the
            ' signed-in account, and the password box still carries the placeholder tag.
            If (String.Compare(CurrentUserContext, UserNameBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso String.Compare(CStr(PasswordBox.Tag), Strings2.CurrentUserCredentialTag(), StringComparison.InvariantCultureIgnoreCase) = 0) Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                PasswordBox.Text = Strings2.CurrentUserCredentialText()
                PasswordBox.Tag = Strings2.CurrentUserCredentialTag()
            Else
                ' Clearing the text also clears the tag through PasswordBox_TextChanged.
                PasswordBox.Text = String.Empty
            End If
        End Set
    End Property

    Public WriteOnly Property BannerText As String Implements ICredentialsView.BannerText
        Set(ByVal value As String)
            BannerLabel.Text = value
        End Set
    End Property

    Public Sub ConfigurePrompt(ByVal ObjectName As String, ByVal ObjectPath As String, ByVal ObjectType As String, ByVal ErrorMessage As String, ByVal AllowUseCurrentUserContext As Boolean) Implements ICredentialsView.ConfigurePrompt
        Dim ErrorText As String = String.Empty

        ' A blank or whitespace-only message falls back to the default text. Otherwise the message
        ' is inserted into the format string.
        If String.IsNullOrWhiteSpace(ErrorMessage) Then
            ErrorText = Strings2.GetDefaultErrorText()
        Else
            ErrorText = String.Format(Strings2.GetErrorTextFormat(), ErrorMessage)
        End If

        ' With no object name, the default title and banner are used. With a name, the title is
        ' the prefix plus the name, and the banner format depends on whether current-user context
        ' is allowed.
        If String.IsNullOrWhiteSpace(ObjectName) Then
            Me.Text = Strings2.GetDefaultTitle()
            BannerLabel.Text = Strings2.GetDefaultBannerText()
        Else
            If AllowUseCurrentUserContext Then
                Me.Text = Strings2.GetTitlePrefix() + ObjectName
                BannerLabel.Text = String.Format(Strings2.GetCurrentUserBannerFormat(), ObjectName)
            Else
                Me.Text = Strings2.GetTitlePrefix() + ObjectName
                BannerLabel.Text = String.Format(Strings2.GetBannerFormat(), ObjectName)
            End If
        End If

        ' The site address panel is shown and filled only when both path and name are non-blank.
        ' Otherwise the box is emptied so SiteUrl reads back empty.
        If String.IsNullOrWhiteSpace(ObjectPath) OrElse String.IsNullOrWhiteSpace(ObjectName) Then
            SiteUrlPanel.Visible = False
            SiteUrlBox.Text = String.Empty
            Me.Height = 239
        Else
            SiteUrlPanel.Visible = True
            SiteUrlBox.Text = ObjectPath
            Me.Height = 239
        End If
    End Sub

    Public Property AuthenticationMode As SPAuthenticationMode Implements ICredentialsView.AuthenticationMode
        Get
            ' Index 0, 1 and 2 map to Default, Ntlm and Forms. Any other index, including -1 for
            ' no selection, reads as Claims.
            Select Case AuthenticationBox.SelectedIndex
                Case 0
                    Return SPAuthenticationMode.Default
                Case 1
                    Return SPAuthenticationMode.Ntlm
                Case 2
                    Return SPAuthenticationMode.Forms
                Case Else
                    Return SPAuthenticationMode.Claims
            End Select
        End Get
        Set(ByVal value As SPAuthenticationMode)
            ' The indexes follow the order of the items in AuthenticationBox; Claims has no item,
            ' so it clears the selection, which the getter reads as Claims.
            Select Case value
                Case SPAuthenticationMode.Default
                    AuthenticationBox.SelectedIndex = 0
                Case SPAuthenticationMode.Ntlm
                    AuthenticationBox.SelectedIndex = 1
                Case SPAuthenticationMode.Forms
                    AuthenticationBox.SelectedIndex = 2
                Case SPAuthenticationMode.Claims
                    AuthenticationBox.SelectedIndex = -1
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property StoreCurrentUserCredential() As Boolean Implements ICredentialsView.StoreCurrentUserCredential
        Get
            ' The getter returns True whatever value was last set.
            Return True
        End Get
        Set(ByVal value As Boolean)
            StoreCurrentUserCredentialValue = value
        End Set
    End Property
    Public Property CredentialChanged As Boolean Implements ICredentialsView.CredentialChanged

    Private Sub UserNameBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserNameBox.KeyDown
        ' Keeps the drop-down list closed while the user types into the box.
        UserNameBox.DroppedDown = False
    End Sub
End Class
End Namespace
