' String table that the code reads and that no file holds: each member returns its own name (placeholder).

Friend NotInheritable Class ColumnParameters
    Public Shared Function [ADDED_IN_RECYCLE_BIN]() As String
        Return NameOf([ADDED_IN_RECYCLE_BIN])
    End Function
    Public Shared Function [APPROVAL_STATUS]() As String
        Return NameOf([APPROVAL_STATUS])
    End Function
    Public Shared Function [APPROVED]() As String
        Return NameOf([APPROVED])
    End Function
    Public Shared Function [AVAILABLE]() As String
        Return NameOf([AVAILABLE])
    End Function
    Public Shared Function [CHECK_IN]() As String
        Return NameOf([CHECK_IN])
    End Function
    Public Shared Function [CHECK_OUT]() As String
        Return NameOf([CHECK_OUT])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_COMMENT]() As String
        Return NameOf([CONTAINS_CONFLICTED_COMMENT])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_COMMENTSET]() As String
        Return NameOf([CONTAINS_CONFLICTED_COMMENTSET])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_FILE]() As String
        Return NameOf([CONTAINS_CONFLICTED_FILE])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_FILE_ITEM]() As String
        Return NameOf([CONTAINS_CONFLICTED_FILE_ITEM])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_FOLDER]() As String
        Return NameOf([CONTAINS_CONFLICTED_FOLDER])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_ITEM]() As String
        Return NameOf([CONTAINS_CONFLICTED_ITEM])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_RECORD]() As String
        Return NameOf([CONTAINS_CONFLICTED_RECORD])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_WEB]() As String
        Return NameOf([CONTAINS_CONFLICTED_WEB])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_WEB_FILE]() As String
        Return NameOf([CONTAINS_CONFLICTED_WEB_FILE])
    End Function
    Public Shared Function [CONTAINS_CONFLICTED_WEB_ITEM]() As String
        Return NameOf([CONTAINS_CONFLICTED_WEB_ITEM])
    End Function
    Public Shared Function [CONTENT_TYPE]() As String
        Return NameOf([CONTENT_TYPE])
    End Function
    Public Shared Function [CONTENT_TYPEID]() As String
        Return NameOf([CONTENT_TYPEID])
    End Function
    Public Shared Function [DATE_CHECKED_OUT]() As String
        Return NameOf([DATE_CHECKED_OUT])
    End Function
    Public Shared Function [DATE_OF_APPROVAL]() As String
        Return NameOf([DATE_OF_APPROVAL])
    End Function
    Public Shared Function [DECLARED]() As String
        Return NameOf([DECLARED])
    End Function
    Public Shared Function [DECLARED_PENDING]() As String
        Return NameOf([DECLARED_PENDING])
    End Function
    Public Shared Function [DECLARING]() As String
        Return NameOf([DECLARING])
    End Function
    Public Shared Function [DOCUMENT_TEMPLATE]() As String
        Return NameOf([DOCUMENT_TEMPLATE])
    End Function
    Public Shared Function [DOWNLOADED]() As String
        Return NameOf([DOWNLOADED])
    End Function
    Public Shared Function [DOWNLOADED_BUT_EDITED]() As String
        Return NameOf([DOWNLOADED_BUT_EDITED])
    End Function
    Public Shared Function [EXPLORER_VIEW]() As String
        Return NameOf([EXPLORER_VIEW])
    End Function
    Public Shared Function [FAILED]() As String
        Return NameOf([FAILED])
    End Function
    Public Shared Function [FILE_CHECKED_IN]() As String
        Return NameOf([FILE_CHECKED_IN])
    End Function
    Public Shared Function [FILE_CHECKED_OUT]() As String
        Return NameOf([FILE_CHECKED_OUT])
    End Function
    Public Shared Function [FILE_DELETED]() As String
        Return NameOf([FILE_DELETED])
    End Function
    Public Shared Function [FILE_DELETING]() As String
        Return NameOf([FILE_DELETING])
    End Function
    Public Shared Function [FILE_DENIED]() As String
        Return NameOf([FILE_DENIED])
    End Function
    Public Shared Function [FOLDER_CHECKED_OUT]() As String
        Return NameOf([FOLDER_CHECKED_OUT])
    End Function
    Public Shared Function [FOLDER_DENIED]() As String
        Return NameOf([FOLDER_DENIED])
    End Function
    Public Shared Function [FOLDER_DOWNLOADED]() As String
        Return NameOf([FOLDER_DOWNLOADED])
    End Function
    Public Shared Function [IMAGE_CREATE_DATE]() As String
        Return NameOf([IMAGE_CREATE_DATE])
    End Function
    Public Shared Function [ITEM_CHECKED_IN]() As String
        Return NameOf([ITEM_CHECKED_IN])
    End Function
    Public Shared Function [ITEM_CHECKED_OUT]() As String
        Return NameOf([ITEM_CHECKED_OUT])
    End Function
    Public Shared Function [ITEM_DENIED]() As String
        Return NameOf([ITEM_DENIED])
    End Function
    Public Shared Function [ITEM_DOWNLOADED]() As String
        Return NameOf([ITEM_DOWNLOADED])
    End Function
    Public Shared Function [ITEM_FILE_DELETED]() As String
        Return NameOf([ITEM_FILE_DELETED])
    End Function
    Public Shared Function [MARKED_DELETE_INPROGRESS]() As String
        Return NameOf([MARKED_DELETE_INPROGRESS])
    End Function
    Public Shared Function [NO]() As String
        Return NameOf([NO])
    End Function
    Public Shared Function [NO_PROCESS_CONTENT]() As String
        Return NameOf([NO_PROCESS_CONTENT])
    End Function
    Public Shared Function [PART_DOWNLOADED]() As String
        Return NameOf([PART_DOWNLOADED])
    End Function
    Public Shared Function [PART_DOWNLOADED_QUARANTINED]() As String
        Return NameOf([PART_DOWNLOADED_QUARANTINED])
    End Function
    Public Shared Function [PREPARED]() As String
        Return NameOf([PREPARED])
    End Function
    Public Shared Function [READ_SECURITY]() As String
        Return NameOf([READ_SECURITY])
    End Function
    Public Shared Function [RECORD_DECLARING]() As String
        Return NameOf([RECORD_DECLARING])
    End Function
    Public Shared Function [RECORD_DELETED]() As String
        Return NameOf([RECORD_DELETED])
    End Function
    Public Shared Function [RECORD_DELETING]() As String
        Return NameOf([RECORD_DELETING])
    End Function
    Public Shared Function [RELATED_CONTENT_TYPE]() As String
        Return NameOf([RELATED_CONTENT_TYPE])
    End Function
    Public Shared Function [RELATED_CONTENT_TYPEID]() As String
        Return NameOf([RELATED_CONTENT_TYPEID])
    End Function
    Public Shared Function [WRITE_SECURITY]() As String
        Return NameOf([WRITE_SECURITY])
    End Function
    Public Shared Function [YES]() As String
        Return NameOf([YES])
    End Function
