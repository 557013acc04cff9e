' Collects a site URL, an authentication mode and a user profile with password, turns them into a
' network credential, and checks that the site can be reached before the wizard moves on. Load
' copies the saved request settings into the controls. Validate builds objCredential from the
' controls, then calls processStatusUpdater.StartProcess, whose ProcessStart handler runs
' ResolveBindUpdatedNodes_Phase1 to fill mWeb or mIsError. URLTextBox.Tag is the shared marker of
' a verified URL: edits to the URL, profile, password or mode reset it, and Save writes it back as
' the site URL and stores or updates the profile password through AccountValidator. Validate
' depends on mIsNewTask from Load, and Save reads mWeb, mUpdatedPasswordView and objCredential as
' Validate left them.
Imports System.ServiceModel
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports ActivityDialogs
Imports MappingWizard
Imports TaskWizard

Namespace App.Scheduling
Partial Public Class CredentialsView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Read from the wizard base object in Load; a new task re-resolves the URL on every unverified
    ''' Validate, an existing one only when the view is dirty.
    ''' </summary>
    Private mIsNewTask As Boolean
    Private mResolvedUrl As String
    ''' <summary>
    ''' Message from the last failed lookup; String.Empty means the last lookup raised no exception.
    ''' Reset at the start of each lookup.
    ''' </summary>
    Private mIsError As String = String.Empty
    ''' <summary>
    ''' Filled through AppPaths.ParseProfile only when a typed password is used; otherwise it keeps
    ''' its earlier value.
    ''' </summary>
    Private mDomain As String
    ''' <summary>
    ''' Password text as of the last Validate; Save falls back to it when the box still shows the
    ''' placeholder.
    ''' </summary>
    Private mUpdatedPasswordView As String
    Private mWindowsUser As String
    ''' <summary>
    ''' The credential passed to the request manager for the lookup and handed to the wizard form in
    ''' Validate and Save.
    ''' </summary>
    Private objCredential As System.Net.ICredentials

    ''' <summary>
    ''' Restored from settings in Load and replaced in Validate according to the chosen mode.
    ''' </summary>
    Private mStsProvider As StsProvider = StsProvider.None
    Private mSPAuthenticationMode As SPAuthenticationMode = SPAuthenticationMode.Negotiate
    ''' <summary>
    ''' Set only by ChecksharePointVersion; Save stores it only in the index 3 branch.
    ''' </summary>
    Private mValidWebApp As Boolean
    ''' <summary>
    ''' Filled during Load's "Processing" process and searched by the URL completion in
    ''' URLTextBox_PreviewKeyDown.
    ''' </summary>
    Private mWebApplicationsUsers As List(Of String) = New List(Of String)

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view name.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on the last view, where no next view name exists.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            '// No validation should be done for Back.
            Return False
        End Get
    End Property
    
    ''' <summary>
    ''' mTaskSettings set here is replaced by the navigator's settings in Load.
    ''' </summary>
    Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings2)
        MyBase.New(viewName)
        mTaskSettings = taskSettings
        InitializeComponent()

    End Sub
    
    ''' <summary>
    ''' StartProcess on this object raises ProcessStart, handled below, which picks its work by the
    ''' process name passed in.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.Worker)

    Public ReadOnly Property UserName() As String
        Get
            Return mWindowsUser
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return mDomain
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return mUpdatedPasswordView
        End Get
    End Property

    Public ReadOnly Property Web() As ImportResult
        Get
            Return mWeb
        End Get
    End Property


    Private mIsURLChanged As Boolean = False
    ''' <summary>
    ''' Cleared at the start of each lookup; Validate shows it for an edited existing task when it
    ''' is not empty.
    ''' </summary>
    Private mAccessDeniedMessage As String = String.Empty
    ''' <summary>
    ''' Starts the "Processing" process first, which loads the web application list used for URL
    ''' completion, then fills the controls from the saved request settings.
    ''' </summary>
    Public Overrides Sub Load()

        processStatusUpdater.StartProcess(Me, My.Resources.Processing, "")
        Try
            ProfileList.Text = My.User.Name
            
            ' With no AcceptButton, Enter in the URL box does not press a wizard button;
            ' PasswordTextBox_KeyDown later makes Next the accept button.
            DirectCast(ParentForm, WizardForm).AcceptButton = Nothing

            mTaskSettings = CType(Me.Navigator, TaskWizardNavigator).Tasksettings

            mIsNewTask = DirectCast(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask

            mStsProvider = mTaskSettings.RequestSettings().GetStsProvider()
            mValidWebApp = False
            mSPAuthenticationMode = mTaskSettings.RequestSettings().GetAuthenticationMode()

            ' The enum value is used directly as the combo index, so the combo items must be in
            ' enum order.
            AuthenticationComboBox.SelectedIndex = mSPAuthenticationMode

            ' Setting Text fires URLTextBox_TextChanged, which sets Tag to Nothing and IsDirty to
            ' True; the next line then sets Tag to an empty string.
            URLTextBox.Text = mTaskSettings.RequestSettings().GetSiteUrl()
            ' An empty Tag marks the URL as unverified, so Validate will run the lookup.
            URLTextBox.Tag = ""
            
            URLTextBox.Focus()

            ' The list is reloaded before any selection so PreSelectProfile can find the stored
            ' profile name.
            RefreshUserProfile()

            ' Three cases: AnotherLogin shows the current Windows account with the profile panel
            ' disabled; a default credential shows the current account with the placeholder
            ' password; otherwise a stored profile is selected with the placeholder, or an unknown
            ' name is typed in and focus moves to the password.
            If mSPAuthenticationMode = SPAuthenticationMode.AnotherLogin Then
                UserContextPanel.Enabled = False
                ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                PasswordTextBox.Text = My.Resources.DefaultPasswordString
                ' Tag is set after Text because PasswordTextBox_TextChanged clears Tag whenever
                ' Text changes.
                PasswordTextBox.Tag = My.Resources.DefaultPasswordValue

            Else
                UserContextPanel.Enabled = True
                If mTaskSettings.RequestSettings().UseDefaultCredential() Then
                    ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                    PasswordTextBox.Text = My.Resources.DefaultPasswordString
                    PasswordTextBox.Tag = My.Resources.DefaultPasswordValue
                Else
                    If AccountValidator.IsProfilePresent(mTaskSettings.RequestSettings().GetProfileName()) Then
                        PreSelectProfile(ProfileList, mTaskSettings.RequestSettings().GetProfileName())
                        PasswordTextBox.Text = My.Resources.DefaultPasswordString
                        PasswordTextBox.Tag = My.Resources.DefaultPasswordValue
                    Else
                        ProfileList.Text = mTaskSettings.RequestSettings().GetProfileName()
                        PasswordTextBox.Focus()
                    End If

                End If
            End If

        Catch ex As Exception
            ' Errors are only logged, so MyBase.Load still runs and the view can show with partly
            ' filled controls.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.LoadView, ex.Message)
        End Try

        MyBase.Load()

    End Sub

    Public Overrides Function Validate() As Boolean

        If Not MyBase.Validate() Then
            Return False
        End If

        If Trim(URLTextBox.Text) = "" Then
            ShowValidationError(URLTextBox, My.Resources.MissingSharePointURL)
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        mWindowsUser = ""
        ' Converts the combo index back to the enum, using the same item order that Load relies
        ' on.
        mSPAuthenticationMode = AuthenticationComboBox.SelectedIndex

        ' AnotherLogin uses the process's own default credentials, and no profile name is kept.
        If mSPAuthenticationMode = SPAuthenticationMode.AnotherLogin Then
            mStsProvider = StsProvider.IWA
            objCredential = System.Net.CredentialCache.DefaultCredentials
            mWindowsUser = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.ValidateView, My.Resources.CurrentLogin, My.User.Name)
        Else

            mStsProvider = StsProvider.None

            mWindowsUser = Trim(ProfileList.Text.Trim)

            mStsProvider = StsProvider.None
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.ValidateView, My.Resources.StoredCredambiguity, ProfileList.Text)

            If String.IsNullOrEmpty(mWindowsUser) Then
                ShowValidationError(ProfileList, My.Resources.MissingProfile)
                If ProfileList.CanFocus() Then
                    ProfileList.Focus()
                End If
                Return False
            End If

            ' Rejects names that start or end with a backslash or @, for example "DOMAIN\" or
            ' "@domain", where one side of the name would be empty.
            If mWindowsUser.Trim.StartsWith("\") Or mWindowsUser.Trim.EndsWith("\") Or mWindowsUser.Trim.StartsWith("@") Or mWindowsUser.Trim.EndsWith("@") Then
                ShowValidationError(ProfileList, My.Resources.InValidUserName)
                Return False
            End If

            If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(My.Resources.DefaultPasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                objCredential = System.Net.CredentialCache.DefaultNetworkCredentials
            Else
                ' Placeholder with any other profile means the stored password applies, so the
                ' credential comes from AccountValidator.GetCredential.
                If String.Compare(My.Resources.DefaultPasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    mUpdatedPasswordView = PasswordTextBox.Text
                    objCredential = AccountValidator.GetCredential(mWindowsUser)
                Else
                    ' A typed password is used as given, with the profile text split into user and
                    ' domain for the NetworkCredential.
                    mUpdatedPasswordView = PasswordTextBox.Text
                    AppPaths.ParseProfile(ProfileList.Text, mWindowsUser, mDomain)
                    objCredential = New System.Net.NetworkCredential(mWindowsUser, mUpdatedPasswordView, mDomain)
                End If
            End If

        End If

        ClearError(ProfileList)

        ' A non-empty Tag means the URL was verified since the last edit, so both the lookup and
        ' the hand-over of objCredential to the wizard form below are skipped.
        If URLTextBox.Tag <> "" Then
            Return True
        End If

        ' ResolveBindUpdatedNodes_Phase1 reads mResolvedUrl, so it must be set before
        ' StartProcess.
        mResolvedUrl = URLTextBox.Text

        If mIsNewTask Then
            ' An empty process name makes ProcessStart run the lookup; mIsError and mWeb are read
            ' right after StartProcess returns.
            processStatusUpdater.StartProcess(Me, "", Nothing)
            If mIsError = String.Empty Then

                ' The verified URL becomes mWeb.Url, which may differ from the typed text; if mWeb
                ' is Nothing, Tag stays empty and the step fails.
                URLTextBox.Tag = If(mWeb Is Nothing, "", mWeb.Url)
            Else
                URLTextBox.Tag = ""
                ShowValidationError(URLTextBox, mIsError)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.ValidateView, URLTextBox.Text, mIsError)
            End If
        Else
            If IsDirty Then
                processStatusUpdater.StartProcess(Me, "", Nothing)
                If mIsError = String.Empty Then
                    URLTextBox.Tag = If(mWeb Is Nothing, "", mWeb.Url)
                Else
                    URLTextBox.Tag = ""
                    ShowValidationError(URLTextBox, mIsError)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.ValidateView, URLTextBox.Text, mIsError)
                End If
                If mAccessDeniedMessage <> String.Empty Then
                    ShowValidationError(URLTextBox, mAccessDeniedMessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.ValidateView, URLTextBox.Text, mAccessDeniedMessage)
                End If
            Else
                ' An existing task with no edits keeps its URL as typed, with no lookup.
                URLTextBox.Tag = URLTextBox.Text
            End If
        End If

        CType(ParentForm, WizardForm).Credential = objCredential

        Cursor.Current = Cursors.Default

        If URLTextBox.Tag <> "" Then
            ClearError(URLTextBox)
            ClearError(ProfileList)
        End If

        ' Passes when the URL was verified, or when an existing task is unchanged.
        Return URLTextBox.Tag <> "" Or (mIsNewTask = False And IsDirty = False)

    End Function

    ''' <summary>
    ''' Stores Tag as the site URL, so after a lookup the saved URL is mWeb.Url rather than the
    ''' typed text.
    ''' </summary>
    Public Overrides Sub Save()
        mTaskSettings.RequestSettings().SetSiteUrl(CStr(URLTextBox.Tag))
        mTaskSettings.RequestSettings().SetAuthenticationMode(CType(AuthenticationComboBox.SelectedIndex, SPAuthenticationMode))
        ' The index 3 branch stores IWA with no default or stored credential; SetProfileName is
        ' called twice, and the current Windows account is the value that remains.
        If AuthenticationComboBox.SelectedIndex = 3 Then
            mTaskSettings.RequestSettings().SetStsProvider(StsProvider.IWA)
            mTaskSettings.RequestSettings().SetUseDefaultCredential(False)
            mTaskSettings.RequestSettings().SetProfileName(String.Empty)
            mTaskSettings.RequestSettings().SetUseStoredCredential(False)
            mTaskSettings.RequestSettings().SetProfileName(Environment.UserDomainName & "\" & Environment.UserName)
            mTaskSettings.RequestSettings().SetValidWebApplication(mValidWebApp)
        Else
            mTaskSettings.RequestSettings().SetStsProvider(StsProvider.None)
            mTaskSettings.RequestSettings().SetValidWebApplication(False)

            ' Same test as in Validate: current account with placeholder is saved as a default
            ' credential, not as a stored profile.
            If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(My.Resources.DefaultPasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                mTaskSettings.RequestSettings().SetUseDefaultCredential(True)
                mTaskSettings.RequestSettings().SetProfileName(Environment.UserDomainName & "\" & Environment.UserName)
                mTaskSettings.RequestSettings().SetUseStoredCredential(False)
            Else
                mTaskSettings.RequestSettings().SetUseDefaultCredential(False)
                mTaskSettings.RequestSettings().SetProfileName(ProfileList.Text)
                Dim lCredential As String

                Dim sprofilename As String = ProfileList.Text
                Dim spassword As String = PasswordTextBox.Text


                ' With the placeholder shown, Validate's copy in mUpdatedPasswordView is taken
                ' instead of the box text.
                If String.Compare(My.Resources.DefaultPasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    lCredential = mUpdatedPasswordView
                Else
                    lCredential = PasswordTextBox.Text

                End If

                ' An existing profile is updated only when a new password was typed, so the
                ' placeholder never replaces a stored password; a profile not yet stored is added
                ' with lCredential.
                If AccountValidator.IsProfilePresent(sprofilename) Then
                    If String.Compare(My.Resources.DefaultPasswordString, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        AccountValidator.UpdateProfile(sprofilename, lCredential)
                    End If
                Else
                    AccountValidator.AddProfile(sprofilename, lCredential)
                End If
                mTaskSettings.RequestSettings().SetUseStoredCredential(True)

                ' Logs when the profile is still absent after the add, matches the current user
                ' name, and the default domain user is missing from the credential manager.
                If (AccountValidator.IsProfilePresent(sprofilename) = False) AndAlso String.Equals(AccountValidator.GetCurrentUserName(), sprofilename, StringComparison.InvariantCultureIgnoreCase) Then
                    If AccountValidator.IsDefaultDomainUserPresentInCredentialManager() = False Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.CredentialsView, LogEvents.SaveView, LogEvents.DefaultUserNotInCredentialManager)
                    End If
                End If

                ' Reloads the list so a newly added profile appears in it.
                RefreshUserProfile()

            End If
        End If
        ' Passes the looked-up web to the navigator and the credential to the form before the base
        ' Save; the navigator is marked dirty afterwards.
        CType(Navigator, ILocalizable).Web = mWeb
        CType(ParentForm, WizardForm).Credential = objCredential
        MyBase.Save()
        Navigator.IsDirty = True

    End Sub

    ''' <summary>
    ''' Runs a single site lookup: clears both message fields, disposes the previous mWeb, builds a
    ''' request manager from the credential, mode and STS provider chosen in Validate, and stores
    ''' the resulting web object. Any exception is turned into mIsError instead of propagating.
    ''' </summary>
    Private Sub ResolveBindUpdatedNodes_Phase1()
        processStatusUpdater.MarqueeStyle = True
        Try
            mIsError = String.Empty
            mAccessDeniedMessage = String.Empty
            processStatusUpdater.CanCancel = True
            processStatusUpdater.OnProcessStatusUpdate(My.Resources.CheckingAccessLevel)

            ' The old object is disposed before replacement, so mWeb stays Nothing if the new
            ' lookup throws.
            If mWeb IsNot Nothing Then
                mWeb.Dispose()
                mWeb = Nothing
            End If

            If mStsProvider = StsProvider.IWA Then
                HelpDialog.Prepare()
            End If

            mResolvedUrl = mResolvedUrl.Trim

            objTaskManagement = New IRequestManager(objCredential, CompanyInfo.EditionType, mSPAuthenticationMode, mStsProvider, Me.FindForm)
            Dim message As String = ""
            ' The message returned through the second argument is not used; only exceptions set
            ' mIsError.
            mWeb = objTaskManagement.GetWebSharePointObjectModel(mResolvedUrl, message, processStatusUpdater)
        Catch w As WebRequestException
            mIsError = w.Message
        Catch ex As Exception
            mIsError = ex.Message
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the combo items with the stored profile list from AccountValidator.
    ''' </summary>
    Private Sub RefreshUserProfile()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AccountValidator.GetUserProfileList(False))
    End Sub

    Private Sub PreSelectProfile(ByVal control As System.Windows.Forms.ComboBox, ByVal ProfileName As String)
        Try
            ' FindStringExact gives -1 when no item matches, and setting SelectedIndex to -1
            ' clears the selection; exceptions are logged.
            Dim lookForIndex As Integer = control.FindStringExact(ProfileName)
            If control.Items.Count > 0 Then
                control.SelectedIndex = lookForIndex
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ProfileLog.Source, ProfileLog.PreSelect, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Checks, only with IWA and a looked-up web, whether a local service reports mWeb.Url as
    ''' active. It talks over a named pipe binding with no security, and any failure leaves
    ''' mValidWebApp False.
    ''' </summary>
    Private Sub ChecksharePointVersion()
        mValidWebApp = False

        If mStsProvider = StsProvider.IWA Then
            If Not mWeb Is Nothing Then

                Dim BindingURL As String
                Dim service As IWebAppStatusService

                Try
                    ' The pipe address comes from a resource format string filled with
                    ' AppPaths.SupportingAppString.
                    BindingURL = String.Format(My.Resources.ServiceBindingInfoString, AppPaths.SupportingAppString)
                    ' Using disposes the channel factory once the single IsActive call returns.
                    Using URIFactory As ChannelFactory(Of IWebAppStatusService) = New ChannelFactory(Of IWebAppStatusService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), _
                                            New EndpointAddress(BindingURL))

                        service = URIFactory.CreateChannel()

                        If service.IsActive(mWeb.Url) Then
                            mValidWebApp = True

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.WebAppFcn, LogEvents.CheckWebApplication, mWeb.Url, My.Resources.ValidSharePointWebApplication)

                        End If
                    End Using
                Catch ex As Exception
                    mValidWebApp = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogSources.WebAppFcn, LogEvents.CheckWebApplication, ex.Message)
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the control with an error icon and also shows a modal warning titled with the form's
    ''' caption.
    ''' </summary>
    Protected Sub ShowValidationError(ByVal control As Control, ByVal Message As String)
        FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        FormViewError.SetError(control, Message)
        MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        FormViewError.SetError(control, "")
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return FormViewError.GetError(control)
    End Function

    Protected Sub ClearErrors()
        FormViewError.Clear()
    End Sub

    ''' <summary>
    ''' Any profile edit invalidates the verified URL; in VB, Nothing compares equal to an empty
    ''' string, so Validate treats a Nothing Tag as unverified.
    ''' </summary>
    Private Sub ProfileList_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.TextChanged
        ClearErrors()
        URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ClearErrors()
        URLTextBox.Tag = Nothing
        IsDirty = True
        ' Typing drops the placeholder marker, so the box no longer stands for a stored password.
        PasswordTextBox.Tag = ""
    End Sub

    ''' <summary>
    ''' The "Processing" process from Load fills the web application list; any other name, including
    ''' Validate's empty name, runs the lookup. Exceptions here are discarded, since the lookup
    ''' already records its own errors in mIsError.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True
        If e.ProcessName = My.Resources.Processing Then
            mWebApplicationsUsers = WebApplicationFinder.GetWebApplications(processStatusUpdater)
        Else
            Try
                ResolveBindUpdatedNodes_Phase1()

            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' For any process other than Load's, e.Cancel is set to False; the Load process leaves it
        ' as received.
        If e.ProcessName <> My.Resources.Processing Then
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' The list is reloaded in both outcomes, then the dialog's user name is selected after OK, or
    ''' the current text is selected again after any other result.
    ''' </summary>
    Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Dim NewCredentialUsername As String
        Dim managecredentials As New ProfileDialog
        If managecredentials.ShowDialog(Me) = DialogResult.OK Then
            NewCredentialUsername = managecredentials.UserName
        Else
            NewCredentialUsername = ProfileList.Text
        End If
        RefreshUserProfile()
        PreSelectProfile(ProfileList, NewCredentialUsername)
        IsDirty = True

    End Sub

    ''' <summary>
    ''' A keystroke clears the password so a typed name is never paired with the previous profile's
    ''' placeholder.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        PasswordTextBox.Text = ""
        URLTextBox.Tag = Nothing
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        ' A name that matches a stored profile is selected and gets the placeholder password.
        If AccountValidator.IsProfilePresent(ProfileList.Text) Then
            PreSelectProfile(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = My.Resources.DefaultPasswordString
            PasswordTextBox.Tag = My.Resources.DefaultPasswordValue
        End If

        URLTextBox.Tag = Nothing

        IsDirty = True
    End Sub

    Private Sub SetDirty(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' Committing a selection from the list clears any password typed for the previous profile.
        PasswordTextBox.Text = ""
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the document path from resources, passing an argument built from the application
        ' startup path.
        System.Diagnostics.Process.Start(My.Resources.DocumentFilePath, My.Resources.DocumentName & System.Windows.Forms.Application.StartupPath & My.Resources.DocumentExtension)
    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ClearErrors()
        ' An empty Tag forces a new lookup, since a different mode needs a different credential.
        URLTextBox.Tag = ""
        IsDirty = True

        ' Index 3 disables the profile panel, and Save treats the same index as IWA with no stored
        ' profile.
        If AuthenticationComboBox.SelectedIndex = 3 Then
            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True
        End If

    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        ClearErrors()
        URLTextBox.Tag = Nothing
        IsDirty = True
    End Sub

    Private Sub URLTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles URLTextBox.KeyDown


    End Sub

    Private Sub URLTextBox_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles URLTextBox.PreviewKeyDown
        If e.KeyCode = Keys.Enter Or (e.KeyCode = Keys.Tab) Then
            If URLTextBox.Text.StartsWith("http") = False Then
                Dim objDelegate As New ProfileSearchMatcher
                objDelegate.SearchText = URLTextBox.Text
                Dim str As String = Array.Find(Of String)(mWebApplicationsUsers.ToArray(), AddressOf objDelegate.ContainsSearchText)

                If Not String.IsNullOrEmpty(str) Then
                    If str.Contains("https://") Then
                        URLTextBox.Text = "https://" & objDelegate.SearchText
                    Else
                        URLTextBox.Text = "http://" & objDelegate.SearchText
                    End If
                    ' Puts the caret at the end of the completed URL.
                    URLTextBox.SelectionStart = URLTextBox.Text.Length
                    URLTextBox.SelectionLength = 0
                End If
            End If

        End If
    End Sub

    Private Sub ProfileList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ProfileList.KeyDown
        ' Any key closes the drop-down, so typing goes to the text and not to list navigation.
        ProfileList.DroppedDown = False
    End Sub

    Private Sub PasswordTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PasswordTextBox.KeyDown
        ' Once a password is being typed, Enter presses Next.
        DirectCast(ParentForm, WizardForm).AcceptButton = DirectCast(ParentForm, WizardForm).NextButton
    End Sub

    ''' <summary>
    ''' Predicate for Array.Find in the URL completion; both sides are upper-cased, so the match
    ''' ignores case.
    ''' </summary>
    Friend Class ProfileSearchMatcher
        Public SearchText As String

        Public Function ContainsSearchText(ByVal x As String) As Boolean
            Return x.ToUpper().Contains(SearchText.ToUpper())
        End Function
    End Class

End Class
End Namespace
