/*
 * Sets up, runs and closes out one import task. The two constructors fill the configuration
 * properties with empty or default values and register the instance with the statistics and usage
 * services. PrepareTask creates the working collections and picks settings values by TaskType. It
 * then loads the metadata columns, prepares the output folder and starts the three writers.
 * FinalizeOutput names the writer outputs, writes the table definitions and results, closes logs
 * and streams, and sets the final ExportResult. AccumulateTotals and FinalizeOutput depend on
 * ImportRows2, TableDefinitions and the writers, which PrepareTask creates, so PrepareTask has to
 * succeed before either one runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;

using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Usage;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Merges three counts into the ImportRows2 entry whose Url matches docUrl exactly (ordinal
        /// ==), adding a new entry the first time a URL appears. For example, a call with ("a", 2,
        /// 1, 3) adds a row holding 2, 1, 3, and a later call with ("a", 1, 0, 1) changes it to 3,
        /// 1, 4. This method never adds a second row for a URL it has already seen.
        /// </summary>
        private void AccumulateTotals(string docUrl, double totalDocumentFilesTobeUploaded, double totaldLookupFilesTobeUploaded, double totalFilesTobeUploaded)
        {
            ListInfo item;
            IEnumerable<ListInfo> matchingItems;
            ListInfo existingItem;
            item = null;
            // The query is deferred, so Count() and First() each walk ImportRows2 again.
            // ImportRows2 must be non-null, which PrepareTask ensures.
            matchingItems = from ListInfo info in ImportRows2 where info.Url == docUrl select info;
            if (matchingItems.Count() == 0)
            {
                item = new ListInfo();
                item.Url = docUrl;
                item.bKItVZ = totalDocumentFilesTobeUploaded;
                item.doc = totaldLookupFilesTobeUploaded;
                item.dod = totalFilesTobeUploaded;
                ImportRows2.Add(item);
            }
            else
            {
                existingItem = matchingItems.First();
                existingItem.bKItVZ += totalDocumentFilesTobeUploaded;
                existingItem.doc += totaldLookupFilesTobeUploaded;
                existingItem.dod += totalFilesTobeUploaded;
            }
        }

        /// <summary>
        /// Passes the connection and concurrency arguments to the base class and gives every string
        /// property a non-null empty default. The two bool flags are stored under
        /// IsTaskValidationRun and OverwriteExisting.
        /// </summary>
        public ImportTask(string urlOfWeb, string loginName, string pwd, int concurrentCount, ICredentials credential, bool includeLookupValueInEXport, bool includePermissions, string taskExecutionFolder)
            : base(urlOfWeb, loginName, pwd, concurrentCount, credential)
        {
            ColumnMappings = new Dictionary<string, string>();
            ErrorMessage = string.Empty;
            IsActive = true;
            SourceFileName = string.Empty;
            SourceFolder = string.Empty;
            TargetTableName = string.Empty;
            TargetSchema = string.Empty;
            ServerName = string.Empty;
            DatabaseName = string.Empty;
            UserName2 = string.Empty;
            PasswordText = string.Empty;
            ConnectionString = string.Empty;
            BatchFilePath = string.Empty;
            MetadataFilePath = string.Empty;
            LogFilePath = string.Empty;
            ResultFilePath = string.Empty;
            OutputDirectory = string.Empty;
            SourcePath = string.Empty;
            ExportFormat = string.Empty;
            ImportTag = string.Empty;
            // Both default formats come from the same resource string.
            DefaultDateFormat = Resources.Messages.bsd();
            DefaultNumberFormat = Resources.Messages.bsd();
            QuoteCharacters = new char[] { '"' };
            // Builds the reserved-word list from five resource strings, in this order.
            ReservedWords = new string[] { Resources.Messages.bse(), Resources.Messages.bsf(), Resources.Messages.bsg(), Resources.Messages.bmb(), Resources.Messages.bsh() };
            MoveResult = MoveProcessResult.NotSpecified;
            InputPath = string.Empty;
            OutputPath = string.Empty;
            ArchivePath = string.Empty;
            TemplatePath = string.Empty;
            HeaderRow = string.Empty;
            DelimiterText = string.Empty;
            EncodingName = string.Empty;
            CultureName = string.Empty;
            SheetName = string.Empty;
            FilterExpression = string.Empty;
            StatusText = string.Empty;
            ProgressText = string.Empty;
            CommentText = string.Empty;
            TempFolder = string.Empty;
            LockFilePath = string.Empty;
            ErrorLogPath = string.Empty;
            ExportFolder = string.Empty;
            // Uses local time, captured when the task object is built rather than when it runs.
            StartTime = DateTime.Now;
            Settings = new ExportContracts.ExportSettings();
            IsEnabled2 = true;
            IsTaskValidationRun = includeLookupValueInEXport;
            OverwriteExisting = includePermissions;
            // This second assignment replaces the empty default set above, so SourcePath ends up
            // as taskExecutionFolder.
            SourcePath = taskExecutionFolder;
            License = new ExportContracts.ExportWriter();
            // Creates the statistics instance that FinalizeOutput later persists with
            // ProductStatisticsManager.Save, then hands this task to the usage tracker.
            ProductStatisticsManager.CreateInstance();
            UsageTracker.ard(this);
        }

        /// <summary>
        /// Same as the constructor above, except that importTag is also stored.
        /// </summary>
        public ImportTask(string urlOfWeb, string loginName, string pwd, int concurrentCount, ICredentials credential, bool includeLookupValueInEXport, bool includePermissions, string taskExecutionFolder, string importTag)
            : base(urlOfWeb, loginName, pwd, concurrentCount, credential)
        {
            ColumnMappings = new Dictionary<string, string>();
            ErrorMessage = string.Empty;
            IsActive = true;
            SourceFileName = string.Empty;
            SourceFolder = string.Empty;
            TargetTableName = string.Empty;
            TargetSchema = string.Empty;
            ServerName = string.Empty;
            DatabaseName = string.Empty;
            UserName2 = string.Empty;
            PasswordText = string.Empty;
            ConnectionString = string.Empty;
            BatchFilePath = string.Empty;
            MetadataFilePath = string.Empty;
            LogFilePath = string.Empty;
            ResultFilePath = string.Empty;
            OutputDirectory = string.Empty;
            SourcePath = string.Empty;
            ExportFormat = string.Empty;
            ImportTag = string.Empty;
            DefaultDateFormat = Resources.Messages.bsd();
            DefaultNumberFormat = Resources.Messages.bsd();
            QuoteCharacters = new char[] { '"' };
            ReservedWords = new string[] { Resources.Messages.bse(), Resources.Messages.bsf(), Resources.Messages.bsg(), Resources.Messages.bmb(), Resources.Messages.bsh() };
            MoveResult = MoveProcessResult.NotSpecified;
            InputPath = string.Empty;
            OutputPath = string.Empty;
            ArchivePath = string.Empty;
            TemplatePath = string.Empty;
            HeaderRow = string.Empty;
            DelimiterText = string.Empty;
            EncodingName = string.Empty;
            CultureName = string.Empty;
            SheetName = string.Empty;
            FilterExpression = string.Empty;
            StatusText = string.Empty;
            ProgressText = string.Empty;
            CommentText = string.Empty;
            TempFolder = string.Empty;
            LockFilePath = string.Empty;
            ErrorLogPath = string.Empty;
            ExportFolder = string.Empty;
            StartTime = DateTime.Now;
            Settings = new ExportContracts.ExportSettings();
            IsEnabled2 = true;
            IsTaskValidationRun = includeLookupValueInEXport;
            OverwriteExisting = includePermissions;
            SourcePath = taskExecutionFolder;
            // Placed after the empty default, so the caller's importTag is the value that remains.
            ImportTag = importTag;
            License = new ExportContracts.ExportWriter();
            ProductStatisticsManager.CreateInstance();
            UsageTracker.ard(this);
        }

        /// <summary>
        /// Builds the schema first and sets the title second.
        /// </summary>
        internal override void PrepareOutput()
        {
            BuildSchema();
            InitializeTitle();
        }

        /// <summary>
        /// Create the error and progress logs
        /// </summary>
        internal override bool FinishTask()
        {
            // Creates the event and progress logs at the same ErrorLogPath, except for two task
            // types. Returns true in every case.
            if (TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw())
            {
                CreateEventLog(ErrorLogPath);
                CreateProgressLog(ErrorLogPath);
            }

            return true;
        }

        /// <summary>
        /// Initialization of the process
        /// </summary>
        internal override bool PrepareTask()
        {
            // Fresh collections for this run. If this fails, the error is logged and false is
            // returned, so no settings are resolved.
            try
            {
                ColumnList = new List<DataColumn>();
                MetadataWriter = new MetadataReader();
                TableWriter = new TableExporter();
                ResultReader = new ResultWriter();
                ResultTable = new DataTable();
                ExportDb = new ExportContracts.ExportDatabase();
                ErrorList = new List<string>();
                ColumnTypes = new Dictionary<string, string>();
                ImportRows2 = new List<ListInfo>();
                TableDefinitions = new Dictionary<string, SiteHandler>();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brw(), new object[] { Resources.Messages.brx(), ex.Message });
                return false;
            }

            try
            {
                // Chooses the settings values dlc and dld according to TaskType. The bkg/bkh and
                // bke/bkf branches assign the same pair of values, as do bfw and bfo. A null or
                // unmatched type leaves dlc and dld unchanged, and the first two branches change
                // only dlc.
                string taskType = TaskType;
                if (taskType != null)
                {
                    if (taskType == Resources.Messages.bks() || taskType == Resources.Messages.bhd())
                    {
                        ImportSettings.dlc = ImportSettings.GetTaskName();
                    }
                    else if (taskType == Resources.Messages.bov() || taskType == Resources.Messages.bow())
                    {
                        ImportSettings.dlc = ImportSettings.GetTaskSettingsCSVFile();
                    }
                    else if (taskType == Resources.Messages.bkg() || taskType == Resources.Messages.bkh())
                    {
                        ImportSettings.dlc = ImportSettings.dky.z86OZ;
                        ImportSettings.dld = ImportSettings.dky.dgb;
                    }
                    else if (taskType == Resources.Messages.bfw())
                    {
                        ImportSettings.dlc = ImportSettings.ImportOptions.dgt;
                        ImportSettings.dld = ImportSettings.ImportOptions.dgu;
                    }
                    else if (taskType == Resources.Messages.bke() || taskType == Resources.Messages.bkf())
                    {
                        ImportSettings.dlc = ImportSettings.dky.z86OZ;
                        ImportSettings.dld = ImportSettings.dky.dgb;
                    }
                    else if (taskType == Resources.Messages.bfo())
                    {
                        ImportSettings.dlc = ImportSettings.ImportOptions.dgt;
                        ImportSettings.dld = ImportSettings.ImportOptions.dgu;
                    }
                }

                // Runs after dlc and dld are chosen. The dkt flag decides whether TotalRecords
                // comes from uw() or from YR21s. RecordCounts is created only on the uw() path.
                ImportSettings.HYev6Z();
                if (ImportSettings.dkt)
                {
                    RecordCounts = new Dictionary<string, int>();
                    TotalRecords = ImportSettings.uw();
                }
                else
                {
                    TotalRecords = ImportSettings.YR21s;
                }
            }
            catch (Exception ex)
            {
                // Logs the failure and returns false, so the metadata, output and writer steps
                // below are skipped.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brw(), new object[] { Resources.Messages.bry(), ex.Message });
                return false;
            }

            try
            {
                // Metadata is loaded only when ImportOptions.dgt is non-empty.
                if (!string.IsNullOrEmpty(ImportSettings.ImportOptions.dgt))
                {
                    if (TaskType == Resources.Messages.bke() || TaskType == Resources.Messages.bkf()
                        || TaskType == Resources.Messages.bkg() || TaskType == Resources.Messages.bkh())
                    {
                        // For these four task types, the cached table is reused only when both dky
                        // values equal the ImportOptions values (ordinal comparison, and two nulls
                        // count as equal). For any other type, UseCachedMetadata keeps its current
                        // value.
                        UseCachedMetadata = (string.Equals(ImportSettings.dky.z86OZ, ImportSettings.ImportOptions.dgt) && string.Equals(ImportSettings.dky.dgb, ImportSettings.ImportOptions.dgu));
                    }
                    if (!UseCachedMetadata)
                    {
                        ImportSettings.ui();
                        ImportSettings.ReadMetadataFile((int)ImportSettings.dli);
                        // Copy gives the task its own DataTable, so changes to MetadataTable do
                        // not reach the settings tables.
                        MetadataTable = ImportSettings.XSqnWZ.Copy();
                    }
                    else
                    {
                        MetadataTable = ImportSettings.dlg.Copy();
                    }
                    if (MetadataTable != null)
                    {
                        // Adds the metadata table's column objects to ColumnList. These columns
                        // still belong to MetadataTable.
                        IEnumerable<DataColumn> importBaseColumns = from DataColumn metadataColumn in MetadataTable.Columns select metadataColumn;
                        ColumnList.AddRange(importBaseColumns);
                    }

                    UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, BatchFilePath);
                    UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, MetadataFilePath);
                }
            }
            catch (Exception ex)
            {
                // A failure here is logged but does not stop preparation, so ColumnList can stay
                // empty.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brw(), new object[] { Resources.Messages.brz(), ex.Message });
            }

            try
            {
                // SaveXml runs first, followed by the main and alternate tables.
                SaveXml();
                BuildMainTable();
                BuildAltTable();

                // The output folder and result file are set up only for these eight task types.
                // OutputDirectory is built as AppPaths.B8dm8(), then a resource string, then
                // ExportSubFolder, and ResultFilePath adds another resource string to that.
                if (TaskType == Resources.Messages.bks() || TaskType == Resources.Messages.bke()
                    || TaskType == Resources.Messages.bhd() || TaskType == Resources.Messages.bkf()
                    || TaskType == Resources.Messages.bov() || TaskType == Resources.Messages.bkg()
                    || TaskType == Resources.Messages.bow() || TaskType == Resources.Messages.bkh())
                {
                    OutputDirectory = string.Concat(ExportContracts.AppPaths.B8dm8(), Resources.Messages.bfd(), ExportSubFolder);
                    ResultFilePath = string.Concat(OutputDirectory, Resources.Messages.bsa());
                    if (!Directory.Exists(OutputDirectory))
                    {
                        Directory.CreateDirectory(OutputDirectory);
                    }

                    // The table is initialized before an existing result file, if one is found, is
                    // loaded through LoadSourceFile.
                    InitializeTable();
                    if (File.Exists(ResultFilePath))
                    {
                        LoadSourceFile(ResultFilePath);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brw(), new object[] { Resources.Messages.bsb(), ex.Message });
            }

            // Percent of progress per record: a TotalRecords of 200 gives 1/200 × 100 = 0.5. Size
            // tracking restarts at 0 out of 1.
            ProgressStep = 1d / TotalRecords * 100d;
            TotalSize = 1d;
            CompletedSize = 0d;

            try
            {
                // The three writers are started last. A failure returns false even though
                // everything above has already been set up.
                ResultReader.ari();
                TableWriter.aru();
                MetadataWriter.ary();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brw(), new object[] { Resources.Messages.bsc(), ex.Message });
                return false;
            }

            return true;
        }

        /// <summary>
        /// Does nothing, and showMessage is ignored.
        /// </summary>
        internal override void HandleCompletion(bool showMessage)
        {

        }

        /// <summary>
        /// Write reports and close all objects
        /// </summary>
        internal override void FinalizeOutput()
        {
            try
            {
                // Output names are set before anything is written. The first two use
                // ExportBaseName and the metadata writer uses ExportFolder.
                ResultReader.liNeX = string.Concat(ExportBaseName, Resources.Messages.brs());
                TableWriter.doj = string.Concat(ExportBaseName, Resources.Messages.brt());
                MetadataWriter.dok = string.Concat(ExportFolder, Resources.Messages.bru());

                // Field values are synced for every table before any table is written, so arv
                // receives the synced handlers.
                foreach (SiteHandler tableHandler in TableDefinitions.Values)
                {
                    SyncFieldValues(tableHandler, ColumnHandlers);
                }

                foreach (KeyValuePair<string, SiteHandler> tableDefinition in TableDefinitions)
                {
                    TableWriter.arv(tableDefinition.Value);
                }

                // Errors and skips are passed to the writer as one combined count. The move result
                // is passed as its enum name.
                ResultReader.arj(ExportTarget, ErrorCount + SkippedCount, BatchFilePath, MetadataFilePath, ExportOptions, DefaultDateFormat, DefaultNumberFormat, MoveResult.ToString());
                ResultReader.aro();
                TableWriter.arw();
                MetadataWriter.asb();

                // Statistics are saved and the activity, event and progress logs are closed before
                // any file export or stream disposal.
                ProductStatisticsManager.Save();
                CloseTaskActivityPersistance();
                CloseEventLog();
                CloseProgressLog();

                if (Reporter != null)
                {
                    // Rows are exported only when a Reporter is set, using the directory and
                    // result path built in PrepareTask.
                    ExportRowsToFile(OutputDirectory, ResultFilePath);
                }

                if (ResultStream != null)
                {
                    // Disposing and then clearing each stream means a second call skips it.
                    ResultStream.Dispose();
                    ResultStream = null;
                }

                if (LogStream != null)
                {
                    LogStream.Dispose();
                    LogStream = null;
                }

                // The first matching case sets the result, in this order: retry not allowed, soft
                // cancel, evaluation limit, any error, skip or reject, warnings, and finally
                // complete. For example, with no errors, skips or rejects, two warnings and a
                // current Result of Complete, the outcome is CompletedWithWarnings.
                if (!IsRetryAllowed)
                {
                    Result = ExportResult.CouldntContinue;
                }
                else if (IsTaskSoftCancelSignaled)
                {
                    Result = ExportResult.InCompleteByCancellation;
                }
                else if (!EvalRestrictor.CanAllowFileImport && EvalLimitReached)
                {
                    Result = ExportResult.InCompleteByEvalLimit;
                }
                else if (ErrorCount > 0 || SkippedCount > 0 || RejectedCount > 0)
                {
                    Result = ExportResult.Incomplete;
                }
                else if ((Result == ExportResult.Complete || Result == ExportResult.NotSpecified) && WarningCount > 0)
                {
                    Result = ExportResult.CompletedWithWarnings;
                }
                else
                {
                    Result = ExportResult.Complete;
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and not rethrown. Any steps after the one that failed do
                // not run, and Result may keep its earlier value.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.brv(), ex.Message);
            }
        }
    }
}
