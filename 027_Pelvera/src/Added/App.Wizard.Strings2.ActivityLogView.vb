' App.Wizard.Strings2 members that ActivityExport/ActivityLogView calls: each returns its own name as a placeholder
' (see App.Wizard.Strings2.vb).
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [ActivityLogFileName](ParamArray args As Object()) As String
            Return NameOf([ActivityLogFileName])
        End Function
        Public Shared Function [ActivityLogLink](ParamArray args As Object()) As String
            Return NameOf([ActivityLogLink])
        End Function
        Public Shared Function [AdvancedSetting](ParamArray args As Object()) As String
            Return NameOf([AdvancedSetting])
        End Function
        Public Shared Function [AdvancedSettingToBeUpdate](ParamArray args As Object()) As String
            Return NameOf([AdvancedSettingToBeUpdate])
        End Function
        Public Shared Function [AllItemsCopiedLabel](ParamArray args As Object()) As String
            Return NameOf([AllItemsCopiedLabel])
        End Function
        Public Shared Function [AllLists](ParamArray args As Object()) As String
            Return NameOf([AllLists])
        End Function
        Public Shared Function [AllListsPageUpdated](ParamArray args As Object()) As String
            Return NameOf([AllListsPageUpdated])
        End Function
        Public Shared Function [BackupActivityType](ParamArray args As Object()) As String
            Return NameOf([BackupActivityType])
        End Function
        Public Shared Function [BackupCommonLevel](ParamArray args As Object()) As String
            Return NameOf([BackupCommonLevel])
        End Function
        Public Shared Function [BulkTaskActivityFileName](ParamArray args As Object()) As String
            Return NameOf([BulkTaskActivityFileName])
        End Function
        Public Shared Function [BulkTaskDataTableName](ParamArray args As Object()) As String
            Return NameOf([BulkTaskDataTableName])
        End Function
        Public Shared Function [CTConditionalSetting](ParamArray args As Object()) As String
            Return NameOf([CTConditionalSetting])
        End Function
        Public Shared Function [CTNConSet](ParamArray args As Object()) As String
            Return NameOf([CTNConSet])
        End Function
        Public Shared Function [CTNContentTypeName](ParamArray args As Object()) As String
            Return NameOf([CTNContentTypeName])
        End Function
        Public Shared Function [CalculatingFailureMessage](ParamArray args As Object()) As String
            Return NameOf([CalculatingFailureMessage])
        End Function
        Public Shared Function [ContentSizeInMBColumn](ParamArray args As Object()) As String
            Return NameOf([ContentSizeInMBColumn])
        End Function
        Public Shared Function [ContentSizeLabel](ParamArray args As Object()) As String
            Return NameOf([ContentSizeLabel])
        End Function
        Public Shared Function [ContentType](ParamArray args As Object()) As String
            Return NameOf([ContentType])
        End Function
        Public Shared Function [ContentTypeSetting](ParamArray args As Object()) As String
            Return NameOf([ContentTypeSetting])
        End Function
        Public Shared Function [ContentTypeSettingToBeUpdate](ParamArray args As Object()) As String
            Return NameOf([ContentTypeSettingToBeUpdate])
        End Function
        Public Shared Function [ContentTypeTable](ParamArray args As Object()) As String
            Return NameOf([ContentTypeTable])
        End Function
        Public Shared Function [CopyTaskType](ParamArray args As Object()) As String
            Return NameOf([CopyTaskType])
        End Function
        Public Shared Function [CountOfCopiedItemsColumn](ParamArray args As Object()) As String
            Return NameOf([CountOfCopiedItemsColumn])
        End Function
        Public Shared Function [CountOfCopiedItemsLabel](ParamArray args As Object()) As String
            Return NameOf([CountOfCopiedItemsLabel])
        End Function
        Public Shared Function [CreateNewColumnInSiteColumn](ParamArray args As Object()) As String
            Return NameOf([CreateNewColumnInSiteColumn])
        End Function
        Public Shared Function [CreateNewWeb](ParamArray args As Object()) As String
            Return NameOf([CreateNewWeb])
        End Function
        Public Shared Function [CreateNewWebPart](ParamArray args As Object()) As String
            Return NameOf([CreateNewWebPart])
        End Function
        Public Shared Function [CreatedAfterColumn](ParamArray args As Object()) As String
            Return NameOf([CreatedAfterColumn])
        End Function
        Public Shared Function [CreatedAfterLabel](ParamArray args As Object()) As String
            Return NameOf([CreatedAfterLabel])
        End Function
        Public Shared Function [CreatedBeforeColumn](ParamArray args As Object()) As String
            Return NameOf([CreatedBeforeColumn])
        End Function
        Public Shared Function [CreatedBeforeLabel](ParamArray args As Object()) As String
            Return NameOf([CreatedBeforeLabel])
        End Function
        Public Shared Function [DependentSuffix](ParamArray args As Object()) As String
            Return NameOf([DependentSuffix])
        End Function
        Public Shared Function [DescriptionTask](ParamArray args As Object()) As String
            Return NameOf([DescriptionTask])
        End Function
        Public Shared Function [DetailActivityFileName](ParamArray args As Object()) As String
            Return NameOf([DetailActivityFileName])
        End Function
        Public Shared Function [DetailActivityLogFileName](ParamArray args As Object()) As String
            Return NameOf([DetailActivityLogFileName])
        End Function
        Public Shared Function [DetailLogLink](ParamArray args As Object()) As String
            Return NameOf([DetailLogLink])
        End Function
        Public Shared Function [DetailUpdateHistory](ParamArray args As Object()) As String
            Return NameOf([DetailUpdateHistory])
        End Function
        Public Shared Function [Details](ParamArray args As Object()) As String
            Return NameOf([Details])
        End Function
        Public Shared Function [Dot](ParamArray args As Object()) As String
            Return NameOf([Dot])
        End Function
        Public Shared Function [ERR_ACTIVITY_LOG_FILE_VALIDATION](ParamArray args As Object()) As String
            Return NameOf([ERR_ACTIVITY_LOG_FILE_VALIDATION])
        End Function
        Public Shared Function [EndDate](ParamArray args As Object()) As String
            Return NameOf([EndDate])
        End Function
        Public Shared Function [EndDateLabel](ParamArray args As Object()) As String
            Return NameOf([EndDateLabel])
        End Function
        Public Shared Function [ErrorLogType](ParamArray args As Object()) As String
            Return NameOf([ErrorLogType])
        End Function
        Public Shared Function [FailedCauseColumn](ParamArray args As Object()) As String
            Return NameOf([FailedCauseColumn])
        End Function
        Public Shared Function [FailedFilesLabel](ParamArray args As Object()) As String
            Return NameOf([FailedFilesLabel])
        End Function
        Public Shared Function [FailedFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([FailedFoldersLabel])
        End Function
        Public Shared Function [FailureState](ParamArray args As Object()) As String
            Return NameOf([FailureState])
        End Function
        Public Shared Function [FieldSetting](ParamArray args As Object()) As String
            Return NameOf([FieldSetting])
        End Function
        Public Shared Function [FieldSettingToBeUpdate](ParamArray args As Object()) As String
            Return NameOf([FieldSettingToBeUpdate])
        End Function
        Public Shared Function [FieldTable](ParamArray args As Object()) As String
            Return NameOf([FieldTable])
        End Function
        Public Shared Function [FileExtensionsColumn](ParamArray args As Object()) As String
            Return NameOf([FileExtensionsColumn])
        End Function
        Public Shared Function [FileExtensionsLabel](ParamArray args As Object()) As String
            Return NameOf([FileExtensionsLabel])
        End Function
        Public Shared Function [FilesCopiedColumn](ParamArray args As Object()) As String
            Return NameOf([FilesCopiedColumn])
        End Function
        Public Shared Function [FilesCopiedLabel](ParamArray args As Object()) As String
            Return NameOf([FilesCopiedLabel])
        End Function
        Public Shared Function [FilterOptionsHeader](ParamArray args As Object()) As String
            Return NameOf([FilterOptionsHeader])
        End Function
        Public Shared Function [FolderFileNameSeparator](ParamArray args As Object()) As String
            Return NameOf([FolderFileNameSeparator])
        End Function
        Public Shared Function [FolderPermissionNotCopiedHeader](ParamArray args As Object()) As String
            Return NameOf([FolderPermissionNotCopiedHeader])
        End Function
        Public Shared Function [FolderPermissionsCopiedColumn](ParamArray args As Object()) As String
            Return NameOf([FolderPermissionsCopiedColumn])
        End Function
        Public Shared Function [FolderPermissionsTableName](ParamArray args As Object()) As String
            Return NameOf([FolderPermissionsTableName])
        End Function
        Public Shared Function [FoldersCopiedColumn](ParamArray args As Object()) As String
            Return NameOf([FoldersCopiedColumn])
        End Function
        Public Shared Function [FoldersCopiedLabel](ParamArray args As Object()) As String
            Return NameOf([FoldersCopiedLabel])
        End Function
        Public Shared Function [ForeignKeyFilter](ParamArray args As Object()) As String
            Return NameOf([ForeignKeyFilter])
        End Function
        Public Shared Function [FromFullUrlColumn](ParamArray args As Object()) As String
            Return NameOf([FromFullUrlColumn])
        End Function
        Public Shared Function [GeneratingReportsMessage](ParamArray args As Object()) As String
            Return NameOf([GeneratingReportsMessage])
        End Function
        Public Shared Function [HasFailuresColumn](ParamArray args As Object()) As String
            Return NameOf([HasFailuresColumn])
        End Function
        Public Shared Function [HistoryTableName](ParamArray args As Object()) As String
            Return NameOf([HistoryTableName])
        End Function
        Public Shared Function [ImportWorkflowsColumn](ParamArray args As Object()) As String
            Return NameOf([ImportWorkflowsColumn])
        End Function
        Public Shared Function [ImportWorkflowsLabel](ParamArray args As Object()) As String
            Return NameOf([ImportWorkflowsLabel])
        End Function
        Public Shared Function [IndependentSuffix](ParamArray args As Object()) As String
            Return NameOf([IndependentSuffix])
        End Function
        Public Shared Function [IsAllItemsUpdatedColumn](ParamArray args As Object()) As String
            Return NameOf([IsAllItemsUpdatedColumn])
        End Function
        Public Shared Function [IsDependent](ParamArray args As Object()) As String
            Return NameOf([IsDependent])
        End Function
        Public Shared Function [IsDifferentSite](ParamArray args As Object()) As String
            Return NameOf([IsDifferentSite])
        End Function
        Public Shared Function [IsInheritedListPermissionColumn](ParamArray args As Object()) As String
            Return NameOf([IsInheritedListPermissionColumn])
        End Function
        Public Shared Function [IsPermissionCopiedColumn](ParamArray args As Object()) As String
            Return NameOf([IsPermissionCopiedColumn])
        End Function
        Public Shared Function [IsSiteColumnCreated](ParamArray args As Object()) As String
            Return NameOf([IsSiteColumnCreated])
        End Function
        Public Shared Function [IsSiteColumnLookup](ParamArray args As Object()) As String
            Return NameOf([IsSiteColumnLookup])
        End Function
        Public Shared Function [ItemTypeColumn](ParamArray args As Object()) As String
            Return NameOf([ItemTypeColumn])
        End Function
        Public Shared Function [ItemsUpdatedColumn](ParamArray args As Object()) As String
            Return NameOf([ItemsUpdatedColumn])
        End Function
        Public Shared Function [ItemsUpdatedLabel](ParamArray args As Object()) As String
            Return NameOf([ItemsUpdatedLabel])
        End Function
        Public Shared Function [LabelTypeTask](ParamArray args As Object()) As String
            Return NameOf([LabelTypeTask])
        End Function
        Public Shared Function [LastExecutedActivityLogLabel](ParamArray args As Object()) As String
            Return NameOf([LastExecutedActivityLogLabel])
        End Function
        Public Shared Function [LastExecutedTaskDetailsStatus](ParamArray args As Object()) As String
            Return NameOf([LastExecutedTaskDetailsStatus])
        End Function
        Public Shared Function [LastExecutedTaskHeader](ParamArray args As Object()) As String
            Return NameOf([LastExecutedTaskHeader])
        End Function
        Public Shared Function [LibraryHistoryHeader](ParamArray args As Object()) As String
            Return NameOf([LibraryHistoryHeader])
        End Function
        Public Shared Function [ListCreateType](ParamArray args As Object()) As String
            Return NameOf([ListCreateType])
        End Function
        Public Shared Function [ListElevateTaskType](ParamArray args As Object()) As String
            Return NameOf([ListElevateTaskType])
        End Function
        Public Shared Function [ListItemsCopiedColumn](ParamArray args As Object()) As String
            Return NameOf([ListItemsCopiedColumn])
        End Function
        Public Shared Function [ListItemsCopiedLabel](ParamArray args As Object()) As String
            Return NameOf([ListItemsCopiedLabel])
        End Function
        Public Shared Function [ListItemsUpdatedColumn](ParamArray args As Object()) As String
            Return NameOf([ListItemsUpdatedColumn])
        End Function
        Public Shared Function [ListItemsUpdatedLabel](ParamArray args As Object()) As String
            Return NameOf([ListItemsUpdatedLabel])
        End Function
        Public Shared Function [ListName](ParamArray args As Object()) As String
            Return NameOf([ListName])
        End Function
        Public Shared Function [ListNameFilter](ParamArray args As Object()) As String
            Return NameOf([ListNameFilter])
        End Function
        Public Shared Function [ListNameHeader](ParamArray args As Object()) As String
            Return NameOf([ListNameHeader])
        End Function
        Public Shared Function [ListNameLabel](ParamArray args As Object()) As String
            Return NameOf([ListNameLabel])
        End Function
        Public Shared Function [ListPermissionInheritedSuffix](ParamArray args As Object()) As String
            Return NameOf([ListPermissionInheritedSuffix])
        End Function
        Public Shared Function [ListPermissionNotCopiedHeader](ParamArray args As Object()) As String
            Return NameOf([ListPermissionNotCopiedHeader])
        End Function
        Public Shared Function [ListPermissionTaskType](ParamArray args As Object()) As String
            Return NameOf([ListPermissionTaskType])
        End Function
        Public Shared Function [ListPermissionsTableName](ParamArray args As Object()) As String
            Return NameOf([ListPermissionsTableName])
        End Function
        Public Shared Function [ListViewHeader](ParamArray args As Object()) As String
            Return NameOf([ListViewHeader])
        End Function
        Public Shared Function [ListViewIgnoredSite](ParamArray args As Object()) As String
            Return NameOf([ListViewIgnoredSite])
        End Function
        Public Shared Function [ListViewName](ParamArray args As Object()) As String
            Return NameOf([ListViewName])
        End Function
        Public Shared Function [ListViewSetting](ParamArray args As Object()) As String
            Return NameOf([ListViewSetting])
        End Function
        Public Shared Function [ListViewSettingToBeUpdate](ParamArray args As Object()) As String
            Return NameOf([ListViewSettingToBeUpdate])
        End Function
        Public Shared Function [ListViewSiteLabel](ParamArray args As Object()) As String
            Return NameOf([ListViewSiteLabel])
        End Function
        Public Shared Function [ListViewSiteUrl](ParamArray args As Object()) As String
            Return NameOf([ListViewSiteUrl])
        End Function
        Public Shared Function [LoadLastExecutedTaskFailed](ParamArray args As Object()) As String
            Return NameOf([LoadLastExecutedTaskFailed])
        End Function
        Public Shared Function [MBText](ParamArray args As Object()) As String
            Return NameOf([MBText])
        End Function
        Public Shared Function [MigrationTaskType](ParamArray args As Object()) As String
            Return NameOf([MigrationTaskType])
        End Function
        Public Shared Function [MinimumSizeColumn](ParamArray args As Object()) As String
            Return NameOf([MinimumSizeColumn])
        End Function
        Public Shared Function [MinimumSizeLabel](ParamArray args As Object()) As String
            Return NameOf([MinimumSizeLabel])
        End Function
        Public Shared Function [ModifiedAfterColumn](ParamArray args As Object()) As String
            Return NameOf([ModifiedAfterColumn])
        End Function
        Public Shared Function [ModifiedAfterLabel](ParamArray args As Object()) As String
            Return NameOf([ModifiedAfterLabel])
        End Function
        Public Shared Function [ModifiedBeforeColumn](ParamArray args As Object()) As String
            Return NameOf([ModifiedBeforeColumn])
        End Function
        Public Shared Function [ModifiedBeforeLabel](ParamArray args As Object()) As String
            Return NameOf([ModifiedBeforeLabel])
        End Function
        Public Shared Function [Name](ParamArray args As Object()) As String
            Return NameOf([Name])
        End Function
        Public Shared Function [NameColumn](ParamArray args As Object()) As String
            Return NameOf([NameColumn])
        End Function
        Public Shared Function [NoRecordsMessage](ParamArray args As Object()) As String
            Return NameOf([NoRecordsMessage])
        End Function
        Public Shared Function [NoTaskFoundLabel](ParamArray args As Object()) As String
            Return NameOf([NoTaskFoundLabel])
        End Function
        Public Shared Function [NotApplicableText](ParamArray args As Object()) As String
            Return NameOf([NotApplicableText])
        End Function
        Public Shared Function [OperationResult](ParamArray args As Object()) As String
            Return NameOf([OperationResult])
        End Function
        Public Shared Function [OperationType](ParamArray args As Object()) As String
            Return NameOf([OperationType])
        End Function
        Public Shared Function [OperationTypeColumn](ParamArray args As Object()) As String
            Return NameOf([OperationTypeColumn])
        End Function
        Public Shared Function [OverallActivityFileName](ParamArray args As Object()) As String
            Return NameOf([OverallActivityFileName])
        End Function
        Public Shared Function [OverallUpdateHistory](ParamArray args As Object()) As String
            Return NameOf([OverallUpdateHistory])
        End Function
        Public Shared Function [PermissionCopiedHeader](ParamArray args As Object()) As String
            Return NameOf([PermissionCopiedHeader])
        End Function
        Public Shared Function [PermissionsStatusHeader](ParamArray args As Object()) As String
            Return NameOf([PermissionsStatusHeader])
        End Function
        Public Shared Function [Perspective](ParamArray args As Object()) As String
            Return NameOf([Perspective])
        End Function
        Public Shared Function [ProcessResult](ParamArray args As Object()) As String
            Return NameOf([ProcessResult])
        End Function
        Public Shared Function [ProcessStarted](ParamArray args As Object()) As String
            Return NameOf([ProcessStarted])
        End Function
        Public Shared Function [ProgressCaption](ParamArray args As Object()) As String
            Return NameOf([ProgressCaption])
        End Function
        Public Shared Function [ResultHeader](ParamArray args As Object()) As String
            Return NameOf([ResultHeader])
        End Function
        Public Shared Function [ResultLabel](ParamArray args As Object()) As String
            Return NameOf([ResultLabel])
        End Function
        Public Shared Function [ResultSuffix](ParamArray args As Object()) As String
            Return NameOf([ResultSuffix])
        End Function
        Public Shared Function [ScheduledFailureFileCountColumn](ParamArray args As Object()) As String
            Return NameOf([ScheduledFailureFileCountColumn])
        End Function
        Public Shared Function [ScheduledFailureFolderCountColumn](ParamArray args As Object()) As String
            Return NameOf([ScheduledFailureFolderCountColumn])
        End Function
        Public Shared Function [ScheduledSkippedFolderCountColumn](ParamArray args As Object()) As String
            Return NameOf([ScheduledSkippedFolderCountColumn])
        End Function
        Public Shared Function [ScheduledSuccessFileCountColumn](ParamArray args As Object()) As String
            Return NameOf([ScheduledSuccessFileCountColumn])
        End Function
        Public Shared Function [ScheduledSuccessFolderCountColumn](ParamArray args As Object()) As String
            Return NameOf([ScheduledSuccessFolderCountColumn])
        End Function
        Public Shared Function [SelectedItemsLabel](ParamArray args As Object()) As String
            Return NameOf([SelectedItemsLabel])
        End Function
        Public Shared Function [ServerRelativeURL](ParamArray args As Object()) As String
            Return NameOf([ServerRelativeURL])
        End Function
        Public Shared Function [ServerRelativeUrlColumn](ParamArray args As Object()) As String
            Return NameOf([ServerRelativeUrlColumn])
        End Function
        Public Shared Function [ServerRelativeUrlHeader](ParamArray args As Object()) As String
            Return NameOf([ServerRelativeUrlHeader])
        End Function
        Public Shared Function [SettingsFileName](ParamArray args As Object()) As String
            Return NameOf([SettingsFileName])
        End Function
        Public Shared Function [SiteInfoTableName](ParamArray args As Object()) As String
            Return NameOf([SiteInfoTableName])
        End Function
        Public Shared Function [SiteNameTable](ParamArray args As Object()) As String
            Return NameOf([SiteNameTable])
        End Function
        Public Shared Function [SiteShortName](ParamArray args As Object()) As String
            Return NameOf([SiteShortName])
        End Function
        Public Shared Function [SiteUrlFilter](ParamArray args As Object()) As String
            Return NameOf([SiteUrlFilter])
        End Function
        Public Shared Function [SizeUnit](ParamArray args As Object()) As String
            Return NameOf([SizeUnit])
        End Function
        Public Shared Function [SkipCheckedOutItemsColumn](ParamArray args As Object()) As String
            Return NameOf([SkipCheckedOutItemsColumn])
        End Function
        Public Shared Function [SkipCheckedOutItemsLabel](ParamArray args As Object()) As String
            Return NameOf([SkipCheckedOutItemsLabel])
        End Function
        Public Shared Function [SkipCriteriaHeader](ParamArray args As Object()) As String
            Return NameOf([SkipCriteriaHeader])
        End Function
        Public Shared Function [SkipExistingItemsColumn](ParamArray args As Object()) As String
            Return NameOf([SkipExistingItemsColumn])
        End Function
        Public Shared Function [SkipExistingItemsLabel](ParamArray args As Object()) As String
            Return NameOf([SkipExistingItemsLabel])
        End Function
        Public Shared Function [SkipLargerThanColumn](ParamArray args As Object()) As String
            Return NameOf([SkipLargerThanColumn])
        End Function
        Public Shared Function [SkipLargerThanLabel](ParamArray args As Object()) As String
            Return NameOf([SkipLargerThanLabel])
        End Function
        Public Shared Function [SkippedElementsHeader](ParamArray args As Object()) As String
            Return NameOf([SkippedElementsHeader])
        End Function
        Public Shared Function [SkippedFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([SkippedFoldersLabel])
        End Function
        Public Shared Function [SkippedObjectsHeader](ParamArray args As Object()) As String
            Return NameOf([SkippedObjectsHeader])
        End Function
        Public Shared Function [SomeErrorDuringRead](ParamArray args As Object()) As String
            Return NameOf([SomeErrorDuringRead])
        End Function
        Public Shared Function [SourceFolderNameHeader](ParamArray args As Object()) As String
            Return NameOf([SourceFolderNameHeader])
        End Function
        Public Shared Function [SourceListTitleHeader](ParamArray args As Object()) As String
            Return NameOf([SourceListTitleHeader])
        End Function
        Public Shared Function [StartDate](ParamArray args As Object()) As String
            Return NameOf([StartDate])
        End Function
        Public Shared Function [StartDateLabel](ParamArray args As Object()) As String
            Return NameOf([StartDateLabel])
        End Function
        Public Shared Function [Status](ParamArray args As Object()) As String
            Return NameOf([Status])
        End Function
        Public Shared Function [SubResult](ParamArray args As Object()) As String
            Return NameOf([SubResult])
        End Function
        Public Shared Function [SubstituteColumn](ParamArray args As Object()) As String
            Return NameOf([SubstituteColumn])
        End Function
        Public Shared Function [SuccessFilesLabel](ParamArray args As Object()) As String
            Return NameOf([SuccessFilesLabel])
        End Function
        Public Shared Function [SuccessFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([SuccessFoldersLabel])
        End Function
        Public Shared Function [SuccessState](ParamArray args As Object()) As String
            Return NameOf([SuccessState])
        End Function
        Public Shared Function [SuccessWithErrorState](ParamArray args As Object()) As String
            Return NameOf([SuccessWithErrorState])
        End Function
        Public Shared Function [SummaryTotalHeader](ParamArray args As Object()) As String
            Return NameOf([SummaryTotalHeader])
        End Function
        Public Shared Function [TAB_DOCUMENT_SETTINGS](ParamArray args As Object()) As String
            Return NameOf([TAB_DOCUMENT_SETTINGS])
        End Function
        Public Shared Function [TaskDetailsDataTableName](ParamArray args As Object()) As String
            Return NameOf([TaskDetailsDataTableName])
        End Function
        Public Shared Function [TaskDetailsXmlFileName](ParamArray args As Object()) As String
            Return NameOf([TaskDetailsXmlFileName])
        End Function
        Public Shared Function [TaskExecutedSuccessfullyLabel](ParamArray args As Object()) As String
            Return NameOf([TaskExecutedSuccessfullyLabel])
        End Function
        Public Shared Function [TaskFailedLabel](ParamArray args As Object()) As String
            Return NameOf([TaskFailedLabel])
        End Function
        Public Shared Function [TaskHistoryDataFileName](ParamArray args As Object()) As String
            Return NameOf([TaskHistoryDataFileName])
        End Function
        Public Shared Function [TaskHistoryFilterPrefix](ParamArray args As Object()) As String
            Return NameOf([TaskHistoryFilterPrefix])
        End Function
        Public Shared Function [TaskHistoryTableName](ParamArray args As Object()) As String
            Return NameOf([TaskHistoryTableName])
        End Function
        Public Shared Function [TaskScheduleHistoryFileName](ParamArray args As Object()) As String
            Return NameOf([TaskScheduleHistoryFileName])
        End Function
        Public Shared Function [TotalContentSizeLabel](ParamArray args As Object()) As String
            Return NameOf([TotalContentSizeLabel])
        End Function
        Public Shared Function [TotalFailedFilesLabel](ParamArray args As Object()) As String
            Return NameOf([TotalFailedFilesLabel])
        End Function
        Public Shared Function [TotalLibrariesLabel](ParamArray args As Object()) As String
            Return NameOf([TotalLibrariesLabel])
        End Function
        Public Shared Function [TotalSelectedLibsColumn](ParamArray args As Object()) As String
            Return NameOf([TotalSelectedLibsColumn])
        End Function
        Public Shared Function [TotalSkippedFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([TotalSkippedFoldersLabel])
        End Function
        Public Shared Function [TotalVersionedFilesLabel](ParamArray args As Object()) As String
            Return NameOf([TotalVersionedFilesLabel])
        End Function
        Public Shared Function [TotalVersionedFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([TotalVersionedFoldersLabel])
        End Function
        Public Shared Function [TotalVersionedSizeLabel](ParamArray args As Object()) As String
            Return NameOf([TotalVersionedSizeLabel])
        End Function
        Public Shared Function [TotalVersioningSizeInMBColumn](ParamArray args As Object()) As String
            Return NameOf([TotalVersioningSizeInMBColumn])
        End Function
        Public Shared Function [TotalVersionsLabel](ParamArray args As Object()) As String
            Return NameOf([TotalVersionsLabel])
        End Function
        Public Shared Function [UpdateProcessStrartDate](ParamArray args As Object()) As String
            Return NameOf([UpdateProcessStrartDate])
        End Function
        Public Shared Function [UrlColumn](ParamArray args As Object()) As String
            Return NameOf([UrlColumn])
        End Function
        Public Shared Function [UserAction](ParamArray args As Object()) As String
            Return NameOf([UserAction])
        End Function
        Public Shared Function [Version](ParamArray args As Object()) As String
            Return NameOf([Version])
        End Function
        Public Shared Function [VersionHeader](ParamArray args As Object()) As String
            Return NameOf([VersionHeader])
        End Function
        Public Shared Function [VersionedContentSizeLabel](ParamArray args As Object()) As String
            Return NameOf([VersionedContentSizeLabel])
        End Function
        Public Shared Function [VersionedFilesLabel](ParamArray args As Object()) As String
            Return NameOf([VersionedFilesLabel])
        End Function
        Public Shared Function [VersionedFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([VersionedFoldersLabel])
        End Function
        Public Shared Function [VersioningFileCountColumn](ParamArray args As Object()) As String
            Return NameOf([VersioningFileCountColumn])
        End Function
        Public Shared Function [VersioningFolderCountColumn](ParamArray args As Object()) As String
            Return NameOf([VersioningFolderCountColumn])
        End Function
        Public Shared Function [VersioningHeader](ParamArray args As Object()) As String
            Return NameOf([VersioningHeader])
        End Function
        Public Shared Function [VersioningHistoryTableName](ParamArray args As Object()) As String
            Return NameOf([VersioningHistoryTableName])
        End Function
        Public Shared Function [VersionsCountColumn](ParamArray args As Object()) As String
            Return NameOf([VersionsCountColumn])
        End Function
        Public Shared Function [VersionsLabel](ParamArray args As Object()) As String
            Return NameOf([VersionsLabel])
        End Function
        Public Shared Function [WebNameHeader](ParamArray args As Object()) As String
            Return NameOf([WebNameHeader])
        End Function
        Public Shared Function [cwn](ParamArray args As Object()) As String
            Return NameOf([cwn])
        End Function
        Public Shared Function [cwt](ParamArray args As Object()) As String
            Return NameOf([cwt])
        End Function
        Public Shared Function [cxb](ParamArray args As Object()) As String
            Return NameOf([cxb])
        End Function
        Public Shared Function [cxd](ParamArray args As Object()) As String
            Return NameOf([cxd])
        End Function
        Public Shared Function [dai](ParamArray args As Object()) As String
            Return NameOf([dai])
        End Function
        Public Shared Function [dlg](ParamArray args As Object()) As String
            Return NameOf([dlg])
        End Function
        Public Shared Function [dtp](ParamArray args As Object()) As String
            Return NameOf([dtp])
        End Function
        Public Shared Function [ebu](ParamArray args As Object()) As String
            Return NameOf([ebu])
        End Function
        Public Shared Function [fkp](ParamArray args As Object()) As String
            Return NameOf([fkp])
        End Function
        Public Shared Function [fla](ParamArray args As Object()) As String
            Return NameOf([fla])
        End Function
        Public Shared Function [flb](ParamArray args As Object()) As String
            Return NameOf([flb])
        End Function
        Public Shared Function [flc](ParamArray args As Object()) As String
            Return NameOf([flc])
        End Function
        Public Shared Function [fld](ParamArray args As Object()) As String
            Return NameOf([fld])
        End Function
        Public Shared Function [fle](ParamArray args As Object()) As String
            Return NameOf([fle])
        End Function
        Public Shared Function [flf](ParamArray args As Object()) As String
            Return NameOf([flf])
        End Function
        Public Shared Function [flg](ParamArray args As Object()) As String
            Return NameOf([flg])
        End Function
        Public Shared Function [flh](ParamArray args As Object()) As String
            Return NameOf([flh])
        End Function
        Public Shared Function [fli](ParamArray args As Object()) As String
            Return NameOf([fli])
        End Function
        Public Shared Function [flj](ParamArray args As Object()) As String
            Return NameOf([flj])
        End Function
        Public Shared Function [flk](ParamArray args As Object()) As String
            Return NameOf([flk])
        End Function
        Public Shared Function [fll](ParamArray args As Object()) As String
            Return NameOf([fll])
        End Function
        Public Shared Function [flm](ParamArray args As Object()) As String
            Return NameOf([flm])
        End Function
        Public Shared Function [fln](ParamArray args As Object()) As String
            Return NameOf([fln])
        End Function
        Public Shared Function [flo](ParamArray args As Object()) As String
            Return NameOf([flo])
        End Function
        Public Shared Function [flp](ParamArray args As Object()) As String
            Return NameOf([flp])
        End Function
        Public Shared Function [flq](ParamArray args As Object()) As String
            Return NameOf([flq])
        End Function
        Public Shared Function [flr](ParamArray args As Object()) As String
            Return NameOf([flr])
        End Function
        Public Shared Function [fls](ParamArray args As Object()) As String
            Return NameOf([fls])
        End Function
        Public Shared Function [flt](ParamArray args As Object()) As String
            Return NameOf([flt])
        End Function
        Public Shared Function [flu](ParamArray args As Object()) As String
            Return NameOf([flu])
        End Function
        Public Shared Function [flv](ParamArray args As Object()) As String
            Return NameOf([flv])
        End Function
        Public Shared Function [flw](ParamArray args As Object()) As String
            Return NameOf([flw])
        End Function
        Public Shared Function [flx](ParamArray args As Object()) As String
            Return NameOf([flx])
        End Function
        Public Shared Function [fly](ParamArray args As Object()) As String
            Return NameOf([fly])
        End Function
        Public Shared Function [flz](ParamArray args As Object()) As String
            Return NameOf([flz])
        End Function
        Public Shared Function [fma](ParamArray args As Object()) As String
            Return NameOf([fma])
        End Function
        Public Shared Function [fmb](ParamArray args As Object()) As String
            Return NameOf([fmb])
        End Function
        Public Shared Function [fmc](ParamArray args As Object()) As String
            Return NameOf([fmc])
        End Function
        Public Shared Function [fmd](ParamArray args As Object()) As String
            Return NameOf([fmd])
        End Function
        Public Shared Function [fme](ParamArray args As Object()) As String
            Return NameOf([fme])
        End Function
        Public Shared Function [fmf](ParamArray args As Object()) As String
            Return NameOf([fmf])
        End Function
        Public Shared Function [fmg](ParamArray args As Object()) As String
            Return NameOf([fmg])
        End Function
        Public Shared Function [fmh](ParamArray args As Object()) As String
            Return NameOf([fmh])
        End Function
        Public Shared Function [fmi](ParamArray args As Object()) As String
            Return NameOf([fmi])
        End Function
        Public Shared Function [fmj](ParamArray args As Object()) As String
            Return NameOf([fmj])
        End Function
        Public Shared Function [hml](ParamArray args As Object()) As String
            Return NameOf([hml])
        End Function
        Public Shared Function [ªΑ](ParamArray args As Object()) As String
            Return NameOf([ªΑ])
        End Function
        Public Shared Function [ªΕ](ParamArray args As Object()) As String
            Return NameOf([ªΕ])
        End Function
        Public Shared Function [ªΖ](ParamArray args As Object()) As String
            Return NameOf([ªΖ])
        End Function
        Public Shared Function [ªγ](ParamArray args As Object()) As String
            Return NameOf([ªγ])
        End Function
        Public Shared Function [љ](ParamArray args As Object()) As String
            Return NameOf([љ])
        End Function

    End Class
End Namespace
