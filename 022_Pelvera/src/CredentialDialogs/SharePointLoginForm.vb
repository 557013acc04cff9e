' A dialog that checks whether the web services on a remote site can be reached, using either a
' stored credential profile or a name and password typed by the user. Clicking Verify validates
' the inputs, builds the credentials and starts the process updater. The updater's ProcessStart
' handler connects to the site and stores its outcome in shared fields. The click handler then
' reads those fields to pick a coloured status icon and message. Editing any input hides the
' previous status, so a shown result always matches the current inputs.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Net
Imports Pelvera.DocKIT.AllList.Runtime
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Management.GUIInteraction
Imports Pelvera.SharePoint.Remoting
Imports Connections
Imports CredentialHelpers

Namespace CredentialDialogs
''' <summary>
''' Provides a user interface for verifying the availablility of the 
''' web services on the remote sites.
''' </summary>
''' <remarks></remarks>
Partial Public Class SharePointLoginForm
    ''' <summary>
    ''' Declared WithEvents so that StartProcess raises ProcessStart, which this form handles to run
    ''' the verification.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Created anew for each verification run, using that run's credentials and authentication
    ''' mode.
    ''' </summary>
    Private WebServiceManager As SiteConnector = Nothing
    Private _SiteUrl As String = String.Empty

    Private _UserCredentials As ICredentials = Nothing
    ''' <summary>
    ''' Set by the ProcessStart handler and read by the Verify click handler after StartProcess
    ''' returns, so the result depends on that handler finishing first.
    ''' </summary>
    Private _Status As Boolean = False
    Private _Permission As SharePointPermission = Nothing
    ''' <summary>
    ''' Empty means no exception happened; a value chooses between the red status and a message box.
    ''' </summary>
    Private _ErrorMessages As String = String.Empty
    Private _AuthenticationType As SPAuthenticationMode

    ''' <summary>
    ''' The URL is checked after trimming, so an entry of only spaces is rejected; the profile text
    ''' is not trimmed.
    ''' </summary>
    Private Function ValidateInputs() As Boolean
        If Trim$(URLComboBox.Text) = "" Then
            MessageBox.Show(My.Resources.MustSpecifySiteURL, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If String.IsNullOrEmpty(ProfileList.Text) Then
            MessageBox.Show(My.Resources.MustSpecifyProfileKey, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True
    End Function

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate(My.Resources.VerifyingWebServiceStatus)
            ' The permission returned here may be Nothing. In that case _Status stays False and
            ' _ErrorMessages stays empty, which the click handler shows as "unavailable or
            ' blocked".
            WebServiceManager = New SiteConnector(_UserCredentials, BdcRecordLookup.RequestEncryptor.EncryptPayload(), _AuthenticationType, StsProvider.None, Nothing)
            _Permission = WebServiceManager.CheckWebService(_SiteUrl, "", Nothing)
            If (_Permission Is Nothing = False) Then
                Try
                    _Status = Services2.WebServiceVerifier.CheckRemoteWebServices(_Permission.GetWebServices(), WebServiceManager)
                Catch ex As Exception
                    _Status = False
                    _ErrorMessages = ex.Message
                End Try
            End If
        Catch ex As OperationException
            _Status = False
            ' The inner exception's message is shown to the user, while the log gets the outer
            ' message.
            _ErrorMessages = ex.InnerException.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebServiceVerificationDialog", My.Resources.WebServiceVerification, ex.Message)
        Catch ex As Exception
            _Status = False
            _ErrorMessages = ex.Message
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebServiceVerificationDialog", My.Resources.WebServiceVerification, ex.Message)
        Finally
            ' Runs even after a failure, so the progress bar always leaves marquee mode.
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub
    Private Sub VerifyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VerifyButton.Click
        Dim _UserName As String = String.Empty
        Dim Domain As String = String.Empty
        Dim Password As String = String.Empty
        Try
            ' Reset before each run so that a result from an earlier attempt cannot be shown for
            ' this one.
            _ErrorMessages = String.Empty
            _Status = False
            If ValidateInputs() Then
                _SiteUrl = URLComboBox.Text.Trim
                _UserName = ProfileList.Text
                Password = PasswordTextBox.Text
                ' The combo's item order must match the enum's values, because the selected index
                ' is cast to the enum directly.
                _AuthenticationType = CType(AuthenticationComboBox.SelectedIndex, SPAuthenticationMode)

                ' When the password box still shows the placeholder text set by selecting a
                ' profile, and that profile exists, the stored credentials are used instead of the
                ' typed text. With And, both sides are always evaluated.
                If String.Compare(My.Resources.SharePointPasswordHiddenText, PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And CredentialStore.ProfileDoesExists(_UserName) Then
                    _UserCredentials = CredentialStore.GetProfile(_UserName)
                Else
                    If _UserName.Contains("\") And Not _UserName.StartsWith("\") And Not _UserName.EndsWith("\") Then
                        Domain = _UserName.Substring(0, _UserName.IndexOf("\"))
                        _UserName = _UserName.Substring(_UserName.IndexOf("\") + 1)
                        _UserCredentials = New NetworkCredential(_UserName, Password, Domain)
                    Else
                        ' This branch is reached when there is no backslash, or when one sits at
                        ' either end. A leading or trailing "\" or "@" stops verification before
                        ' any connection is made.
                        If _UserName.StartsWith("\") Or _UserName.EndsWith("\") Or _UserName.StartsWith("@") Or _UserName.EndsWith("@") Then
                            MessageBox.Show(My.Resources.UserNameCannotStart_EndWithCharacters, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        _UserCredentials = New NetworkCredential(_UserName, Password)
                    End If
                End If
            Else
                Exit Sub
            End If
            processStatusUpdater.StartProcess(Me, "", Nothing)
            StatusLabel.Visible = True
            WebServiceStatusPictureBox.Visible = True
            StatusLabel.Text = ""
            WebServiceStatusBox.Visible = True
            ' Three outcomes: success shows green, no permission and no error shows grey, and the
            ' exact privileges message shows red. Any other error hides the icons and shows the
            ' text in a message box.
            If (_Status = True) Then
                WebServiceStatusBox.Image = My.Resources.WS_Green
                WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, My.Resources.WebServiceExistsVerificationSuccessfulExistingPermissions)
                StatusLabel.Text = My.Resources.WebServiceExistsVerificationSuccessfulExistingPermissions
                WebServiceStatusPictureBox.Image = New System.Drawing.Icon(SystemIcons.Information, 16, 16).ToBitmap
            Else
                If String.IsNullOrEmpty(_ErrorMessages) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, My.Resources.CannotVerifiyWebServiceAvailability)
                    StatusLabel.Text = My.Resources.WebServiceEitherUnavailableOrFirewallBlockingCommunication
                    WebServiceStatusPictureBox.Image = New System.Drawing.Icon(SystemIcons.Error, 16, 16).ToBitmap
                ElseIf _ErrorMessages.Equals(My.Resources.MissingInvalidPrivilegesForTheUserAccount) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Red
                    WebServiceStatusBaloonTip.SetToolTip(WebServiceStatusBox, My.Resources.MissingInvalidPrivilegesForTheUserAccount)
                    StatusLabel.Text = My.Resources.MissingInvalidPrivilegesForTheUserAccount
                    WebServiceStatusPictureBox.Image = New System.Drawing.Icon(SystemIcons.Error, 16, 16).ToBitmap
                Else
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    StatusLabel.Visible = True
                    WebServiceStatusPictureBox.Visible = False
                    WebServiceStatusBox.Visible = False
                    MessageBox.Show(_ErrorMessages, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebServiceVerificationDialog", My.Resources.WebServiceVerification, ex.Message)
        End Try
    End Sub

    Private Sub RefreshProfileList()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(CredentialStore.ListProfileNames(False))
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub HideStatus()
        WebServiceStatusBox.Visible = False
        WebServiceStatusPictureBox.Visible = False
        StatusLabel.Visible = False
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when there is no match, which clears the selection. The count
    ''' check avoids setting an index on an empty list.
    ''' </summary>
    Private Sub SelectCurrentItem(ByVal Combobox As ComboBox, ByVal CurrentName As String)
        Try
            Dim i As Integer = Combobox.FindStringExact(CurrentName)
            If Combobox.Items.Count > 0 Then
                Combobox.SelectedIndex = i
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, My.Resources.SelectProfile, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Profiles are loaded when the form is first shown.
    ''' </summary>
    Private Sub WebServiceVerificationDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RefreshProfileList()
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileManagerButton.Click
        Using frm As ProfileManagerDialog = New ProfileManagerDialog
            frm.ShowDialog(Me)
        End Using
        ' Reloads the list after the profile manager closes, since profiles may have been added or
        ' removed there.
        RefreshProfileList()
    End Sub

    ''' <summary>
    ''' Typing a profile name discards any password already entered, so a password is not reused for
    ''' a different account.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ProfileList.KeyPress
        PasswordTextBox.Text = ""
        HideStatus()
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectCurrentItem(ProfileList, ProfileList.Text)
        ' Setting Text raises TextChanged at once, and that handler clears Tag. Tag is therefore
        ' assigned after Text so the marker survives.
        PasswordTextBox.Text = My.Resources.SharePointPasswordHiddenText
        PasswordTextBox.Tag = My.Resources.SharepointHiddenPassword
        HideStatus()
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectionChangeCommitted
        PasswordTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' Any edit to the password, including the placeholder being set, clears the marker and hides
    ''' the old status.
    ''' </summary>
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordTextBox.TextChanged
        PasswordTextBox.Tag = ""
        HideStatus()
    End Sub

    ''' <summary>
    ''' A changed URL makes any shown status out of date, so it is hidden.
    ''' </summary>
    Private Sub URLComboBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles URLComboBox.TextChanged
        HideStatus()
    End Sub
End Class
End Namespace
