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

    /// <summary>The content approval status of an item. The first five line up with DocKIT's ContentApprovalStatusOptions
    /// and the server service's status (TaskRunner.CreatedByAndFolderApproval casts the option to the status); Undefined leaves the status as the
    /// library gives it.</summary>
    public enum SPContentApprovalStatusType
    {
        Approved,
        Denied,
        Pending,
        Draft,
        Scheduled,
        Undefined,
        contApp_Pending = Pending
    }

    /// <summary>Positions of the default fields in an item's DefaultFields, in the order AssignDefaultFieldsValue (TaskRunner.FieldValueAssignment)
    /// fills them.</summary>
    public enum DefaultItemFields
    {
        CONTENTTYPE = 0,
        FILECONTENTAPPROVALSTATUS = 1,
        FILECONTENTAPPROVALSTATUS_APPROVALCOMMENTS = 2,
        FILECREATEDDATE = 3,
        FILEMODIFIEDDATE = 4,
        HTMLCONVERSIONCREATEDBY = 5,
        HTMLCONVERSIONMODIFIEDBY = 6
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