End Class

Friend NotInheritable Class Messages
    Public Shared Function [AllListsInventoryText]() As String
        Return NameOf([AllListsInventoryText])
    End Function
    Public Shared Function [AppName]() As String
        Return NameOf([AppName])
    End Function
    Public Shared Function [BrowseChildUsageReports]() As String
        Return NameOf([BrowseChildUsageReports])
    End Function
    Public Shared Function [BrowseContents]() As String
        Return NameOf([BrowseContents])
    End Function
    Public Shared Function [BrowseRoleDefinition]() As String
        Return NameOf([BrowseRoleDefinition])
    End Function
    Public Shared Function [BrowseSearch]() As String
        Return NameOf([BrowseSearch])
    End Function
    Public Shared Function [CloseButton]() As String
        Return NameOf([CloseButton])
    End Function
    Public Shared Function [ColumnIsHidden]() As String
        Return NameOf([ColumnIsHidden])
    End Function
    Public Shared Function [ComputeSizeProcess]() As String
        Return NameOf([ComputeSizeProcess])
    End Function
    Public Shared Function [ContentDatabaseURL]() As String
        Return NameOf([ContentDatabaseURL])
    End Function
    Public Shared Function [CredentialsDialogCaption]() As String
        Return NameOf([CredentialsDialogCaption])
    End Function
    Public Shared Function [DataFileAddRowToGrid]() As String
        Return NameOf([DataFileAddRowToGrid])
    End Function
    Public Shared Function [DataFileShowNext]() As String
        Return NameOf([DataFileShowNext])
    End Function
    Public Shared Function [DataFileShowPrevious]() As String
        Return NameOf([DataFileShowPrevious])
    End Function
    Public Shared Function [DataShow]() As String
        Return NameOf([DataShow])
    End Function
    Public Shared Function [DataViewerErrorSource]() As String
        Return NameOf([DataViewerErrorSource])
    End Function
    Public Shared Function [DefaultAzmanConfiguration]() As String
        Return NameOf([DefaultAzmanConfiguration])
    End Function
    Public Shared Function [DocumentVersioningView]() As String
        Return NameOf([DocumentVersioningView])
    End Function
    Public Shared Function [DocumentVersioningViewDescription]() As String
        Return NameOf([DocumentVersioningViewDescription])
    End Function
    Public Shared Function [ErrorShowMetadata]() As String
        Return NameOf([ErrorShowMetadata])
    End Function
    Public Shared Function [FileExportText]() As String
        Return NameOf([FileExportText])
    End Function
    Public Shared Function [FileOptionLeveAsIs]() As String
        Return NameOf([FileOptionLeveAsIs])
    End Function
    Public Shared Function [FileOptionMajorcheckin]() As String
        Return NameOf([FileOptionMajorcheckin])
    End Function
    Public Shared Function [FileOptionMinorcheckin]() As String
        Return NameOf([FileOptionMinorcheckin])
    End Function
    Public Shared Function [FileOptionUseSourceVersioning]() As String
        Return NameOf([FileOptionUseSourceVersioning])
    End Function
    Public Shared Function [FileSizeColumn]() As String
        Return NameOf([FileSizeColumn])
    End Function
    Public Shared Function [Font]() As String
        Return NameOf([Font])
    End Function
    Public Shared Function [FormTitleForm]() As String
        Return NameOf([FormTitleForm])
    End Function
    Public Shared Function [ForwardSlash]() As String
        Return NameOf([ForwardSlash])
    End Function
    Public Shared Function [GenericAddColumnTitle]() As String
        Return NameOf([GenericAddColumnTitle])
    End Function
    Public Shared Function [ItemSizeColumn]() As String
        Return NameOf([ItemSizeColumn])
    End Function
    Public Shared Function [Kbytes]() As String
        Return NameOf([Kbytes])
    End Function
    Public Shared Function [ProcessManagementCompilingResult]() As String
        Return NameOf([ProcessManagementCompilingResult])
    End Function
    Public Shared Function [ProcessManagementCompilingStatistics]() As String
        Return NameOf([ProcessManagementCompilingStatistics])
    End Function
    Public Shared Function [ProcessManagementContinuingAPISettingsLogExport]() As String
        Return NameOf([ProcessManagementContinuingAPISettingsLogExport])
    End Function
    Public Shared Function [ProcessManagementContinuingTaskActivityLogExport]() As String
        Return NameOf([ProcessManagementContinuingTaskActivityLogExport])
    End Function
    Public Shared Function [ProcessManagementContinuingUserPropertyMappingExport]() As String
        Return NameOf([ProcessManagementContinuingUserPropertyMappingExport])
    End Function
    Public Shared Function [ProcessManagementNoDataAvailable]() As String
        Return NameOf([ProcessManagementNoDataAvailable])
    End Function
    Public Shared Function [ProcessManagementNoDataToExport]() As String
        Return NameOf([ProcessManagementNoDataToExport])
    End Function
    Public Shared Function [ProcessManagementPreparingResult]() As String
        Return NameOf([ProcessManagementPreparingResult])
    End Function
    Public Shared Function [ProcessManagementPreparingStatistics]() As String
        Return NameOf([ProcessManagementPreparingStatistics])
    End Function
    Public Shared Function [ProcessManagementStatisticsFormat]() As String
        Return NameOf([ProcessManagementStatisticsFormat])
    End Function
    Public Shared Function [ProcessStatusCompletedStatistics]() As String
        Return NameOf([ProcessStatusCompletedStatistics])
    End Function
    Public Shared Function [ProcessStatusComputingStatistics]() As String
        Return NameOf([ProcessStatusComputingStatistics])
    End Function
    Public Shared Function [ProcessStatusRowCount]() As String
        Return NameOf([ProcessStatusRowCount])
    End Function
    Public Shared Function [RemoveItemsWithAugment]() As String
        Return NameOf([RemoveItemsWithAugment])
    End Function
    Public Shared Function [RequestErrorMessage]() As String
        Return NameOf([RequestErrorMessage])
    End Function
    Public Shared Function [RowNumberRangeDelimiter]() As String
        Return NameOf([RowNumberRangeDelimiter])
    End Function
    Public Shared Function [RowNumberTotalRowsDelimiter]() As String
        Return NameOf([RowNumberTotalRowsDelimiter])
    End Function
    Public Shared Function [SearchDatabaseURL]() As String
        Return NameOf([SearchDatabaseURL])
    End Function
    Public Shared Function [SelectItemsForDeleteWithPercent]() As String
        Return NameOf([SelectItemsForDeleteWithPercent])
    End Function
    Public Shared Function [ShowDataViewerErrorTitle]() As String
        Return NameOf([ShowDataViewerErrorTitle])
    End Function
    Public Shared Function [ShowSize]() As String
        Return NameOf([ShowSize])
    End Function
    Public Shared Function [ShowWebURLColumn]() As String
        Return NameOf([ShowWebURLColumn])
    End Function
    Public Shared Function [SiteCollectionCache]() As String
        Return NameOf([SiteCollectionCache])
    End Function
    Public Shared Function [SiteStatistics]() As String
        Return NameOf([SiteStatistics])
    End Function
    Public Shared Function [SiteTemplateName]() As String
        Return NameOf([SiteTemplateName])
    End Function
    Public Shared Function [SiteUrl]() As String
        Return NameOf([SiteUrl])
    End Function
    Public Shared Function [SizeColumn]() As String
        Return NameOf([SizeColumn])
    End Function
    Public Shared Function [SizeLabel]() As String
        Return NameOf([SizeLabel])
    End Function
    Public Shared Function [SizeWithoutOverheadLabel]() As String
        Return NameOf([SizeWithoutOverheadLabel])
    End Function
    Public Shared Function [UnescapeDataStringLogDescription]() As String
        Return NameOf([UnescapeDataStringLogDescription])
    End Function
    Public Shared Function [UnescapeDataStringLogTitle]() As String
        Return NameOf([UnescapeDataStringLogTitle])
    End Function
    Public Shared Function [XPlicaTaskUIManagement]() As String
        Return NameOf([XPlicaTaskUIManagement])
    End Function
