// Enumerations that the runner TaskRunner names and no file of the first commit holds, written from their callers
// (members in the order the callers imply: an activity result at or past Warning counts as a warning or an error).
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>The result of an activity-log entry (stored as int in ActivityLogData.Result).</summary>
    public enum ActivityResult
    {
        Success,
        Information,
        Warning,
        Error
    }

    /// <summary>Why a file was not transferred (stored as int in the activity log's result).</summary>
    public enum FileTransferStatusCode
    {
        InvalidFilename,
        LengthyFilename,
        IgnoredBasedOnRule,
        EvalMetadataRuleTableError,
        ExceptionOccurred
    }

    /// <summary>Why a file's upload or metadata update failed (stored as int in the activity log's result).</summary>
    public enum XPlicaErrorType
    {
        Unknown,
        FileUploadOperationFailed,
        FileContentUploadFailed,
        FileMetadataUpdateFailed,
        FileCheckInSkipped,
        DestinationSharepointLicensingFault,
        VirtualVideoUploadFailed,
        VirtualVideoMetaDataUpdateFailed
    }

    /// <summary>Where a metadata value comes from.</summary>
    public enum PropertyType
    {
        CustomProperty,
        FileProperty,
        MetaDataProperty
    }

    /// <summary>The content approval status of an item.</summary>
    public enum SPContentApprovalStatusType
    {
        Undefined,
        Approved,
        contApp_Pending
    }

    /// <summary>How a column's value is made: a constant, a formula, another field or a file property.</summary>
    public enum FieldDataFormat
    {
        dfConstant,
        dfEvaluate,
        dfField,
        dfProperty
    }

    /// <summary>Positions of the default fields in an item's DefaultFields.</summary>
    public enum DefaultItemFields
    {
        CONTENTTYPE,
        FILECREATEDDATE,
        FILEMODIFIEDDATE,
        FILECONTENTAPPROVALSTATUS,
        FILECONTENTAPPROVALSTATUS_APPROVALCOMMENTS,
        HTMLCONVERSIONCREATEDBY,
        HTMLCONVERSIONMODIFIEDBY
    }

    /// <summary>The date ranges of an incremental import's change filter (the migrator's runner has the same).</summary>
    internal enum DateRangeEnum
    {
        WithinThisWeek,
        WithinThisMonth,
        WithinLastWeek,
        WithinLastMonth,
        ChangedOnYesterday,
        ChangedOnToday,
        LastOneWeek,
        LastTwoWeek
    }
}
