// Constants classes of the migrator engine that the first commit uses and does not hold. Names whose text the callers
// need to work (file extension, CSV delimiter and quotes, zero, the 57-place header format that Save describes) carry
// that text; the other texts are not in the first commit
// and each such member holds its own name (column names, messages, module names).
// The re-import table's names (ItemsToReimport) carry the texts their readers use: its columns the names 039's
// ReImportFilter reads (SNo, Index, DoesInclude, Source, Destination, TotalWebs … Unprocessed, "Total Size") and the
// runner reads from the re-import file (Index, Source, Destination); the processed-items file it reads is the one the
// runner writes per source entry (035 XMLWriter.UpdateXML: Item elements; the three kinds' counts DMM/Pum/CM = web,
// list and item, as the row's "a/b/c" texts list them; sequential = errors, trailing = ignored, up to version 10 = completed).
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    public static class XPlicaList
    {
        public const string BytesPrefix = nameof(BytesPrefix);
        public const string DestinationIndexColumnName = "Index";
        public const string DestinationPathColumnName = "Destination";
        public const string DestinationVersionColumnName = "Completed";
        public const string DistributionRowElementName = "Item";
        public const string FailedFilesColumnName = "Errors";
        public const string FailedToReadProcessedItemFile = nameof(FailedToReadProcessedItemFile);
        public const string GigaBytesPrefix = nameof(GigaBytesPrefix);
        public const string HiddenRowColumnName = "SNo";
        public const string IncludeColumnName = "DoesInclude";
        public const string IndexColumnName = nameof(IndexColumnName);
        public const string KiloBytesPrefix = nameof(KiloBytesPrefix);
        public const string MegaBytesPrefix = nameof(MegaBytesPrefix);
        public const string MigrationPlanErrorMessage = nameof(MigrationPlanErrorMessage);
        public const string MigrationResultColumnName = nameof(MigrationResultColumnName);
        public const string MigrationStatusColumnName = nameof(MigrationStatusColumnName);
        public const string PendingFilesColumnName = "Unprocessed";
        public const string ReimportRemarksColumnName = nameof(ReimportRemarksColumnName);
        public const string ResultDetailsColumnName = nameof(ResultDetailsColumnName);
        public const string SequencialCountOfFilesWithUniqueNames_CM = "ItemErrors";
        public const string SequencialCountOfFilesWithUniqueNames_DMM = "WebErrors";
        public const string SequencialCountOfFilesWithUniqueNames_Pum = "ListErrors";
        public const string SourceCompliancePolicy = nameof(SourceCompliancePolicy);
        public const string SourceCompliancePolicyCaption = nameof(SourceCompliancePolicyCaption);
        public const string SourceCompliancePolicyHold = nameof(SourceCompliancePolicyHold);
        public const string SourceCompliancePolicyHoldCaption = nameof(SourceCompliancePolicyHoldCaption);
        public const string SourceDmmFilesCount = "TotalItems";
        public const string SourceFilesCount = "TotalWebs";
        public const string SourceNumberOfVersions = "ProcessedSize";
        public const string SourcePathColumnName = "Source";
        public const string SourcePreservation = nameof(SourcePreservation);
        public const string SourcePreservationCaption = nameof(SourcePreservationCaption);
        public const string SourcePumFilesCount = "TotalLists";
        public const string SourceRetentionLabel = nameof(SourceRetentionLabel);
        public const string SourceRetentionLabelCaption = nameof(SourceRetentionLabelCaption);
        public const string SourceRetentionLabelString = nameof(SourceRetentionLabelString);
        public const string SourceRetentionLabelStringCaption = nameof(SourceRetentionLabelStringCaption);
        public const string SourceRetentionPolicy = nameof(SourceRetentionPolicy);
        public const string SourceRetentionPolicyString = nameof(SourceRetentionPolicyString);
        public const string SourceReviewStatus = nameof(SourceReviewStatus);
        public const string SourceReviewStatusCaption = nameof(SourceReviewStatusCaption);
        public const string SourceSize = "Total Size";
        public const string SourceSizeCaption = nameof(SourceSizeCaption);
        public const string SourceSizeInBytes = nameof(SourceSizeInBytes);
        public const string SourceSizeInBytesCaption = nameof(SourceSizeInBytesCaption);
        public const string SourceURLBeforeDMM = "SourcePath";
        public const string SourceUrlColumnName = nameof(SourceUrlColumnName);
        public const string SourceVersionColumnName = nameof(SourceVersionColumnName);
        public const string TargetURLAfterDMM = "DestinationPath";
        public const string TaskInventory = nameof(TaskInventory);
        public const string TaskLog = nameof(TaskLog);
        public const string TrailingCountOfFilesWithUniqueNames_CM = "ItemIgnored";
        public const string TrailingCountOfFilesWithUniqueNames_DMM = "WebIgnored";
        public const string TrailingCountOfFilesWithUniqueNames_Pum = "ListIgnored";
        public const string UpToVersion10Files_CM = "ItemCompleted";
        public const string UpToVersion10Files_DMM = "WebCompleted";
        public const string UpToVersion10Files_Pum = "ListCompleted";
        public const string VersionColumnName = nameof(VersionColumnName);
        public const string ZeroValue = "0";
    }

    public static class ExportTable
    {
        public const string AdminCenterURL = nameof(AdminCenterURL);
        public const string ApplyAll = nameof(ApplyAll);
        public const string ApplyAllFilters = nameof(ApplyAllFilters);
        public const string BaseType = nameof(BaseType);
        public const string ContentInfo = nameof(ContentInfo);
        public const string CreateRootFolder = nameof(CreateRootFolder);
        public const string CreateSite = nameof(CreateSite);
        public const string CreateUnAvailableFolder = nameof(CreateUnAvailableFolder);
        public const string DateFormat = nameof(DateFormat);
        public const string DestinationListTitle = nameof(DestinationListTitle);
        public const string DestinationListUrl = nameof(DestinationListUrl);
        public const string DestinationPath = nameof(DestinationPath);
        public const string DoesContainsfilter = nameof(DoesContainsfilter);
        public const string GroupID = nameof(GroupID);
        public const string IsVersionFetchDateNotUpdate = nameof(IsVersionFetchDateNotUpdate);
        public const string ItemID = nameof(ItemID);
        public const string ItemType = nameof(ItemType);
        public const string MetadataFile = nameof(MetadataFile);
        public const string Replace = nameof(Replace);
        public const string SheetName = nameof(SheetName);
        public const string SiteTemplate = nameof(SiteTemplate);
        public const string SourceListUrl = nameof(SourceListUrl);
        public const string SourcePath = nameof(SourcePath);
        public const string SourceTitle = nameof(SourceTitle);
        public const string SourceWebTemplate = nameof(SourceWebTemplate);
        public const string TargetWebTemplate = nameof(TargetWebTemplate);
        public const string TimeFormat = nameof(TimeFormat);
        public const string TraversalButton = nameof(TraversalButton);
        public const string TraversalOption = nameof(TraversalOption);
        public const string UpdateTemplate = nameof(UpdateTemplate);
    }

    public static class TaskExceptions
    {
        public const string ChildNodeColumnIsNecessaryInMetaFile = nameof(ChildNodeColumnIsNecessaryInMetaFile);
        public const string ColumnDestinationPathisNotReferred = nameof(ColumnDestinationPathisNotReferred);
        public const string ColumnDestinationPathisn = nameof(ColumnDestinationPathisn);
        public const string ColumnSourcePathisNotReferred = nameof(ColumnSourcePathisNotReferred);
    }

    public static class ExportConstants
    {
        public const string AppendFileMetadataErrorMessage = nameof(AppendFileMetadataErrorMessage);
        public const string AppendFolderMetadataErrorMessage = nameof(AppendFolderMetadataErrorMessage);
        public const string AppendItemDataErrorMessage = nameof(AppendItemDataErrorMessage);
        public const string AppendItemMetadataErrorMessage = nameof(AppendItemMetadataErrorMessage);
        public const string Attachments = nameof(Attachments);
        public const string BaseInfoAuthor = nameof(BaseInfoAuthor);
        public const string BaseInfoCheckOutUser = nameof(BaseInfoCheckOutUser);
        public const string BaseInfoContentTypeName = nameof(BaseInfoContentTypeName);
        public const string BaseInfoCreatedBy = nameof(BaseInfoCreatedBy);
        public const string BaseInfoCreatedDateTimeString = nameof(BaseInfoCreatedDateTimeString);
        public const string BaseInfoDescription = nameof(BaseInfoDescription);
        public const string BaseInfoEditor = nameof(BaseInfoEditor);
        public const string BaseInfoItemPath = nameof(BaseInfoItemPath);
        public const string BaseInfoList = nameof(BaseInfoList);
        public const string BaseInfoListName = nameof(BaseInfoListName);
        public const string BaseInfoModified = nameof(BaseInfoModified);
        public const string BaseInfoModifiedBy = nameof(BaseInfoModifiedBy);
        public const string BaseInfoModifiedDateTimeString = nameof(BaseInfoModifiedDateTimeString);
        public const string BaseInfoServerRelativeUrl = nameof(BaseInfoServerRelativeUrl);
        public const string BaseInfoSharePointListItemID = nameof(BaseInfoSharePointListItemID);
        public const string BaseInfoSiteName = nameof(BaseInfoSiteName);
        public const string BaseInfoSize = nameof(BaseInfoSize);
        public const string BaseInfoTitle = nameof(BaseInfoTitle);
        public const string BaseInfoUniqueId = nameof(BaseInfoUniqueId);
        public const string BaseInfoWebUrl = nameof(BaseInfoWebUrl);
        public const string CalculateDateRangeErrorMessage1 = nameof(CalculateDateRangeErrorMessage1);
        public const string CalculateDateRangeErrorMessage2 = nameof(CalculateDateRangeErrorMessage2);
        public const string CalculateDateRangeErrorMessage3 = nameof(CalculateDateRangeErrorMessage3);
        public const string CalculateDateRangeErrorMessage4 = nameof(CalculateDateRangeErrorMessage4);
        public const string CalculateDateRangeErrorMessage5 = nameof(CalculateDateRangeErrorMessage5);
        public const string CalculateDateRangeErrorMessage6 = nameof(CalculateDateRangeErrorMessage6);
        public const string CalculateDateRangeErrorMessage7 = nameof(CalculateDateRangeErrorMessage7);
        public const string CalculateDateRangeErrorMessage8 = nameof(CalculateDateRangeErrorMessage8);
        public const string CalculateDateRangeErrorMessage9 = nameof(CalculateDateRangeErrorMessage9);
        public const string ChildNode = nameof(ChildNode);
        public const string Classification = nameof(Classification);
        public const string ClassificationVersion = nameof(ClassificationVersion);
        public const string ExportFileMetadataErrorMessage = nameof(ExportFileMetadataErrorMessage);
        public const string ExportFolderMetadataErrorMessage = nameof(ExportFolderMetadataErrorMessage);
        public const string ExportItemMetadataErrorMessage = nameof(ExportItemMetadataErrorMessage);
        public const string IndexedFolderTraversal = nameof(IndexedFolderTraversal);
        public const string MessageSeparator = nameof(MessageSeparator);
        public const string No = nameof(No);
        public const string Semicolon = nameof(Semicolon);
        public const string ValidateExportRuleErrorMessage1 = nameof(ValidateExportRuleErrorMessage1);
        public const string ValidateExportRuleErrorMessage2 = nameof(ValidateExportRuleErrorMessage2);
        public const string ValidateFileForMigrationErrorMessage2 = nameof(ValidateFileForMigrationErrorMessage2);
        public const string ValidateFolderErrorMessage1 = nameof(ValidateFolderErrorMessage1);
        public const string ValidateItemForMigrationErrorMessage2 = nameof(ValidateItemForMigrationErrorMessage2);
        public const string ValidateListErrorMessage2 = nameof(ValidateListErrorMessage2);
        public const string XMLExtensionName = ".xml";
        public const string XPCTrue = nameof(XPCTrue);
        public const string Yes = nameof(Yes);
    }

    public static class TaskManagerActivity
    {
        public const string IsValidMetadataTable = nameof(IsValidMetadataTable);
        public const string ModuleName = nameof(ModuleName);
    }

    public static class XPlicaTaskType
    {
        // The task type whose items table ExportItemsDataFile builds and saves to the task's CSV file: the migrator
        // task wizard's own type, under the name it saves its task with (039 LibraryTaskWizard, "Default").
        public const string ExportOperationViaCSV = "Default";
    }

    public static class ExportTaskSettings
    {
        public const string ColumnHeaders = "{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}{11}{12}{13}{14}{15}{16}{17}{18}{19}{20}{21}{22}{23}{24}{25}{26}{27}{28}{29}{30}{31}{32}{33}{34}{35}{36}{37}{38}{39}{40}{41}{42}{43}{44}{45}{46}{47}{48}{49}{50}{51}{52}{53}{54}{55}{56}";
    }

    public static class ExportActivity
    {
        public const string ModuleName = nameof(ModuleName);
        public const string Save = nameof(Save);
    }

    public static class XPlicaConstants
    {
        public const string ActivityModelXML = nameof(ActivityModelXML);
        public const string Asp = nameof(Asp);
        public const string AspNetExtension = nameof(AspNetExtension);
        public const string CSVFileDelimiter = ",";
        public const string CloseBraces = nameof(CloseBraces);
        public const string DateTimeArgs = nameof(DateTimeArgs);
        public const string DateTimeVariable = nameof(DateTimeVariable);
        public const string DateVariable = nameof(DateVariable);
        public const string DefaultFileName = nameof(DefaultFileName);
        public const string Dot = nameof(Dot);
        public const string DoubleQuotes = "\"\"";
        public const string ExportingErrorLog = nameof(ExportingErrorLog);
        public const string FilterProcessErrorLog = nameof(FilterProcessErrorLog);
        public const string HomeFileName = nameof(HomeFileName);
        public const string Http24 = nameof(Http24);
        public const string ListId = nameof(ListId);
        public const string ListIdCloseBraces = nameof(ListIdCloseBraces);
        public const string ListIdOpenBraces = nameof(ListIdOpenBraces);
        public const string MigrationFor = nameof(MigrationFor);
        public const string More = nameof(More);
        public const string Name = nameof(Name);
        public const string NotApplicableMessage = nameof(NotApplicableMessage);
        public const string NotAvailable = nameof(NotAvailable);
        public const string Ns0 = nameof(Ns0);
        public const string Ns1 = nameof(Ns1);
        public const string Ns2 = nameof(Ns2);
        public const string NumberVariable = nameof(NumberVariable);
        public const string OfficeClsID3 = nameof(OfficeClsID3);
        public const string OfficeClsID4 = nameof(OfficeClsID4);
        public const string OfficeWFX2006 = nameof(OfficeWFX2006);
        public const string OfficeWfx2005 = nameof(OfficeWfx2005);
        public const string OpenBraces = nameof(OpenBraces);
        public const string Permission = nameof(Permission);
        public const string PolicyFilter1 = nameof(PolicyFilter1);
        public const string Quote = "\"";
        public const string RulesClrNamespace = nameof(RulesClrNamespace);
        public const string RulesWorkflowNamespace = nameof(RulesWorkflowNamespace);
        public const string SCOutputTrackSymbol = nameof(SCOutputTrackSymbol);
        public const string SelectNodesFilter1 = nameof(SelectNodesFilter1);
        public const string SelectNodesFilter2 = nameof(SelectNodesFilter2);
        public const string Slash = nameof(Slash);
        public const string SourceWebUrl = nameof(SourceWebUrl);
        public const string SupportListXML = nameof(SupportListXML);
        public const string TaskNameVariable = nameof(TaskNameVariable);
        public const string TaskProcessXML = nameof(TaskProcessXML);
        public const string UnExpectedErrorLog = nameof(UnExpectedErrorLog);
        // The URL separator, as a string and as the characters .ExportWeb trims off a web URL (their names give their value).
        public const string UrlSeparatorCharacter = "/";
        public static readonly char[] UrlSepratorCharacterArray = { '/' };
        public const string Value = nameof(Value);
        public const string Wf = nameof(Wf);
        public const string discardChar = nameof(discardChar);
        public const string isDefaultPermission = nameof(isDefaultPermission);
        public const string skipChar = nameof(skipChar);
    }

}
