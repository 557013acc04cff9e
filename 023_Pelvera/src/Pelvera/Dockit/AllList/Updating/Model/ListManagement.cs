namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// Texts of the list updater's task model: task types, mapping types, system column names and log
    /// texts (placeholders per BUILD.md: each returns its own name).
    /// </summary>
    public static class ListManagement
    {
        public const string AllListDeletionTask = nameof(AllListDeletionTask);
        public const string AllListUpdatingBatchMode = nameof(AllListUpdatingBatchMode);
        public const string AllListUpdatingTask = nameof(AllListUpdatingTask);
        public const string AzureColumn = nameof(AzureColumn);
        public const string BatchFileException = nameof(BatchFileException);
        public const string BatchProcessingFile = nameof(BatchProcessingFile);
        public const string CheckInComments = nameof(CheckInComments);
        public const string ContentApprovalStatus = nameof(ContentApprovalStatus);
        public const string ContentApprovalStatusComment = nameof(ContentApprovalStatusComment);
        public const string ContentType = nameof(ContentType);
        public const string CustomProperties = nameof(CustomProperties);
        public const string DocContainerDefault = nameof(DocContainerDefault);
        public const string FileCreateDate = nameof(FileCreateDate);
        public const string FileCreatedBy = nameof(FileCreatedBy);
        public const string FileModifiedBy = nameof(FileModifiedBy);
        public const string FileModifiedDate = nameof(FileModifiedDate);
        public const string FolderContentType = nameof(FolderContentType);
        public const string Function = nameof(Function);
        public const string GetTaskColumn = nameof(GetTaskColumn);
        public const string GetTaskDetails = nameof(GetTaskDetails);
        public const string GetTaskMetadata = nameof(GetTaskMetadata);
        public const string Import = nameof(Import);
        // The library (batch) wizard's task type, as 022's TaskWizardManager.LibraryTaskTypeName() gives it (VB sees this
        // class under both casings of its namespace, so 022 returns the same text); the engine's lookup-file route.
        public const string LibraryTaskTypeName = nameof(LibraryTaskTypeName);
        public const string InfoHeadingPrefix = nameof(InfoHeadingPrefix);
        public const string InfoHeadingPrefix1 = nameof(InfoHeadingPrefix1);
        public const string InputHeading = nameof(InputHeading);
        public const string MappingDetailsEx = nameof(MappingDetailsEx);
        public const string Message = nameof(Message);
        public const string Name = nameof(Name);
        public const string Specific = nameof(Specific);
        public const string SpecificColumn = nameof(SpecificColumn);
        public const string TaskListMappingsFailed = nameof(TaskListMappingsFailed);
        public const string UI_LOG_HEADER = nameof(UI_LOG_HEADER);
    }
}

namespace Pelvera.DocKIT.Settings
{
    /// <summary>The application-wide defaults that new metadata settings start from.</summary>
    public static class Settings
    {
        public static Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType SystemUserIDQueryType;
        public static Pelvera.SharePoint.Remoting.FillInFieldAppendType FillInAppendType;
    }
}
