' A wizard page that collects the user profiles used to connect to a source site and a destination
' site, and keeps them in the credential store. Load fills both name boxes with the stored profile
' names and preselects the names already held in the task settings. For known profiles it shows a
' placeholder instead of a password. Save writes the chosen names back into the settings and
' either updates the stored password or creates a new profile. Validate runs before moving on, and
' the event handlers keep each password box in step with its name box.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard
Friend Class SiteCredentialsPage
    Implements WizardViews.IWizardPageView

    ''' <summary>
    ''' Load reads its initial names from the settings object passed here, and Save writes the
    ''' chosen credentials into that same object.
    ''' </summary>
    Friend Sub New(ByVal formIdentifier As String, ByVal settings As TaskSettings)
        MyBase.New(formIdentifier)
        Me.currentSettings = settings

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HeaderText = Strings2.grg()

    End Sub

    Public ReadOnly Property SupportsBack As Boolean Implements WizardViews.IWizardPageView.SupportsBack
        Get
            ' Back is offered only when the navigator reports a previous page name that is not
            ' empty.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel As Boolean Implements WizardViews.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean Implements WizardViews.IWizardPageView.SupportsFinish
        Get
            ' Finish and Next test the same value in opposite ways, so exactly one of them is
            ' offered: Finish only when there is no next page.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements WizardViews.IWizardPageView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            ' Going back skips Validate, so the user can leave this page with empty or badly
            ' formed names.
            Return False
        End Get
    End Property

    Dim currentSettings As TaskSettings


    Public Overrides Sub Load()

        Try
            SourceUserComboBox.Focus()
            ' Repainting is locked while both boxes are filled. It is released in Finally with
            ' IntPtr.Zero, so an exception cannot leave the window frozen.
            AppHost.GridHelper.LockWindowPainting(Me.Handle)
            ' Each name defaults to the Windows domain and user name joined by a separator string.
            ' The checks below replace this default when the settings name a stored profile or
            ' hold any other name.
            SourceUserComboBox.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
            DestinationUserComboBox.Text = Environment.UserDomainName & Strings2.dqh() & Environment.UserName
            ' The lists must be filled before SelectUser runs, because FindStringExact searches
            ' only the items already in the box.
            PopulateUserLists()
            'Populate source site credential info.
            If AppHost.CredentialStore.ProfileExists(currentSettings.SourceSite.UserContextName) Then
                SelectUser(SourceUserComboBox, currentSettings.SourceSite.UserContextName)
                ' The placeholder text stands in for a saved password. Save compares the box
                ' against the same placeholder and leaves the stored password unchanged while it
                ' is still shown.
                SourcePasswordBox.Text = Strings2.duv()
                SourcePasswordBox.Tag = Strings2.duw()
            Else
                ' When no stored profile has this name, the name is shown as plain text and the
                ' password box is left as it is.
                SourceUserComboBox.Text = currentSettings.SourceSite.UserContextName
            End If
            'Populate destination site credential info.
            If AppHost.CredentialStore.ProfileExists(currentSettings.DestinationSite.UserContextName) Then
                SelectUser(DestinationUserComboBox, currentSettings.DestinationSite.UserContextName)
                DestinationPasswordBox.Text = Strings2.duv()
                DestinationPasswordBox.Tag = Strings2.duw()
            Else
                DestinationUserComboBox.Text = currentSettings.DestinationSite.UserContextName
            End If
        Catch ex As Exception
            ' Exceptions are only logged. Finally still unlocks painting and completes the base
            ' Load.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.GetLogSource(), ex.Message)
        Finally
            AppHost.GridHelper.LockWindowPainting(IntPtr.Zero)
            MyBase.Load()
            ' Setting IsDirty after the base Load marks the page as changed every time it is
            ' loaded.
            IsDirty = True
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            Dim usernameOld As String
            Dim passwordOld As String
            'Save the Source Site credential info
            usernameOld = SourceUserComboBox.Text.Trim
            passwordOld = SourcePasswordBox.Text
            ' Whatever the settings held before, the site is always set to use a stored SharePoint
            ' profile saved under the typed name, with no shared or logged-on-user credentials.
            currentSettings.SourceSite.UserContextType = SiteCredentialType.UseStoredProfile
            currentSettings.SourceSite.UserContextName = SourceUserComboBox.Text.Trim
            currentSettings.SourceSite.SaveCredential = True
            currentSettings.SourceSite.UsesSharedCredentials = False
            currentSettings.SourceSite.UseCurrentlyLoggedOnUser = False
            currentSettings.SourceSite.Provider = StsProvider.SharePoint

            ' If the profile exists, its password is replaced only when the box holds something
            ' other than the placeholder, compared ignoring case. If it does not exist, a new
            ' profile is created with the typed password, which may be empty.
            If AppHost.CredentialStore.ProfileExists(usernameOld) Then
                If (String.Compare(Strings2.duv(), passwordOld, StringComparison.InvariantCultureIgnoreCase) <> 0) Then
                    AppHost.CredentialStore.UpdateProfilePassword(usernameOld, passwordOld)
                End If
            Else
                AppHost.CredentialStore.StoreProfile(usernameOld, passwordOld)
            End If

            'Save the Destination Site credential info
            usernameOld = DestinationUserComboBox.Text.Trim
            passwordOld = DestinationPasswordBox.Text
            currentSettings.DestinationSite.UserContextType = SiteCredentialType.UseStoredProfile
            currentSettings.DestinationSite.UserContextName = DestinationUserComboBox.Text.Trim
            currentSettings.DestinationSite.SaveCredential = True
            currentSettings.DestinationSite.UseCurrentlyLoggedOnUser = False
            currentSettings.DestinationSite.UsesSharedCredentials = False
            currentSettings.DestinationSite.Provider = StsProvider.SharePoint

            If AppHost.CredentialStore.ProfileExists(usernameOld) Then
                If (String.Compare(Strings2.duv(), passwordOld, StringComparison.InvariantCultureIgnoreCase) <> 0) Then
                    AppHost.CredentialStore.UpdateProfilePassword(usernameOld, passwordOld)
                End If
            Else
                AppHost.CredentialStore.StoreProfile(usernameOld, passwordOld)
            End If

        Catch ex As Exception
            ' Source and destination share one Try block, so an exception while saving the source
            ' skips the destination. MyBase.Save still runs.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.ehz(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in order, source before destination, and the first failure shows its message
    ''' on the offending box and returns False. An exception is logged and the function then returns
    ''' True.
    ''' </summary>
    Public Overloads Overrides Function Validate() As Boolean
        Dim UserName As String = SourceUserComboBox.Text.Trim
        Dim UserName1 As String = DestinationUserComboBox.Text.Trim

        Try
            If String.IsNullOrEmpty(UserName) Then
                ShowFieldError(SourceUserComboBox, Strings2.fbp(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' Or evaluates all four tests. A name is rejected if it starts or ends with either of
            ' the two strings. The first string is the separator used in Load, so the default
            ' domain and user name passes as long as both parts are non-empty.
            If UserName.Trim.StartsWith(Strings2.dqh()) = True Or UserName.Trim.EndsWith(Strings2.dqh()) = True Or UserName.Trim.StartsWith(Strings2.elh()) = True Or UserName.Trim.EndsWith(Strings2.elh()) = True Then
                ShowFieldError(SourceUserComboBox, Strings2.gby(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If String.IsNullOrEmpty(UserName1) Then
                ShowFieldError(DestinationUserComboBox, Strings2.fbp(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If


            If UserName1.Trim.StartsWith(Strings2.dqh()) = True Or UserName1.Trim.EndsWith(Strings2.dqh()) = True Or UserName1.Trim.StartsWith(Strings2.elh()) = True Or UserName1.Trim.EndsWith(Strings2.elh()) = True Then
                ShowFieldError(DestinationUserComboBox, Strings2.gby(), Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.gqn(), Strings2.eud(), ex.Message)
        End Try

        Return True
    End Function

#Region " ConnectionMethods "

    Private Sub PopulateUserLists()
        SourceUserComboBox.Items.Clear()
        ' Each box is cleared and refilled from its own call, so both lists show the same profile
        ' names.
        SourceUserComboBox.Items.AddRange(AppHost.CredentialStore.GetStoredProfileNames(False))
        DestinationUserComboBox.Items.Clear()
        DestinationUserComboBox.Items.AddRange(AppHost.CredentialStore.GetStoredProfileNames(False))
    End Sub

    Private Sub SelectUser(ByVal combobox As ComboBox, ByVal username As String)
        Try
            ' FindStringExact returns -1 when no item matches, and assigning -1 clears the
            ' selection. The guard only checks that the list has items.
            Dim userIndex As Integer = combobox.FindStringExact(username)
            If combobox.Items.Count > 0 Then
                combobox.SelectedIndex = userIndex
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.fbo(), Strings2.duy(), ex.Message)
        End Try
    End Sub

    Private Sub SourceBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceBrowseButton.Click
        Dim UserCredentialDialog As MetadataViewer.ProfileManagerForm = New MetadataViewer.ProfileManagerForm
        ' The profile manager is modal. The lists are refreshed only after it closes, so profiles
        ' added or removed there appear here.
        UserCredentialDialog.ShowDialog(Me)
        UserCredentialDialog.Dispose()
        PopulateUserLists()
        IsDirty = True
    End Sub

    Private Sub DestinationBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationBrowseButton.Click
        Dim UserCredentialDialog As MetadataViewer.ProfileManagerForm = New MetadataViewer.ProfileManagerForm
        UserCredentialDialog.ShowDialog(Me)
        UserCredentialDialog.Dispose()
        PopulateUserLists()
        IsDirty = True
    End Sub

    Private Sub SourceUserComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SourceUserComboBox.KeyPress
        ' Any keystroke in the name box blanks the password, so a placeholder shown for one
        ' profile is never saved under a different name.
        ClearError()
        SourcePasswordBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub SourceUserComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceUserComboBox.SelectedIndexChanged
        ' When the text names a stored profile, the placeholder is shown again, so Save keeps that
        ' profile's existing password.
        If AppHost.CredentialStore.ProfileExists(SourceUserComboBox.Text) Then
            SelectUser(SourceUserComboBox, SourceUserComboBox.Text)
            SourcePasswordBox.Text = Strings2.duv()
            SourcePasswordBox.Tag = Strings2.duw()
        End If
        ClearError()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised for a choice made by the user, not for a selection set in
    ''' code. Here it blanks the password box.
    ''' </summary>
    Private Sub SourceUserComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceUserComboBox.SelectionChangeCommitted
        IsDirty = True
        SourcePasswordBox.Text = ""
        ClearError()
    End Sub

    ''' <summary>
    ''' Mirrors the source key press handler for the destination boxes.
    ''' </summary>
    Private Sub DestinationUserComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DestinationUserComboBox.KeyPress
        ClearError()
        DestinationPasswordBox.Text = ""
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Mirrors the source handler: the placeholder returns only for names that exist in the
    ''' credential store.
    ''' </summary>
    Private Sub DestinationUserComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationUserComboBox.SelectedIndexChanged
        If AppHost.CredentialStore.ProfileExists(DestinationUserComboBox.Text) Then
            SelectUser(DestinationUserComboBox, DestinationUserComboBox.Text)
            DestinationPasswordBox.Text = Strings2.duv()
            DestinationPasswordBox.Tag = Strings2.duw()
        End If
        ClearError()
        IsDirty = True
    End Sub

    Private Sub DestinationUserComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationUserComboBox.SelectionChangeCommitted
        IsDirty = True
        DestinationPasswordBox.Text = ""
        ClearError()
    End Sub

    Private Sub SourceHelpPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SourceHelpPictureBox.Click
        Try
            ' Starts the program named by the first string with a path built from the program
            ' folder, and any failure to start it shows a message box instead.
            Process.Start(Strings2.gbs(), AppHost.AccountSettingsStore.GetProgramFolder() & Strings2.gwn())

        Catch
            MessageBox.Show(Strings2.gbu(), Strings2.euc(), MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub DestinationHelpPictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationHelpPictureBox.Click
        Try
            ' Same action as the source help icon.
            Process.Start(Strings2.gbs(), AppHost.AccountSettingsStore.GetProgramFolder() & Strings2.gwn())

        Catch
            MessageBox.Show(Strings2.gbu(), Strings2.euc(), MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub SourceUserComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SourceUserComboBox.KeyDown
        ' Any key press closes the open drop-down, so typing edits the text instead of moving
        ' through the list.
        SourceUserComboBox.DroppedDown = False
    End Sub

    Private Sub DestinationUserComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DestinationUserComboBox.KeyDown
        ' Same as the source box: typing closes the open list.
        DestinationUserComboBox.DroppedDown = False
    End Sub


#End Region

End Class
End Namespace
