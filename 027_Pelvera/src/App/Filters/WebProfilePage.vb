' Implements one wizard page that collects a SharePoint site URL, an authentication mode and a
' credential. UpdateView fills the controls from the task settings. DoesPageContainValidData
' builds a credential from the controls and runs a connection check through the status updater,
' then caches the verified relative URL in URLComboBox.Tag. Update writes the choices back to the
' settings and saves profile passwords. Every edit handler clears that Tag so that the next
' validation runs the check again, and the background check reports failure only through
' m_errorMessage.
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace App.Filters
Partial Friend Class WebProfilePage
    Inherits WizardFramework.WizardPageBase

    ''' <summary>
    ''' Raises ProcessStart, on a new thread, when StartProcess is called; that event runs the
    ''' connection check.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True, ProcessStartThreadUsage.NewThread)
    Dim m_ActiveSPSitebool As Boolean = False
    Dim Userdefinition As ImportModel.UserDefinitionTaskSettings
    Dim m_webServiceUrl As String
    Dim m_ISNewTask As Boolean
    Dim m_errorMessage As String = String.Empty
    Dim m_connectDescription As String = String.Empty
    ''' <summary>
    ''' Holds Kerberos when claims-based mode is chosen and None otherwise, and is passed into the
    ''' connection object.
    ''' </summary>
    Dim m_strtsProvider As StsProvider = StsProvider.None
    ''' <summary>
    ''' Placeholder shown in the password box when a stored profile or the default Windows
    ''' credential is in use. Comparing the box to it without regard to case tells a typed password
    ''' apart from the placeholder.
    ''' </summary>
    Const strPasswordDefault As String = "vyapinstring"
    ''' <summary>
    ''' Marker put in PasswordTextBox.Tag beside the placeholder; any password edit resets the Tag
    ''' to empty.
    ''' </summary>
    Const strprofileDefaultText As String = "Default"
    Dim m_authenticationModeSP2010 As SPAuthenticationMode = SPAuthenticationMode.WindowsNT
    ''' <summary>
    ''' Result of the last successful connection check. It is disposed and replaced on each new
    ''' check, and Nothing after a failure.
    ''' </summary>
    Dim m_webUtilitiesSP As SiteServices.SiteDataResult
    ''' <summary>
    ''' Built by DoesPageContainValidData, used by the connection check and handed to the parent
    ''' form.
    ''' </summary>
    Dim m_credentialSP As ICredentials
    Dim m_checkInternetRequired As SharePointClientHost.SharePointConnection2
    Private m_userName As String
    Private m_domainName As String
    Private m_password As String
    ''' <summary>
    ''' Changing the profile text invalidates the cached verified URL, so the connection is checked
    ''' again.
    ''' </summary>
    Private Sub ComboboxTextchanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.TextChanged
        UserNameChanged()
        URLComboBox.Tag = Nothing
        IsDirty = True
    End Sub

#Region "Private Methods"
    ''' <summary>
    ''' Handles the selection change committed event of ProfileList control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' Committing a different profile drops any typed password.
        PasswordTextBox.Text = ""
    End Sub
#End Region

