' A settings page for a scheduled export task: it lets the user choose what happens to a file that
' already exists at the destination, what to do with files checked out by the current user,
' whether to migrate despite errors or warnings, and, when the provider is "none", whether to
' suppress versioning. Load copies values from the shared TaskSettings2 into the controls,
' Validate checks the prefix and suffix text, and Save writes the controls back. The event
' handlers keep panel enablement in step with the selected radio button and set IsDirty. Load must
' run before the handlers or Save can rely on taskSettings coming from the navigator.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT
Imports App2
Imports Contracts
Imports TaskWizard

Namespace App.Scheduling
Public Class FileOptionsView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Shared by Load, Save and the CheckedChanged handler. It is set in the constructor and
    ''' replaced in Load by the navigator's settings.
    ''' </summary>
    Private taskSettings As TaskSettings2

    Public Overloads Overrides Sub Load()
        MyBase.Load()
        ' Navigator must be a SingleTask, or the cast throws before any control is filled.
        taskSettings = CType(Navigator, SingleTask).Tasksettings
        ' In frequent-update mode the stored existing-file option is not shown at all. The page is
        ' forced to CreateNewVersion with check-in, and both panels are locked.
        If taskSettings.GetScheduleOptions().PerformFrequentUpdate() Then
            FileOptionsPanel.Enabled = False
            CheckedOutOptionsPanel.Enabled = False
            CurrentUserCheckedOutGroupBox.Enabled = False
            DonotOverwriteFileRadioButton.Checked = False
            CreateNewVersionRadioButton.Checked = True
            CUCheckinOption.Checked = True
        Else
            FileOptionsPanel.Enabled = True
            ' Checking a radio button here also raises the CheckedChanged handler, which
            ' recomputes panel enablement. The affix text is loaded only for CreateNewFile, and
            ' the checked-out choice only for CreateNewVersion.
            Select Case taskSettings.ExportSourceUserOptions().getExistingFileSettingsOptions()
                Case FileSettingsTypes.ExistingFileSettingsOptions.DonotOverwriteFile
                    DonotOverwriteFileRadioButton.Checked = True
                Case FileSettingsTypes.ExistingFileSettingsOptions.OverWriteFile
                    OverwriteFileRadioButton.Checked = True
                Case FileSettingsTypes.ExistingFileSettingsOptions.CreateNewFile
                    CreateNewFileRadioButton.Checked = True
                    PrependTextBox.Text = taskSettings.ExportSourceUserOptions().getExistingFilePrepand()
                    AppendTextBox.Text = taskSettings.ExportSourceUserOptions().GetExistingFileAppend()
                Case FileSettingsTypes.ExistingFileSettingsOptions.CreateNewVersion
                    CreateNewVersionRadioButton.Checked = True
                    ' The button was just checked, so both panels become enabled. The
                    ' CheckedChanged handler has already applied the same result, unless frequent
                    ' update is on.
                    CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked
                    CurrentUserCheckedOutGroupBox.Enabled = CreateNewVersionRadioButton.Checked
                    Select Case taskSettings.ExportSourceUserOptions().getCheckedOutOptions()
                        Case FileSettingsTypes.CheckedOutUserOptions.LeaveAsIs
                            CULeaveAsIsOption.Checked = True
                        Case FileSettingsTypes.CheckedOutUserOptions.Overwrite
                            CUOverwriteOption.Checked = True
                        Case FileSettingsTypes.CheckedOutUserOptions.CheckIn
                            CUCheckinOption.Checked = True
                    End Select
            End Select
        End If
        ' When the provider is "none", CreateNewVersion is written into the settings during Load
        ' itself, not only on Save. The file options panel is then hidden, leaving the
        ' suppress-version checkbox as the extra choice.
        If CType(taskSettings, ITaskSettings).GetProviderName() = ResourceStrings.ProviderNone() Then
            taskSettings.ExportSourceUserOptions().setExistingFileSettingsOptions(FileSettingsTypes.ExistingFileSettingsOptions.CreateNewVersion)
            DonotOverwriteFileRadioButton.Checked = False
            OverwriteFileRadioButton.Checked = False
            CreateNewFileRadioButton.Checked = False
            CreateNewVersionRadioButton.Checked = True
            ' The checked-out choice is shown from the settings, as for a stored CreateNewVersion, so
            ' Save keeps it.
            If Not taskSettings.GetScheduleOptions().PerformFrequentUpdate() Then
                Select Case taskSettings.ExportSourceUserOptions().getCheckedOutOptions()
                    Case FileSettingsTypes.CheckedOutUserOptions.LeaveAsIs
                        CULeaveAsIsOption.Checked = True
                    Case FileSettingsTypes.CheckedOutUserOptions.Overwrite
                        CUOverwriteOption.Checked = True
                    Case FileSettingsTypes.CheckedOutUserOptions.CheckIn
                        CUCheckinOption.Checked = True
                End Select
            End If
            FileOptionsPanel.Visible = False
            CheckedOutFillerPanel.Visible = False
            SupressVersionCheckbox.Visible = True
            SupressVersionCheckbox.Checked = taskSettings.ExportSourceUserOptions().GetSupressVersionSettings()
        Else
            SupressVersionCheckbox.Visible = False
        End If
        ' The checkbox shows the inverse of MigrateDocuments: a stored True leaves it unchecked.
        ' Save applies the same inversion.
        If taskSettings.ExportSourceUserOptions().MigrateDocuments() Then
            MigrateWithErrorsOrWaningsCheckbox.Checked = False
        Else
            MigrateWithErrorsOrWaningsCheckbox.Checked = True
        End If


        ' This runs last, so failsafe settings override whatever enablement the earlier steps and
        ' handlers set.
        If taskSettings.IsApplicableFailsafeSettings() Then
            FileOptionsPanel.Enabled = False
            CheckedOutOptionsPanel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Both affix checks apply only when CreateNewFile is selected, and other choices pass straight
    ''' through. Because VB's And does not short-circuit, Trim runs on both text boxes in every
    ''' case.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            If Not MyBase.Validate Then
                Return False
            End If
            ' At least one affix must be non-blank after trimming; for example, prefix "  " with
            ' an empty suffix is rejected.
            If CreateNewFileRadioButton.Checked And
                String.IsNullOrEmpty(PrependTextBox.Text.Trim) And
                String.IsNullOrEmpty(AppendTextBox.Text.Trim) Then
                ShowValidationError(CreateNewFileRadioButton, ResourceStrings.CreateNewFileAffixRequiredMessage())
                Return False
            End If
            ' Each trimmed affix must avoid every invalid character, and an empty affix passes.
            ' For example, prefix "a" with an empty suffix is accepted.
            If CreateNewFileRadioButton.Checked And
                 (Not IsValidFileNameOrURL(PrependTextBox.Text.Trim) Or Not IsValidFileNameOrURL(AppendTextBox.Text.Trim)) Then
                ShowValidationError(CreateNewFileRadioButton, ResourceStrings.InvalidFileNameCharsMessage())
                Return False
            End If
            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The radio buttons are tested in order. Any state in which none of the first three is checked
    ''' is saved as CreateNewVersion, with CheckIn as the fallback when no checked-out option is
    ''' selected. The affixes are stored untrimmed, as typed.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If DonotOverwriteFileRadioButton.Checked Then
                taskSettings.ExportSourceUserOptions().setExistingFileSettingsOptions(FileSettingsTypes.ExistingFileSettingsOptions.DonotOverwriteFile)
            ElseIf OverwriteFileRadioButton.Checked Then
                taskSettings.ExportSourceUserOptions().setExistingFileSettingsOptions(FileSettingsTypes.ExistingFileSettingsOptions.OverWriteFile)
            ElseIf CreateNewFileRadioButton.Checked Then
                taskSettings.ExportSourceUserOptions().setExistingFileSettingsOptions(FileSettingsTypes.ExistingFileSettingsOptions.CreateNewFile)
                taskSettings.ExportSourceUserOptions().SetExistingFilePrepand(PrependTextBox.Text)
                taskSettings.ExportSourceUserOptions().SetExistingFileAppend(AppendTextBox.Text)
            Else
                taskSettings.ExportSourceUserOptions().setExistingFileSettingsOptions(FileSettingsTypes.ExistingFileSettingsOptions.CreateNewVersion)
                If CULeaveAsIsOption.Checked Then
                    taskSettings.ExportSourceUserOptions().SetCheckedOutOptions(FileSettingsTypes.CheckedOutUserOptions.LeaveAsIs)
                ElseIf CUOverwriteOption.Checked Then
                    taskSettings.ExportSourceUserOptions().SetCheckedOutOptions(FileSettingsTypes.CheckedOutUserOptions.Overwrite)
                ElseIf CUCheckinOption.Checked Then
                    taskSettings.ExportSourceUserOptions().SetCheckedOutOptions(FileSettingsTypes.CheckedOutUserOptions.CheckIn)
                Else
                    taskSettings.ExportSourceUserOptions().SetCheckedOutOptions(FileSettingsTypes.CheckedOutUserOptions.CheckIn)
                End If
            End If
            ' A checked box stores MigrateDocuments as False, mirroring Load.
            If MigrateWithErrorsOrWaningsCheckbox.Checked Then
                taskSettings.ExportSourceUserOptions().SetMigrateDocuments(False)
            Else
                taskSettings.ExportSourceUserOptions().SetMigrateDocuments(True)
            End If
            ' The suppress-version setting is written only for the "none" provider; for other
            ' providers the stored value is left unchanged.
            If CType(taskSettings, ITaskSettings).GetProviderName() = ResourceStrings.ProviderNone() Then
                If SupressVersionCheckbox.Checked Then
                    taskSettings.ExportSourceUserOptions().SetSupressVerionSettings(True)
                Else
                    taskSettings.ExportSourceUserOptions().SetSupressVerionSettings(False)
                End If
            End If
        Catch ex As Exception
        End Try
        ' An exception while writing settings is caught above, so the base Save still runs.
        MyBase.Save()
    End Sub

