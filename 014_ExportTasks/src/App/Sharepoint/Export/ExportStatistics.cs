using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;
using ExportApi;
using ExportTasks;

namespace App.Sharepoint.Export
{
    /// <summary>
    /// ExportBatch
    /// </summary>
    public class ExportBatch
    {
        /// <summary>
        /// GetAwaiter2
        /// </summary>
        /// <returns>TaskAwaiter</returns>
        public TaskAwaiter<ExportBatch> GetAwaiter2()
        {
            // The batch is returned already done, so awaiting it gives back this same instance.
            return Task.FromResult<ExportBatch>(this).GetAwaiter();
        }

        /// <summary>
        /// Items
        /// </summary>
        public List<ExportedFileInfo> Items = new List<ExportedFileInfo>();
    }

    /// <summary>
    /// ExportedFileInfo
    /// </summary>
    public class ExportedFileInfo
    {
        public string LocalPath;

        /// <summary>
        /// ServerUrl
        /// </summary>
        public string ServerUrl;

        public string FolderName;
        
        public string DisplayLabel;
    }

    /// <summary>
    /// VersionFolderOptions
    /// </summary>
    internal class VersionFolderOptions
    {
        /// <summary>
        /// AllVersionsWithLatestVersioninRootFolder
        /// </summary>
        internal bool AllVersionsWithLatestVersioninRootFolder { get; set; }

        /// <summary>
        /// LatestVersionToBeDownloadedinRootFolder
        /// </summary>
        internal bool LatestVersionToBeDownloadedinRootFolder { get; set; }

        /// <summary>
        /// LatestVersionFolderName
        /// </summary>
        internal string LatestVersionFolderName { get; set; }

        /// <summary>
        /// VersionFolderName
        /// </summary>
        internal string VersionFolderName { get; set; }

        /// <summary>
        /// CustomFileVersionSeparateName
        /// </summary>
        internal string CustomFileVersionSeparateName { get; set; }
    }

    /// <summary>
    /// Exported Summary
    /// </summary>
    internal partial class ExportStatistics
    {
        /// <summary>
        /// The counts are plain fields with no locking, so updates from parallel tasks must be kept
        /// in order by the caller.
        /// </summary>
        internal int ItemCount;
        internal int FolderCount;
        internal int FileErrorCount;
        internal int SkippedCount;
        internal long TotalBytes;
        internal long ExportedBytes;
        internal DateTime StartTime = DateTime.Now;
        /// <summary>
        /// -1 means no exit code has been set.
        /// </summary>
        internal int ExitCode = -1;
        internal string ListTitle = string.Empty;
        internal string ListUrl = string.Empty;
        internal string SiteTitle = string.Empty;
        internal string SiteUrl = string.Empty;
        /// <summary>
        /// Revision and Level both start at 1, not 0.
        /// </summary>
        internal int Revision = 1;
        internal string OutputFolder = string.Empty;
        internal string FolderPath = string.Empty;
        internal string Owner = string.Empty;
        internal string Author = string.Empty;
        internal string ListDescription = string.Empty;
        internal int Level = 1;
        internal string Category = string.Empty;
        internal string ContentType = string.Empty;
        internal string Tag = string.Empty;
        internal string Notes = string.Empty;
        internal string Status = string.Empty;

        /// <summary>
        /// Initializes a new instance of the <see cref="ExportStatistics" /> class.
        /// </summary>
        internal ExportStatistics()
        {
            // The constructor sets again every value already given in the field declarations;
            // StartTime is set a second time at construction.
            StartTime = DateTime.Now;
            ExitCode = -1;
            ListTitle = String.Empty;
            ListUrl = String.Empty;
            ItemCount = 0;
            FolderCount = 0;
            FileErrorCount = 0;
            SkippedCount = 0;
            TotalBytes = 0;
            ExportedBytes = 0;
            SiteTitle = String.Empty;
            SiteUrl = String.Empty;
            Revision = 1;
            OutputFolder = string.Empty;
            FolderPath = string.Empty;
            Owner = string.Empty;
            Author = string.Empty;
            ListDescription = string.Empty;
            Level = 1;
            Category = string.Empty;
            ContentType = string.Empty;
            Tag = string.Empty;
            Notes = string.Empty;
            Status = string.Empty;
        }

