' A wizard page that collects a site address, an authentication mode and a credential profile,
' checks them by authenticating against the address, and writes the result into the task's source
' settings. Load fills the controls from the settings while validateOnLoad is False, so the
' radio-button handlers neither mark the page dirty nor clear stored URL lists. Validate builds an
' ICredentials from the chosen mode and profile, then starts statusUpdater, whose ProcessStart
' handler runs AuthenticateSite on the shared fields and leaves retVal and strErrormessage behind.
' Each address box's Tag holds the URL returned by the last successful authentication, and any
' edit resets it so the next Validate authenticates again. Save then persists the address, mode
' and profile, using values set during Validate, and hands retVal and the credential to the
' navigator and the parent form.
Imports System.ServiceModel
Imports TaskWizard
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace App.Scheduling
Public Class CredentialsWizardView
    Implements IWizardViewTransition

    ''' <summary>
    ''' StartProcess raises ProcessStart, which statusUpdater_ProcessStart dispatches on the process
    ''' name. The name ResourceStrings.Ж() loads site history into _sites, and any other name,
    ''' including the empty one Validate uses, runs AuthenticateSite. Validate reads strErrormessage
    ''' and retVal straight after StartProcess returns.
    ''' </summary>
    Private WithEvents statusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.MultipleThread)

    ''' <summary>
    ''' This is the address to authenticate. Validate sets it from the active tab, AuthenticateSite
    ''' trims it and replaces it with the URL that authentication returned, and Save writes it to
    ''' the settings.
    ''' </summary>
    Private strTextBoxValue As String
    ''' <summary>
    ''' Filled with site history by the Ж process, then searched by the PreviewKeyDown handlers to
    ''' complete a typed address.
    ''' </summary>
    Dim _sites As New List(Of String)
    ''' <summary>
    ''' Load holds this at False so that radio-button handlers fired by its own assignments skip
    ''' setting IsDirty and clearing the URL lists. Load's Finally sets it back to True.
    ''' </summary>
    Dim validateOnLoad As Boolean = True
    Dim ExceptionOccurs As Boolean = False
    ''' <summary>
    ''' AuthenticateSite resets this to empty on each run and sets it to the exception message on
    ''' failure, so an empty value after a run means success.
    ''' </summary>
    Dim strErrormessage As String = String.Empty
    Dim strProviderError As String = String.Empty
    ''' <summary>
    ''' Load reads this from the settings. Validate overwrites it, using LiveId for NtlmOrKerberos
    ''' and None otherwise, before it is passed to the request manager.
    ''' </summary>
    Dim currentStsProvider As StsProvider = StsProvider.None
    Dim authenticationModeSelectedByTheUser As SPAuthenticationMode = SPAuthenticationMode.None
    Dim isHealthServiceActive As Boolean
    Dim taskSettings As App2.TaskSettings2
    ''' <summary>
    ''' Taken from WizardBaseObject.ISNewTask. When True, Load checks the single-URL option and
    ''' Validate authenticates even if the page is not dirty.
    ''' </summary>
    Dim isNewTaskOrTaskEdit As Boolean

    Private context As ListingNamespace.IRequestManager
    ''' <summary>
    ''' Holds the result of the last authentication. AuthenticateSite disposes and clears it before
    ''' each attempt, so it is Nothing after a failed one. Web exposes it and Save hands it to the
    ''' navigator.
    ''' </summary>
    Private retVal As ImportResult
    ''' <summary>
    ''' Validate builds this, AuthenticateSite authenticates with it, and both Validate and Save
    ''' copy it to the parent form.
    ''' </summary>
    Private _credential As System.Net.ICredentials


    ''' <summary>
    ''' Load replaces the settings passed here with the navigator's Tasksettings. A height of 91 is
    ''' the collapsed panel height used while panelUsers is hidden; SelectedUsersRadioButton_Click
    ''' expands it to 186.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal settings As App2.TaskSettings2)
        MyBase.New(strName)

        Me.taskSettings = settings

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Me.pnlOneDrive.Height = 91
        Me.panelUsers.Visible = False


    End Sub

    ''' <summary>
    ''' Navigation follows the navigator's view names. Back needs a previous view, Next needs a next
    ''' view, and Finish is offered only when there is none, so exactly one of Next and Finish is
    ''' available.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Going back never runs Validate, so unauthenticated input can be left behind.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Puts the error-provider icon to the right of the control and also shows a modal message box
    ''' titled with the containing form's caption. The control must be on a form, since FindForm is
    ''' dereferenced.
    ''' </summary>
    Protected Sub ShowValidationError(ByVal control As Control, ByVal errorText As String)
        Me.FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, errorText)
        MessageBox.Show(errorText, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    ''' <summary>
    ''' An empty error text removes the icon for this control only, while ClearAllErrors removes
    ''' every icon on the provider.
    ''' </summary>
    Protected Sub ClearError(ByVal control As Control)
        Me.FormViewError.SetError(control, "")
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return Me.FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        Me.FormViewError.Clear()
    End Sub


#Region "ValidateAndSave"

    ''' <summary>
    ''' Loads the page from the task's source settings. Starting the Ж process fills _sites from
    ''' site history first.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            statusUpdater.StartProcess(Me, ResourceStrings.Ж(), "")

            validateOnLoad = False

            ' With no accept button, Enter in the address boxes does not press a wizard button.
            ' PasswordTextBox_KeyDown restores Next as the accept button.
            CType(Me.ParentForm, WizardForm).AcceptButton = Nothing

            Dim errorIcon As Icon = GetWarningIcon()

            Me.ProfileList.Text = My.User.Name

            Me.taskSettings = CType(Me.Navigator, App2.TaskWizardNavigator).Tasksettings

            Me.isNewTaskOrTaskEdit = CType(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask

            Me.currentStsProvider = Me.taskSettings.GetSourceSettings().GetStsProvider()
            isHealthServiceActive = False
            Me.authenticationModeSelectedByTheUser = Me.taskSettings.GetSourceSettings().GetAuthenticationMode()


            'Presetting user input default values for interactive 
            AuthenticationComboBox.SelectedIndex = Me.authenticationModeSelectedByTheUser

            ' Or evaluates both operands. The single-URL option is checked when a site URL is
            ' stored or when this is a new or edited task.
            Me.SingleUserRadioButton.Checked = Not String.IsNullOrEmpty(Me.taskSettings.GetSourceSettings().GetSiteUrl()) Or Me.isNewTaskOrTaskEdit

            Me.URLTextBox.Text = Me.taskSettings.GetSourceSettings().GetSiteUrl()
            Me.URLTextBox.Tag = ""
            Me.URLTextBox.Focus()

            ' Stored selected-user URLs take precedence. PerformClick runs the Click handler,
            ' which shows panelUsers and expands the panel, while CheckedChanged switches to tab 1
            ' without marking the page dirty.
            Me.SelectedUsersRadioButton.Checked = Me.taskSettings.GetSourceSettings().GetAcuUrlList().GetUrls().Count > 0

            If Not SelectedUsersRadioButton.Checked Then
                Me.AllUsersRadioButton.Checked = Not String.IsNullOrEmpty(Me.taskSettings.GetSourceSettings().GetAcuUrl())

            ElseIf SelectedUsersRadioButton.Checked Then

                Me.SelectedUsersRadioButton.PerformClick()

                Dim acuUrlIfAny As String

                For Each acuUrlIfAny In taskSettings.GetSourceSettings().GetAcuUrlList().GetUrls()
                    ' The stored URLs are joined by newlines, with no newline before the first
                    ' one. For example, URLs a and b give "a", a newline, then "b".
                    If Not String.IsNullOrEmpty(txtdestination.Text) Then
                        txtdestination.AppendText(Environment.NewLine)
                    End If
                    txtdestination.AppendText(acuUrlIfAny)
                Next

            End If

            ' Assigning Text raises TextChanged, which sets the Tag to Nothing and IsDirty to
            ' True. The Tag is then set to "", meaning no address has been authenticated yet.
            Me.ACUTextBox.Text = Me.taskSettings.GetSourceSettings().GetAcuUrl()
            Me.ACUTextBox.Tag = ""
            Me.ACUTextBox.Focus()

            ' The profile combo is refilled before a stored profile is selected in it.
            CredentialProfileList()

            ' In NtlmOrKerberos mode the user panel is disabled and shows the current Windows
            ' domain and user joined by ResourceStrings.Κ(). The password box gets the text from
            ' ResourceStrings.Д(), which Validate and Save read as "no new password typed".
            ' Setting that text raises TextChanged, which clears the Tag; the Tag is then set to
            ' ResourceStrings.Е().
            If Me.authenticationModeSelectedByTheUser = SPAuthenticationMode.NtlmOrKerberos Then
                Me.UserContextPanel.Enabled = False
                Me.ProfileList.Text = Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName
                Me.PasswordTextBox.Text = ResourceStrings.Д()
                Me.PasswordTextBox.Tag = ResourceStrings.Е()

            Else
                Me.UserContextPanel.Enabled = True

                If Me.taskSettings.GetSourceSettings().IsCurrentUser() Then
                    Me.ProfileList.Text = Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName
                    Me.PasswordTextBox.Text = ResourceStrings.Д()
                    Me.PasswordTextBox.Tag = ResourceStrings.Е()
                ElseIf Contracts.AccountValidator.ProfileExists(Me.taskSettings.GetSourceSettings().GetProfileName()) Then
                    SelectCredentialList(Me.ProfileList, Me.taskSettings.GetSourceSettings().GetProfileName())
                    Me.PasswordTextBox.Text = ResourceStrings.Д()
                    Me.PasswordTextBox.Tag = ResourceStrings.Е()
                Else
                    Me.ProfileList.Text = Me.taskSettings.GetSourceSettings().GetProfileName()
                    Me.PasswordTextBox.Focus()
                End If
            End If


        Catch putilityException As Exception
            ' The exception is logged and swallowed. Finally still restores validateOnLoad and
            ' calls the base Load, so the page opens even when the settings could not be read.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.ees(), putilityException.Message)
        Finally
            validateOnLoad = True
            MyBase.Load()
        End Try
    End Sub


#Region " Data Validation "
    ''' <summary>
    ''' Returns False at the first failed check, after showing its message. Otherwise it builds the
    ''' credential, authenticates when needed and reports whether the active tab now holds an
    ''' authenticated URL.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        If MyBase.Validate() = False Then

            Return False

        End If

        If Not String.IsNullOrEmpty(Me.URLTextBox.Text) Then

            Me.URLTextBox.Text = (Me.URLTextBox.Text)

        End If

        ' Tab 0 is the single-URL tab and tab 1 the other. With the selected-users option,
        ' CommitAcuUrl writes txtdestination into the settings before the count check, so the
        ' settings change even when Validate returns False.
        If Me.TabControl.SelectedIndex = 0 Then

            If ((Trim(Me.URLTextBox.Text) = "" And Trim(Me.URLTextBox.Text) = "")) Then

                ShowValidationError(Me.URLTextBox, ResourceStrings.ªђ())
                Return False

            End If

        Else

            If ((Trim(Me.ACUTextBox.Text) = "" And Trim(Me.ACUTextBox.Text) = "")) Then

                ShowValidationError(Me.ACUTextBox, ResourceStrings.ªѓ())
                Return False

            End If

            If SelectedUsersRadioButton.Checked Then

                CommitAcuUrl()

                If taskSettings.GetSourceSettings().GetAcuUrlList().GetUrls().Count = 0 Then
                    ShowValidationError(txtdestination, ResourceStrings.ªє())
                    Return False
                End If
            End If

        End If


        Cursor.Current = Cursors.WaitCursor
        strUser = ""


        ' The combo index is cast to the mode. NtlmOrKerberos uses the process's default
        ' credentials with provider LiveId and leaves strUser empty.
        Me.authenticationModeSelectedByTheUser = Me.AuthenticationComboBox.SelectedIndex

        If Me.authenticationModeSelectedByTheUser = SPAuthenticationMode.NtlmOrKerberos Then

            Me.currentStsProvider = StsProvider.LiveId

            _credential = System.Net.CredentialCache.DefaultCredentials



            strUser = ""

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), ResourceStrings.fxt(), My.User.Name)

        Else

            Me.currentStsProvider = StsProvider.None

            ' strUser is the trimmed profile text, and an empty name is rejected with focus moved
            ' to the combo.
            strUser = Trim(Me.ProfileList.Text.Trim)

            Me.currentStsProvider = StsProvider.None

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), ResourceStrings.fxu(), Me.ProfileList.Text)

            If String.IsNullOrEmpty(strUser) Then
                ShowValidationError(Me.ProfileList, ResourceStrings.fkn())
                If Me.ProfileList.CanFocus Then
                    Me.ProfileList.Focus()
                End If
                Return False
            End If

            ' A name that begins or ends with either separator string, ResourceStrings.Κ() or
            ' ResourceStrings.fko(), is rejected. This covers, for instance, a name with an empty
            ' domain part.
            If ((strUser.Trim.StartsWith(ResourceStrings.Κ()) Or strUser.Trim.EndsWith(ResourceStrings.Κ()) Or strUser.Trim.StartsWith(ResourceStrings.fko()) Or strUser.Trim.EndsWith(ResourceStrings.fko()))) Then
                ShowValidationError(Me.ProfileList, ResourceStrings.fmh())
                Return False
            End If

            ' The credential comes from one of three sources. The current account with the Д text
            ' unchanged uses DefaultNetworkCredentials. Another name with the Д text unchanged
            ' uses the stored profile's credential looked up by name. A typed password is combined
            ' with the user and domain that SplitUserName derives from the profile text.
            If String.Equals(Me.ProfileList.Text, Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ResourceStrings.Д(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then

                _credential = System.Net.CredentialCache.DefaultNetworkCredentials

            Else
                If String.Compare(ResourceStrings.Д(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then

                    strPassword = Me.PasswordTextBox.Text

                    _credential = Contracts.AccountValidator.GetCredential(strUser)
                Else
                    strPassword = Me.PasswordTextBox.Text
                    Contracts.AppPaths.SplitUserName(Me.ProfileList.Text, strUser, strDomainName)

                    _credential = New System.Net.NetworkCredential(strUser, strPassword, strDomainName)
                End If
            End If

        End If

        ClearError(Me.ProfileList)

        ' A non-empty Tag means this tab's address was already authenticated and nothing has
        ' changed since, so True is returned without contacting the site. The edit handlers reset
        ' the Tag.
        If Me.TabControl.SelectedIndex = 0 Then
            If Me.URLTextBox.Tag <> "" Then
                Return True
            End If
        Else
            If Me.ACUTextBox.Tag <> "" Then
                Return True
            End If
        End If

        Dim isAcuUrl As Boolean

        isAcuUrl = False

        If Me.TabControl.SelectedIndex = 1 Then
            isAcuUrl = True
            strTextBoxValue = Me.ACUTextBox.Text
        Else
            strTextBoxValue = Me.URLTextBox.Text

        End If

        ' Starting a process with an empty name routes to AuthenticateSite. On success the active
        ' tab's Tag takes the returned URL and the other tab's Tag is emptied, so only one tab
        ' counts as authenticated. On failure the Tag is cleared, the message is shown and it is
        ' logged. The ElseIf branch does the same for an existing task whose page was edited.
        If Me.isNewTaskOrTaskEdit Then

            statusUpdater.StartProcess(Me, "", Nothing)

            If strErrormessage = String.Empty Then
                If isAcuUrl = True Then
                    Me.ACUTextBox.Tag = retVal.GetUrl()
                    Me.URLTextBox.Tag = String.Empty
                Else
                    Me.URLTextBox.Tag = retVal.GetUrl()
                    Me.ACUTextBox.Tag = String.Empty
                End If
            Else

                If isAcuUrl Then
                    Me.ACUTextBox.Tag = ""
                    ShowValidationError(Me.ACUTextBox, strErrormessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), Me.ACUTextBox.Text, strErrormessage)
                Else
                    Me.URLTextBox.Tag = ""
                    ShowValidationError(Me.URLTextBox, strErrormessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), Me.URLTextBox.Text, strErrormessage)
                End If
            End If


        ElseIf Me.IsDirty Then

            statusUpdater.StartProcess(Me, "", Nothing)

            If strErrormessage = String.Empty Then

                If isAcuUrl = True Then
                    Me.ACUTextBox.Tag = retVal.GetUrl()
                    Me.URLTextBox.Tag = String.Empty

                Else
                    Me.URLTextBox.Tag = retVal.GetUrl()
                    Me.ACUTextBox.Tag = String.Empty
                End If
            Else

                If isAcuUrl = True Then
                    Me.ACUTextBox.Tag = ""
                    ShowValidationError(Me.ACUTextBox, strErrormessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), Me.ACUTextBox.Text, strErrormessage)
                Else
                    Me.URLTextBox.Tag = ""
                    ShowValidationError(Me.URLTextBox, strErrormessage)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªѕ(), ResourceStrings.fxs(), Me.URLTextBox.Text, strErrormessage)

                End If
            End If
        End If

        ' The credential reaches the parent form whether or not authentication succeeded.
        CType(Me.ParentForm, WizardForm).Credential = _credential

        Cursor.Current = Cursors.Default


        If Me.URLTextBox.Tag <> "" Then

            ClearError(Me.URLTextBox)
            ClearError(Me.ProfileList)


        ElseIf Me.ACUTextBox.Tag <> "" Then

            ClearError(Me.ACUTextBox)
            ClearError(Me.ProfileList)

        End If

        ' Or evaluates both sides. For example, for an existing task with IsDirty False and an
        ' empty Tag, no authentication runs and the result is still True.
        Return If(Me.TabControl.SelectedIndex = 0, Me.URLTextBox.Tag <> "", Me.ACUTextBox.Tag <> "") Or (Not isNewTaskOrTaskEdit And Not IsDirty)

    End Function

    ''' <summary>
    ''' Rebuilds the stored list from the lines of txtdestination, skipping empty lines and lines
    ''' already added. For example, the lines "a", "", "a", "b" store a and b.
    ''' </summary>
    Private Sub CommitAcuUrl()
        If SelectedUsersRadioButton.Checked Then
            taskSettings.GetSourceSettings().GetAcuUrlList().ClearAcuUrls()

            For Each url As String In txtdestination.Lines

                If (Not String.IsNullOrEmpty(url)) And (Not taskSettings.GetSourceSettings().GetAcuUrlList().GetUrls().Contains(url)) Then
                    taskSettings.GetSourceSettings().GetAcuUrlList().Add(url)
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Validate sets these and the read-only properties below expose them. Save reuses strPassword
    ''' when the password box still holds the Д text.
    ''' </summary>
    Private strUser As String
    Private strPassword As String
    Private strDomainName As String

    ''' <summary>
    ''' Writes the active tab's address, which was set during Validate. The single-URL tab also
    ''' clears the other URL. With the selected-users option the list is rebuilt from
    ''' txtdestination, skipping empty lines but, unlike CommitAcuUrl, keeping duplicates.
    ''' </summary>
    Public Overrides Sub Save()

        If Me.TabControl.SelectedIndex = 0 Then

            Me.taskSettings.GetSourceSettings().SetSiteUrl(strTextBoxValue)
            Me.taskSettings.GetSourceSettings().SetAcuUrl(String.Empty)
        Else
            Me.taskSettings.GetSourceSettings().SetAcuUrl(strTextBoxValue)

            If Me.SelectedUsersRadioButton.Checked Then
                Dim acuUrls() As String

                Me.taskSettings.GetSourceSettings().GetAcuUrlList().ClearAcuUrls()
                acuUrls = txtdestination.Lines

                Dim strAcuUrl As String
                For Each strAcuUrl In acuUrls
                    If Not String.IsNullOrEmpty(strAcuUrl) Then
                        Me.taskSettings.GetSourceSettings().GetAcuUrlList().Add(strAcuUrl)
                    End If
                Next
            End If
        End If

        Me.taskSettings.GetSourceSettings().SetAuthenticationMode(Me.AuthenticationComboBox.SelectedIndex)


        ' Index 3 is the mode that disables the user panel in
        ' AuthenticationComboBox_SelectedIndexChanged. Here it saves the current Windows account
        ' as the profile name, turns stored profiles off and records isHealthServiceActive.
        If Me.AuthenticationComboBox.SelectedIndex = 3 Then

            Me.taskSettings.GetSourceSettings().SetStsProvider(StsProvider.LiveId)
            Me.taskSettings.GetSourceSettings().SetCurrentUser(False)
            Me.taskSettings.GetSourceSettings().SetProfileName(String.Empty)
            Me.taskSettings.GetSourceSettings().SetUseStoredProfile(False)
            Me.taskSettings.GetSourceSettings().SetProfileName(Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName)

            Me.taskSettings.GetSourceSettings().SetHealthServiceActive(isHealthServiceActive)

        Else

            Me.taskSettings.GetSourceSettings().SetStsProvider(StsProvider.None)
            Me.taskSettings.GetSourceSettings().SetHealthServiceActive(False)

            ' This is the same current-account test as in Validate. It records the current user
            ' without a stored profile.
            If String.Equals(Me.ProfileList.Text, Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(ResourceStrings.Д(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then

                Me.taskSettings.GetSourceSettings().SetCurrentUser(True)
                Me.taskSettings.GetSourceSettings().SetProfileName(Environment.UserDomainName + ResourceStrings.Κ() + Environment.UserName)
                Me.taskSettings.GetSourceSettings().SetUseStoredProfile(False)

            Else

                Me.taskSettings.GetSourceSettings().SetCurrentUser(False)
                Me.taskSettings.GetSourceSettings().SetProfileName(Me.ProfileList.Text)

                Dim strProfName As String
                Dim strProfPwd As String

                strProfName = Me.ProfileList.Text
                strProfPwd = PasswordTextBox.Text

                ' With the Д text unchanged, the password is strPassword from Validate. An
                ' existing profile is updated only when a new password was typed, and a missing
                ' profile is added.
                If String.Compare(ResourceStrings.Д(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then

                    strProfPwd = strPassword

                Else
                    strProfPwd = PasswordTextBox.Text
                End If

                If Contracts.AccountValidator.ProfileExists(strProfName) Then
                    If String.Compare(ResourceStrings.Д(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        Contracts.AccountValidator.UpdateProfile(strProfName, strProfPwd)
                    End If
                Else
                    Contracts.AccountValidator.AddProfile(strProfName, strProfPwd)
                End If

                Me.taskSettings.GetSourceSettings().SetUseStoredProfile(True)

                ' If the profile still does not exist after being added, and it is the default
                ' profile with nothing stored for it, the case is logged.
                If Not Contracts.AccountValidator.ProfileExists(strProfName) Then

                    If String.Equals(Contracts.AccountValidator.GetDefaultProfileName(), strProfName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not Contracts.AccountValidator.IsDefaultProfileStored() Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªё(), ResourceStrings.fxq(), ResourceStrings.fxr())
                    End If
                End If

                ' Refilling the combo makes a newly added profile selectable.
                CredentialProfileList()

            End If


        End If

        ' The navigator must implement MappingWizard.ILocalizable, because the authentication
        ' result is handed over through that cast. The navigator is marked dirty after the base
        ' Save.
        CType(Me.Navigator, MappingWizard.ILocalizable).Web = retVal

        CType(Me.ParentForm, WizardForm).Credential = _credential

        MyBase.Save()

        Me.Navigator.IsDirty = True
    End Sub
#End Region

#Region "ControlEventHandler"

    ''' <summary>
    ''' Any credential edit clears both Tags, so the next Validate authenticates again. Setting
    ''' IsDirty makes the re-check run for existing tasks too.
    ''' </summary>
    Private Sub ProfileTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.TextChanged
        ClearAllErrors()
        Me.URLTextBox.Tag = Nothing
        Me.ACUTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ClearAllErrors()
        Me.URLTextBox.Tag = Nothing
        Me.ACUTextBox.Tag = Nothing
        Me.IsDirty = True
        ' Typing replaces the Е marker that Load and the profile handlers put in the Tag.
        Me.PasswordTextBox.Tag = ""

    End Sub

    ''' <summary>
    ''' Editing an address invalidates only its own tab's Tag.
    ''' </summary>
    Private Sub URLTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        ClearAllErrors()
        Me.URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub ACUTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ACUTextBox.TextChanged
        ClearAllErrors()
        Me.ACUTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' The radio buttons drive the tab: the single-URL option selects tab 0, and the other two
    ''' options select tab 1. They mark the page dirty only after Load has finished.
    ''' </summary>
    Private Sub SingleUserRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SingleUserRadioButton.CheckedChanged

        Me.TabControl.SelectedIndex = 0

        If Me.validateOnLoad Then
            Me.IsDirty = True
        End If

    End Sub

    Private Sub AllUsersRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllUsersRadioButton.CheckedChanged

        Me.TabControl.SelectedIndex = 1

        If Me.validateOnLoad Then
            Me.IsDirty = True
        End If

    End Sub

    Private Sub SelectedUsersRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedUsersRadioButton.CheckedChanged

        Me.TabControl.SelectedIndex = 1

        If Me.validateOnLoad Then
            Me.IsDirty = True
        End If

    End Sub

    Private Sub URLTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles URLTextBox.KeyDown

    End Sub

    ''' <summary>
    ''' On Enter or Tab, text that does not start with Б is matched case-insensitively, through
    ''' ToUpper, against the history entries. The first entry containing it decides the prefix: В if
    ''' that entry contains В, otherwise Г. Only the typed text is prefixed, not replaced by the
    ''' entry. Empty text matches the first entry. The caret moves to the end, and the Text change
    ''' resets the Tag.
    ''' </summary>
    Private Sub URLTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles URLTextBox.PreviewKeyDown

        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Tab Then
            If Not URLTextBox.Text.StartsWith(ResourceStrings.Б()) Then
                Dim url = URLTextBox.Text

                Dim sitePath As String = Array.Find(_sites.ToArray, Function(x) x.ToUpper().Contains(url.ToUpper()))

                If Not String.IsNullOrEmpty(sitePath) Then

                    If sitePath.Contains(ResourceStrings.В()) Then
                        URLTextBox.Text = ResourceStrings.В() & url
                    Else
                        URLTextBox.Text = ResourceStrings.Г() & url

                    End If
                    URLTextBox.SelectionStart = URLTextBox.Text.Length
                    URLTextBox.SelectionLength = 0

                End If
            End If
        End If

    End Sub

    Private Sub ACUTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACUTextBox.KeyDown

        If e.KeyCode = Keys.Return And e.KeyCode = Keys.Tab Then
            If Not ACUTextBox.Text.StartsWith(ResourceStrings.Б()) Then
                Dim url = ACUTextBox.Text

                Dim siteName As String = Array.Find(_sites.ToArray, Function(x) x.ToUpper.Contains(url.ToUpper()))


                If Not String.IsNullOrEmpty(siteName) Then

                    If siteName.Contains(ResourceStrings.В()) Then
                        ACUTextBox.Text = ResourceStrings.В() & url
                    Else
                        ACUTextBox.Text = ResourceStrings.Г() & url
                    End If

                    ACUTextBox.SelectionStart = URLTextBox.Text.Length
                    ACUTextBox.SelectionLength = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' After the profile dialog closes, the combo is reloaded and reselects either the dialog's
    ''' user name on OK or the previous text. The page is then marked dirty.
    ''' </summary>
    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click

        Dim selectedProfile As String
        Dim profileManagerrDialog As New ActivityDialogs.ProfileDialog

        If profileManagerrDialog.ShowDialog(Me) = DialogResult.OK Then
            selectedProfile = profileManagerrDialog.UserName
        Else
            selectedProfile = Me.ProfileList.Text
        End If

        CredentialProfileList()
        SelectCredentialList(Me.ProfileList, selectedProfile)

        ClearAllErrors()

        IsDirty = True

    End Sub


    ''' <summary>
    ''' Typing a profile name empties the password, so a typed name needs a newly entered password.
    ''' It also invalidates both Tags.
    ''' </summary>
    Private Sub ContextComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        Me.PasswordTextBox.Text = ""

        Me.URLTextBox.Tag = Nothing
        Me.ACUTextBox.Tag = Nothing
    End Sub


    ''' <summary>
    ''' Choosing an existing profile puts the Д text in the password box, so Validate takes that
    ''' profile's stored credential. Any selection invalidates both Tags.
    ''' </summary>
    Private Sub ServiceUrlsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged

        If Contracts.AccountValidator.ProfileExists(Me.ProfileList.Text) Then
            SelectCredentialList(Me.ProfileList, Me.ProfileList.Text)

            Me.PasswordTextBox.Text = ResourceStrings.Д()

            Me.PasswordTextBox.Tag = ResourceStrings.Е()

        End If

        Me.URLTextBox.Tag = Nothing
        Me.ACUTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub ContextTitleComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.IsDirty = True

    End Sub

    Private Sub ContextComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        Me.PasswordTextBox.Text = ""

    End Sub

    Private Sub LinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(ResourceStrings.fxh(), ResourceStrings.fxi() & System.Windows.Forms.Application.StartupPath & ResourceStrings.fxj())

    End Sub

    ''' <summary>
    ''' Changing the mode forces re-authentication by emptying both Tags. Index 3 disables the user
    ''' panel.
    ''' </summary>
    Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        ClearAllErrors()
        Me.URLTextBox.Tag = String.Empty
        Me.ACUTextBox.Tag = String.Empty
        Me.IsDirty = True


        If Me.AuthenticationComboBox.SelectedIndex = 3 Then
            Me.UserContextPanel.Enabled = False
        Else
            Me.UserContextPanel.Enabled = True
        End If
    End Sub

    Private Sub UseStoredCredentialCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.ClearAllErrors()

        Me.URLTextBox.Tag = Nothing
        Me.ACUTextBox.Tag = Nothing

        Me.IsDirty = True
    End Sub

    Private Sub ACUTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles ACUTextBox.PreviewKeyDown

        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Tab Then
            If Not ACUTextBox.Text.StartsWith(ResourceStrings.Б()) Then
                Dim url = ACUTextBox.Text

                Dim sitePath As String = Array.Find(_sites.ToArray, Function(x) x.ToUpper().Contains(url.ToUpper()))

                If Not String.IsNullOrEmpty(sitePath) Then

                    If sitePath.Contains(ResourceStrings.В()) Then
                        ACUTextBox.Text = ResourceStrings.В() & url
                    Else
                        ACUTextBox.Text = ResourceStrings.Г() & url
                    End If

                    ACUTextBox.SelectionStart = ACUTextBox.Text.Length
                    ACUTextBox.SelectionLength = 0
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Any key in the profile combo closes its drop-down list.
    ''' </summary>
    Private Sub ProfileList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ProfileList.KeyDown
        Me.ProfileList.DroppedDown = False
    End Sub

