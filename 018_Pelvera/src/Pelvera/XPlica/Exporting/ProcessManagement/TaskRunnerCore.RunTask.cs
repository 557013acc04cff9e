/*
 * Runs one export task: RunTask loads the task's settings, copies them and any named mapping
 * templates into the per-run folder at _taskRunUpdationPath, runs the inventory and export passes,
 * and maps the final ExportResult to a RunTaskResult. Export checks or creates the destination
 * folder, resolves the source object, and passes it to ExportFolder, ExportFile or ExportListItem
 * depending on its remote type. EndExportProcess saves settings, disposes the list connections and
 * adjusts _exportResult using the error counters. The partial class shares fields such as
 * _exportResult, _taskSettings and _newName across these methods. _newName is used once and then
 * cleared by each name helper.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.RetryFramework;
using Pelvera.SharePoint.Remoting.Security;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting.CacheManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Properties;
using Pelvera.DMS;
using System.Xml;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Microsoft.SharePoint.Client;
using File = System.IO.File;
using Folder = Pelvera.SharePoint.Remoting.SPFolder;
using Pelvera.XPlica.Exporting.Workflows;
using Pelvera.XPlica.Exporting.ContentManagement.SyncFileManagement;
using Pelvera.XPlica.Exporting.MappingResolverAssets;
using System.Windows.Forms;
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    // The import allowance of the foundation (017), not the export allowance of Pelvera.XPlica (035) that the enclosing namespace finds first.
    using EvalRestrictor = Pelvera.Windows.Application.Usage.EvalRestrictor;
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Public Methods

        /// <summary>
        /// Returns false only when a destination folder is missing and cannot be created. It
        /// returns true in every other case, including when the source path is not found; that
        /// outcome is recorded through _actionResult and TrackImportProcess instead.
        /// </summary>
        internal bool Export(
            object remObject,
            RemoteObjectType remoteType, bool doesListCreatedbyXPlica)
        {
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
             MethodBase.GetCurrentMethod().Name, new StackTrace());

            // Reset for every call, so workflow associations collected by an earlier export call
            // are dropped.
            _eventSource.OnTaskRunnerMarquee(false);

            // Dictionary instance to hold associated workflow identifier at site collection level.
            _workflowInstances = new Dictionary<SPListItem, List<AssociationRuleItem>>();

            // Dictionary instance to hold associated workflow identifier at site collection level meant for SP 2013.
            _workflowInstances2013 = new Dictionary<SPListItem, List<string>>();

            // Only list and file tasks and their reimport variants are handled. Any other task
            // type just writes the two log entries and returns true.
            if (_taskType == STR_ListTask_Label ||
                    _taskType == STR_FileTask_Label ||
                    _taskType == STR_ListTaskReimport_Label ||
                    _taskType == STR_FileTaskReimport_Label)
            {
                _actionName = Resources.STR_ACTIONNAME_CHECKING_DESTINATION_FOLDER;
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                
                // _siteRelativeDestiantionPath is set here and again after the optional sub-folder
                // step, so later code sees the folder that was finally chosen.
                Folder destinationFolder = _destinationList.Retrieve(_destinationPath);

                _siteRelativeDestiantionPath = destinationFolder.RelativeUrl;

                if (!destinationFolder.IsAvailable)
                {
                    // A missing folder is created only when the task allows it. Without that
                    // setting, or when creation fails, the run is marked failed in the same way:
                    // result -2, status index -3, one more folder error, tracked, and the folder
                    // disposed before returning.
                    if (this._taskSettings.FolderOptions.CreateUnavailableFolders == true)
                    {
                        if (!this.CreateUnavailableFolders(ref destinationFolder))
                        {
                            
                            _actionResult = -2;
                            _actionStatusIndex = -3;
                            _actionRemarks = Resources.STR_ACTION_REMARKS_DESTINATION_FOLDER_DOESNOT_EXIST_COULDNT_CREATE;
                            _actionStatus = Resources.STR_ACTION_STATUS_FILE_IMPORT_STARTED_FAILED;
                            _entryFolderErrors++;
                            this.TrackImportProcess();
                            destinationFolder.Dispose();
                            destinationFolder = null;
                            return false;
                        }
                    }
                    else
                    {
                        _actionStatusIndex = -3;
                        _actionResult = -2;
                        _actionRemarks = Resources.STR_ACTION_REMARKS_DESTINATION_FOLDER_DOESNOT_EXIST_COULDNT_CREATE;
                        _actionStatus = Resources.STR_ACTION_STATUS_FILE_IMPORT_STARTED_FAILED;
                        _entryFolderErrors++;
                        this.TrackImportProcess();
                        destinationFolder.Dispose();
                        destinationFolder = null;
                        return false;
                    }
                }

                // A file task with a new folder name exports into a sub-folder under the checked
                // destination. The first folder is disposed and the combined path is retrieved in
                // its place.
                if (_taskType == STR_FileTask_Label && !String.IsNullOrEmpty(_newFolder))
                {
                    String appendedDestinationPath = _newFolder;
                    String actualDestinationPath = destinationFolder.Url;
                    if (null != destinationFolder)
                    {
                        destinationFolder.Dispose();
                        destinationFolder = null;
                    }
                    // Trims one leading and one trailing slash so the join adds exactly one
                    // separator. For example, "/Reports/Q1/" becomes "Reports/Q1" and the path
                    // becomes "{Url}/Reports/Q1". Doubled slashes at either end would lose only
                    // one.
                    if (appendedDestinationPath.StartsWith("/"))
                    {
                        appendedDestinationPath = appendedDestinationPath.Substring(1);
                    }

                    if (appendedDestinationPath.EndsWith("/"))
                    {
                        appendedDestinationPath = appendedDestinationPath.Substring(0, appendedDestinationPath.Length - 1);
                    }
                    actualDestinationPath = actualDestinationPath + "/" + appendedDestinationPath;
                    destinationFolder = _destinationList.Retrieve(actualDestinationPath);

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
                                  MethodBase.GetCurrentMethod().Name, actualDestinationPath);

                    // The sub-folder is always created when missing, whatever
                    // CreateUnavailableFolders says.
                    if (!destinationFolder.IsAvailable)
                    {
                        if (this.CreateUnavailableFolders(ref destinationFolder) == false)
                        {
                            _actionStatusIndex = -3;
                            _actionResult = -2;
                            _actionRemarks = Resources.STR_ACTION_REMARKS_DESTINATION_FOLDER_DOESNOT_EXIST_COULDNT_CREATE;
                            _actionStatus = Resources.STR_ACTION_STATUS_FILE_IMPORT_STARTED_FAILED;
                            _entryFolderErrors++;
                            this.TrackImportProcess();
                            destinationFolder.Dispose();
                            destinationFolder = null;
                            return false;
                        }
                    }
                }

                _siteRelativeDestiantionPath = destinationFolder.RelativeUrl;


                _actionName = Resources.STR_ACTION_PHASE_FILE_IMPORT;
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                Object sourceFolder;
                RemoteObjectType objectType = remoteType;
                // When the caller passes no source object, the source path is enumerated and
                // objectType is updated by ref. A passed object is trusted to match remoteType.
                if (remObject == null)
                {
                    sourceFolder = _sourceList.InitiateDocumentLibEnumeration().EnumerateSourceFolder(_sourcePath, ref objectType);
                }
                else
                {
                    sourceFolder = remObject;
                }
                _eventSource.OnTaskRunnerMarquee(false);

                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
                                    MethodBase.GetCurrentMethod().Name, objectType.ToString());

                // A single file is exported through ExportFolder: its parent folder is passed with
                // isFile set to true.
                if (objectType == RemoteObjectType.SPFolder || objectType == RemoteObjectType.SPFile)
                {
                    ProcessIndexMax = 1;
                    ProcessIndex = 0;
                    RemoteFolderInfo sourceFolderInfo = null;
                    Boolean isFile = false;

                    if (typeof(RemoteFolderInfo).Equals(sourceFolder.GetType()))
                    {
                        sourceFolderInfo = sourceFolder as RemoteFolderInfo;
                    }
                    else if (typeof(RemoteFileInfo).Equals(sourceFolder.GetType()))
                    {
                        sourceFolderInfo = (sourceFolder as RemoteFileInfo).Parent;
                        isFile = true;
                    }

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
                                   MethodBase.GetCurrentMethod().Name, sourceFolderInfo.Url);
                    // Site-level migration always passes false for the create-root-folder flag;
                    // otherwise the task's FolderOptions value is used.
                    if (_isSiteLevelMigration)
                    {
                        // The relative source path is the text after the reflected source URL and
                        // its separator. For example, with ReflectedSourceUrl "/sites/a/Docs" (13
                        // characters) and _sourcePath "/sites/a/Docs/Sub", Substring(14) gives
                        // "Sub". _sourcePath must be longer than the reflected URL, or Substring
                        // throws.
                        ExportFolder(sourceFolderInfo, _sourcePath.Substring(_sourceList.InitiateDocumentLibEnumeration().ReflectedSourceUrl.Length + 1), destinationFolder,
                            false, isFile, 1.0, doesListCreatedbyXPlica);
                    }
                    else
                    {
                        ExportFolder(sourceFolderInfo, _sourcePath.Substring(_sourceList.InitiateDocumentLibEnumeration().ReflectedSourceUrl.Length + 1), destinationFolder,
                            this._taskSettings.FolderOptions.CreateRootFolder, isFile, 1.0, doesListCreatedbyXPlica);
                    }

                    // Checks run in a fixed order: a stop from CanContinueExport wins over
                    // cancellation, cancellation wins over the evaluation limit, and only then is
                    // the result Complete. A cancellation before anything started keeps
                    // TaskNotStarted.
                    if (!CanContinueExport)
                    {
                        _exportResult = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskCancelled)
                    {
                        if (_exportResult == ExportResult.TaskNotStarted)
                        {
                            _exportResult = ExportResult.TaskNotStarted;
                        }
                        else
                        {
                            _exportResult = ExportResult.InCompleteByCancellation;
                        }
                    }
                    else if (!EvalRestrictor.CanAllowFileImport)
                    {
                        _exportResult = ExportResult.InCompleteByEvalLimit;
                    }
                    else
                    {
                        _exportResult = ExportResult.Complete;
                    }

                }
                else if (objectType == RemoteObjectType.SPListItem)
                {
                    ProcessIndexMax = 1;
                    ProcessIndex = 0;
                    RemoteItemInfo sourceListItemInfo = sourceFolder as RemoteItemInfo;
                    // With exactly one item metadata rule, MigrateIfRuleSatisfied is switched on
                    // in the shared task settings. The change stays in place for the rest of the
                    // run.
                    if (_taskSettings.ItemMetadataRules.Count == 1)
                    {
                        _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                    }

                    this._defaultMetadataCollection = new Dictionary<string, string>();
                    // Default metadata for the destination folder is loaded before the single item
                    // is exported.
                    this._defaultMetadataCollection = this._destinationList.GetDefaultMetadataKeyValue(destinationFolder.RelativeUrl, destinationFolder);

                    // The item is exported only when CanProceed holds, but it is disposed and the
                    // result is worked out either way.
                    if (CanProceed)
                        this.ExportFile(sourceListItemInfo, destinationFolder, 1, false);

                    sourceListItemInfo.Dispose();
                    sourceListItemInfo = null;
                    sourceFolder = null;

                    if (!CanContinueExport)
                    {
                        _exportResult = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskCancelled)
                    {
                        if (_exportResult == ExportResult.TaskNotStarted)
                        {
                            _exportResult = ExportResult.TaskNotStarted;
                        }
                        else
                        {
                            _exportResult = ExportResult.InCompleteByCancellation;
                        }
                    }
                    else if (!EvalRestrictor.CanAllowFileImport)
                    {
                        _exportResult = ExportResult.InCompleteByEvalLimit;
                    }
                    else
                    {
                        _exportResult = ExportResult.Complete;
                    }
                }
                else if (objectType == RemoteObjectType.SPListItemCollection)
                {
                    ProcessIndexMax = 1;
                    ProcessIndex = 0;
                    RemoteItemCollectionInfo sourceListItemInfo = sourceFolder as RemoteItemCollectionInfo;
                    if (_taskSettings.ItemMetadataRules.Count == 1)
                    {
                        _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                    }

                    if (CanProceed)
                    {
                        this.ExportListItem(sourceListItemInfo, destinationFolder, 1, false);
                    }

                    sourceListItemInfo.Dispose();
                    sourceListItemInfo = null;
                    sourceFolder = null;

                    if (!CanContinueExport)
                        _exportResult = ExportResult.CouldntContinue;
                    else
                    {
                        if (IsTaskCancelled)
                        {
                            if (_exportResult == ExportResult.TaskNotStarted)
                                _exportResult = ExportResult.TaskNotStarted;
                            else
                                _exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else
                        {
                            if (!EvalRestrictor.CanAllowFileImport)
                                _exportResult = ExportResult.InCompleteByEvalLimit;
                            else
                                _exportResult = ExportResult.Complete;
                        }
                    }
                }
                else
                {
                    // An unrecognised object type means the source path was not found. Unlike the
                    // folder failures, _exportResult is left unchanged and the method still
                    // returns true.
                    _actionResult = -3;
                    _actionStatus = Resources.STR_ACTION_STATUS_SOURCE_PATH_DOESNOT_EXISTS;
                    _entryFolderErrors++;
                    this.TrackImportProcess();
                }
                destinationFolder.Dispose();
                destinationFolder = null;
            }
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
                                    MethodBase.GetCurrentMethod().Name, new StackTrace());
            return true;
        }

        internal override void EndExportProcess()
        {
            // The flag is set before any cleanup, so it reads true even if a later step throws.
            _EndExportCalled = true;
            // Library-pair settings are saved while both lists are still open, because they are
            // disposed just below.
            if (_sourceList != null && _destinationList != null)
            {
                UpdateExportLibraryPairSettings(_sourceList, _destinationList);
                SerializeLibrarySettings();
            }
            if (null != _sourceList)
            {
                _sourceList.Dispose();
                _sourceList = null;
            }
            if (null != _destinationList)
            {
                // Choice fields are updated before the destination list is disposed.
                UpdateChoicesFields(_listCache, this._destinationCredentials, false);

                _destinationList.Dispose();
                _destinationList = null;
            }
            if (null != _referenceSettingsTable)
            {
                _referenceSettingsTable.Dispose();
                _referenceSettingsTable = null;
            }
            if (null != _referenceSettingsSet)
            {
                _referenceSettingsSet.Dispose();
                _referenceSettingsSet = null;
            }

            // The imported-items table is written only when one was created during the run.
            if (this._tableImportedItems != null)
            {
                this.WriteImportedItems(this._importedItemsFolderPath, this._importedItemsFilePath);
            }

            // The presence of _userMappingDatatable decides whether _mappingDataSet is written.
            if (null != this._userMappingDatatable)
            {
                SerializeMappingSettings();
            }

            try
            {
                // ExportItems is closed first. If it throws, the lookup and reimport-reader closes
                // below are skipped, and the error is only logged.
                this._taskSettings.ExportItems.CloseConnection();

                // The lookup connection is closed only for file tasks that use the batch file as
                // the lookup file.
                if (_taskType == STR_FileTask_Label
                    && _taskSettings.IsBatchFileUsedAsLookupFile)
                {
                    this._taskSettings.Lookup.CloseConnection();
                }

                this._taskSettings.CloseReimportActivityReader();
            }
            catch (Exception eX)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_ErrorLogEvent_Label,
                    Resources.STR_LOGGING_CLOSEBINDINGEXCEL, eX.Message);
            }

            // Error counts override the result. For example, Complete with _overallErrors 2
            // becomes Incomplete, and Incomplete with both counters at zero and no cancellation
            // becomes Complete. The cancellation branch is reached only when neither of those
            // applies, so a Complete run with errors stays Incomplete even if it was cancelled.
            if (_exportResult == ExportResult.Complete && _overallErrors > 0)
                _exportResult = ExportResult.Incomplete;
            else if (_overallErrors <= 0 && _totalErrors <= 0
               && _exportResult == ExportResult.Incomplete
               && !IsTaskCancelled)
                _exportResult = ExportResult.Complete;
            else if (IsTaskCancelled)
            {
                if (_exportResult == ExportResult.TaskNotStarted)
                    _exportResult = ExportResult.TaskNotStarted;
                else
                    _exportResult = ExportResult.InCompleteByCancellation;
            }
        }

        #region Mapping Serialization

        /// <summary>
        /// Writes _mappingDataSet as XML to UserAndDomainMapping.xml in the run folder, encoded as
        /// UTF-16 through Encoding.Unicode. Errors are logged and not rethrown. The writer is
        /// flushed and closed in finally even when WriteXml fails.
        /// </summary>
        private void SerializeMappingSettings()
        {
            XmlTextWriter xmlTextWriter = null;
            try
            {
                // The name is appended directly to _taskRunUpdationPath, as in RunTask, so that
                // path is expected to end with a separator.
                xmlTextWriter = new XmlTextWriter(_taskRunUpdationPath + "UserAndDomainMapping.xml",
                    System.Text.Encoding.Unicode);

                this._mappingDataSet.WriteXml(xmlTextWriter);
            }
            catch (Exception eX)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.ToString(),
                   MethodBase.GetCurrentMethod().Name, eX.Message);
            }
            finally
            {
                if (xmlTextWriter != null)
                {
                    xmlTextWriter.Flush();
                    xmlTextWriter.Close();
                    xmlTextWriter = null;
                }
            }
        }

        #endregion Mapping Serialization

        #endregion Public Methods

        #region TaskRunner Methods

        /// <summary>
        /// The result starts as CantStart and keeps that value if an exception is thrown before the
        /// final mapping, because every exception is logged and swallowed here.
        /// </summary>
        public RunTaskResult RunTask(string taskName, Boolean isScheduledRun)
        {
            RunTaskResult runTaskResult = RunTaskResult.CantStart;
            _taskName = taskName;

            try
            {
                // Each settings and template copy below targets this run folder. File.Copy without
                // overwrite throws IOException when a target already exists, and that exception
                // ends the run through the catch.
                if (!Directory.Exists(_taskRunUpdationPath))
                {
                    Directory.CreateDirectory(_taskRunUpdationPath);
                }

                // A reimport reloads the settings and flips the task type. A type that already
                // carries the reimport prefix falls back to the settings' own type; otherwise the
                // prefix is added to it. It also copies the reimport CSV and any column mappings.
                if (_isTaskReimport)
                {
                    _taskSettings = TaskSettings.CreateInstance(_taskName, _taskType);
                    this._taskType = this._taskType.StartsWith(STR_Reimport_Label)
                        ? this._taskSettings.TaskType
                        : STR_Reimport_Label + this._taskSettings.TaskType;
                    this._taskSettings.IsTaskReimport = true;
                    this._taskSettings.IsReimportTaskCreation = true;

                    if (File.Exists(_taskSettings.TaskSettingsReimportCSVFile))
                    {
                        File.Copy(_taskSettings.TaskSettingsReimportCSVFile,
                            _taskRunUpdationPath + "ReimportSettings.csv");
                    }
                    if (File.Exists(_taskSettings.TaskSettingsFolderPath + "ColumnMappings.xml"))
                        File.Copy(_taskSettings.TaskSettingsFolderPath + "ColumnMappings.xml",
                            _taskRunUpdationPath + "ColumnMappings.xml");
                }
                else if (_isRedo)
                {
                    // A redo copies the normal export CSV together with any column mappings. A
                    // plain run copies only the CSV.
                    _taskSettings = TaskSettings.CreateInstance(_taskName, _taskType);
                    if (File.Exists(_taskSettings.TaskSettingsCSVFile))
                    {
                        File.Copy(_taskSettings.TaskSettingsCSVFile, _taskRunUpdationPath + "ExportSettings.csv");
                    }
                    if (File.Exists(_taskSettings.TaskSettingsFolderPath + "ColumnMappings.xml"))
                        File.Copy(_taskSettings.TaskSettingsFolderPath + "ColumnMappings.xml",
                            _taskRunUpdationPath + "ColumnMappings.xml");
                }
                else
                {
                    _taskSettings = TaskSettings.CreateInstance(_taskName, _taskType);
                    if (File.Exists(_taskSettings.TaskSettingsCSVFile))
                    {
                        File.Copy(_taskSettings.TaskSettingsCSVFile, _taskRunUpdationPath + "ExportSettings.csv");
                    }
                }

                // Saved credentials are loaded only for scheduled runs. Interactive runs keep the
                // credentials already set on the runner.
                if (isScheduledRun)
                {
                    if (_taskSettings.SourceSite.SaveCredential)
                        _sourceCredentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.SourceSite.UserContextName);
                    if (_taskSettings.DestinationSite.SaveCredential)
                        _destinationCredentials = ProfileManagerBase.GetNetworkCredential(_taskSettings.DestinationSite.UserContextName);
                }
                this.TrackConnectionUserDetails();
                // The main settings file is copied unconditionally. If it is missing, File.Copy
                // throws and the run ends as CantStart.
                File.Copy(_taskSettings.TaskSettingsFile, _taskRunUpdationPath + "XamlFile.xml");
                // Tasks whose type contains the files-to-user-profiles label skip template
                // copying, inventory and export. For them the result comes from whatever
                // _exportResult already holds.
                if (!_taskType.Contains(STR_TaskTypeFilesToUserProfiles_Label))
                {
                    if (File.Exists(_taskSettings.ReferenceSettingsXMLFile))
                    {
                        File.Copy(_taskSettings.ReferenceSettingsXMLFile, _taskRunUpdationPath + "FolderReferenceSettings.xml");
                    }
                    //Copy User Mapping Template
                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName))
                    {
                        var userMappingFolderpath = TaskManagerBase.UserMappingFolderpath;
                        if (Directory.Exists(userMappingFolderpath))
                        {
                            var mappingXmlPath = Path.Combine(_taskRunUpdationPath, "UserMapping");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "UserMapping"));
                            var userMappingTemplatePath = Path.Combine(userMappingFolderpath,
                                _taskSettings.Lookup.UserTemplateName + ".xml");
                            if (File.Exists(userMappingTemplatePath))
                            {
                                File.Copy(userMappingTemplatePath,
                                    mappingXmlPath + "\\" + _taskSettings.Lookup.UserTemplateName + ".xml");
                            }
                        }
                    }
                    //Copy Domain Template
                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName))
                    {
                        var domainMappingFolderPath = TaskManagerBase.DomainMappingFolderPath;
                        if (Directory.Exists(domainMappingFolderPath))
                        {
                            var mappingXmlPath = Path.Combine(_taskRunUpdationPath, "DomainMapping");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "DomainMapping"));
                            var domainMappingTemplatePath = Path.Combine(domainMappingFolderPath,
                                _taskSettings.Lookup.DomainTemplateName + ".xml");
                            if (File.Exists(domainMappingTemplatePath))
                            {
                                File.Copy(domainMappingTemplatePath,
                                    mappingXmlPath + "\\" + _taskSettings.Lookup.DomainTemplateName + ".xml");
                            }
                        }
                    }
                    //Copy Permission Mapping Template
                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.PermissionMappingTemplate))
                    {
                        var permissionMappingFolderPath = TaskManagerBase.PermissionMappingFolderPath;
                        if (Directory.Exists(permissionMappingFolderPath))
                        {
                            var permissionMappingXmlPath = Path.Combine(_taskRunUpdationPath, "PermissionMapping");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "PermissionMapping"));
                            var permissionMappingTemplatePath = Path.Combine(permissionMappingFolderPath,
                                _taskSettings.Lookup.PermissionMappingTemplate + ".xml");
                            if (File.Exists(permissionMappingTemplatePath))
                            {
                                File.Copy(permissionMappingTemplatePath,
                                    permissionMappingXmlPath + "\\" + _taskSettings.Lookup.PermissionMappingTemplate + ".xml");
                            }
                        }
                    }
                    //Copy Column Mapping Template
                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate))
                    {
                        var columnMappingFolderPath = TaskManagerBase.ColumnMappingFolderPath;
                        if (Directory.Exists(columnMappingFolderPath))
                        {
                            var columnMappingXmlPath = Path.Combine(_taskRunUpdationPath, "ColumnMapping");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "ColumnMapping"));
                            var columnMappingTemplatePath = Path.Combine(columnMappingFolderPath,
                                _taskSettings.Lookup.ColumnMappingTemplate + ".xml");
                            if (File.Exists(columnMappingTemplatePath))
                            {
                                File.Copy(columnMappingTemplatePath,
                                    columnMappingXmlPath + "\\" + _taskSettings.Lookup.ColumnMappingTemplate + ".xml");
                            }
                        }
                    }

                    //Copy ColumnCreationOption Template.
                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.ColumnCreationOptionTemplateName))
                    {
                        var columnCreationOptionsFolderPath = TaskManagerBase.ColumnCreationOptionsFolderPath;

                        if (Directory.Exists(columnCreationOptionsFolderPath))
                        {
                            var columnCreationOptionsXmlPath = Path.Combine(_taskRunUpdationPath, "ColumnCreationOptions");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "ColumnCreationOptions"));
                            var columnCreationOptionsTemplatePath = Path.Combine(columnCreationOptionsFolderPath, _taskSettings.Lookup.ColumnCreationOptionTemplateName + ".xml");

                            if (File.Exists(columnCreationOptionsTemplatePath))
                            {
                                File.Copy(columnCreationOptionsTemplatePath, columnCreationOptionsXmlPath + "\\" + _taskSettings.Lookup.ColumnCreationOptionTemplateName + ".xml");
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(_taskSettings.Lookup.ListCreationOptionTemplateName))
                    {
                        var listCreationOptionFolderPath = TaskManagerBase.ListCreationOptionFolderPath;

                        if (Directory.Exists(listCreationOptionFolderPath))
                        {
                            var listCreationOptionXmlPath = Path.Combine(_taskRunUpdationPath, "ListCreationOption");
                            Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "ListCreationOption"));
                            var listCreationOptionTemplatePath = Path.Combine(listCreationOptionFolderPath, _taskSettings.Lookup.ListCreationOptionTemplateName + ".xml");

                            if (File.Exists(listCreationOptionTemplatePath))
                            {
                                File.Copy(listCreationOptionTemplatePath, listCreationOptionXmlPath + "\\" + _taskSettings.Lookup.ListCreationOptionTemplateName + ".xml");
                            }
                        }
                    }

                    // The metadata mapping template comes from the config folder and needs no name
                    // in the settings. Its target folder is always created.
                    var metadataMappingTemplateFilePath = Path.Combine(TaskManagerBase.ConfigFolderPath, "MetadataMappingTemplate.xml");
                    Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, "MetadataMappingTemplate"));
                    if (File.Exists(metadataMappingTemplateFilePath))
                    {
                        File.Copy(metadataMappingTemplateFilePath, _taskRunUpdationPath + "//MetadataMappingTemplate//MetadataMappingTemplate.xml");
                    }

                    _taskSettings.AddExclusionList();

                    // Inventory runs first, and export runs only if inventory moved _exportResult
                    // away from TaskNotStarted.
                    this.InventoryProcess();

                    if (_exportResult != ExportResult.TaskNotStarted)
                    {
                        ExportProcess();
                    }
                }
                ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_ErrorLogEvent_Label,
                    Resources.STR_ACTION_RETURNSTATUS, _exportResult.ToString());

                // CouldntContinue and Incomplete both map to CantStart. Any value not listed also
                // leaves CantStart in place.
                if (_exportResult == ExportResult.Complete)
                    runTaskResult = RunTaskResult.Complete;
                else if (_exportResult == ExportResult.CouldntContinue || _exportResult == ExportResult.Incomplete)
                    runTaskResult = RunTaskResult.CantStart;
                else if (_exportResult == ExportResult.InCompleteByEvalLimit)
                    runTaskResult = RunTaskResult.EvalLimit;
                else if (_exportResult == ExportResult.InCompleteByCancellation)
                    runTaskResult = RunTaskResult.Cancelled;
                else if (_exportResult == ExportResult.TaskNotStarted)
                    runTaskResult = RunTaskResult.TaskNotStarted;

                // Progress is forced to 100 and the overall counters are reset after every run,
                // whatever its outcome.
                _percentageCompleted = 100;

                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                _overallSize = 0;
                _overallItemsToProcess = 0;
                _overallItemsProcessed = 0;


                ClearProcessedItemsCount();
                CloseTaskActivityPersistance();
            }
            catch (Exception eX)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_ErrorLogEvent_Label,
                    Resources.STR_ACTION_RUNTASKERROR, new object[] { _taskName, eX.Message });
            }

            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_ErrorLogEvent_Label,
                                        Resources.STR_ACTION_RUNTASKERROR, runTaskResult.ToString());
            return runTaskResult;
        }

        /// <summary>
        /// Always reports Complete and does not inspect the task.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(TaskBase taskBase)
        {
            return RunTaskResult.Complete;
        }

        /// <summary>
        /// The cancel flag is set before raising the event and cancelling pending source requests,
        /// so the flag holds even if either of those throws. The method always returns false.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                _isTaskCancelled = true;
                _eventSource.OnTaskRunnerCancel(false);
                _sourceRequestManager.Cancel(RequestType.Any);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this.GetType().ToString(),
                   System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message);
            }
            return false;
        }
        #endregion TaskRunner Methods

        #region Private Methods

        /// <summary>
        /// If _newName is set, it replaces the name and keeps the original extension, taken from
        /// the last '.'. For example, "report.v2.docx" with _newName "Final" becomes "Final.docx".
        /// Any exception is swallowed and the original name is kept. _newName is cleared in every
        /// case, so it applies to one upload only.
        /// </summary>
        private String GetUploadFileName(String fileName)
        {
            string newUploadFileName = fileName;
            String fileExtention = string.Empty;

            try
            {
                // The extension is taken only when the name contains the full-stop resource text.
                if (!String.IsNullOrEmpty(fileName) && fileName.Contains(Resources.STR_ACTION_TEXT_FULLSTOP))
                {
                    fileExtention = fileName.Substring(fileName.LastIndexOf('.'));
                }
                if (!String.IsNullOrEmpty(_newName))
                {
                    newUploadFileName = _newName + fileExtention;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                _newName = string.Empty;
            }
            return newUploadFileName.Trim();
        }

        /// <summary>
        /// Same one-shot rule as the file-name helper, but _newName replaces the whole folder name
        /// with no extension handling.
        /// </summary>
        private String GetUploadFolderName(String folderName)
        {
            string newUploadFolderName = folderName;

            try
            {
                if (!String.IsNullOrEmpty(_newName))
                {
                    newUploadFolderName = _newName;
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                _newName = string.Empty;
            }
            return newUploadFolderName.Trim();
        }

        /// <summary>
        /// Cuts the name to maxLength characters; a maxLength of zero or less disables truncation.
        /// For example, "Document" with 3 gives "Doc", and with 0 it stays "Document".
        /// </summary>
        private String GetTruncatedName(String name, int maxLength)
        {
            if (name.Length <= maxLength || maxLength <= 0)
            {
                return name;
            }
            else
            {
                return name.Substring(0, maxLength);
            }
        }

        #endregion Private Methods
    }
}