        /// <summary>
        /// ReportSiteTitle
        /// </summary>
        public string ReportSiteTitle
        {
            get { return SiteTitle; }
        }

        /// <summary>
        /// ReportOutputFolder
        /// </summary>
        public string ReportOutputFolder
        {
            get { return OutputFolder; }
        }

        /// <summary>
        /// ReportSiteUrl
        /// </summary>
        public string ReportSiteUrl { get { return SiteUrl; } }

        /// <summary>
        /// ReportStatus
        /// </summary>
        public string ReportStatus
        {
            get { return Status; }
        }

        /// <summary>
        /// ReportItemCount
        /// </summary>
        public int ReportItemCount
        {
            get { return ItemCount; }
        }

        /// <summary>
        /// ReportFolderCount
        /// </summary>
        public int ReportFolderCount
        {
            get { return FolderCount; }
        }

        /// <summary>
        /// ReportFileErrorCount
        /// </summary>
        internal int ReportFileErrorCount { get { return FileErrorCount; } }

        /// <summary>
        /// ReportSkippedCount
        /// </summary>
        internal int ReportSkippedCount { get { return SkippedCount; } }

        /// <summary>
        /// ReportTotalBytes
        /// </summary>
        internal long ReportTotalBytes { get { return TotalBytes; } }

        /// <summary>
        /// ReportExportedBytes
        /// </summary>
        internal long ReportExportedBytes { get { return ExportedBytes; } }

        /// <summary>
        /// ReportCategory
        /// </summary>
        internal string ReportCategory { get { return Category; } }

        /// <summary>
        /// ReportContentType
        /// </summary>
        internal string ReportContentType { get { return ContentType; } }

        /// <summary>
        /// ReportTag
        /// </summary>
        internal string ReportTag { get { return Tag; } }

        /// <summary>
        /// ReportNotes
        /// </summary>
        internal string ReportNotes { get { return Notes; } }

        /// <summary>
        /// ReportListUrl
        /// </summary>
        public string ReportListUrl
        {
            get { return ListUrl; }
        }

        /// <summary>
        /// ReportLevel
        /// </summary>
        public int ReportLevel
        {
            get { return Level; }
        }

        /// <summary>
        /// ReportOwner
        /// </summary>
        public string ReportOwner
        {
            get { return Owner; }
        }

        /// <summary>
        /// ReportAuthor
        /// </summary>
        public string ReportAuthor
        {
            get { return Author; }
        }

        /// <summary>
        /// ReportRevision
        /// </summary>
        public int ReportRevision
        {
            get { return Revision; }
        }

        /// <summary>
        /// ReportFolderPath
        /// </summary>
        public string ReportFolderPath { get { return FolderPath; } }

        /// <summary>
        /// ReportListTitle
        /// </summary>
        public string ReportListTitle
        {
            get { return ListTitle; }
        }

        /// <summary>
        /// ReportListDescription
        /// </summary>
        public string ReportListDescription
        {
            get { return ListDescription; }
        }

        /// <summary>
        /// ReportStartTime
        /// </summary>
        public DateTime ReportStartTime
        {
            get { return StartTime; }
        }

        /// <summary>
        /// ReportExitCode
        /// </summary>
        public int ReportExitCode
        {
            get { return ExitCode; }
        }
    }

    /// <summary>
    /// ExportTarget
    /// </summary>
    internal partial class ExportTarget
    {
        /// <summary>
        /// FolderSettings
        /// </summary>
        internal readonly Pelvera.SPListX.Exporting.Model.FolderOptions FolderSettings = new Pelvera.SPListX.Exporting.Model.FolderOptions();

        /// <summary>
        /// Index
        /// </summary>
        internal int Index;

