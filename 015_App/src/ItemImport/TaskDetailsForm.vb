Imports Pelvera.SPListX.Exporting

Namespace ItemImport
''' <summary>
''' |TaskDetailsViewer|
''' </summary>
Public Class TaskDetailsForm

    ''' <summary>
    ''' Set once in the constructor; together with the module name it locates the saved settings for
    ''' every link click and for report generation.
    ''' </summary>
    Private taskSettingName As String
    Private taskModuleName As String

    ''' <summary>
    ''' TaskDetailsViewer
    ''' </summary>
    Sub New(ByVal settingname As String, ByVal modulename As String)
        InitializeComponent()

        taskSettingName = settingname
        taskModuleName = modulename
        Me.Text = """" + settingname
    End Sub

    ''' <summary>
    ''' TaskDetailsBrowser_Navigating
    ''' </summary>
    Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs) Handles TaskDetailsBrowser.Navigating

        ' Declared outside the Try so the Finally block can reach it.
        Dim settings As Model.TaskSettings = Nothing
        Try

            If e.Url.AbsoluteUri = "file:///ExportedItemsCount" OrElse e.Url.AbsoluteUri = "file:///BackupToItemsCount" Then
                ' Cancelling first in each branch means the browser stays on the report page even
                ' if loading the settings later throws.
                e.Cancel = True
                Dim viewExportedItemsUI As New PagedExportForm
                settings = Model.TaskSettings.LoadSettings(taskSettingName, taskModuleName, ConfigHelpers.AppDataPaths.SettingsDirectory())
                settings.SetSaveSettingsOption(True)
                ' Export tasks that search by query take their reader from viewgroupby. Every
                ' other case uses PagewiseReader.
                If settings.TaskType = "Export" And settings.SearchOptions.SearchBy = Model.SearchOptions.SearchOptionsType.SearchByQuery Then
                    viewExportedItemsUI.PagewiseReader = settings.viewgroupby
                Else
                    viewExportedItemsUI.PagewiseReader = settings.PagewiseReader
                End If
                viewExportedItemsUI.PrepareRecordCountByItself = True
                viewExportedItemsUI.settingname = settings.SettingsTaskName
                viewExportedItemsUI.ItemsToExportMode = True
                viewExportedItemsUI.TaskType = settings.TaskType
                viewExportedItemsUI.ShowDialog(Me)
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' explicitly here.
                viewExportedItemsUI.Dispose()

            ElseIf e.Url.AbsoluteUri = "file:///MetadataFile" OrElse e.Url.AbsoluteUri = "file:///BackupToMetadataFile" Then
                e.Cancel = True
                Dim openFileData As New PagedExportForm
                settings = Model.TaskSettings.LoadSettings(taskSettingName, taskModuleName, ConfigHelpers.AppDataPaths.SettingsDirectory())
                settings.SetSaveSettingsOption(True)
                ' If the folder is missing, nothing happens and no message is shown.
                If IO.Directory.Exists(settings.Metadata.MetadataFileExportPath) Then
                    System.Diagnostics.Process.Start(settings.Metadata.MetadataFileExportPath)
                End If

            ElseIf e.Url.AbsoluteUri = "file:///BatchSheetViewItemsCount" OrElse e.Url.AbsoluteUri = "file:///BatchSheetViewItemsCountforSQL" Then
                e.Cancel = True
                Dim viewBatchSheetdata As New PagedExportForm
                settings = Model.TaskSettings.LoadSettings(taskSettingName, taskModuleName, ConfigHelpers.AppDataPaths.SettingsDirectory())
                settings.SetSaveSettingsOption(True)
                If IO.File.Exists(settings.BatchOptions.BatchFileName) Then
                    ' Only this freshly loaded settings object is pointed at the batch file and
                    ' sheet, so the dialog shows the batch data instead of the task source.
                    settings.PagewiseReader.FileName = settings.BatchOptions.BatchFileName
                    settings.PagewiseReader.SheetName = settings.BatchOptions.BatchSheetName

                    viewBatchSheetdata.PagewiseReader = settings.PagewiseReader

                    viewBatchSheetdata.PrepareRecordCountByItself = True
                    viewBatchSheetdata.ItemsToExportMode = True
                    viewBatchSheetdata.TaskType = settings.TaskType
                    viewBatchSheetdata.ShowDialog(Me)
                Else
                    MessageBox.Show(String.Format("Unable to find '{0}' file", settings.BatchOptions.BatchFileName), "Message", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                ' Runs whether or not the batch file was found, so the unshown form is released in
                ' both cases.
                viewBatchSheetdata.Dispose()

            ElseIf e.Url.AbsoluteUri = "file:///OpenNactionExecutionLog" OrElse e.Url.AbsoluteUri = "file:///OpenNactionExecutionLog1" Then
                e.Cancel = True

                ' Using disposes the preview dialog when it closes.
                Using openExelog As New PreviewDialog(String.Empty)
                    openExelog.ShowDialog(Me)
                End Using

            End If
        Catch ex As Exception
            ' Only the message is logged. The exception is swallowed so a failed click never
            ' escapes the event handler.
            Logging.ErrorLogger.GetLogger().WriteToLog("TaskDetailsBrowser", "TaskDetailsBrowser_Navigating", ex.Message)
        Finally
            settings = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' BuildTaskDetails
    ''' </summary>
    Public Sub LoadTaskDetails()
        ' Navigating to a blank page and then writing an empty string leaves an empty document
        ' before the report is built.
        TaskDetailsBrowser.Navigate("about:blank")
        Dim doc As HtmlDocument = TaskDetailsBrowser.Document
        doc.Write(String.Empty)
        ' This changes the current directory for the whole process, so any relative path resolved
        ' afterwards starts from the installation directory.
        System.Environment.CurrentDirectory = ConfigHelpers.AppDataPaths.InstallationDirectory()
        Dim generatehtml As New App.ImportOptions.ExportReport(taskSettingName, taskModuleName, TaskDetailsBrowser, ConfigHelpers.AppDataPaths.SettingsDirectory(), False)
        generatehtml.Export()
    End Sub

End Class
End Namespace
