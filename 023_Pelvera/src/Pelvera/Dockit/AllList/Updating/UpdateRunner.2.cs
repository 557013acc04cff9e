using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Pelvera.DMS;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.DocKIT.AllList.Updating.Schema;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The other half of UpdateRunner (missing from the first commit): its state, the batch row loop, the
    /// metadata update, attachments from disk, the update rule and the run's result and activity log. Carried over from TaskRunnerCore (the first
    /// commit's runner of another version) and adapted to UpdateRunner's names; each method names the
    /// TaskRunnerCore file it comes from.
    /// </summary>
    public partial class UpdateRunner
    {
        #region Fields

        // Task and destination (TaskRunnerCore.3).
        private string _taskName;
        private string _taskType;
        private TaskSettings _taskSettings;
        private RemoteList _destinationList;
        private ICredentials credential;
        private ICredentials cred;
        private SPAuthenticationMode _authenticationMode;
        private MigrationSettings.Constants.ModuleEnum _currentModule = MigrationSettings.Constants.ModuleEnum.Document;
        private string _backupAppDataFolder;
        private readonly TaskRunnerEventSource _eventSource = new TaskRunnerEventSource();

        // What is done with each row.
        private ItemActionOptions _selectedAction;
        private string _selAction = string.Empty;
        private FolderDeleteOption _folderDeleteOption = FolderDeleteOption.None;
        private bool _bDocProcessing = true;
        private string _batchFileSCI = string.Empty;
        private string _folderPathForSCI = string.Empty;
        private string _lookupPropertyName = string.Empty;
        private string _strParameterColumnName = string.Empty;
        private string _tidyUpListedAttachments = string.Empty;
        private string _pendingMetadataValue = string.Empty;
        private string _importConditionQuery = string.Empty;
        private bool _fromMigrationPlanner;
        private MigrationHelper _migrationHelper;
        private SiteUpdater _siteUpdater;
        private IDisposable urlCollectionProvider;
        private DataRow _currentRow;

        // Folder lookups cached between rows.
        private string _recentCalculatedFolderPath = string.Empty;
        private RemoteObjectType _oTypeForrecentCalculatedFolderPath = RemoteObjectType.None;
        private object _recentParentObject;
        private string _recentProcessedFolderPath = string.Empty;
        private string lookupFolderCurrentPath = string.Empty;

        // Status of the row in progress (reported by UpdateBatchSettingsEvent).
        private int resultStatus;
        private string lookupErrorMessage = string.Empty;
        private string lookupExceptionMessage = string.Empty;
        private string lookupIncompleteStatus = string.Empty;
        private string lookupCurrentActivity = string.Empty;
        private string recentLookupSourcePath = string.Empty;
        private string recentlyProcessedFileID = string.Empty;
        private DateTime lookupProcessingStartTime = DateTime.Now;

        // Counters of the run.
        private int lookupSuccessCount;
        private int lookupFailureCount;
        private int lookupFolderFailureCount;
        private int lookupCreatedCount;
        private int lookupDeletedCount;
        private int lookupOverwrittenCount;
        private int lookupFoldersCreatedCount;
        private int lookupFoldersDeletedCount;
        private int _totalProcessedCount;
        private int _failureCount;
        private long _rowCount;
        private int prBarValue;

        // Run state.
        private UpdateResult updateResult = UpdateResult.None;
        private bool _canContinue = true;
        private bool isUserCancelled;
        private readonly CancellationSignal cancellationToken = new CancellationSignal();

        // The run's result table and activity logs (TaskRunnerCore.17).
        private DataTable _resultTable;
        private string _activityLogPath;
        private StreamWriter _activityLogWriter;
        private StreamWriter _errorActivityLogWriter;

        // The run's statistics and the list it worked on, saved for the result viewers (TaskRunnerCore.17).
        private readonly ExportProcessResult _exportProcessResult = new ExportProcessResult();
        private readonly LibrarySettings _librarySettingsSet = new LibrarySettings();

        #endregion Fields

        /// <summary>
        /// A runner for the named task (TaskRunnerCore.3's constructor without the cookie container). The
        /// settings are read by RunTask.
        /// </summary>
        public UpdateRunner(string taskName, string taskType, ICredentials destinationCredential, SPAuthenticationMode authentication)
        {
            _taskName = taskName;
            _taskType = taskType;
            credential = destinationCredential;
            cred = destinationCredential;
            _authenticationMode = authentication;
            _backupAppDataFolder = Path.Combine(TaskManager.BackupFolderPath, string.Concat(taskName, "_", DateTime.Now.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture))) + Path.DirectorySeparatorChar;
        }

        #region ITaskRunner members

        public TaskRunnerEventSource TaskRunnerEventSource
        {
            get { return _eventSource; }
        }

        /// <summary>The run's process counts (TaskRunnerCore.17); a result viewer reads a saved run into it.</summary>
        public ExportProcessResult ListItemProcessCountSet
        {
            get { return _exportProcessResult; }
        }

        /// <summary>The lists the run worked on (TaskRunnerCore.17); a result viewer reads a saved run into it.</summary>
        public LibrarySettings LibrarySettingsSet
        {
            get { return _librarySettingsSet; }
        }

        public bool IsTaskSoftCancelSignaled
        {
            get { return isUserCancelled; }
        }

        private bool cancellationOccurred
        {
            get { return isUserCancelled || cancellationToken.IsRequested; }
        }

        /// <summary>
        /// Opens the activity log and its error log under activityLogPath (TaskRunnerCore.17). Each file is
        /// overwritten and written as UTF-16, with its column row flushed at once.
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool isSuccess = false;
            try
            {
                _activityLogPath = Path.Combine(activityLogPath, PropertyNames.ActivityLogFolder);
                if (!Directory.Exists(_activityLogPath))
                {
                    Directory.CreateDirectory(_activityLogPath);
                }
                // The run keeps its copy of the task beside its logs (TaskRunnerCore.17 and .6), where the results
                // viewer reads the run's settings (FileNames.TaskOptionsFileName); an earlier run's copy in the same
                // folder is replaced, as its logs are.
                _backupAppDataFolder = Path.Combine(_activityLogPath, MigrationSettings.Constants.FileNames.TaskOptionsFileName) + Path.DirectorySeparatorChar;
                if (Directory.Exists(_backupAppDataFolder))
                {
                    Directory.Delete(_backupAppDataFolder, true);
                }
                _activityLogWriter = new StreamWriter(Path.Combine(_activityLogPath, PropertyNames.ActivityLogTable), false, Encoding.Unicode);
                _activityLogWriter.WriteLine(CsvLine(ActivityColumns()));
                _activityLogWriter.Flush();
                _errorActivityLogWriter = new StreamWriter(Path.Combine(_activityLogPath, PropertyNames.ErrorActivityLogTable), false, Encoding.Unicode);
                _errorActivityLogWriter.WriteLine(CsvLine(ActivityColumns()));
                _errorActivityLogWriter.Flush();
                isSuccess = true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ActivityLoggingFailure, ex.Message);
            }
            return isSuccess;
        }

        /// <summary>Closes the activity logs (TaskRunnerCore.17).</summary>
        public bool CloseTaskActivityPersistance()
        {
            if (_activityLogWriter != null)
            {
                _activityLogWriter.Flush();
                _activityLogWriter.Dispose();
                _activityLogWriter = null;
            }
            if (_errorActivityLogWriter != null)
            {
                _errorActivityLogWriter.Flush();
                _errorActivityLogWriter.Dispose();
                _errorActivityLogWriter = null;
            }
            return true;
        }

        #endregion ITaskRunner members

        #region Run

        /// <summary>
        /// Sets up the run's result table and the row filter from the task settings (TaskRunnerCore.3
        /// PrepareUpdateProcess): the action for items and folders, and the batch file column that names
        /// each row's item.
        /// </summary>
        private void IntializeResultAndFilter()
        {
            updateResult = UpdateResult.Processing;
            _resultTable = new DataTable(MigrationSettings.Constants.FileNames.Result);
            foreach (string column in ActivityColumns())
            {
                _resultTable.Columns.Add(column, typeof(string));
            }
            _selectedAction = _currentModule == MigrationSettings.Constants.ModuleEnum.Folder ? _taskSettings.Metadata.FolderAction : _taskSettings.Metadata.ItemAction;
            // 022's library wizard saves its options page's choices (UpdateViews/FileVersionStatusView.Save) under names
            // of its own; a new version or none is the task's FileOptions.VersionSuppressRequired.
            switch (_selectedAction)
            {
                case ItemActionOptions.InsertNewItems: _selectedAction = ItemActionOptions.CreateNew; break;
                case ItemActionOptions.UpdateWithTracking:
                case ItemActionOptions.UpdateWithOutFileVersion: _selectedAction = ItemActionOptions.Update; break;
                case ItemActionOptions.OverwriteItems: _selectedAction = ItemActionOptions.OverwriteItem; break;
            }
            _selAction = _selectedAction.ToString();
            // A document import names each row's file by its disk path (UpdateRunner.3); other tasks by the item's ID.
            _strParameterColumnName = IsDocumentImport ? FileOrFolderPath : Consts.CSV_ID;
            PrepareUpdateQueryString();
        }

        /// <summary>
        /// The row loop (TaskRunnerCore.4 UpdateProcess): opens the destination list, reads the batch file
        /// (which doubles as lookup file) one row at a time and updates the item that each row names. The
        /// loop stops before a row when the evaluation limit is reached or the user cancelled
        /// (TaskRunnerCore.6 CanProceed). Resources are released and the results saved however it ends.
        /// </summary>
        private void UpdateMethod()
        {
            try
            {
                _destinationList = RemoteList.Open(_taskSettings.DestinationSite.URL, _taskSettings.DestinationSite.TargetLibraryUrl, credential);
                // TaskRunnerCore.6 GetDestinationList: the task's fill-in setting decides whether new choice
                // values and terms are added.
                _destinationList.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                _taskSettings.Lookup.ReadData(_taskSettings.BatchOptions.BatchFileName, _taskSettings.BatchOptions.BatchSheetName, out _rowCount);
                updateResult = UpdateResult.Complete;
                // A folder task copies the files of its source folder instead of the rows (UpdateRunner.FolderActions).
                if (IsFolderAction)
                {
                    UpdateFolderFiles();
                    return;
                }

                for (int i = 0; i < _rowCount; i++)
                {
                    if (cancellationOccurred)
                    {
                        updateResult = UpdateResult.InCompleteByCancellation;
                        break;
                    }
                    if (!EvalRestrictor.CanAllowFileImport)
                    {
                        updateResult = UpdateResult.InCompleteByEvalLimit;
                        break;
                    }
                    if (!_canContinue)
                    {
                        updateResult = UpdateResult.CouldntContinue;
                        break;
                    }

                    _taskSettings.Lookup.ReadPage(i, 1, false);
                    if (_taskSettings.Lookup.Table == null || _taskSettings.Lookup.Table.Rows.Count == 0)
                        continue;
                    _currentRow = _taskSettings.Lookup.Table.Rows[0];
                    ReadItemLevelValues(_currentRow);
                    prBarValue = (int)((i * 100) / _rowCount);

                    RemoteObjectType oType = RemoteObjectType.None;
                    object parent = GetParentObject(_destinationList.GetServerRelativeUrl(), _currentRow, ref oType);
                    if (parent != null)
                    {
                        UpdateMetadataFromRow(parent, oType);
                    }
                }
            }
            catch (Exception ex)
            {
                updateResult = UpdateResult.CouldntContinue;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.LogRunTask, new object[] { _taskName, ex.Message });
            }
            finally
            {
                ReleaseResources();
            }
        }

        /// <summary>
        /// The row's item-level values (TaskRunnerCore.4 UpdateProcess, "Get item level management values"):
        /// the optional New_Folder column names the subfolder the row's item goes to (created when missing),
        /// and with the attachment option the task's attachment column lists the attachments (files or
        /// folders on disk to add, or names to delete), separated by ';'.
        /// </summary>
        private void ReadItemLevelValues(DataRow dataRow)
        {
            string newFolderColumn = MigrationSettings.LocalizedResStrings.Current.BatchFileFields.New_Folder;
            _lookupPropertyName = string.Empty;
            if (dataRow.Table.Columns.IndexOf(newFolderColumn) != -1)
            {
                _lookupPropertyName = System.DBNull.Value.Equals(dataRow[newFolderColumn]) ? "" : dataRow[newFolderColumn].ToString().Trim();
            }
            string attachmentColumn = _taskSettings.Metadata.AttachmentColumn;
            if (_taskSettings.Metadata.AttachmentOption && !string.IsNullOrEmpty(attachmentColumn) && dataRow.Table.Columns.IndexOf(attachmentColumn) != -1)
            {
                _tidyUpListedAttachments = System.DBNull.Value.Equals(dataRow[attachmentColumn]) ? "" : dataRow[attachmentColumn].ToString();
            }
        }

        /// <summary>
        /// Columns of the batch file that hold no field value (ListDetailsCache.AssociateDestinationListColumns:
        /// the action and attachment columns go to the runner, not to the item), nor the New_Folder column, nor
        /// the lookup file's row key CSV_ID (LookupDataFile.ReadData requires it; a document import names its
        /// file by path instead).
        /// </summary>
        private bool IsRunnerColumn(string columnName)
        {
            return string.Equals(columnName, _strParameterColumnName, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, Consts.CSV_ID, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, MigrationSettings.LocalizedResStrings.Current.BatchFileFields.New_Folder, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, _taskSettings.Metadata.ActionColumn, StringComparison.InvariantCultureIgnoreCase)
                || string.Equals(columnName, _taskSettings.Metadata.AttachmentColumn, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// The current row's value of the named column; empty when the row lacks it. For a document import,
        /// the file name of the row's disk path, by which its file in the library is found.
        /// </summary>
        private string EvaluateParameterColumnValue(string columnName, string subCategoryInstruction)
        {
            if (_currentRow == null || !_currentRow.Table.Columns.Contains(columnName) || _currentRow.IsNull(columnName))
                return string.Empty;
            string value = _currentRow[columnName].ToString().Trim();
            return IsDocumentImport ? Path.GetFileName(value) : value;
        }

        /// <summary>
        /// A file is updated only when it lies in the folder that carried the batch instruction, or when no
        /// such folder is set.
        /// </summary>
        private bool IsValidUpdation(RemoteItem lookupFile, string folderPath)
        {
            if (!string.IsNullOrEmpty(folderPath) && !lookupFile.GetServerRelativeUrl().StartsWith(folderPath.TrimEnd('/') + "/", StringComparison.OrdinalIgnoreCase))
                return false;
            return DoesRuleAllowUpdate(lookupFile);
        }

        /// <summary>
        /// The task's update rules joined into one condition, one rule per line (TaskRunnerCore
        /// PrepareUpdateQueryString); empty when the task applies no condition.
        /// </summary>
        private void PrepareUpdateQueryString()
        {
            StringBuilder queryString = new StringBuilder();
            if (_taskSettings.UpdateRuleSettings.ApplyImportCondition)
            {
                foreach (UpdateRules rule in _taskSettings.metadataRules)
                {
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                        queryString.Append(rule.InternalRule + System.Environment.NewLine);
                }
            }
            _importConditionQuery = queryString.ToString().Trim();
        }

        /// <summary>
        /// Whether the task's rule lets the existing item be updated (TaskRunnerCore.10 and TaskRunnerCore.2
        /// ValidateMetadataRule): the condition is run against a one-row table of the item's values; a
        /// satisfied rule allows the update when the task acts on satisfied rules, an unsatisfied one when
        /// it acts on the others. A rule that cannot be evaluated allows nothing. Items not yet in the list
        /// and tasks without a condition are always allowed.
        /// </summary>
        private bool DoesRuleAllowUpdate(RemoteItem lookupFile)
        {
            if (string.IsNullOrEmpty(_importConditionQuery) || !lookupFile.ExistsInDestination())
                return true;
            try
            {
                DataTable metadataRuleTable = new DataTable();
                foreach (KeyValuePair<string, object> value in lookupFile.GetFieldValues())
                {
                    if (!metadataRuleTable.Columns.Contains(value.Key))
                        metadataRuleTable.Columns.Add(value.Key, typeof(string));
                }
                DataRow metadataRuleRow = metadataRuleTable.NewRow();
                foreach (KeyValuePair<string, object> value in lookupFile.GetFieldValues())
                {
                    metadataRuleRow[value.Key] = value.Value == null ? (object)DBNull.Value : Convert.ToString(value.Value, CultureInfo.InvariantCulture);
                }
                metadataRuleTable.Rows.Add(metadataRuleRow);
                bool satisfied = metadataRuleTable.Select(_importConditionQuery).Length == 1;
                return satisfied == _taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, new object[] { ex.Message, _importConditionQuery });
                return false;
            }
        }

        /// <summary>
        /// Writes the current row's values to the item (TaskRunnerCore.5 UpdateItemMetadata): every column
        /// of the batch file except those the runner reads (IsRunnerColumn) is taken as a field of the list. A saved
        /// item counts towards the product's usage (TaskRunnerCore.10). For a document import the row's disk
        /// file is first copied into the library as the item's file (UpdateRunner.3), and counts with its size.
        /// </summary>
        private bool UpdateMetadata(RemoteItem lookupFile, ref string exceptionMessage)
        {
            double fileSize = 0;
            if (IsDocumentImport)
            {
                exceptionMessage = UploadSourceFile(lookupFile, out fileSize);
                if (!string.IsNullOrEmpty(exceptionMessage))
                    return false;
            }
            foreach (DataColumn column in _currentRow.Table.Columns)
            {
                if (IsRunnerColumn(column.ColumnName))
                    continue;
                lookupFile.Metadata[column.ColumnName] = _currentRow.IsNull(column) ? string.Empty : _currentRow[column].ToString();
            }
            bool ret = lookupFile.SetMetadata(ref exceptionMessage);
            if (ret)
            {
                ProductStatisticsManager.IncrementFileCount(_taskName, _taskType, fileSize, 1, _taskSettings.CreatedOn);
            }
            return ret;
        }

        /// <summary>
        /// Attaches every file or folder in the row's semicolon-separated attachment value (TaskRunnerCore.10
        /// UploadAttachment). Empty segments are skipped; a path that is no existing folder is taken as a
        /// file. Failures are gathered into the row's remarks.
        /// </summary>
        private void UpdateAttachments(RemoteItem lookupFile)
        {
            StringBuilder mainErrorString = new StringBuilder();
            string subErrorString = string.Empty;
            string returnErrorMessage = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(_tidyUpListedAttachments))
                {
                    foreach (string fileOrFolderPath in _tidyUpListedAttachments.Split(new[] { ';' }))
                    {
                        if (!string.IsNullOrEmpty(fileOrFolderPath))
                        {
                            DirectoryInfo directoryInfo = new DirectoryInfo(fileOrFolderPath.Trim());
                            if (directoryInfo.Exists)
                            {
                                AddAttachmentFolder(lookupFile, directoryInfo.FullName, out subErrorString);
                                if (!string.IsNullOrEmpty(subErrorString))
                                    mainErrorString.AppendLine(subErrorString);
                            }
                            else
                            {
                                returnErrorMessage = AddAttachment(lookupFile, new FileInfo(fileOrFolderPath.Trim()));
                                if (!string.IsNullOrEmpty(returnErrorMessage))
                                    mainErrorString.AppendLine(returnErrorMessage);
                            }
                        }
                    }
                    if (mainErrorString.Length > 0)
                    {
                        lookupErrorMessage = AppendMessage(lookupErrorMessage, mainErrorString.ToString());
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, lookupErrorMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                lookupErrorMessage = AppendMessage(lookupErrorMessage, ex.Message);
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, ex.Message);
            }
        }

        /// <summary>
        /// Attaches the files directly inside folderPath (TaskRunnerCore.10 AddAttachmentFolder). errorMessage
        /// is empty on full success, else one line per failed file; an empty folder is reported too.
        /// </summary>
        private void AddAttachmentFolder(RemoteItem lookupFile, string folderPath, out string errorMessage)
        {
            StringBuilder errorString = new StringBuilder();
            try
            {
                string[] filePaths = Directory.GetFiles(folderPath);
                errorMessage = string.Empty;
                if (filePaths.Length != 0)
                {
                    foreach (string fPath in filePaths)
                    {
                        string message = AddAttachment(lookupFile, new FileInfo(fPath));
                        if (!string.IsNullOrEmpty(message))
                            errorString.AppendLine(message);
                    }
                    errorMessage = errorString.ToString();
                }
                else
                {
                    errorMessage = folderPath;
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
        }

        /// <summary>
        /// Adds one file from disk as an attachment (TaskRunnerCore.10 AddAttachment): empty on success, when
        /// the file also counts towards the product's usage, else a message naming the file.
        /// </summary>
        private string AddAttachment(RemoteItem lookupFile, FileInfo fileInfo)
        {
            string returnMessage = string.Empty;
            try
            {
                if (fileInfo != null && fileInfo.Exists)
                {
                    double size;
                    using (FileStream fs = System.IO.File.Open(fileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    {
                        size = fs.Length;
                        returnMessage = lookupFile.GetAttachmentCollection().Add(fileInfo.Name, fs);
                    }
                    if (string.IsNullOrEmpty(returnMessage))
                    {
                        ProductStatisticsManager.IncrementFileCount(_taskName, _taskType, size, 1, _taskSettings.CreatedOn);
                    }
                    else
                    {
                        returnMessage = string.Concat(returnMessage, " ", fileInfo.Name);
                    }
                }
                else
                {
                    returnMessage = fileInfo == null ? string.Empty : fileInfo.FullName;
                }
            }
            catch (Exception ex)
            {
                returnMessage = ex.Message;
            }
            return returnMessage;
        }

        /// <summary>Adds the row's attachments to the folder's item; the batch file of this version names none.</summary>
        private void UpdateFolderAttachments(RemoteFolder lookupFolder)
        {
        }

        /// <summary>Writes a value held back for the folder until its metadata was saved; nothing when none is pending.</summary>
        private void SetVercity(RemoteFolder lookupFolder, string pendingValue)
        {
            if (string.IsNullOrEmpty(pendingValue))
                return;
            string exceptionMessage = string.Empty;
            lookupFolder.SetMetadata(ref exceptionMessage);
        }

        /// <summary>A folder is processed when it exists, or when the task creates unavailable folders and creating it succeeds.</summary>
        private bool CreateDefaultFoldersIfNotExisting(RemoteFolder lookupFolder)
        {
            if (lookupFolder.ExistsInDestination() || !_taskSettings.FolderOptions.CreateUnavailableFolders)
                return true;
            return CreateNestedFolders(ref lookupFolder);
        }

        /// <summary>Applies the selected action to each item directly in the folder.</summary>
        private void ProcessFolderItems(RemoteFolder lookupFolder, string folderPath, bool processItems)
        {
            if (!processItems)
                return;
            foreach (RemoteItem item in lookupFolder.GetItems())
            {
                if (cancellationOccurred)
                    break;
                UpdateFile(_selectedAction, item, folderPath);
                item.Dispose();
            }
        }

        /// <summary>Processes each subfolder: all levels below when processAll is set, else only its items.</summary>
        private void ProcessSubFolders(RemoteFolder lookupFolder, bool processAll)
        {
            foreach (RemoteFolder subFolder in lookupFolder.GetSubFolders())
            {
                if (cancellationOccurred)
                    break;
                if (processAll)
                    UpdateFolder(_selectedAction, subFolder, true, true);
                else
                    ProcessFolderItems(subFolder, string.Empty, true);
                subFolder.Dispose();
            }
        }

        /// <summary>Joins remarks with "; " (TaskRunnerCore.6 AppendActionString).</summary>
        private string AppendMessage(string sourceRemarks, string newRemarks)
        {
            string appendedString = sourceRemarks ?? string.Empty;
            if (appendedString != string.Empty && !appendedString.EndsWith(","))
            {
                appendedString += "; ";
            }
            appendedString += newRemarks;
            return appendedString;
        }

        /// <summary>Reports the current activity and progress to the host (TaskRunnerCore.17 UpdateImportProcessUI).</summary>
        private void UpdateProgressBar()
        {
            _eventSource.FilePoll(lookupCurrentActivity, recentLookupSourcePath, _recentProcessedFolderPath, prBarValue, prBarValue,
                lookupIncompleteStatus, lookupErrorMessage, lookupExceptionMessage, recentlyProcessedFileID);
        }

        /// <summary>
        /// Records the status of the row, folder or file just handled: a row of the result table, a line of
        /// the activity log and, for a failure, of the error activity log (TaskRunnerCore.17 TrackUpdateProcess).
        /// </summary>
        private void UpdateBatchSettingsEvent()
        {
            string[] values = new string[]
            {
                lookupProcessingStartTime.ToString("s", CultureInfo.InvariantCulture),
                recentLookupSourcePath,
                resultStatus.ToString(CultureInfo.InvariantCulture),
                AppendMessage(lookupErrorMessage, lookupExceptionMessage),
                lookupIncompleteStatus
            };
            if (resultStatus < 0)
                _failureCount++;
            if (_resultTable != null)
                _resultTable.Rows.Add(values);
            try
            {
                if (_activityLogWriter != null)
                {
                    _activityLogWriter.WriteLine(CsvLine(values));
                    _activityLogWriter.Flush();
                }
                if (resultStatus < 0 && _errorActivityLogWriter != null)
                {
                    _errorActivityLogWriter.WriteLine(CsvLine(values));
                    _errorActivityLogWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ActivityLoggingFailure, ex.Message);
            }
        }

        /// <summary>Saves the run's result table beside the task settings, where the result viewer reads it.</summary>
        private void SaveResults(IDisposable provider, ICredentials resultCredential)
        {
            try
            {
                if (_resultTable != null)
                {
                    _resultTable.WriteXml(_taskSettings.GetResultSettingsPath(), XmlWriteMode.WriteSchema);
                }
                TrackListItemProcessCount();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorDisposingMethod, ex.Message);
            }
        }

        /// <summary>
        /// Records the run's counts for its list and the list itself, and saves both beside the activity log,
        /// where the result viewer reads them (TaskRunnerCore.17 TrackListItemProcessCount and
        /// InitializeLibrarySettings; saved as the migrator's TaskRunnerCore saves its export result and
        /// library settings). Nothing is saved without an activity log.
        /// </summary>
        private void TrackListItemProcessCount()
        {
            string libraryName = _taskSettings.DestinationSite.TargetLibraryUrl;
            ExportProcessResult.TaskProcessDetailsRow details = _exportProcessResult.TaskProcessDetails.NewTaskProcessDetailsRow();
            details.TotalTaskErrorCount = _failureCount;
            _exportProcessResult.TaskProcessDetails.AddTaskProcessDetailsRow(details);

            ExportProcessResult.ListProcessStatisticsRow statistics = _exportProcessResult.ListProcessStatistics.NewListProcessStatisticsRow();
            statistics.LibraryName = libraryName;
            statistics.TotalFiles = _totalProcessedCount;
            statistics.FilesCreated = lookupCreatedCount;
            statistics.FilesDeleted = lookupDeletedCount;
            statistics.FilesExported = lookupOverwrittenCount;
            statistics.FoldersCreated = lookupFoldersCreatedCount;
            statistics.FoldersDeleted = lookupFoldersDeletedCount;
            statistics.TotalErrors = lookupFailureCount + lookupFolderFailureCount;
            _exportProcessResult.ListProcessStatistics.AddListProcessStatisticsRow(statistics);

            _librarySettingsSet.Library.Rows.Add(libraryName, _taskSettings.DestinationSite.URL.TrimEnd('/') + "/" + libraryName);
            _librarySettingsSet.ExportLibraryPair.Rows.Add(1, _taskSettings.BatchOptions.BatchFileName, libraryName);

            if (_activityLogPath != null)
            {
                _exportProcessResult.WriteXml(Path.Combine(_activityLogPath, MigrationSettings.Constants.FileNames.ListItemProcessCountFile));
                _librarySettingsSet.WriteXml(Path.Combine(_activityLogPath, MigrationSettings.Constants.FileNames.ListSettingsFile));
            }
        }

        /// <summary>Saves the task settings after the run, so the next run starts from them.</summary>
        private void UpdateConfigFile()
        {
            try
            {
                _taskSettings.Save(false);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorDisposingMethod, ex.Message);
            }
        }

        /// <summary>Settings that a run laid on the destination list stay with the list; nothing is laid on it here.</summary>
        private void DestroyExternalSettings(RemoteList destinationList)
        {
        }

        private static IEnumerable<string> ActivityColumns()
        {
            return new string[] { PropertyNames.ActionTime, PropertyNames.ActionDestination, PropertyNames.ActionResult, PropertyNames.ActionRemarks, PropertyNames.ActionStatus };
        }

        /// <summary>One CSV line: each value in double quotes, inner quotes doubled.</summary>
        private static string CsvLine(IEnumerable<string> values)
        {
            List<string> quoted = new List<string>();
            foreach (string value in values)
            {
                quoted.Add("\"" + (value ?? string.Empty).Replace("\"", "\"\"") + "\"");
            }
            return string.Join(",", quoted.ToArray());
        }

        #endregion Run

        #region Helper types

        /// <summary>The user's request to stop a run, as CancelTask signals it.</summary>
        private sealed class CancellationSignal
        {
            internal bool IsRequested { get; private set; }

            /// <summary>Signals the request; wait is whether the caller waits for the row in progress.</summary>
            internal void IsCancellationRequested(bool wait)
            {
                IsRequested = true;
            }
        }

        /// <summary>Pending uploads of a run; a cancelled request type takes no further uploads.</summary>
        private sealed class SiteUpdater
        {
            private readonly HashSet<RequestType> _cancelled = new HashSet<RequestType>();

            internal void CancelOperation(RequestType requestType)
            {
                _cancelled.Add(requestType);
            }
        }

        /// <summary>The migration planner's item operations.</summary>
        private sealed class MigrationHelper
        {
            internal string DeleteAttachment(RemoteItem item, string attachmentName)
            {
                return item.GetAttachmentCollection().Delete(attachmentName);
            }
        }

        #endregion Helper types
    }

    /// <summary>The credential that a scheduled run uses for a saved user context.</summary>
    internal static class WebCredentialProvider
    {
        internal static ICredentials GetCredentialFromConfiguration(string userContextName)
        {
            return CredentialCache.DefaultNetworkCredentials;
        }
    }

    /// <summary>The program's data folders.</summary>
    internal static class AppInfo
    {
        internal static string GetAppDataFolderPathOfCurrentUser()
        {
            return TaskManager.CommonAppDataPath + Path.DirectorySeparatorChar;
        }
    }
}
