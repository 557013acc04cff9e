' Wizard page that collects a site URL and either the current Windows identity or a named user
' with a password, proves them by opening a connection to the site, and writes the choice back
' into the shared task settings. Load fills the controls from taskSettings.SourceSite and the
' credential store. Validate builds a NetworkCredential, starts navigationWatcher so
' NavigationWatcher_DoWork opens the site, and records the confirmed URL in siteUrlTextBox.Tag.
' Save copies that Tag and the credential choice into the settings and hands the open connection
' to the navigator. The Tag works as a "verified" flag: every edit handler resets it to Nothing,
' which forces the next Validate to reconnect.
Imports Pelvera.XPlica.Exporting.Model

Namespace App.Export.Ui
Partial Public Class SiteCredentialPage
    Inherits WizardFramework.WizardPageBase
    Implements WizardFramework.INavigable


#Region "constructor"

    ''' <summary>
    ''' settings is the shared TaskSettings object that Load reads and Save writes into, so it must
    ''' be stored before either runs.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        taskSettings = settings
        InitializeComponent()
    End Sub

#End Region 'constructor

#Region "INavigable Implementation"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.INavigable.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.INavigable.SupportsFinish
        Get
            ' An empty next view name marks this as the last page, so Finish is offered only then.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.INavigable.SupportsBack
        Get
            Return (Not (Me.Navigator.PreviousViewName = String.Empty))
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.INavigable.SupportsNext
        Get
            Return (Not (Me.Navigator.NextViewName = String.Empty))
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.INavigable.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region 'INavigable Implementation

#Region "Private Variables"
    ''' <summary>
    ''' Its DoWork event runs NavigationWatcher_DoWork; Validate reads errorMessage and
    ''' siteConnection right after calling Start.
    ''' </summary>
    Private WithEvents navigationWatcher As New WizardViews.BackgroundTask(False)

    ''' <summary>
    ''' Empty after a connection attempt means OpenSite did not throw; the worker writes it and
    ''' Validate reads it.
    ''' </summary>
    Private errorMessage As String = String.Empty
    Private statusMessage As String = String.Empty
    ''' <summary>
    ''' Set from the trimmed combo text by Validate and BuildCredentials, and set to "" when the
    ''' current Windows identity is used.
    ''' </summary>
    Private enteredUserName As String
    ''' <summary>
    ''' Written by CredentialParser.TrySplitUserName; empty when the name carries no domain part.
    ''' </summary>
    Private userDomain As String
    Private enteredPassword As String
    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
#End Region


