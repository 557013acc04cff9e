Namespace App.Credentials
Friend Class ExistingFileSettingsPage


    Friend Sub New(ByVal wizardData As SourceModels.WizardContext)
        MyBase.New()

        ' Context is assigned before InitializeComponent, so it is already set when the designer
        ' code runs.
        Context = wizardData

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    Public Overrides Sub UpdateView()
        MyBase.UpdateView()

        ' DirectCast throws InvalidCastException if Context is not a DocumentWithMacro. When
        ' ActionName matches the cwm resource string, the model's choice is forced to
        ' OverwriteExisting before the Select below reads it. Any saved choice is therefore
        ' replaced, and CheckedOutOption ends up selected.
        If DirectCast(Context, ApplicationHost.DocumentWithMacro).ActionName = App.Wizard.Strings2.cwm Then

            Context.ProfileData.ExistingFileSettings = SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteExisting
            HeaderPanel.Visible = False
            LeftPanel.Visible = False
            Me.ApplyAllCheckBox.Visible = True
            Me.ApplyAllCheckBox.Checked = Context.ProfileData.UpdateReferencesInWebParts
        Else
            Me.ApplyAllCheckBox.Visible = False
        End If
        ' If the stored value matches no case, no radio is set here.
        Select Case Context.ProfileData.ExistingFileSettings
            Case SourceModels.CheckOutSettings.ExistingFileSettingsOptions.DoNotOverwriteExisting

                OverwriteOption.Checked = True
            Case SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteExistingIgnoringCheckedOutFiles

                IgnoreOption.Checked = True
            Case SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteWithSpecificFilter

                RenameOption.Checked = True
                PrimaryNameTextBox.Text = Context.ProfileData.FileNameFilter
                SecondaryNameTextBox.Text = Context.ProfileData.FolderNameFilter
            Case SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteExisting

                CheckedOutOption.Checked = True
                ' If the stored user option matches none of the three cases, no sub-radio is
                ' checked, and Update later falls back to SkipCheckedOutFile.
                Select Case Context.ProfileData.CheckedOutUserOption
                    Case SourceModels.CheckOutSettings.CheckedOutUserOptions.CheckOutFileToObjectLevelConfiguredAccount

                        Me.CheckedOutSelfOption.Checked = True
                    Case SourceModels.CheckOutSettings.CheckedOutUserOptions.CheckOutFileToObjectOwningActiveDirectoryAccount

                        Me.CheckedOutOtherOption.Checked = True
                    Case SourceModels.CheckOutSettings.CheckedOutUserOptions.SkipCheckedOutFile

                        Me.CheckedOutNoneOption.Checked = True
                End Select
        End Select

        ' The check box shows the inverse of IgnoreCheckedOutFiles.
        If Context.ProfileData.IgnoreCheckedOutFiles Then
            Me.AutoCheckOutCheckBox.Checked = False
        Else
            Me.AutoCheckOutCheckBox.Checked = True
        End If

        ' This block runs after the radio assignments above, whose CheckedChanged handler sets
        ' CheckedOutPanel.Enabled. Because it comes last, the lock's disable is what remains.
        If Context.IsLocked Then
            HeaderPanel.Enabled = False
            CheckedOutPanel.Enabled = False
        End If

    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData() Then
            Return False
        End If
        ' Both filters are trimmed before testing, so whitespace-only input counts as empty. The
        ' error is raised only when both are empty: a primary of "a" with an empty secondary
        ' passes this test.
        If RenameOption.Checked = True And String.IsNullOrEmpty(PrimaryNameTextBox.Text.Trim) And String.IsNullOrEmpty(SecondaryNameTextBox.Text.Trim) Then
            ShowValidationError(Me.RenameOption, App.Wizard.Strings2.eyq)
            Return False
        End If
        ' An empty name passes IsValidName because IndexOfAny returns -1, so a single blank filter
        ' is accepted here.
        If RenameOption.Checked = True And (Not IsValidName(PrimaryNameTextBox.Text.Trim()) Or Not IsValidName(SecondaryNameTextBox.Text.Trim())) Then
            ShowValidationError(Me.RenameOption, App.Wizard.Strings2.eyr)
            Return False
        End If

        Return True
    End Function

    Public Overrides Sub Update()
        MyBase.Update()

        If OverwriteOption.Checked Then
            Context.ProfileData.ExistingFileSettings = SourceModels.CheckOutSettings.ExistingFileSettingsOptions.DoNotOverwriteExisting
        ElseIf IgnoreOption.Checked Then
            Context.ProfileData.ExistingFileSettings = SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteExistingIgnoringCheckedOutFiles
        ElseIf RenameOption.Checked Then
            Context.ProfileData.ExistingFileSettings = SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteWithSpecificFilter
            ' The untrimmed text is stored, even though validation tested the trimmed text.
            Context.ProfileData.FileNameFilter = PrimaryNameTextBox.Text
            Context.ProfileData.FolderNameFilter = SecondaryNameTextBox.Text
        Else
            Context.ProfileData.ExistingFileSettings = SourceModels.CheckOutSettings.ExistingFileSettingsOptions.OverwriteExisting

            If CheckedOutSelfOption.Checked Then
                Context.ProfileData.CheckedOutUserOption = SourceModels.CheckOutSettings.CheckedOutUserOptions.CheckOutFileToObjectLevelConfiguredAccount
            ElseIf CheckedOutOtherOption.Checked Then
                Context.ProfileData.CheckedOutUserOption = SourceModels.CheckOutSettings.CheckedOutUserOptions.CheckOutFileToObjectOwningActiveDirectoryAccount
            ElseIf CheckedOutNoneOption.Checked Then
                Context.ProfileData.CheckedOutUserOption = SourceModels.CheckOutSettings.CheckedOutUserOptions.SkipCheckedOutFile
            Else
                Context.ProfileData.CheckedOutUserOption = SourceModels.CheckOutSettings.CheckedOutUserOptions.SkipCheckedOutFile
            End If
        End If
        ' This is the inverse of the mapping in UpdateView.
        If Me.AutoCheckOutCheckBox.Checked Then
            Context.ProfileData.IgnoreCheckedOutFiles = False
        Else
            Context.ProfileData.IgnoreCheckedOutFiles = True
        End If

        ' The web-part flag is written only under the same ActionName condition that made
        ' ApplyAllCheckBox visible. Otherwise the model value is left untouched.
        If DirectCast(Context, ApplicationHost.DocumentWithMacro).ActionName = App.Wizard.Strings2.cwm Then

            If ApplyAllCheckBox.Checked Then
                Context.ProfileData.UpdateReferencesInWebParts = True
            Else
                Context.ProfileData.UpdateReferencesInWebParts = False
            End If
        End If

    End Sub

