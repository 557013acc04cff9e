// Members of TaskRunnerCore that its partial files use and that no file of the first commit declares: the constructors
// that parts 039 and 042 call, the fields of the run's counters, logs and result sets, and the result data sets' setup.
using System;
using System.Data;
using System.IO;
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Schema;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        #region Constructors (as parts 039 and 042 call them)

        public TaskRunnerCore()
        {
            InitializeLibrarySettings();
            InitializeListItemProcessCountSet();
        }

        // TaskRunnerCore.Initialization holds these two constructors in the main version; when it is built (MAIN_TASKRUNNERCORE), these stay out.
#if !MAIN_TASKRUNNERCORE
        public TaskRunnerCore(string serverUrl, string token, bool useDefaultCredentials, bool encrypt, bool compress,
            ICredentials sourceCredentials, ICredentials destinationCredentials, SPAuthenticationMode spSourceAuthenticationMode,
            SPAuthenticationMode spDestinationAuthenticationMode, CookieContainer sourceContainer, CookieContainer destinationContainer)
            : base(serverUrl, token, useDefaultCredentials, encrypt, compress, sourceCredentials, destinationCredentials,
                  spSourceAuthenticationMode, spDestinationAuthenticationMode, sourceContainer, destinationContainer)
        {
            InitializeLibrarySettings();
            InitializeListItemProcessCountSet();
        }

        public TaskRunnerCore(string serverUrl, string token, bool useDefaultCredentials, bool encrypt, bool compress,
            ICredentials sourceCredentials, ICredentials destinationCredentials, bool useWebApplicationPolicy, SPAuthenticationMode source,
            SPAuthenticationMode destination, CookieContainer sourceContainer, CookieContainer destinationContainer)
            : base(serverUrl, token, useDefaultCredentials, encrypt, compress, sourceCredentials, destinationCredentials, source,
                  destination, sourceContainer, destinationContainer)
        {
            this.useWebApplicationPolicy = useWebApplicationPolicy;
            InitializeLibrarySettings();
            InitializeListItemProcessCountSet();
        }
#endif

        #endregion

        /// <summary>Column and value mappings of the run, read back by the activity viewers.</summary>
        public DataSet MappingDataSet
        {
            get { return this.mappingDataSet; }
        }

        /// <summary>Sets up the process count set (task details and per-list statistics) for a new run.</summary>
        private void InitializeListItemProcessCountSet()
        {
            InitializeExportResult();
        }

        #region Fields

        private readonly DataSet mappingDataSet = new DataSet("MappingDataSet");
        private readonly ITaskRunnerEventSource taskRunnerEventSource = new TaskRunnerEventSource();
        private string taskName = string.Empty;

        // Activity logs
        private string activityLogPath = string.Empty;
        private string logFolderPath = string.Empty;
        private string settingsFolderPath = string.Empty;
        private StreamWriter processLogWriter;
        private StreamWriter statusLogWriter;
        private StreamWriter listItemLogWriter;
        private bool isListItemLogHeaderPending;

        // Current log entry
        private DateTime eventTime = DateTime.Now;
        private DateTime taskStartTime = DateTime.Now;
        private string sourceUrl = string.Empty;
        private string sourceTitle = string.Empty;
        private string sourceItemUrl = string.Empty;
        private string sourceItemTitle = string.Empty;
        private string destinationUrl = string.Empty;
        private string destinationTitle = string.Empty;
        private string destinationItemUrl = string.Empty;
        private string destinationItemTitle = string.Empty;
        private string activityType = string.Empty;
        private int errorNo;
        private string errorMessage = string.Empty;
        private string remarks = string.Empty;

        // Repeated-error stop
        private int continueExportErrorCode;
        private int continueExportCount;

        // Progress
        private bool isTaskCancelled;
        private double processIndexMax;
        private double processIndex;
        private int currentProgress;
        private bool isNeedCompoundProgress;
        private double compoundProgress;
        private int completedListCount;
        private double listProgressRatio;
        private int totalListCount;

        // Counters
        private double listsToBeExportedCount;
        private double listItemsToBeExportedCount;
        private int exportedListCount;
        private int exportedItemCount;
        private int exportedFolderCount;
        private int exportedFileCount;
        private int skippedItemCount;
        private int failedItemCount;
        private int warningCount;
        private int listInaccessibleCount;
        private int errorCount;
        private int exceptionCount;
        private int versionCount;
        private int attachmentCount;
        private int noExceptionCount;
        private int taskErrorCount;
        private int processedItemCount;
        private string exportStatus = string.Empty;
        private ExportResult exportResult = ExportResult.TaskNotStarted;

        // Task details
        private DateTime taskProcessTime = DateTime.Now;
        private string taskProcessMessage = string.Empty;
        private string taskTargetName = string.Empty;
        private string taskStatusMessage = string.Empty;

        // Result sets
        private LibrarySettings librarySettings;
        private LibrarySettings.ExportLibraryPairDataTable exportLibraryPair;
        private LibrarySettings.LibraryDataTable library;
        private LibrarySettings.AssociatedFieldDataTable associatedField;
        private LibrarySettings.ContentTypeDataTable contentType;
        private LibrarySettings.LibraryColumnDataTable libraryColumn;
        private LibrarySettings.ExternalContentTypeDataTable externalContentType;
        private ExportProcessResult exportProcessResult;
        private ExportProcessResult.TaskProcessDetailsDataTable taskProcessDetails;
        private ExportProcessResult.TaskProcessDetailsRow taskProcessDetailsRow;
        private ExportProcessResult.ListProcessStatisticsDataTable listProcessStatistics;
        private ExportProcessResult.ListProcessStatisticsRow listProcessStatisticsRow;
        private string previousSourceList = string.Empty;
        private string previousSourceUrl = string.Empty;

        // The list being exported and its cached details (ListDetailsCache, not yet in the build).
        private dynamic externalSourceListSettings;
        private dynamic insertedListItems;

        #endregion
    }

    /// <summary>Settings of the run's text logs.</summary>
    internal static class TaskRunnerConfiguration
    {
        /// <summary>The field separator of the activity logs; empty means the logs' own default.</summary>
        public static string GetFieldSeparator()
        {
            return System.Configuration.ConfigurationManager.AppSettings["FieldSeparator"] ?? string.Empty;
        }
    }

    internal static class LogFieldExtensions
    {
        /// <summary>A value as one quoted field of a log line; quotes inside are doubled.</summary>
        public static string ToLogField(this object value)
        {
            string text = value == null || value == DBNull.Value ? string.Empty : Convert.ToString(value);
            return "\"" + text.Replace("\"", "\"\"") + "\"";
        }
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class XmlTextExtensions
    {
        /// <summary>Text escaped for use inside a double-quoted XML attribute value.</summary>
        public static string ToXmlAttributeValue(this string value)
        {
            return System.Security.SecurityElement.Escape(value ?? string.Empty);
        }
    }
}
