// ListManagementConstant: content approval statuses, system date/user messages and the approver comments'
// tokens of TaskRunner.Sharepoint.Core. ContentApprovalStatusErrorMessage is a format with one argument.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class ListManagementConstant
    {
        internal const string ApplicationName = nameof(ApplicationName);
        internal const string ApplicationVersion = nameof(ApplicationVersion);
        internal const string ApprovedContentApprovalStatus = nameof(ApprovedContentApprovalStatus);
        internal const string ApproverCommentsLogSource = nameof(ApproverCommentsLogSource);
        internal const string ContentApprovalStatusErrorMessage = nameof(ContentApprovalStatusErrorMessage) + " {0}";
        internal const string ContentApprovalStatusMessageInfoMetadata = nameof(ContentApprovalStatusMessageInfoMetadata);
        internal const string ContentApprovalStatusMessageMetadata = nameof(ContentApprovalStatusMessageMetadata);
        internal const string CreatedByMetadata = nameof(CreatedByMetadata);
        internal const string CreatedDateMetadata = nameof(CreatedDateMetadata);
        internal const string DateCreated = nameof(DateCreated);
        internal const string DeniedContentApprovalStatus = nameof(DeniedContentApprovalStatus);
        internal const string DoubleQuotes = "\"";
        internal const string DoubleQuotesCodec = nameof(DoubleQuotesCodec);
        internal const string DraftContentApprovalStatus = nameof(DraftContentApprovalStatus);
        internal const string ErrorMessageForApproverCommentsReplace = nameof(ErrorMessageForApproverCommentsReplace);
        internal const string ErrorMessageForCheckServiceStatusForSystemDate = nameof(ErrorMessageForCheckServiceStatusForSystemDate);
        internal const string ErrorMessageForCheckServiceStatusForSystemUser = nameof(ErrorMessageForCheckServiceStatusForSystemUser);
        internal const string ErrorMessageForPersistSystemDataForFile = nameof(ErrorMessageForPersistSystemDataForFile);
        internal const string ErrorMessageForSetContentApprovalStatus = nameof(ErrorMessageForSetContentApprovalStatus);
        internal const string FileApprovalStatus = nameof(FileApprovalStatus);
        internal const string FileErrorMessageForSystemMetadata = nameof(FileErrorMessageForSystemMetadata);
        internal const string FolderErrorMessageForSystemMetadata = nameof(FolderErrorMessageForSystemMetadata);
        internal const string ModifiedByMetadata = nameof(ModifiedByMetadata);
        internal const string ModifiedDateMetadata = nameof(ModifiedDateMetadata);
        internal const string PendingContentApprovalStatus = nameof(PendingContentApprovalStatus);
        internal const string ScheduledContentApprovalStatus = nameof(ScheduledContentApprovalStatus);
        internal const string SourceUser = nameof(SourceUser);
        internal const string TaskName = nameof(TaskName);
        internal const string UpdateException = nameof(UpdateException);
    }
}
