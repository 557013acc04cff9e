// Records that the runner TaskRunner hands between its steps (missing from the first commit), written from its files:
// a source row read from the task (SourceRetrievalProcess), the item prepared for import (PrepareProcess) and what
// the import returns (DestinationItemDetails), a folder of the source tree, and a folder's or file's resolved system value
// (TaskRunner.FolderSystemMetadata, ReviewApprovalSettings; TaskRunner.FieldValueAssignment reads the same results as FieldValues). They stay out of the build with the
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
        /// <summary>The target folder the row's item goes in (TaskRunner.TargetConnectAndMigration sets it once the destination is checked).</summary>
        public Pelvera.SharePoint.Lists.RemoteFolder ParentFolder { get; set; }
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
        /// <summary>The metadata read for the item and the target folder it goes in.</summary>
        public System.Collections.Generic.Dictionary<string, object> Values { get; set; }
        public Pelvera.SharePoint.Lists.RemoteFolder ParentFolder { get; set; }
        /// <summary>The target item (file or folder) the step works on (TaskRunner.ImportProcess, FolderProcess, FileAndUpdateProcess, Main).</summary>
        public Pelvera.SharePoint.Lists.RemoteItem RemoteObject { get; set; }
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
        public Pelvera.SharePoint.Lists.RemoteItem remoteObject { get; set; }
        public ActivityLogData Tracker { get; set; }
        /// <summary>The item's default fields in AssignDefaultFieldsValue's order (content type, approval status, approver
        /// comment, created, modified, created by, modified by, check-in comment) and its mapped fields.</summary>
        public FieldValues[] DefaultFields { get; set; }
        public FieldValues[] CustomFields { get; set; }
        /// <summary>The choice fields whose choices the item's values extend, with the values to add.</summary>
        public System.Collections.Generic.Dictionary<ChoiceType, System.Collections.Specialized.StringCollection> UpdateChoiceFields { get; set; }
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
        /// <summary>The folder in the target library, the folder it goes in, its library and the metadata read for it.</summary>
        public Pelvera.SharePoint.Lists.RemoteFolder Folder { get; set; }
        public Pelvera.SharePoint.Lists.RemoteFolder ParentFolder { get; set; }
        public Pelvera.SharePoint.Lists.List ParentList { get; set; }
        public System.Collections.Generic.Dictionary<string, object> MetadaValues { get; set; }
    }

    /// <summary>A term value holding characters a term may not have (TaskRunner.TaxonomyAndContentType throws it when creating missing terms
    /// and collects the values that raise it).</summary>
    public class InvalidTermCharactersException : Exception
    {
        public InvalidTermCharactersException(string termValue)
            : base(termValue)
        {
            TermValue = termValue;
        }

        public string TermValue { get; }
    }
}
