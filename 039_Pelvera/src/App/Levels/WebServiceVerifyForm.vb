' Lets a user check whether a site URL hosts the expected services, using either the logged-on
' user's credentials or a typed or stored profile. VerifyButton_Click checks the inputs and builds
' a credential into mWebServiceUrl and mCredential. It then starts mVerificationTask, whose DoWork
' handler connects, runs the check and writes its result into isServiceValid and error_message.
' The click handler reads those two fields afterwards to pick an icon, tooltip and status text.
' Editing any input calls HideStatus, so an old result never stays shown next to changed inputs.
Imports System.Net
Imports App.Export.Ui
Imports ApplicationServices
Imports ControlHost
Imports r61hVZ
Imports ReferenceSelection
Imports SiteServices
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports WizardFramework

Namespace App.Levels
Partial Public Class WebServiceVerifyForm
    ''' <summary>
    ''' The worker whose DoWork event runs BeginWebServiceGetStateRequest; the click handler starts
    ''' it with RunProcess.
    ''' </summary>
    Private WithEvents mVerificationTask As BackgroundTask = New BackgroundTask(False)
    Private mWebServiceUrl As String = String.Empty
    Private mCredential As ICredentials = Nothing
    ''' <summary>
    ''' The DoWork handler writes this and error_message, and VerifyButton_Click reads them to
    ''' choose the result display.
    ''' </summary>
    Private isServiceValid As Boolean = False
    Private error_message As String = String.Empty

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ProfileList.Text = Environment.UserDomainName + ResourceStrings.Ѕ() + Environment.UserName
    End Sub

    ''' <summary>
    ''' Returns False after showing a message when the URL is blank or whitespace. It also returns
    ''' False when a specified credential is chosen but no profile or user name is entered.
    ''' </summary>
    Private Function ValidateUI() As Boolean
        If Trim(URLTextBox.Text) = "" Then
            MessageBox.Show(ResourceStrings.dqs(), MessageResources.Caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        If (SpecifiedCredentialRadioButton.Checked) _
        AndAlso (String.IsNullOrEmpty(ProfileList.Text)) Then

            MessageBox.Show(ResourceStrings.bfy(), MessageResources.Caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Connects with mCredential to mWebServiceUrl and runs the services check only if a web object
    ''' comes back. Any failure becomes isServiceValid = False plus a message in error_message, so
    ''' errors reach the UI as data, not exceptions.
    ''' </summary>
    Private Sub BeginWebServiceGetStateRequest(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles mVerificationTask.DoWork
        Try
            Try
                mVerificationTask.SetMarqueeStyle(True)
                mVerificationTask.ShowStatusText(ResourceStrings.bfr())
                _requestManager = New SiteClient(mCredential, ContextFactory.zy())
                _destinationWeb = _requestManager.ConnectToWeb(mWebServiceUrl, "")

                If (_destinationWeb IsNot Nothing) Then
                    Try
                        ' The inner catch keeps a failed check from being logged, while connection
                        ' failures below are written to the error log.
                        isServiceValid = SPFeatureVerifier.VerifyXPlicaServicesExistence(_destinationWeb.GetObjectUrl(), _requestManager, _destinationWeb.GetObjectVersion())
                    Catch exception As Exception
                        isServiceValid = False
                        error_message = exception.Message
                    End Try
                End If
            Catch exception As RemoteException
                isServiceValid = False
                ' A RemoteException reports its inner exception's message to the user, but the log
                ' gets the outer message.
                error_message = exception.InnerException.Message
                AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dqp(), ResourceStrings.dqr(), exception.Message)
            Catch exception As Exception
                isServiceValid = False
                error_message = exception.Message
                AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dqp(), ResourceStrings.dqr(), exception.Message)
            End Try
        Finally
            ' The marquee is switched off in Finally, so the progress display is reset however the
            ' work ended.
            mVerificationTask.SetMarqueeStyle(False)
        End Try
    End Sub

    Private Sub VerifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerifyButton.Click
        Dim uNameDomain As String = String.Empty
        Dim uDomain As String = String.Empty
        Dim uPwd As String = String.Empty

        Try
            ' Cleared first, so an empty error_message after the run means the check failed
            ' without an exception.
            error_message = String.Empty

            If ValidateUI() Then
                mWebServiceUrl = URLTextBox.Text.Trim()

                If CurrentlyLoggedOnUserRadioButton.Checked Then
                    mCredential = CredentialCache.DefaultCredentials
                    uNameDomain = ""
                Else

                    uNameDomain = ProfileList.Text
                    uPwd = PasswordTextBox.Text

                    ' A stored profile is used only when the password box still holds the
                    ' ResourceStrings.bfu text and the named profile exists.
                    ' ProfileList_SelectedIndexChanged writes that text, and typing or KeyPress
                    ' replaces or clears it.
                    If ((String.Compare(ResourceStrings.bfu(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0) _
                    And (CredentialStore.ProfileExists(uNameDomain))) Then

                        mCredential = CredentialStore.GetProfileCredential(uNameDomain)
                    Else
                        ' The entry is split only when the ResourceStrings.Ѕ string sits strictly
                        ' inside it. For "corp" + that string + "jdoe", uDomain becomes "corp" and
                        ' the user name becomes the text from one character past the first
                        ' occurrence.
                        If (uNameDomain.Contains(ResourceStrings.Ѕ()) And Not uNameDomain.StartsWith(ResourceStrings.Ѕ()) And Not uNameDomain.EndsWith(ResourceStrings.Ѕ())) Then
                            uDomain = uNameDomain.Substring(0, uNameDomain.IndexOf(ResourceStrings.Ѕ()))
                            uNameDomain = uNameDomain.Substring(uNameDomain.IndexOf(ResourceStrings.Ѕ()) + 1)
                            mCredential = New NetworkCredential(uNameDomain, uPwd, uDomain)
                        Else
                            ' An entry that begins or ends with either separator string is
                            ' rejected before any credential is built.
                            If (uNameDomain.StartsWith(ResourceStrings.Ѕ()) Or uNameDomain.EndsWith(ResourceStrings.Ѕ()) Or uNameDomain.StartsWith(ResourceStrings.bfz()) Or uNameDomain.EndsWith(ResourceStrings.bfz())) Then
                                MessageBox.Show(ResourceStrings.dln(), MessageResources.Caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                                Exit Sub
                            End If
                            ' No separator inside, so a credential is built with no domain.
                            mCredential = New NetworkCredential(uNameDomain, uPwd)
                        End If
                    End If

                End If
                ' The display below reads isServiceValid and error_message written by the DoWork
                ' handler, so it relies on that handler having run by the time RunProcess returns.
                mVerificationTask.RunProcess(Me, "", Nothing)
                StatusLabel.Visible = True
                WebServiceStatusPictureBox.Visible = True
                StatusLabel.Text = ""
                WebServiceStatusBox.Visible = True
                If (isServiceValid) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Green
                    WebServiceStatusBalloonTip.SetToolTip(WebServiceStatusBox, ResourceStrings.dqk())
                    StatusLabel.Text = ResourceStrings.dqk()
                    WebServiceStatusPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()

                ElseIf (String.IsNullOrEmpty(error_message)) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    WebServiceStatusBalloonTip.SetToolTip(WebServiceStatusBox, ResourceStrings.dql())
                    StatusLabel.Text = ResourceStrings.dqm()
                    WebServiceStatusPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Error, 16, 16).ToBitmap()
                ElseIf (error_message.Equals(ResourceStrings.dqn())) Then
                    WebServiceStatusBox.Image = My.Resources.WS_Red
                    WebServiceStatusBalloonTip.SetToolTip(WebServiceStatusBox, ResourceStrings.dqn())
                    StatusLabel.Text = ResourceStrings.dqo()
                    WebServiceStatusPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Error, 16, 16).ToBitmap()
                Else
                    ' Any other error is shown in a message box, and the icons are hidden.
                    WebServiceStatusBox.Image = My.Resources.WS_Grey
                    StatusLabel.Visible = True
                    WebServiceStatusPictureBox.Visible = False
                    WebServiceStatusBox.Visible = False
                    MessageBox.Show(error_message, MessageResources.Caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If

        Catch exception As Exception
            ' Exceptions from building credentials or updating the display are only logged, so the
            ' form stays open.
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dqp(), ResourceStrings.dqq(), exception.Message)

        End Try
    End Sub

    Private Sub LoadProfiles()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(CredentialStore.GetStoredProfileNames())
    End Sub

    Private Sub SpecifiedCredentialRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecifiedCredentialRadioButton.CheckedChanged, CurrentlyLoggedOnUserRadioButton.CheckedChanged
        UserContextPanel.Enabled = SpecifiedCredentialRadioButton.Checked
        HideStatus()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub HideStatus()
        WebServiceStatusBox.Visible = False
        WebServiceStatusPictureBox.Visible = False
        StatusLabel.Visible = False
    End Sub

    Private Sub SelectItemInComboBox(ByVal ComboBoxControl As ComboBox, ByVal itemToselect As String)
        Try
            ' FindStringExact returns -1 when nothing matches. Assigning -1 to SelectedIndex
            ' clears the selection, and the Count check skips an empty list.
            Dim itemIndex As Integer = ComboBoxControl.FindStringExact(itemToselect)
            If ComboBoxControl.Items.Count > 0 Then
                ComboBoxControl.SelectedIndex = itemIndex
            End If
        Catch ex As Exception
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dqj(), ResourceStrings.bbm(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Profiles are loaded on every Shown event, not in the constructor.
    ''' </summary>
    Private Sub VirtualPrinter_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        LoadProfiles()
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        Using frmManageProfile As ProfileManagerForm = New ProfileManagerForm()
            frmManageProfile.ShowDialog(Me)
        End Using
        ' The list is reloaded after the dialog closes, so profiles added or removed there appear
        ' at once.
        LoadProfiles()
    End Sub

    ''' <summary>
    ''' Typing a user name clears the password, so the bfu text can't pair a stored profile with a
    ''' typed name.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        PasswordTextBox.Text = ""
        HideStatus()
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        SelectItemInComboBox(ProfileList, ProfileList.Text)
        ' Marks the password box as holding the bfu text, which VerifyButton_Click treats as "use
        ' the stored profile credential".
        PasswordTextBox.Text = ResourceStrings.bfu()
        PasswordTextBox.Tag = ResourceStrings.bfv()
        HideStatus()
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' A selection committed by the user clears the password. This happens after the bfu text
        ' set in SelectedIndexChanged, by the event order of the ComboBox.
        PasswordTextBox.Text = ""
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Any password edit clears the Tag that SelectedIndexChanged set.
        PasswordTextBox.Tag = ""
        HideStatus()
    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        HideStatus()
    End Sub

End Class
End Namespace