#End Region

#Region "Custom Methods"

    ''' <summary>
    ''' Releases the icon handle that GetHicon creates.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Scales the system Information icon into a bitmap of the small-icon size and converts it to
    ''' an icon. The icon is cloned so that the returned object does not depend on the handle, which
    ''' is then destroyed.
    ''' </summary>
    Private Function GetWarningIcon() As Icon

        Dim iconSize As System.Drawing.Size = System.Windows.Forms.SystemInformation.SmallIconSize
        Using iconImage As New Bitmap(iconSize.Width, iconSize.Height)

            Using iconGraphics As Graphics = Graphics.FromImage(iconImage)

                iconGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                Using sourceImage As Bitmap = System.Drawing.SystemIcons.Information.ToBitmap
                    iconGraphics.DrawImage(sourceImage, New Rectangle(Point.Empty, iconSize))
                End Using
            End Using
            Dim hIcon As IntPtr = iconImage.GetHicon
            Try
                Using handleIcon As Icon = System.Drawing.Icon.FromHandle(hIcon)
                    Return CType(handleIcon.Clone(), Icon)
                End Using
            Finally
                Try
                    DestroyIcon(hIcon)
                Catch ex As DllNotFoundException
                    ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
                Catch ex As EntryPointNotFoundException
                End Try
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Authentication exceptions are swallowed here, because AuthenticateSite already records
    ''' failures in strErrormessage.
    ''' </summary>
    Private Sub statusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles statusUpdater.ProcessStart

        statusUpdater.MarqueeStyle = True

        If e.ProcessName = ResourceStrings.Ж() Then

            _sites = Contracts.SiteHistory.LoadSites(statusUpdater)

        Else

            Try

                AuthenticateSite()

            Catch exc As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the previous error and result, then builds a request manager from the credential,
    ''' proxy, mode, provider and owner form, with proxy use turned off. On success strTextBoxValue
    ''' becomes the returned URL. On failure retVal stays Nothing and strErrormessage holds the
    ''' message. The marquee is switched off in Finally in either case.
    ''' </summary>
    Private Sub AuthenticateSite()
        statusUpdater.MarqueeStyle = True
        Try

            Try

                strErrormessage = String.Empty
                strProviderError = String.Empty

                Me.statusUpdater.CanCancel = True

                Me.statusUpdater.OnProcessStatusUpdate(ResourceStrings.Т())

                If Not Me.retVal Is Nothing Then

                    Me.retVal.Dispose()
                    Me.retVal = Nothing

                End If

                If Me.currentStsProvider = StsProvider.LiveId Then

                    ' The Live session is reset before each attempt made with provider LiveId.
                    ActivityDialogs.HelpDialog.ResetLiveSession()

                End If

                strTextBoxValue = strTextBoxValue.Trim()

                context = New ListingNamespace.IRequestManager(_credential, MappingWizard.ProxyProvider.GetProxy(), Me.authenticationModeSelectedByTheUser, Me.currentStsProvider, Me.FindForm)

                context.IgnoreProxy(True)

                Me.retVal = context.Authenticate(strTextBoxValue, "", Nothing)

                strTextBoxValue = Me.retVal.GetUrl()

            Catch authenticationException As WebRequestException

                strErrormessage = authenticationException.Message

            Catch putilityException As Exception

                strErrormessage = putilityException.Message

            End Try

        Finally
            statusUpdater.MarqueeStyle = False
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the combo items with the stored profile names.
    ''' </summary>
    Private Sub CredentialProfileList()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(Contracts.AccountValidator.GetProfileNames(False))
    End Sub

    ''' <summary>
    ''' FindStringExact ignores case and returns -1 when no item matches, which clears the
    ''' selection. The index is set only when the list has items, and any exception is logged.
    ''' </summary>
    Private Sub SelectCredentialList(ByVal ProfileComboBox As ComboBox, ByVal selectedProfile As String)

        Try
            Dim selectedIndex As Integer
            selectedIndex = ProfileComboBox.FindStringExact(selectedProfile)

            If ProfileComboBox.Items.Count > 0 Then
                ProfileComboBox.SelectedIndex = selectedIndex
            End If
        Catch putilityException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.З(), ResourceStrings.И(), putilityException.Message)
        End Try

    End Sub


    Private Sub CheckAuthenticationMode()

        isHealthServiceActive = False

        If Me.currentStsProvider = StsProvider.LiveId Then

            If Not Me.retVal Is Nothing Then

                Try
                    Dim url As String = String.Format(ResourceStrings.fxk(), Contracts.AppPaths.GetNamedPipeAddress())

                    Using pipefactory As ChannelFactory(Of MappingWizard.ISiteHealthService) = New ChannelFactory(Of MappingWizard.ISiteHealthService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(url))

                        Dim client As MappingWizard.ISiteHealthService = pipefactory.CreateChannel()

                        If (client.IsActive(retVal.GetUrl())) Then
                            isHealthServiceActive = True
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fkm(), ResourceStrings.fxl(), retVal.GetUrl(), ResourceStrings.fxm())
                        End If
                    End Using
                Catch ex As Exception
                    isHealthServiceActive = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fkm(), ResourceStrings.fxl(), ex.Message)


                End Try
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' These hold values from the last Validate and are empty before it runs. UserName is empty in
    ''' NtlmOrKerberos mode.
    ''' </summary>
    Public ReadOnly Property UserName() As String
        Get
            Return strUser
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            Return strDomainName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return strPassword
        End Get
    End Property

    Public ReadOnly Property Web() As ImportResult
        Get
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Shows the user list panel and expands its container to 186. The other two options collapse
    ''' it back to 91.
    ''' </summary>
    Private Sub SelectedUsersRadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedUsersRadioButton.Click
        Me.panelUsers.Visible = True
        Me.pnlOneDrive.Height = 186
        Me.ACUTextBox.Focus()
    End Sub

    Private Sub AllUsersRadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllUsersRadioButton.Click
        Me.panelUsers.Visible = False
        Me.pnlOneDrive.Height = 91

        ' After Load, choosing this option drops any stored selected-user URLs and marks the page
        ' dirty even if clearing fails.
        If Me.validateOnLoad Then
            Try
                Me.taskSettings.GetSourceSettings().GetAcuUrlList().ClearAcuUrls()
                ClearError(Me.txtdestination)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªэ(), ResourceStrings.ªя(), ex.Message)
            Finally
                Me.IsDirty = True
            End Try
        End If

        Me.ACUTextBox.Focus()
    End Sub

    Private Sub SingleUserRadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SingleUserRadioButton.Click
        Me.panelUsers.Visible = False
        Me.pnlOneDrive.Height = 91

        ' This also clears the other stored URL. The settings are checked for Nothing before use.
        If Me.validateOnLoad Then
            Try
                If Me.taskSettings IsNot Nothing Then
                    Me.taskSettings.GetSourceSettings().GetAcuUrlList().ClearAcuUrls()
                    Me.taskSettings.GetSourceSettings().SetAcuUrl(String.Empty)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ªэ(), ResourceStrings.ªю(), ex.Message)
            Finally
                Me.IsDirty = True
            End Try
        End If

        Me.ACUTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Editing the user list marks the page dirty but keeps the Tags, so the address is not
    ''' re-authenticated.
    ''' </summary>
    Private Sub txtdestination_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtdestination.TextChanged
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' A keystroke in the password box restores Next as the accept button that Load removed, so
    ''' Enter moves on.
    ''' </summary>
    Private Sub PasswordTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PasswordTextBox.KeyDown
        CType(Me.ParentForm, WizardForm).AcceptButton = CType(Me.ParentForm, WizardForm).NextButton
    End Sub

    ''' <summary>
    ''' For every process other than the Ж site-history load, e.Cancel is set to False. The Ж
    ''' process's arguments are left untouched.
    ''' </summary>
    Private Sub statusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles statusUpdater.ProcessCancel
        If e.ProcessName <> ResourceStrings.Ж() Then
            e.Cancel = False
        End If
    End Sub

End Class
End Namespace
