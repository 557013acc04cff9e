' Shows a task's summary in an embedded web browser and turns clicks on certain links into dialogs
' instead of page loads. The constructor stores the task name and type, and LoadDetails fills the
' browser through TaskSummaryViewer. The Navigating handler compares the clicked URL path with
' fixed paths and cancels the navigation. It then rebuilds the task settings from the tasks folder
' and opens a modal DataFileViewerDialog over the export items, lookup metadata or batch file, or
' it starts the web SSO dashboard.
Imports Pelvera.XPlica.Exporting.Model.TaskSettings
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class TaskDetails
    ''' <summary>
    ''' Set once in the constructor and read again on every intercepted click to rebuild the task
    ''' settings.
    ''' </summary>
    Dim _taskName, _taskType As String

    Public Sub New(taskName As String, taskType As String)
        InitializeComponent()
        _taskName = taskName
        _taskType = taskType
        Me.Text = UIMessages.TaskDetails + taskName
    End Sub

    ''' <summary>
    ''' Each branch accepts two paths, the plain one and its file form, so the link matches either
    ''' way it is written.
    ''' </summary>
    Private Sub TaskDetailsBrowser_Navigating(sender As System.Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles TaskDetailsBrowser.Navigating
        Dim tOpt As Model.TaskSettings = Nothing
        Try
            If e.Url.AbsolutePath = UIMessages.ExportList OrElse e.Url.AbsolutePath = UIMessages.ExportListFile Then
                ' Cancelling keeps the browser on the summary page while the viewer opens over it.
                e.Cancel = True
                Using dataFileViewer As New DataFileViewerDialog()
                ' The settings are rebuilt on every click, so the viewer reads the task as it is
                ' saved at that moment.
                tOpt = CreateInstance(_taskName, _taskType, TaskManagerBase.TasksFolderPath)
                tOpt.Paginate = True

                dataFileViewer.DataFilePageReader = tOpt.ExportItems
                dataFileViewer.PrepareRowCountByItself = True
                dataFileViewer.ExportItemsMode = True
                dataFileViewer.ShowDialog(Me)
                End Using
            ElseIf e.Url.AbsolutePath = UIMessages.LookupTableAutonumberedValues OrElse e.Url.AbsolutePath = UIMessages.LookupTableAutonumberedValuesFile Then
                e.Cancel = True
                Using dataFileViewer As New DataFileViewerDialog()
                tOpt = CreateInstance(_taskName, _taskType, TaskManagerBase.TasksFolderPath)
                tOpt.Paginate = True
                If IO.File.Exists(tOpt.Lookup.MetadataFile) Then
                    ' Points the lookup reader at the metadata file and sheet, so the viewer pages
                    ' through the autonumbered values and not the normal lookup source.
                    tOpt.Lookup.FileName = tOpt.Lookup.MetadataFile
                    tOpt.Lookup.SheetName = tOpt.Lookup.MetadataSheet
                    dataFileViewer.DataFilePageReader = tOpt.Lookup
                    dataFileViewer.PrepareRowCountByItself = True
                    dataFileViewer.ExportItemsMode = False
                    dataFileViewer.ShowDialog(Me)
                Else
                    MessageBox.Show(String.Format(UIMessages.ExportDataFileNotFound, tOpt.Lookup.MetadataFile), UIMessages.AddFields, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                End Using

            ElseIf e.Url.AbsolutePath = UIMessages.Batch OrElse e.Url.AbsolutePath = UIMessages.BatchFile Then
                e.Cancel = True
                Using dataFileViewer As New DataFileViewerDialog()
                tOpt = CreateInstance(_taskName, _taskType, TaskManagerBase.TasksFolderPath)
                tOpt.Paginate = True
                ' For task types other than Copy, the export items read the batch file and the
                ' viewer shows the site template.
                If _taskType <> UIMessages.Copy Then
                    dataFileViewer.ShowSiteTemplate = True
                    tOpt.ExportItems.IsValidMetadataTable(tOpt.BatchOptions.BatchFileName, tOpt.BatchOptions.BatchSheetName)
                    tOpt.ExportItems.FileName = tOpt.BatchOptions.BatchFileName
                End If
                ' The viewer opens only when the batch file exists; otherwise a warning names the
                ' missing path.
                If IO.File.Exists(tOpt.BatchOptions.BatchFileName) Then
                    tOpt.Lookup.FileName = tOpt.BatchOptions.BatchFileName
                    tOpt.Lookup.SheetName = tOpt.BatchOptions.BatchSheetName
                    dataFileViewer.DataFilePageReader = tOpt.ExportItems
                    dataFileViewer.PrepareRowCountByItself = True
                    dataFileViewer.ExportItemsMode = True
                    dataFileViewer.ShowDialog(Me)
                Else
                    MessageBox.Show(String.Format(UIMessages.ExportDataFileNotFound, tOpt.BatchOptions.BatchFileName), UIMessages.Batch, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                End Using
            ElseIf e.Url.AbsolutePath = UIMessages.ComputerFilesSource OrElse e.Url.AbsolutePath = UIMessages.ComputerFilesSourceFile Then
            ElseIf e.Url.AbsolutePath = UIMessages.Websso OrElse e.Url.AbsolutePath = UIMessages.WebssoFile Then
                e.Cancel = True
                ' The assistant is started before the dashboard dialog opens, and the dialog gets
                ' an empty string.
                WebSsoDashboardDialog.LaunchAssistant()
                Using dialog = New WebSsoDashboardDialog(String.Empty)
                    dialog.ShowDialog(Me)
                End Using
            End If
            Return
        Catch ex As Exception
            ' An exception from any branch is logged with its message only, and the dialog stays
            ' open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskDetails", UIMessages.TaskDetails, ex.Message)
        Finally
            tOpt = Nothing
        End Try
    End Sub

    Sub LoadDetails()
        TaskDetailsBrowser.Navigate(UIMessages.About)
        ' Writing an empty document clears the browser before the summary viewer writes into it.
        TaskDetailsBrowser.Document.Write(String.Empty)

        ' This changes the current directory for the whole process, so every relative path
        ' resolves against the common user data folder afterwards.
        System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
        Dim summary As New TaskSummaryViewer(_taskName, _taskType, TaskDetailsBrowser, TaskManagerBase.TasksFolderPath)
        summary.Load()
    End Sub
End Class
End Namespace