#Region "Public Members"
    ''' <summary>
    ''' Result of the last successful OpenSite; the worker disposes it before each new attempt, and
    ''' Save passes it to the wizard context.
    ''' </summary>
    Private siteConnection As SiteConnection
    ''' <summary>
    ''' Trimmed URL with each DomainSeparator replaced by UrlSeparator, prepared by Validate for the
    ''' worker.
    ''' </summary>
    Private siteUrl As String
    Private networkCredential As System.Net.NetworkCredential
    Private siteClient As SiteServices.SiteClient

    Public ReadOnly Property UserName() As String
        Get
            Return enteredUserName
        End Get
    End Property

    Public ReadOnly Property Domain() As String
        Get
            Return userDomain
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return enteredPassword
        End Get
    End Property

    ''' <summary>
    ''' Nothing until a connection attempt has succeeded.
    ''' </summary>
    Public ReadOnly Property ConnectionResult() As SiteConnection
        Get
            Return siteConnection
        End Get
    End Property
#End Region

#Region "_Form Methods"

    Public Overrides Sub Load()
        Try
            UserComboBox.Text = UserSession.CurrentUser.User.Name

            siteUrlTextBox.Text = taskSettings.SourceSite.URL
            ' A URL already present in the settings is locked, and autocomplete is offered only
            ' when the box is editable.
            siteUrlTextBox.ReadOnly = (siteUrlTextBox.Text <> "")
            If siteUrlTextBox.ReadOnly Then
                siteUrlTextBox.AutoCompleteMode = Windows.Forms.AutoCompleteMode.None
            Else
                siteUrlTextBox.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
            End If

            ' An empty Tag marks the URL as unverified, so the first Validate connects.
            siteUrlTextBox.Tag = ""

            siteUrlTextBox.Focus()

            ' Names must be loaded before the stored profile is selected, because SelectComboItem
            ' searches the list items.
            LoadUserNames()

            Select Case taskSettings.SourceSite.UserContextType

                Case SiteCredentialType.UseCurrentContext
                    currentUserRadio.Checked = True

                    ' Shows the process identity as domain, separator and user name, which is what
                    ' DefaultCredentials will send.
                    UserComboBox.Text = Environment.UserDomainName & ResourceStrings.DomainSeparator & Environment.UserName

                Case SiteCredentialType.UseStoredProfile, SiteCredentialType.UseCredential
                    specifiedUserRadio.Checked = True
                    If ControlHost.CredentialStore.Contains(taskSettings.SourceSite.UserContextName) Then
                        ' The placeholder is written after the selection because changing the
                        ' combo text fires UserComboBox_TextChanged, which empties the password
                        ' box; BuildCredentials later recognises the placeholder and reads the
                        ' stored password.
                        SelectComboItem(UserComboBox, taskSettings.SourceSite.UserContextName)

                        passwordTextBox.Text = ResourceStrings.PasswordPlaceholder
                        passwordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag
                    Else
                        ' A name unknown to the store is shown as typed text, and the focus moves
                        ' to the empty password box.
                        UserComboBox.Text = taskSettings.SourceSite.UserContextName

                        passwordTextBox.Focus()
                    End If

            End Select

            SaveCredentialCheckBox.Checked = taskSettings.SourceSite.SaveCredential
        Catch ex As Exception
            ' A failure is only logged, so the page still opens with whatever fields were filled
            ' before the exception.
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.SiteCredentialPageName, ResourceStrings.LoadMethodName, ex.Message)
        Finally
            ' Runs even after a failure, so the base page always loads and is marked dirty.
            MyBase.Load()

            Me.IsDirty = True

        End Try
    End Sub

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")> _
    Public Overrides Function Validate() As Boolean
        enteredUserName = UserComboBox.Text.Trim()
        Try

            If Me.specifiedUserRadio.Checked Then

                ' Only the named-user mode is checked: an empty name, or one that starts or ends
                ' with DomainSeparator or UserNameDelimiter, is rejected before any connection
                ' attempt.
                If String.IsNullOrEmpty(enteredUserName) Then
                    ShowValidationMessage(UserComboBox, ResourceStrings.UserNameRequiredMessage, ApplicationServices.AppHost.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                ElseIf enteredUserName.Trim.StartsWith(ResourceStrings.DomainSeparator) Or enteredUserName.Trim.EndsWith(ResourceStrings.DomainSeparator) Or enteredUserName.Trim.StartsWith(ResourceStrings.UserNameDelimiter) Or enteredUserName.Trim.EndsWith(ResourceStrings.UserNameDelimiter) Then
                    ShowValidationMessage(UserComboBox, ResourceStrings.InvalidUserNameMessage, ApplicationServices.AppHost.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If

            ClearErrors()

            If Trim(siteUrlTextBox.Text) = "" Then
                ShowValidationMessage(siteUrlTextBox, ResourceStrings.SiteUrlRequiredMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False

            Else
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                If (currentUserRadio.Checked) Then

                    ' The default credentials carry the current Windows identity, and clearing
                    ' enteredUserName makes UserName report an empty name in this mode.
                    networkCredential = CType(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
                    enteredUserName = ""
                ElseIf (specifiedUserRadio.Checked) Then

                    networkCredential = CType(BuildCredentials(), System.Net.NetworkCredential)

                End If
            End If

            ' A non-empty Tag means the URL was verified and nothing was edited since, so Validate
            ' succeeds without reconnecting.
            If siteUrlTextBox.Tag <> "" Then
                Return True
            End If

            siteUrl = siteUrlTextBox.Text.Trim()
            siteUrl = siteUrl.Replace(ResourceStrings.DomainSeparator, ResourceStrings.UrlSeparator)
            ' Connection work runs in NavigationWatcher_DoWork; once Start returns, errorMessage
            ' reports whether OpenSite succeeded.
            navigationWatcher.Start(Me, "", Nothing)
            Me.Refresh()
            If errorMessage = String.Empty Then
                ' The Tag stores the URL reported by the connection rather than the typed text,
                ' and Save writes this value into the settings.
                siteUrlTextBox.Tag = siteConnection.SiteUrl()

            Else
                siteUrlTextBox.Tag = ""
                ShowValidationMessage(siteUrlTextBox, errorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.ConnectionFailedLogSource, ResourceStrings.ConnectionFailedLogFormat, siteUrlTextBox.Text, errorMessage)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If siteUrlTextBox.Tag <> "" Then
                ClearErrors()
            End If

        Catch ex As Exception

            ' An exception here leaves the Tag as it was, so the return value below still decides
            ' the result.
            ShowValidationMessage(siteUrlTextBox, ex.Message, ApplicationServices.AppHost.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.SiteCredentialPageName, ResourceStrings.ValidateMethodName, ex.Message)
        End Try
        ' Because VB compares Nothing as equal to "", a Tag reset by an edit handler counts as
        ' unverified and yields False.
        Return siteUrlTextBox.Tag <> ""

    End Function


    Public Overrides Sub Save()
        ' Saves the verified URL from the Tag, not the text currently in the box.
        taskSettings.SourceSite.URL = CType(siteUrlTextBox.Tag, String)

        Dim Identifier As String = UserComboBox.Text.Trim(), passwordText As String = passwordTextBox.Text

        If (currentUserRadio.Checked) Then 'Integrated credential
            taskSettings.SourceSite.UserContextType = SiteCredentialType.UseCurrentContext
            taskSettings.SourceSite.UserContextName = String.Empty

        ElseIf (specifiedUserRadio.Checked And SaveCredentialCheckBox.Checked) Then 'Explicit credential and property is saved

            taskSettings.SourceSite.UserContextType = SiteCredentialType.UseStoredProfile
            taskSettings.SourceSite.UserContextName = Identifier
            taskSettings.SourceSite.SaveCredential = SaveCredentialCheckBox.Checked

            ' For a known name the store is updated only when the user typed a real password; an
            ' unchanged placeholder would otherwise overwrite the stored one. An unknown name is
            ' added.
            If ControlHost.CredentialStore.Contains(Identifier) Then
                If String.Compare(ResourceStrings.PasswordPlaceholder, passwordText, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                    ControlHost.CredentialStore.Update(Identifier, passwordText)

                End If
            Else
                ControlHost.CredentialStore.Add(Identifier, passwordText)

            End If

        Else

            ' A specified user without saving is stored with the name only. The password
            ' is not kept.
            taskSettings.SourceSite.UserContextType = SiteCredentialType.UseCredential
            ' This branch also covers the named-user mode without the save box, and SaveCredential
            ' is left unchanged here.
            taskSettings.SourceSite.UserContextName = UserComboBox.Text.Trim

        End If

        ' Hands the connection opened during Validate to the wizard context so that later pages
        ' can reuse it.
        CType(Navigator, ReferenceSelection.ExportWizardContext).SiteSession = siteConnection

        Me.Navigator.IsDirty = True
        MyBase.Save()

    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Starts from DefaultCredentials so that every path, including a failed name split or an
    ''' exception, still returns a credential.
    ''' </summary>
    Private Function BuildCredentials() As System.Net.ICredentials

        Dim credentials As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials

        enteredPassword = passwordTextBox.Text
        enteredUserName = UserComboBox.Text.Trim()

        Try

            ' The placeholder means the user kept the stored password, so the whole credential is
            ' fetched from the store by name.
            If String.Compare(ResourceStrings.PasswordPlaceholder, enteredPassword, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                credentials = ControlHost.CredentialStore.GetCredential(enteredUserName)

            ElseIf ControlHost.CredentialParser.TrySplitUserName(UserComboBox.Text, enteredUserName, userDomain) Then
                If (String.IsNullOrEmpty(userDomain)) Then
                    credentials = New System.Net.NetworkCredential(enteredUserName, enteredPassword)
                Else
                    credentials = New System.Net.NetworkCredential(enteredUserName, enteredPassword, userDomain)
                End If
            Else
                credentials = System.Net.CredentialCache.DefaultCredentials
            End If
        Catch ex As Exception
            ' Any failure falls back to the current Windows identity and is logged.
            credentials = System.Net.CredentialCache.DefaultCredentials
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.CredentialsLogSource, ResourceStrings.BuildCredentialsMethodName, ex.Message)
        End Try
        Return credentials
    End Function

#End Region

#Region "Control Events"


    Private Sub _Radio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles currentUserRadio.CheckedChanged, specifiedUserRadio.CheckedChanged
        ClearErrors()

        ' The credential panel, the save box and the help icon are usable only in the named-user
        ' mode.
        CredentialPanel.Enabled = specifiedUserRadio.Checked
        SaveCredentialCheckBox.Enabled = specifiedUserRadio.Checked
        HelpIconPictureBox.Visible = specifiedUserRadio.Checked
        ' Switching mode changes the credentials, so the URL must be verified again.
        siteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub site_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub Text_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub SiteUrlTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles siteUrlTextBox.TextChanged
        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Typing a name clears the password so that an old password or the placeholder is never paired
    ''' with a different user.
    ''' </summary>
    Private Sub UserComboBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserComboBox.KeyPress

        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        passwordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    Private Sub UserComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserComboBox.SelectionChangeCommitted
        siteUrlTextBox.Tag = Nothing

        Me.IsDirty = True
        passwordTextBox.Text = ""
        ClearErrors()
    End Sub

    Private Sub UserComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserComboBox.TextChanged
        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        passwordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Picking a name the store holds restores the placeholder, so the stored password is used
    ''' instead of the text just cleared by TextChanged.
    ''' </summary>
    Private Sub UserComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserComboBox.SelectedIndexChanged
        If ControlHost.CredentialStore.Contains(UserComboBox.Text) Then
            SelectComboItem(UserComboBox, UserComboBox.Text)
            passwordTextBox.Text = ResourceStrings.PasswordPlaceholder
            passwordTextBox.Tag = ResourceStrings.PasswordPlaceholderTag
        End If
        siteUrlTextBox.Tag = Nothing
        ClearErrors()
        Me.IsDirty = True
    End Sub

#End Region

#Region "Private Method"
    ''' <summary>
    ''' Replaces the list with the store's names, so the list shows no duplicates or stale entries.
    ''' </summary>
    Private Sub LoadUserNames()
        UserComboBox.Items.Clear()
        UserComboBox.Items.AddRange(ControlHost.CredentialStore.GetUserNames())
    End Sub
    Private Sub SelectComboItem(ByVal targetCombo As System.Windows.Forms.ComboBox, ByVal itemText As String)

        Try

            ' FindStringExact returns -1 when no item matches, and setting SelectedIndex to -1
            ' clears the selection; nothing is set on an empty list.
            Dim index As Integer = targetCombo.FindStringExact(itemText)
            If targetCombo.Items.Count > 0 Then
                targetCombo.SelectedIndex = index
            End If

        Catch ex As Exception
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.SiteCredentialPageName, ResourceStrings.SelectComboItemMethodName, ex.Message)
        End Try

    End Sub
