' Lets a wizard page collect a destination site URL and credentials, connect to the site, and save
' the result to the task settings and the wizard navigator. Load fills the controls from
' TaskSettings.DestinationSite. Validate turns the chosen identity into a provider and an
' ICredentials value, then starts the status updater, whose ProgressStart handler connects and
' records any error in shared fields. URLTextBox.Tag holds the last validated URL: every edit
' resets it, and Validate only reconnects while it is empty. Save then writes the identity choice
' and the profile password, and passes the connected web and the service check result to the
' navigator.
Imports System.Net
Imports System.ServiceModel
Imports System.Web.Services.Protocols

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.Model

Namespace ExportTemplateWizard
Public Class DestinationSitePage

    Public Sub New(ByVal strTitle As [String], ByVal config As TaskSettings)
        MyBase.New(strTitle)
        taskSettings = config
        InitializeComponent()
    End Sub
#Region "Overridden Properties"
    Public Overrides ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Finish is offered only on the last view, where the navigator has no next view name.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsFinish() As Boolean
        Get
            Return Navigator.NextViewName = [String].Empty
        End Get
    End Property

    Public Overrides ReadOnly Property SupportsBack() As Boolean
        Get
            Return Not Navigator.PreviousViewName = [String].Empty
        End Get
    End Property
    Public Overrides ReadOnly Property SupportsNext() As Boolean
        Get
            Return Not Navigator.NextViewName = [String].Empty
        End Get
    End Property

    ''' <summary>
    ''' Going back skips Validate, so the user can leave the page without a working connection.
    ''' </summary>
    Public Overrides ReadOnly Property ValidateOnBack() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

    ''' <summary>
    ''' ProgressStart on this updater does the actual connection; Validate starts it and then reads
    ''' validateStatus, xplicaService and webSever.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.IStatusUpdater(False)
    Private taskSettings As TaskSettings
    ''' <summary>
    ''' Load replaces this default with the saved provider, and Validate and Save recompute it from
    ''' the radio buttons.
    ''' </summary>
    Private m_provider As StsProvider = StsProvider.Adfs2007
    Private m_password As String


    Private m_credentials As NetworkCredential

    ''' <summary>
    ''' The connected web from the last connection attempt; the next attempt disposes it before
    ''' connecting again, and Save hands it to the navigator.
    ''' </summary>
    Private webSever As SPWeb
    ''' <summary>
    ''' Result of the service check, passed to the navigator as HasXPlicaServices; reset to False
    ''' before each connection attempt.
    ''' </summary>
    Private propertiesDialog As Boolean = False
    ''' <summary>
    ''' A non-empty value is a blocking connection error, so Validate fails.
    ''' </summary>
    Private validateStatus As String = [String].Empty
    ''' <summary>
    ''' A non-empty value is a service check warning, which Validate shows without failing.
    ''' </summary>
    Private xplicaService As String = [String].Empty
    Private requestManager As HttpRequestManager
    Private destinationUrl As String
    ''' <summary>
    ''' True only when the current identity provider is used and the local check service reports the
    ''' web as active.
    ''' </summary>
    Private impersonationActive As Boolean
    Private m_userName As String
    Private m_domain As String

#Region "Properties"
    Public ReadOnly Property UserName() As String
        Get
            Return m_userName
        End Get
    End Property
    Public ReadOnly Property Domain() As String
        Get
            Return m_domain
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            Return m_password
        End Get
    End Property
    Public ReadOnly Property DestinationWeb() As SPWeb
        Get
            Return webSever
        End Get
    End Property
