' Migrates saved task settings, mapping templates and character-mapping profiles from an earlier
' install location into the folders named by TaskManager. UpgradeTask handles older-format
' settings: it copies the old task folder's files, removes the old scheduled task when it is not
' running, reads the old settings, and then either re-saves them or builds a mapping template and
' a new settings file through the private helpers. UpgradeLatestVersionTask handles settings
' already in the current format and then copies every mapping template through UpgradeTemplates.
' Both report each task as one row in the shared ReportTable, so that table must be assigned
' before either is called. UpgradeTaskNamingRule separately merges character-mapping profiles into
' the current config folder.
Imports System.IO
Imports System.Collections.ObjectModel

Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Dockit.UIManagement.Dialogs
Namespace Pelvera.Dockit.UIManagement
Public Class TaskUpgrader
    Implements DMS.ITaskUpgrader
    ''' <summary>
    ''' Backing store for ReportTable. Each call to UpgradeTask or UpgradeLatestVersionTask adds one
    ''' row of six strings: source name, task type, destination name twice, status and message. The
    ''' class never creates this table, so a caller must assign one with six compatible columns
    ''' first. If it is Nothing, the Rows.Add in the outer Catch fails too, and that exception
    ''' leaves the method.
    ''' </summary>
    Private _activityErrorsTable As DataTable
    Public Property ReportTable() As DataTable Implements DMS.ITaskUpgrader.ReportTable
        Get
            Return _activityErrorsTable
        End Get
        Set(ByVal value As DataTable)
            _activityErrorsTable = value
        End Set
    End Property

    ''' <summary>
    ''' Upgrade Task from previous version to current version  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function UpgradeTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String) As Boolean Implements DMS.ITaskUpgrader.UpgradeTask

        ''Check its a Import Task(Source configuration may be of Import Task or Update Task)
        Dim mappingtemplateavailable As Boolean
        ' Starts empty and is overwritten as the settings are read. Whatever it holds when the
        ' method finishes or throws goes into the report row, so a failure row can show a partly
        ' resolved type.
        Dim tasktype As String = ""
        Try

            ' The old settings loaders and the log messages are given the destination name, not
            ' the source name, as the task name.
            Dim source_engine_taskname As String = destinationTaskName

            ''If the task type is Import or Update use below code.

            ''Step 1 :  Create folder and and copy.

            Dim oldtaskSettingsFolder = sourcetasksettingspath & CHR_BACKSLASH & sourceTaskName
            ''create folder in the DockitEngine folder with the task name

            Dim currenttaskFolderPath As String = TaskManager.TasksFolderPath & CHR_BACKSLASH & destinationTaskName
            ' Copying runs only when the old folder exists and the old settings root differs,
            ' ignoring case, from TaskManager.TasksFolderPath. The roots are compared, not the
            ' task folders. So renaming task A to B under the same root copies nothing, and the
            ' settings are still read from A's folder further down.
            If Directory.Exists(oldtaskSettingsFolder) And String.Equals(sourcetasksettingspath, TaskManager.TasksFolderPath, StringComparison.InvariantCultureIgnoreCase) = False Then
                Dim currentfolder = currenttaskFolderPath
                If (Not Directory.Exists(currentfolder)) Then
                    Directory.CreateDirectory(currentfolder)
                End If

                ' Only files directly inside the old task folder are copied, and any subfolders
                ' are left behind. The True argument overwrites files of the same name already in
                ' the destination, so running the upgrade again replaces earlier copies.
                For Each tsksetfile In Directory.GetFiles(oldtaskSettingsFolder)
                    Dim fxx As FileInfo = New FileInfo(tsksetfile)
                    File.Copy(fxx.FullName, currentfolder & CHR_BACKSLASH & fxx.Name, True)
                    fxx = Nothing
                Next
            End If

            ''Delete Old task
            If ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And ScheduleTaskSettings.IsTaskRunning(sourceTaskName) = False Then
                ScheduleTaskSettings.DeleteTask(sourceTaskName)
            End If

            ''Check TaskSettings File and get the type of Source settings Import Task/Update Task/Scheduleinfo

            If File.Exists(oldtaskSettingsFolder & TASKSETTINGS_XML_FILE) Then
                ' This is the starting type handed to the old import settings loader. It is
                ' replaced right after loading.
                tasktype = TASKTYPE_IMPORT
                ''Settings File exists. read the file and get the the details and store in the TaskSettings XML file.
                Dim oldtasksettings As Pelvera.Dockit.Importing.Model.OldTaskSettings = Nothing
                Try

                    ''old taskType Import.
                    oldtasksettings = New Pelvera.Dockit.Importing.Model.OldTaskSettings(source_engine_taskname, tasktype, oldtaskSettingsFolder)

                    ' For a task created through the reimport feature, TASKTYPE_UPDATE is put in
                    ' front of the stored type. The branch below tests that combined string, and
                    ' it is also the type written to the new task.
                    If (oldtasksettings.CreatedThroughReimportFeature) Then
                        tasktype = TASKTYPE_UPDATE & oldtasksettings.TaskType
                    Else
                        tasktype = oldtasksettings.TaskType
                    End If
                    ' A type equal to TASKTYPE_IMPORT makes the same folder be read again through
                    ' the update model. That model's own TaskType then picks the sub-path. Any
                    ' other type goes down the import model path in the Else branch.
                    If tasktype = TASKTYPE_IMPORT Then
                        ''Update Task
                        Dim oldtasksettingsupdate As Pelvera.Dockit.AllList.Updating.Model.OldTaskSettings
                        Try
                            ' Reads the same old folder again, this time through the update model.
                            ' Its TaskType replaces tasktype for the rest of the method and for
                            ' the report row.
                            oldtasksettingsupdate = Pelvera.Dockit.AllList.Updating.Model.OldTaskSettings.CreateInstance(source_engine_taskname, tasktype, oldtaskSettingsFolder)
                            tasktype = oldtasksettingsupdate.TaskType
                            ' For tasks without a template, the old settings object itself is
                            ' renamed, given a source-name link and a base date keyed on the new
                            ' name, and saved. No mapping template is built, so
                            ' mappingtemplateavailable stays False.
                            If tasktype = TASKTYPE_UPDATE_WITHOUT_TEMPLATE Then
                                oldtasksettingsupdate.TaskName = destinationTaskName
                                oldtasksettingsupdate.TaskType = tasktype
                                ' The link back to the old task is SOURCE_TASK_NAME followed by
                                ' the old name. Both helper methods build it the same way.
                                oldtasksettingsupdate.SourceTaskName = SOURCE_TASK_NAME & sourceTaskName
                                oldtasksettingsupdate.SetBaseDate(destinationTaskName)
                                oldtasksettingsupdate.Save(False)
                            Else
                                ' The template is built first so the new settings can point at it.
                                ' Both are keyed on destinationTaskName. If the helper returns
                                ' False, the error has already been logged inside it, and the
                                ' report row is not changed.
                                mappingtemplateavailable = createMappingtemplate_UpdateOption(destinationTaskName, oldtasksettingsupdate)
                                UpgradeTask_UpdateOption(sourceTaskName, destinationTaskName, tasktype, oldtasksettingsupdate, mappingtemplateavailable)
                            End If
                        Catch ex As Exception
                            ' The error is logged and rethrown, so the task is reported as a
                            ' failure, with tasktype holding its last
                            ' assigned value.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_TASK_UPGRADER_TITLE, Constants.LOG_DMS_TASK_UPGRADER_READ_OLD_SETTINGS_EXCEPTION_MESSAGE, source_engine_taskname, ex.Message)
                            ' Rethrowing hands the error to the enclosing handler, which logs it
                            ' again. So a failure on the update path produces two log entries
                            ' before the failure row is written.
                            Throw
                        Finally
                            oldtasksettingsupdate = Nothing
                        End Try
                    Else
                        ' Import model path. The template flag decides whether the new settings
                        ' use the template or import without mapping.
                        mappingtemplateavailable = createMappingtemplate(destinationTaskName, oldtasksettings)
                        UpgradeTask_ImportOption(sourceTaskName, destinationTaskName, tasktype, oldtasksettings, mappingtemplateavailable)
                    End If

                Catch ex As Exception
                    ' Handles load errors from the import model and errors rethrown from the
                    ' update path. After logging, it rethrows so that the outermost handler
                    ' records the failure row.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_TASK_UPGRADER_TITLE, Constants.LOG_DMS_TASK_UPGRADER_READ_OLD_SETTINGS_EXCEPTION_MESSAGE, source_engine_taskname, ex.Message)
                    Throw
                End Try
            End If

            ' A success row is added whenever no exception reached the outer handler. This
            ' includes a missing settings file and a helper that returned False.
            If mappingtemplateavailable = True Then
                _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_SUCCESS, Constants.DMS_ACTIVITY_ERRORS_STATUS_MESSAGE})
            Else
                _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_SUCCESS, Constants.DMS_ACTIVITY_ERRORS_STATUS_MESSAGE})
            End If

        Catch ex As Exception
            ' Any exception from copying, schedule deletion or settings reading ends up here. The
            ' failure row carries the exception message and the tasktype value as it stood when
            ' the error happened.
            _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_FAILURE, ex.Message})
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_ACTIVITY_TITLE, Constants.LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)

        End Try

        ' Returns True on every path. The only record of the outcome is the ReportTable row.
        Return True
    End Function

    'Private Function to read the old task settings and migrate to the new version
    Private Function UpgradeTask_ImportOption(
        ByVal sourcetaskname As String,
        ByVal taskname As String,
        ByVal tasktype As String,
        ByVal settings As Dockit.Importing.Model.OldTaskSettings,
        ByVal templateAvailable As Boolean) As Boolean
        ' Builds a new import TaskSettings from the old import settings and saves it. It then
        ' fills every content row with values derived from the old folder options and saves those
        ' items separately. Any exception is logged and gives False. Because the settings are
        ' saved before the rows are filled, a failure in the loop leaves saved settings with
        ' unchanged items.
        Try
            Dim newImporttask As Pelvera.Dockit.Importing.Model.TaskSettings
            ' Name and type are passed to the constructor and then set again on the properties.
            ' This keeps the saved values equal to the arguments whatever the constructor does
            ' with them.
            newImporttask = New Pelvera.Dockit.Importing.Model.TaskSettings(taskname, tasktype)
            newImporttask.TaskName = taskname
            newImporttask.TaskType = tasktype
            newImporttask.SourceTaskName = SOURCE_TASK_NAME & sourcetaskname
            newImporttask.MappingMetadata.MetadataFile = settings.Metadata.MetadataFile
            newImporttask.MappingMetadata.MetadataSheet = settings.Metadata.MetadataSheet
            newImporttask.MappingMetadata.FillInFieldAppendType = settings.Metadata.FillInFieldAppendType
            ' UseMappingTemplate with TemplateName set to taskname matches the name
            ' createMappingtemplate saved the template under. When no template was made, the task
            ' imports without mapping.
            If templateAvailable = True Then
                newImporttask.MappingMetadata.ColumnMappingOptions = Dockit.Importing.Model.ColumnMappingOptions.UseMappingTemplate
                newImporttask.MappingMetadata.TemplateName = taskname
            Else
                newImporttask.MappingMetadata.ColumnMappingOptions = Dockit.Importing.Model.ColumnMappingOptions.ImportWithoutMapping
            End If

            newImporttask.MappingMetadata.MetadataFile = settings.Metadata.MetadataFile
            newImporttask.MappingMetadata.MetadataSheet = settings.Metadata.MetadataSheet
            newImporttask.MappingMetadata.MetadataOption = settings.Metadata.MetadataOption
            newImporttask.MappingMetadata.DateFormat = settings.Metadata.DateFormat
            newImporttask.MappingMetadata.TimeFormat = settings.Metadata.TimeFormat
            ' A stored size of 0 becomes 30 * 1024 = 30720 KB. Any other stored size is
            ' copied as it is.
            If settings.FileOptions.BufferingMaxSizeKB = 0 Then
                newImporttask.FileOptions.BufferingMaxSizeKB = 30 * 1024
            Else
                newImporttask.FileOptions.BufferingMaxSizeKB = settings.FileOptions.BufferingMaxSizeKB
            End If

            newImporttask.FileOptions.AllowWriteStreamBuffering = settings.FileOptions.AllowWriteStreamBuffering

            ' The settings are saved at this point, before the content table below is changed.
            ' ItemsToImport is saved on its own at the end.
            newImporttask.Save(False)

            ''  Next, copy the settings in the importItems.xml file from older version
            ''  FileInput		                            LocationInfo
            ''	Only the files in this folder	            Do not import any contents 
            ''	Files in this folder and subfolders	        Select Option "Import with folder Hierarchy" Under	 ProcessLevel
            '' Only Folders with files in this folder	    Select Option "Import only folders with files" Under	ProcessLevel
            ''	All folders with or without files	        Select Option "Import with folder hierarchy" Under		
            ''	Root folder and select level	            Enter Level Value in Choose Level Text box			Choose Level (Max of n levels)

            Dim folderinput As String = ITEM_IMPORT_DEFAULT
            ' For example, TopLevelOnly False, WithFolderStructure True, FolderStructureOnly False
            ' and DoNotImportAnyContent False matches only this check. Turning FolderStructureOnly
            ' to True instead matches the third check, giving ITEM_IMPORT_FOLDERS_WITH_FILES_ONLY.
            If settings.FolderOptions.ImportTopLevelOnly = False _
                And settings.FolderOptions.ImportWithFolderStructure = True _
                And settings.FolderOptions.ImportFolderStructureOnly = False _
                And settings.FolderOptions.DoNotImportAnyContent = False Then
                folderinput = ITEM_IMPORT_ALL_FILES_AND_FOLDERS
            End If
            If settings.FolderOptions.ImportTopLevelOnly = False _
                And settings.FolderOptions.ImportWithFolderStructure = False _
                And settings.FolderOptions.ImportFolderStructureOnly = False _
                And settings.FolderOptions.DoNotImportAnyContent = False Then
                folderinput = ITEM_IMPORT_FILES_IN_FOLDER_ONLY
            End If
            If settings.FolderOptions.ImportTopLevelOnly = False _
                And settings.FolderOptions.ImportWithFolderStructure = True _
                And settings.FolderOptions.ImportFolderStructureOnly = True _
                And settings.FolderOptions.DoNotImportAnyContent = False Then
                folderinput = ITEM_IMPORT_FOLDERS_WITH_FILES_ONLY
            End If
            ' Top-level-only is the one combination with ImportTopLevelOnly True. It maps to the
            ' level-from-root option. A True TopLevelOnly together with any other True flag falls
            ' back to the default.
            If settings.FolderOptions.ImportTopLevelOnly = True _
                And settings.FolderOptions.ImportWithFolderStructure = False _
                And settings.FolderOptions.ImportFolderStructureOnly = False _
                And settings.FolderOptions.DoNotImportAnyContent = False Then
                folderinput = ITEM_IMPORT_LEVEL_FROM_ROOT
            End If
            If settings.FolderOptions.ImportTopLevelOnly = False _
                And settings.FolderOptions.ImportWithFolderStructure = False _
                And settings.FolderOptions.ImportFolderStructureOnly = False _
                And settings.FolderOptions.DoNotImportAnyContent = True Then
                folderinput = ITEM_IMPORT_DO_NOT_IMPORT_ANY_CONTENT
            End If

            ' Every row in the content table gets the same values: unselected, the root-folder
            ' choice from CreateRootFolder, the folder option worked out above, and the all-files
            ' filter. If the table has no rows, nothing is set, but the items are still saved.
            For Each rowposition As DataRow In newImporttask.ContentTable.Rows
                rowposition.Item(COL_SELECTED) = False
                ' IIf evaluates both constants and returns Object. The DataRow cell stores that
                ' value as given.
                rowposition.Item(COL_FOLDERSELECTION) = IIf(settings.FolderOptions.CreateRootFolder = True, ITEM_CREATE_ROOTFOLDER, ITEM_DO_NOT_CREATE_ROOTFOLDER)
                rowposition.Item(COL_IMPORT_ONLY) = folderinput
                rowposition.Item(COL_IMPORT_FILTER) = ITEM_IMPORT_SOURCE_ALL_FILES

            Next
            newImporttask.ItemsToImport.Save()
            Return True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)
            Return False
        End Try

    End Function

    'Private Function to create mapping template
    Private Function createMappingtemplate(ByVal taskname As String, ByVal oldsettings As Dockit.Importing.Model.OldTaskSettings) As Boolean
        ' Works out one flag for each metadata aspect of the old import settings. If any flag is
        ' set, it creates a MappingSettings named after the task, copies every metadata field into
        ' it, adds the column list and saves it. It returns False both when nothing is set and
        ' when an exception is logged. The caller treats the two cases the same way and imports
        ' without mapping.
        Try
            Dim mappingtemplate As Pelvera.DMS.Controls.MappingSettings
            Dim file_createdDate As Boolean = oldsettings.Metadata.ImportFileCreatedDate
            Dim folder_createdDate As Boolean = oldsettings.Metadata.ImportFolderCreatedDate

            Dim file_modifiedDate As Boolean = oldsettings.Metadata.ImportFileModifiedDate
            Dim folder_modifiedDate As Boolean = oldsettings.Metadata.ImportFolderModifiedDate

            Dim file_createdBy As Boolean = oldsettings.Metadata.ImportFileCreatedBy
            Dim folder_createdBy As Boolean = oldsettings.Metadata.ImportFolderCreatedBy

            Dim file_modifiedBy As Boolean = oldsettings.Metadata.ImportFileModifiedBy
            Dim folder_modifiedBy As Boolean = oldsettings.Metadata.ImportFolderModifiedBy

            ''Content type
            Dim file_contentType As Boolean = Not (String.IsNullOrEmpty(oldsettings.Metadata.FileContentType))
            Dim folder_contentType As Boolean = Not (String.IsNullOrEmpty(oldsettings.Metadata.FolderContentType))

            ''File and folder approval status
            Dim file_contentApproval As Boolean = oldsettings.Metadata.FileContentApprovalStatus <> ContentApprovalStatusOptions.DoNothing
            Dim folder_contentApproval As Boolean = oldsettings.Metadata.FolderContentApprovalStatus <> ContentApprovalStatusOptions.DoNothing

            ' A non-empty check-in comment counts as set on its own. It also switches on the
            ' check-in option in the template further down.
            Dim file_checkincomments As Boolean = Not (String.IsNullOrEmpty(oldsettings.FileOptions.CheckInComments))
            ' Needs at least one selected column and a metadata option other than
            ' DoNotSetMetadataValues. For example, three selected columns with
            ' DoNotSetMetadataValues give False, and the columns are then left out of the
            ' template.
            Dim columnmapping As Boolean = oldsettings.Metadata.Columns.SelectedColumns().Count > 0 And oldsettings.Metadata.MetadataOption <> Importing.Model.MetadataOptions.DoNotSetMetadataValues
            ' True when at least one file property was selected in the old settings.
            Dim fileproperties As Boolean = oldsettings.Metadata.FileProperties.SelectedProperties().Count > 0
            ''Create new mapping object
            If file_createdDate = True Or folder_createdDate = True Or
                file_modifiedDate = True Or folder_modifiedDate = True Or
                file_createdBy = True Or folder_createdBy = True Or
                file_modifiedBy = True Or folder_modifiedBy = True Or
                file_contentType = True Or folder_contentType = True Or
                file_contentApproval = True Or folder_contentApproval = True Or
                file_checkincomments = True Or columnmapping = True Or fileproperties Then
                ' Reached when any of the fifteen flags is True. For example, an old task whose
                ' only setting is a check-in comment still gets a full template under the task
                ' name.
                mappingtemplate = MappingSettings.CreateInstance(taskname, False)


                ''Set all the metadata values in newmapping object 
                ' MetaData tab

                mappingtemplate.MetadataSettings.ImportFileCreatedDate = oldsettings.Metadata.ImportFileCreatedDate
                ' Every metadata field is copied, whichever flag caused the template to be
                ' created. Options that were switched off keep their stored values in the
                ' template.
                mappingtemplate.MetadataSettings.FileCreatedDateOptions = oldsettings.Metadata.FileCreatedDateOptions
                mappingtemplate.MetadataSettings.FileCreatedDate = oldsettings.Metadata.FileCreatedDate

                mappingtemplate.MetadataSettings.ImportFolderCreatedDate = oldsettings.Metadata.ImportFolderCreatedDate
                mappingtemplate.MetadataSettings.FolderCreatedDateOptions = oldsettings.Metadata.FolderCreatedDateOptions
                mappingtemplate.MetadataSettings.FolderCreatedDate = oldsettings.Metadata.FolderCreatedDate

                mappingtemplate.MetadataSettings.ImportFileModifiedDate = oldsettings.Metadata.ImportFileModifiedDate
                mappingtemplate.MetadataSettings.FileModifiedDateOptions = oldsettings.Metadata.FileModifiedDateOptions
                mappingtemplate.MetadataSettings.FileModifiedDate = oldsettings.Metadata.FileModifiedDate

                mappingtemplate.MetadataSettings.ImportFolderModifiedDate = oldsettings.Metadata.ImportFolderModifiedDate
                mappingtemplate.MetadataSettings.FolderModifiedDateOptions = oldsettings.Metadata.FolderModifiedDateOptions
                mappingtemplate.MetadataSettings.FolderModifiedDate = oldsettings.Metadata.FolderModifiedDate

                mappingtemplate.MetadataSettings.ImportFileCreatedBy = oldsettings.Metadata.ImportFileCreatedBy
                mappingtemplate.MetadataSettings.FileCreatedByOptions = oldsettings.Metadata.FileCreatedByOptions
                mappingtemplate.MetadataSettings.FileCreatedBy = oldsettings.Metadata.FileCreatedBy

                mappingtemplate.MetadataSettings.ImportFolderCreatedBy = oldsettings.Metadata.ImportFolderCreatedBy
                mappingtemplate.MetadataSettings.FolderCreatedByOptions = oldsettings.Metadata.FolderCreatedByOptions
                mappingtemplate.MetadataSettings.FolderCreatedBy = oldsettings.Metadata.FolderCreatedBy

                mappingtemplate.MetadataSettings.ImportFileModifiedBy = oldsettings.Metadata.ImportFileModifiedBy
                mappingtemplate.MetadataSettings.FileModifiedByOptions = oldsettings.Metadata.FileModifiedByOptions
                mappingtemplate.MetadataSettings.FileModifiedBy = oldsettings.Metadata.FileModifiedBy

                mappingtemplate.MetadataSettings.ImportFolderModifiedBy = oldsettings.Metadata.ImportFolderModifiedBy
                mappingtemplate.MetadataSettings.FolderModifiedByOptions = oldsettings.Metadata.FolderModifiedByOptions
                mappingtemplate.MetadataSettings.FolderModifiedBy = oldsettings.Metadata.FolderModifiedBy

                mappingtemplate.MetadataSettings.FileContentTypeOption = oldsettings.Metadata.FileContentTypeOption
                mappingtemplate.MetadataSettings.FileContentType = oldsettings.Metadata.FileContentType

                mappingtemplate.MetadataSettings.FolderContentTypeOption = oldsettings.Metadata.FolderContentTypeOption
                mappingtemplate.MetadataSettings.FolderContentType = oldsettings.Metadata.FolderContentType

                mappingtemplate.MetadataSettings.FileContentApprovalStatus = oldsettings.Metadata.FileContentApprovalStatus
                mappingtemplate.MetadataSettings.FileContentApprovalStatusColumnName = oldsettings.Metadata.FileContentApprovalStatusColumnName
                mappingtemplate.MetadataSettings.FileContentApprovalStatusComment = oldsettings.Metadata.FileContentApprovalStatusComment
                mappingtemplate.MetadataSettings.FolderContentApprovalStatus = oldsettings.Metadata.FolderContentApprovalStatus
                mappingtemplate.MetadataSettings.FolderContentApprovalStatusColumnName = oldsettings.Metadata.FolderContentApprovalStatusColumnName
                mappingtemplate.MetadataSettings.FolderContentApprovalStatusComment = oldsettings.Metadata.FolderContentApprovalStatusComment

                ' The check-in option is set only when there is comment text. Otherwise the
                ' template keeps whatever value CreateInstance gave it.
                If file_checkincomments = True Then
                    mappingtemplate.MetadataSettings.CheckInCommentOption = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.IncludeMetadataCheckInComments
                    mappingtemplate.MetadataSettings.CheckInComments = oldsettings.FileOptions.CheckInComments
                End If


                ''Column Mapping Tab
                ''Add Basic Information
                ''Add Column mapping
                Dim FilePropertiesDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ' Keys are property or column names. Dictionary.Add throws on a duplicate key, and
                ' that exception lands in the Catch below. So a name selected twice cancels the
                ' whole template and the method returns False.
                Dim ColumnPropertiesDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)

                If fileproperties Then
                    For Each fileproper As String In oldsettings.Metadata.FileProperties.SelectedProperties
                        FilePropertiesDictionary.Add(fileproper, FILE_PROPERTY)
                    Next
                End If

                If columnmapping Then
                    ' Columns are matched against file properties using the ProperCase form of the
                    ' column name, with the default case-sensitive comparison. With
                    ' OverrideFileSystemProperties, a matching file property is removed and the
                    ' column is kept. Without it, the column is dropped. For example, column
                    ' "title" against file property "Title": override gives column "title" only,
                    ' while no override gives file property "Title" only.
                    For Each coumncoll As String In oldsettings.Metadata.Columns.SelectedColumns
                        If (oldsettings.Metadata.OverrideFileSystemProperties) Then

                            ' The check and the removal use the ProperCase form, but the column is
                            ' added under its original spelling. A file property stored as "TITLE"
                            ' does not match the column "title", so both are kept.
                            If (FilePropertiesDictionary.ContainsKey(StrConv(coumncoll, VbStrConv.ProperCase))) Then
                                FilePropertiesDictionary.Remove(StrConv(coumncoll, VbStrConv.ProperCase))
                                ColumnPropertiesDictionary.Add(coumncoll, COL_PROPERTY)
                            Else
                                ColumnPropertiesDictionary.Add(coumncoll, COL_PROPERTY)
                            End If
                        ElseIf (FilePropertiesDictionary.ContainsKey(StrConv(coumncoll, VbStrConv.ProperCase)) = False) Then
                            ColumnPropertiesDictionary.Add(coumncoll, COL_PROPERTY)

                        End If
                    Next
                End If

                ' All file-property entries go in before any column entry. Each uses its name as
                ' both source and target and starts as not mapped.
                For Each fceditem In FilePropertiesDictionary.Keys
                    mappingtemplate.ColumnMapping.Columns.Add(New Controls.MappingColumns(fceditem, FILE_PROPERTY, fceditem, COL_MAPPINGCOLUMN_NOT_MAPPED))
                Next
                For Each columitem In ColumnPropertiesDictionary.Keys
                    mappingtemplate.ColumnMapping.Columns.Add(New Controls.MappingColumns(columitem, COL_PROPERTY, columitem, COL_MAPPINGCOLUMN_NOT_MAPPED))
                Next

                ''Save the mapping template
                mappingtemplate.Save()
                ' True tells the caller a template now exists under this task name.
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)
            Return False
        End Try
    End Function


    'Private Function to read the old task settings and migrate to the new version
    Private Function UpgradeTask_UpdateOption(
        ByVal sourcetaskname As String,
        ByVal taskname As String,
        ByVal tasktype As String,
        ByVal settings As Dockit.AllList.Updating.Model.OldTaskSettings,
        ByVal templateAvailable As Boolean) As Boolean
        ' Builds a new update TaskSettings under the new name and type, links it to the old task
        ' and picks the mapping option from templateAvailable. Only two metadata options are
        ' carried across. Any exception is logged and gives False, with nothing saved unless Save
        ' itself had already succeeded.
        Try
            Dim newUpdatetask As Pelvera.Dockit.AllList.Updating.Model.TaskSettings
            newUpdatetask = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(taskname, tasktype)
            newUpdatetask.TaskName = taskname
            newUpdatetask.TaskType = tasktype
            newUpdatetask.SourceTaskName = SOURCE_TASK_NAME & sourcetaskname
            If templateAvailable = True Then
                newUpdatetask.Lookup.MappingOption = Dockit.AllList.Updating.Model.MappingOptions.UseMappingTemplate
                newUpdatetask.Lookup.TemplateName = taskname
            Else
                newUpdatetask.Lookup.MappingOption = Dockit.AllList.Updating.Model.MappingOptions.UpdateWithoutMapping
            End If
            ' The old metadata option is copied only when it is SetMetadataValueAsBlank or
            ' DoNotSetMetadataValues. Any other old value leaves the new object's option as
            ' CreateInstance set it.
            If settings.Lookup.MetadataOption = Dockit.AllList.Updating.Model.MetadataOptions.SetMetadataValueAsBlank Or settings.Lookup.MetadataOption = Dockit.AllList.Updating.Model.MetadataOptions.DoNotSetMetadataValues Then
                newUpdatetask.Lookup.MetadataOption = settings.Lookup.MetadataOption
            End If
            newUpdatetask.Save(False)
            Return True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)
            Return False
        End Try

    End Function

    'Private Function to create mapping template
    Private Function createMappingtemplate_UpdateOption(ByVal taskname As String, ByVal oldsettings As Dockit.AllList.Updating.Model.OldTaskSettings) As Boolean
        ' Same flag test and template build as the import version. The differences: the approval
        ' status is compared against MetadataContentApprovalStatusOptions, the columns come from
        ' Lookup instead of selected metadata columns, and there is no file-property flag. That
        ' leaves fourteen flags.
        Try
            Dim mappingtemplate As Pelvera.DMS.Controls.MappingSettings
            Dim file_createdDate As Boolean = oldsettings.Metadata.ImportFileCreatedDate
            Dim folder_createdDate As Boolean = oldsettings.Metadata.ImportFolderCreatedDate

            Dim file_modifiedDate As Boolean = oldsettings.Metadata.ImportFileModifiedDate
            Dim folder_modifiedDate As Boolean = oldsettings.Metadata.ImportFolderModifiedDate

            Dim file_createdBy As Boolean = oldsettings.Metadata.ImportFileCreatedBy
            Dim folder_createdBy As Boolean = oldsettings.Metadata.ImportFolderCreatedBy

            Dim file_modifiedBy As Boolean = oldsettings.Metadata.ImportFileModifiedBy
            Dim folder_modifiedBy As Boolean = oldsettings.Metadata.ImportFolderModifiedBy

            ''Content type
            Dim file_contentType As Boolean = Not (String.IsNullOrEmpty(oldsettings.Metadata.FileContentType))
            Dim folder_contentType As Boolean = Not (String.IsNullOrEmpty(oldsettings.Metadata.FolderContentType))

            ''File And folder approval status
            Dim file_contentApproval As Boolean = oldsettings.Metadata.FileContentApprovalStatus <> MetadataContentApprovalStatusOptions.DoNothing
            Dim folder_contentApproval As Boolean = oldsettings.Metadata.FolderContentApprovalStatus <> MetadataContentApprovalStatusOptions.DoNothing

            Dim file_checkincomments As Boolean = Not (String.IsNullOrEmpty(oldsettings.FileOptions.CheckInComments))
            ' Needs at least one lookup column and a lookup metadata option other than
            ' DoNotSetMetadataValues.
            Dim columnmapping As Boolean = oldsettings.Lookup.Columns.Count > 0 And oldsettings.Lookup.MetadataOption <> Dockit.AllList.Updating.Model.MetadataOptions.DoNotSetMetadataValues
            ''Create new mapping object
            If file_createdDate = True Or folder_createdDate = True Or
                file_modifiedDate = True Or folder_modifiedDate = True Or
                file_createdBy = True Or folder_createdBy = True Or
                file_modifiedBy = True Or folder_modifiedBy = True Or
                file_contentType = True Or folder_contentType = True Or
                file_contentApproval = True Or folder_contentApproval = True Or
                file_checkincomments = True Or columnmapping = True Then
                mappingtemplate = MappingSettings.CreateInstance(taskname, False)


                ''Set all the metadata values in newmapping object 
                ' MetaData tab

                mappingtemplate.MetadataSettings.ImportFileCreatedDate = oldsettings.Metadata.ImportFileCreatedDate
                mappingtemplate.MetadataSettings.FileCreatedDateOptions = oldsettings.Metadata.FileCreatedDateOptions
                mappingtemplate.MetadataSettings.FileCreatedDate = oldsettings.Metadata.FileCreatedDate

                mappingtemplate.MetadataSettings.ImportFolderCreatedDate = oldsettings.Metadata.ImportFolderCreatedDate
                mappingtemplate.MetadataSettings.FolderCreatedDateOptions = oldsettings.Metadata.FolderCreatedDateOptions
                mappingtemplate.MetadataSettings.FolderCreatedDate = oldsettings.Metadata.FolderCreatedDate

                mappingtemplate.MetadataSettings.ImportFileModifiedDate = oldsettings.Metadata.ImportFileModifiedDate
                mappingtemplate.MetadataSettings.FileModifiedDateOptions = oldsettings.Metadata.FileModifiedDateOptions
                mappingtemplate.MetadataSettings.FileModifiedDate = oldsettings.Metadata.FileModifiedDate

                mappingtemplate.MetadataSettings.ImportFolderModifiedDate = oldsettings.Metadata.ImportFolderModifiedDate
                mappingtemplate.MetadataSettings.FolderModifiedDateOptions = oldsettings.Metadata.FolderModifiedDateOptions
                mappingtemplate.MetadataSettings.FolderModifiedDate = oldsettings.Metadata.FolderModifiedDate

                mappingtemplate.MetadataSettings.ImportFileCreatedBy = oldsettings.Metadata.ImportFileCreatedBy
                mappingtemplate.MetadataSettings.FileCreatedByOptions = oldsettings.Metadata.FileCreatedByOptions
                mappingtemplate.MetadataSettings.FileCreatedBy = oldsettings.Metadata.FileCreatedBy

                mappingtemplate.MetadataSettings.ImportFolderCreatedBy = oldsettings.Metadata.ImportFolderCreatedBy
                mappingtemplate.MetadataSettings.FolderCreatedByOptions = oldsettings.Metadata.FolderCreatedByOptions
                mappingtemplate.MetadataSettings.FolderCreatedBy = oldsettings.Metadata.FolderCreatedBy

                mappingtemplate.MetadataSettings.ImportFileModifiedBy = oldsettings.Metadata.ImportFileModifiedBy
                mappingtemplate.MetadataSettings.FileModifiedByOptions = oldsettings.Metadata.FileModifiedByOptions
                mappingtemplate.MetadataSettings.FileModifiedBy = oldsettings.Metadata.FileModifiedBy

                mappingtemplate.MetadataSettings.ImportFolderModifiedBy = oldsettings.Metadata.ImportFolderModifiedBy
                mappingtemplate.MetadataSettings.FolderModifiedByOptions = oldsettings.Metadata.FolderModifiedByOptions
                mappingtemplate.MetadataSettings.FolderModifiedBy = oldsettings.Metadata.FolderModifiedBy

                mappingtemplate.MetadataSettings.FileContentTypeOption = oldsettings.Metadata.FileContentTypeOption
                mappingtemplate.MetadataSettings.FileContentType = oldsettings.Metadata.FileContentType

                mappingtemplate.MetadataSettings.FolderContentTypeOption = oldsettings.Metadata.FolderContentTypeOption
                mappingtemplate.MetadataSettings.FolderContentType = oldsettings.Metadata.FolderContentType

                mappingtemplate.MetadataSettings.FileContentApprovalStatus = oldsettings.Metadata.FileContentApprovalStatus
                mappingtemplate.MetadataSettings.FileContentApprovalStatusColumnName = oldsettings.Metadata.FileContentApprovalStatusColumnName
                mappingtemplate.MetadataSettings.FileContentApprovalStatusComment = oldsettings.Metadata.FileContentApprovalStatusComment
                mappingtemplate.MetadataSettings.FolderContentApprovalStatus = oldsettings.Metadata.FolderContentApprovalStatus
                mappingtemplate.MetadataSettings.FolderContentApprovalStatusColumnName = oldsettings.Metadata.FolderContentApprovalStatusColumnName
                mappingtemplate.MetadataSettings.FolderContentApprovalStatusComment = oldsettings.Metadata.FolderContentApprovalStatusComment

                If file_checkincomments = True Then
                    mappingtemplate.MetadataSettings.CheckInCommentOption = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.IncludeMetadataCheckInComments
                    mappingtemplate.MetadataSettings.CheckInComments = oldsettings.FileOptions.CheckInComments
                End If


                ''Column Mapping Tab
                ''Add Basic Information
                ''Add Column mapping
                Dim ColumnPropertiesDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)

                If columnmapping Then
                    For Each coumncoll As String In oldsettings.Lookup.Columns
                        ColumnPropertiesDictionary.Add(coumncoll, COL_PROPERTY)

                    Next
                End If


                ' Each column uses its name as both source and target and starts as not mapped.
                For Each columitem In ColumnPropertiesDictionary.Keys
                    mappingtemplate.ColumnMapping.Columns.Add(New Controls.MappingColumns(columitem, COL_PROPERTY, columitem, COL_MAPPINGCOLUMN_NOT_MAPPED))
                Next

                ''Save the mapping template
                mappingtemplate.Save()
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upgrade task naming pattern. Here we upgrade incrementally. This function should be called only once.
    ''' </summary>
    ''' <param name="taskConfigFolder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpgradeTaskNamingRule(ByVal taskConfigFolder As String) As Boolean Implements DMS.ITaskUpgrader.UpgradeTaskNamingRule
        ' If the taskConfigFolder is different from default path then we have a chance to upgrade
        Dim currentMappingProfile As CharacterMapping = New CharacterMapping(False)
        ' Holds the profiles read from the old config folder. It is only created in the branch
        ' where both the old and the current character mapping files exist.
        Dim newMappingProfiles As CharacterMappingToUpgrade
        Try
            ' Nothing is merged when the old folder is missing or is the current config folder,
            ' ignoring case. Both cases only write the already-upgraded log entry.
            If (Directory.Exists(taskConfigFolder) And String.Equals(taskConfigFolder, TaskManager.ConfigFolderPath, StringComparison.InvariantCultureIgnoreCase) = False) Then
                If (File.Exists(Path.Combine(taskConfigFolder, CHARACTER_MAPPING_FILENAME))) Then
                    ' When the current config folder is missing, it is created and the old mapping
                    ' file is copied in whole.
                    If Directory.Exists(TaskManager.ConfigFolderPath) = False Then
                        Directory.CreateDirectory(TaskManager.ConfigFolderPath)
                        File.Copy(Path.Combine(taskConfigFolder, CHARACTER_MAPPING_FILENAME), Path.Combine(TaskManager.ConfigFolderPath, CHARACTER_MAPPING_FILENAME), True)
                    ElseIf (File.Exists(Path.Combine(TaskManager.ConfigFolderPath, CHARACTER_MAPPING_FILENAME)) = False) Then
                        File.Copy(Path.Combine(taskConfigFolder, CHARACTER_MAPPING_FILENAME), Path.Combine(TaskManager.ConfigFolderPath, CHARACTER_MAPPING_FILENAME), True)
                    Else
                        ' Both files exist, so the profiles are merged by name. For example, old
                        ' profiles A and B with current profiles B and C: A is added with all its
                        ' pairs, and B keeps its current pairs even if the old B differs.
                        newMappingProfiles = New CharacterMappingToUpgrade(taskConfigFolder)
                        Dim newMappingProfilesNames As ReadOnlyCollection(Of String) = newMappingProfiles.Profiles()
                        Dim currentMappingProfilesNames As ReadOnlyCollection(Of String) = currentMappingProfile.Profiles()

                        For Each newMappingProfilesName As String In newMappingProfilesNames
                            If currentMappingProfilesNames.Contains(newMappingProfilesName) = False Then
                                currentMappingProfile.Add(newMappingProfilesName)
                                For Each newMappingPairRow As DataRow In newMappingProfiles.Mappings(newMappingProfilesName)
                                    ' Columns 0 and 1 of each old mapping row become the two
                                    ' characters of a pair under the new profile.
                                    currentMappingProfile.Add(newMappingProfilesName, newMappingPairRow(0).ToString, newMappingPairRow(1).ToString)
                                Next
                                ' Saved after each added profile. If a later profile fails, the
                                ' profiles added before it are already on disk.
                                currentMappingProfile.Save(False)
                            End If
                        Next
                    End If
                Else
                    ' The old folder exists but has no mapping file. The issue is logged and
                    ' nothing is copied.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, UPGRADING_TASK_CONFIG_RULE, UPGRADING_TASK_CONFIG_RULE_ISSUE)
                End If
            Else ' The task config folder is already at a fresh location. So we have no need to upgrade anything but log things
                'Upgrading Task Configuration Info from old version to new version... 
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, UPGRADING_TASK_CONFIG_RULE, UPGRADING_TASK_CONFIG_RULE_ALREADY_UPGRADED)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, UPGRADING_TASK_CONFIG_RULE, ex.Message)
        End Try
        ' Returns True on every path that reaches here, including after logging an exception.
        Return True

    End Function

    Public Function UpgradeLatestVersionTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String, ByVal sourcetasksPath As String) As Boolean Implements DMS.ITaskUpgrader.UpgradeLatestVersionTask

        ''Check its a Import Task or Update Task
        Dim tasktype As String = String.Empty

        ' For tasks whose settings are already in the current format. It copies the task files,
        ' removes the old scheduled task, renames the saved update settings where the type calls
        ' for it, and then copies all mapping templates. Errors while reading settings are logged
        ' and swallowed, so only copying, schedule and template errors affect the report row.
        Try

            ''Source task name
            Dim source_engine_taskname As String = destinationTaskName

            ''Source TaskSettingsFolder
            Dim sourcetaskSettingsFolder = sourcetasksettingspath & CHR_BACKSLASH & sourceTaskName

            ''If the task type is Import or Update use below code.
            ''Step 1 :  Create folder and and copy.

            ''create folder in the DockitEngine folder with the task name
            Dim currenttaskFolderPath As String = TaskManager.TasksFolderPath & CHR_BACKSLASH & destinationTaskName

            ''Create Templates folder under the Config Folder
            Dim sourceTaskSettingsConfigFolder As String = sourcetasksPath & TEMPLATES
            ' The template source is sourcetasksPath with TEMPLATES appended directly, with no
            ' separator added. The target is the current config folder itself.
            Dim currentTaskSettingsConfigFolder As String = TaskManager.ConfigFolderPath

            ' Copying is skipped when the source task folder is the destination task folder,
            ' and only top-level files are copied.
            If Directory.Exists(sourcetaskSettingsFolder) And String.Equals(sourcetaskSettingsFolder, currenttaskFolderPath, StringComparison.InvariantCultureIgnoreCase) = False Then
                Dim currentfolder = currenttaskFolderPath
                If (Not Directory.Exists(currentfolder)) Then
                    Directory.CreateDirectory(currentfolder)
                End If

                ' Only the top-level files of the source task folder are copied, and existing
                ' files with the same name are overwritten.
                For Each tsksetfile In Directory.GetFiles(sourcetaskSettingsFolder)
                    Dim fxx As FileInfo = New FileInfo(tsksetfile)
                    File.Copy(fxx.FullName, currentfolder & CHR_BACKSLASH & fxx.Name, True)
                    fxx = Nothing
                Next
            End If

            ''Delete Old task
            If ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And ScheduleTaskSettings.IsTaskRunning(sourceTaskName) = False Then
                ScheduleTaskSettings.DeleteTask(sourceTaskName)
            End If

            ' The check looks at the copied destination folder, but the import settings just below
            ' are read from the source folder. The update settings are read from the destination
            ' folder.
            If File.Exists(currenttaskFolderPath & TASKSETTINGS_XML_FILE) Then

                ''Settings File exists. read the file and get the the details and store in the TaskSettings XML file.
                tasktype = TASKTYPE_IMPORT

                Dim oldtasksettings As Pelvera.Dockit.Importing.Model.TaskSettings = Nothing

                Try

                    ''old taskType Import.
                    oldtasksettings = New Pelvera.Dockit.Importing.Model.TaskSettings(source_engine_taskname, tasktype, sourcetaskSettingsFolder)

                    ' Uses the stored type, or TASKTYPE_IMPORT when the stored type is Nothing or
                    ' empty. For example, a stored "" gives TASKTYPE_IMPORT and the update branch
                    ' below. String.IsNullOrEmpty also covers Nothing, so this is the case
                    ' whichever way And is evaluated.
                    tasktype = CStr(IIf(oldtasksettings.TaskType IsNot Nothing And String.IsNullOrEmpty(oldtasksettings.TaskType) = False, oldtasksettings.TaskType, TASKTYPE_IMPORT))

                    ' Only this type is loaded again as update settings from the destination
                    ' folder, renamed to the destination task and saved. Any other type leaves the
                    ' copied files untouched.
                    If tasktype = TASKTYPE_IMPORT Then
                        ''Update Task
                        'Create Update Taskfile
                        Try
                            Dim oldtasksettingsupdate As Pelvera.Dockit.AllList.Updating.Model.TaskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(source_engine_taskname, tasktype, currenttaskFolderPath)

                            tasktype = ((oldtasksettingsupdate.TaskType))
                            oldtasksettingsupdate.TaskName = destinationTaskName
                            oldtasksettingsupdate.Save(False)
                        Catch ex As Exception
                            ' Errors here are logged and not rethrown, unlike in UpgradeTask. The
                            ' method goes on to copy templates and may still report success.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_TASK_UPGRADER_TITLE, Constants.LOG_DMS_TASK_UPGRADER_READ_LATEST_SETTINGS_EXCEPTION_MESSAGE, source_engine_taskname, ex.Message)
                        End Try

                    End If

                Catch ex As Exception
                    ' Load errors are also swallowed here. tasktype keeps whichever value it held
                    ' when the error happened.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_TASK_UPGRADER_TITLE, Constants.LOG_DMS_TASK_UPGRADER_READ_LATEST_SETTINGS_EXCEPTION_MESSAGE, source_engine_taskname, ex.Message)
                End Try
            End If

            ' Upgrade all the mapping templates
            If UpgradeTemplates(sourceTaskSettingsConfigFolder, currentTaskSettingsConfigFolder) Then

                _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_SUCCESS, Constants.DMS_ACTIVITY_ERRORS_STATUS_MESSAGE})
            Else
                _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_FAILURE, String.Empty})
            End If

        Catch ex As Exception
            ' Reached only by errors outside the inner handlers, such as file copying or schedule
            ' deletion. The row carries the exception message.
            _activityErrorsTable.Rows.Add(New String() {sourceTaskName, tasktype, destinationTaskName, destinationTaskName, Constants.DMS_ACTIVITY_ERRORS_STATUS_FAILURE, ex.Message})
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LOG_DMS_ACTIVITY_TITLE, Constants.LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)

        End Try

        ' Returns True on every path. The row in ReportTable is the only outcome.
        Return True
    End Function

    ''' <summary>
    ''' Upgrade all templates for task from current version to latest version  
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpgradeTemplates(ByVal sourceConfigFolderPath As String, ByVal targetConfigFolderPath As String) As Boolean
        ' Copies a three-level tree: config folder, then application folders, then task folders,
        ' then files. Target folders are created as needed and files of the same name are
        ' overwritten. Only files at the third level are copied. For example, source\A\T\f.xml
        ' goes to target\A\T\f.xml, while source\A\g.xml and anything under source\A\T\sub are
        ' skipped.
        Try
            ' A missing source folder is not an error. Nothing is copied and the method returns
            ' True.
            If (Directory.Exists(sourceConfigFolderPath)) Then
                If (Not Directory.Exists(targetConfigFolderPath)) Then
                    Directory.CreateDirectory(targetConfigFolderPath)
                End If
                ' Need to zoom into config folder
                For Each subConfigFolder As String In Directory.GetDirectories(sourceConfigFolderPath)
                    Dim sourceAppNameFolder = New DirectoryInfo(subConfigFolder)
                    Dim targetAppNameFolder As String = Path.Combine(targetConfigFolderPath, sourceAppNameFolder.Name)
                    If Not Directory.Exists(targetAppNameFolder) Then
                        Directory.CreateDirectory(targetAppNameFolder)
                    End If
                    ' Need to zoom into app name folder
                    For Each subTaskNameFolder As String In Directory.GetDirectories(sourceAppNameFolder.FullName)
                        Dim sourceTaskNameFolder As DirectoryInfo = New DirectoryInfo(subTaskNameFolder)
                        Dim targetTaskNameFolder As String = Path.Combine(targetAppNameFolder, sourceTaskNameFolder.Name)
                        If Not Directory.Exists(targetTaskNameFolder) Then
                            Directory.CreateDirectory(targetTaskNameFolder)
                        End If
                        ' Need copy all templates and metadata settings files
                        For Each FileToBeCopied As String In Directory.GetFiles(sourceTaskNameFolder.FullName)
                            Dim fxx As FileInfo = New FileInfo(FileToBeCopied)
                            ' The target file path is built with CHR_BACKSLASH, while the folder
                            ' paths above use Path.Combine.
                            File.Copy(fxx.FullName, targetTaskNameFolder & CHR_BACKSLASH & fxx.Name, True)
                            fxx = Nothing
                        Next
                    Next
                Next
            End If
            ' True means every folder was walked without an exception, including the case where
            ' there was nothing to copy.
            Return True
        Catch ex As Exception
            ' The error is logged, and files copied before the error stay in the target
            ' folder.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_DMS_ACTIVITY_TITLE, LOG_DMS_ACTIVITY_TASK_UPGRADER_READ_SETTINGS_EXCEPTION_MESSAGE, ex.Message)
            Return False
        End Try
    End Function

End Class
End Namespace
