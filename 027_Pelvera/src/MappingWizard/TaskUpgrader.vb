' Migrates saved import tasks from an older settings layout into the current base folder, writing
' new mapping and task settings and logging failures through ErrorLog. UpgradeTask copies one
' task's files into AppPaths.BasePath and deletes its scheduled job when idle. It then reads the
' settings as LegacyTaskSettings, or as OldTaskSettings when no mapping is recognised, and runs
' the matching mapping step before the matching Upgradetotask overload, so the mapping result can
' set the new task's mapping option. UpgradeLatestVersionTask handles tasks already in the current
' format and mirrors the configuration tree through CopyFolderTree. UpgradeTaskNamingRule merges
' task name entries into CharacterMapper, and both task upgrade methods append one row per task to
' ReportTable, which callers must assign first.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports Contracts
Imports App2
Imports TaskWizard

Namespace MappingWizard
	''' <summary>
	''' Keeps no state besides ReportTable, so each public method can be called on its own. Failures
	''' inside their Try blocks go to ErrorLog and ReportTable instead of being thrown. UpgradeTask,
	''' UpgradeTaskNamingRule and UpgradeLatestVersionTask return True whatever happens; only
	''' CopyFolderTree returns False on failure.
	''' </summary>
	Public Class TaskUpgrader : Inherits TaskUpgradeBase

		''' <summary>
		''' Receives one row per task from UpgradeTask and UpgradeLatestVersionTask, written through
		''' the auto-property backing field _ReportTable with six values: source task name, mapping
		''' name, destination name twice, status text and details. The class never creates the
		''' table, so it must be assigned with matching columns before either method runs. If it is
		''' Nothing, the Rows.Add in the method's Catch throws as well and that exception leaves the
		''' method.
		''' </summary>
		Public Property ReportTable As DataTable