#Region "Public Methods"
    Public ReadOnly Property UserName() As String
        Get
            Return m_userName
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return m_domainName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return m_password
        End Get
    End Property

    Public ReadOnly Property Web() As SiteServices.SiteDataResult
        Get
            Return m_webUtilitiesSP
        End Get
    End Property

    ''' <summary>
    ''' Setting control text fires the TextChanged handlers, which mark the page dirty and clear
    ''' Tags; the Finally block resets IsDirty so that a freshly loaded page counts as unchanged.
    ''' </summary>
    Public Overrides Sub UpdateView()

        MyBase.UpdateView()

        Try
            ProfileList.Text = My.User.Name

            Userdefinition = CType(Me.Wizard, ImportModel.ImportTaskWizard).Tasksettings
            m_ISNewTask = CType(Me.ParentForm, TaskWizard.TaskWizardForm).WizardBaseObject.ISNewTask
            m_strtsProvider = Userdefinition.WebProperties.StsProvider
            _ClaimsBasedauthenticationcreatedNow = False
            m_authenticationModeSP2010 = Userdefinition.WebProperties.AuthenticationMode
            ' Uses the enum value directly as a combo index, so the combo items must follow the
            ' enum's numeric order.
            AuthenticationComboBox.SelectedIndex = m_authenticationModeSP2010
            Dim targetWebServiceUrl As String = Userdefinition.WebProperties.ConnectingURL
            URLComboBox.Text = targetWebServiceUrl
            ' The URL can be edited only while the task has no URL yet; a locked box also turns
            ' off autocomplete.
            If URLComboBox.Text = "" Then
                URLComboBox.Enabled = True
            Else
                URLComboBox.Enabled = False
            End If
            If URLComboBox.Enabled = False Then
                URLComboBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
            URLComboBox.Tag = ""
            URLComboBox.Focus()
            ' The profile list is reloaded before a stored profile is selected by name below, so
            ' that FindStringExact can find it.
            LoadCredentialProfile()
            ' Claims-based mode ignores the user panel and shows the current Windows account with
            ' the placeholder password. The Tag is set after the Text because the password
            ' TextChanged handler clears it.
            If m_authenticationModeSP2010 = SPAuthenticationMode.ClaimsBased Then
                UserContextPanel.Enabled = False
                ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                PasswordTextBox.Text = strPasswordDefault
                PasswordTextBox.Tag = strprofileDefaultText
                Exit Sub
            Else
                UserContextPanel.Enabled = True
                If Userdefinition.WebProperties.UseDefaultNetworkCredential Then
                    ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                    PasswordTextBox.Text = strPasswordDefault
                    PasswordTextBox.Tag = strprofileDefaultText
                ElseIf AppEnvironmentHost.ProfileHelper.ProfileExist(Userdefinition.WebProperties.UserName) Then
                    SelectComboItem(ProfileList, Userdefinition.WebProperties.UserName)
                    PasswordTextBox.Text = strPasswordDefault
                    PasswordTextBox.Tag = strprofileDefaultText
                Else
                    ProfileList.Text = Userdefinition.WebProperties.UserName
                    PasswordTextBox.Focus()
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "UpdateView", ex.Message)
        Finally
            IsDirty = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns False, with a halo on the failing control, when the URL or user name is missing or
    ''' malformed. A URL that was already verified, held in URLComboBox.Tag, returns True at once
    ''' without a new check.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData() Then Return False
        If Trim(URLComboBox.Text) = "" Then
            SetHalo(URLComboBox, Global.My.Resources.Resource.EmptySPURIIsEmpty)
            Return False
        End If
        '' proceed and save the data
        Cursor.Current = Cursors.WaitCursor
        m_userName = ""
        ' The selected index is read back as the enum value, mirroring UpdateView.
        m_authenticationModeSP2010 = AuthenticationComboBox.SelectedIndex
        If m_authenticationModeSP2010 = SPAuthenticationMode.ClaimsBased Then
            m_strtsProvider = StsProvider.Kerberos
            m_credentialSP = CredentialCache.DefaultCredentials
            m_userName = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "DoesPageContainValidData", "Login user: ", My.User.Name)
        Else
            m_strtsProvider = StsProvider.None
            m_userName = Trim(ProfileList.Text.Trim)
            m_strtsProvider = StsProvider.None
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "DoesPageContainValidData", "USER NAME ON UI: ", ProfileList.Text)
            If String.IsNullOrEmpty(m_userName) Then
                SetHalo(ProfileList, Global.My.Resources.Resource.ProfileNameIsMandatory)
                If ProfileList.CanFocus Then
                    ProfileList.Focus()
                End If
                Return False
            End If
            ' Rejects names such as "CORP\" or "@corp.com" whose domain or user part is empty.
            If m_userName.Trim.StartsWith("\") Or m_userName.Trim.EndsWith("\") Or m_userName.Trim.StartsWith("@") Or m_userName.Trim.EndsWith("@") Then
                SetHalo(ProfileList, Global.My.Resources.Resource.InvalidUserFriendlydomainname)
                Return False
            End If
            ' Three credential cases: the current Windows user with the placeholder uses the
            ' process's network credential. Another name with the placeholder loads the stored
            ' profile credential. A typed password is split by ParseUserName, so "CORP\alice"
            ' gives user and domain for a new NetworkCredential.
            If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(strPasswordDefault, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                m_credentialSP = CredentialCache.DefaultNetworkCredentials
            ElseIf String.Compare(strPasswordDefault, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                m_password = PasswordTextBox.Text
                m_credentialSP = AppEnvironmentHost.ProfileHelper.GetCredential(m_userName)
            Else
                m_password = PasswordTextBox.Text
                AppEnvironmentHost.CredentialLookup.ParseUserName(ProfileList.Text, m_userName, m_domainName)
                m_credentialSP = New NetworkCredential(m_userName, m_password, m_domainName)
            End If

        End If

        ClearHalo(ProfileList)
        ' Tag is an Object compared as a string under late binding, where Nothing compares equal
        ' to "". Both values therefore mean that the URL has not been verified yet.
        If URLComboBox.Tag <> "" Then
            Return True
        Else

            m_webServiceUrl = URLComboBox.Text
            If m_ISNewTask Then
                ' The check stores its outcome in m_errorMessage and m_webUtilitiesSP, which are
                ' read as soon as StartProcess returns; an empty message means that the result
                ' object was set.
                processStatusUpdater.StartProcess(Me, "", Nothing)
                If m_errorMessage = String.Empty Then
                    URLComboBox.Tag = m_webUtilitiesSP.RelativeURL
                Else
                    URLComboBox.Tag = ""
                    SetHalo(URLComboBox, m_errorMessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "DoesPageContainValidData", Me.URLComboBox.Text, m_errorMessage)
                End If
            Else
                ''Update task
                If IsDirty Then
                    ' For an existing task that was edited, the wizard object is flagged as new
                    ' before the connection is checked again.
                    CType(Me.ParentForm, TaskWizard.TaskWizardForm).WizardBaseObject.ISNewTask = True
                    processStatusUpdater.StartProcess(Me, "", Nothing)
                    If m_errorMessage = String.Empty Then
                        URLComboBox.Tag = m_webUtilitiesSP.RelativeURL
                    Else
                        URLComboBox.Tag = ""
                        SetHalo(URLComboBox, m_errorMessage)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "DoesPageContainValidData", Me.URLComboBox.Text, m_errorMessage)
                    End If
                    ''something is up, show the error
                    If m_connectDescription <> String.Empty Then
                        SetHalo(URLComboBox, m_connectDescription)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.FrmSPUrlDefinition, "DoesPageContainValidData", Me.URLComboBox.Text, m_connectDescription)
                    End If
                End If
            End If
        End If

        CType(Me.ParentForm, TaskWizard.TaskWizardForm).Credential = m_credentialSP
        Cursor.Current = Cursors.Default
        If URLComboBox.Tag <> "" Then
            ClearHalo(Me.URLComboBox)
            ClearHalo(Me.ProfileList)
        End If
        ' Passes when a verified relative URL is cached, or when an existing task is being edited
        ' without any change. In that second case the check is skipped altogether.
        Return URLComboBox.Tag <> "" Or (Not m_ISNewTask And Not IsDirty)


    End Function

    ''' <summary>
    ''' Persists the page into the task settings. It relies on Userdefinition from UpdateView and on
    ''' the credential and result that DoesPageContainValidData produced.
    ''' </summary>
    Public Overrides Sub Update()

        MyBase.Update()

        Userdefinition.WebProperties.RelativeURL = CType(URLComboBox.Tag, String)
        Userdefinition.WebProperties.AuthenticationMode = AuthenticationComboBox.SelectedIndex
        If AuthenticationComboBox.SelectedIndex = 3 Then ''claims based

            Userdefinition.WebProperties.StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Kerberos
            Userdefinition.WebProperties.UseDefaultNetworkCredential = False
            Userdefinition.WebProperties.UserName = String.Empty
            Userdefinition.WebProperties.ImportCredentialsRequired = False
            ' UserName is cleared and then set; the current Windows account is the value that
            ' remains.
            Userdefinition.WebProperties.UserName = Environment.UserDomainName & "\" & Environment.UserName
            Userdefinition.WebProperties.ClaimsBasedAuthenticationCreated = _ClaimsBasedauthenticationcreatedNow
        Else
            Userdefinition.WebProperties.StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None
            Userdefinition.WebProperties.ClaimsBasedAuthenticationCreated = False
            If String.Equals(ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(strPasswordDefault, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Userdefinition.WebProperties.UseDefaultNetworkCredential = True
                Userdefinition.WebProperties.UserName = Environment.UserDomainName & "\" & Environment.UserName
                Userdefinition.WebProperties.ImportCredentialsRequired = False
            Else

                Userdefinition.WebProperties.UseDefaultNetworkCredential = False
                Userdefinition.WebProperties.UserName = ProfileList.Text
                Dim strUserName As String = ProfileList.Text
                Dim strPassword As String = PasswordTextBox.Text
                ' With the placeholder in the box, the password saved at validation is used
                ' instead of the box text.
                If String.Compare(strPasswordDefault, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    strPassword = m_password
                Else
                    strPassword = PasswordTextBox.Text
                End If

                ' An existing profile gets a new password only when one was typed; an unknown name
                ' creates a profile. The list is then reloaded so that it includes the new
                ' profile.
                If AppEnvironmentHost.ProfileHelper.ProfileExist(strUserName) Then
                    If Not String.Compare(strPasswordDefault, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        AppEnvironmentHost.ProfileHelper.SetPassword(strUserName, strPassword)
                    End If

                Else
                    AppEnvironmentHost.ProfileHelper.CreateProfile(strUserName, strPassword)
                End If
                Userdefinition.WebProperties.ImportCredentialsRequired = True
                LoadCredentialProfile()
            End If

        End If
        ' Hands the connection result to the wizard and the credential to the parent form, so that
        ' later pages use the same connection.
        CType(Me.Wizard, ActivityExport.IImportView).Web = m_webUtilitiesSP
        CType(Me.ParentForm, TaskWizard.TaskWizardForm).Credential = m_credentialSP
        Me.Wizard.SetDirty(Me)

    End Sub
#End Region

#Region "Form Event Handlers"
    ''' <summary>
    ''' Handles the textchanged event of the passwordtextbox.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An <see cref="System.EventArgs"></see> object.</param>
    ''' <remarks>This event will be called when the passowrd is changed.</remarks>
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        UserNameChanged()
        URLComboBox.Tag = Nothing
        IsDirty = True
        ' Clears the placeholder marker, because the box now holds a typed value.
        PasswordTextBox.Tag = ""
    End Sub

    Private Sub URLNameComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        UserNameChanged()
        URLComboBox.Tag = Nothing
        IsDirty = True

    End Sub

    ''' <summary>
    ''' Handles the processStart event of the processstatusupdater.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An <see cref="System.EventArgs"></see> object.</param>
    ''' <remarks>This event will be called when the process should start.</remarks>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Any exception from the check is swallowed here, since CheckActivateWebServiceURL already
        ' records failures in m_errorMessage.
        processStatusUpdater.MarqueeStyle = True
        Try
            CheckActivateWebServiceURL()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on the status updater's thread. It clears both message fields first, so that a result
    ''' from an earlier run cannot be mistaken for the current one.
    ''' </summary>
    Private Sub CheckActivateWebServiceURL()
        processStatusUpdater.MarqueeStyle = True
        Try
            Try
                m_errorMessage = String.Empty
                m_connectDescription = String.Empty
                processStatusUpdater.CanCancel = True
                processStatusUpdater.OnProcessStatusUpdate(Global.My.Resources.Resource.CheckingConnection)
                ' Disposes the previous result before a new one replaces it.
                If Not (m_webUtilitiesSP Is Nothing) Then
                    m_webUtilitiesSP.Dispose()
                    m_webUtilitiesSP = Nothing
                End If
                ' The Kerberos (claims-based) path starts the companion application before it
                ' connects.
                If m_strtsProvider = StsProvider.Kerberos Then
                    SharePointConnection.SsoDashboardForm.LaunchCompanionApp()
                End If
                m_webServiceUrl = m_webServiceUrl.Trim()
                m_checkInternetRequired = New SharePointClientHost.SharePointConnection2(m_credentialSP, ActivityExport.ClientIdentity.GetNegotiateAuthenticationProxy(), m_authenticationModeSP2010, m_strtsProvider, Me.FindForm)
                ' Asks the connection for the target web's description; either exception type
                ' leaves its message as the failure text.
                m_webUtilitiesSP = m_checkInternetRequired.GetTargetWebURLDescription(m_webServiceUrl, "", Nothing)
            Catch exsp As SiteServices.VerificationException
                m_errorMessage = exsp.Message

            Catch ex As Exception
                m_errorMessage = ex.Message
            End Try
        Finally
            ' Turns the progress marquee off whether the check succeeds or fails.
            processStatusUpdater.MarqueeStyle = False
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the combo items with the current stored profile names.
    ''' </summary>
    Private Sub LoadCredentialProfile()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.Profiles(False))
    End Sub


    ''' <summary>
    ''' FindStringExact returns -1 for an unknown name, which clears the selection; the count guard
    ''' only skips an empty list.
    ''' </summary>
    Private Sub SelectComboItem(ByVal cmbbx As ComboBox, ByVal Name As String)
        Try

            Dim Idx1 As Integer = cmbbx.FindStringExact(Name)
            If cmbbx.Items.Count > 0 Then
                cmbbx.SelectedIndex = Idx1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Task Combo Box", "Select Task Combobox Item", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the profile manager modally, then reloads the profile list so that the combo matches
    ''' the store.
    ''' </summary>
    Private Sub btnProfileMng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Dim ManageProfiles As New SharePointConnection.CredentialManagerForm()
        ManageProfiles.ShowDialog(Me)
        ManageProfiles.Dispose()
        LoadCredentialProfile()

    End Sub

    ''' <summary>
    ''' Typing in the profile box clears the password so that a placeholder is not paired with a
    ''' different name, and forces a new check.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        Me.PasswordTextBox.Text = ""
        URLComboBox.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Picking a stored profile shows the placeholder in place of a real password; the Tag is set
    ''' after the Text for the same reason as in UpdateView.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectComboItem(ProfileList, ProfileList.Text)
        Me.PasswordTextBox.Text = strPasswordDefault
        Me.PasswordTextBox.Tag = strprofileDefaultText
        URLComboBox.Tag = Nothing

    End Sub

    Private Sub PasswordTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True

    End Sub

    Private Sub ShowHelp(ByVal sender As Object, ByVal e As EventArgs)
        Process.Start(Global.My.Resources.Resource.HelpFileName, Global.My.Resources.Resource.HelpArgumentsPrefix & System.Windows.Forms.Application.StartupPath & Global.My.Resources.Resource.HelpArgumentsSuffix)
    End Sub

    ''' <summary>
    ''' Set by AutoCreateAppPool, reset by UpdateView, and stored by Update as
    ''' ClaimsBasedAuthenticationCreated in claims-based mode.
    ''' </summary>
    Private _ClaimsBasedauthenticationcreatedNow As Boolean
    ''' <summary>
    ''' Only for Kerberos with a connection result: it calls the service over a named-pipe channel
    ''' and sets the flag when IsActive reports the relative URL. Exit Sub inside the Using block
    ''' still disposes the factory, and any failure leaves the flag False and logs the message.
    ''' </summary>
    Private Sub AutoCreateAppPool()

        _ClaimsBasedauthenticationcreatedNow = False
        If m_strtsProvider = StsProvider.Kerberos Then
            If Not (m_webUtilitiesSP Is Nothing) Then
                Dim remoteObjectUri As String
                Dim remoteApp As ActivityExport.ISiteActivityService
                Try
                    remoteObjectUri = String.Format(Global.My.Resources.Resource.VssuiCommonVdk, AppEnvironmentHost.CredentialLookup.PipeName)
                    Using factory As New ChannelFactory(Of ActivityExport.ISiteActivityService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(remoteObjectUri))
                        remoteApp = factory.CreateChannel()
                        If remoteApp.IsActive(m_webUtilitiesSP.RelativeURL) Then
                            _ClaimsBasedauthenticationcreatedNow = True
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.Seeititwouldbecreated, Global.My.Resources.Resource.inthememtorycache, m_webUtilitiesSP.RelativeURL, Global.My.Resources.Resource.claimsbasedauthapppooldoesnotexists)
                        End If
                        Exit Sub
                    End Using
                Catch ex As Exception
                    _ClaimsBasedauthenticationcreatedNow = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.My.Resources.Resource.Seeititwouldbecreated, Global.My.Resources.Resource.inthememtorycache, ex.Message)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' A mode change invalidates the verified URL. Index 3 turns off the user panel, because that
    ''' mode takes the current Windows account.
    ''' </summary>
    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged

        UserNameChanged()
        URLComboBox.Tag = ""
        IsDirty = True
        If AuthenticationComboBox.SelectedIndex = 3 Then
            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True
        End If

    End Sub

    Private Sub URLComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles URLComboBox.TextChanged

        UserNameChanged()
        URLComboBox.Tag = Nothing
        IsDirty = True

    End Sub

#End Region

End Class
End Namespace
