' Edits the sign-in settings for the source site and the destination site of a TaskSettings
' object, as one wizard page. Load copies each site's provider, authentication mode and user into
' two parallel sets of controls, where auth combo indexes 0 to 3 map to WindowsSSO,
' FormsAuthentication, ClaimBased and IntegratedWindows. Validate checks the user names, and Save
' writes the controls back and may add or update a profile in AppHost.CredentialStore. The source
' half and the destination half run the same steps on their own controls, and both user combos are
' refilled together from the credential store. Event handlers clear errors, mark the page dirty,
' and clear or fill the password box as the user changes the selection.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.Model
Namespace ExportWizard
Partial Friend Class CredentialsPage
    Implements WizardViews.IWizardPageView
    ''' <summary>
    ''' Load reads its SourceSite and DestinationSite into the controls, and Save writes the control
    ''' values back into them.
    ''' </summary>
    Private siteSettings As TaskSettings
    ''' <summary>
    ''' Holds the provider for each side, taken from the settings in Load and changed by the Switch
    ''' handlers. In the shown code only Load reads it; Save derives the provider from the auth
    ''' combo index instead.
    ''' </summary>
    Private sourceProvider As StsProvider = StsProvider.SharePoint
    Private destinationProvider As StsProvider = StsProvider.SharePoint
    ''' <summary>
    ''' Save copies this into UsesSharedCredentials only when that side's auth combo is at index 3.
    ''' </summary>
    Private sourceIntegratedSetting As Boolean
    Private destinationIntegratedSetting As Boolean
    ''' <summary>
    ''' Stores the given TaskSettings for Load and Save before InitializeComponent builds the
    ''' controls.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        Me.siteSettings = taskSettings
        Me.InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            ' Back is offered only when Navigator reports a non-empty previous view name.
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            ' Finish and Next are exact opposites, both decided by whether Navigator has a next
            ' view name, so the page offers exactly one of them.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Window painting is locked while the many control changes below are made. The Finally block
    ''' always unlocks it by passing IntPtr.Zero, calls the base Load and marks the page dirty, even
    ''' after a logged exception.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            AppHost.GridHelper.LockWindowPainting(Me.Handle)
            ' The default user text is the current Windows domain and user name joined by the
            ' Strings2.dqh() text; the branches below may replace it.
            Me.SourceUserCombo.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
            Me.DestinationUserCombo.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
            Me.sourceProvider = siteSettings.SourceSite.Provider
            Me.destinationProvider = siteSettings.DestinationSite.Provider
            ' Fills both user lists before any SelectComboItem call, because FindStringExact can
            ' only find names already in Items.
            Me.RefreshUserLists()
            ' An Integrated Windows provider overrides the stored AuthenticationMode: the combo is
            ' forced to index 3 and the credentials panel is disabled.
            If Me.sourceProvider = StsProvider.IntegratedWindows Then
                Me.SourceAuthCombo.SelectedIndex = 3
                Me.SourceCredentialsPanel.Enabled = False
            Else
                ' Maps the mode to a combo index, so FormsAuthentication gives 1. A mode not
                ' listed here leaves the index unchanged.
                Select Case Me.siteSettings.SourceSite.AuthenticationMode
                    Case SPAuthenticationMode.WindowsSSO
                        Me.SourceAuthCombo.SelectedIndex = 0
                    Case SPAuthenticationMode.FormsAuthentication
                        Me.SourceAuthCombo.SelectedIndex = 1
                    Case SPAuthenticationMode.ClaimBased
                        Me.SourceAuthCombo.SelectedIndex = 2
                    Case SPAuthenticationMode.IntegratedWindows
                        Me.SourceAuthCombo.SelectedIndex = 3
                End Select
                ' There are three cases for the user: the current account, a stored profile, or a
                ' plain name. The first two fill the password box with Strings2.duv() and its Tag
                ' with Strings2.duw(). Save compares the password box against duv() to decide
                ' whether anything new was typed.
                If Me.siteSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                    Me.SourceUserCombo.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                    Me.SourcePasswordBox.Text = Strings2.duv()
                    Me.SourcePasswordBox.Tag = Strings2.duw()
                ElseIf AppHost.CredentialStore.ProfileExists(Me.siteSettings.SourceSite.UserContextName) Then
                    ' Setting SelectedIndex here can raise SourceUserCombo_SelectedIndexChanged,
                    ' and the password text change raises the TextChanged handler.
                    Me.SelectComboItem(Me.SourceUserCombo, Me.siteSettings.SourceSite.UserContextName)
                    Me.SourcePasswordBox.Text = Strings2.duv()
                    Me.SourcePasswordBox.Tag = Strings2.duw()
                Else
                    ' No stored profile has this name, so the name is shown as typed text and
                    ' focus moves to the password box for the user to enter a password.
                    Me.SourceUserCombo.Text = Me.siteSettings.SourceSite.UserContextName
                    Me.SourcePasswordBox.Focus()
                End If
            End If

            ' Same steps as the source block above, applied to DestinationSite and the destination
            ' controls.
            If Me.destinationProvider = StsProvider.IntegratedWindows Then
                Me.DestinationAuthCombo.SelectedIndex = 3
                Me.DestinationCredentialsPanel.Enabled = False
            Else
                Select Case Me.siteSettings.DestinationSite.AuthenticationMode
                    Case SPAuthenticationMode.WindowsSSO
                        Me.DestinationAuthCombo.SelectedIndex = 0
                    Case SPAuthenticationMode.FormsAuthentication
                        Me.DestinationAuthCombo.SelectedIndex = 1
                    Case SPAuthenticationMode.ClaimBased
                        Me.DestinationAuthCombo.SelectedIndex = 2
                    Case SPAuthenticationMode.IntegratedWindows
                        Me.DestinationAuthCombo.SelectedIndex = 3
                End Select
                If Me.siteSettings.DestinationSite.UseCurrentlyLoggedOnUser Then
                    Me.DestinationUserCombo.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                    Me.DestinationPasswordBox.Text = Strings2.duv()
                    Me.DestinationPasswordBox.Tag = Strings2.duw()
                ElseIf AppHost.CredentialStore.ProfileExists(Me.siteSettings.DestinationSite.UserContextName) Then
                    Me.SelectComboItem(Me.DestinationUserCombo, Me.siteSettings.DestinationSite.UserContextName)
                    Me.DestinationPasswordBox.Text = Strings2.duv()
                    Me.DestinationPasswordBox.Tag = Strings2.duw()
                Else
                    Me.DestinationUserCombo.Text = Me.siteSettings.DestinationSite.UserContextName
                    Me.DestinationPasswordBox.Focus()
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged; the Finally block still completes loading, so a partly
            ' filled page can be shown.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.GetLogSource(), ex.Message)
        Finally
            AppHost.GridHelper.LockWindowPainting(IntPtr.Zero)
            MyBase.Load()
            ' Set after MyBase.Load, so the page counts as changed right after loading, whatever
            ' the handlers did.
            Me.IsDirty = True
        End Try
    End Sub
    ''' <summary>
    ''' Writes the source side, then the destination side. If an exception occurs it is logged and
    ''' MyBase.Save still runs in Finally, so values written before the exception stay changed and
    ''' later ones keep their old values.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            Dim password As String
            Dim userName As String = Me.SourceUserCombo.Text.Trim()
            password = Me.SourcePasswordBox.Text
            ' Index 3 forces the stored user to the current domain and account name and saves no
            ' credential. The typed name and password are not used.
            If Me.SourceAuthCombo.SelectedIndex = 3 Then
                Me.siteSettings.SourceSite.Provider = StsProvider.IntegratedWindows
                Me.siteSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                Me.siteSettings.SourceSite.UserContextName = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                Me.siteSettings.SourceSite.SaveCredential = False
                Me.siteSettings.SourceSite.UsesSharedCredentials = Me.sourceIntegratedSetting
                Me.siteSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.IntegratedWindows
            Else
                ' Provider and mode are reset first. The WindowsSSO default remains when the index
                ' is outside 0 to 2, for example -1 when nothing is selected.
                Me.siteSettings.SourceSite.Provider = StsProvider.SharePoint
                Me.siteSettings.SourceSite.UsesSharedCredentials = False
                Me.siteSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.WindowsSSO
                Select Case Me.SourceAuthCombo.SelectedIndex
                    Case 0
                        Me.siteSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.WindowsSSO
                    Case 1
                        Me.siteSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.FormsAuthentication
                    Case 2
                        Me.siteSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ClaimBased
                End Select

                ' Both comparisons ignore case, and the combo text is used untrimmed. Example:
                ' with the current account name in the combo and the password box still equal to
                ' Strings2.duv(), the site uses the logged-on user and nothing is stored. With the
                ' same name but a typed password, the Else branch stores that name and password as
                ' a profile.
                If String.Equals(Me.SourceUserCombo.Text, Environment.UserDomainName & Strings2.dqh() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.duv(), Me.SourcePasswordBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Me.siteSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    Me.siteSettings.SourceSite.UserContextName = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                    Me.siteSettings.SourceSite.SaveCredential = False
                Else
                    Me.siteSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    Me.siteSettings.SourceSite.UserContextName = Me.SourceUserCombo.Text
                    userName = Me.SourceUserCombo.Text
                    password = Me.SourcePasswordBox.Text
                    ' Only a typed password reaches CredentialStore. Which of the two store calls
                    ' runs depends on the result of ProfileExists for the name.
                    If String.Compare(Strings2.duv(), password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        If AppHost.CredentialStore.ProfileExists(userName) Then
                            AppHost.CredentialStore.UpdateProfilePassword(userName, password)
                        Else
                            AppHost.CredentialStore.AddStoredProfile(userName, password)
                        End If
                    End If
                    ' SaveCredential is True on this path whether or not the store was written.
                    ' RefreshUserLists reloads both combos so that a profile just added is listed.
                    Me.siteSettings.SourceSite.SaveCredential = True
                    Me.RefreshUserLists()
                End If
            End If

            ' Same steps as the source half, applied to DestinationSite and the destination
            ' controls.
            userName = Me.DestinationUserCombo.Text
            password = Me.DestinationPasswordBox.Text
            If Me.DestinationAuthCombo.SelectedIndex = 3 Then
                Me.siteSettings.DestinationSite.Provider = StsProvider.IntegratedWindows
                Me.siteSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                Me.siteSettings.DestinationSite.UserContextName = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                Me.siteSettings.DestinationSite.SaveCredential = False
                Me.siteSettings.DestinationSite.UsesSharedCredentials = Me.destinationIntegratedSetting
                Me.siteSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.IntegratedWindows
            Else
                Me.siteSettings.DestinationSite.Provider = StsProvider.SharePoint
                Me.siteSettings.DestinationSite.UsesSharedCredentials = False
                Me.siteSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.WindowsSSO
                Select Case Me.DestinationAuthCombo.SelectedIndex
                    Case 0
                        Me.siteSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.WindowsSSO
                    Case 1
                        Me.siteSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.FormsAuthentication
                    Case 2
                        Me.siteSettings.DestinationSite.AuthenticationMode = SPAuthenticationMode.ClaimBased
                End Select

                If String.Equals(Me.DestinationUserCombo.Text, Environment.UserDomainName & Strings2.dqh() & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(Strings2.duv(), Me.DestinationPasswordBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Me.siteSettings.DestinationSite.UseCurrentlyLoggedOnUser = True
                    Me.siteSettings.DestinationSite.UserContextName = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
                    Me.siteSettings.DestinationSite.SaveCredential = False
                Else
                    Me.siteSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
                    Me.siteSettings.DestinationSite.UserContextName = Me.DestinationUserCombo.Text
                    userName = Me.DestinationUserCombo.Text
                    password = Me.DestinationPasswordBox.Text
                    If String.Compare(Strings2.duv(), password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        If AppHost.CredentialStore.ProfileExists(userName) Then
                            AppHost.CredentialStore.UpdateProfilePassword(userName, password)
                        Else
                            AppHost.CredentialStore.AddStoredProfile(userName, password)
                        End If
                    End If
                    Me.siteSettings.DestinationSite.SaveCredential = True
                    Me.RefreshUserLists()
                End If
            End If
        Catch ex As Exception
            ' Logged under Strings2.ehz() as the source text, unlike Load and Validate, which use
            ' their own values.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.ehz(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub
    ''' <summary>
    ''' Only sides not set to Integrated Windows are checked, meaning index below 3, which includes
    ''' -1. A side fails when its trimmed user name is empty, or starts or ends with the
    ''' Strings2.dqh() or Strings2.elh() text. The first failure shows a field error and returns
    ''' False, so the destination is checked only after the source passes. An exception is logged
    ''' and the method still returns True.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Dim destinationUser As String
        Dim sourceUser As String = Me.SourceUserCombo.Text.Trim()
        destinationUser = Me.DestinationUserCombo.Text.Trim()
        Try
            If Me.SourceAuthCombo.SelectedIndex < 3 Then
                If String.IsNullOrEmpty(sourceUser) Then
                    ShowFieldError(Me.SourceUserCombo, Strings2.fbp(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If sourceUser.Trim().StartsWith(Strings2.dqh()) Or sourceUser.Trim().EndsWith(Strings2.dqh()) Or sourceUser.Trim().StartsWith(Strings2.elh()) Or sourceUser.Trim().EndsWith(Strings2.elh()) Then
                    ShowFieldError(Me.SourceUserCombo, Strings2.gby(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
            If Me.DestinationAuthCombo.SelectedIndex < 3 Then
                If String.IsNullOrEmpty(destinationUser) Then
                    ShowFieldError(Me.DestinationUserCombo, Strings2.fbp(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                If destinationUser.Trim().StartsWith(Strings2.dqh()) Or destinationUser.Trim().EndsWith(Strings2.dqh()) Or destinationUser.Trim().StartsWith(Strings2.elh()) Or destinationUser.Trim().EndsWith(Strings2.elh()) Then
                    ShowFieldError(Me.DestinationUserCombo, Strings2.gby(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.eud(), ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Editing a password clears the shown error and marks the page dirty. This also runs when Load
    ''' or the combo handlers set the password text from code.
    ''' </summary>
    Private Sub SourcePasswordBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourcePasswordBox.TextChanged
        Me.ClearError()
        Me.IsDirty = True
    End Sub
    Private Sub DestinationPasswordBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationPasswordBox.TextChanged
        Me.ClearError()
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' Typing in the user box empties the password, so a password or duv() value filled in for
    ''' another name does not stay with the new name.
    ''' </summary>
    Private Sub SourceUserCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SourceUserCombo.KeyPress
        Me.ClearError()
        Me.SourcePasswordBox.Text = ""
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' When the combo text matches a stored profile, the password box gets the duv() and duw()
    ''' values, as in Load. Save then leaves the store alone for that name unless a new password is
    ''' typed.
    ''' </summary>
    Private Sub SourceUserCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceUserCombo.SelectedIndexChanged
        If AppHost.CredentialStore.ProfileExists(Me.SourceUserCombo.Text) Then
            Me.SelectComboItem(Me.SourceUserCombo, Me.SourceUserCombo.Text)
            Me.SourcePasswordBox.Text = Strings2.duv()
            Me.SourcePasswordBox.Tag = Strings2.duw()
        End If
        Me.ClearError()
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' Empties the password when the user commits a pick from the list.
    ''' </summary>
    Private Sub SourceUserCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceUserCombo.SelectionChangeCommitted
        Me.IsDirty = True
        Me.SourcePasswordBox.Text = ""
        Me.ClearError()
    End Sub
    ''' <summary>
    ''' Destination counterpart of SourceUserCombo_KeyPress.
    ''' </summary>
    Private Sub DestinationUserCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DestinationUserCombo.KeyPress
        Me.ClearError()
        Me.DestinationPasswordBox.Text = ""
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' Destination counterpart of SourceUserCombo_SelectedIndexChanged.
    ''' </summary>
    Private Sub DestinationUserCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationUserCombo.SelectedIndexChanged
        If AppHost.CredentialStore.ProfileExists(Me.DestinationUserCombo.Text) Then
            Me.SelectComboItem(Me.DestinationUserCombo, Me.DestinationUserCombo.Text)
            Me.DestinationPasswordBox.Text = Strings2.duv()
            Me.DestinationPasswordBox.Tag = Strings2.duw()
        End If
        Me.ClearError()
        Me.IsDirty = True
    End Sub
    Private Sub DestinationUserCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationUserCombo.SelectionChangeCommitted
        Me.IsDirty = True
        Me.DestinationPasswordBox.Text = ""
        Me.ClearError()
    End Sub
    ''' <summary>
    ''' Shared by both Browse buttons. Once the modal profile manager closes and is disposed, both
    ''' lists are reloaded so any profiles added or removed there are reflected.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationBrowseButton.Click, SourceBrowseButton.Click
        Dim profileForm As New MetadataViewer.ProfileManagerForm()
        profileForm.ShowDialog(Me)
        profileForm.Dispose()
        Me.RefreshUserLists()
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' Both combos get the same names from GetStoredProfileNames(False). Items.Clear runs first so
    ''' entries from the previous fill are not listed twice.
    ''' </summary>
    Private Sub RefreshUserLists()
        Me.SourceUserCombo.Items.Clear()
        Me.SourceUserCombo.Items.AddRange(AppHost.CredentialStore.GetStoredProfileNames(False))
        Me.DestinationUserCombo.Items.Clear()
        Me.DestinationUserCombo.Items.AddRange(AppHost.CredentialStore.GetStoredProfileNames(False))
    End Sub
    ''' <summary>
    ''' FindStringExact returns -1 when no item matches, and assigning -1 clears the selection. The
    ''' Count guard skips the assignment on an empty list, and any exception is only logged.
    ''' </summary>
    Private Sub SelectComboItem(combo As ComboBox, text As String)
        Try
            Dim index As Integer = combo.FindStringExact(text)
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.fbo(), Strings2.duy(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the Strings2.gbs() program, passing the program folder joined to the Strings2.gbt()
    ''' text as its argument. The next handler differs only in using Strings2.gqi().
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.EventArgs)
        Process.Start(Strings2.gbs(), AppHost.AccountSettingsStore.GetProgramFolder() & Strings2.gbt())
    End Sub
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As System.EventArgs)
        Process.Start(Strings2.gbs(), AppHost.AccountSettingsStore.GetProgramFolder() & Strings2.gqi())
    End Sub
    ''' <summary>
    ''' Records Integrated Windows for the source and disables its user and password controls;
    ''' LinkLabel4_LinkClicked enables them again. Save does not read this field.
    ''' </summary>
    Private Sub SwitchSourceToIntegratedWindows(sender As Object, e As EventArgs)
        sourceProvider = StsProvider.IntegratedWindows
        Me.SetUserControlsEnabled(True, False)
    End Sub
    ''' <summary>
    ''' Destination counterpart; LinkLabel3_LinkClicked enables the controls again.
    ''' </summary>
    Private Sub SwitchDestinationToIntegratedWindows(sender As Object, e As EventArgs)
        destinationProvider = StsProvider.IntegratedWindows
        Me.SetUserControlsEnabled(False, False)
    End Sub
    ''' <summary>
    ''' isSource picks which side's user panel, labels and password box receive the enabled value.
    ''' </summary>
    Private Sub SetUserControlsEnabled(isSource As Boolean, enabled As Boolean)
        If isSource Then
            Me.SourceUserPanel.Enabled = enabled
            Me.SourceUserLabel.Enabled = enabled
            Me.SourcePasswordLabel.Enabled = enabled
            Me.SourcePasswordBox.Enabled = enabled
        Else
            Me.DestinationUserPanel.Enabled = enabled
            Me.DestinationUserLabel.Enabled = enabled
            Me.DestinationPasswordLabel.Enabled = enabled
            Me.DestinationPasswordBox.Enabled = enabled
        End If
    End Sub
    Private Sub LinkLabel4_LinkClicked(sender As Object, e As System.EventArgs)
        Me.SetUserControlsEnabled(True, True)
    End Sub
    Private Sub LinkLabel3_LinkClicked(sender As Object, e As System.EventArgs)
        Me.SetUserControlsEnabled(False, True)
    End Sub
    ''' <summary>
    ''' Index 3 disables the credentials panel, and every other index, including -1, enables it. Any
    ''' change marks the page dirty.
    ''' </summary>
    Private Sub SourceAuthCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SourceAuthCombo.SelectedIndexChanged
        If Me.SourceAuthCombo.SelectedIndex = 3 Then
            Me.SourceCredentialsPanel.Enabled = False
        Else
            Me.SourceCredentialsPanel.Enabled = True
        End If
        Me.IsDirty = True
    End Sub
    Private Sub DestinationAuthCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DestinationAuthCombo.SelectedIndexChanged
        If Me.DestinationAuthCombo.SelectedIndex = 3 Then
            Me.DestinationCredentialsPanel.Enabled = False
        Else
            Me.DestinationCredentialsPanel.Enabled = True
        End If
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' Collapses the drop-down list on every key down in the source user box.
    ''' </summary>
    Private Sub SourceUserCombo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SourceUserCombo.KeyDown
        Me.SourceUserCombo.DroppedDown = False
    End Sub
    ''' <summary>
    ''' Collapses the destination user list on every key down, as for the source.
    ''' </summary>
    Private Sub DestinationUserCombo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DestinationUserCombo.KeyDown
        Me.DestinationUserCombo.DroppedDown = False
    End Sub
End Class
End Namespace
