' Lets a wizard page choose the account used for the destination site: either the logged-in
' Windows user or a named user whose password is kept in the application credential store. Load
' fills the form from the task settings, Validate builds a NetworkCredential from the form, and
' Save writes the choice back to the settings and the store. Save reuses the credential that
' Validate built when the password box still shows the mask, so Validate must run before Save.
' Control events keep the navigation buttons current and mark the page dirty.
Imports Pelvera.DocKIT.AllList.Updating.Model
Namespace App.MetadataPages
Partial Public Class CredentialsWizardPage
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Task settings passed to the constructor; Load reads the destination site from them and Save
    ''' writes back into the same object.
    ''' </summary>
    Private currentTaskSettings As TaskSettings
    Private contextUserName As String
    Private domainName As String
    Private passwordText As String
    ''' <summary>
    ''' Credential built by Validate and reused by Save when the password box still shows the mask.
    ''' </summary>
    Private userCredential As System.Net.NetworkCredential

    Public Sub New(ByVal name As String, ByVal t As TaskSettings)
        MyBase.New(name)
        Me.currentTaskSettings = t
        Me.InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish replaces Next on the last page, so exactly one of SupportsFinish and
            ' SupportsNext is true.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return Me.contextUserName
        End Get
    End Property

    Public ReadOnly Property Domain() As String
        Get
            Return Me.domainName
        End Get
    End Property

    ''' <summary>
    ''' Converts the password typed before the last Validate with CInt, so it only makes sense for
    ''' numeric text, e.g. "1234" gives 1234.
    ''' </summary>
    Public ReadOnly Property SavedCode() As Integer
        Get
            Return CInt(Me.passwordText)
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            LoadUsernames()
            If (Me.currentTaskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedInUser) Then
                Me.DefaultUserRadio.Checked = True
                Me.UserComboBox.Text = Environment.UserDomainName & "\" & Environment.UserName
            Else
                Me.SpecificUserRadio.Checked = True
                ' A user already in the store gets the mask instead of a real password. Setting
                ' Text raises TextChanged, which clears Tag, so Tag is assigned after Text to keep
                ' the mask tag.
                If AppHost.CredentialStore.Contains(Me.currentTaskSettings.DestinationSite.UserContextName) Then
                    FindComboText(Me.UserComboBox, Me.currentTaskSettings.DestinationSite.UserContextName)
                    Me.PasswordTextBox.Text = MessageText.PasswordMask()
                    Me.PasswordTextBox.Tag = MessageText.PasswordMaskTag()
                Else
                    Me.UserComboBox.Text = Me.currentTaskSettings.DestinationSite.UserContextName
                    Me.PasswordTextBox.Focus()
                End If
            End If
        Catch t As Exception
            Logging.LogHost.GetInstance().WriteToLog(MessageText.UserContextError(), "UserContextTaskViewHandler.Load", t.Message)
        Finally
            ' Runs in Finally, so the base load still happens after a failure that was logged.
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            If Me.DefaultUserRadio.Checked Then
                Me.currentTaskSettings.DestinationSite.UserContextType = SiteCredentialType.LoggedInUser
                Me.currentTaskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                ' The logged-in account needs no stored password, so no credential is saved.
                Me.currentTaskSettings.DestinationSite.SaveCredential = False
            ElseIf Me.SpecificUserRadio.Checked Then
                Me.currentTaskSettings.DestinationSite.UserContextType = SiteCredentialType.Recurring
                Me.currentTaskSettings.DestinationSite.UserContextName = Me.UserComboBox.Text

                Dim username As String = Me.UserComboBox.Text
                Dim password As String = Me.PasswordTextBox.Text
                ' The mask means the user kept the stored password. The real value then comes from
                ' the credential that Validate fetched from the store.
                If String.Compare(MessageText.PasswordMask(), Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    password = Me.userCredential.Password
                Else
                    password = Me.PasswordTextBox.Text
                End If
                ' Updates an existing entry rather than adding a duplicate name.
                If AppHost.CredentialStore.Contains(username) Then
                    AppHost.CredentialStore.UpdateCredential(username, password)
                Else
                    AppHost.CredentialStore.AddCredential(username, password)
                End If
                Me.currentTaskSettings.DestinationSite.SaveCredential = True
                ' Reloads the list so a newly added user appears in the combo box.
                LoadUsernames()
            End If
            ' Skipped when storing the credential failed, so the page is only marked dirty and
            ' the base save only happens after a successful store.
            MyBase.Navigator.IsDirty = True
            MyBase.Save()
        Catch ex As Exception
            Logging.LogHost.GetInstance().WriteToLog(MessageText.UserContextError(), "UserContextTaskViewHandler.submit", ex.Message)
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        Try
            If Me.DefaultUserRadio.Checked Then
                ' The default credentials are cast to NetworkCredential. contextUserName is
                ' cleared, so UserName returns "" for this choice.
                Me.userCredential = CType(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
                Me.contextUserName = ""
            ElseIf Me.SpecificUserRadio.Checked Then
                Me.contextUserName = Me.UserComboBox.Text.Trim
                If String.IsNullOrEmpty(Me.contextUserName) Then
                    WarningDialog(Me.UserComboBox, MessageText.UserNameRequired(), ReportingFramework.MessageCaption.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf Me.contextUserName.Trim.StartsWith("\") Or Me.contextUserName.Trim.EndsWith("\") Or Me.contextUserName.Trim.StartsWith(MessageText.UserNameSeparator()) Or Me.contextUserName.Trim.EndsWith(MessageText.UserNameSeparator()) Then
                    WarningDialog(Me.UserComboBox, MessageText.UserNameInvalid(), ReportingFramework.MessageCaption.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                Else
                    If String.Compare(MessageText.PasswordMask(), Me.PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        ' The masked password is never typed, so the stored credential is looked
                        ' up by the trimmed name.
                        Me.userCredential = CType(AppHost.CredentialStore.GetCredential(Me.contextUserName), System.Net.NetworkCredential)
                    Else
                        Me.passwordText = Me.PasswordTextBox.Text
                        ' The combo text is split into user and domain, which overwrite
                        ' contextUserName and domainName. The credential is then built from those
                        ' two fields and the typed password.
                        AppHost.CredentialNameHelper.SplitUserName(Me.UserComboBox.Text, Me.contextUserName, Me.domainName)
                        Me.userCredential = New System.Net.NetworkCredential(Me.contextUserName, Me.passwordText, Me.domainName)
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.LogHost.GetInstance().WriteToLog(MessageText.UserContextError(), "UserContextTaskViewHandler.Validate", ex.Message)
            Return False
        End Try
        ' Not reached after a caught exception, so a failure inside Validate is logged and
        ' blocks moving on.
        Return True
    End Function

    Private Sub LoadUsernames()
        ' Clears the list before adding, so reloading after each store change does not duplicate
        ' names.
        Me.UserComboBox.Items.Clear()
        Me.UserComboBox.Items.AddRange(AppHost.CredentialStore.CachedUserCredentialNames())
    End Sub

    Private Sub FindComboText(ByVal cbo As ComboBox, ByVal text As String)
        Try
            ' FindStringExact returns -1 when no item matches, and -1 as SelectedIndex leaves
            ' nothing selected.
            Dim i As Integer = cbo.FindStringExact(text)
            If cbo.Items.Count > 0 Then
                cbo.SelectedIndex = i
            End If
        Catch t As Exception
            Logging.LogHost.GetInstance().WriteToLog(MessageText.FindUserError(), "UserContextTaskViewHandler.FindComboText", t.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so either one changing refreshes the page. Credential fields are
    ''' usable only for a specific user.
    ''' </summary>
    Private Sub UserContextRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SpecificUserRadio.CheckedChanged, DefaultUserRadio.CheckedChanged
        RefreshNavigation()
        Me.CredentialsPanel.Enabled = Me.SpecificUserRadio.Checked
        Me.HelpIcon.Visible = Me.SpecificUserRadio.Checked
        IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordTextBox.TextChanged
        RefreshNavigation()
        ' Any edit to the password drops the mask tag, because the text is no longer the stored
        ' placeholder.
        Me.PasswordTextBox.Tag = ""
        IsDirty = True
    End Sub

    Private Sub UserComboBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles UserComboBox.KeyPress
        RefreshNavigation()
        ' Typing in the user box clears the password, so a password or mask shown for one user is
        ' not kept for another.
        Me.PasswordTextBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub UserComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserComboBox.SelectedIndexChanged
        ' Choosing a user that is already stored shows the mask, so Validate and Save take the
        ' stored password.
        If AppHost.CredentialStore.Contains(Me.UserComboBox.Text) Then
            FindComboText(Me.UserComboBox, Me.UserComboBox.Text)
            Me.PasswordTextBox.Text = MessageText.PasswordMask()
            Me.PasswordTextBox.Tag = MessageText.PasswordMaskTag()
        End If
        RefreshNavigation()
        IsDirty = True
    End Sub

    Private Sub UserComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserComboBox.SelectedValueChanged
        IsDirty = True
        RefreshNavigation()
    End Sub

    Private Sub UserComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles UserComboBox.SelectionChangeCommitted
        IsDirty = True
        ' Clears the password on every committed selection. A stored user gets the mask again
        ' through SelectedIndexChanged.
        Me.PasswordTextBox.Text = ""
        RefreshNavigation()
    End Sub

    Private Sub UserComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserComboBox.TextChanged
        IsDirty = True
        RefreshNavigation()
    End Sub

    Private Sub HelpIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpIcon.Click
        ' The help path joins a base path, a folder from the name helper and a file name, with no
        ' separators added here.
        Help.ShowHelp(Me.HelpIcon, MessageText.HelpBasePath() & AppHost.CredentialNameHelper.GetHelpFolder() & MessageText.HelpFileName())
    End Sub

    Private Sub UserSelectButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UserSelectButton.Click
        Using frmCredentials As New PageDialogs.CredentialBrowserDialog
            frmCredentials.ShowDialog(Me)
        End Using
        ' The list is reloaded after the dialog closes, so it matches the credential store as it
        ' is then.
        LoadUsernames()
        RefreshNavigation()
        IsDirty = True
    End Sub

End Class
End Namespace
