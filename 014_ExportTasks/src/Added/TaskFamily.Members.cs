// Members of the item exporters' task family (ExportTaskBase and its FileExporter, ItemExporter3, ItemExporter5, with
// ExportWorker, ItemExporter, AttachmentDownloader; missing from the first commit) and of what they read. The family
// names the engine, the item and its statistics under the names of its versions; each name here hands on to the one
// the engine and its model hold. Counters that are raised with Interlocked are renamed in the callers to the fields of
// TransferStatistics (the fullest counters class): the engine keeps one for what was done (TransferTally, Statistics) and one
// for what is expected (ExpectedStatistics, Progress); per list they go to the list's record (ExportContext2: ItemTotal seen,
// RowCount exported, FolderCount folders, SkippedCount skipped, and the sizes).
using System.Collections.Concurrent;
using System.Threading.Tasks;

namespace ExportTasks
{
    internal abstract partial class ExportTaskBase
    {
        /// <summary>The file, item or folder the task exports.</summary>
        protected internal readonly ExportApi.ExportFile ExportItem;

        /// <summary>The list that holds it.</summary>
        protected readonly ExportApi.ExportOptions ItemSource;

        protected internal readonly SharePointListExporter ExportSession;

        /// <summary>The view the list is exported through.</summary>
        protected readonly ExportApi.IListItem Options;

        /// <summary>Whether the file goes out with its versions; the file tasks set it from its version count.</summary>
        protected internal SharePointListExporter.FileType ExportFileType;
    }

    internal sealed partial class FileExporter
    {
        private ExportApi.ExportFile ExportedFile => ExportItem;

        private SharePointListExporter ListEngine => ExportSession;

        private SharePointListExporter.FileType ContentFileType { get => ExportFileType; set => ExportFileType = value; }
    }

    internal sealed partial class ItemExporter3
    {
        private ExportApi.ExportFile SourceFile => ExportItem;

        private SharePointListExporter ListExporter => ExportSession;

        private SharePointListExporter.FileType VersionType { get => ExportFileType; set => ExportFileType = value; }

        /// <summary>The signed-in context the file is downloaded through.</summary>
        private ExportApi.ExportHooks ContentDownloader => ExportItem.GetHooks();
    }

    internal sealed partial class ItemExporter5
    {
        private SharePointListExporter Connection => ExportSession;

        private ExportApi.ExportFile ListItem => ExportItem;

        /// <summary>The folder as the task reads it (ListItem.GetExportItemAsync).</summary>
        private ExportApi.ExportFile SourceItem;

        /// <summary>Whether the folder is still to be created on disk.</summary>
        private bool ShouldCreate;

        /// <summary>The folder's local path.</summary>
        private string TargetPath;
    }

    /// <summary>The bytes of a list's files: all of them and those exported (the library file task adds them).</summary>
    internal partial class ExportContext2
    {
        internal long TotalSize;

        internal long ExportedSize;
    }

    /// <summary>The file name rules under the names the file tasks call them by.</summary>
    internal partial class FileNameBuilder
    {
        internal string MaskFileName(string fileName, string fileUrl, string createdBy, string modifiedBy, string versionLabel) => BuildAlternateFileName(fileName, fileUrl, createdBy, modifiedBy, versionLabel);

        internal string GetMaskedFileName(string fileName, string fileUrl, string createdBy, string modifiedBy, string versionLabel) => BuildAlternateFileName(fileName, fileUrl, createdBy, modifiedBy, versionLabel);

        internal string BuildUniqueFilePath(string filePath, string folderPath, string fileTitle) => GetUniqueFilePath(filePath, folderPath, fileTitle);

        internal string GetMaskedFilePath(string filePath, string folderPath, string fileTitle) => GetUniqueFilePath(filePath, folderPath, fileTitle);

        internal string GetMaskedEntryName(System.Collections.Generic.List<string> existingNames, string fileUrl, string createdBy, string modifiedBy, string versionLabel, string fileName) => BuildUniqueAlternateName(existingNames, fileUrl, createdBy, modifiedBy, versionLabel, fileName);

        internal bool ReleasePath(string filePath) => ReleaseReservedPath(filePath);

        internal bool MatchesFileMask(string filePath) => ReleaseReservedPath(filePath);