End Class

Friend NotInheritable Class LocalText
    Public Shared Function [DisplaySchedDesc]() As String
        Return NameOf([DisplaySchedDesc])
    End Function
    Public Shared Function [IAtLogonScheduleTask]() As String
        Return NameOf([IAtLogonScheduleTask])
    End Function
    Public Shared Function [IAtStartupScheduleTask]() As String
        Return NameOf([IAtStartupScheduleTask])
    End Function
    Public Shared Function [IDailyRunSchedule]() As String
        Return NameOf([IDailyRunSchedule])
    End Function
    Public Shared Function [IMonthlyRunSchedule]() As String
        Return NameOf([IMonthlyRunSchedule])
    End Function
    Public Shared Function [IOnIdleScheduleTask]() As String
        Return NameOf([IOnIdleScheduleTask])
    End Function
    Public Shared Function [IOnceScheduleTask]() As String
        Return NameOf([IOnceScheduleTask])
    End Function
    Public Shared Function [IWeeklyRunSchedule]() As String
        Return NameOf([IWeeklyRunSchedule])
    End Function
    Public Shared Function [NewTask]() As String
        Return NameOf([NewTask])
    End Function
    Public Shared Function [Task]() As String
        Return NameOf([Task])
    End Function
    Public Shared Function [TaskAt]() As String
        Return NameOf([TaskAt])
    End Function
    Public Shared Function [Theresult]() As String
        Return NameOf([Theresult])
    End Function
    Public Shared Function [UsePersistantWebSsoOption1]() As String
        Return NameOf([UsePersistantWebSsoOption1])
    End Function
    Public Shared Function [Withspace]() As String
        Return NameOf([Withspace])
    End Function
    Public Shared Function [allmonths]() As String
        Return NameOf([allmonths])
    End Function
    Public Shared Function [daily]() As String
        Return NameOf([daily])
    End Function
    Public Shared Function [day]() As String
        Return NameOf([day])
    End Function
    Public Shared Function [days]() As String
        Return NameOf([days])
    End Function
    Public Shared Function [endends]() As String
        Return NameOf([endends])
    End Function
    Public Shared Function [ending]() As String
        Return NameOf([ending])
    End Function
    Public Shared Function [every]() As String
        Return NameOf([every])
    End Function
    Public Shared Function [every_day]() As String
        Return NameOf([every_day])
    End Function
    Public Shared Function [every_week]() As String
        Return NameOf([every_week])
    End Function
    Public Shared Function [fri]() As String
        Return NameOf([fri])
    End Function
    Public Shared Function [hourstask]() As String
        Return NameOf([hourstask])
    End Function
    Public Shared Function [minutestask]() As String
        Return NameOf([minutestask])
    End Function
    Public Shared Function [mon]() As String
        Return NameOf([mon])
    End Function
    Public Shared Function [monthly]() As String
        Return NameOf([monthly])
    End Function
    Public Shared Function [ofthe]() As String
        Return NameOf([ofthe])
    End Function
    Public Shared Function [ones]() As String
        Return NameOf([ones])
    End Function
    Public Shared Function [sat]() As String
        Return NameOf([sat])
    End Function
    Public Shared Function [space]() As String
        Return NameOf([space])
    End Function
    Public Shared Function [start]() As String
        Return NameOf([start])
    End Function
    Public Shared Function [startsuser]() As String
        Return NameOf([startsuser])
    End Function
    Public Shared Function [startsyste]() As String
        Return NameOf([startsyste])
    End Function
    Public Shared Function [sun]() As String
        Return NameOf([sun])
    End Function
    Public Shared Function [thu]() As String
        Return NameOf([thu])
    End Function
    Public Shared Function [tue]() As String
        Return NameOf([tue])
    End Function
    Public Shared Function [wed]() As String
        Return NameOf([wed])
    End Function
    Public Shared Function [weeks]() As String
        Return NameOf([weeks])
    End Function
    Public Shared Function [whenidle]() As String
        Return NameOf([whenidle])
    End Function
End Class

