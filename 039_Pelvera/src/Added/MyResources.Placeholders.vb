' My.Resources members that the code reads and that no resource file of the part holds: a string resource returns
' its own name (a file extension that the code compares with a file name: that extension), an image a blank placeholder bitmap (placeholders).
Namespace My.Resources
    Partial Module Resources
        Public ReadOnly Property [ASSIGN_CONTENT_TYPE_FIELD_TO_ITEMS]() As String
            Get
            Return NameOf([ASSIGN_CONTENT_TYPE_FIELD_TO_ITEMS])
            End Get
        End Property
        Public ReadOnly Property [ASSIGN_CONTENT_TYPE_TO_ITEMS]() As String
            Get
            Return NameOf([ASSIGN_CONTENT_TYPE_TO_ITEMS])
            End Get
        End Property
        Public ReadOnly Property [AboutBox1]() As String
            Get
            Return NameOf([AboutBox1])
            End Get
        End Property
        Public ReadOnly Property [AboutBox2]() As String
            Get
            Return NameOf([AboutBox2])
            End Get
        End Property
        Public ReadOnly Property [AccountText]() As String
            Get
            Return NameOf([AccountText])
            End Get
        End Property
        Public ReadOnly Property [ActionOption0]() As String
            Get
            Return NameOf([ActionOption0])
            End Get
        End Property
        Public ReadOnly Property [ActionOption1]() As String
            Get
            Return NameOf([ActionOption1])
            End Get
        End Property
        Public ReadOnly Property [ActionOption3]() As String
            Get
            Return NameOf([ActionOption3])
            End Get
        End Property
        Public ReadOnly Property [ActionOption4]() As String
            Get
            Return NameOf([ActionOption4]) & " {0} {1}"
            End Get
        End Property
        Public ReadOnly Property [ActionOption5]() As String
            Get
            Return NameOf([ActionOption5])
            End Get
        End Property
        Public ReadOnly Property [ActionOptionFileName]() As String
            Get
            Return NameOf([ActionOptionFileName])
            End Get
        End Property
        Public ReadOnly Property [ActionOptionName]() As String
            Get
            Return NameOf([ActionOptionName])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileErrorInsertValues]() As String
            Get
            Return NameOf([ActivityFileErrorInsertValues])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileErrors]() As String
            Get
            Return NameOf([ActivityFileErrors])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileResultForX301InsertValues]() As String
            Get
            Return NameOf([ActivityFileResultForX301InsertValues])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileResultInsertValues]() As String
            Get
            Return NameOf([ActivityFileResultInsertValues])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileResults]() As String
            Get
            Return NameOf([ActivityFileResults])
            End Get
        End Property
        Public ReadOnly Property [ActivityFileResultsForX301]() As String
            Get
            Return NameOf([ActivityFileResultsForX301])
            End Get
        End Property
        Public ReadOnly Property [ActivityResultBaseName]() As String
            Get
            Return NameOf([ActivityResultBaseName])
            End Get
        End Property
        Public ReadOnly Property [AddAlwayasNotPartofSameDocumentLib]() As String
            Get
            Return NameOf([AddAlwayasNotPartofSameDocumentLib])
            End Get
        End Property
        Public ReadOnly Property [AddAlwayasPartofSameDocumentLib]() As String
            Get
            Return NameOf([AddAlwayasPartofSameDocumentLib])
            End Get
        End Property
        Public ReadOnly Property [AddStaticValue]() As String
            Get
            Return NameOf([AddStaticValue])
            End Get
        End Property
        Public ReadOnly Property [Alerts]() As String
            Get
            Return NameOf([Alerts])
            End Get
        End Property
        Public ReadOnly Property [AllColumnsandContentType]() As String
            Get
            Return NameOf([AllColumnsandContentType])
            End Get
        End Property
        Public ReadOnly Property [AllText]() As String
            Get
            Return NameOf([AllText])
            End Get
        End Property
        Public ReadOnly Property [AllViews]() As String
            Get
            Return NameOf([AllViews])
            End Get
        End Property
        Public ReadOnly Property [Allow]() As String
            Get
            Return NameOf([Allow])
            End Get
        End Property
        Public ReadOnly Property [Allversion]() As String
            Get
            Return NameOf([Allversion])
            End Get
        End Property
        Public ReadOnly Property [AppendDestinationFillInFieldAppendingOptionText]() As String
            Get
            Return NameOf([AppendDestinationFillInFieldAppendingOptionText])
            End Get
        End Property
        Public ReadOnly Property [AppendSourceFillInFieldAppendingOptionText]() As String
            Get
            Return NameOf([AppendSourceFillInFieldAppendingOptionText])
            End Get
        End Property
        Public ReadOnly Property [AppendingColumnFormat]() As String
            Get
            Return NameOf([AppendingColumnFormat]) & " {0}"
            End Get
        End Property
        Public ReadOnly Property [ApplyActionTo]() As String
            Get
            Return NameOf([ApplyActionTo])
            End Get
        End Property
        Public ReadOnly Property [ApplyDefaultList]() As String
            Get
            Return NameOf([ApplyDefaultList])
            End Get
        End Property
        Public ReadOnly Property [ApplyNone]() As String
            Get
            Return NameOf([ApplyNone])
            End Get
        End Property
        Public ReadOnly Property [ApplyNoneContentType]() As String
            Get
            Return NameOf([ApplyNoneContentType])
            End Get
        End Property
        Public ReadOnly Property [ApplyNoneForContentType]() As String
            Get
            Return NameOf([ApplyNoneForContentType])
            End Get
        End Property
        Public ReadOnly Property [ApplySourceValue]() As String
            Get
            Return NameOf([ApplySourceValue])
            End Get
        End Property
        Public ReadOnly Property [ApplyStaticValues]() As String
            Get
            Return NameOf([ApplyStaticValues])
            End Get
        End Property
        Public ReadOnly Property [Ask_To_Enter_Hidden_Sheet_Name]() As String
            Get
            Return NameOf([Ask_To_Enter_Hidden_Sheet_Name])
            End Get
        End Property
        Public ReadOnly Property [Ask_To_Enter_Hidden_Sheet_Title]() As String
            Get
            Return NameOf([Ask_To_Enter_Hidden_Sheet_Title])
            End Get
        End Property
        Public ReadOnly Property [AssociatedFieldSelectExpression]() As String
            Get
            Return NameOf([AssociatedFieldSelectExpression])
            End Get
        End Property
        Public ReadOnly Property [AssociatedField_Column_Mapping]() As String
            Get
            Return NameOf([AssociatedField_Column_Mapping])
            End Get
        End Property
        Public ReadOnly Property [AssociatedField_list_title]() As String
            Get
            Return NameOf([AssociatedField_list_title])
            End Get
        End Property
        Public ReadOnly Property [BCSSheetName]() As String
            Get
            Return NameOf([BCSSheetName])
            End Get
        End Property
        Public ReadOnly Property [BCSUrl]() As String
            Get
            Return NameOf([BCSUrl])
            End Get
        End Property
        Public ReadOnly Property [BackupRestoreText]() As String
            Get
            Return NameOf([BackupRestoreText])
            End Get
        End Property
        Public ReadOnly Property [BatchDestinationCredential]() As String
            Get
            Return NameOf([BatchDestinationCredential])
            End Get
        End Property
        Public ReadOnly Property [BatchSourceCredential]() As String
            Get
            Return NameOf([BatchSourceCredential])
            End Get
        End Property
        Public ReadOnly Property [BulkExportVersionView]() As String
            Get
            Return NameOf([BulkExportVersionView])
            End Get
        End Property
        Public ReadOnly Property [BulkImportOverwriteText]() As String
            Get
            Return NameOf([BulkImportOverwriteText])
            End Get
        End Property
        Public ReadOnly Property [BulkOverwriteOptions]() As String
            Get
            Return NameOf([BulkOverwriteOptions])
            End Get
        End Property
        Public ReadOnly Property [COMMAND_CONNECT]() As String
            Get
            Return NameOf([COMMAND_CONNECT])
            End Get
        End Property
        Public ReadOnly Property [COMMAND_UPDATE_STATUS]() As String
            Get
            Return NameOf([COMMAND_UPDATE_STATUS])
            End Get
        End Property
        Public ReadOnly Property [COMMAND_VERIFY_ALL]() As String
            Get
            Return NameOf([COMMAND_VERIFY_ALL])
            End Get
        End Property
        Public ReadOnly Property [CONTENT_TYPE]() As String
            Get
            Return NameOf([CONTENT_TYPE])
            End Get
        End Property
        Public ReadOnly Property [CONTENT_TYPE_EMPTY_MESSAGE]() As String
            Get
            Return NameOf([CONTENT_TYPE_EMPTY_MESSAGE])
            End Get
        End Property
        Public ReadOnly Property [CONTENT_TYPE_MUST_BE_ASSIGNED_MESSAGE]() As String
            Get
            Return NameOf([CONTENT_TYPE_MUST_BE_ASSIGNED_MESSAGE])
            End Get
        End Property
        Public ReadOnly Property [CONTENT_TYPE_NAME]() As String
            Get
            Return NameOf([CONTENT_TYPE_NAME])
            End Get
        End Property
        Public ReadOnly Property [CONTENT_TYPE_VIEW]() As String
            Get
            Return NameOf([CONTENT_TYPE_VIEW])
            End Get
        End Property
        Public ReadOnly Property [CaptureColumnDataFromFileTypeName]() As String
            Get
            Return NameOf([CaptureColumnDataFromFileTypeName])
            End Get
        End Property
        Public ReadOnly Property [ChangesFromLabel]() As String
            Get
            Return NameOf([ChangesFromLabel])
            End Get
        End Property
        Public ReadOnly Property [ChoosenColumnsAndContentType]() As String
            Get
            Return NameOf([ChoosenColumnsAndContentType])
            End Get
        End Property
        Public ReadOnly Property [Classification]() As String
            Get
            Return NameOf([Classification])
            End Get
        End Property
        Public ReadOnly Property [ClassificationEntityColumnName]() As String
            Get
            Return NameOf([ClassificationEntityColumnName])
            End Get
        End Property
        Public ReadOnly Property [Column]() As String
            Get
            Return NameOf([Column])
            End Get
        End Property
        Public ReadOnly Property [ColumnContent]() As String
            Get
            Return NameOf([ColumnContent])
            End Get
        End Property
        Public ReadOnly Property [ColumnCreationOption]() As String
            Get
            Return NameOf([ColumnCreationOption])
            End Get
        End Property
        Public ReadOnly Property [ColumnCreationTemplateName]() As String
            Get
            Return NameOf([ColumnCreationTemplateName])
            End Get
        End Property
        Public ReadOnly Property [ColumnCreationtuple]() As String
            Get
            Return NameOf([ColumnCreationtuple])
            End Get
        End Property
        Public ReadOnly Property [ColumnDetails]() As String
            Get
            Return NameOf([ColumnDetails])
            End Get
        End Property
        Public ReadOnly Property [ColumnMappingTemplate]() As String
            Get
            Return NameOf([ColumnMappingTemplate])
            End Get
        End Property
        Public ReadOnly Property [ColumnNoOverride]() As String
            Get
            Return NameOf([ColumnNoOverride])
            End Get
        End Property
        Public ReadOnly Property [ColumnOverride]() As String
            Get
            Return NameOf([ColumnOverride])
            End Get
        End Property
        Public ReadOnly Property [ColumnRuleString]() As String
            Get
            Return NameOf([ColumnRuleString]) & " {0}"
            End Get
        End Property
        Public ReadOnly Property [ColumnTemplate]() As String
            Get
            Return NameOf([ColumnTemplate])
            End Get
        End Property
        Public ReadOnly Property [ColumnWindowTitle]() As String
            Get
            Return NameOf([ColumnWindowTitle])
            End Get
        End Property
        Public ReadOnly Property [Column_Mapping]() As String
            Get
            Return NameOf([Column_Mapping])
            End Get
        End Property
        Public ReadOnly Property [Columns]() As String
            Get
            Return NameOf([Columns])
            End Get
        End Property
        Public ReadOnly Property [Comment]() As String
            Get
            Return NameOf([Comment])
            End Get
        End Property
        Public ReadOnly Property [CommentBuilder]() As String
            Get
            Return NameOf([CommentBuilder])
            End Get
        End Property
        Public ReadOnly Property [CommentValue]() As String
            Get
            Return NameOf([CommentValue])
            End Get
        End Property
        Public ReadOnly Property [Commentaddition]() As String
            Get
            Return NameOf([Commentaddition])
            End Get
        End Property
        Public ReadOnly Property [ContainsDefaultFolderError]() As String
            Get
            Return NameOf([ContainsDefaultFolderError])
            End Get
        End Property
        Public ReadOnly Property [ContentType]() As String
            Get
            Return NameOf([ContentType])
            End Get
        End Property
        Public ReadOnly Property [ContentTypeLabel]() As String
            Get
            Return NameOf([ContentTypeLabel])
            End Get
        End Property
        Public ReadOnly Property [ContentTypeSelectExpression]() As String
            Get
            Return NameOf([ContentTypeSelectExpression])
            End Get
        End Property
        Public ReadOnly Property [ContinueandCheckBackin]() As String
            Get
            Return NameOf([ContinueandCheckBackin])
            End Get
        End Property
        Public ReadOnly Property [ConvertDocumentTaskLabel]() As String
            Get
            Return NameOf([ConvertDocumentTaskLabel])
            End Get
        End Property
        Public ReadOnly Property [ConvertDocumentTaskTypeName]() As String
            Get
            Return NameOf([ConvertDocumentTaskTypeName])
            End Get
        End Property
        Public ReadOnly Property [CopyRule]() As String
            Get
            Return NameOf([CopyRule])
            End Get
        End Property
        Public ReadOnly Property [CopyTemplate]() As String
            Get
            Return NameOf([CopyTemplate])
            End Get
        End Property
        Public ReadOnly Property [Copyafternametext]() As String
            Get
            Return NameOf([Copyafternametext])
            End Get
        End Property
        Public ReadOnly Property [Copybeforenametext]() As String
            Get
            Return NameOf([Copybeforenametext])
            End Get
        End Property
        Public ReadOnly Property [CreateCopyPostFix]() As String
            Get
            Return NameOf([CreateCopyPostFix])
            End Get
        End Property
        Public ReadOnly Property [CreateMappingTemplate]() As String
            Get
            Return NameOf([CreateMappingTemplate])
            End Get
        End Property
        Public ReadOnly Property [CreateResultSheet]() As String
            Get
            Return NameOf([CreateResultSheet])
            End Get
        End Property
        Public ReadOnly Property [CreateSheetColumnDef]() As String
            Get
            Return NameOf([CreateSheetColumnDef])
            End Get
        End Property
        Public ReadOnly Property [CreateSheetColumnDefForX301]() As String
            Get
            Return NameOf([CreateSheetColumnDefForX301])
            End Get
        End Property
        Public ReadOnly Property [CreateSheetErrorColumnDef]() As String
            Get
            Return NameOf([CreateSheetErrorColumnDef])
            End Get
        End Property
        Public ReadOnly Property [CreateSheetQuery]() As String
            Get
            Return NameOf([CreateSheetQuery])
            End Get
        End Property
        Public ReadOnly Property [CreateTopLevelSite]() As String
            Get
            Return NameOf([CreateTopLevelSite])
            End Get
        End Property
        Public ReadOnly Property [CreateTopLevelSiteUnderTheLocation]() As String
            Get
            Return NameOf([CreateTopLevelSiteUnderTheLocation])
            End Get
        End Property
        Public ReadOnly Property [CreateTopLevelSiteUnderTheLocationCheckboxLabel]() As String
            Get
            Return NameOf([CreateTopLevelSiteUnderTheLocationCheckboxLabel])
            End Get
        End Property
        Public ReadOnly Property [CreateUnavailableFolder]() As String
            Get
            Return NameOf([CreateUnavailableFolder])
            End Get
        End Property
        Public ReadOnly Property [CreateUnavailableSite]() As String
            Get
            Return NameOf([CreateUnavailableSite])
            End Get
        End Property
        Public ReadOnly Property [CreatedBy]() As String
            Get
            Return NameOf([CreatedBy])
            End Get
        End Property
        Public ReadOnly Property [CreatedDate]() As String
            Get
            Return NameOf([CreatedDate])
            End Get
        End Property
        Public ReadOnly Property [Credentials]() As String
            Get
            Return NameOf([Credentials])
            End Get
        End Property
        Public ReadOnly Property [CustomTheme]() As String
            Get
            Return NameOf([CustomTheme])
            End Get
        End Property
        Public ReadOnly Property [DbLastUpdatedDate]() As String
            Get
            Return NameOf([DbLastUpdatedDate])
            End Get
        End Property
        Public ReadOnly Property [DefaultFolderError]() As String
            Get
            Return NameOf([DefaultFolderError])
            End Get
        End Property
        Public ReadOnly Property [DefaultHomePageSelected]() As String
            Get
            Return NameOf([DefaultHomePageSelected])
            End Get
        End Property
        Public ReadOnly Property [DefaultList]() As String
            Get
            Return NameOf([DefaultList])
            End Get
        End Property
        Public ReadOnly Property [DefaultValue]() As String
            Get
            Return NameOf([DefaultValue])
            End Get
        End Property
        Public ReadOnly Property [DefinebyFilepathmapping]() As String
            Get
            Return NameOf([DefinebyFilepathmapping])
            End Get
        End Property
        Public ReadOnly Property [Delimited_File_Format_Example]() As String
            Get
            Return NameOf([Delimited_File_Format_Example])
            End Get
        End Property
        Public ReadOnly Property [DesignationColumnName]() As String
            Get
            Return NameOf([DesignationColumnName])
            End Get
        End Property
        Public ReadOnly Property [DestinationConfiguration]() As String
            Get
            Return NameOf([DestinationConfiguration])
            End Get
        End Property
        Public ReadOnly Property [DestinationDeatils]() As String
            Get
            Return NameOf([DestinationDeatils])
            End Get
        End Property
        Public ReadOnly Property [DestinationDomain]() As String
            Get
            Return NameOf([DestinationDomain])
            End Get
        End Property
        Public ReadOnly Property [DestinationDomainUser]() As String
            Get
            Return NameOf([DestinationDomainUser])
            End Get
        End Property
        Public ReadOnly Property [DestinationPermission]() As String
            Get
            Return NameOf([DestinationPermission])
            End Get
        End Property
        Public ReadOnly Property [DestinationUser]() As String
            Get
            Return NameOf([DestinationUser])
            End Get
        End Property
        Public ReadOnly Property [DetailedActivityBanner]() As String
            Get
            Return NameOf([DetailedActivityBanner])
            End Get
        End Property
        Public ReadOnly Property [DetailedActivityCaption]() As String
            Get
            Return NameOf([DetailedActivityCaption])
            End Get
        End Property
        Public ReadOnly Property [DetailedActivityDescription]() As String
            Get
            Return NameOf([DetailedActivityDescription])
            End Get
        End Property
        Public ReadOnly Property [DetailedReportName]() As String
            Get
            Return NameOf([DetailedReportName])
            End Get
        End Property
        Public ReadOnly Property [DifferencePasteStubText]() As String
            Get
            Return NameOf([DifferencePasteStubText])
            End Get
        End Property
        Public ReadOnly Property [DifferentPermissionText]() As String
            Get
            Return NameOf([DifferentPermissionText])
            End Get
        End Property
        Public ReadOnly Property [DistributeFolderTypeName]() As String
            Get
            Return NameOf([DistributeFolderTypeName])
            End Get
        End Property
        Public ReadOnly Property [DistributefolderTaskTypeName]() As String
            Get
            Return NameOf([DistributefolderTaskTypeName])
            End Get
        End Property
        Public ReadOnly Property [DoNotAllow]() As String
            Get
            Return NameOf([DoNotAllow])
            End Get
        End Property
        Public ReadOnly Property [DoNotImportAnyContentWS]() As String
            Get
            Return NameOf([DoNotImportAnyContentWS])
            End Get
        End Property
        Public ReadOnly Property [DoNotIncludeSharepointAttachmentsText]() As String
            Get
            Return NameOf([DoNotIncludeSharepointAttachmentsText])
            End Get
        End Property
        Public ReadOnly Property [DoNotMigrateUsingStub]() As String
            Get
            Return NameOf([DoNotMigrateUsingStub])
            End Get
        End Property
        Public ReadOnly Property [DocEntityColumnName]() As String
            Get
            Return NameOf([DocEntityColumnName])
            End Get
        End Property
        Public ReadOnly Property [DocumentEntity]() As String
            Get
            Return NameOf([DocumentEntity])
            End Get
        End Property
        Public ReadOnly Property [DocumentStatusLabel]() As String
            Get
            Return NameOf([DocumentStatusLabel])
            End Get
        End Property
        Public ReadOnly Property [DocumentVersionHistoryLimitTitle]() As String
            Get
            Return NameOf([DocumentVersionHistoryLimitTitle])
            End Get
        End Property
        Public ReadOnly Property [DocumwntStatusTitleName]() As String
            Get
            Return NameOf([DocumwntStatusTitleName])
            End Get
        End Property
        Public ReadOnly Property [Doesnotallow]() As String
            Get
            Return NameOf([Doesnotallow])
            End Get
        End Property
        Public ReadOnly Property [Doesnotexportversion]() As String
            Get
            Return NameOf([Doesnotexportversion])
            End Get
        End Property
        Public ReadOnly Property [DomainMappingTemplate]() As String
            Get
            Return NameOf([DomainMappingTemplate])
            End Get
        End Property
        Public ReadOnly Property [DonotImportContent]() As String
            Get
            Return NameOf([DonotImportContent])
            End Get
        End Property
        Public ReadOnly Property [ElapsedTimeFormat]() As String
            Get
            Return NameOf([ElapsedTimeFormat]) & " {0} {1} {2}"
            End Get
        End Property
        Public ReadOnly Property [ElementColumnName]() As String
            Get
            Return NameOf([ElementColumnName])
            End Get
        End Property
        Public ReadOnly Property [ElementDesign]() As String
            Get
            Return NameOf([ElementDesign])
            End Get
        End Property
        Public ReadOnly Property [ElementName]() As String
            Get
            Return NameOf([ElementName])
            End Get
        End Property
        Public ReadOnly Property [EmptyNameError]() As String
            Get
            Return NameOf([EmptyNameError])
            End Get
        End Property
        Public ReadOnly Property [ErrorActivityCaption]() As String
            Get
            Return NameOf([ErrorActivityCaption])
            End Get
        End Property
        Public ReadOnly Property [ErrorMessage_FILE_NAME_FIELD]() As String
            Get
            Return NameOf([ErrorMessage_FILE_NAME_FIELD])
            End Get
        End Property
        Public ReadOnly Property [ErrorMessage_LOOKUP_FILE_INVALID_DATA]() As String
            Get
            Return NameOf([ErrorMessage_LOOKUP_FILE_INVALID_DATA])
            End Get
        End Property
        Public ReadOnly Property [ErrorReportBanner]() As String
            Get
            Return NameOf([ErrorReportBanner])
            End Get
        End Property
        Public ReadOnly Property [ErrorReportName]() As String
            Get
            Return NameOf([ErrorReportName])
            End Get
        End Property
        Public ReadOnly Property [ErroredActivityBanner]() As String
            Get
            Return NameOf([ErroredActivityBanner])
            End Get
        End Property
        Public ReadOnly Property [ErroredActivityWarningDescription]() As String
            Get
            Return NameOf([ErroredActivityWarningDescription])
            End Get
        End Property
        Public ReadOnly Property [ExcelExtension]() As String
            Get
            Return ".xls"
            End Get
        End Property
        Public ReadOnly Property [ExcelOpenXmlExtension]() As String
            Get
            Return ".xlsx"
            End Get
        End Property
        Public ReadOnly Property [Excel_File_Format_Example]() As String
            Get
            Return NameOf([Excel_File_Format_Example])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ColumnExclusionIdentifier]() As String
            Get
            Return NameOf([ExclusionList_ColumnExclusionIdentifier])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ColumnExclusionListTip]() As String
            Get
            Return NameOf([ExclusionList_ColumnExclusionListTip])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ColumnExclusionList_Text]() As String
            Get
            Return NameOf([ExclusionList_ColumnExclusionList_Text])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ViewExclusionIdentifier]() As String
            Get
            Return NameOf([ExclusionList_ViewExclusionIdentifier])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ViewExclusionListTip]() As String
            Get
            Return NameOf([ExclusionList_ViewExclusionListTip])
            End Get
        End Property
        Public ReadOnly Property [ExclusionList_ViewExclusionList_Text]() As String
            Get
            Return NameOf([ExclusionList_ViewExclusionList_Text])
            End Get
        End Property
        Public ReadOnly Property [ExecutionTime]() As String
            Get
            Return NameOf([ExecutionTime])
            End Get
        End Property
        Public ReadOnly Property [ExportBCSTaskToolLabel]() As String
            Get
            Return NameOf([ExportBCSTaskToolLabel])
            End Get
        End Property
        Public ReadOnly Property [ExportBCSTypeName]() As String
            Get
            Return NameOf([ExportBCSTypeName])
            End Get
        End Property
        Public ReadOnly Property [ExportExternalFileBrowsertitle]() As String
            Get
            Return NameOf([ExportExternalFileBrowsertitle])
            End Get
        End Property
        Public ReadOnly Property [ExportFormTypeName]() As String
            Get
            Return NameOf([ExportFormTypeName])
            End Get
        End Property
        Public ReadOnly Property [ExportItem1]() As String
            Get
            Return NameOf([ExportItem1])
            End Get
        End Property
        Public ReadOnly Property [ExportItem2]() As String
            Get
            Return NameOf([ExportItem2])
            End Get
        End Property
        Public ReadOnly Property [ExportItem3]() As String
            Get
            Return NameOf([ExportItem3])
            End Get
        End Property
        Public ReadOnly Property [ExportItems]() As String
            Get
            Return NameOf([ExportItems])
            End Get
        End Property
        Public ReadOnly Property [ExportListContentTypeName]() As String
            Get
            Return NameOf([ExportListContentTypeName])
            End Get
        End Property
        Public ReadOnly Property [ExportOperationNavigationText]() As String
            Get
            Return NameOf([ExportOperationNavigationText])
            End Get
        End Property
        Public ReadOnly Property [ExportTaskLabel]() As String
            Get
            Return NameOf([ExportTaskLabel])
            End Get
        End Property
        Public ReadOnly Property [ExportTreeTaskTypeName]() As String
            Get
            Return NameOf([ExportTreeTaskTypeName])
            End Get
        End Property
        Public ReadOnly Property [ExportUserInfoTaskTypeName]() As String
            Get
            Return NameOf([ExportUserInfoTaskTypeName])
            End Get
        End Property
        Public ReadOnly Property [ExportWebPartsTypeName]() As String
            Get
            Return NameOf([ExportWebPartsTypeName])
            End Get
        End Property
        Public ReadOnly Property [Exportspositives]() As String
            Get
            Return NameOf([Exportspositives])
            End Get
        End Property
        Public ReadOnly Property [ExternalContentTypeBDC]() As String
            Get
            Return NameOf([ExternalContentTypeBDC])
            End Get
        End Property
        Public ReadOnly Property [ExternalContentTypeCSV]() As String
            Get
            Return NameOf([ExternalContentTypeCSV])
            End Get
        End Property
        Public ReadOnly Property [ExternalContentTypeSFDB]() As String
            Get
            Return NameOf([ExternalContentTypeSFDB])
            End Get
        End Property
        Public ReadOnly Property [ExternalContentType_list_title]() As String
            Get
            Return NameOf([ExternalContentType_list_title])
            End Get
        End Property
        Public ReadOnly Property [ExtractColumnDataText]() As String
            Get
            Return NameOf([ExtractColumnDataText])
            End Get
        End Property
        Public ReadOnly Property [ExtractionError_title]() As String
            Get
            Return NameOf([ExtractionError_title])
            End Get
        End Property
        Public ReadOnly Property [ExtractionErrorsAvailable]() As String
            Get
            Return NameOf([ExtractionErrorsAvailable])
            End Get
        End Property
        Public ReadOnly Property [ExtractionErrorsNotAvailable]() As String
            Get
            Return NameOf([ExtractionErrorsNotAvailable])
            End Get
        End Property
        Public ReadOnly Property [FIND_AND_SELECT_METADATA_INDEX_ERROR_SOURCE]() As String
            Get
            Return NameOf([FIND_AND_SELECT_METADATA_INDEX_ERROR_SOURCE])
            End Get
        End Property
        Public ReadOnly Property [False]() As String
            Get
            Return NameOf([False])
            End Get
        End Property
        Public ReadOnly Property [FileContentType]() As String
            Get
            Return NameOf([FileContentType])
            End Get
        End Property
        Public ReadOnly Property [FileContentTypeValue]() As String
            Get
            Return NameOf([FileContentTypeValue])
            End Get
        End Property
        Public ReadOnly Property [FileDetails]() As String
            Get
            Return NameOf([FileDetails])
            End Get
        End Property
        Public ReadOnly Property [FileKey]() As String
            Get
            Return NameOf([FileKey])
            End Get
        End Property
        Public ReadOnly Property [FileModifiedDate]() As String
            Get
            Return NameOf([FileModifiedDate])
            End Get
        End Property
        Public ReadOnly Property [FileModifiedDateColumnName]() As String
            Get
            Return NameOf([FileModifiedDateColumnName])
            End Get
        End Property
        Public ReadOnly Property [FileName]() As String
            Get
            Return NameOf([FileName])
            End Get
        End Property
        Public ReadOnly Property [FileNameColumnName]() As String
            Get
            Return NameOf([FileNameColumnName])
            End Get
        End Property
        Public ReadOnly Property [FileOptions]() As String
            Get
            Return NameOf([FileOptions])
            End Get
        End Property
        Public ReadOnly Property [FileVersionSettingsTitle]() As String
            Get
            Return NameOf([FileVersionSettingsTitle])
            End Get
        End Property
        Public ReadOnly Property [File_not_exist]() As String
            Get
            Return NameOf([File_not_exist])
            End Get
        End Property
        Public ReadOnly Property [FillInFieldAppendingOptions]() As String
            Get
            Return NameOf([FillInFieldAppendingOptions])
            End Get
        End Property
        Public ReadOnly Property [FirstNVersionOnly]() As String
            Get
            Return NameOf([FirstNVersionOnly]) & " {0}"
            End Get
        End Property
        Public ReadOnly Property [FolderContent]() As String
            Get
            Return NameOf([FolderContent])
            End Get
        End Property
        Public ReadOnly Property [FolderContentType]() As String
            Get
            Return NameOf([FolderContentType])
            End Get
        End Property
        Public ReadOnly Property [FolderContentTypeValue]() As String
            Get
            Return NameOf([FolderContentTypeValue])
            End Get
        End Property
        Public ReadOnly Property [FolderKey]() As String
            Get
            Return NameOf([FolderKey])
            End Get
        End Property
        Public ReadOnly Property [FolderMigrationLabelText]() As String
            Get
            Return NameOf([FolderMigrationLabelText])
            End Get
        End Property
        Public ReadOnly Property [FolderNameType]() As String
            Get
            Return NameOf([FolderNameType])
            End Get
        End Property
        Public ReadOnly Property [FolderOptionsTitle]() As String
            Get
            Return NameOf([FolderOptionsTitle])
            End Get
        End Property
        Public ReadOnly Property [FromClause]() As String
            Get
            Return NameOf([FromClause])
            End Get
        End Property
        Public ReadOnly Property [FullPath]() As String
            Get
            Return NameOf([FullPath])
            End Get
        End Property
        Public ReadOnly Property [GeneralIn]() As String
            Get
            Return NameOf([GeneralIn])
            End Get
        End Property
        Public ReadOnly Property [GeneralInTitle]() As String
            Get
            Return NameOf([GeneralInTitle])
            End Get
        End Property
        Public ReadOnly Property [GeneralinDetailsText]() As String
            Get
            Return NameOf([GeneralinDetailsText])
            End Get
        End Property
        Public ReadOnly Property [GroupOfUsers]() As String
            Get
            Return NameOf([GroupOfUsers])
            End Get
        End Property
        Public ReadOnly Property [HeaderColumnType]() As String
            Get
            Return NameOf([HeaderColumnType])
            End Get
        End Property
        Public ReadOnly Property [INACTIVE]() As String
            Get
            Return NameOf([INACTIVE])
            End Get
        End Property
        Public ReadOnly Property [IfRules]() As String
            Get
            Return NameOf([IfRules])
            End Get
        End Property
        Public ReadOnly Property [IfSimilar]() As String
            Get
            Return NameOf([IfSimilar])
            End Get
        End Property
        Public ReadOnly Property [ImportAllContent]() As String
            Get
            Return NameOf([ImportAllContent])
            End Get
        End Property
        Public ReadOnly Property [ImportFoldeStructureImportLevel]() As String
            Get
            Return NameOf([ImportFoldeStructureImportLevel])
            End Get
        End Property
        Public ReadOnly Property [ImportFolderStructure]() As String
            Get
            Return NameOf([ImportFolderStructure])
            End Get
        End Property
        Public ReadOnly Property [ImportWithFolderStructureText]() As String
            Get
            Return NameOf([ImportWithFolderStructureText])
            End Get
        End Property
        Public ReadOnly Property [IncludeDescendantsOnly]() As String
            Get
            Return NameOf([IncludeDescendantsOnly])
            End Get
        End Property
        Public ReadOnly Property [IncludeRootAndDescendants]() As String
            Get
            Return NameOf([IncludeRootAndDescendants])
            End Get
        End Property
        Public ReadOnly Property [IncludeRootOnly]() As String
            Get
            Return NameOf([IncludeRootOnly])
            End Get
        End Property
        Public ReadOnly Property [IncludeSharepointAttachmentsText]() As String
            Get
            Return NameOf([IncludeSharepointAttachmentsText])
            End Get
        End Property
        Public ReadOnly Property [IncrementalModeLabel]() As String
            Get
            Return NameOf([IncrementalModeLabel])
            End Get
        End Property
        Public ReadOnly Property [InputBx1]() As String
            Get
            Return NameOf([InputBx1])
            End Get
        End Property
        Public ReadOnly Property [InputBx2]() As String
            Get
            Return NameOf([InputBx2])
            End Get
        End Property
        Public ReadOnly Property [InputBx3]() As String
            Get
            Return NameOf([InputBx3])
            End Get
        End Property
        Public ReadOnly Property [InsertStatement]() As String
            Get
            Return NameOf([InsertStatement])
            End Get
        End Property
        Public ReadOnly Property [InvalidName]() As String
            Get
            Return NameOf([InvalidName]) & " {0}"
            End Get
        End Property
        Public ReadOnly Property [InvalidPatternPleaseChoose]() As String
            Get
            Return NameOf([InvalidPatternPleaseChoose])
            End Get
        End Property
        Public ReadOnly Property [ItemAlreadyExistsAtDestination]() As String
            Get
            Return NameOf([ItemAlreadyExistsAtDestination])
            End Get
        End Property
        Public ReadOnly Property [ItemCheckedOutByAnotherUser]() As String
            Get
            Return NameOf([ItemCheckedOutByAnotherUser])
            End Get
        End Property
        Public ReadOnly Property [ItemReferenceMapping]() As String
            Get
            Return NameOf([ItemReferenceMapping])
            End Get
        End Property
        Public ReadOnly Property [Join]() As String
            Get
            Return NameOf([Join])
            End Get
        End Property
        Public ReadOnly Property [LOAD_DATAVIEW_ERROR_SOURCE]() As String
            Get
            Return NameOf([LOAD_DATAVIEW_ERROR_SOURCE])
            End Get
        End Property
        Public ReadOnly Property [LastDayLabel]() As String
            Get
            Return NameOf([LastDayLabel])
            End Get
        End Property
        Public ReadOnly Property [LastNVersionOnly]() As String
            Get
            Return NameOf([LastNVersionOnly]) & " {0}"
            End Get
        End Property
        Public ReadOnly Property [LatestVersionOnlyLabel]() As String
            Get
            Return NameOf([LatestVersionOnlyLabel])
            End Get
        End Property
        Public ReadOnly Property [ListContentDetailsText]() As String
            Get
            Return NameOf([ListContentDetailsText])
            End Get
        End Property
        Public ReadOnly Property [ListContentsetting]() As String
            Get
            Return NameOf([ListContentsetting])
            End Get
        End Property
        Public ReadOnly Property [ListItemOptionsDetails]() As String
            Get
            Return NameOf([ListItemOptionsDetails])
            End Get
        End Property
        Public ReadOnly Property [ListItemOptionsTitleText]() As String
            Get
            Return NameOf([ListItemOptionsTitleText])
            End Get
        End Property
        Public ReadOnly Property [ListMigrationLabelText]() As String
            Get
            Return NameOf([ListMigrationLabelText])
            End Get
        End Property
        Public ReadOnly Property [ListMigrationRules]() As String
            Get
            Return NameOf([ListMigrationRules])
            End Get
        End Property
        Public ReadOnly Property [ListName]() As String
            Get
            Return NameOf([ListName])
            End Get
        End Property
        Public ReadOnly Property [ListName2013]() As String
            Get
            Return NameOf([ListName2013])
            End Get
        End Property
        Public ReadOnly Property [ListTemplateTitleText]() As String
            Get
            Return NameOf([ListTemplateTitleText])
            End Get
        End Property
        Public ReadOnly Property [ListWorkflow]() As String
            Get
            Return NameOf([ListWorkflow])
            End Get
        End Property
        Public ReadOnly Property [ListandFolder]() As String
            Get
            Return NameOf([ListandFolder])
            End Get
        End Property
        Public ReadOnly Property [Load]() As String
            Get
            Return NameOf([Load])
            End Get
        End Property
        Public ReadOnly Property [LoadMetadataTable]() As String
            Get
            Return NameOf([LoadMetadataTable])
            End Get
        End Property
        Public ReadOnly Property [LoadingMetadataTable]() As String
            Get
            Return NameOf([LoadingMetadataTable])
            End Get
        End Property
        Public ReadOnly Property [LogDestinationSites]() As String
            Get
            Return NameOf([LogDestinationSites])
            End Get
        End Property
        Public ReadOnly Property [LogScannerActivity]() As String
            Get
            Return NameOf([LogScannerActivity])
            End Get
        End Property
        Public ReadOnly Property [LogSource]() As String
            Get
            Return NameOf([LogSource])
            End Get
        End Property
        Public ReadOnly Property [Lookup]() As String
            Get
            Return NameOf([Lookup])
            End Get
        End Property
        Public ReadOnly Property [MSG_CONNECT_OR_VERIFICATION_FAILED]() As String
            Get
            Return NameOf([MSG_CONNECT_OR_VERIFICATION_FAILED])
            End Get
        End Property
        Public ReadOnly Property [MSG_DELETING_ROW]() As String
            Get
            Return NameOf([MSG_DELETING_ROW])
            End Get
        End Property
        Public ReadOnly Property [MSG_DIALOG_PROGRESS_CONNECT]() As String
            Get
            Return NameOf([MSG_DIALOG_PROGRESS_CONNECT])
            End Get
        End Property
        Public ReadOnly Property [MSG_ENUMERATING]() As String
            Get
            Return NameOf([MSG_ENUMERATING])
            End Get
        End Property
        Public ReadOnly Property [MSG_ENUMERATING_PERSISTENT_CONNECTION]() As String
            Get
            Return NameOf([MSG_ENUMERATING_PERSISTENT_CONNECTION])
            End Get
        End Property
        Public ReadOnly Property [MSG_GET_CACHED_ACTIONS_FAILED]() As String
            Get
            Return NameOf([MSG_GET_CACHED_ACTIONS_FAILED])
            End Get
        End Property
        Public ReadOnly Property [MSG_HEADER_WEB_SERVICE]() As String
            Get
            Return NameOf([MSG_HEADER_WEB_SERVICE])
            End Get
        End Property
        Public ReadOnly Property [MSG_IS_SERVICE_RUNNING]() As String
            Get
            Return NameOf([MSG_IS_SERVICE_RUNNING])
            End Get
        End Property
        Public ReadOnly Property [MSG_RETRYING_START_SERV]() As String
            Get
            Return NameOf([MSG_RETRYING_START_SERV])
            End Get
        End Property
        Public ReadOnly Property [MSG_SELECTING_ROW]() As String
            Get
            Return NameOf([MSG_SELECTING_ROW])
            End Get
        End Property
        Public ReadOnly Property [MSG_UI_DICOVERER]() As String
            Get
            Return NameOf([MSG_UI_DICOVERER])
            End Get
        End Property
        Public ReadOnly Property [MSG_URL_MISSING]() As String
            Get
            Return NameOf([MSG_URL_MISSING])
            End Get
        End Property
        Public ReadOnly Property [MSG_VERIFYING]() As String
            Get
            Return NameOf([MSG_VERIFYING])
            End Get
        End Property
        Public ReadOnly Property [MSG_VERIFY_ALL_SITE_WARN]() As String
            Get
            Return NameOf([MSG_VERIFY_ALL_SITE_WARN])
            End Get
        End Property
        Public ReadOnly Property [MSG_WS_UNAVAILABLE]() As String
            Get
            Return NameOf([MSG_WS_UNAVAILABLE])
            End Get
        End Property
        Public ReadOnly Property [MajorVersionlabel]() As String
            Get
            Return NameOf([MajorVersionlabel])
            End Get
        End Property
        Public ReadOnly Property [MajorandMinorVersionLabel]() As String
            Get
            Return NameOf([MajorandMinorVersionLabel])
            End Get
        End Property
        Public ReadOnly Property [ManagedColumnName]() As String
            Get
            Return NameOf([ManagedColumnName])
            End Get
        End Property
        Public ReadOnly Property [Managedmetadata]() As String
            Get
            Return NameOf([Managedmetadata])
            End Get
        End Property
        Public ReadOnly Property [MappedColumn]() As String
            Get
            Return NameOf([MappedColumn])
            End Get
        End Property
        Public ReadOnly Property [MappingOptions]() As String
            Get
            Return NameOf([MappingOptions])
            End Get
        End Property
        Public ReadOnly Property [MessageColumnName]() As String
            Get
            Return NameOf([MessageColumnName])
            End Get
        End Property
        Public ReadOnly Property [Message_Form_Load]() As String
            Get
            Return NameOf([Message_Form_Load])
            End Get
        End Property
        Public ReadOnly Property [Metadata]() As String
            Get
            Return NameOf([Metadata])
            End Get
        End Property
        Public ReadOnly Property [MetadataFile]() As String
            Get
            Return NameOf([MetadataFile])
            End Get
        End Property
        Public ReadOnly Property [Migrate]() As String
            Get
            Return NameOf([Migrate])
            End Get
        End Property
        Public ReadOnly Property [MigrationConditions]() As String
            Get
            Return NameOf([MigrationConditions])
            End Get
        End Property
        Public ReadOnly Property [MigrationLabelForFiles]() As String
            Get
            Return NameOf([MigrationLabelForFiles])
            End Get
        End Property
        Public ReadOnly Property [MigrationRulesForFolderText]() As String
            Get
            Return NameOf([MigrationRulesForFolderText])
            End Get
        End Property
        Public ReadOnly Property [MigrationRulesText]() As String
            Get
            Return NameOf([MigrationRulesText])
            End Get
        End Property
        Public ReadOnly Property [MigrationTaskTypeName]() As String
            Get
            Return NameOf([MigrationTaskTypeName])
            End Get
        End Property
        Public ReadOnly Property [ModifiedBy]() As String
            Get
            Return NameOf([ModifiedBy])
            End Get
        End Property
        Public ReadOnly Property [ModifiedDate]() As String
            Get
            Return NameOf([ModifiedDate])
            End Get
        End Property
        Public ReadOnly Property [Msg_Service_Check]() As String
            Get
            Return NameOf([Msg_Service_Check])
            End Get
        End Property
        Public ReadOnly Property [NOT_YET_VERIFIED]() As String
            Get
            Return NameOf([NOT_YET_VERIFIED])
            End Get
        End Property
        Public ReadOnly Property [NOT_YET_VERIFIED_TMP]() As String
            Get
            Return NameOf([NOT_YET_VERIFIED_TMP])
            End Get
        End Property
        Public ReadOnly Property [Name]() As String
            Get
            Return NameOf([Name])
            End Get
        End Property
        Public ReadOnly Property [NameExceededError]() As String
            Get
            Return NameOf([NameExceededError])
            End Get
        End Property
        Public ReadOnly Property [NoCommentAdd]() As String
            Get
            Return NameOf([NoCommentAdd])
            End Get
        End Property
        Public ReadOnly Property [NoCommentBuilder]() As String
            Get
            Return NameOf([NoCommentBuilder])
            End Get
        End Property
        Public ReadOnly Property [NoRulesSelected]() As String
            Get
            Return NameOf([NoRulesSelected])
            End Get
        End Property
        Public ReadOnly Property [NoScannerActivity]() As String
            Get
            Return NameOf([NoScannerActivity])
            End Get
        End Property
        Public ReadOnly Property [NoSourceSiteScanned]() As String
            Get
            Return NameOf([NoSourceSiteScanned])
            End Get
        End Property
        Public ReadOnly Property [NoVersionText]() As String
            Get
            Return NameOf([NoVersionText])
            End Get
        End Property
        Public ReadOnly Property [None]() As String
            Get
            Return NameOf([None])
            End Get
        End Property
        Public ReadOnly Property [NoneColumn]() As String
            Get
            Return NameOf([NoneColumn])
            End Get
        End Property
        Public ReadOnly Property [NoneFillInFieldAppendingOptionText]() As String
            Get
            Return NameOf([NoneFillInFieldAppendingOptionText])
            End Get
        End Property
        Public ReadOnly Property [NoneText]() As String
            Get
            Return NameOf([NoneText])
            End Get
        End Property
        Public ReadOnly Property [NoneViews]() As String
            Get
            Return NameOf([NoneViews])
            End Get
        End Property
        Public ReadOnly Property [NotAllow]() As String
            Get
            Return NameOf([NotAllow])
            End Get
        End Property
        Public ReadOnly Property [ObjectURIProperty]() As String
            Get
            Return NameOf([ObjectURIProperty])
            End Get
        End Property
        Public ReadOnly Property [OnAvailableSite]() As String
            Get
            Return NameOf([OnAvailableSite])
            End Get
        End Property
        Public ReadOnly Property [OnExistingSite]() As String
            Get
            Return NameOf([OnExistingSite])
            End Get
        End Property
        Public ReadOnly Property [Onlylatestversion]() As String
            Get
            Return NameOf([Onlylatestversion])
            End Get
        End Property
        Public ReadOnly Property [Onlymajorversion]() As String
            Get
            Return NameOf([Onlymajorversion])
            End Get
        End Property
        Public ReadOnly Property [OptionName]() As String
            Get
            Return NameOf([OptionName])
            End Get
        End Property
        Public ReadOnly Property [OverWriteSite]() As String
            Get
            Return NameOf([OverWriteSite])
            End Get
        End Property
        Public ReadOnly Property [Override]() As String
            Get
            Return NameOf([Override])
            End Get
        End Property
        Public ReadOnly Property [OverrideDestinationSecurityText]() As String
            Get
            Return NameOf([OverrideDestinationSecurityText])
            End Get
        End Property
        Public ReadOnly Property [OverrideSourceSecurityText]() As String
            Get
            Return NameOf([OverrideSourceSecurityText])
            End Get
        End Property
        Public ReadOnly Property [Overwrite]() As String
            Get
            Return NameOf([Overwrite])
            End Get
        End Property
        Public ReadOnly Property [OverwriteMajorVersionText]() As String
            Get
            Return NameOf([OverwriteMajorVersionText])
            End Get
        End Property
        Public ReadOnly Property [OverwriteMinorversionText]() As String
            Get
            Return NameOf([OverwriteMinorversionText])
            End Get
        End Property
        Public ReadOnly Property [Overwritetext]() As String
            Get
            Return NameOf([Overwritetext])
            End Get
        End Property
        Public ReadOnly Property [PERSISTENT_CONNECTIVITY]() As String
            Get
            Return NameOf([PERSISTENT_CONNECTIVITY])
            End Get
        End Property
        Public ReadOnly Property [PathProperty]() As String
            Get
            Return NameOf([PathProperty])
            End Get
        End Property
        Public ReadOnly Property [PermissionMappingTemplate]() As String
            Get
            Return NameOf([PermissionMappingTemplate])
            End Get
        End Property
        Public ReadOnly Property [PermissionMappingTemplate1]() As String
            Get
            Return NameOf([PermissionMappingTemplate1])
            End Get
        End Property
        Public ReadOnly Property [ProcessStatusMessageForStatusUpdate]() As String
            Get
            Return NameOf([ProcessStatusMessageForStatusUpdate])
            End Get
        End Property
        Public ReadOnly Property [ProcessText]() As String
            Get
            Return NameOf([ProcessText])
            End Get
        End Property
        Public ReadOnly Property [ProcessTextForErrors]() As String
            Get
            Return NameOf([ProcessTextForErrors])
            End Get
        End Property
        Public ReadOnly Property [ProcessTextForStats]() As String
            Get
            Return NameOf([ProcessTextForStats])
            End Get
        End Property
        Public ReadOnly Property [ProcessWebPartsTypeName]() As String
            Get
            Return NameOf([ProcessWebPartsTypeName])
            End Get
        End Property
        Public ReadOnly Property [ProcessformsTypeName]() As String
            Get
            Return NameOf([ProcessformsTypeName])
            End Get
        End Property
        Public ReadOnly Property [ProductShortName]() As String
            Get
            Return NameOf([ProductShortName])
            End Get
        End Property
        Public ReadOnly Property [ProgramName]() As String
            Get
            Return NameOf([ProgramName])
            End Get
        End Property
        Public ReadOnly Property [QuoteCharacter]() As String
            Get
            Return NameOf([QuoteCharacter])
            End Get
        End Property
        Public ReadOnly Property [RETAIN_CONTENT_TYPE]() As String
            Get
            Return NameOf([RETAIN_CONTENT_TYPE])
            End Get
        End Property
        Public ReadOnly Property [RUNAS_VERB]() As String
            Get
            Return NameOf([RUNAS_VERB])
            End Get
        End Property
        Public ReadOnly Property [ReferenceColumnTemplate]() As String
            Get
            Return NameOf([ReferenceColumnTemplate])
            End Get
        End Property
        Public ReadOnly Property [ReferenceMappingTitle]() As String
            Get
            Return NameOf([ReferenceMappingTitle])
            End Get
        End Property
        Public ReadOnly Property [RekeyTaskLabel]() As String
            Get
            Return NameOf([RekeyTaskLabel])
            End Get
        End Property
        Public ReadOnly Property [RekeyTaskLabelText]() As String
            Get
            Return NameOf([RekeyTaskLabelText])
            End Get
        End Property
        Public ReadOnly Property [ReplaceAvailableSiteCheckboxLabel]() As String
            Get
            Return NameOf([ReplaceAvailableSiteCheckboxLabel])
            End Get
        End Property
        Public ReadOnly Property [ResolutionTipActivityBanner]() As String
            Get
            Return NameOf([ResolutionTipActivityBanner])
            End Get
        End Property
        Public ReadOnly Property [ResolutionTipActivityCaption]() As String
            Get
            Return NameOf([ResolutionTipActivityCaption])
            End Get
        End Property
        Public ReadOnly Property [ResultDetailsForX301]() As String
            Get
            Return NameOf([ResultDetailsForX301])
            End Get
        End Property
        Public ReadOnly Property [RetainDocumentID]() As String
            Get
            Return NameOf([RetainDocumentID])
            End Get
        End Property
        Public ReadOnly Property [RetainDocumentIDOption]() As String
            Get
            Return NameOf([RetainDocumentIDOption])
            End Get
        End Property
        Public ReadOnly Property [RetainListItemID]() As String
            Get
            Return NameOf([RetainListItemID])
            End Get
        End Property
        Public ReadOnly Property [RetainListItemIDOption]() As String
            Get
            Return NameOf([RetainListItemIDOption])
            End Get
        End Property
        Public ReadOnly Property [RetainRoot2]() As String
            Get
            Return NameOf([RetainRoot2])
            End Get
        End Property
        Public ReadOnly Property [RetainRootFolder]() As String
            Get
            Return NameOf([RetainRootFolder])
            End Get
        End Property
        Public ReadOnly Property [RetainSourceSecurityText]() As String
            Get
            Return NameOf([RetainSourceSecurityText])
            End Get
        End Property
        Public ReadOnly Property [RuleSetting]() As String
            Get
            Return NameOf([RuleSetting])
            End Get
        End Property
        Public ReadOnly Property [Rules]() As String
            Get
            Return NameOf([Rules])
            End Get
        End Property
        Public ReadOnly Property [SAVE_DATAVIEW_ERROR_SOURCE]() As String
            Get
            Return NameOf([SAVE_DATAVIEW_ERROR_SOURCE])
            End Get
        End Property
        Public ReadOnly Property [SameNameError]() As String
            Get
            Return NameOf([SameNameError])
            End Get
        End Property
        Public ReadOnly Property [SamePermissionText]() As String
            Get
            Return NameOf([SamePermissionText])
            End Get
        End Property
        Public ReadOnly Property [Save]() As String
            Get
            Return NameOf([Save])
            End Get
        End Property
        Public ReadOnly Property [SaveError]() As String
            Get
            Return NameOf([SaveError])
            End Get
        End Property
        Public ReadOnly Property [Saveactivecredentials]() As String
            Get
            Return NameOf([Saveactivecredentials])
            End Get
        End Property
        Public ReadOnly Property [SaveinforLabelText]() As String
            Get
            Return NameOf([SaveinforLabelText])
            End Get
        End Property
        Public ReadOnly Property [SecurityDescription]() As String
            Get
            Return NameOf([SecurityDescription])
            End Get
        End Property
        Public ReadOnly Property [SecuritySettingsDetails]() As String
            Get
            Return NameOf([SecuritySettingsDetails])
            End Get
        End Property
        Public ReadOnly Property [SecuritySettingsTitle]() As String
            Get
            Return NameOf([SecuritySettingsTitle])
            End Get
        End Property
        Public ReadOnly Property [SelectColSource]() As String
            Get
            Return NameOf([SelectColSource])
            End Get
        End Property
        Public ReadOnly Property [SelectExpression]() As String
            Get
            Return NameOf([SelectExpression])
            End Get
        End Property
        Public ReadOnly Property [SelectStatement]() As String
            Get
            Return NameOf([SelectStatement])
            End Get
        End Property
        Public ReadOnly Property [SelectedViews]() As String
            Get
            Return NameOf([SelectedViews])
            End Get
        End Property
        Public ReadOnly Property [SerialNumber]() As String
            Get
            Return NameOf([SerialNumber])
            End Get
        End Property
        Public ReadOnly Property [SharePointColumns]() As String
            Get
            Return NameOf([SharePointColumns])
            End Get
        End Property
        Public ReadOnly Property [SingleLineText]() As String
            Get
            Return NameOf([SingleLineText])
            End Get
        End Property
        Public ReadOnly Property [Site]() As String
            Get
            Return NameOf([Site])
            End Get
        End Property
        Public ReadOnly Property [SiteCollectionMigrationType]() As String
            Get
            Return NameOf([SiteCollectionMigrationType])
            End Get
        End Property
        Public ReadOnly Property [SiteDetailsTitle]() As String
            Get
            Return NameOf([SiteDetailsTitle])
            End Get
        End Property
        Public ReadOnly Property [SiteWorkflow]() As String
            Get
            Return NameOf([SiteWorkflow])
            End Get
        End Property
        Public ReadOnly Property [SkipTheItem]() As String
            Get
            Return NameOf([SkipTheItem])
            End Get
        End Property
        Public ReadOnly Property [SourceColumn]() As String
            Get
            Return NameOf([SourceColumn])
            End Get
        End Property
        Public ReadOnly Property [SourceColumnTitle]() As String
            Get
            Return NameOf([SourceColumnTitle])
            End Get
        End Property
        Public ReadOnly Property [SourceDeatils]() As String
            Get
            Return NameOf([SourceDeatils])
            End Get
        End Property
        Public ReadOnly Property [SourceDomain]() As String
            Get
            Return NameOf([SourceDomain])
            End Get
        End Property
        Public ReadOnly Property [SourceDomainUser]() As String
            Get
            Return NameOf([SourceDomainUser])
            End Get
        End Property
        Public ReadOnly Property [SourceFieldcolumn_berforemapping]() As String
            Get
            Return NameOf([SourceFieldcolumn_berforemapping])
            End Get
        End Property
        Public ReadOnly Property [SourceListUrl]() As String
            Get
            Return NameOf([SourceListUrl])
            End Get
        End Property
        Public ReadOnly Property [SourcePermission]() As String
            Get
            Return NameOf([SourcePermission])
            End Get
        End Property
        Public ReadOnly Property [SourceSelectcontentTypeDataType]() As String
            Get
            Return NameOf([SourceSelectcontentTypeDataType])
            End Get
        End Property
        Public ReadOnly Property [SourceUser]() As String
            Get
            Return NameOf([SourceUser])
            End Get
        End Property
        Public ReadOnly Property [SourcecontentType_aftermapping]() As String
            Get
            Return NameOf([SourcecontentType_aftermapping])
            End Get
        End Property
        Public ReadOnly Property [SpPermisiionSettingsTitle]() As String
            Get
            Return NameOf([SpPermisiionSettingsTitle])
            End Get
        End Property
        Public ReadOnly Property [StaticValueopt]() As String
            Get
            Return NameOf([StaticValueopt])
            End Get
        End Property
        Public ReadOnly Property [StopTheJob]() As String
            Get
            Return NameOf([StopTheJob])
            End Get
        End Property
        Public ReadOnly Property [StringForType1]() As String
            Get
            Return NameOf([StringForType1])
            End Get
        End Property
        Public ReadOnly Property [StringForType2]() As String
            Get
            Return NameOf([StringForType2])
            End Get
        End Property
        Public ReadOnly Property [StringForTypeSeparator]() As String
            Get
            Return NameOf([StringForTypeSeparator])
            End Get
        End Property
        Public ReadOnly Property [SubTask]() As String
            Get
            Return NameOf([SubTask])
            End Get
        End Property
        Public ReadOnly Property [SuffixText]() As String
            Get
            Return NameOf([SuffixText])
            End Get
        End Property
        Public ReadOnly Property [SuffixTitle]() As String
            Get
            Return NameOf([SuffixTitle])
            End Get
        End Property
        Public ReadOnly Property [SumSelectedText]() As String
            Get
            Return NameOf([SumSelectedText])
            End Get
        End Property
        Public ReadOnly Property [SummaryActivityBanner]() As String
            Get
            Return NameOf([SummaryActivityBanner])
            End Get
        End Property
        Public ReadOnly Property [SummaryActivityCaption]() As String
            Get
            Return NameOf([SummaryActivityCaption])
            End Get
        End Property
        Public ReadOnly Property [SummaryActivityDescription]() As String
            Get
            Return NameOf([SummaryActivityDescription])
            End Get
        End Property
        Public ReadOnly Property [SummaryActivityFooterText]() As String
            Get
            Return NameOf([SummaryActivityFooterText])
            End Get
        End Property
        Public ReadOnly Property [TENANT_HTTP]() As String
            Get
            Return NameOf([TENANT_HTTP])
            End Get
        End Property
        Public ReadOnly Property [TENANT_HTTPS]() As String
            Get
            Return NameOf([TENANT_HTTPS])
            End Get
        End Property
        Public ReadOnly Property [TENANT_PREFIX]() As String
            Get
            Return NameOf([TENANT_PREFIX])
            End Get
        End Property
        Public ReadOnly Property [TITLE_XPLICA]() As String
            Get
            Return NameOf([TITLE_XPLICA])
            End Get
        End Property
        Public ReadOnly Property [T_CB_3]() As String
            Get
            Return NameOf([T_CB_3])
            End Get
        End Property
        Public ReadOnly Property [T_CB_6]() As String
            Get
            Return NameOf([T_CB_6])
            End Get
        End Property
        Public ReadOnly Property [T_REMOVE_DLG_CACHE_FILE_NAME]() As String
            Get
            Return NameOf([T_REMOVE_DLG_CACHE_FILE_NAME])
            End Get
        End Property
        Public ReadOnly Property [TakeFolderNameFromFile]() As String
            Get
            Return NameOf([TakeFolderNameFromFile])
            End Get
        End Property
        Public ReadOnly Property [TakeFolderNameFromList]() As String
            Get
            Return NameOf([TakeFolderNameFromList])
            End Get
        End Property
        Public ReadOnly Property [TakeFolderNameFromSingleColumn]() As String
            Get
            Return NameOf([TakeFolderNameFromSingleColumn])
            End Get
        End Property
        Public ReadOnly Property [TargetListTemplate]() As String
            Get
            Return NameOf([TargetListTemplate])
            End Get
        End Property
        Public ReadOnly Property [Task]() As String
            Get
            Return NameOf([Task])
            End Get
        End Property
        Public ReadOnly Property [TaskActivityViewer]() As String
            Get
            Return NameOf([TaskActivityViewer])
            End Get
        End Property
        Public ReadOnly Property [TaskHierarchy]() As String
            Get
            Return NameOf([TaskHierarchy])
            End Get
        End Property
        Public ReadOnly Property [TaskModeLabel]() As String
            Get
            Return NameOf([TaskModeLabel])
            End Get
        End Property
        Public ReadOnly Property [TaskNameLabel]() As String
            Get
            Return NameOf([TaskNameLabel])
            End Get
        End Property
        Public ReadOnly Property [TaskResult]() As String
            Get
            Return NameOf([TaskResult])
            End Get
        End Property
        Public ReadOnly Property [TaskResultDetailsBaseName]() As String
            Get
            Return NameOf([TaskResultDetailsBaseName])
            End Get
        End Property
        Public ReadOnly Property [TaskResultErrorBaseName]() As String
            Get
            Return NameOf([TaskResultErrorBaseName])
            End Get
        End Property
        Public ReadOnly Property [TaskResultInsertValues]() As String
            Get
            Return NameOf([TaskResultInsertValues])
            End Get
        End Property
        Public ReadOnly Property [TaskSettings]() As String
            Get
            Return NameOf([TaskSettings])
            End Get
        End Property
        Public ReadOnly Property [TaskSettingsBanner]() As String
            Get
            Return NameOf([TaskSettingsBanner])
            End Get
        End Property
        Public ReadOnly Property [TaskSettingsDescription]() As String
            Get
            Return NameOf([TaskSettingsDescription])
            End Get
        End Property
        Public ReadOnly Property [TaskStatistic]() As String
            Get
            Return NameOf([TaskStatistic])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticBanner]() As String
            Get
            Return NameOf([TaskStatisticBanner])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticDescription]() As String
            Get
            Return NameOf([TaskStatisticDescription])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsAbsoluteMax]() As String
            Get
            Return NameOf([TaskStatisticsAbsoluteMax])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsAbsoluteMin]() As String
            Get
            Return NameOf([TaskStatisticsAbsoluteMin])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsAverageTime]() As String
            Get
            Return NameOf([TaskStatisticsAverageTime])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsResults]() As String
            Get
            Return NameOf([TaskStatisticsResults])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsResultsInsert]() As String
            Get
            Return NameOf([TaskStatisticsResultsInsert])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsResultsQuery]() As String
            Get
            Return NameOf([TaskStatisticsResultsQuery])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsSuccessPercentage]() As String
            Get
            Return NameOf([TaskStatisticsSuccessPercentage])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsTaskName]() As String
            Get
            Return NameOf([TaskStatisticsTaskName])
            End Get
        End Property
        Public ReadOnly Property [TaskStatisticsTotalCount]() As String
            Get
            Return NameOf([TaskStatisticsTotalCount])
            End Get
        End Property
        Public ReadOnly Property [TaskStatusColumnName]() As String
            Get
            Return NameOf([TaskStatusColumnName])
            End Get
        End Property
        Public ReadOnly Property [TaskStatusColumnValue]() As String
            Get
            Return NameOf([TaskStatusColumnValue])
            End Get
        End Property
        Public ReadOnly Property [TaskStatusInfo]() As String
            Get
            Return NameOf([TaskStatusInfo])
            End Get
        End Property
        Public ReadOnly Property [TaskStatusInfoValue]() As String
            Get
            Return NameOf([TaskStatusInfoValue])
            End Get
        End Property
        Public ReadOnly Property [TaskToBeExecutedTitle]() As String
            Get
            Return NameOf([TaskToBeExecutedTitle])
            End Get
        End Property
        Public ReadOnly Property [TasksTitle]() As String
            Get
            Return NameOf([TasksTitle])
            End Get
        End Property
        Public ReadOnly Property [TemplateDetails]() As String
            Get
            Return NameOf([TemplateDetails])
            End Get
        End Property
        Public ReadOnly Property [The_Column_mapping_template]() As String
            Get
            Return NameOf([The_Column_mapping_template])
            End Get
        End Property
        Public ReadOnly Property [Time]() As String
            Get
            Return NameOf([Time])
            End Get
        End Property
        Public ReadOnly Property [TimeStamp]() As String
            Get
            Return NameOf([TimeStamp])
            End Get
        End Property
        Public ReadOnly Property [ToTheAccount]() As String
            Get
            Return NameOf([ToTheAccount])
            End Get
        End Property
        Public ReadOnly Property [True]() As String
            Get
            Return NameOf([True])
            End Get
        End Property
        Public ReadOnly Property [Tupleval]() As String
            Get
            Return NameOf([Tupleval])
            End Get
        End Property
        Public ReadOnly Property [Type]() As String
            Get
            Return NameOf([Type])
            End Get
        End Property
        Public ReadOnly Property [UIAttachmentTitle]() As String
            Get
            Return NameOf([UIAttachmentTitle])
            End Get
        End Property
        Public ReadOnly Property [UIColumnName]() As String
            Get
            Return NameOf([UIColumnName])
            End Get
        End Property
        Public ReadOnly Property [UIColumnRef]() As String
            Get
            Return NameOf([UIColumnRef])
            End Get
        End Property
        Public ReadOnly Property [UIContentTypeDetails]() As String
            Get
            Return NameOf([UIContentTypeDetails])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionBatchFileErrorMessage]() As String
            Get
            Return NameOf([UIExceptionBatchFileErrorMessage])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionColumnDetails]() As String
            Get
            Return NameOf([UIExceptionColumnDetails])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionDocumentStatus]() As String
            Get
            Return NameOf([UIExceptionDocumentStatus])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionDocumentVersionHistory]() As String
            Get
            Return NameOf([UIExceptionDocumentVersionHistory])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionFailureCommandLine]() As String
            Get
            Return NameOf([UIExceptionFailureCommandLine])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionFileOptions]() As String
            Get
            Return NameOf([UIExceptionFileOptions])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionFolderOptions]() As String
            Get
            Return NameOf([UIExceptionFolderOptions])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionSiteDetail]() As String
            Get
            Return NameOf([UIExceptionSiteDetail])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionSource]() As String
            Get
            Return NameOf([UIExceptionSource])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionTaskSettings]() As String
            Get
            Return NameOf([UIExceptionTaskSettings])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionTitle]() As String
            Get
            Return NameOf([UIExceptionTitle])
            End Get
        End Property
        Public ReadOnly Property [UIExceptionViewDetails]() As String
            Get
            Return NameOf([UIExceptionViewDetails])
            End Get
        End Property
        Public ReadOnly Property [UIFailureSourceName]() As String
            Get
            Return NameOf([UIFailureSourceName])
            End Get
        End Property
        Public ReadOnly Property [UIMappingOptions]() As String
            Get
            Return NameOf([UIMappingOptions])
            End Get
        End Property
        Public ReadOnly Property [UIMappingOptionsDetails]() As String
            Get
            Return NameOf([UIMappingOptionsDetails])
            End Get
        End Property
        Public ReadOnly Property [UIPageSettings]() As String
            Get
            Return NameOf([UIPageSettings])
            End Get
        End Property
        Public ReadOnly Property [UIPageSettingsDetails]() As String
            Get
            Return NameOf([UIPageSettingsDetails])
            End Get
        End Property
        Public ReadOnly Property [UISettingsMasterPage]() As String
            Get
            Return NameOf([UISettingsMasterPage])
            End Get
        End Property
        Public ReadOnly Property [UITemplate]() As String
            Get
            Return NameOf([UITemplate])
            End Get
        End Property
        Public ReadOnly Property [UIValue]() As String
            Get
            Return NameOf([UIValue])
            End Get
        End Property
        Public ReadOnly Property [URL]() As String
            Get
            Return NameOf([URL])
            End Get
        End Property
        Public ReadOnly Property [USER_ID_COLUMN]() As String
            Get
            Return NameOf([USER_ID_COLUMN])
            End Get
        End Property
        Public ReadOnly Property [UiColumnMappingDetails]() As String
            Get
            Return NameOf([UiColumnMappingDetails])
            End Get
        End Property
        Public ReadOnly Property [Useaccounts]() As String
            Get
            Return NameOf([Useaccounts])
            End Get
        End Property
        Public ReadOnly Property [UserCredential]() As String
            Get
            Return NameOf([UserCredential])
            End Get
        End Property
        Public ReadOnly Property [UserMappingTemplate]() As String
            Get
            Return NameOf([UserMappingTemplate])
            End Get
        End Property
        Public ReadOnly Property [UserinfoDetailsText]() As String
            Get
            Return NameOf([UserinfoDetailsText])
            End Get
        End Property
        Public ReadOnly Property [UserinfoListTaskLabel]() As String
            Get
            Return NameOf([UserinfoListTaskLabel])
            End Get
        End Property
        Public ReadOnly Property [VALIDATE_DATAVIEW_ERROR_SOURCE]() As String
            Get
            Return NameOf([VALIDATE_DATAVIEW_ERROR_SOURCE])
            End Get
        End Property
        Public ReadOnly Property [VERIFY_ONGOING]() As String
            Get
            Return NameOf([VERIFY_ONGOING])
            End Get
        End Property
        Public ReadOnly Property [VERIFY_QUEUED_SITECOLLS]() As String
            Get
            Return NameOf([VERIFY_QUEUED_SITECOLLS])
            End Get
        End Property
        Public ReadOnly Property [VersionRange]() As String
            Get
            Return NameOf([VersionRange])
            End Get
        End Property
        Public ReadOnly Property [VersionRangeText]() As String
            Get
            Return NameOf([VersionRangeText]) & " {0} {1}"
            End Get
        End Property
        Public ReadOnly Property [ViewValue]() As String
            Get
            Return NameOf([ViewValue])
            End Get
        End Property
        Public ReadOnly Property [Views]() As String
            Get
            Return NameOf([Views])
            End Get
        End Property
        Public ReadOnly Property [WebParts]() As String
            Get
            Return NameOf([WebParts])
            End Get
        End Property
        Public ReadOnly Property [WebPartsDetails]() As String
            Get
            Return NameOf([WebPartsDetails])
            End Get
        End Property
        Public ReadOnly Property [WebPartsField]() As String
            Get
            Return NameOf([WebPartsField])
            End Get
        End Property
        Public ReadOnly Property [WebPartsLandingPage]() As String
            Get
            Return NameOf([WebPartsLandingPage])
            End Get
        End Property
        Public ReadOnly Property [WebPartsList]() As String
            Get
            Return NameOf([WebPartsList])
            End Get
        End Property
        Public ReadOnly Property [WebPartsNone]() As String
            Get
            Return NameOf([WebPartsNone])
            End Get
        End Property
        Public ReadOnly Property [WebPartsSettings]() As String
            Get
            Return NameOf([WebPartsSettings])
            End Get
        End Property
        Public ReadOnly Property [WebPartsValue]() As String
            Get
            Return NameOf([WebPartsValue])
            End Get
        End Property
        Public ReadOnly Property [WebParts_All]() As String
            Get
            Return NameOf([WebParts_All])
            End Get
        End Property
        Public ReadOnly Property [WebServiceAddressFormat]() As String
            Get
            Return NameOf([WebServiceAddressFormat])
            End Get
        End Property
        Public ReadOnly Property [WebpartsForms]() As String
            Get
            Return NameOf([WebpartsForms])
            End Get
        End Property
        Public ReadOnly Property [WebpartsMobilityLibrary]() As String
            Get
            Return NameOf([WebpartsMobilityLibrary])
            End Get
        End Property
        Public ReadOnly Property [Wizards]() As String
            Get
            Return NameOf([Wizards])
            End Get
        End Property
        Public ReadOnly Property [WorkflowHistory]() As String
            Get
            Return NameOf([WorkflowHistory])
            End Get
        End Property
        Public ReadOnly Property [WorkflowType]() As String
            Get
            Return NameOf([WorkflowType])
            End Get
        End Property
        Public ReadOnly Property [Workflows]() As String
            Get
            Return NameOf([Workflows])
            End Get
        End Property
        Public ReadOnly Property [WorksheetName]() As String
            Get
            Return NameOf([WorksheetName])
            End Get
        End Property
        Public ReadOnly Property [already_exist]() As String
            Get
            Return NameOf([already_exist])
            End Get
        End Property
        Public ReadOnly Property [alternateFileExtensiontext]() As String
            Get
            Return NameOf([alternateFileExtensiontext])
            End Get
        End Property
        Public ReadOnly Property [does_batch_file_exists_title]() As String
            Get
            Return NameOf([does_batch_file_exists_title])
            End Get
        End Property
        Public ReadOnly Property [does_metadata_file_contains_extraction_error_title]() As String
            Get
            Return NameOf([does_metadata_file_contains_extraction_error_title])
            End Get
        End Property
        Public ReadOnly Property [does_metadata_file_exists_title]() As String
            Get
            Return NameOf([does_metadata_file_exists_title])
            End Get
        End Property
        Public ReadOnly Property [empty]() As String
            Get
            Return NameOf([empty])
            End Get
        End Property
        Public ReadOnly Property [ext_xls]() As String
            Get
            Return ".xls"
            End Get
        End Property
        Public ReadOnly Property [ext_xlsx]() As String
            Get
            Return ".xlsx"
            End Get
        End Property
        Public ReadOnly Property [my_resx_k]() As String
            Get
            Return NameOf([my_resx_k])
            End Get
        End Property
        Public ReadOnly Property [scanner_activity]() As String
            Get
            Return NameOf([scanner_activity])
            End Get
        End Property
        Public ReadOnly Property [scanner_activity_instructions]() As String
            Get
            Return NameOf([scanner_activity_instructions])
            End Get
        End Property
        Public ReadOnly Property [scanner_libs]() As String
            Get
            Return NameOf([scanner_libs])
            End Get
        End Property
        Public ReadOnly Property [scanner_sites]() As String
            Get
            Return NameOf([scanner_sites])
            End Get
        End Property
        Public ReadOnly Property [selectcoldestination]() As String
            Get
            Return NameOf([selectcoldestination])
            End Get
        End Property
        Public ReadOnly Property [uiextenttask]() As String
            Get
            Return NameOf([uiextenttask])
            End Get
        End Property
        Public ReadOnly Property [whiteSpace]() As String
            Get
            Return NameOf([whiteSpace])
            End Get
        End Property
    End Module

    Friend NotInheritable Class Application
        Public Shared ReadOnly Property [CloseButtonImage]() As String
            Get
                Return NameOf([CloseButtonImage])
            End Get
        End Property
        Public Shared ReadOnly Property [TestButtonImage]() As String
            Get
                Return NameOf([TestButtonImage])
            End Get
        End Property
    End Class

    Friend NotInheritable Class Common
        Public Shared ReadOnly Property [Constant_72_040]() As String
            Get
                Return NameOf([Constant_72_040])
            End Get
        End Property
        Public Shared ReadOnly Property [DisplayUsernameMessage]() As String
            Get
                Return NameOf([DisplayUsernameMessage])
            End Get
        End Property
        Public Shared ReadOnly Property [ExampleLabel]() As String
            Get
                Return NameOf([ExampleLabel])
            End Get
        End Property
        Public Shared ReadOnly Property [Password]() As String
            Get
                Return NameOf([Password])
            End Get
        End Property
        Public Shared ReadOnly Property [PasswordLabel]() As String
            Get
                Return NameOf([PasswordLabel])
            End Get
        End Property
        Public Shared ReadOnly Property [PasswordTextBox]() As String
            Get
                Return NameOf([PasswordTextBox])
            End Get
        End Property
        Public Shared ReadOnly Property [ProfileBrowseButton]() As String
            Get
                Return NameOf([ProfileBrowseButton])
            End Get
        End Property
        Public Shared ReadOnly Property [ProfileList]() As String
            Get
                Return NameOf([ProfileList])
            End Get
        End Property
        Public Shared ReadOnly Property [ProxyPasswordUI]() As String
            Get
                Return NameOf([ProxyPasswordUI])
            End Get
        End Property
        Public Shared ReadOnly Property [StoredProfilePanel]() As String
            Get
                Return NameOf([StoredProfilePanel])
            End Get
        End Property
        Public Shared ReadOnly Property [Username]() As String
            Get
                Return NameOf([Username])
            End Get
        End Property
        Public Shared ReadOnly Property [UsernameLabel]() As String
            Get
                Return NameOf([UsernameLabel])
            End Get
        End Property
        Public Shared ReadOnly Property [folder15x16]() As String
            Get
                Return NameOf([folder15x16])
            End Get
        End Property
    End Class

    Friend NotInheritable Class Exported_Resources
        Public Shared ReadOnly Property [BatchPanel_Name]() As String
            Get
                Return NameOf([BatchPanel_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [DateAndTimeFormatLabel_Name]() As String
            Get
                Return NameOf([DateAndTimeFormatLabel_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [DateAndTimeFormatLabel_Text]() As String
            Get
                Return NameOf([DateAndTimeFormatLabel_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [DuplicationGroupBox_Name]() As String
            Get
                Return NameOf([DuplicationGroupBox_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [HiddenSheetButton_Name]() As String
            Get
                Return NameOf([HiddenSheetButton_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchCSVMenuItem_Name]() As String
            Get
                Return NameOf([LaunchCSVMenuItem_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchCSVMenuItem_Text]() As String
            Get
                Return NameOf([LaunchCSVMenuItem_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchSampleFileButton_Name]() As String
            Get
                Return NameOf([LaunchSampleFileButton_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchSampleFileButton_Text]() As String
            Get
                Return NameOf([LaunchSampleFileButton_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchSampleFileMenuStrip_Name]() As String
            Get
                Return NameOf([LaunchSampleFileMenuStrip_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchSampleFileMenuStrip_Text]() As String
            Get
                Return NameOf([LaunchSampleFileMenuStrip_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchXLSMenuItem_Name]() As String
            Get
                Return NameOf([LaunchXLSMenuItem_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [LaunchXLSMenuItem_Text]() As String
            Get
                Return NameOf([LaunchXLSMenuItem_Text])
            End Get
        End Property
        ' A file dialog's filter: its own name as the description, in the description|pattern form the dialog requires.
        Public Shared ReadOnly Property [LookupFileView_LookupFileSelectorDialog_Filter]() As String
            Get
                Return NameOf([LookupFileView_LookupFileSelectorDialog_Filter]) & "|*.*"
            End Get
        End Property
        Public Shared ReadOnly Property [LookupFileView_LookupFileSelectorDialog_Title]() As String
            Get
                Return NameOf([LookupFileView_LookupFileSelectorDialog_Title])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Button_Text]() As String
            Get
                Return NameOf([System_Windows_Forms_Button_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Button_Text1]() As String
            Get
                Return NameOf([System_Windows_Forms_Button_Text1])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Form_Description]() As String
            Get
                Return NameOf([System_Windows_Forms_Form_Description])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Form_Name]() As String
            Get
                Return NameOf([System_Windows_Forms_Form_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Form_Title]() As String
            Get
                Return NameOf([System_Windows_Forms_Form_Title])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_GroupBox_Name]() As String
            Get
                Return NameOf([System_Windows_Forms_GroupBox_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Label_Name]() As String
            Get
                Return NameOf([System_Windows_Forms_Label_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Label_Name1]() As String
            Get
                Return NameOf([System_Windows_Forms_Label_Name1])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Label_Name2]() As String
            Get
                Return NameOf([System_Windows_Forms_Label_Name2])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Panel_Name]() As String
            Get
                Return NameOf([System_Windows_Forms_Panel_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Panel_Name1]() As String
            Get
                Return NameOf([System_Windows_Forms_Panel_Name1])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Panel_Name2]() As String
            Get
                Return NameOf([System_Windows_Forms_Panel_Name2])
            End Get
        End Property
        Public Shared ReadOnly Property [System_Windows_Forms_Panel_Name3]() As String
            Get
                Return NameOf([System_Windows_Forms_Panel_Name3])
            End Get
        End Property
        Public Shared ReadOnly Property [UseBatchFileAsMetadataCheckBox_Name]() As String
            Get
                Return NameOf([UseBatchFileAsMetadataCheckBox_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [UseBatchFileAsMetadataCheckBox_Text]() As String
            Get
                Return NameOf([UseBatchFileAsMetadataCheckBox_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items]() As String
            Get
                Return NameOf([cboDateFormat_Items])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items1]() As String
            Get
                Return NameOf([cboDateFormat_Items1])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items10]() As String
            Get
                Return NameOf([cboDateFormat_Items10])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items11]() As String
            Get
                Return NameOf([cboDateFormat_Items11])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items12]() As String
            Get
                Return NameOf([cboDateFormat_Items12])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items13]() As String
            Get
                Return NameOf([cboDateFormat_Items13])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items14]() As String
            Get
                Return NameOf([cboDateFormat_Items14])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items15]() As String
            Get
                Return NameOf([cboDateFormat_Items15])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items16]() As String
            Get
                Return NameOf([cboDateFormat_Items16])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items17]() As String
            Get
                Return NameOf([cboDateFormat_Items17])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items18]() As String
            Get
                Return NameOf([cboDateFormat_Items18])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items19]() As String
            Get
                Return NameOf([cboDateFormat_Items19])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items2]() As String
            Get
                Return NameOf([cboDateFormat_Items2])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items20]() As String
            Get
                Return NameOf([cboDateFormat_Items20])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items21]() As String
            Get
                Return NameOf([cboDateFormat_Items21])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items22]() As String
            Get
                Return NameOf([cboDateFormat_Items22])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items3]() As String
            Get
                Return NameOf([cboDateFormat_Items3])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items4]() As String
            Get
                Return NameOf([cboDateFormat_Items4])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items5]() As String
            Get
                Return NameOf([cboDateFormat_Items5])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items6]() As String
            Get
                Return NameOf([cboDateFormat_Items6])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items7]() As String
            Get
                Return NameOf([cboDateFormat_Items7])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items8]() As String
            Get
                Return NameOf([cboDateFormat_Items8])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Items9]() As String
            Get
                Return NameOf([cboDateFormat_Items9])
            End Get
        End Property
        Public Shared ReadOnly Property [cboDateFormat_Name]() As String
            Get
                Return NameOf([cboDateFormat_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cboSheetName_Name]() As String
            Get
                Return NameOf([cboSheetName_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items]() As String
            Get
                Return NameOf([cboTimeFormat_Items])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items1]() As String
            Get
                Return NameOf([cboTimeFormat_Items1])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items10]() As String
            Get
                Return NameOf([cboTimeFormat_Items10])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items11]() As String
            Get
                Return NameOf([cboTimeFormat_Items11])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items2]() As String
            Get
                Return NameOf([cboTimeFormat_Items2])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items3]() As String
            Get
                Return NameOf([cboTimeFormat_Items3])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items4]() As String
            Get
                Return NameOf([cboTimeFormat_Items4])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items5]() As String
            Get
                Return NameOf([cboTimeFormat_Items5])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items6]() As String
            Get
                Return NameOf([cboTimeFormat_Items6])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items7]() As String
            Get
                Return NameOf([cboTimeFormat_Items7])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items8]() As String
            Get
                Return NameOf([cboTimeFormat_Items8])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Items9]() As String
            Get
                Return NameOf([cboTimeFormat_Items9])
            End Get
        End Property
        Public Shared ReadOnly Property [cboTimeFormat_Name]() As String
            Get
                Return NameOf([cboTimeFormat_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cmdBrowse_Name]() As String
            Get
                Return NameOf([cmdBrowse_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cmdClear_Name]() As String
            Get
                Return NameOf([cmdClear_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cmdClear_Text]() As String
            Get
                Return NameOf([cmdClear_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [cmdViewExtractedMetadata_Name]() As String
            Get
                Return NameOf([cmdViewExtractedMetadata_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [cmdViewExtractedMetadata_Text]() As String
            Get
                Return NameOf([cmdViewExtractedMetadata_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [lblFileName_Text]() As String
            Get
                Return NameOf([lblFileName_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [lblSheetName_Text]() As String
            Get
                Return NameOf([lblSheetName_Text])
            End Get
        End Property
        Public Shared ReadOnly Property [pnlBody_Name]() As String
            Get
                Return NameOf([pnlBody_Name])
            End Get
        End Property
        Public Shared ReadOnly Property [txtFileName_Name]() As String
            Get
                Return NameOf([txtFileName_Name])
            End Get
        End Property
    End Class

    Partial Friend Class Localization
        Friend Shared ReadOnly Property [AdminCenterURL]() As String
            Get
                Return NameOf([AdminCenterURL])
            End Get
        End Property
        Friend Shared ReadOnly Property [Caption]() As String
            Get
                Return NameOf([Caption])
            End Get
        End Property
    End Class
End Namespace
