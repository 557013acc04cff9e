Namespace App.Filters
Class MoveFilesPage
    Inherits WizardFramework.WizardPageBase

#Region "Private Declarations"

    Dim isNewTask As Boolean = False
    Dim tasksettings As ImportModel.ContentSource
    Dim ismove As Boolean = False
    Dim isDeleteIfAlreadyExists As Boolean = False
    Dim moveoption As ImportModel.FileMoveConstants.MoveOptions = ImportModel.FileMoveConstants.MoveOptions.FilesShortcutsCurrentFolder
    Dim isloadedCredential As String = String.Empty
    Dim targetlocation As String = String.Empty
    Dim progressstatus As String = String.Empty
    Dim datagridsource As String = String.Empty
    Dim showFolderdialog As New SharePointConnection.ImportForm()
    Dim WebBase As ActivityExport.IImportView
    Dim SelectedWeb As SharePointClientHost.SharePointConnection2
    Dim webCredentialSelected As Net.ICredentials

#End Region

#Region " Designer Events "
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.BackgroundThread)

#End Region

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        processStatusUpdater.MarqueeStyle = True

        Try
            progressstatus = String.Empty
            datagridsource = String.Empty
            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.ConnectingStatus())
            If WebBase IsNot Nothing Then
                WebBase.Dispose()
                WebBase = Nothing
            End If
            SelectedWeb = New SharePointClientHost.SharePointConnection2(webCredentialSelected, ActivityExport.ClientIdentity.GetClientName(), tasksettings.GetSiteSettings().GetAuthenticationMode(), tasksettings.GetSiteSettings().GetServerVersion(), Me.FindForm())
            WebBase = SelectedWeb.OpenWeb(isloadedCredential, "", Nothing)
            UpdateMoveItems(True)
        Catch ex2 As ApplicationException
            datagridsource = ex2.Message
            'required when application exception is come when web is delete in previous page
        Catch ex As Exception
            progressstatus = ex.Message
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Public Overrides Sub UpdateView()

        MyBase.UpdateView()
        Try
            AppEnvironmentHost.GridNativeHelper.ClearWindowHandle(IntPtr.Zero)
            Me.Refresh()
            Me.tasksettings = CType(Me.GetWizardObject(), ImportModel.ImportTaskSettings).Tasksettings
            Me.isNewTask = DirectCast(Me.ParentForm, TaskWizard.TaskWizardForm).WizardBaseObject.ISNewTask
            Me.WebBase = CType(Me.GetWizardObject(), ActivityExport.IImportView).Web
            Me.webCredentialSelected = DirectCast(Me.ParentForm, TaskWizard.TaskWizardForm).Credential
            Me.isloadedCredential = Me.tasksettings.GetSiteSettings().GetSiteUrl()
            showFolderdialog.IsDirty = True
            Me.ismove = Not Me.tasksettings.GetMoveSettings().GetMoveOption() = ImportModel.FileMoveConstants.MoveOptions.None
            Me.isDeleteIfAlreadyExists = Me.tasksettings.GetMoveSettings().GetDeleteIfExists()
            Me.targetlocation = Me.tasksettings.GetMoveSettings().GetTargetLocation()
            Me.moveoption = Me.tasksettings.GetMoveSettings().GetMoveOption()
            Cursor.Current = Windows.Forms.Cursors.WaitCursor
            Me.ItemsDataGridView.AutoGenerateColumns = False
            Me.ItemsDataGridView.DataSource = Me.tasksettings.GetMoveMappings().GetItems()
            Me.ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            If Me.ismove Then
                Me.MoveYes.Checked = True
                Me.cboFileOption.SelectedIndex = CType(Me.moveoption, Integer) - 1
            Else
                Me.MoveNo.Checked = True
                Me.cboFileOption.SelectedIndex = 0
            End If
            Me.txtTargetLocation.Text = Me.targetlocation
            Me.DeleteTheFileAlreadyExistsCheckbox.Checked = Me.isDeleteIfAlreadyExists
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.MoveFilesPageClassName(), TaskWizard.UiText.UpdateViewName(), ex.Message)
        Finally
            Cursor.Current = Windows.Forms.Cursors.Default
        End Try

    End Sub

    Public Overrides Sub Update()
        MyBase.Update()
        Me.ismove = Me.MoveYes.Checked
        If Me.ismove Then
            Me.moveoption = CType(Me.cboFileOption.SelectedIndex + 1, ImportModel.FileMoveConstants.MoveOptions)
            Me.targetlocation = Me.txtTargetLocation.Text
            Me.isDeleteIfAlreadyExists = Me.DeleteTheFileAlreadyExistsCheckbox.Checked
        Else
            Me.moveoption = 0
            Me.targetlocation = AppEnvironmentHost.CredentialLookup.GetDefaultTargetLocation()
            Me.isDeleteIfAlreadyExists = True
        End If
        Me.tasksettings.GetMoveSettings().SetMoveOption(Me.moveoption)
        Me.tasksettings.GetMoveSettings().SetTargetLocation(Me.targetlocation)
        Me.tasksettings.GetMoveSettings().SetDeleteIfExists(Me.isDeleteIfAlreadyExists)
    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData Then
            Return False
        End If
        If Me.ItemsDataGridView.RowCount <= 0 Then
            MessageBox.Show(TaskWizard.UiText.NoMoveItemsMessage(), TaskWizard.UiText.ValidationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        UpdateMoveItems(True)
        Return True
    End Function

#Region " Datagrid Events "

    Private Sub btnAddEditMoveOperations_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddEdit_Button.Click
        If WebBase Is Nothing Then
            processStatusUpdater.StartProcess(Me, "", Nothing)
        End If
        If String.IsNullOrEmpty(progressstatus) Then
            showFolderdialog.Tasksettings = Me.tasksettings
            showFolderdialog.Web = WebBase
            showFolderdialog.ShowDialog(Me.FindForm())
        Else
            MessageBox.Show(progressstatus, TaskWizard.UiText.MoveFilesPageTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub MoveYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveYes.CheckedChanged

        Me.MovePanel.Enabled = True

    End Sub

    Private Sub MoveNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNo.CheckedChanged

        Me.MovePanel.Enabled = False

    End Sub

#End Region

    Private Sub FolderBrowserButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderBrowserButton.Click
        Me.MoveFolderBrowserDialog.SelectedPath = Me.txtTargetLocation.Text
        If MoveFolderBrowserDialog.ShowDialog() = DialogResult.OK Then
            Me.txtTargetLocation.Text = Me.MoveFolderBrowserDialog.SelectedPath
        End If
    End Sub

End Class
End Namespace
