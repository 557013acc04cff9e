' A wizard page that lets the user pick a check-out or check-in status for imported documents and
' write check-in comments. UpdateView copies the task settings' file options into the radio
' buttons and caches that options object. Update later writes the chosen status back into the same
' cached object, so UpdateView must run first. Changing any option or the comments text marks the
' page dirty. The macro builder button fills a dialog with the user, task name and current time,
' and replaces the comments with its result when confirmed.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Friend Class DocumentStatusPage
    Inherits Pelvera.DocKIT.Controls.Page
    ''' <summary>
    ''' Set only in UpdateView and shared with Update, which writes the selected status into this
    ''' same object.
    ''' </summary>
    Dim _fileOptions As FileOptions
    Dim _taskSettings As TaskSettings
    Friend Sub New(ByVal settings As TaskSettings)
        _taskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        Try
            ' Stops the page from repainting while controls are set; the Finally block releases it
            ' with IntPtr.Zero even when an exception is logged.
            GridView.LockWindowUpdate(Me.Handle)
            _fileOptions = _taskSettings.FileOptions

            ' Only CheckOut and CheckIn select a button; any other status leaves the radio buttons
            ' as they were.
            Select Case _fileOptions.DocumentStatus
                Case FileOptions.DocumentStatusOptions.CheckOut
                    CheckOutDocumentOption.Checked = True
                Case FileOptions.DocumentStatusOptions.CheckIn
                    CheckInDocumentOption.Checked = True
            End Select
            ' For a reimport task both status choices are disabled, so the status loaded above
            ' cannot be changed here.
            If ((_taskSettings.IsTaskReimport)) Then
                CheckOutDocumentOption.Enabled = False
                CheckInDocumentOption.Enabled = False
            End If
            ' The page is marked dirty on every refresh, whether or not a value changed.
            Me.IsDirty = True
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmx, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ώ, Ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
    Public Overrides Sub Update()
        MyBase.Update()
        ' When neither of these two buttons is checked, the stored status keeps its previous
        ' value.
        If (CheckOutDocumentOption.Checked) Then
            _fileOptions.DocumentStatus = FileOptions.DocumentStatusOptions.CheckOut
        ElseIf (CheckInDocumentOption.Checked) Then
            _fileOptions.DocumentStatus = FileOptions.DocumentStatusOptions.CheckIn
        End If
    End Sub

    Private Sub Option_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublishDocumentOption.CheckedChanged, CheckOutDocumentOption.CheckedChanged, LeaveAsIsOption.CheckedChanged, CheckInDocumentOption.CheckedChanged
        Me.IsDirty = True
    End Sub

    Private Sub txtCheckInComments_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckInCommentsTextBox.TextChanged
        Me.IsDirty = True
    End Sub

    Private Sub ShowMacroBuilderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowMacroBuilderButton.Click
        Dim macroDialog As MacroBuilderDialog = Nothing
        Dim macroFieldsAndValues As Dictionary(Of String, String)
        Try
            macroFieldsAndValues = New Dictionary(Of String, String)()

            ' Without a domain user name on the site, the current user's name from My.User is used
            ' for this macro value.
            If (Not String.IsNullOrEmpty(_taskSettings.Site.DomainUserName)) Then
                macroFieldsAndValues.Add(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmq, _taskSettings.Site.DomainUserName)
            Else
                macroFieldsAndValues.Add(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmq, My.User.Name)
            End If

            If (Not String.IsNullOrEmpty(_taskSettings.TaskName)) Then
                macroFieldsAndValues.Add(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cay, _taskSettings.TaskName)
            Else
                macroFieldsAndValues.Add(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cay, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmr)
            End If

            macroFieldsAndValues.Add(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cms, DateTime.Now.ToString)
            macroDialog = New MacroBuilderDialog(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmt, CheckInCommentsTextBox.Text, macroFieldsAndValues)
            macroDialog.CanResultBeEmpty = True
            macroDialog.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmu
            macroDialog.SetMacroHeaderTitle(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmv, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmw)
            macroDialog.MacroBraceStyle = Pelvera.Windows.Application.UI.MacroFieldParenthesis.FlowerBraces
            ' Only an OK result replaces the comments; cancelling keeps the existing text.
            If (macroDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                CheckInCommentsTextBox.Text = macroDialog.Result
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmx, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmy, Ex.Message)
        Finally
            If macroFieldsAndValues IsNot Nothing Then
                macroFieldsAndValues = Nothing
            End If
            ' Disposed in Finally so the dialog is released whether it closed normally or an
            ' exception was logged.
            If Not macroDialog Is Nothing Then
                macroDialog.Dispose()
                macroDialog = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