Friend NotInheritable Class ColumnNames
    Public Shared Function [AUDIENCE]() As String
        Return NameOf([AUDIENCE])
    End Function
    Public Shared Function [COMMENTS]() As String
        Return NameOf([COMMENTS])
    End Function
    Public Shared Function [CREATED]() As String
        Return NameOf([CREATED])
    End Function
    Public Shared Function [CREATED_BY]() As String
        Return NameOf([CREATED_BY])
    End Function
    Public Shared Function [CborBaseType]() As String
        Return NameOf([CborBaseType])
    End Function
    Public Shared Function [DIR_LEAF_NAME]() As String
        Return NameOf([DIR_LEAF_NAME])
    End Function
    Public Shared Function [DOCUMENT_TEMPLATE_URL]() As String
        Return NameOf([DOCUMENT_TEMPLATE_URL])
    End Function
    Public Shared Function [EMAIL_HEADER_FROM]() As String
        Return NameOf([EMAIL_HEADER_FROM])
    End Function
    Public Shared Function [EMAIL_HEADER_TO]() As String
        Return NameOf([EMAIL_HEADER_TO])
    End Function
    Public Shared Function [FILE_DIRECTORY]() As String
        Return NameOf([FILE_DIRECTORY])
    End Function
    Public Shared Function [FILE_NAME]() As String
        Return NameOf([FILE_NAME])
    End Function
    Public Shared Function [FILE_TYPE]() As String
        Return NameOf([FILE_TYPE])
    End Function
    Public Shared Function [FOLDER_ID]() As String
        Return NameOf([FOLDER_ID])
    End Function
    Public Shared Function [FileLeafRef]() As String
        Return NameOf([FileLeafRef])
    End Function
    Public Shared Function [FileRef]() As String
        Return NameOf([FileRef])
    End Function
    Public Shared Function [FolderType]() As String
        Return NameOf([FolderType])
    End Function
    Public Shared Function [ID]() As String
        Return NameOf([ID])
    End Function
    Public Shared Function [IMAGE_DATE_CREATED]() As String
        Return NameOf([IMAGE_DATE_CREATED])
    End Function
    Public Shared Function [IMAGE_DATE_PRIVATE]() As String
        Return NameOf([IMAGE_DATE_PRIVATE])
    End Function
    Public Shared Function [MODIFIED]() As String
        Return NameOf([MODIFIED])
    End Function
    Public Shared Function [MODIFIED_BY]() As String
        Return NameOf([MODIFIED_BY])
    End Function
    Public Shared Function [READ_SECURITY]() As String
        Return NameOf([READ_SECURITY])
    End Function
    Public Shared Function [REASON_FILE_REMOVED]() As String
        Return NameOf([REASON_FILE_REMOVED])
    End Function
    Public Shared Function [RECORD_DECLARED_BY]() As String
        Return NameOf([RECORD_DECLARED_BY])
    End Function
    Public Shared Function [RECORD_DECLARED_DATE]() As String
        Return NameOf([RECORD_DECLARED_DATE])
    End Function
    Public Shared Function [REPOSITORY_FILE_DOCUMENT_IDENTITY]() As String
        Return NameOf([REPOSITORY_FILE_DOCUMENT_IDENTITY])
    End Function
    Public Shared Function [STATUS_FILE]() As String
        Return NameOf([STATUS_FILE])
    End Function
    Public Shared Function [WEB_ID]() As String
        Return NameOf([WEB_ID])
    End Function
End Class

Friend NotInheritable Class DialogState
    Public Shared Function [DatabaseErrorOnOpeningInitialDBMessage]() As String
        Return NameOf([DatabaseErrorOnOpeningInitialDBMessage])
    End Function
    Public Shared Function [Destination]() As String
        Return NameOf([Destination])
    End Function
    Public Shared Function [Error]() As String
        Return NameOf([Error])
    End Function
    Public Shared Function [ErrorMessageFileNotAvailable]() As String
        Return NameOf([ErrorMessageFileNotAvailable])
    End Function
    Public Shared Function [ErrorReadQuery]() As String
        Return NameOf([ErrorReadQuery])
    End Function
    Public Shared Function [FailedItemsLabelMidContent]() As String
        Return NameOf([FailedItemsLabelMidContent])
    End Function
    Public Shared Function [FailedItemsLabelMidContent1]() As String
        Return NameOf([FailedItemsLabelMidContent1])
    End Function
    Public Shared Function [FailedItemsLabelMidContent2]() As String
        Return NameOf([FailedItemsLabelMidContent2])
    End Function
    Public Shared Function [Include]() As String
        Return NameOf([Include])
    End Function
    Public Shared Function [InitializeAllListCacheErrors]() As String
        Return NameOf([InitializeAllListCacheErrors])
    End Function
    Public Shared Function [LabelNoItemsAvailable]() As String
        Return NameOf([LabelNoItemsAvailable])
    End Function
    Public Shared Function [ReimportTaskWatcherTotalItemsTextBoxEndText]() As String
        Return NameOf([ReimportTaskWatcherTotalItemsTextBoxEndText])
    End Function
    Public Shared Function [ReimportTotalItems]() As String
        Return NameOf([ReimportTotalItems])
    End Function
    Public Shared Function [Remarks]() As String
        Return NameOf([Remarks])
    End Function
    Public Shared Function [SearchData]() As String
        Return NameOf([SearchData])
    End Function
    Public Shared Function [SearchQueryByParentSourceIndex]() As String
        Return NameOf([SearchQueryByParentSourceIndex])
    End Function
    Public Shared Function [SearchQuerySourceIndexBracketEnding]() As String
        Return NameOf([SearchQuerySourceIndexBracketEnding])
    End Function
    Public Shared Function [SelectActivitiesDialogTitle]() As String
        Return NameOf([SelectActivitiesDialogTitle])
    End Function
    Public Shared Function [SelectingItemsFailures]() As String
        Return NameOf([SelectingItemsFailures])
    End Function
    Public Shared Function [Source]() As String
        Return NameOf([Source])
    End Function
    Public Shared Function [SourceIndex]() As String
        Return NameOf([SourceIndex])
    End Function
    Public Shared Function [SourceLoading]() As String
        Return NameOf([SourceLoading])
    End Function
    Public Shared Function [Status]() As String
        Return NameOf([Status])
    End Function
    Public Shared Function [TotalItemsLabelFirstContent]() As String
        Return NameOf([TotalItemsLabelFirstContent])
    End Function
    Public Shared Function [Version]() As String
        Return NameOf([Version])
    End Function
End Class

