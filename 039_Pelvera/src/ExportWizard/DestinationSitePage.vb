' Drives the export wizard page where the user picks a destination site and how to sign in to it.
' Load fills the controls from the task's DestinationSite settings. Validate builds credentials
' from the chosen authentication mode and starts the progress reporter. The connection work
' happens in processStatusUpdater_ProcessStatusChanged, which opens the site into dest and records
' _sitesError or _devicePermissionError for Validate to read. SiteUrlTextBox.Tag holds the last
' confirmed URL, and every edit handler clears it to force a new check. Save writes the confirmed
' URL, mode and credentials back to the settings and hands dest to the navigator.
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ExportWizard
Partial Public Class DestinationSitePage
    Implements WizardViews.IWizardPage, IResettable

    ''' <summary>
    ''' Shared settings object passed in by the wizard; Load reads from its DestinationSite and Save
    ''' and the connect handler write back into it.
    ''' </summary>
    Private m_taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Connection opened by the last connect attempt, or Nothing; each new attempt disposes it
    ''' before reconnecting, and Save passes it to the navigator.
    ''' </summary>
    Private dest As SiteConnection
    ''' <summary>
    ''' Trimmed URL with backslashes replaced by the path separator, set by Validate and opened by
    ''' the connect handler.
    ''' </summary>
    Private _temp As String
    Private m_provider As StsProvider = StsProvider.None
    ''' <summary>
    ''' Raises ProcessStatusChanged, whose handler performs the site connection while progress is
    ''' shown.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(True)
    ''' <summary>
    ''' URL history loaded once in the constructor; it is the only source for the Enter/Tab URL
    ''' completion.
    ''' </summary>
    Private m_SiteTemplates As New List(Of String)
    ''' <summary>
    ''' True when the settings already held a URL on Load, letting Validate skip reconnecting if
    ''' nothing has been edited since.
    ''' </summary>
    Private isDestinationExists As Boolean = False
    ''' <summary>
    ''' Set while Load fills controls so the change handlers do not mark the page dirty or blank the
    ''' password.
    ''' </summary>
    Private IsLoadingControls As Boolean = False
    Private m_username As String
    Private _domain As String
    Private m_password As String
    Private _credentials As NetworkCredential
    Private m_nodeFilter As CollectionModel.NodeFilter
    ''' <summary>
    ''' Empty when the last connect attempt raised no site error; otherwise Validate shows this text
    ''' and rejects the page.
    ''' </summary>
    Private _sitesError As String = String.Empty
    Private hasXPlicaServices As Boolean = False
    ''' <summary>
    ''' Filled only from an ApplicationException during connect; Validate shows it but still accepts
    ''' the URL.
    ''' </summary>
    Private _devicePermissionError As String = String.Empty
    ''' <summary>
    ''' Set only by CheckServiceIsActive and written to the settings by Save in PowerShell mode.
    ''' </summary>
    Private isDeviceEnabledSite As Boolean

    Public Sub New(ByVal relativePath As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(relativePath)
        Me.m_taskSettings = taskSettings
        InitializeComponent()
        ' History is read once per page instance, so URLs added later are not suggested until the
        ' page is rebuilt.
        m_SiteTemplates = AppHost.UrlHistory.GetSiteUrls()

    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator reports no next view.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return m_username
        End Get
    End Property

    Public ReadOnly Property UserDomain() As String
        Get
            Return _domain
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return m_password
        End Get
    End Property

    Public ReadOnly Property SiteContext() As SiteConnection
        Get
            Return dest
        End Get
    End Property

    ''' <summary>
    ''' Overridden Load method
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Try
            ' An empty stored URL means this is a new destination, so Validate must always connect
            ' before the page can be accepted.
            If String.IsNullOrEmpty(Me.m_taskSettings.DestinationSite.URL) Then
                isDestinationExists = False
            Else
                isDestinationExists = True
            End If

            ' Guards all change handlers until the Finally block clears it, so the values assigned
            ' below are not taken as user edits.
            IsLoadingControls = True
            Me.UserNameComboBox.Text = SessionInfo.Current.User.Name
            SiteUrlTextBox.Text = m_taskSettings.DestinationSite.URL
            m_provider = Me.m_taskSettings.DestinationSite.Provider
            ' Completion is turned off when the URL box is disabled and the URL cannot be edited.
            If Not SiteUrlTextBox.Enabled Then
                SiteUrlTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                SiteUrlTextBox.AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
            End If
            ' An empty Tag marks the URL as unconfirmed, so the next Validate runs the connection
            ' check.
            SiteUrlTextBox.Tag = "" ' reset tag

            SiteUrlTextBox.Focus()
            ' Refills the user list before any selection below, because PopulateCredentials can
            ' only select names already in the list.
            PopulateSiteCredential()

            ' In PowerShell mode the sign-in is always the current Windows user, so the stored
            ' credential choices are skipped; the Finally block still runs on this Return.
            If (m_provider = StsProvider.PowerShell) Then
                AuthenticationModeComboBox.SelectedIndex = 3
                UserNameComboBox.Text = Environment.UserDomainName & "\" & Environment.UserName
                Return
            End If

            ' Maps the stored mode to a list position: Classic 0, Claims 1, Forms 2, Forefront 3;
            ' Save and the connect handler use the reverse mapping.
            Select Case Me.m_taskSettings.DestinationSite.AuthenticationMode
                Case SPAuthenticationMode.Claims
                    AuthenticationModeComboBox.SelectedIndex = 1
                Case SPAuthenticationMode.Classic
                    AuthenticationModeComboBox.SelectedIndex = 0
                Case SPAuthenticationMode.Forms
                    AuthenticationModeComboBox.SelectedIndex = 2
                Case SPAuthenticationMode.ForefrontIdentityManager
                    AuthenticationModeComboBox.SelectedIndex = 3
            End Select

            ' Showing the current user with the saved-password mask is the pair Validate and Save
            ' treat as "use the logged-on Windows identity".
            If (Me.m_taskSettings.DestinationSite.UseCurrentlyLoggedOnUser) Then
                UserNameComboBox.Text = Environment.UserDomainName & "\" & Environment.UserName
                PasswordTextBox.Text = Strings2.SavedPasswordMask()
                PasswordTextBox.Tag = Strings2.SavedPasswordTag()
            ElseIf (AppHost.CredentialStore.Contains(Me.m_taskSettings.DestinationSite.UserContextName)) Then
                PopulateCredentials(UserNameComboBox, Me.m_taskSettings.DestinationSite.UserContextName)
                PasswordTextBox.Text = Strings2.SavedPasswordMask()
                PasswordTextBox.Tag = Strings2.SavedPasswordTag()
            Else
                ' No stored credential exists for this name, so the user must type a password.
                UserNameComboBox.Text = Me.m_taskSettings.DestinationSite.UserContextName
                PasswordTextBox.Focus()
            End If
        Catch ex As Exception
            ' Load errors are only logged; the Finally block still completes the base Load and
            ' releases the loading guard.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.GetLogSource(), ex.Message)
        Finally
            MyBase.Load()
            IsLoadingControls = False
        End Try
    End Sub

    ''' <summary>
    ''' Overridden Validate method
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' This value is replaced below on every path; the field ends up empty in PowerShell mode
        ' and otherwise holds the trimmed entered name.
        m_username = UserNameComboBox.Text.Trim()
        Try
            'check if textbox is empty
            If Trim(SiteUrlTextBox.Text) = "" Then
                ShowMessage(SiteUrlTextBox, Strings2.EnterUrlMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Cursor.Current = Cursors.WaitCursor
            _credentials = CredentialCache.DefaultCredentials
            m_username = ""

            ' List position 3 is the PowerShell/Forefront mode, which connects as the current
            ' process identity and skips the user name checks.
            If AuthenticationModeComboBox.SelectedIndex = 3 Then
                m_provider = StsProvider.PowerShell
                _credentials = CredentialCache.DefaultCredentials
                m_username = ""
            Else
                m_provider = StsProvider.Default
                m_username = UserNameComboBox.Text.Trim()
                'mark it as default provider
                Me.m_taskSettings.DestinationSite.Provider = StsProvider.Default

                'Check for username
                If String.IsNullOrEmpty(m_username) Then
                    ShowMessage(UserNameComboBox, Strings2.EnterUserNameMessage(), Strings2.CredentialsCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' Rejects names that begin or end with a backslash or the invalid character, such
                ' as "\bob" or "corp\", which would give an empty user or domain part.
                If m_username.Trim.StartsWith("\") Or m_username.Trim.EndsWith("\") _
                    Or m_username.Trim.StartsWith(Strings2.UserNameInvalidChar()) Or m_username.Trim.EndsWith(Strings2.UserNameInvalidChar()) Then
                    ShowMessage(UserNameComboBox, Strings2.InvalidUserNameMessage(), Strings2.CredentialsCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' Current user plus mask uses the process's network identity; any other user with
                ' the mask comes from the credential store; otherwise the typed password is used
                ' with the name split into user and domain.
                If (String.Equals(UserNameComboBox.Text, Environment.UserDomainName & "\" & Environment.UserName, System.StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.SavedPasswordMask(), PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    _credentials = CredentialCache.DefaultNetworkCredentials
                ElseIf (String.Compare(Strings2.SavedPasswordMask(), PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    _credentials = AppHost.CredentialStore.CreateCredentials(m_username)
                Else
                    m_password = PasswordTextBox.Text
                    AppHost.AccountSettingsStore.SplitUserName(UserNameComboBox.Text, m_username, _domain)
                    _credentials = New System.Net.NetworkCredential(m_username, m_password, _domain)
                End If
            End If
            ' The Tag is Object; under VB string comparison a Nothing Tag left by the edit
            ' handlers equals "", so both states mean the URL still needs checking.
            If SiteUrlTextBox.Tag = "" Then
                _temp = SiteUrlTextBox.Text.Trim()
                _temp = _temp.Replace("\", Strings2.PathSeparator())
                ' A destination that was already saved and has not been edited keeps its stored
                ' URL, so no new connection is started.
                If Not isDestinationExists OrElse IsDirty Then
                    processStatusUpdater.Start(Me, "", Nothing)
                End If
                Me.Refresh()

                If SiteUrlTextBox.Enabled Then
                    ' A URL that begins with the separator, for example "\\server\site" after
                    ' replacement, is refused; the exception is caught below and the page stays
                    ' invalid.
                    If _temp.StartsWith(Strings2.PathSeparator()) Then
                        SiteUrlTextBox.Tag = ""
                        Throw New Exception(Strings2.InvalidUrlMessage())
                    Else
                        If _sitesError = String.Empty Then
                            ' No edits and no new connection, so the saved URL is confirmed again
                            ' without contacting the site.
                            If isDestinationExists AndAlso Not IsDirty AndAlso dest Is Nothing Then
                                SiteUrlTextBox.Tag = Me.m_taskSettings.DestinationSite.URL
                            Else
                                If Not dest Is Nothing Then
                                    ' The URL the site itself reports is stored as the confirmed
                                    ' value, and Save writes it to the settings.
                                    SiteUrlTextBox.Tag = dest.GetUrl()
                                Else
                                    ' No site was opened and no error was recorded, so the page is
                                    ' rejected without a message.
                                    SiteUrlTextBox.Tag = ""
                                End If
                            End If
                            ' A device permission error is shown and logged, but the Tag set above
                            ' stays, so the page can still pass.
                            If _devicePermissionError <> String.Empty Then
                                ShowMessage(SiteUrlTextBox, _devicePermissionError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Logging.LogManager.GetLogger().WriteToLog(Strings2.SiteErrorLogSource(), Strings2.SiteErrorLogMessage(), SiteUrlTextBox.Text, _devicePermissionError)
                            End If
                        Else
                            SiteUrlTextBox.Tag = ""
                            ShowMessage(SiteUrlTextBox, _sitesError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.SiteErrorLogSource(), Strings2.SiteErrorLogMessage(), SiteUrlTextBox.Text, _sitesError)
                        End If
                    End If
                    Cursor.Current = Cursors.Default
                    ' Error marks are cleared only once a URL has been confirmed.
                    If SiteUrlTextBox.Tag <> "" Then
                        ClearErrors()
                    End If
                End If
            End If
        Catch exp As Exception
            ' Any failure, including the invalid URL raised above, is shown and logged; the Tag
            ' stays empty and the page does not pass.
            ShowMessage(SiteUrlTextBox, exp.Message, Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.ValidateErrorLogMessage(), exp.Message)
        End Try

        ' The page is valid exactly when a confirmed URL is in the Tag.
        Return SiteUrlTextBox.Tag <> ""

    End Function

    Public Overrides Sub Save()
        ' Relies on a successful Validate having put the confirmed URL into the Tag.
        Me.m_taskSettings.DestinationSite.URL = CType(SiteUrlTextBox.Tag, String)

        Me.m_taskSettings.DestinationSite.Provider = m_provider
        If AuthenticationModeComboBox.SelectedIndex = 3 Then
            Me.m_taskSettings.DestinationSite.Provider = StsProvider.PowerShell
            Me.m_taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
            Me.m_taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
            Me.m_taskSettings.DestinationSite.SaveCredential = False
            Me.m_taskSettings.DestinationSite.IsDeviceEnabledSite = isDeviceEnabledSite
        Else
            Me.m_taskSettings.DestinationSite.Provider = StsProvider.Default
            Me.m_taskSettings.DestinationSite.IsDeviceEnabledSite = False
            ' Reverses the mapping from Load; position 3 is handled in the branch above.
            Select Case AuthenticationModeComboBox.SelectedIndex
                Case 0
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Classic
                Case 1
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Claims
                Case 2
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Forms
            End Select
            ' Same test as Validate: the current user with the mask is stored as "use logged-on
            ' user", and no password is saved.
            If String.Equals(UserNameComboBox.Text, Environment.UserDomainName & "\" & Environment.UserName, System.StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.SavedPasswordMask(), PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Me.m_taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                Me.m_taskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                Me.m_taskSettings.DestinationSite.SaveCredential = False
            Else
                Me.m_taskSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                Me.m_taskSettings.DestinationSite.UserContextName = UserNameComboBox.Text
                Dim credentialUser As String = UserNameComboBox.Text
                Dim userPassword As String = PasswordTextBox.Text
                ' When the mask is still showing, the real password is taken from the credentials
                ' Validate built from the credential store.
                If String.Compare(Strings2.SavedPasswordMask(), PasswordTextBox.Text, System.StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    userPassword = _credentials.Password
                Else
                    userPassword = PasswordTextBox.Text
                End If

                ' Updates an existing entry or adds a new one, so each user name keeps one stored
                ' password.
                If (AppHost.CredentialStore.Contains(credentialUser)) Then
                    AppHost.CredentialStore.Update(credentialUser, userPassword)
                Else
                    AppHost.CredentialStore.Add(credentialUser, userPassword)
                End If

                Me.m_taskSettings.DestinationSite.SaveCredential = True
                ' Refreshes the user list so a newly added name can be chosen.
                PopulateSiteCredential()
            End If
        End If


        ' The navigator must implement IExportTaskHost for these casts; later pages get the open
        ' connection and the service flag through it.
        CType(Navigator, ActivityLogExport.IExportTaskHost).DestinationWeb = dest
        CType(Navigator, ActivityLogExport.IExportTaskHost).HasXPlicaServices = hasXPlicaServices
        Navigator.IsDirty = True
        MyBase.Save()

    End Sub

    ''' <summary>
    ''' Same logic as the stored-credential branch of Load: pick the stored name and show the mask,
    ''' or take the typed name and ask for a password.
    ''' </summary>
    Private Sub SelectCredential(ByVal credentialName As String)
        If AppHost.CredentialStore.Contains(credentialName) Then
            PopulateCredentials(UserNameComboBox, credentialName)
            PasswordTextBox.Text = Strings2.SavedPasswordMask()
            PasswordTextBox.Tag = Strings2.SavedPasswordTag()
        Else
            UserNameComboBox.Text = credentialName
            PasswordTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Edits to site settings drop the confirmed URL and mark the page dirty so Validate
    ''' reconnects.
    ''' </summary>
    Private Sub SiteSettingChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ClearErrors()
        SiteUrlTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    ''' <summary>
    ''' A password change voids the confirmed URL, since the last connection used different
    ''' credentials.
    ''' </summary>
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        If Not IsLoadingControls Then
            ClearErrors()
            SiteUrlTextBox.Tag = Nothing
            IsDirty = True
        End If
    End Sub

    Private Sub UserNameComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserNameComboBox.KeyPress
        If Not IsLoadingControls Then
            ClearErrors()
            ' Typing in the name box blanks the password, so a stored mask is never paired with a
            ' different user.
            PasswordTextBox.Text = ""
            IsDirty = True
        End If
    End Sub

    Private Sub UserNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectionChangeCommitted
        If Not IsLoadingControls Then
            SiteUrlTextBox.Tag = Nothing
            IsDirty = True
            PasswordTextBox.Text = ""
            ClearErrors()
        End If
    End Sub

    Private Sub UserNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.SelectedIndexChanged
        If Not IsLoadingControls Then
            ' Picking a stored name shows the mask; it is written after the selection so it is the
            ' last value, even though UserNameComboBox_TextChanged blanks the password when the
            ' name text changes.
            If AppHost.CredentialStore.Contains(UserNameComboBox.Text) Then
                PopulateCredentials(UserNameComboBox, UserNameComboBox.Text)
                PasswordTextBox.Text = Strings2.SavedPasswordMask()
                PasswordTextBox.Tag = Strings2.SavedPasswordTag()
            End If
            SiteUrlTextBox.Tag = Nothing
            ClearErrors()
            IsDirty = True
        End If
    End Sub

    Private Sub UserNameComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameComboBox.TextChanged
        If Not IsLoadingControls Then
            ClearErrors()
            SiteUrlTextBox.Tag = Nothing
            PasswordTextBox.Text = ""
            IsDirty = True
        End If
    End Sub

    Private Sub processStatusUpdater_CancelRequested(ByVal sender As Object, ByVal e As WizardViews.ProcessCancelEventArgs) Handles processStatusUpdater.CancelRequested
    End Sub

    Private Sub processStatusUpdater_ProcessStatusChanged(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.ProcessStatusChanged
        ' Progress and the Cancel button are turned on for the whole attempt and turned off in the
        ' Finally block.
        processStatusUpdater.SetInProgress(True)
        processStatusUpdater.SetCancelEnabled(True)
        Try
            ' Results of the previous attempt are cleared first, so Validate only sees the outcome
            ' of this run.
            _sitesError = String.Empty
            _devicePermissionError = String.Empty
            hasXPlicaServices = False
            processStatusUpdater.UpdateStatus(Strings2.ConnectingStatus())
            Dim serviceMessage As String = String.Empty
            ' The previous connection is disposed before a new one is opened, so only one stays
            ' open.
            If dest IsNot Nothing Then
                dest.Dispose()
                dest = Nothing
            End If
            m_provider = StsProvider.Default
            Me.m_taskSettings.DestinationSite.Provider = StsProvider.Default
            ' Position 3 also switches the provider to PowerShell; the other positions keep the
            ' Default provider set just above.
            Select Case AuthenticationModeComboBox.SelectedIndex
                Case 0
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Classic
                Case 1
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Claims
                Case 2
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.Forms
                Case 3
                    Me.m_taskSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.ForefrontIdentityManager
                    m_provider = StsProvider.PowerShell
                    Me.m_taskSettings.DestinationSite.Provider = StsProvider.PowerShell
            End Select
            ' The filter is built from the credentials Validate prepared and from the chosen mode
            ' and provider, and it opens the site below.
            m_nodeFilter = New CollectionModel.NodeFilter(_credentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), Me.m_taskSettings.DestinationSite.AuthenticationMode, m_provider, Me.FindForm())
            ' If cancel was requested before opening, dest stays Nothing and no error is recorded.
            If processStatusUpdater.IsCancelled() Then
                processStatusUpdater.NotifyCancelled()
            Else
                dest = m_nodeFilter.OpenSite(_temp, "", processStatusUpdater)
            End If
            If dest IsNot Nothing Then
                ' A site whose version family cannot be identified is reported as unsupported, and
                ' the service check is skipped.
                If dest.GetVersion().GetFamily() = Pelvera.SharePoint.Remoting.SPVersionFamily.Unknown Then
                    _sitesError = Strings2.UnsupportedVersionMessage()
                Else
                    hasXPlicaServices = ServiceChecks.XPlicaServiceChecker.HasXPlicaServices(dest.GetUrl(), dest.GetCredentials(), m_nodeFilter, dest.GetVersion(), serviceMessage)
                End If
            Else
                ' With no site and no exception, both error fields stay empty; Validate then
                ' rejects the page without a message.
                _sitesError = String.Empty
            End If
        Catch ex As RemoteSiteModel.ProcessException
            ' Prefers the most specific text: the SOAP fault detail, then the inner exception
            ' message, then the outer message.
            If ex.InnerException IsNot Nothing Then
                If TypeOf ex.InnerException Is System.Web.Services.Protocols.SoapException Then
                    _sitesError = If(CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, String.Empty, CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)
                    If String.IsNullOrEmpty(_sitesError) Then
                        _sitesError = ex.InnerException.Message
                    End If
                Else
                    _sitesError = ex.InnerException.Message
                End If
            Else
                _sitesError = ex.Message
            End If
        Catch ex As ApplicationException
            ' This catch comes after the ProcessException catch, so only other
            ' ApplicationExceptions land here and become a permission warning rather than a
            ' blocking error.
            _devicePermissionError = ex.Message
        Catch ex As Exception
            _sitesError = ex.Message
        Finally
            processStatusUpdater.SetInProgress(False)
        End Try
    End Sub

#Region " CREDENTIAL CONTROL HANDLING "

    Private Sub CredentialsDialogButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CredentialsDialogButton.Click
        Dim profileManager As New MetadataViewer.ProfileManagerForm
        ' The dialog may add or remove stored credentials, so the user list is reloaded after it
        ' closes.
        profileManager.ShowDialog(Me)
        profileManager.Dispose()
        PopulateSiteCredential()
    End Sub

#End Region
#Region "Methods"

#Region " CREDENTIAL (USERNAME) HANDLING "

    ''' <summary>
    ''' function loads the username combobox
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub PopulateSiteCredential()

        ' Clearing first keeps the list from gaining duplicate names when this runs again after
        ' Save or the profile dialog.
        UserNameComboBox.Items.Clear()
        UserNameComboBox.Items.AddRange(AppHost.CredentialStore.GetUserNames(False))

    End Sub

    Private Sub PopulateCredentials(ByVal combobox As ComboBox, ByVal selectedCredential As String)

        Try

            ' FindStringExact returns -1 when the name is missing, and setting SelectedIndex to -1
            ' clears the selection.
            Dim itemIndex As Integer = combobox.FindStringExact(selectedCredential)

            ' An empty list is skipped, so no index is set on it.
            If combobox.Items.Count > 0 Then
                combobox.SelectedIndex = itemIndex
            End If
        Catch ex As Exception
            ' Selection errors are only logged, so the callers still go on to set the password
            ' mask.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.CredentialsLogSource(), Strings2.SelectCredentialLogMessage(), ex.Message)
        End Try

    End Sub

#End Region

    Public Sub Reset() Implements IResettable.Reset
        ' Dropping the confirmed URL and marking the page dirty forces the next Validate to
        ' reconnect.
        SiteUrlTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Function gets the credentials based on the username entered in the username textbox
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCredential() As System.Net.ICredentials
        ' Starts from the process credentials, which are also returned when the name cannot be
        ' split or building the credential fails.
        Dim myCred As System.Net.ICredentials = CredentialCache.DefaultCredentials

        ' Also overwrites the shared name, password and domain fields that the public properties
        ' expose.
        m_password = PasswordTextBox.Text
        m_username = UserNameComboBox.Text.Trim()
        Try
            ' The mask means the password was never typed, so the stored credential is loaded by
            ' name.
            If (String.Compare(Strings2.SavedPasswordMask(), m_password, System.StringComparison.InvariantCultureIgnoreCase) = 0) Then
                myCred = AppHost.CredentialStore.CreateCredentials(m_username)
            Else
                ' The name is split into user and domain; an empty domain gives a two-argument
                ' credential, for example "bob" instead of "corp\bob".
                If (AppHost.AccountSettingsStore.SplitUserName(UserNameComboBox.Text, m_username, _domain)) Then
                    If (String.IsNullOrEmpty(_domain)) Then
                        myCred = New System.Net.NetworkCredential(m_username, m_password)
                    Else
                        myCred = New System.Net.NetworkCredential(m_username, m_password, _domain)
                    End If
                Else
                    myCred = CredentialCache.DefaultCredentials
                End If
            End If
        Catch ex As Exception
            myCred = CredentialCache.DefaultCredentials
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.GetCredentialLogMessage(), ex.Message)
        End Try

        Return myCred
    End Function

#End Region
    Private Sub HelpDocLink_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Opens the help file from the install folder in the help viewer; any launch failure
            ' only shows a message box.
            System.Diagnostics.Process.Start(Strings2.HelpViewerPath(), AppHost.AccountSettingsStore.GetInstallFolder() & Strings2.HelpFileName())
        Catch ex As Exception
            MessageBox.Show(Strings2.HelpErrorMessage(), Strings2.HelpErrorCaption(), MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub CheckServiceIsActive()
        isDeviceEnabledSite = False
        ' The check runs only for PowerShell connections with an open site; otherwise the flag
        ' stays False.
        If m_provider = StsProvider.PowerShell AndAlso Not dest Is Nothing Then
            Dim endPointUrl As String = ""
            Try
                endPointUrl = String.Format("net.pipe://127.0.0.1/{0}", AppHost.AccountSettingsStore.GetServiceName())
                Using factory As New ChannelFactory(Of ActivityExport.ISiteActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(endPointUrl))
                    Dim activityService As ActivityExport.ISiteActivityService = factory.CreateChannel
                    If activityService.IsActive(dest.GetUrl()) = True Then
                        isDeviceEnabledSite = True
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.ServiceCheckLogMessage(), dest.GetUrl(), Strings2.ServiceActiveLogText())
                    End If
                    ' Leaving from inside Using still disposes the channel factory.
                    Return
                End Using
            Catch ex As Exception
                ' Any pipe or service failure is logged and treated as not device-enabled.
                isDeviceEnabledSite = False
                Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.ServiceCheckLogMessage(), ex.Message)
            End Try

        End If
    End Sub

    Private Sub AuthenticationModeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthenticationModeComboBox.SelectedIndexChanged
        ' Position 3 signs in as the current Windows user, so the user name and password controls
        ' are disabled.
        If AuthenticationModeComboBox.SelectedIndex = 3 Then
            CredentialsPanel.Enabled = False
        Else
            CredentialsPanel.Enabled = True
        End If
        ' The panel state follows the mode even while loading, but only user changes mark the page
        ' dirty.
        If Not IsLoadingControls Then
            IsDirty = True
        End If
    End Sub

#Region "Url Autocomplete"

    Private Sub UserNameComboBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UserNameComboBox.KeyDown
        ' Closes the name dropdown on each key so it does not cover typing.
        UserNameComboBox.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Adding autoSuggestion of src siteUrls to the site textbox control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SiteUrlTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles SiteUrlTextBox.PreviewKeyDown
        ' Completion runs only on Enter or Tab, and only when the typed text lacks the scheme
        ' prefix.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            If Not Me.SiteUrlTextBox.Text.StartsWith(Strings2.UrlSchemePrefix()) Then
                Dim matcher As New UrlSuggestionMatcher
                matcher.UrlText = Me.SiteUrlTextBox.Text
                ' The first history URL that contains the typed text wins; the secure or plain
                ' prefix is taken from that entry and added to the typed text, for example
                ' "portal/hr" becomes the prefix plus "portal/hr".
                Dim matchingURL As String = Array.Find(Of String)(m_SiteTemplates.ToArray, AddressOf matcher.Matches)
                If Not String.IsNullOrEmpty(matchingURL) Then

                    If matchingURL.Contains(Strings2.SecureUrlPrefix()) Then
                        Me.SiteUrlTextBox.Text = Strings2.SecureUrlPrefix() & matcher.UrlText
                    Else
                        Me.SiteUrlTextBox.Text = Strings2.PlainUrlPrefix() & matcher.UrlText
                    End If
                    ' Puts the caret at the end with nothing selected, so further typing appends.
                    Me.SiteUrlTextBox.SelectionStart = Me.SiteUrlTextBox.Text.Length
                    Me.SiteUrlTextBox.SelectionLength = 0

                End If
            End If
        End If
    End Sub

    Private Sub SiteUrlTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SiteUrlTextBox.TextChanged
        ' Editing the URL voids the confirmed value and marks the page dirty so Validate
        ' reconnects.
        If Not IsLoadingControls Then
            ClearErrors()
            SiteUrlTextBox.Tag = Nothing
            IsDirty = True
        End If
    End Sub

    Friend Class UrlSuggestionMatcher
        Public UrlText As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Case-insensitive substring test used as the Array.Find predicate; empty UrlText matches
        ''' every entry.
        ''' </summary>
        Public Function Matches(ByVal x As String) As Boolean
            Return x.ToUpper.Contains(UrlText.ToUpper)
        End Function
    End Class

#End Region

End Class
End Namespace