#Region " Validate File Name "
    Private Function GetInvalidChar() As Char()
        ' Each character of this resource string counts as forbidden in an affix.
        Dim invalidChars As String = ResourceStrings.InvalidFileNameChars()
        Return invalidChars.ToCharArray()
    End Function

    Private Function IsValidFileNameOrURL(ByVal grsName As String) As Boolean
        ' IndexOfAny returns -1 only when none of the characters occurs, so any string free of
        ' them, including an empty one, is valid.
        Return grsName.IndexOfAny(GetInvalidChar()) = -1
    End Function
#End Region

#Region " UI specific stuffs "

    ''' <summary>
    ''' The error icon is placed beside the control and the message is also shown in a modal box
    ''' titled with the form's caption. The control must therefore be on a form.
    ''' </summary>
    Protected Sub ShowValidationError(ByVal control As Control, ByVal message As String)
        Me.FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(control, message)
        MessageBox.Show(message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        Me.FormViewError.SetError(control, "")
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return Me.FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        Me.FormViewError.Clear()
    End Sub

    ''' <summary>
    ''' One handler serves all four radio buttons, so a single switch raises it twice, once for the
    ''' button losing its check and once for the one gaining it. The checked-out panels are enabled
    ''' only for CreateNewVersion outside frequent-update mode.
    ''' </summary>
    Private Sub CreateNewVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DonotOverwriteFileRadioButton.CheckedChanged, OverwriteFileRadioButton.CheckedChanged, CreateNewFileRadioButton.CheckedChanged, CreateNewVersionRadioButton.CheckedChanged
        CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked And Not taskSettings.GetScheduleOptions().PerformFrequentUpdate()
        CurrentUserCheckedOutGroupBox.Enabled = (CreateNewVersionRadioButton.Checked And
                                                 Not taskSettings.GetScheduleOptions().PerformFrequentUpdate())

        AppendTextBox.Enabled = CreateNewFileRadioButton.Checked
        PrependTextBox.Enabled = CreateNewFileRadioButton.Checked
        ' Leaving CreateNewFile discards any affix error, because those affixes are no longer
        ' validated.
        If CreateNewFileRadioButton.Checked = False Then
            ClearAllErrors()
        End If
        ' This also fires when Load sets the buttons, so the page is marked dirty after loading.
        IsDirty = True
    End Sub

    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CUOverwriteOption.CheckedChanged, CUCheckinOption.CheckedChanged, CULeaveAsIsOption.CheckedChanged
        IsDirty = True
    End Sub

    Private Sub CheckBoxAsync_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrateWithErrorsOrWaningsCheckbox.CheckedChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Any edit to an affix clears every error on the page, not just this box's error, and the next
    ''' Validate shows it again if it still applies.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrependTextBox.TextChanged
        ClearAllErrors()
        IsDirty = True
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendTextBox.TextChanged
        ClearAllErrors()
        IsDirty = True
    End Sub

    Private Sub CreateNewVersionRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewVersionRadioButton.Click
        ' This sets only the outer panel, from the button state alone, and runs after the
        ' CheckedChanged handler for the same click.
        CheckedOutOptionsPanel.Enabled = CreateNewVersionRadioButton.Checked
    End Sub

#End Region


    ''' <summary>
    ''' taskSettings is assigned before InitializeComponent, so it is already set if designer code
    ''' raises a handler that reads it.
    ''' </summary>
    Public Sub New(ByVal strViewName As String, ByVal settings As TaskSettings2)
        MyBase.New(strViewName)
        Me.taskSettings = settings
        InitializeComponent()
    End Sub

    ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last view, or at any point when the form is not in wizard
            ' mode.
            Return Navigator.NextViewName = String.Empty Or Not WizardForm.IsWizardMode(Me.ParentForm)
        End Get
    End Property

    ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back does not call Validate, so invalid affix text does not block it.
            Return False
        End Get
    End Property

End Class
End Namespace
