' Collects a SharePoint URL, a user context and a password, turns them into credentials, and
' checks the connection by building a SharePoint client and configuring a remote server from the
' site's lists. VerifyButton_Click validates the input, chooses credentials, and calls
' StartProcess. The ProcessStart handler does the connection work and leaves its outcome in
' mSuccess and mException. The click handler then reads those two fields to paint the status
' controls. The authentication combo box sets the mode and STS provider used during verification,
' and any edit to the URL, profile or password hides the previous status.
Imports System.Net
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace SharePointConnection
Public Class SharePointLoginForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Its ProcessStart event is handled below; that handler is where the connection is actually
    ''' attempted.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private mCoreRemoteServer As SharePointClientHost.SharePointConnection2 = Nothing
    ''' <summary>
    ''' Set from the URL box on each Verify click and trimmed again before use.
    ''' </summary>
    Private mServicesUrl As String = String.Empty
    ''' <summary>
    ''' Chosen by the credential branches in VerifyButton_Click just before each verification.
    ''' </summary>
    Private mCredentials As ICredentials = Nothing
    ''' <summary>
    ''' Both are reset at the start of every Verify click, so they only ever describe the latest
    ''' attempt.
    ''' </summary>
    Private mSuccess As Boolean = False
    Private mRequestController As RequestController = Nothing
    Private mException As String = String.Empty
    ''' <summary>
    ''' Holds the authentication combo index, or ClaimsAuthentication when the third entry is
    ''' picked; passed to SharePointConnection2.
    ''' </summary>
    Private mAuthenticationMode = 0
    Private mStsProvider As StsProvider = 0


    ''' <summary>
    ''' Rejects a URL that is blank after trimming, so "   " counts as empty. The user context is
    ''' only checked for being empty, so whitespace-only text passes.
    ''' </summary>
    Private Function ValidateTextBox() As Boolean
        If Trim(Me.URLComboBox.Text) = "" Then
            MessageBox.Show("Please enter the URL.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf String.IsNullOrEmpty(ProfileList.Text) Then
            MessageBox.Show("Enter User Context ("".\"" not allowed)", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            Me.processStatusUpdater.MarqueeStyle = True
            Me.processStatusUpdater.OnProcessStatusUpdate("Verifying...")
            ' For ADFS the companion app is launched before the connection object is created.
            If mStsProvider = StsProvider.ADFS Then
                SsoDashboardForm.LaunchCompanionApp()
            End If
            mServicesUrl = mServicesUrl.Trim
            mCoreRemoteServer = New SharePointClientHost.SharePointConnection2(mCredentials, ActivityExport.ClientIdentity.DocKITToolchainLanguage(), mAuthenticationMode, mStsProvider, Me.FindForm)
            ' If no controller comes back, mSuccess stays False and mException stays empty, which
            ' the click handler shows as the grey "not verified" state.
            mRequestController = mCoreRemoteServer.GetSPRequestController(mServicesUrl, String.Empty, Nothing)

            If Not mRequestController Is Nothing Then
                Try
                    ' Success is whatever the configuration step reports for the site's lists. Its
                    ' own failure is kept as a message instead of being logged.
                    mSuccess = RemoteServerSetup.ControllerConfigAdapter.ConfigureSPRemoteServer(mRequestController.GetLists(), mCoreRemoteServer)
                Catch ex As Exception
                    mSuccess = False
                    mException = ex.Message
                End Try
            End If
        Catch serException As VerificationException
            mSuccess = False
            ' The user sees the inner exception's message, while the log records the outer one.
            mException = serException.InnerException.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointWebServiceForm", "SharePointManagementPanel:SPRemoteServerAdapter_ValueSelect", serException.Message)
        Catch ex As Exception
            mSuccess = False
            mException = ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointWebServiceForm", "SharePointManagementPanel:SPRemoteServerAdapter_ValueSelect", ex.Message)
        Finally
            ' The marquee is switched off on every path, including failures.
            Me.processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub VerifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerifyButton.Click
        Dim txtPass As String = String.Empty
        Dim txtUser As String = String.Empty
        Dim domain As String = String.Empty
        Try
            ' Clearing these first keeps a previous run's result from being shown if this run
            ' never reaches verification.
            mException = String.Empty
            mSuccess = False
            If ValidateTextBox() Then
                mServicesUrl = Me.URLComboBox.Text.Trim()
                txtPass = PasswordTextBox.Text
                txtUser = ProfileList.Text
                Dim activeUser As String = Environment.UserDomainName & "\" & Environment.UserName
                ' "******" is the placeholder meaning "password not retyped". If it is left in
                ' place with the current Windows user, the process's default network credentials
                ' are used. If it is left in place with a saved profile, that profile's
                ' credentials are loaded. A "Domain\User" entry with a typed password is split.
                ' Anything else becomes a plain username, after entries starting or ending with
                ' "\" or "@" are rejected.
                If (String.Equals(ProfileList.Text, activeUser, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("******", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    'If Password is Existing Password
                    mCredentials = CredentialCache.DefaultNetworkCredentials
                ElseIf (String.Compare("******", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And AppEnvironmentHost.ProfileHelper.ExistsProfile(txtUser) = True) Then
                    'If Same Password as Before and Different User is selected from profile User switchiing
                    mCredentials = AppEnvironmentHost.ProfileHelper.LoadProfile(txtUser)
                ElseIf txtUser.Contains("\") And Not (txtUser.StartsWith("\") Or txtUser.EndsWith("\")) Then
                    'If New Password is entered for user 
                    domain = txtUser.Substring(0, txtUser.IndexOf("\"))
                    ' Splits at the first backslash: "CORP\jdoe" gives IndexOf 4, domain "CORP"
                    ' and user "jdoe". "A\B\C" gives domain "A" and user "B\C".
                    txtUser = txtUser.Substring(txtUser.IndexOf("\") + 1)
                    mCredentials = New NetworkCredential(txtUser, txtPass, domain)
                Else
                    If txtUser.StartsWith("\") Or txtUser.EndsWith("\") Or txtUser.StartsWith("@") Or txtUser.EndsWith("@") Then
                        MessageBox.Show("Username should be like Domain\Username or Username@Domain or Username.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    mCredentials = New NetworkCredential(txtUser, txtPass)
                End If
                ' Raises ProcessStart, whose handler fills mSuccess and mException; the branches
                ' below read whatever those hold once this call returns.
                processStatusUpdater.StartProcess(Me, "", Nothing)
                StatusLabel.Visible = True
                WebServiceStatusPictureBox.Visible = True
                StatusLabel.Text = ""
                WebServiceStatusBox.Visible = True

                ' There are four outcomes. Success shows green. Failure with no message shows grey
                ' "not verified". The CBSF message shows red with a services hint. Any other
                ' message hides the icons and appears in a message box.
                If mSuccess Then
                    WebServiceStatusBox.Image = My.Resources.WS_Green
                    WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, "The SharePoint web services is successfully initialized using this server connection")
                    StatusLabel.Text = "The SharePoint web services is successfully initialized using this server connection"
                    WebServiceStatusPictureBox.Image = (New Icon(SystemIcons.Information, 16, 16)).ToBitmap()
                ElseIf String.IsNullOrEmpty(mException) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, "Click to verify the SharePoint web services")
                    StatusLabel.Text = "The SharePoint web services is not verified"
                    WebServiceStatusPictureBox.Image = (New Icon(SystemIcons.[Error], 16, 16)).ToBitmap()
                ElseIf mException.Equals(WSFUPEnumProvider.CBSF) Then

                    WebServiceStatusBox.Image = My.Resources.WS_Red
                    WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, WSFUPEnumProvider.CBSF)


                    StatusLabel.Text = "Some of the services are currently disabled. Ensure that alertsvr, schedulerservice services are enabled using Windows Services to run Content Backup/Restore"
                    WebServiceStatusPictureBox.Image = (New Icon(SystemIcons.[Error], 16, 16)).ToBitmap()
                Else
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    StatusLabel.Visible = True
                    WebServiceStatusPictureBox.Visible = False
                    WebServiceStatusBox.Visible = False
                    MessageBox.Show(mException, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SharePointWebServiceForm", "Form:Verify", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the form is shown and again after the credential manager closes, so profiles added
    ''' there appear in the list.
    ''' </summary>
    Private Sub LoadProfiles()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.LoadProfiles(False))
    End Sub

    Private Sub ResetStatus_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearControls()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides every status indicator; called from each input-change handler so a stale result is not
    ''' left next to edited input.
    ''' </summary>
    Private Sub ClearControls()
        WebServiceStatusBox.Visible = False
        WebServiceStatusPictureBox.Visible = False
        StatusLabel.Visible = False
    End Sub

    Private Sub SelectListItem(ByVal controlObject As System.Windows.Forms.ComboBox, ByVal textValue As String)
        Try
            ' FindStringExact returns -1 when nothing matches, and assigning -1 clears the
            ' selection. The count check only skips empty lists.
            Dim index As Integer = controlObject.FindStringExact(textValue)
            If controlObject.Items.Count > 0 Then
                controlObject.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Program.ComponentName, "Form:ConfigureListItem", ex.Message)
        End Try
    End Sub

    Private Sub SharePointWebServiceForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        LoadProfiles()
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Using frmUserContext As New CredentialManagerForm
            frmUserContext.ShowDialog(Me)
        End Using

        LoadProfiles()
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing a user name clears the password, so the "******" placeholder cannot carry over to
        ' a user it was not set for.
        Me.PasswordTextBox.Text = ""
        ClearControls()
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectListItem(ProfileList, ProfileList.Text)
        ' Setting Text raises PasswordTextBox_TextChanged, which blanks Tag. Tag is therefore
        ' assigned afterwards so it ends up as the placeholder.
        PasswordTextBox.Text = "******"
        PasswordTextBox.Tag = "******"
        ClearControls()
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        Me.PasswordTextBox.Text = ""
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Any password edit clears the placeholder marker and the status.
        PasswordTextBox.Tag = ""
        ClearControls()
    End Sub

    Private Sub SharePointWebServiceForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults to the current Windows user with the placeholder password, so Verify without
        ' edits takes the default-network-credentials branch.
        ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
        PasswordTextBox.Text = "******"
        PasswordTextBox.Tag = "******"
        ' Changing the index from its initial value runs
        ' AuthenticationComboBox_SelectedIndexChanged, which sets the starting mode and provider.
        AuthenticationComboBox.SelectedIndex = 0
    End Sub

    Private Sub URLComboBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLComboBox.TextChanged
        ClearControls()
    End Sub

    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ' The third entry means ADFS claims sign-in and disables user entry. Other indexes are
        ' used directly as the mode value, so the combo order must match SPAuthenticationMode's
        ' numbering.
        If AuthenticationComboBox.SelectedIndex = 2 Then
            UserContextPanel.Enabled = False
            mStsProvider = StsProvider.ADFS
            mAuthenticationMode = SPAuthenticationMode.ClaimsAuthentication
        Else
            mAuthenticationMode = AuthenticationComboBox.SelectedIndex
            mStsProvider = StsProvider.None
            UserContextPanel.Enabled = True
        End If
    End Sub
End Class
End Namespace