Friend NotInheritable Class ExceptionMessages
    Public Shared Function [BlankSet]() As String
        Return NameOf([BlankSet])
    End Function
    Public Shared Function [ColorChange]() As String
        Return NameOf([ColorChange])
    End Function
    Public Shared Function [DeserializeGroups]() As String
        Return NameOf([DeserializeGroups])
    End Function
    Public Shared Function [DisplaySchedDesc]() As String
        Return NameOf([DisplaySchedDesc])
    End Function
    Public Shared Function [EvaluateMigrationProvider]() As String
        Return NameOf([EvaluateMigrationProvider])
    End Function
    Public Shared Function [FindAndSelectProfie]() As String
        Return NameOf([FindAndSelectProfie])
    End Function
    Public Shared Function [InitStartPicker]() As String
        Return NameOf([InitStartPicker])
    End Function
    Public Shared Function [InitializeScheduleSettings]() As String
        Return NameOf([InitializeScheduleSettings])
    End Function
    Public Shared Function [InvalidateConnectBoxes]() As String
        Return NameOf([InvalidateConnectBoxes])
    End Function
    Public Shared Function [InvalidateRunAsText]() As String
        Return NameOf([InvalidateRunAsText])
    End Function
    Public Shared Function [ProcessGroup]() As String
        Return NameOf([ProcessGroup])
    End Function
    Public Shared Function [SaveConnectSettings]() As String
        Return NameOf([SaveConnectSettings])
    End Function
    Public Shared Function [SaveScheduleSettings]() As String
        Return NameOf([SaveScheduleSettings])
    End Function
    Public Shared Function [SerializeGroups]() As String
        Return NameOf([SerializeGroups])
    End Function
    Public Shared Function [SetCategoryColor]() As String
        Return NameOf([SetCategoryColor])
    End Function
    Public Shared Function [SetCategoryColor2]() As String
        Return NameOf([SetCategoryColor2])
    End Function
End Class

Friend NotInheritable Class UIMessages
    Public Shared Function [About]() As String
        Return NameOf([About])
    End Function
    Public Shared Function [AddFields]() As String
        Return NameOf([AddFields])
    End Function
    Public Shared Function [Batch]() As String
        Return NameOf([Batch])
    End Function
    Public Shared Function [BatchFile]() As String
        Return NameOf([BatchFile])
    End Function
    Public Shared Function [ComputerFilesSource]() As String
        Return NameOf([ComputerFilesSource])
    End Function
    Public Shared Function [ComputerFilesSourceFile]() As String
        Return NameOf([ComputerFilesSourceFile])
    End Function
    Public Shared Function [Copy]() As String
        Return NameOf([Copy])
    End Function
    Public Shared Function [ExportDataFileNotFound]() As String
        Return NameOf([ExportDataFileNotFound])
    End Function
    Public Shared Function [ExportList]() As String
        Return NameOf([ExportList])
    End Function
    Public Shared Function [ExportListFile]() As String
        Return NameOf([ExportListFile])
    End Function
    Public Shared Function [LookupTableAutonumberedValues]() As String
        Return NameOf([LookupTableAutonumberedValues])
    End Function
    Public Shared Function [LookupTableAutonumberedValuesFile]() As String
        Return NameOf([LookupTableAutonumberedValuesFile])
    End Function
    Public Shared Function [TaskDetails]() As String
        Return NameOf([TaskDetails])
    End Function
    Public Shared Function [Websso]() As String
        Return NameOf([Websso])
    End Function
    Public Shared Function [WebssoFile]() As String
        Return NameOf([WebssoFile])
    End Function
End Class

Friend NotInheritable Class AdvFilter
    Public Shared Function [AND]() As String
        Return NameOf([AND])
    End Function
    Public Shared Function [AND_OPERATOR]() As String
        Return NameOf([AND_OPERATOR])
    End Function
    Public Shared Function [BASE_RULES_INTERNAL_RULE]() As String
        Return NameOf([BASE_RULES_INTERNAL_RULE])
    End Function
    Public Shared Function [DATE_IDENTIFIER]() As String
        Return NameOf([DATE_IDENTIFIER])
    End Function
    Public Shared Function [HAS_CHANGED]() As String
        Return NameOf([HAS_CHANGED])
    End Function
    Public Shared Function [HAS_CHANGED_INTERNAL_RULE]() As String
        Return NameOf([HAS_CHANGED_INTERNAL_RULE])
    End Function
    Public Shared Function [LEFT_PARAN]() As String
        Return NameOf([LEFT_PARAN])
    End Function
    Public Shared Function [NULL_INTERNAL_RULE]() As String
        Return NameOf([NULL_INTERNAL_RULE])
    End Function
    Public Shared Function [OR]() As String
        Return NameOf([OR])
    End Function
    Public Shared Function [OR_OPERATOR]() As String
        Return NameOf([OR_OPERATOR])
    End Function
    Public Shared Function [RIGHT_PARAN]() As String
        Return NameOf([RIGHT_PARAN])
    End Function
    Public Shared Function [SPACE]() As String
        Return NameOf([SPACE])
    End Function
    Public Shared Function [STATIC_INTERNAL_RULE]() As String
        Return NameOf([STATIC_INTERNAL_RULE])
    End Function
    Public Shared Function [WAS]() As String
        Return NameOf([WAS])
    End Function
    Public Shared Function [WAS_OF_VALUE]() As String
        Return NameOf([WAS_OF_VALUE])
    End Function
End Class

Friend NotInheritable Class LanguageText
    Public Shared Function [AlreadyExists]() As String
        Return NameOf([AlreadyExists])
    End Function
    Public Shared Function [CreateTemplateExceptionLogMessage]() As String
        Return NameOf([CreateTemplateExceptionLogMessage])
    End Function
    Public Shared Function [CreatingTemplate]() As String
        Return NameOf([CreatingTemplate])
    End Function
    Public Shared Function [DefaultTemplate]() As String
        Return NameOf([DefaultTemplate])
    End Function
    Public Shared Function [InvalidCharacters]() As String
        Return NameOf([InvalidCharacters])
    End Function
    Public Shared Function [PleaseTypeTemplateNameThatYouWantToUse]() As String
        Return NameOf([PleaseTypeTemplateNameThatYouWantToUse])
    End Function
    Public Shared Function [SystemTemplate]() As String
        Return NameOf([SystemTemplate])
    End Function
    Public Shared Function [TemplateNameInvalid]() As String
        Return NameOf([TemplateNameInvalid])
    End Function
    Public Shared Function [TemplateNameMustBeLessThanOrequalTo100Characters]() As String
        Return NameOf([TemplateNameMustBeLessThanOrequalTo100Characters])
    End Function
    Public Shared Function [TemplateNameMustNotContainDefault]() As String
        Return NameOf([TemplateNameMustNotContainDefault])
    End Function
    Public Shared Function [TemplateNameNotAllowed]() As String
        Return NameOf([TemplateNameNotAllowed])
    End Function
    Public Shared Function [TemplateNameNotStartingWithDefault]() As String
        Return NameOf([TemplateNameNotStartingWithDefault])
    End Function
    Public Shared Function [TemplateString]() As String
        Return NameOf([TemplateString])
    End Function
