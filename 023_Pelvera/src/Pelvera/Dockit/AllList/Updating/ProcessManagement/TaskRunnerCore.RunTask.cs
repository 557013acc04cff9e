/*
 * Runs one configured update task end to end and supplies the helpers that run relies on. RunTask
 * prepares a working folder, copies the task settings and any mapping template into it, hands off
 * to the folder/import or list update routine, and turns the resulting _updateResult into a
 * RunTaskResult. The helpers share instance state: GetList connects to a list and replaces
 * _x64updater, CacheList builds _listCache from _destinationList and _metadataColumns, and the
 * metadata readers fill _metadataColumns and the metadata tables. Evaluate expands function calls
 * inside formula text, and CancelTask raises the cancellation flag.
 */
using System;
using System.Collections.Generic;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using System.IO;
using Pelvera.Windows.Application.UI;
using System.Web.Services.Protocols;
using Pelvera.Dockit.AllList.Updating.Model;
using System.Xml.Serialization;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Usage;
using Pelvera.DMS.Controls;
using System.Text.RegularExpressions;
using System.Data;
using System.Linq;
using RunTaskResult = Pelvera.DocKIT.AllList.RunTaskResult;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {

        #region Run Task
        /// <summary>
        /// Returns CouldntContinue unless the update routine finishes and reports a mapped outcome.
        /// Any exception during preparation or update is logged and swallowed, so the caller only
        /// sees the enum value. Status updates go out before any file work starts.
        /// </summary>
        public RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            // Default result; it is also returned for any UpdateResult value not mapped below and
            // whenever an exception is caught.
            RunTaskResult runTaskResult = RunTaskResult.CouldntContinue;
            try
            {

                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(TaskRunUpdateStatus.PreparingUpdate, string.Empty, string.Empty, 0, 0, string.Empty, string.Empty, string.Empty, string.Empty);
                if (!Directory.Exists(_taskRunUpdationPath))
                {
                    Directory.CreateDirectory(_taskRunUpdationPath);
                }
                // Settings are loaded from the _taskName and _taskType fields, not from the
                // taskName parameter.
                _taskSettings = TaskSettings.CreateInstance(_taskName, _taskType);

                // On scheduled runs with a saved credential, the stored destination credential is
                // also used for the source, so both sides connect as the same user.
                if (isScheduledRun && _taskSettings.DestinationSite.SaveCredential)
                {
                    _destinationCredentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.DestinationSite.UserContextName);
                    _sourceCredentials = _destinationCredentials;
                }
                TrackConnectionUserDetails();

                // The two-argument File.Copy throws if the target already exists; the outer catch
                // then turns that into CouldntContinue.
                File.Copy(_taskSettings.TaskSettingsFile, _taskRunUpdationPath + Constants.CurrentTaskSettings);
                // The CSV settings file is optional and is copied only when present.
                if (File.Exists(_taskSettings.TaskSettingsCSVFile))
                {
                    File.Copy(_taskSettings.TaskSettingsCSVFile, _taskRunUpdationPath + Constants.CurrentTaskSettingsCSV);
                }

                // Only the template mapping option with a named template copies a template folder
                // into the run folder; a missing template folder is skipped without error.
                if (_taskSettings.Lookup.MappingOption == MappingOptions.UseTemplate && !string.IsNullOrEmpty(_taskSettings.Lookup.TemplateName))
                {
                    string templateFolderName = Path.Combine(TaskManager.ConfigFolderPath + Constants.MappingFolderName, _taskSettings.Lookup.TemplateName);
                    if (Directory.Exists(templateFolderName))
                    {
                        string destinationFolderName = Path.Combine(_taskRunUpdationPath, _taskSettings.Lookup.TemplateName);
                        Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, _taskSettings.Lookup.TemplateName));
                        // Directory.GetFiles is not recursive, so only files directly inside the
                        // template folder are copied, with overwrite enabled.
                        string[] templateFiles = Directory.GetFiles(templateFolderName);
                        foreach (string filename in templateFiles)
                        {
                            FileInfo files = new FileInfo(filename);
                            File.Copy(files.FullName, destinationFolderName + Constants.Slash + files.Name, true);
                            files = null;

                        }
                    }

                }

                // Folder actions and document imports take the folder/file route; every other task
                // goes through the list update process. Either way the outcome is read from
                // _updateResult afterwards.
                if (IsFolderAction || IsDocumentImport) UpdateFolderFiles(); else UpdateProcess();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.TaskResult, _updateResult.ToString());
                #region Update results
                if (_updateResult == UpdateResult.Complete)
                {
                    runTaskResult = RunTaskResult.RunCompleted;
                }
                else if (_updateResult == UpdateResult.CouldntContinue || _updateResult == UpdateResult.CouldntAssignContext)
                {
                    runTaskResult = RunTaskResult.CouldntContinue;
                }
                else if (_updateResult == UpdateResult.InCompleteByEvalLimit)
                {
                    runTaskResult = RunTaskResult.IncompleteByEvalLimit;
                }
                else if (_updateResult == UpdateResult.InCompleteByCancellation)
                {
                    runTaskResult = RunTaskResult.IncompleteByCancellation;
                }

                // Progress is forced to 100% and the UI refreshed for every outcome that reaches
                // this point, including incomplete ones, but not after an exception.
                _percentageCompleted = 100;
                UpdateImportProcessUI();
                #endregion
            }
            catch (Exception runException)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.TaskResult, new object[2] { _taskName, runException.Message });
            }
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.TaskResult, runTaskResult.ToString());
            return runTaskResult;
        }

        /// <summary>
        /// Performs no checks and returns RunCompleted for any input, including null.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(TaskBase taskBase)
        {
            return RunTaskResult.RunCompleted;
        }
        #endregion

        #region Cancel Task
        /// <summary>
        /// Sets the cancellation flag, raises the cancel event and, when a destination request
        /// manager exists, sends it a RunTask_Preparation_CheckOut_TempDoc request with null
        /// arguments. Errors are logged, and the method returns false in every case.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                _isTaskCancelled = true;
                _eventSource.OnTaskRunnerCancel(false);
                if (_destinationRequestManager != null)
                {
                    _destinationRequestManager.RequestReceiver(RequestType.RunTask_Preparation_CheckOut_TempDoc, null, null);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationName, Constants.ApplicationVersion, ex.Message);
            }
            return false;
        }
        #endregion

        #region Get and Build Metadata
        /// <summary>
        /// Loads the external metadata sheet and picks the columns to import into _metadataColumns.
        /// Returns true only when the sheet validates. Returns false when it does not validate
        /// (leaving _doesMetadataFileExists untouched here) or when an exception occurs.
        /// </summary>
        private bool ReadExternalMetadataTable()
        {
            try
            {
                if (_taskSettings.Lookup.IsValidMetadataTable(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet))
                {
                    _doesMetadataFileExists = Constants.Yes;
                    _metadataTable = _taskSettings.Lookup.ContentTable; //Metadata Excel file
                    _metadataColumns = new List<DataColumn>();

                    // Default mapping, or a template named MappingFolderName with ImportAll, takes
                    // every sheet column as it is.
                    if (_taskSettings.Lookup.MappingOption == MappingOptions.DefaultMapping || (_taskSettings.Lookup.MappingOption == MappingOptions.UseTemplate && _taskSettings.Lookup.TemplateName == Constants.MappingFolderName && _taskSettings.Lookup.MetadataOption == MetadataOptions.ImportAll))
                    {
                        foreach (DataColumn metadataColumn in _metadataTable.Columns)
                        {
                            _metadataColumns.Add(metadataColumn);
                        }
                    }
                    else
                    {
                        List<string> fieldSoucesToClears = new List<string>();

                        List<string> destinationsToCheck = new List<string>();

                        // A MetadataOption not handled below leaves _metadataColumns empty while
                        // still returning true.
                        switch (_taskSettings.Lookup.MetadataOption)
                        {
                            // Function-type mappings add a new empty column named after their
                            // destination. Sheet columns are kept unless they are some mapping's
                            // destination or a function mapping's source. Example: mappings
                            // A→Title (column) and F→Status (function) with sheet columns A,
                            // Title, F, Other give Status, A, Other. Name checks are
                            // case-sensitive; the type check ignores case.
                            case MetadataOptions.ImportAll:
                                foreach (MappingColumns sourceList in _mappingSettings.ColumnMapping.Columns)
                                {
                                    destinationsToCheck.Add(sourceList.Destination);

                                    if (string.Equals(sourceList.type, Constants.Function, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _metadataColumns.Add(new DataColumn(sourceList.Destination));
                                        fieldSoucesToClears.Add(sourceList.Source);
                                    }
                                }

                                foreach (DataColumn metadataColumn in _metadataTable.Columns)
                                {
                                    if (!destinationsToCheck.Contains(metadataColumn.ColumnName) && !fieldSoucesToClears.Contains(metadataColumn.ColumnName))
                                    {
                                        _metadataColumns.Add(metadataColumn);
                                    }
                                }
                                break;

                            case MetadataOptions.ColumnMapping:
                                AddColumnMappingColumns();
                                break;

                            // ImportSelected keeps only the new columns for function-type
                            // mappings; no sheet column is added here.
                            case MetadataOptions.ImportSelected:
                                foreach (MappingColumns sourceList in _mappingSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(sourceList.type, Constants.Function, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _metadataColumns.Add(new DataColumn(sourceList.Destination));
                                    }
                                }
                                break;
                        }
                    }
                    return true;
                }
            }
            catch (Exception ex)
            {
                // The error count rises, and _doesMetadataFileExists records either the
                // missing-file constant or the trimmed exception text for later reporting.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.BuildingMetadata, ex.Message);
                _overallErrors++;
                if (!File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    _doesMetadataFileExists = Constants.RequiredMetadataExcelNotFound;
                }
                else
                {
                    _doesMetadataFileExists = ex.Message.Trim();
                }
            }
            return false;
        }

        /// <summary>
        /// Same column selection as ReadExternalMetadataTable, but the sheet is validated through
        /// the overload that also reports its row count.
        /// </summary>
        private bool ReadExternalMetadataTableAsPage(out long rowCount)
        {
            // rowCount stays 0 when validation throws before setting it.
            rowCount = 0;
            // Pagination is switched on before validation and stays on even when this method
            // returns false.
            _taskSettings.Paginate = true;
            try
            {
                if (_taskSettings.Lookup.IsValidMetadataTable(_taskSettings.Lookup.MetadataFile, _taskSettings.Lookup.MetadataSheet, out rowCount))
                {
                    _doesMetadataFileExists = Constants.Yes;
                    _metadataTable = _taskSettings.Lookup.ContentTable; //Metadata Excel file
                    _metadataColumns = new List<DataColumn>();

                    if (_taskSettings.Lookup.MappingOption == MappingOptions.DefaultMapping || (_taskSettings.Lookup.MappingOption == MappingOptions.UseTemplate && _taskSettings.Lookup.TemplateName == Constants.MappingFolderName && _taskSettings.Lookup.MetadataOption == MetadataOptions.ImportAll))
                    {
                        foreach (DataColumn metadataColumn in _metadataTable.Columns)
                        {
                            _metadataColumns.Add(metadataColumn);
                        }
                    }
                    else
                    {
                        List<string> fieldSoucesToClears = new List<string>();

                        List<string> destinationsToCheck = new List<string>();

                        switch (_taskSettings.Lookup.MetadataOption)
                        {
                            case MetadataOptions.ImportAll:
                                foreach (MappingColumns sourceList in _mappingSettings.ColumnMapping.Columns)
                                {
                                    destinationsToCheck.Add(sourceList.Destination);

                                    if (string.Equals(sourceList.type, Constants.Function, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _metadataColumns.Add(new DataColumn(sourceList.Destination));
                                        fieldSoucesToClears.Add(sourceList.Source);
                                    }
                                }

                                foreach (DataColumn metadataColumn in _metadataTable.Columns)
                                {
                                    if (!destinationsToCheck.Contains(metadataColumn.ColumnName) && !fieldSoucesToClears.Contains(metadataColumn.ColumnName))
                                    {
                                        _metadataColumns.Add(metadataColumn);
                                    }
                                }
                                break;

                            case MetadataOptions.ColumnMapping:
                                AddColumnMappingColumns();
                                break;

                            case MetadataOptions.ImportSelected:
                                foreach (MappingColumns sourceList in _mappingSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(sourceList.type, Constants.Function, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _metadataColumns.Add(new DataColumn(sourceList.Destination));
                                    }
                                }
                                break;
                        }
                    }
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.BuildingMetadata, ex.Message);
                _overallErrors++;
                if (!File.Exists(_taskSettings.Lookup.MetadataFile))
                {
                    _doesMetadataFileExists = Constants.RequiredMetadataExcelNotFound;
                }
                else
                {
                    _doesMetadataFileExists = ex.Message.Trim();
                }
            }
            return false;
        }

        /// <summary>
        /// Builds one-row folder and file metadata tables from the task's custom metadata entries.
        /// All their columns are appended to _metadataColumns, folder columns first.
        /// </summary>
        private bool ReadCustomMetadata()
        {
            try
            {
                _metadataColumns = new List<DataColumn>();
                _folderMetadataTable = new DataTable();
                _fileMetadataTable = new DataTable();
                DataColumn dc = null;
                DataRow dr = _folderMetadataTable.NewRow();
                // Each entry becomes a column and its value goes into the single pending row. A
                // repeated column name makes DataColumnCollection throw, which the catch turns
                // into a false return.
                foreach (FolderMetadata fm in _taskSettings.FolderMetadataColumns)
                {
                    dc = new DataColumn();
                    dc.ColumnName = fm.ColumnName;
                    _folderMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = fm.Value;
                }
                // The row is added only when entries exist, so an empty collection leaves a table
                // with no columns and no rows.
                if (_taskSettings.FolderMetadataColumns != null && _taskSettings.FolderMetadataColumns.Count > 0)
                {
                    _folderMetadataTable.Rows.Add(dr);
                }

                dr = _fileMetadataTable.NewRow();
                foreach (FileMetadata fm in _taskSettings.FileMetadataColumns)
                {
                    dc = new DataColumn();
                    dc.ColumnName = fm.ColumnName;
                    _fileMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = fm.Value;
                }
                if (_taskSettings.FileMetadataColumns != null && _taskSettings.FileMetadataColumns.Count > 0)
                {
                    _fileMetadataTable.Rows.Add(dr);
                }

                foreach (DataColumn folderColumn in _folderMetadataTable.Columns)
                {
                    _metadataColumns.Add(folderColumn);
                }

                foreach (DataColumn fileColumn in _fileMetadataTable.Columns)
                {
                    _metadataColumns.Add(fileColumn);
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.BuildingMetadata, ex.Message);
                _overallErrors++;
            }
            return false;
        }

        #endregion

        #region Connect To List
        /// <summary>
        /// True only after GetList has created the remote updater and that updater reports it can
        /// update system metadata.
        /// </summary>
        private bool IsRomWSAccessible { get { return _x64updater != null && _x64updater.CanUpdateSystemMetadata; } }

        /// <summary>
        /// Always false.
        /// </summary>
        private bool canWebServiceUsed
        {
            get
            {
                return false;
            }
        }


        /// <summary>
        /// Removes every character in the set " &amp; * : &lt; &gt; ? / | \ one at a time until
        /// none remain. Example: "a:b/c" becomes "abc". A null input makes IndexOfAny throw; the
        /// catch logs it and returns the input unchanged.
        /// </summary>
        private string InvalidatefolderName(string InvalidFoldername)
        {
            string returnString = string.Empty;
            try
            {
                char[] invalidCharArray = new char[] { '"', '&', '*', ':', '<', '>', '?', '/', '|', Convert.ToChar(@"\") };
                while (InvalidFoldername.IndexOfAny(invalidCharArray) != -1)
                {
                    int invalidCharindex = -1;
                    invalidCharindex = InvalidFoldername.IndexOfAny(invalidCharArray);
                    if (invalidCharindex != -1)
                    {
                        InvalidFoldername = InvalidFoldername.Remove(invalidCharindex, 1);
                    }
                }
                returnString = InvalidFoldername;
            }
            catch (Exception invalidCharException)
            {
                returnString = InvalidFoldername;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.ConnectionStatus, invalidCharException.Message);

            }
            return returnString;
        }
        /// <summary>
        /// Connects to the list at url and returns it configured with the task's formats and
        /// limits. Returns null on any failure, with connectErrorMessage set for exception cases.
        /// The web object is always disposed in the finally block, even on success, so only the
        /// returned list outlives this call.
        /// </summary>
        private SharePointList GetList(string url, RequestManager requestManager, ref string connectErrorMessage)
        {
            SharePointWeb sharePointWeb = null;
            SharePointList returnValue = null;
            string webUrl = "";

            try
            {
                sharePointWeb = requestManager.GetListData(url, ref webUrl, null);

                #region remote logging code which is the use of AL can be used

                if (sharePointWeb != null)
                {
                    // The log folder is named after the last URL segment of the web. Example:
                    // ".../sites/team" gives "team", with folder-invalid characters removed.
                    string templogFolderName = sharePointWeb.WebProperties.WebUrl.Substring(sharePointWeb.WebProperties.WebUrl.LastIndexOf(@"/") + 1).Trim();
                    templogFolderName = InvalidatefolderName(templogFolderName);
                    string fullLogFolderPath = Path.Combine(this._taskRunUpdationPath, templogFolderName);
                    if (!Directory.Exists(fullLogFolderPath))
                    {
                        Directory.CreateDirectory(fullLogFolderPath);
                    }

                    sharePointWeb.RequestManager.SetLogFolder(fullLogFolderPath);
                    sharePointWeb.DownloadLocalProxy();
                }

                #endregion
                sharePointWeb.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                returnValue = sharePointWeb.GetList(url);

                if (returnValue != null)
                {
                    try
                    {
                        returnValue.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                        returnValue.SetDateFormat(_taskSettings.Lookup.DateFormat);
                        returnValue.SetTimeFormat(_taskSettings.Lookup.TimeFormat);
                        // Taxonomy fetch count and the distinguished-name flag come from
                        // TaskManager settings. If reading them throws, the fallbacks are 100 and
                        // true.
                        TaskManager taskManager = new TaskManager();
                        returnValue.SetDefaultTaxonomyFetchCount(taskManager.MaxTaxonomyRetrieveCount);
                        this.UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = taskManager.UseDistinuguisedNameForSecurityDistributionGroupInSP2010;
                    }
                    catch (Exception taskSettingsException)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.ConnectionStatus, new object[4] { Constants.ExceptionTaskSettingCollect, url, sharePointWeb.WebTitle, taskSettingsException.Message });
                        returnValue.SetDefaultTaxonomyFetchCount(100);
                        this.UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = true;
                    }

                    #region map ROM Server, populate API flag
                    try
                    {
                        // Any previous remote updater is disposed before a new one is built for
                        // this web. A construction failure leaves it null, which makes
                        // IsRomWSAccessible false without stopping the task.
                        if (_x64updater != null)
                        {
                            _x64updater.Dispose();
                            _x64updater = null;
                        }
                        _x64updater = new SPMetadataRemoteUpdater(sharePointWeb.WebProperties.WebUrl, string.Empty, requestManager, sharePointWeb.SPServiceVersion);
                    }
                    catch (Exception x64Conversion)
                    {
                        _x64updater = null;

                        // ROM unhook error should not block task
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Information, Constants.ConnectionStatus, new object[3] { url, sharePointWeb.WebTitle, x64Conversion.Message });
                    }
                    finally
                    {
                        // Runs in finally, so global audiences load whether or not the remote
                        // updater was created.
                        LoadGlobalAudience();
                    }
                    #endregion

                }

                // Drops the cached details of the previous list so CacheList rebuilds them for the
                // newly connected one.
                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }

                return returnValue;
            }
            catch (SoapException soapEx)
            {
                // For file protocol URLs, the SOAP detail text is used as a format string and the
                // URL is inserted into it; a text that is no valid format string is kept as it is.
                connectErrorMessage = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                if (url.StartsWith(Constants.FileProtocol, StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        connectErrorMessage = string.Format(connectErrorMessage, url);
                    }
                    catch (FormatException)
                    {
                    }
                }

                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Exception, Constants.ConnectionStatus, new object[3] { url, connectErrorMessage, soapEx.Message });

            }
            catch (Exception unwantedException)
            {
                // Non-SOAP failures report the plain exception message to the caller.
                connectErrorMessage = unwantedException.Message;

                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Exception, Constants.ConnectionStatus, new object[2] { url, unwantedException.Message });

            }
            finally
            {
                if (sharePointWeb != null)
                {
                    sharePointWeb.Dispose();
                    sharePointWeb = null;
                }
            }

            return null;
        }


        #endregion

        #region CacheList
        /// <summary>
        /// Does nothing when no destination list is connected. Otherwise it replaces _listCache
        /// with a cache built from the current metadata columns plus the static and no-operation
        /// function destinations, then pre-caches field data locally.
        /// </summary>
        private void CacheList()
        {
            if (_destinationList != null)
            {
                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }
                _SpecificValueColumns = new List<string>();
                _FunctionValueColumns = new List<string>();
                if (_mappingSettings != null)
                {
                    foreach (MappingColumns mappingRow in _mappingSettings.ColumnMapping.Columns)
                    {

                        // The switch compares the type text exactly, so differently cased types
                        // match neither case and are ignored.
                        switch (mappingRow.type)
                        {
                            case Constants.Static:
                                string destWithoutSpaces = mappingRow.Destination;
                                // Destinations ending in SValue are skipped. The rest are stored
                                // trimmed and without duplicates.
                                if (!destWithoutSpaces.Trim().EndsWith(Constants.SValue))
                                {
                                    DataColumn destColumn = new DataColumn(destWithoutSpaces.Trim());
                                    if (!_SpecificValueColumns.Contains(destWithoutSpaces.Trim()))
                                    {
                                        _SpecificValueColumns.Add(destWithoutSpaces.Trim());
                                    }

                                }
                                break;
                            case Constants.FunctionNoOperation:
                                string destColumnName = mappingRow.Destination;

                                if (!destColumnName.Trim().EndsWith(Constants.SValue))
                                {
                                    DataColumn destFuncColumn = new DataColumn(destColumnName.Trim());
                                    if (!_FunctionValueColumns.Contains(destColumnName.Trim()))
                                    {
                                        _FunctionValueColumns.Add(destColumnName.Trim());
                                    }

                                }
                                break;
                        }
                    }
                }
                _listCache = new ListDetailsCache(_destinationList, _taskSettings, _metadataColumns, _SpecificValueColumns, _FunctionValueColumns, _verifySystemDateUpdate, _verifySystemUserUpdate);
                PerformLocalCaching();
            }
        }

        #endregion

        #region PerformLocalCaching
        /// <summary>
        /// Work may go on only while the evaluation limit allows imports, updates can continue, and
        /// the task is not cancelled.
        /// </summary>
        private bool CanProceed { get { return (EvalRestrictor.CanAllowFileImport && CanContinueUpdate && !IsTaskCancelled); } }
        /// <summary>
        /// Converts bytes to whole KB. Zero or negative gives 0, anything up to 1024 gives 1, and
        /// larger sizes are divided by 1024 and rounded to even. Example: 2048 gives 2, 1536 gives
        /// 2, 2560 gives 2.
        /// </summary>
        private double GetSizeFromBytesToKB(double sizeInBytes)
        {
            if (sizeInBytes <= 0)
                return 0;
            else if (sizeInBytes > 1024)
                return Math.Round(sizeInBytes / 1024);
            else
                return 1;
        }
        /// <summary>
        /// Writes cached data for each field the list cache marks for local caching into the run
        /// folder, updating the UI before each field. A failing field is logged and skipped so the
        /// others still get cached. A reference field with data is then added to the cache.
        /// </summary>
        private void PerformLocalCaching()
        {
            try
            {

                if (_listCache != null)
                {
                    foreach (SharePointField field in _listCache.LocalCachingFields)
                    {
                        try
                        {
                            _actionName = Constants.CreateTempFile;
                            _actionSource = field.GetName();
                            _actionDestination = _taskRunUpdationPath;
                            UpdateImportProcessUI();

                            field.LocalCacheAllData(_taskRunUpdationPath);


                        }
                        catch (Exception fieldCacheException)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Exception, Constants.CachingList, new object[3] { field.DisplayName, _destinationList.GetName(), fieldCacheException.Message });

                        }
                    }
                    if (_referenceField != null && _referenceField.HasData())
                    {
                        _listCache.AddReferenceFieldIntoCache(_referenceField);
                    }
                }
            }
            catch (Exception cachingException)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Exception, Constants.CachingList, cachingException.Message);
            }

        }
        #endregion

        #region AppendActionString
        /// <summary>
        /// Joins remarks with SemiColonSpace unless the existing text is empty or already ends with
        /// Comma. Example: "a" and "b" give "a" plus SemiColonSpace plus "b"; "" and "b" give "b".
        /// </summary>
        private string AppendActionString(string sourceRemarks, string newRemarks)
        {
            string appendedString = sourceRemarks;
            if (appendedString != string.Empty && !appendedString.EndsWith(Constants.Comma))
            {
                appendedString += Constants.SemiColonSpace;
            }
            appendedString += newRemarks;
            return appendedString;
        }
        #endregion

        #region Parse Formula
        /// <summary>
        /// Evaluate adds the expression, error and remark columns to this table the first time it
        /// finds the table without columns.
        /// </summary>
        public DataTable ErrorList
        {
            get { return _errorList; }
            set { _errorList = value; }
        }
        /// <summary>
        /// Repeatedly matches regexFunction against the tokenized text, replaces every occurrence
        /// of each match with SolveFormula's result, and stops when nothing matches. Returns an
        /// empty string when isFormulaError is true or an exception occurs; in the exception case
        /// errorMessage holds the exception message.
        /// </summary>
        public string Evaluate(string expression, DataRow metadata, out string errorMessage)
        {
            try
            {
                string temp = string.Empty;
                // Tokens are joined back into a single string before matching, so the regex sees
                // their combined text.
                foreach (TextToken token in TextTokenizer.Tokenize(expression))
                {
                    temp += token.Text;
                }


                Match match = regexFunction.Match(temp);


                if (_errorList.Columns.Count == 0)
                {

                    ErrorList.Columns.Add(Constants.FormulaExpression);

                    ErrorList.Columns.Add(Constants.FormulaError);
                    ErrorList.Columns.Add(Constants.ActionRemark);



                }
                while (match.Success)
                {

                    // The regex's first and second capture groups are passed to SolveFormula
                    // together with the row's metadata.
                    string functionResult = SolveFormula(match.Groups[1].Value, match.Groups[2].Value, metadata);

                    // Bracket constants in a result are swapped for dummy markers before it goes
                    // back into the text, so later passes of the regex scan the markers instead.
                    // They are restored after the loop.
                    if (functionResult.Contains(Convert.ToString('(')))
                    {
                        functionResult = functionResult.Replace(Constants.DeepOpenBracket, Constants.DummyOpenBracket);

                    }
                    if (functionResult.Contains(Convert.ToString(')')))
                    {
                        functionResult = functionResult.Replace(Constants.DeepCloseBracket, Constants.DummyCloseBracket);

                    }

                    // String.Replace substitutes every identical occurrence of the matched call at
                    // once, not just the one found.
                    temp = temp.Replace(match.Value, functionResult);
                    functionResult = string.Empty;
                    match = regexFunction.Match(temp);

                }

                errorMessage = string.Empty;
                if (object.Equals(isFormulaError, true))
                {
                    result = string.Empty;
                }
                else
                {
                    result = temp;
                }
                if (result.Contains(Constants.DummyOpenBracket))
                {
                    result = result.Replace(Constants.DummyOpenBracket, Constants.DeepOpenBracket);

                }
                if (result.Contains(Constants.DummyCloseBracket))
                {
                    result = result.Replace(Constants.DummyCloseBracket, Constants.DeepCloseBracket);

                }
            }
            catch (Exception exp)
            {
                result = string.Empty;
                errorMessage = exp.Message;
            }

            return result;

        }
        #endregion

    }
}
