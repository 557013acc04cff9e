Imports System.Net
Imports System.ServiceModel
Imports System.Web.Services.Protocols
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports WizardViews
Imports Contracts
Imports Logging
Imports ActivityLogReports
Imports CollectRequests


Namespace ExportTemplateWizard
''' <summary>
''' Wizard page that takes the source site URL and the credential mode, connects in the background
''' on Validate, and writes the result into the task settings on Save. URLTextBox.Tag caches the
''' last validated URL: empty or Nothing means the current input has not been checked yet.
''' </summary>
Public Class SourceSitePage
    Implements IWizardPage

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        m_objConnectionSettings = settings
        InitializeComponent()
    End Sub

#Region "Header - View elements"
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, when there is no next view.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return m_CredentialsUserName
        End Get
    End Property

    Public ReadOnly Property Domain() As String
        Get
            Return m_Domain
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return m_Password
        End Get
    End Property

    Public ReadOnly Property SourceWeb() As SPWeb
        Get
            Return m_objSPWeb
        End Get
    End Property

    Public Overloads Overrides Sub Load()
        Try
            UserNameCombo.Text = My.User.Name
            URLTextBox.Text = m_objConnectionSettings.SourceSite.URL
            ' A URL that is already set cannot be edited on this page, and autocomplete is turned
            ' off for it.
            URLTextBox.ReadOnly = URLTextBox.Text <> ""
            m_provider = m_objConnectionSettings.SourceSite.Provider
            m_blnIsAuthenticated = False
            If URLTextBox.ReadOnly Then
                URLTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                URLTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
            ' Clearing the Tag forces the first Validate after Load to connect.
            URLTextBox.Tag = ""
            URLTextBox.Focus()
            LoadUserNames()
            ' A claims-based provider in the settings selects the claims option and shows the
            ' signed-in user. Otherwise the stored user-context choice is restored.
            If m_provider = StsProvider.ClaimsBasedAuthentication Then
                CurrentUserOption.Checked = True
                UserNameCombo.Text = Environment.UserDomainName & "\" & Environment.UserName
            Else
                CurrentUserOption.Checked = False
                If (m_objConnectionSettings.SourceSite.UseCurrentlyLoggedOnUser = True) Then
                    UserNameCombo.Text = Environment.UserDomainName & "\" & Environment.UserName
                    PasswordTextBox.Text = "defaultpassword"
                    PasswordTextBox.Tag = "defaultpassword"
                    UseUserContextOption.Checked = True
                Else
                    UseUserContextOption.Checked = True
                    ' A user name missing from the store is shown as text, and focus moves to the
                    ' password so it can be typed.
                    If CredentialStore.Contains(m_objConnectionSettings.SourceSite.UserContextName) Then
                        SelectUserContext(UserNameCombo, m_objConnectionSettings.SourceSite.UserContextName)
                        PasswordTextBox.Text = "defaultpassword"
                        PasswordTextBox.Tag = "defaultpassword"
                    Else
                        UserNameCombo.Text = m_objConnectionSettings.SourceSite.UserContextName
                        PasswordTextBox.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            LogService.GetInstance().WriteToLog("ConnectView", LogStrings.LoadFailed, ex.Message)
        Finally
            ' The base load always runs and the page is always marked dirty, even when restoring
            ' the settings failed.
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    Public Overloads Overrides Function Validate() As Boolean
        m_CredentialsUserName = UserNameCombo.Text.Trim()
        Try
            If Trim(URLTextBox.Text) = "" Then
                ShowValidationMessage(URLTextBox, ValidationMessages.EnterSiteUrl, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Cursor.Current = Cursors.WaitCursor
            ' Default credentials are the starting value. The claims branch keeps them, and the
            ' on-premise branches replace them.
            m_networkCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
            m_CredentialsUserName = ""


            If CurrentUserOption.Checked Then
                m_provider = StsProvider.ClaimsBasedAuthentication
                m_networkCredentials = CType(CredentialCache.DefaultCredentials, NetworkCredential)
                m_CredentialsUserName = ""
            Else
                m_provider = StsProvider.OnPremise
                If UseUserContextOption.Checked Then
                    m_CredentialsUserName = UserNameCombo.Text.Trim
                    m_objConnectionSettings.SourceSite.Provider = StsProvider.OnPremise
                    If String.IsNullOrEmpty(m_CredentialsUserName) Then
                        ShowValidationMessage(UserNameCombo, MessageStrings.EnterUserName, MessageStrings.SourceTagLabel, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    ElseIf m_CredentialsUserName.Trim.StartsWith("\") Or m_CredentialsUserName.Trim.EndsWith("\") Or m_CredentialsUserName.Trim.StartsWith("/") Or m_CredentialsUserName.Trim.EndsWith("/") Then
                        ShowValidationMessage(UserNameCombo, MessageStrings.InvalidUserName, MessageStrings.SourceTagLabel, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    Else
                        ' "defaultpassword" in the password box is a marker, not a password.
                        ' Together with the signed-in user's name it selects the process's own
                        ' network credentials. The comparison ignores case, so "DefaultPassword"
                        ' matches the value Load writes.
                        If String.Equals(UserNameCombo.Text, System.Environment.UserDomainName & "\" & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("DefaultPassword", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            m_networkCredentials = CredentialCache.DefaultNetworkCredentials

                        ElseIf String.Compare("DefaultPassword", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            m_networkCredentials = CType(CredentialStore.GetCredential(m_CredentialsUserName), NetworkCredential)
                        Else
                            m_Password = PasswordTextBox.Text
                            CredentialHelper.SplitUserName(UserNameCombo.Text, m_CredentialsUserName, m_Domain)
                            m_networkCredentials = New NetworkCredential(m_CredentialsUserName, m_Password, m_Domain)
                        End If
                    End If
                End If
            End If

            ' A non-empty Tag means these exact settings already connected. Every input handler
            ' clears it, so returning here skips a second connection only when nothing has
            ' changed.
            If URLTextBox.Tag <> "" Then
                Return True
            End If


            m_sSiteURL = URLTextBox.Text.Trim()
            m_sSiteURL = m_sSiteURL.Replace("\", "/")
            URLTextBox.Tag = m_sSiteURL

            ' A prefilled URL is read-only and is accepted without connecting here. The Tag is
            ' already set above, so Validate returns True.
            If Not URLTextBox.ReadOnly Then
                ' Runs the connect handler below and waits for it. m_ErrorMessage and
                ' m_Description are read only after it finishes.
                processStatusUpdater.Start(Me, "", Nothing)
                Refresh()

                If m_ErrorMessage = String.Empty Then
                    ' On success the Tag takes the URL the server reports, not the typed one, and
                    ' Save stores that value.
                    If m_objSPWeb IsNot Nothing Then
                        URLTextBox.Tag = m_objSPWeb.Url
                    Else
                        URLTextBox.Tag = ""
                    End If
                    ' m_Description comes from an ApplicationException during connecting. It is
                    ' shown as a warning, and the Tag stays set only when a web was connected.
                    If m_Description <> String.Empty Then
                        ShowValidationMessage(URLTextBox, m_Description, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LogService.GetInstance().WriteToLog(LogStrings.ConnectSource, LogStrings.ConnectFailed, URLTextBox.Text, m_Description)
                    End If
                Else
                    Me.URLTextBox.Tag = ""
                    ShowValidationMessage(URLTextBox, m_ErrorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    LogService.GetInstance().WriteToLog(LogStrings.ConnectSource, LogStrings.ConnectFailed, URLTextBox.Text, m_ErrorMessage)
                End If
                Cursor.Current = Cursors.Default
                If URLTextBox.Tag <> "" Then
                    UpdateNavigation()
                End If
            End If
        Catch exp As Exception
            URLTextBox.Tag = ""
            ShowValidationMessage(URLTextBox, exp.Message, LogService.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LogService.GetInstance().WriteToLog("ConnectView", LogStrings.ValidateFailed, exp.Message)
        End Try
        ' Validation passes exactly when a URL is left in the Tag. Every failure path above
        ' empties it or never sets it.
        Return URLTextBox.Tag <> ""
    End Function

    Public Overloads Overrides Sub Save()

        m_objConnectionSettings.SourceSite.URL = CType(URLTextBox.Tag, String)
        m_objConnectionSettings.SourceSite.Provider = m_provider
        If CurrentUserOption.Checked Then
            m_objConnectionSettings.SourceSite.Provider = StsProvider.ClaimsBasedAuthentication
            m_objConnectionSettings.SourceSite.UseCurrentlyLoggedOnUser = False
            m_objConnectionSettings.SourceSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
            m_objConnectionSettings.SourceSite.SaveCredential = False
            m_objConnectionSettings.SourceSite.IsClaimsAuthenticated = m_blnIsAuthenticated
        Else
            m_objConnectionSettings.SourceSite.Provider = StsProvider.OnPremise
            m_objConnectionSettings.SourceSite.IsClaimsAuthenticated = False
            If UseUserContextOption.Checked Then
                If String.Equals(UserNameCombo.Text, System.Environment.UserDomainName & "\" & System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("DefaultPassword", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    m_objConnectionSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    m_objConnectionSettings.SourceSite.UserContextName = System.Environment.UserDomainName & "\" & System.Environment.UserName
                    m_objConnectionSettings.SourceSite.SaveCredential = False
                Else
                    m_objConnectionSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    m_objConnectionSettings.SourceSite.UserContextName = UserNameCombo.Text
                    Dim strUsername As String = UserNameCombo.Text
                    Dim strPassword As String = PasswordTextBox.Text
                    ' With the marker the box holds no real password. The credential fetched in
                    ' Validate supplies it, so Save depends on Validate having run first.
                    If String.Compare("DefaultPassword", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        strPassword = m_networkCredentials.Password
                    Else
                        strPassword = PasswordTextBox.Text
                    End If

                    ' Update or add, so saving twice for the same user name never stores a
                    ' duplicate entry.
                    If CredentialStore.Contains(strUsername) Then
                        CredentialStore.Update(strUsername, strPassword)
                    Else
                        CredentialStore.Add(strUsername, strPassword)
                    End If
                    m_objConnectionSettings.SourceSite.SaveCredential = True
                    LoadUserNames()
                End If
            End If
        End If
        ' Navigator must be a CopyNavigator here, because the cast throws otherwise. The connected
        ' web and the service flag are handed on to later pages.
        CType(Navigator, CopyNavigator).SourceWeb = m_objSPWeb
        CType(Navigator, CopyNavigator).HasSourceXPlicaServices = m_blnSourceHasXPlicaServices
        Navigator.IsDirty = True
        MyBase.Save()
    End Sub

#End Region


#Region "Helper Methods"
    Private Function GetUserCredential() As ICredentials
        Dim userCredentials As ICredentials = CredentialCache.DefaultCredentials
        m_Password = PasswordTextBox.Text
        m_CredentialsUserName = UserNameCombo.Text.Trim()
        Try

            ' The marker password loads the stored credential for this user name. If SplitUserName
            ' fails, or anything throws, the default credentials are used.
            If String.Compare("defaultpassword", m_Password, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                userCredentials = CredentialStore.GetCredential(m_CredentialsUserName)
            ElseIf CredentialHelper.SplitUserName(UserNameCombo.Text, m_CredentialsUserName, m_Domain) Then
                ' An empty domain uses the two-argument constructor, so no domain is sent.
                If String.IsNullOrEmpty(m_Domain) Then
                    userCredentials = New NetworkCredential(m_CredentialsUserName, m_Password)
                Else
                    userCredentials = New NetworkCredential(m_CredentialsUserName, m_Password, m_Domain)
                End If
            Else
                userCredentials = CredentialCache.DefaultCredentials

            End If
        Catch exp As Exception
            userCredentials = CredentialCache.DefaultCredentials
            LogService.GetInstance().WriteToLog(LogStrings.CredentialSource, LogStrings.CredentialFailed, exp.Message)
        End Try
        Return userCredentials
    End Function

    Private Sub UseUserContextOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseUserContextOption.CheckedChanged
        UpdateNavigation()
        CredentialsPanel.Enabled = Me.UseUserContextOption.Checked
        HelpPictureBox.Visible = Me.UseUserContextOption.Checked
        Me.URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub OnSettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub UserNameCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UserNameCombo.KeyPress
        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        ' Any typed change to the user name clears the password, so the stored-credential marker
        ' never carries over to a different account.
        PasswordTextBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub UserNameCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameCombo.SelectionChangeCommitted
        Me.URLTextBox.Tag = Nothing
        IsDirty = True
        PasswordTextBox.Text = ""
        UpdateNavigation()
    End Sub

    ''' <summary>
    ''' Picking a name that has a stored credential puts the marker back, so the stored password is
    ''' used without retyping.
    ''' </summary>
    Private Sub UserNameCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameCombo.SelectedIndexChanged
        If CredentialStore.Contains(UserNameCombo.Text) Then
            SelectUserContext(UserNameCombo, UserNameCombo.Text)
            PasswordTextBox.Text = "defaultpassword"
            PasswordTextBox.Tag = "defaultpassword"
        End If
        Me.URLTextBox.Tag = Nothing
        UpdateNavigation()
        IsDirty = True
    End Sub

    Private Sub UserNameCombo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNameCombo.TextChanged
        UpdateNavigation()
        Me.URLTextBox.Tag = Nothing
        PasswordTextBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub LoadUserNames()
        UserNameCombo.Items.Clear()
        UserNameCombo.Items.AddRange(CredentialStore.GetUserNames(False))
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when the name is absent, and assigning -1 clears the selection.
    ''' The Count check skips the assignment on an empty list.
    ''' </summary>
    Private Sub SelectUserContext(ByVal combo As ComboBox, ByVal strUserContextName As String)
        Try
            Dim itmIndex As Integer = combo.FindStringExact(strUserContextName)
            If combo.Items.Count > 0 Then combo.SelectedIndex = itmIndex
        Catch exp As Exception
            LogService.GetInstance().WriteToLog("ConnectView", LogStrings.SelectUserFailed, exp.Message)
        End Try
    End Sub

    Private WithEvents processStatusUpdater As IStatusUpdater = New IStatusUpdater(False)
    Private Sub processStatusUpdater_OnBackgroundProcessStatusUpdate(ByVal sender As Object, ByVal e As StatusEventArgs) Handles processStatusUpdater.OnBackgroundProcessStatusUpdate
        processStatusUpdater.IsStarted = True
        Try
            m_ErrorMessage = String.Empty
            m_Description = String.Empty
            processStatusUpdater.Update(MessageStrings.Connecting)
            ' Disposes the SPWeb from the previous attempt before replacing it, so each retry
            ' holds only one connection.
            If m_objSPWeb IsNot Nothing Then
                m_objSPWeb.Dispose()
                m_objSPWeb = Nothing
            End If
            m_HttpRequestManager = New HttpRequestManager(m_networkCredentials, RequestContextFactory.GetPortNumber(), m_provider, FindForm())
            m_objSPWeb = m_HttpRequestManager.Connect(m_sSiteURL, "")
            CheckClaimsAuthentication()

            Dim version As String = String.Empty
            ' Only the MOSS2007 family is probed for companion services. For other versions the
            ' flag keeps its earlier value, which starts as True.
            If m_objSPWeb.Version.Family = SPVersionFamily.MOSS2007 Then
                m_blnSourceHasXPlicaServices = ServiceDiscovery.XPlicaServiceLocator.IsInstalled(m_objSPWeb.Url, m_HttpRequestManager, m_objSPWeb.Version, version)
            End If
            IsDirty = True
        Catch exp As RemotingException
            If exp.InnerException IsNot Nothing Then
                ' A SOAP fault carries its server message in Detail. The exception's own Message
                ' is used when Detail is empty.
                If TypeOf exp.InnerException Is SoapException Then
                    m_ErrorMessage = If(CType(exp.InnerException, SoapException).Detail IsNot Nothing, CType(exp.InnerException, SoapException).Detail.InnerText, String.Empty)
                    If String.IsNullOrEmpty(m_ErrorMessage) Then
                        m_ErrorMessage = exp.InnerException.Message
                    End If
                Else
                    m_ErrorMessage = exp.InnerException.Message
                End If
            Else
                m_ErrorMessage = exp.Message
            End If
        Catch excepThread As ApplicationException
            m_Description = excepThread.Message
        Catch exp As Exception
            m_ErrorMessage = exp.Message
        Finally
            processStatusUpdater.IsStarted = False
        End Try
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Using objSPOFrm As New SiteBrowserDialog
            objSPOFrm.ShowDialog(Me)
        End Using
        LoadUserNames()
    End Sub

    Private Sub RefreshUserNames(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadUserNames()
    End Sub

    Private Sub HelpPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpPictureBox.Click
        Try
            Process.Start(HelpStrings.HelpViewer, String.Concat(CredentialHelper.GetInstallPath(), HelpStrings.HelpTopic))
        Catch exp As Exception
            MessageBox.Show(HelpStrings.HelpNotFound, LicenseStrings.ProductTitle, MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' This runs on both check and uncheck. Validate and Save work the provider out again from the
    ''' radio buttons, so this value only matters until then.
    ''' </summary>
    Private Sub CurrentUserOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentUserOption.CheckedChanged
        IsDirty = True
        m_provider = StsProvider.ClaimsBasedAuthentication
    End Sub

    ''' <summary>
    ''' m_blnIsAuthenticated becomes True only when the provider is claims-based, a web is
    ''' connected, and the named-pipe service reports the URL as active. Any exception leaves it
    ''' False.
    ''' </summary>
    Private Sub CheckClaimsAuthentication()
        m_blnIsAuthenticated = False
        If m_provider = StsProvider.ClaimsBasedAuthentication AndAlso m_objSPWeb IsNot Nothing Then
            Try
                Dim strServiceUrl As String = String.Format(ServiceEndpoints.ActiveCheckServiceUrl, CredentialHelper.GetPipeName())
                ' The pipe binding uses no transport security. The endpoint address is built from
                ' the pipe name.
                Using channel As ChannelFactory(Of IActiveCheckService) = New ChannelFactory(Of IActiveCheckService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(strServiceUrl))
                    Dim proxy As IActiveCheckService = channel.CreateChannel()
                    If proxy.IsActive(m_objSPWeb.Url) Then
                        m_blnIsAuthenticated = True
                        LogService.GetInstance().WriteToLog("ConnectView", LogStrings.ActiveCheck, m_objSPWeb.Url, LogStrings.ActiveStatus)
                    End If
                End Using
            Catch excp As Exception
                m_blnIsAuthenticated = False
                LogService.GetInstance().WriteToLog("ConnectView", LogStrings.ActiveCheck, excp.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Fields"
    Private m_objConnectionSettings As TaskSettings
    Private m_networkCredentials As NetworkCredential
    Private m_HttpRequestManager As HttpRequestManager
    Private m_sSiteURL As String
    Private m_CredentialsUserName As String
    Private m_objSPWeb As SPWeb
    Private m_provider As StsProvider = StsProvider.None
    Private m_Domain As String
    Private m_Password As String
    ''' <summary>
    ''' Starts True, so a source that is never probed counts as having the services.
    ''' </summary>
    Private m_blnSourceHasXPlicaServices As Boolean = True
    Private m_Description As String = String.Empty
    Private m_ErrorMessage As String = String.Empty
    Private m_blnIsAuthenticated As Boolean

#End Region

End Class
End Namespace
