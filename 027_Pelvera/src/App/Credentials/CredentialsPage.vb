' Lets a wizard page choose between inheriting credentials and assigning a named profile kept in
' ApplicationHost.ProfileStore, storing the choice in the shared WizardContext. UpdateView loads
' the profile names and copies the context onto the radio buttons, combo box and password box.
' Update writes the page back to the context, adds a new profile or changes a password, and marks
' the wizard dirty. DoesPageContainValidData blocks leaving the page when assign mode has no
' profile name. The event handlers keep the modified flag, the login panel state and the password
' box in step with the user's edits.
Namespace App.Credentials
Partial Friend Class CredentialsPage

#Region "Objects"

    ''' <summary>
    ''' Shared wizard state: UpdateView reads the credentials from it and Update writes them back.
    ''' </summary>
    Dim _context As SourceModels.WizardContext

#End Region

#Region "Constructor"

    Friend Sub New(ByVal _splConfig As SourceModels.WizardContext)
        MyBase.New()
        _context = _splConfig

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Names are reloaded first so SelectComboItem can find the stored user. A known user gets the
    ''' Strings2.crz text in the password box, and Update treats that text as "keep the stored
    ''' password". An unknown name is only typed into the combo, and focus goes to the password box.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        LoadUserNames()
        ' Both radios are set explicitly, and each change raises
        ' rdinheritFromPermLavel_CheckedChanged, which enables or disables the login panel.
        If (_context.GetCredentials().InheritCredentials()) Then
            rdinheritFromPermLavel.Checked = True
            rdAssignPermLevel.Checked = False
        Else
            rdAssignPermLevel.Checked = True
            rdinheritFromPermLavel.Checked = False
            If ApplicationHost.ProfileStore.ContainsUser(_context.GetCredentials().UserName()) Then
                SelectComboItem(ProfileComboBox, _context.GetCredentials().UserName())
                txtUserPassword.Text = App.Wizard.Strings2.crz()
                txtUserPassword.Tag = App.Wizard.Strings2.csa()
            Else
                ProfileComboBox.Text = _context.GetCredentials().UserName()
                txtUserPassword.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Text is trimmed, so a name typed as " bob " is saved and looked up as "bob".
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()

        Dim selectedUserName As String
        Dim selectedUserPass As String
        selectedUserName = Trim(ProfileComboBox.Text)
        selectedUserPass = Trim(txtUserPassword.Text)
        If rdinheritFromPermLavel.Checked Then
            _context.GetCredentials().SetInheritCredentials(True)
            ' Inherit mode clears the user name and turns credentials off, whatever the combo
            ' still shows.
            _context.GetCredentials().SetUserName(String.Empty)
            _context.GetCredentials().SetUseCredentials(False)
        Else
            _context.GetCredentials().SetInheritCredentials(False)
            _context.GetCredentials().SetUserName(selectedUserName)
            _context.GetCredentials().SetUseCredentials(True)

            ' If the user name belongs to the user names collection
            If ApplicationHost.ProfileStore.ContainsUser(selectedUserName) Then
                ' If the box still holds the Strings2.crz text, compared ignoring case, the stored
                ' password is left as it is.
                If selectedUserPass.Equals(App.Wizard.Strings2.crz(), StringComparison.InvariantCultureIgnoreCase) = False Then
                    ApplicationHost.ProfileStore.UpdatePassword(selectedUserName, selectedUserPass)
                End If
                ' If it is a new user
            Else
                ' The new profile is reloaded into the combo so that it appears in the list.
                ApplicationHost.ProfileStore.AddUser(selectedUserName, selectedUserPass)
                LoadUserNames()
            End If
        End If
        ' The wizard is marked dirty in both modes, even when nothing changed.
        GetWizard().SetDirty(Me)
    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If MyBase.DoesPageContainValidData() = False Then
            Return False
        End If

        ' Only assign mode needs a name, and a name of spaces alone counts as empty.
        If rdAssignPermLevel.Checked AndAlso _
           Trim(ProfileComboBox.Text) = String.Empty Then
            ShowValidationError(ProfileComboBox, App.Wizard.Strings2.csd())
            If ProfileComboBox.CanFocus Then
                ProfileComboBox.Focus()
            End If
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Typing a name drops the password shown for the old selection.
    ''' </summary>
    Private Sub ProfileComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileComboBox.KeyPress
        txtUserPassword.Text = ""
    End Sub
    ''' <summary>
    ''' The item is reselected by its own text, and the password box gets the Strings2.crz text, so
    ''' Update will not overwrite the stored password.
    ''' </summary>
    Private Sub ProfileComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileComboBox.SelectedIndexChanged
        SetModified(True)
        ClearValidationError(ProfileComboBox)
        SelectComboItem(ProfileComboBox, ProfileComboBox.Text)
        txtUserPassword.Text = App.Wizard.Strings2.crz()
        txtUserPassword.Tag = App.Wizard.Strings2.csa()
    End Sub
    Private Sub LoadUserNames()
        ProfileComboBox.Items.Clear()
        ProfileComboBox.Items.AddRange(ApplicationHost.ProfileStore.GetUserNames())
    End Sub
    ''' <summary>
    ''' FindStringExact returns -1 when nothing matches, which clears the selection. An empty list
    ''' is skipped. Exceptions are logged and not rethrown.
    ''' </summary>
    Private Sub SelectComboItem(ByVal cmbSelectedList As System.Windows.Forms.ComboBox, ByVal strSearchTerm As String)
        Try
            Dim itemIndex As Integer

            itemIndex = cmbSelectedList.FindStringExact(strSearchTerm)

            If (cmbSelectedList.Items.Count > 0) Then
                cmbSelectedList.SelectedIndex = itemIndex
            End If
        Catch objEx As Exception
            LoggerProvider.LogManager.Instance().WriteToLog(App.Wizard.Strings2.esf(), App.Wizard.Strings2.csc(), objEx.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The names are reloaded after the dialog closes, whatever it returns, because the profile
    ''' store may have changed.
    ''' </summary>
    Private Sub ManageButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManageButton.Click

        Using objAddUser As New Dialogs.ManageProfilesDialog
            objAddUser.ShowDialog(Me)
        End Using
        LoadUserNames()
        SetModified(True)
    End Sub

    Private Sub txtUserPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserPassword.TextChanged
        SetModified(True)
    End Sub
    Private Sub ProfileComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileComboBox.SelectionChangeCommitted
        txtUserPassword.Text = ""
    End Sub

    ''' <summary>
    ''' This one handler covers both radios: it fires whenever this button flips and reads the
    ''' assign radio's state.
    ''' </summary>
    Private Sub rdinheritFromPermLavel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdinheritFromPermLavel.CheckedChanged

        SetModified(True)
        Dim _rdAssignPermLevelIsChecked As Boolean = rdAssignPermLevel.Checked

        If (_rdAssignPermLevelIsChecked) Then
            pnlLogin.Enabled = True
            HelpPictureBox.Visible = True
            HelpToolTip.SetToolTip(HelpPictureBox, App.Wizard.Strings2.ekk())
        Else
            pnlLogin.Enabled = False
            HelpPictureBox.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Starts an external process, passing the help directory between two Strings2 values as its
    ''' argument.
    ''' </summary>
    Private Sub HelpPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpPictureBox.Click
        System.Diagnostics.Process.Start(App.Wizard.Strings2.ekg(), String.Concat(App.Wizard.Strings2.ekh(), _
                                                                       ApplicationHost.AppDirectories.HelpDirectory(), _
                                                                                       App.Wizard.Strings2.ese()))
    End Sub
End Class
End Namespace