        /// <summary>
        /// SiteSettings
        /// </summary>
        internal readonly Pelvera.SPListX.Exporting.Model.SiteOptions SiteSettings = new Pelvera.SPListX.Exporting.Model.SiteOptions();

        /// <summary>
        /// SiteUrl
        /// </summary>
        internal string SiteUrl = string.Empty;

        /// <summary>
        /// ListName
        /// </summary>
        internal string ListName = string.Empty;

        /// <summary>
        /// ViewName
        /// </summary>
        internal string ViewName = string.Empty;

        /// <summary>
        /// FilterQuery
        /// </summary>
        internal string FilterQuery = string.Empty;

        /// <summary>
        /// SortField
        /// </summary>
        internal string SortField = string.Empty;
    }

    /// <summary>
    /// SharePointListViewDisplayInformation
    /// </summary>
    internal class SiteStatistics
    {
        /// <summary>
        /// ByteCount
        /// </summary>
        internal long ByteCount;

        /// <summary>
        /// ItemCount
        /// </summary>
        internal int ItemCount;

        /// <summary>
        /// DepthLevel
        /// </summary>
        internal int DepthLevel;

        /// <summary>
        /// Status
        /// </summary>
        internal string Status = string.Empty;

        /// <summary>
        /// Owner
        /// </summary>
        internal string Owner = string.Empty;

        /// <summary>
        /// Title
        /// </summary>
        internal string Title = string.Empty;

        /// <summary>
        /// Revision
        /// </summary>
        internal int Revision = 1;

        /// <summary>
        /// Url
        /// </summary>
        internal string Url = string.Empty;

        /// <summary>
        /// Path
        /// </summary>
        internal string Path = string.Empty;

        /// <summary>
        /// Author
        /// </summary>
        internal string Author = string.Empty;

        /// <summary>
        /// Comment
        /// </summary>
        internal string Comment = string.Empty;

        /// <summary>
        /// Label
        /// </summary>
        internal string Label = string.Empty;
    }

    /// <summary>
    /// ListViewDisplayInformation
    /// </summary>
    internal partial class FolderStatistics
    {
        /// <summary>
        /// Revision
        /// </summary>
        internal int Revision;

        /// <summary>
        /// ByteCount
        /// </summary>
        internal long ByteCount;

        /// <summary>
        /// ItemCount
        /// </summary>
        internal int ItemCount;

        /// <summary>
        /// DepthLevel
        /// </summary>
        internal int DepthLevel;

        /// <summary>
        /// Status
        /// </summary>
        internal string Status = string.Empty;

        /// <summary>
        /// Owner
        /// </summary>
        internal string Owner = string.Empty;

        /// <summary>
        /// Title
        /// </summary>
        internal string Title = string.Empty;

        /// <summary>
        /// Url
        /// </summary>
        internal string Url = string.Empty;

        /// <summary>
        /// Path
        /// </summary>
        internal string Path = string.Empty;

        /// <summary>
        /// Author
        /// </summary>
        internal string Author = string.Empty;

        /// <summary>
        /// Comment
        /// </summary>
        internal string Comment = string.Empty;

        /// <summary>
        /// Label
        /// </summary>
        internal string Label = string.Empty;
    }

    /// <summary>
    /// SharePointListDisplayViewInformation
    /// </summary>
    internal class FileStatistics
    {
        /// <summary>
        /// IsVersioned
        /// </summary>
        internal bool IsVersioned;

        /// <summary>
        /// VersionCount
        /// </summary>
        internal int VersionCount;

        /// <summary>
        /// Title
        /// </summary>
        internal string Title = string.Empty;

        /// <summary>
        /// Name
        /// </summary>
        internal string Name = string.Empty;

        /// <summary>
        /// ByteCount
        /// </summary>
        internal long ByteCount;

        /// <summary>
        /// ItemCount
        /// </summary>
        internal int ItemCount;

        /// <summary>
        /// Url
        /// </summary>
        internal string Url = string.Empty;

