' Drives the last page of a wizard, where the user runs an evaluation over the current project's
' documents and then opens its activity log. UpdateView caches the project's current document,
' which the Start handler passes to the progress dialog with a percentage that ValidatePercentage
' checks. A run that closes with OK stores its logs, times and counts in fields, and View Details
' builds the log viewer from those fields. DoesPageContainValidData sets the project manager's
' busy state, and Update clears it after pushing the scan folder and application paths.
Namespace App.Credentials
Partial Public Class EndPage
    Implements ApplicationHost.IProjectPage

    ''' <summary>
    ''' Set by UpdateView; Update and the Start handler cast it to DocumentWithMacro.
    ''' </summary>
    Private currentDocument As ApplicationHost.DocumentBase
    ''' <summary>
    ''' This field and the six below are filled only after a run that returns OK, and stay Nothing
    ''' or zero until then.
    ''' </summary>
    Private activityLog As DataTable
    Private errorLog As DataTable
    Private startTime As String
    Private endTime As String
    Private duration As TimeSpan
    Private processedCount As Integer
    Private totalCount As Integer

    Public Sub LoadActivityLogViewerDialog(ByVal controller As ApplicationHost.IActivityLogController, ByVal viewer As ApplicationHost.IActivityLogViewer)
        Dim dialog As New Dialogs.ActivityLogViewerDialog(controller, viewer)
        dialog.Text = App.Wizard.Strings2.elc()
        dialog.HelpTopic = App.Wizard.Strings2.eld()
        dialog.ShowDialog(Me)
        dialog.Dispose()
        dialog = Nothing
    End Sub

    Public Overrides Sub UpdateView()
        currentDocument = CType(ProjectController(), SourceModels.SourceProject).GetCurrentDocument()
        ' Uses the same two evaluation types for which ValidatePercentage caps the percentage at
        ' 100.
        lblNote.Visible = ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.DatesAndContentType Or ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.AllMetadata
    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        ' Busy state is turned on here and turned off only at the end of Update.
        SetProjectManagerBusyState(True)
        Return MyBase.DoesPageContainValidData()
    End Function

    Public Overrides Sub Update()
        MyBase.Update()
        ' The scan folder path is set on the document before its application path is read back.
        CType(currentDocument, ApplicationHost.DocumentWithMacro).SetFolderContentManagerPath(ApplicationHost.AppDirectories.GetScanFolderPath())
        ProjectController().ProjectSettingsPathManager().ApplicationPath = CType(currentDocument, ApplicationHost.DocumentWithMacro).GetApplicationPath()
        SetProjectManagerBusyState(False)
    End Sub

    ''' <summary>
    ''' Stays -1 when all documents are chosen and the evaluation type is neither
    ''' DatesAndContentType nor AllMetadata.
    ''' </summary>
    Dim extractPercentage As Integer = -1

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' Created before validation so the single Dispose at the end covers every path.
        Dim progressDialog As New Dialogs.EvaluationProgressDialog(currentDocument)
        If ValidatePercentage() Then
            pnlResult.Visible = False
            ' Stored before Initialize so the run uses this percentage.
            ApplicationHost.AppDirectories.SetExtractPercentage(extractPercentage)
            ' If Initialize fails, the result panel stays hidden from the line above.
            If progressDialog.Initialize(CType(currentDocument, ApplicationHost.DocumentWithMacro).GetDocumentsInAllList(), CType(currentDocument, ApplicationHost.DocumentWithMacro).GetSourcePath()) Then
                If (progressDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    pnlResult.Visible = True
                    ' Warnings are shown in brown; any other OK result uses the normal control
                    ' text colour.
                    If progressDialog.Result = Pelvera.DocKIT.RunTaskResult.SuccessWithWarnings Then
                        lblResult.Text = App.Wizard.Strings2.ela()
                        lblResult.ForeColor = Color.Brown
                    Else
                        lblResult.Text = App.Wizard.Strings2.elb()
                        lblResult.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    End If
                    activityLog = progressDialog.ActivityLog
                    errorLog = progressDialog.ErrorLog
                    startTime = CStr(progressDialog.StartTime)
                    endTime = CStr(progressDialog.EndTime)
                    ' A run from 10:00:00 to 11:30:15 gives 1:30:15.
                    duration = progressDialog.EndTime.Subtract(progressDialog.StartTime)
                    processedCount = progressDialog.ProcessedCount
                    totalCount = progressDialog.TotalCount
                Else
                    pnlResult.Visible = False
                End If
            End If
        End If
        progressDialog.Dispose()
    End Sub

    Private Sub btnViewDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewDetails.Click
        Dim viewer As New ActivityExport.ActivityLogViewer(activityLog, errorLog)
        ' Only the Hours, Minutes and Seconds parts are passed, so Days are dropped: a 26-hour run
        ' formats as 2 hours.
        Dim controller As New ActivityExport.ActivityLogController(activityLog, errorLog, startTime, endTime,
          String.Format(App.Wizard.Strings2.ekz(), duration.Hours, duration.Minutes, duration.Seconds), processedCount, totalCount)
        LoadActivityLogViewerDialog(controller, viewer)
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPercentage.KeyPress
        ' Blocks typed non-digits but lets control keys such as backspace through;
        ' ValidatePercentage rejects text that still fails to convert.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtPercentage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPercentage.TextChanged
        UpdateControlState()
    End Sub
    Private Sub UpdateControlState()
        txtPercentage.Enabled = rbPercentage.Checked
        ' Start is enabled for all documents, or for a percentage once the box has text.
        btnStart.Enabled = IIf(txtPercentage.Enabled, txtPercentage.Text.Length > 0, True)
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPercentage.CheckedChanged, rbAllDocuments.CheckedChanged
        UpdateControlState()
    End Sub

    ''' <summary>
    ''' Returns False and shows a message for zero or unconvertible text such as an overflowing
    ''' value; "150" becomes 100 for the two capped types and stays 150 otherwise.
    ''' </summary>
    Private Function ValidatePercentage() As Boolean
        Dim Success As Boolean = True
        If rbAllDocuments.Checked Then
            extractPercentage = -1
            If ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.DatesAndContentType Or ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.AllMetadata Then
                extractPercentage = 100
            End If
        Else
            Try
                extractPercentage = Convert.ToInt32(txtPercentage.Text)
                If extractPercentage <= 0 Then
                    MessageBox.Show(App.Wizard.Strings2.ekx(), App.Wizard.Strings2.eky(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Success = False
                ElseIf (ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.DatesAndContentType Or ApplicationHost.ProjectOptions.EvaluationType = Pelvera.DocKIT.EvalTypeEnum.AllMetadata) And extractPercentage > 100 Then
                    extractPercentage = 100
                End If
            Catch ex As Exception
                MessageBox.Show(App.Wizard.Strings2.ekx(), App.Wizard.Strings2.eky(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Success = False
            Finally
                ' On failure, focus returns to the box with its text selected for correction.
                If Not Success Then txtPercentage.Focus() : txtPercentage.SelectAll()
            End Try
        End If
        Return Success
    End Function
End Class
End Namespace
