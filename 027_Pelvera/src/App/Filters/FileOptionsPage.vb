' A wizard page that decides how an import treats files that already exist at the destination.
' UpdateView copies the ImportSettings of the wizard given to the constructor into radio buttons,
' text boxes and checkboxes. Update writes the controls back to the same settings object.
' DoesPageContainValidData rejects a "create file with a different name" choice that has no prefix
' and no suffix, or that contains characters which are not allowed in file names. The change
' handlers enable or disable dependent controls and report each edit through OnSettingsChanged.
#Region "Imports"

Imports System.Windows.Forms
Imports ImportModel
Imports AppEnvironmentHost
Imports WizardFramework

#End Region

Namespace App.Filters
Friend Class FileOptionsPage
    Inherits WizardPageBase

#Region "Fields"

    ' The Progress Wizard object to which this page belongs to
    Private progressWizard As ContentSource

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The wizard is kept so that every other method can reach its ImportSettings; it is not
    ''' checked for Nothing, and each method dereferences it.
    ''' </summary>
    Friend Sub New(ByVal wizard As ContentSource)
        MyBase.New()

        Me.progressWizard = wizard

        Me.InitializeComponent()
    End Sub

#End Region

#Region "New Code"

    Public Overloads Overrides Sub UpdateView()
        MyBase.UpdateView()

        ' For this wizard type, CreateNewVersion is forced into the settings before the Select
        ' below runs, so CreateNewVersionRadioButton always ends up checked and the existing-file
        ' choices are hidden.
        If CType(Me.progressWizard, ConfigurationSource).WizardType = FilePageTitle Then
            Me.progressWizard.ImportSettings.SetExistingFileSettings( _
                FileSettingsEnums.ExistingFileSettingsOptions.CreateNewVersion)

            Me.FileOptionsPanel.Visible = False
            Me.CheckedOutFillerPanel.Visible = False
            Me.SupressVersionCheckbox.Visible = True
            Me.SupressVersionCheckbox.Checked = Me.progressWizard.ImportSettings.SupressVersioning
        Else
            Me.SupressVersionCheckbox.Visible = False
        End If

        ' An ExistingFileSettings value not listed here leaves the radio buttons unchanged. The
        ' prefix and suffix are loaded only for CreateFileWithDiffName.
        Select Case Me.progressWizard.ImportSettings.ExistingFileSettings
            Case FileSettingsEnums.ExistingFileSettingsOptions.DoNotOverwrite
                Me.DonotOverwriteFileRadioButton.Checked = True

            Case FileSettingsEnums.ExistingFileSettingsOptions.OverwriteFile
                Me.OverwriteFileRadioButton.Checked = True

            Case FileSettingsEnums.ExistingFileSettingsOptions.CreateFileWithDiffName
                Me.CreateNewFileRadioButton.Checked = True
                Me.PrependTextBox.Text = Me.progressWizard.ImportSettings.ExistingFilePrefix
                Me.AppendTextBox.Text = Me.progressWizard.ImportSettings.ExistingFileSuffix

            Case FileSettingsEnums.ExistingFileSettingsOptions.CreateNewVersion
                Me.CreateNewVersionRadioButton.Checked = True

                ' The checked-out user choice is shown only under CreateNewVersion, matching the
                ' only branch of Update that writes SameFileSettings.
                Select Case Me.progressWizard.ImportSettings.SameFileSettings
                    Case FileSettingsEnums.CheckedOutUserOptions.LeaveAsIs
                        Me.CULeaveAsIsOption.Checked = True

                    Case FileSettingsEnums.CheckedOutUserOptions.OverwriteSameFile
                        Me.CUOverwriteOption.Checked = True

                    Case FileSettingsEnums.CheckedOutUserOptions.CheckInTheSame
                        Me.CUCheckinOption.Checked = True
                End Select
        End Select

        ' The checkbox is the inverse of the setting: True leaves it unchecked. Update applies the
        ' same inversion, so loading and then saving keeps the value.
        If Me.progressWizard.ImportSettings.MigrateWithErrorsOrWarnings Then
            Me.MigrateWithErrorsOrWaningsCheckbox.Checked = False
        Else
            Me.MigrateWithErrorsOrWaningsCheckbox.Checked = True
        End If

        ' For a document migration the loaded values stay visible, but the user cannot change
        ' them.
        If Me.progressWizard.IsDocumentMigration Then
            Me.FileOptionsPanel.Enabled = False
            Me.CheckedOutOptionsPanel.Enabled = False
        End If
    End Sub

    ''Checks whether the current page contains valid data or not
    Public Overloads Overrides Function DoesPageContainValidData() As Boolean
        'Call the base class function
        If Not MyBase.DoesPageContainValidData() Then
            Return False
        End If

        ' Because the text is trimmed, whitespace-only text counts as empty. For example, a prefix
        ' of "  " with an empty suffix is rejected.
        If Me.CreateNewFileRadioButton.Checked And _
            String.IsNullOrEmpty(Me.PrependTextBox.Text.Trim()) And _
            String.IsNullOrEmpty(Me.AppendTextBox.Text.Trim()) Then
            Me.ShowErrorProvider(Me.CreateNewFileRadioButton, CreateExtensionForExistingFile)
            Return False
        End If

        ' Each trimmed field is checked separately, so one empty field passes. For example, prefix
        ' "a:b" fails because ':' is in the bad-character list.
        If Me.CreateNewFileRadioButton.Checked And (Not Me.ValidatePrefixSuffix(Me.PrependTextBox.Text.Trim()) Or Not Me.ValidatePrefixSuffix(Me.AppendTextBox.Text.Trim())) Then
            Me.ShowErrorProvider(Me.CreateNewFileRadioButton, PrefixBadCharacters)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The radio buttons are tested in order. The final Else covers CreateNewVersion and also the
    ''' case where no option is checked.
    ''' </summary>
    Public Overloads Overrides Sub Update()
        MyBase.Update()

        If Me.DonotOverwriteFileRadioButton.Checked Then
            Me.progressWizard.ImportSettings.SetExistingFileSettings( _
                FileSettingsEnums.ExistingFileSettingsOptions.DoNotOverwrite)
        ElseIf Me.OverwriteFileRadioButton.Checked Then
            Me.progressWizard.ImportSettings.SetExistingFileSettings( _
                FileSettingsEnums.ExistingFileSettingsOptions.OverwriteFile)
        ElseIf Me.CreateNewFileRadioButton.Checked Then
            Me.progressWizard.ImportSettings.SetExistingFileSettings( _
                FileSettingsEnums.ExistingFileSettingsOptions.CreateFileWithDiffName)

            Me.progressWizard.ImportSettings.ExistingFilePrefix = Me.PrependTextBox.Text
            Me.progressWizard.ImportSettings.ExistingFileSuffix = Me.AppendTextBox.Text
        Else
            Me.progressWizard.ImportSettings.SetExistingFileSettings( _
                FileSettingsEnums.ExistingFileSettingsOptions.CreateNewVersion)

            If Me.CULeaveAsIsOption.Checked Then
                Me.progressWizard.ImportSettings.SameFileSettings = _
                    FileSettingsEnums.CheckedOutUserOptions.LeaveAsIs
            ElseIf Me.CUOverwriteOption.Checked Then
                Me.progressWizard.ImportSettings.SameFileSettings = _
                    FileSettingsEnums.CheckedOutUserOptions.OverwriteSameFile
            ElseIf Me.CUCheckinOption.Checked Then
                Me.progressWizard.ImportSettings.SameFileSettings = _
                    FileSettingsEnums.CheckedOutUserOptions.CheckInTheSame
            Else
                Me.progressWizard.ImportSettings.SameFileSettings = _
                    FileSettingsEnums.CheckedOutUserOptions.CheckInTheSame
            End If
        End If


        If Me.MigrateWithErrorsOrWaningsCheckbox.Checked Then
            Me.progressWizard.ImportSettings.MigrateWithErrorsOrWarnings = False
        Else
            Me.progressWizard.ImportSettings.MigrateWithErrorsOrWarnings = True
        End If

        ' SupressVersioning is written only for this wizard type; otherwise the previous value in
        ' the settings is kept.
        If CType(Me.progressWizard, ConfigurationSource).WizardType = FilePageTitle Then
            If Me.SupressVersionCheckbox.Checked Then
                Me.progressWizard.ImportSettings.SupressVersioning = True
            Else
                Me.progressWizard.ImportSettings.SupressVersioning = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four radio buttons. It fires both for the button being unchecked and
    ''' for the button being checked, and it recomputes every dependent control from the current
    ''' state.
    ''' </summary>
    Private Sub FileSettingsRadioButtonCheckedChanged(ByVal sender As Object, _
        ByVal e As EventArgs) Handles OverwriteFileRadioButton.CheckedChanged, _
        CreateNewVersionRadioButton.CheckedChanged, _
        CreateNewFileRadioButton.CheckedChanged, DonotOverwriteFileRadioButton.CheckedChanged

        Me.CheckedOutOptionsPanel.Enabled = Me.CreateNewVersionRadioButton.Checked
        Me.AppendTextBox.Enabled = Me.CreateNewFileRadioButton.Checked
        Me.PrependTextBox.Enabled = Me.CreateNewFileRadioButton.Checked
        ' Leaving the "different name" option calls ClearExtensionForExistingFiles, then the
        ' change is reported.
        If Not Me.CreateNewFileRadioButton.Checked Then
            Me.ClearExtensionForExistingFiles()
        End If
        Me.OnSettingsChanged(True)
    End Sub

    Private Sub CheckedOutOptionChanged(ByVal sender As Object, _
        ByVal e As EventArgs) Handles CULeaveAsIsOption.CheckedChanged, _
            CUCheckinOption.CheckedChanged, CUOverwriteOption.CheckedChanged

        Me.OnSettingsChanged(True)
    End Sub

    Private Sub FileSettingsCheckBoxChanged(ByVal sender As Object, _
        ByVal e As EventArgs) Handles MigrateWithErrorsOrWaningsCheckbox.CheckedChanged

        Me.OnSettingsChanged(True)
    End Sub

    ''' <summary>
    ''' Every keystroke in either box calls ClearExtensionForExistingFiles before reporting the
    ''' change.
    ''' </summary>
    Private Sub PrependTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrependTextBox.TextChanged
        Me.ClearExtensionForExistingFiles()
        Me.OnSettingsChanged(True)
    End Sub
    Private Sub AppendTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AppendTextBox.TextChanged
        Me.ClearExtensionForExistingFiles()
        Me.OnSettingsChanged(True)
    End Sub
    ''' <summary>
    ''' Returns the characters \ / : * ? " &lt; &gt; |. The doubled quote in the literal is one
    ''' quote character, and a new array is built on each call.
    ''' </summary>
    Private Overloads Function GetInvalidRegexStringData() As Char()
        Dim BadCharacters As String = "\/:*?""<>|"
        Return BadCharacters.ToCharArray()
    End Function

    ''' <summary>
    ''' Returns True only when none of the characters from GetInvalidRegexStringData appear. An
    ''' empty string passes, which lets DoesPageContainValidData accept a prefix alone or a suffix
    ''' alone.
    ''' </summary>
    Private Overloads Function ValidatePrefixSuffix(ByVal inputText As String) As Boolean
        ''check for the invalid characters in the prefix/suffix field
        Return inputText.IndexOfAny(Me.GetInvalidRegexStringData()) = -1

    End Function
#End Region

End Class
End Namespace
