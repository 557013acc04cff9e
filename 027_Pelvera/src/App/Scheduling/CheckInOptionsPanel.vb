' Shows and edits a task's document check-out or check-in choice and its check-in comment text.
' UpdateView reads the status from the file-options accessor into the radio options, and Update
' writes the checked option back through that same accessor. UpdateView must therefore run before
' Update, because only UpdateView assigns the accessor. Edits to any option or to the comment text
' mark the panel changed. The macro button builds the comment text from user, task and time
' values.
Imports Pelvera.Windows.Application
Imports Pelvera.DocKIT
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Namespace App.Scheduling
Friend Class CheckInOptionsPanel
    Dim taskSettings As App2.TaskSettings2
    ''' <summary>
    ''' Assigned only in UpdateView. Update reads it without a check, so it is Nothing until
    ''' UpdateView has run.
    ''' </summary>
    Dim fileSettings As FileOptionsAccessor
    Friend Sub New(ByVal settings As App2.TaskSettings2)
        taskSettings = settings
        ' This call is required by the designer.
        InitializeComponent()
    End Sub


    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' Painting stays locked while the options are set. The Finally block passes
            ' IntPtr.Zero to unlock it, even after an error.
            Contracts.GridHelper.LockWindowPainting(Me.Handle)
            fileSettings = taskSettings.GetFileOptions()

            ' A status other than these two leaves both options as the designer set them.
            Select Case fileSettings.GetDocumentStatus()
                Case App2.FileSettingsTypes.DocumentStatusOptions.CheckOut
                    CheckOutDocumentOption.Checked = True
                Case App2.FileSettingsTypes.DocumentStatusOptions.CheckIn
                    CheckInDocumentOption.Checked = True
            End Select

            If CType(taskSettings, Contracts.ITaskSettings).GetTaskName() <> String.Empty Then

            End If
            ' On a re-import the loaded choice is frozen, yet Update still writes it back.
            If taskSettings.IsReImport() Then
                CheckOutDocumentOption.Enabled = False
                CheckInDocumentOption.Enabled = False
            End If

            Me.MarkChanged(True)
        Catch ex As Exception
            ' The error is logged and not rethrown, so the panel stays as far as it was filled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.gma(), TaskWizard.ResourceStrings.ees(), ex.Message)
        Finally
            Contracts.GridHelper.LockWindowPainting(IntPtr.Zero)
        End Try
    End Sub
    Public Overrides Sub Update()
        MyBase.Update()
        ' If neither option is checked, for example when LeaveAsIsOption is selected, no status is
        ' written and the accessor keeps its earlier value.
        If CheckOutDocumentOption.Checked Then
            fileSettings.SetDocumentStatus(App2.FileSettingsTypes.DocumentStatusOptions.CheckOut)
        ElseIf CheckInDocumentOption.Checked Then
            fileSettings.SetDocumentStatus(App2.FileSettingsTypes.DocumentStatusOptions.CheckIn)
        End If
    End Sub

    ''' <summary>
    ''' One handler covers all four radio options.
    ''' </summary>
    Private Sub DocumentoptionAccessModifierCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckOutDocumentOption.CheckedChanged, CheckInDocumentOption.CheckedChanged, LeaveAsIsOption.CheckedChanged, PublishDocumentOption.CheckedChanged
        Me.MarkChanged(True)
    End Sub

    Private Sub txtCheckInComments_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckInCommentsTextBox.TextChanged
        Me.MarkChanged(True)
    End Sub

    Private Sub ShowMacroBuilderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowMacroBuilderButton.Click
        Dim macroDialog As MacroBuilderDialog = Nothing
        Dim macroItems As Dictionary(Of String, String)
        Try
            macroItems = New Dictionary(Of String, String)
            ' The user macro uses the site's domain user name, or My.User.Name when that name is
            ' null or empty.
            If Not String.IsNullOrEmpty(Me.taskSettings.GetSite().GetDomainUserName()) Then
                macroItems.Add(TaskWizard.ResourceStrings.glu(), Me.taskSettings.GetSite().GetDomainUserName())
            Else
                macroItems.Add(TaskWizard.ResourceStrings.glu(), My.User.Name)
            End If
            ' With no task name, a resource default fills the task macro.
            If Not String.IsNullOrEmpty(CType(taskSettings, Contracts.ITaskSettings).GetTaskName()) Then
                macroItems.Add(TaskWizard.ResourceStrings.gbf(), CType(taskSettings, Contracts.ITaskSettings).GetTaskName())
            Else

                macroItems.Add(TaskWizard.ResourceStrings.gbf(), TaskWizard.ResourceStrings.glv())
            End If

            ' The time is taken when the dialog opens, formatted by the current culture.
            macroItems.Add(TaskWizard.ResourceStrings.glw(), DateTime.Now.ToString)

            macroDialog = New MacroBuilderDialog(TaskWizard.ResourceStrings.glx(), Me.CheckInCommentsTextBox.Text, macroItems)
            ' An empty result is accepted, so choosing OK can clear the comments.
            macroDialog.CanResultBeEmpty = True
            macroDialog.Text = TaskWizard.ResourceStrings.ekw()
            macroDialog.SetMacroHeaderTitle(TaskWizard.ResourceStrings.gly(), TaskWizard.ResourceStrings.glz())
            macroDialog.MacroBraceStyle = MacroFieldParenthesis.IncludeAllParentheses
            ' Only OK replaces the text; any other result keeps the old comments.
            If macroDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.CheckInCommentsTextBox.Text = macroDialog.Result
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.gma(), TaskWizard.ResourceStrings.gmb(), ex.Message)
        Finally
            macroItems = Nothing
            ' Disposal runs even when showing the dialog fails. The dialog is still Nothing if its
            ' constructor threw.
            If Not macroDialog Is Nothing Then
                macroDialog.Dispose()
                macroDialog = Nothing
            End If
        End Try

    End Sub


End Class
End Namespace
