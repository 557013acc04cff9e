// Records that the runner TaskRunner hands between its steps (missing from the first commit), written from its files:
// a source row read from the task (SourceRetrievalProcess), the item prepared for import (PrepareProcess) and what
// the import returns (DestinationItemDetails), a folder of the source tree, and a folder's or file's resolved system value
// (TaskRunner.4, ReviewApprovalSettings; TaskRunner.5 reads the same results as FieldValues). They stay out of the build with the
// runner, since they name its nested FolderOption. The members typed by the destination object model (parent folder,
// list, default fields) are not here yet: the runner's files name that model in several incompatible forms.
using System;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>One row of the task's source list as SourceRetrievalProcess reads it.</summary>
    public class SourceItemDetails
    {
        public int EntryIndex { get; set; }
        public bool IsEntry { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public string EntryPath { get; set; } = string.Empty;
        public string DestinationPath { get; set; } = string.Empty;
        public string RelativePath { get; set; } = string.Empty;
        public string NewName { get; set; } = string.Empty;
        public string NewFolder { get; set; } = string.Empty;
        public string LinkName { get; set; } = string.Empty;
        public string DocumentVersion { get; set; } = string.Empty;
        public string ListID { get; set; } = string.Empty;
        public string ListTitle { get; set; } = string.Empty;
        public bool IsCreateTopLevelFolder { get; set; }
        public bool CanAllowDocumentSet { get; set; }
        public FolderTraversalOption FolderImportOption { get; set; } = FolderTraversalOption.AllFilesAndFolders;
        public TaskRunner.FolderOption FolderUpdateOption { get; set; } = TaskRunner.FolderOption.UpdateTopFolderOnly;
    }

    /// <summary>A file or folder prepared for import.</summary>
    public class ItemDetails
    {
        public int EntryIndex { get; set; }
        public bool IsEntry { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public string EntryPath { get; set; } = string.Empty;
        public string DestinationPath { get; set; } = string.Empty;
        public string RelativePath { get; set; } = string.Empty;
        public string DocumentVersion { get; set; } = string.Empty;
        public double Size { get; set; }
        public bool DoNotImportWithErrors { get; set; }
        /// <summary>The source object (a file or folder of the source store); callers cast it to what they expect.</summary>
        public object RemoteObject { get; set; }
        public ActivityLogData Tracker { get; set; }
    }

    /// <summary>What importing one item returned: its activity-log record and whether it succeeded.</summary>
    public class DestinationItemDetails
    {
        public int Index { get; set; }
        public bool IsEntry { get; set; }
        public bool SUCCESS { get; set; }
        public bool IsVersion { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public string DocumentVersion { get; set; } = string.Empty;
        public double SourceSize { get; set; }
        public object remoteObject { get; set; }
        public ActivityLogData Tracker { get; set; }
    }

    /// <summary>A folder of the source tree on its way to the destination.</summary>
    public class FolderDetails
    {
        public int EntryIndex { get; set; }
        public bool IsEntry { get; set; }
        public string SourcePath { get; set; } = string.Empty;
        public string EntryPath { get; set; } = string.Empty;
        public bool IsNewFolder { get; set; }
        public bool IsUpdateMetadata { get; set; }
        public bool IsCreateAsDocumentSet { get; set; }
    }

    /// <summary>A folder's system date or user as TaskRunner.4 resolves it: the value, its second form (universal time or
    /// the user's identity) and what went wrong.</summary>
    public class FolderSystemDateMetadata
    {
        public string MetadataName { get; set; } = string.Empty;
        public object MetadataValue { get; set; }
        public object SecondaryValue { get; set; }
        public string Warning { get; set; } = string.Empty;
        public string ErrorMessage { get; set; } = string.Empty;
    }

    /// <summary>A file's approval status, approver comment or system date as TaskRunner.ReviewApprovalSettings resolves
    /// it: the activity, the value (and its universal time for dates) and what went wrong.</summary>
    public class TargetFileContentApprovalStatus
    {
        public string Action { get; set; } = string.Empty;
        public object Value { get; set; }
        public DateTime ValueUtc { get; set; }
        public string ActionString { get; set; } = string.Empty;
        public string ErrorMessage { get; set; } = string.Empty;
    }
}