        internal string MetadataFileNameOf(string fileName) => BuildMetadataFileName(fileName);

        internal string GetVersionFolder(string versionLabel) => GetVersionFolderName(versionLabel);

        internal string GetVersionFileName(string fileName, string versionLabel) => GetCustomVersionFileName(fileName, versionLabel);

        internal Task<string> ResolveDynamicFolderAsync(string fieldName, long itemId) => GetItemValueAsync(fieldName, itemId);
    }

    internal partial class ExportWorker
    {
        /// <summary>The version being exported.</summary>
        private readonly ExportApi.ExportVersion currentVersion;

        /// <summary>The file it belongs to.</summary>
        private readonly ExportApi.ExportFile versionFile;
    }

    internal partial class ItemExporter
    {
        /// <summary>The file or item whose metadata is written.</summary>
        readonly ExportApi.ExportFile session;

        /// <summary>The engine.</summary>
        readonly SharePointListExporter settings;

        /// <summary>The signed-in context the item is read through.</summary>
        readonly ExportApi.ExportHooks version;
    }

    /// <summary>
    /// The item rules' base under the names of its derived rules (ItemMetadataRule calls it ItemMetadataRuleBase,
    /// MetadataRuleExporter3 MetadataRuleExporter): the item, the log id, the export record and whether the rule
    /// reads the last export's date.
    /// </summary>
    internal abstract partial class MetadataRuleActionWithStoreAdoption
    {
        private bool IsVoiliationInfoRowNeeded;

        protected ExportApi.ExportFile item => TaskStore;

        protected ExportApi.ExportFile SourceItem => TaskStore;

        protected System.Guid taskId => RuleActionUniqueKey;

        protected System.Guid ProcessId => RuleActionUniqueKey;

        protected App.Sharepoint.Export.ExportResultInfo resultInfo => ExportResult;

        protected SharePointListExporter ListExporter => Exporter;

        protected bool filterApplied { get => IsVoiliationInfoRowNeeded; set => IsVoiliationInfoRowNeeded = value; }

        protected bool UsesExportDate { get => IsVoiliationInfoRowNeeded; set => IsVoiliationInfoRowNeeded = value; }
    }

    internal partial class AttachmentDownloader
    {
        /// <summary>The attachment.</summary>
        private readonly ExportApi.ExportAttachment _Attachment;

        /// <summary>The item it is attached to.</summary>
        private readonly ExportApi.ExportFile _ParentItem;

        /// <summary>The signed-in context it is downloaded through.</summary>
        private readonly ExportApi.ExportHooks _Hooks;
    }

    internal partial class ItemExporter6
    {
        internal App.Sharepoint.Export.ExportTarget TargetItem => CurrentItem;

        internal ExportContext2 RecordField => ItemDataRecord;

        internal MetadataRuleExporter2 RuleExporter => RuleExporterProperty;

        internal System.Threading.Tasks.Task<ZipArchiveWriter> GetZipWriterAsync(string path) => GetOrLoadSite(path);
    }

    internal abstract partial class ItemExporter2
    {
        private ExportApi.ExportFile _item;
    }

    /// <summary>The result codes of a task's statistics (FolderStatistics.Revision, the action log's result).</summary>
    internal static class ItemExportStatus
    {
        internal const int Error = -1;
        internal const int Deactivated = 0;
        internal const int Successful = 1;
        internal const int Overwrited = 3;
    }

    public partial class SharePointListExporter
    {
        private readonly TransferStatistics expectedStatistics = new TransferStatistics();

        /// <summary>The task-wide item database (CreateDatabaseAsync opens it).</summary>
        internal SqliteWriter Database => itemDatabase;

        /// <summary>The path of the task-wide item database, as CreateDatabaseAsync builds it.</summary>
        internal static string DatabasePath => string.Format(App.Resources.StringTable.DatabasePathFormat(), string.Concat(AppFolders.GetDataFolder(), App.Resources.StringTable.PathSeparatorText(), TaskSettings.GetTaskName()), App.Resources.StringTable.DatabaseKey());

        /// <summary>What the tasks did.</summary>
        internal TransferStatistics TransferTally => transferStatistics;

        internal TransferStatistics Statistics => transferStatistics;

