// Constants of the engine (TaskRunnerCore.*, TaskRunner.Core, ListDetailsCache): log categories and messages, rule
// operators, file names, SharePoint type and field names. Function is the mapping type 023's task model writes
// (ListManagement.Function). The folder content type id prefix is SharePoint's (0x0120).
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class Constants
    {
        internal const string ActionRemark = nameof(ActionRemark);
        internal const string ApplicationName = nameof(ApplicationName);
        internal const string ApplicationVersion = nameof(ApplicationVersion);
        internal const string BuildingMetadata = nameof(BuildingMetadata);
        internal const string CBDFixed = nameof(CBDFixed);
        internal const string CONSTANT_AssociatingCachingFieldsErrorMessage = nameof(CONSTANT_AssociatingCachingFieldsErrorMessage);
        internal const string CONSTANT_ChoiceFieldDefinedMessage = nameof(CONSTANT_ChoiceFieldDefinedMessage);
        internal const string CONSTANT_ChoiceFieldTypeAsString = "Choice";
        internal const string CONSTANT_CompletedMessiFirpt = nameof(CONSTANT_CompletedMessiFirpt);
        internal const string CONSTANT_ContentTypeFieldInternalName = "ContentType";
        internal const string CONSTANT_ContentTypeIdFieldInteralName = "ContentTypeId";
        internal const string CONSTANT_CreatingListCacheMessage = nameof(CONSTANT_CreatingListCacheMessage);
        internal const string CONSTANT_DestinationListAssociatingFieldsMessage = nameof(CONSTANT_DestinationListAssociatingFieldsMessage);
        internal const string CONSTANT_DestinationListMetadataInitializeMessage = nameof(CONSTANT_DestinationListMetadataInitializeMessage);
        internal const string CONSTANT_FieldSkippedFromUpdationPrompt = nameof(CONSTANT_FieldSkippedFromUpdationPrompt);
        internal const string CONSTANT_FileContentApprovalLogColumnName = nameof(CONSTANT_FileContentApprovalLogColumnName);
        internal const string CONSTANT_FirstRowAlreadyDefined = nameof(CONSTANT_FirstRowAlreadyDefined);
        internal const string CONSTANT_FolderContentApprovalLogColumnName = nameof(CONSTANT_FolderContentApprovalLogColumnName);
        internal const string CONSTANT_GatheringFieldsToBeSkippedMessage = nameof(CONSTANT_GatheringFieldsToBeSkippedMessage);
        internal const string CONSTANT_ListLoggingCategory = nameof(CONSTANT_ListLoggingCategory);
        internal const string CONSTANT_MultiChoiceFieldTypeAsString = "MultiChoice";
        internal const string CONSTANT_RemovingCachingContents = nameof(CONSTANT_RemovingCachingContents);
        internal const string CONSTANT_RemovingCachingFailedMessage = nameof(CONSTANT_RemovingCachingFailedMessage);
        internal const string CONSTANT_RemovingReferenceContents = nameof(CONSTANT_RemovingReferenceContents);
        internal const string CONSTANT_RemovingReferenceFailedMessage = nameof(CONSTANT_RemovingReferenceFailedMessage);
        internal const string CONSTANT_RetrivingContentTypeFieldMessage = nameof(CONSTANT_RetrivingContentTypeFieldMessage);
        internal const string CONSTANT_Space = " ";
        internal const string CONSTANT_StartedMessirpt = nameof(CONSTANT_StartedMessirpt);
        internal const string CONSTANT_TaskTypeExternalDataSource = nameof(CONSTANT_TaskTypeExternalDataSource);
        internal const string CONSTANT_TaxonomyCatchAllInternalName = "TaxCatchAll";
        internal const string CONSTANT_TaxonomyFieldPropertyName = nameof(CONSTANT_TaxonomyFieldPropertyName);
        internal const string CONSTANT_TaxonomyFieldTypeAsString = Declarations.TAXONOMY_FIELD_TYPE;
        internal const string CONSTANT_UnderScore = "_";
        internal const string CachingList = nameof(CachingList);
        internal const string Changed = nameof(Changed);
        internal const string Comma = ",";
        internal const string ConnectionStatus = nameof(ConnectionStatus);
        internal const string Contains = nameof(Contains);
        internal const string ContainsData = nameof(ContainsData);
        internal const string ContainsInternal = nameof(ContainsInternal);
        internal const string CreateTempFile = nameof(CreateTempFile);
        // The run's copy of its task is a task folder (TaskRunnerCore.RunTask): the names 020's TaskBase gives a task's settings
        // file (TaskSettingsFile) and items file (TaskSettingsCSVFile), under which the results viewer reads the copy.
        internal static string CurrentTaskSettings => Pelvera.DocKIT.AllList.Updating.MigrationSettings.Constants.FileNames.Task;
        internal static string CurrentTaskSettingsCSV => "ItemsToImport.CSV";
        internal const string DateComparer = nameof(DateComparer);
        internal const string DeepCloseBracket = nameof(DeepCloseBracket);
        internal const string DeepOpenBracket = nameof(DeepOpenBracket);
        internal const string DummyCloseBracket = nameof(DummyCloseBracket);
        internal const string DummyOpenBracket = nameof(DummyOpenBracket);
        internal const string EQS = nameof(EQS);
        internal const string ERRORCAPTION = nameof(ERRORCAPTION);
        internal const string Exception = nameof(Exception);
        internal const string ExceptionTaskSettingCollect = nameof(ExceptionTaskSettingCollect);
        internal const string FileProtocol = "file:";
        internal const string FormulaError = nameof(FormulaError);
        internal const string FormulaExpression = nameof(FormulaExpression);
        internal const string Function = Pelvera.DocKIT.AllList.Updating.ListManagement.Function;
        internal const string FunctionNoOperation = nameof(FunctionNoOperation);
        internal const string Information = nameof(Information);
        internal const string MappingFolderName = nameof(MappingFolderName);
        internal const string NContains = nameof(NContains);
        internal const string NEq = nameof(NEq);
        internal const string OR = nameof(OR);
        internal const string RequiredMetadataExcelNotFound = nameof(RequiredMetadataExcelNotFound);
        internal const string SValue = nameof(SValue);
        internal const string SemiColonSpace = "; ";
        internal const string Slash = "/";
        internal const string Static = nameof(Static);
        internal const string TaskResult = nameof(TaskResult);
        internal const string Yes = nameof(Yes);
        internal const string _ContentTypeId = "0x0120";
        internal const string _FileCreatedBy = nameof(_FileCreatedBy);
        internal const string _FileModifiedBy = nameof(_FileModifiedBy);
        internal const string _SystemAccount = nameof(_SystemAccount);
        internal const string _UserName = nameof(_UserName);
    }
}