#Region " Event Handlers "

    ''' <summary>
    ''' This handler is wired to all four radios, so one switch fires it twice: once for the radio
    ''' being cleared and once for the one being set. Both runs compute the same final state. The
    ''' validation error is raised on RenameOption, so it is cleared once that option is no longer
    ''' chosen.
    ''' </summary>
    Private Sub Radio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OverwriteOption.CheckedChanged, CheckedOutOption.CheckedChanged, IgnoreOption.CheckedChanged, RenameOption.CheckedChanged
        CheckedOutPanel.Enabled = CheckedOutOption.Checked
        Me.SecondaryNameTextBox.Enabled = RenameOption.Checked
        Me.PrimaryNameTextBox.Enabled = RenameOption.Checked
        If Not RenameOption.Checked Then
            Me.ClearValidationError()
        End If
        Me.SetDirty(True)
    End Sub

    Private Sub Radio_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedOutNoneOption.CheckedChanged, CheckedOutSelfOption.CheckedChanged, CheckedOutOtherOption.CheckedChanged
        Me.SetDirty(True)
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoCheckOutCheckBox.CheckedChanged
        Me.SetDirty(True)

    End Sub

    ''' <summary>
    ''' Editing either filter clears a shown error, so it does not linger until the next validation.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrimaryNameTextBox.TextChanged
        Me.ClearValidationError()
        Me.SetDirty(True)
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryNameTextBox.TextChanged
        Me.ClearValidationError()
        Me.SetDirty(True)
    End Sub

#End Region


#Region " Validation Code "

    ''' <summary>
    ''' The forbidden characters come from the eyp resource string, and a new array is built on
    ''' every call.
    ''' </summary>
    Private Function GetInvalidChars() As Char()
        Dim i As String = App.Wizard.Strings2.eyp

        Return i.ToCharArray()
    End Function

    Private Function IsValidName(ByVal value As String) As Boolean
        ' A name is valid only when none of its characters appear in the forbidden set.
        Return value.IndexOfAny(Me.GetInvalidChars()) < 0
    End Function

#End Region

End Class
End Namespace
