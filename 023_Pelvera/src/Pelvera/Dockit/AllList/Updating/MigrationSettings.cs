namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The list updater's settings string table as UpdateRunner calls it (missing from the first commit):
    /// placeholders per BUILD.md, each text member returns its own name. ModuleEnum names the two modules
    /// that a runner works in.
    /// </summary>
    public static class MigrationSettings
    {
        public static class Constants
        {
            public enum ModuleEnum
            {
                Document,
                Folder
            }

            public static class FileNames
            {
                public static string AppDataLinkMappingFolder => nameof(AppDataLinkMappingFolder);
                public static string BatchUpdatingLog => nameof(BatchUpdatingLog);
                public static string FromClientIDBatchUpdatingErrorLog => nameof(FromClientIDBatchUpdatingErrorLog);
                public static string ListItemProcessCountFile => nameof(ListItemProcessCountFile);
                public static string ListSettingsFile => nameof(ListSettingsFile);
                public static string Result => nameof(Result);
                // The name of a task's settings file (020's TaskBase.GetTaskSettingsFile): the run's copy of the
                // task keeps it, so that the results viewer reads that copy as a task folder.
                public static string Task => "Details.XML";
                // The results viewer (022's UpdateTaskActivityViewer) reads the run's logs under these names: the
                // details and error logs are the ones the runner writes (CreateTaskActivityPersistance).
                public static string ListActivityDetailsFile => PropertyNames.ActivityLogTable;
                public static string UpdateActivityErrorsFile => PropertyNames.ErrorActivityLogTable;
                public static string UpdateActivityErrorsLogFile => nameof(UpdateActivityErrorsLogFile);
                public static string TaskOptionsFileName => nameof(TaskOptionsFileName);
            }
        }

        public static class XmlAttributeParameter
        {
            // The separators of local paths and of web URLs, as their names say: not texts of the string table.
            public static string BackWardSlash => "\\";
            public static string WebRelativeUrl => "/";
            public static string dirParam => nameof(dirParam);
            public static string strDeletingAttachments => nameof(strDeletingAttachments);
            public static string strTemp => nameof(strTemp);
            public static string strTemp1 => nameof(strTemp1);
            public static string strTemp2 => nameof(strTemp2);
        }

        public sealed class LocalizedResStrings
        {
            public static LocalizedResStrings Current { get; } = new LocalizedResStrings();

            public BatchFileFieldsTable BatchFileFields { get; } = new BatchFileFieldsTable();
            public LogMessagesTable LogMessages { get; } = new LogMessagesTable();
            public ProcessingResStringsTable ProcessingResStrings { get; } = new ProcessingResStringsTable();
            public ProcessingStatusDescriptionTable ProcessingStatusDescription { get; } = new ProcessingStatusDescriptionTable();
        }

        public sealed class BatchFileFieldsTable
        {
            public string New_Folder => nameof(New_Folder);
            public SubCategoryInstructionOptionValuesTable SubCategoryInstructionOptionValues { get; } = new SubCategoryInstructionOptionValuesTable();
        }

        public sealed class SubCategoryInstructionOptionValuesTable
        {
            public string DeleteAllItems => nameof(DeleteAllItems);
            public string UpdateItems => nameof(UpdateItems);
        }

        public sealed class LogMessagesTable
        {
            public string ActionNameText => nameof(ActionNameText);
            public string ActionNotSupported => nameof(ActionNotSupported);
            public string ActionNotSupportedForFolder => nameof(ActionNotSupportedForFolder);
            public string AttachmentToDelete => nameof(AttachmentToDelete);
            public string DoesNotExistDestinationText => nameof(DoesNotExistDestinationText);
            public string EntireAttachmentsToDelete => nameof(EntireAttachmentsToDelete);
            public string ErrorCancellingTask => nameof(ErrorCancellingTask);
            public string ErrorCreatingRequiredFolderInBatch => nameof(ErrorCreatingRequiredFolderInBatch);
            public string ErrorDisposingMethod => nameof(ErrorDisposingMethod);
            public string ErrorInDeletingAttachments => nameof(ErrorInDeletingAttachments);
            public string ErrorInUpdationProgress => nameof(ErrorInUpdationProgress);
            public string ErrorProcessingFolder => nameof(ErrorProcessingFolder);
            public string ErrorReadingFolderItem => nameof(ErrorReadingFolderItem);
            public string ErrorUpdatingFolderMetadata => nameof(ErrorUpdatingFolderMetadata);
            public string FolderDoesNotExistText => nameof(FolderDoesNotExistText);
            public string LabelReferingText => nameof(LabelReferingText);
            public string LabelReferingTextDueToOperation => nameof(LabelReferingTextDueToOperation);
            public string LogDeletingItem => nameof(LogDeletingItem);
            public string LogRunTask => nameof(LogRunTask);
            public string RunningTask => nameof(RunningTask);
        }

        public sealed class ProcessingResStringsTable
        {
            public string AttachmentOptionNotSelectedText => nameof(AttachmentOptionNotSelectedText);
            public string FailureReadMetadata => nameof(FailureReadMetadata);
            public string FolderNotProcessed => nameof(FolderNotProcessed);
            public string ItemNotProcessed => nameof(ItemNotProcessed);
            public string LookupFolderNotPresent => nameof(LookupFolderNotPresent);
            public string RequiredFileFolderList => nameof(RequiredFileFolderList);
            public string RestrictedByFolderSettings => nameof(RestrictedByFolderSettings);
            public string UpdatedMetadata => nameof(UpdatedMetadata);
            public string UpdatingFile => nameof(UpdatingFile);
        }

        public sealed class ProcessingStatusDescriptionTable
        {
            public string CreateFailed => nameof(CreateFailed);
            public string Created => nameof(Created);
            public string CreatedDummy => nameof(CreatedDummy);
            public string Creating => nameof(Creating);
            public string CreatingFolder => nameof(CreatingFolder);
            public string DeleteAttachmentsFailed => nameof(DeleteAttachmentsFailed);
            public string DeleteFailed => nameof(DeleteFailed);
            public string DeleteFolderFailed => nameof(DeleteFolderFailed);
            public string Deleted => nameof(Deleted);
            public string DeletedAttachments => nameof(DeletedAttachments);
            public string DeletedFolder => nameof(DeletedFolder);
            public string Deleting => nameof(Deleting);
            public string DeletingAllAttachments => nameof(DeletingAllAttachments);
            public string DeletingFolder => nameof(DeletingFolder);
            public string Failed => nameof(Failed);
            public string Incomplete => nameof(Incomplete);
            public string NotFound => nameof(NotFound);
            public string OverwriteFailed => nameof(OverwriteFailed);
            public string Overwritten => nameof(Overwritten);
            public string ReadingDetails => nameof(ReadingDetails);
            public string ReadingFolderDetails => nameof(ReadingFolderDetails);
            public string UpdateFailed => nameof(UpdateFailed);
            public string Updated => nameof(Updated);
            public string Updating => nameof(Updating);
            public string UpdatingFolder => nameof(UpdatingFolder);
        }
    }
}
