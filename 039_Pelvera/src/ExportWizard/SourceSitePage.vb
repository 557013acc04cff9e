' Wizard page that collects the source site URL, the authentication mode and the account, connects
' to the site to check them, and writes the result into the shared task settings. Load fills the
' controls from the task settings while the change handlers are muted. Validate builds credentials
' and connects through the progress reporter when the URL is unconfirmed or the page is dirty,
' keeping the confirmed URL in UrlBox.Tag. Save then persists the settings and credentials and
' hands the connection to the navigator. Edits to the URL, user name or password clear the tag and
' mark the page dirty, while a mode change only marks it dirty. Validate has to run before Save,
' which reads the tag and the credentials Validate built.
#Region "Imports namespaces"
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports WizardViews
#End Region

Namespace ExportWizard
    ''' <summary>
    ''' Represents a dialog for specifying the source site settings.
    ''' </summary>
    Partial Public Class SourceSitePage
        Inherits WizardPageBase
        Implements IWizardBackStatus

#Region "Private variables declaration"
        ''' <summary>
        ''' Authentication provider for the connection. Load takes it from the task settings, and
        ''' Validate and the connection task reset it from the selected mode: index 3 gives
        ''' WindowsIfPossible and the others give NtlmOrKerberos.
        ''' </summary>
        Private Provider As StsProvider = StsProvider.FormsBased
        ''' <summary>
        ''' Progress reporter whose ExecuteTask event carries the connection attempt. WithEvents
        ''' binds its BeforeReport and ExecuteTask events to the handlers below.
        ''' </summary>
        Dim WithEvents processStatusUpdater As New ProgressReporter(True)
        ''' <summary>
        ''' Keeps its value unless the connection task probes a WebApp15 site. Save passes it on to
        ''' the navigator.
        ''' </summary>
        Private HasSourceXPlicaServices As Boolean = True
        ''' <summary>
        ''' Site history URLs, read once in the constructor. The URL box's Enter/Tab completion
        ''' searches them.
        ''' </summary>
        Private siteUrls As New List(Of String)
        ''' <summary>
        ''' True when the task settings already held a URL at load. While this is set and the page
        ''' is clean, Validate skips reconnecting and accepts the stored URL.
        ''' </summary>
        Private IsValidSiteFromUser As Boolean = False
        ''' <summary>
        ''' Set while Load fills the controls, so the change handlers don't clear the password, the
        ''' URL tag or the dirty flag for programmatic edits.
        ''' </summary>
        Private isLoading As Boolean = False
        ''' <summary>
        ''' Connection failure text set by the connection task. When it is non-empty, Validate
        ''' clears the tag and rejects the URL.
        ''' </summary>
        Private XPlicaWebError As String = String.Empty
        ''' <summary>
        ''' Message taken from an ApplicationException during connection. Validate shows and logs it
        ''' but leaves the tag it chose.
        ''' </summary>
        Private SourceSiteError As String = String.Empty

        ''' <summary>
        ''' Connection from the last successful attempt. Each new attempt disposes it and replaces
        ''' it, and Save hands it to the navigator.
        ''' </summary>
        Private XPlicaSourceWeb As SiteConnection
        Private siteUrl As String
        ''' <summary>
        ''' Request object built for each attempt from the credentials, mode and provider. The
        ''' service probe reuses it.
        ''' </summary>
        Private sourceRequest As CollectionModel.NodeFilter
        ''' <summary>
        ''' Account name, domain and password. For a typed password,
        ''' AccountSettingsStore.GetCredentials splits the box text into a name and a domain that
        ''' are stored here.
        ''' </summary>
        Private sSourceSiteUserName As String
        Private sSourceSiteDomain As String
        Private sSourceSitePassword As String
        ''' <summary>
        ''' Credentials built by Validate and used by the next connection attempt. Save reads its
        ''' Password when the password box shows the saved mask.
        ''' </summary>
        Private SourceSiteUserCredentials As NetworkCredential
        ''' <summary>
        ''' Task settings shared with the rest of the wizard. Load reads the source-site section and
        ''' Save writes it back.
        ''' </summary>
        Dim m_TaskSettings As TaskSettings

#End Region

#Region "constructor"
        ''' <summary>
        ''' The order here matters: the base gets the title, the settings are stored, the controls
        ''' are created, and only then is the history read.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal taskSetting As TaskSettings)
            MyBase.New(title)
            Me.m_TaskSettings = taskSetting
            InitializeComponent()
            siteUrls = AppHost.SiteHistory.GetSiteUrls()
        End Sub
        Public ReadOnly Property SupportsCancel() As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Finish is offered only on the last page, where the navigator has no next view name.
        ''' </summary>
        Public ReadOnly Property SupportsFinish() As Boolean
            Get
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsBack() As Boolean
            Get
                Return Not Navigator.PreviousViewName = String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsNext() As Boolean
            Get
                Return Not Navigator.NextViewName = String.Empty
            End Get
        End Property
        ''' <summary>
        ''' False lets the wizard go back without running Validate.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardBackStatus.ValidateOnBack
            Get
                Return False
            End Get
        End Property
#End Region

        Public ReadOnly Property UserName() As String
            Get
                Return sSourceSiteUserName
            End Get
        End Property

        Public ReadOnly Property Domain() As String
            Get
                Return sSourceSiteDomain
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return sSourceSitePassword
            End Get
        End Property

        Public ReadOnly Property SourceWeb() As SiteConnection
            Get
                Return XPlicaSourceWeb
            End Get
        End Property

#Region "Load event"
        ''' <summary>
        ''' Represents the Load event of the page.
        ''' </summary>
        Public Overrides Sub Load()
            ' Any failure in this block is only logged. Finally still runs the base Load and
            ' clears isLoading, so the change handlers resume either way.
            Try
                If String.IsNullOrEmpty(m_TaskSettings.SourceSite.URL) Then
                    IsValidSiteFromUser = False
                Else
                    IsValidSiteFromUser = True
                End If
                isLoading = True
                UserNameBox.Text = SessionContext.Current.User.Name

                UrlBox.Text = m_TaskSettings.SourceSite.URL
                Provider = m_TaskSettings.SourceSite.Provider
                ' Reset on each load. Only ModernAuthentication sets it, and Save stores it as
                ' UseModernAuthentication for mode 3.
                keyChecked = False

                ' Suggestions are offered only while the URL can be edited.
                If UrlBox.Enabled = False Then
                    UrlBox.AutoCompleteMode = AutoCompleteMode.None
                Else
                    UrlBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                End If
                ' An empty tag means no confirmed URL yet, so the first Validate decides whether
                ' to connect.
                UrlBox.Tag = ""
                UrlBox.Focus()

                ' The user list is filled before a stored account is selected in it.
                LoadUserNames()
                ' Provider WindowsIfPossible always shows mode 3 with the current Windows account,
                ' whatever mode is saved. Otherwise the saved mode maps to index 0 Ntlm, 1
                ' Kerberos, 2 ADFS and 3 SharePointOnline.
                If (Provider = StsProvider.WindowsIfPossible) Then
                    AuthenticationModeBox.SelectedIndex = 3
                    UserNameBox.Text = System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName
                Else
                    Select Case m_TaskSettings.SourceSite.AuthenticationMode
                        Case SPAuthenticationMode.Ntlm
                            AuthenticationModeBox.SelectedIndex = 0
                        Case SPAuthenticationMode.Kerberos
                            AuthenticationModeBox.SelectedIndex = 1
                        Case SPAuthenticationMode.ADFS
                            AuthenticationModeBox.SelectedIndex = 2
                        Case SPAuthenticationMode.SharePointOnline
                            AuthenticationModeBox.SelectedIndex = 3
                    End Select
                    ' Three account cases: the logged-on user shown with the saved-password mask;
                    ' a stored credential selected in the list, also with the mask; or the bare
                    ' name, with focus moved to the password box so the user types it.
                    If m_TaskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                        UserNameBox.Text = System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName
                        ' The mask stands for a stored password. Validate and Save compare the box
                        ' with this mask rather than use it as a password.
                        PasswordTextBox.Text = Strings2.GetSavedPasswordMask()
                        PasswordTextBox.Tag = Strings2.GetSavedPasswordTag()
                    Else
                        If AppHost.CredentialStore.IsCredentialExist(Me.m_TaskSettings.SourceSite.UserContextName) Then
                            SelectItem(UserNameBox, m_TaskSettings.SourceSite.UserContextName)
                            PasswordTextBox.Text = Strings2.GetSavedPasswordMask()
                            PasswordTextBox.Tag = Strings2.GetSavedPasswordTag()
                        Else
                            UserNameBox.Text = m_TaskSettings.SourceSite.UserContextName
                            PasswordTextBox.Focus()
                        End If
                    End If
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetLogSource(), ex.Message)
            Finally
                MyBase.Load()
                isLoading = False
            End Try
        End Sub
