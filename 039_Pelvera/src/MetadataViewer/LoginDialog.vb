' Collects source and destination sign-in details for a SharePoint operation, each side being
' either the current Windows user, a saved credential profile, or a typed account name with a
' password. The caller passes the two STS providers to the constructor, can preset profile names,
' modes, banner and URLs, then shows the dialog modally and reads the credentials back. Each
' password box's Tag marks whether its text is a placeholder standing for stored or current-user
' credentials rather than a typed password. The TextChanged handlers blank that Tag whenever the
' text changes, so every block that sets the placeholder writes Text first and Tag second.
Imports ExportWizard
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataViewer
Public Class LoginDialog
    ''' <summary>
    ''' Both providers default to user name and password until the constructor replaces them; only
    ''' Windowsintegrated changes what the Shown handler does.
    ''' </summary>
    Dim _sourceProvider As StsProvider = StsProvider.Usernamepassword
    Dim _destinationProvider As StsProvider = StsProvider.Usernamepassword

    ''' <summary>
    ''' True only when the combo holds the name composed from the process's domain, the domain
    ''' separator and the user name (compared case-insensitively) and the password box still carries
    ''' the current-user tag. The tag alone is not enough, because a saved profile selected from the
    ''' list carries the same tag.
    ''' </summary>
    Public Property IsSourceCurrentUser() As Boolean
        Get
            Dim currentUser As String = Environment.UserDomainName & Strings2.GetDomainSeparator() & Environment.UserName
            If String.Compare(currentUser, SourceProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso String.Compare(CStr(SourcePasswordBox.Tag), Strings2.GetCurrentUserTag(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Text is set before Tag because the TextChanged handler blanks the Tag; reversing the
            ' two would leave the Tag empty. Setting False only empties the box, and that change
            ' clears the Tag through the same handler.
            If value Then
                SourcePasswordBox.Text = Strings2.GetHiddenPasswordText()
                SourcePasswordBox.Tag = Strings2.GetCurrentUserTag()
            Else
                SourcePasswordBox.Text = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as the source side: matching name plus current-user tag; either one missing gives
    ''' False.
    ''' </summary>
    Public Property IsDestinationCurrentUser() As Boolean
        Get
            Dim currentUser As String = Environment.UserDomainName & Strings2.GetDomainSeparator() & Environment.UserName
            If String.Compare(currentUser, DestinationProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 AndAlso String.Compare(CStr(DestinationPasswordBox.Tag), Strings2.GetCurrentUserTag(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return True
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                DestinationPasswordBox.Text = Strings2.GetHiddenPasswordText()
                DestinationPasswordBox.Tag = Strings2.GetCurrentUserTag()
            Else
                DestinationPasswordBox.Text = String.Empty
            End If
        End Set
    End Property

    Public Property SourceProfileName() As String
        Get
            Return SourceProfileCombo.Text
        End Get
        Set(ByVal value As String)
            SourceProfileCombo.Text = value
        End Set
    End Property

    Public Property DestinationProfileName() As String
        Get
            Return DestinationProfileCombo.Text
        End Get
        Set(ByVal value As String)
            DestinationProfileCombo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Picks credentials in order: the process's default credentials for the current user; the
    ''' stored credential for a tagged profile; a NetworkCredential from the profile's looked-up
    ''' user name and domain plus the typed password; and, if the lookup fails, a logged error and
    ''' the default credentials again.
    ''' </summary>
    Public ReadOnly Property SourceCredentials() As System.Net.ICredentials
        Get
            If IsSourceCurrentUser Then
                Return System.Net.CredentialCache.DefaultCredentials
            End If
            Dim domain As String = String.Empty
            Dim password As String
            Dim userName As String = String.Empty
            password = SourcePasswordBox.Text
            ' A tag without a matching current-user name means a saved profile was picked from the
            ' list, so the box text is only a placeholder and the real secret comes from the
            ' credential store.
            If String.Compare(CStr(SourcePasswordBox.Tag), Strings2.GetCurrentUserTag(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return AppHost.CredentialStore.CreateCredentials(SourceProfileCombo.Text)
            End If
            ' ByRef outputs: userName and domain stay empty unless the lookup succeeds for this
            ' profile name.
            If AppHost.AccountSettingsStore.TryGetUserNameAndDomain(SourceProfileCombo.Text, userName, domain) Then
                Return New System.Net.NetworkCredential(userName, password, domain)
            End If
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetFormName(), Strings2.GetLogCategory(), Strings2.GetCredentialErrorMessage())
            Return System.Net.CredentialCache.DefaultCredentials
        End Get
    End Property

    ''' <summary>
    ''' Mirrors SourceCredentials for the destination controls, with the same four-step fallback
    ''' order.
    ''' </summary>
    Public ReadOnly Property DestinationCredentials() As System.Net.ICredentials
        Get
            If IsDestinationCurrentUser Then
                Return System.Net.CredentialCache.DefaultCredentials
            End If
            Dim domain As String = String.Empty
            Dim password As String
            Dim userName As String = String.Empty
            password = DestinationPasswordBox.Text
            If String.Compare(CStr(DestinationPasswordBox.Tag), Strings2.GetCurrentUserTag(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return AppHost.CredentialStore.CreateCredentials(DestinationProfileCombo.Text)
            End If
            If AppHost.AccountSettingsStore.TryGetUserNameAndDomain(DestinationProfileCombo.Text, userName, domain) Then
                Return New System.Net.NetworkCredential(userName, password, domain)
            End If
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetFormName(), Strings2.GetLogCategory(), Strings2.GetCredentialErrorMessage())
            Return System.Net.CredentialCache.DefaultCredentials
        End Get
    End Property

    ''' <summary>
    ''' A blank, whitespace-only or Nothing value restores the default title and banner; otherwise
    ''' the value is prefixed into the window title and inserted into the banner format string.
    ''' </summary>
    Public WriteOnly Property BannerMessage() As String
        Set(ByVal value As String)
            If String.IsNullOrWhiteSpace(value) Then
                Text = Strings2.GetDefaultTitle()
                BannerLabel.Text = Strings2.GetBannerText()
            Else
                Text = Strings2.GetTitlePrefix() & value
                BannerLabel.Text = String.Format(Strings2.GetBannerFormat(), value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps combo positions 0, 1 and 2 to Classic, Claims and ADFS. Any other index, including -1
    ''' when nothing is selected, reads back as NONE.
    ''' </summary>
    Public Property DestinationAuthenticationMode() As SPAuthenticationMode
        Get
            Select Case DestinationAuthenticationCombo.SelectedIndex
                Case 0
                    Return SPAuthenticationMode.Classic
                Case 1
                    Return SPAuthenticationMode.Claims
                Case 2
                    Return SPAuthenticationMode.ADFS
                Case Else
                    Return SPAuthenticationMode.NONE
            End Select
        End Get
        Set(ByVal value As SPAuthenticationMode)
            Select Case value
                Case SPAuthenticationMode.Classic
                    DestinationAuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.Claims
                    DestinationAuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.ADFS
                    DestinationAuthenticationCombo.SelectedIndex = 2
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same index-to-mode mapping as the destination combo; the item order in both combos must
    ''' match these positions.
    ''' </summary>
    Public Property SourceAuthenticationMode() As SPAuthenticationMode
        Get
            Select Case SourceAuthenticationCombo.SelectedIndex
                Case 0
                    Return SPAuthenticationMode.Classic
                Case 1
                    Return SPAuthenticationMode.Claims
                Case 2
                    Return SPAuthenticationMode.ADFS
                Case Else
                    Return SPAuthenticationMode.NONE
            End Select
        End Get
        Set(ByVal value As SPAuthenticationMode)
            Select Case value
                Case SPAuthenticationMode.Classic
                    SourceAuthenticationCombo.SelectedIndex = 0
                Case SPAuthenticationMode.Claims
                    SourceAuthenticationCombo.SelectedIndex = 1
                Case SPAuthenticationMode.ADFS
                    SourceAuthenticationCombo.SelectedIndex = 2
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Handles both browse buttons, so either side opens the same profile manager. Both lists are
    ''' rebuilt after it closes so that added or removed profiles appear.
    ''' </summary>
    Private Sub SourceProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceProfileBrowseButton.Click, DestinationBrowseButton.Click
        Using form As ProfileManagerForm = New ProfileManagerForm()
            form.ShowDialog(Me)
        End Using
        LoadProfiles()
    End Sub

    Private Sub LoadProfilesEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadProfiles()
    End Sub

    ''' <summary>
    ''' The dialog stays open when validation fails; CheckInputs has already told the user why.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If CheckInputs() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Refresh paints the form before the profile loading and store lookups below.
    ''' </summary>
    Private Sub LoginDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' A Static local in an instance method is kept per dialog instance, so the setup block
        ' runs only on the first Shown of each dialog.
        Static _firsttime As Boolean = False

        Me.Refresh()

        ' When both sides use Windows integrated sign-in there is nothing to ask, so the dialog
        ' closes at once with OK. With only one such side, just that panel is disabled.
        If (_sourceProvider = StsProvider.Windowsintegrated AndAlso _destinationProvider = StsProvider.Windowsintegrated) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Return
        ElseIf _sourceProvider = StsProvider.Windowsintegrated Then
            SourcePanel.Enabled = False
        ElseIf _destinationProvider = StsProvider.Windowsintegrated Then
            DestinationPanel.Enabled = False
        End If


        If _firsttime = False Then
            LoadProfiles()
            _firsttime = True

            Dim sUserName As String = String.Concat(Environment.UserDomainName, Strings2.GetDomainSeparator(), Environment.UserName)

            ' An empty profile name or one equal to the current Windows account defaults that side
            ' to the current user. Any other preset name is kept and checked against the
            ' credential store.
            If (String.Compare(sUserName, SourceProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 Or String.IsNullOrEmpty(SourceProfileName)) Then
                SourceProfileName = sUserName
                Me.IsSourceCurrentUser = True
            Else
                Me.IsSourceCurrentUser = False

                ' A stored profile is selected and given the placeholder plus tag so
                ' SourceCredentials later reads it from the store. An unknown name is left as
                ' typed text and focused so the password can be entered.
                If AppHost.CredentialStore.CredentialExists(SourceProfileCombo.Text) Then
                    SetSelected(SourceProfileCombo, SourceProfileName)
                    SourcePasswordBox.Text = Strings2.GetHiddenPasswordText()
                    SourcePasswordBox.Tag = Strings2.GetCurrentUserTag()
                Else
                    SourceProfileCombo.Text = SourceProfileName
                    SourceProfileCombo.Focus()
                End If
            End If

            Dim sDestUserName As String = String.Concat(Environment.UserDomainName, Strings2.GetDomainSeparator(), Environment.UserName)

            ' Same defaulting rules as the source side, applied to the destination controls.
            If (String.Compare(sDestUserName, DestinationProfileName, StringComparison.InvariantCultureIgnoreCase) = 0 Or String.IsNullOrEmpty(DestinationProfileName)) Then
                DestinationProfileName = sDestUserName
                Me.IsDestinationCurrentUser = True
            Else
                Me.IsDestinationCurrentUser = False

                If AppHost.CredentialStore.CredentialExists(DestinationProfileCombo.Text) Then
                    SetSelected(DestinationProfileCombo, DestinationProfileName)
                    DestinationPasswordBox.Text = Strings2.GetHiddenPasswordText()
                    DestinationPasswordBox.Tag = Strings2.GetCurrentUserTag()
                Else
                    DestinationProfileCombo.Text = DestinationProfileName
                    DestinationProfileCombo.Focus()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Both combos get the same custom profile list, rebuilt from the store on each call.
    ''' </summary>
    Private Sub LoadProfiles()
        SourceProfileCombo.Items.Clear()
        DestinationProfileCombo.Items.Clear()

        SourceProfileCombo.Items.AddRange(AppHost.CredentialStore.GetCustomCredentialProfileNames(False))
        DestinationProfileCombo.Items.AddRange(AppHost.CredentialStore.GetCustomCredentialProfileNames(False))
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when the text is not in the list, which clears the selection. The
    ''' Items.Count check keeps an empty list from being indexed, and any exception is logged and
    ''' swallowed.
    ''' </summary>
    Private Sub SetSelected(ByVal combo As ComboBox, ByVal itemText As String)
        Try
            Dim nindex As Integer = combo.FindStringExact(itemText)

            If combo.Items.Count > 0 Then
                combo.SelectedIndex = nindex
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSetSelectedSource(), Strings2.GetErrorText(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the source, then the destination, and stops at the first failure with one message.
    ''' Names are trimmed only for these checks; the properties still return the untrimmed combo
    ''' text.
    ''' </summary>
    Private Function CheckInputs() As Boolean
        Dim destinationUserName As String
        Dim sharepointUserName As String = SourceProfileCombo.Text.Trim()

        'Checking the inputs
        If String.IsNullOrEmpty(sharepointUserName) = True Then
            MessageBox.Show(Strings2.GetUserNameEmptyMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' Rejects a name that begins or ends with the domain separator or a forward slash, meaning
        ' the domain or user part is missing. The source check shows a separate caption; the
        ' destination check uses the window title.
        If sharepointUserName.StartsWith(Strings2.GetDomainSeparator()) Or sharepointUserName.EndsWith(Strings2.GetDomainSeparator()) Or sharepointUserName.StartsWith(Strings2.GetForwardSlash()) Or sharepointUserName.EndsWith(Strings2.GetForwardSlash()) Then
            MessageBox.Show(Strings2.GetDomainFormatMessage(), Strings2.GetDomainFormatCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' The placeholder shown for current-user or stored profiles counts as non-empty, so only
        ' sides needing a typed password can fail here.
        If String.IsNullOrEmpty(SourcePasswordBox.Text) = True Then
            MessageBox.Show(Strings2.GetSourcePasswordEmptyMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        destinationUserName = DestinationProfileCombo.Text.Trim()

        If String.IsNullOrEmpty(destinationUserName) = True Then
            MessageBox.Show(Strings2.GetUserNameEmptyMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If destinationUserName.StartsWith(Strings2.GetDomainSeparator()) Or destinationUserName.EndsWith(Strings2.GetDomainSeparator()) Or destinationUserName.StartsWith(Strings2.GetForwardSlash()) Or destinationUserName.EndsWith(Strings2.GetForwardSlash()) Then
            MessageBox.Show(Strings2.GetDomainFormatMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        If String.IsNullOrEmpty(DestinationPasswordBox.Text) = True Then
            MessageBox.Show(Strings2.GetDestinationPasswordEmptyMessage(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Typing in the profile combo means a different account, so the password is cleared. The
    ''' TextChanged handler then drops the tag as well.
    ''' </summary>
    Private Sub Source_UserNameTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles SourceProfileCombo.KeyPress
        SourcePasswordBox.Text = ""
    End Sub

    ''' <summary>
    ''' Choosing a listed profile marks the password as a stored-credential placeholder. The
    ''' Text-then-Tag order matters for the reason given on IsSourceCurrentUser.
    ''' </summary>
    Private Sub SourceProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SourceProfileCombo.SelectedIndexChanged
        SetSelected(SourceProfileCombo, SourceProfileCombo.Text)
        SourcePasswordBox.Text = Strings2.GetHiddenPasswordText()
        SourcePasswordBox.Tag = Strings2.GetCurrentUserTag()
    End Sub

    Private Sub UseCurrentProcessCredentialCheckBoxCheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SourceProfileCombo.SelectionChangeCommitted
        SourcePasswordBox.Text = ""
    End Sub

    ''' <summary>
    ''' Any edit to the password box, including edits made by code, removes the marker. A hand-typed
    ''' password is therefore never mistaken for a stored one.
    ''' </summary>
    Private Sub Source_UserNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SourcePasswordBox.TextChanged
        Me.SourcePasswordBox.Tag = ""
    End Sub

    Private Sub Destinationu_usernameLabel_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DestinationProfileCombo.KeyPress
        DestinationPasswordBox.Text = ""
    End Sub

    Private Sub DestinationProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DestinationProfileCombo.SelectedIndexChanged
        SetSelected(DestinationProfileCombo, DestinationProfileCombo.Text)
        DestinationPasswordBox.Text = Strings2.GetHiddenPasswordText()
        DestinationPasswordBox.Tag = Strings2.GetCurrentUserTag()
    End Sub

    Private Sub UseUserCredentialCheckBoxCheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DestinationProfileCombo.SelectionChangeCommitted
        DestinationPasswordBox.Text = ""
    End Sub

    Private Sub Destinationu_usernameLabel_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DestinationPasswordBox.TextChanged
        DestinationPasswordBox.Tag = ""
    End Sub

    ''' <summary>
    ''' The providers are stored before InitializeComponent and replace the field defaults. The
    ''' Shown handler reads them.
    ''' </summary>
    Public Sub New(ByVal sourceProvider As StsProvider, ByVal destinationProvider As StsProvider)
        _sourceProvider = sourceProvider
        _destinationProvider = destinationProvider
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' URLs are shown only as a pair: if either is blank, both panels are hidden and both text
    ''' boxes are emptied.
    ''' </summary>
    Public Sub SetCredentialsInfo(ByVal sourceUrl As String, ByVal destinationUrl As String)
        If (String.IsNullOrWhiteSpace(sourceUrl)) OrElse String.IsNullOrWhiteSpace(destinationUrl) Then
            SourceUrlPanel.Visible = False
            SourceUrlTextBox.Text = String.Empty
            DestinationUrlPanel.Visible = False
            DestinationUrlTextBox.Text = String.Empty
        Else
            SourceUrlPanel.Visible = True
            SourceUrlTextBox.Text = sourceUrl
            DestinationUrlPanel.Visible = True
            DestinationUrlTextBox.Text = destinationUrl
        End If
    End Sub

    ''' <summary>
    ''' Any key closes the open drop-down, so keystrokes go to the combo text instead of the list.
    ''' </summary>
    Private Sub SourceProfileList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SourceProfileCombo.KeyDown
        SourceProfileCombo.DroppedDown = False
    End Sub

    Private Sub DestinationProfileList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DestinationProfileCombo.KeyDown
        DestinationProfileCombo.DroppedDown = False
    End Sub
End Class
End Namespace
