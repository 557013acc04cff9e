' A wizard page that collects a destination site address, an authentication mode and a credential
' profile, proves them by connecting, and writes the outcome back into TaskSettings. Load fills
' the controls from TaskSettings.DestinationSite. Validate builds ICredentials and starts
' processStatusUpdater, whose ProcessStart event runs ValidateList to open SPWeb through a
' SiteConnector and record any error or warning in fields that Validate reads once StartProcess
' returns. URLTextBox.Tag holds the URL of the last successful connection and serves as the shared
' "already validated" marker. Text, profile and authentication changes clear it, and Validate
' returns early while it is set. Save hands the web to the navigator and stores URL, provider,
' user context and password in settings and the credential store.
Imports RemoteWeb = Pelvera.SharePoint.Remoting.SPWeb
Imports System.Data.SqlClient
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting
Imports System.Web
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.ServiceModel
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports Pelvera.SharePoint.Remoting.AdministrationManagement
Imports Pelvera.DocKIT.UIManagement

Namespace SiteWizard
    Partial Public Class SiteConnectionView
        Inherits FormView
        Implements IWizardViewTransition
        Private RemoteObjectType As RemoteObjectType = Nothing
        Private webObject As Object = Nothing
        Dim isValidList As Boolean = False
        Dim configurationDataView As DataView = Nothing
        Dim ConnectionDataView As DataView = Nothing
        Dim IsNewUrl As Boolean = True
        Dim Provider As StsProvider = Nothing
        ''' <summary>
        ''' Kept in step with AuthenticationComboBox. Load and Validate convert directly between the
        ''' combo index and this enum, while combAuthentication maps index 0 to 3 onto SC, NTLM, FBA
        ''' and NTCT by name, so the combo order has to match the enum values.
        ''' </summary>
        Private authenticationMode As SPAuthenticationMode = Nothing
        Private TaskSettings As TaskSettings
        Private selectionForm As New CredentialDialogs.ItemSelectionForm()
        ''' <summary>
        ''' Chooses which branch of Validate runs once credentials are built. True connects under
        ''' the "Creating web..." process name; False with a dirty view reruns the updater under an
        ''' empty name.
        ''' </summary>
        Dim processValidate As Boolean = True
        Public Sub New(ByVal CopySiteBaseXmlDocument As String, ByVal taskSetting As TaskSettings)
            MyBase.New(CopySiteBaseXmlDocument)
            Me.TaskSettings = taskSetting
            Me.InitializeComponent()
        End Sub
        Public ReadOnly Property SupportsCancel As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Finish is offered only when the navigator has no next view name, which is exactly when
        ''' SupportsNext returns False.
        ''' </summary>
        Public ReadOnly Property SupportsFinish As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                If Me.Navigator.NextViewName = [String].Empty Then
                    Return True
                End If
                Return False
            End Get
        End Property

        Public ReadOnly Property SupportsBack As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                If Me.Navigator.PreviousViewName = [String].Empty Then
                    Return False
                End If
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsNext As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                If Me.Navigator.NextViewName = [String].Empty Then
                    Return False
                End If
                Return True
            End Get
        End Property

        ''' <summary>
        ''' False here tells the wizard contract that stepping back does not require this page's
        ''' Validate to pass.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Declared WithEvents so ValidateList's Handles clause follows whatever instance the field
        ''' holds; GetList relies on this when it swaps the instance.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
        ''' <summary>
        ''' These three back the public UserName, DomainName and Password properties. Validate fills
        ''' domain and password only when a new password is typed; with the placeholder they keep
        ''' earlier values.
        ''' </summary>
        Dim DestinationSiteUserName As String
        Dim DestinationSiteDomain As String
        Dim DestinationSitePassword As String
        Public ReadOnly Property UserName As String
            Get
                Return DestinationSiteUserName
            End Get
        End Property
        Public ReadOnly Property DomainName As String
            Get
                Return DestinationSiteDomain
            End Get
        End Property
        Public ReadOnly Property Password As String
            Get
                Return DestinationSitePassword
            End Get
        End Property
        ''' <summary>
        ''' Returns the web opened by ValidateList, which stays Nothing until a connection has
        ''' succeeded.
        ''' </summary>
        Public ReadOnly Property Web As RemoteWeb
            Get
                Return Me.SPWeb
            End Get
        End Property
        Public Overrides Sub Load()
            Try
                URLTextBox.Text = TaskSettings.DestinationSite.URL
                ' The stored authentication value is used directly as the combo index. Setting it
                ' raises combAuthentication_SelectedIndexChanged, which also updates
                ' authenticationMode and the dirty flag.
                AuthenticationComboBox.SelectedIndex = TaskSettings.DestinationSite.Authentication
                Provider = TaskSettings.DestinationSite.Provider
                authenticationMode = TaskSettings.DestinationSite.Authentication
                ' The URL box is locked when the settings already hold a URL, so an existing task
                ' keeps its destination. It is editable with autocomplete only when the saved URL
                ' is empty.
                URLTextBox.ReadOnly = Not (URLTextBox.Text = "")
                If URLTextBox.ReadOnly Then
                    URLTextBox.AutoCompleteMode = AutoCompleteMode.None
                Else
                    URLTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                End If
                ' Reset after the Text and SelectedIndex assignments above, because their change
                ' handlers also write the Tag; the page always starts unvalidated.
                URLTextBox.Tag = ""
                URLTextBox.Focus()
                LoadUserContext()
                ' Both the NTCT mode and a Global context display the current Windows account with
                ' the placeholder password, meaning the password is not re-entered here.
                If authenticationMode = SPAuthenticationMode.NTCT Then
                    ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                    PasswordTextBox.Text = constAlterPassword
                    PasswordTextBox.Tag = "True"
                Else
                    If TaskSettings.DestinationSite.UserContextType = SiteCredentialType.Global Then
                        ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                        PasswordTextBox.Text = constAlterPassword
                        PasswordTextBox.Tag = "True"
                    Else
                        ' A stored profile is selected with the placeholder standing in for its
                        ' saved password. An unknown name is shown as typed text, and focus moves
                        ' to the password box so one can be entered.
                        If CredentialHelpers.CredentialStore.Exists(TaskSettings.DestinationSite.UserContextName) Then
                            Me.SelectComboBoxItem(ProfileList, TaskSettings.DestinationSite.UserContextName)
                            PasswordTextBox.Text = constAlterPassword
                            PasswordTextBox.Tag = "True"
                        Else
                            ProfileList.Text = TaskSettings.DestinationSite.UserContextName
                            PasswordTextBox.Focus()
                        End If
                    End If
                End If

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_CopyList, constLoadingError, ex.Message)
            Finally
                MyBase.Load()
                ' Runs even when loading failed, so the page is always marked dirty and Validate's
                ' IsDirty branch stays reachable.
                Me.IsDirty = True
                URLTextBox.Focus()
            End Try
        End Sub
        ''' <summary>
        ''' Built by Validate, then used by ValidateList's SiteConnector and handed to the parent
        ''' wizard form as its Credential.
        ''' </summary>
        Private _credentials As System.Net.ICredentials

        ''' <summary>
        ''' Returns True when URLTextBox.Tag holds a validated URL, or when processValidate is False
        ''' and the view is not dirty. Every failure shows a message box first and then returns
        ''' False.
        ''' </summary>
        Public Overrides Function Validate() As Boolean

            'If connect is not valid return false
            If Trim(URLTextBox.Text) = "" Then
                MessageBox.Show(URLisEmpty, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Cursor.Current = Cursors.WaitCursor
            ' Default Windows credentials are the starting point and remain in use for the NTCT
            ' mode.
            _credentials = System.Net.CredentialCache.DefaultCredentials
            authenticationMode = AuthenticationComboBox.SelectedIndex
            DestinationSiteUserName = ""
            ' NTCT forces the REST provider and ignores the profile. Every other mode uses no
            ' provider and needs a profile name.
            If authenticationMode = SPAuthenticationMode.NTCT Then
                Me.Provider = StsProvider.REST
                _credentials = System.Net.CredentialCache.DefaultCredentials
                DestinationSiteUserName = ""
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_SiteValidation, IncorrectUrl, ContentTargetingCurrentUser, My.User.Name)
            Else
                Me.Provider = StsProvider.None
                DestinationSiteUserName = Trim(Me.ProfileList.Text.Trim())
                Me.Provider = StsProvider.None
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_SiteValidation, IncorrectUrl, ContextUserProfile, Me.ProfileList.Text)
                If String.IsNullOrEmpty(DestinationSiteUserName) Then
                    MessageBox.Show(UpdateUserContextType, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If Me.ProfileList.CanFocus Then Me.ProfileList.Focus()
                    Return False
                End If
                If DestinationSiteUserName.Trim().StartsWith("\") Or DestinationSiteUserName.Trim().EndsWith("\") Or DestinationSiteUserName.Trim().StartsWith("@") Or DestinationSiteUserName.Trim().EndsWith("@") Then
                    MessageBox.Show(InvalidUserContext, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                ' The placeholder password means "use the stored secret", so credentials come from
                ' the store by profile name. Any other text builds a NetworkCredential from the
                ' typed password.
                If String.Compare(constAlterPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    _credentials = CredentialHelpers.CredentialStore.GetCredentials(DestinationSiteUserName)
                Else
                    DestinationSitePassword = PasswordTextBox.Text
                    ' SplitDomain is given the raw profile text together with the two fields that
                    ' the NetworkCredential below is built from.
                    AppPaths.SplitDomain(ProfileList.Text, DestinationSiteUserName, DestinationSiteDomain)
                    _credentials = New System.Net.NetworkCredential(DestinationSiteUserName, DestinationSitePassword, DestinationSiteDomain)
                End If
            End If
            ' A non-empty Tag means this URL and these settings already connected, so the slow
            ' connection step is skipped. Because of this early exit, the credential hand-off to
            ' the parent form further down does not happen on that path.
            If URLTextBox.Tag <> "" Then
                Return True
            End If
            ' ValidateList reads the URL from this field rather than from the text box.
            sourceSiteUrl = URLTextBox.Text
            If processValidate Then
                DirectCast(Me.ParentForm, TaskWizard.TaskWizardForm2).WizardBaseObject.IsNewTask = True
                processStatusUpdater.StartProcess(Me, "Creating web...", Nothing)
                ' The code reads errorWhileValidating straight after StartProcess, so it relies on
                ' ValidateList having finished by then. On success the Tag caches the URL the
                ' server resolved.
                If errorWhileValidating = String.Empty Then
                    URLTextBox.Tag = SPWeb.Url
                Else
                    URLTextBox.Tag = ""
                    MessageBox.Show(errorWhileValidating, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_SiteValidation, IncorrectUrl, URLTextBox.Text, errorWhileValidating)
                End If
            ElseIf Me.IsDirty Then
                ' An empty process name makes ValidateList skip its connection branch. The error
                ' and warning reported here are therefore those left by the last connection
                ' attempt.
                DirectCast(Me.ParentForm, TaskWizard.TaskWizardForm2).WizardBaseObject.IsNewTask = True
                processStatusUpdater.StartProcess(Me, "", Nothing)
                If errorWhileValidating = String.Empty Then
                    URLTextBox.Tag = SPWeb.Url
                Else
                    URLTextBox.Tag = ""
                    MessageBox.Show(errorWhileValidating, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_SiteValidation, IncorrectUrl, URLTextBox.Text, errorWhileValidating)
                End If

                ' Warnings come from ApplicationException in ValidateList. They are reported here
                ' but do not change the Tag or the result.
                If warningWhileValidating <> String.Empty Then
                    MessageBox.Show(warningWhileValidating, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_SiteValidation, IncorrectUrl, URLTextBox.Text, warningWhileValidating)
                End If
            End If
            ' The parent wizard receives whichever credentials this call built, whether or not the
            ' connection succeeded.
            DirectCast(Me.ParentForm, TaskWizard.TaskWizardForm2).Credential = _credentials
            Cursor.Current = Cursors.Default

            ' Example: after a failed connection the Tag is "", and with processValidate True the
            ' expression is False Or False, so the page refuses to move on.
            Return URLTextBox.Tag <> "" Or (processValidate = False And Me.IsDirty = False)

        End Function

        ''' <summary>
        ''' Save publishes the validated web, the services flag and any connected list to the
        ''' navigator, then persists the destination settings. It reads SPWeb.Url, so a successful
        ''' Validate has to come first.
        ''' </summary>
        Public Overrides Sub Save()
            DirectCast(Me.Navigator, BdcRecordLookup.ITaskWizardNavigator).SourceWeb = Me.SPWeb
            DirectCast(Me.Navigator, BdcRecordLookup.ITaskWizardNavigator).HasDocKITServices = HasDocKITServices
            If (Not Me.ConnectedList Is Nothing) Then
                DirectCast(Me.Navigator, BdcRecordLookup.ITaskWizardNavigator).ConnectedList = Me.ConnectedList
            End If
            TaskSettings.DestinationSite.URL = Me.SPWeb.Url
            TaskSettings.DestinationSite.Authentication = AuthenticationComboBox.SelectedIndex
            ' Index 3 is NTCT. It saves the REST provider, records the current Windows account as
            ' a profile context, and turns credential saving off because no password is involved.
            If Me.AuthenticationComboBox.SelectedIndex = 3 Then
                TaskSettings.DestinationSite.Provider = StsProvider.REST
                TaskSettings.DestinationSite.UserContextType = SiteCredentialType.Profile
                TaskSettings.DestinationSite.UserContextName = String.Empty
                TaskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                TaskSettings.DestinationSite.SaveCredential = False
            Else
                TaskSettings.DestinationSite.Provider = StsProvider.None
                ' The current Windows account combined with the placeholder is saved as a Global
                ' context with no stored credential. Any other combination becomes a named profile
                ' whose password goes to the credential store.
                If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(constAlterPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    TaskSettings.DestinationSite.UserContextType = SiteCredentialType.Global
                    TaskSettings.DestinationSite.UserContextName = Environment.UserDomainName & "\" & Environment.UserName
                    TaskSettings.DestinationSite.SaveCredential = False
                Else
                    TaskSettings.DestinationSite.UserContextType = SiteCredentialType.Profile
                    TaskSettings.DestinationSite.UserContextName = ProfileList.Text
                    Dim profilePassword As String

                    Dim profileName As String = ProfileList.Text
                    profilePassword = PasswordTextBox.Text
                    ' The placeholder means no new password was typed, so an existing profile keeps
                    ' its stored password and a new one gets the one kept from Validate.
                    If String.Compare(constAlterPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        profilePassword = DestinationSitePassword
                    Else
                        profilePassword = PasswordTextBox.Text
                    End If
                    ' An existing profile is overwritten only when a new password was typed; a new
                    ' profile is always added.
                    If CredentialHelpers.CredentialStore.Exists(profileName) Then
                        If String.Compare(constAlterPassword, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                            CredentialHelpers.CredentialStore.Update(profileName, profilePassword)
                        End If
                    Else
                        CredentialHelpers.CredentialStore.Add(profileName, profilePassword)
                    End If
                    TaskSettings.DestinationSite.SaveCredential = True
                    ' Reloaded so the drop-down shows a profile that was just added.
                    LoadUserContext()
                End If
            End If
            ' Marks the navigator dirty so the wizard treats the settings as changed after this
            ' page is saved.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Sub

        'When user modify this API will be triggered. And it also has ability reset URL value.
        Private Sub URLTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
            ' Any edit invalidates the cached validation, so the next Validate connects again.
            URLTextBox.Tag = Nothing
            Me.IsDirty = True
        End Sub
        ''' <summary>
        ''' Filled by ValidateList and read by Validate after StartProcess returns. Empty means
        ''' success.
        ''' </summary>
        Dim errorWhileValidating As String = String.Empty
        Dim sourceSiteUrl As String
        Dim HasDocKITServices As Boolean = False
        Dim warningWhileValidating As String = String.Empty
        ''' <summary>
        ''' Does work only for the "Creating web..." process. It opens the web, checks for DocKIT
        ''' services and probes the user-context service, and turns each exception into the error or
        ''' warning fields instead of letting it escape.
        ''' </summary>
        Private Sub ValidateList(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles _
        processStatusUpdater.ProcessStart
            Try
                Dim processName As String = e.ProcessName
                If processName = "Creating web..." Then
                    processStatusUpdater.MarqueeStyle = True
                    ' Cleared first so a result from an earlier run cannot leak into this one.
                    errorWhileValidating = String.Empty
                    warningWhileValidating = String.Empty

                    processStatusUpdater.OnProcessStatusUpdate(ValidatingForm)

                    'If url has been created already , then dispose web svr object.
                    If Not SPWeb Is Nothing Then
                        ' Any previously opened web is released before a new connector replaces
                        ' it.
                        SPWeb.Dispose()
                        SPWeb = Nothing
                    End If

                    'Create instances of Server Object Model web service.
                    siteConnector = New SiteConnector(_credentials, BdcRecordLookup.RequestEncryptor.EncryptPayload(), authenticationMode, Provider, Me.FindForm())
                    ' The CSOM choice comes from the saved settings and is not one of this page's
                    ' controls.
                    siteConnector.UseCsomApi = TaskSettings.DestinationSite.UseCsomApi

                    ' The REST session cache is cleared so the new credentials are not bypassed by
                    ' a cached session.
                    If Provider = StsProvider.REST Then
                        Authentication.SessionCache.Clear()
                    End If

                    'Check the given url is valid web url ,if it is then return web object.
                    SPWeb = siteConnector.GetWeb(sourceSiteUrl, "", Nothing)
                    ' The settings are updated as soon as the web opens, using the URL the server
                    ' reports, which may differ from the typed one.
                    TaskSettings.DestinationSite.URL = SPWeb.Url
                    ' The services check runs only when the server version family is recognised;
                    ' otherwise HasDocKITServices keeps its previous value.
                    If (SPWeb.GetVersion().GetSharePointBaseVersion() <> SPVersionFamily.Unknow) Then
                        HasDocKITServices = Services2.ServiceChecker.CheckServices(SPWeb.Url(), siteConnector)
                        DirectCast(Me.Navigator, BdcRecordLookup.ITaskWizardNavigator).HasDocKITServices = HasDocKITServices
                    End If
                    HandleOfficeAuthentication()
                End If
            Catch ex As OperationException
                ' For an OperationException the inner cause is preferred. A SOAP fault's Detail
                ' text is used when present, and its message otherwise.
                If Not ex.InnerException Is Nothing Then
                    If TypeOf (ex.InnerException) Is SoapException Then
                        errorWhileValidating = If(DirectCast(ex.InnerException, SoapException).Detail Is Nothing, ex.InnerException.Message, DirectCast(ex.InnerException, SoapException).Detail.InnerText)
                    Else
                        errorWhileValidating = ex.InnerException.Message
                    End If
                Else
                    errorWhileValidating = ex.Message
                End If
            Catch ex As ApplicationException
                ' ApplicationException is recorded as a warning only, so the error field stays
                ' empty and Validate treats the attempt as successful.
                warningWhileValidating = ex.Message
            Catch ex As Exception
                errorWhileValidating = ex.Message
            Finally
                processStatusUpdater.MarqueeStyle = False
            End Try
        End Sub
        ''' <summary>
        ''' Runs a named process against a tree node on a fresh updater. Because the field is
        ''' WithEvents, ValidateList is attached to the new instance, and setting the field to
        ''' Nothing afterwards detaches it.
        ''' </summary>
        Private Sub GetList(ByVal treeNode As TreeNode, ByVal processName As String)
            processStatusUpdater = New ProcessStatusUpdater(False)
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, processName, treeNode)
            processStatusUpdater = Nothing
        End Sub
        ''' <summary>
        ''' Selects the item whose text matches exactly. FindStringExact gives -1 when nothing
        ''' matches, which clears the selection. Exceptions are logged rather than raised.
        ''' </summary>
        Private Sub SelectComboBoxItem(ByVal Combobox As ComboBox, ByVal ItemText As String)
            Try
                Dim index As Integer
                index = Combobox.FindStringExact(ItemText)
                If Combobox.Items.Count > 0 Then
                    Combobox.SelectedIndex = index
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Error_Title_ProfileSelection, ItemCouldnotFound, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' The profile list is reloaded after the modal dialog closes, so profiles added or removed
        ''' there show up at once.
        ''' </summary>
        Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
            Dim profileManagerForm As New CredentialDialogs.ProfileManagerDialog()
            profileManagerForm.ShowDialog(Me)
            LoadUserContext()
        End Sub
        ''' <summary>
        ''' Replaces every entry with the current profile names from the credential store; any typed
        ''' text is not kept as an item.
        ''' </summary>
        Private Sub LoadUserContext()
            ProfileList.Items.Clear()
            ProfileList.Items.AddRange(CredentialHelpers.CredentialStore.GetProfileNames(False))
        End Sub
        'Clear the Password field if the user has changed the user Profile
        Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
            ' Typing a profile name removes the password and invalidates the earlier connection.
            PasswordTextBox.Text = ""
            URLTextBox.Tag = Nothing
        End Sub
        ''' <summary>
        ''' Choosing a listed profile puts back the placeholder so its stored password is used, and
        ''' forces a new connection.
        ''' </summary>
        Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
            SelectComboBoxItem(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = constAlterPassword
            PasswordTextBox.Tag = "True"
            URLTextBox.Tag = Nothing
        End Sub

        ''' <summary>
        ''' Generic change handler that marks the view dirty so Validate reconnects.
        ''' </summary>
        Private Sub MarkDirty(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.IsDirty = True
        End Sub

        ''' <summary>
        ''' Raised only for selections the user commits, not for programmatic ones such as
        ''' SelectComboBoxItem, and it empties the password box.
        ''' </summary>
        Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
            PasswordTextBox.Text = ""
        End Sub
        Dim IsOffice3Environment As Boolean
        ''' <summary>
        ''' Sets IsOffice3Environment only for REST connections with an open web, by asking a local
        ''' service reached over a named pipe whether the site is active. Any failure leaves the
        ''' flag False and is logged.
        ''' </summary>
        Private Sub HandleOfficeAuthentication()
            IsOffice3Environment = False
            If Provider = StsProvider.REST AndAlso Not SPWeb Is Nothing Then
                Dim baseUrl As String
                Dim UserManagement As ActivityService
                Try
                    baseUrl = String.Format(Office365UserContextService)
                    ' The channel uses a named-pipe binding with security mode None. Using
                    ' disposes the factory once the single IsActive call finishes.
                    Using channelFactory As New ChannelFactory(Of ActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(baseUrl))
                        UserManagement = channelFactory.CreateChannel()
                        If UserManagement.IsActive(SPWeb.Url) Then
                            IsOffice3Environment = True
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Office365User, ContextUserService, SPWeb.Url, StartedContextUserService)
                        End If
                    End Using
                Catch ex As Exception
                    IsOffice3Environment = False
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Office365User, ContextUserService, ex.Message)
                End Try
            End If
        End Sub
        'Enable or disable user profile controls.
        Private Sub combAuthentication_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
            ' A mode change invalidates the cached validation, because credentials depend on the
            ' mode.
            URLTextBox.Tag = ""
            Me.IsDirty = True
            Dim selectedIndex As Integer = AuthenticationComboBox.SelectedIndex
            If Object.Equals(0, selectedIndex) Then
                authenticationMode = SPAuthenticationMode.SC
            ElseIf Object.Equals(1, selectedIndex) Then
                authenticationMode = SPAuthenticationMode.NTLM
            ElseIf Object.Equals(2, selectedIndex) Then
                authenticationMode = SPAuthenticationMode.FBA
            ElseIf Object.Equals(3, selectedIndex) Then
                authenticationMode = SPAuthenticationMode.NTCT
            End If
            ' Index 3 (NTCT) runs under the current Windows account, so the profile controls are
            ' disabled; the other modes need them.
            If AuthenticationComboBox.SelectedIndex = 3 Then
                UserContextPanel.Enabled = False
            Else
                UserContextPanel.Enabled = True
            End If
        End Sub
    End Class
End Namespace
