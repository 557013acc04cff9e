/*
 * Runs the setup and teardown phases of one import task run. The constructors record the run's
 * flags, create product settings and statistics, and pass this runner to TaskValidator as its
 * checksum updater. Initialize and PrepareMigrationProcess prepare validation activity and the
 * item writers. BeginMigrationProcess builds the run's collections, chooses and validates the
 * content and metadata tables, loads earlier imported items and creates the statistics managers.
 * EndMigrationProcess reads those managers and caches, saves them, closes the writers and decides
 * the final export result. ModifySourceStatisticsDetails adds up per-destination source totals in
 * the list that BeginMigrationProcess creates, so it can only be called after that phase.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DMS;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Utilities;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Adds source totals to the entry for destinationPath, or creates that entry if there is
        /// none. Entries are matched case-insensitively, so calls with "Lib/A" (3 files) and then
        /// "lib/a" (2 files) leave one entry holding 5 files. Folder and size totals add up the
        /// same way.
        /// </summary>
        private void ModifySourceStatisticsDetails(string destinationPath, double totalSourceFiles,
                                                   double totalSourceFolders, double totalSourceSize)
        {
            SourceStatisticsDetails sourceDetail = null;
            // This query is deferred. Count() and First() each run it again over _sourceDetails,
            // and First() picks the earliest matching entry if several exist.
            var sourceExist = (from source in _sourceDetails.Cast<SourceStatisticsDetails>()
                               where
                                   string.Equals(source.DestinationURL, destinationPath,
                                                 StringComparison.InvariantCultureIgnoreCase)
                               select source);
            if (sourceExist.Count() == 0)
            {
                // There is no entry yet, so the incoming totals become its starting values instead
                // of being added to anything.
                sourceDetail = new SourceStatisticsDetails();
                sourceDetail.DestinationURL = destinationPath;
                sourceDetail.TotalFile = totalSourceFiles;
                sourceDetail.TotalFolder = totalSourceFolders;
                sourceDetail.TotalSize = totalSourceSize;
                _sourceDetails.Add(sourceDetail);
            }
            else
            {
                // Only the first match is updated, so any later duplicate with the same URL keeps
                // its old totals.
                var firstFailedSource = sourceExist.First();
                firstFailedSource.TotalFile = firstFailedSource.TotalFile + totalSourceFiles;
                firstFailedSource.TotalFolder = firstFailedSource.TotalFolder + totalSourceFolders;
                firstFailedSource.TotalSize = firstFailedSource.TotalSize + totalSourceSize;
            }
        }

        #region Private Variables

        /// <summary>
        /// Key/value settings kept for the lifetime of this runner instance.
        /// </summary>
        private Dictionary<string, string> _propertyBag = new Dictionary<string, string>();
        private string _entryPath = string.Empty;
        private string _lastCapturedFolder = string.Empty;
        private bool _isMapDependents = true;
        private bool _istoplevelfolder = true;
        private string folderurl = string.Empty;
        private string _folderAppendText = string.Empty;
        private string _folderPrependText = string.Empty;
        private string _appendText = string.Empty;
        private string _prepandText = string.Empty;
        private string _textDelimiter = string.Empty;
        private string _queryString = string.Empty;
        private string _result = string.Empty;
        private string _function = string.Empty;
        private string _createdOn = string.Empty;
        private string _dateFormat = string.Empty;
        private string _timeFormat = string.Empty;
        private string _doesBatchFileExists = string.Empty;
        private string _doesMetadataFileExists = string.Empty;
        private string _topFolderServerRelativeUrl = string.Empty;
        private string _importedItemsFilePath = string.Empty;
        private string _importedItemsFolderPath = string.Empty;
        private string _reimportTaskSettingsPath = string.Empty;
        private string _previousdestinationPath = string.Empty;
        private string _processingUrl = string.Empty;
        /// <summary>
        /// EndMigrationProcess sends this value to the task statistics unchanged unless a naming
        /// rule replaces it, so "-" is what is recorded when no file naming rule details are set.
        /// </summary>
        private string _fileNamingRuleDetails = "-";
        /// <summary>
        /// This is the folder counterpart of _fileNamingRuleDetails. It is passed to
        /// CreateTaskProcess alongside it.
        /// </summary>
        private string _folderNamingRuleDetails = "-";

        /// <summary>
        /// Holds the double-quote character, for trimming quotes from text values.
        /// </summary>
        private char[] trimCharater = { '"' };
        /// <summary>
        /// Lower-case names of the day-related functions that the runner recognises.
        /// </summary>
        private string[] dayFunctionList = {"today", "yesterday", "tomorrow", "dayofmonth", "dayofweek"};
        /// <summary>
        /// Stays NotSpecified unless a move step sets it. EndMigrationProcess stores its ToString()
        /// text in the task statistics.
        /// </summary>
        private MoveProcessResult _moveProcessResults = MoveProcessResult.NotSpecified;
        private string _siteRelativeDestinationPath = string.Empty;

        private string _fileImportConditionQuery = string.Empty;
        private string _folderImportConditionQuery = string.Empty;

        private string _actionName = string.Empty;
        private string _actionSource = string.Empty;
        private string _actionDestination = string.Empty;
        private string _actionDisplayName = string.Empty;
        private string _actionInfo = string.Empty;
        private string _actionStatus = string.Empty;
        private string _actionRemarks = string.Empty;
        private string _actionFilesCount = string.Empty;
        
        private string _actionFoldersCount = string.Empty;
        private string _actionFileSize = string.Empty;
        private string _actionFileVersion = string.Empty;
        private string _pendingItemStatus = string.Empty;
        private string _activityLogPath = string.Empty;
        // The task's history folder: the folder of its run (TaskRunnerBase), which nothing else assigned it.
        private string _taskHistoryPath => _taskRunUpdationPath;
        /// <summary>
        /// Captured when the runner is constructed, not when an action happens, unless it is
        /// reassigned later.
        /// </summary>
        private DateTime _actionTime = DateTime.Now;

        private TaskRunnerStatusUpdateEventSource _eventSource = new TaskRunnerStatusUpdateEventSource();

        /// <summary>
        /// Defaults to true, so distinguished names are used for security distribution groups in
        /// SP2010 unless this is turned off.
        /// </summary>
        private bool _useDistinuguisedNameForSecurityDistributionGroupInSP2010 = true;
        #endregion

        #region Constructor
        /// <summary>
        /// Builds a runner from separate credentials and flags. Unlike the TaskSettings overload,
        /// it does not assign _taskSettings, yet BeginMigrationProcess reads that field, so it must
        /// be set before that phase runs.
        /// </summary>
        public TaskRunner(string taskname, string taskType, string userName, int authenticationType,
                          ICredentials credential, bool isTaskValidationRun, bool isTaskReimport,
                          string reimportTaskPath, CookieContainer cookieContainer)
            : base(taskname, taskType, userName, authenticationType, credential, cookieContainer)
        {
            _isTaskValidationRun = isTaskValidationRun;
            _isTaskReimport = isTaskReimport;
            _reimportTaskSettingsPath = reimportTaskPath;
            _productSettings = new ProductSettings();
            // Each constructor calls this, so the product statistics manager exists before
            // EndMigrationProcess calls ProductStatisticsManager.Save.
            ProductStatisticsManager.CreateInstance();
            // Passes this runner, which implements ICheckSumUpdater, to TaskValidator so checksum
            // updates can reach it.
            TaskValidator.SetCheckSumUpdater(this);
        }

        /// <summary>
        /// This overload matches the one above but also records the processing URL in
        /// _processingUrl.
        /// </summary>
        public TaskRunner(string taskname, string taskType, string userName, int authenticationType,
                          ICredentials credential, bool isTaskValidationRun, bool isTaskReimport,
                          string reimportTaskPath, string processingUrl, CookieContainer cookieContainer)
            : base(taskname, taskType, userName, authenticationType, credential, cookieContainer)
        {
            _isTaskValidationRun = isTaskValidationRun;
            _isTaskReimport = isTaskReimport;
            _reimportTaskSettingsPath = reimportTaskPath;
            _processingUrl = processingUrl;
            _productSettings = new ProductSettings();
            ProductStatisticsManager.CreateInstance();
            TaskValidator.SetCheckSumUpdater(this);
        }

        /// <summary>
        /// Builds a runner from saved task settings. It uses the current Windows user name, the
        /// process's default credentials and no cookie container. It never marks the run as a
        /// validation run and takes the reimport flag and settings path from the settings object.
        /// </summary>
        public TaskRunner(TaskSettings taskSettings)
            : base(taskSettings.TaskName, taskSettings.TaskType, Environment.UserName, (int) taskSettings.Site.Authentication, CredentialCache.DefaultCredentials, null)
        {
            _taskSettings = taskSettings;
            _isTaskValidationRun = false;
            _isTaskReimport = taskSettings.IsTaskReimport;
            _reimportTaskSettingsPath = taskSettings.TaskSettingsPath;
            _productSettings = new ProductSettings();
            ProductStatisticsManager.CreateInstance();
            TaskValidator.SetCheckSumUpdater(this);
        }


        #endregion

        #region Methods for Importing Process

        //This is the place to initialize the TaskRunner for import
        internal override void Initialize()
        {
            // Validation activity is set up first and the product delimiter second.
            InitializeTaskValidationActivity();
            InitializeProductDelimiter();
        }

        //This method prepare the necessary things for migrating the file system hierarchy to SharePoint documet libraries

        internal override bool PrepareMigrationProcess()
        {
            // Metadata-only migration and metadata reimport runs get no items-taken writer or
            // trace logger. Every other task type gets both, created at _activityLogPath. The
            // method returns true either way.
            if (_taskType != TaskTypeValue.MetadataOnlyMigration &&
                _taskType != TaskTypeValue.MetadataReimport)
            {
                CreateItemsTakenActivityWriter(_activityLogPath);
                CreateItemsTraceLogger(_activityLogPath);
            }
            return true;
        }

        internal override bool BeginMigrationProcess()
        {
            //Initializing
            try
            {
                // Every run-scoped collection and manager is created again here, so results from
                // an earlier run of this instance do not carry over. ModifySourceStatisticsDetails
                // and EndMigrationProcess rely on these being non-null.
                _columns = new List<DataColumn>();
                _runnerEntries = new TaskEntriesManager();
                _runnerLibraries = new TaskLibrariesManager();
                _runnerListStatistics = new TaskStatisticsManager();
                _errorList = new DataTable();
                _ntfsAttributeReader = new NTFSAttributeReader();
                _sourceSepereator = new List<string>();
                _userSIDList = new Dictionary<string, string>();
                _sourceDetails = new List<SourceStatisticsDetails>();
                _runnerListDetails = new Dictionary<string, ListDetailsCache>();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "BeginImportProcess",
                                                         new object[] {"Source Reading Error- ", ex.Message});
                return false;
            }

            //Content validation for all process
            try
            {
                // Chooses which file, and for Excel-style sources which sheet, supplies the
                // content rows for this task type. A type not listed here leaves ContentFileName
                // as it was.
                string taskType = _taskType;
                switch (taskType)
                {
                    case TaskTypeValue.DocumentMigration:
                    case TaskTypeValue.DocumentMigrationPreview:
                        _taskSettings.ContentFileName = _taskSettings.TaskSettingsCSVFile;
                        break;

                    case TaskTypeValue.SharePointContentReimport:
                    case TaskTypeValue.ContentReimportPreview:
                        _taskSettings.ContentFileName = _taskSettings.TaskSettingsReimportCSVFile;
                        break;

                    case TaskTypeValue.ContentImport:
                    case TaskTypeValue.ContentImportPreview:
                        _taskSettings.ContentFileName = _taskSettings.BatchFile.BatchFileName;
                        _taskSettings.ContentSheetName = _taskSettings.BatchFile.BatchSheetName;
                        break;

                    case TaskTypeValue.MetadataReimport:
                        _taskSettings.ContentFileName = _taskSettings.TaskSettingsReimportCSVFile;
                        break;

                    case TaskTypeValue.MetadataAddition:
                    case TaskTypeValue.MetadataAdditionPreview:
                        _taskSettings.ContentFileName = _taskSettings.BatchFile.BatchFileName;
                        _taskSettings.ContentSheetName = _taskSettings.BatchFile.BatchSheetName;
                        break;

                    case TaskTypeValue.MetadataOnlyMigration:
                        _taskSettings.ContentFileName = _taskSettings.MappingMetadata.MetadataFile;
                        _taskSettings.ContentSheetName = _taskSettings.MappingMetadata.MetadataSheet;
                        break;
                }
                // Validates the chosen content table. If it throws, the catch below logs the error
                // and the whole phase returns false.
                _taskSettings.IsValidContentTable();

                // A reimport counts the rows of its reimport file. Any other run uses the total
                // source count, and that count sets the progress step below.
                if (_taskSettings.IsTaskReimport)
                {
                    //Make sure to create hash table to track the entry activity in relation to the
                    //entry status log- based on the row
                    _entryAcitivityRows = new Dictionary<string, int>();
                    _importSourceCount = _taskSettings.GetReimportRowCount();
                }
                else
                {
                    _importSourceCount = _taskSettings.TotalSourceCount;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "BeginImportProcess",
                                                         new object[] {"Content Table Error- ", ex.Message});
                return false;
            }

            // Unlike the blocks before and after it, a failure in this metadata block is only
            // logged, and the phase goes on without a metadata table.
            try
            {
                if (!string.IsNullOrEmpty(_taskSettings.MappingMetadata.MetadataFile))
                {
                    //check batch used as metadata or not

                    if (_taskType == TaskTypeValue.MetadataAddition || _taskType == TaskTypeValue.MetadataAdditionPreview ||
                        _taskType == TaskTypeValue.ContentImport || _taskType == TaskTypeValue.ContentImportPreview)
                    {
                        // The batch sheet doubles as the metadata source only if both file name
                        // and sheet name match exactly, with case counting. For task types outside
                        // these four, the flag keeps its current value.
                        _isBatchUsedAsMetadata =
                            string.Equals(_taskSettings.BatchFile.BatchFileName,
                                          _taskSettings.MappingMetadata.MetadataFile) &&
                            string.Equals(_taskSettings.BatchFile.BatchSheetName,
                                          _taskSettings.MappingMetadata.MetadataSheet);
                    }

                    if (!_isBatchUsedAsMetadata)
                    {
                        // The metadata file is validated and read only when it is separate from
                        // the batch. Its row count is converted from TotalMeatadataCount to an
                        // int.
                        _taskSettings.IsValidMetadataTable();
                        _taskSettings.ReadMetadataFile((int) _taskSettings.TotalMeatadataCount);
                        _metadataTable = _taskSettings.MetadataTable.Copy();
                    }
                    else
                    {
                        // The batch content is already loaded, so the content table is copied
                        // through the IReadPage interface rather than reading the same sheet
                        // twice.
                        _metadataTable = ((IReadPage)_taskSettings).ContentTable.Copy();
                    }

                    if (_metadataTable != null)
                    {
                        //Copy all metadata column to overall task columns
                        var overallMetadataColumns = from metadataColumn in _metadataTable.Columns.Cast<DataColumn>()
                                                     select metadataColumn;
                        // Every metadata column is added to the task-wide column list, after
                        // whatever columns it already held.
                        _columns.AddRange(overallMetadataColumns);
                    }

                    UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, _doesBatchFileExists);
                    UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, _doesMetadataFileExists);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "BeginImportProcess",
                                                         new object[] {"Metatdata Table Error- ", ex.Message});
            }


            //Validation success - Initialize the items imported folder location
            try
            {
                // Saves the validation activity recorded so far, then builds the file and folder
                // metadata rule table layouts that later steps fill.
                SerializeTaskValidationActivity();
                PrepareFileMetadataRuleTableStructure();
                PrepareFolderMetadataRuleTableStructure();

                if (_taskType == TaskTypeValue.DocumentMigration ||
                    _taskType == TaskTypeValue.MetadataAddition ||
                    _taskType == TaskTypeValue.DocumentMigrationPreview ||
                    _taskType == TaskTypeValue.MetadataAdditionPreview ||
                    _taskType == TaskTypeValue.SharePointContentReimport ||
                    _taskType == TaskTypeValue.ContentImport ||
                    _taskType == TaskTypeValue.ContentReimportPreview ||
                    _taskType == TaskTypeValue.ContentImportPreview)
                {
                    // Imported items are kept per task name under the audits folder, for example
                    // <TaskAuditsPath>\Task1\ImportedItems.xml. Later runs of the same task can
                    // therefore reload them.
                    _importedItemsFolderPath = TaskManager.TaskAuditsPath + "\\" + _taskName;
                    _importedItemsFilePath = _importedItemsFolderPath + "\\ImportedItems.xml";

                    if (!Directory.Exists(_importedItemsFolderPath))
                        Directory.CreateDirectory(_importedItemsFolderPath);

                    //Add the items imported table columns
                    CreateImportedItemsTable();
                    // If an earlier run left an ImportedItems.xml, its rows are loaded into the
                    // new table. Otherwise the table starts empty, and EndMigrationProcess writes
                    // it out at the end of the run.
                    if (System.IO.File.Exists(_importedItemsFilePath))
                    {
                        LoadImportedItemsIntoDatatable(_importedItemsFilePath);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "BeginImportProcess",
                                                         new object[] {"ImportedItems Error- ", ex.Message});
            }


            //Determine the import process index
            _overallProgressIndex = (1.00/_importSourceCount)*100;
            // Each item's progress runs from 0 to 1. _overallProgressIndex is the percentage one
            // source item adds to the overall progress: 200 sources give (1/200)*100 = 0.5. With
            // zero sources, the floating-point division gives positive infinity instead of
            // throwing.
            ProcessIndexMax = 1.00;
            ProcessIndex = 0.00;

            //initialize the statistics manager- update the statistics information to file
            try
            {
                // Creates the statistics, library and entry stores. A failure here returns false,
                // because EndMigrationProcess saves through these managers.
                _runnerListStatistics.Create();
                _runnerLibraries.Create();
                _runnerEntries.Create();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "BeginImportProcess",
                                                         new object[] {"IOError- ", ex.Message});
                return false;
            }
            return true;
        }

        //Start process run
        internal override void StartImportProcess(bool isUniqueEntries)
        {
        }

        internal override void EndMigrationProcess()
        {
            try
            {
                // Statistics and library settings go into the run folder. The error log path uses
                // _taskHistoryPath, which points to that same folder.
                _runnerListStatistics.TaskStatisticsPath = _taskRunUpdationPath + "\\TaskStatus.xml";
                _runnerLibraries.TaskLibrarySettingPath = _taskRunUpdationPath + "\\TaskLibrarySetting.xml";
                _runnerEntries.FolderErrorLogPath = _taskHistoryPath + "\\ErrorLog.xml";

                foreach (ListDetailsCache list in _runnerListDetails.Values)
                {
                    // The choice fields of every list cached during the run are updated with the
                    // runner's credential before the lists are added to the library records.
                    UpdateChoicesFields(list, _credential);
                }

                foreach (KeyValuePair<string, ListDetailsCache> eachlist in _runnerListDetails)
                {
                    //Add list to Libraries
                    _runnerLibraries.Add(eachlist.Value);
                }

                //Create statistics details
                //Pass the file/folder error count so that the status update in the list details
                //produces the correct statistics
                _runnerListStatistics.CreateTaskProcess(_doesContainMetadataExtractionError,
                                                        _fileImportErrors + _folderImportErrors, _doesBatchFileExists,
                                                        _doesMetadataFileExists, 
                                                        _isNamingRuleDeleted, _fileNamingRuleDetails,
                                                        _folderNamingRuleDetails, _moveProcessResults.ToString());

                // The run's stores are saved first, then the writers are closed, and the imported
                // items are written last, but only if their table was created.
                _runnerListStatistics.Save();
                _runnerLibraries.Save();
                _runnerEntries.Save();
                ProductStatisticsManager.Save();

                CloseTaskActivityPersistance();
                CloseItemsTakenActivityWriter();
                CloseItemsTraceLogger();

                if (_tableImportedItems != null)
                {
                    WriteImportedItems(_importedItemsFolderPath, _importedItemsFilePath);
                }

                ((IDisposable)_list)?.Dispose();
                _list = null;

                _folder?.Dispose();
                _folder = null;

                // The final result is chosen in priority order: a stop that prevents continuing
                // comes first, then a soft cancel, then the evaluation limit, and then the error
                // counts.
                if (!CanContinueExport)
                {
                    _exportResult = ExportResult.CouldntContinue;
                }
                else if (IsTaskSoftCancelSignaled)
                {
                    // A cancelled run that never started keeps TaskNotStarted. Any other cancelled
                    // run becomes InCompleteByCancellation.
                    if (_exportResult == ExportResult.TaskNotStarted)
                    {
                        _exportResult = ExportResult.TaskNotStarted;
                    }
                    else
                    {
                        _exportResult = ExportResult.InCompleteByCancellation;
                    }
                }
                else if (EvalRestrictor.CanAllowFileImport == false)
                {
                    if (_IsEvaluationExpired)
                    {
                        _exportResult = ExportResult.InCompleteByEvalLimit;
                    }
                    else if (_fileImportErrors > 0 || _folderImportErrors > 0 || _inputErrors > 0)
                    {
                        _exportResult = ExportResult.Incomplete;
                    }
                    else if (_exportResult == ExportResult.Complete && _overallErrors > 0)
                    {
                        _exportResult = ExportResult.CompletedWithWarnings;
                    }
                    else if (_exportResult == ExportResult.NotSpecified && _overallErrors > 0)
                    {
                        _exportResult = ExportResult.CompletedWithWarnings;
                    }
                    else
                    {
                        _exportResult = ExportResult.Complete;
                    }
                }
                else
                {
                    // Any file, folder or input error makes the run Incomplete. With none of
                    // those, 2 overall errors turn a Complete or NotSpecified result into
                    // CompletedWithWarnings. Any other case, including a different earlier result
                    // that still has overall errors, ends as Complete.
                    if (_fileImportErrors > 0 || _folderImportErrors > 0 || _inputErrors > 0)
                    {
                        _exportResult = ExportResult.Incomplete;
                    }
                    else if (_exportResult == ExportResult.Complete && _overallErrors > 0)
                    {
                        _exportResult = ExportResult.CompletedWithWarnings;
                    }
                    else if (_exportResult == ExportResult.NotSpecified && _overallErrors > 0)
                    {
                        _exportResult = ExportResult.CompletedWithWarnings;
                    }
                    else
                    {
                        _exportResult = ExportResult.Complete;
                    }
                }
            }
            catch (Exception ex)
            {
                // Every step above shares this one handler. An exception is only logged, so the
                // steps after the failing one are skipped, and _exportResult keeps whatever value
                // it had at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Labels.TaskName, "EndMigrationprocess", ex.Message);
            }
        }

        #endregion

    }
}
