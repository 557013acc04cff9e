' Lets the user decide how an import treats files and folders that already exist at the target,
' whether items with errors or warnings are still imported and, for one task type, whether
' versions are suppressed. Load copies the shared TaskSettings held by the navigator into radio
' buttons, check boxes and text boxes, and locks parts of the page for incremental migrations and
' reimports. Validate checks the rename prepend and append text before Next or Finish. Save writes
' the control states back into the same TaskSettings and then calls the base Save. The
' CheckedChanged and TextChanged handlers keep dependent controls enabled, clear error icons and
' set IsDirty.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.Dockit.UIManagement.Dialogs
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Public Class FileOptionsPage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition
    ''' <summary>
    ''' The settings this page edits. The constructor sets it first, and Load then replaces it with
    ''' the navigator's TaskSettings, so Save writes into the object the navigator holds.
    ''' </summary>
    Private _taskSettings As TaskSettings

#Region " IWizardViewTransition Members"

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' An empty previous view name means there is nothing to go back to, so Back is offered
            ' only when a name exists.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or on any page when the wizard container reports
            ' that the object is not new. Because Or evaluates both operands,
            ' GetWizardObjectIsNewValue is called even when the first test is already True.
            Return (Navigator.NextViewName = String.Empty Or (WizardContainer.GetWizardObjectIsNewValue(ParentForm) = False))
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when a following view is named.
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ' The wizard application validates when the 'next' or 'finish'
    ' actions are selected, but not when the 'back' action is taken.
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

    Public Overrides Sub Load()
        MyBase.Load()
        ' MyBase.Load runs first. The cast needs the navigator to implement
        ' IFilesystemImporttoLibrary, otherwise DirectCast throws InvalidCastException.
        _taskSettings = DirectCast(Navigator, IFilesystemImporttoLibrary).Tasksettings

        ' An incremental migration forces the new-version and check-in-after-migration choices and
        ' disables the panels, so Save later stores Newversion and CheckInAfterMigration. Only the
        ' do-not-migrate folder button is cleared and no other folder button is set, so if none
        ' ends up checked, Save leaves FolderOptions.Option unchanged.
        If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
            FileOptionsPanel.Enabled = False
            CheckedOutOptionsPanel.Enabled = False
            CurrentUserCheckedOutGroupBox.Enabled = False
            DonotOverwriteFileRadioButton.Checked = False
            CreateNewVersionRadioButton.Checked = True
            CUCheckinOption.Checked = True
            FolderOptionsPanel.Enabled = False
            DontOverwriteFolderRadioButton.Checked = False
        Else
            FileOptionsPanel.Enabled = True
            ' Setting Checked on a radio button raises FileOptions_CheckedChanged, which updates
            ' the dependent enabled states. A stored Rename also restores its prepend and append
            ' text.
            Select Case _taskSettings.FileOptions.Option
                Case FileOptions.ExistingFileSettingsOptions.DoNotImport
                    DonotOverwriteFileRadioButton.Checked = True
                Case FileOptions.ExistingFileSettingsOptions.OverWrite
                    OverwriteFileRadioButton.Checked = True
                Case FileOptions.ExistingFileSettingsOptions.Rename
                    CreateNewFileRadioButton.Checked = True
                    PrependTextBox.Text = _taskSettings.FileOptions.PrependText
                    AppendTextBox.Text = _taskSettings.FileOptions.AppendText
                Case FileOptions.ExistingFileSettingsOptions.Newversion
                    CreateNewVersionRadioButton.Checked = True
                    ' The checked-out controls are enabled directly here, so they are usable as
                    ' soon as a stored Newversion is shown.
                    CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked
                    CurrentUserCheckedOutGroupBox.Enabled = CreateNewVersionRadioButton.Checked
                    'check the type
                    Select Case _taskSettings.FileOptions.UserCheckedOutAction
                        Case FileOptions.CheckedOutUserOptions.LeaveAsis
                            CULeaveAsIsOption.Checked = True
                        Case FileOptions.CheckedOutUserOptions.OverwriteCheckOut
                            CUOverwriteOption.Checked = True
                        Case FileOptions.CheckedOutUserOptions.CheckInAfterMigration
                            CUCheckinOption.Checked = True
                    End Select
            End Select

            ' An option value outside these three cases leaves the folder buttons as the designer
            ' set them.
            Select Case _taskSettings.FolderOptions.Option
                Case FolderOptions.ExistingFolderSettingsOption.DoNotMigrate
                    DontOverwriteFolderRadioButton.Checked = True
                Case FolderOptions.ExistingFolderSettingsOption.OverWrite
                    OverwriteFolderRadioButton.Checked = True
                Case FolderOptions.ExistingFolderSettingsOption.Rename
                    CreateNewFolderRadioButton.Checked = True
                    FolderPrependTextBox.Text = _taskSettings.FolderOptions.PrependText
                    FolderAppendTextBox.Text = _taskSettings.FolderOptions.AppendText
            End Select
        End If
        If _taskSettings.TaskType = Strings.Taskbase Then
            _taskSettings.FileOptions.Option = _
                FileOptions.ExistingFileSettingsOptions.Newversion
            ' For this task type the file option is forced to Newversion in the settings
            ' themselves, not only on screen.
            CreateNewVersionRadioButton.Checked = True
            ' The checked-out choice is shown from the settings, as for a stored Newversion, so Save
            ' keeps it.
            If Not _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                Select Case _taskSettings.FileOptions.UserCheckedOutAction
                    Case FileOptions.CheckedOutUserOptions.LeaveAsis
                        CULeaveAsIsOption.Checked = True
                    Case FileOptions.CheckedOutUserOptions.OverwriteCheckOut
                        CUOverwriteOption.Checked = True
                    Case FileOptions.CheckedOutUserOptions.CheckInAfterMigration
                        CUCheckinOption.Checked = True
                End Select
            End If
            ' The file choice panel is hidden and the suppress-version check box shows the stored
            ' value, which Save writes back only for this task type.
            FileOptionsPanel.Visible = False
            CheckedOutFillerPanel.Visible = False
            SupressVersionCheckbox.Visible = True
            SupressVersionCheckbox.Checked = _taskSettings.FileOptions.VersionSuppressRequired
        Else
            SupressVersionCheckbox.Visible = False
        End If

        ' The check box shows the inverse of DoNotImportWithErrors, and Save inverts it back. For
        ' example, a stored True shows an unchecked box.
        If _taskSettings.FileOptions.DoNotImportWithErrors = True Then
            MigrateWithErrorsOrWaningsCheckbox.Checked = False
        Else
            MigrateWithErrorsOrWaningsCheckbox.Checked = True
        End If
        ' This runs after everything above, so a reimport overrides any enabling done earlier. The
        ' folder options stay editable.
        If _taskSettings.IsTaskReimport Then
            FileOptionsPanel.Enabled = False
            CheckedOutOptionsPanel.Enabled = False
        End If
    End Sub


    Public Overrides Function Validate() As Boolean
        ' An exception inside the Try is caught, and the function then ends without a Return, so
        ' Visual Basic returns the Boolean default False and navigation is blocked.
        Try
            If MyBase.Validate = False Then Return False

            ' And does not short-circuit, so all three operands are evaluated. Text that is all
            ' spaces counts as empty after Trim. For example, prepend "  " and append "" fail this
            ' check.
            If CreateNewFileRadioButton.Checked _
            And String.IsNullOrEmpty(PrependTextBox.Text.Trim) _
                And String.IsNullOrEmpty(AppendTextBox.Text.Trim) Then

                SetError(CreateNewFileRadioButton, Strings.SpecifyAtLeastOneUniqueTokenNameForPrependOrAppend)
                Return False
            End If

            ' An empty prepend or append passes IsValidFileName, so this fails only when a
            ' non-empty token contains a disallowed character. For example, prepend "old" with an
            ' append holding one such character fails.
            If CreateNewFileRadioButton.Checked _
            And (IsValidFileName(PrependTextBox.Text.Trim) = False Or IsValidFileName(AppendTextBox.Text.Trim) = False) Then

                SetError(CreateNewFileRadioButton, Strings.SpecifyValidFileNameForPrependOrAppend)
                Return False
            End If

            ' These are the same two checks as for files, applied to the folder rename tokens.
            If CreateNewFolderRadioButton.Checked _
            And String.IsNullOrEmpty(FolderPrependTextBox.Text.Trim) _
                And String.IsNullOrEmpty(FolderAppendTextBox.Text.Trim) Then
                SetError(CreateNewFolderRadioButton, Strings.SpecifyAtLeastOneUniqueTokenNameForPrependOrAppend)
                Return False
            End If

            If CreateNewFolderRadioButton.Checked _
            And (IsValidFileName(FolderPrependTextBox.Text.Trim) = False Or IsValidFileName(FolderAppendTextBox.Text.Trim) = False) Then

                SetError(CreateNewFolderRadioButton, Strings.SpecifyValidFileNameForPrependOrAppend)
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The branches mirror Load. When none of the first three file buttons is checked, Newversion
    ''' is stored. The prepend and append text is saved untrimmed, although Validate checked trimmed
    ''' values.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If DonotOverwriteFileRadioButton.Checked Then
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.DoNotImport
            ElseIf OverwriteFileRadioButton.Checked Then
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.OverWrite
            ElseIf CreateNewFileRadioButton.Checked Then
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Rename
                _taskSettings.FileOptions.PrependText = PrependTextBox.Text
                _taskSettings.FileOptions.AppendText = AppendTextBox.Text
            Else
                _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Newversion
                If CULeaveAsIsOption.Checked Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.LeaveAsis
                ElseIf CUOverwriteOption.Checked Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.OverwriteCheckOut
                ElseIf CUCheckinOption.Checked Then
                    _taskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.CheckInAfterMigration
                Else
                    ' When no checked-out button is selected, CheckInAfterMigration is the value
                    ' stored.
                    _taskSettings.FileOptions.UserCheckedOutAction = _
                                FileOptions.CheckedOutUserOptions.CheckInAfterMigration
                End If
            End If
            ' If no folder button is checked, FolderOptions.Option keeps its previous value.
            If DontOverwriteFolderRadioButton.Checked Then
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.DoNotMigrate
            ElseIf OverwriteFolderRadioButton.Checked Then
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.OverWrite
            ElseIf CreateNewFolderRadioButton.Checked Then
                _taskSettings.FolderOptions.Option = FolderOptions.ExistingFolderSettingsOption.Rename
                _taskSettings.FolderOptions.PrependText = FolderPrependTextBox.Text
                _taskSettings.FolderOptions.AppendText = FolderAppendTextBox.Text
            End If
            If MigrateWithErrorsOrWaningsCheckbox.Checked = True Then
                _taskSettings.FileOptions.DoNotImportWithErrors = False
            Else
                _taskSettings.FileOptions.DoNotImportWithErrors = True
            End If

            ' For other task types VersionSuppressRequired is left as it was.
            If _taskSettings.TaskType = Strings.Taskbase Then
                If SupressVersionCheckbox.Checked = True Then
                    _taskSettings.FileOptions.VersionSuppressRequired = True
                Else
                    _taskSettings.FileOptions.VersionSuppressRequired = False
                End If
            End If
        Catch ex As Exception

        End Try
        ' The base Save runs after the Try block, even when an exception inside it was caught.
        MyBase.Save()
    End Sub

    Private Function InvalidCharacters() As Char()
        ' The array is rebuilt from Strings.DisallowedCharacters on each call.
        Return Strings.DisallowedCharacters.ToCharArray
    End Function

    Private Function IsValidFileName(ByVal filename As String) As Boolean
        ' IndexOfAny returns -1 when no character of filename is in the set, so a string without
        ' any disallowed character, including the empty string, is valid.
        Return filename.IndexOfAny(InvalidCharacters) = -1
    End Function

    Protected Sub SetError(ByVal control As Control, ByVal Message As String)
        ' The icon sits to the right of the control and stays there until ClearError or
        ' ClearAllErrors removes it. The caption of the message box is taken from the form that
        ' contains the control.
        Me.FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, Message)
        'To Display as Messagebox if control is hidden
        MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        ' Setting an empty message removes the error icon for that one control.
        Me.FormViewError.SetError(control, "")
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return Me.FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        ' Every text edit calls this, so any edit dismisses all earlier validation errors on the
        ' page.
        Me.FormViewError.Clear()
    End Sub

    Private Sub FileOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DonotOverwriteFileRadioButton.CheckedChanged, OverwriteFileRadioButton.CheckedChanged, CreateNewFileRadioButton.CheckedChanged, CreateNewVersionRadioButton.CheckedChanged
        ' The checked-out choices are usable only for a new version outside an incremental
        ' migration. Selection changes made in code during Load also raise this handler, so
        ' IsDirty can become True there.
        CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked And Not _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration
        CurrentUserCheckedOutGroupBox.Enabled = CreateNewVersionRadioButton.Checked And Not _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration
        AppendTextBox.Enabled = CreateNewFileRadioButton.Checked
        PrependTextBox.Enabled = CreateNewFileRadioButton.Checked
        ' Leaving rename removes any rename error that is still shown.
        If CreateNewFileRadioButton.Checked = False Then
            ClearAllErrors()
        End If
        Me.IsDirty = True
    End Sub
    Private Sub CheckedOutOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CULeaveAsIsOption.CheckedChanged, CUOverwriteOption.CheckedChanged, CUCheckinOption.CheckedChanged
        ' Changing the checked-out choice only marks the page as changed. Save reads the buttons
        ' themselves.
        Me.IsDirty = True
    End Sub
    Private Sub MigrateWithErrorsOrWaningsCheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrateWithErrorsOrWaningsCheckbox.CheckedChanged
        Me.IsDirty = True
    End Sub

    Private Sub PrependTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrependTextBox.TextChanged
        ' Editing the token clears all errors, including folder errors, before the next Validate.
        ClearAllErrors()
        Me.IsDirty = True
    End Sub
    Private Sub AppendTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendTextBox.TextChanged
        ClearAllErrors()
        Me.IsDirty = True
    End Sub

    Private Sub CreateNewVersionRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewVersionRadioButton.Click
        ' Runs on a click, in addition to FileOptions_CheckedChanged. It sets only
        ' CheckedOutOptionsPanel and does not test the incremental-migration flag.
        CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked
    End Sub
    Private Sub FolderOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DontOverwriteFolderRadioButton.CheckedChanged, OverwriteFolderRadioButton.CheckedChanged, CreateNewFolderRadioButton.CheckedChanged
        ' The folder token boxes are enabled only while folder rename is selected.
        FolderAppendTextBox.Enabled = CreateNewFolderRadioButton.Checked
        FolderPrependTextBox.Enabled = CreateNewFolderRadioButton.Checked
        If CreateNewFolderRadioButton.Checked = False Then
            ClearAllErrors()
        End If
        Me.IsDirty = True
    End Sub

    Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        ' The settings are assigned before InitializeComponent, so a handler raised while the
        ' designer sets control values finds _taskSettings already set.
        _taskSettings = settings
        InitializeComponent()
    End Sub

    Private Sub FolderPrependTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderPrependTextBox.TextChanged, FolderAppendTextBox.TextChanged
        ' One handler serves both folder token boxes: it clears errors and sets IsDirty.
        ClearAllErrors()
        Me.IsDirty = True
    End Sub
End Class
End Namespace
