Imports System.Xml.Serialization
Imports System.Net

Imports Pelvera.XPlica.Client
Imports System.ServiceModel

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.SharePointManagement

Namespace Pelvera.XPlica.UIManagement.Dialogs
    ''' <summary>
    ''' Dialog that checks whether the XPlica web service and migrator agent answer at a SharePoint
    ''' URL. It shows one row of results for each of the two components.
    ''' </summary>
    <System.Serializable(), _
    XmlType("ServerAgent")> _
Public Class CheckWebServiceExistenceDialog
    Inherits Form
    Private _requestManager As CollectionModel.NodeFilter = Nothing
    Private _webURL As String = String.Empty
    Private _credentials As ICredentials = Nothing
    Private _hasXPlicaServices As Boolean = False
    Private _isMigratorAgentRunning As Boolean = False
    Private _destinationWeb As WebInformation = Nothing
    Private _errorMessage As String = String.Empty
    ''' <summary>
    ''' Its PrepareToCheckStatus handler does the actual check. It fills the result fields that
    ''' VerifyButton_Click reads afterwards.
    ''' </summary>
    Private WithEvents processStatusUpdater As WizardViews.ProgressReporter = New WizardViews.ProgressReporter(False)
    Private httpFactory As ChannelFactory(Of ISharePointAgent) = Nothing
    Private httpProxy As ISharePointAgent = Nothing
    Private _values As List(Of String) = New List(Of String)()
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Prefills the current Windows account as Domain\UserName, the form that
        ' VerifyButton_Click splits into domain and user.
        ProfileList.Text = System.Environment.UserDomainName & "\" & System.Environment.UserName
        ' These values are searched when completing a URL typed without a scheme.
        _values = AppHost.ProfileCommonManager.GetProfiles()
    End Sub
    Private Sub CheckWebServiceExistenceDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting the index raises SelectedIndexChanged, so the credential panel is enabled from
        ' the start.
        AuthenticationCombo.SelectedIndex = 0
    End Sub
    Private Sub AuthenticationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthenticationCombo.SelectedIndexChanged
        ' Index 3 is the Stsadm claim-trust item. The item order in the designer must match the
        ' Select Case in the check handler.
        If AuthenticationCombo.SelectedIndex = 3 Then
            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True
        End If
    End Sub
    Private Sub ProfileList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProfileList.KeyDown
        ' Closes the list while typing so the AutoComplete suggestions stay visible.
        ProfileList.DroppedDown = False
    End Sub
    Private Sub URLTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles URLTextBox.PreviewKeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Return OrElse e.KeyCode = System.Windows.Forms.Keys.Tab Then
            ' The "http" prefix also covers "https".
            If Not URLTextBox.Text.StartsWith("http") Then
                'Check if contains any value
                Dim hostName As String = URLTextBox.Text
                ' This is a case-insensitive substring match, and the first match wins. An empty
                ' box matches the first entry, since every string contains the empty string.
                Dim item As String = Array.Find(_values.ToArray(), Function(x As String) (x.ToUpper().Contains(hostName.ToUpper())))

                If Not String.IsNullOrEmpty(item) Then
                    If item.Contains("https://") Then
                        URLTextBox.Text = "https://" & hostName
                    Else
                        URLTextBox.Text = "http://" & hostName
                    End If
                    ' Moves the caret to the end so the user can keep typing after the added
                    ' scheme.
                    URLTextBox.SelectionStart = URLTextBox.Text.Length
                    URLTextBox.SelectionLength = 0
                End If
            End If
        End If
    End Sub
    Private Function IsValidated() As Boolean
        Dim validated As Boolean = True
        ' A URL made only of spaces counts as empty, but the profile text below is not trimmed.
        If Trim(URLTextBox.Text) = "" Then
            MessageBox.Show("Provide the Web URL.", MessageResourcesNamespace.MessageResources.Caption, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

            validated = False
        ElseIf String.IsNullOrEmpty(ProfileList.Text) Then
            MessageBox.Show("Select from Profiles or create a new Profile.", MessageResourcesNamespace.MessageResources.Caption, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

            validated = False
        End If
        Return validated
    End Function
    Private Sub processStatusUpdater_PrepareToCheckStatus(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.PrepareToCheckStatus

        Try
            ' Used as the agent host below. If it is still empty after the service check, the
            ' agent is reported as not running.
            Dim disableCustomPort As String = String.Empty
            Try
                processStatusUpdater.ProgressMarquee = True
                processStatusUpdater.UpdateStatus("Verifying whether Web Service and XPlica Migrator Agent(s) exist at specified address...")

                ' Both start at zero, so an index outside 0 to 3 keeps these zero values.
                Dim Policy As SPAuthenticationMode = 0
                Dim ForCreateWebApp As StsProvider = 0
                Select Case AuthenticationCombo.SelectedIndex
                    Case 0
                        Policy = SPAuthenticationMode.Default_FBA_Windows
                        Exit Select
                    Case 1
                        Policy = SPAuthenticationMode.Windows
                        Exit Select
                    Case 2
                        Policy = SPAuthenticationMode.FBA
                        Exit Select
                    Case 3
                        Policy = SPAuthenticationMode.TrustedProvider
                        ' Only the trusted-provider mode sets an STS provider.
                        ForCreateWebApp = StsProvider.ClaimTrustAuthentication
                        Exit Select
                End Select
                ' Built again on each run so it uses the credentials set by the latest Verify
                ' click.
                _requestManager = New CollectionModel.NodeFilter(Me._credentials, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), Policy, ForCreateWebApp, Me.FindForm())
                _hasXPlicaServices = False
                _isMigratorAgentRunning = False
                _destinationWeb = _requestManager.ValidateWebApplication(_webURL, "", Nothing)
                If Not (_destinationWeb Is Nothing) Then
                    Try
                        ' A failure here is caught locally and is not logged. Its message is kept
                        ' and shown by VerifyButton_Click.
                        _hasXPlicaServices = ServiceDiscovery.ProfileCommonManager.CheckXPlicaServices(_destinationWeb.HostName, _destinationWeb.IP, _requestManager, _destinationWeb.IsCluster, disableCustomPort)
                    Catch ex As Exception
                        _hasXPlicaServices = False
                        _errorMessage = ex.Message
                    End Try
                End If
                If _hasXPlicaServices Then
                    Try
                        processStatusUpdater.ProgressMarquee = True
                        processStatusUpdater.UpdateStatus("Checking Migrator Agents status...")

                        If Not disableCustomPort = String.Empty Then

                            Dim enterpriseURL As String = String.Format("http://{0}:{1}", disableCustomPort, txtPortNo.Text)
                            httpFactory = New ChannelFactory(Of ISharePointAgent)(New BasicHttpBinding(), New EndpointAddress([String].Concat(enterpriseURL, "/XPlica/SharePointAgent.asmx")))
                            httpProxy = httpFactory.CreateChannel()
                            ' CreateChannel does not connect; this call is the real probe. The
                            ' agent counts as running only if it returns without an exception.
                            httpProxy.UpdateUserNameAndPassword("XPLICA", "", "")
                            _isMigratorAgentRunning = True
                        Else
                            Logging.LogManager.GetLogger().WriteToLog("DialogManager.CheckWebServiceExistenceDialog", "{0} ({1})", "XPlica Migrator Agent(s) does not exist at specified address", _webURL)

                            _isMigratorAgentRunning = False
                        End If
                    Catch e1 As EndpointNotFoundException
                        _isMigratorAgentRunning = False
                    Catch e2 As Exception
                        _isMigratorAgentRunning = False
                    Finally
                        If httpFactory IsNot Nothing Then
                            httpFactory.Abort()
                        End If
                    End Try
                End If
            Catch webEx As RemoteSiteModel.ProcessException
                _hasXPlicaServices = False
                ' The inner message usually names the real cause, so it is preferred.
                If webEx.InnerException IsNot Nothing Then
                    _errorMessage = webEx.InnerException.Message
                Else
                    _errorMessage = webEx.Message
                End If
                _isMigratorAgentRunning = False
                Logging.LogManager.GetLogger().WriteToLog("CheckWebServiceExistenceDialog", "Failed to check Web Service existence: ", webEx.Message)
            Catch ex As Exception
                _hasXPlicaServices = False
                _errorMessage = ex.Message
                _isMigratorAgentRunning = False
                Logging.LogManager.GetLogger().WriteToLog("CheckWebServiceExistenceDialog", "Failed to check Web Service existence: ", ex.Message)
            End Try
        Finally
            ' Always clears the progress state, even when the check throws.
            processStatusUpdater.ProgressMarquee = False
        End Try
    End Sub
    Private Sub VerifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerifyButton.Click
        Dim userDomain As String = String.Empty
        Dim userName As String = String.Empty
        Dim password As String = String.Empty
        Try
            ' Cleared so that a message from an earlier run is not shown again.
            _errorMessage = String.Empty
            If IsValidated() Then
                _webURL = URLTextBox.Text.Trim()
                ' Stays in effect only if no branch below replaces it.
                _credentials = CredentialCache.DefaultCredentials
                userName = ""
                userName = ProfileList.Text
                password = PasswordTextBox.Text
                If txtPortNo.Text = String.Empty Then
                End If
                ' "XPLICA" is the marker that ProfileList_SelectedIndexChanged puts in the
                ' password box. It means the stored credentials of a saved profile are used
                ' instead of a typed password.
                If String.Compare("XPLICA", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And AppHost.CredentialStore.IsProfileIdExists(userName) Then
                    _credentials = AppHost.CredentialStore.CreateCredentials(userName)
                Else
                    ' Splits at the first backslash: "CORP\jdoe" gives domain "CORP" and user
                    ' "jdoe", while "A\B\C" gives domain "A" and user "B\C".
                    If userName.Contains("\") And Not userName.StartsWith("\") And Not userName.EndsWith("\") Then
                        userDomain = userName.Substring(0, userName.IndexOf("\"))
                        userName = userName.Substring(userName.IndexOf("\") + 1)
                        _credentials = New NetworkCredential(userName, password, userDomain)
                    Else
                        ' A name such as "user@domain" is passed whole as the user name, with no
                        ' domain.
                        If userName.StartsWith("\") Or userName.EndsWith("\") Or userName.StartsWith("@") Or userName.EndsWith("@") Then
                            MessageBox.Show("Insert UserName and Password", MessageResourcesNamespace.MessageResources.Caption, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            _credentials = New NetworkCredential(userName, password)
                        End If
                    End If
                End If
                ' The check runs here and fills the result fields read below.
                processStatusUpdater.UpdateProgressBar(Me, "", Nothing)
                If _hasXPlicaServices Then
                    ' Grows the form so the results table, which starts at y 258, comes into view.
                    Me.Size = New System.Drawing.Size(526, 443)
                    Me.TableLayoutPanel1.Visible = True
                    Me.WebServiceAvailablePicBox.Image = My.Resources.accept_icon__1_
                    Me.WebStatusPicBox.Image = My.Resources.accept_icon__1_
                    Me.WebRemarksLabel.Text = ""
                    Me.QuickAvailablePicBox.Image = My.Resources.accept_icon__1_
                    Me.WebStatusLabel.Text = "Available"
                    If _isMigratorAgentRunning Then
                        Me.QuickStatusPicBox.Image = My.Resources.accept_icon__1_
                        Me.QuickRemarksLabel.Text = ""
                        Me.QuickStatusLabel.Text = "Available"
                    Else
                        ' The remark tells an empty port apart from a port that did not answer.
                        If txtPortNo.Text = String.Empty Then
                            Me.QuickRemarksLabel.Text = "Port is not configured"
                            Me.QuickStatusPicBox.Image = My.Resources.notavailable
                            Me.QuickStatusLabel.Text = "Not Available"
                        Else
                            Me.QuickRemarksLabel.Text = "Port is not listening"
                            Me.QuickStatusPicBox.Image = My.Resources.notavailable
                            Me.QuickStatusLabel.Text = "Not Available"
                        End If
                    End If
                Else
                    If String.IsNullOrEmpty(_errorMessage) Then
                        Me.Size = New System.Drawing.Size(526, 443)
                        Me.TableLayoutPanel1.Visible = True
                        Me.WebServiceAvailablePicBox.Image = My.Resources.notavailable
                        Me.WebStatusPicBox.Image = My.Resources.notavailable
                        Me.WebRemarksLabel.Text = "The Web Service(s) does not exist yet."
                    ElseIf _errorMessage.Equals("Only SharePoint Server 2010 is supported.") Then
                    Else
                        MessageBox.Show(_errorMessage, MessageResourcesNamespace.MessageResources.Caption, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                        Me.WebServiceAvailablePicBox.Image = My.Resources.notavailable
                        Me.WebStatusPicBox.Image = My.Resources.notavailable
                        Me.WebRemarksLabel.Text = "The Web Service(s) does not exist yet."
                        Me.WebStatusLabel.Text = "Not Available"
                        Me.QuickAvailablePicBox.Image = My.Resources.notavailable
                        Me.QuickStatusPicBox.Image = My.Resources.notavailable
                        Me.QuickRemarksLabel.Text = "The Web Service(s) does not exist yet."
                        Me.QuickStatusLabel.Text = "Not Available"
                    End If
                    ' Runs for every outcome of the If above, so each one ends with both
                    ' components marked not available.
                    Me.WebServiceAvailablePicBox.Image = My.Resources.notavailable
                    Me.WebStatusPicBox.Image = My.Resources.notavailable
                    Me.WebRemarksLabel.Text = "The Web Service(s) does not exist yet."
                    Me.WebStatusLabel.Text = "Not Available"
                    Me.QuickAvailablePicBox.Image = My.Resources.notavailable
                    Me.QuickStatusPicBox.Image = My.Resources.notavailable
                    Me.QuickRemarksLabel.Text = "The Web Service(s) does not exist yet."
                    Me.QuickStatusLabel.Text = "Not Available"
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged; the user gets no message.
            Logging.LogManager.GetLogger().WriteToLog("CheckWebServiceExistenceDialog", "Verification of existence of Web Service failed: ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the saved profile names into the user list. It runs when the form is shown and after
    ''' the profile manager closes.
    ''' </summary>
    Private Sub GetPorts()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(AppHost.CredentialStore.GetProfiles(False))
    End Sub
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
    Private Sub CreateButton_Pressed()
        ' Shrinks the form back so results from an earlier check are out of view once any input
        ' changes.
        Me.Size = New System.Drawing.Size(526, 284)
    End Sub
    Private Sub SelectComboBoxItem(ByVal comboBox As ComboBox, ByVal itemText As String)
        Try
            ' FindStringExact returns -1 when there is no match, and setting that index clears the
            ' selection.
            Dim index As Integer = comboBox.FindStringExact(itemText)
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("DialogManager.CheckWebServiceExistenceDialog", "Failed to select ComboBox item: ", ex.Message)
        End Try
    End Sub
    Private Sub CheckWebServiceExistenceDialog_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        GetPorts()
    End Sub
    Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Dim newProfileDialog As MetadataViewer.ProfileManagerForm = New MetadataViewer.ProfileManagerForm()
        newProfileDialog.ShowDialog(Me)
        newProfileDialog.Dispose()
        Me.GetPorts()
    End Sub
    Private Sub ProfileList_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing a user name clears the marker password, so a typed account needs a typed
        ' password.
        Me.PasswordTextBox.Text = ""
        CreateButton_Pressed()
    End Sub
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectComboBoxItem(Me.ProfileList, Me.ProfileList.Text)
        ' Marks the password as belonging to a saved profile; see the check in VerifyButton_Click.
        Me.PasswordTextBox.Text = "XPLICA"
        Me.PasswordTextBox.Tag = ""
        CreateButton_Pressed()
    End Sub
    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' Raised only for selections made by the user, not for index changes made in code.
        Me.PasswordTextBox.Text = ""
    End Sub
    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        Me.PasswordTextBox.Tag = ""
        CreateButton_Pressed()
    End Sub
    Private Sub URLTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        CreateButton_Pressed()
    End Sub
End Class
End Namespace
