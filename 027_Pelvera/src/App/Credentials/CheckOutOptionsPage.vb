' Shows the check-out options page of a wizard and moves values between its controls and the
' check-out settings held by a shared wizard context. UpdateView copies the stored settings into
' the radio buttons and the prompt checkbox. Update writes the control states back. The change
' handlers only flag the page as changed. The edit button opens a field editor for the reason
' text, filling it with user name, file name and current time macro values.
Namespace App.Credentials
Friend Class CheckOutOptionsPage

    ''' <summary>
    ''' Set once in the constructor and used by every method to read and write the check-out
    ''' settings and credentials.
    ''' </summary>
    Private wizardContext As SourceModels.WizardContext

    Friend Sub New(ByVal context As SourceModels.WizardContext)
        MyBase.New()
        InitializeComponent()
        wizardContext = context
    End Sub

    ''' <summary>
    ''' Fills the controls from the stored settings, as the reverse of Update, and finally marks the
    ''' page as changed.
    ''' </summary>
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        ' The context must also be a DocumentWithMacro, or this CType throws InvalidCastException;
        ' when the source type matches, the existing-file option is forced before the controls are
        ' read.
        If CType(Me.wizardContext, ApplicationHost.DocumentWithMacro).GetSourceType() = _
            App.Wizard.Strings2.MatchedSourceType Then
            Me.wizardContext.GetCheckOutSettings().SetExistingFileOption( _
                SourceModels.CheckOutSettings.ExistingFileSettingsOptions. _
                    SelectAnothervalue)
        End If
        If (Me.wizardContext.GetCheckOutSettings().GetReplaceExistingFile()) Then
            ExistingFileReplaceRadio.Checked = True
        Else
            ExistingFileKeepRadio.Checked = True
        End If
        Dim chkStatus As SourceModels.CheckOutSettings.CheckedOutUserOptions = _
            Me.wizardContext.GetCheckOutSettings().GetCheckedOutUserOption()
        ' A value other than these three checks no radio, so the designer's state stays.
        Select Case chkStatus
            Case SourceModels.CheckOutSettings.CheckedOutUserOptions.CheckedOutBySameUser
                CheckedOutFirstRadio.Checked = True
            Case SourceModels.CheckOutSettings.CheckedOutUserOptions.NotChange
                CheckedOutSecondRadio.Checked = True
            Case SourceModels.CheckOutSettings.CheckedOutUserOptions.SelectAnotherUser
                CheckedOutThirdRadio.Checked = True
        End Select
        ' The checkbox shows the inverse of SuppressPrompt: a stored True leaves prompting
        ' unchecked.
        If ((Me.wizardContext.GetCheckOutSettings().GetSuppressPrompt())) Then
            PromptOnCheckOutCheckBox.Checked = False
        Else
            PromptOnCheckOutCheckBox.Checked = True
        End If
        With CType(Me.wizardContext, ApplicationHost.DocumentWithMacro)
            If .GetFileName() <> String.Empty Then

            End If
        End With
        ' Read-only mode disables only the two option groups; the prompt checkbox and reason
        ' editing stay usable.
        If Me.wizardContext.IsReadOnly() Then
            Me.ExistingFileGroup.Enabled = False
            Me.CheckedOutGroup.Enabled = False
        End If
        SetPageChanged(True)
    End Sub

    ''' <summary>
    ''' Saves the control states into the check-out settings; this is the reverse of UpdateView.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
        If CheckedOutFirstRadio.Checked Then
            Me.wizardContext.GetCheckOutSettings().SetCheckedOutUserOption(SourceModels.CheckOutSettings. _
                CheckedOutUserOptions.CheckedOutBySameUser)
        ElseIf CheckedOutSecondRadio.Checked Then
            Me.wizardContext.GetCheckOutSettings().SetCheckedOutUserOption(SourceModels.CheckOutSettings. _
                CheckedOutUserOptions.NotChange)

        ElseIf CheckedOutThirdRadio.Checked = True Then
            Me.wizardContext.GetCheckOutSettings().SetCheckedOutUserOption(SourceModels.CheckOutSettings. _
                CheckedOutUserOptions.SelectAnotherUser)
        Else
            ' When no radio is checked, this stores SelectAnotherUser, the same value as the third
            ' radio.
            Me.wizardContext.GetCheckOutSettings().SetCheckedOutUserOption( _
               SourceModels.CheckOutSettings.CheckedOutUserOptions.SelectAnotherUser)
        End If
        ' Replace is saved as "not Keep", so if neither existing-file radio is checked, True is
        ' stored.
        If (ExistingFileKeepRadio.Checked = True) Then
            Me.wizardContext.GetCheckOutSettings().SetReplaceExistingFile(False)
        Else
            Me.wizardContext.GetCheckOutSettings().SetReplaceExistingFile(True)
        End If
        If (PromptOnCheckOutCheckBox.Checked = True) Then
            Me.wizardContext.GetCheckOutSettings().SetSuppressPrompt(False)
        Else
            Me.wizardContext.GetCheckOutSettings().SetSuppressPrompt(True)
        End If

    End Sub

    ''' <summary>
    ''' Any radio toggle marks the page dirty so the wizard knows its settings may differ.
    ''' </summary>
    Private Sub SelectFileOptionsChange( _
            ByVal sender As Object, ByVal e As EventArgs) Handles _
            ExistingFileKeepRadio.CheckedChanged, ExistingFileReplaceRadio.CheckedChanged, _
            CheckedOutThirdRadio.CheckedChanged, CheckedOutFirstRadio.CheckedChanged, _
            CheckedOutSecondRadio.CheckedChanged
        SetPageChanged(True)
    End Sub

    Private Sub ReasonTextChange( _
            ByVal sender As Object, ByVal e As EventArgs) Handles _
            ReasonTextBox.TextChanged
        SetPageChanged(True)
    End Sub

    ''' <summary>
    ''' Builds a key-to-value map of macro fields and opens the field editor on the current reason
    ''' text; only an OK result copies the edited text back.
    ''' </summary>
    Private Sub EditButtonClick( _
            ByVal sender As Object, ByVal e As EventArgs) Handles EditButton.Click
        Dim dataEnterControl As WizardViews.FieldEditorDialog = Nothing
        Dim nofile As Collections.Generic.Dictionary(Of String, String) = Nothing
        Try
            nofile = New Collections.Generic.Dictionary(Of String, String)
            ' A blank stored user name falls back to My.User.Name, the current Windows logon name.
            If (String.IsNullOrEmpty(Me.wizardContext.GetCredentials().GetUserName())) Then
                nofile.Add(App.Wizard.Strings2.UserNameKey, My.User.Name)
            Else
                nofile.Add(App.Wizard.Strings2.UserNameKey, Me.wizardContext.GetCredentials().GetUserName())
            End If

            If (String.IsNullOrEmpty( _
                CType(Me.wizardContext, ApplicationHost.DocumentWithMacro).GetFileName())) Then
                nofile.Add(App.Wizard.Strings2.FileNameKey, App.Wizard.Strings2.EmptyFileNameText)
            Else
                nofile.Add(App.Wizard.Strings2.FileNameKey, _
                    CType(Me.wizardContext, ApplicationHost.DocumentWithMacro).GetFileName())
            End If
            ' The time value is formatted with the current culture, so its text varies by locale.
            nofile.Add(App.Wizard.Strings2.DateTimeKey, Date.Now.ToString())
            dataEnterControl = New WizardViews.FieldEditorDialog(App.Wizard.Strings2.MacroFieldTitle, _
                ReasonTextBox.Text, _
                nofile)
            dataEnterControl.EnableMacroFields(True)
            dataEnterControl.Text = App.Wizard.Strings2.EditorDialogTitle
            dataEnterControl.SpecifyErrorMsgAndTitle(App.Wizard.Strings2.InvalidReasonMessage, App.Wizard.Strings2.InvalidReasonTitle)
            dataEnterControl.ShowAllowEnterBlankMacroOptions( _
                Pelvera.Windows.Application.UI.MacroFieldParenthesis. _
                    SquaredOpenCloseMacroFieldParenthesis)
            If (dataEnterControl.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                Me.ReasonTextBox.Text = dataEnterControl.SelectedText()
            End If
        Catch ex As Exception
            ' Errors are logged with the page and button names and not rethrown, so a failure
            ' leaves the reason text as it was.
            LoggerProvider.LogManager.GetInstance().WriteToLog( _
                App.Wizard.Strings2.CheckOutOptionsPageName, App.Wizard.Strings2.EditButtonName, ex.Message)
        Finally
            nofile = Nothing
            ' The dialog is disposed whether it was shown, cancelled or failed while being built.
            If (dataEnterControl IsNot Nothing) Then
                dataEnterControl.Dispose()
                dataEnterControl = Nothing
            End If
        End Try
    End Sub

    Private Sub PromptOnCheckOutChange( _
            ByVal sender As Object, ByVal e As EventArgs) Handles PromptOnCheckOutCheckBox.CheckedChanged
        SetPageChanged(True)
    End Sub
End Class
End Namespace