End Class

Friend NotInheritable Class StringConstants
    Public Shared Function [DLGMSG_07]() As String
        Return NameOf([DLGMSG_07])
    End Function
    Public Shared Function [DLGMSG_09]() As String
        Return NameOf([DLGMSG_09])
    End Function
    Public Shared Function [ENTRIES_FOUND]() As String
        Return NameOf([ENTRIES_FOUND])
    End Function
    Public Shared Function [LOG_CATEGORY]() As String
        Return NameOf([LOG_CATEGORY])
    End Function
    Public Shared Function [LOG_CATEGORY2]() As String
        Return NameOf([LOG_CATEGORY2])
    End Function
    Public Shared Function [LOG_CATEGORY3]() As String
        Return NameOf([LOG_CATEGORY3])
    End Function
    Public Shared Function [LOG_MESSAGE]() As String
        Return NameOf([LOG_MESSAGE])
    End Function
    Public Shared Function [LOG_SOURCE]() As String
        Return NameOf([LOG_SOURCE])
    End Function
    Public Shared Function [LOOKUPFILE_RETREIVAL_ERROR]() As String
        Return NameOf([LOOKUPFILE_RETREIVAL_ERROR])
    End Function
    Public Shared Function [ROW_VALIDATION_STARTED]() As String
        Return NameOf([ROW_VALIDATION_STARTED])
    End Function
    Public Shared Function [TASK_TYPE_BATCH]() As String
        Return NameOf([TASK_TYPE_BATCH])
    End Function
    Public Shared Function [xls]() As String
        Return NameOf([xls])
    End Function
    Public Shared Function [xlsx]() As String
        Return NameOf([xlsx])
    End Function
End Class

Friend NotInheritable Class ErrorMessages
    Public Shared Function [InvalidDate]() As String
        Return NameOf([InvalidDate])
    End Function
    Public Shared Function [InvalidTaskChars]() As String
        Return NameOf([InvalidTaskChars])
    End Function
    Public Shared Function [InvalidUser]() As String
        Return NameOf([InvalidUser])
    End Function
    Public Shared Function [InvalidWeek]() As String
        Return NameOf([InvalidWeek])
    End Function
    Public Shared Function [ScheduleTaskNot]() As String
        Return NameOf([ScheduleTaskNot])
    End Function
    Public Shared Function [ScheduleTaskNotNew]() As String
        Return NameOf([ScheduleTaskNotNew])
    End Function
    Public Shared Function [ScheduleTaskNotReoccur]() As String
        Return NameOf([ScheduleTaskNotReoccur])
    End Function
    Public Shared Function [TaskNameAccessibility]() As String
        Return NameOf([TaskNameAccessibility])
    End Function
    Public Shared Function [TaskNameError]() As String
        Return NameOf([TaskNameError])
    End Function
    Public Shared Function [TaskNameLengthLimt]() As String
        Return NameOf([TaskNameLengthLimt])
    End Function
    Public Shared Function [TaskNameRedundancyEnd]() As String
        Return NameOf([TaskNameRedundancyEnd])
    End Function
    Public Shared Function [TaskNameRedundancyStart]() As String
        Return NameOf([TaskNameRedundancyStart])
    End Function
    Public Shared Function [TaskNameValidity]() As String
        Return NameOf([TaskNameValidity])
    End Function
    Public Shared Function [msgDefaultFolderNameLengthExceeded]() As String
        Return NameOf([msgDefaultFolderNameLengthExceeded])
    End Function
    Public Shared Function [msgFrmOptionsLoadFail]() As String
        Return NameOf([msgFrmOptionsLoadFail])
    End Function
    Public Shared Function [msgInvalidFileNameFormat]() As String
        Return NameOf([msgInvalidFileNameFormat])
    End Function
    Public Shared Function [msgNoDefaultFolderName]() As String
        Return NameOf([msgNoDefaultFolderName])
    End Function
End Class

Friend NotInheritable Class MethodName
    Public Shared Function [ADDFILTERWITH]() As String
        Return NameOf([ADDFILTERWITH])
    End Function
    Public Shared Function [ADDLEFTRITHTPARAN]() As String
        Return NameOf([ADDLEFTRITHTPARAN])
    End Function
    Public Shared Function [LOADOPERATOR]() As String
        Return NameOf([LOADOPERATOR])
    End Function
    Public Shared Function [LOADRULES]() As String
        Return NameOf([LOADRULES])
    End Function
    Public Shared Function [OCCURENCE]() As String
        Return NameOf([OCCURENCE])
    End Function
    Public Shared Function [OPERATOR_COMBO_SELECTEDINDEX_CHANGED]() As String
        Return NameOf([OPERATOR_COMBO_SELECTEDINDEX_CHANGED])
    End Function
    Public Shared Function [REMOVELEFTRIGHTPARAN]() As String
        Return NameOf([REMOVELEFTRIGHTPARAN])
    End Function
    Public Shared Function [REMOVESELECTEDITEM]() As String
        Return NameOf([REMOVESELECTEDITEM])
    End Function
    Public Shared Function [SAVE_FILTER_DATA_IN_OUTPUT_XML]() As String
        Return NameOf([SAVE_FILTER_DATA_IN_OUTPUT_XML])
    End Function
    Public Shared Function [VALIDATE]() As String
        Return NameOf([VALIDATE])
    End Function
    Public Shared Function [VALIDATE_CONTROLS]() As String
        Return NameOf([VALIDATE_CONTROLS])
    End Function
    Public Shared Function [VALIDATE_CRITERIA]() As String
        Return NameOf([VALIDATE_CRITERIA])
    End Function
End Class

Friend NotInheritable Class ComparisonOperators
    Public Shared Function [CONTAINS]() As String
        Return NameOf([CONTAINS])
    End Function
    Public Shared Function [GREATER_THAN]() As String
        Return NameOf([GREATER_THAN])
    End Function
    Public Shared Function [GREATER_THAN_OR_EQUALS]() As String
        Return NameOf([GREATER_THAN_OR_EQUALS])
    End Function
    Public Shared Function [HAS_CHANGED]() As String
        Return NameOf([HAS_CHANGED])
    End Function
    Public Shared Function [IS]() As String
        Return NameOf([IS])
    End Function
    Public Shared Function [IS_NOT]() As String
        Return NameOf([IS_NOT])
    End Function
    Public Shared Function [IS_NOT_NULL]() As String
        Return NameOf([IS_NOT_NULL])
    End Function
    Public Shared Function [IS_NULL]() As String
        Return NameOf([IS_NULL])
    End Function
    Public Shared Function [LESS_THAN]() As String
        Return NameOf([LESS_THAN])
    End Function
    Public Shared Function [LESS_THAN_OR_EQUALS]() As String
        Return NameOf([LESS_THAN_OR_EQUALS])
    End Function
    Public Shared Function [LIKE_AFTER]() As String
        Return NameOf([LIKE_AFTER])
    End Function
    Public Shared Function [LIKE_AT]() As String
        Return NameOf([LIKE_AT])
    End Function
    Public Shared Function [LIKE_BEFORE]() As String
        Return NameOf([LIKE_BEFORE])
    End Function