        /// <summary>
        /// Path
        /// </summary>
        internal string Path = string.Empty;

        /// <summary>
        /// Author
        /// </summary>
        internal string Author = string.Empty;

        /// <summary>
        /// Comment
        /// </summary>
        internal string Comment = string.Empty;

        /// <summary>
        /// Revision
        /// </summary>
        internal int Revision = 1;

        /// <summary>
        /// Owner
        /// </summary>
        internal string Owner = string.Empty;

        /// <summary>
        /// Label
        /// </summary>
        internal string Label = string.Empty;

        /// <summary>
        /// Tag
        /// </summary>
        internal string Tag = string.Empty;

        /// <summary>
        /// Status
        /// </summary>
        internal string Status = string.Empty;
    }

    /// <summary>
    /// SharePointListStatisticsCalculator
    /// </summary>
    internal partial class SharePointListStatisticsCalculator : ItemEnumerator
    {
        /// <summary>
        /// Export context
        /// </summary>
        private ExportApi.ExportContext exportContext;

        /// <summary>
        /// Title
        /// </summary>
        private string title;

        /// <summary>
        /// Export target
        /// </summary>
        private readonly ExportTarget exportTarget;

        /// <summary>
        /// Initializes a new instance of the <see cref="SharePointListStatisticsCalculator" /> class.
        /// </summary>
        /// <param name="exportTask">exportTask.</param>
        /// <param name="exportHelper">exportHelper.</param>
        /// <param name="node">Node.</param>
        /// <param name="xpath">Xpath.</param>
        /// <param name="nodeData">NodeData.</param>
        public SharePointListStatisticsCalculator(ExportTasks.SharePointListExporter exportTask, ExportApi.ExportContext exportHelper, ExportOptions node, string xpath, ExportTarget nodeData)
        {
            // title is set twice: first to empty, then to the xpath argument. The xpath value is
            // the one that stays.
            this.title = string.Empty;
            this.exportTask = exportTask;
            this.exportContext = exportHelper;
            this.exportOptions = node;
            this.title = xpath;
            this.exportTarget = nodeData;
        }

        /// <summary>
        /// CalculateSharePointListStatistics
        /// </summary>
        /// <returns>Task</returns>
        public async Task CalculateSharePointListStatisticsAsync()
        {
            try
            {
                // Nothing is queued unless metadata rules apply. If they do, the metadata export
                // runs first, and only then is the list export sent to ExportRunner.
                if (await this.exportTask.HasMetadataRulesAsync(this.exportOptions))
                {
                    await this.exportTask.MetadataRunner.RunAsync(new MetadataExporter(this.exportTask, this.exportOptions)).ConfigureAwait(false);
                    // This is the ExportTasks message type, not ExportApi.ExportContext, even
                    // though both have the same name.
                    ExportTasks.ExportContext exportSharePointUrlItemMessage = new ExportTasks.ExportContext();
                    exportSharePointUrlItemMessage.options = this.exportOptions;
                    exportSharePointUrlItemMessage.title = this.title;
                    exportSharePointUrlItemMessage.definition = this.exportTarget;
                    await this.exportTask.ExportRunner.RunAsync(exportSharePointUrlItemMessage).ConfigureAwait(false);
                }
            }
            catch (Exception ex)
            {
                // Errors from the check or from either run are only logged, so the caller's await
                // always completes normally.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadStatisticsSource(), StringTable.ReadCalculateMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// EnumerateAsync
        /// </summary>
        /// <returns>Task</returns>
        async Task ItemEnumerator.EnumerateAsync()
        {
            await this.CalculateSharePointListStatisticsAsync();
        }

        /// <summary>
        /// ExportSharePointListAsync
        /// </summary>
        /// <returns>Task</returns>
        Task ItemEnumerator.ExportSharePointListAsync()
        {
            // This enumerator only queues work through EnumerateAsync, so calling this member
            // always throws.
            throw new NotSupportedException();
        }
    }
}
