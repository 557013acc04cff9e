// Members of the engine ExportTasks.SharePointListExporter that its files read and none declares (missing from the
// first commit, which holds the engine's methods and properties but not its fields): the running task's settings,
// the kinds its helpers compare with, and the state its methods keep.
using System.Collections.Concurrent;
using System.Data;

namespace ExportTasks
{
    public partial class SharePointListExporter
    {
        /// <summary>The settings of the running task; RunTaskAsync and the constructor set it.</summary>
        internal static Pelvera.SPListX.Exporting.Model.TaskSettings TaskSettings { get; set; }

        /// <summary>The folder of the task-wide item database (CreateDatabaseAsync puts it in the data folder).</summary>
        internal static string DatabaseFolder => AppFolders.GetDataFolder();

        internal enum ItemType
        {
            List = 0,
            RootSite,
            SubSite,
            Folder,
            Item
        }

        internal enum MetadataRuleValidationResult
        {
            ErrorOccurred = 0,
            Satisfied,
            NotSatisfied,
            Not_Satisfied = NotSatisfied
        }

        internal enum DateRangeEnum
        {
            WithinThisWeek,
            WithinThisMonth,
            WithinLastWeek,
            WithinLastMonth,
            ChangedOnToday,
            ChangedOnYesterday,
            LastOneWeek,
            LastTwoWeek
        }

        /// <summary>How a bound of a range counts (RangeExtensions.IsInRange).</summary>
        internal enum Range
        {
            Open,
            Closed,
            OpenClosed,
            ClosedOpen
        }

        /// <summary>
        /// Whether a file is exported with its versions: the file exporters set it from the file's version count
        /// (under their own names for the two values), and ExportTaskBase walks the versions for AllVersions.
        /// </summary>
        internal enum FileType
        {
            LatestVersion = 0,
            AllVersions = 1,
            Single = LatestVersion,
            MajorMinor = AllVersions,
            Ascii = LatestVersion,
            Binary = AllVersions
        }

        /// <summary>The outcome of a run, as ExportContext2.ExportResult records it per list.</summary>
        internal enum ExportResult
        {
            Incomplete = 0,
            Complete = 1,
            InCompleteByEvalLimit = 2,
            InCompleteByCancellation = 3,
            CouldntContinue = 4
        }

        /// <summary>The outcome so far; the item exporters set it when they stop.</summary>
        internal ExportResult Result
        {
            get { return exportResult; }
            set { exportResult = value; }
        }

        private static string exportDataRoot;

        private ExportResult exportResult;
        private int exportStatus;
        private int haltingStatus;
        private int limitCounter;
        private long errorCount;
        private bool cancelRequested;
        private int maxFileNameLength;
        private int maxFolderNameLength;
        private bool limitFileNameLength;
        private bool limitFolderNameLength;
        private int workerCount;
        private long totalRowCount;
        private int databaseCounter;
        private string sourceDomain;
        private string logFolderPath;
        private ConcurrentDictionary<string, string> sourceSiteUrlToProxySiteUrl;
        private ConcurrentDictionary<int, ResolutionCaches> pageCaches;
        private ConcurrentDictionary<string, MetadataFileWriters.ExportSession> openSessions;
        private ExportCounters counters;
        private TransferStatistics transferStatistics;
        private RunnerEventSource runnerEventSource;

        // The readers of the task's source sheet (OpenSourceReader opens the one for the file type) and the
        // task-wide item database (CreateDatabaseAsync).
        private SheetReaders.CsvFileReader csvReader;
        private SheetReaders.OpenXmlSheetReader sheetReader;
        private SqliteWriter itemDatabase;
        private ThrottleLimiter throttleLimiter;

        private DataSet resultDataSet;
        private DataTable resultSummaryTable;
        private DataTable resultListTable;
        private DataSet metadataDataSet;
        private DataTable listMetadataTable;
        private DataTable viewMetadataTable;
        private DataTable columnMetadataTable;
        private DataTable flagMetadataTable;
        private DataTable extraMetadataTable;
    }
}
