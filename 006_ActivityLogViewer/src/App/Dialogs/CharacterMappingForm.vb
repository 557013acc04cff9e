' Lets the user browse, create, edit and delete named character-mapping profiles, each a list of
' find-what/replace-with pairs kept in a ProfileStore. When the form is shown, the store is
' created and the list box is filled, and selecting a profile loads its rows into MappingGrid. New
' and Edit lock the profile list and unlock the name box and grid, and Save or Cancel lock them
' again. The name box's Tag holds the profile name as it was before editing, or empty for a new
' profile, and Save compares it with the text to decide whether a profile must be created.
Namespace App.Dialogs
Public Class CharacterMappingForm
    ''' <summary>
    ''' Shared by every handler. It is created in FillCharacterMappingProfileListBox and released on
    ''' closing, so the handlers that use it rely on the form having been shown first.
    ''' </summary>
    Dim objMappingSetting As ProfileStore
    Private Sub CharacterMappingForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        objMappingSetting = Nothing
    End Sub

    Private Sub CharacterMappingForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Repaints the form before the store is read and the list is filled.
        Me.Refresh()
        Call FillCharacterMappingProfileListBox()
    End Sub

    Private Sub NewProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewProfile_Button.Click
        CharacterMappingNameTextBox.Text = ""
        ' An empty Tag marks a new profile, so Save treats any non-empty name as new and checks it
        ' for duplicates.
        CharacterMappingNameTextBox.Tag = ""
        CharacterMappingNameTextBox.ReadOnly = False
        ProfilePanel.Enabled = False
        MappingGrid.SetEditable(True)
        Call MappingGrid.ResetMappings()
        MappingButtonsPanel.Enabled = True
        Call MappingGrid.StartEditing("")
    End Sub

    Private Sub EditProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditProfile_Button.Click
        ' Keeps the name from before editing, so Save can tell a rename (Tag differs from Text)
        ' from a save under the same name.
        CharacterMappingNameTextBox.Tag = CharacterMappingNameTextBox.Text
        CharacterMappingNameTextBox.ReadOnly = False
        ProfilePanel.Enabled = False
        MappingGrid.SetEditable(True)
        MappingButtonsPanel.Enabled = True
        Call MappingGrid.StartEditing("")
        Call MappingGrid.SetColumnWidth()
    End Sub

    Private Sub DeleteProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteProfile_Button.Click
        Dim objDeleteProfile As New ProfileUsageChecker
        ' Default profiles are refused before the user is asked to confirm.
        If objDeleteProfile.IsDefaultProfile(ProfilesListBox.SelectedItem) Then
            MessageBox.Show(CStr("Profile '" & ProfilesListBox.SelectedItem & "' can't be deleted. It is default profile."), _
                            "Character Mapping", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If MsgBox("Are you sure want to delete the '" & ProfilesListBox.SelectedItem & "' profile?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Character Mapping") = MsgBoxResult.Yes Then
            Dim iCurrentSelectedIndex As Integer
            ' Captured before removal, because RemoveAt shifts the later items; it is used to pick
            ' the neighbour to select next.
            iCurrentSelectedIndex = ProfilesListBox.SelectedIndex
            If objMappingSetting.DeleteProfile(ProfilesListBox.SelectedItem) Then
                objMappingSetting.Save()
                ProfilesListBox.Items.RemoveAt(iCurrentSelectedIndex)
            End If

            ' Selects the previous item, or the first one when the deleted item was at index 0.
            ' For example, deleting index 2 selects 1. Setting SelectedIndex raises
            ' SelectedIndexChanged, which reloads the grid.
            If ProfilesListBox.Items.Count > 0 Then
                If iCurrentSelectedIndex - 1 >= 0 Then
                    ProfilesListBox.SelectedIndex = iCurrentSelectedIndex - 1

                Else
                    ProfilesListBox.SelectedIndex = 0
                End If
            Else
                ' No profiles remain, so the editor is emptied and locked.
                ValidationErrorProvider.Clear()
                CharacterMappingNameTextBox.Text = ""
                CharacterMappingNameTextBox.ReadOnly = True
                MappingGrid.SetEditable(False)
                Call MappingGrid.ResetMappings()
                MappingButtonsPanel.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Also wired to the Cancel button's Click. A negative index means nothing is selected, so Edit
    ''' and Delete are disabled.
    ''' </summary>
    Private Sub ProfilesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesListBox.SelectedIndexChanged, MappingCancel_Button.Click
        If ProfilesListBox.SelectedIndex >= 0 Then
            CharacterMappingNameTextBox.Text = ProfilesListBox.SelectedItem
            MappingGrid.SetRows(objMappingSetting.FetchProfile(CharacterMappingNameTextBox.Text))
            EditProfile_Button.Enabled = True
            DeleteProfile_Button.Enabled = True
        Else
            EditProfile_Button.Enabled = False
            DeleteProfile_Button.Enabled = False
        End If

    End Sub

    Private Sub MappingSave_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MappingSave_Button.Click
        ' Trimmed first, so a name made only of spaces fails the empty check and stored names
        ' carry no edge spaces.
        CharacterMappingNameTextBox.Text = Trim(CharacterMappingNameTextBox.Text)

        If CharacterMappingNameTextBox.Text = "" Then
            ValidationErrorProvider.SetError(CharacterMappingNameTextBox, "Profile name cannot be empty.")
            Exit Sub
        End If

        ' The duplicate check runs only when the name differs from Tag, so re-saving an edited
        ' profile under its own name is allowed.
        If CharacterMappingNameTextBox.Tag <> CharacterMappingNameTextBox.Text Then
            If objMappingSetting.ProfileExists(CharacterMappingNameTextBox.Text) Then
                ValidationErrorProvider.SetError(CharacterMappingNameTextBox, "Profile '" + CharacterMappingNameTextBox.Text + "' already exists.")
                Exit Sub
            End If
        End If

        If MappingGrid.GetRows().Length = 0 Then
            ValidationErrorProvider.SetError(MappingGrid, "You must define atleast one character mapping.")
            Exit Sub
        End If

        ' With no stored profiles the list holds only the placeholder entries added in
        ' FillCharacterMappingProfileListBox, and they are removed before the first real name is
        ' appended.
        If objMappingSetting.FetchAllProfileNames.Count = 0 Then
            ProfilesListBox.Items.Clear()
        End If

        Dim objException As Exception
        ' A new or renamed profile is created in the store first; if that throws, the message is
        ' shown and nothing else is saved.
        If CharacterMappingNameTextBox.Text <> CharacterMappingNameTextBox.Tag Then
            Try
                objMappingSetting.Add(CharacterMappingNameTextBox.Text)
            Catch ex As Exception
                objException = ex
                MessageBox.Show("Unable to save profile '" + CharacterMappingNameTextBox.Text + "'. Details: " + objException.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try
        End If
        Dim rwSetting As DataRow
        ValidationErrorProvider.Clear()
        objMappingSetting.SetAsCurrentProfile(CharacterMappingNameTextBox.Text)

        Dim iCount As Integer = 1
        ' Each grid row becomes one pair under this profile name, read from its Find-What and
        ' Replace-with columns, and Save then persists them once after the loop.
        For Each rwSetting In MappingGrid.GetRows()
            objMappingSetting.Add(CharacterMappingNameTextBox.Text, rwSetting("Find-What"), rwSetting("Replace-with"))
            iCount = iCount + 1
        Next
        objMappingSetting.Save()

        ' A newly named profile is appended and selected, which raises SelectedIndexChanged and
        ' reloads the grid from the store.
        If CharacterMappingNameTextBox.Text <> CharacterMappingNameTextBox.Tag Then
            ProfilesListBox.Items.Add(CharacterMappingNameTextBox.Text)
            ProfilesListBox.SelectedIndex = ProfilesListBox.Items.Count - 1
        End If
        CharacterMappingNameTextBox.ReadOnly = True
        MappingGrid.SetEditable(False)
        ProfilePanel.Enabled = True
        ProfilesListBox.Enabled = True
        ProfilePanel.Focus()
        MappingButtonsPanel.Enabled = False
        MappingGrid.EndEditing()
    End Sub

    Private Sub MappingCancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MappingCancel_Button.Click
        ' With a profile selected, the grid is restored from the store and unsaved edits are
        ' discarded; otherwise the grid is emptied.
        If ProfilesListBox.SelectedIndex >= 0 Then
            Call MappingGrid.SetRows(objMappingSetting.FetchProfile(CharacterMappingNameTextBox.Text))
        Else
            Call MappingGrid.ResetMappings()
        End If
        CharacterMappingNameTextBox.ReadOnly = True
        MappingGrid.SetEditable(False)
        ProfilePanel.Enabled = True
        ProfilePanel.Focus()
        MappingButtonsPanel.Enabled = False
    End Sub
    Private Sub FillCharacterMappingProfileListBox()
        ' A fresh store is built each time the list is filled.
        objMappingSetting = New ProfileStore
        ProfilesListBox.Items.Clear()
        Dim strProfileName As String
        For Each strProfileName In objMappingSetting.FetchAllProfileNames
            ProfilesListBox.Items.Add(strProfileName)
        Next
        ' With no stored profiles, the list shows two placeholder names and stays disabled so they
        ' can't be selected. Otherwise the first profile is selected, which loads it through
        ' SelectedIndexChanged.
        If ProfilesListBox.Items.Count = 0 Then
            ProfilesListBox.Enabled = False
            ProfilesListBox.Items.Add("currentUser")
            ProfilesListBox.Items.Add("<default>")
        Else
            ProfilesListBox.Enabled = True
            ProfilesListBox.SelectedIndex = 0
        End If
    End Sub
End Class
End Namespace
