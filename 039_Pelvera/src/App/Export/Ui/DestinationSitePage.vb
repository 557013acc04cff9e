' Wizard page that asks for the destination site URL and the account to reach it with, checks them
' by connecting, and passes the result to the export wizard. Load fills the controls from the task
' settings. Validate builds credentials and runs ConnectionTask, whose DoWork handler connects and
' reports back through the shared errorMessage, warningMessage, servicesInstalled and
' remoteSession fields. SiteUrlTextBox.Tag marks the check: it holds the URL the server returned
' after a successful connect, and every edit to URL, user, password or credential option resets
' it, so the next Validate reconnects. Save then writes the checked URL, credential choice and
' open session into the settings and the wizard context.
Imports Pelvera.XPlica.Exporting.Model

Namespace App.Export.Ui
Public Class DestinationSitePage
    Inherits WizardFramework.WizardPageBase
    Implements WizardFramework.IWizardPage

    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Open connection to the destination. DoWork disposes it before each new connect, and Save
    ''' hands it to the wizard context.
    ''' </summary>
    Private remoteSession As SiteConnection
    Private siteUrl As String
    ''' <summary>
    ''' Declared WithEvents so that ConnectionTask_DoWork handles its DoWork event.
    ''' </summary>
    Private WithEvents ConnectionTask As New WizardViews.BackgroundTask(False)
    ''' <summary>
    ''' Filled by DoWork. Any non-empty value makes Validate fail, while a warning message still
    ''' lets it pass.
    ''' </summary>
    Private errorMessage As String = String.Empty
    Private servicesInstalled As Boolean = False
    Private warningMessage As String = String.Empty
    Private userNameValue As String
    Private domainValue As String
    Private passwordValue As String
    ''' <summary>
    ''' Built in Validate before the connect and read by DoWork when it creates the services client.
    ''' </summary>
    Private credentials As System.Net.ICredentials
    Private servicesClient As SiteServices.SiteClient

    Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)

        MyBase.New(viewName)

        taskSettings = settings

        Me.InitializeComponent()

    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator has no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPage.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPage.ValidateOnBack
        Get
            ' Going back skips Validate, so leaving this page backwards never starts a connection.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Holds the trimmed name from the last Validate. It becomes empty when default credentials are
    ''' chosen.
    ''' </summary>
    Public ReadOnly Property UserName() As String
        Get
            Return userNameValue
        End Get
    End Property

    Public ReadOnly Property Domain() As String
        Get
            Return domainValue
        End Get
    End Property

    ''' <summary>
    ''' Set only in GetCredentials, so it keeps its old value (or Nothing) when default credentials
    ''' are used.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return passwordValue
        End Get
    End Property

    Public ReadOnly Property ConnectedSite() As SiteConnection
        Get
            Return remoteSession
        End Get
    End Property

    Public Overrides Sub Load()

        Try

            UserNameComboBox.Text = UserSession.CurrentUser.User.Name

            SiteUrlTextBox.Text = taskSettings.DestinationSite.URL
            ' A URL already present in the settings is shown read-only and without autocomplete.
            ' An empty one can be typed freely.
            SiteUrlTextBox.ReadOnly = IIf(SiteUrlTextBox.Text = "", False, True)
            If SiteUrlTextBox.ReadOnly = True Then
                SiteUrlTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                SiteUrlTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If

            ' Setting Text above raises TextChanged. Resetting Tag here leaves the page
            ' unvalidated, so the first Validate always connects.
            SiteUrlTextBox.Tag = ""

            SiteUrlTextBox.Focus()

            LoadUserNames()

            Select Case taskSettings.DestinationSite.UserContextType

                Case SiteCredentialType.UseCurrentContext
                    DefaultCredentialsRadioButton.Checked = True

                Case SiteCredentialType.UseStoredProfile, SiteCredentialType.UseCredential
                    UserCredentialsRadioButton.Checked = True
                    LoadStoredUser(taskSettings.DestinationSite.UserContextName)

                ' Inherited credentials reuse the user name stored for the source site.
                Case SiteCredentialType.UseInherited
                    UserCredentialsRadioButton.Checked = True
                    LoadStoredUser(taskSettings.SourceSite.UserContextName)

            End Select

            SaveCredentialCheckBox.Checked = taskSettings.DestinationSite.SaveCredential

        Catch ex As Exception
            ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.PageName(), ResourceStrings.LoadFailed(), ex.Message)

        Finally

            MyBase.Load()

            ' Runs in Finally, so the page is marked dirty even when loading fails.
            IsDirty = True
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean

        ' The trimmed name is captured before the checks so the early returns still leave it
        ' current.
        userNameValue = UserNameComboBox.Text.Trim

        Try

            If UserCredentialsRadioButton.Checked Then

                If String.IsNullOrEmpty(userNameValue) Then
                    ShowMessage(UserNameComboBox, ResourceStrings.UserNameRequired(), ApplicationServices.AppHost.Logger().ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' Rejects names with a leading or trailing slash or backslash. For example "CORP\"
                ' or "/jdoe" fail, while "CORP\jdoe" passes.
                If (userNameValue.Trim.StartsWith("\") Or userNameValue.Trim.EndsWith("\")) Or (userNameValue.Trim.StartsWith("/") Or userNameValue.Trim.EndsWith("/")) Then
                    ShowMessage(UserNameComboBox, ResourceStrings.InvalidUserName(), ApplicationServices.AppHost.Logger().ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If

            ClearErrors()

            If Trim(SiteUrlTextBox.Text) = "" Then
                ShowMessage(SiteUrlTextBox, ResourceStrings.UrlRequired(), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Return False
            End If

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor


            If DefaultCredentialsRadioButton.Checked Then
                ' The process's own identity is used, and no user name is reported.
                credentials = System.Net.CredentialCache.DefaultCredentials

                userNameValue = ""
            ElseIf UserCredentialsRadioButton.Checked Then

                credentials = GetCredentials()
            End If


            ' A non-empty Tag means nothing changed since the last successful connect, so the
            ' reconnect is skipped. Credentials were still rebuilt above.
            If Not SiteUrlTextBox.Tag = "" Then
                Return True
            End If

            siteUrl = SiteUrlTextBox.Text.Trim

            siteUrl = siteUrl.Replace("\", "/")

            ' Starts DoWork. The checks below read the fields it fills.
            ConnectionTask.Run(Me, "", Nothing)

            Me.Refresh()

            If errorMessage = String.Empty Then

                ' The URL returned by the session, not the typed text, becomes the validated value
                ' that Save stores.
                SiteUrlTextBox.Tag = remoteSession.SiteUrl()
                ' A warning is shown and logged, but the page still passes.
                If Not warningMessage = String.Empty Then
                    ShowMessage(SiteUrlTextBox, warningMessage, "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                    ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.ValidationLogSource(), ResourceStrings.ConnectionFailed(), SiteUrlTextBox.Text, warningMessage)
                End If
            Else

                SiteUrlTextBox.Tag = ""
                ShowMessage(SiteUrlTextBox, errorMessage, "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.ValidationLogSource(), ResourceStrings.ConnectionFailed(), SiteUrlTextBox.Text, errorMessage)
            End If

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

            If Not SiteUrlTextBox.Tag = "" Then
                ClearErrors()
            End If

        Catch ex As Exception
            ShowMessage(SiteUrlTextBox, ex.Message, ApplicationServices.AppHost.Logger().ProductName, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)

            ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.PageName(), ResourceStrings.ValidationFailed(), ex.Message)
        End Try

        ' The result rests only on Tag. An exception caught above leaves Tag empty and the page
        ' fails, since Nothing compares equal to "" here.
        Return Not (SiteUrlTextBox.Tag = "")

    End Function

    Public Overrides Sub Save()

        ' Tag holds the URL that the server returned in Validate.
        taskSettings.DestinationSite.URL = SiteUrlTextBox.Tag


        Dim SecondaryLogin As String = UserNameComboBox.Text.Trim
        Dim SecondaryPassword As String = PasswordTextBox.Text

        If DefaultCredentialsRadioButton.Checked Then

            taskSettings.DestinationSite.UserContextType = SiteCredentialType.UseCurrentContext
            taskSettings.DestinationSite.UserContextName = String.Empty
        ElseIf UserCredentialsRadioButton.Checked And SaveCredentialCheckBox.Checked Then

            taskSettings.DestinationSite.UserContextType = SiteCredentialType.UseStoredProfile
            taskSettings.DestinationSite.UserContextName = SecondaryLogin
            taskSettings.DestinationSite.SaveCredential = SaveCredentialCheckBox.Checked

            ' When the password box still shows the stored-password mask, the saved password is
            ' kept. Any other text replaces it, and a name not yet stored is added with the typed
            ' password.
            If ControlHost.CredentialStore.Exists(SecondaryLogin) Then
                If String.Compare(ResourceStrings.StoredPasswordMask(), SecondaryPassword, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                    ControlHost.CredentialStore.UpdateCredential(SecondaryLogin, SecondaryPassword)
                End If
            Else
                ControlHost.CredentialStore.AddCredential(SecondaryLogin, SecondaryPassword)
            End If

        Else
            ' User credentials without saving keep only the name. The password is not written to
            ' the credential store.
            taskSettings.DestinationSite.UserContextType = SiteCredentialType.UseCredential
            taskSettings.DestinationSite.UserContextName = SecondaryLogin
        End If


        ' Navigator must be an ExportWizardContext, or the cast throws. The open session and
        ' service flag are passed on for later pages.
        CType(Navigator, ReferenceSelection.ExportWizardContext).DestinationSession = remoteSession
        CType(Navigator, ReferenceSelection.ExportWizardContext).DestinationServicesInstalled = servicesInstalled
        Navigator.IsDirty = True

        MyBase.Save()

    End Sub

    ''' <summary>
    ''' A stored account is selected and its password is shown as the mask, which GetCredentials and
    ''' Save recognise as "use the stored password". An unknown name is typed in, and focus moves to
    ''' the password box for entry.
    ''' </summary>
    Private Sub LoadStoredUser(ByVal userName As String)

        If ControlHost.CredentialStore.Exists(userName) Then

            SelectUserName(UserNameComboBox, userName)

            PasswordTextBox.Text = ResourceStrings.StoredPasswordMask()
            PasswordTextBox.Tag = ResourceStrings.StoredPasswordTag()
        Else
            UserNameComboBox.Text = userName
            PasswordTextBox.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Shared by both radio buttons. The user fields, save option and help icon are active only for
    ''' user credentials, and any switch forces a new connection check.
    ''' </summary>
    Private Sub CredentialOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultCredentialsRadioButton.CheckedChanged, UserCredentialsRadioButton.CheckedChanged

        ClearErrors()

        CredentialsPanel.Enabled = UserCredentialsRadioButton.Checked
        SaveCredentialCheckBox.Enabled = UserCredentialsRadioButton.Checked
        HelpIcon.Visible = UserCredentialsRadioButton.Checked


        SiteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub


    ''' <summary>
    ''' Same invalidation as the other change handlers: clears errors and forces reconnection on the
    ''' next Validate.
    ''' </summary>
    Private Sub Setting_Changed(ByVal sender As Object, ByVal e As System.EventArgs)

        ClearErrors()

        SiteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged

        ClearErrors()

        SiteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub SiteUrlTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteUrlTextBox.TextChanged

        ClearErrors()

        SiteUrlTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub


    ''' <summary>
    ''' Typing a name drops the password, so a mask left from an earlier stored account is not
    ''' reused. The password TextChanged handler then resets Tag if the text actually changed.
    ''' </summary>
    Private Sub UserNameComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserNameComboBox.KeyPress

        ClearErrors()


        PasswordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    Private Sub UserNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectionChangeCommitted

        SiteUrlTextBox.Tag = Nothing

        Me.IsDirty = True

        PasswordTextBox.Text = ""

        ClearErrors()
    End Sub

    ''' <summary>
    ''' Picking a stored account fills the mask, so its saved password is used. Any pick invalidates
    ''' the earlier connection.
    ''' </summary>
    Private Sub UserNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectedIndexChanged

        If ControlHost.CredentialStore.Exists(UserNameComboBox.Text) Then
            SelectUserName(UserNameComboBox, UserNameComboBox.Text)
            PasswordTextBox.Text = ResourceStrings.StoredPasswordMask()
            PasswordTextBox.Tag = ResourceStrings.StoredPasswordTag()
        End If


        SiteUrlTextBox.Tag = Nothing

        ClearErrors()

        Me.IsDirty = True

    End Sub

    ''' <summary>
    ''' Runs the connection for Validate. Outputs are reset first, so stale results from an earlier
    ''' attempt never leak through.
    ''' </summary>
    Private Sub ConnectionTask_DoWork(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles ConnectionTask.DoWork

        ConnectionTask.SetBusy(True)

        Try

            errorMessage = String.Empty
            warningMessage = String.Empty
            servicesInstalled = False
            ConnectionTask.SetStatus(ResourceStrings.ConnectingStatus())

            If Not remoteSession Is Nothing Then
                remoteSession.Dispose()
                remoteSession = Nothing
            End If

            ' Uses the credentials Validate prepared just before running the task.
            servicesClient = New SiteServices.SiteClient(credentials, ReferenceSelection.ContextFactory.GetEncoding())
            remoteSession = servicesClient.Connect(siteUrl, "")


            ' An unrecognised server version counts as a failure. Returning still runs Finally,
            ' which clears the busy state.
            If remoteSession.VersionInfo().Family() = Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown Then
                errorMessage = ResourceStrings.UnknownSiteVersion()
                Return
            End If

            Dim serviceHostName As String = Nothing
            ' Checks whether the export services are present on the site. The returned flag goes
            ' to the wizard context in Save.
            servicesInstalled = Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(remoteSession.SiteUrl(), remoteSession.SiteUrl(), servicesClient, remoteSession.VersionInfo(), serviceHostName)

        Catch ex As RemotingException

            If Not ex.InnerException Is Nothing Then
                If TypeOf ex.InnerException Is System.Web.Services.Protocols.SoapException Then

                    ' For SOAP faults, the detail text is preferred. When it is missing or empty,
                    ' the inner exception message is used instead.
                    errorMessage = If(CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, String.Empty, CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)

                    If String.IsNullOrEmpty(errorMessage) Then
                        errorMessage = ex.InnerException.Message
                    End If

                Else

                    errorMessage = ex.InnerException.Message
                End If
            Else
                errorMessage = ex.Message
            End If
        Catch ex As ApplicationException
            ' An ApplicationException becomes a warning only, so Validate treats the connection as
            ' successful.
            warningMessage = ex.Message

        Catch ex As Exception

            errorMessage = ex.Message
        Finally
            ConnectionTask.SetBusy(False)
        End Try

    End Sub

    ' This procedure populates the user name history using previously entered credentials of the users.
    Private Sub LoadUserNames()

        UserNameComboBox.Items.Clear()
        UserNameComboBox.Items.AddRange(ControlHost.CredentialStore.GetUserNames())

    End Sub

    ''' <summary>
    ''' FindStringExact matches regardless of case and returns -1 when the name is absent, which
    ''' clears the selection. Failures are only logged.
    ''' </summary>
    Private Sub SelectUserName(ByVal comboBox As ComboBox, ByVal userName As String)

        Try
            Dim index As Integer = comboBox.FindStringExact(userName)
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.CredentialLogSource(), ResourceStrings.SelectUserFailed(), ex.Message)
        End Try

    End Sub



    ''' <summary>
    ''' Opens the dialog modally, then reloads the name list so any changes made there to the
    ''' credential store show up.
    ''' </summary>
    Private Sub OpenDialogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenDialogButton.Click

        Dim ModifyCredentials As New App.Levels.HelpDialog

        ModifyCredentials.ShowDialog(Me)
        ModifyCredentials.Dispose()

        LoadUserNames()

    End Sub

    ''' <summary>
    ''' Lets other code force the next Validate to reconnect.
    ''' </summary>
    Public Sub ResetValidation()

        SiteUrlTextBox.Tag = Nothing

        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Builds the credentials for the user option. Default credentials are the fallback if the name
    ''' cannot be split or anything throws, and only a thrown error is logged.
    ''' </summary>
    Private Function GetCredentials() As System.Net.ICredentials

        Dim UserCredential As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials

        passwordValue = PasswordTextBox.Text

        userNameValue = UserNameComboBox.Text.Trim

        Try

            ' A password equal to the mask (ignoring case) means the user kept the stored
            ' password, so the whole credential comes from the store.
            If String.Compare(ResourceStrings.StoredPasswordMask(), passwordValue, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                UserCredential = ControlHost.CredentialStore.GetCredential(userNameValue)

            Else

                ' The raw combo text is split into userNameValue and domainValue. These then build
                ' the credential and are exposed through the UserName and Domain properties.
                If ControlHost.CredentialParser.SplitUserName(UserNameComboBox.Text, userNameValue, domainValue) Then

                    If String.IsNullOrEmpty(domainValue) Then
                        UserCredential = New System.Net.NetworkCredential(userNameValue, passwordValue)
                    Else
                        UserCredential = New System.Net.NetworkCredential(userNameValue, passwordValue, domainValue)
                    End If

                Else

                    UserCredential = System.Net.CredentialCache.DefaultCredentials

                End If
            End If

        Catch ex As Exception

            UserCredential = System.Net.CredentialCache.DefaultCredentials

            ApplicationServices.AppHost.Logger().WriteToLog(ResourceStrings.PageName(), ResourceStrings.CredentialFailed(), ex.Message)
        End Try

        Return UserCredential
    End Function

    Private Sub HelpIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpIcon.Click

        ' Opens the credential help topic, given as a path under the install folder, in the help
        ' viewer.
        System.Diagnostics.Process.Start(ResourceStrings.HelpViewer(), ControlHost.CredentialParser.InstallFolder() & ResourceStrings.CredentialHelpTopic())

    End Sub
End Class
End Namespace