End Class

Friend NotInheritable Class TextConstants
    Public Shared Function [AllTask]() As String
        Return NameOf([AllTask])
    End Function
    Public Shared Function [Blank]() As String
        Return NameOf([Blank])
    End Function
    Public Shared Function [ConnectToOffice365]() As String
        Return NameOf([ConnectToOffice365])
    End Function
    Public Shared Function [Destination2010]() As String
        Return NameOf([Destination2010])
    End Function
    Public Shared Function [Destination365]() As String
        Return NameOf([Destination365])
    End Function
    Public Shared Function [InvalidCharsFormat]() As String
        Return NameOf([InvalidCharsFormat])
    End Function
    Public Shared Function [Seperator]() As String
        Return NameOf([Seperator])
    End Function
    Public Shared Function [Source2010]() As String
        Return NameOf([Source2010])
    End Function
    Public Shared Function [Source365]() As String
        Return NameOf([Source365])
    End Function
    Public Shared Function [TotalTask]() As String
        Return NameOf([TotalTask])
    End Function
    Public Shared Function [UserContextNameAvail]() As String
        Return NameOf([UserContextNameAvail])
    End Function
    Public Shared Function [UserContextNameNotAvail]() As String
        Return NameOf([UserContextNameNotAvail])
    End Function
End Class

Friend NotInheritable Class ReplacedCharacters
    Public Shared Function [BEGIN_CONTAINS]() As String
        Return NameOf([BEGIN_CONTAINS])
    End Function
    Public Shared Function [END_CONTAINS]() As String
        Return NameOf([END_CONTAINS])
    End Function
    Public Shared Function [OR_WITH_COMMA_CHAR]() As String
        Return NameOf([OR_WITH_COMMA_CHAR])
    End Function
    Public Shared Function [PERCENT]() As String
        Return NameOf([PERCENT])
    End Function
    Public Shared Function [RBRACKET]() As String
        Return NameOf([RBRACKET])
    End Function
    Public Shared Function [RPARAN]() As String
        Return NameOf([RPARAN])
    End Function
    Public Shared Function [SPACE_WITH_COMMA_CHAR]() As String
        Return NameOf([SPACE_WITH_COMMA_CHAR])
    End Function
    Public Shared Function [VERTICAL_BAR]() As String
        Return NameOf([VERTICAL_BAR])
    End Function
End Class

Friend NotInheritable Class MsgText
    Public Shared Function [CHECK_THE_VALUE_TYPE]() As String
        Return NameOf([CHECK_THE_VALUE_TYPE])
    End Function
    Public Shared Function [ENSURE_BRACKETS_ARE_PLACED_PROPERLY]() As String
        Return NameOf([ENSURE_BRACKETS_ARE_PLACED_PROPERLY])
    End Function
    Public Shared Function [EXTENSION]() As String
        Return NameOf([EXTENSION])
    End Function
    Public Shared Function [PROVIDE_THE_REQUIRED_VALUE]() As String
        Return NameOf([PROVIDE_THE_REQUIRED_VALUE])
    End Function
    Public Shared Function [SELECT_THE_FIELD]() As String
        Return NameOf([SELECT_THE_FIELD])
    End Function
    Public Shared Function [SELECT_THE_OPERATOR]() As String
        Return NameOf([SELECT_THE_OPERATOR])
    End Function
    Public Shared Function [VALUE]() As String
        Return NameOf([VALUE])
    End Function
End Class

Friend NotInheritable Class FieldTypes
    Public Shared Function [BOOLEAN]() As String
        Return NameOf([BOOLEAN])
    End Function
    Public Shared Function [Choice]() As String
        Return NameOf([Choice])
    End Function
    Public Shared Function [Currency]() As String
        Return NameOf([Currency])
    End Function
    Public Shared Function [DATETIME]() As String
        Return NameOf([DATETIME])
    End Function
    Public Shared Function [FILEREFERENCE]() As String
        Return NameOf([FILEREFERENCE])
    End Function
    Public Shared Function [LOOKUP]() As String
        Return NameOf([LOOKUP])
    End Function
    Public Shared Function [MULTIVALUELOOKUP]() As String
        Return NameOf([MULTIVALUELOOKUP])
    End Function
    Public Shared Function [MultipleChoice]() As String
        Return NameOf([MultipleChoice])
    End Function
    Public Shared Function [NUMBER]() As String
        Return NameOf([NUMBER])
    End Function
    Public Shared Function [Person]() As String
        Return NameOf([Person])
    End Function
    Public Shared Function [PersonOrGroup]() As String
        Return NameOf([PersonOrGroup])
    End Function
    Public Shared Function [SingleLineText]() As String
        Return NameOf([SingleLineText])
    End Function
    Public Shared Function [URL]() As String
        Return NameOf([URL])
    End Function
    Public Shared Function [YesOrNo]() As String
        Return NameOf([YesOrNo])
    End Function
End Class

Friend NotInheritable Class TagValues
    Public Shared Function [DESTINATION_SITE]() As String
        Return NameOf([DESTINATION_SITE])
    End Function
    Public Shared Function [SCHEDULE_NAME]() As String
        Return NameOf([SCHEDULE_NAME])
    End Function
    Public Shared Function [SOURCE_SITE]() As String
        Return NameOf([SOURCE_SITE])
    End Function
    Public Shared Function [TICKS]() As String
        Return NameOf([TICKS])
    End Function
    Public Shared Function [TICKS_VALUE]() As String
        Return NameOf([TICKS_VALUE])
    End Function
    Public Shared Function [VERSION]() As String
        Return NameOf([VERSION])
    End Function
End Class

