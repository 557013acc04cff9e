' Lets the user choose, for both the source and the destination site of an export task, whether to
' run under the current account or under a named credential from the credential store. Load fills
' both user combo boxes with the store's aliases and restores the choice and the names from
' taskSettings. Save writes the choice back into taskSettings and adds or updates entries in the
' store. Validate checks stored-credential user names before the wizard moves on. The event
' handlers keep the inputs enabled in step with the radio buttons and mark the page dirty whenever
' a name or password is touched.
Namespace App.Export.Ui
Friend Class SiteCredentialsPage
    Inherits WizardFramework.WizardPageBase

    ''' <summary>
    ''' Load reads SourceSite and DestinationSite from this settings object, and Save writes only
    ''' their UserContextType and UserContextName back.
    ''' </summary>
    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings

    Friend Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)

        Me.taskSettings = settings

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Back is offered only when the navigator reports a previous view.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardStep.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardStep.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish and Next are exact opposites: with no next view name, Finish is offered in place of
    ''' Next.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardStep.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardStep.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Going back skips Validate, so a half-typed user name never blocks a return to an earlier
    ''' page.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardStep.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' The Finally block passes IntPtr.Zero to this same call whether or not loading
            ' succeeds.
            ControlHost.NativeMethods.SetForegroundWindow(Me.Handle)

            ' Both boxes start as domain and user name joined by the Ѕ resource string; the
            ' branches below overwrite this only when a stored or inherited context applies.
            SourceUserComboBox.Text = Environment.UserDomainName & ResourceStrings.Ѕ() & Environment.UserName
            DestinationUserComboBox.Text = Environment.UserDomainName & ResourceStrings.Ѕ() & Environment.UserName
            ' Aliases are loaded before any selection, so SelectComboBoxItem can find the saved
            ' name among the items.
            GetStoredCredentialAliases()
            ' Only UseStoredProfile selects the stored-credential button for the source; every
            ' other type falls to the current account.
            If taskSettings.SourceSite.UserContextType = Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseStoredProfile Then
                SourceStoredCredentialRadioButton.Checked = True
                '' select the entry in combo box if it is same entry stored, otherwise keep it as it is
                If ControlHost.CredentialStore.CredentialExists(taskSettings.SourceSite.UserContextName) Then

                    ' When the alias is still in the store, it is selected and the password box
                    ' gets the bfu text and bfv tag; Save treats unchanged bfu text as "keep the
                    ' stored password".
                    SelectComboBoxItem(SourceUserComboBox, taskSettings.SourceSite.UserContextName)

                    SourcePasswordTextBox.Text = ResourceStrings.bfu()
                    SourcePasswordTextBox.Tag = ResourceStrings.bfv()

                Else
                    ' When the alias is gone from the store, the name is kept as plain text and
                    ' focus moves to the password box, so that Save will add it again as a new
                    ' credential.
                    SourceUserComboBox.Text = taskSettings.SourceSite.UserContextName
                    SourcePasswordTextBox.Focus()
                End If
            Else
                SourceEffectiveAccountRadioButton.Checked = True
            End If

            Select Case taskSettings.DestinationSite.UserContextType
                Case Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseCurrentContext
                    DestinationEffectiveAccountRadioButton.Checked = True
                Case Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseInherited
                    DestinationStoredCredentialRadioButton.Checked = True
                    ' The source site's name is shown here, and Save records a checked stored
                    ' button as UseStoredProfile, so an inherited context becomes an explicit
                    ' stored profile on the next save.
                    DestinationUserComboBox.Text = taskSettings.SourceSite.UserContextName
                    DestinationPasswordTextBox.Focus()

                ' Every other type, UseStoredProfile included, follows the same path as the source
                ' site above.
                Case Else
                    DestinationStoredCredentialRadioButton.Checked = True
                    '' select the entry in combo box if it is same entry stored, otherwise keep it as it is
                    If ControlHost.CredentialStore.CredentialExists(taskSettings.DestinationSite.UserContextName) Then

                        SelectComboBoxItem(DestinationUserComboBox, taskSettings.DestinationSite.UserContextName)

                        DestinationPasswordTextBox.Text = ResourceStrings.bfu()
                        DestinationPasswordTextBox.Tag = ResourceStrings.bfv()

                    Else

                        DestinationUserComboBox.Text = taskSettings.DestinationSite.UserContextName
                        DestinationPasswordTextBox.Focus()
                    End If
            End Select
        Catch ex As Exception
            ' Errors are only logged; the Finally block still runs the base Load.
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.bxf(), ResourceStrings.bal(), ex.Message)
        Finally
            ControlHost.NativeMethods.SetForegroundWindow(IntPtr.Zero)
            MyBase.Load()
            ' This runs after MyBase.Load, so the page ends dirty whatever state base loading
            ' leaves.
            MyBase.IsDirty = True
        End Try
    End Sub

    Public Overrides Sub Save()
        Try

            ''~~~~~~~~ Source Site
            Dim username As String = SourceUserComboBox.Text.Trim()
            ' The password is taken untrimmed, while the name is trimmed both for the store lookup
            ' and for the setting.
            Dim password As String = SourcePasswordTextBox.Text

            ' When neither radio button is checked, both branches are skipped and the source
            ' settings keep their earlier values.
            If SourceEffectiveAccountRadioButton.Checked Then
                taskSettings.SourceSite.UserContextType = Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseCurrentContext
                ' Choosing the current account clears the name, so an old alias is not kept
                ' alongside UseCurrentContext.
                taskSettings.SourceSite.UserContextName = String.Empty
            ElseIf SourceStoredCredentialRadioButton.Checked Then
                taskSettings.SourceSite.UserContextType = Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseStoredProfile
                taskSettings.SourceSite.UserContextName = SourceUserComboBox.Text.Trim()
                ' An existing alias is updated only when the password differs from bfu; a new
                ' alias is added with whatever was typed, which may be empty.
                If ControlHost.CredentialStore.CredentialExists(username) Then

                    ' Example: Load put bfu in the box and the user left it, so Compare returns 0
                    ' and the stored password stays; any edit makes the text differ and triggers
                    ' UpdateCredential. The comparison ignores case.
                    If String.Compare(ResourceStrings.bfu(), password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        ControlHost.CredentialStore.UpdateCredential(username, password)
                    End If
                Else
                    ControlHost.CredentialStore.AddCredential(username, password)
                End If
            End If

            ''~~~~~~~~ Destination Site
            username = DestinationUserComboBox.Text.Trim()
            password = DestinationPasswordTextBox.Text
            If DestinationEffectiveAccountRadioButton.Checked Then
                taskSettings.DestinationSite.UserContextType = Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseCurrentContext
                taskSettings.DestinationSite.UserContextName = String.Empty
            ElseIf DestinationStoredCredentialRadioButton.Checked Then
                taskSettings.DestinationSite.UserContextType = Pelvera.XPlica.Exporting.Model.SiteCredentialType.UseStoredProfile
                taskSettings.DestinationSite.UserContextName = DestinationUserComboBox.Text.Trim()
                If ControlHost.CredentialStore.CredentialExists(username) Then
                    If String.Compare(ResourceStrings.bfu(), password, StringComparison.InvariantCultureIgnoreCase) <> 0 Then
                        ControlHost.CredentialStore.UpdateCredential(username, password)
                    End If
                Else
                    ControlHost.CredentialStore.AddCredential(username, password)
                End If
            End If
        Catch ex As Exception
            ' A failure partway through leaves earlier changes to the settings and the store in
            ' place, and base Save still runs.
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.bxf(), ResourceStrings.µ(), ex.Message)
        Finally
            MyBase.Save()
        End Try

    End Sub

    ''' <summary>
    ''' Only sites set to a stored credential are checked; a site on the current account passes
    ''' without a name. An exception is logged and the method then returns True.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Dim username As String = SourceUserComboBox.Text.Trim()
        Dim destinationUsername As String = DestinationUserComboBox.Text.Trim()

        Try
            If SourceStoredCredentialRadioButton.Checked Then
                If String.IsNullOrEmpty(username) Then

                    ShowValidationMessage(SourceUserComboBox, ResourceStrings.bfy(), ApplicationServices.AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return False
                Else
                    ' Or evaluates all four tests. Example: deleting the user part of Load's
                    ' default leaves text ending in Ѕ, which is rejected here.
                    If username.Trim().StartsWith(ResourceStrings.Ѕ()) Or username.Trim().EndsWith(ResourceStrings.Ѕ()) Or username.Trim().StartsWith(ResourceStrings.bfz()) Or username.Trim().EndsWith(ResourceStrings.bfz()) Then

                        ShowValidationMessage(SourceUserComboBox, ResourceStrings.bga(), ApplicationServices.AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        Return False
                    End If
                End If
            End If

            If DestinationStoredCredentialRadioButton.Checked = True Then
                If String.IsNullOrEmpty(destinationUsername) Then

                    ShowValidationMessage(DestinationUserComboBox, ResourceStrings.bfy(), ApplicationServices.AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return False
                Else
                    ' These are the same rules as for the source name, applied to the destination
                    ' box.
                    If destinationUsername.Trim().StartsWith(ResourceStrings.Ѕ()) Or destinationUsername.Trim().EndsWith(ResourceStrings.Ѕ()) Or destinationUsername.Trim().StartsWith(ResourceStrings.bfz()) Or destinationUsername.Trim().EndsWith(ResourceStrings.bfz()) Then

                        ShowValidationMessage(DestinationUserComboBox, ResourceStrings.bga(), ApplicationServices.AppHost.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.bxf(), ResourceStrings.bby(), ex.Message)
        End Try
        Return True
    End Function

    Private Sub SourceCredentialType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceEffectiveAccountRadioButton.CheckedChanged, SourceEffectiveAccountRadioButton.CheckedChanged
        ' The stored-credential button alone decides whether the name, browse and password inputs
        ' are usable.
        Dim _state As Boolean = SourceStoredCredentialRadioButton.Checked()

        SourceUserLabel.Enabled = _state
        SourcePasswordLabel.Enabled = _state
        SourceUserPanel.Enabled = _state
        SourceUserComboBox.Enabled = _state
        SourceBrowseButton.Enabled = _state
        SourcePasswordTextBox.Enabled = _state
    End Sub

    Private Sub DestinationCredentialType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationStoredCredentialRadioButton.CheckedChanged, DestinationEffectiveAccountRadioButton.CheckedChanged
        ' Both destination buttons are handled here, so switching either way refreshes the enabled
        ' state.
        Dim _state As Boolean = DestinationStoredCredentialRadioButton.Checked()

        DestinationUserLabel.Enabled = _state
        DestinationPasswordLabel.Enabled = _state
        DestinationUserPanel.Enabled = _state
        DestinationUserComboBox.Enabled = _state
        DestinationBrowseButton.Enabled = _state
        DestinationPasswordTextBox.Enabled = _state
    End Sub

    ''' <summary>
    ''' Code-driven changes also raise this handler, including bfu being written in Load and in the
    ''' selection handlers, so those changes call RemoveCredentialWithoutPrompt as well.
    ''' </summary>
    Private Sub SourcePasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourcePasswordTextBox.TextChanged
        RemoveCredentialWithoutPrompt()
        MyBase.IsDirty = True
    End Sub

    Private Sub DestinationPasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationPasswordTextBox.TextChanged
        RemoveCredentialWithoutPrompt()
        MyBase.IsDirty = True
    End Sub

    Private Sub SourceUserComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SourceUserComboBox.KeyPress
        RemoveCredentialWithoutPrompt()
        ' Typing a name clears the password, so the new name is never saved with the bfu text left
        ' from an earlier alias.
        SourcePasswordTextBox.Text = ""
        MyBase.IsDirty = True
    End Sub

    Private Sub SourceUserComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceUserComboBox.SelectedIndexChanged
        ' When the text matches a stored alias, the password box is refilled with bfu and bfv, as
        ' in Load.
        If ControlHost.CredentialStore.CredentialExists(SourceUserComboBox.Text) Then
            SelectComboBoxItem(SourceUserComboBox, SourceUserComboBox.Text)

            SourcePasswordTextBox.Text = ResourceStrings.bfu()
            SourcePasswordTextBox.Tag = ResourceStrings.bfv()

        End If

        RemoveCredentialWithoutPrompt()
        MyBase.IsDirty = True
    End Sub

    Private Sub SourceUserComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceUserComboBox.SelectionChangeCommitted
        MyBase.IsDirty = True
        ' SelectionChangeCommitted fires only on a user pick, not when code sets SelectedIndex, so
        ' only user picks empty the password box here.
        SourcePasswordTextBox.Text = ""
        RemoveCredentialWithoutPrompt()
    End Sub

    Private Sub DestinationUserComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DestinationUserComboBox.KeyPress
        RemoveCredentialWithoutPrompt()
        DestinationPasswordTextBox.Text = ""
        MyBase.IsDirty = True
    End Sub

    Private Sub DestinationUserComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationUserComboBox.SelectedIndexChanged
        If ControlHost.CredentialStore.CredentialExists(DestinationUserComboBox.Text) Then

            SelectComboBoxItem(DestinationUserComboBox, DestinationUserComboBox.Text)

            DestinationPasswordTextBox.Text = ResourceStrings.bfu()
            DestinationPasswordTextBox.Tag = ResourceStrings.bfv()

        End If
        RemoveCredentialWithoutPrompt()
        MyBase.IsDirty = True
    End Sub

    Private Sub DestinationUserComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationUserComboBox.SelectionChangeCommitted
        MyBase.IsDirty = True
        DestinationPasswordTextBox.Text = ""
        RemoveCredentialWithoutPrompt()
    End Sub

    Private Sub btnCredentialAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DestinationBrowseButton.Click, SourceBrowseButton.Click
        ' The dialog is shown modally and disposed once closed; aliases are then reloaded so
        ' entries added in the dialog can be picked in either box.
        Dim frmAddCredential As New App.Levels.HelpDialog()
        frmAddCredential.ShowDialog(Me)
        frmAddCredential.Dispose()
        GetStoredCredentialAliases()
        MyBase.IsDirty = True
    End Sub

    ' gets the aliases of stored credentials and loaded to combo box
    Private Sub GetStoredCredentialAliases()
        ' Clearing first keeps repeated calls, such as one after each dialog, from duplicating
        ' entries.
        SourceUserComboBox.Items.Clear()
        SourceUserComboBox.Items.AddRange(ControlHost.CredentialStore.GetAliases())

        DestinationUserComboBox.Items.Clear()
        DestinationUserComboBox.Items.AddRange(ControlHost.CredentialStore.GetAliases())

    End Sub

    '' selects the matching entry in combo box
    Private Sub SelectComboBoxItem(ByVal cbo As ComboBox, ByVal text As String)
        Try
            ' FindStringExact ignores case and returns -1 when nothing matches, which clears the
            ' selection. Example: items {"a","b"} and text "B" give index 1.
            Dim idx As Integer = cbo.FindStringExact(text)
            ' With an empty item list, the selection is left untouched.
            If cbo.Items.Count > 0 Then
                cbo.SelectedIndex = idx
            End If
        Catch ex As Exception
            ' Errors here are logged, not shown to the user.
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.bfs(), ResourceStrings.bbm(), ex.Message)
        End Try
    End Sub


    Private Sub SourceHelpIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceHelpIcon.Click
        ' The help directory is joined with a page name and passed as an argument to the bfp
        ' program; the destination icon passes bwv instead of bfq. Process.Start exceptions are
        ' not caught here.
        System.Diagnostics.Process.Start(ResourceStrings.bfp(), ControlHost.CredentialParser.GetHelpDirectory() & ResourceStrings.bfq())
    End Sub

    Private Sub DestinationHelpIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DestinationHelpIcon.Click
        System.Diagnostics.Process.Start(ResourceStrings.bfp(), ControlHost.CredentialParser.GetHelpDirectory() & ResourceStrings.bwv())
    End Sub

End Class
End Namespace