        /// <summary>What the tasks expect to transfer (versions, attachments and their bytes).</summary>
        internal TransferStatistics ExpectedStatistics => expectedStatistics;

        internal TransferStatistics Progress => expectedStatistics;

        /// <summary>The final paths of the metadata files, by the key of their writer.</summary>
        internal ConcurrentDictionary<string, string> FinalMetadataFolders => sourceSiteUrlToProxySiteUrl;

        /// <summary>The task-wide item database under the names the rules read it by.</summary>
        internal SqliteWriter DBService => itemDatabase;

        internal SqliteWriter LogDatabase => itemDatabase;
    }
}

namespace App.Sharepoint.Export
{
    /// <summary>
    /// A task's result as the action log takes it (ExportTaskBase.LogActionResult): result = Revision, remarks = Owner,
    /// resolution tip = Title, status = Path, size = ByteCount. The file tasks write the same under these names.
    /// </summary>
    internal partial class FolderStatistics
    {
        internal int ResultNumber { get => Revision; set => Revision = value; }

        internal string Message { get => Owner; set => Owner = value; }

        internal string ResultRemarks { get => Owner; set => Owner = value; }

        internal string ErrorMessage { get => Owner; set => Owner = value; }

        internal string Action { get => Path; set => Path = value; }

        internal string ActionText { get => Path; set => Path = value; }

        internal string Detail { get => Title; set => Title = value; }

        internal long Size { get => ByteCount; set => ByteCount = value; }
    }

    internal partial class ExportStatistics
    {
        internal int ResultNumber { get => Revision; set => Revision = value; }
    }

    /// <summary>The export target under the names the task family reads it by.</summary>
    internal partial class ExportTarget
    {
        /// <summary>The local folder the target's list is exported to; only ExportTaskBase.GetRelativePath reads it,
        /// and nothing calls that.</summary>
        internal string LocalPath = string.Empty;

        internal Pelvera.SPListX.Exporting.Model.FolderOptions FolderExportOptions => FolderSettings;

        internal Pelvera.SPListX.Exporting.Model.FolderOptions Options => FolderSettings;

        internal ExportTasks.SharePointListExporter.ItemType TargetKind => ItemKind;

        internal ExportTasks.SharePointListExporter.ItemType Type => ItemKind;

        internal int TargetIndex => Index;

        internal int ListId => Index;

        internal ExportApi.ExportItem Folder => FolderItem;

        internal ExportApi.ExportItem StartFolder => FolderItem;

        internal string AbsoluteUrl => SiteUrl;

        internal ExportApi.ExportItem SourceItem => FolderItem;

        /// <summary>The address the source row names (for a folder target, the folder's).</summary>
        internal string ObjectUrl => SiteUrl;

        /// <summary>The column whose value names the folder an item goes to; no source row sets it.</summary>
        internal string DynamicFolder = string.Empty;

        internal string DynamicFolderColumn => DynamicFolder;

        /// <summary>The server-relative address of the folder the target starts from.</summary>
        internal string ServerRelativeUrl => FolderItem?.GetUrl() ?? string.Empty;
    }
}

namespace App.Resources
{
    public abstract partial class MetadataResolver
    {
        /// <summary>The signed-in context of the column's list.</summary>
        internal readonly ExportApi.ExportHooks ListHooks;

        protected ExportApi.ExportHooks Context => ListHooks;
    }

    public partial class PageTitleMetadata
    {
        internal static string FormatSingleUser(string name, string value, string pattern, System.Collections.Concurrent.ConcurrentDictionary<int, ExportApi.ItemDetails> users) => GetSingleUserMetadata(name, value, pattern, users);
    }
}

namespace PermissionExport
{
    /// <summary>The item permission reader's other half: the signed-in context and the reader its family picks.</summary>
    internal partial class PermissionSource
    {
        private readonly ExportApi.ExportHooks client;

        private readonly SourceBase source;

        private abstract partial class SourceBase
        {
            protected string siteTitle;

            protected readonly ExportApi.ExportFile siteContext;

            protected readonly string siteUrl;

            protected readonly ExportApi.ExportHooks xmlClient;

            /// <summary>The item's permissions as text.</summary>
            internal abstract Task<string> ReadPermissionTextAsync();
        }
    }
}
