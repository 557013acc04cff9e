// String tables and constants classes that the TaskRunnerCore partial files read by simple name and that no file of the
// first commit holds (no byte block anywhere). Placeholders per BUILD.md: each member holds its own name, in the form
// the callers use it (a constant, or a method for the tables they call). Generated from the partials' uses.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static partial class ADAMessages
    {
        public const string AD = nameof(AD);
        public const string BottomMostRootLevel = nameof(BottomMostRootLevel);
        public const string to = nameof(to);
        public const string unable_to_add_user_to_group = nameof(unable_to_add_user_to_group);
    }

    internal static partial class ADMessages
    {
        public const string AD = nameof(AD);
        public const string CreateUnAvailableGroup = nameof(CreateUnAvailableGroup);
        public const string CreateUnAvailableRole = nameof(CreateUnAvailableRole);
        public const string RetainItemID = nameof(RetainItemID);
        public const string xplicaListDocXPlicaAdmin = nameof(xplicaListDocXPlicaAdmin);
    }

    internal static partial class AppResources
    {
        public const string AlertExportErrors = nameof(AlertExportErrors);
        public const string AlertGetConflict = nameof(AlertGetConflict);
        public const string AlertNotCreated = nameof(AlertNotCreated);
        public const string AllUsers = nameof(AllUsers);
        public const string AttributeEMail = nameof(AttributeEMail);
        public const string AttributeLoginName = nameof(AttributeLoginName);
        public const string backSlash = nameof(backSlash);
        public const string BasicWFAssociatoinData = nameof(BasicWFAssociatoinData);
        public const string CalledGetExistingContentTypes = nameof(CalledGetExistingContentTypes);
        public const string CalledGetExistingContentTypesForList = nameof(CalledGetExistingContentTypesForList);
        public const string CatchListError = nameof(CatchListError);
        public const string CatchSiteWFAssociate12 = nameof(CatchSiteWFAssociate12);
        public const string CatchSiteWFFetch12 = nameof(CatchSiteWFFetch12);
        public const string CatchSiteWFFetch15 = nameof(CatchSiteWFFetch15);
        public const string CatchWFAssociate12 = nameof(CatchWFAssociate12);
        public const string CatchWFFetch12 = nameof(CatchWFFetch12);
        public const string CatchWFFetch14 = nameof(CatchWFFetch14);
        public const string CloseCurly = nameof(CloseCurly);
        public const string CommonDataG16Catch = nameof(CommonDataG16Catch);
        public const string CommonDataG16Success = nameof(CommonDataG16Success);
        public const string DefaultListExist = nameof(DefaultListExist);
        public const string destinationType = nameof(destinationType);
        public const string DoclibNonShadow = nameof(DoclibNonShadow);
        public const string DoclibNonShadowAgain = nameof(DoclibNonShadowAgain);
        public const string DoclibNonShadowShort = nameof(DoclibNonShadowShort);
        public const string DocumentTemplateURL = nameof(DocumentTemplateURL);
        public const string DomainName = nameof(DomainName);
        public const string ExportContentTypeErrors = nameof(ExportContentTypeErrors);
        public const string GenStringEmpty = nameof(GenStringEmpty);
        public const string ID = nameof(ID);
        public const string Ignored = nameof(Ignored);
        public const string InvalidUser = nameof(InvalidUser);
        public const string itemSource = nameof(itemSource);
        public const string List = nameof(List);
        public const string ListAndItemProcessCount = nameof(ListAndItemProcessCount);
        public const string ListCreated = nameof(ListCreated);
        public const string ListCreateError = nameof(ListCreateError);
        public const string ListDeleteError = nameof(ListDeleteError);
        public const string ListExistErr = nameof(ListExistErr);
        public const string listFunctionG2Err = nameof(listFunctionG2Err);
        public const string ListModifyFieldPropertyError = nameof(ListModifyFieldPropertyError);
        public const string ListNoExist = nameof(ListNoExist);
        public const string ListRecreated = nameof(ListRecreated);
        public const string ListWorkflowAssociateErrors = nameof(ListWorkflowAssociateErrors);
        public const string ListWorkflowExportErrors = nameof(ListWorkflowExportErrors);
        public const string LogData = nameof(LogData);
        public const string LogError = nameof(LogError);
        public const string LogInfo = nameof(LogInfo);
        public const string LogNone = nameof(LogNone);
        public const string LogWarning = nameof(LogWarning);
        public const string LookupUpdateCatch = nameof(LookupUpdateCatch);
        public const string LookupUpdateSuccessMessage = nameof(LookupUpdateSuccessMessage);
        public const string MappingUserDomainFound = nameof(MappingUserDomainFound);
        public const string MappingUserError = nameof(MappingUserError);
        public const string MappingUserSourceFound = nameof(MappingUserSourceFound);
        public const string No_Local_User = nameof(No_Local_User);
        public const string NoContentTypeToMigrate = nameof(NoContentTypeToMigrate);
        public const string OpenCurly = nameof(OpenCurly);
        public const string RelatedItems = nameof(RelatedItems);
        public const string RemarksSharepointSM = nameof(RemarksSharepointSM);
        public const string RequiredFieldUpdateMsg = nameof(RequiredFieldUpdateMsg);
        public const string semiColon = nameof(semiColon);
        public const string Separator = nameof(Separator);
        public const string SEPARATOR = nameof(SEPARATOR);
        public const string SiteColumnTrackingErrid = nameof(SiteColumnTrackingErrid);
        public const string SiteWorkflowExportErrors = nameof(SiteWorkflowExportErrors);
        public const string Skipped = nameof(Skipped);
        public const string SP2007WebPartMessage = nameof(SP2007WebPartMessage);
        public const string splitSingleSlash = nameof(splitSingleSlash);
        public const string StatusAlertExport = nameof(StatusAlertExport);
        public const string StatusContentExport = nameof(StatusContentExport);
        public const string StatusListExport = nameof(StatusListExport);
        public const string StatusLookupUpdateRetry = nameof(StatusLookupUpdateRetry);
        public const string StatusSecurityExport = nameof(StatusSecurityExport);
        public const string StatusWorkflowExportList = nameof(StatusWorkflowExportList);
        public const string StatusWorkflowExportSite = nameof(StatusWorkflowExportSite);
        public const string UpdateBy = nameof(UpdateBy);
        public const string User_Not_Found = nameof(User_Not_Found);
        public const string WFResumeExceptionMsg = nameof(WFResumeExceptionMsg);
        public const string WorkflowAssociateErrors = nameof(WorkflowAssociateErrors);
        public const string WorkflowPauseErrors = nameof(WorkflowPauseErrors);
    }

    internal static partial class ApplicationConstants
    {
        public const string ASC_DELIMT_STRING = nameof(ASC_DELIMT_STRING);
        public const string AUDIENCE_TYPE_DELIMITER = nameof(AUDIENCE_TYPE_DELIMITER);
        public const string COMMA_DELIMT_STRING = nameof(COMMA_DELIMT_STRING);
        public const string DATEFORMAT1 = nameof(DATEFORMAT1);
        public const string DATEFORMAT2 = nameof(DATEFORMAT2);
        public const string DATEFORMAT3 = nameof(DATEFORMAT3);
        public const string MODIFIEDBY = nameof(MODIFIEDBY);
        public const string PUBLICHINT = nameof(PUBLICHINT);
    }

    internal static partial class AttributeValues
    {
        public const string AttributeName_Keywords = nameof(AttributeName_Keywords);
        // The managed metadata column types (TaskRunner.Core.cs switches on a field's type with them): the model's names.
        public const string AttributeType_TaxonomyFieldType = Constants.MetadataColumn.TaxonomyFieldType;
        public const string AttributeType_TaxonomyFieldTypeMulti = Constants.MetadataColumn.TaxonomyFieldTypeMulti;
        public const string DataType_ListItem = nameof(DataType_ListItem);
        public const string DataType_User = nameof(DataType_User);
    }

    internal static partial class AutoMessages
    {
        public const string DestUserGrpMisMatched = nameof(DestUserGrpMisMatched);
        public const string DestUserGrpNotExist = nameof(DestUserGrpNotExist);
        public const string ItemResetNeeded = nameof(ItemResetNeeded);
        public const string ItemResetSuccess = nameof(ItemResetSuccess);
        public const string ItemResettoInitial = nameof(ItemResettoInitial);
        public const string NotExistInDestinationNotCreated = nameof(NotExistInDestinationNotCreated);
        public const string PermissionAssignUser = nameof(PermissionAssignUser);
        public const string PermissionIsHttpSafe = nameof(PermissionIsHttpSafe);
        public const string RBFRemoving = nameof(RBFRemoving);
        public const string SourceUserIdGreater = nameof(SourceUserIdGreater);
        public const string SPGroupPermissionAssignment = nameof(SPGroupPermissionAssignment);
        public const string SPUserPermissionAssignment = nameof(SPUserPermissionAssignment);
    }

    internal static partial class BatchQueueConstants
    {
        public const string DESTINATIONCOLUMN = nameof(DESTINATIONCOLUMN);
        public const string ITEMTYPECOLUMN = nameof(ITEMTYPECOLUMN);
        public const string LISTITEMTOKEN = nameof(LISTITEMTOKEN);
        public const string SLASHSTRING = nameof(SLASHSTRING);
        public const string SOURCECOLUMN = nameof(SOURCECOLUMN);
        public const string TITLECOLUMN = nameof(TITLECOLUMN);
    }

    internal static partial class BooleanConstants
    {
        public const string BOOLVAL0 = nameof(BOOLVAL0);
        public const string BOOLVAL1 = nameof(BOOLVAL1);
    }

    internal static partial class Boundaries
    {
        public const string AMXFILENAME = nameof(AMXFILENAME);
        public const string CreateDate = nameof(CreateDate);
        public const string CreateDateFormatIdentifier = nameof(CreateDateFormatIdentifier);
        public const string CreateDateLocal = nameof(CreateDateLocal);
        public const string CREATEDDATE = nameof(CREATEDDATE);
        public const string CREATEDDATETOUTC = nameof(CREATEDDATETOUTC);
        public const string CurrentFileDateToLocal = nameof(CurrentFileDateToLocal);
        public const string CurrentFileDateToUtc = nameof(CurrentFileDateToUtc);
        public const string DateFormat = nameof(DateFormat);
        public const string DateTimeEnd = nameof(DateTimeEnd);
        public const string DateTimeFormatIdentifier = nameof(DateTimeFormatIdentifier);
        public const string DOCLINK = nameof(DOCLINK);
        public const string DOCTYPE = nameof(DOCTYPE);
        public const string FILENAME = nameof(FILENAME);
        public const string FILESIZE = nameof(FILESIZE);
        public const string LAST_MODIFIED_DATE = nameof(LAST_MODIFIED_DATE);
        public const string LAST_MODIFIED_DATETOUTC = nameof(LAST_MODIFIED_DATETOUTC);
        public const string LASTMODBY = nameof(LASTMODBY);
        public const string LISTDOCUMENTID = nameof(LISTDOCUMENTID);
        public const string LISTITEMID = nameof(LISTITEMID);
        public const string LISTSITEID = nameof(LISTSITEID);
        public const string METADATAPALETTENOTE = nameof(METADATAPALETTENOTE);
        public const string METADATAPALETTENOTE_SENDTO = nameof(METADATAPALETTENOTE_SENDTO);
        public const string OWNER = nameof(OWNER);
        public const string PATH = nameof(PATH);
        public const string SENDTONAME = nameof(SENDTONAME);
        public const string TaskComment = nameof(TaskComment);
        public const string VERSION = nameof(VERSION);
        public const string WORKSPACE = nameof(WORKSPACE);
        public const string WORKSPACEURL = nameof(WORKSPACEURL);
        public const string x_anythingCreateDate = nameof(x_anythingCreateDate);
        public const string x_anythingCreateDateLocal = nameof(x_anythingCreateDateLocal);
        public const string x_anythingCurrentFileDateToLocal = nameof(x_anythingCurrentFileDateToLocal);
        public const string x_anythingCurrentFileDateToUtc = nameof(x_anythingCurrentFileDateToUtc);
    }

    internal static partial class Chars
    {
        public const string Colon = nameof(Colon);
        public const string Comma = nameof(Comma);
        public const string DirectorySeparator = nameof(DirectorySeparator);
        public const string KeywordDelimiter = nameof(KeywordDelimiter);
        public const string Majorseperator = nameof(Majorseperator);
        public const string Semicolon = nameof(Semicolon);
        public const string Tilde = nameof(Tilde);
    }

    internal static partial class CommonMessages
    {
        public const string ERROR = nameof(ERROR);
        public const string ErrorIncontentApprovalStatus = nameof(ErrorIncontentApprovalStatus);
        public const string MetadataErrorInSourceFile = nameof(MetadataErrorInSourceFile);
        public const string TaskRunnerCoreName = nameof(TaskRunnerCoreName);
        public const string UnableToCheckIn = nameof(UnableToCheckIn);
    }

    internal static partial class ComponentConstants
    {
        public const string AspxFileExtension = nameof(AspxFileExtension);
        public const string DocumentFileType = nameof(DocumentFileType);
        public const string ExportCheckInCommentKey = nameof(ExportCheckInCommentKey);
        public const string FileReadOption = nameof(FileReadOption);
        public const string FileRecord = nameof(FileRecord);
        public const string HiddenCheckout = nameof(HiddenCheckout);
        public const string MigrateLibFileVersion = nameof(MigrateLibFileVersion);
        public const string Slash = nameof(Slash);
    }

    internal static partial class Constant
    {
        public const string CONST_CLIENT_SCHEMA_PATH_COLUMN = nameof(CONST_CLIENT_SCHEMA_PATH_COLUMN);
        public const string CONST_DESTINATION_LOOK_UP_TITLE = nameof(CONST_DESTINATION_LOOK_UP_TITLE);
        public const string CONST_EXCEPTION_DESTINATION_CONNECTION_FAILED = nameof(CONST_EXCEPTION_DESTINATION_CONNECTION_FAILED);
        public const string CONST_EXCEPTION_MSG_LIST_NOT_FOUND = nameof(CONST_EXCEPTION_MSG_LIST_NOT_FOUND);
        public const string CONST_EXCEPTION_MSG_NO_REASON_REPORTED = nameof(CONST_EXCEPTION_MSG_NO_REASON_REPORTED);
        public const string CONST_EXCEPTION_MSG_SOURCE_AND_DESTINATION_CNNOT_BE_SAME = nameof(CONST_EXCEPTION_MSG_SOURCE_AND_DESTINATION_CNNOT_BE_SAME);
        public const string CONST_EXCEPTION_MSG_SPLIST_CONNECTION_FAILED = nameof(CONST_EXCEPTION_MSG_SPLIST_CONNECTION_FAILED);
        public const string CONST_EXCEPTION_MSG_TASK_1_ERROR = nameof(CONST_EXCEPTION_MSG_TASK_1_ERROR);
        public const string CONST_EXCEPTION_SOURCE_CONNECTION_FAILED = nameof(CONST_EXCEPTION_SOURCE_CONNECTION_FAILED);
        public const string CONST_EXCEPTION_VERIONS_NOT_MATCHING = nameof(CONST_EXCEPTION_VERIONS_NOT_MATCHING);
        public const string CONST_ITEM_RESIDUAL_COLUMN = nameof(CONST_ITEM_RESIDUAL_COLUMN);
        public const string CONST_LOG_MSG_CONNECTION_UNAVAILABLE = nameof(CONST_LOG_MSG_CONNECTION_UNAVAILABLE);
        public const string CONST_LOG_MSG_ROW_SKIPPED = nameof(CONST_LOG_MSG_ROW_SKIPPED);
        public const string CONST_RENAMED_ON_SRC_SIDE_COLUMN = nameof(CONST_RENAMED_ON_SRC_SIDE_COLUMN);
        public const string CONST_SHAREPOINT_ON_PREMISE = nameof(CONST_SHAREPOINT_ON_PREMISE);
        public const string CONST_SHAREPOINT_ONLINE = nameof(CONST_SHAREPOINT_ONLINE);
        public const string CONST_SOURCE_LIST_ID_COLUMN = nameof(CONST_SOURCE_LIST_ID_COLUMN);
        public const string CONST_SOURCE_LOOK_UP_TITLE = nameof(CONST_SOURCE_LOOK_UP_TITLE);
        internal static class Literal
        {
            public const string AddContentType = nameof(AddContentType);
            public const string AssignContentTypeIssue = nameof(AssignContentTypeIssue);
            public const string InvalidCheckinComments = nameof(InvalidCheckinComments);
            public const string Lookup = nameof(Lookup);
            public const string LookupMulti = nameof(LookupMulti);
            public const string LookupMultiSeperator = nameof(LookupMultiSeperator);
            public const string MetadataCompilerField = nameof(MetadataCompilerField);
            public const string PerformContentTypeAssignment = nameof(PerformContentTypeAssignment);
            public const string SystemField = nameof(SystemField);
            public const string WhenLookupMetadataIsSelectedFileMustNotBeNull = nameof(WhenLookupMetadataIsSelectedFileMustNotBeNull);
            public const string WhenLookupMetadataIsSelectedRowMustNotBeNull = nameof(WhenLookupMetadataIsSelectedRowMustNotBeNull);
            public const string _Default = nameof(_Default);
            public const string andHence = nameof(andHence);
            public const string assignIt = nameof(assignIt);
            public const string columnNotFound = nameof(columnNotFound);
            public const string contentTypeAssignment = nameof(contentTypeAssignment);
            public const string decisionToLeaveContentTypeUpdate = nameof(decisionToLeaveContentTypeUpdate);
            public const string fileContentType = nameof(fileContentType);
            public const string hasNonAcceptableCharacters = nameof(hasNonAcceptableCharacters);
            public const string hence = nameof(hence);
            public const string isReferencedAsMandatoryButNoValue = nameof(isReferencedAsMandatoryButNoValue);
            public const string minusOne = nameof(minusOne);
            public const string space = nameof(space);
            public const string threwException = nameof(threwException);
            public const string unableToFindContentTypeAlias = nameof(unableToFindContentTypeAlias);
            public const string wasNotPartOfSource = nameof(wasNotPartOfSource);
            public const string willNotBeExported = nameof(willNotBeExported);
            public const string zero = nameof(zero);
        }
        public const string LOCALTIME = nameof(LOCALTIME);
        public const string METADATA_INI_NAME = nameof(METADATA_INI_NAME);
        public const string MINUS_SYMBOL = nameof(MINUS_SYMBOL);
        public const string OBJECT_TYPE_FOLDER = nameof(OBJECT_TYPE_FOLDER);
        public const string OBJECT_TYPE_ITEM = nameof(OBJECT_TYPE_ITEM);
        public const string OBJECT_TYPE_LIBRARY = nameof(OBJECT_TYPE_LIBRARY);
        public const string OBJECT_TYPE_LIST = nameof(OBJECT_TYPE_LIST);
        public const string sAlreadyExists = nameof(sAlreadyExists);
        public const string sAlreadyExistsForContentTypeApproveUpdate = nameof(sAlreadyExistsForContentTypeApproveUpdate);
        public const string sAlreadyExistsForContentTypeUpdate = nameof(sAlreadyExistsForContentTypeUpdate);
        public const string sCheckInComment_UserName = nameof(sCheckInComment_UserName);
        public const string sCheckInComment_xPlicaPlatform = nameof(sCheckInComment_xPlicaPlatform);
        public const string sCheckInFailed = nameof(sCheckInFailed);
        public const string sCheckInFailedOverwrite = nameof(sCheckInFailedOverwrite);
        public const string sCheckOutFailed = nameof(sCheckOutFailed);
        public const string sCommentFormatCheckInFailedLog = nameof(sCommentFormatCheckInFailedLog);
        public const string sCompleted = nameof(sCompleted);
        public const string sContentApprovalCarriedForwardRemark = nameof(sContentApprovalCarriedForwardRemark);
        public const string sContentTypeError = nameof(sContentTypeError);
        public const string sCreateFolder = nameof(sCreateFolder);
        public const string sCreateFolderFailedLog = nameof(sCreateFolderFailedLog);
        public const string sCreateUser = nameof(sCreateUser);
        public const string sDash = nameof(sDash);
        public const string sDeletionSkippedDueToChildFileOverwrites = nameof(sDeletionSkippedDueToChildFileOverwrites);
        public const string sExistingFolderDeleteFailed = nameof(sExistingFolderDeleteFailed);
        public const string sExistingItemDeleteFailed = nameof(sExistingItemDeleteFailed);
        public const string sFailed = nameof(sFailed);
        public const string sFileDelete = nameof(sFileDelete);
        public const string sFolderAlreadyExists = nameof(sFolderAlreadyExists);
        public const string sFolderDelete = nameof(sFolderDelete);
        public const string sFolderMigrationFailed = nameof(sFolderMigrationFailed);
        public const string sFolderObjectName = nameof(sFolderObjectName);
        public const string sIgnoredDueToDocumentSetFolderExport = nameof(sIgnoredDueToDocumentSetFolderExport);
        public const string sImportedFolder = nameof(sImportedFolder);
        public const string sItemDelete = nameof(sItemDelete);
        public const string sMandatoryMetaDataErrorDesc = nameof(sMandatoryMetaDataErrorDesc);
        public const string sMETADATAERROR = nameof(sMETADATAERROR);
        public const string sMetaDataErrorDesc = nameof(sMetaDataErrorDesc);
        public const string sNotApplicable = nameof(sNotApplicable);
        public const string sObjectPath = nameof(sObjectPath);
        public const string sObjectType = nameof(sObjectType);
        public const string sOverwriteSettingsToCreateNewVersion = nameof(sOverwriteSettingsToCreateNewVersion);
        public const string sOverwriteSettingsToExecuteThisFolder = nameof(sOverwriteSettingsToExecuteThisFolder);
        public const string sProductName = nameof(sProductName);
        public const string sSpaceHyphenSpace = nameof(sSpaceHyphenSpace);
        public const string sSuccess = nameof(sSuccess);
        public const string STATUS_CANCELLED = nameof(STATUS_CANCELLED);
        public const string STATUS_COMPLETED = nameof(STATUS_COMPLETED);
        public const string STATUS_COMPLETED_WITH_ERRORS = nameof(STATUS_COMPLETED_WITH_ERRORS);
        public const string STATUS_CONNECTING = nameof(STATUS_CONNECTING);
        public const string STATUS_DESTINATION_LIST_FAILED = nameof(STATUS_DESTINATION_LIST_FAILED);
        public const string STATUS_SOURCE_LIST_FAILED = nameof(STATUS_SOURCE_LIST_FAILED);
        public const string STATUS_STOPPED_AT_EVALUATION_LIMIT = nameof(STATUS_STOPPED_AT_EVALUATION_LIMIT);
        public const string STATUS_UPDATE_FAILED = nameof(STATUS_UPDATE_FAILED);
        public const string sUndoCheckOutFailed = nameof(sUndoCheckOutFailed);
        public const string sUpdated = nameof(sUpdated);
        public const string sWithWarning = nameof(sWithWarning);
        internal static class TableColumn
        {
            public const string CheckInCommentSourceMetadataColumn = nameof(CheckInCommentSourceMetadataColumn);
            public const string ContentType = nameof(ContentType);
            public const string ContentTypeId = nameof(ContentTypeId);
            public const string FileApproverCommentMetadataColumn = nameof(FileApproverCommentMetadataColumn);
            public const string FileContentTypeSourceMetadataColumn = nameof(FileContentTypeSourceMetadataColumn);
            public const string FolderApproverCommentMetadataColumn = nameof(FolderApproverCommentMetadataColumn);
            public const string FolderContentTypeSourceMetadataColumn = nameof(FolderContentTypeSourceMetadataColumn);
            public const string taskRunnerCore = nameof(taskRunnerCore);
        }
        public const string URL_SEPARATOR = nameof(URL_SEPARATOR);
        public const string XPLICA_METADATA = nameof(XPLICA_METADATA);
    }

    internal static partial class ConstantsApp
    {
        public const string ActionNameSetMetaValue = nameof(ActionNameSetMetaValue);
        public const string CnstLogCategoryFunctionMessage = nameof(CnstLogCategoryFunctionMessage);
        public const string CnstLogCategoryMessage = nameof(CnstLogCategoryMessage);
    }

    internal static partial class ConstantsSP
    {
        public const string BatchUpdateDefinition = nameof(BatchUpdateDefinition);
        public const string StrLeaf = nameof(StrLeaf);
        // The field types .MetadataValues treats as user columns (a list it looks a field's type up in).
        public static readonly string[] UserTypes = { nameof(UserTypes) };
    }

    internal static partial class DataConstant
    {
        public const string FileRecordID = nameof(FileRecordID);
        public const string ObjectType = nameof(ObjectType);
        public const string Url = nameof(Url);
    }

    internal static partial class DataTypeOperatorConstants
    {
        public const string ANDOPERATOR = nameof(ANDOPERATOR);
        public const string CONTAINS = nameof(CONTAINS);
        public const string ENDESCAPEVALUE = nameof(ENDESCAPEVALUE);
        public const string ENDSWITH = nameof(ENDSWITH);
        public const string EQUALTO = nameof(EQUALTO);
        public const string ESCAPEVALUE = nameof(ESCAPEVALUE);
        public const string ETIME = nameof(ETIME);
        public const string GROUPOPERATOR = nameof(GROUPOPERATOR);
        public const string HASHSYMBOL = nameof(HASHSYMBOL);
        public const string INVALUE = nameof(INVALUE);
        public const string ISNOTEMPTY = nameof(ISNOTEMPTY);
        public const string NOTEQUALTO = nameof(NOTEQUALTO);
        public const string NOTOPERATOR = nameof(NOTOPERATOR);
        public const string OR = nameof(OR);
        public const string ROLEOPERATOR = nameof(ROLEOPERATOR);
        public const string STARTESCAPEVALUE = nameof(STARTESCAPEVALUE);
        public const string STARTSWITH = nameof(STARTSWITH);
        public const string STIME = nameof(STIME);
        public const string VALUE = nameof(VALUE);
    }

    internal static partial class ErrorLevel
    {
        public const string Error = nameof(Error);
    }

    internal static partial class ErrorMessages
    {
        public const string CommonExportFail = nameof(CommonExportFail);
        public const string FieldWithMultipleValues1 = nameof(FieldWithMultipleValues1);
        public const string FieldWithMultipleValues2 = nameof(FieldWithMultipleValues2);
        public const string ForUpdateOption = nameof(ForUpdateOption);
        public const string InvalidTaxonomyFieldValue1 = nameof(InvalidTaxonomyFieldValue1);
        public const string InvalidTaxonomyFieldValue2 = nameof(InvalidTaxonomyFieldValue2);
        public const string InvalidTaxonomyFieldValue3 = nameof(InvalidTaxonomyFieldValue3);
        public const string InvalidTermExceptionInTheTermStore = nameof(InvalidTermExceptionInTheTermStore);
        public const string NoDefaultValueIsProvid = nameof(NoDefaultValueIsProvid);
        public const string noDestinnationField = nameof(noDestinnationField);
        public const string refereceFieldNotFound = nameof(refereceFieldNotFound);
        public const string ReferenceColumnNotFound = nameof(ReferenceColumnNotFound);
        public const string sourceReferenceField = nameof(sourceReferenceField);
        public const string TaxonomyFieldIsNull1 = nameof(TaxonomyFieldIsNull1);
        public const string TaxonomyFieldIsNull2 = nameof(TaxonomyFieldIsNull2);
        public const string TermNotFoundWithPath1 = nameof(TermNotFoundWithPath1);
        public const string TermNotFoundWithPath2 = nameof(TermNotFoundWithPath2);
        public const string TermNotFoundWithPath3 = nameof(TermNotFoundWithPath3);
    }

    internal static partial class ErrorSeverity
    {
        public const string Warning = nameof(Warning);
    }

    internal static partial class ErrorTextLabels
    {
        public const string COLUMN = nameof(COLUMN);
        public const string NOTEXIST = nameof(NOTEXIST);
        public const string RULE = nameof(RULE);
        public const string RULEDATATYPEMISMATCH = nameof(RULEDATATYPEMISMATCH);
    }

    internal static partial class Errors
    {
        public const string ExceptionCategoryAttachmentMigration = nameof(ExceptionCategoryAttachmentMigration);
        public const string ExceptionCategoryFieldMigration = nameof(ExceptionCategoryFieldMigration);
        public const string ExceptionCategoryItemMigration = nameof(ExceptionCategoryItemMigration);
        public const string ExceptionCategoryRepairValue = nameof(ExceptionCategoryRepairValue);
        public const string ExceptionCategoryValidateTaxonomyList = nameof(ExceptionCategoryValidateTaxonomyList);
        public const string ExportProcessID = nameof(ExportProcessID);
        public const string MigrationProcessID = nameof(MigrationProcessID);
        public const string ProcessID = nameof(ProcessID);
        public const string RequiredCategory = nameof(RequiredCategory);
        public const string RequiredProcessID = nameof(RequiredProcessID);
    }

    internal static partial class ExportMessages
    {
        public const string ActionPermissionMigraton = nameof(ActionPermissionMigraton);
        public const string PermissionAssignMisMatchUserGroup = nameof(PermissionAssignMisMatchUserGroup);
        public const string PermissionAssignNotExistUser = nameof(PermissionAssignNotExistUser);
        public const string SPGroupPermissionAssignmentFailed = nameof(SPGroupPermissionAssignmentFailed);
        public const string withReason = nameof(withReason);
    }

    internal static partial class ExportResource
    {
        public const string CoreMigratingPermission = nameof(CoreMigratingPermission);
        public const string FailedToApplyPermissionAsMapping = nameof(FailedToApplyPermissionAsMapping);
        public const string FailedToApplyPermissionOnGroup = nameof(FailedToApplyPermissionOnGroup);
        public const string FailedToApplyPermissionOnUser = nameof(FailedToApplyPermissionOnUser);
        public const string FailedToMigratePermissions = nameof(FailedToMigratePermissions);
        public const string FailedToRemoveRoleAssignment = nameof(FailedToRemoveRoleAssignment);
    }

    internal static partial class ExportStrings
    {
        public const string ContentTypeDocument = nameof(ContentTypeDocument);
        public const string everyone = nameof(everyone);
        public const string FileNameComment = nameof(FileNameComment);
        public const string fsObjTypeFolder = nameof(fsObjTypeFolder);
        public const string groupType = nameof(groupType);
        public const string userType = nameof(userType);
    }

    internal static partial class ExportTableColumnConstants
    {
        public const string FolderName = nameof(FolderName);
        public const string FolderPath = nameof(FolderPath);
    }

    internal static partial class ImportTableColumnConstants
    {
        public const string AdminSiteURL = nameof(AdminSiteURL);
        public const string AuthenticationMode = nameof(AuthenticationMode);
        public const string CreateTopSite = nameof(CreateTopSite);
        public const string Destination = nameof(Destination);
        public const string Folder = nameof(Folder);
        public const string LookupDateFormat = nameof(LookupDateFormat);
        public const string LookupFile = nameof(LookupFile);
        public const string LookupSheetName = nameof(LookupSheetName);
        public const string LookupTimeFormat = nameof(LookupTimeFormat);
        public const string Name = nameof(Name);
        public const string Password = nameof(Password);
        public const string Port = nameof(Port);
        public const string SiteTemplate = nameof(SiteTemplate);
        public const string Source = nameof(Source);
        public const string UpdateTemplate = nameof(UpdateTemplate);
        public const string Username = nameof(Username);
        public const string WildCard = nameof(WildCard);
    }

    internal static partial class InformationLog
    {
        public const string UnableGetWSSDatas = nameof(UnableGetWSSDatas);
        public const string UnableToConvertFilterConditions = nameof(UnableToConvertFilterConditions);
        public const string UnableToDecrypt = nameof(UnableToDecrypt);
        public const string UnableToGetFilterConditions = nameof(UnableToGetFilterConditions);
        public const string UnableToUploadLog = nameof(UnableToUploadLog);
        public const string UploadLogFilInformation = nameof(UploadLogFilInformation);
    }

    internal static partial class InternalFieldIdentifierConstants
    {
        public const string MULTILINE_TEXT = nameof(MULTILINE_TEXT);
    }

    internal static partial class Labels
    {
        public const string ASTERIX = nameof(ASTERIX);
        public const string FILEREF = nameof(FILEREF);
        public const string NO = nameof(NO);
        public const string USFALSE = nameof(USFALSE);
        public const string USTRUE = nameof(USTRUE);
        public const string YES = nameof(YES);
    }

    internal static partial class ListConstants
    {
        public const string OriginalListTitle = nameof(OriginalListTitle);
    }

    internal static partial class LocalizedResources
    {
        public static string DestinationFileVersion_AddNewVersion(params object[] args) => nameof(DestinationFileVersion_AddNewVersion);
        public static string DestinationUser(params object[] args) => nameof(DestinationUser);
        public static string Operator_BeginsWithOperator_Value(params object[] args) => nameof(Operator_BeginsWithOperator_Value);
        public static string Operator_ContainsOperator_Value(params object[] args) => nameof(Operator_ContainsOperator_Value);
        public static string Operator_EqualsOperator_Value(params object[] args) => nameof(Operator_EqualsOperator_Value);
        public static string Operator_GreaterThanOperator_Value(params object[] args) => nameof(Operator_GreaterThanOperator_Value);
        public static string Operator_GreaterThanOrEqualOperator_Value(params object[] args) => nameof(Operator_GreaterThanOrEqualOperator_Value);
        public static string Operator_IncludesOperator_Value(params object[] args) => nameof(Operator_IncludesOperator_Value);
        public static string Operator_IsNotNullOperator_Value(params object[] args) => nameof(Operator_IsNotNullOperator_Value);
        public static string Operator_IsNullOperator_Value(params object[] args) => nameof(Operator_IsNullOperator_Value);
        public static string Operator_LessThanOperator_Value(params object[] args) => nameof(Operator_LessThanOperator_Value);
        public static string Operator_LessThanOrEqualOperator_Value(params object[] args) => nameof(Operator_LessThanOrEqualOperator_Value);
        public static string Operator_NotContainOperator_Value(params object[] args) => nameof(Operator_NotContainOperator_Value);
        public static string Operator_NotEqualsOperator_Value(params object[] args) => nameof(Operator_NotEqualsOperator_Value);
        public static string SourceUser(params object[] args) => nameof(SourceUser);
        public static string TaskRunner_Core(params object[] args) => nameof(TaskRunner_Core);
        public static string TaskRunner_Core_AddUserMappingRow(params object[] args) => nameof(TaskRunner_Core_AddUserMappingRow);
        public static string TaskRunner_Core_CreateComplexCAMLQuery(params object[] args) => nameof(TaskRunner_Core_CreateComplexCAMLQuery);
        public static string TaskRunner_Core_CreateSimpleCAMLQuery(params object[] args) => nameof(TaskRunner_Core_CreateSimpleCAMLQuery);
        public static string TaskRunner_Core_DataExcelType(params object[] args) => nameof(TaskRunner_Core_DataExcelType);
        public static string TaskRunner_Core_DataType(params object[] args) => nameof(TaskRunner_Core_DataType);
        public static string TaskRunner_Core_DocumentLibraryType(params object[] args) => nameof(TaskRunner_Core_DocumentLibraryType);
        public static string TaskRunner_Core_FileType(params object[] args) => nameof(TaskRunner_Core_FileType);
        public static string TaskRunner_Core_GatherSourceListInformation(params object[] args) => nameof(TaskRunner_Core_GatherSourceListInformation);
        public static string TaskRunner_Core_ImportUsingRules(params object[] args) => nameof(TaskRunner_Core_ImportUsingRules);
        public static string TaskRunner_Core_PrepareCAMLQuery(params object[] args) => nameof(TaskRunner_Core_PrepareCAMLQuery);
        public static string Zero(params object[] args) => nameof(Zero);
    }

    internal static partial class LogCategory
    {
        public const string ApplicationException = nameof(ApplicationException);
        public const string CourseOfExecution = nameof(CourseOfExecution);
        public const string DisplayableException = nameof(DisplayableException);
        public const string Error = nameof(Error);
        public const string Exporting = nameof(Exporting);
        public const string GeneralException = nameof(GeneralException);
        public const string MigratingExceptions = nameof(MigratingExceptions);
        public const string SoapException = nameof(SoapException);
    }

    internal static partial class LoggingConstants
    {
        public const string Ex = nameof(Ex);
        public const string Fresult = nameof(Fresult);
        public const string ResultError = nameof(ResultError);
        public const string Resultsucess = nameof(Resultsucess);
        public const string SourceName = nameof(SourceName);
    }

    internal static partial class LogicalRuleOperatorConstants
    {
        public const string ANDSYMBOL = nameof(ANDSYMBOL);
        public const string ORSYMBOL = nameof(ORSYMBOL);
    }

    internal static partial class MessageConstants
    {
        public const string Error = nameof(Error);
        public const string Information = nameof(Information);
        public const string Skipped = nameof(Skipped);
        public const string Success = nameof(Success);
    }

    internal static partial class MessageResource
    {
        public const string ImportUser_FailedToAddRole = nameof(ImportUser_FailedToAddRole);
        public const string MessageActivityPermissionMigration_FailedGroup = nameof(MessageActivityPermissionMigration_FailedGroup);
        public const string MessageActivityPermissionMigration_RoleAssignmentAdding = nameof(MessageActivityPermissionMigration_RoleAssignmentAdding);
        public const string MessageActivityPermissionMigration_RoleAssignmentAddingSP = nameof(MessageActivityPermissionMigration_RoleAssignmentAddingSP);
        public const string name = nameof(name);
        public const string PermissionNode = nameof(PermissionNode);
        public const string SharePointGroup = nameof(SharePointGroup);
        public const string skipped = nameof(skipped);
        public const string SourceUserMappingMessage = nameof(SourceUserMappingMessage);
        public const string SourceUserMappingSPGroupMessage = nameof(SourceUserMappingSPGroupMessage);
        public const string userGroup = nameof(userGroup);
        public const string Users = nameof(Users);
    }

    internal static partial class Messages
    {
        public const string ERR_ADDDOCPAIRS = nameof(ERR_ADDDOCPAIRS);
        public const string ERR_ADDEXPORTPAIRS = nameof(ERR_ADDEXPORTPAIRS);
        public const string ERR_ADDMETADATA_E = nameof(ERR_ADDMETADATA_E);
        public const string ERR_ADDMETADATASANY_E = nameof(ERR_ADDMETADATASANY_E);
        public const string ERR_ADDMETADATASFF_E = nameof(ERR_ADDMETADATASFF_E);
        public const string ERR_INVALIDMETADATABASERULETOTABLE = nameof(ERR_INVALIDMETADATABASERULETOTABLE);
        public const string ERR_METADATATABLE = nameof(ERR_METADATATABLE);
        public const string ERR_REPLACEDATES = nameof(ERR_REPLACEDATES);
        public const string ERR_REPLACEDATES_E = nameof(ERR_REPLACEDATES_E);
        public const string MODULE_EXPORTING = nameof(MODULE_EXPORTING);
    }

    internal static partial class PSPropertyNames
    {
        public const string APPROVER_COMMENTS = nameof(APPROVER_COMMENTS);
        public const string CREATED_DATE = nameof(CREATED_DATE);
        public const string CREATEDBY = nameof(CREATEDBY);
        public const string MODERATION_STATUS = nameof(MODERATION_STATUS);
        public const string MODIFIED_DATE = nameof(MODIFIED_DATE);
        public const string MODIFIEDBY = nameof(MODIFIEDBY);
    }

    internal static partial class ParenthesesConstants
    {
        public const string OPENPARENTHESES = nameof(OPENPARENTHESES);
    }

    internal static partial class ProgressConstants
    {
        public const string @default = nameof(@default);
        public const string aep = nameof(aep);
        public const string ale = nameof(ale);
        public const string avb = nameof(avb);
        public const string avc = nameof(avc);
        public const string avd = nameof(avd);
        public const string avh = nameof(avh);
        public const string avi = nameof(avi);
        public const string avj = nameof(avj);
        public const string avk = nameof(avk);
        public const string avl = nameof(avl);
        public const string avm = nameof(avm);
        public const string avn = nameof(avn);
        public const string avo = nameof(avo);
        public const string avp = nameof(avp);
        public const string avq = nameof(avq);
        public const string avr = nameof(avr);
        public const string avs = nameof(avs);
        public const string avt = nameof(avt);
        public const string avu = nameof(avu);
        public const string avv = nameof(avv);
        public const string avw = nameof(avw);
        public const string avx = nameof(avx);
        public const string avy = nameof(avy);
        public const string avz = nameof(avz);
        public const string awa = nameof(awa);
        public const string awb = nameof(awb);
        public const string ayb = nameof(ayb);
        public const string ayc = nameof(ayc);
        public const string ayd = nameof(ayd);
        public const string aye = nameof(aye);
        public const string q35 = nameof(q35);
        public const string q36 = nameof(q36);
        public const string q37 = nameof(q37);
        public const string q38 = nameof(q38);
        public const string q39 = nameof(q39);
        public const string q40 = nameof(q40);
        public const string q41 = nameof(q41);
        public const string q42 = nameof(q42);
        public const string s12 = nameof(s12);
        public const string s19 = nameof(s19);
        public const string s37 = nameof(s37);
        public const string s38 = nameof(s38);
        public const string s39 = nameof(s39);
        public const string s40 = nameof(s40);
        public const string s41 = nameof(s41);
        public const string s52 = nameof(s52);
        public const string s56 = nameof(s56);
        public const string s99 = nameof(s99);
        public const string u = nameof(u);
        public const string vm = nameof(vm);
    }

    internal static partial class ReLogDataColumns
    {
        public const string Level = nameof(Level);
        public const string Path = nameof(Path);
        public const string SourceVersion = nameof(SourceVersion);
    }

    internal static partial class ReimportActionConstants
    {
        public const string CreateSite = nameof(CreateSite);
    }

    internal static partial class ReimportActionTableColumnConstants
    {
        public const string DestinationPath = nameof(DestinationPath);
        public const string Status = nameof(Status);
    }

    internal static partial class ReimportTableColumnConstants
    {
        public const string Index = nameof(Index);
    }

    internal static partial class ReportConstants
    {
        public const string ExceptionMessage = nameof(ExceptionMessage);
        public const string FileModifiedLogCaption = nameof(FileModifiedLogCaption);
        public const string FileModifiedUtcLogCaption = nameof(FileModifiedUtcLogCaption);
        public static string GetMappingValueForEmpty(params object[] args) => nameof(GetMappingValueForEmpty);
        public const string LibarySettingErrorMessage = nameof(LibarySettingErrorMessage);
        public const string LibarySettingErrorMessageDescription = nameof(LibarySettingErrorMessageDescription);
        public const string ModuleGlobalTaskRunner = nameof(ModuleGlobalTaskRunner);
        public const string ModuleSharePoint = nameof(ModuleSharePoint);
        public const string UpdateSystemDataFolderMethod = nameof(UpdateSystemDataFolderMethod);
        public const string UpdateSystemDataLibrarySettingsMethod = nameof(UpdateSystemDataLibrarySettingsMethod);
        public const string UpdateSystemDataMetadataMethod = nameof(UpdateSystemDataMetadataMethod);
        public const string UpdateSystemDataO365Method = nameof(UpdateSystemDataO365Method);
        public static string UserFieldNotFoundErrorMessage(params object[] args) => nameof(UserFieldNotFoundErrorMessage);
    }

    internal static partial class Resource
    {
        public const string BACKWARD_SLASH = nameof(BACKWARD_SLASH);
        public const string bdcExceptValue = nameof(bdcExceptValue);
        public const string BDCValueFound = nameof(BDCValueFound);
        public const string cacthedDefies = nameof(cacthedDefies);
        public const string catchedInferno = nameof(catchedInferno);
        public const string CheckColumn = nameof(CheckColumn);
        public const string Column = nameof(Column);
        public const string columnValuesNotFound = nameof(columnValuesNotFound);
        public const string COMMA_SEPARATOR = nameof(COMMA_SEPARATOR);
        public const string ConstLOB = nameof(ConstLOB);
        public const string createAddMulti = nameof(createAddMulti);
        public const string createAddMultiTaxonomyVal = nameof(createAddMultiTaxonomyVal);
        public const string createAddMultiTerms = nameof(createAddMultiTerms);
        public const string createTermAttempted = nameof(createTermAttempted);
        public const string createTermAttempted1 = nameof(createTermAttempted1);
        public const string createTermAttempted2 = nameof(createTermAttempted2);
        public const string ensureValues = nameof(ensureValues);
        public const string ERROR = nameof(ERROR);
        public const string ERROR_ACTIVEDIRECTORY_USERS = nameof(ERROR_ACTIVEDIRECTORY_USERS);
        public const string ERROR_AUDIENCES_PARSE = nameof(ERROR_AUDIENCES_PARSE);
        public const string ERROR_DESTINATION_FOLDER_MISSING = nameof(ERROR_DESTINATION_FOLDER_MISSING);
        public const string ERROR_DESTINATION_ITEM_DETAILS_CONTINUE = nameof(ERROR_DESTINATION_ITEM_DETAILS_CONTINUE);
        public const string ERROR_DESTINATION_ITEM_DETAILS_MISSING = nameof(ERROR_DESTINATION_ITEM_DETAILS_MISSING);
        public const string ERROR_ENUMERATING_CONTENTS = nameof(ERROR_ENUMERATING_CONTENTS);
        public const string ERROR_ENUMERATING_ITEMS = nameof(ERROR_ENUMERATING_ITEMS);
        public const string ERROR_EXPORT_STARTUP = nameof(ERROR_EXPORT_STARTUP);
        public const string ERROR_METADATA_SYSTEM = nameof(ERROR_METADATA_SYSTEM) + " {0} {1}";
        public const string ERROR_METADATA_SYSTEM_FIELD = nameof(ERROR_METADATA_SYSTEM_FIELD);
        public const string ERROR_NEW_AUDIENCES_VALIDATE = nameof(ERROR_NEW_AUDIENCES_VALIDATE);
        public const string ERROR_OLD_AUDIENCES_VALIDATE = nameof(ERROR_OLD_AUDIENCES_VALIDATE);
        public const string ERROR_PREPARE_LIBRARY_FOLDER_EXPORT = nameof(ERROR_PREPARE_LIBRARY_FOLDER_EXPORT);
        public const string ERROR_PROCESS_DOCUMENTS = nameof(ERROR_PROCESS_DOCUMENTS);
        public const string ERROR_PROCESSING_ITEM = nameof(ERROR_PROCESSING_ITEM);
        public const string ERROR_SHAREPOINT_AUDIENCES = nameof(ERROR_SHAREPOINT_AUDIENCES);
        public const string ERROR_SOURCE_ITEM_DETAILS_CONTINU2 = nameof(ERROR_SOURCE_ITEM_DETAILS_CONTINU2);
        public const string ERROR_SOURCE_ITEM_DETAILS_MISSING = nameof(ERROR_SOURCE_ITEM_DETAILS_MISSING);
        public const string FORMAT_AUDIENCE_ERROR = nameof(FORMAT_AUDIENCE_ERROR);
        public const string FORMAT_DOUBLE = nameof(FORMAT_DOUBLE);
        public const string FORMAT_ERROR = nameof(FORMAT_ERROR);
        public const string getBDCENC = nameof(getBDCENC);
        public const string getBDCValue = nameof(getBDCValue);
        public const string getColumnValue = nameof(getColumnValue);
        public const string getEncodeException = nameof(getEncodeException);
        public const string getException = nameof(getException);
        public const string getGroupColumnError = nameof(getGroupColumnError);
        public static string GetString(params object[] args) => nameof(GetString);
        public const string IncorrectLinkFormat = nameof(IncorrectLinkFormat);
        public const string isHyperLinkValue = nameof(isHyperLinkValue);
        public const string isValidTaskDetails = nameof(isValidTaskDetails);
        public const string isValidTaskItem = nameof(isValidTaskItem);
        public const string LDAP_SLASH = nameof(LDAP_SLASH);
        public const string Listname = nameof(Listname);
        public const string multipleTerm = nameof(multipleTerm);
        public const string multipleTerm1 = nameof(multipleTerm1);
        public const string saveVersion = nameof(saveVersion);
        public const string SEMI_COLON_SEPARATOR = nameof(SEMI_COLON_SEPARATOR);
        public const string SEPARATOR = nameof(SEPARATOR);
        public const string SP_BOOLEANFIELDTYPE = nameof(SP_BOOLEANFIELDTYPE);
        public const string SP_BOOLEANVALUE_FALSE = nameof(SP_BOOLEANVALUE_FALSE);
        public const string SP_BOOLEANVALUE_TRUE = nameof(SP_BOOLEANVALUE_TRUE);
        public const string SP_CURRENCYFIELDTYPE = nameof(SP_CURRENCYFIELDTYPE);
        public const string SP_DATETIMEFIELDTYPE = nameof(SP_DATETIMEFIELDTYPE);
        public const string SP_METADATAFIELDTYPE = nameof(SP_METADATAFIELDTYPE);
        public const string SP_MULTICHOICEFIELDTYPE = nameof(SP_MULTICHOICEFIELDTYPE);
        public const string SP_NUMBERFIELDTYPE = nameof(SP_NUMBERFIELDTYPE);
        public const string SP_STRINGBOOLEANVALUE_TRUE = nameof(SP_STRINGBOOLEANVALUE_TRUE);
        public const string SP_USERFIELDTYPE = nameof(SP_USERFIELDTYPE);
        public const string SPACE_SEPARATOR = nameof(SPACE_SEPARATOR);
        public const string STATUS_EXPORTING_CONTENTS_WITHIN = nameof(STATUS_EXPORTING_CONTENTS_WITHIN);
        public const string STATUS_EXPORTING_DOCUMENTS_WITHIN = nameof(STATUS_EXPORTING_DOCUMENTS_WITHIN);
        public const string STATUS_EXPORTING_FOLDERS_WITHIN = nameof(STATUS_EXPORTING_FOLDERS_WITHIN);
        public const string taskRunnerCore = nameof(taskRunnerCore);
        public const string taskRunnerCoreColumns = nameof(taskRunnerCoreColumns);
        public const string TaskRunnerCoreColumns = nameof(TaskRunnerCoreColumns);
        public const string TAXONOMIESSEPARATOR = nameof(TAXONOMIESSEPARATOR);
        public const string taxonomyValueNotFound = nameof(taxonomyValueNotFound);
        public const string termStoreName1 = nameof(termStoreName1);
        public const string utilizeTermStoredef = nameof(utilizeTermStoredef);
        public const string ValueFrom = nameof(ValueFrom);
    }

    internal static partial class ResourceHelper
    {
        public const string ActionStatusErrorConcat = nameof(ActionStatusErrorConcat);
        public const string CategoryColon = nameof(CategoryColon);
        public const string CharacterSpace = nameof(CharacterSpace);
        public const string DotKeyword = nameof(DotKeyword);
        public const string ErrorContentApprovalWorkflowFailMigrationMessage = nameof(ErrorContentApprovalWorkflowFailMigrationMessage);
        public const string ErrorContentTypeMessage = nameof(ErrorContentTypeMessage);
        public const string ErrorDestinationViewMigrationCreatedMessage = nameof(ErrorDestinationViewMigrationCreatedMessage);
        public const string ErrorDestinationViewMigrationFail = nameof(ErrorDestinationViewMigrationFail);
        public const string ErrorDestinationViewMigrationIgnored = nameof(ErrorDestinationViewMigrationIgnored);
        public const string ErrorDestinationViewMigrationIgnoredMessage = nameof(ErrorDestinationViewMigrationIgnoredMessage);
        public const string ErrorDestinationViewMigrationOverwrittenMessage = nameof(ErrorDestinationViewMigrationOverwrittenMessage);
        public const string ErrorMetadataExtractionFailedSourceItemDoesNotExist = nameof(ErrorMetadataExtractionFailedSourceItemDoesNotExist);
        public const string ErrorMetadataExtractionFailedSourceMetadataEntryIsMissing = nameof(ErrorMetadataExtractionFailedSourceMetadataEntryIsMissing);
        public const string ErrorMetadataExtractionFailedSourceMetadataEntryNotFound = nameof(ErrorMetadataExtractionFailedSourceMetadataEntryNotFound);
        public const string ErrorMetadataListColumnRuleBrokenMessage = nameof(ErrorMetadataListColumnRuleBrokenMessage);
        public const string ErrorMetadataMandatoryFieldIssueMessage = nameof(ErrorMetadataMandatoryFieldIssueMessage);
        public const string ErrorMetadataMigrationSuccessMessage = nameof(ErrorMetadataMigrationSuccessMessage);
        public const string ErrorMetadataSystemUserInvalidMessage = nameof(ErrorMetadataSystemUserInvalidMessage);
        public const string LogGridMetadataExtractionFailedByReason = nameof(LogGridMetadataExtractionFailedByReason);
        public const string LogMessageBeginMigratingViewsforList = nameof(LogMessageBeginMigratingViewsforList);
        public const string PathForwardSlash = nameof(PathForwardSlash);
        public const string SharepointExporterApp = nameof(SharepointExporterApp);
        public const string SharepointON = nameof(SharepointON);
        public const string viewMigration_CreateListViewCatch = nameof(viewMigration_CreateListViewCatch);
        public const string viewMigration_CreateListViewCatch_Write = nameof(viewMigration_CreateListViewCatch_Write);
        public const string viewMigration_CreateListViewProcessViewFilePathInformationCatch = nameof(viewMigration_CreateListViewProcessViewFilePathInformationCatch);
        public const string viewMigration_UpdateListViewCatch = nameof(viewMigration_UpdateListViewCatch);
        public const string viewMigration_UpdateListViewsImportCatch = nameof(viewMigration_UpdateListViewsImportCatch);
        public const string viewMigration_UpdateListViewsImportCatchWrite = nameof(viewMigration_UpdateListViewsImportCatchWrite);
        public const string viewMigration_UpdateListViewsViewProcessCatch = nameof(viewMigration_UpdateListViewsViewProcessCatch);
        public const string ViewMigrationExceptionMessage = nameof(ViewMigrationExceptionMessage);
    }

    internal static partial class SM15Constants
    {
        public const string EMPTYSTRING = nameof(EMPTYSTRING);
    }

    internal static partial class SMConstants
    {
        public const string GROUP_CHECKOUT_ERROR = nameof(GROUP_CHECKOUT_ERROR);
        public const string GROUP_PERMISSION = nameof(GROUP_PERMISSION);
        public const string LIST = nameof(LIST);
        public const string MIGRATE_ERROR = nameof(MIGRATE_ERROR);
        public const string OWNER = nameof(OWNER);
        public const string SITE_PERMISSION_ERROR = nameof(SITE_PERMISSION_ERROR);
        public const string SITE_USERS_GROUP = nameof(SITE_USERS_GROUP);
    }

    internal static partial class SP2007Constants
    {
        public const string ContentType = nameof(ContentType);
    }

    internal static partial class SPConstants
    {
        public const string Author = nameof(Author);
        public const string Created = nameof(Created);
        public const string DiscussionLastUpdated = nameof(DiscussionLastUpdated);
        public const string Editor = nameof(Editor);
        public const string ModerationComments = nameof(ModerationComments);
        public const string ModerationStatus = nameof(ModerationStatus);
        public const string Modified = nameof(Modified);
    }

    internal static partial class SRXWFMHelper
    {
        public const string ChangeConfigXMLFailureInfoLogStatement = nameof(ChangeConfigXMLFailureInfoLogStatement);
        public const string ChangedWorkflowConfigFileLogStatement = nameof(ChangedWorkflowConfigFileLogStatement);
        public const string ChangedWorkflowFilesLogStatement = nameof(ChangedWorkflowFilesLogStatement);
        public const string ChangedWorkflowRulesFileLogStatement = nameof(ChangedWorkflowRulesFileLogStatement);
        public const string ChangeWorkflowConfigFailureInfoLogStatement = nameof(ChangeWorkflowConfigFailureInfoLogStatement);
        public const string ChangeWorkflowFilesBeginLogStatement = nameof(ChangeWorkflowFilesBeginLogStatement);
        public const string ChangeWorkflowFilesFailureInfoLogStatement = nameof(ChangeWorkflowFilesFailureInfoLogStatement);
        public const string ChangeWorkflowRulesFailureInfoLogStatement = nameof(ChangeWorkflowRulesFailureInfoLogStatement);
        public const string ConfigXMLAssociationDataXmlPath = nameof(ConfigXMLAssociationDataXmlPath);
        public const string ConfigXMLAssociationListGUIDXmlAttribute = nameof(ConfigXMLAssociationListGUIDXmlAttribute);
        public const string ConfigXMLAssociationListParentXmlPath = nameof(ConfigXMLAssociationListParentXmlPath);
        public const string ConfigXMLGUIDEnd = nameof(ConfigXMLGUIDEnd);
        public const string ConfigXMLGUIDStart = nameof(ConfigXMLGUIDStart);
        public const string ConfigXMLHistoryListGUIDXmlAttribute = nameof(ConfigXMLHistoryListGUIDXmlAttribute);
        public const string ConfigXMLIdXmlAttribute = nameof(ConfigXMLIdXmlAttribute);
        public const string ConfigXMLListGUIDXmlAttribute = nameof(ConfigXMLListGUIDXmlAttribute);
        public const string ConfigXMLListNameXmlAttribute = nameof(ConfigXMLListNameXmlAttribute);
        public const string ConfigXMLNameXmlAttribute = nameof(ConfigXMLNameXmlAttribute);
        public const string ConfigXMLRulesFileGUIDXmlAttribute = nameof(ConfigXMLRulesFileGUIDXmlAttribute);
        public const string ConfigXMLTaskListGUIDXmlAttribute = nameof(ConfigXMLTaskListGUIDXmlAttribute);
        public const string ConfigXMLTaskListParentXmlPath = nameof(ConfigXMLTaskListParentXmlPath);
        public const string ConfigXMLWorkflowCategoryAttribute = nameof(ConfigXMLWorkflowCategoryAttribute);
        public const string ConfigXMLWorkflowRuleAttribute = nameof(ConfigXMLWorkflowRuleAttribute);
        public const string ConfigXMLWorkflowVersionXmlAttribute = nameof(ConfigXMLWorkflowVersionXmlAttribute);
        public const string ConfigXMLXomlFileGUIDXmlAttribute = nameof(ConfigXMLXomlFileGUIDXmlAttribute);
        public const string DebugFileName = nameof(DebugFileName);
        public const string ExclamationEndBracket = nameof(ExclamationEndBracket);
        public const string ForwardSlash = nameof(ForwardSlash);
        public const string LogFileName = nameof(LogFileName);
        public const string RulesFileContentLogStatement = nameof(RulesFileContentLogStatement);
        public const string RulesFileExtension = nameof(RulesFileExtension);
        public const string SrcRulesXml = nameof(SrcRulesXml);
        public const string SrcXomlFile = nameof(SrcXomlFile);
        public const string TargetXomlFile = nameof(TargetXomlFile);
        public const string TaskListExists = nameof(TaskListExists);
        public const string TrackWorkflowDebugLogStatement = nameof(TrackWorkflowDebugLogStatement);
        public const string TrackWorkflowErrorLogStatement = nameof(TrackWorkflowErrorLogStatement);
        public const string UserTaskListName = nameof(UserTaskListName);
        public const string UserTaskListVariable = nameof(UserTaskListVariable);
        public const string Version = nameof(Version);
        public const string WFMStatusTrackFail = nameof(WFMStatusTrackFail);
        public const string WorkflowHistoryListName = nameof(WorkflowHistoryListName);
        public const string WorkflowListDoesNotExists = nameof(WorkflowListDoesNotExists);
        public const string WorkflowSourceXomlFile = nameof(WorkflowSourceXomlFile);
        public const string WorkflowTrackInfo = nameof(WorkflowTrackInfo);
    }

    internal static partial class SRemarks
    {
        public static string Cancel(params object[] args) => nameof(Cancel);
        public static string Cancelled(params object[] args) => nameof(Cancelled);
        public static string Datas(params object[] args) => nameof(Datas);
        public static string Datas_2(params object[] args) => nameof(Datas_2);
        public static string GetFolderVersion(params object[] args) => nameof(GetFolderVersion);
        public static string Ignored(params object[] args) => nameof(Ignored);
        public static string Migrated(params object[] args) => nameof(Migrated);
        public static string ReadList(params object[] args) => nameof(ReadList);
    }

    internal static partial class SeverityLevel
    {
        public const string Error = nameof(Error);
    }

    internal static partial class SharePointConstants
    {
        public const string ID_FIELD = nameof(ID_FIELD);
        public const string TITLE_FIELD = nameof(TITLE_FIELD);
    }

    internal static partial class ShareStringResources
    {
        public const string ADDITIONAL_INFO_PREFIX = nameof(ADDITIONAL_INFO_PREFIX);
        public const string BACK_SLASH = nameof(BACK_SLASH);
        public const string COMMENT_SOURCE_TOKEN = nameof(COMMENT_SOURCE_TOKEN);
        public const string COMMENT_USER_TOKEN = nameof(COMMENT_USER_TOKEN);
        public const string DOCUMENT_SET_ID = nameof(DOCUMENT_SET_ID);
        public const string FILE_COMMON = nameof(FILE_COMMON);
        public const string FILE_METADATA_MODE = nameof(FILE_METADATA_MODE);
        public const string FOLDER_COMMON = nameof(FOLDER_COMMON);
        public const string FULL_STOP = nameof(FULL_STOP);
        public const string LIST_COMMON = nameof(LIST_COMMON);
        public const string LIST_ITEM_COMMON = nameof(LIST_ITEM_COMMON);
        public const string LIST_ITEM_METADATA_MODE = nameof(LIST_ITEM_METADATA_MODE);
        public const string MAPPED_METADATA_MODE = nameof(MAPPED_METADATA_MODE);
        public const string NOT_APPLICABLE = nameof(NOT_APPLICABLE);
        public const string RENAMED_PREFIX = nameof(RENAMED_PREFIX);
        public const string ROOT_FOLDER_KIND = nameof(ROOT_FOLDER_KIND);
        public const string SENTENCE_SEPARATOR = nameof(SENTENCE_SEPARATOR);
        public const string SLASH_SEPARATOR = nameof(SLASH_SEPARATOR);
        public const string URL_SEPARATOR = nameof(URL_SEPARATOR);
        public const string VALIDATION_MESSAGE_PREFIX = nameof(VALIDATION_MESSAGE_PREFIX);
    }

    internal static partial class SharepointStrings
    {
        public static string acj(params object[] args) => nameof(acj);
        public static string ack(params object[] args) => nameof(ack);
        public static string acm(params object[] args) => nameof(acm);
        public static string acn(params object[] args) => nameof(acn);
        public static string acr(params object[] args) => nameof(acr);
        public static string aka(params object[] args) => nameof(aka);
        public static string akv(params object[] args) => nameof(akv);
        public static string alf(params object[] args) => nameof(alf);
        public static string ayp(params object[] args) => nameof(ayp);
        public static string bbd(params object[] args) => nameof(bbd);
        public static string bir(params object[] args) => nameof(bir);
        public static string bit(params object[] args) => nameof(bit);
        public static string biu(params object[] args) => nameof(biu);
        public static string biw(params object[] args) => nameof(biw);
        public static string bix(params object[] args) => nameof(bix);
        public static string biy(params object[] args) => nameof(biy);
        public static string biz(params object[] args) => nameof(biz);
        public static string bja(params object[] args) => nameof(bja);
        public static string bjb(params object[] args) => nameof(bjb);
        public static string bjc(params object[] args) => nameof(bjc);
        public static string bjd(params object[] args) => nameof(bjd);
        public static string bje(params object[] args) => nameof(bje);
        public static string bjf(params object[] args) => nameof(bjf);
        public static string bjg(params object[] args) => nameof(bjg);
        public static string mh(params object[] args) => nameof(mh);
    }

    internal static partial class SpecialConstants
    {
        public const string sBack = nameof(sBack);
        public const string sDefaultContentTypeForFolder = nameof(sDefaultContentTypeForFolder);
        public const string sForward = nameof(sForward);
        public const string sNewLine = nameof(sNewLine);
        public const string sSemiColonWithNewLineAppended = nameof(sSemiColonWithNewLineAppended);
        public const string sSharePointSite_Seperator_Path = nameof(sSharePointSite_Seperator_Path);
        public const string sSystemDocument_ContentType = nameof(sSystemDocument_ContentType);
    }

    internal static partial class StringConstants
    {
        public const string And = nameof(And);
        public const string AssignmentLessThanOrEqual = nameof(AssignmentLessThanOrEqual);
        public const string BackSlash = nameof(BackSlash);
        public const string BeginsWithComparator = nameof(BeginsWithComparator);
        public const string bslsh = nameof(bslsh);
        public const string ColumnCommentPrefix = nameof(ColumnCommentPrefix);
        public const string CommentSeparator = nameof(CommentSeparator);
        public const string CustomColumnErrorCategory = nameof(CustomColumnErrorCategory);
        public const string CustomColumnsComment = nameof(CustomColumnsComment);
        public const string CustomColumnsUpdate = nameof(CustomColumnsUpdate);
        public const string DateTimeFormatSeparator = nameof(DateTimeFormatSeparator);
        public const string DefaultApprovalStatus = nameof(DefaultApprovalStatus);
        public const string DefaultVersionComment = nameof(DefaultVersionComment);
        public const string EqualsComparator = nameof(EqualsComparator);
        public const string ERXM0220 = nameof(ERXM0220);
        public const string EVTRESEXM129 = nameof(EVTRESEXM129);
        public const string EVTRESEXM131 = nameof(EVTRESEXM131);
        public const string EVTRESEXM132 = nameof(EVTRESEXM132);
        public const string EVTRESEXM143 = nameof(EVTRESEXM143);
        public const string EVTRESEXM170 = nameof(EVTRESEXM170);
        public const string EVTRESEXM175 = nameof(EVTRESEXM175);
        public const string EVTRESEXM176 = nameof(EVTRESEXM176);
        public const string EVTRESEXM77 = nameof(EVTRESEXM77);
        public const string EVTRESEXM78 = nameof(EVTRESEXM78);
        public const string FileInfoErrorCategory = nameof(FileInfoErrorCategory);
        public const string fwdSlash = nameof(fwdSlash);
        public const string IsGreaterThan = nameof(IsGreaterThan);
        public const string IsGreaterThanOrEqual = nameof(IsGreaterThanOrEqual);
        public const string IsLessThan = nameof(IsLessThan);
        public const string IsNotNullComparator = nameof(IsNotNullComparator);
        public const string IsNullComparator = nameof(IsNullComparator);
        public const string LookupFilter = nameof(LookupFilter);
        public const string LookupFilterWithVersion = nameof(LookupFilterWithVersion);
        public const string MULTILINETEXT = nameof(MULTILINETEXT);
        public const string NotEqualsComparator = nameof(NotEqualsComparator);
        public const string NOTES = nameof(NOTES);
        public const string Or = nameof(Or);
        public const string Semicolon = nameof(Semicolon);
        public const string SPColumnForCustomXPColumnNoValueInMetadataTable = nameof(SPColumnForCustomXPColumnNoValueInMetadataTable);
        public const string stbSlash = nameof(stbSlash);
        public const string stfSlash = nameof(stfSlash);
        public const string USER = nameof(USER);
    }

    internal static partial class TaskDescription
    {
        public const string ExportToSPFileListdecider = nameof(ExportToSPFileListdecider);
        public const string FileToCSFileLibMigration = nameof(FileToCSFileLibMigration);
        public const string FileToCSFileListMigration = nameof(FileToCSFileListMigration);
        public const string FileToSPFilel = nameof(FileToSPFilel);
        public const string FileToSPLibMigration = nameof(FileToSPLibMigration);
        public const string FileToSPListMigration = nameof(FileToSPListMigration);
        public const string FileToSPListReimport = nameof(FileToSPListReimport);
        public const string FilterAndExport = nameof(FilterAndExport);
        public const string ReimportLogFile = nameof(ReimportLogFile);
    }

    internal static partial class TaskRunnerConstants
    {
        public const string AddImportedItemsException = nameof(AddImportedItemsException);
        public const string AppConfigXmlFileName = nameof(AppConfigXmlFileName);
        public const string BatchOptionsNotAvailableOrInvalid = nameof(BatchOptionsNotAvailableOrInvalid);
        public const string ExportBatchFileDoesNotExist = nameof(ExportBatchFileDoesNotExist);
        public const string ExportBatchFileValidationError = nameof(ExportBatchFileValidationError);
        public const string ExportBatchFileValidationException = nameof(ExportBatchFileValidationException);
        public const string ExportDestinationPathExistsCheckMessage = nameof(ExportDestinationPathExistsCheckMessage);
        public const string ExportLookupFilePageValidationException = nameof(ExportLookupFilePageValidationException);
        public const string ExportLookupFileValidationException = nameof(ExportLookupFileValidationException);
        public const string ExportMetaLookupFileDoesNotExist = nameof(ExportMetaLookupFileDoesNotExist);
        public const string FixLocalCachingException = nameof(FixLocalCachingException);
        public const string FixLocalCachingLookingForDocumentNode = nameof(FixLocalCachingLookingForDocumentNode);
        public const string ImportedItemDateFormat = nameof(ImportedItemDateFormat);
        public const string ImportedItemsConnectionPrefix = nameof(ImportedItemsConnectionPrefix);
        public const string ImportedItemsConnectionSeparator = nameof(ImportedItemsConnectionSeparator);
        public const string ImportedItemsDateColumn = nameof(ImportedItemsDateColumn);
        public const string ImportedItemsExtendedProperties = nameof(ImportedItemsExtendedProperties);
        public const string ImportedItemsHistoryColumn = nameof(ImportedItemsHistoryColumn);
        public const string ImportedItemsPathColumn = nameof(ImportedItemsPathColumn);
        public const string ImportedItemsSelectQuery = nameof(ImportedItemsSelectQuery);
        public const string ImportedItemsTableException = nameof(ImportedItemsTableException);
        public const string ImportReadObjectTypeResult = nameof(ImportReadObjectTypeResult);
        public const string LoadImportedItemsException = nameof(LoadImportedItemsException);
        public const string LogTraceLevelDebug = nameof(LogTraceLevelDebug);
        public const string LogTraceLevelFailure = nameof(LogTraceLevelFailure);
        public const string LookupStatusSuccess = nameof(LookupStatusSuccess);
        public const string MethodDefinitionColumnsException = nameof(MethodDefinitionColumnsException);
        public const string ReadServerFolderDetectSharePointVersion = nameof(ReadServerFolderDetectSharePointVersion);
        public const string ReadServerFolderException = nameof(ReadServerFolderException);
        public const string ReadServerPathException = nameof(ReadServerPathException);
        public const string ServerIdentifierException = nameof(ServerIdentifierException);
        public const string SourceLibraryColumnsName = nameof(SourceLibraryColumnsName);
        public const string SpObjectDetailAvailableMessage = nameof(SpObjectDetailAvailableMessage);
        public const string sysTraceLevelSuccessFailure = nameof(sysTraceLevelSuccessFailure);
        public const string TaskFlowBeginEvent = nameof(TaskFlowBeginEvent);
        public const string TaskFlowEndRunTaskWithResult = nameof(TaskFlowEndRunTaskWithResult);
        public const string TaskFlowEntrypointExpBuildNode = nameof(TaskFlowEntrypointExpBuildNode);
        public const string TaskFlowException = nameof(TaskFlowException);
        public const string TaskFlowUnableToFixUrlEncodedFolderName = nameof(TaskFlowUnableToFixUrlEncodedFolderName);
        public const string TaskFlowWindowsIDErrorMessage = nameof(TaskFlowWindowsIDErrorMessage);
        public const string TaskReasonBuildPathCouldNotBeAccessed = nameof(TaskReasonBuildPathCouldNotBeAccessed);
        public const string TaskReasonRemoteObjectNotAvailableAtExportSource = nameof(TaskReasonRemoteObjectNotAvailableAtExportSource);
        public const string TaskReasonSourcePathCouldNotBeAccessed = nameof(TaskReasonSourcePathCouldNotBeAccessed);
        public const string TaskReasonSourcePathCouldNotBeAccessedDesc = nameof(TaskReasonSourcePathCouldNotBeAccessedDesc);
        public const string TaskReasonSourcePathCouldNotBeAccessedDescException = nameof(TaskReasonSourcePathCouldNotBeAccessedDescException);
        public const string TaskReasonSourcePathCouldNotBeAccessedException = nameof(TaskReasonSourcePathCouldNotBeAccessedException);
        public const string XmlMethodDefinitionsFileName = nameof(XmlMethodDefinitionsFileName);
        public const string XmlRuleDefinitionsFileName = nameof(XmlRuleDefinitionsFileName);
    }

    internal static partial class WindowMessages
    {
        public const string FailedToStartWorkflow = nameof(FailedToStartWorkflow);
        public const string UnableToLoadSubscription = nameof(UnableToLoadSubscription);
    }

    internal static partial class WorkflowConstants
    {
        public const string HistoryListIdAttr = nameof(HistoryListIdAttr);
        public const string ReusableDefinitionAttr = nameof(ReusableDefinitionAttr);
        public const string ReusableStartManuallyAttr = nameof(ReusableStartManuallyAttr);
        public const string ReusableStartOnChangeAttr = nameof(ReusableStartOnChangeAttr);
        public const string ReusableStartOnCreateAttr = nameof(ReusableStartOnCreateAttr);
        public const string SharePoint2010ScopeAttr = nameof(SharePoint2010ScopeAttr);
        public const string SharePoint2013ScopeAttr = nameof(SharePoint2013ScopeAttr);
        public const string StartManuallyAttr = nameof(StartManuallyAttr);
        public const string StartOnChangeAttr = nameof(StartOnChangeAttr);
        public const string StartOnCreateAttr = nameof(StartOnCreateAttr);
        public const string TaskListIdAttr = nameof(TaskListIdAttr);
    }

    internal static partial class XConstants
    {
        public const string ACTIONSTATUS_FAILURE = nameof(ACTIONSTATUS_FAILURE);
        public const string ACTIONTYPE_INVENTORY = nameof(ACTIONTYPE_INVENTORY);
        public const string CANCEL_LISTLISTITEM = nameof(CANCEL_LISTLISTITEM);
        public const string CANCEL_WEBTRANSLIST = nameof(CANCEL_WEBTRANSLIST);
        public const string CANCEL_WEBTRANSLISTITEM = nameof(CANCEL_WEBTRANSLISTITEM);
        public const string CANCEL_WEBTRANSSITE = nameof(CANCEL_WEBTRANSSITE);
        public const string CONTENTCOUNT = nameof(CONTENTCOUNT);
        public const string EXPORTFILTER_LIST = nameof(EXPORTFILTER_LIST);
        public const string EXPORTFILTER_LISTITEM = nameof(EXPORTFILTER_LISTITEM);
        public const string EXPORTFILTER_SITE = nameof(EXPORTFILTER_SITE);
        public const string EXPORTFILTER_WEBLISTITEM = nameof(EXPORTFILTER_WEBLISTITEM);
        public const string NOTFOUND = nameof(NOTFOUND);
        public const string TASK_INVENTORY_XML_FILE_PATH = nameof(TASK_INVENTORY_XML_FILE_PATH);
    }

    internal static partial class XPlicaActions
    {
        public const string PROPERTY_ORIGNALFILENAME = nameof(PROPERTY_ORIGNALFILENAME);
    }

    internal static partial class XPlicaMessageConstants
    {
        public const string Item_Assigning_Permission_To_Group_Fail = nameof(Item_Assigning_Permission_To_Group_Fail);
        public const string Item_Assigning_Permission_To_User_Fail = nameof(Item_Assigning_Permission_To_User_Fail);
        public const string Item_Assigning_Permission_To_UserGroup_Fail = nameof(Item_Assigning_Permission_To_UserGroup_Fail);
        public const string Item_Assigning_Permission_To_UserGroup_Response_Discard = nameof(Item_Assigning_Permission_To_UserGroup_Response_Discard);
        public const string Item_BreakRoleInheritance_Fail = nameof(Item_BreakRoleInheritance_Fail);
    }

    internal static partial class XPlicaMigrationSpace
    {
        public const string ErrorLogCaption = nameof(ErrorLogCaption);
        public const string ErrorWhileEnumeratingFolder = nameof(ErrorWhileEnumeratingFolder);
        public const string ErrorWhileEnumeratingItems = nameof(ErrorWhileEnumeratingItems);
        public const string ExportFolderActionName = nameof(ExportFolderActionName);
        public const string ExportItemActionName = nameof(ExportItemActionName);
    }

    internal static partial class XPlicaMsg
    {
        public const string ConsumePropertiesWebServiceMsg = nameof(ConsumePropertiesWebServiceMsg);
        public const string errTitle = nameof(errTitle);
        public const string ShowRestrictDocSetExportedMsg2 = nameof(ShowRestrictDocSetExportedMsg2);
        public const string warningTitle = nameof(warningTitle);
    }

    internal static partial class XPlicaProductInformation
    {
        public const string HttpFile = nameof(HttpFile);
        public const string ProductName = nameof(ProductName);
    }

    internal static partial class XPlicaResources
    {
        internal static class Resources
        {
            public const string ERROR_IN_REPLACE_LIST_IDS_WEB_PART_FOR_WORKFLOWS = nameof(ERROR_IN_REPLACE_LIST_IDS_WEB_PART_FOR_WORKFLOWS) + " {0} {1} {2}";
            public const string GET_ALTERNATE_NAME_FAILED = nameof(GET_ALTERNATE_NAME_FAILED) + " {0}";
            public const string IS_FILE_ALREADY_EXISTS_FAILED = nameof(IS_FILE_ALREADY_EXISTS_FAILED) + " {0}";
            public const string MERGE_IN_ITEM_FAILED = nameof(MERGE_IN_ITEM_FAILED) + " {0}";
            public const string WIKIPAGE_LIST_EXPORT_ERROR = nameof(WIKIPAGE_LIST_EXPORT_ERROR) + " {0} {1}";
        }
    }

    internal static partial class XPlicaSR
    {
        public const string bslash = nameof(bslash);
        public const string html_aspx = nameof(html_aspx);
        public const string IOM_RootFolder_Not_Found = nameof(IOM_RootFolder_Not_Found);
        public const string LS_FailedWPImpDynamic = nameof(LS_FailedWPImpDynamic);
        public const string LS_File_WebParts_Exporting = nameof(LS_File_WebParts_Exporting);
        public const string LS_File_WebParts_Exporting_End = nameof(LS_File_WebParts_Exporting_End);
        public const string LS_FileWebPart_Export_Failed = nameof(LS_FileWebPart_Export_Failed);
        public const string LS_FormPageWpUrl = nameof(LS_FormPageWpUrl);
        public const string LS_FORMS_FOLDER = nameof(LS_FORMS_FOLDER);
        public const string LS_FormsWebParts_Export_End = nameof(LS_FormsWebParts_Export_End);
        public const string LS_FormsWebParts_Export_Start = nameof(LS_FormsWebParts_Export_Start);
        public const string LS_LinksReplacement = nameof(LS_LinksReplacement);
        public const string LS_Replace_link = nameof(LS_Replace_link);
        public const string LS_Settingformpagewebpth = nameof(LS_Settingformpagewebpth);
        public const string LS_SettingWebpThUpdate = nameof(LS_SettingWebpThUpdate);
        public const string LS_UpdateFileWp = nameof(LS_UpdateFileWp);
        public const string LS_WebPart_Export_Failed = nameof(LS_WebPart_Export_Failed);
        public const string LS_WebPart_Not_Found = nameof(LS_WebPart_Not_Found);
        public const string LS_WebpartAcessirWebpath = nameof(LS_WebpartAcessirWebpath);
        public const string LS_WebParts_Exporting = nameof(LS_WebParts_Exporting);
        public const string LS_WebParts_Exporting_End = nameof(LS_WebParts_Exporting_End);
        public const string LS_WebpartUrl = nameof(LS_WebpartUrl);
        public const string LS_WebPath_Query_Xml = nameof(LS_WebPath_Query_Xml);
        public const string LS_webPathURL = nameof(LS_webPathURL);
        public const string LS_WpUrlVersion = nameof(LS_WpUrlVersion);
        public const string MN_Replace_Button_Clicked = nameof(MN_Replace_Button_Clicked);
        public const string NO_WEBPARTS_FOUND = nameof(NO_WEBPARTS_FOUND);
        public const string PublishingPageLayout = nameof(PublishingPageLayout);
        public const string TM_LIST_TEMPLATE_NAME = nameof(TM_LIST_TEMPLATE_NAME);
        public const string UNKNOWN = nameof(UNKNOWN);
        public const string UpdateXmlWebparts = nameof(UpdateXmlWebparts);
        public const string WU_According_Settings = nameof(WU_According_Settings);
        public const string WU_File_WebParts = nameof(WU_File_WebParts);
        public const string WU_FormPageWebparts = nameof(WU_FormPageWebparts);
        public const string WU_LIST = nameof(WU_LIST);
        public const string WU_SKIPPED = nameof(WU_SKIPPED);
        public const string WU_WEBPARTS = nameof(WU_WEBPARTS);
        public const string WU_WebParts_On = nameof(WU_WebParts_On);
    }

    internal static partial class XPlicaString
    {
        public const string AttachmentNameSeparator = nameof(AttachmentNameSeparator);
        public const string Backword = nameof(Backword);
        public const string File_already_exists = nameof(File_already_exists);
        public const string ID_UpdateCheckIn = nameof(ID_UpdateCheckIn);
        public const string Issue_ID = nameof(Issue_ID);
        public const string Related_Issues = nameof(Related_Issues);
        public const string UnderScore = nameof(UnderScore);
    }

    internal static partial class XPlicaText
    {
        public const string Alternate = nameof(Alternate);
        public const string CreatedBy = nameof(CreatedBy);
        public const string CreatedByUser = nameof(CreatedByUser);
        public const string CreatedFilename = nameof(CreatedFilename);
        public const string Divide = nameof(Divide);
        public const string FileCreatedByAttribute = nameof(FileCreatedByAttribute);
        public const string FileCreatedDateTitle = nameof(FileCreatedDateTitle);
        public const string FileModifiedByAttribute = nameof(FileModifiedByAttribute);
        public const string FileModifiedDateeTitle = nameof(FileModifiedDateeTitle);
        public const string GetCurrentValue = nameof(GetCurrentValue);
        public const string Metadata = nameof(Metadata);
        public const string ModifiedBy = nameof(ModifiedBy);
        public const string ModifiedByUser = nameof(ModifiedByUser);
        public const string ModifiedFilename = nameof(ModifiedFilename);
        public const string NoEmailAddress = nameof(NoEmailAddress);
        public const string NoInTheInputXMLFile = nameof(NoInTheInputXMLFile);
        public const string NoMetadataFile = nameof(NoMetadataFile);
        public const string NoUser = nameof(NoUser);
        public const string NoValue = nameof(NoValue);
        public const string SetAlternative = nameof(SetAlternative);
        public const string SetAlternativeCurrentDate = nameof(SetAlternativeCurrentDate);
        public const string SetAlternativeSystemUserFor = nameof(SetAlternativeSystemUserFor);
        public const string SystemDateCategory = nameof(SystemDateCategory);
        public const string SystemDateModeErrorHint = nameof(SystemDateModeErrorHint);
        public const string SystemDateModifiedAlternate = nameof(SystemDateModifiedAlternate);
        public const string SystemDateModifiedCreatedWMessage = nameof(SystemDateModifiedCreatedWMessage);
        public const string SystemDateModifiedError = nameof(SystemDateModifiedError);
        public const string SystemDateModifiedTitle = nameof(SystemDateModifiedTitle);
        public const string SystemUser = nameof(SystemUser);
        public const string TheField = nameof(TheField);
        public const string TheInputFileDontHaveMetadataFile = nameof(TheInputFileDontHaveMetadataFile);
        public const string UserDeletedMessage = nameof(UserDeletedMessage);
        public const string ValueForFileCreatedBy = nameof(ValueForFileCreatedBy);
        public const string ValueForFileCreatedDate = nameof(ValueForFileCreatedDate);
        public const string ValueForFileModifiedBy = nameof(ValueForFileModifiedBy);
        public const string ValueForFileModifiedByDefault = nameof(ValueForFileModifiedByDefault);
        public const string ValueForFileModifiedDate = nameof(ValueForFileModifiedDate);
    }

    internal static partial class XplicaConstantStrings
    {
        public const string ConstStringAvailableatDestination = nameof(ConstStringAvailableatDestination);
        public const string ConstStringComplete = nameof(ConstStringComplete);
        public const string ConstStringCompleted = nameof(ConstStringCompleted);
        public const string ConstStringCompletedWithErrors = nameof(ConstStringCompletedWithErrors);
        public const string ConstStringDestSiteCreate = nameof(ConstStringDestSiteCreate);
        public const string ConstStringErrGetSubSiteTemp = nameof(ConstStringErrGetSubSiteTemp);
        public const string ConstStringErrGetSubSiteTemplate = nameof(ConstStringErrGetSubSiteTemplate);
        public const string ConstStringErrGetTopsiteTemplate = nameof(ConstStringErrGetTopsiteTemplate);
        public const string ConstStringEvaluate = nameof(ConstStringEvaluate);
        public const string ConstStringInCompletedByCancellation = nameof(ConstStringInCompletedByCancellation);
        public const string ConstStringInCompletedByEvaluationLimit = nameof(ConstStringInCompletedByEvaluationLimit);
        public const string ConstStringInError = nameof(ConstStringInError);
        public const string ConstStringLibraries = nameof(ConstStringLibraries);
        public const string ConstStringLists = nameof(ConstStringLists);
        public const string ConstStringMerge = nameof(ConstStringMerge);
        public const string ConstStringMigrationNotdone = nameof(ConstStringMigrationNotdone);
        public const string ConstStringNoMatchingTopsiteTemplate = nameof(ConstStringNoMatchingTopsiteTemplate);
        public const string ConstStringNoMatchSitetemplateForMetadata = nameof(ConstStringNoMatchSitetemplateForMetadata);
        public const string ConstStringNone = nameof(ConstStringNone);
        public const string ConstStringProcessInTransition = nameof(ConstStringProcessInTransition);
        public const string ConstStringRefDateFormat = nameof(ConstStringRefDateFormat);
        public const string ConstStringRefTimeFormat = nameof(ConstStringRefTimeFormat);
        public const string ConstStringReplace = nameof(ConstStringReplace);
        public const string ConstStringSameAsSource = nameof(ConstStringSameAsSource);
        public const string ConstStringSingleBackSlashPlus = nameof(ConstStringSingleBackSlashPlus);
        public const string ConstStringSites = nameof(ConstStringSites);
        public const string ConstStringSkipped = nameof(ConstStringSkipped);
        public const string ConstStringSubsiteCreated = nameof(ConstStringSubsiteCreated);
        public const string ConstStringTemplateUnreadable = nameof(ConstStringTemplateUnreadable);
        public const string ConstStringUnavailable = nameof(ConstStringUnavailable);
        public const string ConstStringValidate = nameof(ConstStringValidate);
        public const string ConstStringWebExportNotdone = nameof(ConstStringWebExportNotdone);
        public const string ConstStringWildCardAsterisk = nameof(ConstStringWildCardAsterisk);
        public const string ConstStringWildCardAsteriskExtn = nameof(ConstStringWildCardAsteriskExtn);
        public const string ConstStringWildCardBoth = nameof(ConstStringWildCardBoth);
        public const string ConstStringWildCardFolderOnly = nameof(ConstStringWildCardFolderOnly);
        public const string ConstStringWildCardItemsOnly = nameof(ConstStringWildCardItemsOnly);
        public const string ConstStringWildCardSet = nameof(ConstStringWildCardSet);
        public const string ConstStringWildCardSetForSPToFS = nameof(ConstStringWildCardSetForSPToFS);
        public const string ConstStringWildCardWC = nameof(ConstStringWildCardWC);
        public const string ItemID = nameof(ItemID);
        public const string StrIDField = nameof(StrIDField);
    }

    internal static partial class XplicaMsgCodes
    {
        public static string GetMessage(params object[] args) => nameof(GetMessage);
    }
}
