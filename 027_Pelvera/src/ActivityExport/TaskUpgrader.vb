' Upgrades saved import tasks and naming rules from an older installation into the current task
' folders, and records the outcome of each task in a report table. UpgradeTask copies a task
' folder into TaskConfig and removes the old scheduled task. It then reads the settings from the
' old folder and takes either the older OldTaskSettings path or the newer ImportTaskSettings path.
' On each path a Load… method builds MappingSettings first, and its Boolean result decides both
' the mapping mode the matching Create… method writes and whether the report row says success.
' UpgradeLatestVersionTask copies the folder and then a two-level directory tree through
' CopyTaskDirectories. UpgradeTaskNamingRule either copies the naming-rule file or merges the
' missing sections into it.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Namespace ActivityExport

    ''' <summary>
    ''' Every Upgrade method appends rows to the table stored through ReportTable, so that table is
    ''' state shared by all calls on one instance. Each Upgrade method ends with Return True, so
    ''' failures show only in the report rows and the error log.
    ''' </summary>
    Public Class TaskUpgrader
        Inherits AppEnvironmentHost.TaskUpgradeBase

        ''' <summary>
        ''' Provides the report datatable
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ReportTable() As DataTable
            Get
                Return _report
            End Get
            Set(ByVal value As DataTable)
                ' The DataTable is a reference type, so the caller's own table is stored here and
                ' the rows added by the Upgrade methods appear in it. Rows are added with six
                ' values, so the table needs columns that accept them.
                _report = value
            End Set
        End Property


        ''' <summary>
        ''' Upgrades a task from latest version
        ''' </summary>
        ''' <param name="sourcetasksettingspath">source task location</param>
        ''' <param name="destinationTaskName">destination task to which task will be upgraded</param>
        ''' <param name="sourceTaskName">Name of the source task</param>
        ''' <returns>Shows whether the task upgraded successfully or not</returns>
        ''' <remarks></remarks>
        Public Function UpgradeTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String) As Boolean
            ' Stays False unless a Load… method returns True. Its value picks the success or
            ' failed report row and, through the Create… call, the mapping mode of the new task.
            Dim tasksettingsload As Boolean = False
            ' Starts empty, so a task without a settings file, or one that fails before its type
            ' is read, is reported with an empty type.
            Dim taskType As String = ""

            Try
                Dim desttaskname As String = destinationTaskName
                ' The old task folder is the copy source and also the folder the settings are read
                ' from later; the copied folder under TaskConfig is never read here.
                Dim source As String = System.IO.Path.Combine(sourcetasksettingspath, sourceTaskName)
                ' The target folder always sits under TaskConfig and uses the destination name,
                ' which can differ from the source name.
                Dim destination As String = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.TaskConfig, destinationTaskName)

                ' Copying is skipped when the source folder is missing or when the settings path
                ' already equals TaskConfig (compared case-insensitively). With the path equal to
                ' TaskConfig, nothing is copied even when the source and destination names differ.
                If (Directory.Exists(source) And Not String.Equals(sourcetasksettingspath, AppEnvironmentHost.CredentialLookup.TaskConfig, StringComparison.InvariantCultureIgnoreCase)) Then
                    If Not Directory.Exists(destination) Then
                        Directory.CreateDirectory(destination)
                    End If
                    ' Only files directly inside the task folder are copied; subfolders are not
                    ' walked. A file that already exists in the destination is overwritten because
                    ' the overwrite flag is True.
                    Dim filearray As String() = Directory.GetFiles(source)
                    For Each item As String In filearray
                        Dim info As System.IO.FileInfo = New System.IO.FileInfo(item)
                        System.IO.File.Copy(info.FullName, System.IO.Path.Combine(destination, info.Name), True)
                        info = Nothing
                    Next
                End If

                'Delete the old task if it is existed
                If (ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And Not ScheduleTaskSettings.IsTaskRunning(sourceTaskName)) Then
                    ' The old schedule entry is deleted only when it exists and is not running. A
                    ' running task is left in place and the upgrade goes on with the settings.
                    ScheduleTaskSettings.DeleteTask(sourceTaskName)
                End If


                ' Without this settings file no settings are loaded, tasksettingsload stays False
                ' and the task is reported as failed, even though its files may already have been
                ' copied.
                If File.Exists(System.IO.Path.Combine(source, DockitContants.FileName)) Then

                    taskType = DockitContants.TaskTypeImportTask

                    Dim be As ImportModel.ImportTaskSettings = Nothing
                    Try
                        ' The settings come from the source folder but are read under the
                        ' destination name and the import task type.
                        be = New ImportModel.ImportTaskSettings(desttaskname, taskType, source)
                        ' When IsTaskExists is true, TaskExists is put in front of the type. Only
                        ' a type equal to TaskTypeImportTask takes the OldTaskSettings path below;
                        ' every other type takes the newer path.
                        If (be.IsTaskExists()) Then
                            taskType = DockitContants.TaskExists & be.TaskType
                        Else
                            taskType = be.TaskType
                        End If

                        If taskType = DockitContants.TaskTypeImportTask Then
                            Dim ImportTask As OldTaskSettings
                            Try
                                ' Reads the same folder again with the older settings reader. Its
                                ' TaskType replaces the type read above and is the type written to
                                ' the report.
                                ImportTask = OldTaskSettings.Load(desttaskname, taskType, source)
                                taskType = ImportTask.TaskType
                                ' A task whose type is TaskFailed is saved under the destination
                                ' name with a failure execution state that names the source. Exit
                                ' Try then leaves the inner block, so no mapping is built and
                                ' tasksettingsload stays False, which gives a failed report row.
                                If taskType = DockitContants.TaskFailed Then
                                    ImportTask.SetTaskName(destinationTaskName)
                                    ImportTask.SetTaskType(taskType)
                                    ImportTask.SetExceutionState("Upgradation Failed on " & sourceTaskName)
                                    ImportTask.SetBaseDate(destinationTaskName)
                                    ImportTask.Save()
                                    Exit Try
                                Else
                                    ' The mapping must be built first. Its result tells the create
                                    ' step to reuse an existing mapping named after the
                                    ' destination or to ask for a new one.
                                    tasksettingsload = LoadNewFileSystemImportFromOLDFileImportTask(destinationTaskName, ImportTask)
                                    CreateNewTaskFileImportTask(sourceTaskName, destinationTaskName, taskType, ImportTask, tasksettingsload)
                                End If

                            Catch ex As Exception
                                ' Logged with the destination name. The report row is still
                                ' written afterwards from whatever tasksettingsload holds at this
                                ' point.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, destinationTaskName, ex.Message)

                            Finally
                                ImportTask = Nothing
                            End Try
                        Else
                            ' Same order as the older path: mapping settings first, then the task
                            ' itself, which is told whether the mapping exists.
                            tasksettingsload = LoadNewFileSystemImportFromFileSystemImportTask(destinationTaskName, be)
                            CreateNewFileSystemImportTask(sourceTaskName, destinationTaskName, taskType, be, tasksettingsload)
                        End If

                    Catch ex As Exception
                        ' Catches failures in reading the settings. The report row below is still
                        ' added, as failed unless a load had already succeeded.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, destinationTaskName, ex.Message)
                    End Try

                End If

                ' Values in order: source name, task type, destination name, an empty value,
                ' status, and message.
                If (tasksettingsload) Then
                    _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskSucessful, LoggingMessages.TaskUpgradedSuccessfully)
                Else
                    _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskFailed, LoggingMessages.TaskUpgradationFailed)
                End If

            Catch ex As Exception
                ' Exceptions from copying, schedule deletion or report writing end here. The row
                ' then carries TaskError and the exception text in place of a standard message.
                _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskError, ex.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
            Finally

            End Try

            Return True

        End Function


        ''' <summary>
        ''' Creates new Fileimporttask
        ''' </summary>
        ''' <param name="importSourceName">task name</param>
        ''' <param name="importDestinationName">destination task</param>
        ''' <param name="sourceTaskType">task type</param>
        ''' <param name="sourcetasksettings">source task settings</param>
        ''' <param name="taskCreated">boolean</param>
        ''' <returns>boolean</returns>
        ''' <remarks></remarks>
        Private Function CreateNewFileSystemImportTask(ByVal importSourceName As String, ByVal importDestinationName As String, ByVal sourceTaskType As String, ByVal sourcetasksettings As ImportModel.ImportTaskSettings, ByVal taskCreated As Boolean) As Boolean
            Try
                Dim destinationoption As ImportModel.ContentSource
                ' A new ContentSource is built for the destination rather than loaded. Name, type
                ' and an execution state that names the source task are set first, then the site
                ' options are copied from the source metadata.
                destinationoption = New ImportModel.ContentSource(importDestinationName, sourceTaskType)
                destinationoption.SetTaskName(importDestinationName)
                destinationoption.SetTaskType(sourceTaskType)
                destinationoption.SetExceutionState("Scheduling Task " & importSourceName)
                destinationoption.SiteOptions.LibraryName = sourcetasksettings.Metadata.LibraryName
                destinationoption.SiteOptions.FolderName = sourcetasksettings.Metadata.FolderName
                destinationoption.SiteOptions.ExistingFolder = sourcetasksettings.Metadata.ExistingFolder
                ' When mapping settings were saved for this task, the task points at them by using
                ' the destination name as its template name. Otherwise it asks for a new mapping.
                If taskCreated Then
                    destinationoption.SiteOptions.SharepointMapping = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.ExistMapping
                    destinationoption.SiteOptions.TemplateName = importDestinationName
                Else
                    destinationoption.SiteOptions.SharepointMapping = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.NewMapping
                End If
                destinationoption.SiteOptions.LibraryName = sourcetasksettings.Metadata.LibraryName
                destinationoption.SiteOptions.FolderName = sourcetasksettings.Metadata.FolderName
                destinationoption.SiteOptions.MetadataOption = sourcetasksettings.Metadata.MetadataOption
                destinationoption.SiteOptions.TopLevelDirectoryMetadataOption = sourcetasksettings.Metadata.TopLevelDirectoryMetadataOption
                destinationoption.SiteOptions.SubLevelDirectoryMetadataOption = sourcetasksettings.Metadata.SubLevelDirectoryMetadataOption


                ' A zero size limit in the source settings becomes 30720 on the destination. The
                ' size filter is copied in every case.
                If (sourcetasksettings.FileOptions.FileSizeLimit = 0) Then
                    destinationoption.FileOptions.FileSizeLimit = 30720
                End If
                destinationoption.FileOptions.FileSizeFilter = sourcetasksettings.FileOptions.FileSizeFilter

                ' This first save stores the options. The content rows are stamped afterwards, and
                ' CommonControl.Save is the only save that runs after they change.
                destinationoption.Save()

                ' Exactly one of five flag combinations replaces the default condition. For
                ' example, with SelectAll off, name on, date on and type off, only the
                ' name-and-date test matches. Any combination not listed, such as name with type,
                ' keeps TaskSettingsDefault.
                Dim taskstatus As String = LoggingMessages.TaskSettingsDefault
                If Not sourcetasksettings.AdvancedFilter.RadionSelectAll And sourcetasksettings.AdvancedFilter.FilterByName And Not sourcetasksettings.AdvancedFilter.FilterByDate And Not sourcetasksettings.AdvancedFilter.FilterByType Then
                    taskstatus = LoggingMessages.TaskSettingsFilterByName
                End If
                If Not sourcetasksettings.AdvancedFilter.RadionSelectAll And Not sourcetasksettings.AdvancedFilter.FilterByName And sourcetasksettings.AdvancedFilter.FilterByDate And Not sourcetasksettings.AdvancedFilter.FilterByType Then
                    taskstatus = LoggingMessages.TaskSettingsFilterByDate
                End If
                If Not sourcetasksettings.AdvancedFilter.RadionSelectAll And sourcetasksettings.AdvancedFilter.FilterByName And sourcetasksettings.AdvancedFilter.FilterByDate And Not sourcetasksettings.AdvancedFilter.FilterByType Then
                    taskstatus = LoggingMessages.TaskSettingsFilterByNameAndDate
                End If
                ' Select-all counts only when every filter flag is off. Select-all together with
                ' any filter keeps the default condition.
                If sourcetasksettings.AdvancedFilter.RadionSelectAll And Not sourcetasksettings.AdvancedFilter.FilterByName And Not sourcetasksettings.AdvancedFilter.FilterByDate And Not sourcetasksettings.AdvancedFilter.FilterByType Then
                    taskstatus = LoggingMessages.TaskSettingsSelectedAll
                End If
                If Not sourcetasksettings.AdvancedFilter.RadionSelectAll And Not sourcetasksettings.AdvancedFilter.FilterByName And Not sourcetasksettings.AdvancedFilter.FilterByDate And sourcetasksettings.AdvancedFilter.FilterByType Then
                    taskstatus = LoggingMessages.TaskSettingsFilterByType
                End If

                ' Every content row is stamped the same way: not yet upgraded, an include or
                ' exclude type marker, the condition chosen above, and the upgraded-task marker.
                ' An empty ContentTable leaves nothing to stamp.
                For Each row As DataRow In destinationoption.ContentTable.Rows
                    row.Item(CONTENTTABLE.TaskUpgradeStatus) = False

                    ' IIf evaluates both constants and returns Object. The row gets FilterByType
                    ' when the selected types are included and FilterByTypeNot otherwise.
                    row.Item(CONTENTTABLE.TaskStatus) = IIf(sourcetasksettings.AdvancedFilter.IncludeSelectedTypes, ContentTableConstants.FilterByType, ContentTableConstants.FilterByTypeNot)
                    row.Item(CONTENTTABLE.TaskCondition) = taskstatus
                    row.Item(CONTENTTABLE.TaskUpgradeType) = ContentTableConstants.UpgradedTask
                Next

                destinationoption.CommonControl.Save()
                ' UpgradeTask does not read this result. The report row depends only on the
                ' mapping load done before this call.
                Return True
            Catch ex As Exception
                ' The log entry does not name the task. Anything saved before the failure stays
                ' saved, and False is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Counterpart of CreateNewFileSystemImportTask for the older settings format. It sets
        ''' name, type, execution state and mapping mode by the same rule: ExistMapping with the
        ''' destination name as template when mapping settings were saved, NewMapping otherwise. It
        ''' then saves.
        ''' </summary>
        Private Function CreateNewTaskFileImportTask(ByVal importSourceName As String, ByVal importDestinationName As String, ByVal sourceTaskType As String, ByVal sourcetasksettings As OldTaskSettings, ByVal taskCreated As Boolean) As Boolean
            Try
                Dim destinationoption As TaskSettings
                ' The settings are loaded, not constructed, so values already stored under the
                ' destination name and type stay unless they are set below.
                destinationoption = TaskSettings.Load(importDestinationName, sourceTaskType)
                destinationoption.SetTaskName(importDestinationName)
                destinationoption.SetTaskType(sourceTaskType)
                destinationoption.SetExceutionState("Scheduling Task " & importSourceName)


                If taskCreated Then
                    destinationoption.Lookup.MappingOption = MappingOptions.ExistMapping
                    destinationoption.Lookup.TemplateName = importDestinationName
                Else
                    destinationoption.Lookup.MappingOption = MappingOptions.NewMapping
                End If

                ' Only the lookup-list and template metadata sources carry over. Any other source
                ' value leaves the loaded destination value as it is.
                If (sourcetasksettings.Lookup.MetadataOption = MetadataOptions.MetadataSelectedfromLookupList Or sourcetasksettings.Lookup.MetadataOption = MetadataOptions.MetadataSelectedfromTemplate) Then
                    destinationoption.Lookup.MetadataOption = sourcetasksettings.Lookup.MetadataOption
                End If

                destinationoption.Save()

                Return True
            Catch ex As Exception
                ' Failures are logged without the task name and returned as False. UpgradeTask
                ' ignores this result just as it does for the newer path.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Load new Fileimporttask from 3.1 -6.0 fileimporttask
        ''' </summary>
        ''' <param name="importDestinationName">destination task</param>
        ''' <param name="sourcetasksettings">sourcetasksettings</param>
        ''' <returns>boolean</returns>
        ''' <remarks></remarks>
        Private Function LoadNewFileSystemImportFromFileSystemImportTask(ByVal importDestinationName As String, ByVal sourcetasksettings As ImportModel.ImportTaskSettings) As Boolean
            Try

                'Load Metadata values from FileImportTask
                Dim isImportFileCreatedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFileCreatedDate
                Dim isImportFolderCreatedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFolderCreatedDate
                Dim isImportFileModifiedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFileModifiedDate
                Dim isImportFolderModifiedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFolderModifiedDate

                Dim isImportFileCreatedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFileCreatedBy
                Dim isImportFolderCreatedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFolderCreatedBy
                Dim isImportFileModifiedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFileModifiedBy
                Dim isImportFolderModifiedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFolderModifiedBy

                ' A content type counts as chosen when it is non-empty, an approval status when it
                ' is not NoneSelected, and check-in comments when they are non-empty.
                Dim isFileContentTypeSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.Metadata.FileContentType)
                Dim isFolderContentTypeSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.Metadata.FolderContentType)
                Dim isFileContentApprovalStatusSelected As Boolean = Not (sourcetasksettings.Metadata.FileContentApprovalStatus = ContentApprovalStatusOptions.NoneSelected)
                Dim isFolderContentApprovalStatusSelected As Boolean = Not (sourcetasksettings.Metadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.NoneSelected)
                Dim isCheckInCommentsSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.FileOptions.CheckInComments)

                ' Any one of these thirteen flags is enough to build mapping settings, even when
                ' no columns are selected.
                Dim HasMetadata As Boolean = isImportFileCreatedDateChecked Or isImportFolderCreatedDateChecked Or isImportFileModifiedDateChecked Or isImportFolderModifiedDateChecked Or
                                    isImportFileCreatedbyChecked Or isImportFolderCreatedbyChecked Or isImportFileModifiedbyChecked Or isImportFolderModifiedbyChecked Or
                                    isFileContentTypeSelected Or isFolderContentTypeSelected Or isFileContentApprovalStatusSelected Or isFolderContentApprovalStatusSelected Or
                                    isCheckInCommentsSelected

                ' Selected columns count only when the metadata does not come from the lookup
                ' list. VB And evaluates both sides, so GetSelectedColumn runs even when the
                ' option rules the columns out.
                Dim HasColumnMetadata As Boolean = (sourcetasksettings.Metadata.MetadataColumns.GetSelectedColumn.Count > 0) And sourcetasksettings.Metadata.MetadataOption <> Pelvera.DocKIT.Importing.Model.MetadataOptions.MetadataSelectedfromLookupList

                Dim HasColumnMapping As Boolean = (sourcetasksettings.Metadata.ColumnMapping.MappingColumns.Count > 0)

                ' With no metadata, no column metadata and no mapping columns, nothing is loaded
                ' or saved and False is returned. UpgradeTask then reports failure and the create
                ' step asks for a new mapping. For example, a task with every flag off, empty
                ' content types, NoneSelected approvals, no comments and no columns ends here.
                If (HasMetadata Or HasColumnMetadata Or HasColumnMapping) Then

                    ' Loaded by the destination name, so values the destination already holds stay
                    ' unless they are overwritten below.
                    Dim impoptions As MappingSettings = MappingSettings.Load(importDestinationName)
                    'load metadata options for new filesystemimport from fileimporttask
                    impoptions.MetadataSettings.ImportFileCreatedDate = sourcetasksettings.Metadata.ImportFileCreatedDate
                    ' Each date, author, content type and approval group is copied whole (import
                    ' flag, option and value) whether or not its import flag is on.
                    impoptions.MetadataSettings.FileCreatedDateOptions = sourcetasksettings.Metadata.FileCreatedDateOptions
                    impoptions.MetadataSettings.FileCreatedDate = sourcetasksettings.Metadata.FileCreatedDate
                    impoptions.MetadataSettings.ImportFolderCreatedDate = sourcetasksettings.Metadata.ImportFolderCreatedDate
                    impoptions.MetadataSettings.FolderCreatedDateOptions = sourcetasksettings.Metadata.FolderCreatedDateOptions
                    impoptions.MetadataSettings.FolderCreatedDate = sourcetasksettings.Metadata.FolderCreatedDate
                    impoptions.MetadataSettings.ImportFileModifiedDate = sourcetasksettings.Metadata.ImportFileModifiedDate
                    impoptions.MetadataSettings.FileModifiedDateOptions = sourcetasksettings.Metadata.FileModifiedDateOptions
                    impoptions.MetadataSettings.FileModifiedDate = sourcetasksettings.Metadata.FileModifiedDate
                    impoptions.MetadataSettings.ImportFolderModifiedDate = sourcetasksettings.Metadata.ImportFolderModifiedDate
                    impoptions.MetadataSettings.FolderModifiedDateOptions = sourcetasksettings.Metadata.FolderModifiedDateOptions
                    impoptions.MetadataSettings.FolderModifiedDate = sourcetasksettings.Metadata.FolderModifiedDate

                    impoptions.MetadataSettings.ImportFileCreatedBy = sourcetasksettings.Metadata.ImportFileCreatedBy
                    impoptions.MetadataSettings.FileCreatedByOptions = sourcetasksettings.Metadata.FileCreatedByOptions
                    impoptions.MetadataSettings.FileCreatedBy = sourcetasksettings.Metadata.FileCreatedBy
                    impoptions.MetadataSettings.ImportFolderCreatedBy = sourcetasksettings.Metadata.ImportFolderCreatedBy
                    impoptions.MetadataSettings.FolderCreatedByOptions = sourcetasksettings.Metadata.FolderCreatedByOptions
                    impoptions.MetadataSettings.FolderCreatedBy = sourcetasksettings.Metadata.FolderCreatedBy
                    impoptions.MetadataSettings.ImportFileModifiedBy = sourcetasksettings.Metadata.ImportFileModifiedBy
                    impoptions.MetadataSettings.FileModifiedByOptions = sourcetasksettings.Metadata.FileModifiedByOptions
                    impoptions.MetadataSettings.FileModifiedBy = sourcetasksettings.Metadata.FileModifiedBy
                    impoptions.MetadataSettings.ImportFolderModifiedBy = sourcetasksettings.Metadata.ImportFolderModifiedBy
                    impoptions.MetadataSettings.FolderModifiedByOptions = sourcetasksettings.Metadata.FolderModifiedByOptions
                    impoptions.MetadataSettings.FolderModifiedBy = sourcetasksettings.Metadata.FolderModifiedBy

                    impoptions.MetadataSettings.FileContentTypeOption = sourcetasksettings.Metadata.FileContentTypeOption
                    impoptions.MetadataSettings.FileContentType = sourcetasksettings.Metadata.FileContentType
                    impoptions.MetadataSettings.FolderContentTypeOption = sourcetasksettings.Metadata.FolderContentTypeOption
                    impoptions.MetadataSettings.FolderContentType = sourcetasksettings.Metadata.FolderContentType

                    impoptions.MetadataSettings.FileContentApprovalStatus = sourcetasksettings.Metadata.FileContentApprovalStatus
                    impoptions.MetadataSettings.FileContentApprovalStatusColumnName = sourcetasksettings.Metadata.FileContentApprovalStatusColumnName
                    impoptions.MetadataSettings.FileContentApprovalStatusComment = sourcetasksettings.Metadata.FileContentApprovalStatusComment
                    impoptions.MetadataSettings.FolderContentApprovalStatus = sourcetasksettings.Metadata.FolderContentApprovalStatus
                    impoptions.MetadataSettings.FolderContentApprovalStatusColumnName = sourcetasksettings.Metadata.FolderContentApprovalStatusColumnName
                    impoptions.MetadataSettings.FolderContentApprovalStatusComment = sourcetasksettings.Metadata.FolderContentApprovalStatusComment

                    ' The check-in settings change only when the source has comments. Otherwise
                    ' the loaded check-in option and text stay unchanged.
                    If isCheckInCommentsSelected Then
                        impoptions.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.NewCheckInComments
                        impoptions.MetadataSettings.CheckInComments = sourcetasksettings.FileOptions.CheckInComments
                    End If


                    ' newcolumns holds names to map as metadata-list columns and newOldcolumns
                    ' holds names to mark as excluded. Both are keyed by column name, so a
                    ' repeated name makes Add throw, and the catch below returns False before
                    ' anything is saved.
                    Dim newcolumns As New Dictionary(Of String, String)
                    Dim newOldcolumns As New Dictionary(Of String, String)
                    'SharePointcolumns added as new mapping columns
                    If HasColumnMapping Then
                        For Each column As String In sourcetasksettings.Metadata.ColumnMapping.MappingColumns
                            ' Mapping columns are recorded first so that the selected-column pass
                            ' below can compare against them.
                            newcolumns.Add(column, GeneralResources.ColumnStatusMetadataList)
                        Next

                    End If
                    'Newly added fileListcolumn that are not in MetadataList are added as Unmapped columns
                    If HasColumnMetadata Then
                        For Each column As String In sourcetasksettings.Metadata.MetadataColumns.GetSelectedColumn()

                            ' Case-sensitive branch: every selected column is added as excluded,
                            ' and a proper-cased match is taken out of the mapped set. For
                            ' example, mapping {Title} with selected column title: StrConv gives
                            ' Title, Title is removed from newcolumns, and title is marked
                            ' excluded.
                            If sourcetasksettings.Metadata.IsCaseSensitive Then
                                If newcolumns.ContainsKey(StrConv(column, VbStrConv.ProperCase)) Then
                                    newcolumns.Remove(StrConv(column, VbStrConv.ProperCase))
                                    newOldcolumns.Add(column, GeneralResources.ColumnStatusExcludedcolumns)
                                Else
                                    newOldcolumns.Add(column, GeneralResources.ColumnStatusExcludedcolumns)
                                End If

                            Else
                                ' Case-insensitive branch: a selected column whose proper-cased
                                ' form is already mapped is skipped. Otherwise it is marked
                                ' excluded. For example, mapping {Title} with selected title and
                                ' author: title is skipped and author is added as excluded.
                                If Not newcolumns.ContainsKey(StrConv(column, VbStrConv.ProperCase)) Then
                                    newOldcolumns.Add(column, GeneralResources.ColumnStatusExcludedcolumns)
                                End If
                            End If

                        Next
                    End If
                    ' Metadata-list entries are added before excluded ones. Each entry uses the
                    ' same name on both sides and a text-match action.
                    For Each column As String In newcolumns.Keys
                        impoptions.ColumnMapping.Columns.Add(New MappingColumns(column, GeneralResources.ColumnStatusMetadataList, column, GeneralResources.ActionStatusTextMatch))
                    Next
                    For Each column As String In newOldcolumns.Keys
                        impoptions.ColumnMapping.Columns.Add(New MappingColumns(column, GeneralResources.ColumnStatusExcludedcolumns, column, GeneralResources.ActionStatusTextMatch))
                    Next
                    ' Saved only on this path. The True that follows selects ExistMapping in the
                    ' create step.
                    impoptions.Save()

                    Return True

                Else
                    Return False
                End If
            Catch ex As Exception
                ' The log entry does not name the task. Because the save comes last, no mapping
                ' settings were stored when this catch runs.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Load new Fileimporttask from older fileimporttask
        ''' </summary>
        ''' <param name="importDestinationName">destination task</param>
        ''' <param name="sourcetasksettings">sourcetasksettings</param>
        ''' <returns>boolean</returns>
        ''' <remarks></remarks>
        Private Function LoadNewFileSystemImportFromOLDFileImportTask(ByVal importDestinationName As String, ByVal sourcetasksettings As OldTaskSettings) As Boolean
            Try

                'Load Metadata values from FileImportTask
                Dim isImportFileCreatedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFileCreatedDate
                Dim isImportFolderCreatedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFolderCreatedDate
                Dim isImportFileModifiedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFileModifiedDate
                Dim isImportFolderModifiedDateChecked As Boolean = sourcetasksettings.Metadata.ImportFolderModifiedDate

                Dim isImportFileCreatedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFileCreatedBy
                Dim isImportFolderCreatedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFolderCreatedBy
                Dim isImportFileModifiedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFileModifiedBy
                Dim isImportFolderModifiedbyChecked As Boolean = sourcetasksettings.Metadata.ImportFolderModifiedBy

                Dim isFileContentTypeSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.Metadata.FileContentType)
                Dim isFolderContentTypeSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.Metadata.FolderContentType)
                Dim isFileContentApprovalStatusSelected As Boolean = Not (sourcetasksettings.Metadata.FileContentApprovalStatus = ContentApprovalStatusOptions.NoneSelected)
                Dim isFolderContentApprovalStatusSelected As Boolean = Not (sourcetasksettings.Metadata.FolderContentApprovalStatus = ContentApprovalStatusOptions.NoneSelected)
                Dim isCheckInCommentsSelected As Boolean = Not String.IsNullOrEmpty(sourcetasksettings.FileOptions.CheckInComments)

                Dim HasMetadata As Boolean = isImportFileCreatedDateChecked Or isImportFolderCreatedDateChecked Or isImportFileModifiedDateChecked Or isImportFolderModifiedDateChecked Or
                                    isImportFileCreatedbyChecked Or isImportFolderCreatedbyChecked Or isImportFileModifiedbyChecked Or isImportFolderModifiedbyChecked Or
                                    isFileContentTypeSelected Or isFolderContentTypeSelected Or isFileContentApprovalStatusSelected Or isFolderContentApprovalStatusSelected Or
                                    isCheckInCommentsSelected

                ' The older format keeps its columns in Lookup.Columns, and they count only when
                ' the metadata does not come from the lookup list. There are no separate mapping
                ' columns to check in this format.
                Dim HasColumnMetadata As Boolean = (sourcetasksettings.Lookup.Columns.Count > 0) And sourcetasksettings.Lookup.MetadataOption <> MetadataOptions.MetadataSelectedfromLookupList
                ' With neither metadata nor column metadata, nothing is saved and False is
                ' returned, which leads to a failed report row and a new mapping.
                If (HasMetadata Or HasColumnMetadata) Then
                    ' Loaded by the destination name. The copy that follows matches the newer
                    ' variant field by field.
                    Dim impoptions As MappingSettings = MappingSettings.Load(importDestinationName)
                    'load metadata options for new filesystemimport from fileimporttask
                    impoptions.MetadataSettings.ImportFileCreatedDate = sourcetasksettings.Metadata.ImportFileCreatedDate
                    impoptions.MetadataSettings.FileCreatedDateOptions = sourcetasksettings.Metadata.FileCreatedDateOptions
                    impoptions.MetadataSettings.FileCreatedDate = sourcetasksettings.Metadata.FileCreatedDate
                    impoptions.MetadataSettings.ImportFolderCreatedDate = sourcetasksettings.Metadata.ImportFolderCreatedDate
                    impoptions.MetadataSettings.FolderCreatedDateOptions = sourcetasksettings.Metadata.FolderCreatedDateOptions
                    impoptions.MetadataSettings.FolderCreatedDate = sourcetasksettings.Metadata.FolderCreatedDate
                    impoptions.MetadataSettings.ImportFileModifiedDate = sourcetasksettings.Metadata.ImportFileModifiedDate
                    impoptions.MetadataSettings.FileModifiedDateOptions = sourcetasksettings.Metadata.FileModifiedDateOptions
                    impoptions.MetadataSettings.FileModifiedDate = sourcetasksettings.Metadata.FileModifiedDate
                    impoptions.MetadataSettings.ImportFolderModifiedDate = sourcetasksettings.Metadata.ImportFolderModifiedDate
                    impoptions.MetadataSettings.FolderModifiedDateOptions = sourcetasksettings.Metadata.FolderModifiedDateOptions
                    impoptions.MetadataSettings.FolderModifiedDate = sourcetasksettings.Metadata.FolderModifiedDate

                    impoptions.MetadataSettings.ImportFileCreatedBy = sourcetasksettings.Metadata.ImportFileCreatedBy
                    impoptions.MetadataSettings.FileCreatedByOptions = sourcetasksettings.Metadata.FileCreatedByOptions
                    impoptions.MetadataSettings.FileCreatedBy = sourcetasksettings.Metadata.FileCreatedBy
                    impoptions.MetadataSettings.ImportFolderCreatedBy = sourcetasksettings.Metadata.ImportFolderCreatedBy
                    impoptions.MetadataSettings.FolderCreatedByOptions = sourcetasksettings.Metadata.FolderCreatedByOptions
                    impoptions.MetadataSettings.FolderCreatedBy = sourcetasksettings.Metadata.FolderCreatedBy
                    impoptions.MetadataSettings.ImportFileModifiedBy = sourcetasksettings.Metadata.ImportFileModifiedBy
                    impoptions.MetadataSettings.FileModifiedByOptions = sourcetasksettings.Metadata.FileModifiedByOptions
                    impoptions.MetadataSettings.FileModifiedBy = sourcetasksettings.Metadata.FileModifiedBy
                    impoptions.MetadataSettings.ImportFolderModifiedBy = sourcetasksettings.Metadata.ImportFolderModifiedBy
                    impoptions.MetadataSettings.FolderModifiedByOptions = sourcetasksettings.Metadata.FolderModifiedByOptions
                    impoptions.MetadataSettings.FolderModifiedBy = sourcetasksettings.Metadata.FolderModifiedBy

                    impoptions.MetadataSettings.FileContentTypeOption = sourcetasksettings.Metadata.FileContentTypeOption
                    impoptions.MetadataSettings.FileContentType = sourcetasksettings.Metadata.FileContentType
                    impoptions.MetadataSettings.FolderContentTypeOption = sourcetasksettings.Metadata.FolderContentTypeOption
                    impoptions.MetadataSettings.FolderContentType = sourcetasksettings.Metadata.FolderContentType

                    impoptions.MetadataSettings.FileContentApprovalStatus = sourcetasksettings.Metadata.FileContentApprovalStatus
                    impoptions.MetadataSettings.FileContentApprovalStatusColumnName = sourcetasksettings.Metadata.FileContentApprovalStatusColumnName
                    impoptions.MetadataSettings.FileContentApprovalStatusComment = sourcetasksettings.Metadata.FileContentApprovalStatusComment
                    impoptions.MetadataSettings.FolderContentApprovalStatus = sourcetasksettings.Metadata.FolderContentApprovalStatus
                    impoptions.MetadataSettings.FolderContentApprovalStatusColumnName = sourcetasksettings.Metadata.FolderContentApprovalStatusColumnName
                    impoptions.MetadataSettings.FolderContentApprovalStatusComment = sourcetasksettings.Metadata.FolderContentApprovalStatusComment


                    If isCheckInCommentsSelected Then
                        impoptions.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.NewCheckInComments
                        impoptions.MetadataSettings.CheckInComments = sourcetasksettings.FileOptions.CheckInComments
                    End If

                    ' Every lookup column is recorded as excluded, and none is mapped as a
                    ' metadata-list column. A repeated name makes Add throw, which the catch below
                    ' turns into False.
                    Dim newcolumns As New Dictionary(Of String, String)
                    'SharePointcolumns added as new mapping columns
                    If HasColumnMetadata Then
                        For Each column As String In sourcetasksettings.Lookup.Columns
                            newcolumns.Add(column, GeneralResources.ColumnStatusExcludedcolumns)
                        Next
                    End If
                    For Each column As String In newcolumns.Keys
                        impoptions.ColumnMapping.Columns.Add(New MappingColumns(column, GeneralResources.ColumnStatusExcludedcolumns, column, GeneralResources.ActionStatusTextMatch))
                    Next
                    ' Saved only when metadata or columns were found. The True result then selects
                    ' ExistMapping in CreateNewTaskFileImportTask.
                    impoptions.Save()

                    Return True

                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Upgrades a task naming rule from latest version
        ''' </summary>
        ''' <param name="taskConfigFolder">source task location</param>  
        ''' <returns>Shows whether the task naming rule upgraded successfully or not</returns>
        ''' <remarks></remarks>
        Public Function UpgradeTaskNamingRule(ByVal taskConfigFolder As String) As Boolean

            Dim excludedSubfolderCollection As ReadOnlyCollection(Of String)
            Dim existingSubfolderCollection As ReadOnlyCollection(Of String)

            Dim newNamingRuleManager As AppEnvironmentHost.CharacterConverter
            ' Constructed outside the Try, so an exception from its constructor reaches the caller
            ' instead of the log. It supplies the current section names and receives any merged
            ' sections.
            newNamingRuleManager = New AppEnvironmentHost.CharacterConverter()

            Try
                ' The backup folder must exist and must differ from TaskXmlFile (compared
                ' case-insensitively). Otherwise the argument-fault message is logged and nothing
                ' changes.
                If (Directory.Exists(taskConfigFolder) And Not String.Equals(taskConfigFolder, AppEnvironmentHost.CredentialLookup.TaskXmlFile, StringComparison.InvariantCultureIgnoreCase)) Then
                    If (File.Exists(Path.Combine(taskConfigFolder, DockitContants.TaskNamingRule))) Then
                        ' With no TaskXmlFile folder yet, the folder is created and the rule file
                        ' is copied in whole.
                        If (Not Directory.Exists(AppEnvironmentHost.CredentialLookup.TaskXmlFile)) Then
                            Directory.CreateDirectory(AppEnvironmentHost.CredentialLookup.TaskXmlFile)
                            File.Copy(Path.Combine(taskConfigFolder, DockitContants.TaskNamingRule), Path.Combine(AppEnvironmentHost.CredentialLookup.TaskXmlFile, DockitContants.TaskNamingRule), True)
                        Else
                            'update the NamingRule setting in TaskConfig when duplicate file upgrade process is happening.
                            If (Not File.Exists(Path.Combine(AppEnvironmentHost.CredentialLookup.TaskXmlFile, DockitContants.TaskNamingRule))) Then
                                ' The folder exists but holds no rule file, so the old file is
                                ' copied as it is.
                                File.Copy(Path.Combine(taskConfigFolder, DockitContants.TaskNamingRule), Path.Combine(AppEnvironmentHost.CredentialLookup.TaskXmlFile, DockitContants.TaskNamingRule), True)
                            Else
                                Dim oldNamingRuleManager As AppEnvironmentHost.TaskConfigReader
                                ' Both files exist, so the old rules are merged in section by
                                ' section rather than overwriting the current file.
                                oldNamingRuleManager = New AppEnvironmentHost.TaskConfigReader(taskConfigFolder)

                                excludedSubfolderCollection = oldNamingRuleManager.LoadSectionNames()
                                ' The current section names are read once before the loop, so
                                ' every check compares against the state before the merge.
                                existingSubfolderCollection = newNamingRuleManager.LoadSectionNames()

                                For Each sectionName As String In excludedSubfolderCollection
                                    ' Only sections missing from the current rules are added,
                                    ' together with all their elements. Sections already present
                                    ' keep their current values. For example, old sections A and B
                                    ' with current section A: only B is written.
                                    If (Not existingSubfolderCollection.Contains(sectionName)) Then
                                        newNamingRuleManager.SaveSection(sectionName)
                                        Dim namingRuleElements As DataRow() = oldNamingRuleManager.LoadSectionElement(sectionName)
                                        For Each element As DataRow In namingRuleElements
                                            ' The first two items of each element row are written
                                            ' as text for the section entry.
                                            newNamingRuleManager.SaveSection(sectionName, element.Item(0).ToString(), element.Item(1).ToString())
                                        Next
                                        ' Saved after each added section, so sections written
                                        ' before a later failure stay saved.
                                        newNamingRuleManager.Save()
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskNamingRuleUpgradationFailed, LoggingMessages.TaskNamingRuleNotExist)
                        ' Exit Try skips the Catch and goes straight to the final Return True,
                        ' leaving only the log entry as a sign of failure.
                        Exit Try
                    End If
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskNamingRuleUpgradationFailed, LoggingMessages.TaskNamingRuleBackupFolderArgumentFault)
                    Exit Try
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskNamingRuleUpgradationFailed, ex.Message)
            Finally
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Upgrades a task from older version (8.3)
        ''' </summary>
        ''' <param name="sourcetasksPath">older version of DockitID.xml file location</param>
        ''' <returns>older version of DockitID.xml file copied successfully or not</returns>
        ''' <remarks></remarks>
        Public Function UpgradeLatestVersionTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String, ByVal sourcetasksPath As String) As Boolean
            ' Never assigned, so every report row from this method has an empty type.
            Dim taskType As String = String.Empty
            Try
                Dim source As String = System.IO.Path.Combine(sourcetasksettingspath, sourceTaskName)
                Dim destination As String = System.IO.Path.Combine(AppEnvironmentHost.CredentialLookup.TaskConfig, destinationTaskName)
                ' The TaskFileName entry under the old tasks path is treated as a folder to copy,
                ' not as a single file.
                Dim sourceTaskXmlFilePath As String = System.IO.Path.Combine(sourcetasksPath, DockitContants.TaskFileName)
                Dim destinationTaskXmlFilePath As String = AppEnvironmentHost.CredentialLookup.TaskXmlFile

                ' Copy only from an existing source folder that is not the destination task folder
                ' itself.
                If (Directory.Exists(source) And Not String.Equals(source, destination, StringComparison.InvariantCultureIgnoreCase)) Then
                    If Not Directory.Exists(destination) Then
                        Directory.CreateDirectory(destination)
                    End If
                    ' Only top-level files are copied, and existing files are overwritten, the
                    ' same as in UpgradeTask.
                    Dim filearray As String() = Directory.GetFiles(source)
                    For Each item As String In filearray
                        Dim info As System.IO.FileInfo = New System.IO.FileInfo(item)
                        System.IO.File.Copy(info.FullName, System.IO.Path.Combine(destination, info.Name), True)
                        info = Nothing
                    Next
                End If
                'Delete the old task if it is existed
                If (ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And Not ScheduleTaskSettings.IsTaskRunning(sourceTaskName)) Then
                    ' Deleted only when it exists and is not running; a running task stays
                    ' scheduled.
                    ScheduleTaskSettings.DeleteTask(sourceTaskName)
                End If

                ' Runs even when the folder copy was skipped. Its result alone decides whether the
                ' report row says success or failure.
                Dim IsdockitIDXML As Boolean = CopyTaskDirectories(sourceTaskXmlFilePath, destinationTaskXmlFilePath)

                'If the dockitIDXMLfile is successfully copied then Set status as Upgradation successful else failed
                If (IsdockitIDXML) Then
                    _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskSucessful, LoggingMessages.TaskUpgradedSuccessfully)
                Else
                    _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskFailed, LoggingMessages.TaskUpgradationFailed)
                End If
            Catch ex As Exception
                ' Copy and deletion errors end here with TaskError and the exception text.
                _report.Rows.Add(sourceTaskName, taskType, destinationTaskName, String.Empty, LoggingMessages.TaskError, ex.Message)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
            Finally

            End Try

            Return True

        End Function


        ''' <summary>
        ''' Copies the DockitId file from Older version to latest version.
        ''' </summary>
        ''' <param name="sourceTaskXmlFilePath">sourceTaskXmlFilePath</param>
        ''' <param name="destinationTaskXmlFilePath">destinationTaskXmlFilePath</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CopyTaskDirectories(ByVal sourceTaskXmlFilePath As String, ByVal destinationTaskXmlFilePath As String) As Boolean
            Try
                ' A missing source folder returns True with nothing copied, so the caller reports
                ' success.
                If (System.IO.Directory.Exists(sourceTaskXmlFilePath)) Then
                    If (Not System.IO.Directory.Exists(destinationTaskXmlFilePath)) Then
                        System.IO.Directory.CreateDirectory(destinationTaskXmlFilePath)
                    End If
                    ' Exactly two directory levels are copied, and files are copied only from
                    ' second-level folders. For example, src\A\B\f.xml goes to dst\A\B\f.xml,
                    ' while src\A\g.xml and src\A\B\C\h.xml are not copied.
                    Dim companiesSub As String() = Directory.GetDirectories(sourceTaskXmlFilePath)
                    For Each CompanySub As String In companiesSub
                        Dim CompanyDirectory As DirectoryInfo = New DirectoryInfo(CompanySub)
                        Dim newCompanysubPath As String = System.IO.Path.Combine(destinationTaskXmlFilePath, CompanyDirectory.Name)

                        If Not Directory.Exists(newCompanysubPath) Then
                            ' First- and second-level folders are created even when they end up
                            ' empty.
                            Directory.CreateDirectory(newCompanysubPath)
                        End If

                        Dim groupsubs As String() = Directory.GetDirectories(CompanyDirectory.FullName)

                        For Each groupSub As String In groupsubs
                            Dim GroupDirectory As DirectoryInfo = New DirectoryInfo(groupSub)
                            Dim newGroupSubPath As String = System.IO.Path.Combine(newCompanysubPath, GroupDirectory.Name)

                            If Not Directory.Exists(newGroupSubPath) Then
                                Directory.CreateDirectory(newGroupSubPath)
                            End If

                            Dim fileArray As String() = Directory.GetFiles(GroupDirectory.FullName)

                            For Each item As String In fileArray
                                Dim itemInfo As System.IO.FileInfo = New System.IO.FileInfo(item)
                                ' An existing file with the same name is overwritten, so running
                                ' the method again refreshes the copies.
                                System.IO.File.Copy(itemInfo.FullName, Path.Combine(newGroupSubPath, itemInfo.Name), True)
                                itemInfo = Nothing
                            Next
                        Next
                    Next
                End If
                Return True
            Catch ex As Exception
                ' The error is logged. Folders and files copied before the exception stay in place.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GeneralResources.ProductTitle, LoggingMessages.TaskUpgradationFailureMessage, ex.Message)
                Return False
            End Try
        End Function
    End Class
End Namespace