Friend NotInheritable Class ErrorMessage
    Public Shared Function [FORMVIEW_LOAD_ERR]() As String
        Return NameOf([FORMVIEW_LOAD_ERR])
    End Function
    Public Shared Function [FORMVIEW_RENDINGOPTIONS_VIEW]() As String
        Return NameOf([FORMVIEW_RENDINGOPTIONS_VIEW])
    End Function
    Public Shared Function [FORMVIEW_SAVE_ERR]() As String
        Return NameOf([FORMVIEW_SAVE_ERR])
    End Function
    Public Shared Function [INVALID_XPLICA_USRERROR]() As String
        Return NameOf([INVALID_XPLICA_USRERROR])
    End Function
    Public Shared Function [INVALID_XPLICA_USRERRORTITLE]() As String
        Return NameOf([INVALID_XPLICA_USRERRORTITLE])
    End Function
    Public Shared Function [PERMISSIONSOPTIONS_VIEW]() As String
        Return NameOf([PERMISSIONSOPTIONS_VIEW])
    End Function
End Class

Friend NotInheritable Class ConstantDateFormats
    Public Shared Function [EngShortDateGeneral]() As String
        Return NameOf([EngShortDateGeneral])
    End Function
    Public Shared Function [EngShortDateSpace]() As String
        Return NameOf([EngShortDateSpace])
    End Function
    Public Shared Function [EngShortDateTime]() As String
        Return NameOf([EngShortDateTime])
    End Function
    Public Shared Function [EngShortDateTimeString]() As String
        Return NameOf([EngShortDateTimeString])
    End Function
    Public Shared Function [EngShortTime]() As String
        Return NameOf([EngShortTime])
    End Function
End Class

Friend NotInheritable Class FileConstants
    Public Shared Function [Exist_Categories]() As String
        Return NameOf([Exist_Categories])
    End Function
    Public Shared Function [Group]() As String
        Return NameOf([Group])
    End Function
    Public Shared Function [Task]() As String
        Return NameOf([Task])
    End Function
    Public Shared Function [Title]() As String
        Return NameOf([Title])
    End Function
End Class

Friend NotInheritable Class Labels
    Public Shared Function [Connecting]() As String
        Return NameOf([Connecting])
    End Function
    Public Shared Function [ReadingData]() As String
        Return NameOf([ReadingData])
    End Function
    Public Shared Function [RetrievingItems]() As String
        Return NameOf([RetrievingItems])
    End Function
End Class

Friend NotInheritable Class StandardFields
    Public Shared Function [STRING_EXTENSION]() As String
        Return NameOf([STRING_EXTENSION])
    End Function
    Public Shared Function [SYSTEM]() As String
        Return NameOf([SYSTEM])
    End Function
    Public Shared Function [XMLDATEFORMAT]() As String
        Return NameOf([XMLDATEFORMAT])
    End Function
End Class

Friend NotInheritable Class ToolTipConstants
    Public Shared Function [ScheduleUser]() As String
        Return NameOf([ScheduleUser])
    End Function
    Public Shared Function [UserNameChange]() As String
        Return NameOf([UserNameChange])
    End Function
    Public Shared Function [Warning]() As String
        Return NameOf([Warning])
    End Function
End Class

Friend NotInheritable Class ResourceText
    Public Shared Function [UseLoggedInUser]() As String
        Return NameOf([UseLoggedInUser])
    End Function
    Public Shared Function [UseLoggedInUserOffline]() As String
        Return NameOf([UseLoggedInUserOffline])
    End Function
End Class

' The copy template dialog names this table under the application's namespace.
Namespace Pelvera.Windows.Application
Friend NotInheritable Class CoreConstants
    Public Shared Function [DefaultFolder]() As String
        Return NameOf([DefaultFolder])
    End Function
    Public Shared Function [FileExtension]() As String
        Return NameOf([FileExtension])
    End Function
End Class
End Namespace

Friend NotInheritable Class CommonResources
    Public Shared Function [FileNameError]() As String
        Return NameOf([FileNameError])
    End Function
End Class

Friend NotInheritable Class SharedResource
    Public Shared Function [taskRequired]() As String
        Return NameOf([taskRequired])
    End Function
End Class

Friend NotInheritable Class SharePointConstants
    Public Shared Function [OPTION_TRAVERSE_ALL_SITES]() As String
        Return NameOf([OPTION_TRAVERSE_ALL_SITES])
    End Function
    Public Shared Function [OPTION_TRAVERSE_ALL_SITE_STRUCTURE]() As String
        Return NameOf([OPTION_TRAVERSE_ALL_SITE_STRUCTURE])
    End Function
    Public Shared Function [OPTION_TRAVERSE_TOP_LEVEL_SITE]() As String
        Return NameOf([OPTION_TRAVERSE_TOP_LEVEL_SITE])
    End Function
    Public Shared Function [OPTION_TRAVERSE_TOP_LEVEL_SITE_STRUCTURE]() As String
        Return NameOf([OPTION_TRAVERSE_TOP_LEVEL_SITE_STRUCTURE])
    End Function
    Public Shared Function [SharePointApplicationName]() As String
        Return NameOf([SharePointApplicationName])
    End Function
End Class

Friend NotInheritable Class TimeEmptyConstants
    Public Shared Function [DateTimeEmpty]() As String
        Return NameOf([DateTimeEmpty])
    End Function
End Class

Friend NotInheritable Class TaskTypes
    Public Shared Function [CopyInProgress]() As String
        Return NameOf([CopyInProgress])
    End Function
    Public Shared Function [DataFolderCreationTask]() As String
        Return NameOf([DataFolderCreationTask])
    End Function
    Public Shared Function [ExportTask]() As String
        Return NameOf([ExportTask])
    End Function
    Public Shared Function [ImportTask]() As String
        Return NameOf([ImportTask])
    End Function
    Public Shared Function [MigrationTask]() As String
        Return NameOf([MigrationTask])
    End Function
    Public Shared Function [MoveInProgress]() As String
        Return NameOf([MoveInProgress])
    End Function
    Public Shared Function [OnlineMigrationTask]() As String
        Return NameOf([OnlineMigrationTask])
    End Function
    Public Shared Function [PlaceholderCreationTask]() As String
        Return NameOf([PlaceholderCreationTask])
    End Function
    Public Shared Function [QuickCopy]() As String
        Return NameOf([QuickCopy])
    End Function
    Public Shared Function [QuickMove]() As String
        Return NameOf([QuickMove])
    End Function
    Public Shared Function [Upgrade]() As String
        Return NameOf([Upgrade])
    End Function
End Class

Friend NotInheritable Class ModuleName
    Public Shared Function [WelcomeView]() As String
        Return NameOf([WelcomeView])
    End Function
End Class
