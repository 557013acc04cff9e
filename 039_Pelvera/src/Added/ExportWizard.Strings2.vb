' String table that the code reads and that no file holds: each member returns its own name (placeholder).

Namespace ExportWizard
    Friend Class Strings2
        Public Shared Function [AboutPageBanner]() As String
            Return NameOf([AboutPageBanner])
        End Function
        Public Shared Function [AboutPageTitle]() As String
            Return NameOf([AboutPageTitle])
        End Function
        Public Shared Function [AcceptChangesKey]() As String
            Return NameOf([AcceptChangesKey])
        End Function
        Public Shared Function [AccessPolicyColumnKey]() As String
            Return NameOf([AccessPolicyColumnKey])
        End Function
        Public Shared Function [AccountLockedColumn]() As String
            Return NameOf([AccountLockedColumn])
        End Function
        Public Shared Function [AccountLockedParameter]() As String
            Return NameOf([AccountLockedParameter])
        End Function
        Public Shared Function [ActionColumnDescription]() As String
            Return NameOf([ActionColumnDescription])
        End Function
        Public Shared Function [ActivateFeaturesColumnKey]() As String
            Return NameOf([ActivateFeaturesColumnKey])
        End Function
        Public Shared Function [ActivityColumn]() As String
            Return NameOf([ActivityColumn])
        End Function
        Public Shared Function [ActivityComplete]() As String
            Return NameOf([ActivityComplete])
        End Function
        Public Shared Function [ActivityDataGridEffectiveFileCount]() As String
            Return NameOf([ActivityDataGridEffectiveFileCount])
        End Function
        Public Shared Function [ActivityDataGridFieldName]() As String
            Return NameOf([ActivityDataGridFieldName])
        End Function
        Public Shared Function [ActivityDataGridFileMaxSize]() As String
            Return NameOf([ActivityDataGridFileMaxSize])
        End Function
        Public Shared Function [ActivityDataGridFileMinSize]() As String
            Return NameOf([ActivityDataGridFileMinSize])
        End Function
        Public Shared Function [ActivityDataGridFileSize]() As String
            Return NameOf([ActivityDataGridFileSize])
        End Function
        Public Shared Function [ActivityDataGridFolderName]() As String
            Return NameOf([ActivityDataGridFolderName])
        End Function
        Public Shared Function [ActivityDataGridFolderNameTitle]() As String
            Return NameOf([ActivityDataGridFolderNameTitle])
        End Function
        Public Shared Function [ActivityDataGridFolderType]() As String
            Return NameOf([ActivityDataGridFolderType])
        End Function
        Public Shared Function [ActivityDataGridFolderURLName]() As String
            Return NameOf([ActivityDataGridFolderURLName])
        End Function
        Public Shared Function [ActivityDataGridMediumSizeMax]() As String
            Return NameOf([ActivityDataGridMediumSizeMax])
        End Function
        Public Shared Function [ActivityDataGridMediumSizeMin]() As String
            Return NameOf([ActivityDataGridMediumSizeMin])
        End Function
        Public Shared Function [ActivityDataGridNoFiles]() As String
            Return NameOf([ActivityDataGridNoFiles])
        End Function
        Public Shared Function [ActivityDataGridURLName]() As String
            Return NameOf([ActivityDataGridURLName])
        End Function
        Public Shared Function [ActivityDataGridValue]() As String
            Return NameOf([ActivityDataGridValue])
        End Function
        Public Shared Function [ActivityDataGridZeroValue]() As String
            Return NameOf([ActivityDataGridZeroValue])
        End Function
        Public Shared Function [ActivityDataTaskDataCommand]() As String
            Return NameOf([ActivityDataTaskDataCommand])
        End Function
        Public Shared Function [ActivityDataTaskDataGrid]() As String
            Return NameOf([ActivityDataTaskDataGrid])
        End Function
        Public Shared Function [ActivityDatabaseFile]() As String
            Return NameOf([ActivityDatabaseFile])
        End Function
        Public Shared Function [ActivityDescriptionColumn]() As String
            Return NameOf([ActivityDescriptionColumn])
        End Function
        Public Shared Function [ActivityErrorColumns]() As String
            Return NameOf([ActivityErrorColumns])
        End Function
        Public Shared Function [ActivityErrorDatabaseDataGrid]() As String
            Return NameOf([ActivityErrorDatabaseDataGrid])
        End Function
        Public Shared Function [ActivityErrorDatabaseTotal]() As String
            Return NameOf([ActivityErrorDatabaseTotal])
        End Function
        Public Shared Function [ActivityErrorGroupColumns]() As String
            Return NameOf([ActivityErrorGroupColumns])
        End Function
        Public Shared Function [ActivityErrorLog]() As String
            Return NameOf([ActivityErrorLog])
        End Function
        Public Shared Function [ActivityErrorSortColumns]() As String
            Return NameOf([ActivityErrorSortColumns])
        End Function
        Public Shared Function [ActivityErrorSortColumnsChecked]() As String
            Return NameOf([ActivityErrorSortColumnsChecked])
        End Function
        Public Shared Function [ActivityErrorTitle]() As String
            Return NameOf([ActivityErrorTitle])
        End Function
        Public Shared Function [ActivityLog]() As String
            Return NameOf([ActivityLog])
        End Function
        Public Shared Function [ActivityLogBannerText]() As String
            Return NameOf([ActivityLogBannerText])
        End Function
        Public Shared Function [ActivityLogExtension]() As String
            Return NameOf([ActivityLogExtension])
        End Function
        Public Shared Function [ActivityLogFileName]() As String
            Return NameOf([ActivityLogFileName])
        End Function
        Public Shared Function [ActivityLogPageName]() As String
            Return NameOf([ActivityLogPageName])
        End Function
        Public Shared Function [ActivityLogProgressText]() As String
            Return NameOf([ActivityLogProgressText])
        End Function
        Public Shared Function [ActivityLogResourceName]() As String
            Return NameOf([ActivityLogResourceName])
        End Function
        Public Shared Function [ActivityLogSimulationResourceName]() As String
            Return NameOf([ActivityLogSimulationResourceName])
        End Function
        Public Shared Function [ActivityLogSource]() As String
            Return NameOf([ActivityLogSource])
        End Function
        Public Shared Function [ActivityLogUNCFilePath]() As String
            Return NameOf([ActivityLogUNCFilePath])
        End Function
        Public Shared Function [ActivityPageBanner]() As String
            Return NameOf([ActivityPageBanner])
        End Function
        Public Shared Function [ActivityPageDescription]() As String
            Return NameOf([ActivityPageDescription])
        End Function
        Public Shared Function [ActivityPageTitle]() As String
            Return NameOf([ActivityPageTitle])
        End Function
        Public Shared Function [ActivityPrimaryProcessText]() As String
            Return NameOf([ActivityPrimaryProcessText])
        End Function
        Public Shared Function [ActivityReportProcessText]() As String
            Return NameOf([ActivityReportProcessText])
        End Function
        Public Shared Function [ActivityReportQuery]() As String
            Return NameOf([ActivityReportQuery])
        End Function
        Public Shared Function [ActivityReportRowCountQuery]() As String
            Return NameOf([ActivityReportRowCountQuery])
        End Function
        Public Shared Function [ActivityRowsPageName]() As String
            Return NameOf([ActivityRowsPageName])
        End Function
        Public Shared Function [ActivitySecondaryProcessText]() As String
            Return NameOf([ActivitySecondaryProcessText])
        End Function
        Public Shared Function [AddApprovalStatusSubItemsLogContext]() As String
            Return NameOf([AddApprovalStatusSubItemsLogContext])
        End Function
        Public Shared Function [AddCommentSubItemsLogContext]() As String
            Return NameOf([AddCommentSubItemsLogContext])
        End Function
        Public Shared Function [AddContentTypeSubItemsLogContext]() As String
            Return NameOf([AddContentTypeSubItemsLogContext])
        End Function
        Public Shared Function [AddDataToReportFile]() As String
            Return NameOf([AddDataToReportFile])
        End Function
        Public Shared Function [AddDateSubItemsLogContext]() As String
            Return NameOf([AddDateSubItemsLogContext])
        End Function
        Public Shared Function [AddEntryFailedMessage]() As String
            Return NameOf([AddEntryFailedMessage])
        End Function
        Public Shared Function [AddNameSubItemsLogContext]() As String
            Return NameOf([AddNameSubItemsLogContext])
        End Function
        Public Shared Function [AddNodeErrorText]() As String
            Return NameOf([AddNodeErrorText])
        End Function
        Public Shared Function [AddNodeLogCategory]() As String
            Return NameOf([AddNodeLogCategory])
        End Function
        Public Shared Function [AddNodeLogSource]() As String
            Return NameOf([AddNodeLogSource])
        End Function
        Public Shared Function [AddUserSubItemsLogContext]() As String
            Return NameOf([AddUserSubItemsLogContext])
        End Function
        Public Shared Function [AfterLoadSql]() As String
            Return NameOf([AfterLoadSql])
        End Function
        Public Shared Function [AllActivityDatabaseFile]() As String
            Return NameOf([AllActivityDatabaseFile])
        End Function
        Public Shared Function [AllActivityRowsPageName]() As String
            Return NameOf([AllActivityRowsPageName])
        End Function
        Public Shared Function [AllActivityRowsPageTitle]() As String
            Return NameOf([AllActivityRowsPageTitle])
        End Function
        Public Shared Function [AllExportCompleted]() As String
            Return NameOf([AllExportCompleted])
        End Function
        Public Shared Function [AlternateDocumentResourceName]() As String
            Return NameOf([AlternateDocumentResourceName])
        End Function
        Public Shared Function [AlternateSeparator]() As String
            Return NameOf([AlternateSeparator])
        End Function
        Public Shared Function [ApplicationCaption]() As String
            Return NameOf([ApplicationCaption])
        End Function
        Public Shared Function [ApplyCheckInCommentsError]() As String
            Return NameOf([ApplyCheckInCommentsError])
        End Function
        Public Shared Function [ApplyDiscussionBoardUpdatedDateError]() As String
            Return NameOf([ApplyDiscussionBoardUpdatedDateError])
        End Function
        Public Shared Function [ApplyFileContentTypeError]() As String
            Return NameOf([ApplyFileContentTypeError])
        End Function
        Public Shared Function [ApplyFileCreatedByError]() As String
            Return NameOf([ApplyFileCreatedByError])
        End Function
        Public Shared Function [ApplyFileCreatedDateError]() As String
            Return NameOf([ApplyFileCreatedDateError])
        End Function
        Public Shared Function [ApplyFileModifiedByError]() As String
            Return NameOf([ApplyFileModifiedByError])
        End Function
        Public Shared Function [ApplyFileModifiedDateError]() As String
            Return NameOf([ApplyFileModifiedDateError])
        End Function
        Public Shared Function [ApplyFolderContentTypeError]() As String
            Return NameOf([ApplyFolderContentTypeError])
        End Function
        Public Shared Function [ApplyFolderCreatedByError]() As String
            Return NameOf([ApplyFolderCreatedByError])
        End Function
        Public Shared Function [ApplyFolderCreatedDateError]() As String
            Return NameOf([ApplyFolderCreatedDateError])
        End Function
        Public Shared Function [ApplyFolderModifiedByError]() As String
            Return NameOf([ApplyFolderModifiedByError])
        End Function
        Public Shared Function [ApplyFolderModifiedDateError]() As String
            Return NameOf([ApplyFolderModifiedDateError])
        End Function
        Public Shared Function [ApplyFolderNameError]() As String
            Return NameOf([ApplyFolderNameError])
        End Function
        Public Shared Function [ApplyPageNumberKey]() As String
            Return NameOf([ApplyPageNumberKey])
        End Function
        Public Shared Function [ApprovalPendingMessage]() As String
            Return NameOf([ApprovalPendingMessage])
        End Function
        Public Shared Function [ApprovalStatusDisplayText]() As String
            Return NameOf([ApprovalStatusDisplayText])
        End Function
        Public Shared Function [ApprovalStatusNotAppliedText]() As String
            Return NameOf([ApprovalStatusNotAppliedText])
        End Function
        Public Shared Function [ApprovalStatusOptionName]() As String
            Return NameOf([ApprovalStatusOptionName])
        End Function
        Public Shared Function [AttachmentsCreatedLabel]() As String
            Return NameOf([AttachmentsCreatedLabel])
        End Function
        Public Shared Function [AttachmentsExportedLabel]() As String
            Return NameOf([AttachmentsExportedLabel])
        End Function
        Public Shared Function [AuthorColumnKey]() As String
            Return NameOf([AuthorColumnKey])
        End Function
        Public Shared Function [AuthorColumnName]() As String
            Return NameOf([AuthorColumnName])
        End Function
        Public Shared Function [AuthorField]() As String
            Return NameOf([AuthorField])
        End Function
        Public Shared Function [BCS_COLUMN_TYPE]() As String
            Return NameOf([BCS_COLUMN_TYPE])
        End Function
        Public Shared Function [BatchLibraryDataSetName]() As String
            Return NameOf([BatchLibraryDataSetName])
        End Function
        Public Shared Function [BatchLibraryInsertEnd]() As String
            Return NameOf([BatchLibraryInsertEnd])
        End Function
        Public Shared Function [BatchLibraryInsertStart]() As String
            Return NameOf([BatchLibraryInsertStart])
        End Function
        Public Shared Function [BatchLibraryProcessText]() As String
            Return NameOf([BatchLibraryProcessText])
        End Function
        Public Shared Function [BatchLibrarySelectEnd]() As String
            Return NameOf([BatchLibrarySelectEnd])
        End Function
        Public Shared Function [BatchLibrarySelectStart]() As String
            Return NameOf([BatchLibrarySelectStart])
        End Function
        Public Shared Function [BatchTableName]() As String
            Return NameOf([BatchTableName])
        End Function
        Public Shared Function [BatchUploadingPage]() As String
            Return NameOf([BatchUploadingPage])
        End Function
        Public Shared Function [BatchesBatchUploadingPage]() As String
            Return NameOf([BatchesBatchUploadingPage])
        End Function
        Public Shared Function [BatchesMetadataMappingPage]() As String
            Return NameOf([BatchesMetadataMappingPage])
        End Function
        Public Shared Function [BatchesMigrationMappingPage]() As String
            Return NameOf([BatchesMigrationMappingPage])
        End Function
        Public Shared Function [BeforeDeactivateCategory]() As String
            Return NameOf([BeforeDeactivateCategory])
        End Function
        Public Shared Function [BeforeLoadSql]() As String
            Return NameOf([BeforeLoadSql])
        End Function
        Public Shared Function [ButtonPanelName]() As String
            Return NameOf([ButtonPanelName])
        End Function
        Public Shared Function [ButtonStateErrorKey]() As String
            Return NameOf([ButtonStateErrorKey])
        End Function
        Public Shared Function [CODE_LOADING_TEXT]() As String
            Return NameOf([CODE_LOADING_TEXT])
        End Function
        Public Shared Function [CONCAT_CHAR_INDEX_FORMAT]() As String
            Return NameOf([CONCAT_CHAR_INDEX_FORMAT])
        End Function
        Public Shared Function [CWarningMessage]() As String
            Return NameOf([CWarningMessage])
        End Function
        Public Shared Function [CancelCopyMoveOperation]() As String
            Return NameOf([CancelCopyMoveOperation])
        End Function
        Public Shared Function [CancelTaskCaption]() As String
            Return NameOf([CancelTaskCaption])
        End Function
        Public Shared Function [CancelTaskPrompt]() As String
            Return NameOf([CancelTaskPrompt])
        End Function
        Public Shared Function [CannotCreateTablesCaption]() As String
            Return NameOf([CannotCreateTablesCaption])
        End Function
        Public Shared Function [CannotExecuteSqlCaption]() As String
            Return NameOf([CannotExecuteSqlCaption])
        End Function
        Public Shared Function [Category]() As String
            Return NameOf([Category])
        End Function
        Public Shared Function [CategoryColumnName]() As String
            Return NameOf([CategoryColumnName])
        End Function
        Public Shared Function [CategoryField]() As String
            Return NameOf([CategoryField])
        End Function
        Public Shared Function [CellEventKey]() As String
            Return NameOf([CellEventKey])
        End Function
        Public Shared Function [CellPrepareKey]() As String
            Return NameOf([CellPrepareKey])
        End Function
        Public Shared Function [ChangeToLabel]() As String
            Return NameOf([ChangeToLabel])
        End Function
        Public Shared Function [ChannelColumnName]() As String
            Return NameOf([ChannelColumnName])
        End Function
        Public Shared Function [CheckInCommentLabel]() As String
            Return NameOf([CheckInCommentLabel])
        End Function
        Public Shared Function [CheckInComments]() As String
            Return NameOf([CheckInComments])
        End Function
        Public Shared Function [CheckOutLabel]() As String
            Return NameOf([CheckOutLabel])
        End Function
        Public Shared Function [CheckedItemFormat]() As String
            Return NameOf([CheckedItemFormat])
        End Function
        Public Shared Function [CheckedOutByColumn]() As String
            Return NameOf([CheckedOutByColumn])
        End Function
        Public Shared Function [CheckedOutByDestination]() As String
            Return NameOf([CheckedOutByDestination])
        End Function
        Public Shared Function [ChecksumColumnName]() As String
            Return NameOf([ChecksumColumnName])
        End Function
        Public Shared Function [ClearSelectionKey]() As String
            Return NameOf([ClearSelectionKey])
        End Function
        Public Shared Function [ClearingDataStatus]() As String
            Return NameOf([ClearingDataStatus])
        End Function
        Public Shared Function [CloseButtonName]() As String
            Return NameOf([CloseButtonName])
        End Function
        Public Shared Function [CloseButtonText]() As String
            Return NameOf([CloseButtonText])
        End Function
        Public Shared Function [CloseButton_Name]() As String
            Return NameOf([CloseButton_Name])
        End Function
        Public Shared Function [CloseButton_Text]() As String
            Return NameOf([CloseButton_Text])
        End Function
        Public Shared Function [ColumnA]() As String
            Return NameOf([ColumnA])
        End Function
        Public Shared Function [ColumnAccountName]() As String
            Return NameOf([ColumnAccountName])
        End Function
        Public Shared Function [ColumnAction]() As String
            Return NameOf([ColumnAction])
        End Function
        Public Shared Function [ColumnB]() As String
            Return NameOf([ColumnB])
        End Function
        Public Shared Function [ColumnC]() As String
            Return NameOf([ColumnC])
        End Function
        Public Shared Function [ColumnComputer]() As String
            Return NameOf([ColumnComputer])
        End Function
        Public Shared Function [ColumnD]() As String
            Return NameOf([ColumnD])
        End Function
        Public Shared Function [ColumnDate]() As String
            Return NameOf([ColumnDate])
        End Function
        Public Shared Function [ColumnDelete]() As String
            Return NameOf([ColumnDelete])
        End Function
        Public Shared Function [ColumnDescription]() As String
            Return NameOf([ColumnDescription])
        End Function
        Public Shared Function [ColumnDuration]() As String
            Return NameOf([ColumnDuration])
        End Function
        Public Shared Function [ColumnE]() As String
            Return NameOf([ColumnE])
        End Function
        Public Shared Function [ColumnEdit]() As String
            Return NameOf([ColumnEdit])
        End Function
        Public Shared Function [ColumnErrorText]() As String
            Return NameOf([ColumnErrorText])
        End Function
        Public Shared Function [ColumnEventKey]() As String
            Return NameOf([ColumnEventKey])
        End Function
        Public Shared Function [ColumnF]() As String
            Return NameOf([ColumnF])
        End Function
        Public Shared Function [ColumnG]() As String
            Return NameOf([ColumnG])
        End Function
        Public Shared Function [ColumnGroupName]() As String
            Return NameOf([ColumnGroupName])
        End Function
        Public Shared Function [ColumnH]() As String
            Return NameOf([ColumnH])
        End Function
        Public Shared Function [ColumnHeader]() As String
            Return NameOf([ColumnHeader])
        End Function
        Public Shared Function [ColumnI]() As String
            Return NameOf([ColumnI])
        End Function
        Public Shared Function [ColumnItemCount]() As String
            Return NameOf([ColumnItemCount])
        End Function
        Public Shared Function [ColumnListErrorMessage]() As String
            Return NameOf([ColumnListErrorMessage])
        End Function
        Public Shared Function [ColumnListLogSource]() As String
            Return NameOf([ColumnListLogSource])
        End Function
        Public Shared Function [ColumnMappingLogFileLocation]() As String
            Return NameOf([ColumnMappingLogFileLocation])
        End Function
        Public Shared Function [ColumnNameRequiredMessage]() As String
            Return NameOf([ColumnNameRequiredMessage])
        End Function
        Public Shared Function [ColumnNameTypeHeader]() As String
            Return NameOf([ColumnNameTypeHeader])
        End Function
        Public Shared Function [ColumnOptionsGroupName]() As String
            Return NameOf([ColumnOptionsGroupName])
        End Function
        Public Shared Function [ColumnOptionsTitle]() As String
            Return NameOf([ColumnOptionsTitle])
        End Function
        Public Shared Function [ColumnReport]() As String
            Return NameOf([ColumnReport])
        End Function
        Public Shared Function [ColumnResult]() As String
            Return NameOf([ColumnResult])
        End Function
        Public Shared Function [ColumnSize]() As String
            Return NameOf([ColumnSize])
        End Function
        Public Shared Function [ColumnSource]() As String
            Return NameOf([ColumnSource])
        End Function
        Public Shared Function [ColumnStatus]() As String
            Return NameOf([ColumnStatus])
        End Function
        Public Shared Function [ColumnTarget]() As String
            Return NameOf([ColumnTarget])
        End Function
        Public Shared Function [ColumnType]() As String
            Return NameOf([ColumnType])
        End Function
        Public Shared Function [ColumnUser]() As String
            Return NameOf([ColumnUser])
        End Function
        Public Shared Function [ColumnValueText]() As String
            Return NameOf([ColumnValueText])
        End Function
        Public Shared Function [ColumnView]() As String
            Return NameOf([ColumnView])
        End Function
        Public Shared Function [ColumnsErrorText]() As String
            Return NameOf([ColumnsErrorText])
        End Function
        Public Shared Function [ColumnsHeader]() As String
            Return NameOf([ColumnsHeader])
        End Function
        Public Shared Function [ColumnsHeading]() As String
            Return NameOf([ColumnsHeading])
        End Function
        Public Shared Function [ColumnsSubHeading]() As String
            Return NameOf([ColumnsSubHeading])
        End Function
        Public Shared Function [CombinedQueryFormat]() As String
            Return NameOf([CombinedQueryFormat])
        End Function
        Public Shared Function [CommentNotAppliedText]() As String
            Return NameOf([CommentNotAppliedText])
        End Function
        Public Shared Function [CommentsCellKey]() As String
            Return NameOf([CommentsCellKey])
        End Function
        Public Shared Function [CommitMappingLogContext]() As String
            Return NameOf([CommitMappingLogContext])
        End Function
        Public Shared Function [ComparisonPageName]() As String
            Return NameOf([ComparisonPageName])
        End Function
        Public Shared Function [ComparisonPageTitle]() As String
            Return NameOf([ComparisonPageTitle])
        End Function
        Public Shared Function [Computer]() As String
            Return NameOf([Computer])
        End Function
        Public Shared Function [ComputerColumnDescription]() As String
            Return NameOf([ComputerColumnDescription])
        End Function
        Public Shared Function [ConfigureButtonName]() As String
            Return NameOf([ConfigureButtonName])
        End Function
        Public Shared Function [ConfigureButtonText]() As String
            Return NameOf([ConfigureButtonText])
        End Function
        Public Shared Function [ConfirmCaption]() As String
            Return NameOf([ConfirmCaption])
        End Function
        Public Shared Function [ConnectingMessage]() As String
            Return NameOf([ConnectingMessage])
        End Function
        Public Shared Function [ConnectingStatus]() As String
            Return NameOf([ConnectingStatus])
        End Function
        Public Shared Function [ConnectionOptions]() As String
            Return NameOf([ConnectionOptions])
        End Function
        Public Shared Function [ContainsQueryFormat]() As String
            Return NameOf([ContainsQueryFormat])
        End Function
        Public Shared Function [ContentApprovalLabel]() As String
            Return NameOf([ContentApprovalLabel])
        End Function
        Public Shared Function [ContentGridName]() As String
            Return NameOf([ContentGridName])
        End Function
        Public Shared Function [ContentType1Line]() As String
            Return NameOf([ContentType1Line])
        End Function
        Public Shared Function [ContentTypeColumn]() As String
            Return NameOf([ContentTypeColumn])
        End Function
        Public Shared Function [ContentTypeErrorText]() As String
            Return NameOf([ContentTypeErrorText])
        End Function
        Public Shared Function [ContentTypeLabel]() As String
            Return NameOf([ContentTypeLabel])
        End Function
        Public Shared Function [ContentTypeNotAppliedText]() As String
            Return NameOf([ContentTypeNotAppliedText])
        End Function
        Public Shared Function [ContentTypeOption1]() As String
            Return NameOf([ContentTypeOption1])
        End Function
        Public Shared Function [ContentTypeOption2]() As String
            Return NameOf([ContentTypeOption2])
        End Function
        Public Shared Function [ContentTypeOption3]() As String
            Return NameOf([ContentTypeOption3])
        End Function
        Public Shared Function [ContentTypeOption4]() As String
            Return NameOf([ContentTypeOption4])
        End Function
        Public Shared Function [ContentTypeOption5]() As String
            Return NameOf([ContentTypeOption5])
        End Function
        Public Shared Function [ContentTypesErrorText]() As String
            Return NameOf([ContentTypesErrorText])
        End Function
        Public Shared Function [ContentTypesHeader]() As String
            Return NameOf([ContentTypesHeader])
        End Function
        Public Shared Function [ContentTypesHeading]() As String
            Return NameOf([ContentTypesHeading])
        End Function
        Public Shared Function [ControlLogSource]() As String
            Return NameOf([ControlLogSource])
        End Function
        Public Shared Function [CopyButtonName]() As String
            Return NameOf([CopyButtonName])
        End Function
        Public Shared Function [CopyMoveCommand]() As String
            Return NameOf([CopyMoveCommand])
        End Function
        Public Shared Function [CountActivityRowsQuery]() As String
            Return NameOf([CountActivityRowsQuery])
        End Function
        Public Shared Function [CountAfter]() As String
            Return NameOf([CountAfter])
        End Function
        Public Shared Function [CountAfterHeader]() As String
            Return NameOf([CountAfterHeader])
        End Function
        Public Shared Function [CountAll]() As String
            Return NameOf([CountAll])
        End Function
        Public Shared Function [CountAllActivityRowsQuery]() As String
            Return NameOf([CountAllActivityRowsQuery])
        End Function
        Public Shared Function [CountBefore]() As String
            Return NameOf([CountBefore])
        End Function
        Public Shared Function [CountBeforeHeader]() As String
            Return NameOf([CountBeforeHeader])
        End Function
        Public Shared Function [CountErrors]() As String
            Return NameOf([CountErrors])
        End Function
        Public Shared Function [CountFormat]() As String
            Return NameOf([CountFormat])
        End Function
        Public Shared Function [CountInfo]() As String
            Return NameOf([CountInfo])
        End Function
        Public Shared Function [CountTotal]() As String
            Return NameOf([CountTotal])
        End Function
        Public Shared Function [CreateBatchTableSql]() As String
            Return NameOf([CreateBatchTableSql])
        End Function
        Public Shared Function [CreateFolderLogContext]() As String
            Return NameOf([CreateFolderLogContext])
        End Function
        Public Shared Function [CreateSheetErrorText]() As String
            Return NameOf([CreateSheetErrorText])
        End Function
        Public Shared Function [CreateTableSqlPrefix]() As String
            Return NameOf([CreateTableSqlPrefix])
        End Function
        Public Shared Function [CreateTableSqlSuffix]() As String
            Return NameOf([CreateTableSqlSuffix])
        End Function
        Public Shared Function [CreateTablesLogMessage]() As String
            Return NameOf([CreateTablesLogMessage])
        End Function
        Public Shared Function [CreatedBy1Line]() As String
            Return NameOf([CreatedBy1Line])
        End Function
        Public Shared Function [CreatedByColumn]() As String
            Return NameOf([CreatedByColumn])
        End Function
        Public Shared Function [CreatedByDestination]() As String
            Return NameOf([CreatedByDestination])
        End Function
        Public Shared Function [CreatedByLabel]() As String
            Return NameOf([CreatedByLabel])
        End Function
        Public Shared Function [CreatedColumnName]() As String
            Return NameOf([CreatedColumnName])
        End Function
        Public Shared Function [CreatedDate1Line]() As String
            Return NameOf([CreatedDate1Line])
        End Function
        Public Shared Function [CreatedDateColumn]() As String
            Return NameOf([CreatedDateColumn])
        End Function
        Public Shared Function [CreatedDateLabel]() As String
            Return NameOf([CreatedDateLabel])
        End Function
        Public Shared Function [CreatedField]() As String
            Return NameOf([CreatedField])
        End Function
        Public Shared Function [CreatingBatchLibraryTableStatus]() As String
            Return NameOf([CreatingBatchLibraryTableStatus])
        End Function
        Public Shared Function [CreatingDatabaseStatus]() As String
            Return NameOf([CreatingDatabaseStatus])
        End Function
        Public Shared Function [CreatingLibraryTableStatus]() As String
            Return NameOf([CreatingLibraryTableStatus])
        End Function
        Public Shared Function [CreationTime]() As String
            Return NameOf([CreationTime])
        End Function
        Public Shared Function [CredentialCaption]() As String
            Return NameOf([CredentialCaption])
        End Function
        Public Shared Function [CredentialLogSource]() As String
            Return NameOf([CredentialLogSource])
        End Function
        Public Shared Function [CredentialsCaption]() As String
            Return NameOf([CredentialsCaption])
        End Function
        Public Shared Function [CredentialsLogSource]() As String
            Return NameOf([CredentialsLogSource])
        End Function
        Public Shared Function [CrudStatusColumn]() As String
            Return NameOf([CrudStatusColumn])
        End Function
        Public Shared Function [CurrentDateText]() As String
            Return NameOf([CurrentDateText])
        End Function
        Public Shared Function [CurrentUserCredentialTag]() As String
            Return NameOf([CurrentUserCredentialTag])
        End Function
        Public Shared Function [CurrentUserCredentialText]() As String
            Return NameOf([CurrentUserCredentialText])
        End Function
        Public Shared Function [CurrentUserTag]() As String
            Return NameOf([CurrentUserTag])
        End Function
        Public Shared Function [DESTINATION_ManagedProperty]() As String
            Return NameOf([DESTINATION_ManagedProperty])
        End Function
        Public Shared Function [DESTINATION_SOURCE_COLUMN]() As String
            Return NameOf([DESTINATION_SOURCE_COLUMN])
        End Function
        Public Shared Function [DESTINATION_SOURCE_LIST_URL]() As String
            Return NameOf([DESTINATION_SOURCE_LIST_URL])
        End Function
        Public Shared Function [DESTINATION_SOURCE_TYPE]() As String
            Return NameOf([DESTINATION_SOURCE_TYPE])
        End Function
        Public Shared Function [DESTINATION_VALUE]() As String
            Return NameOf([DESTINATION_VALUE])
        End Function
        Public Shared Function [DataColumnKey]() As String
            Return NameOf([DataColumnKey])
        End Function
        Public Shared Function [DatabasePassword]() As String
            Return NameOf([DatabasePassword])
        End Function
        Public Shared Function [DateColumn]() As String
            Return NameOf([DateColumn])
        End Function
        Public Shared Function [DateColumnDescription]() As String
            Return NameOf([DateColumnDescription])
        End Function
        Public Shared Function [DateItemTag]() As String
            Return NameOf([DateItemTag])
        End Function
        Public Shared Function [DateNotAppliedText]() As String
            Return NameOf([DateNotAppliedText])
        End Function
        Public Shared Function [DatePickerName]() As String
            Return NameOf([DatePickerName])
        End Function
        Public Shared Function [DateTimeSeparator]() As String
            Return NameOf([DateTimeSeparator])
        End Function
        Public Shared Function [DefaultBatchLibraryTableName]() As String
            Return NameOf([DefaultBatchLibraryTableName])
        End Function
        Public Shared Function [DefaultContentTypeItem]() As String
            Return NameOf([DefaultContentTypeItem])
        End Function
        Public Shared Function [DefaultCreatedColumn]() As String
            Return NameOf([DefaultCreatedColumn])
        End Function
        Public Shared Function [DefaultDateItem]() As String
            Return NameOf([DefaultDateItem])
        End Function
        Public Shared Function [DefaultDateText]() As String
            Return NameOf([DefaultDateText])
        End Function
        Public Shared Function [DefaultDiscussionColumn]() As String
            Return NameOf([DefaultDiscussionColumn])
        End Function
        Public Shared Function [DefaultDocumentResourceName]() As String
            Return NameOf([DefaultDocumentResourceName])
        End Function
        Public Shared Function [DefaultEmailItem]() As String
            Return NameOf([DefaultEmailItem])
        End Function
        Public Shared Function [DefaultEmailText]() As String
            Return NameOf([DefaultEmailText])
        End Function
        Public Shared Function [DefaultFontName]() As String
            Return NameOf([DefaultFontName])
        End Function
        Public Shared Function [DefaultLabelName]() As String
            Return NameOf([DefaultLabelName])
        End Function
        Public Shared Function [DefaultLabelText]() As String
            Return NameOf([DefaultLabelText])
        End Function
        Public Shared Function [DefaultMappingName]() As String
            Return NameOf([DefaultMappingName])
        End Function
        Public Shared Function [DefaultModeText]() As String
            Return NameOf([DefaultModeText])
        End Function
        Public Shared Function [DefaultModifiedColumn]() As String
            Return NameOf([DefaultModifiedColumn])
        End Function
        Public Shared Function [DefaultNumber]() As String
            Return NameOf([DefaultNumber])
        End Function
        Public Shared Function [DefaultPanelName]() As String
            Return NameOf([DefaultPanelName])
        End Function
        Public Shared Function [DefaultRadioName]() As String
            Return NameOf([DefaultRadioName])
        End Function
        Public Shared Function [DefaultSheetName]() As String
            Return NameOf([DefaultSheetName])
        End Function
        Public Shared Function [DefaultSite]() As String
            Return NameOf([DefaultSite])
        End Function
        Public Shared Function [DefaultTextBoxName]() As String
            Return NameOf([DefaultTextBoxName])
        End Function
        Public Shared Function [DefaultUserItem]() As String
            Return NameOf([DefaultUserItem])
        End Function
        Public Shared Function [DefaultUserText]() As String
            Return NameOf([DefaultUserText])
        End Function
        Public Shared Function [DefaultValueItem]() As String
            Return NameOf([DefaultValueItem])
        End Function
        Public Shared Function [DefaultValuePlaceholder]() As String
            Return NameOf([DefaultValuePlaceholder])
        End Function
        Public Shared Function [DeleteAllRowsKey]() As String
            Return NameOf([DeleteAllRowsKey])
        End Function
        Public Shared Function [DeleteColumnDescription]() As String
            Return NameOf([DeleteColumnDescription])
        End Function
        Public Shared Function [DeleteColumnMappingError]() As String
            Return NameOf([DeleteColumnMappingError])
        End Function
        Public Shared Function [DeleteMapping]() As String
            Return NameOf([DeleteMapping])
        End Function
        Public Shared Function [DeleteMappingLogContext]() As String
            Return NameOf([DeleteMappingLogContext])
        End Function
        Public Shared Function [DeleteMappingTitle]() As String
            Return NameOf([DeleteMappingTitle])
        End Function
        Public Shared Function [DeletePromptEnd]() As String
            Return NameOf([DeletePromptEnd])
        End Function
        Public Shared Function [DeletePromptStart]() As String
            Return NameOf([DeletePromptStart])
        End Function
        Public Shared Function [DeletePromptTitle]() As String
            Return NameOf([DeletePromptTitle])
        End Function
        Public Shared Function [DeleteRelationsFailedMessage]() As String
            Return NameOf([DeleteRelationsFailedMessage])
        End Function
        Public Shared Function [DeleteRowsFailedMessage]() As String
            Return NameOf([DeleteRowsFailedMessage])
        End Function
        Public Shared Function [DepthColumnName]() As String
            Return NameOf([DepthColumnName])
        End Function
        Public Shared Function [DepthField]() As String
            Return NameOf([DepthField])
        End Function
        Public Shared Function [DepthHeader]() As String
            Return NameOf([DepthHeader])
        End Function
        Public Shared Function [Description]() As String
            Return NameOf([Description])
        End Function
        Public Shared Function [DescriptionSizeColumn]() As String
            Return NameOf([DescriptionSizeColumn])
        End Function
        Public Shared Function [DesignColumnKey]() As String
            Return NameOf([DesignColumnKey])
        End Function
        Public Shared Function [DestinationDefaultType]() As String
            Return NameOf([DestinationDefaultType])
        End Function
        Public Shared Function [DestinationLabelText]() As String
            Return NameOf([DestinationLabelText])
        End Function
        Public Shared Function [DestinationMarker]() As String
            Return NameOf([DestinationMarker])
        End Function
        Public Shared Function [DestinationPanelName]() As String
            Return NameOf([DestinationPanelName])
        End Function
        Public Shared Function [DestinationPath]() As String
            Return NameOf([DestinationPath])
        End Function
        Public Shared Function [DestinationPortAddress]() As String
            Return NameOf([DestinationPortAddress])
        End Function
        Public Shared Function [DestinationRuleSearchError]() As String
            Return NameOf([DestinationRuleSearchError])
        End Function
        Public Shared Function [DestinationSiteKey]() As String
            Return NameOf([DestinationSiteKey])
        End Function
        Public Shared Function [DestinationTextBoxName]() As String
            Return NameOf([DestinationTextBoxName])
        End Function
        Public Shared Function [DetailPanelName]() As String
            Return NameOf([DetailPanelName])
        End Function
        Public Shared Function [DetailsTreeName]() As String
            Return NameOf([DetailsTreeName])
        End Function
        Public Shared Function [DialogClosedMessage]() As String
            Return NameOf([DialogClosedMessage])
        End Function
        Public Shared Function [DiscussionBoardLastUpdatedDate1Line]() As String
            Return NameOf([DiscussionBoardLastUpdatedDate1Line])
        End Function
        Public Shared Function [DiscussionColumnMessage]() As String
            Return NameOf([DiscussionColumnMessage])
        End Function
        Public Shared Function [DiscussionDateNotAppliedText]() As String
            Return NameOf([DiscussionDateNotAppliedText])
        End Function
        Public Shared Function [DiscussionFieldLabel]() As String
            Return NameOf([DiscussionFieldLabel])
        End Function
        Public Shared Function [DisplayNameColumn]() As String
            Return NameOf([DisplayNameColumn])
        End Function
        Public Shared Function [DisplayValueColumn]() As String
            Return NameOf([DisplayValueColumn])
        End Function
        Public Shared Function [DisplayValueParameter]() As String
            Return NameOf([DisplayValueParameter])
        End Function
        Public Shared Function [DoNotExport]() As String
            Return NameOf([DoNotExport])
        End Function
        Public Shared Function [DocumentCountColumn]() As String
            Return NameOf([DocumentCountColumn])
        End Function
        Public Shared Function [DocumentErrorPrefix]() As String
            Return NameOf([DocumentErrorPrefix])
        End Function
        Public Shared Function [DocumentErrorSuffix]() As String
            Return NameOf([DocumentErrorSuffix])
        End Function
        Public Shared Function [DocumentLibraries]() As String
            Return NameOf([DocumentLibraries])
        End Function
        Public Shared Function [DocumentLibrariesHeader]() As String
            Return NameOf([DocumentLibrariesHeader])
        End Function
        Public Shared Function [DocumentLocationColumn]() As String
            Return NameOf([DocumentLocationColumn])
        End Function
        Public Shared Function [DocumentLocationDestination]() As String
            Return NameOf([DocumentLocationDestination])
        End Function
        Public Shared Function [DocumentLogContext]() As String
            Return NameOf([DocumentLogContext])
        End Function
        Public Shared Function [DocumentMissingText]() As String
            Return NameOf([DocumentMissingText])
        End Function
        Public Shared Function [DocumentPageName]() As String
            Return NameOf([DocumentPageName])
        End Function
        Public Shared Function [DocumentQuery]() As String
            Return NameOf([DocumentQuery])
        End Function
        Public Shared Function [DocumentQueryConjunction]() As String
            Return NameOf([DocumentQueryConjunction])
        End Function
        Public Shared Function [DocumentTaskTypeMarker]() As String
            Return NameOf([DocumentTaskTypeMarker])
        End Function
        Public Shared Function [DomainMappingTitle]() As String
            Return NameOf([DomainMappingTitle])
        End Function
        Public Shared Function [DomainName1]() As String
            Return NameOf([DomainName1])
        End Function
        Public Shared Function [DomainName10]() As String
            Return NameOf([DomainName10])
        End Function
        Public Shared Function [DomainName2]() As String
            Return NameOf([DomainName2])
        End Function
        Public Shared Function [DomainName3]() As String
            Return NameOf([DomainName3])
        End Function
        Public Shared Function [DomainName4]() As String
            Return NameOf([DomainName4])
        End Function
        Public Shared Function [DomainName5]() As String
            Return NameOf([DomainName5])
        End Function
        Public Shared Function [DomainName6]() As String
            Return NameOf([DomainName6])
        End Function
        Public Shared Function [DomainName7]() As String
            Return NameOf([DomainName7])
        End Function
        Public Shared Function [DomainName8]() As String
            Return NameOf([DomainName8])
        End Function
        Public Shared Function [DomainName9]() As String
            Return NameOf([DomainName9])
        End Function
        Public Shared Function [DomainNameColumn]() As String
            Return NameOf([DomainNameColumn])
        End Function
        Public Shared Function [DomainNameParameter]() As String
            Return NameOf([DomainNameParameter])
        End Function
        Public Shared Function [DomainSeparator]() As String
            Return NameOf([DomainSeparator])
        End Function
        Public Shared Function [DoubleQuotes]() As String
            Return NameOf([DoubleQuotes])
        End Function
        Public Shared Function [DurationColumnDescription]() As String
            Return NameOf([DurationColumnDescription])
        End Function
        Public Shared Function [ERR_HELP_FILE_NOT_FOUND]() As String
            Return NameOf([ERR_HELP_FILE_NOT_FOUND])
        End Function
        Public Shared Function [EditColumnDescription]() As String
            Return NameOf([EditColumnDescription])
        End Function
        Public Shared Function [EditColumnMappingError]() As String
            Return NameOf([EditColumnMappingError])
        End Function
        Public Shared Function [ElapsedTimeFormat]() As String
            Return NameOf([ElapsedTimeFormat])
        End Function
        Public Shared Function [EmailColumn]() As String
            Return NameOf([EmailColumn])
        End Function
        Public Shared Function [EmailDestination]() As String
            Return NameOf([EmailDestination])
        End Function
        Public Shared Function [EmailParameter]() As String
            Return NameOf([EmailParameter])
        End Function
        Public Shared Function [EmptyDocumentCountValue]() As String
            Return NameOf([EmptyDocumentCountValue])
        End Function
        Public Shared Function [EmptyRepositoryValue]() As String
            Return NameOf([EmptyRepositoryValue])
        End Function
        Public Shared Function [EmptySizeValue]() As String
            Return NameOf([EmptySizeValue])
        End Function
        Public Shared Function [EmptyText]() As String
            Return NameOf([EmptyText])
        End Function
        Public Shared Function [EnableMinorVersioningLabel]() As String
            Return NameOf([EnableMinorVersioningLabel])
        End Function
        Public Shared Function [EnableVersioningLabel]() As String
            Return NameOf([EnableVersioningLabel])
        End Function
        Public Shared Function [EncodingColumnName]() As String
            Return NameOf([EncodingColumnName])
        End Function
        Public Shared Function [EncodingField]() As String
            Return NameOf([EncodingField])
        End Function
        Public Shared Function [EncodingHeader]() As String
            Return NameOf([EncodingHeader])
        End Function
        Public Shared Function [EnterMappedValueMessage]() As String
            Return NameOf([EnterMappedValueMessage])
        End Function
        Public Shared Function [EnterNamesMessage]() As String
            Return NameOf([EnterNamesMessage])
        End Function
        Public Shared Function [EnterUrlMessage]() As String
            Return NameOf([EnterUrlMessage])
        End Function
        Public Shared Function [EnterUserNameMessage]() As String
            Return NameOf([EnterUserNameMessage])
        End Function
        Public Shared Function [EnterValueMessage]() As String
            Return NameOf([EnterValueMessage])
        End Function
        Public Shared Function [EntryExistsPrefix]() As String
            Return NameOf([EntryExistsPrefix])
        End Function
        Public Shared Function [EntryExistsSuffix]() As String
            Return NameOf([EntryExistsSuffix])
        End Function
        Public Shared Function [EnumerationFilterFormat]() As String
            Return NameOf([EnumerationFilterFormat])
        End Function
        Public Shared Function [EnumerationFilteredQueryFormat]() As String
            Return NameOf([EnumerationFilteredQueryFormat])
        End Function
        Public Shared Function [EnumerationQueryFormat]() As String
            Return NameOf([EnumerationQueryFormat])
        End Function
        Public Shared Function [Errmsg2]() As String
            Return NameOf([Errmsg2])
        End Function
        Public Shared Function [Errmsg3]() As String
            Return NameOf([Errmsg3])
        End Function
        Public Shared Function [ErrorCaption]() As String
            Return NameOf([ErrorCaption])
        End Function
        Public Shared Function [ErrorMessageKey]() As String
            Return NameOf([ErrorMessageKey])
        End Function
        Public Shared Function [ErrorPrefix]() As String
            Return NameOf([ErrorPrefix])
        End Function
        Public Shared Function [ErrorReadingActivityLogMessage]() As String
            Return NameOf([ErrorReadingActivityLogMessage])
        End Function
        Public Shared Function [ErrorReadingLogDbMessage]() As String
            Return NameOf([ErrorReadingLogDbMessage])
        End Function
        Public Shared Function [ErrorTotal]() As String
            Return NameOf([ErrorTotal])
        End Function
        Public Shared Function [ErrorsLabel]() As String
            Return NameOf([ErrorsLabel])
        End Function
        Public Shared Function [Except]() As String
            Return NameOf([Except])
        End Function
        Public Shared Function [ExceptionLogSource]() As String
            Return NameOf([ExceptionLogSource])
        End Function
        Public Shared Function [ExceptionMessageLabel]() As String
            Return NameOf([ExceptionMessageLabel])
        End Function
        Public Shared Function [ExceptionStringCopyDataOnFSClass]() As String
            Return NameOf([ExceptionStringCopyDataOnFSClass])
        End Function
        Public Shared Function [ExceptionStringDoStageRollback]() As String
            Return NameOf([ExceptionStringDoStageRollback])
        End Function
        Public Shared Function [Exception_Erroneous_stack_trace]() As String
            Return NameOf([Exception_Erroneous_stack_trace])
        End Function
        Public Shared Function [Exception_Unable_to_add_row]() As String
            Return NameOf([Exception_Unable_to_add_row])
        End Function
        Public Shared Function [Exception_Unable_to_get_column]() As String
            Return NameOf([Exception_Unable_to_get_column])
        End Function
        Public Shared Function [ExecuteSqlLogMessage]() As String
            Return NameOf([ExecuteSqlLogMessage])
        End Function
        Public Shared Function [ExecutingQueriesStatus]() As String
            Return NameOf([ExecutingQueriesStatus])
        End Function
        Public Shared Function [Exists_Err_Prefix]() As String
            Return NameOf([Exists_Err_Prefix])
        End Function
        Public Shared Function [Exists_Err_Suffix]() As String
            Return NameOf([Exists_Err_Suffix])
        End Function
        Public Shared Function [ExpandErrorKey]() As String
            Return NameOf([ExpandErrorKey])
        End Function
        Public Shared Function [Export]() As String
            Return NameOf([Export])
        End Function
        Public Shared Function [ExportCompleted]() As String
            Return NameOf([ExportCompleted])
        End Function
        Public Shared Function [ExportIndexSeparator]() As String
            Return NameOf([ExportIndexSeparator])
        End Function
        Public Shared Function [ExportSemaphoreName]() As String
            Return NameOf([ExportSemaphoreName])
        End Function
        Public Shared Function [ExportStatisticsHeader]() As String
            Return NameOf([ExportStatisticsHeader])
        End Function
        Public Shared Function [ExportSummaryHeader]() As String
            Return NameOf([ExportSummaryHeader])
        End Function
        Public Shared Function [ExportThreadName]() As String
            Return NameOf([ExportThreadName])
        End Function
        Public Shared Function [ExportTime]() As String
            Return NameOf([ExportTime])
        End Function
        Public Shared Function [ExportToXmlSettings]() As String
            Return NameOf([ExportToXmlSettings])
        End Function
        Public Shared Function [ExportedHeading]() As String
            Return NameOf([ExportedHeading])
        End Function
        Public Shared Function [ExportedLibrariesLabel]() As String
            Return NameOf([ExportedLibrariesLabel])
        End Function
        Public Shared Function [ExportedSizeLabel]() As String
            Return NameOf([ExportedSizeLabel])
        End Function
        Public Shared Function [ExtraColumn]() As String
            Return NameOf([ExtraColumn])
        End Function
        Public Shared Function [FailedResultMessage]() As String
            Return NameOf([FailedResultMessage])
        End Function
        Public Shared Function [FailedToLoadLogMessage]() As String
            Return NameOf([FailedToLoadLogMessage])
        End Function
        Public Shared Function [FailedToLoadLogSuffix]() As String
            Return NameOf([FailedToLoadLogSuffix])
        End Function
        Public Shared Function [FailedToMatchResource]() As String
            Return NameOf([FailedToMatchResource])
        End Function
        Public Shared Function [FailedToOpenDatabase]() As String
            Return NameOf([FailedToOpenDatabase])
        End Function
        Public Shared Function [FailedToReadData]() As String
            Return NameOf([FailedToReadData])
        End Function
        Public Shared Function [FailedToReadPageData]() As String
            Return NameOf([FailedToReadPageData])
        End Function
        Public Shared Function [FavoriteCheckName]() As String
            Return NameOf([FavoriteCheckName])
        End Function
        Public Shared Function [FavoriteCheckText]() As String
            Return NameOf([FavoriteCheckText])
        End Function
        Public Shared Function [FieldLabel]() As String
            Return NameOf([FieldLabel])
        End Function
        Public Shared Function [FieldNameColumn]() As String
            Return NameOf([FieldNameColumn])
        End Function
        Public Shared Function [FileCreatedColumnMessage]() As String
            Return NameOf([FileCreatedColumnMessage])
        End Function
        Public Shared Function [FileExportCaption]() As String
            Return NameOf([FileExportCaption])
        End Function
        Public Shared Function [FileExportErrorText]() As String
            Return NameOf([FileExportErrorText])
        End Function
        Public Shared Function [FileIdColumn]() As String
            Return NameOf([FileIdColumn])
        End Function
        Public Shared Function [FileMacroKey]() As String
            Return NameOf([FileMacroKey])
        End Function
        Public Shared Function [FileMacroValue]() As String
            Return NameOf([FileMacroValue])
        End Function
        Public Shared Function [FileModifiedColumnMessage]() As String
            Return NameOf([FileModifiedColumnMessage])
        End Function
        Public Shared Function [FileNameColumn]() As String
            Return NameOf([FileNameColumn])
        End Function
        Public Shared Function [FileNameDefault]() As String
            Return NameOf([FileNameDefault])
        End Function
        Public Shared Function [FileNotFoundFormat]() As String
            Return NameOf([FileNotFoundFormat])
        End Function
        Public Shared Function [FileNotFoundPrefix]() As String
            Return NameOf([FileNotFoundPrefix])
        End Function
        Public Shared Function [FileQueryConjunction]() As String
            Return NameOf([FileQueryConjunction])
        End Function
        Public Shared Function [FileSelectionMessage]() As String
            Return NameOf([FileSelectionMessage])
        End Function
        Public Shared Function [FileSize_ColumnName]() As String
            Return NameOf([FileSize_ColumnName])
        End Function
        Public Shared Function [FileVersionsExportedLabel]() As String
            Return NameOf([FileVersionsExportedLabel])
        End Function
        Public Shared Function [FileVersionsLabel]() As String
            Return NameOf([FileVersionsLabel])
        End Function
        Public Shared Function [FilesExportedLabel]() As String
            Return NameOf([FilesExportedLabel])
        End Function
        Public Shared Function [FilesIgnoredLabel]() As String
            Return NameOf([FilesIgnoredLabel])
        End Function
        Public Shared Function [FilesLabel]() As String
            Return NameOf([FilesLabel])
        End Function
        Public Shared Function [FilesOverwrittenLabel]() As String
            Return NameOf([FilesOverwrittenLabel])
        End Function
        Public Shared Function [FillPageName]() As String
            Return NameOf([FillPageName])
        End Function
        Public Shared Function [FillReportPageName]() As String
            Return NameOf([FillReportPageName])
        End Function
        Public Shared Function [FillReportPageTitle]() As String
            Return NameOf([FillReportPageTitle])
        End Function
        Public Shared Function [FillingActivityLog]() As String
            Return NameOf([FillingActivityLog])
        End Function
        Public Shared Function [FilteredNoDataMessage]() As String
            Return NameOf([FilteredNoDataMessage])
        End Function
        Public Shared Function [FilteredPathQueryFormat]() As String
            Return NameOf([FilteredPathQueryFormat])
        End Function
        Public Shared Function [FilteredReportProcessText]() As String
            Return NameOf([FilteredReportProcessText])
        End Function
        Public Shared Function [FilteredReportQuery]() As String
            Return NameOf([FilteredReportQuery])
        End Function
        Public Shared Function [FilteredReportRowCountQuery]() As String
            Return NameOf([FilteredReportRowCountQuery])
        End Function
        Public Shared Function [FilteringStatus]() As String
            Return NameOf([FilteringStatus])
        End Function
        Public Shared Function [FindLogSource]() As String
            Return NameOf([FindLogSource])
        End Function
        Public Shared Function [FinishingProcessStatusText]() As String
            Return NameOf([FinishingProcessStatusText])
        End Function
        Public Shared Function [FirstChoiceText]() As String
            Return NameOf([FirstChoiceText])
        End Function
        Public Shared Function [FirstColumnField]() As String
            Return NameOf([FirstColumnField])
        End Function
        Public Shared Function [FirstColumnName]() As String
            Return NameOf([FirstColumnName])
        End Function
        Public Shared Function [FirstExtraStatusKey]() As String
            Return NameOf([FirstExtraStatusKey])
        End Function
        Public Shared Function [FirstNameColumn]() As String
            Return NameOf([FirstNameColumn])
        End Function
        Public Shared Function [FirstNameParameter]() As String
            Return NameOf([FirstNameParameter])
        End Function
        Public Shared Function [FirstNumberColumn]() As String
            Return NameOf([FirstNumberColumn])
        End Function
        Public Shared Function [FirstTotalQuery]() As String
            Return NameOf([FirstTotalQuery])
        End Function
        Public Shared Function [FirstTotalSuffix]() As String
            Return NameOf([FirstTotalSuffix])
        End Function
        Public Shared Function [FolderCreatedColumnMessage]() As String
            Return NameOf([FolderCreatedColumnMessage])
        End Function
        Public Shared Function [FolderDestination]() As String
            Return NameOf([FolderDestination])
        End Function
        Public Shared Function [FolderMacroCaption]() As String
            Return NameOf([FolderMacroCaption])
        End Function
        Public Shared Function [FolderMacroExpression]() As String
            Return NameOf([FolderMacroExpression])
        End Function
        Public Shared Function [FolderMacroKey]() As String
            Return NameOf([FolderMacroKey])
        End Function
        Public Shared Function [FolderMacroTitle]() As String
            Return NameOf([FolderMacroTitle])
        End Function
        Public Shared Function [FolderModifiedColumnMessage]() As String
            Return NameOf([FolderModifiedColumnMessage])
        End Function
        Public Shared Function [FolderNameColumn]() As String
            Return NameOf([FolderNameColumn])
        End Function
        Public Shared Function [FolderNotFoundPrefix]() As String
            Return NameOf([FolderNotFoundPrefix])
        End Function
        Public Shared Function [FolderTree]() As String
            Return NameOf([FolderTree])
        End Function
        Public Shared Function [FoldersCreatedLabel]() As String
            Return NameOf([FoldersCreatedLabel])
        End Function
        Public Shared Function [FoldersLabel]() As String
            Return NameOf([FoldersLabel])
        End Function
        Public Shared Function [FormFontName]() As String
            Return NameOf([FormFontName])
        End Function
        Public Shared Function [FormLoadedKey]() As String
            Return NameOf([FormLoadedKey])
        End Function
        Public Shared Function [FormMacroKey]() As String
            Return NameOf([FormMacroKey])
        End Function
        Public Shared Function [FormMacroValue]() As String
            Return NameOf([FormMacroValue])
        End Function
        Public Shared Function [FormName]() As String
            Return NameOf([FormName])
        End Function
        Public Shared Function [FormTitle]() As String
            Return NameOf([FormTitle])
        End Function
        Public Shared Function [Form_Caption]() As String
            Return NameOf([Form_Caption])
        End Function
        Public Shared Function [FormatColumn]() As String
            Return NameOf([FormatColumn])
        End Function
        Public Shared Function [FormatColumnName]() As String
            Return NameOf([FormatColumnName])
        End Function
        Public Shared Function [FormatSeparator]() As String
            Return NameOf([FormatSeparator])
        End Function
        Public Shared Function [FormatTypeThreePart]() As String
            Return NameOf([FormatTypeThreePart])
        End Function
        Public Shared Function [FormatTypeTwoPart]() As String
            Return NameOf([FormatTypeTwoPart])
        End Function
        Public Shared Function [FourthColumnField]() As String
            Return NameOf([FourthColumnField])
        End Function
        Public Shared Function [GatewaySignalName]() As String
            Return NameOf([GatewaySignalName])
        End Function
        Public Shared Function [GetActionButtonsPanelName]() As String
            Return NameOf([GetActionButtonsPanelName])
        End Function
        Public Shared Function [GetActionPanelName]() As String
            Return NameOf([GetActionPanelName])
        End Function
        Public Shared Function [GetActionSeparatorName]() As String
            Return NameOf([GetActionSeparatorName])
        End Function
        Public Shared Function [GetActivateFeatureNoName]() As String
            Return NameOf([GetActivateFeatureNoName])
        End Function
        Public Shared Function [GetActivateFeatureYesName]() As String
            Return NameOf([GetActivateFeatureYesName])
        End Function
        Public Shared Function [GetActivateFeaturesText]() As String
            Return NameOf([GetActivateFeaturesText])
        End Function
        Public Shared Function [GetActiveSessionCountQuery]() As String
            Return NameOf([GetActiveSessionCountQuery])
        End Function
        Public Shared Function [GetActivityDBPath]() As String
            Return NameOf([GetActivityDBPath])
        End Function
        Public Shared Function [GetActivityReportErrorPrefixInLogFile]() As String
            Return NameOf([GetActivityReportErrorPrefixInLogFile])
        End Function
        Public Shared Function [GetAddButtonName]() As String
            Return NameOf([GetAddButtonName])
        End Function
        Public Shared Function [GetAddButtonText]() As String
            Return NameOf([GetAddButtonText])
        End Function
        Public Shared Function [GetAddProfileCaption]() As String
            Return NameOf([GetAddProfileCaption])
        End Function
        Public Shared Function [GetAddProfileErrorText]() As String
            Return NameOf([GetAddProfileErrorText])
        End Function
        Public Shared Function [GetAddSheetButtonName]() As String
            Return NameOf([GetAddSheetButtonName])
        End Function
        Public Shared Function [GetAddSheetErrorText]() As String
            Return NameOf([GetAddSheetErrorText])
        End Function
        Public Shared Function [GetAddToFavoritesText]() As String
            Return NameOf([GetAddToFavoritesText])
        End Function
        Public Shared Function [GetAdditionalCheckBoxName]() As String
            Return NameOf([GetAdditionalCheckBoxName])
        End Function
        Public Shared Function [GetAdditionalCheckBoxText]() As String
            Return NameOf([GetAdditionalCheckBoxText])
        End Function
        Public Shared Function [GetAgentNotFoundMessage]() As String
            Return NameOf([GetAgentNotFoundMessage])
        End Function
        Public Shared Function [GetAgentServicePath]() As String
            Return NameOf([GetAgentServicePath])
        End Function
        Public Shared Function [GetAgentUrlFormat]() As String
            Return NameOf([GetAgentUrlFormat])
        End Function
        Public Shared Function [GetAllColumnsRadioName]() As String
            Return NameOf([GetAllColumnsRadioName])
        End Function
        Public Shared Function [GetAllColumnsRadioText]() As String
            Return NameOf([GetAllColumnsRadioText])
        End Function
        Public Shared Function [GetAllSitesTraversalOption]() As String
            Return NameOf([GetAllSitesTraversalOption])
        End Function
        Public Shared Function [GetAllSitesTraversalValue]() As String
            Return NameOf([GetAllSitesTraversalValue])
        End Function
        Public Shared Function [GetAltSpreadsheetExtension]() As String
            Return NameOf([GetAltSpreadsheetExtension])
        End Function
        Public Shared Function [GetAppendModeHeadingText]() As String
            Return NameOf([GetAppendModeHeadingText])
        End Function
        Public Shared Function [GetAppendModePanelName]() As String
            Return NameOf([GetAppendModePanelName])
        End Function
        Public Shared Function [GetAppendNoteText]() As String
            Return NameOf([GetAppendNoteText])
        End Function
        Public Shared Function [GetAppendRadioName]() As String
            Return NameOf([GetAppendRadioName])
        End Function
        Public Shared Function [GetAppendRadioText]() As String
            Return NameOf([GetAppendRadioText])
        End Function
        Public Shared Function [GetApplicationName]() As String
            Return NameOf([GetApplicationName])
        End Function
        Public Shared Function [GetAssemblyCopyright]() As String
            Return NameOf([GetAssemblyCopyright])
        End Function
        Public Shared Function [GetAuthenticationComboName]() As String
            Return NameOf([GetAuthenticationComboName])
        End Function
        Public Shared Function [GetAuthenticationLabelName]() As String
            Return NameOf([GetAuthenticationLabelName])
        End Function
        Public Shared Function [GetAuthenticationLabelText]() As String
            Return NameOf([GetAuthenticationLabelText])
        End Function
        Public Shared Function [GetAuthenticationModeBoxName]() As String
            Return NameOf([GetAuthenticationModeBoxName])
        End Function
        Public Shared Function [GetAuthenticationOptionFour]() As String
            Return NameOf([GetAuthenticationOptionFour])
        End Function
        Public Shared Function [GetAuthenticationOptionOne]() As String
            Return NameOf([GetAuthenticationOptionOne])
        End Function
        Public Shared Function [GetAuthenticationOptionThree]() As String
            Return NameOf([GetAuthenticationOptionThree])
        End Function
        Public Shared Function [GetAuthenticationOptionTwo]() As String
            Return NameOf([GetAuthenticationOptionTwo])
        End Function
        Public Shared Function [GetAuthenticationPanelName]() As String
            Return NameOf([GetAuthenticationPanelName])
        End Function
        Public Shared Function [GetBannerFormat]() As String
            Return NameOf([GetBannerFormat])
        End Function
        Public Shared Function [GetBannerLabelName]() As String
            Return NameOf([GetBannerLabelName])
        End Function
        Public Shared Function [GetBannerLabelText]() As String
            Return NameOf([GetBannerLabelText])
        End Function
        Public Shared Function [GetBannerPanelName]() As String
            Return NameOf([GetBannerPanelName])
        End Function
        Public Shared Function [GetBannerSeparatorName]() As String
            Return NameOf([GetBannerSeparatorName])
        End Function
        Public Shared Function [GetBannerText]() As String
            Return NameOf([GetBannerText])
        End Function
        Public Shared Function [GetBatchFileErrorText]() As String
            Return NameOf([GetBatchFileErrorText])
        End Function
        Public Shared Function [GetBatchTaskName]() As String
            Return NameOf([GetBatchTaskName])
        End Function
        Public Shared Function [GetBlankPasswordMessage]() As String
            Return NameOf([GetBlankPasswordMessage])
        End Function
        Public Shared Function [GetBoldFontName]() As String
            Return NameOf([GetBoldFontName])
        End Function
        Public Shared Function [GetBottomPanelName]() As String
            Return NameOf([GetBottomPanelName])
        End Function
        Public Shared Function [GetBrowseButtonName]() As String
            Return NameOf([GetBrowseButtonName])
        End Function
        Public Shared Function [GetBrowseButtonText]() As String
            Return NameOf([GetBrowseButtonText])
        End Function
        Public Shared Function [GetBrowseErrorCaption]() As String
            Return NameOf([GetBrowseErrorCaption])
        End Function
        Public Shared Function [GetBrowseErrorText]() As String
            Return NameOf([GetBrowseErrorText])
        End Function
        Public Shared Function [GetBrowseImageKey]() As String
            Return NameOf([GetBrowseImageKey])
        End Function
        Public Shared Function [GetBrowseImageName]() As String
            Return NameOf([GetBrowseImageName])
        End Function
        Public Shared Function [GetBrowseLogCategory]() As String
            Return NameOf([GetBrowseLogCategory])
        End Function
        Public Shared Function [GetBrowseLogKey]() As String
            Return NameOf([GetBrowseLogKey])
        End Function
        Public Shared Function [GetBrowseSourceColumnButtonName]() As String
            Return NameOf([GetBrowseSourceColumnButtonName])
        End Function
        Public Shared Function [GetBrowseTemplateButtonName]() As String
            Return NameOf([GetBrowseTemplateButtonName])
        End Function
        Public Shared Function [GetBulkImportDescriptionText]() As String
            Return NameOf([GetBulkImportDescriptionText])
        End Function
        Public Shared Function [GetBulkImportHeadingText]() As String
            Return NameOf([GetBulkImportHeadingText])
        End Function
        Public Shared Function [GetBulkImportNoteText]() As String
            Return NameOf([GetBulkImportNoteText])
        End Function
        Public Shared Function [GetBulkImportPageDescription]() As String
            Return NameOf([GetBulkImportPageDescription])
        End Function
        Public Shared Function [GetBulkImportPageName]() As String
            Return NameOf([GetBulkImportPageName])
        End Function
        Public Shared Function [GetBulkImportPageSource]() As String
            Return NameOf([GetBulkImportPageSource])
        End Function
        Public Shared Function [GetBulkImportPageTitle]() As String
            Return NameOf([GetBulkImportPageTitle])
        End Function
        Public Shared Function [GetBulkImportSubtitleText]() As String
            Return NameOf([GetBulkImportSubtitleText])
        End Function
        Public Shared Function [GetButtonPanelName]() As String
            Return NameOf([GetButtonPanelName])
        End Function
        Public Shared Function [GetCancelButtonName]() As String
            Return NameOf([GetCancelButtonName])
        End Function
        Public Shared Function [GetCancelButtonText]() As String
            Return NameOf([GetCancelButtonText])
        End Function
        Public Shared Function [GetCancelText]() As String
            Return NameOf([GetCancelText])
        End Function
        Public Shared Function [GetCaptionLabelName]() As String
            Return NameOf([GetCaptionLabelName])
        End Function
        Public Shared Function [GetCboDestinationName]() As String
            Return NameOf([GetCboDestinationName])
        End Function
        Public Shared Function [GetCboMetadataSourceName]() As String
            Return NameOf([GetCboMetadataSourceName])
        End Function
        Public Shared Function [GetCboSourceName]() As String
            Return NameOf([GetCboSourceName])
        End Function
        Public Shared Function [GetCboSourceTypeName]() As String
            Return NameOf([GetCboSourceTypeName])
        End Function
        Public Shared Function [GetCheckingSheetStatus]() As String
            Return NameOf([GetCheckingSheetStatus])
        End Function
        Public Shared Function [GetClearButtonName]() As String
            Return NameOf([GetClearButtonName])
        End Function
        Public Shared Function [GetClearButtonText]() As String
            Return NameOf([GetClearButtonText])
        End Function
        Public Shared Function [GetClearProfilesLogSource]() As String
            Return NameOf([GetClearProfilesLogSource])
        End Function
        Public Shared Function [GetClient_ipColumnName]() As String
            Return NameOf([GetClient_ipColumnName])
        End Function
        Public Shared Function [GetCloseButtonName]() As String
            Return NameOf([GetCloseButtonName])
        End Function
        Public Shared Function [GetCloseButtonText]() As String
            Return NameOf([GetCloseButtonText])
        End Function
        Public Shared Function [GetColumnDelimiter]() As String
            Return NameOf([GetColumnDelimiter])
        End Function
        Public Shared Function [GetColumnExistsMessage]() As String
            Return NameOf([GetColumnExistsMessage])
        End Function
        Public Shared Function [GetColumnMappingFormName]() As String
            Return NameOf([GetColumnMappingFormName])
        End Function
        Public Shared Function [GetColumnsHeaderText]() As String
            Return NameOf([GetColumnsHeaderText])
        End Function
        Public Shared Function [GetColumnsInfoIconName]() As String
            Return NameOf([GetColumnsInfoIconName])
        End Function
        Public Shared Function [GetColumnsInfoToolTip]() As String
            Return NameOf([GetColumnsInfoToolTip])
        End Function
        Public Shared Function [GetColumnsRequiredCaption]() As String
            Return NameOf([GetColumnsRequiredCaption])
        End Function
        Public Shared Function [GetColumnsRequiredMessage]() As String
            Return NameOf([GetColumnsRequiredMessage])
        End Function
        Public Shared Function [GetColumnsTextBoxName]() As String
            Return NameOf([GetColumnsTextBoxName])
        End Function
        Public Shared Function [GetColumnsTextBoxTag]() As String
            Return NameOf([GetColumnsTextBoxTag])
        End Function
        Public Shared Function [GetColumnsTextBoxText]() As String
            Return NameOf([GetColumnsTextBoxText])
        End Function
        Public Shared Function [GetCombinedQuery]() As String
            Return NameOf([GetCombinedQuery])
        End Function
        Public Shared Function [GetConfirmPasswordBoxName]() As String
            Return NameOf([GetConfirmPasswordBoxName])
        End Function
        Public Shared Function [GetConfirmPasswordLabelName]() As String
            Return NameOf([GetConfirmPasswordLabelName])
        End Function
        Public Shared Function [GetConfirmPasswordLabelText]() As String
            Return NameOf([GetConfirmPasswordLabelText])
        End Function
        Public Shared Function [GetConflictLabelText]() As String
            Return NameOf([GetConflictLabelText])
        End Function
        Public Shared Function [GetConflictPanelName]() As String
            Return NameOf([GetConflictPanelName])
        End Function
        Public Shared Function [GetConnectErrorMessage]() As String
            Return NameOf([GetConnectErrorMessage])
        End Function
        Public Shared Function [GetConnectLinkText]() As String
            Return NameOf([GetConnectLinkText])
        End Function
        Public Shared Function [GetConnectSourceStatus]() As String
            Return NameOf([GetConnectSourceStatus])
        End Function
        Public Shared Function [GetConnectStatus]() As String
            Return NameOf([GetConnectStatus])
        End Function
        Public Shared Function [GetConnectSuccessMessage]() As String
            Return NameOf([GetConnectSuccessMessage])
        End Function
        Public Shared Function [GetConnectTargetStatus]() As String
            Return NameOf([GetConnectTargetStatus])
        End Function
        Public Shared Function [GetConnectingMessage]() As String
            Return NameOf([GetConnectingMessage])
        End Function
        Public Shared Function [GetConnectionErrorFormat]() As String
            Return NameOf([GetConnectionErrorFormat])
        End Function
        Public Shared Function [GetConnectionLogSource]() As String
            Return NameOf([GetConnectionLogSource])
        End Function
        Public Shared Function [GetConnectionTestUser]() As String
            Return NameOf([GetConnectionTestUser])
        End Function
        Public Shared Function [GetContentPanelName]() As String
            Return NameOf([GetContentPanelName])
        End Function
        Public Shared Function [GetContentTypeBoxName]() As String
            Return NameOf([GetContentTypeBoxName])
        End Function
        Public Shared Function [GetContentTypeColumnName]() As String
            Return NameOf([GetContentTypeColumnName])
        End Function
        Public Shared Function [GetContentTypeLabel]() As String
            Return NameOf([GetContentTypeLabel])
        End Function
        Public Shared Function [GetContentTypeLabelText]() As String
            Return NameOf([GetContentTypeLabelText])
        End Function
        Public Shared Function [GetCopiedByText]() As String
            Return NameOf([GetCopiedByText])
        End Function
        Public Shared Function [GetCopiedByValue]() As String
            Return NameOf([GetCopiedByValue])
        End Function
        Public Shared Function [GetCopiedDateText]() As String
            Return NameOf([GetCopiedDateText])
        End Function
        Public Shared Function [GetCopiedDateValue]() As String
            Return NameOf([GetCopiedDateValue])
        End Function
        Public Shared Function [GetCounterMacroKey]() As String
            Return NameOf([GetCounterMacroKey])
        End Function
        Public Shared Function [GetCreateCredentialAction]() As String
            Return NameOf([GetCreateCredentialAction])
        End Function
        Public Shared Function [GetCreateOptionBannerText]() As String
            Return NameOf([GetCreateOptionBannerText])
        End Function
        Public Shared Function [GetCreateOptionDialogTitle]() As String
            Return NameOf([GetCreateOptionDialogTitle])
        End Function
        Public Shared Function [GetCreateOptionTraversalText]() As String
            Return NameOf([GetCreateOptionTraversalText])
        End Function
        Public Shared Function [GetCreateTopLevelFolderLabelName]() As String
            Return NameOf([GetCreateTopLevelFolderLabelName])
        End Function
        Public Shared Function [GetCreateTopLevelFolderLabelText]() As String
            Return NameOf([GetCreateTopLevelFolderLabelText])
        End Function
        Public Shared Function [GetCreateTopLevelFolderPanelName]() As String
            Return NameOf([GetCreateTopLevelFolderPanelName])
        End Function
        Public Shared Function [GetCreateTopSiteNoName]() As String
            Return NameOf([GetCreateTopSiteNoName])
        End Function
        Public Shared Function [GetCreateTopSiteYesName]() As String
            Return NameOf([GetCreateTopSiteYesName])
        End Function
        Public Shared Function [GetCreatedColumnText]() As String
            Return NameOf([GetCreatedColumnText])
        End Function
        Public Shared Function [GetCreatedDateText]() As String
            Return NameOf([GetCreatedDateText])
        End Function
        Public Shared Function [GetCredentialErrorMessage]() As String
            Return NameOf([GetCredentialErrorMessage])
        End Function
        Public Shared Function [GetCredentialExistsMessage]() As String
            Return NameOf([GetCredentialExistsMessage])
        End Function
        Public Shared Function [GetCredentialLogMessage]() As String
            Return NameOf([GetCredentialLogMessage])
        End Function
        Public Shared Function [GetCredentialLogSource]() As String
            Return NameOf([GetCredentialLogSource])
        End Function
        Public Shared Function [GetCredentialLogText]() As String
            Return NameOf([GetCredentialLogText])
        End Function
        Public Shared Function [GetCredentialsCaption]() As String
            Return NameOf([GetCredentialsCaption])
        End Function
        Public Shared Function [GetCredentialsPanelName]() As String
            Return NameOf([GetCredentialsPanelName])
        End Function
        Public Shared Function [GetCredentialsTitle]() As String
            Return NameOf([GetCredentialsTitle])
        End Function
        Public Shared Function [GetCurrentUserBannerFormat]() As String
            Return NameOf([GetCurrentUserBannerFormat])
        End Function
        Public Shared Function [GetCurrentUserTag]() As String
            Return NameOf([GetCurrentUserTag])
        End Function
        Public Shared Function [GetCurrentWeekText]() As String
            Return NameOf([GetCurrentWeekText])
        End Function
        Public Shared Function [GetCurrentYearText]() As String
            Return NameOf([GetCurrentYearText])
        End Function
        Public Shared Function [GetCustomColumnsLabelName]() As String
            Return NameOf([GetCustomColumnsLabelName])
        End Function
        Public Shared Function [GetCustomColumnsLabelText]() As String
            Return NameOf([GetCustomColumnsLabelText])
        End Function
        Public Shared Function [GetCustomColumnsRadioName]() As String
            Return NameOf([GetCustomColumnsRadioName])
        End Function
        Public Shared Function [GetCustomColumnsRadioText]() As String
            Return NameOf([GetCustomColumnsRadioText])
        End Function
        Public Shared Function [GetCustomNameDisplay]() As String
            Return NameOf([GetCustomNameDisplay])
        End Function
        Public Shared Function [GetCustomNameMarker]() As String
            Return NameOf([GetCustomNameMarker])
        End Function
        Public Shared Function [GetDateColumnName]() As String
            Return NameOf([GetDateColumnName])
        End Function
        Public Shared Function [GetDateFormat]() As String
            Return NameOf([GetDateFormat])
        End Function
        Public Shared Function [GetDateFormatComboName]() As String
            Return NameOf([GetDateFormatComboName])
        End Function
        Public Shared Function [GetDateFormatItem0]() As String
            Return NameOf([GetDateFormatItem0])
        End Function
        Public Shared Function [GetDateFormatItem1]() As String
            Return NameOf([GetDateFormatItem1])
        End Function
        Public Shared Function [GetDateFormatItem10]() As String
            Return NameOf([GetDateFormatItem10])
        End Function
        Public Shared Function [GetDateFormatItem11]() As String
            Return NameOf([GetDateFormatItem11])
        End Function
        Public Shared Function [GetDateFormatItem12]() As String
            Return NameOf([GetDateFormatItem12])
        End Function
        Public Shared Function [GetDateFormatItem13]() As String
            Return NameOf([GetDateFormatItem13])
        End Function
        Public Shared Function [GetDateFormatItem14]() As String
            Return NameOf([GetDateFormatItem14])
        End Function
        Public Shared Function [GetDateFormatItem15]() As String
            Return NameOf([GetDateFormatItem15])
        End Function
        Public Shared Function [GetDateFormatItem16]() As String
            Return NameOf([GetDateFormatItem16])
        End Function
        Public Shared Function [GetDateFormatItem17]() As String
            Return NameOf([GetDateFormatItem17])
        End Function
        Public Shared Function [GetDateFormatItem18]() As String
            Return NameOf([GetDateFormatItem18])
        End Function
        Public Shared Function [GetDateFormatItem19]() As String
            Return NameOf([GetDateFormatItem19])
        End Function
        Public Shared Function [GetDateFormatItem2]() As String
            Return NameOf([GetDateFormatItem2])
        End Function
        Public Shared Function [GetDateFormatItem20]() As String
            Return NameOf([GetDateFormatItem20])
        End Function
        Public Shared Function [GetDateFormatItem21]() As String
            Return NameOf([GetDateFormatItem21])
        End Function
        Public Shared Function [GetDateFormatItem22]() As String
            Return NameOf([GetDateFormatItem22])
        End Function
        Public Shared Function [GetDateFormatItem3]() As String
            Return NameOf([GetDateFormatItem3])
        End Function
        Public Shared Function [GetDateFormatItem4]() As String
            Return NameOf([GetDateFormatItem4])
        End Function
        Public Shared Function [GetDateFormatItem5]() As String
            Return NameOf([GetDateFormatItem5])
        End Function
        Public Shared Function [GetDateFormatItem6]() As String
            Return NameOf([GetDateFormatItem6])
        End Function
        Public Shared Function [GetDateFormatItem7]() As String
            Return NameOf([GetDateFormatItem7])
        End Function
        Public Shared Function [GetDateFormatItem8]() As String
            Return NameOf([GetDateFormatItem8])
        End Function
        Public Shared Function [GetDateFormatItem9]() As String
            Return NameOf([GetDateFormatItem9])
        End Function
        Public Shared Function [GetDateMacroKey]() As String
            Return NameOf([GetDateMacroKey])
        End Function
        Public Shared Function [GetDefaultBannerText]() As String
            Return NameOf([GetDefaultBannerText])
        End Function
        Public Shared Function [GetDefaultEmptyTime]() As String
            Return NameOf([GetDefaultEmptyTime])
        End Function
        Public Shared Function [GetDefaultErrorText]() As String
            Return NameOf([GetDefaultErrorText])
        End Function
        Public Shared Function [GetDefaultProfileItem]() As String
            Return NameOf([GetDefaultProfileItem])
        End Function
        Public Shared Function [GetDefaultSourceLogKey]() As String
            Return NameOf([GetDefaultSourceLogKey])
        End Function
        Public Shared Function [GetDefaultTaskName]() As String
            Return NameOf([GetDefaultTaskName])
        End Function
        Public Shared Function [GetDefaultTemplateText]() As String
            Return NameOf([GetDefaultTemplateText])
        End Function
        Public Shared Function [GetDefaultTitle]() As String
            Return NameOf([GetDefaultTitle])
        End Function
        Public Shared Function [GetDefaultUrlPrefix]() As String
            Return NameOf([GetDefaultUrlPrefix])
        End Function
        Public Shared Function [GetDefaultValueText]() As String
            Return NameOf([GetDefaultValueText])
        End Function
        Public Shared Function [GetDeleteProfileLogSource]() As String
            Return NameOf([GetDeleteProfileLogSource])
        End Function
        Public Shared Function [GetDeleteProfilesLogSource]() As String
            Return NameOf([GetDeleteProfilesLogSource])
        End Function
        Public Shared Function [GetDeletingProfilesText]() As String
            Return NameOf([GetDeletingProfilesText])
        End Function
        Public Shared Function [GetDestinationAuthenticationComboName]() As String
            Return NameOf([GetDestinationAuthenticationComboName])
        End Function
        Public Shared Function [GetDestinationAuthenticationLabelName]() As String
            Return NameOf([GetDestinationAuthenticationLabelName])
        End Function
        Public Shared Function [GetDestinationBrowseButtonName]() As String
            Return NameOf([GetDestinationBrowseButtonName])
        End Function
        Public Shared Function [GetDestinationColumnToolTipText]() As String
            Return NameOf([GetDestinationColumnToolTipText])
        End Function
        Public Shared Function [GetDestinationDetailPanelName]() As String
            Return NameOf([GetDestinationDetailPanelName])
        End Function
        Public Shared Function [GetDestinationExampleLabelName]() As String
            Return NameOf([GetDestinationExampleLabelName])
        End Function
        Public Shared Function [GetDestinationHeaderLabelName]() As String
            Return NameOf([GetDestinationHeaderLabelName])
        End Function
        Public Shared Function [GetDestinationHeaderText]() As String
            Return NameOf([GetDestinationHeaderText])
        End Function
        Public Shared Function [GetDestinationIconPanelName]() As String
            Return NameOf([GetDestinationIconPanelName])
        End Function
        Public Shared Function [GetDestinationLeaveLogKey]() As String
            Return NameOf([GetDestinationLeaveLogKey])
        End Function
        Public Shared Function [GetDestinationPanelName]() As String
            Return NameOf([GetDestinationPanelName])
        End Function
        Public Shared Function [GetDestinationPasswordBoxName]() As String
            Return NameOf([GetDestinationPasswordBoxName])
        End Function
        Public Shared Function [GetDestinationPasswordEmptyMessage]() As String
            Return NameOf([GetDestinationPasswordEmptyMessage])
        End Function
        Public Shared Function [GetDestinationPasswordLabelName]() As String
            Return NameOf([GetDestinationPasswordLabelName])
        End Function
        Public Shared Function [GetDestinationProfileComboName]() As String
            Return NameOf([GetDestinationProfileComboName])
        End Function
        Public Shared Function [GetDestinationToolTipTitle]() As String
            Return NameOf([GetDestinationToolTipTitle])
        End Function
        Public Shared Function [GetDestinationUrlLabelName]() As String
            Return NameOf([GetDestinationUrlLabelName])
        End Function
        Public Shared Function [GetDestinationUrlPanelName]() As String
            Return NameOf([GetDestinationUrlPanelName])
        End Function
        Public Shared Function [GetDestinationUrlTextBoxName]() As String
            Return NameOf([GetDestinationUrlTextBoxName])
        End Function
        Public Shared Function [GetDestinationUseCredentialLabelName]() As String
            Return NameOf([GetDestinationUseCredentialLabelName])
        End Function
        Public Shared Function [GetDestinationUseCredentialText]() As String
            Return NameOf([GetDestinationUseCredentialText])
        End Function
        Public Shared Function [GetDestinationUsernameLabelName]() As String
            Return NameOf([GetDestinationUsernameLabelName])
        End Function
        Public Shared Function [GetDetailLabelName]() As String
            Return NameOf([GetDetailLabelName])
        End Function
        Public Shared Function [GetDetailsPanelName]() As String
            Return NameOf([GetDetailsPanelName])
        End Function
        Public Shared Function [GetDialogFontName]() As String
            Return NameOf([GetDialogFontName])
        End Function
        Public Shared Function [GetDialogName]() As String
            Return NameOf([GetDialogName])
        End Function
        Public Shared Function [GetDialogTitle]() As String
            Return NameOf([GetDialogTitle])
        End Function
        Public Shared Function [GetDomainFormatCaption]() As String
            Return NameOf([GetDomainFormatCaption])
        End Function
        Public Shared Function [GetDomainFormatMessage]() As String
            Return NameOf([GetDomainFormatMessage])
        End Function
        Public Shared Function [GetDomainSeparator]() As String
            Return NameOf([GetDomainSeparator])
        End Function
        Public Shared Function [GetDurationColumnName]() As String
            Return NameOf([GetDurationColumnName])
        End Function
        Public Shared Function [GetEmptyUrlCaption]() As String
            Return NameOf([GetEmptyUrlCaption])
        End Function
        Public Shared Function [GetEmptyUrlMessage]() As String
            Return NameOf([GetEmptyUrlMessage])
        End Function
        Public Shared Function [GetEmptyValueMessage]() As String
            Return NameOf([GetEmptyValueMessage])
        End Function
        Public Shared Function [GetEnterCustomName]() As String
            Return NameOf([GetEnterCustomName])
        End Function
        Public Shared Function [GetEnterTemplateMessage]() As String
            Return NameOf([GetEnterTemplateMessage])
        End Function
        Public Shared Function [GetEnterTemplateSubsitesMessage]() As String
            Return NameOf([GetEnterTemplateSubsitesMessage])
        End Function
        Public Shared Function [GetErrorCaption]() As String
            Return NameOf([GetErrorCaption])
        End Function
        Public Shared Function [GetErrorText]() As String
            Return NameOf([GetErrorText])
        End Function
        Public Shared Function [GetErrorTextFormat]() As String
            Return NameOf([GetErrorTextFormat])
        End Function
        Public Shared Function [GetExampleText]() As String
            Return NameOf([GetExampleText])
        End Function
        Public Shared Function [GetExcludeRadioName]() As String
            Return NameOf([GetExcludeRadioName])
        End Function
        Public Shared Function [GetExcludeRadioText]() As String
            Return NameOf([GetExcludeRadioText])
        End Function
        Public Shared Function [GetExecuteReportQueryErrorInLogFile]() As String
            Return NameOf([GetExecuteReportQueryErrorInLogFile])
        End Function
        Public Shared Function [GetExportActivitiesToExcelErrorInLogFile]() As String
            Return NameOf([GetExportActivitiesToExcelErrorInLogFile])
        End Function
        Public Shared Function [GetFeatureIconName]() As String
            Return NameOf([GetFeatureIconName])
        End Function
        Public Shared Function [GetFeaturePanelName]() As String
            Return NameOf([GetFeaturePanelName])
        End Function
        Public Shared Function [GetFetchActivityDataErrorInLogFile]() As String
            Return NameOf([GetFetchActivityDataErrorInLogFile])
        End Function
        Public Shared Function [GetFieldComboName]() As String
            Return NameOf([GetFieldComboName])
        End Function
        Public Shared Function [GetFieldLabelName]() As String
            Return NameOf([GetFieldLabelName])
        End Function
        Public Shared Function [GetFieldLabelText]() As String
            Return NameOf([GetFieldLabelText])
        End Function
        Public Shared Function [GetFieldOption1]() As String
            Return NameOf([GetFieldOption1])
        End Function
        Public Shared Function [GetFieldOption2]() As String
            Return NameOf([GetFieldOption2])
        End Function
        Public Shared Function [GetFieldOption3]() As String
            Return NameOf([GetFieldOption3])
        End Function
        Public Shared Function [GetFieldOption4]() As String
            Return NameOf([GetFieldOption4])
        End Function
        Public Shared Function [GetFieldOption5]() As String
            Return NameOf([GetFieldOption5])
        End Function
        Public Shared Function [GetFieldValueDialogName]() As String
            Return NameOf([GetFieldValueDialogName])
        End Function
        Public Shared Function [GetFieldValueDialogTitle]() As String
            Return NameOf([GetFieldValueDialogTitle])
        End Function
        Public Shared Function [GetFileColumnRequiredMessage]() As String
            Return NameOf([GetFileColumnRequiredMessage])
        End Function
        Public Shared Function [GetFileContentTypeRequiredMessage]() As String
            Return NameOf([GetFileContentTypeRequiredMessage])
        End Function
        Public Shared Function [GetFileCustomRadioName]() As String
            Return NameOf([GetFileCustomRadioName])
        End Function
        Public Shared Function [GetFileCustomRadioText]() As String
            Return NameOf([GetFileCustomRadioText])
        End Function
        Public Shared Function [GetFileDefaultRadioName]() As String
            Return NameOf([GetFileDefaultRadioName])
        End Function
        Public Shared Function [GetFileDefaultRadioText]() As String
            Return NameOf([GetFileDefaultRadioText])
        End Function
        Public Shared Function [GetFileDialogFilter]() As String
            Return NameOf([GetFileDialogFilter]) & "|*.*"
        End Function
        Public Shared Function [GetFileDialogTitle]() As String
            Return NameOf([GetFileDialogTitle])
        End Function
        Public Shared Function [GetFileGroupLabelName]() As String
            Return NameOf([GetFileGroupLabelName])
        End Function
        Public Shared Function [GetFileGroupLabelText]() As String
            Return NameOf([GetFileGroupLabelText])
        End Function
        Public Shared Function [GetFileLabelName]() As String
            Return NameOf([GetFileLabelName])
        End Function
        Public Shared Function [GetFileLabelText]() As String
            Return NameOf([GetFileLabelText])
        End Function
        Public Shared Function [GetFileNameLabelName]() As String
            Return NameOf([GetFileNameLabelName])
        End Function
        Public Shared Function [GetFileNameLabelText]() As String
            Return NameOf([GetFileNameLabelText])
        End Function
        Public Shared Function [GetFileOptionComboName]() As String
            Return NameOf([GetFileOptionComboName])
        End Function
        Public Shared Function [GetFilePanelName]() As String
            Return NameOf([GetFilePanelName])
        End Function
        Public Shared Function [GetFilePathBoxName]() As String
            Return NameOf([GetFilePathBoxName])
        End Function
        Public Shared Function [GetFileRowPanelName]() As String
            Return NameOf([GetFileRowPanelName])
        End Function
        Public Shared Function [GetFileTypeComboName]() As String
            Return NameOf([GetFileTypeComboName])
        End Function
        Public Shared Function [GetFileTypePanelName]() As String
            Return NameOf([GetFileTypePanelName])
        End Function
        Public Shared Function [GetFileTypeTextBoxName]() As String
            Return NameOf([GetFileTypeTextBoxName])
        End Function
        Public Shared Function [GetFillInNoteText]() As String
            Return NameOf([GetFillInNoteText])
        End Function
        Public Shared Function [GetFirstDescriptionLabelName]() As String
            Return NameOf([GetFirstDescriptionLabelName])
        End Function
        Public Shared Function [GetFirstDescriptionLabelText]() As String
            Return NameOf([GetFirstDescriptionLabelText])
        End Function
        Public Shared Function [GetFirstVersionRadioName]() As String
            Return NameOf([GetFirstVersionRadioName])
        End Function
        Public Shared Function [GetFirstVersionRadioText]() As String
            Return NameOf([GetFirstVersionRadioText])
        End Function
        Public Shared Function [GetFolderColumnRequiredMessage]() As String
            Return NameOf([GetFolderColumnRequiredMessage])
        End Function
        Public Shared Function [GetFolderContentTypeRequiredMessage]() As String
            Return NameOf([GetFolderContentTypeRequiredMessage])
        End Function
        Public Shared Function [GetFolderCustomRadioName]() As String
            Return NameOf([GetFolderCustomRadioName])
        End Function
        Public Shared Function [GetFolderCustomRadioText]() As String
            Return NameOf([GetFolderCustomRadioText])
        End Function
        Public Shared Function [GetFolderDefaultRadioName]() As String
            Return NameOf([GetFolderDefaultRadioName])
        End Function
        Public Shared Function [GetFolderDefaultRadioText]() As String
            Return NameOf([GetFolderDefaultRadioText])
        End Function
        Public Shared Function [GetFolderDescriptionPictureBoxName]() As String
            Return NameOf([GetFolderDescriptionPictureBoxName])
        End Function
        Public Shared Function [GetFolderDescriptionToolTipKey]() As String
            Return NameOf([GetFolderDescriptionToolTipKey])
        End Function
        Public Shared Function [GetFolderDialogDescription]() As String
            Return NameOf([GetFolderDialogDescription])
        End Function
        Public Shared Function [GetFolderGroupLabelText]() As String
            Return NameOf([GetFolderGroupLabelText])
        End Function
        Public Shared Function [GetFolderImportDialogName]() As String
            Return NameOf([GetFolderImportDialogName])
        End Function
        Public Shared Function [GetFolderImportDialogText]() As String
            Return NameOf([GetFolderImportDialogText])
        End Function
        Public Shared Function [GetFolderLabelName]() As String
            Return NameOf([GetFolderLabelName])
        End Function
        Public Shared Function [GetFolderOptionComboName]() As String
            Return NameOf([GetFolderOptionComboName])
        End Function
        Public Shared Function [GetFolderPanelName]() As String
            Return NameOf([GetFolderPanelName])
        End Function
        Public Shared Function [GetFolderTraversalLabelName]() As String
            Return NameOf([GetFolderTraversalLabelName])
        End Function
        Public Shared Function [GetFolderTraversalLabelText]() As String
            Return NameOf([GetFolderTraversalLabelText])
        End Function
        Public Shared Function [GetFolderTraversalOptionPanelName]() As String
            Return NameOf([GetFolderTraversalOptionPanelName])
        End Function
        Public Shared Function [GetFolderTypeComboName]() As String
            Return NameOf([GetFolderTypeComboName])
        End Function
        Public Shared Function [GetFolderTypePanelName]() As String
            Return NameOf([GetFolderTypePanelName])
        End Function
        Public Shared Function [GetFolderTypeTextBoxName]() As String
            Return NameOf([GetFolderTypeTextBoxName])
        End Function
        Public Shared Function [GetFontName]() As String
            Return NameOf([GetFontName])
        End Function
        Public Shared Function [GetFormFontName]() As String
            Return NameOf([GetFormFontName])
        End Function
        Public Shared Function [GetFormName]() As String
            Return NameOf([GetFormName])
        End Function
        Public Shared Function [GetFormText]() As String
            Return NameOf([GetFormText])
        End Function
        Public Shared Function [GetFormTitle]() As String
            Return NameOf([GetFormTitle])
        End Function
        Public Shared Function [GetFormatLabelName]() As String
            Return NameOf([GetFormatLabelName])
        End Function
        Public Shared Function [GetFormatLabelText]() As String
            Return NameOf([GetFormatLabelText])
        End Function
        Public Shared Function [GetFormatNumber2]() As String
            Return NameOf([GetFormatNumber2])
        End Function
        Public Shared Function [GetFormatPanelName]() As String
            Return NameOf([GetFormatPanelName])
        End Function
        Public Shared Function [GetForwardSlash]() As String
            Return NameOf([GetForwardSlash])
        End Function
        Public Shared Function [GetFourthDescriptionLabelName]() As String
            Return NameOf([GetFourthDescriptionLabelName])
        End Function
        Public Shared Function [GetFourthDescriptionLabelText]() As String
            Return NameOf([GetFourthDescriptionLabelText])
        End Function
        Public Shared Function [GetFourthVersionRadioName]() As String
            Return NameOf([GetFourthVersionRadioName])
        End Function
        Public Shared Function [GetFourthVersionRadioText]() As String
            Return NameOf([GetFourthVersionRadioText])
        End Function
        Public Shared Function [GetFullStructureMode]() As String
            Return NameOf([GetFullStructureMode])
        End Function
        Public Shared Function [GetGenerateReportMethodName]() As String
            Return NameOf([GetGenerateReportMethodName])
        End Function
        Public Shared Function [GetGeolocation_cityColumnName]() As String
            Return NameOf([GetGeolocation_cityColumnName])
        End Function
        Public Shared Function [GetGeolocation_countryColumnName]() As String
            Return NameOf([GetGeolocation_countryColumnName])
        End Function
        Public Shared Function [GetGroupBox3Name]() As String
            Return NameOf([GetGroupBox3Name])
        End Function
        Public Shared Function [GetGroupLabelName]() As String
            Return NameOf([GetGroupLabelName])
        End Function
        Public Shared Function [GetGroupLabelText]() As String
            Return NameOf([GetGroupLabelText])
        End Function
        Public Shared Function [GetGroupNameBoxName]() As String
            Return NameOf([GetGroupNameBoxName])
        End Function
        Public Shared Function [GetGroupRequiredMessage]() As String
            Return NameOf([GetGroupRequiredMessage])
        End Function
        Public Shared Function [GetHandlerLogSource]() As String
            Return NameOf([GetHandlerLogSource])
        End Function
        Public Shared Function [GetHeaderPanelName]() As String
            Return NameOf([GetHeaderPanelName])
        End Function
        Public Shared Function [GetHeaderText]() As String
            Return NameOf([GetHeaderText])
        End Function
        Public Shared Function [GetHeadingLabelName]() As String
            Return NameOf([GetHeadingLabelName])
        End Function
        Public Shared Function [GetHeadingLabelText]() As String
            Return NameOf([GetHeadingLabelText])
        End Function
        Public Shared Function [GetHelpLaunchFailedMessage]() As String
            Return NameOf([GetHelpLaunchFailedMessage])
        End Function
        Public Shared Function [GetHelpLauncher]() As String
            Return NameOf([GetHelpLauncher])
        End Function
        Public Shared Function [GetHelpPageSuffix]() As String
            Return NameOf([GetHelpPageSuffix])
        End Function
        Public Shared Function [GetHelpToolTipTitle]() As String
            Return NameOf([GetHelpToolTipTitle])
        End Function
        Public Shared Function [GetHiddenPasswordText]() As String
            Return NameOf([GetHiddenPasswordText])
        End Function
        Public Shared Function [GetHintPrefix]() As String
            Return NameOf([GetHintPrefix])
        End Function
        Public Shared Function [GetHintSuffix]() As String
            Return NameOf([GetHintSuffix])
        End Function
        Public Shared Function [GetIconKeyName]() As String
            Return NameOf([GetIconKeyName])
        End Function
        Public Shared Function [GetIconListStreamKey]() As String
            Return NameOf([GetIconListStreamKey])
        End Function
        Public Shared Function [GetIconResourceName]() As String
            Return NameOf([GetIconResourceName])
        End Function
        Public Shared Function [GetIgnoreStructureMode]() As String
            Return NameOf([GetIgnoreStructureMode])
        End Function
        Public Shared Function [GetIgnoreStructureOptionName]() As String
            Return NameOf([GetIgnoreStructureOptionName])
        End Function
        Public Shared Function [GetIgnoreStructureOptionText]() As String
            Return NameOf([GetIgnoreStructureOptionText])
        End Function
        Public Shared Function [GetImageStreamResourceName]() As String
            Return NameOf([GetImageStreamResourceName])
        End Function
        Public Shared Function [GetImportFullStructureOptionName]() As String
            Return NameOf([GetImportFullStructureOptionName])
        End Function
        Public Shared Function [GetImportFullStructureOptionText]() As String
            Return NameOf([GetImportFullStructureOptionText])
        End Function
        Public Shared Function [GetImportModeFullStructureText]() As String
            Return NameOf([GetImportModeFullStructureText])
        End Function
        Public Shared Function [GetImportModeIgnoreStructureText]() As String
            Return NameOf([GetImportModeIgnoreStructureText])
        End Function
        Public Shared Function [GetImportModeSubFoldersOnlyText]() As String
            Return NameOf([GetImportModeSubFoldersOnlyText])
        End Function
        Public Shared Function [GetImportModeTopLevelOnlyText]() As String
            Return NameOf([GetImportModeTopLevelOnlyText])
        End Function
        Public Shared Function [GetImportSubFoldersOnlyOptionName]() As String
            Return NameOf([GetImportSubFoldersOnlyOptionName])
        End Function
        Public Shared Function [GetImportSubFoldersOnlyOptionText]() As String
            Return NameOf([GetImportSubFoldersOnlyOptionText])
        End Function
        Public Shared Function [GetImportTopLevelOnlyOptionName]() As String
            Return NameOf([GetImportTopLevelOnlyOptionName])
        End Function
        Public Shared Function [GetImportTopLevelOnlyOptionText]() As String
            Return NameOf([GetImportTopLevelOnlyOptionText])
        End Function
        Public Shared Function [GetIncludeAllRadioName]() As String
            Return NameOf([GetIncludeAllRadioName])
        End Function
        Public Shared Function [GetIncludeAllRadioText]() As String
            Return NameOf([GetIncludeAllRadioText])
        End Function
        Public Shared Function [GetInfoIconName]() As String
            Return NameOf([GetInfoIconName])
        End Function
        Public Shared Function [GetInfoLabelName]() As String
            Return NameOf([GetInfoLabelName])
        End Function
        Public Shared Function [GetInvalidCharactersFormat]() As String
            Return NameOf([GetInvalidCharactersFormat])
        End Function
        Public Shared Function [GetInvalidCharactersList]() As String
            Return NameOf([GetInvalidCharactersList])
        End Function
        Public Shared Function [GetInvalidCredentialsMessage]() As String
            Return NameOf([GetInvalidCredentialsMessage])
        End Function
        Public Shared Function [GetInvalidLogonInfoMessage]() As String
            Return NameOf([GetInvalidLogonInfoMessage])
        End Function
        Public Shared Function [GetInvalidPasswordMessage]() As String
            Return NameOf([GetInvalidPasswordMessage])
        End Function
        Public Shared Function [GetInvalidUrlMessage]() As String
            Return NameOf([GetInvalidUrlMessage])
        End Function
        Public Shared Function [GetInvalidUserNameMessage]() As String
            Return NameOf([GetInvalidUserNameMessage])
        End Function
        Public Shared Function [GetInvalidUserNameTitle]() As String
            Return NameOf([GetInvalidUserNameTitle])
        End Function
        Public Shared Function [GetIsOnlineName]() As String
            Return NameOf([GetIsOnlineName])
        End Function
        Public Shared Function [GetIsOnlineText]() As String
            Return NameOf([GetIsOnlineText])
        End Function
        Public Shared Function [GetLabel2Text]() As String
            Return NameOf([GetLabel2Text])
        End Function
        Public Shared Function [GetLabel3Name]() As String
            Return NameOf([GetLabel3Name])
        End Function
        Public Shared Function [GetLabel3Text]() As String
            Return NameOf([GetLabel3Text])
        End Function
        Public Shared Function [GetLabel4Name]() As String
            Return NameOf([GetLabel4Name])
        End Function
        Public Shared Function [GetLabel4Text]() As String
            Return NameOf([GetLabel4Text])
        End Function
        Public Shared Function [GetLabel5Name]() As String
            Return NameOf([GetLabel5Name])
        End Function
        Public Shared Function [GetLabel5Text]() As String
            Return NameOf([GetLabel5Text])
        End Function
        Public Shared Function [GetListHintLabelName]() As String
            Return NameOf([GetListHintLabelName])
        End Function
        Public Shared Function [GetListHintLabelText]() As String
            Return NameOf([GetListHintLabelText])
        End Function
        Public Shared Function [GetListItem]() As String
            Return NameOf([GetListItem])
        End Function
        Public Shared Function [GetListLabelName]() As String
            Return NameOf([GetListLabelName])
        End Function
        Public Shared Function [GetListLabelText]() As String
            Return NameOf([GetListLabelText])
        End Function
        Public Shared Function [GetLoadErrorCaption]() As String
            Return NameOf([GetLoadErrorCaption])
        End Function
        Public Shared Function [GetLoadFileErrorText]() As String
            Return NameOf([GetLoadFileErrorText])
        End Function
        Public Shared Function [GetLoadLogClassName]() As String
            Return NameOf([GetLoadLogClassName])
        End Function
        Public Shared Function [GetLoadLogContext]() As String
            Return NameOf([GetLoadLogContext])
        End Function
        Public Shared Function [GetLoadProfilesTask]() As String
            Return NameOf([GetLoadProfilesTask])
        End Function
        Public Shared Function [GetLoadTemplatesStatus]() As String
            Return NameOf([GetLoadTemplatesStatus])
        End Function
        Public Shared Function [GetLoadingProfilesText]() As String
            Return NameOf([GetLoadingProfilesText])
        End Function
        Public Shared Function [GetLoadingTemplatesMessage]() As String
            Return NameOf([GetLoadingTemplatesMessage])
        End Function
        Public Shared Function [GetLogCategory]() As String
            Return NameOf([GetLogCategory])
        End Function
        Public Shared Function [GetLogErrorType]() As String
            Return NameOf([GetLogErrorType])
        End Function
        Public Shared Function [GetLogMethodName]() As String
            Return NameOf([GetLogMethodName])
        End Function
        Public Shared Function [GetLogModuleName]() As String
            Return NameOf([GetLogModuleName])
        End Function
        Public Shared Function [GetLogSource]() As String
            Return NameOf([GetLogSource])
        End Function
        Public Shared Function [GetLookupButtonName]() As String
            Return NameOf([GetLookupButtonName])
        End Function
        Public Shared Function [GetLookupButtonText]() As String
            Return NameOf([GetLookupButtonText])
        End Function
        Public Shared Function [GetLookupItem]() As String
            Return NameOf([GetLookupItem])
        End Function
        Public Shared Function [GetLookupListLabelName]() As String
            Return NameOf([GetLookupListLabelName])
        End Function
        Public Shared Function [GetLookupListLabelText]() As String
            Return NameOf([GetLookupListLabelText])
        End Function
        Public Shared Function [GetLookupListRequiredMessage]() As String
            Return NameOf([GetLookupListRequiredMessage])
        End Function
        Public Shared Function [GetLookupPanelName]() As String
            Return NameOf([GetLookupPanelName])
        End Function
        Public Shared Function [GetLookupRequiredText]() As String
            Return NameOf([GetLookupRequiredText])
        End Function
        Public Shared Function [GetManageUsersButtonName]() As String
            Return NameOf([GetManageUsersButtonName])
        End Function
        Public Shared Function [GetManageUsersImageKey]() As String
            Return NameOf([GetManageUsersImageKey])
        End Function
        Public Shared Function [GetMappingExistsPrefix]() As String
            Return NameOf([GetMappingExistsPrefix])
        End Function
        Public Shared Function [GetMappingExistsSuffix]() As String
            Return NameOf([GetMappingExistsSuffix])
        End Function
        Public Shared Function [GetMappingFileExtension]() As String
            Return NameOf([GetMappingFileExtension])
        End Function
        Public Shared Function [GetMenuButtonName]() As String
            Return NameOf([GetMenuButtonName])
        End Function
        Public Shared Function [GetMergeOptionName]() As String
            Return NameOf([GetMergeOptionName])
        End Function
        Public Shared Function [GetMergeText]() As String
            Return NameOf([GetMergeText])
        End Function
        Public Shared Function [GetMessageCaption]() As String
            Return NameOf([GetMessageCaption])
        End Function
        Public Shared Function [GetMetadataColumnEmptyMessage]() As String
            Return NameOf([GetMetadataColumnEmptyMessage])
        End Function
        Public Shared Function [GetMetadataColumnLabel]() As String
            Return NameOf([GetMetadataColumnLabel])
        End Function
        Public Shared Function [GetMetadataColumnText]() As String
            Return NameOf([GetMetadataColumnText])
        End Function
        Public Shared Function [GetMetadataFavoriteName]() As String
            Return NameOf([GetMetadataFavoriteName])
        End Function
        Public Shared Function [GetMetadataOptionText]() As String
            Return NameOf([GetMetadataOptionText])
        End Function
        Public Shared Function [GetMigrateAllName]() As String
            Return NameOf([GetMigrateAllName])
        End Function
        Public Shared Function [GetMigrateAllText]() As String
            Return NameOf([GetMigrateAllText])
        End Function
        Public Shared Function [GetMigrateTopLevelName]() As String
            Return NameOf([GetMigrateTopLevelName])
        End Function
        Public Shared Function [GetMigrateTopLevelText]() As String
            Return NameOf([GetMigrateTopLevelText])
        End Function
        Public Shared Function [GetMigratedByText]() As String
            Return NameOf([GetMigratedByText])
        End Function
        Public Shared Function [GetMigratedDateText]() As String
            Return NameOf([GetMigratedDateText])
        End Function
        Public Shared Function [GetMigrationOptionPanelName]() As String
            Return NameOf([GetMigrationOptionPanelName])
        End Function
        Public Shared Function [GetMiniToolStripName]() As String
            Return NameOf([GetMiniToolStripName])
        End Function
        Public Shared Function [GetModifiedColumnText]() As String
            Return NameOf([GetModifiedColumnText])
        End Function
        Public Shared Function [GetModifiedDateText]() As String
            Return NameOf([GetModifiedDateText])
        End Function
        Public Shared Function [GetModifyListLogKey]() As String
            Return NameOf([GetModifyListLogKey])
        End Function
        Public Shared Function [GetNameColumnHeader]() As String
            Return NameOf([GetNameColumnHeader])
        End Function
        Public Shared Function [GetNameColumnName]() As String
            Return NameOf([GetNameColumnName])
        End Function
        Public Shared Function [GetNameEmptyMessage]() As String
            Return NameOf([GetNameEmptyMessage])
        End Function
        Public Shared Function [GetNameTooLongMessage]() As String
            Return NameOf([GetNameTooLongMessage])
        End Function
        Public Shared Function [GetNameUnchangedMessage]() As String
            Return NameOf([GetNameUnchangedMessage])
        End Function
        Public Shared Function [GetNewSheetPrompt]() As String
            Return NameOf([GetNewSheetPrompt])
        End Function
        Public Shared Function [GetNewSheetTitle]() As String
            Return NameOf([GetNewSheetTitle])
        End Function
        Public Shared Function [GetNoColumnsRadioName]() As String
            Return NameOf([GetNoColumnsRadioName])
        End Function
        Public Shared Function [GetNoColumnsRadioText]() As String
            Return NameOf([GetNoColumnsRadioText])
        End Function
        Public Shared Function [GetNoOptionText]() As String
            Return NameOf([GetNoOptionText])
        End Function
        Public Shared Function [GetNoSecurityRadioName]() As String
            Return NameOf([GetNoSecurityRadioName])
        End Function
        Public Shared Function [GetNoSecurityRadioText]() As String
            Return NameOf([GetNoSecurityRadioText])
        End Function
        Public Shared Function [GetNoText]() As String
            Return NameOf([GetNoText])
        End Function
        Public Shared Function [GetNoToCreateOptionName]() As String
            Return NameOf([GetNoToCreateOptionName])
        End Function
        Public Shared Function [GetNoUserActivitiesFound]() As String
            Return NameOf([GetNoUserActivitiesFound])
        End Function
        Public Shared Function [GetNoneOptionText]() As String
            Return NameOf([GetNoneOptionText])
        End Function
        Public Shared Function [GetNoteBoxName]() As String
            Return NameOf([GetNoteBoxName])
        End Function
        Public Shared Function [GetNoteLabelName]() As String
            Return NameOf([GetNoteLabelName])
        End Function
        Public Shared Function [GetNoteLabelText]() As String
            Return NameOf([GetNoteLabelText])
        End Function
        Public Shared Function [GetNotePanelName]() As String
            Return NameOf([GetNotePanelName])
        End Function
        Public Shared Function [GetNoteText]() As String
            Return NameOf([GetNoteText])
        End Function
        Public Shared Function [GetOkButtonName]() As String
            Return NameOf([GetOkButtonName])
        End Function
        Public Shared Function [GetOkButtonText]() As String
            Return NameOf([GetOkButtonText])
        End Function
        Public Shared Function [GetOkText]() As String
            Return NameOf([GetOkText])
        End Function
        Public Shared Function [GetOnClosedLogSource]() As String
            Return NameOf([GetOnClosedLogSource])
        End Function
        Public Shared Function [GetOnShownLogSource]() As String
            Return NameOf([GetOnShownLogSource])
        End Function
        Public Shared Function [GetOptUseSharepointDefaultName]() As String
            Return NameOf([GetOptUseSharepointDefaultName])
        End Function
        Public Shared Function [GetOptUseSharepointDefaultText]() As String
            Return NameOf([GetOptUseSharepointDefaultText])
        End Function
        Public Shared Function [GetOptUseThisValueName]() As String
            Return NameOf([GetOptUseThisValueName])
        End Function
        Public Shared Function [GetOptUseThisValueText]() As String
            Return NameOf([GetOptUseThisValueText])
        End Function
        Public Shared Function [GetOptionsPanelName]() As String
            Return NameOf([GetOptionsPanelName])
        End Function
        Public Shared Function [GetOverwriteAppendRadioName]() As String
            Return NameOf([GetOverwriteAppendRadioName])
        End Function
        Public Shared Function [GetOverwriteAppendRadioText]() As String
            Return NameOf([GetOverwriteAppendRadioText])
        End Function
        Public Shared Function [GetOverwriteRadioName]() As String
            Return NameOf([GetOverwriteRadioName])
        End Function
        Public Shared Function [GetOverwriteRadioText]() As String
            Return NameOf([GetOverwriteRadioText])
        End Function
        Public Shared Function [GetPageDescription]() As String
            Return NameOf([GetPageDescription])
        End Function
        Public Shared Function [GetPageFontName]() As String
            Return NameOf([GetPageFontName])
        End Function
        Public Shared Function [GetPageLogSource]() As String
            Return NameOf([GetPageLogSource])
        End Function
        Public Shared Function [GetPageName]() As String
            Return NameOf([GetPageName])
        End Function
        Public Shared Function [GetPageTitle]() As String
            Return NameOf([GetPageTitle])
        End Function
        Public Shared Function [GetPageViewQuery]() As String
            Return NameOf([GetPageViewQuery])
        End Function
        Public Shared Function [GetPageViewsQuery]() As String
            Return NameOf([GetPageViewsQuery])
        End Function
        Public Shared Function [GetPageViewsReport]() As String
            Return NameOf([GetPageViewsReport])
        End Function
        Public Shared Function [GetPanel1Name]() As String
            Return NameOf([GetPanel1Name])
        End Function
        Public Shared Function [GetPasswordBoxName]() As String
            Return NameOf([GetPasswordBoxName])
        End Function
        Public Shared Function [GetPasswordLabelName]() As String
            Return NameOf([GetPasswordLabelName])
        End Function
        Public Shared Function [GetPasswordLabelText]() As String
            Return NameOf([GetPasswordLabelText])
        End Function
        Public Shared Function [GetPasswordRequiredMessage]() As String
            Return NameOf([GetPasswordRequiredMessage])
        End Function
        Public Shared Function [GetPathSeparator]() As String
            Return NameOf([GetPathSeparator])
        End Function
        Public Shared Function [GetPermissionsNotAllowedCaption]() As String
            Return NameOf([GetPermissionsNotAllowedCaption])
        End Function
        Public Shared Function [GetPermissionsNotAllowedMessage]() As String
            Return NameOf([GetPermissionsNotAllowedMessage])
        End Function
        Public Shared Function [GetPnlDefaultName]() As String
            Return NameOf([GetPnlDefaultName])
        End Function
        Public Shared Function [GetPopulateTemplatesStatus]() As String
            Return NameOf([GetPopulateTemplatesStatus])
        End Function
        Public Shared Function [GetPortLabelText]() As String
            Return NameOf([GetPortLabelText])
        End Function
        Public Shared Function [GetPortRequiredMessage]() As String
            Return NameOf([GetPortRequiredMessage])
        End Function
        Public Shared Function [GetPrefixAppendRadioName]() As String
            Return NameOf([GetPrefixAppendRadioName])
        End Function
        Public Shared Function [GetPrefixAppendRadioText]() As String
            Return NameOf([GetPrefixAppendRadioText])
        End Function
        Public Shared Function [GetProcessLogCategory]() As String
            Return NameOf([GetProcessLogCategory])
        End Function
        Public Shared Function [GetProcessLogMessage]() As String
            Return NameOf([GetProcessLogMessage])
        End Function
        Public Shared Function [GetProfileComboName]() As String
            Return NameOf([GetProfileComboName])
        End Function
        Public Shared Function [GetProfileManagerFormName]() As String
            Return NameOf([GetProfileManagerFormName])
        End Function
        Public Shared Function [GetProfileManagerTitle]() As String
            Return NameOf([GetProfileManagerTitle])
        End Function
        Public Shared Function [GetProjectNameText]() As String
            Return NameOf([GetProjectNameText])
        End Function
        Public Shared Function [GetPropertyText]() As String
            Return NameOf([GetPropertyText])
        End Function
        ' The agent settings file (HttpProxySettings) that 018's runner reads back (TaskRunnerCore.BeginExportProcess.cs): one name.
        Public Shared Function [GetProxySettingsFileName]() As String
            Return Pelvera.XPlica.Exporting.ProcessManagement.XPlicaProductInformation.HttpFile
        End Function
        Public Shared Function [GetQuoteMark]() As String
            Return NameOf([GetQuoteMark])
        End Function
        Public Shared Function [GetRemoveButtonName]() As String
            Return NameOf([GetRemoveButtonName])
        End Function
        Public Shared Function [GetRemoveButtonText]() As String
            Return NameOf([GetRemoveButtonText])
        End Function
        Public Shared Function [GetRemoveConfirmText]() As String
            Return NameOf([GetRemoveConfirmText])
        End Function
        Public Shared Function [GetRemoveProfilesCaption]() As String
            Return NameOf([GetRemoveProfilesCaption])
        End Function
        Public Shared Function [GetRemoveProfilesTask]() As String
            Return NameOf([GetRemoveProfilesTask])
        End Function
        Public Shared Function [GetRenameCaption]() As String
            Return NameOf([GetRenameCaption])
        End Function
        Public Shared Function [GetRenameErrorFormat]() As String
            Return NameOf([GetRenameErrorFormat])
        End Function
        Public Shared Function [GetReplaceOptionName]() As String
            Return NameOf([GetReplaceOptionName])
        End Function
        Public Shared Function [GetReplaceText]() As String
            Return NameOf([GetReplaceText])
        End Function
        Public Shared Function [GetReservedColumnMessage]() As String
            Return NameOf([GetReservedColumnMessage])
        End Function
        Public Shared Function [GetReservedColumnName1]() As String
            Return NameOf([GetReservedColumnName1])
        End Function
        Public Shared Function [GetReservedColumnName4]() As String
            Return NameOf([GetReservedColumnName4])
        End Function
        Public Shared Function [GetReservedColumnName5]() As String
            Return NameOf([GetReservedColumnName5])
        End Function
        Public Shared Function [GetReservedColumnName6]() As String
            Return NameOf([GetReservedColumnName6])
        End Function
        Public Shared Function [GetReservedColumnName9]() As String
            Return NameOf([GetReservedColumnName9])
        End Function
        Public Shared Function [GetReservedName]() As String
            Return NameOf([GetReservedName])
        End Function
        Public Shared Function [GetReservedNameMessage]() As String
            Return NameOf([GetReservedNameMessage])
        End Function
        Public Shared Function [GetReservedPrefix]() As String
            Return NameOf([GetReservedPrefix])
        End Function
        Public Shared Function [GetReservedPrefixMessage]() As String
            Return NameOf([GetReservedPrefixMessage])
        End Function
        Public Shared Function [GetReservedTextMessage]() As String
            Return NameOf([GetReservedTextMessage])
        End Function
        Public Shared Function [GetRowCountSuffix]() As String
            Return NameOf([GetRowCountSuffix])
        End Function
        Public Shared Function [GetRunAsLabelName]() As String
            Return NameOf([GetRunAsLabelName])
        End Function
        Public Shared Function [GetRunAsLabelText]() As String
            Return NameOf([GetRunAsLabelText])
        End Function
        Public Shared Function [GetSampleCsvFileName]() As String
            Return NameOf([GetSampleCsvFileName])
        End Function
        Public Shared Function [GetSampleCsvResourceName]() As String
            Return NameOf([GetSampleCsvResourceName])
        End Function
        Public Shared Function [GetSampleMenuName]() As String
            Return NameOf([GetSampleMenuName])
        End Function
        Public Shared Function [GetSampleMenuText]() As String
            Return NameOf([GetSampleMenuText])
        End Function
        Public Shared Function [GetSampleXlsxFileName]() As String
            Return NameOf([GetSampleXlsxFileName])
        End Function
        Public Shared Function [GetSampleXlsxResourceName]() As String
            Return NameOf([GetSampleXlsxResourceName])
        End Function
        Public Shared Function [GetSaveButtonName]() As String
            Return NameOf([GetSaveButtonName])
        End Function
        Public Shared Function [GetSaveButtonText]() As String
            Return NameOf([GetSaveButtonText])
        End Function
        Public Shared Function [GetSaveErrorText]() As String
            Return NameOf([GetSaveErrorText])
        End Function
        Public Shared Function [GetSaveLogClassName]() As String
            Return NameOf([GetSaveLogClassName])
        End Function
        Public Shared Function [GetSaveLogContext]() As String
            Return NameOf([GetSaveLogContext])
        End Function
        Public Shared Function [GetSaveLogMethodName]() As String
            Return NameOf([GetSaveLogMethodName])
        End Function
        Public Shared Function [GetSaveLogSource]() As String
            Return NameOf([GetSaveLogSource])
        End Function
        Public Shared Function [GetSaveSampleCsvItemName]() As String
            Return NameOf([GetSaveSampleCsvItemName])
        End Function
        Public Shared Function [GetSaveSampleCsvItemText]() As String
            Return NameOf([GetSaveSampleCsvItemText])
        End Function
        Public Shared Function [GetSaveSampleXlsxItemName]() As String
            Return NameOf([GetSaveSampleXlsxItemName])
        End Function
        Public Shared Function [GetSaveSampleXlsxItemText]() As String
            Return NameOf([GetSaveSampleXlsxItemText])
        End Function
        Public Shared Function [GetSaveSource]() As String
            Return NameOf([GetSaveSource])
        End Function
        Public Shared Function [GetSavedPasswordMask]() As String
            Return NameOf([GetSavedPasswordMask])
        End Function
        Public Shared Function [GetSavedPasswordTag]() As String
            Return NameOf([GetSavedPasswordTag])
        End Function
        Public Shared Function [GetSearchQuery]() As String
            Return NameOf([GetSearchQuery])
        End Function
        Public Shared Function [GetSearchesQuery]() As String
            Return NameOf([GetSearchesQuery])
        End Function
        Public Shared Function [GetSearchesReport]() As String
            Return NameOf([GetSearchesReport])
        End Function
        Public Shared Function [GetSecondDescriptionLabelText]() As String
            Return NameOf([GetSecondDescriptionLabelText])
        End Function
        Public Shared Function [GetSecondVersionRadioName]() As String
            Return NameOf([GetSecondVersionRadioName])
        End Function
        Public Shared Function [GetSecondVersionRadioText]() As String
            Return NameOf([GetSecondVersionRadioText])
        End Function
        Public Shared Function [GetSecureUrlPrefix]() As String
            Return NameOf([GetSecureUrlPrefix])
        End Function
        Public Shared Function [GetSecurityDetailText]() As String
            Return NameOf([GetSecurityDetailText])
        End Function
        Public Shared Function [GetSecurityHintText]() As String
            Return NameOf([GetSecurityHintText])
        End Function
        Public Shared Function [GetSecurityLoadSource]() As String
            Return NameOf([GetSecurityLoadSource])
        End Function
        Public Shared Function [GetSecurityPageDescription]() As String
            Return NameOf([GetSecurityPageDescription])
        End Function
        Public Shared Function [GetSecurityPageName]() As String
            Return NameOf([GetSecurityPageName])
        End Function
        Public Shared Function [GetSecurityPageQuestion]() As String
            Return NameOf([GetSecurityPageQuestion])
        End Function
        Public Shared Function [GetSecurityPageTitle]() As String
            Return NameOf([GetSecurityPageTitle])
        End Function
        Public Shared Function [GetSecurityRadioName]() As String
            Return NameOf([GetSecurityRadioName])
        End Function
        Public Shared Function [GetSecurityRadioText]() As String
            Return NameOf([GetSecurityRadioText])
        End Function
        Public Shared Function [GetSecuritySaveSource]() As String
            Return NameOf([GetSecuritySaveSource])
        End Function
        Public Shared Function [GetSecurityTitleText]() As String
            Return NameOf([GetSecurityTitleText])
        End Function
        Public Shared Function [GetSelectComboLogName]() As String
            Return NameOf([GetSelectComboLogName])
        End Function
        Public Shared Function [GetSelectComboLogSource]() As String
            Return NameOf([GetSelectComboLogSource])
        End Function
        Public Shared Function [GetSelectDestinationMessage]() As String
            Return NameOf([GetSelectDestinationMessage])
        End Function
        Public Shared Function [GetSelectItemLogSource]() As String
            Return NameOf([GetSelectItemLogSource])
        End Function
        Public Shared Function [GetSelectProfileText]() As String
            Return NameOf([GetSelectProfileText])
        End Function
        Public Shared Function [GetSelectSharePointColumnText]() As String
            Return NameOf([GetSelectSharePointColumnText])
        End Function
        Public Shared Function [GetSeparatorName]() As String
            Return NameOf([GetSeparatorName])
        End Function
        Public Shared Function [GetServerLabelText]() As String
            Return NameOf([GetServerLabelText])
        End Function
        Public Shared Function [GetServerRequiredMessage]() As String
            Return NameOf([GetServerRequiredMessage])
        End Function
        Public Shared Function [GetServiceCheckDetail]() As String
            Return NameOf([GetServiceCheckDetail])
        End Function
        Public Shared Function [GetServiceCheckLogText]() As String
            Return NameOf([GetServiceCheckLogText])
        End Function
        Public Shared Function [GetServiceEndpointFormat]() As String
            Return NameOf([GetServiceEndpointFormat])
        End Function
        Public Shared Function [GetSetColumnsLogKey]() As String
            Return NameOf([GetSetColumnsLogKey])
        End Function
        Public Shared Function [GetSetSelectedSource]() As String
            Return NameOf([GetSetSelectedSource])
        End Function
        Public Shared Function [GetSetValueButtonName]() As String
            Return NameOf([GetSetValueButtonName])
        End Function
        Public Shared Function [GetSetValueLogKey]() As String
            Return NameOf([GetSetValueLogKey])
        End Function
        Public Shared Function [GetSharePointAddToFavoritesName]() As String
            Return NameOf([GetSharePointAddToFavoritesName])
        End Function
        Public Shared Function [GetSharePointCallsQuery]() As String
            Return NameOf([GetSharePointCallsQuery])
        End Function
        Public Shared Function [GetSharePointCallsQuery_Partial]() As String
            Return NameOf([GetSharePointCallsQuery_Partial])
        End Function
        Public Shared Function [GetSharePointCallsReport]() As String
            Return NameOf([GetSharePointCallsReport])
        End Function
        Public Shared Function [GetSharePointColumnEmptyMessage]() As String
            Return NameOf([GetSharePointColumnEmptyMessage])
        End Function
        Public Shared Function [GetSharePointColumnText]() As String
            Return NameOf([GetSharePointColumnText])
        End Function
        Public Shared Function [GetSheetChangeErrorText]() As String
            Return NameOf([GetSheetChangeErrorText])
        End Function
        Public Shared Function [GetSheetComboName]() As String
            Return NameOf([GetSheetComboName])
        End Function
        Public Shared Function [GetSheetLabelName]() As String
            Return NameOf([GetSheetLabelName])
        End Function
        Public Shared Function [GetSheetLabelText]() As String
            Return NameOf([GetSheetLabelText])
        End Function
        Public Shared Function [GetSheetPanelName]() As String
            Return NameOf([GetSheetPanelName])
        End Function
        Public Shared Function [GetShowFieldBoxName]() As String
            Return NameOf([GetShowFieldBoxName])
        End Function
        Public Shared Function [GetShowFieldLabelName]() As String
            Return NameOf([GetShowFieldLabelName])
        End Function
        Public Shared Function [GetShowFieldLabelText]() As String
            Return NameOf([GetShowFieldLabelText])
        End Function
        Public Shared Function [GetShowFieldRequiredMessage]() As String
            Return NameOf([GetShowFieldRequiredMessage])
        End Function
        Public Shared Function [GetSiteCollectionTraversalOption]() As String
            Return NameOf([GetSiteCollectionTraversalOption])
        End Function
        Public Shared Function [GetSiteTemplateBannerText]() As String
            Return NameOf([GetSiteTemplateBannerText])
        End Function
        Public Shared Function [GetSiteTemplateComboName]() As String
            Return NameOf([GetSiteTemplateComboName])
        End Function
        Public Shared Function [GetSiteTemplateTitle]() As String
            Return NameOf([GetSiteTemplateTitle])
        End Function
        Public Shared Function [GetSiteTraversalFormName]() As String
            Return NameOf([GetSiteTraversalFormName])
        End Function
        Public Shared Function [GetSiteTraversalLabelName]() As String
            Return NameOf([GetSiteTraversalLabelName])
        End Function
        Public Shared Function [GetSiteTraversalText]() As String
            Return NameOf([GetSiteTraversalText])
        End Function
        Public Shared Function [GetSiteUrlBoxName]() As String
            Return NameOf([GetSiteUrlBoxName])
        End Function
        Public Shared Function [GetSiteUrlLabelName]() As String
            Return NameOf([GetSiteUrlLabelName])
        End Function
        Public Shared Function [GetSiteUrlLabelText]() As String
            Return NameOf([GetSiteUrlLabelText])
        End Function
        Public Shared Function [GetSiteUrlPanelName]() As String
            Return NameOf([GetSiteUrlPanelName])
        End Function
        Public Shared Function [GetSkipOptionName]() As String
            Return NameOf([GetSkipOptionName])
        End Function
        Public Shared Function [GetSkipRadioName]() As String
            Return NameOf([GetSkipRadioName])
        End Function
        Public Shared Function [GetSkipRadioText]() As String
            Return NameOf([GetSkipRadioText])
        End Function
        Public Shared Function [GetSkipText]() As String
            Return NameOf([GetSkipText])
        End Function
        Public Shared Function [GetSourceAuthenticationComboName]() As String
            Return NameOf([GetSourceAuthenticationComboName])
        End Function
        Public Shared Function [GetSourceAuthenticationLabelName]() As String
            Return NameOf([GetSourceAuthenticationLabelName])
        End Function
        Public Shared Function [GetSourceBrowseButtonName]() As String
            Return NameOf([GetSourceBrowseButtonName])
        End Function
        Public Shared Function [GetSourceColumnBoxName]() As String
            Return NameOf([GetSourceColumnBoxName])
        End Function
        Public Shared Function [GetSourceColumnLabelName]() As String
            Return NameOf([GetSourceColumnLabelName])
        End Function
        Public Shared Function [GetSourceColumnLabelText]() As String
            Return NameOf([GetSourceColumnLabelText])
        End Function
        Public Shared Function [GetSourceColumnRequiredMessage]() As String
            Return NameOf([GetSourceColumnRequiredMessage])
        End Function
        Public Shared Function [GetSourceColumnToolTipText]() As String
            Return NameOf([GetSourceColumnToolTipText])
        End Function
        Public Shared Function [GetSourceExampleLabelName]() As String
            Return NameOf([GetSourceExampleLabelName])
        End Function
        Public Shared Function [GetSourceHeaderText]() As String
            Return NameOf([GetSourceHeaderText])
        End Function
        Public Shared Function [GetSourceHeadingLabelName]() As String
            Return NameOf([GetSourceHeadingLabelName])
        End Function
        Public Shared Function [GetSourceHeadingText]() As String
            Return NameOf([GetSourceHeadingText])
        End Function
        Public Shared Function [GetSourceHintText]() As String
            Return NameOf([GetSourceHintText])
        End Function
        Public Shared Function [GetSourceIconPanelName]() As String
            Return NameOf([GetSourceIconPanelName])
        End Function
        Public Shared Function [GetSourceLinkName]() As String
            Return NameOf([GetSourceLinkName])
        End Function
        Public Shared Function [GetSourcePanelName]() As String
            Return NameOf([GetSourcePanelName])
        End Function
        Public Shared Function [GetSourcePasswordBoxName]() As String
            Return NameOf([GetSourcePasswordBoxName])
        End Function
        Public Shared Function [GetSourcePasswordEmptyMessage]() As String
            Return NameOf([GetSourcePasswordEmptyMessage])
        End Function
        Public Shared Function [GetSourcePasswordLabelName]() As String
            Return NameOf([GetSourcePasswordLabelName])
        End Function
        Public Shared Function [GetSourcePortTextBoxName]() As String
            Return NameOf([GetSourcePortTextBoxName])
        End Function
        Public Shared Function [GetSourceProfileComboName]() As String
            Return NameOf([GetSourceProfileComboName])
        End Function
        Public Shared Function [GetSourceProfilePanelName]() As String
            Return NameOf([GetSourceProfilePanelName])
        End Function
        Public Shared Function [GetSourceServerLabelName]() As String
            Return NameOf([GetSourceServerLabelName])
        End Function
        Public Shared Function [GetSourceServerTextBoxName]() As String
            Return NameOf([GetSourceServerTextBoxName])
        End Function
        Public Shared Function [GetSourceToolTipTitle]() As String
            Return NameOf([GetSourceToolTipTitle])
        End Function
        Public Shared Function [GetSourceTypeLogKey]() As String
            Return NameOf([GetSourceTypeLogKey])
        End Function
        Public Shared Function [GetSourceUrlLabelName]() As String
            Return NameOf([GetSourceUrlLabelName])
        End Function
        Public Shared Function [GetSourceUrlPanelName]() As String
            Return NameOf([GetSourceUrlPanelName])
        End Function
        Public Shared Function [GetSourceUrlTextBoxName]() As String
            Return NameOf([GetSourceUrlTextBoxName])
        End Function
        Public Shared Function [GetSourceUseCredentialLabelName]() As String
            Return NameOf([GetSourceUseCredentialLabelName])
        End Function
        Public Shared Function [GetSourceUseCredentialText]() As String
            Return NameOf([GetSourceUseCredentialText])
        End Function
        Public Shared Function [GetSourceUsernameLabelName]() As String
            Return NameOf([GetSourceUsernameLabelName])
        End Function
        Public Shared Function [GetSourceValueEmptyMessage]() As String
            Return NameOf([GetSourceValueEmptyMessage])
        End Function
        Public Shared Function [GetSpecifiedCredentialName]() As String
            Return NameOf([GetSpecifiedCredentialName])
        End Function
        Public Shared Function [GetSpecifiedCredentialText]() As String
            Return NameOf([GetSpecifiedCredentialText])
        End Function
        Public Shared Function [GetSpecifyDateTimePickerName]() As String
            Return NameOf([GetSpecifyDateTimePickerName])
        End Function
        Public Shared Function [GetSpecifyOptionText]() As String
            Return NameOf([GetSpecifyOptionText])
        End Function
        Public Shared Function [GetSpreadsheetExtension]() As String
            Return NameOf([GetSpreadsheetExtension])
        End Function
        Public Shared Function [GetStatusCheckValue]() As String
            Return NameOf([GetStatusCheckValue])
        End Function
        Public Shared Function [GetStatusCodeColumnName]() As String
            Return NameOf([GetStatusCodeColumnName])
        End Function
        Public Shared Function [GetStatusConnectValue]() As String
            Return NameOf([GetStatusConnectValue])
        End Function
        Public Shared Function [GetStatusLabelName]() As String
            Return NameOf([GetStatusLabelName])
        End Function
        Public Shared Function [GetStatusLoadValue]() As String
            Return NameOf([GetStatusLoadValue])
        End Function
        Public Shared Function [GetSubFoldersOnlyMode]() As String
            Return NameOf([GetSubFoldersOnlyMode])
        End Function
        Public Shared Function [GetSuffixAppendRadioName]() As String
            Return NameOf([GetSuffixAppendRadioName])
        End Function
        Public Shared Function [GetSuffixAppendRadioText]() As String
            Return NameOf([GetSuffixAppendRadioText])
        End Function
        Public Shared Function [GetTargetHeadingLabelName]() As String
            Return NameOf([GetTargetHeadingLabelName])
        End Function
        Public Shared Function [GetTargetHeadingText]() As String
            Return NameOf([GetTargetHeadingText])
        End Function
        Public Shared Function [GetTargetLinkName]() As String
            Return NameOf([GetTargetLinkName])
        End Function
        Public Shared Function [GetTargetListBoxName]() As String
            Return NameOf([GetTargetListBoxName])
        End Function
        Public Shared Function [GetTargetListRequiredMessage]() As String
            Return NameOf([GetTargetListRequiredMessage])
        End Function
        Public Shared Function [GetTargetPortLabelName]() As String
            Return NameOf([GetTargetPortLabelName])
        End Function
        Public Shared Function [GetTargetPortTextBoxName]() As String
            Return NameOf([GetTargetPortTextBoxName])
        End Function
        Public Shared Function [GetTargetServerLabelName]() As String
            Return NameOf([GetTargetServerLabelName])
        End Function
        Public Shared Function [GetTargetServerTextBoxName]() As String
            Return NameOf([GetTargetServerTextBoxName])
        End Function
        Public Shared Function [GetTargetTermSetBoxName]() As String
            Return NameOf([GetTargetTermSetBoxName])
        End Function
        Public Shared Function [GetTaskNameMacroKey]() As String
            Return NameOf([GetTaskNameMacroKey])
        End Function
        Public Shared Function [GetTaxPanelName]() As String
            Return NameOf([GetTaxPanelName])
        End Function
        Public Shared Function [GetTaxonomyItem]() As String
            Return NameOf([GetTaxonomyItem])
        End Function
        Public Shared Function [GetTaxonomyValue]() As String
            Return NameOf([GetTaxonomyValue])
        End Function
        Public Shared Function [GetTemplateComboBoxName]() As String
            Return NameOf([GetTemplateComboBoxName])
        End Function
        Public Shared Function [GetTemplateInfoIconName]() As String
            Return NameOf([GetTemplateInfoIconName])
        End Function
        Public Shared Function [GetTemplateInfoToolTip]() As String
            Return NameOf([GetTemplateInfoToolTip])
        End Function
        Public Shared Function [GetTemplateLabelText]() As String
            Return NameOf([GetTemplateLabelText])
        End Function
        Public Shared Function [GetTemplateLogCategory]() As String
            Return NameOf([GetTemplateLogCategory])
        End Function
        Public Shared Function [GetTemplateLogSource]() As String
            Return NameOf([GetTemplateLogSource])
        End Function
        Public Shared Function [GetTemplatePanelName]() As String
            Return NameOf([GetTemplatePanelName])
        End Function
        Public Shared Function [GetTemplateSeparatorName]() As String
            Return NameOf([GetTemplateSeparatorName])
        End Function
        Public Shared Function [GetTermSetRequiredMessage]() As String
            Return NameOf([GetTermSetRequiredMessage])
        End Function
        Public Shared Function [GetTermStoreLabelName]() As String
            Return NameOf([GetTermStoreLabelName])
        End Function
        Public Shared Function [GetTermStoreLabelText]() As String
            Return NameOf([GetTermStoreLabelText])
        End Function
        Public Shared Function [GetTermStoreNameBoxName]() As String
            Return NameOf([GetTermStoreNameBoxName])
        End Function
        Public Shared Function [GetTermStoreRequiredMessage]() As String
            Return NameOf([GetTermStoreRequiredMessage])
        End Function
        Public Shared Function [GetThirdDescriptionLabelText]() As String
            Return NameOf([GetThirdDescriptionLabelText])
        End Function
        Public Shared Function [GetThirdVersionRadioName]() As String
            Return NameOf([GetThirdVersionRadioName])
        End Function
        Public Shared Function [GetThirdVersionRadioText]() As String
            Return NameOf([GetThirdVersionRadioText])
        End Function
        Public Shared Function [GetThumbnailLargeImage]() As String
            Return NameOf([GetThumbnailLargeImage])
        End Function
        Public Shared Function [GetTimeColumnName]() As String
            Return NameOf([GetTimeColumnName])
        End Function
        Public Shared Function [GetTimeFormatComboName]() As String
            Return NameOf([GetTimeFormatComboName])
        End Function
        Public Shared Function [GetTimeFormatItem0]() As String
            Return NameOf([GetTimeFormatItem0])
        End Function
        Public Shared Function [GetTimeFormatItem1]() As String
            Return NameOf([GetTimeFormatItem1])
        End Function
        Public Shared Function [GetTimeFormatItem10]() As String
            Return NameOf([GetTimeFormatItem10])
        End Function
        Public Shared Function [GetTimeFormatItem11]() As String
            Return NameOf([GetTimeFormatItem11])
        End Function
        Public Shared Function [GetTimeFormatItem2]() As String
            Return NameOf([GetTimeFormatItem2])
        End Function
        Public Shared Function [GetTimeFormatItem3]() As String
            Return NameOf([GetTimeFormatItem3])
        End Function
        Public Shared Function [GetTimeFormatItem4]() As String
            Return NameOf([GetTimeFormatItem4])
        End Function
        Public Shared Function [GetTimeFormatItem5]() As String
            Return NameOf([GetTimeFormatItem5])
        End Function
        Public Shared Function [GetTimeFormatItem6]() As String
            Return NameOf([GetTimeFormatItem6])
        End Function
        Public Shared Function [GetTimeFormatItem7]() As String
            Return NameOf([GetTimeFormatItem7])
        End Function
        Public Shared Function [GetTimeFormatItem8]() As String
            Return NameOf([GetTimeFormatItem8])
        End Function
        Public Shared Function [GetTimeFormatItem9]() As String
            Return NameOf([GetTimeFormatItem9])
        End Function
        Public Shared Function [GetTitleLabelName]() As String
            Return NameOf([GetTitleLabelName])
        End Function
        Public Shared Function [GetTitlePrefix]() As String
            Return NameOf([GetTitlePrefix])
        End Function
        Public Shared Function [GetTitleText]() As String
            Return NameOf([GetTitleText])
        End Function
        Public Shared Function [GetTitle_controlColumnName]() As String
            Return NameOf([GetTitle_controlColumnName])
        End Function
        Public Shared Function [GetToolTipMessage]() As String
            Return NameOf([GetToolTipMessage])
        End Function
        Public Shared Function [GetToolTipTitle]() As String
            Return NameOf([GetToolTipTitle])
        End Function
        Public Shared Function [GetTopLevelOnlyMode]() As String
            Return NameOf([GetTopLevelOnlyMode])
        End Function
        Public Shared Function [GetTopPanelName]() As String
            Return NameOf([GetTopPanelName])
        End Function
        Public Shared Function [GetTopSeparatorName]() As String
            Return NameOf([GetTopSeparatorName])
        End Function
        Public Shared Function [GetTopSiteIconName]() As String
            Return NameOf([GetTopSiteIconName])
        End Function
        Public Shared Function [GetTopSitePanelName]() As String
            Return NameOf([GetTopSitePanelName])
        End Function
        Public Shared Function [GetTopSiteText]() As String
            Return NameOf([GetTopSiteText])
        End Function
        Public Shared Function [GetTraversalText]() As String
            Return NameOf([GetTraversalText])
        End Function
        Public Shared Function [GetTryDifferentNameMessage]() As String
            Return NameOf([GetTryDifferentNameMessage])
        End Function
        Public Shared Function [GetTxtDefaultName]() As String
            Return NameOf([GetTxtDefaultName])
        End Function
        Public Shared Function [GetTxtSourceName]() As String
            Return NameOf([GetTxtSourceName])
        End Function
        Public Shared Function [GetTypeLabelName]() As String
            Return NameOf([GetTypeLabelName])
        End Function
        Public Shared Function [GetTypeLabelText]() As String
            Return NameOf([GetTypeLabelText])
        End Function
        Public Shared Function [GetTypePanelName]() As String
            Return NameOf([GetTypePanelName])
        End Function
        Public Shared Function [GetUnionAllQuery]() As String
            Return NameOf([GetUnionAllQuery])
        End Function
        Public Shared Function [GetUniqueVisitsQuery]() As String
            Return NameOf([GetUniqueVisitsQuery])
        End Function
        Public Shared Function [GetUniqueVisitsReport]() As String
            Return NameOf([GetUniqueVisitsReport])
        End Function
        Public Shared Function [GetUpnSeparator]() As String
            Return NameOf([GetUpnSeparator])
        End Function
        Public Shared Function [GetUri_stemColumnName]() As String
            Return NameOf([GetUri_stemColumnName])
        End Function
        Public Shared Function [GetUrlBoxName]() As String
            Return NameOf([GetUrlBoxName])
        End Function
        Public Shared Function [GetUrlCaptionLabelName]() As String
            Return NameOf([GetUrlCaptionLabelName])
        End Function
        Public Shared Function [GetUrlLabelName]() As String
            Return NameOf([GetUrlLabelName])
        End Function
        Public Shared Function [GetUrlLabelText]() As String
            Return NameOf([GetUrlLabelText])
        End Function
        Public Shared Function [GetUrlPanelName]() As String
            Return NameOf([GetUrlPanelName])
        End Function
        Public Shared Function [GetUrlRequiredMessage]() As String
            Return NameOf([GetUrlRequiredMessage])
        End Function
        Public Shared Function [GetUrlStartText]() As String
            Return NameOf([GetUrlStartText])
        End Function
        Public Shared Function [GetUrlText]() As String
            Return NameOf([GetUrlText])
        End Function
        Public Shared Function [GetUrlTextBoxName]() As String
            Return NameOf([GetUrlTextBoxName])
        End Function
        Public Shared Function [GetUseBatchFileCheckName]() As String
            Return NameOf([GetUseBatchFileCheckName])
        End Function
        Public Shared Function [GetUseBatchFileCheckText]() As String
            Return NameOf([GetUseBatchFileCheckText])
        End Function
        Public Shared Function [GetUserContextButtonName]() As String
            Return NameOf([GetUserContextButtonName])
        End Function
        Public Shared Function [GetUserContextButtonText]() As String
            Return NameOf([GetUserContextButtonText])
        End Function
        Public Shared Function [GetUserLoginQuery]() As String
            Return NameOf([GetUserLoginQuery])
        End Function
        Public Shared Function [GetUserNameBoxName]() As String
            Return NameOf([GetUserNameBoxName])
        End Function
        Public Shared Function [GetUserNameEmptyMessage]() As String
            Return NameOf([GetUserNameEmptyMessage])
        End Function
        Public Shared Function [GetUserNameHintLabelName]() As String
            Return NameOf([GetUserNameHintLabelName])
        End Function
        Public Shared Function [GetUserNameHintText]() As String
            Return NameOf([GetUserNameHintText])
        End Function
        Public Shared Function [GetUserNameLabelName]() As String
            Return NameOf([GetUserNameLabelName])
        End Function
        Public Shared Function [GetUserNameLabelText]() As String
            Return NameOf([GetUserNameLabelText])
        End Function
        Public Shared Function [GetUserNameRequiredMessage]() As String
            Return NameOf([GetUserNameRequiredMessage])
        End Function
        Public Shared Function [GetUserdomainColumnName]() As String
            Return NameOf([GetUserdomainColumnName])
        End Function
        Public Shared Function [GetUsernameColumnName]() As String
            Return NameOf([GetUsernameColumnName])
        End Function
        Public Shared Function [GetValidateLogSource]() As String
            Return NameOf([GetValidateLogSource])
        End Function
        Public Shared Function [GetValidateSource]() As String
            Return NameOf([GetValidateSource])
        End Function
        Public Shared Function [GetValidationLogCategory]() As String
            Return NameOf([GetValidationLogCategory])
        End Function
        Public Shared Function [GetValidationLogKey]() As String
            Return NameOf([GetValidationLogKey])
        End Function
        Public Shared Function [GetValueLabelName]() As String
            Return NameOf([GetValueLabelName])
        End Function
        Public Shared Function [GetValueLabelText]() As String
            Return NameOf([GetValueLabelText])
        End Function
        Public Shared Function [GetValueText]() As String
            Return NameOf([GetValueText])
        End Function
        Public Shared Function [GetValueTextBoxName]() As String
            Return NameOf([GetValueTextBoxName])
        End Function
        Public Shared Function [GetVerticalSeparatorName]() As String
            Return NameOf([GetVerticalSeparatorName])
        End Function
        Public Shared Function [GetWarningLabelName]() As String
            Return NameOf([GetWarningLabelName])
        End Function
        Public Shared Function [GetWebPartsHintText]() As String
            Return NameOf([GetWebPartsHintText])
        End Function
        Public Shared Function [GetWebPartsNoteText]() As String
            Return NameOf([GetWebPartsNoteText])
        End Function
        Public Shared Function [GetWebPartsPageName]() As String
            Return NameOf([GetWebPartsPageName])
        End Function
        Public Shared Function [GetWebPartsPageSource]() As String
            Return NameOf([GetWebPartsPageSource])
        End Function
        Public Shared Function [GetWebPartsPageTitle]() As String
            Return NameOf([GetWebPartsPageTitle])
        End Function
        Public Shared Function [GetWebPartsQuestionDetail]() As String
            Return NameOf([GetWebPartsQuestionDetail])
        End Function
        Public Shared Function [GetWebPartsQuestionText]() As String
            Return NameOf([GetWebPartsQuestionText])
        End Function
        Public Shared Function [GetWebPartsTitleText]() As String
            Return NameOf([GetWebPartsTitleText])
        End Function
        Public Shared Function [GetWnoColumnName]() As String
            Return NameOf([GetWnoColumnName])
        End Function
        Public Shared Function [GetWstaColumnName]() As String
            Return NameOf([GetWstaColumnName])
        End Function
        Public Shared Function [GetYesOptionText]() As String
            Return NameOf([GetYesOptionText])
        End Function
        Public Shared Function [GetYesText]() As String
            Return NameOf([GetYesText])
        End Function
        Public Shared Function [GetYesToCreateOptionName]() As String
            Return NameOf([GetYesToCreateOptionName])
        End Function
        Public Shared Function [GigabyteSuffix]() As String
            Return NameOf([GigabyteSuffix])
        End Function
        Public Shared Function [GroupColumnName]() As String
            Return NameOf([GroupColumnName])
        End Function
        Public Shared Function [GuidParameterName]() As String
            Return NameOf([GuidParameterName])
        End Function
        Public Shared Function [HelpErrorCaption]() As String
            Return NameOf([HelpErrorCaption])
        End Function
        Public Shared Function [HelpErrorMessage]() As String
            Return NameOf([HelpErrorMessage])
        End Function
        Public Shared Function [HelpFileName]() As String
            Return NameOf([HelpFileName])
        End Function
        Public Shared Function [HelpPageBanner]() As String
            Return NameOf([HelpPageBanner])
        End Function
        Public Shared Function [HelpPageDescription]() As String
            Return NameOf([HelpPageDescription])
        End Function
        Public Shared Function [HelpPageTitle]() As String
            Return NameOf([HelpPageTitle])
        End Function
        Public Shared Function [HelpToolTipTitle]() As String
            Return NameOf([HelpToolTipTitle])
        End Function
        Public Shared Function [HelpViewerPath]() As String
            Return NameOf([HelpViewerPath])
        End Function
        Public Shared Function [HelperName]() As String
            Return NameOf([HelperName])
        End Function
        Public Shared Function [HintFontName]() As String
            Return NameOf([HintFontName])
        End Function
        Public Shared Function [HistoryFileName]() As String
            Return NameOf([HistoryFileName])
        End Function
        Public Shared Function [HistoryPageBanner]() As String
            Return NameOf([HistoryPageBanner])
        End Function
        Public Shared Function [HistoryPageDescription]() As String
            Return NameOf([HistoryPageDescription])
        End Function
        Public Shared Function [HistoryPageTitle]() As String
            Return NameOf([HistoryPageTitle])
        End Function
        Public Shared Function [IdColumn]() As String
            Return NameOf([IdColumn])
        End Function
        Public Shared Function [IdColumnName]() As String
            Return NameOf([IdColumnName])
        End Function
        Public Shared Function [IdParameter]() As String
            Return NameOf([IdParameter])
        End Function
        Public Shared Function [ImageKey10]() As String
            Return NameOf([ImageKey10])
        End Function
        Public Shared Function [ImageKey4]() As String
            Return NameOf([ImageKey4])
        End Function
        Public Shared Function [ImageKey5]() As String
            Return NameOf([ImageKey5])
        End Function
        Public Shared Function [ImageKey8]() As String
            Return NameOf([ImageKey8])
        End Function
        Public Shared Function [ImageKey9]() As String
            Return NameOf([ImageKey9])
        End Function
        Public Shared Function [ImageStreamKey]() As String
            Return NameOf([ImageStreamKey])
        End Function
        Public Shared Function [InfoTotal]() As String
            Return NameOf([InfoTotal])
        End Function
        Public Shared Function [InformationTextPrefix]() As String
            Return NameOf([InformationTextPrefix])
        End Function
        Public Shared Function [InheritedSummaryTitle]() As String
            Return NameOf([InheritedSummaryTitle])
        End Function
        Public Shared Function [InsertColumn1]() As String
            Return NameOf([InsertColumn1])
        End Function
        Public Shared Function [InsertColumn10]() As String
            Return NameOf([InsertColumn10])
        End Function
        Public Shared Function [InsertColumn11]() As String
            Return NameOf([InsertColumn11])
        End Function
        Public Shared Function [InsertColumn2]() As String
            Return NameOf([InsertColumn2])
        End Function
        Public Shared Function [InsertColumn3]() As String
            Return NameOf([InsertColumn3])
        End Function
        Public Shared Function [InsertColumn4]() As String
            Return NameOf([InsertColumn4])
        End Function
        Public Shared Function [InsertColumn5]() As String
            Return NameOf([InsertColumn5])
        End Function
        Public Shared Function [InsertColumn6]() As String
            Return NameOf([InsertColumn6])
        End Function
        Public Shared Function [InsertColumn7]() As String
            Return NameOf([InsertColumn7])
        End Function
        Public Shared Function [InsertColumn8]() As String
            Return NameOf([InsertColumn8])
        End Function
        Public Shared Function [InsertColumn9]() As String
            Return NameOf([InsertColumn9])
        End Function
        Public Shared Function [InsertEnd]() As String
            Return NameOf([InsertEnd])
        End Function
        Public Shared Function [InsertParameter1]() As String
            Return NameOf([InsertParameter1])
        End Function
        Public Shared Function [InsertParameter10]() As String
            Return NameOf([InsertParameter10])
        End Function
        Public Shared Function [InsertParameter11]() As String
            Return NameOf([InsertParameter11])
        End Function
        Public Shared Function [InsertParameter2]() As String
            Return NameOf([InsertParameter2])
        End Function
        Public Shared Function [InsertParameter3]() As String
            Return NameOf([InsertParameter3])
        End Function
        Public Shared Function [InsertParameter4]() As String
            Return NameOf([InsertParameter4])
        End Function
        Public Shared Function [InsertParameter5]() As String
            Return NameOf([InsertParameter5])
        End Function
        Public Shared Function [InsertParameter6]() As String
            Return NameOf([InsertParameter6])
        End Function
        Public Shared Function [InsertParameter7]() As String
            Return NameOf([InsertParameter7])
        End Function
        Public Shared Function [InsertParameter8]() As String
            Return NameOf([InsertParameter8])
        End Function
        Public Shared Function [InsertParameter9]() As String
            Return NameOf([InsertParameter9])
        End Function
        Public Shared Function [InsertSqlPrefix]() As String
            Return NameOf([InsertSqlPrefix])
        End Function
        Public Shared Function [InsertSqlSuffix]() As String
            Return NameOf([InsertSqlSuffix])
        End Function
        Public Shared Function [InsertStart]() As String
            Return NameOf([InsertStart])
        End Function
        Public Shared Function [InvalidFolderCaption]() As String
            Return NameOf([InvalidFolderCaption])
        End Function
        Public Shared Function [InvalidFoldersMessage]() As String
            Return NameOf([InvalidFoldersMessage])
        End Function
        Public Shared Function [InvalidPageNumberMessage]() As String
            Return NameOf([InvalidPageNumberMessage])
        End Function
        Public Shared Function [InvalidUrlMessage]() As String
            Return NameOf([InvalidUrlMessage])
        End Function
        Public Shared Function [InvalidUserNameCaption]() As String
            Return NameOf([InvalidUserNameCaption])
        End Function
        Public Shared Function [InvalidUserNameMessage]() As String
            Return NameOf([InvalidUserNameMessage])
        End Function
        Public Shared Function [IsDomainUserColumn]() As String
            Return NameOf([IsDomainUserColumn])
        End Function
        Public Shared Function [IsDomainUserParameter]() As String
            Return NameOf([IsDomainUserParameter])
        End Function
        Public Shared Function [Item]() As String
            Return NameOf([Item])
        End Function
        Public Shared Function [ItemCountColumnDescription]() As String
            Return NameOf([ItemCountColumnDescription])
        End Function
        Public Shared Function [ItemCountPrefix]() As String
            Return NameOf([ItemCountPrefix])
        End Function
        Public Shared Function [ItemName]() As String
            Return NameOf([ItemName])
        End Function
        Public Shared Function [ItemNameKey]() As String
            Return NameOf([ItemNameKey])
        End Function
        Public Shared Function [ItemReference]() As String
            Return NameOf([ItemReference])
        End Function
        Public Shared Function [ItemReferenceBefore]() As String
            Return NameOf([ItemReferenceBefore])
        End Function
        Public Shared Function [ItemReferenceBeforeHeader]() As String
            Return NameOf([ItemReferenceBeforeHeader])
        End Function
        Public Shared Function [ItemSeparator]() As String
            Return NameOf([ItemSeparator])
        End Function
        Public Shared Function [ItemValueKey]() As String
            Return NameOf([ItemValueKey])
        End Function
        Public Shared Function [Items]() As String
            Return NameOf([Items])
        End Function
        Public Shared Function [ItemsCount]() As String
            Return NameOf([ItemsCount])
        End Function
        Public Shared Function [ItemsPageTitle]() As String
            Return NameOf([ItemsPageTitle])
        End Function
        Public Shared Function [JetConnectionPrefix]() As String
            Return NameOf([JetConnectionPrefix])
        End Function
        Public Shared Function [JetConnectionSuffix]() As String
            Return NameOf([JetConnectionSuffix])
        End Function
        Public Shared Function [JobSettingsFileName]() As String
            Return NameOf([JobSettingsFileName])
        End Function
        Public Shared Function [KilobyteSuffix]() As String
            Return NameOf([KilobyteSuffix])
        End Function
        Public Shared Function [LOGGER_CAT_UI]() As String
            Return NameOf([LOGGER_CAT_UI])
        End Function
        Public Shared Function [LOGGER_ERR]() As String
            Return NameOf([LOGGER_ERR])
        End Function
        Public Shared Function [LOG_CATEGORY_ERROR]() As String
            Return NameOf([LOG_CATEGORY_ERROR])
        End Function
        Public Shared Function [LOG_SOURCE_TOOL]() As String
            Return NameOf([LOG_SOURCE_TOOL])
        End Function
        Public Shared Function [LanguageColumn]() As String
            Return NameOf([LanguageColumn])
        End Function
        Public Shared Function [LanguageColumnName]() As String
            Return NameOf([LanguageColumnName])
        End Function
        Public Shared Function [LanguageField]() As String
            Return NameOf([LanguageField])
        End Function
        Public Shared Function [LanguageHeader]() As String
            Return NameOf([LanguageHeader])
        End Function
        Public Shared Function [LanguageParameter]() As String
            Return NameOf([LanguageParameter])
        End Function
        Public Shared Function [LastModifiedColumn]() As String
            Return NameOf([LastModifiedColumn])
        End Function
        Public Shared Function [LastModifiedParameter]() As String
            Return NameOf([LastModifiedParameter])
        End Function
        Public Shared Function [LastNameColumn]() As String
            Return NameOf([LastNameColumn])
        End Function
        Public Shared Function [LastNameParameter]() As String
            Return NameOf([LastNameParameter])
        End Function
        Public Shared Function [LastUpdatedDateLabel]() As String
            Return NameOf([LastUpdatedDateLabel])
        End Function
        Public Shared Function [LcidColumn]() As String
            Return NameOf([LcidColumn])
        End Function
        Public Shared Function [LcidParameter]() As String
            Return NameOf([LcidParameter])
        End Function
        Public Shared Function [LengthColumnName]() As String
            Return NameOf([LengthColumnName])
        End Function
        Public Shared Function [LibrariesExportedLabel]() As String
            Return NameOf([LibrariesExportedLabel])
        End Function
        Public Shared Function [LibrariesLabel]() As String
            Return NameOf([LibrariesLabel])
        End Function
        Public Shared Function [LibraryAttachmentsCreatedLabel]() As String
            Return NameOf([LibraryAttachmentsCreatedLabel])
        End Function
        Public Shared Function [LibraryAttachmentsLabel]() As String
            Return NameOf([LibraryAttachmentsLabel])
        End Function
        Public Shared Function [LibraryCollectedMessage]() As String
            Return NameOf([LibraryCollectedMessage])
        End Function
        Public Shared Function [LibraryColumnKey]() As String
            Return NameOf([LibraryColumnKey])
        End Function
        Public Shared Function [LibraryComparison]() As String
            Return NameOf([LibraryComparison])
        End Function
        Public Shared Function [LibraryComparisonLoadMessage]() As String
            Return NameOf([LibraryComparisonLoadMessage])
        End Function
        Public Shared Function [LibraryComparisonLogName]() As String
            Return NameOf([LibraryComparisonLogName])
        End Function
        Public Shared Function [LibraryCountLabel]() As String
            Return NameOf([LibraryCountLabel])
        End Function
        Public Shared Function [LibraryDetailsHeader]() As String
            Return NameOf([LibraryDetailsHeader])
        End Function
        Public Shared Function [LibraryDetailsHeading]() As String
            Return NameOf([LibraryDetailsHeading])
        End Function
        Public Shared Function [LibraryDetailsLogContext]() As String
            Return NameOf([LibraryDetailsLogContext])
        End Function
        Public Shared Function [LibraryDetailsMethodName]() As String
            Return NameOf([LibraryDetailsMethodName])
        End Function
        Public Shared Function [LibraryErrorsLabel]() As String
            Return NameOf([LibraryErrorsLabel])
        End Function
        Public Shared Function [LibraryExportHeader]() As String
            Return NameOf([LibraryExportHeader])
        End Function
        Public Shared Function [LibraryExportedHeading]() As String
            Return NameOf([LibraryExportedHeading])
        End Function
        Public Shared Function [LibraryExportedSizeLabel]() As String
            Return NameOf([LibraryExportedSizeLabel])
        End Function
        Public Shared Function [LibraryFileVersionsExportedLabel]() As String
            Return NameOf([LibraryFileVersionsExportedLabel])
        End Function
        Public Shared Function [LibraryFileVersionsLabel]() As String
            Return NameOf([LibraryFileVersionsLabel])
        End Function
        Public Shared Function [LibraryFilesExportedLabel]() As String
            Return NameOf([LibraryFilesExportedLabel])
        End Function
        Public Shared Function [LibraryFilesIgnoredLabel]() As String
            Return NameOf([LibraryFilesIgnoredLabel])
        End Function
        Public Shared Function [LibraryFilesOverwrittenLabel]() As String
            Return NameOf([LibraryFilesOverwrittenLabel])
        End Function
        Public Shared Function [LibraryFilterPrefix]() As String
            Return NameOf([LibraryFilterPrefix])
        End Function
        Public Shared Function [LibraryFoldersCreatedLabel]() As String
            Return NameOf([LibraryFoldersCreatedLabel])
        End Function
        Public Shared Function [LibraryInsertSql]() As String
            Return NameOf([LibraryInsertSql])
        End Function
        Public Shared Function [LibraryLogSource]() As String
            Return NameOf([LibraryLogSource])
        End Function
        Public Shared Function [LibraryName]() As String
            Return NameOf([LibraryName])
        End Function
        Public Shared Function [LibraryNameColumn]() As String
            Return NameOf([LibraryNameColumn])
        End Function
        Public Shared Function [LibraryNameFilter]() As String
            Return NameOf([LibraryNameFilter])
        End Function
        Public Shared Function [LibraryNameSeparator]() As String
            Return NameOf([LibraryNameSeparator])
        End Function
        Public Shared Function [LibraryPairSuffix]() As String
            Return NameOf([LibraryPairSuffix])
        End Function
        Public Shared Function [LibraryProcessText]() As String
            Return NameOf([LibraryProcessText])
        End Function
        Public Shared Function [LibrarySelectSql]() As String
            Return NameOf([LibrarySelectSql])
        End Function
        Public Shared Function [LibrarySettingsFileName]() As String
            Return NameOf([LibrarySettingsFileName])
        End Function
        Public Shared Function [LibrarySizeLabel]() As String
            Return NameOf([LibrarySizeLabel])
        End Function
        Public Shared Function [LibraryTableName]() As String
            Return NameOf([LibraryTableName])
        End Function
        Public Shared Function [LibraryTitleColumn]() As String
            Return NameOf([LibraryTitleColumn])
        End Function
        Public Shared Function [LibraryUrlColumnName]() As String
            Return NameOf([LibraryUrlColumnName])
        End Function
        Public Shared Function [LibraryUrlParameterName]() As String
            Return NameOf([LibraryUrlParameterName])
        End Function
        Public Shared Function [LibraryViewsCreatedLabel]() As String
            Return NameOf([LibraryViewsCreatedLabel])
        End Function
        Public Shared Function [LibraryViewsIgnoredLabel]() As String
            Return NameOf([LibraryViewsIgnoredLabel])
        End Function
        Public Shared Function [LibraryViewsOverwrittenLabel]() As String
            Return NameOf([LibraryViewsOverwrittenLabel])
        End Function
        Public Shared Function [LineBreak]() As String
            Return NameOf([LineBreak])
        End Function
        Public Shared Function [LineSeparator]() As String
            Return NameOf([LineSeparator])
        End Function
        Public Shared Function [ListInsertEnd]() As String
            Return NameOf([ListInsertEnd])
        End Function
        Public Shared Function [ListSelectForm]() As String
            Return NameOf([ListSelectForm])
        End Function
        Public Shared Function [ListSeparator]() As String
            Return NameOf([ListSeparator])
        End Function
        Public Shared Function [ListTablePrefix]() As String
            Return NameOf([ListTablePrefix])
        End Function
        Public Shared Function [ListTableQueryEnd]() As String
            Return NameOf([ListTableQueryEnd])
        End Function
        Public Shared Function [ListTemplateOptionsGroupName]() As String
            Return NameOf([ListTemplateOptionsGroupName])
        End Function
        Public Shared Function [ListTemplatesTitle]() As String
            Return NameOf([ListTemplatesTitle])
        End Function
        Public Shared Function [ListUserTable]() As String
            Return NameOf([ListUserTable])
        End Function
        Public Shared Function [ListsGroupName]() As String
            Return NameOf([ListsGroupName])
        End Function
        Public Shared Function [LoadActivityLog]() As String
            Return NameOf([LoadActivityLog])
        End Function
        Public Shared Function [LoadActivityRowsContext]() As String
            Return NameOf([LoadActivityRowsContext])
        End Function
        Public Shared Function [LoadAllActivityRowsContext]() As String
            Return NameOf([LoadAllActivityRowsContext])
        End Function
        Public Shared Function [LoadColumnsError]() As String
            Return NameOf([LoadColumnsError])
        End Function
        Public Shared Function [LoadColumnsLogFileLocation]() As String
            Return NameOf([LoadColumnsLogFileLocation])
        End Function
        Public Shared Function [LoadCurrentPageKey]() As String
            Return NameOf([LoadCurrentPageKey])
        End Function
        Public Shared Function [LoadNamesFailedMessage]() As String
            Return NameOf([LoadNamesFailedMessage])
        End Function
        Public Shared Function [LoadNamesKey]() As String
            Return NameOf([LoadNamesKey])
        End Function
        Public Shared Function [LoadServiceTypesError]() As String
            Return NameOf([LoadServiceTypesError])
        End Function
        Public Shared Function [LoadServiceTypesKey]() As String
            Return NameOf([LoadServiceTypesKey])
        End Function
        Public Shared Function [LoadSourceTypesErrorMessage]() As String
            Return NameOf([LoadSourceTypesErrorMessage])
        End Function
        Public Shared Function [LoadingFormStatus]() As String
            Return NameOf([LoadingFormStatus])
        End Function
        Public Shared Function [LoadingNamesText]() As String
            Return NameOf([LoadingNamesText])
        End Function
        Public Shared Function [LoadingServiceTypesText]() As String
            Return NameOf([LoadingServiceTypesText])
        End Function
        Public Shared Function [LoadingSitesStatus]() As String
            Return NameOf([LoadingSitesStatus])
        End Function
        Public Shared Function [LocationColumnName]() As String
            Return NameOf([LocationColumnName])
        End Function
        Public Shared Function [LogAdapter]() As String
            Return NameOf([LogAdapter])
        End Function
        Public Shared Function [LogCategory]() As String
            Return NameOf([LogCategory])
        End Function
        Public Shared Function [LogID]() As String
            Return NameOf([LogID])
        End Function
        Public Shared Function [LogLocation]() As String
            Return NameOf([LogLocation])
        End Function
        Public Shared Function [LogModuleName]() As String
            Return NameOf([LogModuleName])
        End Function
        Public Shared Function [LogResourceNotFoundMessage]() As String
            Return NameOf([LogResourceNotFoundMessage])
        End Function
        Public Shared Function [LogSource]() As String
            Return NameOf([LogSource])
        End Function
        Public Shared Function [LogSource2]() As String
            Return NameOf([LogSource2])
        End Function
        Public Shared Function [LogSourceKey]() As String
            Return NameOf([LogSourceKey])
        End Function
        Public Shared Function [LogTimeColumn]() As String
            Return NameOf([LogTimeColumn])
        End Function
        Public Shared Function [LogWriterExceptionPrefix]() As String
            Return NameOf([LogWriterExceptionPrefix])
        End Function
        Public Shared Function [LoginNameColumn]() As String
            Return NameOf([LoginNameColumn])
        End Function
        Public Shared Function [LookupMessageCaption]() As String
            Return NameOf([LookupMessageCaption])
        End Function
        Public Shared Function [LpNameColumn]() As String
            Return NameOf([LpNameColumn])
        End Function
        Public Shared Function [MachineName]() As String
            Return NameOf([MachineName])
        End Function
        Public Shared Function [MacroBuilderName]() As String
            Return NameOf([MacroBuilderName])
        End Function
        Public Shared Function [MacroExpressionType]() As String
            Return NameOf([MacroExpressionType])
        End Function
        Public Shared Function [MacroLogSource]() As String
            Return NameOf([MacroLogSource])
        End Function
        Public Shared Function [MappingFileExtension]() As String
            Return NameOf([MappingFileExtension])
        End Function
        Public Shared Function [MappingIdKey]() As String
            Return NameOf([MappingIdKey])
        End Function
        Public Shared Function [MappingInUseEnd]() As String
            Return NameOf([MappingInUseEnd])
        End Function
        Public Shared Function [MappingLogCategory]() As String
            Return NameOf([MappingLogCategory])
        End Function
        Public Shared Function [MappingLogSource]() As String
            Return NameOf([MappingLogSource])
        End Function
        Public Shared Function [MappingMessageStart]() As String
            Return NameOf([MappingMessageStart])
        End Function
        Public Shared Function [MappingsGroupName]() As String
            Return NameOf([MappingsGroupName])
        End Function
        Public Shared Function [MegabyteFormat]() As String
            Return NameOf([MegabyteFormat])
        End Function
        Public Shared Function [MegabyteSuffix]() As String
            Return NameOf([MegabyteSuffix])
        End Function
        Public Shared Function [MenuItemErrorKey]() As String
            Return NameOf([MenuItemErrorKey])
        End Function
        Public Shared Function [MergeFormat]() As String
            Return NameOf([MergeFormat])
        End Function
        Public Shared Function [MessageNotificationLogContext]() As String
            Return NameOf([MessageNotificationLogContext])
        End Function
        Public Shared Function [MetadataDataGridView_Name]() As String
            Return NameOf([MetadataDataGridView_Name])
        End Function
        Public Shared Function [MetadataFileType]() As String
            Return NameOf([MetadataFileType])
        End Function
        Public Shared Function [MetadataLogSource]() As String
            Return NameOf([MetadataLogSource])
        End Function
        Public Shared Function [MetadataMappingPage]() As String
            Return NameOf([MetadataMappingPage])
        End Function
        Public Shared Function [MetadataMessageCaption]() As String
            Return NameOf([MetadataMessageCaption])
        End Function
        Public Shared Function [MetadataReport_Title]() As String
            Return NameOf([MetadataReport_Title])
        End Function
        Public Shared Function [MetadataSourceComboName]() As String
            Return NameOf([MetadataSourceComboName])
        End Function
        Public Shared Function [MetadataViewForm_Caption]() As String
            Return NameOf([MetadataViewForm_Caption])
        End Function
        Public Shared Function [MetadataViewForm_FILLING_GRID]() As String
            Return NameOf([MetadataViewForm_FILLING_GRID])
        End Function
        Public Shared Function [MetadataViewForm_HIDE_STATUS_BOX]() As String
            Return NameOf([MetadataViewForm_HIDE_STATUS_BOX])
        End Function
        Public Shared Function [MetadataViewForm_Name]() As String
            Return NameOf([MetadataViewForm_Name])
        End Function
        Public Shared Function [MetadataViewForm_PROCESSING]() As String
            Return NameOf([MetadataViewForm_PROCESSING])
        End Function
        Public Shared Function [MetadataViewForm_Text]() As String
            Return NameOf([MetadataViewForm_Text])
        End Function
        Public Shared Function [MigrateDestinationSelectForm]() As String
            Return NameOf([MigrateDestinationSelectForm])
        End Function
        Public Shared Function [MigrateImportSettingsForm]() As String
            Return NameOf([MigrateImportSettingsForm])
        End Function
        Public Shared Function [MigrateMappingGridForm]() As String
            Return NameOf([MigrateMappingGridForm])
        End Function
        Public Shared Function [MigrateMappingPreviewImport]() As String
            Return NameOf([MigrateMappingPreviewImport])
        End Function
        Public Shared Function [MigrateOnlineManagement]() As String
            Return NameOf([MigrateOnlineManagement])
        End Function
        Public Shared Function [MigrateOptionsForm]() As String
            Return NameOf([MigrateOptionsForm])
        End Function
        Public Shared Function [MigrateSQLServerTest]() As String
            Return NameOf([MigrateSQLServerTest])
        End Function
        Public Shared Function [MigrateSharePointDBSourceForm]() As String
            Return NameOf([MigrateSharePointDBSourceForm])
        End Function
        Public Shared Function [MigrateSharePointOnlineSourceForm]() As String
            Return NameOf([MigrateSharePointOnlineSourceForm])
        End Function
        Public Shared Function [MigrateSourceSelectForm]() As String
            Return NameOf([MigrateSourceSelectForm])
        End Function
        Public Shared Function [MigrateSummaryForm]() As String
            Return NameOf([MigrateSummaryForm])
        End Function
        Public Shared Function [MigrateTaskRunForm]() As String
            Return NameOf([MigrateTaskRunForm])
        End Function
        Public Shared Function [MigrateTestConnectionDBSources]() As String
            Return NameOf([MigrateTestConnectionDBSources])
        End Function
        Public Shared Function [MigrateUseConnectionSettingsForm]() As String
            Return NameOf([MigrateUseConnectionSettingsForm])
        End Function
        Public Shared Function [MigrateXPlica]() As String
            Return NameOf([MigrateXPlica])
        End Function
        Public Shared Function [MigrateXPlicaOptions]() As String
            Return NameOf([MigrateXPlicaOptions])
        End Function
        Public Shared Function [MigrateXPlicaSearchSettings]() As String
            Return NameOf([MigrateXPlicaSearchSettings])
        End Function
        Public Shared Function [MigratedItemsFormat]() As String
            Return NameOf([MigratedItemsFormat])
        End Function
        Public Shared Function [MigrationMappingPage]() As String
            Return NameOf([MigrationMappingPage])
        End Function
        Public Shared Function [MinorVersioningLabel]() As String
            Return NameOf([MinorVersioningLabel])
        End Function
        Public Shared Function [Modified]() As String
            Return NameOf([Modified])
        End Function
        Public Shared Function [ModifiedBy1Line]() As String
            Return NameOf([ModifiedBy1Line])
        End Function
        Public Shared Function [ModifiedByColumn]() As String
            Return NameOf([ModifiedByColumn])
        End Function
        Public Shared Function [ModifiedByDestination]() As String
            Return NameOf([ModifiedByDestination])
        End Function
        Public Shared Function [ModifiedByLabel]() As String
            Return NameOf([ModifiedByLabel])
        End Function
        Public Shared Function [ModifiedColumnName]() As String
            Return NameOf([ModifiedColumnName])
        End Function
        Public Shared Function [ModifiedDate]() As String
            Return NameOf([ModifiedDate])
        End Function
        Public Shared Function [ModifiedDate1Line]() As String
            Return NameOf([ModifiedDate1Line])
        End Function
        Public Shared Function [ModifiedDateColumn]() As String
            Return NameOf([ModifiedDateColumn])
        End Function
        Public Shared Function [ModifiedDateLabel]() As String
            Return NameOf([ModifiedDateLabel])
        End Function
        Public Shared Function [ModifiedField]() As String
            Return NameOf([ModifiedField])
        End Function
        Public Shared Function [ModifiedHeader]() As String
            Return NameOf([ModifiedHeader])
        End Function
        Public Shared Function [ModifyDomainLogContext]() As String
            Return NameOf([ModifyDomainLogContext])
        End Function
        Public Shared Function [ModuleName]() As String
            Return NameOf([ModuleName])
        End Function
        Public Shared Function [MoveDownError]() As String
            Return NameOf([MoveDownError])
        End Function
        Public Shared Function [MoveToTopError]() As String
            Return NameOf([MoveToTopError])
        End Function
        Public Shared Function [MoveUpError]() As String
            Return NameOf([MoveUpError])
        End Function
        Public Shared Function [NAME_HEADER]() As String
            Return NameOf([NAME_HEADER])
        End Function
        Public Shared Function [NameAlreadyMappedPrefix]() As String
            Return NameOf([NameAlreadyMappedPrefix])
        End Function
        Public Shared Function [NameAlreadyMappedSuffix]() As String
            Return NameOf([NameAlreadyMappedSuffix])
        End Function
        Public Shared Function [NameColumn]() As String
            Return NameOf([NameColumn])
        End Function
        Public Shared Function [NameColumnDescription]() As String
            Return NameOf([NameColumnDescription])
        End Function
        Public Shared Function [NameColumnKey]() As String
            Return NameOf([NameColumnKey])
        End Function
        Public Shared Function [NameLabel]() As String
            Return NameOf([NameLabel])
        End Function
        Public Shared Function [NameParameter]() As String
            Return NameOf([NameParameter])
        End Function
        Public Shared Function [NamePrefix]() As String
            Return NameOf([NamePrefix])
        End Function
        Public Shared Function [NameSeparator]() As String
            Return NameOf([NameSeparator])
        End Function
        Public Shared Function [NavigateErrorKey]() As String
            Return NameOf([NavigateErrorKey])
        End Function
        Public Shared Function [NavigateFailedMessage]() As String
            Return NameOf([NavigateFailedMessage])
        End Function
        Public Shared Function [NavigateSecondaryErrorKey]() As String
            Return NameOf([NavigateSecondaryErrorKey])
        End Function
        Public Shared Function [NavigationLogMessage]() As String
            Return NameOf([NavigationLogMessage])
        End Function
        Public Shared Function [NavigationLogSource]() As String
            Return NameOf([NavigationLogSource])
        End Function
        Public Shared Function [NewMappingDialogTitle]() As String
            Return NameOf([NewMappingDialogTitle])
        End Function
        Public Shared Function [NextButtonName]() As String
            Return NameOf([NextButtonName])
        End Function
        Public Shared Function [NextButtonText]() As String
            Return NameOf([NextButtonText])
        End Function
        Public Shared Function [NextPageError]() As String
            Return NameOf([NextPageError])
        End Function
        Public Shared Function [NextRowCellKey]() As String
            Return NameOf([NextRowCellKey])
        End Function
        Public Shared Function [NoActivityRows]() As String
            Return NameOf([NoActivityRows])
        End Function
        Public Shared Function [NoAllActivityRows]() As String
            Return NameOf([NoAllActivityRows])
        End Function
        Public Shared Function [NoColumnOptionsMessage]() As String
            Return NameOf([NoColumnOptionsMessage])
        End Function
        Public Shared Function [NoContentMessage]() As String
            Return NameOf([NoContentMessage])
        End Function
        Public Shared Function [NoData]() As String
            Return NameOf([NoData])
        End Function
        Public Shared Function [NoDataMessage]() As String
            Return NameOf([NoDataMessage])
        End Function
        Public Shared Function [NoDomainMappingsStart]() As String
            Return NameOf([NoDomainMappingsStart])
        End Function
        Public Shared Function [NoError]() As String
            Return NameOf([NoError])
        End Function
        Public Shared Function [NoFolderColumnKey]() As String
            Return NameOf([NoFolderColumnKey])
        End Function
        Public Shared Function [NoHistoryText]() As String
            Return NameOf([NoHistoryText])
        End Function
        Public Shared Function [NoItemsFoundMessage]() As String
            Return NameOf([NoItemsFoundMessage])
        End Function
        Public Shared Function [NoItemsMessage]() As String
            Return NameOf([NoItemsMessage])
        End Function
        Public Shared Function [NoItemsTaskName]() As String
            Return NameOf([NoItemsTaskName])
        End Function
        Public Shared Function [NoListTemplatesMessage]() As String
            Return NameOf([NoListTemplatesMessage])
        End Function
        Public Shared Function [NoMappingsEnd]() As String
            Return NameOf([NoMappingsEnd])
        End Function
        Public Shared Function [NoNodeSelectedMessage]() As String
            Return NameOf([NoNodeSelectedMessage])
        End Function
        Public Shared Function [NoProgressMarker]() As String
            Return NameOf([NoProgressMarker])
        End Function
        Public Shared Function [NoResultMessage]() As String
            Return NameOf([NoResultMessage])
        End Function
        Public Shared Function [NoSelectionMessage]() As String
            Return NameOf([NoSelectionMessage])
        End Function
        Public Shared Function [NoServiceLog]() As String
            Return NameOf([NoServiceLog])
        End Function
        Public Shared Function [NoSettingsFoundText]() As String
            Return NameOf([NoSettingsFoundText])
        End Function
        Public Shared Function [NoStatisticsText]() As String
            Return NameOf([NoStatisticsText])
        End Function
        Public Shared Function [NoTreeSelectionMessage]() As String
            Return NameOf([NoTreeSelectionMessage])
        End Function
        Public Shared Function [NoUserMappingsStart]() As String
            Return NameOf([NoUserMappingsStart])
        End Function
        Public Shared Function [NoUserPermMappingsMessage]() As String
            Return NameOf([NoUserPermMappingsMessage])
        End Function
        Public Shared Function [NodeStatusKey]() As String
            Return NameOf([NodeStatusKey])
        End Function
        Public Shared Function [NodeTypeColumnKey]() As String
            Return NameOf([NodeTypeColumnKey])
        End Function
        Public Shared Function [NotApplicableText]() As String
            Return NameOf([NotApplicableText])
        End Function
        Public Shared Function [NotFoundSuffix]() As String
            Return NameOf([NotFoundSuffix])
        End Function
        Public Shared Function [NoteHeader]() As String
            Return NameOf([NoteHeader])
        End Function
        Public Shared Function [Notes]() As String
            Return NameOf([Notes])
        End Function
        Public Shared Function [NumberColumnName]() As String
            Return NameOf([NumberColumnName])
        End Function
        Public Shared Function [NumberField]() As String
            Return NameOf([NumberField])
        End Function
        Public Shared Function [NumberSeparator]() As String
            Return NameOf([NumberSeparator])
        End Function
        Public Shared Function [OBJ_MAPPED_USR_MSG]() As String
            Return NameOf([OBJ_MAPPED_USR_MSG])
        End Function
        Public Shared Function [OnShownLogContext]() As String
            Return NameOf([OnShownLogContext])
        End Function
        Public Shared Function [Only]() As String
            Return NameOf([Only])
        End Function
        Public Shared Function [OpenDatabaseFailed]() As String
            Return NameOf([OpenDatabaseFailed])
        End Function
        Public Shared Function [OpenFileErrorPrefix]() As String
            Return NameOf([OpenFileErrorPrefix])
        End Function
        Public Shared Function [OpenFileErrorText]() As String
            Return NameOf([OpenFileErrorText])
        End Function
        Public Shared Function [OpenPathLogMessage]() As String
            Return NameOf([OpenPathLogMessage])
        End Function
        Public Shared Function [OpenPathLogSource]() As String
            Return NameOf([OpenPathLogSource])
        End Function
        Public Shared Function [OptionsFileExtension]() As String
            Return NameOf([OptionsFileExtension])
        End Function
        Public Shared Function [OptionsPageName]() As String
            Return NameOf([OptionsPageName])
        End Function
        Public Shared Function [OrderColumnName]() As String
            Return NameOf([OrderColumnName])
        End Function
        Public Shared Function [OverallMappingLogFileLocation]() As String
            Return NameOf([OverallMappingLogFileLocation])
        End Function
        Public Shared Function [OverviewPageBanner]() As String
            Return NameOf([OverviewPageBanner])
        End Function
        Public Shared Function [OverviewPageDescription]() As String
            Return NameOf([OverviewPageDescription])
        End Function
        Public Shared Function [OverviewPageTitle]() As String
            Return NameOf([OverviewPageTitle])
        End Function
        Public Shared Function [OverwritePromptEnd]() As String
            Return NameOf([OverwritePromptEnd])
        End Function
        Public Shared Function [OverwritePromptStart]() As String
            Return NameOf([OverwritePromptStart])
        End Function
        Public Shared Function [OverwriteQuestion]() As String
            Return NameOf([OverwriteQuestion])
        End Function
        Public Shared Function [OwnerColumn]() As String
            Return NameOf([OwnerColumn])
        End Function
        Public Shared Function [OwnerColumnName]() As String
            Return NameOf([OwnerColumnName])
        End Function
        Public Shared Function [OwnerDestination]() As String
            Return NameOf([OwnerDestination])
        End Function
        Public Shared Function [PageColumn]() As String
            Return NameOf([PageColumn])
        End Function
        Public Shared Function [PageCountPrefix]() As String
            Return NameOf([PageCountPrefix])
        End Function
        Public Shared Function [PageDescription]() As String
            Return NameOf([PageDescription])
        End Function
        Public Shared Function [PageName]() As String
            Return NameOf([PageName])
        End Function
        Public Shared Function [PageSheetPrefix]() As String
            Return NameOf([PageSheetPrefix])
        End Function
        Public Shared Function [PageSubtitle]() As String
            Return NameOf([PageSubtitle])
        End Function
        Public Shared Function [PageTableSqlSuffix]() As String
            Return NameOf([PageTableSqlSuffix])
        End Function
        Public Shared Function [PageTitle]() As String
            Return NameOf([PageTitle])
        End Function
        Public Shared Function [ParentColumnName]() As String
            Return NameOf([ParentColumnName])
        End Function
        Public Shared Function [ParentField]() As String
            Return NameOf([ParentField])
        End Function
        Public Shared Function [ParentFolderColumn]() As String
            Return NameOf([ParentFolderColumn])
        End Function
        Public Shared Function [ParentFolderDefault]() As String
            Return NameOf([ParentFolderDefault])
        End Function
        Public Shared Function [ParentHeader]() As String
            Return NameOf([ParentHeader])
        End Function
        Public Shared Function [PartialResultMessage]() As String
            Return NameOf([PartialResultMessage])
        End Function
        Public Shared Function [PasswordColumn]() As String
            Return NameOf([PasswordColumn])
        End Function
        Public Shared Function [PasswordMask]() As String
            Return NameOf([PasswordMask])
        End Function
        Public Shared Function [PasswordParameter]() As String
            Return NameOf([PasswordParameter])
        End Function
        Public Shared Function [PasswordRequiredMessage]() As String
            Return NameOf([PasswordRequiredMessage])
        End Function
        Public Shared Function [PathColumnName]() As String
            Return NameOf([PathColumnName])
        End Function
        Public Shared Function [PathErrorPrefix]() As String
            Return NameOf([PathErrorPrefix])
        End Function
        Public Shared Function [PathField]() As String
            Return NameOf([PathField])
        End Function
        Public Shared Function [PathNotFoundMessage]() As String
            Return NameOf([PathNotFoundMessage])
        End Function
        Public Shared Function [PathSeparator]() As String
            Return NameOf([PathSeparator])
        End Function
        Public Shared Function [PercentSuffix]() As String
            Return NameOf([PercentSuffix])
        End Function
        Public Shared Function [PlaceholderEnd]() As String
            Return NameOf([PlaceholderEnd])
        End Function
        Public Shared Function [PlaceholderStart]() As String
            Return NameOf([PlaceholderStart])
        End Function
        Public Shared Function [PlainUrlPrefix]() As String
            Return NameOf([PlainUrlPrefix])
        End Function
        Public Shared Function [PleaseSelectObjectToRollBack]() As String
            Return NameOf([PleaseSelectObjectToRollBack])
        End Function
        Public Shared Function [PopulatePageName]() As String
            Return NameOf([PopulatePageName])
        End Function
        Public Shared Function [PrefixWithLabel]() As String
            Return NameOf([PrefixWithLabel])
        End Function
        Public Shared Function [PreparingActionText]() As String
            Return NameOf([PreparingActionText])
        End Function
        Public Shared Function [PreviousButtonName]() As String
            Return NameOf([PreviousButtonName])
        End Function
        Public Shared Function [PreviousButtonText]() As String
            Return NameOf([PreviousButtonText])
        End Function
        Public Shared Function [PrimaryMappingEnd]() As String
            Return NameOf([PrimaryMappingEnd])
        End Function
        Public Shared Function [PrimaryTaskType]() As String
            Return NameOf([PrimaryTaskType])
        End Function
        Public Shared Function [PriorityColumnName]() As String
            Return NameOf([PriorityColumnName])
        End Function
        Public Shared Function [PriorityField]() As String
            Return NameOf([PriorityField])
        End Function
        Public Shared Function [ProblematicDocumentBannerText]() As String
            Return NameOf([ProblematicDocumentBannerText])
        End Function
        Public Shared Function [ProblematicDocumentDescription]() As String
            Return NameOf([ProblematicDocumentDescription])
        End Function
        Public Shared Function [ProblematicDocumentLoadMessage]() As String
            Return NameOf([ProblematicDocumentLoadMessage])
        End Function
        Public Shared Function [ProblematicDocuments]() As String
            Return NameOf([ProblematicDocuments])
        End Function
        Public Shared Function [ProcessResultFileName]() As String
            Return NameOf([ProcessResultFileName])
        End Function
        Public Shared Function [ProcessRowsKey]() As String
            Return NameOf([ProcessRowsKey])
        End Function
        Public Shared Function [ProcessStatisticsFileName]() As String
            Return NameOf([ProcessStatisticsFileName])
        End Function
        Public Shared Function [ProcessText]() As String
            Return NameOf([ProcessText])
        End Function
        Public Shared Function [ProcessTime]() As String
            Return NameOf([ProcessTime])
        End Function
        Public Shared Function [ProcessedItemsFormat]() As String
            Return NameOf([ProcessedItemsFormat])
        End Function
        Public Shared Function [ProcessingChangesText]() As String
            Return NameOf([ProcessingChangesText])
        End Function
        Public Shared Function [ProcessingStatusText]() As String
            Return NameOf([ProcessingStatusText])
        End Function
        Public Shared Function [ProgressFormLogSource]() As String
            Return NameOf([ProgressFormLogSource])
        End Function
        Public Shared Function [ProgressValueLogPrefix]() As String
            Return NameOf([ProgressValueLogPrefix])
        End Function
        Public Shared Function [PropertiesColumn]() As String
            Return NameOf([PropertiesColumn])
        End Function
        Public Shared Function [PropertiesParameter]() As String
            Return NameOf([PropertiesParameter])
        End Function
        Public Shared Function [PropertyInsertEnd]() As String
            Return NameOf([PropertyInsertEnd])
        End Function
        Public Shared Function [PropertyNameKey]() As String
            Return NameOf([PropertyNameKey])
        End Function
        Public Shared Function [PropertyTable]() As String
            Return NameOf([PropertyTable])
        End Function
        Public Shared Function [PropertyTablePrefix]() As String
            Return NameOf([PropertyTablePrefix])
        End Function
        Public Shared Function [PropertyTableQueryEnd]() As String
            Return NameOf([PropertyTableQueryEnd])
        End Function
        Public Shared Function [PropertyTotalTable]() As String
            Return NameOf([PropertyTotalTable])
        End Function
        Public Shared Function [PropertyValueKey]() As String
            Return NameOf([PropertyValueKey])
        End Function
        Public Shared Function [QueryAll]() As String
            Return NameOf([QueryAll])
        End Function
        Public Shared Function [QueryErrors]() As String
            Return NameOf([QueryErrors])
        End Function
        Public Shared Function [QueryInfo]() As String
            Return NameOf([QueryInfo])
        End Function
        Public Shared Function [QueryServiceLogs]() As String
            Return NameOf([QueryServiceLogs])
        End Function
        Public Shared Function [QuickSearchColumnKey]() As String
            Return NameOf([QuickSearchColumnKey])
        End Function
        Public Shared Function [RatingColumnName]() As String
            Return NameOf([RatingColumnName])
        End Function
        Public Shared Function [ReadRowsFailed]() As String
            Return NameOf([ReadRowsFailed])
        End Function
        Public Shared Function [RecordCompletionLogContext]() As String
            Return NameOf([RecordCompletionLogContext])
        End Function
        Public Shared Function [RecordCompletionLogSource]() As String
            Return NameOf([RecordCompletionLogSource])
        End Function
        Public Shared Function [RecordType]() As String
            Return NameOf([RecordType])
        End Function
        Public Shared Function [RedirectedUrlConjunction]() As String
            Return NameOf([RedirectedUrlConjunction])
        End Function
        Public Shared Function [ReferenceColumnName]() As String
            Return NameOf([ReferenceColumnName])
        End Function
        Public Shared Function [Refreshing]() As String
            Return NameOf([Refreshing])
        End Function
        Public Shared Function [RefreshingSharePointColumnsAndMetadataColumns]() As String
            Return NameOf([RefreshingSharePointColumnsAndMetadataColumns])
        End Function
        Public Shared Function [RegionColumnName]() As String
            Return NameOf([RegionColumnName])
        End Function
        Public Shared Function [RejectChangesKey]() As String
            Return NameOf([RejectChangesKey])
        End Function
        Public Shared Function [ReloadListTaskName]() As String
            Return NameOf([ReloadListTaskName])
        End Function
        Public Shared Function [ReloadingDataStatus]() As String
            Return NameOf([ReloadingDataStatus])
        End Function
        Public Shared Function [RemoveColumnName]() As String
            Return NameOf([RemoveColumnName])
        End Function
        Public Shared Function [RemoveField]() As String
            Return NameOf([RemoveField])
        End Function
        Public Shared Function [ReportFileName]() As String
            Return NameOf([ReportFileName])
        End Function
        Public Shared Function [ReportLineFormat]() As String
            Return NameOf([ReportLineFormat])
        End Function
        Public Shared Function [ReportLogSource]() As String
            Return NameOf([ReportLogSource])
        End Function
        Public Shared Function [ReportMethodName]() As String
            Return NameOf([ReportMethodName])
        End Function
        Public Shared Function [ReportPageName]() As String
            Return NameOf([ReportPageName])
        End Function
        Public Shared Function [ReportPageTitle]() As String
            Return NameOf([ReportPageTitle])
        End Function
        Public Shared Function [ReportTableName]() As String
            Return NameOf([ReportTableName])
        End Function
        Public Shared Function [ReportsGroupName]() As String
            Return NameOf([ReportsGroupName])
        End Function
        Public Shared Function [RepositorySizeColumn]() As String
            Return NameOf([RepositorySizeColumn])
        End Function
        Public Shared Function [RepositorySummaryColumn]() As String
            Return NameOf([RepositorySummaryColumn])
        End Function
        Public Shared Function [RequiresCheckOutLabel]() As String
            Return NameOf([RequiresCheckOutLabel])
        End Function
        Public Shared Function [RequiresContentApprovalLabel]() As String
            Return NameOf([RequiresContentApprovalLabel])
        End Function
        Public Shared Function [ResolutionTip]() As String
            Return NameOf([ResolutionTip])
        End Function
        Public Shared Function [ResolutionTipBannerText]() As String
            Return NameOf([ResolutionTipBannerText])
        End Function
        Public Shared Function [ResolutionTipDescription]() As String
            Return NameOf([ResolutionTipDescription])
        End Function
        Public Shared Function [ResolutionTipLoadMessage]() As String
            Return NameOf([ResolutionTipLoadMessage])
        End Function
        Public Shared Function [ResourceNameColumn]() As String
            Return NameOf([ResourceNameColumn])
        End Function
        Public Shared Function [RestrictedTaskType]() As String
            Return NameOf([RestrictedTaskType])
        End Function
        Public Shared Function [ResultColumnDescription]() As String
            Return NameOf([ResultColumnDescription])
        End Function
        Public Shared Function [ResultCountPrefix]() As String
            Return NameOf([ResultCountPrefix])
        End Function
        Public Shared Function [ResultsPageDescription]() As String
            Return NameOf([ResultsPageDescription])
        End Function
        Public Shared Function [ReuseColumnKey]() As String
            Return NameOf([ReuseColumnKey])
        End Function
        Public Shared Function [RollBackButtonName]() As String
            Return NameOf([RollBackButtonName])
        End Function
        Public Shared Function [RowFilterPrefix]() As String
            Return NameOf([RowFilterPrefix])
        End Function
        Public Shared Function [RowFilterSuffix]() As String
            Return NameOf([RowFilterSuffix])
        End Function
        Public Shared Function [RowsPageTitle]() As String
            Return NameOf([RowsPageTitle])
        End Function
        Public Shared Function [SEARCH_SEPERATOR]() As String
            Return NameOf([SEARCH_SEPERATOR])
        End Function
        Public Shared Function [SETTINGS_Add]() As String
            Return NameOf([SETTINGS_Add])
        End Function
        Public Shared Function [SETTINGS_Add_Attribute_Button_Text]() As String
            Return NameOf([SETTINGS_Add_Attribute_Button_Text])
        End Function
        Public Shared Function [SETTINGS_Add_Button_Text]() As String
            Return NameOf([SETTINGS_Add_Button_Text])
        End Function
        Public Shared Function [SETTINGS_Add_Single_Permission]() As String
            Return NameOf([SETTINGS_Add_Single_Permission])
        End Function
        Public Shared Function [SETTINGS_Append_List_Column_Page_Text]() As String
            Return NameOf([SETTINGS_Append_List_Column_Page_Text])
        End Function
        Public Shared Function [SETTINGS_Approval_Process_Mapping_Add_Button_Text]() As String
            Return NameOf([SETTINGS_Approval_Process_Mapping_Add_Button_Text])
        End Function
        Public Shared Function [SETTINGS_Break]() As String
            Return NameOf([SETTINGS_Break])
        End Function
        Public Shared Function [SETTINGS_Break_Inheritance_Add_Unique_Permissions]() As String
            Return NameOf([SETTINGS_Break_Inheritance_Add_Unique_Permissions])
        End Function
        Public Shared Function [SETTINGS_Bulk_Attribute_Change]() As String
            Return NameOf([SETTINGS_Bulk_Attribute_Change])
        End Function
        Public Shared Function [SETTINGS_Business_Connectivity_Service]() As String
            Return NameOf([SETTINGS_Business_Connectivity_Service])
        End Function
        Public Shared Function [SETTINGS_Default_Node]() As String
            Return NameOf([SETTINGS_Default_Node])
        End Function
        Public Shared Function [SETTINGS_Domain]() As String
            Return NameOf([SETTINGS_Domain])
        End Function
        Public Shared Function [SETTINGS_Domain_Mapping]() As String
            Return NameOf([SETTINGS_Domain_Mapping])
        End Function
        Public Shared Function [SETTINGS_List_Mapping]() As String
            Return NameOf([SETTINGS_List_Mapping])
        End Function
        Public Shared Function [SETTINGS_List_Template]() As String
            Return NameOf([SETTINGS_List_Template])
        End Function
        Public Shared Function [SETTINGS_Mapping]() As String
            Return NameOf([SETTINGS_Mapping])
        End Function
        Public Shared Function [SETTINGS_Modify]() As String
            Return NameOf([SETTINGS_Modify])
        End Function
        Public Shared Function [SETTINGS_Modify_Single_Permissions_Level]() As String
            Return NameOf([SETTINGS_Modify_Single_Permissions_Level])
        End Function
        Public Shared Function [SETTINGS_Node_Created_Status]() As String
            Return NameOf([SETTINGS_Node_Created_Status])
        End Function
        Public Shared Function [SETTINGS_Permission]() As String
            Return NameOf([SETTINGS_Permission])
        End Function
        Public Shared Function [SETTINGS_Permissions]() As String
            Return NameOf([SETTINGS_Permissions])
        End Function
        Public Shared Function [SETTINGS_Remove]() As String
            Return NameOf([SETTINGS_Remove])
        End Function
        Public Shared Function [SETTINGS_Remove_Single_Permission]() As String
            Return NameOf([SETTINGS_Remove_Single_Permission])
        End Function
        Public Shared Function [SETTINGS_Select_Node]() As String
            Return NameOf([SETTINGS_Select_Node])
        End Function
        Public Shared Function [SETTINGS_System_Node]() As String
            Return NameOf([SETTINGS_System_Node])
        End Function
        Public Shared Function [SETTINGS_Tag_Replace_Text]() As String
            Return NameOf([SETTINGS_Tag_Replace_Text])
        End Function
        Public Shared Function [SETTINGS_User_Mapping]() As String
            Return NameOf([SETTINGS_User_Mapping])
        End Function
        Public Shared Function [SETTINGS_Users]() As String
            Return NameOf([SETTINGS_Users])
        End Function
        Public Shared Function [SOURCELIST_Template]() As String
            Return NameOf([SOURCELIST_Template])
        End Function
        Public Shared Function [STRING_COMMA]() As String
            Return NameOf([STRING_COMMA])
        End Function
        Public Shared Function [SaveChangesLogSource]() As String
            Return NameOf([SaveChangesLogSource])
        End Function
        Public Shared Function [SaveEntryLogContext]() As String
            Return NameOf([SaveEntryLogContext])
        End Function
        Public Shared Function [SaveEntryLogSource]() As String
            Return NameOf([SaveEntryLogSource])
        End Function
        Public Shared Function [SaveErrorMessage]() As String
            Return NameOf([SaveErrorMessage])
        End Function
        Public Shared Function [SaveFileErrorPrefix]() As String
            Return NameOf([SaveFileErrorPrefix])
        End Function
        Public Shared Function [SaveItemSettingsLogContext]() As String
            Return NameOf([SaveItemSettingsLogContext])
        End Function
        Public Shared Function [SaveMappingPromptEnd]() As String
            Return NameOf([SaveMappingPromptEnd])
        End Function
        Public Shared Function [SaveMappingPromptStart]() As String
            Return NameOf([SaveMappingPromptStart])
        End Function
        Public Shared Function [SaveMappingTitle]() As String
            Return NameOf([SaveMappingTitle])
        End Function
        Public Shared Function [SavedPasswordMask]() As String
            Return NameOf([SavedPasswordMask])
        End Function
        Public Shared Function [SavedPasswordTag]() As String
            Return NameOf([SavedPasswordTag])
        End Function
        Public Shared Function [SavingText]() As String
            Return NameOf([SavingText])
        End Function
        Public Shared Function [ScanModeColumn]() As String
            Return NameOf([ScanModeColumn])
        End Function
        Public Shared Function [SchedulePageBanner]() As String
            Return NameOf([SchedulePageBanner])
        End Function
        Public Shared Function [SchedulePageDescription]() As String
            Return NameOf([SchedulePageDescription])
        End Function
        Public Shared Function [SchedulePageTitle]() As String
            Return NameOf([SchedulePageTitle])
        End Function
        Public Shared Function [ScopeColumnName]() As String
            Return NameOf([ScopeColumnName])
        End Function
        Public Shared Function [ScopeIdQueryFormat]() As String
            Return NameOf([ScopeIdQueryFormat])
        End Function
        Public Shared Function [SearchError]() As String
            Return NameOf([SearchError])
        End Function
        Public Shared Function [SearchHintText]() As String
            Return NameOf([SearchHintText])
        End Function
        Public Shared Function [SearchQueryFormat]() As String
            Return NameOf([SearchQueryFormat])
        End Function
        Public Shared Function [SecondChoiceText]() As String
            Return NameOf([SecondChoiceText])
        End Function
        Public Shared Function [SecondColumnField]() As String
            Return NameOf([SecondColumnField])
        End Function
        Public Shared Function [SecondColumnName]() As String
            Return NameOf([SecondColumnName])
        End Function
        Public Shared Function [SecondExtraStatusKey]() As String
            Return NameOf([SecondExtraStatusKey])
        End Function
        Public Shared Function [SecondListTableName]() As String
            Return NameOf([SecondListTableName])
        End Function
        Public Shared Function [SecondNumberColumn]() As String
            Return NameOf([SecondNumberColumn])
        End Function
        Public Shared Function [SecondTotalQuery]() As String
            Return NameOf([SecondTotalQuery])
        End Function
        Public Shared Function [SecondTotalSuffix]() As String
            Return NameOf([SecondTotalSuffix])
        End Function
        Public Shared Function [SecureUrlPrefix]() As String
            Return NameOf([SecureUrlPrefix])
        End Function
        Public Shared Function [SelectAllActivityQuery]() As String
            Return NameOf([SelectAllActivityQuery])
        End Function
        Public Shared Function [SelectBothQuery]() As String
            Return NameOf([SelectBothQuery])
        End Function
        Public Shared Function [SelectCredentialError]() As String
            Return NameOf([SelectCredentialError])
        End Function
        Public Shared Function [SelectCredentialLogMessage]() As String
            Return NameOf([SelectCredentialLogMessage])
        End Function
        Public Shared Function [SelectEnd]() As String
            Return NameOf([SelectEnd])
        End Function
        Public Shared Function [SelectFirstOnlyQuery]() As String
            Return NameOf([SelectFirstOnlyQuery])
        End Function
        Public Shared Function [SelectNodeLogContext]() As String
            Return NameOf([SelectNodeLogContext])
        End Function
        Public Shared Function [SelectNoneQuery]() As String
            Return NameOf([SelectNoneQuery])
        End Function
        Public Shared Function [SelectSecondOnlyQuery]() As String
            Return NameOf([SelectSecondOnlyQuery])
        End Function
        Public Shared Function [SelectSqlPrefix]() As String
            Return NameOf([SelectSqlPrefix])
        End Function
        Public Shared Function [SelectSqlSuffix]() As String
            Return NameOf([SelectSqlSuffix])
        End Function
        Public Shared Function [SelectStart]() As String
            Return NameOf([SelectStart])
        End Function
        Public Shared Function [SelectedItemsSuffix]() As String
            Return NameOf([SelectedItemsSuffix])
        End Function
        Public Shared Function [SelectionCountFailedMessage]() As String
            Return NameOf([SelectionCountFailedMessage])
        End Function
        Public Shared Function [ServiceActiveLogText]() As String
            Return NameOf([ServiceActiveLogText])
        End Function
        Public Shared Function [ServiceAdapter]() As String
            Return NameOf([ServiceAdapter])
        End Function
        Public Shared Function [ServiceCheckLogMessage]() As String
            Return NameOf([ServiceCheckLogMessage])
        End Function
        Public Shared Function [ServiceLogSource]() As String
            Return NameOf([ServiceLogSource])
        End Function
        Public Shared Function [ServiceRefreshing]() As String
            Return NameOf([ServiceRefreshing])
        End Function
        Public Shared Function [SetValueButtonName]() As String
            Return NameOf([SetValueButtonName])
        End Function
        Public Shared Function [SetValueButtonText]() As String
            Return NameOf([SetValueButtonText])
        End Function
        Public Shared Function [SettingsFileName]() As String
            Return NameOf([SettingsFileName])
        End Function
        Public Shared Function [SettingsLogSource]() As String
            Return NameOf([SettingsLogSource])
        End Function
        Public Shared Function [SettingsPageBanner]() As String
            Return NameOf([SettingsPageBanner])
        End Function
        Public Shared Function [SettingsPageDescription]() As String
            Return NameOf([SettingsPageDescription])
        End Function
        Public Shared Function [SettingsPageTitle]() As String
            Return NameOf([SettingsPageTitle])
        End Function
        Public Shared Function [SharePointColumnType]() As String
            Return NameOf([SharePointColumnType])
        End Function
        Public Shared Function [SharePointOnlineTaskType]() As String
            Return NameOf([SharePointOnlineTaskType])
        End Function
        Public Shared Function [ShowWizardErrorText]() As String
            Return NameOf([ShowWizardErrorText])
        End Function
        Public Shared Function [Simulation]() As String
            Return NameOf([Simulation])
        End Function
        Public Shared Function [SiteColl_Sites_Err]() As String
            Return NameOf([SiteColl_Sites_Err])
        End Function
        Public Shared Function [SiteCollectError]() As String
            Return NameOf([SiteCollectError])
        End Function
        Public Shared Function [SiteErrorLogMessage]() As String
            Return NameOf([SiteErrorLogMessage])
        End Function
        Public Shared Function [SiteErrorLogSource]() As String
            Return NameOf([SiteErrorLogSource])
        End Function
        Public Shared Function [SiteLocation]() As String
            Return NameOf([SiteLocation])
        End Function
        Public Shared Function [SiteLogSource]() As String
            Return NameOf([SiteLogSource])
        End Function
        Public Shared Function [SiteNameKey]() As String
            Return NameOf([SiteNameKey])
        End Function
        Public Shared Function [SitePath]() As String
            Return NameOf([SitePath])
        End Function
        Public Shared Function [SiteQueryConjunction]() As String
            Return NameOf([SiteQueryConjunction])
        End Function
        Public Shared Function [SiteQueryFormat]() As String
            Return NameOf([SiteQueryFormat])
        End Function
        Public Shared Function [SiteQueryPrefix]() As String
            Return NameOf([SiteQueryPrefix])
        End Function
        Public Shared Function [SiteTitleQueryFormat]() As String
            Return NameOf([SiteTitleQueryFormat])
        End Function
        Public Shared Function [SiteUrlKey]() As String
            Return NameOf([SiteUrlKey])
        End Function
        Public Shared Function [SiteUrlRequiredMessage]() As String
            Return NameOf([SiteUrlRequiredMessage])
        End Function
        Public Shared Function [SizeColumnDescription]() As String
            Return NameOf([SizeColumnDescription])
        End Function
        Public Shared Function [SizeColumnName]() As String
            Return NameOf([SizeColumnName])
        End Function
        Public Shared Function [SizeFormat]() As String
            Return NameOf([SizeFormat])
        End Function
        Public Shared Function [SizeLabel_Name]() As String
            Return NameOf([SizeLabel_Name])
        End Function
        Public Shared Function [SizeLabel_Text]() As String
            Return NameOf([SizeLabel_Text])
        End Function
        Public Shared Function [SourceColumn]() As String
            Return NameOf([SourceColumn])
        End Function
        Public Shared Function [SourceColumnDescription]() As String
            Return NameOf([SourceColumnDescription])
        End Function
        Public Shared Function [SourceColumnKey]() As String
            Return NameOf([SourceColumnKey])
        End Function
        Public Shared Function [SourceColumnName]() As String
            Return NameOf([SourceColumnName])
        End Function
        Public Shared Function [SourceComboName]() As String
            Return NameOf([SourceComboName])
        End Function
        Public Shared Function [SourceExportPathColumnName]() As String
            Return NameOf([SourceExportPathColumnName])
        End Function
        Public Shared Function [SourceExportPathParameterName]() As String
            Return NameOf([SourceExportPathParameterName])
        End Function
        Public Shared Function [SourceField]() As String
            Return NameOf([SourceField])
        End Function
        Public Shared Function [SourceHeader]() As String
            Return NameOf([SourceHeader])
        End Function
        Public Shared Function [SourceHeading]() As String
            Return NameOf([SourceHeading])
        End Function
        Public Shared Function [SourceNameKey]() As String
            Return NameOf([SourceNameKey])
        End Function
        Public Shared Function [SourcePanelName]() As String
            Return NameOf([SourcePanelName])
        End Function
        Public Shared Function [SourcePath]() As String
            Return NameOf([SourcePath])
        End Function
        Public Shared Function [SourcePortAddress]() As String
            Return NameOf([SourcePortAddress])
        End Function
        Public Shared Function [SourceReference]() As String
            Return NameOf([SourceReference])
        End Function
        Public Shared Function [SourceRequiredMessage]() As String
            Return NameOf([SourceRequiredMessage])
        End Function
        Public Shared Function [SourceRuleSearchError]() As String
            Return NameOf([SourceRuleSearchError])
        End Function
        Public Shared Function [SourceSharePointType]() As String
            Return NameOf([SourceSharePointType])
        End Function
        Public Shared Function [SourceSite]() As String
            Return NameOf([SourceSite])
        End Function
        Public Shared Function [SourceSiteBannerText]() As String
            Return NameOf([SourceSiteBannerText])
        End Function
        Public Shared Function [SourceSiteDescription]() As String
            Return NameOf([SourceSiteDescription])
        End Function
        Public Shared Function [SourceSiteFooterText]() As String
            Return NameOf([SourceSiteFooterText])
        End Function
        Public Shared Function [SourceSiteKey]() As String
            Return NameOf([SourceSiteKey])
        End Function
        Public Shared Function [SourceSiteLoadMessage]() As String
            Return NameOf([SourceSiteLoadMessage])
        End Function
        Public Shared Function [SourceSiteUrlError]() As String
            Return NameOf([SourceSiteUrlError])
        End Function
        Public Shared Function [SourceStatisticsHeader]() As String
            Return NameOf([SourceStatisticsHeader])
        End Function
        Public Shared Function [SourceTemplateColumn]() As String
            Return NameOf([SourceTemplateColumn])
        End Function
        Public Shared Function [SourceTextBoxName]() As String
            Return NameOf([SourceTextBoxName])
        End Function
        Public Shared Function [SourceTotalObjects]() As String
            Return NameOf([SourceTotalObjects])
        End Function
        Public Shared Function [SourceType]() As String
            Return NameOf([SourceType])
        End Function
        Public Shared Function [SourceTypeComboName]() As String
            Return NameOf([SourceTypeComboName])
        End Function
        Public Shared Function [SourceTypeErrorMessage]() As String
            Return NameOf([SourceTypeErrorMessage])
        End Function
        Public Shared Function [SourceTypeLabelName]() As String
            Return NameOf([SourceTypeLabelName])
        End Function
        Public Shared Function [SourceTypeLabelText]() As String
            Return NameOf([SourceTypeLabelText])
        End Function
        Public Shared Function [SourceUrlColumnName]() As String
            Return NameOf([SourceUrlColumnName])
        End Function
        Public Shared Function [SourceUrlParameterName]() As String
            Return NameOf([SourceUrlParameterName])
        End Function
        Public Shared Function [SourceUserKey]() As String
            Return NameOf([SourceUserKey])
        End Function
        Public Shared Function [SourceValueLabelName]() As String
            Return NameOf([SourceValueLabelName])
        End Function
        Public Shared Function [SourceValueLabelText]() As String
            Return NameOf([SourceValueLabelText])
        End Function
        Public Shared Function [SourcesPageTitle]() As String
            Return NameOf([SourcesPageTitle])
        End Function
        Public Shared Function [SpecificValueRadioName]() As String
            Return NameOf([SpecificValueRadioName])
        End Function
        Public Shared Function [SpecificValueRadioText]() As String
            Return NameOf([SpecificValueRadioText])
        End Function
        Public Shared Function [SpecificValueRequiredMessage]() As String
            Return NameOf([SpecificValueRequiredMessage])
        End Function
        Public Shared Function [SpecificValueType]() As String
            Return NameOf([SpecificValueType])
        End Function
        Public Shared Function [StandardColumnMappingName]() As String
            Return NameOf([StandardColumnMappingName])
        End Function
        Public Shared Function [StartExecutionLogContext]() As String
            Return NameOf([StartExecutionLogContext])
        End Function
        Public Shared Function [StartingTitleSuffix]() As String
            Return NameOf([StartingTitleSuffix])
        End Function
        Public Shared Function [StateColumn]() As String
            Return NameOf([StateColumn])
        End Function
        Public Shared Function [StateParameter]() As String
            Return NameOf([StateParameter])
        End Function
        Public Shared Function [StatisticsErrorPrefix]() As String
            Return NameOf([StatisticsErrorPrefix])
        End Function
        Public Shared Function [StatusColumnName]() As String
            Return NameOf([StatusColumnName])
        End Function
        Public Shared Function [StatusField]() As String
            Return NameOf([StatusField])
        End Function
        Public Shared Function [StatusLabelName]() As String
            Return NameOf([StatusLabelName])
        End Function
        Public Shared Function [StatusLabelText]() As String
            Return NameOf([StatusLabelText])
        End Function
        Public Shared Function [StoragePath]() As String
            Return NameOf([StoragePath])
        End Function
        Public Shared Function [SubfolderColumnKey]() As String
            Return NameOf([SubfolderColumnKey])
        End Function
        Public Shared Function [SubsiteLogSourceKey]() As String
            Return NameOf([SubsiteLogSourceKey])
        End Function
        Public Shared Function [SuccessResultMessage]() As String
            Return NameOf([SuccessResultMessage])
        End Function
        Public Shared Function [SuffixWithLabel]() As String
            Return NameOf([SuffixWithLabel])
        End Function
        Public Shared Function [Summary]() As String
            Return NameOf([Summary])
        End Function
        Public Shared Function [SummaryBannerText]() As String
            Return NameOf([SummaryBannerText])
        End Function
        Public Shared Function [SummaryHeading]() As String
            Return NameOf([SummaryHeading])
        End Function
        Public Shared Function [SummaryLoadMessage]() As String
            Return NameOf([SummaryLoadMessage])
        End Function
        Public Shared Function [SummaryLogContext]() As String
            Return NameOf([SummaryLogContext])
        End Function
        Public Shared Function [SummaryPageBanner]() As String
            Return NameOf([SummaryPageBanner])
        End Function
        Public Shared Function [SummaryPageName]() As String
            Return NameOf([SummaryPageName])
        End Function
        Public Shared Function [SummaryPageTitle]() As String
            Return NameOf([SummaryPageTitle])
        End Function
        Public Shared Function [SureWantToDeleteMapping1]() As String
            Return NameOf([SureWantToDeleteMapping1])
        End Function
        Public Shared Function [SureWantToDeleteMapping2]() As String
            Return NameOf([SureWantToDeleteMapping2])
        End Function
        Public Shared Function [SystemCreatedDate]() As String
            Return NameOf([SystemCreatedDate])
        End Function
        Public Shared Function [SystemModifiedDate]() As String
            Return NameOf([SystemModifiedDate])
        End Function
        Public Shared Function [TAXONOMY_COLUMN_TYPE]() As String
            Return NameOf([TAXONOMY_COLUMN_TYPE])
        End Function
        Public Shared Function [TabColumn]() As String
            Return NameOf([TabColumn])
        End Function
        Public Shared Function [TableQueryStart]() As String
            Return NameOf([TableQueryStart])
        End Function
        Public Shared Function [TagColumnName]() As String
            Return NameOf([TagColumnName])
        End Function
        Public Shared Function [TagField]() As String
            Return NameOf([TagField])
        End Function
        Public Shared Function [TagHeader]() As String
            Return NameOf([TagHeader])
        End Function
        Public Shared Function [TargetColumn]() As String
            Return NameOf([TargetColumn])
        End Function
        Public Shared Function [TargetColumnDescription]() As String
            Return NameOf([TargetColumnDescription])
        End Function
        Public Shared Function [TargetColumnName]() As String
            Return NameOf([TargetColumnName])
        End Function
        Public Shared Function [TargetList_Template]() As String
            Return NameOf([TargetList_Template])
        End Function
        Public Shared Function [TargetNameKey]() As String
            Return NameOf([TargetNameKey])
        End Function
        Public Shared Function [TargetPath]() As String
            Return NameOf([TargetPath])
        End Function
        Public Shared Function [TargetPathBefore]() As String
            Return NameOf([TargetPathBefore])
        End Function
        Public Shared Function [TargetPathBeforeHeader]() As String
            Return NameOf([TargetPathBeforeHeader])
        End Function
        Public Shared Function [TargetPathHeader]() As String
            Return NameOf([TargetPathHeader])
        End Function
        Public Shared Function [TargetRequiredMessage]() As String
            Return NameOf([TargetRequiredMessage])
        End Function
        Public Shared Function [TargetSiteException]() As String
            Return NameOf([TargetSiteException])
        End Function
        Public Shared Function [TargetSiteResolving]() As String
            Return NameOf([TargetSiteResolving])
        End Function
        Public Shared Function [TargetSiteTitle]() As String
            Return NameOf([TargetSiteTitle])
        End Function
        Public Shared Function [TargetSiteUrlError]() As String
            Return NameOf([TargetSiteUrlError])
        End Function
        Public Shared Function [TargetTemplateColumn]() As String
            Return NameOf([TargetTemplateColumn])
        End Function
        Public Shared Function [TargetUrlColumnName]() As String
            Return NameOf([TargetUrlColumnName])
        End Function
        Public Shared Function [TargetUrlParameterName]() As String
            Return NameOf([TargetUrlParameterName])
        End Function
        Public Shared Function [TargetUserKey]() As String
            Return NameOf([TargetUserKey])
        End Function
        Public Shared Function [TargetsPageBanner]() As String
            Return NameOf([TargetsPageBanner])
        End Function
        Public Shared Function [TargetsPageTitle]() As String
            Return NameOf([TargetsPageTitle])
        End Function
        Public Shared Function [TaskSummaryDescription]() As String
            Return NameOf([TaskSummaryDescription])
        End Function
        Public Shared Function [TasksPageBanner]() As String
            Return NameOf([TasksPageBanner])
        End Function
        Public Shared Function [TasksPageDescription]() As String
            Return NameOf([TasksPageDescription])
        End Function
        Public Shared Function [TasksPageFooter]() As String
            Return NameOf([TasksPageFooter])
        End Function
        Public Shared Function [TasksPageTitle]() As String
            Return NameOf([TasksPageTitle])
        End Function
        Public Shared Function [TemplateColumnKey]() As String
            Return NameOf([TemplateColumnKey])
        End Function
        Public Shared Function [TemplateDirectoryGroupName]() As String
            Return NameOf([TemplateDirectoryGroupName])
        End Function
        Public Shared Function [TemplateNameColumn]() As String
            Return NameOf([TemplateNameColumn])
        End Function
        Public Shared Function [TemplateValueColumn]() As String
            Return NameOf([TemplateValueColumn])
        End Function
        Public Shared Function [TextBoxErrorMessage]() As String
            Return NameOf([TextBoxErrorMessage])
        End Function
        Public Shared Function [ThirdChoiceText]() As String
            Return NameOf([ThirdChoiceText])
        End Function
        Public Shared Function [ThirdColumnField]() As String
            Return NameOf([ThirdColumnField])
        End Function
        Public Shared Function [ThirdColumnName]() As String
            Return NameOf([ThirdColumnName])
        End Function
        Public Shared Function [ThirdListTableName]() As String
            Return NameOf([ThirdListTableName])
        End Function
        Public Shared Function [TitleCellKey]() As String
            Return NameOf([TitleCellKey])
        End Function
        Public Shared Function [TitleColumnName]() As String
            Return NameOf([TitleColumnName])
        End Function
        Public Shared Function [TitleField]() As String
            Return NameOf([TitleField])
        End Function
        Public Shared Function [TitleSeparator]() As String
            Return NameOf([TitleSeparator])
        End Function
        Public Shared Function [TitleSuffix]() As String
            Return NameOf([TitleSuffix])
        End Function
        Public Shared Function [TopPanelName]() As String
            Return NameOf([TopPanelName])
        End Function
        Public Shared Function [TopPanel_Name]() As String
            Return NameOf([TopPanel_Name])
        End Function
        Public Shared Function [TotalErrorsLabel]() As String
            Return NameOf([TotalErrorsLabel])
        End Function
        Public Shared Function [TotalFileVersionsLabel]() As String
            Return NameOf([TotalFileVersionsLabel])
        End Function
        Public Shared Function [TotalFilesLabel]() As String
            Return NameOf([TotalFilesLabel])
        End Function
        Public Shared Function [TotalFoldersLabel]() As String
            Return NameOf([TotalFoldersLabel])
        End Function
        Public Shared Function [TotalItemsSuffix]() As String
            Return NameOf([TotalItemsSuffix])
        End Function
        Public Shared Function [TotalSizeLabel]() As String
            Return NameOf([TotalSizeLabel])
        End Function
        Public Shared Function [TotalTablePrefix]() As String
            Return NameOf([TotalTablePrefix])
        End Function
        Public Shared Function [TotalTableQueryEnd]() As String
            Return NameOf([TotalTableQueryEnd])
        End Function
        Public Shared Function [TotalViewsLabel]() As String
            Return NameOf([TotalViewsLabel])
        End Function
        Public Shared Function [TreeUpdateFailedMessage]() As String
            Return NameOf([TreeUpdateFailedMessage])
        End Function
        Public Shared Function [TryCatchAddDataToReportFile]() As String
            Return NameOf([TryCatchAddDataToReportFile])
        End Function
        Public Shared Function [TypeCloseBracket]() As String
            Return NameOf([TypeCloseBracket])
        End Function
        Public Shared Function [TypeCloseSeparator]() As String
            Return NameOf([TypeCloseSeparator])
        End Function
        Public Shared Function [TypeColumn]() As String
            Return NameOf([TypeColumn])
        End Function
        Public Shared Function [TypeColumnName]() As String
            Return NameOf([TypeColumnName])
        End Function
        Public Shared Function [TypeField]() As String
            Return NameOf([TypeField])
        End Function
        Public Shared Function [TypeOpenBracket]() As String
            Return NameOf([TypeOpenBracket])
        End Function
        Public Shared Function [TypeOpenSeparator]() As String
            Return NameOf([TypeOpenSeparator])
        End Function
        Public Shared Function [USR_MSG_USERNAME_EMPTY]() As String
            Return NameOf([USR_MSG_USERNAME_EMPTY])
        End Function
        Public Shared Function [USR_PERM_PARSE_LST]() As String
            Return NameOf([USR_PERM_PARSE_LST])
        End Function
        Public Shared Function [UiLogSource]() As String
            Return NameOf([UiLogSource])
        End Function
        Public Shared Function [UndoingChangesText]() As String
            Return NameOf([UndoingChangesText])
        End Function
        Public Shared Function [UniqueSummaryTitle]() As String
            Return NameOf([UniqueSummaryTitle])
        End Function
        Public Shared Function [UnsupportedVersionMessage]() As String
            Return NameOf([UnsupportedVersionMessage])
        End Function
        Public Shared Function [UpdatePagingControlsError]() As String
            Return NameOf([UpdatePagingControlsError])
        End Function
        Public Shared Function [UpdatingMetadataError]() As String
            Return NameOf([UpdatingMetadataError])
        End Function
        Public Shared Function [UpdatingStatusText]() As String
            Return NameOf([UpdatingStatusText])
        End Function
        Public Shared Function [UrlColumnName]() As String
            Return NameOf([UrlColumnName])
        End Function
        Public Shared Function [UrlField]() As String
            Return NameOf([UrlField])
        End Function
        Public Shared Function [UrlSchemePrefix]() As String
            Return NameOf([UrlSchemePrefix])
        End Function
        Public Shared Function [UseSharePointDefaultText]() As String
            Return NameOf([UseSharePointDefaultText])
        End Function
        Public Shared Function [UserAccessColumnKey]() As String
            Return NameOf([UserAccessColumnKey])
        End Function
        Public Shared Function [UserColumnDescription]() As String
            Return NameOf([UserColumnDescription])
        End Function
        Public Shared Function [UserItemTag]() As String
            Return NameOf([UserItemTag])
        End Function
        Public Shared Function [UserMailColumn]() As String
            Return NameOf([UserMailColumn])
        End Function
        Public Shared Function [UserMailParameter]() As String
            Return NameOf([UserMailParameter])
        End Function
        Public Shared Function [UserMappingTitle]() As String
            Return NameOf([UserMappingTitle])
        End Function
        Public Shared Function [UserName]() As String
            Return NameOf([UserName])
        End Function
        Public Shared Function [UserNameColumn]() As String
            Return NameOf([UserNameColumn])
        End Function
        Public Shared Function [UserNameInvalidChar]() As String
            Return NameOf([UserNameInvalidChar])
        End Function
        Public Shared Function [UserNameParameter]() As String
            Return NameOf([UserNameParameter])
        End Function
        Public Shared Function [UserNameRequiredMessage]() As String
            Return NameOf([UserNameRequiredMessage])
        End Function
        Public Shared Function [UserNotAppliedText]() As String
            Return NameOf([UserNotAppliedText])
        End Function
        Public Shared Function [UserPermMappingTitle]() As String
            Return NameOf([UserPermMappingTitle])
        End Function
        Public Shared Function [UserTable]() As String
            Return NameOf([UserTable])
        End Function
        Public Shared Function [UserTablePrefix]() As String
            Return NameOf([UserTablePrefix])
        End Function
        Public Shared Function [UserTableQueryEnd]() As String
            Return NameOf([UserTableQueryEnd])
        End Function
        Public Shared Function [UserTypeKey]() As String
            Return NameOf([UserTypeKey])
        End Function
        Public Shared Function [UserValueKey]() As String
            Return NameOf([UserValueKey])
        End Function
        Public Shared Function [VALUE_Value]() As String
            Return NameOf([VALUE_Value])
        End Function
        Public Shared Function [ValidateErrorLogMessage]() As String
            Return NameOf([ValidateErrorLogMessage])
        End Function
        Public Shared Function [ValidatePageNumberError]() As String
            Return NameOf([ValidatePageNumberError])
        End Function
        Public Shared Function [ValidationCaption]() As String
            Return NameOf([ValidationCaption])
        End Function
        Public Shared Function [ValidationErrorMessage]() As String
            Return NameOf([ValidationErrorMessage])
        End Function
        Public Shared Function [Value]() As String
            Return NameOf([Value])
        End Function
        Public Shared Function [ValueMacroCaption]() As String
            Return NameOf([ValueMacroCaption])
        End Function
        Public Shared Function [ValueMacroExpression]() As String
            Return NameOf([ValueMacroExpression])
        End Function
        Public Shared Function [ValueMacroTitle]() As String
            Return NameOf([ValueMacroTitle])
        End Function
        Public Shared Function [VersionColumnName]() As String
            Return NameOf([VersionColumnName])
        End Function
        Public Shared Function [VersionHeader]() As String
            Return NameOf([VersionHeader])
        End Function
        Public Shared Function [VersioningLabel]() As String
            Return NameOf([VersioningLabel])
        End Function
        Public Shared Function [ViewColumnDescription]() As String
            Return NameOf([ViewColumnDescription])
        End Function
        Public Shared Function [ViewsCreatedLabel]() As String
            Return NameOf([ViewsCreatedLabel])
        End Function
        Public Shared Function [ViewsIgnoredLabel]() As String
            Return NameOf([ViewsIgnoredLabel])
        End Function
        Public Shared Function [ViewsLabel]() As String
            Return NameOf([ViewsLabel])
        End Function
        Public Shared Function [ViewsOverwrittenLabel]() As String
            Return NameOf([ViewsOverwrittenLabel])
        End Function
        Public Shared Function [WarningCaption]() As String
            Return NameOf([WarningCaption])
        End Function
        Public Shared Function [WarningResultMessage]() As String
            Return NameOf([WarningResultMessage])
        End Function
        Public Shared Function [WindowMemberName]() As String
            Return NameOf([WindowMemberName])
        End Function
        Public Shared Function [WizardLogSource]() As String
            Return NameOf([WizardLogSource])
        End Function
        Public Shared Function [WritingProcessText]() As String
            Return NameOf([WritingProcessText])
        End Function
        Public Shared Function [XPLICA_HELP_FILENAME]() As String
            Return NameOf([XPLICA_HELP_FILENAME])
        End Function
        Public Shared Function [XPlicaLogName]() As String
            Return NameOf([XPlicaLogName])
        End Function
        Public Shared Function [dcm]() As String
            Return NameOf([dcm])
        End Function
        Public Shared Function [dcn]() As String
            Return NameOf([dcn])
        End Function
        Public Shared Function [dcs]() As String
            Return NameOf([dcs])
        End Function
        Public Shared Function [dcx]() As String
            Return NameOf([dcx])
        End Function
        Public Shared Function [dcz]() As String
            Return NameOf([dcz])
        End Function
        Public Shared Function [ddh]() As String
            Return NameOf([ddh])
        End Function
        Public Shared Function [ddj]() As String
            Return NameOf([ddj])
        End Function
        Public Shared Function [ddz]() As String
            Return NameOf([ddz])
        End Function
        Public Shared Function [deu]() As String
            Return NameOf([deu])
        End Function
        Public Shared Function [dih]() As String
            Return NameOf([dih])
        End Function
        Public Shared Function [dij]() As String
            Return NameOf([dij])
        End Function
        Public Shared Function [dik]() As String
            Return NameOf([dik])
        End Function
        Public Shared Function [dil]() As String
            Return NameOf([dil])
        End Function
        Public Shared Function [djb]() As String
            Return NameOf([djb])
        End Function
        Public Shared Function [djr]() As String
            Return NameOf([djr])
        End Function
        Public Shared Function [djs]() As String
            Return NameOf([djs])
        End Function
        Public Shared Function [djx]() As String
            Return NameOf([djx])
        End Function
        Public Shared Function [djy]() As String
            Return NameOf([djy])
        End Function
        Public Shared Function [dkb]() As String
            Return NameOf([dkb])
        End Function
        Public Shared Function [dkf]() As String
            Return NameOf([dkf])
        End Function
        Public Shared Function [dlr]() As String
            Return NameOf([dlr])
        End Function
        Public Shared Function [dmj]() As String
            Return NameOf([dmj])
        End Function
        Public Shared Function [dmk]() As String
            Return NameOf([dmk])
        End Function
        Public Shared Function [dmm]() As String
            Return NameOf([dmm])
        End Function
        Public Shared Function [dmo]() As String
            Return NameOf([dmo])
        End Function
        Public Shared Function [dmq]() As String
            Return NameOf([dmq])
        End Function
        Public Shared Function [dny]() As String
            Return NameOf([dny])
        End Function
        Public Shared Function [doa]() As String
            Return NameOf([doa])
        End Function
        Public Shared Function [dob]() As String
            Return NameOf([dob])
        End Function
        Public Shared Function [doc]() As String
            Return NameOf([doc])
        End Function
        Public Shared Function [dpu]() As String
            Return NameOf([dpu])
        End Function
        Public Shared Function [dqg]() As String
            Return NameOf([dqg])
        End Function
        Public Shared Function [dqh]() As String
            Return NameOf([dqh])
        End Function
        Public Shared Function [dql]() As String
            Return NameOf([dql])
        End Function
        Public Shared Function [dqx]() As String
            Return NameOf([dqx])
        End Function
        Public Shared Function [drb]() As String
            Return NameOf([drb])
        End Function
        Public Shared Function [drs]() As String
            Return NameOf([drs])
        End Function
        Public Shared Function [drt]() As String
            Return NameOf([drt])
        End Function
        Public Shared Function [dsm]() As String
            Return NameOf([dsm])
        End Function
        Public Shared Function [dsr]() As String
            Return NameOf([dsr])
        End Function
        Public Shared Function [dtf]() As String
            Return NameOf([dtf])
        End Function
        Public Shared Function [dts]() As String
            Return NameOf([dts])
        End Function
        Public Shared Function [dtu]() As String
            Return NameOf([dtu])
        End Function
        Public Shared Function [duv]() As String
            Return NameOf([duv])
        End Function
        Public Shared Function [duw]() As String
            Return NameOf([duw])
        End Function
        Public Shared Function [duy]() As String
            Return NameOf([duy])
        End Function
        Public Shared Function [dxh]() As String
            Return NameOf([dxh])
        End Function
        Public Shared Function [dyo]() As String
            Return NameOf([dyo])
        End Function
        Public Shared Function [dyq]() As String
            Return NameOf([dyq])
        End Function
        Public Shared Function [dzl]() As String
            Return NameOf([dzl])
        End Function
        Public Shared Function [dzv]() As String
            Return NameOf([dzv])
        End Function
        Public Shared Function [eak]() As String
            Return NameOf([eak])
        End Function
        Public Shared Function [eaz]() As String
            Return NameOf([eaz])
        End Function
        Public Shared Function [ecg]() As String
            Return NameOf([ecg])
        End Function
        Public Shared Function [eec]() As String
            Return NameOf([eec])
        End Function
        Public Shared Function [eeg]() As String
            Return NameOf([eeg])
        End Function
        Public Shared Function [eev]() As String
            Return NameOf([eev])
        End Function
        Public Shared Function [egq]() As String
            Return NameOf([egq])
        End Function
        Public Shared Function [egt]() As String
            Return NameOf([egt])
        End Function
        Public Shared Function [egv]() As String
            Return NameOf([egv])
        End Function
        Public Shared Function [egw]() As String
            Return NameOf([egw])
        End Function
        Public Shared Function [eha]() As String
            Return NameOf([eha])
        End Function
        Public Shared Function [ehc]() As String
            Return NameOf([ehc])
        End Function
        Public Shared Function [ehe]() As String
            Return NameOf([ehe])
        End Function
        Public Shared Function [ehh]() As String
            Return NameOf([ehh])
        End Function
        Public Shared Function [ehk]() As String
            Return NameOf([ehk])
        End Function
        Public Shared Function [ehn]() As String
            Return NameOf([ehn])
        End Function
        Public Shared Function [ehp]() As String
            Return NameOf([ehp])
        End Function
        Public Shared Function [ehv]() As String
            Return NameOf([ehv])
        End Function
        Public Shared Function [ehz]() As String
            Return NameOf([ehz])
        End Function
        Public Shared Function [eia]() As String
            Return NameOf([eia])
        End Function
        Public Shared Function [eil]() As String
            Return NameOf([eil])
        End Function
        Public Shared Function [eio]() As String
            Return NameOf([eio])
        End Function
        Public Shared Function [ejd]() As String
            Return NameOf([ejd])
        End Function
        Public Shared Function [ejl]() As String
            Return NameOf([ejl])
        End Function
        Public Shared Function [ejq]() As String
            Return NameOf([ejq])
        End Function
        Public Shared Function [ekc]() As String
            Return NameOf([ekc])
        End Function
        Public Shared Function [ekd]() As String
            Return NameOf([ekd])
        End Function
        Public Shared Function [eke]() As String
            Return NameOf([eke])
        End Function
        Public Shared Function [ekf]() As String
            Return NameOf([ekf])
        End Function
        Public Shared Function [elc]() As String
            Return NameOf([elc])
        End Function
        Public Shared Function [elg]() As String
            Return NameOf([elg])
        End Function
        Public Shared Function [elh]() As String
            Return NameOf([elh])
        End Function
        Public Shared Function [elu]() As String
            Return NameOf([elu])
        End Function
        Public Shared Function [emj]() As String
            Return NameOf([emj])
        End Function
        Public Shared Function [emz]() As String
            Return NameOf([emz])
        End Function
        Public Shared Function [eng]() As String
            Return NameOf([eng])
        End Function
        Public Shared Function [enh]() As String
            Return NameOf([enh])
        End Function
        Public Shared Function [enn]() As String
            Return NameOf([enn])
        End Function
        Public Shared Function [eno]() As String
            Return NameOf([eno])
        End Function
        Public Shared Function [eof]() As String
            Return NameOf([eof])
        End Function
        Public Shared Function [eoh]() As String
            Return NameOf([eoh])
        End Function
        Public Shared Function [eoi]() As String
            Return NameOf([eoi])
        End Function
        Public Shared Function [eok]() As String
            Return NameOf([eok])
        End Function
        Public Shared Function [epn]() As String
            Return NameOf([epn])
        End Function
        Public Shared Function [epo]() As String
            Return NameOf([epo])
        End Function
        Public Shared Function [epp]() As String
            Return NameOf([epp])
        End Function
        Public Shared Function [epq]() As String
            Return NameOf([epq])
        End Function
        Public Shared Function [epr]() As String
            Return NameOf([epr])
        End Function
        Public Shared Function [eps]() As String
            Return NameOf([eps])
        End Function
        Public Shared Function [ept]() As String
            Return NameOf([ept])
        End Function
        Public Shared Function [epu]() As String
            Return NameOf([epu])
        End Function
        Public Shared Function [epv]() As String
            Return NameOf([epv])
        End Function
        Public Shared Function [epw]() As String
            Return NameOf([epw])
        End Function
        Public Shared Function [epx]() As String
            Return NameOf([epx])
        End Function
        Public Shared Function [epy]() As String
            Return NameOf([epy])
        End Function
        Public Shared Function [epz]() As String
            Return NameOf([epz])
        End Function
        Public Shared Function [eqa]() As String
            Return NameOf([eqa])
        End Function
        Public Shared Function [eqb]() As String
            Return NameOf([eqb])
        End Function
        Public Shared Function [eqc]() As String
            Return NameOf([eqc])
        End Function
        Public Shared Function [eqd]() As String
            Return NameOf([eqd])
        End Function
        Public Shared Function [eqe]() As String
            Return NameOf([eqe])
        End Function
        Public Shared Function [eqf]() As String
            Return NameOf([eqf])
        End Function
        Public Shared Function [eqg]() As String
            Return NameOf([eqg])
        End Function
        Public Shared Function [eqh]() As String
            Return NameOf([eqh])
        End Function
        Public Shared Function [eqi]() As String
            Return NameOf([eqi])
        End Function
        Public Shared Function [eqj]() As String
            Return NameOf([eqj])
        End Function
        Public Shared Function [eqk]() As String
            Return NameOf([eqk])
        End Function
        Public Shared Function [eql]() As String
            Return NameOf([eql])
        End Function
        Public Shared Function [eqm]() As String
            Return NameOf([eqm])
        End Function
        Public Shared Function [eqn]() As String
            Return NameOf([eqn])
        End Function
        Public Shared Function [eqo]() As String
            Return NameOf([eqo])
        End Function
        Public Shared Function [eqp]() As String
            Return NameOf([eqp])
        End Function
        Public Shared Function [eqq]() As String
            Return NameOf([eqq])
        End Function
        Public Shared Function [eqr]() As String
            Return NameOf([eqr])
        End Function
        Public Shared Function [eqs]() As String
            Return NameOf([eqs])
        End Function
        Public Shared Function [eqt]() As String
            Return NameOf([eqt])
        End Function
        Public Shared Function [equ]() As String
            Return NameOf([equ])
        End Function
        Public Shared Function [eqv]() As String
            Return NameOf([eqv])
        End Function
        Public Shared Function [eqw]() As String
            Return NameOf([eqw])
        End Function
        Public Shared Function [eqx]() As String
            Return NameOf([eqx])
        End Function
        Public Shared Function [eqy]() As String
            Return NameOf([eqy])
        End Function
        Public Shared Function [eqz]() As String
            Return NameOf([eqz])
        End Function
        Public Shared Function [era]() As String
            Return NameOf([era])
        End Function
        Public Shared Function [erb]() As String
            Return NameOf([erb])
        End Function
        Public Shared Function [erc]() As String
            Return NameOf([erc])
        End Function
        Public Shared Function [erd]() As String
            Return NameOf([erd])
        End Function
        Public Shared Function [ere]() As String
            Return NameOf([ere])
        End Function
        Public Shared Function [erf]() As String
            Return NameOf([erf])
        End Function
        Public Shared Function [erg]() As String
            Return NameOf([erg])
        End Function
        Public Shared Function [erh]() As String
            Return NameOf([erh])
        End Function
        Public Shared Function [eri]() As String
            Return NameOf([eri])
        End Function
        Public Shared Function [erj]() As String
            Return NameOf([erj])
        End Function
        Public Shared Function [erk]() As String
            Return NameOf([erk])
        End Function
        Public Shared Function [erl]() As String
            Return NameOf([erl])
        End Function
        Public Shared Function [erm]() As String
            Return NameOf([erm])
        End Function
        Public Shared Function [ern]() As String
            Return NameOf([ern])
        End Function
        Public Shared Function [ero]() As String
            Return NameOf([ero])
        End Function
        Public Shared Function [erp]() As String
            Return NameOf([erp])
        End Function
        Public Shared Function [erq]() As String
            Return NameOf([erq])
        End Function
        Public Shared Function [err]() As String
            Return NameOf([err])
        End Function
        Public Shared Function [ers]() As String
            Return NameOf([ers])
        End Function
        Public Shared Function [ert]() As String
            Return NameOf([ert])
        End Function
        Public Shared Function [eru]() As String
            Return NameOf([eru])
        End Function
        Public Shared Function [erv]() As String
            Return NameOf([erv])
        End Function
        Public Shared Function [erw]() As String
            Return NameOf([erw])
        End Function
        Public Shared Function [erx]() As String
            Return NameOf([erx])
        End Function
        Public Shared Function [ery]() As String
            Return NameOf([ery])
        End Function
        Public Shared Function [erz]() As String
            Return NameOf([erz])
        End Function
        Public Shared Function [esa]() As String
            Return NameOf([esa])
        End Function
        Public Shared Function [esb]() As String
            Return NameOf([esb])
        End Function
        Public Shared Function [esc]() As String
            Return NameOf([esc])
        End Function
        Public Shared Function [esd]() As String
            Return NameOf([esd])
        End Function
        Public Shared Function [ese]() As String
            Return NameOf([ese])
        End Function
        Public Shared Function [esf]() As String
            Return NameOf([esf])
        End Function
        Public Shared Function [esg]() As String
            Return NameOf([esg])
        End Function
        Public Shared Function [esh]() As String
            Return NameOf([esh])
        End Function
        Public Shared Function [esi]() As String
            Return NameOf([esi])
        End Function
        Public Shared Function [esj]() As String
            Return NameOf([esj])
        End Function
        Public Shared Function [esk]() As String
            Return NameOf([esk])
        End Function
        Public Shared Function [esl]() As String
            Return NameOf([esl])
        End Function
        Public Shared Function [esm]() As String
            Return NameOf([esm])
        End Function
        Public Shared Function [esn]() As String
            Return NameOf([esn])
        End Function
        Public Shared Function [eso]() As String
            Return NameOf([eso])
        End Function
        Public Shared Function [esp]() As String
            Return NameOf([esp])
        End Function
        Public Shared Function [esq]() As String
            Return NameOf([esq])
        End Function
        Public Shared Function [esr]() As String
            Return NameOf([esr])
        End Function
        Public Shared Function [ess]() As String
            Return NameOf([ess])
        End Function
        Public Shared Function [est]() As String
            Return NameOf([est])
        End Function
        Public Shared Function [esu]() As String
            Return NameOf([esu])
        End Function
        Public Shared Function [esv]() As String
            Return NameOf([esv])
        End Function
        Public Shared Function [esw]() As String
            Return NameOf([esw])
        End Function
        Public Shared Function [esx]() As String
            Return NameOf([esx])
        End Function
        Public Shared Function [esy]() As String
            Return NameOf([esy])
        End Function
        Public Shared Function [esz]() As String
            Return NameOf([esz])
        End Function
        Public Shared Function [eta]() As String
            Return NameOf([eta])
        End Function
        Public Shared Function [etb]() As String
            Return NameOf([etb])
        End Function
        Public Shared Function [etc]() As String
            Return NameOf([etc])
        End Function
        Public Shared Function [etd]() As String
            Return NameOf([etd])
        End Function
        Public Shared Function [ete]() As String
            Return NameOf([ete])
        End Function
        Public Shared Function [etf]() As String
            Return NameOf([etf])
        End Function
        Public Shared Function [etg]() As String
            Return NameOf([etg])
        End Function
        Public Shared Function [eth]() As String
            Return NameOf([eth])
        End Function
        Public Shared Function [eti]() As String
            Return NameOf([eti])
        End Function
        Public Shared Function [etj]() As String
            Return NameOf([etj])
        End Function
        Public Shared Function [etk]() As String
            Return NameOf([etk])
        End Function
        Public Shared Function [etl]() As String
            Return NameOf([etl])
        End Function
        Public Shared Function [etm]() As String
            Return NameOf([etm])
        End Function
        Public Shared Function [etn]() As String
            Return NameOf([etn])
        End Function
        Public Shared Function [eto]() As String
            Return NameOf([eto])
        End Function
        Public Shared Function [etp]() As String
            Return NameOf([etp])
        End Function
        Public Shared Function [etq]() As String
            Return NameOf([etq])
        End Function
        Public Shared Function [etr]() As String
            Return NameOf([etr])
        End Function
        Public Shared Function [ets]() As String
            Return NameOf([ets])
        End Function
        Public Shared Function [ett]() As String
            Return NameOf([ett])
        End Function
        Public Shared Function [etu]() As String
            Return NameOf([etu])
        End Function
        Public Shared Function [etv]() As String
            Return NameOf([etv])
        End Function
        Public Shared Function [etw]() As String
            Return NameOf([etw])
        End Function
        Public Shared Function [etx]() As String
            Return NameOf([etx])
        End Function
        Public Shared Function [ety]() As String
            Return NameOf([ety])
        End Function
        Public Shared Function [etz]() As String
            Return NameOf([etz])
        End Function
        Public Shared Function [eua]() As String
            Return NameOf([eua])
        End Function
        Public Shared Function [eub]() As String
            Return NameOf([eub])
        End Function
        Public Shared Function [euc]() As String
            Return NameOf([euc])
        End Function
        Public Shared Function [eud]() As String
            Return NameOf([eud])
        End Function
        Public Shared Function [eue]() As String
            Return NameOf([eue])
        End Function
        Public Shared Function [euf]() As String
            Return NameOf([euf])
        End Function
        Public Shared Function [eug]() As String
            Return NameOf([eug])
        End Function
        Public Shared Function [euh]() As String
            Return NameOf([euh])
        End Function
        Public Shared Function [eui]() As String
            Return NameOf([eui])
        End Function
        Public Shared Function [euj]() As String
            Return NameOf([euj])
        End Function
        Public Shared Function [euk]() As String
            Return NameOf([euk])
        End Function
        Public Shared Function [eul]() As String
            Return NameOf([eul])
        End Function
        Public Shared Function [eum]() As String
            Return NameOf([eum])
        End Function
        Public Shared Function [eun]() As String
            Return NameOf([eun])
        End Function
        Public Shared Function [euo]() As String
            Return NameOf([euo])
        End Function
        Public Shared Function [eup]() As String
            Return NameOf([eup])
        End Function
        Public Shared Function [euq]() As String
            Return NameOf([euq])
        End Function
        Public Shared Function [eur]() As String
            Return NameOf([eur])
        End Function
        Public Shared Function [eus]() As String
            Return NameOf([eus])
        End Function
        Public Shared Function [eut]() As String
            Return NameOf([eut])
        End Function
        Public Shared Function [euu]() As String
            Return NameOf([euu])
        End Function
        Public Shared Function [euv]() As String
            Return NameOf([euv])
        End Function
        Public Shared Function [euw]() As String
            Return NameOf([euw])
        End Function
        Public Shared Function [eux]() As String
            Return NameOf([eux])
        End Function
        Public Shared Function [euy]() As String
            Return NameOf([euy])
        End Function
        Public Shared Function [euz]() As String
            Return NameOf([euz])
        End Function
        Public Shared Function [eva]() As String
            Return NameOf([eva])
        End Function
        Public Shared Function [evb]() As String
            Return NameOf([evb])
        End Function
        Public Shared Function [evc]() As String
            Return NameOf([evc])
        End Function
        Public Shared Function [evd]() As String
            Return NameOf([evd])
        End Function
        Public Shared Function [evl]() As String
            Return NameOf([evl])
        End Function
        Public Shared Function [evz]() As String
            Return NameOf([evz])
        End Function
        Public Shared Function [ewq]() As String
            Return NameOf([ewq])
        End Function
        Public Shared Function [exu]() As String
            Return NameOf([exu])
        End Function
        Public Shared Function [exv]() As String
            Return NameOf([exv])
        End Function
        Public Shared Function [ezg]() As String
            Return NameOf([ezg])
        End Function
        Public Shared Function [fbo]() As String
            Return NameOf([fbo])
        End Function
        Public Shared Function [fbp]() As String
            Return NameOf([fbp])
        End Function
        Public Shared Function [fbz]() As String
            Return NameOf([fbz])
        End Function
        Public Shared Function [fcc]() As String
            Return NameOf([fcc])
        End Function
        Public Shared Function [fcd]() As String
            Return NameOf([fcd])
        End Function
        Public Shared Function [fci]() As String
            Return NameOf([fci])
        End Function
        Public Shared Function [fcs]() As String
            Return NameOf([fcs])
        End Function
        Public Shared Function [fdc]() As String
            Return NameOf([fdc])
        End Function
        Public Shared Function [fdo]() As String
            Return NameOf([fdo])
        End Function
        Public Shared Function [fdq]() As String
            Return NameOf([fdq])
        End Function
        Public Shared Function [fdt]() As String
            Return NameOf([fdt])
        End Function
        Public Shared Function [fem]() As String
            Return NameOf([fem])
        End Function
        Public Shared Function [fen]() As String
            Return NameOf([fen])
        End Function
        Public Shared Function [feo]() As String
            Return NameOf([feo])
        End Function
        Public Shared Function [fep]() As String
            Return NameOf([fep])
        End Function
        Public Shared Function [feq]() As String
            Return NameOf([feq])
        End Function
        Public Shared Function [fer]() As String
            Return NameOf([fer])
        End Function
        Public Shared Function [fes]() As String
            Return NameOf([fes])
        End Function
        Public Shared Function [fet]() As String
            Return NameOf([fet])
        End Function
        Public Shared Function [feu]() As String
            Return NameOf([feu])
        End Function
        Public Shared Function [fev]() As String
            Return NameOf([fev])
        End Function
        Public Shared Function [few]() As String
            Return NameOf([few])
        End Function
        Public Shared Function [fex]() As String
            Return NameOf([fex])
        End Function
        Public Shared Function [fey]() As String
            Return NameOf([fey])
        End Function
        Public Shared Function [fez]() As String
            Return NameOf([fez])
        End Function
        Public Shared Function [ffa]() As String
            Return NameOf([ffa])
        End Function
        Public Shared Function [ffb]() As String
            Return NameOf([ffb])
        End Function
        Public Shared Function [ffc]() As String
            Return NameOf([ffc])
        End Function
        Public Shared Function [ffd]() As String
            Return NameOf([ffd])
        End Function
        Public Shared Function [ffe]() As String
            Return NameOf([ffe])
        End Function
        Public Shared Function [fff]() As String
            Return NameOf([fff])
        End Function
        Public Shared Function [ffg]() As String
            Return NameOf([ffg])
        End Function
        Public Shared Function [ffh]() As String
            Return NameOf([ffh])
        End Function
        Public Shared Function [ffi]() As String
            Return NameOf([ffi])
        End Function
        Public Shared Function [ffj]() As String
            Return NameOf([ffj])
        End Function
        Public Shared Function [ffk]() As String
            Return NameOf([ffk])
        End Function
        Public Shared Function [ffl]() As String
            Return NameOf([ffl])
        End Function
        Public Shared Function [ffm]() As String
            Return NameOf([ffm])
        End Function
        Public Shared Function [ffn]() As String
            Return NameOf([ffn])
        End Function
        Public Shared Function [ffo]() As String
            Return NameOf([ffo])
        End Function
        Public Shared Function [ffp]() As String
            Return NameOf([ffp])
        End Function
        Public Shared Function [ffq]() As String
            Return NameOf([ffq])
        End Function
        Public Shared Function [ffr]() As String
            Return NameOf([ffr])
        End Function
        Public Shared Function [ffs]() As String
            Return NameOf([ffs])
        End Function
        Public Shared Function [fft]() As String
            Return NameOf([fft])
        End Function
        Public Shared Function [ffu]() As String
            Return NameOf([ffu])
        End Function
        Public Shared Function [fgq]() As String
            Return NameOf([fgq])
        End Function
        Public Shared Function [fgr]() As String
            Return NameOf([fgr])
        End Function
        Public Shared Function [fhc]() As String
            Return NameOf([fhc])
        End Function
        Public Shared Function [fhe]() As String
            Return NameOf([fhe])
        End Function
        Public Shared Function [fhf]() As String
            Return NameOf([fhf])
        End Function
        Public Shared Function [fho]() As String
            Return NameOf([fho])
        End Function
        Public Shared Function [fht]() As String
            Return NameOf([fht])
        End Function
        Public Shared Function [fic]() As String
            Return NameOf([fic])
        End Function
        Public Shared Function [fif]() As String
            Return NameOf([fif])
        End Function
        Public Shared Function [fij]() As String
            Return NameOf([fij])
        End Function
        Public Shared Function [fil]() As String
            Return NameOf([fil])
        End Function
        Public Shared Function [fkt]() As String
            Return NameOf([fkt])
        End Function
        Public Shared Function [fkx]() As String
            Return NameOf([fkx])
        End Function
        Public Shared Function [flo]() As String
            Return NameOf([flo])
        End Function
        Public Shared Function [fme]() As String
            Return NameOf([fme])
        End Function
        Public Shared Function [fmz]() As String
            Return NameOf([fmz])
        End Function
        Public Shared Function [fps]() As String
            Return NameOf([fps])
        End Function
        Public Shared Function [fpv]() As String
            Return NameOf([fpv])
        End Function
        Public Shared Function [fqf]() As String
            Return NameOf([fqf])
        End Function
        Public Shared Function [frj]() As String
            Return NameOf([frj])
        End Function
        Public Shared Function [frk]() As String
            Return NameOf([frk])
        End Function
        Public Shared Function [frl]() As String
            Return NameOf([frl])
        End Function
        Public Shared Function [frm]() As String
            Return NameOf([frm])
        End Function
        Public Shared Function [frn]() As String
            Return NameOf([frn])
        End Function
        Public Shared Function [fro]() As String
            Return NameOf([fro])
        End Function
        Public Shared Function [frp]() As String
            Return NameOf([frp])
        End Function
        Public Shared Function [frq]() As String
            Return NameOf([frq])
        End Function
        Public Shared Function [frr]() As String
            Return NameOf([frr])
        End Function
        Public Shared Function [frs]() As String
            Return NameOf([frs])
        End Function
        Public Shared Function [frt]() As String
            Return NameOf([frt])
        End Function
        Public Shared Function [fru]() As String
            Return NameOf([fru])
        End Function
        Public Shared Function [frv]() As String
            Return NameOf([frv])
        End Function
        Public Shared Function [frw]() As String
            Return NameOf([frw])
        End Function
        Public Shared Function [frx]() As String
            Return NameOf([frx])
        End Function
        Public Shared Function [fry]() As String
            Return NameOf([fry])
        End Function
        Public Shared Function [frz]() As String
            Return NameOf([frz])
        End Function
        Public Shared Function [fsa]() As String
            Return NameOf([fsa])
        End Function
        Public Shared Function [fsb]() As String
            Return NameOf([fsb])
        End Function
        Public Shared Function [fsc]() As String
            Return NameOf([fsc])
        End Function
        Public Shared Function [fsd]() As String
            Return NameOf([fsd])
        End Function
        Public Shared Function [fse]() As String
            Return NameOf([fse])
        End Function
        Public Shared Function [fsf]() As String
            Return NameOf([fsf])
        End Function
        Public Shared Function [fsg]() As String
            Return NameOf([fsg])
        End Function
        Public Shared Function [fsh]() As String
            Return NameOf([fsh])
        End Function
        Public Shared Function [fsi]() As String
            Return NameOf([fsi])
        End Function
        Public Shared Function [fsj]() As String
            Return NameOf([fsj])
        End Function
        Public Shared Function [fsk]() As String
            Return NameOf([fsk])
        End Function
        Public Shared Function [fsl]() As String
            Return NameOf([fsl])
        End Function
        Public Shared Function [fsm]() As String
            Return NameOf([fsm])
        End Function
        Public Shared Function [fsn]() As String
            Return NameOf([fsn])
        End Function
        Public Shared Function [fso]() As String
            Return NameOf([fso])
        End Function
        Public Shared Function [fsp]() As String
            Return NameOf([fsp])
        End Function
        Public Shared Function [fsq]() As String
            Return NameOf([fsq])
        End Function
        Public Shared Function [fsr]() As String
            Return NameOf([fsr])
        End Function
        Public Shared Function [fss]() As String
            Return NameOf([fss])
        End Function
        Public Shared Function [fst]() As String
            Return NameOf([fst])
        End Function
        Public Shared Function [fsu]() As String
            Return NameOf([fsu])
        End Function
        Public Shared Function [fsv]() As String
            Return NameOf([fsv])
        End Function
        Public Shared Function [fsw]() As String
            Return NameOf([fsw])
        End Function
        Public Shared Function [fsx]() As String
            Return NameOf([fsx])
        End Function
        Public Shared Function [fsy]() As String
            Return NameOf([fsy])
        End Function
        Public Shared Function [fsz]() As String
            Return NameOf([fsz])
        End Function
        Public Shared Function [fta]() As String
            Return NameOf([fta])
        End Function
        Public Shared Function [ftb]() As String
            Return NameOf([ftb])
        End Function
        Public Shared Function [ftc]() As String
            Return NameOf([ftc])
        End Function
        Public Shared Function [ftd]() As String
            Return NameOf([ftd])
        End Function
        Public Shared Function [fte]() As String
            Return NameOf([fte])
        End Function
        Public Shared Function [ftf]() As String
            Return NameOf([ftf])
        End Function
        Public Shared Function [ftg]() As String
            Return NameOf([ftg])
        End Function
        Public Shared Function [fth]() As String
            Return NameOf([fth])
        End Function
        Public Shared Function [fti]() As String
            Return NameOf([fti])
        End Function
        Public Shared Function [ftj]() As String
            Return NameOf([ftj])
        End Function
        Public Shared Function [ftk]() As String
            Return NameOf([ftk])
        End Function
        Public Shared Function [ftl]() As String
            Return NameOf([ftl])
        End Function
        Public Shared Function [ftm]() As String
            Return NameOf([ftm])
        End Function
        Public Shared Function [ftn]() As String
            Return NameOf([ftn])
        End Function
        Public Shared Function [fto]() As String
            Return NameOf([fto])
        End Function
        Public Shared Function [ftp]() As String
            Return NameOf([ftp])
        End Function
        Public Shared Function [ftq]() As String
            Return NameOf([ftq])
        End Function
        Public Shared Function [ftr]() As String
            Return NameOf([ftr])
        End Function
        Public Shared Function [fts]() As String
            Return NameOf([fts])
        End Function
        Public Shared Function [ftt]() As String
            Return NameOf([ftt])
        End Function
        Public Shared Function [ftu]() As String
            Return NameOf([ftu])
        End Function
        Public Shared Function [ftv]() As String
            Return NameOf([ftv])
        End Function
        Public Shared Function [ftw]() As String
            Return NameOf([ftw])
        End Function
        Public Shared Function [ftx]() As String
            Return NameOf([ftx])
        End Function
        Public Shared Function [fty]() As String
            Return NameOf([fty])
        End Function
        Public Shared Function [ftz]() As String
            Return NameOf([ftz])
        End Function
        Public Shared Function [fua]() As String
            Return NameOf([fua])
        End Function
        Public Shared Function [fub]() As String
            Return NameOf([fub])
        End Function
        Public Shared Function [fuc]() As String
            Return NameOf([fuc])
        End Function
        Public Shared Function [fud]() As String
            Return NameOf([fud])
        End Function
        Public Shared Function [fue]() As String
            Return NameOf([fue])
        End Function
        Public Shared Function [fuf]() As String
            Return NameOf([fuf])
        End Function
        Public Shared Function [fug]() As String
            Return NameOf([fug])
        End Function
        Public Shared Function [fuh]() As String
            Return NameOf([fuh])
        End Function
        Public Shared Function [fui]() As String
            Return NameOf([fui])
        End Function
        Public Shared Function [fuj]() As String
            Return NameOf([fuj])
        End Function
        Public Shared Function [fuk]() As String
            Return NameOf([fuk])
        End Function
        Public Shared Function [ful]() As String
            Return NameOf([ful])
        End Function
        Public Shared Function [fum]() As String
            Return NameOf([fum])
        End Function
        Public Shared Function [fun]() As String
            Return NameOf([fun])
        End Function
        Public Shared Function [fuo]() As String
            Return NameOf([fuo])
        End Function
        Public Shared Function [fup]() As String
            Return NameOf([fup])
        End Function
        Public Shared Function [fuq]() As String
            Return NameOf([fuq])
        End Function
        Public Shared Function [fur]() As String
            Return NameOf([fur])
        End Function
        Public Shared Function [fus]() As String
            Return NameOf([fus])
        End Function
        Public Shared Function [fut]() As String
            Return NameOf([fut])
        End Function
        Public Shared Function [fuu]() As String
            Return NameOf([fuu])
        End Function
        Public Shared Function [fuv]() As String
            Return NameOf([fuv])
        End Function
        Public Shared Function [fuw]() As String
            Return NameOf([fuw])
        End Function
        Public Shared Function [fux]() As String
            Return NameOf([fux])
        End Function
        Public Shared Function [fuy]() As String
            Return NameOf([fuy])
        End Function
        Public Shared Function [fuz]() As String
            Return NameOf([fuz])
        End Function
        Public Shared Function [fva]() As String
            Return NameOf([fva])
        End Function
        Public Shared Function [fvb]() As String
            Return NameOf([fvb])
        End Function
        Public Shared Function [fvc]() As String
            Return NameOf([fvc])
        End Function
        Public Shared Function [fvd]() As String
            Return NameOf([fvd])
        End Function
        Public Shared Function [fve]() As String
            Return NameOf([fve])
        End Function
        Public Shared Function [fvf]() As String
            Return NameOf([fvf])
        End Function
        Public Shared Function [fvg]() As String
            Return NameOf([fvg])
        End Function
        Public Shared Function [fvh]() As String
            Return NameOf([fvh])
        End Function
        Public Shared Function [fvi]() As String
            Return NameOf([fvi])
        End Function
        Public Shared Function [fvj]() As String
            Return NameOf([fvj])
        End Function
        Public Shared Function [fvk]() As String
            Return NameOf([fvk])
        End Function
        Public Shared Function [fvl]() As String
            Return NameOf([fvl])
        End Function
        Public Shared Function [fvm]() As String
            Return NameOf([fvm])
        End Function
        Public Shared Function [fvn]() As String
            Return NameOf([fvn])
        End Function
        Public Shared Function [fvo]() As String
            Return NameOf([fvo])
        End Function
        Public Shared Function [fvp]() As String
            Return NameOf([fvp])
        End Function
        Public Shared Function [fvq]() As String
            Return NameOf([fvq])
        End Function
        Public Shared Function [fvr]() As String
            Return NameOf([fvr])
        End Function
        Public Shared Function [fvs]() As String
            Return NameOf([fvs])
        End Function
        Public Shared Function [fvt]() As String
            Return NameOf([fvt])
        End Function
        Public Shared Function [fvu]() As String
            Return NameOf([fvu])
        End Function
        Public Shared Function [fvv]() As String
            Return NameOf([fvv])
        End Function
        Public Shared Function [fvw]() As String
            Return NameOf([fvw])
        End Function
        Public Shared Function [fvx]() As String
            Return NameOf([fvx])
        End Function
        Public Shared Function [fvy]() As String
            Return NameOf([fvy])
        End Function
        Public Shared Function [fvz]() As String
            Return NameOf([fvz])
        End Function
        Public Shared Function [fwa]() As String
            Return NameOf([fwa])
        End Function
        Public Shared Function [fwb]() As String
            Return NameOf([fwb])
        End Function
        Public Shared Function [fwc]() As String
            Return NameOf([fwc])
        End Function
        Public Shared Function [fwd]() As String
            Return NameOf([fwd])
        End Function
        Public Shared Function [fwe]() As String
            Return NameOf([fwe])
        End Function
        Public Shared Function [fwf]() As String
            Return NameOf([fwf])
        End Function
        Public Shared Function [fwg]() As String
            Return NameOf([fwg])
        End Function
        Public Shared Function [fwh]() As String
            Return NameOf([fwh])
        End Function
        Public Shared Function [fwi]() As String
            Return NameOf([fwi])
        End Function
        Public Shared Function [fwj]() As String
            Return NameOf([fwj])
        End Function
        Public Shared Function [fwk]() As String
            Return NameOf([fwk])
        End Function
        Public Shared Function [fwl]() As String
            Return NameOf([fwl])
        End Function
        Public Shared Function [fwm]() As String
            Return NameOf([fwm])
        End Function
        Public Shared Function [fwn]() As String
            Return NameOf([fwn])
        End Function
        Public Shared Function [fwo]() As String
            Return NameOf([fwo])
        End Function
        Public Shared Function [fwp]() As String
            Return NameOf([fwp])
        End Function
        Public Shared Function [fwq]() As String
            Return NameOf([fwq])
        End Function
        Public Shared Function [fwr]() As String
            Return NameOf([fwr])
        End Function
        Public Shared Function [fws]() As String
            Return NameOf([fws])
        End Function
        Public Shared Function [fwt]() As String
            Return NameOf([fwt])
        End Function
        Public Shared Function [fwu]() As String
            Return NameOf([fwu])
        End Function
        Public Shared Function [fwv]() As String
            Return NameOf([fwv])
        End Function
        Public Shared Function [fww]() As String
            Return NameOf([fww])
        End Function
        Public Shared Function [fwx]() As String
            Return NameOf([fwx])
        End Function
        Public Shared Function [fwy]() As String
            Return NameOf([fwy])
        End Function
        Public Shared Function [fwz]() As String
            Return NameOf([fwz])
        End Function
        Public Shared Function [fxa]() As String
            Return NameOf([fxa])
        End Function
        Public Shared Function [fxb]() As String
            Return NameOf([fxb])
        End Function
        Public Shared Function [fxc]() As String
            Return NameOf([fxc])
        End Function
        Public Shared Function [fxd]() As String
            Return NameOf([fxd])
        End Function
        Public Shared Function [fxe]() As String
            Return NameOf([fxe])
        End Function
        Public Shared Function [fxf]() As String
            Return NameOf([fxf])
        End Function
        Public Shared Function [fxg]() As String
            Return NameOf([fxg])
        End Function
        Public Shared Function [fxh]() As String
            Return NameOf([fxh])
        End Function
        Public Shared Function [fxi]() As String
            Return NameOf([fxi])
        End Function
        Public Shared Function [fxj]() As String
            Return NameOf([fxj])
        End Function
        Public Shared Function [fxk]() As String
            Return NameOf([fxk])
        End Function
        Public Shared Function [fxl]() As String
            Return NameOf([fxl])
        End Function
        Public Shared Function [fxm]() As String
            Return NameOf([fxm])
        End Function
        Public Shared Function [fxn]() As String
            Return NameOf([fxn])
        End Function
        Public Shared Function [fxo]() As String
            Return NameOf([fxo])
        End Function
        Public Shared Function [fxp]() As String
            Return NameOf([fxp])
        End Function
        Public Shared Function [fxq]() As String
            Return NameOf([fxq])
        End Function
        Public Shared Function [fxr]() As String
            Return NameOf([fxr])
        End Function
        Public Shared Function [fxs]() As String
            Return NameOf([fxs])
        End Function
        Public Shared Function [fxt]() As String
            Return NameOf([fxt])
        End Function
        Public Shared Function [fxu]() As String
            Return NameOf([fxu])
        End Function
        Public Shared Function [fxv]() As String
            Return NameOf([fxv])
        End Function
        Public Shared Function [fxw]() As String
            Return NameOf([fxw])
        End Function
        Public Shared Function [fxx]() As String
            Return NameOf([fxx])
        End Function
        Public Shared Function [fxy]() As String
            Return NameOf([fxy])
        End Function
        Public Shared Function [fxz]() As String
            Return NameOf([fxz])
        End Function
        Public Shared Function [fya]() As String
            Return NameOf([fya])
        End Function
        Public Shared Function [fyb]() As String
            Return NameOf([fyb])
        End Function
        Public Shared Function [fyc]() As String
            Return NameOf([fyc])
        End Function
        Public Shared Function [fyd]() As String
            Return NameOf([fyd])
        End Function
        Public Shared Function [fye]() As String
            Return NameOf([fye])
        End Function
        Public Shared Function [fyf]() As String
            Return NameOf([fyf])
        End Function
        Public Shared Function [fyg]() As String
            Return NameOf([fyg])
        End Function
        Public Shared Function [fyh]() As String
            Return NameOf([fyh])
        End Function
        Public Shared Function [fyi]() As String
            Return NameOf([fyi])
        End Function
        Public Shared Function [fyj]() As String
            Return NameOf([fyj])
        End Function
        Public Shared Function [fyk]() As String
            Return NameOf([fyk])
        End Function
        Public Shared Function [fyl]() As String
            Return NameOf([fyl])
        End Function
        Public Shared Function [fym]() As String
            Return NameOf([fym])
        End Function
        Public Shared Function [fyn]() As String
            Return NameOf([fyn])
        End Function
        Public Shared Function [fyo]() As String
            Return NameOf([fyo])
        End Function
        Public Shared Function [fyp]() As String
            Return NameOf([fyp])
        End Function
        Public Shared Function [fyq]() As String
            Return NameOf([fyq])
        End Function
        Public Shared Function [fyr]() As String
            Return NameOf([fyr])
        End Function
        Public Shared Function [fys]() As String
            Return NameOf([fys])
        End Function
        Public Shared Function [fyt]() As String
            Return NameOf([fyt])
        End Function
        Public Shared Function [fyu]() As String
            Return NameOf([fyu])
        End Function
        Public Shared Function [fyv]() As String
            Return NameOf([fyv])
        End Function
        Public Shared Function [fyw]() As String
            Return NameOf([fyw])
        End Function
        Public Shared Function [fyx]() As String
            Return NameOf([fyx])
        End Function
        Public Shared Function [fyy]() As String
            Return NameOf([fyy])
        End Function
        Public Shared Function [fyz]() As String
            Return NameOf([fyz])
        End Function
        Public Shared Function [fza]() As String
            Return NameOf([fza])
        End Function
        Public Shared Function [fzb]() As String
            Return NameOf([fzb])
        End Function
        Public Shared Function [fzc]() As String
            Return NameOf([fzc])
        End Function
        Public Shared Function [fzd]() As String
            Return NameOf([fzd])
        End Function
        Public Shared Function [fze]() As String
            Return NameOf([fze])
        End Function
        Public Shared Function [fzf]() As String
            Return NameOf([fzf])
        End Function
        Public Shared Function [fzg]() As String
            Return NameOf([fzg])
        End Function
        Public Shared Function [fzh]() As String
            Return NameOf([fzh])
        End Function
        Public Shared Function [fzi]() As String
            Return NameOf([fzi])
        End Function
        Public Shared Function [fzj]() As String
            Return NameOf([fzj])
        End Function
        Public Shared Function [fzk]() As String
            Return NameOf([fzk])
        End Function
        Public Shared Function [fzl]() As String
            Return NameOf([fzl])
        End Function
        Public Shared Function [fzm]() As String
            Return NameOf([fzm])
        End Function
        Public Shared Function [fzn]() As String
            Return NameOf([fzn])
        End Function
        Public Shared Function [fzo]() As String
            Return NameOf([fzo])
        End Function
        Public Shared Function [fzp]() As String
            Return NameOf([fzp])
        End Function
        Public Shared Function [gbs]() As String
            Return NameOf([gbs])
        End Function
        Public Shared Function [gbt]() As String
            Return NameOf([gbt])
        End Function
        Public Shared Function [gbu]() As String
            Return NameOf([gbu])
        End Function
        Public Shared Function [gby]() As String
            Return NameOf([gby])
        End Function
        Public Shared Function [gcg]() As String
            Return NameOf([gcg])
        End Function
        Public Shared Function [gdq]() As String
            Return NameOf([gdq])
        End Function
        Public Shared Function [gdw]() As String
            Return NameOf([gdw])
        End Function
        Public Shared Function [gdx]() As String
            Return NameOf([gdx])
        End Function
        Public Shared Function [gdy]() As String
            Return NameOf([gdy])
        End Function
        Public Shared Function [gdz]() As String
            Return NameOf([gdz])
        End Function
        Public Shared Function [gea]() As String
            Return NameOf([gea])
        End Function
        Public Shared Function [geb]() As String
            Return NameOf([geb])
        End Function
        Public Shared Function [gec]() As String
            Return NameOf([gec])
        End Function
        Public Shared Function [ged]() As String
            Return NameOf([ged])
        End Function
        Public Shared Function [gee]() As String
            Return NameOf([gee])
        End Function
        Public Shared Function [gef]() As String
            Return NameOf([gef])
        End Function
        Public Shared Function [geg]() As String
            Return NameOf([geg])
        End Function
        Public Shared Function [geh]() As String
            Return NameOf([geh])
        End Function
        Public Shared Function [gei]() As String
            Return NameOf([gei])
        End Function
        Public Shared Function [gej]() As String
            Return NameOf([gej])
        End Function
        Public Shared Function [gek]() As String
            Return NameOf([gek])
        End Function
        Public Shared Function [gel]() As String
            Return NameOf([gel])
        End Function
        Public Shared Function [gem]() As String
            Return NameOf([gem])
        End Function
        Public Shared Function [gen]() As String
            Return NameOf([gen])
        End Function
        Public Shared Function [geo]() As String
            Return NameOf([geo])
        End Function
        Public Shared Function [gep]() As String
            Return NameOf([gep])
        End Function
        Public Shared Function [geq]() As String
            Return NameOf([geq])
        End Function
        Public Shared Function [ger]() As String
            Return NameOf([ger])
        End Function
        Public Shared Function [ges]() As String
            Return NameOf([ges])
        End Function
        Public Shared Function [geu]() As String
            Return NameOf([geu])
        End Function
        Public Shared Function [gev]() As String
            Return NameOf([gev])
        End Function
        Public Shared Function [gew]() As String
            Return NameOf([gew])
        End Function
        Public Shared Function [gex]() As String
            Return NameOf([gex])
        End Function
        Public Shared Function [gey]() As String
            Return NameOf([gey])
        End Function
        Public Shared Function [gez]() As String
            Return NameOf([gez])
        End Function
        Public Shared Function [gfa]() As String
            Return NameOf([gfa])
        End Function
        Public Shared Function [gfb]() As String
            Return NameOf([gfb])
        End Function
        Public Shared Function [gfc]() As String
            Return NameOf([gfc])
        End Function
        Public Shared Function [gfd]() As String
            Return NameOf([gfd])
        End Function
        Public Shared Function [gfe]() As String
            Return NameOf([gfe])
        End Function
        Public Shared Function [gff]() As String
            Return NameOf([gff])
        End Function
        Public Shared Function [gfg]() As String
            Return NameOf([gfg])
        End Function
        Public Shared Function [gfh]() As String
            Return NameOf([gfh])
        End Function
        Public Shared Function [gfi]() As String
            Return NameOf([gfi])
        End Function
        Public Shared Function [gfj]() As String
            Return NameOf([gfj])
        End Function
        Public Shared Function [gfk]() As String
            Return NameOf([gfk])
        End Function
        Public Shared Function [gfl]() As String
            Return NameOf([gfl])
        End Function
        Public Shared Function [gfm]() As String
            Return NameOf([gfm])
        End Function
        Public Shared Function [gfn]() As String
            Return NameOf([gfn])
        End Function
        Public Shared Function [gfo]() As String
            Return NameOf([gfo])
        End Function
        Public Shared Function [gfp]() As String
            Return NameOf([gfp])
        End Function
        Public Shared Function [gfq]() As String
            Return NameOf([gfq])
        End Function
        Public Shared Function [gfr]() As String
            Return NameOf([gfr])
        End Function
        Public Shared Function [gfs]() As String
            Return NameOf([gfs])
        End Function
        Public Shared Function [gft]() As String
            Return NameOf([gft])
        End Function
        Public Shared Function [gfu]() As String
            Return NameOf([gfu])
        End Function
        Public Shared Function [gfv]() As String
            Return NameOf([gfv])
        End Function
        Public Shared Function [gfw]() As String
            Return NameOf([gfw])
        End Function
        Public Shared Function [gfx]() As String
            Return NameOf([gfx])
        End Function
        Public Shared Function [gfy]() As String
            Return NameOf([gfy])
        End Function
        Public Shared Function [gfz]() As String
            Return NameOf([gfz])
        End Function
        Public Shared Function [gga]() As String
            Return NameOf([gga])
        End Function
        Public Shared Function [ggb]() As String
            Return NameOf([ggb])
        End Function
        Public Shared Function [ggc]() As String
            Return NameOf([ggc])
        End Function
        Public Shared Function [ggd]() As String
            Return NameOf([ggd])
        End Function
        Public Shared Function [gge]() As String
            Return NameOf([gge])
        End Function
        Public Shared Function [ggf]() As String
            Return NameOf([ggf])
        End Function
        Public Shared Function [ggg]() As String
            Return NameOf([ggg])
        End Function
        Public Shared Function [ggh]() As String
            Return NameOf([ggh])
        End Function
        Public Shared Function [ggi]() As String
            Return NameOf([ggi])
        End Function
        Public Shared Function [ggj]() As String
            Return NameOf([ggj])
        End Function
        Public Shared Function [ggk]() As String
            Return NameOf([ggk])
        End Function
        Public Shared Function [ggl]() As String
            Return NameOf([ggl])
        End Function
        Public Shared Function [ggm]() As String
            Return NameOf([ggm])
        End Function
        Public Shared Function [ggn]() As String
            Return NameOf([ggn])
        End Function
        Public Shared Function [ggo]() As String
            Return NameOf([ggo])
        End Function
        Public Shared Function [ggp]() As String
            Return NameOf([ggp])
        End Function
        Public Shared Function [ggq]() As String
            Return NameOf([ggq])
        End Function
        Public Shared Function [ggr]() As String
            Return NameOf([ggr])
        End Function
        Public Shared Function [ggs]() As String
            Return NameOf([ggs])
        End Function
        Public Shared Function [ggt]() As String
            Return NameOf([ggt])
        End Function
        Public Shared Function [ggu]() As String
            Return NameOf([ggu])
        End Function
        Public Shared Function [ggv]() As String
            Return NameOf([ggv])
        End Function
        Public Shared Function [ggw]() As String
            Return NameOf([ggw])
        End Function
        Public Shared Function [ggx]() As String
            Return NameOf([ggx])
        End Function
        Public Shared Function [ggy]() As String
            Return NameOf([ggy])
        End Function
        Public Shared Function [ggz]() As String
            Return NameOf([ggz])
        End Function
        Public Shared Function [gha]() As String
            Return NameOf([gha])
        End Function
        Public Shared Function [ghb]() As String
            Return NameOf([ghb])
        End Function
        Public Shared Function [ghc]() As String
            Return NameOf([ghc])
        End Function
        Public Shared Function [ghd]() As String
            Return NameOf([ghd])
        End Function
        Public Shared Function [ghe]() As String
            Return NameOf([ghe])
        End Function
        Public Shared Function [ghf]() As String
            Return NameOf([ghf])
        End Function
        Public Shared Function [ghg]() As String
            Return NameOf([ghg])
        End Function
        Public Shared Function [ghn]() As String
            Return NameOf([ghn])
        End Function
        Public Shared Function [ghp]() As String
            Return NameOf([ghp])
        End Function
        Public Shared Function [ghr]() As String
            Return NameOf([ghr])
        End Function
        Public Shared Function [gik]() As String
            Return NameOf([gik])
        End Function
        Public Shared Function [gim]() As String
            Return NameOf([gim])
        End Function
        Public Shared Function [gis]() As String
            Return NameOf([gis])
        End Function
        Public Shared Function [glo]() As String
            Return NameOf([glo])
        End Function
        Public Shared Function [gls]() As String
            Return NameOf([gls])
        End Function
        Public Shared Function [glu]() As String
            Return NameOf([glu])
        End Function
        Public Shared Function [glx]() As String
            Return NameOf([glx])
        End Function
        Public Shared Function [glz]() As String
            Return NameOf([glz])
        End Function
        Public Shared Function [gmb]() As String
            Return NameOf([gmb])
        End Function
        Public Shared Function [gog]() As String
            Return NameOf([gog])
        End Function
        Public Shared Function [gor]() As String
            Return NameOf([gor])
        End Function
        Public Shared Function [gpg]() As String
            Return NameOf([gpg])
        End Function
        Public Shared Function [gpj]() As String
            Return NameOf([gpj])
        End Function
        Public Shared Function [gpl]() As String
            Return NameOf([gpl])
        End Function
        Public Shared Function [gqh]() As String
            Return NameOf([gqh])
        End Function
        Public Shared Function [gqi]() As String
            Return NameOf([gqi])
        End Function
        Public Shared Function [gqn]() As String
            Return NameOf([gqn])
        End Function
        Public Shared Function [gqo]() As String
            Return NameOf([gqo])
        End Function
        Public Shared Function [gqp]() As String
            Return NameOf([gqp])
        End Function
        Public Shared Function [gqq]() As String
            Return NameOf([gqq])
        End Function
        Public Shared Function [gqr]() As String
            Return NameOf([gqr])
        End Function
        Public Shared Function [gqs]() As String
            Return NameOf([gqs])
        End Function
        Public Shared Function [gqt]() As String
            Return NameOf([gqt])
        End Function
        Public Shared Function [gqu]() As String
            Return NameOf([gqu])
        End Function
        Public Shared Function [gqv]() As String
            Return NameOf([gqv])
        End Function
        Public Shared Function [gqw]() As String
            Return NameOf([gqw])
        End Function
        Public Shared Function [gqx]() As String
            Return NameOf([gqx])
        End Function
        Public Shared Function [gqy]() As String
            Return NameOf([gqy])
        End Function
        Public Shared Function [gqz]() As String
            Return NameOf([gqz])
        End Function
        Public Shared Function [gra]() As String
            Return NameOf([gra])
        End Function
        Public Shared Function [grb]() As String
            Return NameOf([grb])
        End Function
        Public Shared Function [grc]() As String
            Return NameOf([grc])
        End Function
        Public Shared Function [grd]() As String
            Return NameOf([grd])
        End Function
        Public Shared Function [gre]() As String
            Return NameOf([gre])
        End Function
        Public Shared Function [grf]() As String
            Return NameOf([grf])
        End Function
        Public Shared Function [grg]() As String
            Return NameOf([grg])
        End Function
        Public Shared Function [grh]() As String
            Return NameOf([grh])
        End Function
        Public Shared Function [gsp]() As String
            Return NameOf([gsp])
        End Function
        Public Shared Function [gtw]() As String
            Return NameOf([gtw])
        End Function
        Public Shared Function [gui]() As String
            Return NameOf([gui])
        End Function
        Public Shared Function [guy]() As String
            Return NameOf([guy])
        End Function
        Public Shared Function [gvc]() As String
            Return NameOf([gvc])
        End Function
        Public Shared Function [gvd]() As String
            Return NameOf([gvd])
        End Function
        Public Shared Function [gvx]() As String
            Return NameOf([gvx])
        End Function
        Public Shared Function [gwa]() As String
            Return NameOf([gwa])
        End Function
        Public Shared Function [gwm]() As String
            Return NameOf([gwm])
        End Function
        Public Shared Function [gwn]() As String
            Return NameOf([gwn])
        End Function
        Public Shared Function [gwo]() As String
            Return NameOf([gwo])
        End Function
        Public Shared Function [gwp]() As String
            Return NameOf([gwp])
        End Function
        Public Shared Function [gwq]() As String
            Return NameOf([gwq])
        End Function
        Public Shared Function [hah]() As String
            Return NameOf([hah])
        End Function
        Public Shared Function [has]() As String
            Return NameOf([has])
        End Function
        Public Shared Function [hat]() As String
            Return NameOf([hat])
        End Function
        Public Shared Function [hau]() As String
            Return NameOf([hau])
        End Function
        Public Shared Function [hav]() As String
            Return NameOf([hav])
        End Function
        Public Shared Function [haw]() As String
            Return NameOf([haw])
        End Function
        Public Shared Function [hax]() As String
            Return NameOf([hax])
        End Function
        Public Shared Function [hay]() As String
            Return NameOf([hay])
        End Function
        Public Shared Function [haz]() As String
            Return NameOf([haz])
        End Function
        Public Shared Function [hba]() As String
            Return NameOf([hba])
        End Function
        Public Shared Function [hbb]() As String
            Return NameOf([hbb])
        End Function
        Public Shared Function [hbc]() As String
            Return NameOf([hbc])
        End Function
        Public Shared Function [hbd]() As String
            Return NameOf([hbd])
        End Function
        Public Shared Function [hbe]() As String
            Return NameOf([hbe])
        End Function
        Public Shared Function [hbf]() As String
            Return NameOf([hbf])
        End Function
        Public Shared Function [hbg]() As String
            Return NameOf([hbg])
        End Function
        Public Shared Function [hbh]() As String
            Return NameOf([hbh])
        End Function
        Public Shared Function [hbi]() As String
            Return NameOf([hbi])
        End Function
        Public Shared Function [hbj]() As String
            Return NameOf([hbj])
        End Function
        Public Shared Function [hbk]() As String
            Return NameOf([hbk])
        End Function
        Public Shared Function [hbl]() As String
            Return NameOf([hbl])
        End Function
        Public Shared Function [hbm]() As String
            Return NameOf([hbm])
        End Function
        Public Shared Function [hbn]() As String
            Return NameOf([hbn])
        End Function
        Public Shared Function [hbo]() As String
            Return NameOf([hbo])
        End Function
        Public Shared Function [hbp]() As String
            Return NameOf([hbp])
        End Function
        Public Shared Function [hcm]() As String
            Return NameOf([hcm])
        End Function
        Public Shared Function [hcr]() As String
            Return NameOf([hcr])
        End Function
        Public Shared Function [hcs]() As String
            Return NameOf([hcs])
        End Function
        Public Shared Function [hct]() As String
            Return NameOf([hct])
        End Function
        Public Shared Function [hcv]() As String
            Return NameOf([hcv])
        End Function
        Public Shared Function [hcw]() As String
            Return NameOf([hcw])
        End Function
        Public Shared Function [hcx]() As String
            Return NameOf([hcx])
        End Function
        Public Shared Function [hcy]() As String
            Return NameOf([hcy])
        End Function
        Public Shared Function [hcz]() As String
            Return NameOf([hcz])
        End Function
        Public Shared Function [hda]() As String
            Return NameOf([hda])
        End Function
        Public Shared Function [hdb]() As String
            Return NameOf([hdb])
        End Function
        Public Shared Function [hdc]() As String
            Return NameOf([hdc])
        End Function
        Public Shared Function [hdd]() As String
            Return NameOf([hdd])
        End Function
        Public Shared Function [hde]() As String
            Return NameOf([hde])
        End Function
        Public Shared Function [hdf]() As String
            Return NameOf([hdf])
        End Function
        Public Shared Function [hdg]() As String
            Return NameOf([hdg])
        End Function
        Public Shared Function [hdh]() As String
            Return NameOf([hdh])
        End Function
        Public Shared Function [hdi]() As String
            Return NameOf([hdi])
        End Function
        Public Shared Function [hdj]() As String
            Return NameOf([hdj])
        End Function
        Public Shared Function [hdk]() As String
            Return NameOf([hdk])
        End Function
        Public Shared Function [hdl]() As String
            Return NameOf([hdl])
        End Function
        Public Shared Function [hdq]() As String
            Return NameOf([hdq])
        End Function
        Public Shared Function [hdr]() As String
            Return NameOf([hdr])
        End Function
        Public Shared Function [hds]() As String
            Return NameOf([hds])
        End Function
        Public Shared Function [hdt]() As String
            Return NameOf([hdt])
        End Function
        Public Shared Function [hdv]() As String
            Return NameOf([hdv])
        End Function
        Public Shared Function [hdy]() As String
            Return NameOf([hdy])
        End Function
        Public Shared Function [hdz]() As String
            Return NameOf([hdz])
        End Function
        Public Shared Function [hea]() As String
            Return NameOf([hea])
        End Function
        Public Shared Function [heb]() As String
            Return NameOf([heb])
        End Function
        Public Shared Function [hec]() As String
            Return NameOf([hec])
        End Function
        Public Shared Function [hed]() As String
            Return NameOf([hed])
        End Function
        Public Shared Function [hee]() As String
            Return NameOf([hee])
        End Function
        Public Shared Function [hef]() As String
            Return NameOf([hef])
        End Function
        Public Shared Function [heg]() As String
            Return NameOf([heg])
        End Function
        Public Shared Function [hel]() As String
            Return NameOf([hel])
        End Function
        Public Shared Function [her]() As String
            Return NameOf([her])
        End Function
        Public Shared Function [hes]() As String
            Return NameOf([hes])
        End Function
        Public Shared Function [heu]() As String
            Return NameOf([heu])
        End Function
        Public Shared Function [hfb]() As String
            Return NameOf([hfb])
        End Function
        Public Shared Function [hfe]() As String
            Return NameOf([hfe])
        End Function
        Public Shared Function [hfl]() As String
            Return NameOf([hfl])
        End Function
        Public Shared Function [hfm]() As String
            Return NameOf([hfm])
        End Function
        Public Shared Function [hfp]() As String
            Return NameOf([hfp])
        End Function
        Public Shared Function [hfq]() As String
            Return NameOf([hfq])
        End Function
        Public Shared Function [hfr]() As String
            Return NameOf([hfr])
        End Function
        Public Shared Function [hfs]() As String
            Return NameOf([hfs])
        End Function
        Public Shared Function [hft]() As String
            Return NameOf([hft])
        End Function
        Public Shared Function [hfu]() As String
            Return NameOf([hfu])
        End Function
        Public Shared Function [hfv]() As String
            Return NameOf([hfv])
        End Function
        Public Shared Function [hfw]() As String
            Return NameOf([hfw])
        End Function
        Public Shared Function [hfx]() As String
            Return NameOf([hfx])
        End Function
        Public Shared Function [hfz]() As String
            Return NameOf([hfz])
        End Function
        Public Shared Function [hgd]() As String
            Return NameOf([hgd])
        End Function
        Public Shared Function [hge]() As String
            Return NameOf([hge])
        End Function
        Public Shared Function [hgf]() As String
            Return NameOf([hgf])
        End Function
        Public Shared Function [hgg]() As String
            Return NameOf([hgg])
        End Function
        Public Shared Function [hgs]() As String
            Return NameOf([hgs])
        End Function
        Public Shared Function [hgt]() As String
            Return NameOf([hgt])
        End Function
        Public Shared Function [hha]() As String
            Return NameOf([hha])
        End Function
        Public Shared Function [hhb]() As String
            Return NameOf([hhb])
        End Function
        Public Shared Function [hhc]() As String
            Return NameOf([hhc])
        End Function
        Public Shared Function [hhd]() As String
            Return NameOf([hhd])
        End Function
        Public Shared Function [hhf]() As String
            Return NameOf([hhf])
        End Function
        Public Shared Function [hhg]() As String
            Return NameOf([hhg])
        End Function
        Public Shared Function [hhh]() As String
            Return NameOf([hhh])
        End Function
        Public Shared Function [hhi]() As String
            Return NameOf([hhi])
        End Function
        Public Shared Function [hhj]() As String
            Return NameOf([hhj])
        End Function
        Public Shared Function [hhl]() As String
            Return NameOf([hhl])
        End Function
        Public Shared Function [hhm]() As String
            Return NameOf([hhm])
        End Function
        Public Shared Function [hhn]() As String
            Return NameOf([hhn])
        End Function
        Public Shared Function [hho]() As String
            Return NameOf([hho])
        End Function
        Public Shared Function [hhp]() As String
            Return NameOf([hhp])
        End Function
        Public Shared Function [hhq]() As String
            Return NameOf([hhq])
        End Function
        Public Shared Function [hhr]() As String
            Return NameOf([hhr])
        End Function
        Public Shared Function [hhs]() As String
            Return NameOf([hhs])
        End Function
        Public Shared Function [hht]() As String
            Return NameOf([hht])
        End Function
        Public Shared Function [hhu]() As String
            Return NameOf([hhu])
        End Function
        Public Shared Function [hhv]() As String
            Return NameOf([hhv])
        End Function
        Public Shared Function [hhw]() As String
            Return NameOf([hhw])
        End Function
        Public Shared Function [hhx]() As String
            Return NameOf([hhx])
        End Function
        Public Shared Function [hhy]() As String
            Return NameOf([hhy])
        End Function
        Public Shared Function [hhz]() As String
            Return NameOf([hhz])
        End Function
        Public Shared Function [hia]() As String
            Return NameOf([hia])
        End Function
        Public Shared Function [hib]() As String
            Return NameOf([hib])
        End Function
        Public Shared Function [hic]() As String
            Return NameOf([hic])
        End Function
        Public Shared Function [hid]() As String
            Return NameOf([hid])
        End Function
        Public Shared Function [hie]() As String
            Return NameOf([hie])
        End Function
        Public Shared Function [hif]() As String
            Return NameOf([hif])
        End Function
        Public Shared Function [hig]() As String
            Return NameOf([hig])
        End Function
        Public Shared Function [hih]() As String
            Return NameOf([hih])
        End Function
        Public Shared Function [hii]() As String
            Return NameOf([hii])
        End Function
        Public Shared Function [hij]() As String
            Return NameOf([hij])
        End Function
        Public Shared Function [hik]() As String
            Return NameOf([hik])
        End Function
        Public Shared Function [hil]() As String
            Return NameOf([hil])
        End Function
        Public Shared Function [him]() As String
            Return NameOf([him])
        End Function
        Public Shared Function [hin]() As String
            Return NameOf([hin])
        End Function
        Public Shared Function [hio]() As String
            Return NameOf([hio])
        End Function
        Public Shared Function [hip]() As String
            Return NameOf([hip])
        End Function
        Public Shared Function [hiq]() As String
            Return NameOf([hiq])
        End Function
        Public Shared Function [hir]() As String
            Return NameOf([hir])
        End Function
        Public Shared Function [his]() As String
            Return NameOf([his])
        End Function
        Public Shared Function [hit]() As String
            Return NameOf([hit])
        End Function
        Public Shared Function [hiu]() As String
            Return NameOf([hiu])
        End Function
        Public Shared Function [hiv]() As String
            Return NameOf([hiv])
        End Function
        Public Shared Function [hiw]() As String
            Return NameOf([hiw])
        End Function
        Public Shared Function [hix]() As String
            Return NameOf([hix])
        End Function
        Public Shared Function [hiy]() As String
            Return NameOf([hiy])
        End Function
        Public Shared Function [hiz]() As String
            Return NameOf([hiz])
        End Function
        Public Shared Function [hja]() As String
            Return NameOf([hja])
        End Function
        Public Shared Function [hjb]() As String
            Return NameOf([hjb])
        End Function
        Public Shared Function [hjc]() As String
            Return NameOf([hjc])
        End Function
        Public Shared Function [hjd]() As String
            Return NameOf([hjd])
        End Function
        Public Shared Function [hje]() As String
            Return NameOf([hje])
        End Function
        Public Shared Function [hlg]() As String
            Return NameOf([hlg])
        End Function
        Public Shared Function [hmb]() As String
            Return NameOf([hmb])
        End Function
        Public Shared Function [hmc]() As String
            Return NameOf([hmc])
        End Function
        Public Shared Function [hmd]() As String
            Return NameOf([hmd])
        End Function
        Public Shared Function [hme]() As String
            Return NameOf([hme])
        End Function
        Public Shared Function [hmf]() As String
            Return NameOf([hmf])
        End Function
        Public Shared Function [hmg]() As String
            Return NameOf([hmg])
        End Function
        Public Shared Function [hmh]() As String
            Return NameOf([hmh])
        End Function
        Public Shared Function [hmi]() As String
            Return NameOf([hmi])
        End Function
        Public Shared Function [hmj]() As String
            Return NameOf([hmj])
        End Function
        Public Shared Function [hmk]() As String
            Return NameOf([hmk])
        End Function
        Public Shared Function [hml]() As String
            Return NameOf([hml])
        End Function
        Public Shared Function [hmm]() As String
            Return NameOf([hmm])
        End Function
        Public Shared Function [hmn]() As String
            Return NameOf([hmn])
        End Function
        Public Shared Function [hmo]() As String
            Return NameOf([hmo])
        End Function
        Public Shared Function [hmp]() As String
            Return NameOf([hmp])
        End Function
        Public Shared Function [hmq]() As String
            Return NameOf([hmq])
        End Function
        Public Shared Function [hmr]() As String
            Return NameOf([hmr])
        End Function
        Public Shared Function [hms]() As String
            Return NameOf([hms])
        End Function
        Public Shared Function [hmt]() As String
            Return NameOf([hmt])
        End Function
        Public Shared Function [hmu]() As String
            Return NameOf([hmu])
        End Function
        Public Shared Function [hmv]() As String
            Return NameOf([hmv])
        End Function
        Public Shared Function [hmw]() As String
            Return NameOf([hmw])
        End Function
        Public Shared Function [hmx]() As String
            Return NameOf([hmx])
        End Function
        Public Shared Function [hmy]() As String
            Return NameOf([hmy])
        End Function
        Public Shared Function [hmz]() As String
            Return NameOf([hmz])
        End Function
        Public Shared Function [hna]() As String
            Return NameOf([hna])
        End Function
        Public Shared Function [hnb]() As String
            Return NameOf([hnb])
        End Function
        Public Shared Function [hnc]() As String
            Return NameOf([hnc])
        End Function
        Public Shared Function [hnd]() As String
            Return NameOf([hnd])
        End Function
        Public Shared Function [hne]() As String
            Return NameOf([hne])
        End Function
        Public Shared Function [hnf]() As String
            Return NameOf([hnf])
        End Function
        Public Shared Function [hng]() As String
            Return NameOf([hng])
        End Function
        Public Shared Function [hnh]() As String
            Return NameOf([hnh])
        End Function
        Public Shared Function [hni]() As String
            Return NameOf([hni])
        End Function
        Public Shared Function [hnj]() As String
            Return NameOf([hnj])
        End Function
        Public Shared Function [hnk]() As String
            Return NameOf([hnk])
        End Function
        Public Shared Function [hnl]() As String
            Return NameOf([hnl])
        End Function
        Public Shared Function [hnm]() As String
            Return NameOf([hnm])
        End Function
        Public Shared Function [hnn]() As String
            Return NameOf([hnn])
        End Function
        Public Shared Function [hno]() As String
            Return NameOf([hno])
        End Function
        Public Shared Function [hnp]() As String
            Return NameOf([hnp])
        End Function
        Public Shared Function [hnq]() As String
            Return NameOf([hnq])
        End Function
        Public Shared Function [hnr]() As String
            Return NameOf([hnr])
        End Function
        Public Shared Function [hns]() As String
            Return NameOf([hns])
        End Function
        Public Shared Function [hnt]() As String
            Return NameOf([hnt])
        End Function
        Public Shared Function [hnu]() As String
            Return NameOf([hnu])
        End Function
        Public Shared Function [hnv]() As String
            Return NameOf([hnv])
        End Function
        Public Shared Function [hnw]() As String
            Return NameOf([hnw])
        End Function
        Public Shared Function [hnx]() As String
            Return NameOf([hnx])
        End Function
        Public Shared Function [hny]() As String
            Return NameOf([hny])
        End Function
        Public Shared Function [hnz]() As String
            Return NameOf([hnz])
        End Function
        Public Shared Function [hoa]() As String
            Return NameOf([hoa])
        End Function
        Public Shared Function [hob]() As String
            Return NameOf([hob])
        End Function
        Public Shared Function [hoc]() As String
            Return NameOf([hoc])
        End Function
        Public Shared Function [hod]() As String
            Return NameOf([hod])
        End Function
        Public Shared Function [hoe]() As String
            Return NameOf([hoe])
        End Function
        Public Shared Function [hof]() As String
            Return NameOf([hof])
        End Function
        Public Shared Function [hog]() As String
            Return NameOf([hog])
        End Function
        Public Shared Function [hoh]() As String
            Return NameOf([hoh])
        End Function
        Public Shared Function [hoi]() As String
            Return NameOf([hoi])
        End Function
        Public Shared Function [hoj]() As String
            Return NameOf([hoj])
        End Function
        Public Shared Function [hok]() As String
            Return NameOf([hok])
        End Function
        Public Shared Function [hol]() As String
            Return NameOf([hol])
        End Function
        Public Shared Function [hom]() As String
            Return NameOf([hom])
        End Function
        Public Shared Function [hon]() As String
            Return NameOf([hon])
        End Function
        Public Shared Function [hoo]() As String
            Return NameOf([hoo])
        End Function
        Public Shared Function [hop]() As String
            Return NameOf([hop])
        End Function
        Public Shared Function [hoq]() As String
            Return NameOf([hoq])
        End Function
        Public Shared Function [hor]() As String
            Return NameOf([hor])
        End Function
        Public Shared Function [hos]() As String
            Return NameOf([hos])
        End Function
        Public Shared Function [hot]() As String
            Return NameOf([hot])
        End Function
        Public Shared Function [hou]() As String
            Return NameOf([hou])
        End Function
        Public Shared Function [hov]() As String
            Return NameOf([hov])
        End Function
        Public Shared Function [how]() As String
            Return NameOf([how])
        End Function
        Public Shared Function [hox]() As String
            Return NameOf([hox])
        End Function
        Public Shared Function [hoy]() As String
            Return NameOf([hoy])
        End Function
        Public Shared Function [hoz]() As String
            Return NameOf([hoz])
        End Function
        Public Shared Function [hpa]() As String
            Return NameOf([hpa])
        End Function
        Public Shared Function [hpb]() As String
            Return NameOf([hpb])
        End Function
        Public Shared Function [hpc]() As String
            Return NameOf([hpc])
        End Function
        Public Shared Function [hpd]() As String
            Return NameOf([hpd])
        End Function
        Public Shared Function [hpe]() As String
            Return NameOf([hpe])
        End Function
        Public Shared Function [hpf]() As String
            Return NameOf([hpf])
        End Function
        Public Shared Function [hpg]() As String
            Return NameOf([hpg])
        End Function
        Public Shared Function [hph]() As String
            Return NameOf([hph])
        End Function
        Public Shared Function [hpi]() As String
            Return NameOf([hpi])
        End Function
        Public Shared Function [hpj]() As String
            Return NameOf([hpj])
        End Function
        Public Shared Function [hpk]() As String
            Return NameOf([hpk])
        End Function
        Public Shared Function [hpl]() As String
            Return NameOf([hpl])
        End Function
        Public Shared Function [hpm]() As String
            Return NameOf([hpm])
        End Function
        Public Shared Function [hpn]() As String
            Return NameOf([hpn])
        End Function
        Public Shared Function [hpo]() As String
            Return NameOf([hpo])
        End Function
        Public Shared Function [hpp]() As String
            Return NameOf([hpp])
        End Function
        Public Shared Function [hpq]() As String
            Return NameOf([hpq])
        End Function
        Public Shared Function [hpr]() As String
            Return NameOf([hpr])
        End Function
        Public Shared Function [hps]() As String
            Return NameOf([hps])
        End Function
        Public Shared Function [hpt]() As String
            Return NameOf([hpt])
        End Function
        Public Shared Function [hpu]() As String
            Return NameOf([hpu])
        End Function
        Public Shared Function [hpv]() As String
            Return NameOf([hpv])
        End Function
        Public Shared Function [hpw]() As String
            Return NameOf([hpw])
        End Function
        Public Shared Function [hpx]() As String
            Return NameOf([hpx])
        End Function
        Public Shared Function [hpy]() As String
            Return NameOf([hpy])
        End Function
        Public Shared Function [hpz]() As String
            Return NameOf([hpz])
        End Function
        Public Shared Function [hqa]() As String
            Return NameOf([hqa])
        End Function
        Public Shared Function [hqb]() As String
            Return NameOf([hqb])
        End Function
        Public Shared Function [hqc]() As String
            Return NameOf([hqc])
        End Function
        Public Shared Function [hqd]() As String
            Return NameOf([hqd])
        End Function
        Public Shared Function [hqe]() As String
            Return NameOf([hqe])
        End Function
        Public Shared Function [hqf]() As String
            Return NameOf([hqf])
        End Function
        Public Shared Function [hqg]() As String
            Return NameOf([hqg])
        End Function
        Public Shared Function [hqh]() As String
            Return NameOf([hqh])
        End Function
        Public Shared Function [hqi]() As String
            Return NameOf([hqi])
        End Function
        Public Shared Function [hqj]() As String
            Return NameOf([hqj])
        End Function
        Public Shared Function [hqk]() As String
            Return NameOf([hqk])
        End Function
        Public Shared Function [hql]() As String
            Return NameOf([hql])
        End Function
        Public Shared Function [hqm]() As String
            Return NameOf([hqm])
        End Function
        Public Shared Function [hqn]() As String
            Return NameOf([hqn])
        End Function
        Public Shared Function [hqo]() As String
            Return NameOf([hqo])
        End Function
        Public Shared Function [hqp]() As String
            Return NameOf([hqp])
        End Function
        Public Shared Function [hqq]() As String
            Return NameOf([hqq])
        End Function
        Public Shared Function [hqr]() As String
            Return NameOf([hqr])
        End Function
        Public Shared Function [hqs]() As String
            Return NameOf([hqs])
        End Function
        Public Shared Function [hqt]() As String
            Return NameOf([hqt])
        End Function
        Public Shared Function [hqu]() As String
            Return NameOf([hqu])
        End Function
        Public Shared Function [hqv]() As String
            Return NameOf([hqv])
        End Function
        Public Shared Function [hqw]() As String
            Return NameOf([hqw])
        End Function
        Public Shared Function [hqx]() As String
            Return NameOf([hqx])
        End Function
        Public Shared Function [hqy]() As String
            Return NameOf([hqy])
        End Function
        Public Shared Function [hqz]() As String
            Return NameOf([hqz])
        End Function
        Public Shared Function [hra]() As String
            Return NameOf([hra])
        End Function
        Public Shared Function [hrb]() As String
            Return NameOf([hrb])
        End Function
        Public Shared Function [hrc]() As String
            Return NameOf([hrc])
        End Function
        Public Shared Function [hrd]() As String
            Return NameOf([hrd])
        End Function
        Public Shared Function [hre]() As String
            Return NameOf([hre])
        End Function
        Public Shared Function [hrf]() As String
            Return NameOf([hrf])
        End Function
        Public Shared Function [hrg]() As String
            Return NameOf([hrg])
        End Function
        Public Shared Function [hrh]() As String
            Return NameOf([hrh])
        End Function
        Public Shared Function [hri]() As String
            Return NameOf([hri])
        End Function
        Public Shared Function [hrj]() As String
            Return NameOf([hrj])
        End Function
        Public Shared Function [hrk]() As String
            Return NameOf([hrk])
        End Function
        Public Shared Function [hrl]() As String
            Return NameOf([hrl])
        End Function
        Public Shared Function [hrm]() As String
            Return NameOf([hrm])
        End Function
        Public Shared Function [hrn]() As String
            Return NameOf([hrn])
        End Function
        Public Shared Function [hro]() As String
            Return NameOf([hro])
        End Function
        Public Shared Function [hrp]() As String
            Return NameOf([hrp])
        End Function
        Public Shared Function [hrq]() As String
            Return NameOf([hrq])
        End Function
        Public Shared Function [hrr]() As String
            Return NameOf([hrr])
        End Function
        Public Shared Function [hrs]() As String
            Return NameOf([hrs])
        End Function
        Public Shared Function [hrt]() As String
            Return NameOf([hrt])
        End Function
        Public Shared Function [hru]() As String
            Return NameOf([hru])
        End Function
        Public Shared Function [hrv]() As String
            Return NameOf([hrv])
        End Function
        Public Shared Function [hrw]() As String
            Return NameOf([hrw])
        End Function
        Public Shared Function [hrx]() As String
            Return NameOf([hrx])
        End Function
        Public Shared Function [hry]() As String
            Return NameOf([hry])
        End Function
        Public Shared Function [hrz]() As String
            Return NameOf([hrz])
        End Function
        Public Shared Function [hsa]() As String
            Return NameOf([hsa])
        End Function
        Public Shared Function [hsb]() As String
            Return NameOf([hsb])
        End Function
        Public Shared Function [hsc]() As String
            Return NameOf([hsc])
        End Function
        Public Shared Function [hsd]() As String
            Return NameOf([hsd])
        End Function
        Public Shared Function [hse]() As String
            Return NameOf([hse])
        End Function
        Public Shared Function [hsf]() As String
            Return NameOf([hsf])
        End Function
        Public Shared Function [hsg]() As String
            Return NameOf([hsg])
        End Function
        Public Shared Function [hsh]() As String
            Return NameOf([hsh])
        End Function
        Public Shared Function [hsi]() As String
            Return NameOf([hsi])
        End Function
        Public Shared Function [hsj]() As String
            Return NameOf([hsj])
        End Function
        Public Shared Function [hsk]() As String
            Return NameOf([hsk])
        End Function
        Public Shared Function [hsl]() As String
            Return NameOf([hsl])
        End Function
        Public Shared Function [hsm]() As String
            Return NameOf([hsm])
        End Function
        Public Shared Function [hsn]() As String
            Return NameOf([hsn])
        End Function
        Public Shared Function [hso]() As String
            Return NameOf([hso])
        End Function
        Public Shared Function [hsp]() As String
            Return NameOf([hsp])
        End Function
        Public Shared Function [hsq]() As String
            Return NameOf([hsq])
        End Function
        Public Shared Function [hsr]() As String
            Return NameOf([hsr])
        End Function
        Public Shared Function [hss]() As String
            Return NameOf([hss])
        End Function
        Public Shared Function [hst]() As String
            Return NameOf([hst])
        End Function
        Public Shared Function [hsu]() As String
            Return NameOf([hsu])
        End Function
        Public Shared Function [hsv]() As String
            Return NameOf([hsv])
        End Function
        Public Shared Function [hsw]() As String
            Return NameOf([hsw])
        End Function
        Public Shared Function [hsx]() As String
            Return NameOf([hsx])
        End Function
        Public Shared Function [hsy]() As String
            Return NameOf([hsy])
        End Function
        Public Shared Function [hsz]() As String
            Return NameOf([hsz])
        End Function
        Public Shared Function [hta]() As String
            Return NameOf([hta])
        End Function
        Public Shared Function [htb]() As String
            Return NameOf([htb])
        End Function
        Public Shared Function [htc]() As String
            Return NameOf([htc])
        End Function
        Public Shared Function [htd]() As String
            Return NameOf([htd])
        End Function
        Public Shared Function [hte]() As String
            Return NameOf([hte])
        End Function
        Public Shared Function [htf]() As String
            Return NameOf([htf])
        End Function
        Public Shared Function [htg]() As String
            Return NameOf([htg])
        End Function
        Public Shared Function [hth]() As String
            Return NameOf([hth])
        End Function
        Public Shared Function [hti]() As String
            Return NameOf([hti])
        End Function
        Public Shared Function [htj]() As String
            Return NameOf([htj])
        End Function
        Public Shared Function [htk]() As String
            Return NameOf([htk])
        End Function
        Public Shared Function [htl]() As String
            Return NameOf([htl])
        End Function
        Public Shared Function [htm]() As String
            Return NameOf([htm])
        End Function
        Public Shared Function [htn]() As String
            Return NameOf([htn])
        End Function
        Public Shared Function [hto]() As String
            Return NameOf([hto])
        End Function
        Public Shared Function [htp]() As String
            Return NameOf([htp])
        End Function
        Public Shared Function [htq]() As String
            Return NameOf([htq])
        End Function
        Public Shared Function [htr]() As String
            Return NameOf([htr])
        End Function
        Public Shared Function [hts]() As String
            Return NameOf([hts])
        End Function
        Public Shared Function [htt]() As String
            Return NameOf([htt])
        End Function
        Public Shared Function [htu]() As String
            Return NameOf([htu])
        End Function
        Public Shared Function [htv]() As String
            Return NameOf([htv])
        End Function
        Public Shared Function [htw]() As String
            Return NameOf([htw])
        End Function
        Public Shared Function [htx]() As String
            Return NameOf([htx])
        End Function
        Public Shared Function [hty]() As String
            Return NameOf([hty])
        End Function
        Public Shared Function [htz]() As String
            Return NameOf([htz])
        End Function
        Public Shared Function [hua]() As String
            Return NameOf([hua])
        End Function
        Public Shared Function [hub]() As String
            Return NameOf([hub])
        End Function
        Public Shared Function [huc]() As String
            Return NameOf([huc])
        End Function
        Public Shared Function [hud]() As String
            Return NameOf([hud])
        End Function
        Public Shared Function [hue]() As String
            Return NameOf([hue])
        End Function
        Public Shared Function [huf]() As String
            Return NameOf([huf])
        End Function
        Public Shared Function [hug]() As String
            Return NameOf([hug])
        End Function
        Public Shared Function [huh]() As String
            Return NameOf([huh])
        End Function
        Public Shared Function [hui]() As String
            Return NameOf([hui])
        End Function
        Public Shared Function [huj]() As String
            Return NameOf([huj])
        End Function
        Public Shared Function [huk]() As String
            Return NameOf([huk])
        End Function
        Public Shared Function [hul]() As String
            Return NameOf([hul])
        End Function
        Public Shared Function [hum]() As String
            Return NameOf([hum])
        End Function
        Public Shared Function [hun]() As String
            Return NameOf([hun])
        End Function
        Public Shared Function [huo]() As String
            Return NameOf([huo])
        End Function
        Public Shared Function [hup]() As String
            Return NameOf([hup])
        End Function
        Public Shared Function [huq]() As String
            Return NameOf([huq])
        End Function
        Public Shared Function [hur]() As String
            Return NameOf([hur])
        End Function
        Public Shared Function [hus]() As String
            Return NameOf([hus])
        End Function
        Public Shared Function [hut]() As String
            Return NameOf([hut])
        End Function
        Public Shared Function [huu]() As String
            Return NameOf([huu])
        End Function
        Public Shared Function [huv]() As String
            Return NameOf([huv])
        End Function
        Public Shared Function [huw]() As String
            Return NameOf([huw])
        End Function
        Public Shared Function [hux]() As String
            Return NameOf([hux])
        End Function
        Public Shared Function [huy]() As String
            Return NameOf([huy])
        End Function
        Public Shared Function [huz]() As String
            Return NameOf([huz])
        End Function
        Public Shared Function [hva]() As String
            Return NameOf([hva])
        End Function
        Public Shared Function [hvb]() As String
            Return NameOf([hvb])
        End Function
        Public Shared Function [hvc]() As String
            Return NameOf([hvc])
        End Function
        Public Shared Function [hvd]() As String
            Return NameOf([hvd])
        End Function
        Public Shared Function [hve]() As String
            Return NameOf([hve])
        End Function
        Public Shared Function [hvf]() As String
            Return NameOf([hvf])
        End Function
        Public Shared Function [hvg]() As String
            Return NameOf([hvg])
        End Function
        Public Shared Function [hvh]() As String
            Return NameOf([hvh])
        End Function
        Public Shared Function [hvi]() As String
            Return NameOf([hvi])
        End Function
        Public Shared Function [hvj]() As String
            Return NameOf([hvj])
        End Function
        Public Shared Function [hvk]() As String
            Return NameOf([hvk])
        End Function
        Public Shared Function [hvl]() As String
            Return NameOf([hvl])
        End Function
        Public Shared Function [hvm]() As String
            Return NameOf([hvm])
        End Function
        Public Shared Function [hvn]() As String
            Return NameOf([hvn])
        End Function
        Public Shared Function [hvo]() As String
            Return NameOf([hvo])
        End Function
        Public Shared Function [hvp]() As String
            Return NameOf([hvp])
        End Function
        Public Shared Function [hvq]() As String
            Return NameOf([hvq])
        End Function
        Public Shared Function [hvr]() As String
            Return NameOf([hvr])
        End Function
        Public Shared Function [hvs]() As String
            Return NameOf([hvs])
        End Function
        Public Shared Function [hvt]() As String
            Return NameOf([hvt])
        End Function
        Public Shared Function [hvu]() As String
            Return NameOf([hvu])
        End Function
        Public Shared Function [hvv]() As String
            Return NameOf([hvv])
        End Function
        Public Shared Function [hvw]() As String
            Return NameOf([hvw])
        End Function
        Public Shared Function [hvx]() As String
            Return NameOf([hvx])
        End Function
        Public Shared Function [hvy]() As String
            Return NameOf([hvy])
        End Function
        Public Shared Function [hvz]() As String
            Return NameOf([hvz])
        End Function
        Public Shared Function [hwa]() As String
            Return NameOf([hwa])
        End Function
        Public Shared Function [hwb]() As String
            Return NameOf([hwb])
        End Function
        Public Shared Function [hwc]() As String
            Return NameOf([hwc])
        End Function
        Public Shared Function [hwd]() As String
            Return NameOf([hwd])
        End Function
        Public Shared Function [hwe]() As String
            Return NameOf([hwe])
        End Function
        Public Shared Function [hwf]() As String
            Return NameOf([hwf])
        End Function
        Public Shared Function [hwg]() As String
            Return NameOf([hwg])
        End Function
        Public Shared Function [hwh]() As String
            Return NameOf([hwh])
        End Function
        Public Shared Function [hwi]() As String
            Return NameOf([hwi])
        End Function
        Public Shared Function [hwj]() As String
            Return NameOf([hwj])
        End Function
        Public Shared Function [hwk]() As String
            Return NameOf([hwk])
        End Function
        Public Shared Function [hwl]() As String
            Return NameOf([hwl])
        End Function
        Public Shared Function [hwm]() As String
            Return NameOf([hwm])
        End Function
        Public Shared Function [hwn]() As String
            Return NameOf([hwn])
        End Function
        Public Shared Function [hwo]() As String
            Return NameOf([hwo])
        End Function
        Public Shared Function [hwp]() As String
            Return NameOf([hwp])
        End Function
        Public Shared Function [hwq]() As String
            Return NameOf([hwq])
        End Function
        Public Shared Function [hwr]() As String
            Return NameOf([hwr])
        End Function
        Public Shared Function [hws]() As String
            Return NameOf([hws])
        End Function
        Public Shared Function [hwt]() As String
            Return NameOf([hwt])
        End Function
        Public Shared Function [hwu]() As String
            Return NameOf([hwu])
        End Function
        Public Shared Function [hwv]() As String
            Return NameOf([hwv])
        End Function
        Public Shared Function [hww]() As String
            Return NameOf([hww])
        End Function
        Public Shared Function [hwx]() As String
            Return NameOf([hwx])
        End Function
        Public Shared Function [hwy]() As String
            Return NameOf([hwy])
        End Function
        Public Shared Function [hwz]() As String
            Return NameOf([hwz])
        End Function
        Public Shared Function [hxa]() As String
            Return NameOf([hxa])
        End Function
        Public Shared Function [hxb]() As String
            Return NameOf([hxb])
        End Function
        Public Shared Function [hxc]() As String
            Return NameOf([hxc])
        End Function
        Public Shared Function [hxd]() As String
            Return NameOf([hxd])
        End Function
        Public Shared Function [hyk]() As String
            Return NameOf([hyk])
        End Function
        Public Shared Function [hyl]() As String
            Return NameOf([hyl])
        End Function
        Public Shared Function [hym]() As String
            Return NameOf([hym])
        End Function
        Public Shared Function [hyn]() As String
            Return NameOf([hyn])
        End Function
        Public Shared Function [hyo]() As String
            Return NameOf([hyo])
        End Function
        Public Shared Function [hyp]() As String
            Return NameOf([hyp])
        End Function
        Public Shared Function [hyq]() As String
            Return NameOf([hyq])
        End Function
        Public Shared Function [hyr]() As String
            Return NameOf([hyr])
        End Function
        Public Shared Function [hys]() As String
            Return NameOf([hys])
        End Function
        Public Shared Function [hyt]() As String
            Return NameOf([hyt])
        End Function
        Public Shared Function [hyu]() As String
            Return NameOf([hyu])
        End Function
        Public Shared Function [hyv]() As String
            Return NameOf([hyv])
        End Function
        Public Shared Function [hyw]() As String
            Return NameOf([hyw])
        End Function
        Public Shared Function [hyx]() As String
            Return NameOf([hyx])
        End Function
        Public Shared Function [hyy]() As String
            Return NameOf([hyy])
        End Function
        Public Shared Function [hyz]() As String
            Return NameOf([hyz])
        End Function
        Public Shared Function [hza]() As String
            Return NameOf([hza])
        End Function
        Public Shared Function [hzb]() As String
            Return NameOf([hzb])
        End Function
        Public Shared Function [hzc]() As String
            Return NameOf([hzc])
        End Function
        Public Shared Function [hzd]() As String
            Return NameOf([hzd])
        End Function
        Public Shared Function [hze]() As String
            Return NameOf([hze])
        End Function
        Public Shared Function [hzf]() As String
            Return NameOf([hzf])
        End Function
        Public Shared Function [hzg]() As String
            Return NameOf([hzg])
        End Function
        Public Shared Function [hzh]() As String
            Return NameOf([hzh])
        End Function
        Public Shared Function [hzi]() As String
            Return NameOf([hzi])
        End Function
        Public Shared Function [hzj]() As String
            Return NameOf([hzj])
        End Function
        Public Shared Function [hzk]() As String
            Return NameOf([hzk])
        End Function
        Public Shared Function [hzl]() As String
            Return NameOf([hzl])
        End Function
        Public Shared Function [hzm]() As String
            Return NameOf([hzm])
        End Function
        Public Shared Function [hzn]() As String
            Return NameOf([hzn])
        End Function
        Public Shared Function [hzo]() As String
            Return NameOf([hzo])
        End Function
        Public Shared Function [hzp]() As String
            Return NameOf([hzp])
        End Function
        Public Shared Function [hzq]() As String
            Return NameOf([hzq])
        End Function
        Public Shared Function [hzr]() As String
            Return NameOf([hzr])
        End Function
        Public Shared Function [hzs]() As String
            Return NameOf([hzs])
        End Function
        Public Shared Function [hzt]() As String
            Return NameOf([hzt])
        End Function
        Public Shared Function [hzu]() As String
            Return NameOf([hzu])
        End Function
        Public Shared Function [hzv]() As String
            Return NameOf([hzv])
        End Function
        Public Shared Function [hzw]() As String
            Return NameOf([hzw])
        End Function
        Public Shared Function [hzx]() As String
            Return NameOf([hzx])
        End Function
        Public Shared Function [hzy]() As String
            Return NameOf([hzy])
        End Function
        Public Shared Function [hzz]() As String
            Return NameOf([hzz])
        End Function
        Public Shared Function [iaa]() As String
            Return NameOf([iaa])
        End Function
        Public Shared Function [iab]() As String
            Return NameOf([iab])
        End Function
        Public Shared Function [iac]() As String
            Return NameOf([iac])
        End Function
        Public Shared Function [iad]() As String
            Return NameOf([iad])
        End Function
        Public Shared Function [iae]() As String
            Return NameOf([iae])
        End Function
        Public Shared Function [iaf]() As String
            Return NameOf([iaf])
        End Function
        Public Shared Function [iag]() As String
            Return NameOf([iag])
        End Function
        Public Shared Function [iah]() As String
            Return NameOf([iah])
        End Function
        Public Shared Function [iai]() As String
            Return NameOf([iai])
        End Function
        Public Shared Function [iaj]() As String
            Return NameOf([iaj])
        End Function
        Public Shared Function [iak]() As String
            Return NameOf([iak])
        End Function
        Public Shared Function [ial]() As String
            Return NameOf([ial])
        End Function
        Public Shared Function [iam]() As String
            Return NameOf([iam])
        End Function
        Public Shared Function [ian]() As String
            Return NameOf([ian])
        End Function
        Public Shared Function [iao]() As String
            Return NameOf([iao])
        End Function
        Public Shared Function [iap]() As String
            Return NameOf([iap])
        End Function
        Public Shared Function [iaq]() As String
            Return NameOf([iaq])
        End Function
        Public Shared Function [jow]() As String
            Return NameOf([jow])
        End Function
        Public Shared Function [jpd]() As String
            Return NameOf([jpd])
        End Function
        Public Shared Function [jpg]() As String
            Return NameOf([jpg])
        End Function
        Public Shared Function [jpk]() As String
            Return NameOf([jpk])
        End Function
        Public Shared Function [jpl]() As String
            Return NameOf([jpl])
        End Function
        Public Shared Function [jpm]() As String
            Return NameOf([jpm])
        End Function
        Public Shared Function [jpn]() As String
            Return NameOf([jpn])
        End Function
        Public Shared Function [jpo]() As String
            Return NameOf([jpo])
        End Function
        Public Shared Function [jpp]() As String
            Return NameOf([jpp])
        End Function
        Public Shared Function [jpv]() As String
            Return NameOf([jpv])
        End Function
        Public Shared Function [jpx]() As String
            Return NameOf([jpx])
        End Function
        Public Shared Function [jpy]() As String
            Return NameOf([jpy])
        End Function
        Public Shared Function [jpz]() As String
            Return NameOf([jpz])
        End Function
        Public Shared Function [objAdministrator]() As String
            Return NameOf([objAdministrator])
        End Function
        Public Shared Function [ªΕ]() As String
            Return NameOf([ªΕ])
        End Function
        Public Shared Function [ªΡ]() As String
            Return NameOf([ªΡ])
        End Function
        Public Shared Function [ªλ]() As String
            Return NameOf([ªλ])
        End Function
        Public Shared Function [ªμ]() As String
            Return NameOf([ªμ])
        End Function
        Public Shared Function [ªν]() As String
            Return NameOf([ªν])
        End Function
        Public Shared Function [ªξ]() As String
            Return NameOf([ªξ])
        End Function
        Public Shared Function [ªο]() As String
            Return NameOf([ªο])
        End Function
        Public Shared Function [ªπ]() As String
            Return NameOf([ªπ])
        End Function
        Public Shared Function [ªς]() As String
            Return NameOf([ªς])
        End Function
        Public Shared Function [ªσ]() As String
            Return NameOf([ªσ])
        End Function
        Public Shared Function [ªτ]() As String
            Return NameOf([ªτ])
        End Function
        Public Shared Function [ªυ]() As String
            Return NameOf([ªυ])
        End Function
        Public Shared Function [ªφ]() As String
            Return NameOf([ªφ])
        End Function
        Public Shared Function [ªχ]() As String
            Return NameOf([ªχ])
        End Function
        Public Shared Function [ªψ]() As String
            Return NameOf([ªψ])
        End Function
        Public Shared Function [ªω]() As String
            Return NameOf([ªω])
        End Function
        Public Shared Function [ªϊ]() As String
            Return NameOf([ªϊ])
        End Function
        Public Shared Function [ªϋ]() As String
            Return NameOf([ªϋ])
        End Function
        Public Shared Function [ªό]() As String
            Return NameOf([ªό])
        End Function
        Public Shared Function [ªύ]() As String
            Return NameOf([ªύ])
        End Function
        Public Shared Function [ªώ]() As String
            Return NameOf([ªώ])
        End Function
        Public Shared Function [ªЁ]() As String
            Return NameOf([ªЁ])
        End Function
        Public Shared Function [ªЂ]() As String
            Return NameOf([ªЂ])
        End Function
        Public Shared Function [ªЃ]() As String
            Return NameOf([ªЃ])
        End Function
        Public Shared Function [ªЄ]() As String
            Return NameOf([ªЄ])
        End Function
        Public Shared Function [ªЅ]() As String
            Return NameOf([ªЅ])
        End Function
        Public Shared Function [ªІ]() As String
            Return NameOf([ªІ])
        End Function
        Public Shared Function [ªЇ]() As String
            Return NameOf([ªЇ])
        End Function
        Public Shared Function [ªЈ]() As String
            Return NameOf([ªЈ])
        End Function
        Public Shared Function [ªЉ]() As String
            Return NameOf([ªЉ])
        End Function
        Public Shared Function [ªЊ]() As String
            Return NameOf([ªЊ])
        End Function
        Public Shared Function [ªЋ]() As String
            Return NameOf([ªЋ])
        End Function
        Public Shared Function [ªЌ]() As String
            Return NameOf([ªЌ])
        End Function
        Public Shared Function [ªЎ]() As String
            Return NameOf([ªЎ])
        End Function
        Public Shared Function [ªЏ]() As String
            Return NameOf([ªЏ])
        End Function
        Public Shared Function [ªА]() As String
            Return NameOf([ªА])
        End Function
        Public Shared Function [ªБ]() As String
            Return NameOf([ªБ])
        End Function
        Public Shared Function [ªВ]() As String
            Return NameOf([ªВ])
        End Function
        Public Shared Function [ªГ]() As String
            Return NameOf([ªГ])
        End Function
        Public Shared Function [ªД]() As String
            Return NameOf([ªД])
        End Function
        Public Shared Function [ªЕ]() As String
            Return NameOf([ªЕ])
        End Function
        Public Shared Function [ªЖ]() As String
            Return NameOf([ªЖ])
        End Function
        Public Shared Function [ªЗ]() As String
            Return NameOf([ªЗ])
        End Function
        Public Shared Function [ªИ]() As String
            Return NameOf([ªИ])
        End Function
        Public Shared Function [ªЙ]() As String
            Return NameOf([ªЙ])
        End Function
        Public Shared Function [ªК]() As String
            Return NameOf([ªК])
        End Function
        Public Shared Function [ªЛ]() As String
            Return NameOf([ªЛ])
        End Function
        Public Shared Function [ªМ]() As String
            Return NameOf([ªМ])
        End Function
        Public Shared Function [ªН]() As String
            Return NameOf([ªН])
        End Function
        Public Shared Function [ªО]() As String
            Return NameOf([ªО])
        End Function
        Public Shared Function [ªП]() As String
            Return NameOf([ªП])
        End Function
        Public Shared Function [ªР]() As String
            Return NameOf([ªР])
        End Function
        Public Shared Function [ªС]() As String
            Return NameOf([ªС])
        End Function
        Public Shared Function [ªТ]() As String
            Return NameOf([ªТ])
        End Function
        Public Shared Function [ªУ]() As String
            Return NameOf([ªУ])
        End Function
        Public Shared Function [ªФ]() As String
            Return NameOf([ªФ])
        End Function
        Public Shared Function [ªЦ]() As String
            Return NameOf([ªЦ])
        End Function
        Public Shared Function [ªЧ]() As String
            Return NameOf([ªЧ])
        End Function
        Public Shared Function [ªШ]() As String
            Return NameOf([ªШ])
        End Function
        Public Shared Function [ªЩ]() As String
            Return NameOf([ªЩ])
        End Function
        Public Shared Function [ªЪ]() As String
            Return NameOf([ªЪ])
        End Function
        Public Shared Function [ªЫ]() As String
            Return NameOf([ªЫ])
        End Function
        Public Shared Function [ªЬ]() As String
            Return NameOf([ªЬ])
        End Function
        Public Shared Function [ªЭ]() As String
            Return NameOf([ªЭ])
        End Function
        Public Shared Function [ªЮ]() As String
            Return NameOf([ªЮ])
        End Function
        Public Shared Function [ªЯ]() As String
            Return NameOf([ªЯ])
        End Function
        Public Shared Function [ªҐ]() As String
            Return NameOf([ªҐ])
        End Function
        Public Shared Function [ªҒ]() As String
            Return NameOf([ªҒ])
        End Function
        Public Shared Function [ªҖ]() As String
            Return NameOf([ªҖ])
        End Function
        Public Shared Function [ªҚ]() As String
            Return NameOf([ªҚ])
        End Function
        Public Shared Function [ªҜ]() As String
            Return NameOf([ªҜ])
        End Function
        Public Shared Function [ªҢ]() As String
            Return NameOf([ªҢ])
        End Function
        Public Shared Function [ªҮ]() As String
            Return NameOf([ªҮ])
        End Function
        Public Shared Function [ªҰ]() As String
            Return NameOf([ªҰ])
        End Function
        Public Shared Function [ªҲ]() As String
            Return NameOf([ªҲ])
        End Function
        Public Shared Function [ªҸ]() As String
            Return NameOf([ªҸ])
        End Function
        Public Shared Function [ªҺ]() As String
            Return NameOf([ªҺ])
        End Function
        Public Shared Function [ªӘ]() As String
            Return NameOf([ªӘ])
        End Function
        Public Shared Function [ªӨ]() As String
            Return NameOf([ªӨ])
        End Function
        Public Shared Function [µª]() As String
            Return NameOf([µª])
        End Function
        Public Shared Function [µµ]() As String
            Return NameOf([µµ])
        End Function
        Public Shared Function [µº]() As String
            Return NameOf([µº])
        End Function
        Public Shared Function [µΈ]() As String
            Return NameOf([µΈ])
        End Function
        Public Shared Function [µΉ]() As String
            Return NameOf([µΉ])
        End Function
        Public Shared Function [µΠ]() As String
            Return NameOf([µΠ])
        End Function
        Public Shared Function [µΦ]() As String
            Return NameOf([µΦ])
        End Function
        Public Shared Function [µΩ]() As String
            Return NameOf([µΩ])
        End Function
        Public Shared Function [µί]() As String
            Return NameOf([µί])
        End Function
        Public Shared Function [µΰ]() As String
            Return NameOf([µΰ])
        End Function
        Public Shared Function [ΐ]() As String
            Return NameOf([ΐ])
        End Function
        Public Shared Function [Δ]() As String
            Return NameOf([Δ])
        End Function
        Public Shared Function [Ζ]() As String
            Return NameOf([Ζ])
        End Function
        Public Shared Function [ώ]() As String
            Return NameOf([ώ])
        End Function
        Public Shared Function [Е]() As String
            Return NameOf([Е])
        End Function
        Public Shared Function [К]() As String
            Return NameOf([К])
        End Function
        Public Shared Function [Т]() As String
            Return NameOf([Т])
        End Function
        Public Shared Function [Ш]() As String
            Return NameOf([Ш])
        End Function
        Public Shared Function [Ы]() As String
            Return NameOf([Ы])
        End Function
        Public Shared Function [ф]() As String
            Return NameOf([ф])
        End Function
        Public Shared Function [щ]() As String
            Return NameOf([щ])
        End Function
        Public Shared Function [ё]() As String
            Return NameOf([ё])
        End Function
        Public Shared Function [ү]() As String
            Return NameOf([ү])
        End Function
    End Class
End Namespace
