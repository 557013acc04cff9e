Imports System.Net

Namespace CredentialDialogs
    Partial Public Class CredentialProfileControl
        Implements ICredentialProvider

#Region "Load Event"
        Public Sub New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' MyClass.New runs InitializeComponent first, so the 370x301 size set outside a parent
        ''' dialog is applied after the designer's sizing and is not overwritten by it.
        ''' </summary>
        Public Sub New(ByVal parentdialog As Boolean)
            MyClass.New()
            If parentdialog = False Then
                MyBase.Size = New System.Drawing.Point(370, 301)
            End If
        End Sub

#End Region
        ''' <summary>
        ''' The dialog is shown modally and disposed, and the combo is then reloaded so profiles
        ''' added or removed in it appear.
        ''' </summary>
        Private Sub BrowseStoredCredential(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Dim _networkCredentialSettingsDialog As New ProfileManagerDialog
            _networkCredentialSettingsDialog.ShowDialog(Me)
            _networkCredentialSettingsDialog.Dispose()
            AddProfileListItmes()
        End Sub

        ''' <summary>
        ''' Verifies that the selected profile entry is valid.
        ''' </summary>
        ''' <returns>True if the entry is valid.</returns>
        ''' <remarks></remarks>
        Private Function VerifyProfileListNotEmpty() As Boolean
            Dim LastBackSlash, LastAtSymbol As Integer

            ' The text is trimmed first, so surrounding spaces affect neither the position checks
            ' nor the emptiness test.
            Dim ProfileItem As String = ProfileListCombo.Text.Trim()
            LastBackSlash = ProfileItem.IndexOf("\"c)
            LastAtSymbol = ProfileItem.IndexOf("@"c)

            Dim Length As Integer = ProfileItem.Length - 1

            ' Whitespace-only input becomes empty after trimming and fails here, before any
            ' position checks.
            If (String.IsNullOrEmpty(ProfileItem)) Then
                MessageBox.Show(AllListUpdatingWizard.ResourceStrings.ReviewEntriesMessage(), AllListUpdatingWizard.ResourceStrings.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            ' Rejects a "\" or "@" as the first or last character, judged by its first and last
            ' occurrence.
            ' For example, "corp\" has Length 4 and the backslash at 4, so it fails, while
            ' "corp\bob" passes.
            If (LastBackSlash = 0 OrElse ProfileItem.LastIndexOf("\"c) = Length OrElse LastAtSymbol = 0 OrElse ProfileItem.LastIndexOf("@"c) = Length) Then
                MessageBox.Show(AllListUpdatingWizard.ResourceStrings.InvalidUserNameMessage(), Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' The current-user name together with the placeholder password lets Credential return the
        ''' default network credentials unless the user edits either field.
        ''' </summary>
        Private Sub ConfigureCurrentSession_Handler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Refresh()
            ProfileListCombo.Text = Environment.UserDomainName & AllListUpdatingWizard.ResourceStrings.DomainSeparator() & Environment.UserName
            txtPassword.Text = AllListUpdatingWizard.ResourceStrings.PasswordPlaceholder()
            Me.txtPassword.Tag = AllListUpdatingWizard.ResourceStrings.TrueTag()

            Me.AddProfileListItmes()
        End Sub
        ''' <summary>
        ''' Selects the matching profile in the combo box.
        ''' </summary>
        ''' <param name="srcComboBox">Source Combobox.</param>
        ''' <param name="ProfileName">Profile name.</param>
        ''' <remarks></remarks>
        Private Sub MapCredentialData(ByVal srcComboBox As ComboBox, ByVal ProfileName As String)

            Try
                ' FindStringExact gives -1 when no item matches. For example, a name missing from
                ' a three-item list sets SelectedIndex to -1 and clears the selection.
                Dim _index As Integer = srcComboBox.FindStringExact(ProfileName)
                If srcComboBox.Items.Count > 0 Then
                    srcComboBox.SelectedIndex = _index
                End If
            Catch exe As Exception
                ' Failures are only logged, so a selection problem never interrupts typing.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListUpdatingWizard.ResourceStrings.CredentialControlLogSource(), AllListUpdatingWizard.ResourceStrings.ComboBoxErrorMessage(), exe.Message)
            End Try
        End Sub
        Private Sub AddProfileListItmes()
            ProfileListCombo.Items.Clear()
            ' The list is cleared before loading so repeated reloads after the dialog don't
            ' duplicate entries.
            ProfileListCombo.Items.AddRange(CredentialHelpers.CredentialStore.GetListOfCredentials(False))

        End Sub

        Private Sub RemovePasswordDefault(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
            txtPassword.Text = ""
        End Sub
        ''' <summary>
        ''' The profile is matched first, and the password is then reset to the tagged placeholder
        ''' so Credential can fall through to the stored credentials for that profile.
        ''' </summary>
        Private Sub UserKeyDowned(ByVal sender As System.Object, ByVal e As System.EventArgs)
            MapCredentialData(ProfileListCombo, ProfileListCombo.Text)
            Me.txtPassword.Text = AllListUpdatingWizard.ResourceStrings.PasswordPlaceholder()
            Me.txtPassword.Tag = AllListUpdatingWizard.ResourceStrings.TrueTag()
        End Sub
        Private Sub ChangeTextToEmpty(ByVal sender As System.Object, ByVal e As System.EventArgs)
            txtPassword.Text = ""
        End Sub
        Private Sub PasswordChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Clearing the Tag drops the placeholder marker, and the flag records that the user
            ' edited the password.
            Me.txtPassword.Tag = ""
            m_credentialChanged = True
        End Sub
        Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
            Dim _profileDialog As New ProfileManagerDialog
            _profileDialog.ShowDialog(Me)
            _profileDialog.Dispose()
            AddProfileListItmes()
        End Sub
        Private Sub ProfileListCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileListCombo.SelectedIndexChanged
        End Sub

#Region "ICredentialProvider"
        ''' <summary>
        ''' Property for UseCurrentUserContext.
        ''' </summary>
        ''' <value></value>
        ''' <returns>False.</returns>
        ''' <remarks></remarks>
        Public Property UseCurrentUserContext() As Boolean Implements ICredentialProvider.UseCurrentUserContext
            Get
                ' Always False and the setter discards its value, so Credential never takes its
                ' first branch.
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' Gets the User name.
        ''' </summary>
        ''' <value>Username.</value>
        ''' <remarks></remarks>
        Public Property UserName() As String Implements ICredentialProvider.UserName
            Get
                ' This is the raw combo text, including any domain part exactly as typed.
                Return Me.ProfileListCombo.Text
            End Get
            Set(ByVal value As String)
                Me.ProfileListCombo.Text = value
            End Set
        End Property


        ''' <summary>
        ''' Property for StoreCurrentUserCredential.
        ''' </summary>
        ''' <value></value>
        ''' <returns>true.</returns>
        ''' <remarks></remarks>
        Public Property StoreCurrentUserCredential() As Boolean Implements ICredentialProvider.StoreCurrentUserCredential
            Get
                ' Always True; assigned values are discarded.
                Return True
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Set to True by PasswordChanged; callers can reset it through CredentialChanged.
        ''' </summary>
        Private m_credentialChanged As Boolean = False
        Public Property CredentialChanged() As Boolean Implements ICredentialProvider.CredentialChanged
            Get
                Return m_credentialChanged
            End Get
            Set(ByVal value As Boolean)
                m_credentialChanged = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the session credentials.
        ''' </summary>
        ''' <value>Network credential.</value>
        ''' <returns>Network credential.</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Credential() As System.Net.ICredentials Implements ICredentialProvider.Credential
            Get
                If (UseCurrentUserContext) Then
                    Return System.Net.CredentialCache.DefaultCredentials
                Else
                    Dim Domain As String = String.Empty
                    ' This local hides the UserName property inside this getter.
                    Dim UserName As String = String.Empty
                    Dim password As String
                    password = txtPassword.Text

                    ' The comparison ignores case, so "CORP\Bob" matches "corp\bob". While the
                    ' placeholder is still in the box, it is never sent as a password.
                    If String.Equals(ProfileListCombo.Text, (Environment.UserDomainName & AllListUpdatingWizard.ResourceStrings.DomainSeparator() & Environment.UserName), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(AllListUpdatingWizard.ResourceStrings.PasswordPlaceholder(), txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        Return CredentialCache.DefaultNetworkCredentials
                    End If
                    ' And does not short-circuit, so the store's ProfileName lookup runs on every
                    ' call that reaches this line, even when the password was edited.
                    If String.Compare(AllListUpdatingWizard.ResourceStrings.PasswordPlaceholder(), txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And CredentialHelpers.CredentialStore.ProfileName(ProfileListCombo.Text) Then
                        Return CredentialHelpers.CredentialStore.GetProfileNetworkCredentials(ProfileListCombo.Text)
                    End If
                    ' When SplitCredential returns True, the typed password is paired with the
                    ' UserName and Domain locals passed to it.
                    If CredentialHelpers.AppPaths.SplitCredential(ProfileListCombo.Text, UserName, Domain) Then
                        Return New NetworkCredential(UserName, password, Domain)
                    Else

                        ' When the name cannot be split, a warning is logged and the default
                        ' credentials are returned in place of a failure.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListUpdatingWizard.ResourceStrings.CredentialWarningHeader(), AllListUpdatingWizard.ResourceStrings.CredentialWarningMessage(), AllListUpdatingWizard.ResourceStrings.CredentialWarningCaption())

                        Return System.Net.CredentialCache.DefaultCredentials
                    End If
                End If
            End Get
        End Property

#End Region
    End Class
End Namespace
