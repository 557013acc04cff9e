// Action statuses, remarks, log categories, result codes and task kinds of the engine (TaskRunnerCore.ItemMetadataAndAttachments/.ItemMetadataValues):
// ActionStatus, Uphold, Exceptional, InformationText, ErrorMessageCollector, TaskKnowing (the task's type texts) and
// ResultCode (the action result numbers: -704 and 20 are the codes 023's Updating.cs gives a rule that failed to evaluate
// and a rule that excluded the item; the mandatory column and name conflict codes are shown by no file and are new numbers).
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class ActionStatus
    {
        internal const string Ignored = nameof(Ignored);
        internal const string NotDeleted = nameof(NotDeleted);
        internal const string NotImported = nameof(NotImported);
    }

    internal static class Uphold
    {
        internal const string ImportButFailedMetadata = nameof(ImportButFailedMetadata);
        internal const string NotImported = nameof(NotImported);
        internal const string UnableToCheckInFile = nameof(UnableToCheckInFile);
    }

    internal static class Exceptional
    {
        internal const string AssignmentFailure = nameof(AssignmentFailure);
        internal const string CheckInFailure = nameof(CheckInFailure);
        internal const string FileUploadFailure = nameof(FileUploadFailure);
        internal const string InvalidRuleMetadata = nameof(InvalidRuleMetadata);
    }

    internal static class InformationText
    {
        internal const string Exception = nameof(Exception);
    }

    internal static class ErrorMessageCollector
    {
        internal const string ErrorDelimiterLiteral = nameof(ErrorDelimiterLiteral);
    }

    // The task kinds whose item takes its values from the lookup file's row (TaskRunnerCore.ItemMetadataAndAttachments AssignMetadata): the
    // library (batch) task reads its CSV file so.
    internal static class TaskKnowing
    {
        internal const string CSV = Pelvera.DocKIT.AllList.Updating.ListManagement.LibraryTaskTypeName;
        internal const string HTML = nameof(HTML);
        internal const string XLS = nameof(XLS);
    }

    internal static class ResultCode
    {
        internal const int PrepareImportRuleFailure = -704;
        internal const int MetadataConditionNotSatisfied = 20;
        internal const int MetadataMandatoryColumnError = -706;
        internal const int NameConflict = -707;
    }
}