#End Region

#Region "Form Events"
    Private Sub NavigationWatcher_DoWork(ByVal sender As System.Object, ByVal e As WizardViews.ProgressEventArgs) Handles navigationWatcher.DoWork

        ' SetBusy(False) sits in the outer Finally, so the busy state ends even when the error
        ' handling itself throws.
        navigationWatcher.SetBusy(True)

        Try
            Try

                errorMessage = String.Empty
                statusMessage = String.Empty
                navigationWatcher.ReportStatus(ResourceStrings.ConnectingStatusMessage)

                ' The previous connection is disposed before the new attempt, so a failed attempt
                ' leaves siteConnection as Nothing.
                If Not IsNothing(siteConnection) Then
                    siteConnection.Dispose()
                    siteConnection = Nothing
                End If

                ' Each attempt builds a new client from the current networkCredential and a fresh
                ' context.
                siteClient = New SiteServices.SiteClient(networkCredential, ReferenceSelection.ContextFactory.Create())
                siteConnection = siteClient.OpenSite(siteUrl, "")

            Catch ex As RemotingException
                Dim remoteError As RemotingException
                remoteError = ex
                If Not remoteError.InnerException Is Nothing Then
                    If (TypeOf (remoteError.InnerException) Is System.Web.Services.Protocols.SoapException) Then

                        errorMessage = If(CType(remoteError.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, String.Empty, CType(remoteError.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)

                        If String.IsNullOrEmpty(errorMessage) Then
                            errorMessage = remoteError.InnerException.Message
                        End If

                    Else
                        errorMessage = remoteError.InnerException.Message
                    End If

                Else

                    errorMessage = remoteError.Message
                End If
            Catch ex As Exception
                errorMessage = ex.Message
            End Try

        Finally
            navigationWatcher.SetBusy(False)
        End Try
    End Sub

    ''' <summary>
    ''' The name list is reloaded after the dialog closes, so it matches the credential store again.
    ''' </summary>
    Private Sub BrowseUsersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseUsersButton.Click
        Dim dialog As New App.Levels.HelpDialog()
        dialog.ShowDialog(Me)
        dialog.Dispose()
        LoadUserNames()
    End Sub

    Private Sub UserList_Refresh(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadUserNames()
    End Sub


    Private Sub HelpIconPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpIconPictureBox.Click
        ' Opens the help viewer with the install path followed by the help topic suffix.
        System.Diagnostics.Process.Start(ResourceStrings.HelpViewerPath, ControlHost.CredentialParser.GetInstallPath() & ResourceStrings.HelpTopicSuffix)
    End Sub

    ''' <summary>
    ''' A new password changes the credentials, so the URL must be verified again.
    ''' </summary>
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles passwordTextBox.TextChanged
        ClearErrors()

        siteUrlTextBox.Tag = Nothing
        Me.IsDirty = True

    End Sub

#End Region

End Class
End Namespace