#End Region

#Region "Validate event"
        ''' <summary>
        ''' Returns True only when UrlBox.Tag holds a confirmed URL at the end. Problems are shown
        ''' through ShowValidationError, and exceptions inside the check are caught, so a failure
        ''' yields False.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            sSourceSiteUserName = UserNameBox.Text.Trim()
            Try
                ' An empty URL fails at once, before any credential work.
                If Trim(UrlBox.Text) = "" Then
                    ShowValidationError(UrlBox, Strings2.GetUrlRequiredMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' Starts from the process's default credentials. Mode 3 keeps them, with no user
                ' name.
                SourceSiteUserCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
                sSourceSiteUserName = ""
                If AuthenticationModeBox.SelectedIndex = 3 Then
                    Provider = StsProvider.WindowsIfPossible
                    SourceSiteUserCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
                    sSourceSiteUserName = ""
                Else
                    Provider = StsProvider.NtlmOrKerberos
                    sSourceSiteUserName = UserNameBox.Text.Trim()
                    m_TaskSettings.SourceSite.Provider = StsProvider.NtlmOrKerberos
                    If String.IsNullOrEmpty(sSourceSiteUserName) Then
                        ShowValidationError(UserNameBox, Strings2.GetUserNameRequiredMessage(), Strings2.GetCredentialsCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    ' A name that begins or ends with the domain separator or the UPN separator,
                    ' so that its domain or user part is empty, is rejected before any connection.
                    If sSourceSiteUserName.Trim().StartsWith(Strings2.GetDomainSeparator()) Or sSourceSiteUserName.Trim().EndsWith(Strings2.GetDomainSeparator()) Or sSourceSiteUserName.Trim().StartsWith(Strings2.GetUpnSeparator()) Or sSourceSiteUserName.Trim().EndsWith(Strings2.GetUpnSeparator()) Then
                        ShowValidationError(UserNameBox, Strings2.GetInvalidUserNameMessage(), Strings2.GetCredentialsCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    ' The current Windows account with the mask uses the default network
                    ' credentials. Any other name with the mask loads its stored credential.
                    ' Otherwise the typed password is paired with the name and domain that
                    ' GetCredentials derives from the box text.
                    If String.Equals(UserNameBox.Text, System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.GetSavedPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        SourceSiteUserCredentials = CredentialCache.DefaultNetworkCredentials
                    ElseIf String.Compare(Strings2.GetSavedPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        SourceSiteUserCredentials = CType(AppHost.CredentialStore.CreateCredentials(sSourceSiteUserName), NetworkCredential)
                    Else
                        sSourceSitePassword = PasswordTextBox.Text
                        AppHost.AccountSettingsStore.GetCredentials(UserNameBox.Text, sSourceSiteUserName, sSourceSiteDomain)
                        SourceSiteUserCredentials = New NetworkCredential(sSourceSiteUserName, sSourceSitePassword, sSourceSiteDomain)
                    End If
                End If
                ' A tag left by an earlier successful Validate means the URL and account were not
                ' edited, so the connection is not repeated. The credentials above are still
                ' rebuilt first, and Save relies on them.
                If UrlBox.Tag <> "" Then
                    Return True
                End If
                siteUrl = UrlBox.Text.Trim()
                ' Each domain separator becomes a path separator. A result that starts with a path
                ' separator is refused below.
                siteUrl = siteUrl.Replace(Strings2.GetDomainSeparator(), Strings2.PathSeparator())
                ' Connects when the URL did not come from saved settings or the page was edited.
                ' The attempt runs in processStatusUpdater_ExecuteTask, which sets XPlicaSourceWeb
                ' and the two error strings read below.
                If Not IsValidSiteFromUser OrElse IsDirty Then
                    processStatusUpdater.Execute(Me, "", Nothing)
                End If
                Me.Refresh()
                If UrlBox.Enabled Then
                    If siteUrl.StartsWith(Strings2.PathSeparator()) Then
                        UrlBox.Tag = ""
                        Throw New Exception(Strings2.GetInvalidUrlMessage())
                    End If
                    ' The tag becomes the saved URL when it came from settings and no connection
                    ' was made, the connected site's URL when a connection exists, and empty
                    ' otherwise. For example, a task reopened with a stored URL and no edits skips
                    ' connecting and returns True with that URL.
                    If XPlicaWebError = String.Empty Then
                        If IsValidSiteFromUser AndAlso XPlicaSourceWeb Is Nothing Then
                            UrlBox.Tag = m_TaskSettings.SourceSite.URL
                        ElseIf XPlicaSourceWeb IsNot Nothing Then
                            UrlBox.Tag = XPlicaSourceWeb.URL
                        Else
                            UrlBox.Tag = ""
                        End If
                        ' The site error is shown and logged, and the tag chosen above is kept.
                        If SourceSiteError <> String.Empty Then
                            ShowValidationError(UrlBox, SourceSiteError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetConnectionLogSource(), Strings2.GetConnectionErrorFormat(), UrlBox.Text, SourceSiteError)
                        End If
                    Else
                        UrlBox.Tag = ""
                        ShowValidationError(UrlBox, XPlicaWebError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.GetConnectionLogSource(), Strings2.GetConnectionErrorFormat(), UrlBox.Text, XPlicaWebError)
                    End If
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    ' A newly confirmed URL invalidates the migration properties, as the edit
                    ' handlers also do.
                    If UrlBox.Tag <> "" Then
                        InvalidateMigrationProperties()
                    End If
                End If
            Catch ex As Exception
                ' Thrown errors, including the refused URL, are shown under the product name and
                ' logged. The result then depends on the tag, which the refused-URL path has
                ' already cleared.
                ShowValidationError(UrlBox, ex.Message, Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetValidateLogSource(), ex.Message)
            End Try
            ' A tag set to Nothing by the handlers compares equal to an empty string here, so it
            ' also yields False.
            Return UrlBox.Tag <> ""
        End Function

        ''' <summary>
        ''' Writes the page's choices into the task settings. Validate must have run first, because
        ''' the tag becomes the stored URL and the password may come from SourceSiteUserCredentials.
        ''' </summary>
        Public Overrides Sub Save()
            m_TaskSettings.SourceSite.URL = CStr(UrlBox.Tag)
            m_TaskSettings.SourceSite.Provider = Provider
            ' Mode 3 stores the current Windows account with no saved credential and takes the
            ' modern-authentication flag from keyChecked. Indexes 0 to 2 store Ntlm, Kerberos or
            ' ADFS, and modern authentication is switched off.
            If AuthenticationModeBox.SelectedIndex = 3 Then
                m_TaskSettings.SourceSite.Provider = StsProvider.WindowsIfPossible
                m_TaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                m_TaskSettings.SourceSite.UserContextName = System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName
                m_TaskSettings.SourceSite.SaveCredential = False
                m_TaskSettings.SourceSite.UseModernAuthentication = keyChecked
            Else
                m_TaskSettings.SourceSite.Provider = StsProvider.NtlmOrKerberos
                m_TaskSettings.SourceSite.UseModernAuthentication = False
                Select Case AuthenticationModeBox.SelectedIndex
                    Case 0
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Ntlm
                    Case 1
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Kerberos
                    Case 2
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ADFS
                End Select
                ' The current Windows account with the mask is kept as the logged-on user, with
                ' nothing stored. Any other account is written to the credential store, updated if
                ' the name exists and added if not.
                If String.Equals(UserNameBox.Text, System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.GetSavedPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    m_TaskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    m_TaskSettings.SourceSite.UserContextName = System.Environment.UserDomainName & Strings2.GetDomainSeparator() & System.Environment.UserName
                    m_TaskSettings.SourceSite.SaveCredential = False
                Else
                    m_TaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    m_TaskSettings.SourceSite.UserContextName = UserNameBox.Text
                    Dim contextName As String = UserNameBox.Text
                    Dim contextPassword As String = PasswordTextBox.Text
                    ' With the mask shown the box holds no real password, so the password from the
                    ' credentials Validate built is stored instead.
                    If String.Compare(Strings2.GetSavedPasswordMask(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        contextPassword = SourceSiteUserCredentials.Password
                    Else
                        contextPassword = PasswordTextBox.Text
                    End If
                    If AppHost.CredentialStore.IsCredentialExist(contextName) Then
                        AppHost.CredentialStore.UpdateCredential(contextName, contextPassword)
                    Else
                        AppHost.CredentialStore.AddCredential(contextName, contextPassword)
                    End If
                    m_TaskSettings.SourceSite.SaveCredential = True
                    ' Reloads the list so a newly added account appears in it.
                    LoadUserNames()
                End If
            End If
            ' CType throws InvalidCastException unless the navigator implements IExportTaskHost.
            ' The connection and the services flag pass to the host.
            CType(Navigator, ActivityLogExport.IExportTaskHost).SourceWeb = XPlicaSourceWeb
            CType(Navigator, ActivityLogExport.IExportTaskHost).HasSourceXPlicaServices = HasSourceXPlicaServices
            Navigator.IsDirty = True
            MyBase.Save()
        End Sub

        ''' <summary>
        ''' Builds credentials from the boxes. The mask gives the stored credential, and a
        ''' successful GetCredentials gives a NetworkCredential that includes the domain only when
        ''' one was parsed. Otherwise, or on any exception, which is logged, it falls back to the
        ''' default credentials.
        ''' </summary>
        Private Function GetSourceCredentials() As ICredentials
            Dim credentials As ICredentials = CredentialCache.DefaultCredentials
            sSourceSitePassword = PasswordTextBox.Text
            sSourceSiteUserName = UserNameBox.Text.Trim()
            Try
                If String.Compare(Strings2.GetSavedPasswordMask(), sSourceSitePassword, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    credentials = AppHost.CredentialStore.CreateCredentials(sSourceSiteUserName)
                Else
                    If AppHost.AccountSettingsStore.GetCredentials(UserNameBox.Text, sSourceSiteUserName, sSourceSiteDomain) Then
                        If String.IsNullOrEmpty(sSourceSiteDomain) Then
                            credentials = New NetworkCredential(sSourceSiteUserName, sSourceSitePassword)
                        Else
                            credentials = New NetworkCredential(sSourceSiteUserName, sSourceSitePassword, sSourceSiteDomain)
                        End If
                    Else
                        credentials = CredentialCache.DefaultCredentials
                    End If
                End If
            Catch ex As Exception
                credentials = CredentialCache.DefaultCredentials
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetCredentialLogSource(), Strings2.GetCredentialLogText(), ex.Message)
            End Try
            Return credentials
        End Function
        ''' <summary>
        ''' Performs the same invalidation as the change handlers, but without the isLoading guard.
        ''' </summary>
        Private Sub OnPasswordEdited(ByVal sender As System.Object, ByVal e As System.EventArgs)
            InvalidateMigrationProperties()
            UrlBox.Tag = Nothing
            IsDirty = True
        End Sub
        ''' <summary>
        ''' Outside Load, a password edit voids the confirmed URL so the next Validate reconnects
        ''' with the new password.
        ''' </summary>
        Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
            If Not isLoading Then
                InvalidateMigrationProperties()
                UrlBox.Tag = Nothing
                IsDirty = True
            End If
        End Sub
        ''' <summary>
        ''' Typing in the user name also clears the password, so a password entered for another
        ''' account is not kept.
        ''' </summary>
        Private Sub UserNameBox_KeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles UserNameBox.KeyPress
            If Not isLoading Then
                InvalidateMigrationProperties()
                UrlBox.Tag = Nothing
                PasswordTextBox.Text = ""
                IsDirty = True
            End If
        End Sub
        ''' <summary>
        ''' A committed list choice clears the password and the confirmed URL.
        ''' </summary>
        Private Sub UserNameBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameBox.SelectionChangeCommitted
            If Not isLoading Then
                UrlBox.Tag = Nothing
                IsDirty = True
                PasswordTextBox.Text = String.Empty
                InvalidateMigrationProperties()
            End If
        End Sub
        ''' <summary>
        ''' Selecting a stored account shows the mask, so Validate and Save load its stored
        ''' password. The tag is cleared either way.
        ''' </summary>
        Private Sub UserNameBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameBox.SelectedIndexChanged
            If Not isLoading Then
                If AppHost.CredentialStore.IsCredentialExist(UserNameBox.Text) Then
                    SelectItem(UserNameBox, UserNameBox.Text)
                    PasswordTextBox.Text = Strings2.GetSavedPasswordMask()
                    PasswordTextBox.Tag = Strings2.GetSavedPasswordTag()
                End If
                UrlBox.Tag = Nothing
                InvalidateMigrationProperties()
                IsDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Any text change outside Load clears the password and the tag.
        ''' </summary>
        Private Sub UserNameBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserNameBox.TextChanged
            If Not isLoading Then
                InvalidateMigrationProperties()
                UrlBox.Tag = Nothing
                PasswordTextBox.Text = String.Empty
                IsDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Replaces the list with the names from the credential store.
        ''' </summary>
        Private Sub LoadUserNames()
            UserNameBox.Items.Clear()
            UserNameBox.Items.AddRange(AppHost.CredentialStore.GetUserNames(False))
        End Sub

        ''' <summary>
        ''' FindStringExact returns -1 when no item matches, which clears the selection. With an
        ''' empty list nothing is set.
        ''' </summary>
        Private Sub SelectItem(ByVal combo As ComboBox, ByVal itemName As String)
            Try
                Dim index As Integer = combo.FindStringExact(itemName)
                If combo.Items.Count > 0 Then combo.SelectedIndex = index
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetSelectItemLogSource(), ex.Message)
            End Try
        End Sub
        Private Sub processStatusUpdater_BeforeReport(ByVal sender As Object, ByVal e As BeforeReportEventArgs) Handles processStatusUpdater.BeforeReport

        End Sub
        ''' <summary>
        ''' Runs one connection attempt and leaves its results in fields: XPlicaSourceWeb on
        ''' success, or XPlicaWebError or SourceSiteError on failure. Both errors are cleared first,
        ''' so Validate sees only this attempt's errors.
        ''' </summary>
        Private Sub processStatusUpdater_ExecuteTask(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.ExecuteTask

            processStatusUpdater.ShowProgressStatusBar(True)
            processStatusUpdater.ShowProgressCancel(True)
            Try
                XPlicaWebError = String.Empty
                SourceSiteError = String.Empty
                processStatusUpdater.ShowProgress(Strings2.GetConnectingMessage(), 0)
                ' The previous connection is released before it is replaced.
                If XPlicaSourceWeb IsNot Nothing Then
                    XPlicaSourceWeb.Dispose()
                    XPlicaSourceWeb = Nothing
                End If
                ' Same index mapping as Save, plus index 3, which maps to SharePointOnline and
                ' switches the provider to WindowsIfPossible.
                Provider = StsProvider.NtlmOrKerberos
                Select Case AuthenticationModeBox.SelectedIndex
                    Case 0
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Ntlm
                    Case 1
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Kerberos
                    Case 2
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ADFS
                    Case 3
                        m_TaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.SharePointOnline
                        Provider = StsProvider.WindowsIfPossible
                End Select

                sourceRequest = New CollectionModel.NodeFilter(SourceSiteUserCredentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), m_TaskSettings.SourceSite.AuthenticationMode, Provider, FindForm())
                ' A cancel requested before the request goes out aborts without calling GetSite,
                ' which leaves XPlicaSourceWeb as Nothing.
                If processStatusUpdater.CancelPending Then
                    processStatusUpdater.AbortOperation()
                Else
                    XPlicaSourceWeb = sourceRequest.GetSite(siteUrl, "", processStatusUpdater)
                End If
                Dim ErrorMessage As String = String.Empty
                If XPlicaSourceWeb IsNot Nothing Then
                    ' Only WebApp15 sites are probed for the services. For other sites the flag
                    ' keeps its previous value.
                    If XPlicaSourceWeb.Configuration.GetVersionFamily() = SPVersionFamily.WebApp15 Then
                        HasSourceXPlicaServices = ServiceProbing.SiteServiceProbe.SourceWebHasXPlica(XPlicaSourceWeb.URL, XPlicaSourceWeb.Name, sourceRequest, XPlicaSourceWeb.Configuration, ErrorMessage)
                    End If
                Else
                    XPlicaWebError = String.Empty
                End If
                IsDirty = True
            Catch ex As ProcessException
                ' Prefers the SOAP fault's detail text, then the inner exception's message, then
                ' the exception's own message. For example, an inner SoapException with no Detail
                ' gives the inner message.
                If ex.InnerException IsNot Nothing Then
                    If TypeOf (ex.InnerException) Is System.Web.Services.Protocols.SoapException Then
                        XPlicaWebError = If(DirectCast(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, String.Empty, DirectCast(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)
                        If String.IsNullOrEmpty(XPlicaWebError) Then
                            XPlicaWebError = ex.InnerException.Message
                        End If
                    Else
                        XPlicaWebError = ex.InnerException.Message
                    End If
                Else
                    XPlicaWebError = ex.Message
                End If
            Catch ex As ApplicationException
                ' This lands in SourceSiteError, which Validate shows without rejecting the URL.
                ' Any other exception rejects it.
                SourceSiteError = ex.Message
            Catch ex As Exception
                XPlicaWebError = ex.Message
            Finally
                ' Hides the bar and sets the progress to 100 whatever the outcome.
                processStatusUpdater.ShowProgressStatusBar(False)
                processStatusUpdater.ShowProgress(Strings2.GetConnectingMessage(), 100)
            End Try
        End Sub

        Private Sub UserContextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserContextButton.Click
            Dim profileManager As New MetadataViewer.ProfileManagerForm
            profileManager.ShowDialog(Me)
            profileManager.Dispose()
            ' After the profile dialog closes, the list reloads to pick up accounts changed there.
            LoadUserNames()
        End Sub

        Private Sub UserNameBox_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
            LoadUserNames()
        End Sub

        Private Sub InfoIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoIcon.Click
            Try
                ' Opens help through the launcher with the base URL plus the page suffix. A launch
                ' failure shows a message instead of propagating.
                Process.Start(Strings2.GetHelpLauncher(), AppHost.AccountSettingsStore.GetHelpBaseUrl() & Strings2.GetHelpPageSuffix())
            Catch ex As System.Exception
                MessageBox.Show(Strings2.GetHelpLaunchFailedMessage(), Strings2.GetMessageCaption(), MessageBoxButtons.OK)
            End Try
        End Sub
        ''' <summary>
        ''' Sets keyChecked only under WindowsIfPossible with a live connection, and only when the
        ''' local named-pipe service reports the site URL as active. Any failure leaves it False and
        ''' is logged.
        ''' </summary>
        Private Sub ModernAuthentication()
            keyChecked = False
            If Provider = StsProvider.WindowsIfPossible AndAlso Not XPlicaSourceWeb Is Nothing Then
                Dim endpointAddress As String
                Dim siteServices As ActivityExport.ISiteActivityService
                Try
                    endpointAddress = String.Format(Strings2.GetServiceEndpointFormat(), AppHost.AccountSettingsStore.GetServiceHostName())
                    Using factory As New ChannelFactory(Of ActivityExport.ISiteActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(endpointAddress))
                        siteServices = factory.CreateChannel()
                        If siteServices.IsActive(XPlicaSourceWeb.URL) Then
                            keyChecked = True
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetServiceCheckLogText(), XPlicaSourceWeb.URL, Strings2.GetServiceCheckDetail())
                        End If
                    End Using
                Catch ex As Exception
                    keyChecked = False
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetServiceCheckLogText(), ex.Message)
                End Try
            End If
        End Sub

        Private Sub AuthenticationModeBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationModeBox.SelectedIndexChanged
            ' Mode 3 uses the current Windows account, so the account fields are disabled. The
            ' dirty flag is set only for user changes, and the tag is left as it is.
            If AuthenticationModeBox.SelectedIndex = 3 Then
                Me.CredentialsPanel.Enabled = False
            Else
                Me.CredentialsPanel.Enabled = True
            End If
            If Not isLoading Then
                IsDirty = True
            End If

        End Sub
#End Region 'Validate, Load event

        Private Sub UserNameBox_KeyDown(sender As Object, e As KeyEventArgs) Handles UserNameBox.KeyDown
            ' Typing closes the open dropdown.
            UserNameBox.DroppedDown = False
        End Sub

        Private Sub UrlBox_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles UrlBox.PreviewKeyDown
            ' On Enter or Tab, text without the URL start text is completed from history. The
            ' first history URL that contains the text, ignoring case, decides the prefix: the
            ' secure prefix if that URL contains it, otherwise the default prefix. The caret then
            ' moves to the end.
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                If UrlBox.Text.StartsWith(Strings2.GetUrlStartText()) = False Then
                    Dim url As String = UrlBox.Text
                    Dim MurUrl As String = Array.Find(siteUrls.ToArray, Function(x) x.ToUpper().Contains(url.ToUpper()))
                    If Not String.IsNullOrEmpty(MurUrl) Then
                        If MurUrl.Contains(Strings2.GetSecureUrlPrefix()) Then
                            UrlBox.Text = Strings2.GetSecureUrlPrefix() & url
                        Else
                            UrlBox.Text = Strings2.GetDefaultUrlPrefix() & url
                        End If

                        UrlBox.SelectionStart = UrlBox.Text.Length
                        UrlBox.SelectionLength = 0
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Modern-authentication result from ModernAuthentication, saved by Save for mode 3.
        ''' </summary>
        Private keyChecked As Boolean

        Private Sub UrlBox_TextChanged(sender As Object, e As EventArgs) Handles UrlBox.TextChanged
            ' Outside Load, a URL edit clears the confirmed URL so the next Validate reconnects.
            If Not isLoading Then
                InvalidateMigrationProperties()
                UrlBox.Tag = Nothing
                IsDirty = True
            End If

        End Sub
    End Class
End Namespace
