// Members of the engine group (ExportTasks.SharePointListExporter and the workers, walkers and jobs around it) that
// their files use and none declares (missing from the first commit). The files name the engine's queues and
// tables under the names of their own versions; each name here hands on to the one the engine builds:
//   MetadataHandler, MetadataRunner          -> the metadata handler (MetadataExporter jobs)
//   TargetResolver, ExportRunner            -> the service worker (targets still to resolve; it then posts to both queues)
//   PrimaryQueue                 -> the export worker (ProcessQueueItemAsync)
//   RecordQueue, SecondaryQueue          -> the record processor (resolved targets that are only counted)
//   MetadataSet/ListTable/ColumnTable/FlagTable/ViewTable/ExtraTable    -> the metadata data set and its list, column, flag, view and extra tables
//   ResultSet/SummaryTable/ListResultRows            -> the result data set and its summary and list tables
//   ActivityFolderPath                       -> the activity folder; csg -> CanContinue; AccountDomain -> the run's account
using System;
using System.Collections.Concurrent;
using System.Data;

namespace ExportTasks
{
    public partial class SharePointListExporter
    {
        internal int BufferCapacity => workerCount;

        internal BufferedExportHandler MetadataHandler => exportHandler;

        internal BufferedExportHandler MetadataRunner => exportHandler;

        internal ServiceDataWorker TargetResolver => serviceWorker;

        internal ServiceDataWorker ExportRunner => serviceWorker;

        internal BufferedExportWorker PrimaryQueue => exportWorker;

        internal RecordBufferProcessor RecordQueue => recordProcessor;

        internal RecordBufferProcessor SecondaryQueue => recordProcessor;

        internal DataSet MetadataSet => metadataDataSet;

        internal DataTable ListTable => listMetadataTable;

        internal DataTable ColumnTable => columnMetadataTable;

        internal DataTable FlagTable => flagMetadataTable;

        internal DataTable ViewTable => viewMetadataTable;

        internal DataTable ExtraTable => extraMetadataTable;

        internal DataSet ResultSet => resultDataSet;

        internal DataTable SummaryTable => resultSummaryTable;

        internal DataTable ListResultRows => resultListTable;

        internal string AccountDomain => sourceDomain;

        internal bool csg => CanContinue;

        internal static string ActivityFolderPath => ActivityFolder;

        // The names ItemExporter6 uses: the per-row caches, the open metadata files by list and their final paths,
        // whether the run goes on, the statistics log, the per-site recorder, and the folder of files in progress.
        internal ConcurrentDictionary<int, ResolutionCaches> ResolutionCachesByIndex => pageCaches;

        internal ConcurrentDictionary<string, MetadataFileWriters.ExportSession> MetadataFilesByKey => openSessions;

        internal ConcurrentDictionary<string, string> MetadataFilePaths => sourceSiteUrlToProxySiteUrl;

        internal bool IsRunning => CanContinue;

        internal ExtendedActionLogWriter StatisticsWriter => extendedLog;

        internal ActionProcessor ListRecorder => actionProcessor;

        internal static string TempFolder => ExportDataFolder;

        internal ExportCounters Counters => counters;

        // The names the site exporter (ItemExporter4) uses: whether the run may go on, whether it was cancelled,
        // the outcome, the per-row caches and the statistics log.
        internal bool NotHalted => CanProceed;

        internal bool WasCancelled => IsCancelled;

        internal ExportResult RunResult
        {
            get { return Result; }
            set { Result = value; }
        }

        internal ConcurrentDictionary<int, ResolutionCaches> ResolutionCachesByPage => pageCaches;

        internal ExtendedActionLogWriter ExtendedLog => extendedLog;

        /// <summary>The program's runner interface (App.Core.ITaskRunner): runs the task to its end.</summary>
        public Pelvera.SPListX.RunTaskResult RunTask(string taskName, ref bool isScheduleRun)
        {
            return RunTaskAsync(taskName, isScheduleRun).GetAwaiter().GetResult();
        }
    }

    public abstract partial class ServerConnectionBase
    {
        private protected ExtendedActionLogWriter extendedLog;
    }

    internal partial class ItemExporter6
    {
        private readonly SharePointListExporter exporter;

        private readonly ExportApi.ExportOptions sourceList;

        private readonly ExportApi.IListItem listItem;

        private readonly ExportApi.ExportHooks siteContext;
    }

    internal partial class ExtendedActionLogWriter
    {
        internal void Write(App.Sharepoint.Export.ExportStatistics entry) => WriteAction(entry);

        internal void WriteEntry(App.Sharepoint.Export.ExportStatistics entry) => WriteAction(entry);
    }

    internal partial class ViewExporter
    {
        private readonly SharePointListExporter exporter;

        private readonly ExportApi.ExportOptions source;
    }

    internal partial class BufferedExportWorker
    {
        private readonly SharePointListExporter ExportContext;
    }

    internal partial class ServiceDataWorker
    {
        private readonly SharePointListExporter listExporter;
    }

    internal partial class ExportJob
    {
        private readonly SharePointListExporter owningExporter;
    }

    internal partial class ExportContext
    {
        /// <summary>The list, as the export worker's log line reads it.</summary>
        internal ExportApi.ExportOptions Item
        {
            get { return list; }
            set { list = value; }
        }
    }

    internal partial class MetadataExporter
    {
        private readonly SharePointListExporter parentExporter;

        private readonly ExportApi.ExportOptions currentList;
    }
}

namespace App.Sharepoint.Export
{
    internal partial class SharePointListExporter
    {
        private readonly ExportTasks.SharePointListExporter listEngine;

        private readonly ExportApi.ExportOptions currentList;
    }

    internal partial class SharePointListStatisticsCalculator
    {
        private readonly ExportTasks.SharePointListExporter exportTask;

        private readonly ExportApi.ExportOptions exportOptions;
    }

    /// <summary>
    /// The extended action log (ExtendedActionLogWriter) reads a statistics entry under the names of its own version;
    /// the entries' writers (the engine, the site exporter, the session mover) fill the same columns under these:
    /// source URL = ListTitle, its name = ListUrl, destination = SiteTitle, parent URL = OutputFolder, result =
    /// Revision, remarks = Owner, status text = ListDescription, kind = Category, action id = ContentType.
    /// </summary>
    internal partial class ExportStatistics
    {
        internal DateTime ActionTime => StartTime;

        internal int SourceIndex => Level;

        internal string SourceAbsoluteUrl => ListTitle;

        internal string SourceBaseUrl => ListUrl;

        internal int FileCount;

        internal int VersionCount;

        internal int ExportedCount;

        internal int FailedCount => FileErrorCount;

        internal string Destination => SiteTitle;

        internal string ParentUrl => OutputFolder;

        internal int Result => Revision;

        internal string Remarks => Owner;

        internal string ResolutionTip => ListDescription;

        internal string ItemType => Category;

        internal string ActionId => ContentType;

        internal long TotalSize => TotalBytes;

        internal string EndTime;

        internal string Duration;

        internal string UserName => Author;

        internal string Comments => Notes;
    }
}
