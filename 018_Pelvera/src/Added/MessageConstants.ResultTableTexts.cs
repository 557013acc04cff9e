// Texts of the migrator engine's result tables that 039's task activity viewers read (string-table texts; placeholders
// holding their own names, as the rest of this table).
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static partial class MessageConstants
    {
        public const string BatchFileExist = nameof(BatchFileExist);
        public const string Category = nameof(Category);
        public const string ClosingBracket = nameof(ClosingBracket);
        public const string ClosingParenthesis = nameof(ClosingParenthesis);
        public const string ColumnExportHeading = nameof(ColumnExportHeading);
        public const string ContentTypes = nameof(ContentTypes);
        public const string ContentTypes_List_Destination = nameof(ContentTypes_List_Destination);
        public const string ContentTypes_List_Source = nameof(ContentTypes_List_Source);
        public const string ContentTypes_Site = nameof(ContentTypes_Site);
        public const string DataSets = nameof(DataSets);
        public const string Destination = nameof(Destination);
        public const string DestinationUser = nameof(DestinationUser);
        public const string DocumentMetadataExtractionError = nameof(DocumentMetadataExtractionError);
        public const string DocumentMetadataFailureLogLocation = nameof(DocumentMetadataFailureLogLocation);
        public const string Documents = nameof(Documents);
        public const string DoesMetadataFileExist = nameof(DoesMetadataFileExist);
        public const string ExportStatus = nameof(ExportStatus);
        public const string ExportedContentTypes = nameof(ExportedContentTypes);
        public const string Folders = nameof(Folders);
        public const string Items = nameof(Items);
        public const string ListItems = nameof(ListItems);
        public const string ListItems_Text = nameof(ListItems_Text);
        public const string ListLibrary = nameof(ListLibrary);
        public const string Mandatory = nameof(Mandatory);
        public const string Name = nameof(Name);
        public const string No = nameof(No);
        public const string NoDocumentMetadataExtractionError = nameof(NoDocumentMetadataExtractionError);
        public const string NoValue = nameof(NoValue);
        public const string NotAvailable = nameof(NotAvailable);
        public const string OpeningBracket = nameof(OpeningBracket);
        public const string Pair = nameof(Pair);
        public const string Remarks = nameof(Remarks);
        public const string Results = nameof(Results);
        public const string ScheduledTaskFolderContentUpdate = nameof(ScheduledTaskFolderContentUpdate);
        public const string Source = nameof(Source);
        public const string SourceColumn = nameof(SourceColumn);
        public const string SourceProperty = nameof(SourceProperty);
        public const string SourceUser = nameof(SourceUser);
        public const string StatisticsNumberFormat = nameof(StatisticsNumberFormat);
        public const string Summary = nameof(Summary);
        public const string TargetColumn = nameof(TargetColumn);
        public const string TargetProperty = nameof(TargetProperty);
        public const string TaskDetails = nameof(TaskDetails);
        public const string TaskProperty = nameof(TaskProperty);
        public const string UserPropertyMapping = nameof(UserPropertyMapping);
        public const string Webparts = nameof(Webparts);
        public const string Yes = nameof(Yes);
        public const string YesValue = nameof(YesValue);
    }
}