#End Region


    Public Overrides Sub Load()

        Try
            ' The default user name is replaced below, both for the current identity and for a
            ' saved user context.
            Me.UserNameComboBox.Text = My.User.Name

            Me.URLTextBox.Text = taskSettings.DestinationSite.URL
            ' A URL that is already saved is locked, and Validate then accepts it without
            ' reconnecting.
            Me.URLTextBox.ReadOnly = Me.URLTextBox.Text <> ""
            Me.m_provider = taskSettings.DestinationSite.Provider

            If Me.URLTextBox.ReadOnly Then
                Me.URLTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                Me.URLTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If

            ' Setting Text above raised TextChanged; an empty Tag makes the next Validate handle
            ' the URL again.
            URLTextBox.Tag = ""
            Me.URLTextBox.Focus()
            Me.LoadUserProfiles()
            ' With the current identity provider, no credentials are shown and no password is
            ' filled in.
            If m_provider = StsProvider.WLID2007 Then
                Me.UseCurrentIdentityRadio.Checked = True
                Me.UserNameComboBox.Text = Environment.UserDomainName & "\" & Environment.UserName

                Return
            End If
            Me.UseCurrentIdentityRadio.Checked = False
            If taskSettings.DestinationSite.UseCurrentlyLoggedOnUser Then
                Me.UserNameComboBox.Text = Environment.UserDomainName & "\" & Environment.UserName
                ' This literal takes the place of a real password. Validate and Save treat it as
                ' meaning "use the current user" or "use the stored profile" rather than as typed
                ' text.
                Me.PasswordTextBox.Text = "*#*H/o8%*%)*#*"
                Me.PasswordTextBox.Tag = "*\!$"
                Me.UseUserContextOption.Checked = True
            Else
                Me.UseUserContextOption.Checked = True
                ' A saved user name with no stored profile keeps the name and sends focus to the
                ' password box, so the user types a new password.
                If (Contracts.CredentialStore.Exists(taskSettings.DestinationSite.UserContextName)) Then
                    Me.SelectComboItem(Me.UserNameComboBox, taskSettings.DestinationSite.UserContextName)
                    Me.PasswordTextBox.Text = "*#*H/o8%*%)*#*"
                    Me.PasswordTextBox.Tag = "*\!$"
                Else
                    Me.UserNameComboBox.Text = taskSettings.DestinationSite.UserContextName
                    Me.PasswordTextBox.Focus()
                End If
            End If

        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "Exception in Logging information", ex.Message)
        Finally

            ' Runs even after an exception, so the page always loads and is marked dirty.
            MyBase.Load()
            Me.IsDirty = True
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean

        Me.m_userName = Me.UserNameComboBox.Text.Trim

        Try

            If Trim(Me.URLTextBox.Text) = "" Then
                ShowMessage(Me.URLTextBox, "Enter site URL", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Defaults that stand if neither option is checked; the current identity branch sets
            ' the same values again.
            Me.m_credentials = CredentialCache.DefaultCredentials
            Me.m_userName = ""
            If UseCurrentIdentityRadio.Checked Then
                m_provider = StsProvider.WLID2007
                m_credentials = CredentialCache.DefaultCredentials
                m_userName = ""
            Else
                m_provider = StsProvider.Other
                If Me.UseUserContextOption.Checked Then

                    Me.m_userName = Me.UserNameComboBox.Text.Trim
                    taskSettings.DestinationSite.Provider = StsProvider.Other

                    If String.IsNullOrEmpty(Me.m_userName) Then
                        ShowMessage(UserNameComboBox, "Please enter user name.", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False

                    End If

                    If Me.m_userName.Trim.StartsWith("\") Or Me.m_userName.Trim.EndsWith("\") Or Me.m_userName.Trim.StartsWith("@") Or Me.m_userName.Trim.EndsWith("@") Then
                        ShowMessage(UserNameComboBox, "Please enter proper user name.", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False

                    End If
                    ' The current Windows account together with the placeholder password uses the
                    ' process's own network credentials. The placeholder with any other name loads
                    ' the stored profile. Typed text builds a new NetworkCredential from the name
                    ' split into user and domain.
                    If String.Equals(UserNameComboBox.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("*#*H/o8%*%)*#*", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        m_credentials = CredentialCache.DefaultNetworkCredentials
                    ElseIf String.Compare("*#*H/o8%*%)*#*", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        m_credentials = Contracts.CredentialStore.GetCredentials(Me.m_userName)
                    Else
                        Me.m_password = PasswordTextBox.Text
                        Contracts.CredentialHelper.SplitUserName(Me.UserNameComboBox.Text, Me.m_userName, Me.m_domain)
                        m_credentials = New NetworkCredential(Me.m_userName, Me.m_password, Me.m_domain)
                    End If
                End If

            End If
            ' Tag is Object, and Nothing compares equal to "" in VB, so both the empty string and
            ' the Nothing written by the change handlers send Validate down this path. Any other
            ' Tag means this URL has already been validated, and Validate returns True at once.
            If Me.URLTextBox.Tag = "" Then
                Me.destinationUrl = Me.URLTextBox.Text.Trim

                Me.destinationUrl = Me.destinationUrl.Replace("\", "/")
                ' For a read-only URL this normalised text stays in Tag, and Validate succeeds
                ' without connecting.
                Me.URLTextBox.Tag = Me.destinationUrl

                If Not Me.URLTextBox.ReadOnly Then
                    ' Validate reads the status fields straight after this call, so it depends on
                    ' the ProgressStart handler having set them by then.
                    Me.processStatusUpdater.StartProgress(Me, String.Empty, Nothing)
                    Me.Refresh()

                    If Me.validateStatus = [String].Empty Then
                        If Me.webSever IsNot Nothing Then
                            ' The URL the server reports replaces the typed one. Save stores it,
                            ' so a later Load shows the server's form.
                            Me.URLTextBox.Tag = Me.webSever.Url
                        Else
                            Me.URLTextBox.Tag = ""
                        End If

                        ' A failed service check is only a warning. Tag keeps the web URL when a
                        ' web was connected, so validation then still succeeds.
                        If Not Me.xplicaService = [String].Empty Then
                            ShowMessage(Me.URLTextBox, Me.xplicaService, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "Exception in Connecting to web:{0} : {1} ", New Object() {Me.URLTextBox.Text, Me.xplicaService})
                        End If
                    Else
                        ' A blocking error clears Tag, so Validate returns False and the next try
                        ' reconnects.
                        Me.URLTextBox.Tag = ""

                        ShowMessage(Me.URLTextBox, Me.validateStatus, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "Exception in Connecting to web:{0} : {1} ", New Object() {Me.URLTextBox.Text, Me.validateStatus})
                    End If

                    Cursor.Current = Cursors.Default

                    ' Navigation is refreshed only after success; after a failure the buttons are
                    ' left as they are.
                    If Me.URLTextBox.Tag <> "" Then
                        UpdateNavigation()
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any unexpected error also clears Tag, so a half-finished connection is never
            ' accepted.
            Me.URLTextBox.Tag = ""
            ShowMessage(Me.URLTextBox, ex.Message, Logging.LogService.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "Exception in ValidateConnection", ex.Message)
        End Try

        Return (Me.URLTextBox.Tag <> "")
    End Function

    Public Overrides Sub Save()
        ' Tag holds the URL accepted by Validate, which is normally the web's own URL.
        taskSettings.DestinationSite.URL = CType(URLTextBox.Tag, String)
        taskSettings.DestinationSite.Provider = m_provider

        If UseCurrentIdentityRadio.Checked Then
            taskSettings.DestinationSite.Provider = StsProvider.WLID2007
            taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
            taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
            taskSettings.DestinationSite.SaveCredential = False
            ' UsesSharedCredentials receives the impersonation result only for current identity. The other branch
            ' always writes False.
            taskSettings.DestinationSite.UsesSharedCredentials = Me.impersonationActive

        Else
            taskSettings.DestinationSite.Provider = StsProvider.Other
            taskSettings.DestinationSite.UsesSharedCredentials = False
            If Me.UseUserContextOption.Checked Then
                ' The same test as in Validate. The current account with the placeholder password
                ' is saved as "currently logged on user", and no credential is stored.
                If String.Equals(UserNameComboBox.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("*#*H/o8%*%)*#*", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True

                    taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                    taskSettings.DestinationSite.SaveCredential = False
                Else
                    taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                    taskSettings.DestinationSite.UserContextName = UserNameComboBox.Text
                    Dim profileName As String = UserNameComboBox.Text
                    Dim profilePassword As String = PasswordTextBox.Text
                    ' The placeholder is not the real password, so the password of the credentials
                    ' Validate loaded from the store is saved in its place.
                    If String.Compare("*#*H/o8%*%)*#*", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        profilePassword = m_credentials.Password
                    Else
                        profilePassword = PasswordTextBox.Text
                    End If
                    ' Each profile name keeps one stored entry: an existing one is updated and a
                    ' new one is added.
                    If (Contracts.CredentialStore.Exists(profileName)) Then
                        Contracts.CredentialStore.Update(profileName, profilePassword)
                    Else
                        Contracts.CredentialStore.Add(profileName, profilePassword)
                    End If
                    taskSettings.DestinationSite.SaveCredential = True
                    ' Reloaded so that a newly added profile appears in the combo box.
                    Me.LoadUserProfiles()
                End If
            End If
        End If
        ' The navigator is assumed to be a CopyNavigator; any other type makes this cast throw.
        DirectCast(Navigator, ActivityLogReports.CopyNavigator).DestinationWeb = Me.webSever

        DirectCast(Navigator, ActivityLogReports.CopyNavigator).HasXPlicaServices = Me.propertiesDialog
        Navigator.IsDirty = True
        MyBase.Save()
    End Sub

    ''' <summary>
    ''' Same fill logic as the user context branch of Load: a stored profile gets the placeholder
    ''' password, and an unknown name gets focus on the password box.
    ''' </summary>
    Private Sub UseUseProfile(ByVal ProfileName As [String])
        If Contracts.CredentialStore.Exists(ProfileName) Then
            Me.SelectComboItem(UserNameComboBox, ProfileName)
            PasswordTextBox.Text = "*#*H/o8%*%)*#*"
            Me.PasswordTextBox.Tag = "*\!$"
        Else
            UserNameComboBox.Text = ProfileName
            PasswordTextBox.Focus()
        End If
    End Sub

    Private Sub UseRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseUserContextOption.CheckedChanged
        Me.UpdateNavigation()

        Me.CredentialsPanel.Enabled = Me.UseUserContextOption.Checked
        Me.HelpIconPictureBox.Visible = Me.UseUserContextOption.Checked

        ' Changing the identity option clears Tag, so the next Validate reconnects with the new
        ' credentials.
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True

    End Sub

    Private Sub UserContextNameComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordTextBox.TextChanged
        Me.UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles URLTextBox.TextChanged
        Me.UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Typing in the name box clears the password, so a placeholder shown for a stored profile is
    ''' not reused for a different name.
    ''' </summary>
    Private Sub UserNameComboBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles UserNameComboBox.KeyPress
        Me.UpdateNavigation()
        Me.PasswordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    Private Sub UserContextNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles UserNameComboBox.SelectionChangeCommitted
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
        PasswordTextBox.Text = ""
        UpdateNavigation()
    End Sub

    ''' <summary>
    ''' Picking a stored profile puts the placeholder back into the password box, so Validate and
    ''' Save load that profile's password from the store.
    ''' </summary>
    Private Sub UserContextNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UserNameComboBox.SelectedIndexChanged
        If Contracts.CredentialStore.Exists(Me.UserNameComboBox.Text) Then
            Me.SelectComboItem(Me.UserNameComboBox, Me.UserNameComboBox.Text)
            Me.PasswordTextBox.Text = "*#*H/o8%*%)*#*"
            Me.PasswordTextBox.Tag = "*\!$"
        End If
        Me.URLTextBox.Tag = Nothing
        Me.UpdateNavigation()
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Despite its name, this handles UserNameComboBox.TextChanged. Any change to the name clears
    ''' Tag and the password.
    ''' </summary>
    Private Sub UseUsernameLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UserNameComboBox.TextChanged

        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        Me.PasswordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    Private Sub processStatusUpdater_ProgressStart(ByVal sender As Object, ByVal args As WizardViews.StatusEventArgs) Handles processStatusUpdater.ProgressStart
        ' The updater stays busy for the whole attempt and is released in Finally, whatever the
        ' outcome.
        Me.processStatusUpdater.SetBusy(True)

        Try
            ' The status fields from the previous attempt are cleared first, so Validate sees only
            ' this attempt's results.
            Me.validateStatus = [String].Empty
            Me.xplicaService = [String].Empty
            propertiesDialog = False
            Me.processStatusUpdater.UpdateStatus("Connecting to site...")
            Dim checkMessage As String = [String].Empty

            ' The previous web is disposed before reconnecting, so only one connected web is held
            ' at a time.
            If Me.webSever IsNot Nothing Then
                Me.webSever.Dispose()
                Me.webSever = Nothing
            End If
            ' A fresh request manager per attempt picks up the credentials and provider that
            ' Validate has just set.
            Me.requestManager = New HttpRequestManager(Me.m_credentials, ActivityLogReports.RequestContextFactory.GetContext(), Me.m_provider, Me.FindForm)
            Me.webSever = Me.requestManager.Connect(Me.destinationUrl, "")
            ' Runs before the version check, so the impersonation flag is set even for a web that
            ' is then rejected.
            CheckImpersonationStatus()
            ' SharePoint Online is rejected as a blocking error. webSever stays set, but Validate
            ' clears Tag because validateStatus is not empty.
            If Me.webSever.Version.Family = SPVersionFamily.SharePointOnline Then
                Me.validateStatus = "SharePoint Online is not supported by XPlica"

                Return
            End If

            propertiesDialog = ServiceChecks.XPlicaServicesChecker.CheckStatus(Me.webSever.Url, requestManager, Me.webSever.Version, checkMessage)

        Catch remotingEx As RemotingException
            ' Error text is chosen in this order: the SOAP fault detail text, then the inner
            ' exception's message, then the remoting exception's own message.
            If remotingEx.InnerException IsNot Nothing Then
                If TypeOf remotingEx.InnerException Is SoapException Then
                    Me.validateStatus = If(DirectCast(remotingEx.InnerException, SoapException).Detail Is Nothing, String.Empty, DirectCast(remotingEx.InnerException, SoapException).Detail.InnerText)

                    If [String].IsNullOrEmpty(Me.validateStatus) Then
                        Me.validateStatus = remotingEx.InnerException.Message
                    End If
                Else
                    Me.validateStatus = remotingEx.InnerException.Message
                End If
            Else
                Me.validateStatus = remotingEx.Message
            End If


        Catch appEx As ApplicationException
            ' An ApplicationException becomes a warning only. The connection made before it still
            ' counts, so Validate can succeed.
            Me.xplicaService = appEx.Message

        Catch ex As Exception
            Me.validateStatus = ex.Message

        Finally
            Me.processStatusUpdater.SetBusy(False)
        End Try
    End Sub
    Private Sub LoadUserProfiles()
        Me.UserNameComboBox.Items.Clear()
        ' GetNames(False) fills the list from the credential store; Clear first keeps names from
        ' appearing twice.
        Me.UserNameComboBox.Items.AddRange(Contracts.CredentialStore.GetNames(False))
    End Sub

    Private Sub SelectComboItem(ByVal comboBox As ComboBox, ByVal itemText As String)
        Try
            ' FindStringExact returns -1 for text not in the list, and setting SelectedIndex to -1
            ' clears the selection.
            Dim num As Integer = comboBox.FindStringExact(itemText)
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = num
            End If
        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog("UtilityMethods::SelectItemInComboBox()", "Unable to select specified item in combo box.", ex.Message)
        End Try
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Using dialogObject As New CollectRequests.SiteBrowserDialog
            ' Profiles are reloaded after the dialog closes, so the combo box shows the credential
            ' store as it is afterwards.
            dialogObject.ShowDialog(Me)
        End Using
        Me.LoadUserProfiles()
    End Sub

    ''' <summary>
    ''' Clearing Tag makes the next Validate reconnect, even if nothing on the page has changed.
    ''' </summary>
    Public Sub Reset()
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Function GetNetworkCredentials() As ICredentials
        Dim result As ICredentials = CredentialCache.DefaultCredentials
        Me.m_password = Me.PasswordTextBox.Text
        Me.m_userName = Me.UserNameComboBox.Text.Trim
        Try
            If String.Compare("*#*H/o8%*%)*#*", Me.m_password, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                result = Contracts.CredentialStore.GetCredentials(Me.m_userName)
            ElseIf Contracts.CredentialHelper.SplitUserName(Me.UserNameComboBox.Text, Me.m_userName, Me.m_domain) Then
                If String.IsNullOrEmpty(Me.m_domain) Then
                    result = New NetworkCredential(Me.m_userName, Me.m_password)
                Else
                    result = New NetworkCredential(Me.m_userName, Me.m_password, Me.m_domain)
                End If
            Else
                result = CredentialCache.DefaultCredentials
            End If
        Catch ex As Exception
            result = CredentialCache.DefaultCredentials
            Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "GetNetworkCredentials : ", ex.Message)
        End Try

        Return result
    End Function


    Private Sub URLLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Process.Start("help/192310.htm", Contracts.CredentialHelper.GetHelpPrefix() & "_TaskCreationWithParameters.htm")
        Catch ex As Exception
            MessageBox.Show("Cannot open help file.  Either the location of the help file cannot be determined or the help file is missing.", "Help File Not Found", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub UseWindowsIntegratedLogin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCurrentIdentityRadio.CheckedChanged
        Me.IsDirty = True
        ' Set whether the radio was checked or unchecked. Validate and Save recompute the provider
        ' from the radio state, so this value only holds until then.
        m_provider = StsProvider.WLID2007
    End Sub

    ''' <summary>
    ''' Only the current identity provider with a connected web is checked; any other case leaves
    ''' impersonationActive False.
    ''' </summary>
    Private Sub CheckImpersonationStatus()
        Me.impersonationActive = False
        If (Me.m_provider = StsProvider.WLID2007 AndAlso Me.webSever IsNot Nothing) Then
            Try
                ' The local Windows service is reached over an unsecured named pipe, with an
                ' endpoint name built from the service instance name.
                Dim endpointUrl As String = String.Format("net.pipe://localhost/XPlicaWindowsServices/{0}.svc", Contracts.CredentialHelper.GetServiceInstanceName())
                Using factory As New ChannelFactory(Of ActivityLogReports.IActiveCheckService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(endpointUrl))
                    Dim proxyObject As ActivityLogReports.IActiveCheckService = factory.CreateChannel
                    If proxyObject.IsActive(Me.webSever.Url) Then
                        Me.impersonationActive = True
                        Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "CheckImpersonationStatus()", New Object() {Me.webSever.Url, " Impersonation : True"})
                    End If
                End Using

            Catch ex As Exception
                ' Any failure to reach or query the service counts as no impersonation, and the
                ' connection itself still goes ahead.
                Me.impersonationActive = False
                Logging.LogService.GetInstance().WriteToLog("ConnectToWebView", "CheckImpersonationStatus()", ex.Message)
            End Try
        End If
    End Sub
End Class
End Namespace