#Region "Methods"
		''' <summary>
		''' Upgrade the Mapping  and Task files.
		''' </summary>
		''' <param name="sourceTaskName">Source task name</param>
		''' <param name="destinationTaskName">Destination task name</param>
		''' <param name="sourcetasksettingspath">Source task setting path</param>
		Public Function UpgradeTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String) As Boolean
			' Stays False unless a mapping step runs and saves a mapping file, so it is False when
			' the settings file is absent or the TasksNotFound branch is taken. When it is passed
			' to Upgradetotask, False selects DoNotApplyMapping.
			Dim isTaskValid As Boolean
			' Starts empty so the report row written by the outer Catch always has a mapping
			' value, even when the failure comes before any settings are read; later it holds
			' whatever stage the method reached.
			Dim mappingName As String = ""
			Try
				Dim destinationTaskFolder As String
				Dim sourceTaskFolderName As String
				Dim destinationTaskFolderName As String
				' Only the bare task name, not a path; the settings loaders and MappingSettings
				' take it as the task identity.
				destinationTaskFolderName = destinationTaskName
				' Full path of the old task folder, joined with ResourceStrings.PathSeparator. The
				' settings file is found by appending TaskSettingsFileSuffix to this same string:
				' for settings path P and task Daily the folder is P, the separator, then Daily,
				' and the file checked below is that whole string followed by the suffix.
				sourceTaskFolderName = sourcetasksettingspath & ResourceStrings.PathSeparator() & sourceTaskName
				' The destination is always under AppPaths.BasePath with the destination name,
				' wherever the source lives.
				destinationTaskFolder = AppPaths.BasePath() & ResourceStrings.PathSeparator() & destinationTaskName

				'copy Task files from Base folder to version folder
				If Directory.Exists(sourceTaskFolderName) And Not String.Equals(sourcetasksettingspath, AppPaths.BasePath(), StringComparison.InvariantCultureIgnoreCase) Then
					If Not Directory.Exists(destinationTaskFolder) Then
						Directory.CreateDirectory(destinationTaskFolder)
					End If
					' Only files directly inside the task folder are copied, not its subfolders,
					' and same-named destination files are overwritten because of the True
					' argument.
					For Each taskFile As String In Directory.GetFiles(sourceTaskFolderName)
						Dim sourcetaskFile As New FileInfo(taskFile)
						File.Copy(sourcetaskFile.FullName, destinationTaskFolder & ResourceStrings.PathSeparator() & sourcetaskFile.Name, True)
						sourcetaskFile = Nothing
					Next
				End If
				' The scheduled job is deleted only when it exists and is not running; a running
				' job is kept and the upgrade goes on anyway. The And does not short-circuit, so
				' IsTaskRunning is called even for a missing job.
				If ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And Not ScheduleTaskSettings.IsTaskRunning(sourceTaskName) Then
					ScheduleTaskSettings.DeleteTask(sourceTaskName)
				End If
				' Without a settings file nothing is converted, isTaskValid stays False and
				' mappingName stays empty, yet the method still writes a success row below.
				If File.Exists(sourceTaskFolderName & ResourceStrings.TaskSettingsFileSuffix()) Then
					' MappingNotFound serves as a sentinel: it is handed to the loader and
					' compared afterwards to learn whether a mapping name was found.
					mappingName = ResourceStrings.MappingNotFound()
					Dim legacySettings As LegacyTaskSettings = Nothing
					Try
						' Reads the old settings from the source folder while naming the result
						' after the destination task.
						legacySettings = New LegacyTaskSettings(destinationTaskFolderName, mappingName, sourceTaskFolderName)
						' A task already marked as migrated gets BackupSettingsPrefix in front of
						' its MigratedFrom; otherwise MigratedFrom is used as is. If it still
						' equals the MappingNotFound sentinel, the LegacyTaskSettings read found
						' no mapping and the OldTaskSettings reader is tried instead.
						If DirectCast(legacySettings, ITaskSettings).IsMigrated Then
							mappingName = ResourceStrings.BackupSettingsPrefix() & DirectCast(legacySettings, ITaskSettings).MigratedFrom
						Else
							mappingName = DirectCast(legacySettings, ITaskSettings).MigratedFrom
						End If
						If mappingName = ResourceStrings.MappingNotFound() Then
							Dim oldSettings As OldTaskSettings = Nothing
							Try
								' Loaded with the same sentinel and source folder; its
								' MigratedFrom then chooses between the TasksNotFound path and a
								' full upgrade.
								oldSettings = OldTaskSettings.LoadFrom(destinationTaskFolderName, mappingName, sourceTaskFolderName)
								mappingName = DirectCast(oldSettings, TaskBase).MigratedFrom
								' For TasksNotFound the old settings are only stamped with the new
								' base name, the prefixed source name and a base date, then saved
								' back. No mapping file or new task settings are produced, and
								' isTaskValid stays False.
								If mappingName = ResourceStrings.TasksNotFound() Then
									DirectCast(oldSettings, TaskBase).BaseTaskName = destinationTaskName
									' Writes the TasksNotFound value itself back as MigratedFrom,
									' since mappingName equals it here.
									DirectCast(oldSettings, TaskBase).MigratedFrom = mappingName
									' With source task Daily the stored source name is
									' VersionPrefix followed directly by Daily, with no separator
									' added.
									DirectCast(oldSettings, TaskBase).SourceTaskName = ResourceStrings.VersionPrefix() & sourceTaskName
									DirectCast(oldSettings, TaskBase).SetBaseDate(destinationTaskName)
									oldSettings.Save()

								Else
									' The mapping step must run first because its result is passed
									' to Upgradetotask, which uses it to choose
									' MigratedFromMapping with the destination name as template,
									' or DoNotApplyMapping. The Boolean returned by Upgradetotask
									' is discarded.
									isTaskValid = UpgradeVersion6Task(destinationTaskName, oldSettings)
									Upgradetotask(sourceTaskName, destinationTaskName, mappingName, oldSettings, isTaskValid)
								End If
							Catch ex As Exception
								' Conversion errors are logged and rethrown, so the task is
								' reported as failed.
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ConversionErrorCategory(), ResourceStrings.MappingConversionFailed(), destinationTaskFolderName, ex.Message)
								Throw
							Finally
								' Only drops the local reference; nothing already saved is undone.
								oldSettings = Nothing
							End Try
						Else
							' Same order as the OldTaskSettings path: the mapping step first, then
							' the LegacyTaskSettings overload of Upgradetotask, whose result is
							' also discarded.
							isTaskValid = UpgradeMapping(destinationTaskFolderName, legacySettings)
							Upgradetotask(sourceTaskName, destinationTaskName, mappingName, legacySettings, isTaskValid)
						End If
					Catch ex As Exception
						' A failure rethrown from the OldTaskSettings block is logged here a
						' second time, then rethrown to the method's outer Catch. One conversion
						' failure therefore yields two ConversionErrorCategory entries and one
						' UpgradationErrorCategory entry.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ConversionErrorCategory(), ResourceStrings.MappingConversionFailed(), destinationTaskFolderName, ex.Message)
						Throw
					End Try
				End If
				' Conversion failures are rethrown, so UpgradationFailed is written by the outer
				' handler.
				If isTaskValid Then
					' Both branches add the same success row, so isTaskValid changes only what was
					' saved, not the report text.
					_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationSuccessfullyCompleted(), ResourceStrings.UpgradationCompletedDetails())
				Else
					_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationSuccessfullyCompleted(), ResourceStrings.UpgradationCompletedDetails())
				End If
			Catch ex As Exception
				' mappingName holds whatever stage was reached: empty, the MappingNotFound
				' sentinel, or a found name.
				_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationFailed(), ex.Message)
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
			Finally
			End Try
			' Always True; the outcome is visible only through ReportTable and the error log.
			Return True
		End Function

		''' <summary>
		''' Upgrade the Mapping file from old task settings.
		''' </summary>
		''' <param name="destinationTaskName">Destination Task Name</param>
		''' <param name="mappingTaskSettings">Mapping Task Settings</param>
		''' <returns>True or False</returns>
		Private Function UpgradeVersion6Task(ByVal destinationTaskName As String, ByVal mappingTaskSettings As OldTaskSettings) As Boolean
			' Converts OldTaskSettings metadata into a mapping file named after the destination
			' task. Fourteen flags test whether any metadata, check-in comment or column mapping
			' was set; if none is, nothing is written and the result is False. On an exception the
			' error is logged and control falls out of the Try without a Return, so the function
			' yields False, the Boolean default.
			Try
				' These Metadata properties are assigned straight to Boolean, so each is read as
				' an on/off import flag.
				Dim isImportFileCreatedDateExists As Boolean = mappingTaskSettings.Metadata.ImportFileCreatedDate
				Dim isImportFolderCreatedDateExists As Boolean = mappingTaskSettings.Metadata.ImportFolderCreatedDate
				Dim isImportFileModifiedDateExists As Boolean = mappingTaskSettings.Metadata.ImportFileModifiedDate
				Dim isImportFolderModifiedDateExists As Boolean = mappingTaskSettings.Metadata.ImportFolderModifiedDate

				Dim isImportFileCreatedByExists As Boolean = mappingTaskSettings.Metadata.ImportFileCreatedBy
				Dim isImportFolderCreatedByExists As Boolean = mappingTaskSettings.Metadata.ImportFolderCreatedBy
				Dim isImportFileModifiedByExists As Boolean = mappingTaskSettings.Metadata.ImportFileModifiedBy
				Dim isImportFolderModifiedByExists As Boolean = mappingTaskSettings.Metadata.ImportFolderModifiedBy

				' A content type counts as set when it is neither Nothing nor empty.
				Dim isFileContentTypeExists As Boolean = Not String.IsNullOrEmpty(mappingTaskSettings.Metadata.FileContentType)
				Dim isFoldereContentTypeExists As Boolean = Not String.IsNullOrEmpty(mappingTaskSettings.Metadata.FolderContentType)

				' An approval status counts as set whenever it differs from Empty.
				Dim isFileContentApprovalStatusExists As Boolean = mappingTaskSettings.Metadata.FileContentApprovalStatus <> MetadataContentApprovalStatusOptions.Empty
				Dim isFolderContentApprovalStatusExists As Boolean = mappingTaskSettings.Metadata.FolderContentApprovalStatus <> MetadataContentApprovalStatusOptions.Empty

				Dim isCheckInCommentsExists As Boolean = Not String.IsNullOrEmpty(mappingTaskSettings.FileOptions.CheckInComments)

				' Columns count only when the lookup has at least one and metadata is applied;
				' three columns with DoNotApplyMetadata give False.
				Dim isColumnMappingExists As Boolean = mappingTaskSettings.Lookup.Columns.Count > 0 And mappingTaskSettings.Lookup.MetadataOption <> MetadataOptions.DoNotApplyMetadata

				' Any single true flag is enough; the non-short-circuit Or evaluates all of them.
				If isImportFileCreatedDateExists Or isImportFolderCreatedDateExists Or isImportFileModifiedDateExists Or isImportFolderModifiedDateExists Or isImportFileCreatedByExists Or isImportFolderCreatedByExists Or isImportFileModifiedByExists Or isImportFolderModifiedByExists Or isFileContentTypeExists Or isFoldereContentTypeExists Or isFileContentApprovalStatusExists Or isFolderContentApprovalStatusExists Or isCheckInCommentsExists Or isColumnMappingExists Then
					' Loads the mapping settings keyed by the destination task name; Upgradetotask
					' later sets the task's TemplateName to this same name.
					Dim newMappingSettings As MappingSettings = MappingSettings.LoadFrom(destinationTaskName)

					' Once any flag is set, every metadata field below is copied, including those
					' whose flags were off, so the new mapping mirrors all the old values.
					newMappingSettings.MetadataSettings.ImportFileCreatedDate = mappingTaskSettings.Metadata.ImportFileCreatedDate
					newMappingSettings.MetadataSettings.FileCreatedDateOptions = mappingTaskSettings.Metadata.FileCreatedDateOptions
					newMappingSettings.MetadataSettings.FileCreatedDate = mappingTaskSettings.Metadata.FileCreatedDate

					newMappingSettings.MetadataSettings.ImportFolderCreatedDate = mappingTaskSettings.Metadata.ImportFolderCreatedDate
					newMappingSettings.MetadataSettings.FolderCreatedDateOptions = mappingTaskSettings.Metadata.FolderCreatedDateOptions
					newMappingSettings.MetadataSettings.FolderCreatedDate = mappingTaskSettings.Metadata.FolderCreatedDate

					newMappingSettings.MetadataSettings.ImportFileModifiedDate = mappingTaskSettings.Metadata.ImportFileModifiedDate
					newMappingSettings.MetadataSettings.FileModifiedDateOptions = mappingTaskSettings.Metadata.FileModifiedDateOptions
					newMappingSettings.MetadataSettings.FileModifiedDate = mappingTaskSettings.Metadata.FileModifiedDate

					newMappingSettings.MetadataSettings.ImportFolderModifiedDate = mappingTaskSettings.Metadata.ImportFolderModifiedDate
					newMappingSettings.MetadataSettings.FolderModifiedDateOptions = mappingTaskSettings.Metadata.FolderModifiedDateOptions
					newMappingSettings.MetadataSettings.FolderModifiedDate = mappingTaskSettings.Metadata.FolderModifiedDate

					newMappingSettings.MetadataSettings.ImportFileCreatedBy = mappingTaskSettings.Metadata.ImportFileCreatedBy
					newMappingSettings.MetadataSettings.FileCreatedByOptions = mappingTaskSettings.Metadata.FileCreatedByOptions
					newMappingSettings.MetadataSettings.FileCreatedBy = mappingTaskSettings.Metadata.FileCreatedBy

					newMappingSettings.MetadataSettings.ImportFolderCreatedBy = mappingTaskSettings.Metadata.ImportFolderCreatedBy
					newMappingSettings.MetadataSettings.FolderCreatedByOptions = mappingTaskSettings.Metadata.FolderCreatedByOptions
					newMappingSettings.MetadataSettings.FolderCreatedBy = mappingTaskSettings.Metadata.FolderCreatedBy

					newMappingSettings.MetadataSettings.ImportFileModifiedBy = mappingTaskSettings.Metadata.ImportFileModifiedBy
					newMappingSettings.MetadataSettings.FileModifiedByOptions = mappingTaskSettings.Metadata.FileModifiedByOptions
					newMappingSettings.MetadataSettings.FileModifiedBy = mappingTaskSettings.Metadata.FileModifiedBy

					newMappingSettings.MetadataSettings.ImportFolderModifiedBy = mappingTaskSettings.Metadata.ImportFolderModifiedBy
					newMappingSettings.MetadataSettings.FolderModifiedByOptions = mappingTaskSettings.Metadata.FolderModifiedByOptions
					newMappingSettings.MetadataSettings.FolderModifiedBy = mappingTaskSettings.Metadata.FolderModifiedBy

					newMappingSettings.MetadataSettings.FileContentTypeOption = mappingTaskSettings.Metadata.FileContentTypeOption
					newMappingSettings.MetadataSettings.FileContentType = mappingTaskSettings.Metadata.FileContentType

					newMappingSettings.MetadataSettings.FolderContentTypeOption = mappingTaskSettings.Metadata.FolderContentTypeOption
					newMappingSettings.MetadataSettings.FolderContentType = mappingTaskSettings.Metadata.FolderContentType

					newMappingSettings.MetadataSettings.FileContentApprovalStatus = mappingTaskSettings.Metadata.FileContentApprovalStatus
					newMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName = mappingTaskSettings.Metadata.FileContentApprovalStatusColumnName
					newMappingSettings.MetadataSettings.FileContentApprovalStatusComment = mappingTaskSettings.Metadata.FileContentApprovalStatusComment
					newMappingSettings.MetadataSettings.FolderContentApprovalStatus = mappingTaskSettings.Metadata.FolderContentApprovalStatus
					newMappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName = mappingTaskSettings.Metadata.FolderContentApprovalStatusColumnName
					newMappingSettings.MetadataSettings.FolderContentApprovalStatusComment = mappingTaskSettings.Metadata.FolderContentApprovalStatusComment
					' Check-in settings change only for a non-empty comment; otherwise
					' CheckInCommentOption and CheckInComments keep what the loaded mapping
					' already had.
					If isCheckInCommentsExists Then
						newMappingSettings.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.MigratedFromMapping
						newMappingSettings.MetadataSettings.CheckInComments = mappingTaskSettings.FileOptions.CheckInComments
					End If
					' Only the keys are used later. Dictionary.Add throws on a repeated column
					' name, compared case-sensitively by the default comparer; the Catch then logs
					' it, the Save is skipped and the result is False.
					Dim columnsVersion_6 As New Dictionary(Of String, String)

					If isColumnMappingExists Then
						For Each columnName As String In mappingTaskSettings.Lookup.Columns
							columnsVersion_6.Add(columnName, ResourceStrings.Version6Text())
						Next
					End If

					For Each col As String In columnsVersion_6.Keys
						' Each column maps to itself under Version6Text and FieldDefinedInMapping,
						' appended after any columns the loaded mapping already holds.
						newMappingSettings.ColumnMapping.Columns.Add(New MappingColumns(col, ResourceStrings.Version6Text(), col, ResourceStrings.FieldDefinedInMapping()))
					Next

					' Reached only after every field and column is set, so a failure earlier in
					' the method skips this Save.
					newMappingSettings.Save()
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
			End Try
		End Function

		''' <summary>
		''' Upgrade the Mapping and Task files.
		''' </summary>
		''' <param name="sourceTaskName">Source Task Name</param>
		''' <param name="destinationTaskName">Destination Task Name</param>
		''' <param name="mappingName">Mapping Name</param>
		''' <param name="mappingTaskSettings">Mapping Task Settings</param>
		''' <returns>True or False</returns>
		Private Function Upgradetotask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal mappingName As String, ByVal mappingTaskSettings As OldTaskSettings, ByVal isMapping As Boolean) As Boolean
			' Builds new task settings from OldTaskSettings. It loads TaskSettings for the
			' destination with the mapping name, sets the identity fields and picks the mapping
			' option from isMapping. The metadata option is copied only for OverwriteMetadata or
			' DoNotApplyMetadata; any other option leaves the loaded value. Errors are logged and
			' give False.
			Try
				Dim newTaskSettings As TaskSettings = TaskSettings.LoadFrom(destinationTaskName, mappingName)
				DirectCast(newTaskSettings, TaskBase).BaseTaskName = destinationTaskName
				DirectCast(newTaskSettings, TaskBase).MigratedFrom = mappingName
				DirectCast(newTaskSettings, TaskBase).SourceTaskName = ResourceStrings.VersionPrefix() & sourceTaskName
				' isMapping is True only when the mapping step saved a file. TemplateName is then
				' set to the destination task name, which is the name that mapping was saved
				' under.
				If (isMapping) Then
					newTaskSettings.Lookup.MappingOption = MappingOptions.MigratedFromMapping
					newTaskSettings.Lookup.TemplateName = destinationTaskName
				Else
					newTaskSettings.Lookup.MappingOption = MappingOptions.DoNotApplyMapping
				End If
				If mappingTaskSettings.Lookup.MetadataOption = MetadataOptions.OverwriteMetadata Or mappingTaskSettings.Lookup.MetadataOption = MetadataOptions.DoNotApplyMetadata Then
					newTaskSettings.Lookup.MetadataOption = mappingTaskSettings.Lookup.MetadataOption
				End If
				' Saved once after all fields are set; an exception before this leaves the loaded
				' settings unsaved.
				newTaskSettings.Save()
				Return True
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
				Return False
			End Try
		End Function

		''' <summary>
		''' Upgrade the Mapping file.
		''' </summary>
		''' <param name="destinationTaskFolderName">Destination task folder name</param>
		''' <param name="legacySettings">Mapping settings</param>
		''' <returns>True or False</returns>
		Private Function UpgradeMapping(ByVal destinationTaskFolderName As String, ByVal legacySettings As LegacyTaskSettings) As Boolean
			' Converts LegacyTaskSettings metadata into a mapping file. It uses the same copy
			' rules as UpgradeVersion6Task, adds a fifteenth flag for default column mapping, and
			' merges the default and explicit column lists. Returns False when no flag is set,
			' writing nothing; an exception is logged and, with no Return reached, the function
			' yields the Boolean default False.
			Try
				Dim isImportFileCreatedDateExists As Boolean = legacySettings.MetadataSettings.ImportFileCreatedDate
				Dim isImportFolderCreatedDateExists As Boolean = legacySettings.MetadataSettings.ImportFolderCreatedDate
				Dim isImportFileModifiedDateExists As Boolean = legacySettings.MetadataSettings.ImportFileModifiedDate
				Dim isImportFolderModifiedDateExists As Boolean = legacySettings.MetadataSettings.ImportFolderModifiedDate

				Dim isImportFileCreatedByExists As Boolean = legacySettings.MetadataSettings.ImportFileCreatedBy
				Dim isImportFolderCreatedByExists As Boolean = legacySettings.MetadataSettings.ImportFolderCreatedBy
				Dim isImportFileModifiedByExists As Boolean = legacySettings.MetadataSettings.ImportFileModifiedBy
				Dim isImportFolderModifiedByExists As Boolean = legacySettings.MetadataSettings.ImportFolderModifiedBy

				Dim isFileContentTypeExists As Boolean = Not String.IsNullOrEmpty(legacySettings.MetadataSettings.FileContentType)
				Dim isFoldereContentTypeExists As Boolean = Not String.IsNullOrEmpty(legacySettings.MetadataSettings.FolderContentType)

				Dim isFileContentApprovalStatusExists As Boolean = legacySettings.MetadataSettings.FileContentApprovalStatus <> ContentApprovalStatusOptions.Empty
				Dim isFolderContentApprovalStatusExists As Boolean = legacySettings.MetadataSettings.FolderContentApprovalStatus <> ContentApprovalStatusOptions.Empty

				Dim isCheckInCommentsExists As Boolean = Not String.IsNullOrEmpty(legacySettings.FileOptions.CheckInComments)

				' Explicit columns count only when present and metadata is applied, judged with
				' the Importing model's MetadataOptions.
				Dim isColumnMappingExists As Boolean = legacySettings.MetadataSettings.ColumnMapping.Columns.Count > 0 And legacySettings.MetadataSettings.MetadataOption <> Pelvera.DocKIT.Importing.Model.MetadataOptions.DoNotApplyMetadata


				' Default columns count whenever any exist, whatever the metadata option.
				Dim isDefaultColumnMappingExists As Boolean = legacySettings.MetadataSettings.DefaultColumnMapping.Columns.Count > 0
				If isImportFileCreatedDateExists Or isImportFolderCreatedDateExists Or isImportFileModifiedDateExists Or isImportFolderModifiedDateExists Or isImportFileCreatedByExists Or isImportFolderCreatedByExists Or isImportFileModifiedByExists Or isImportFolderModifiedByExists Or isFileContentTypeExists Or isFoldereContentTypeExists Or isFileContentApprovalStatusExists Or isFolderContentApprovalStatusExists Or isCheckInCommentsExists Or isColumnMappingExists Or isDefaultColumnMappingExists Then
					Dim newMappingSettings As MappingSettings = MappingSettings.LoadFrom(destinationTaskFolderName)

					newMappingSettings.MetadataSettings.ImportFileCreatedDate = legacySettings.MetadataSettings.ImportFileCreatedDate
					newMappingSettings.MetadataSettings.FileCreatedDateOptions = legacySettings.MetadataSettings.FileCreatedDateOptions
					newMappingSettings.MetadataSettings.FileCreatedDate = legacySettings.MetadataSettings.FileCreatedDate

					newMappingSettings.MetadataSettings.ImportFolderCreatedDate = legacySettings.MetadataSettings.ImportFolderCreatedDate
					newMappingSettings.MetadataSettings.FolderCreatedDateOptions = legacySettings.MetadataSettings.FolderCreatedDateOptions
					newMappingSettings.MetadataSettings.FolderCreatedDate = legacySettings.MetadataSettings.FolderCreatedDate

					newMappingSettings.MetadataSettings.ImportFileModifiedDate = legacySettings.MetadataSettings.ImportFileModifiedDate
					newMappingSettings.MetadataSettings.FileModifiedDateOptions = legacySettings.MetadataSettings.FileModifiedDateOptions
					newMappingSettings.MetadataSettings.FileModifiedDate = legacySettings.MetadataSettings.FileModifiedDate

					newMappingSettings.MetadataSettings.ImportFolderModifiedDate = legacySettings.MetadataSettings.ImportFolderModifiedDate
					newMappingSettings.MetadataSettings.FolderModifiedDateOptions = legacySettings.MetadataSettings.FolderModifiedDateOptions
					newMappingSettings.MetadataSettings.FolderModifiedDate = legacySettings.MetadataSettings.FolderModifiedDate

					newMappingSettings.MetadataSettings.ImportFileCreatedBy = legacySettings.MetadataSettings.ImportFileCreatedBy
					newMappingSettings.MetadataSettings.FileCreatedByOptions = legacySettings.MetadataSettings.FileCreatedByOptions
					newMappingSettings.MetadataSettings.FileCreatedBy = legacySettings.MetadataSettings.FileCreatedBy

					newMappingSettings.MetadataSettings.ImportFolderCreatedBy = legacySettings.MetadataSettings.ImportFolderCreatedBy
					newMappingSettings.MetadataSettings.FolderCreatedByOptions = legacySettings.MetadataSettings.FolderCreatedByOptions
					newMappingSettings.MetadataSettings.FolderCreatedBy = legacySettings.MetadataSettings.FolderCreatedBy

					newMappingSettings.MetadataSettings.ImportFileModifiedBy = legacySettings.MetadataSettings.ImportFileModifiedBy
					newMappingSettings.MetadataSettings.FileModifiedByOptions = legacySettings.MetadataSettings.FileModifiedByOptions
					newMappingSettings.MetadataSettings.FileModifiedBy = legacySettings.MetadataSettings.FileModifiedBy

					newMappingSettings.MetadataSettings.ImportFolderModifiedBy = legacySettings.MetadataSettings.ImportFolderModifiedBy
					newMappingSettings.MetadataSettings.FolderModifiedByOptions = legacySettings.MetadataSettings.FolderModifiedByOptions
					newMappingSettings.MetadataSettings.FolderModifiedBy = legacySettings.MetadataSettings.FolderModifiedBy

					newMappingSettings.MetadataSettings.FileContentTypeOption = legacySettings.MetadataSettings.FileContentTypeOption
					newMappingSettings.MetadataSettings.FileContentType = legacySettings.MetadataSettings.FileContentType

					newMappingSettings.MetadataSettings.FolderContentTypeOption = legacySettings.MetadataSettings.FolderContentTypeOption
					newMappingSettings.MetadataSettings.FolderContentType = legacySettings.MetadataSettings.FolderContentType

					newMappingSettings.MetadataSettings.FileContentApprovalStatus = legacySettings.MetadataSettings.FileContentApprovalStatus
					newMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName = legacySettings.MetadataSettings.FileContentApprovalStatusColumnName
					newMappingSettings.MetadataSettings.FileContentApprovalStatusComment = legacySettings.MetadataSettings.FileContentApprovalStatusComment
					newMappingSettings.MetadataSettings.FolderContentApprovalStatus = legacySettings.MetadataSettings.FolderContentApprovalStatus
					newMappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName = legacySettings.MetadataSettings.FolderContentApprovalStatusColumnName
					newMappingSettings.MetadataSettings.FolderContentApprovalStatusComment = legacySettings.MetadataSettings.FolderContentApprovalStatusComment
					If isCheckInCommentsExists Then
						newMappingSettings.MetadataSettings.CheckInCommentOption = MetadataCheckInCommentOptions.MigratedFromMapping
						newMappingSettings.MetadataSettings.CheckInComments = legacySettings.FileOptions.CheckInComments
					End If
					' Version5 keys come from the default mapping and Version6 keys from the
					' explicit mapping; only the keys are used when columns are added.
					Dim columnsVersion_5 As New Dictionary(Of String, String)
					Dim columnsVersion_6 As New Dictionary(Of String, String)

					' A repeated default column name makes Add throw, which ends the upgrade
					' through the Catch.
					If isDefaultColumnMappingExists Then
						For Each columnName As String In legacySettings.MetadataSettings.DefaultColumnMapping.Columns
							columnsVersion_5.Add(columnName, ResourceStrings.Version5Text())
						Next
					End If

					' Explicit names are matched against default keys in ProperCase form, and key
					' lookups are case-sensitive. Take default Title and explicit title: with
					' ManageHirarchy set, Title is removed from the Version5 set and title is
					' added as Version6; without it, title is skipped and Title stays Version5. A
					' default key TITLE would not match ProperCase Title, so both entries would be
					' kept.
					If (isColumnMappingExists) Then
						For Each columnName As String In legacySettings.MetadataSettings.ColumnMapping.Columns
							If (legacySettings.MetadataSettings.ManageHirarchy) Then
								If (columnsVersion_5.ContainsKey(StrConv(columnName, VbStrConv.ProperCase))) Then
									columnsVersion_5.Remove(StrConv(columnName, VbStrConv.ProperCase))
									columnsVersion_6.Add(columnName, ResourceStrings.Version6Text())
								Else
									columnsVersion_6.Add(columnName, ResourceStrings.Version6Text())
								End If
							Else
								' Without ManageHirarchy the default column wins any ProperCase
								' match, and only unmatched explicit names are added.
								If Not (columnsVersion_5.ContainsKey(StrConv(columnName, VbStrConv.ProperCase))) Then
									columnsVersion_6.Add(columnName, ResourceStrings.Version6Text())
								End If
							End If
						Next
					End If

					' Version5 columns are appended before Version6 columns, after any already in
					' the loaded mapping.
					For Each col As String In columnsVersion_5.Keys
						newMappingSettings.ColumnMapping.Columns.Add(New MappingColumns(col, ResourceStrings.Version5Text(), col, ResourceStrings.FieldDefinedInMapping()))
					Next

					For Each col As String In columnsVersion_6.Keys
						newMappingSettings.ColumnMapping.Columns.Add(New MappingColumns(col, ResourceStrings.Version6Text(), col, ResourceStrings.FieldDefinedInMapping()))
					Next

					newMappingSettings.Save()
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
			End Try
		End Function

		''' <summary>
		''' Upgrade Task file based on source Task settings.
		''' </summary>
		''' <param name="sourceTaskName">Source Task Name</param>
		''' <param name="destinationTaskName">Destination Task Name</param>
		''' <param name="mappingName">Mapping Name</param>
		''' <param name="mappingTaskSettings">Mapping Task Settings</param>
		''' <param name="isMapping">Mapping Name</param>
		''' <returns>True or False</returns>
		Private Function Upgradetotask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal mappingName As String, ByVal mappingTaskSettings As LegacyTaskSettings, ByVal isMapping As Boolean) As Boolean
			' Builds TaskSettings2 for the destination from LegacyTaskSettings: identity fields,
			' locations, library, metadata, import and conflict options, file options, then
			' per-row content settings. The settings are saved before the content table is edited,
			' and the content mapping is saved separately, so a failure in between keeps the first
			' save. Errors are logged and give False.
			Try
				Dim newTaskSettings As TaskSettings2 = New TaskSettings2(destinationTaskName, mappingName)
				DirectCast(newTaskSettings, ITaskSettings).BaseTaskName = destinationTaskName
				DirectCast(newTaskSettings, ITaskSettings).MigratedFrom = mappingName
				DirectCast(newTaskSettings, ITaskSettings).SourceTaskName = ResourceStrings.VersionPrefix() & sourceTaskName
				newTaskSettings.Lookup.SourceLocation = mappingTaskSettings.MetadataSettings.SourceLocation
				newTaskSettings.Lookup.DestinationLocation = mappingTaskSettings.MetadataSettings.DestinationLocation
				newTaskSettings.Lookup.DestinationLibrary = mappingTaskSettings.MetadataSettings.DestinationLibrary
				' As in the other overload, isMapping True means the mapping step saved a file
				' named after the destination task, which becomes the template.
				If (isMapping) Then
					newTaskSettings.Lookup.MappingOption = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.MigratedFromMapping
					newTaskSettings.Lookup.TemplateName = destinationTaskName
				Else
					newTaskSettings.Lookup.MappingOption = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.DoNotApplyMapping
				End If
				newTaskSettings.Lookup.SourceLocation = mappingTaskSettings.MetadataSettings.SourceLocation
				newTaskSettings.Lookup.DestinationLocation = mappingTaskSettings.MetadataSettings.DestinationLocation
				newTaskSettings.Lookup.MetadataOption = mappingTaskSettings.MetadataSettings.MetadataOption
				newTaskSettings.Lookup.ImportOption = mappingTaskSettings.MetadataSettings.ImportOption
				newTaskSettings.Lookup.ConflictOption = mappingTaskSettings.MetadataSettings.ConflictOption
				' Only a zero source size changes the new value, setting it to 30720.
				If mappingTaskSettings.FileOptions.MaxFileSize = 0 Then
					newTaskSettings.FileOptions.MaxFileSize = 30720
				End If
				newTaskSettings.FileOptions.FileTypeFilter = mappingTaskSettings.FileOptions.FileTypeFilter
				newTaskSettings.Save()
				' Each of the five checks below tests all four folder flags, so at most one can
				' match, and any other combination keeps FolderStructureDefault. ImportRootOnly
				' False, PreserveFolderStructure True, IncludeEmptyFolders True and FlattenFolders
				' False select FolderStructureWithEmptyFolders. PreserveFolderStructure and
				' FlattenFolders both True match none of the five.
				Dim folderStructure As String = ResourceStrings.FolderStructureDefault()
				If Not mappingTaskSettings.FolderOptions.ImportRootOnly And mappingTaskSettings.FolderOptions.PreserveFolderStructure And Not mappingTaskSettings.FolderOptions.IncludeEmptyFolders And Not mappingTaskSettings.FolderOptions.FlattenFolders Then
					folderStructure = ResourceStrings.FolderStructurePreserve()
				End If
				If Not mappingTaskSettings.FolderOptions.ImportRootOnly And Not mappingTaskSettings.FolderOptions.PreserveFolderStructure And Not mappingTaskSettings.FolderOptions.IncludeEmptyFolders And Not mappingTaskSettings.FolderOptions.FlattenFolders Then
					folderStructure = ResourceStrings.FolderStructureNone()
				End If
				If Not mappingTaskSettings.FolderOptions.ImportRootOnly And mappingTaskSettings.FolderOptions.PreserveFolderStructure And mappingTaskSettings.FolderOptions.IncludeEmptyFolders And Not mappingTaskSettings.FolderOptions.FlattenFolders Then
					folderStructure = ResourceStrings.FolderStructureWithEmptyFolders()
				End If
				If mappingTaskSettings.FolderOptions.ImportRootOnly And Not mappingTaskSettings.FolderOptions.PreserveFolderStructure And Not mappingTaskSettings.FolderOptions.IncludeEmptyFolders And Not mappingTaskSettings.FolderOptions.FlattenFolders Then
					folderStructure = ResourceStrings.FolderStructureRootOnly()
				End If
				If Not mappingTaskSettings.FolderOptions.ImportRootOnly And Not mappingTaskSettings.FolderOptions.PreserveFolderStructure And Not mappingTaskSettings.FolderOptions.IncludeEmptyFolders And mappingTaskSettings.FolderOptions.FlattenFolders Then
					folderStructure = ResourceStrings.FolderStructureFlatten()
				End If
				' Every content row is reset: unselected, overwrite shown as YesText or NoText
				' from OverwriteExisting, the chosen folder structure, and pending status. An
				' empty table changes nothing but is still saved.
				For Each contentRow As DataRow In newTaskSettings.ContentTable.Rows
					contentRow(ResourceStrings.SelectColumnName()) = False
					contentRow(ResourceStrings.OverwriteColumnName()) = IIf(mappingTaskSettings.FolderOptions.OverwriteExisting, ResourceStrings.YesText(), ResourceStrings.NoText())
					contentRow(ResourceStrings.FolderStructureColumnName()) = folderStructure
					contentRow(ResourceStrings.StatusColumnName()) = ResourceStrings.PendingStatusText()
				Next
				newTaskSettings.ContentMapping.Save()
				Return True
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
				Return False
			End Try
		End Function

		''' <summary>
		''' Upgrade for existing naming convention.
		''' </summary>
		''' <param name="taskConfigFolder">Task Config Folder</param>
		''' <returns>True or False</returns>
		Public Function UpgradeTaskNamingRule(ByVal taskConfigFolder As String) As Boolean
			' Created before the Try, so an exception from its constructor leaves the method
			' instead of being logged. The names it already holds are what incoming task names are
			' checked against.
			Dim existingGridData As CharacterMapper = New CharacterMapper()
			Dim mappingName As String = ""
			Try
				' Nothing is done when the folder is missing or is ConfigBasePath itself
				' (case-insensitive); both cases log Version5FolderDoesNotExist.
				If Directory.Exists(taskConfigFolder) And Not String.Equals(taskConfigFolder, AppPaths.ConfigBasePath(), StringComparison.InvariantCultureIgnoreCase) Then
					' Without the settings XML file in the folder, nothing is copied and
					' Version5FileDoesNotExist is logged.
					If File.Exists(Path.Combine(taskConfigFolder, ResourceStrings.TaskSettingsXmlFileName())) Then
						' When the config base folder or its XML file is missing, the file is
						' copied over whole; entries are merged by name only when both exist.
						If Not Directory.Exists(AppPaths.ConfigBasePath()) Then
							Directory.CreateDirectory(AppPaths.ConfigBasePath())
							File.Copy(Path.Combine(taskConfigFolder, ResourceStrings.TaskSettingsXmlFileName()), Path.Combine(AppPaths.ConfigBasePath(), ResourceStrings.TaskSettingsXmlFileName()), True)
						Else
							If Not File.Exists(Path.Combine(AppPaths.ConfigBasePath(), ResourceStrings.TaskSettingsXmlFileName())) Then
								File.Copy(Path.Combine(taskConfigFolder, ResourceStrings.TaskSettingsXmlFileName()), Path.Combine(AppPaths.ConfigBasePath(), ResourceStrings.TaskSettingsXmlFileName()), True)
							Else
								' Reads task names and their detail rows from the given folder,
								' while existingGridData supplies the names it already holds.
								Dim versionTaskCol As TaskConfigReader = New TaskConfigReader(taskConfigFolder)
								Dim existingTaskName As ReadOnlyCollection(Of String) = versionTaskCol.GetMappingNames()
								Dim versionTaskCollection As ReadOnlyCollection(Of String) = existingGridData.GetMappingNames()
								' Only names absent from the existing list are added; names
								' already present are left unchanged, not updated. Contains
								' compares the strings case-sensitively.
								For Each taskName As String In existingTaskName
									If Not versionTaskCollection.Contains(taskName) Then
										existingGridData.GetNewMapping(taskName)
										Dim rows() As DataRow = versionTaskCol.GetTaskDetails(taskName)
										For Each row As DataRow In rows
											' Each detail row gives its first two columns as text;
											' a DBNull value becomes an empty string.
											existingGridData.GetNewMapping(taskName, row(0).ToString(), row(1).ToString())
										Next
										' Saved once per added task, so tasks added before a later
										' failure stay saved.
										existingGridData.Save()
									End If
								Next

							End If
						End If

					Else
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.ChangeTaskNameFailed(), ResourceStrings.Version5FileDoesNotExist())
					End If
				Else
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.ChangeTaskNameFailed(), ResourceStrings.Version5FolderDoesNotExist())
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.ChangeTaskNameFailed(), ex.Message)
			Finally
			End Try
			' Always True; failures appear only in the error log.
			Return True
		End Function

		''' <summary>
		''' Copy the Task settings files from Task base task to destination Task folder.
		''' </summary>
		''' <param name="sourceTaskName">Source Task Name</param>
		''' <param name="destinationTaskName">Destination Task Name</param>
		''' <param name="sourcetasksettingspath">Source of Task settings path</param>
		''' <param name="sourcetasksPath">Source Tasks Path</param>
		''' <returns>True or False</returns>
		Public Function UpgradeLatestVersionTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String, ByVal sourcetasksPath As String) As Boolean
			' Upgrades a task whose settings are already in the current format: copies its files,
			' removes an idle scheduled job, fixes the stored names, then mirrors the task
			' configuration tree. Conversion errors here are logged but not rethrown, unlike
			' UpgradeTask. Unless the copy or scheduler steps throw, the report status therefore
			' depends only on CopyFolderTree.
			Dim mappingName As String = String.Empty
			Try
				Dim destinationTaskFolder As String
				Dim sourceTaskFolderName As String
				Dim destinationTaskFolderName As String
				Dim latestTask As TaskSettings
				destinationTaskFolderName = destinationTaskName
				sourceTaskFolderName = sourcetasksettingspath & ResourceStrings.PathSeparator() & sourceTaskName
				destinationTaskFolder = AppPaths.BasePath() & ResourceStrings.PathSeparator() & destinationTaskName
				' sourcetasksPath and TaskConfigFolderName are joined with nothing in between, so
				' one of them must carry the separator.
				Dim sourceV5TasksFolder As String = sourcetasksPath & ResourceStrings.TaskConfigFolderName()
				Dim v6TasksFolder As String = AppPaths.ConfigBasePath()

				'copy Task files from Base folder to version folder
				If Directory.Exists(sourceTaskFolderName) And Not String.Equals(sourceTaskFolderName, destinationTaskFolder, StringComparison.InvariantCultureIgnoreCase) Then
					If Not Directory.Exists(destinationTaskFolder) Then
						Directory.CreateDirectory(destinationTaskFolder)
					End If
					For Each taskFile As String In Directory.GetFiles(sourceTaskFolderName)
						Dim sourcetaskFile As New FileInfo(taskFile)
						File.Copy(sourcetaskFile.FullName, destinationTaskFolder & ResourceStrings.PathSeparator() & sourcetaskFile.Name, True)
						sourcetaskFile = Nothing
					Next
				End If
				If ScheduleTaskSettings.IsTaskExists(sourceTaskName, True) And Not ScheduleTaskSettings.IsTaskRunning(sourceTaskName) Then
					ScheduleTaskSettings.DeleteTask(sourceTaskName)
				End If
				' The settings file is checked at the destination folder, so it is found after the
				' copy above or when the task already lived there.
				If File.Exists(destinationTaskFolder & ResourceStrings.TaskSettingsFileSuffix()) Then
					mappingName = ResourceStrings.MappingNotFound()
					Dim latestSettings As TaskSettings2 = Nothing
					Try
						' Reads from the source folder under the destination name.
						latestSettings = New TaskSettings2(destinationTaskFolderName, mappingName, sourceTaskFolderName)
						' A MigratedFrom that is Nothing or empty becomes the MappingNotFound
						' sentinel; any other value is kept as the mapping name.
						mappingName = CStr(IIf(Not DirectCast(latestSettings, ITaskSettings).MigratedFrom Is Nothing And Not String.IsNullOrEmpty(DirectCast(latestSettings, ITaskSettings).MigratedFrom), DirectCast(latestSettings, ITaskSettings).MigratedFrom, ResourceStrings.MappingNotFound()))
						If mappingName = ResourceStrings.MappingNotFound() Then
							Try
								' Falls back to the TaskSettings reader on the destination folder.
								' Its MigratedFrom replaces the sentinel, and BaseTaskName is
								' reset to the destination name before saving.
								latestTask = TaskSettings.LoadFrom(destinationTaskFolderName, mappingName, destinationTaskFolder)
								mappingName = DirectCast(latestTask, TaskBase).MigratedFrom
								DirectCast(latestTask, TaskBase).BaseTaskName = destinationTaskName
								latestTask.Save()
							Catch ex As Exception
								' Logged without rethrowing, so the method still reaches
								' CopyFolderTree and can report success.
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ConversionErrorCategory(), ResourceStrings.TaskConversionFailed(), destinationTaskFolderName, ex.Message)
							Finally
								latestTask = Nothing
							End Try
						End If
					Catch ex As Exception
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ConversionErrorCategory(), ResourceStrings.TaskConversionFailed(), destinationTaskFolderName, ex.Message)
					End Try
				End If
				' CopyFolderTree copies the whole configuration tree on every call and overwrites
				' files each time, so upgrading several tasks repeats the same copy.
				If CopyFolderTree(sourceV5TasksFolder, v6TasksFolder) Then
					_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationSuccessfullyCompleted(), ResourceStrings.UpgradationCompletedDetails())
				Else
					_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationFailed(), ResourceStrings.CustomMappingUpgradationFailed())
				End If
			Catch ex As Exception
				' Reached only for failures outside the inner Try blocks, such as file copy or
				' scheduler errors.
				_ReportTable.Rows.Add(sourceTaskName, mappingName, destinationTaskName, destinationTaskName, ResourceStrings.UpgradationFailed(), ex.Message)
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
			End Try
			Return True
		End Function

		''' <summary>
		''' Upgrade the latest v6 Task setting files 
		''' </summary>
		''' <param name="sourceTaskSettingsFolderPath">Source Task Settings Folder Path</param>
		''' <param name="destinationTaskSettingsFolderPath">Destination Task Setting Folder Path</param>
		''' <returns>True or False</returns>
		Public Function CopyFolderTree(ByVal sourceTaskSettingsFolderPath As String, ByVal destinationTaskSettingsFolderPath As String) As Boolean
			' Mirrors exactly two directory levels below the source. Each first-level folder and
			' each of its subfolders is created at the destination, and only files inside the
			' second-level folders are copied. A file x in source A, B lands in destination A, B,
			' while files directly in A or deeper than B are not copied. A missing source folder
			' does nothing.
			Try
				If Directory.Exists(sourceTaskSettingsFolderPath) Then
					If Not Directory.Exists(destinationTaskSettingsFolderPath) Then
						Directory.CreateDirectory(destinationTaskSettingsFolderPath)
					End If
					For Each folder As String In Directory.GetDirectories(sourceTaskSettingsFolderPath)


						Dim sourceV6folder As New DirectoryInfo(folder)
						Dim destinationsubfolderPath As String = Path.Combine(destinationTaskSettingsFolderPath, sourceV6folder.Name)
						'Upgradation for each Task
						If Not Directory.Exists(destinationsubfolderPath) Then
							Directory.CreateDirectory(destinationsubfolderPath)
						End If
						' Second-level folders are created at the destination even when they hold
						' no files.
						For Each subfolder As String In Directory.GetDirectories(sourceV6folder.FullName)
							Dim sourceV6UserRole As New DirectoryInfo(subfolder)
							Dim destinationsubfolderUserRolePath As String = Path.Combine(destinationsubfolderPath, sourceV6UserRole.Name)
							If Not Directory.Exists(destinationsubfolderUserRolePath) Then
								Directory.CreateDirectory(destinationsubfolderUserRolePath)
							End If
							For Each taskFile As String In Directory.GetFiles(sourceV6UserRole.FullName)
								Dim sourcetaskFile As New FileInfo(taskFile)
								' Same-named destination files are overwritten.
								File.Copy(sourcetaskFile.FullName, destinationsubfolderUserRolePath & ResourceStrings.PathSeparator() & sourcetaskFile.Name, True)
								sourcetaskFile = Nothing
							Next
						Next
					Next
				End If
				' True means the source was missing or every file was copied. Any exception
				' is logged and returns False, and leaves the files copied so far in place.
				Return True
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.UpgradationErrorCategory(), ResourceStrings.CustomMappingUpgradationFailed(), ex.Message)
				Return False
			End Try
		End Function
#End Region

	End Class
End Namespace
