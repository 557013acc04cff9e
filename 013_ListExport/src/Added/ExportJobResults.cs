// Outcomes of the engine ListExporter (ExportJobBase half) that no file declares: how an export ended, mapped by
// RunTask to the task's RunTaskResult, and the outcome of a metadata rule on an item.
namespace ListExport
{
    public enum ExportResult
    {
        Complete,
        Incomplete,
        Failed,
        CouldntContinue,
        InCompleteByEvalLimit,
        InCompleteByCancellation
    }

    public enum MetadataRuleValidationResult
    {
        Satisfied,
        NotSatisfied,
        ErrorOccurred
    }
}
