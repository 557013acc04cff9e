/*
 * Runs one configured import task from start to end, and lets a caller cancel it. RunTask loads
 * the task's settings and copies the settings file, the CSV files and any mapping or permission
 * templates into the per-run folder. It then copies the option values into the runner's fields,
 * which the importer reads, resolves the UNC paths of network drives and calls MigrationProcess.
 * Afterwards it turns the _exportResult field into a RunTaskResult, may move processed files and
 * saves that result to the run statistics. Each setup step has its own try/catch that only logs,
 * so a failure leaves that step's fields as they were and the run goes on. CancelTask sets the
 * shared _isTaskCancelled flag and raises the cancel event; it does not wait for the run to stop.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Principal;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.ProjectManagement;
using Pelvera.Dockit.Importing.Model.TargetOptions;
using Pelvera.SharePoint.Remoting.Exceptions;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using static Pelvera.Dockit.Importing.Model.FolderOptions;
using Pelvera.Dockit.Importing.Model.MappingOptions;
using Pelvera.Photon.Data;
using Pelvera.Dockit.Importing.SOM;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.CommonLibrary;
using Microsoft.SharePoint.Client;
using File = System.IO.File;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.Dockit.Importing.ProcessManagement.NTFSPermissionsMapping;
using Pelvera.Windows.Network;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS.AuditLog;
using Pelvera.Windows.Application.Text;
using System.Web.Services.Protocols;
using System.Web.Services;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Call this method in order to Run Tasks
        /// </summary>
        /// <param name="taskName">Name of the task configured to run</param>
        /// <param name="isScheduledRun">Predicate to run as schedule</param>
        /// <returns> Returns Complete, Incomplete overcome  stsLimit, Incomplete overcome CPU limit, Incomplete Upon cancellation and etc</returns>
        public RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            // The field is set first because the TaskSettings constructors below take _taskName,
            // not the parameter.
            _taskName = taskName;
            // The default is a failure, so any exception that escapes before the result mapping
            // still reports Failed.
            RunTaskResult returnValue = RunTaskResult.Failed;
            // The outer try only catches what escapes the unguarded steps (status updates, UI
            // update, result mapping). Even then, execution falls through to the move step with
            // returnValue still Failed, and Failed qualifies for MoveProcess.
            try
            {
                // Switches the runner UI to its marquee state before any work starts. The status
                // updates that follow pass zeros and empty strings because no counts or file names
                // exist yet.
                TaskRunnerEventSource.OnTaskRunnerMarquee(true);
                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(CommonLibrary.Text.INITIALISATION, 0, "", "", 0, 0, "", 0);
            #region Environment Info
            try
            {
                // A failure in environment detection is only logged. The task still runs.
                EnvironmentDetector.DetectNetFxEnvironment();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, ex.Message);
            }
            #endregion
                // Reports the evaluation phase once the environment check has finished, whether or
                // not it succeeded.
                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(CommonLibrary.Text.EVALUATION, 0, "", "", 0, 0, "", 0);
            #region Phase Tracker Initialization
            try
            {
                // The per-run folder must exist before the File.Copy calls below, because
                // File.Copy does not create missing directories.
                if (!Directory.Exists(_taskRunUpdationPath))
                {
                    Directory.CreateDirectory(_taskRunUpdationPath);
                }
                // A reimport run loads its settings from the reimport path when one is given. It
                // also copies the reimport CSV and the success and failure activity files, but
                // only those that exist on disk.
                if (_isTaskReimport)
                {
                    // Trim treats a path of only spaces as absent, so such a path falls back to
                    // the two-argument constructor. A null path throws here and lands in this
                    // section's catch, which leaves _taskSettings unassigned by this run.
                    if (_reimportTaskSettingsPath.Trim() != string.Empty)
                        _taskSettings = new TaskSettings(_taskName, _taskType, _reimportTaskSettingsPath);
                    else
                        _taskSettings = new TaskSettings(_taskName, _taskType);
                    // Keeps exactly one prefix on the task type. If _taskType already starts with
                    // REIMPORT_TASK_PREFIX, it takes the TaskType stored in the settings.
                    // Otherwise the prefix is placed in front of that stored type. For example, a
                    // stored type T gives REIMPORT_TASK_PREFIX + T when _taskType was not yet
                    // prefixed.
                    _taskType = _taskType.StartsWith(REIMPORT_TASK_PREFIX) ? _taskSettings.TaskType : REIMPORT_TASK_PREFIX + _taskSettings.TaskType;
                    // These two flags mark the loaded settings as belonging to a reimport run that
                    // is executing, as opposed to one being created.
                    _taskSettings.IsTaskReimport = true;
                    _taskSettings.IsReimportTaskCreation = false;
                    // This two-argument File.Copy throws if the target file already exists. The
                    // exception skips the remaining optional copies and goes to the catch below.
                    File.Copy(_taskSettings.TaskSettingsFile, _taskRunUpdationPath + "\\" + TaskSettings.TaskConfigName);                    
                    if (File.Exists(_taskSettings.TaskSettingsReimportCSVFile))
                        File.Copy(_taskSettings.TaskSettingsReimportCSVFile, _taskRunUpdationPath + "\\" + REIMPORT_CSV_NAME);
                    if (File.Exists(_taskSettings.TaskSettingReimportActivityFile))
                        File.Copy(_taskSettings.TaskSettingReimportActivityFile, _taskRunUpdationPath + "\\" + ReimportSuccessfulFileName);
                    if (File.Exists(_taskSettings.TaskSettingReimportErrorActivityFile))
                        File.Copy(_taskSettings.TaskSettingReimportErrorActivityFile, _taskRunUpdationPath + "\\" + ReimportFailedFileName);
                }
                else
                {
                    // A normal run uses the two-argument constructor and copies only the settings
                    // file and, if it exists, the task CSV.
                    _taskSettings = new TaskSettings(_taskName, _taskType);
                    File.Copy(_taskSettings.TaskSettingsFile, _taskRunUpdationPath + "\\" + TaskSettings.TaskConfigName);
                    if (File.Exists(_taskSettings.TaskSettingsCSVFile))
                        File.Copy(_taskSettings.TaskSettingsCSVFile, _taskRunUpdationPath + "\\" + TASK_CSV_NAME);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, ex.Message);
            }
            #endregion
            #region Update Credentials
            // A scheduled run has no interactive user to supply credentials. When the site saved
            // them, they are fetched by the stored domain user name and replace _credential and
            // _userName. Otherwise the existing _credential stays.
            try
            {
                if (isScheduledRun)
                {
                    if (_taskSettings.Site.SaveCredentials)
                    {
                        _credential = ProfileManagerBase.GetNetworkCredential(_taskSettings.Site.DomainUserName);
                        _userName = _taskSettings.Site.DomainUserName;
                    }
                }
                // An explicit cast of a null _credential yields null. Any other type that is not a
                // NetworkCredential throws InvalidCastException, which this section's catch only
                // logs.
                NetworkCredential networkCredential = (NetworkCredential)_credential;
                // The Windows identity of the process is always logged first, separately from the
                // credential used for the remote site.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + USER_CREDENTIALS, Environment.UserDomainName + @"\" + Environment.UserName);
                if (networkCredential != null)
                {
                    if (string.IsNullOrEmpty(networkCredential.Domain) && string.IsNullOrEmpty(networkCredential.UserName))
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + CREDENTIAL, Environment.UserDomainName + @"\" + Environment.UserName);
                    else if (string.IsNullOrEmpty(networkCredential.Domain))
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + CREDENTIAL, networkCredential.UserName);
                    else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + CREDENTIAL, networkCredential.Domain + @"\" + networkCredential.UserName);
                }
                else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + NETWORK_CREDENTIAL);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, ex.Message);
            }
            #endregion
            
            #region Create Mapping Templates Folder
            try
            {
                // This check reads ColumnMappingOptions as configured, before the mapping section
                // below forces it to UseMappingTemplate. Only tasks configured for templates copy
                // a template folder.
                if (_taskSettings.MappingMetadata.ColumnMappingOptions == ColumnMappingOptions.UseMappingTemplate && !String.IsNullOrEmpty(_taskSettings.MappingMetadata.TemplateName))
                {
                    // The source is ConfigFolderPath\MappingTemplates\<template name>. Only the
                    // top-level files of that folder are copied, without subfolders, and the
                    // destination keeps the template name.
                    string _sourceFolder = Path.Combine(TaskManager.ConfigFolderPath + "\\MappingTemplates", _taskSettings.MappingMetadata.TemplateName);
                    if (Directory.Exists(_sourceFolder))
                    {
                        string _destinationFolder = Path.Combine(_taskRunUpdationPath, _taskSettings.MappingMetadata.TemplateName);
                        Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, _taskSettings.MappingMetadata.TemplateName));
                        foreach (string _file in Directory.GetFiles(_sourceFolder))
                        {
                            FileInfo _info = new FileInfo(_file);
                            // Overwrite is true here, unlike the template and settings copies
                            // elsewhere, so a rerun into an existing folder replaces these files.
                            File.Copy(_info.FullName, _destinationFolder + "\\" + _info.Name, true);
                            _info = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + MAPPING_TEMPLTE_FOLDER, taskName, ex.Message);
            }
            #endregion
            #region Create Permission Templates Folder
            try
            {
                // The domain, user and role-assignment templates are copied by three blocks that
                // follow one pattern. Each block has its own try, so a failure in one does not
                // stop the others. Each copies one file named <template name>.<EXTENSION_IEGT>,
                // and only when both its source folder and file exist.
                if (!string.IsNullOrEmpty(_taskSettings.PermissionsMappingOptions.DomainTemplateName))
                {
                    // A Path.Combine over a one-element array returns that element unchanged. The
                    // folder path comes entirely from the backslash concatenation.
                    string _sourcePermissionFolder = Path.Combine(new string[] { TaskManager.ConfigFolderPath + @"\" + CommonLibrary.Text.TEMPLATE_NAME_GRID + @"\" + CommonLibrary.Text.USERS_AND_DOMAINS + @"\" + CommonLibrary.Text.DOMAINS });
                    if (Directory.Exists(_sourcePermissionFolder))
                    {
                        // The destination folder name comes from AppRuntimeConstants, not from the
                        // CommonLibrary.Text names used for the source. The two layouts need not
                        // match.
                        string _destinationPermissionDomainFolder = Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionDomainTemplates.TEMPLATE_NAME_GRID);
                        Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionDomainTemplates.TEMPLATE_NAME_GRID));
                        string _sourceDomainPermissionTemplateFile = Path.Combine(_sourcePermissionFolder, _taskSettings.PermissionsMappingOptions.DomainTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        if(File.Exists(_sourceDomainPermissionTemplateFile))
                        { 
                            // This copy does not overwrite. If the template file is already in the
                            // run folder, it throws and only logs.
                            File.Copy(_sourceDomainPermissionTemplateFile, _destinationPermissionDomainFolder + "\\" + _taskSettings.PermissionsMappingOptions.DomainTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        }
                    }
                }
            }
           
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PERMISSION_DOMAIN_TEMPLTE_FOLDER, taskName, ex.Message);
            }

            try
            {
                if (!string.IsNullOrEmpty(_taskSettings.PermissionsMappingOptions.UserTemplateName))
                {
                    string _sourcePermissionFolder = Path.Combine(new string[] { TaskManager.ConfigFolderPath + @"\" + CommonLibrary.Text.TEMPLATE_NAME_GRID + @"\" + CommonLibrary.Text.USERS_AND_DOMAINS + @"\" + CommonLibrary.Text.USERS });
                    if (Directory.Exists(_sourcePermissionFolder))
                    {
                        string _destinationPermissionUserFolder = Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionUserTemplates.TEMPLATE_NAME_GRID);
                        Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionUserTemplates.TEMPLATE_NAME_GRID));
                        string _sourceUserPermissionTemplateFile = Path.Combine(_sourcePermissionFolder, _taskSettings.PermissionsMappingOptions.UserTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        if (File.Exists(_sourceUserPermissionTemplateFile))
                        {
                            File.Copy(_sourceUserPermissionTemplateFile, _destinationPermissionUserFolder + "\\" + _taskSettings.PermissionsMappingOptions.UserTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PERMISSION_USER_TEMPLTE_FOLDER, taskName, ex.Message);
            }

            try
            {
                if (!string.IsNullOrEmpty(_taskSettings.PermissionsMappingOptions.PermissionsTemplateName))
                {
                    // Role-assignment templates sit directly under PERMISSION_TEMPLATE_NAME_GRID
                    // in the config folder. Domain and user templates sit two levels deeper.
                    string _sourcePermissionFolder = Path.Combine(new string[] { TaskManager.ConfigFolderPath + @"\" + CommonLibrary.Text.PERMISSION_TEMPLATE_NAME_GRID });
                    if (Directory.Exists(_sourcePermissionFolder))
                    {
                        string _destinationPermissionPermissionFolder = Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionRoleAssignmentTemplates.TEMPLATE_NAME_GRID);
                        Directory.CreateDirectory(Path.Combine(_taskRunUpdationPath, AppRuntimeConstants.PermissionRoleAssignmentTemplates.TEMPLATE_NAME_GRID));
                        string _sourcePermissionTemplateFile = Path.Combine(_sourcePermissionFolder, _taskSettings.PermissionsMappingOptions.PermissionsTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        if (File.Exists(_sourcePermissionTemplateFile))
                        {
                            File.Copy(_sourcePermissionTemplateFile, _destinationPermissionPermissionFolder + "\\" + _taskSettings.PermissionsMappingOptions.PermissionsTemplateName + "." + CommonLibrary.Text.EXTENSION_IEGT);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PERMISSION_PERMISSION_TEMPLTE_FOLDER, taskName, ex.Message);
            }
            #endregion
            #region Initialise local variables will use in importer

            try
            {
                // If loading the settings failed above, every option field below keeps its
                // previous value and only TASK_SETTINGS_NULL is logged.
                if (_taskSettings != null)
                {
                    try
                    {
                        // Global product settings load independently of the task. A failure leaves
                        // _productglobalSettings unchanged.
                        _productglobalSettings = ProductGlobalSettings.Load();
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PRODUCT_GLOBAL_SETTINGS, ex.Message);
                    }
                    try
                    {
                        _createdOn = _taskSettings.CreatedOn;
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + CREATED_ON, ex.Message);
                    }
                    try
                    {
                        // _provider is assigned only when a site is configured. Otherwise it keeps
                        // whatever it held before.
                        if (_taskSettings.Site != null)
                            _provider = _taskSettings.Site.Provider;
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PROVIDER_TYPE, ex.Message);
                    }
                    #region File Optioins
                    try
                    {
                        if (_taskSettings.FileOptions != null)
                        {
                            // All file options are copied as one group. An exception part way
                            // through leaves the later fields unchanged, and this try logs it.
                            _fileOption = _taskSettings.FileOptions.Option;
                            _prepandText = _taskSettings.FileOptions.PrependText;
                            _appendText = _taskSettings.FileOptions.AppendText;
                            _isDonotImportWithError = _taskSettings.FileOptions.DoNotImportWithErrors;
                            _versionSuppressRequired = _taskSettings.FileOptions.VersionSuppressRequired;
                            _userCheckOutOption = _taskSettings.FileOptions.UserCheckedOutAction;
                            _bufferingMaxSize = _taskSettings.FileOptions.BufferingMaxSizeKB;
                            // The buffering flag from the settings is turned into the runner's
                            // _bufferingOption value through GetAllowStreamBuffering.
                            _bufferingOption = GetAllowStreamBuffering(_taskSettings.FileOptions.AllowWriteStreamBuffering);
                            _maxAllowedFileNameLength = _taskSettings.FileOptions.MaxAllowedFileNameLength;
                            // Any positive limit turns truncation on. For example, 0 gives false,
                            // and a limit of 100 gives true with 100 as the maximum length.
                            _isFileNameTruncationRequired = _maxAllowedFileNameLength > 0 ? true : false;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + FILE_OPTION, ex.Message);
                    }
                    #endregion
                    #region Folder Optioins
                    // Unlike the file options, the folder and mapping options have no try of their
                    // own. An exception here goes to the enclosing catch and skips the permission
                    // and character mapping sections.
                    if (_taskSettings.FolderOptions != null)
                    {
                        // The top-level folder option is read only for these two task types, with
                        // or without the reimport prefix. For every other type,
                        // _createTopLevelFolder keeps its prior value.
                        if (_taskSettings.TaskType == TaskType.SiteToFileHeirarchyDMC || _taskSettings.TaskType == TaskType.XPlicaPackageToSiteDMC || _taskSettings.TaskType == REIMPORT_TASK_PREFIX + TaskType.XPlicaPackageToSiteDMC || _taskSettings.TaskType == REIMPORT_TASK_PREFIX + TaskType.SiteToFileHeirarchyDMC)
                        {
                            _createTopLevelFolder = _taskSettings.FolderOptions.CreateRootFolder;
                        }
                        _maxAllowedFolderNameLength = _taskSettings.FolderOptions.MaxAllowedFolderNameLength;
                        // Same rule as for file names: a limit above zero turns folder name
                        // truncation on.
                        _isFolderNameTruncationRequired = _maxAllowedFolderNameLength > 0 ? true : false;
                        _folderOverwriteOption = _taskSettings.FolderOptions.Option;
                        _folderPrependText = _taskSettings.FolderOptions.PrependText;
                        _folderAppendText = _taskSettings.FolderOptions.AppendText;
                    }
                    #endregion      
                    #region Mapping Optioins
                    if (_taskSettings.MappingMetadata != null)
                    {
                        _taskSettings.MappingMetadata.ColumnMappingOptions = ColumnMappingOptions.UseMappingTemplate; /* Note : By Phase 8 Release Always use mapping option MUST be "Use Mapping Template". Reason : To initialise Column Mapping in Mapping Settings (used in TaskSettings) */
                        _mappingSettings = MappingSettings.LoadTemplate(string.Empty); //--Initilise _mappingSettings is must as this is used in 'Metadata Mapping'
                        // The template loaded with an empty name serves only as a container. Its
                        // metadata and column mapping are replaced at once by the values stored in
                        // the task settings.
                        _mappingSettings.MetadataSettings = _taskSettings.GetTaskMetadataSettings(); ;
                        _mappingSettings.ColumnMapping = _taskSettings.GetTaskColumnMappingSettings();
                        // Date and time formats come from the task's mapping metadata and are kept
                        // for the importer.
                        _dateFormat = _taskSettings.MappingMetadata.DateFormat;
                        _timeFormat = _taskSettings.MappingMetadata.TimeFormat;
                    }
                    #endregion
                    #region Permission Mapping Options
                    try
                    {
                        if (_taskSettings.PermissionsMappingOptions != null)
                        {
                            // The three Load calls differ only in their flags. These
                            // select domain, user or role-assignment data, and each reads the list
                            // that matches its flag.
                            PermissionsMappingSettings _placeHolder = PermissionsMappingSettings.Load(_taskSettings.PermissionsMappingOptions.DomainTemplateName, false, true);
                            // The field is assigned only when both the loaded settings and their
                            // PermissionsMapping exist. Otherwise _doaminMappingValues keeps its
                            // earlier value.
                            if (_placeHolder != null && _placeHolder.PermissionsMapping != null)
                                _doaminMappingValues = _placeHolder.PermissionsMapping.DomainsList;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + DOMAIN_TEMPLET_VALUE, ex.Message);
                    }
                    try
                    {
                        if (_taskSettings.PermissionsMappingOptions != null)
                        {
                            // The flags are the reverse of the domain load, (true, false), and
                            // this load reads UsersList.
                            PermissionsMappingSettings _placeHolder = PermissionsMappingSettings.Load(_taskSettings.PermissionsMappingOptions.UserTemplateName, true, false);
                            if (_placeHolder != null && _placeHolder.PermissionsMapping != null)
                                _userMappingValues = _placeHolder.PermissionsMapping.UsersList;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + USER_TEMPLET_VALUE, ex.Message);
                    }
                    try
                    {
                        if (_taskSettings.PermissionsMappingOptions != null)
                        {
                            // With both flags false, this load reads the role-assignment template,
                            // which supplies both PermissionsList and the MapDependents setting.
                            PermissionsMappingSettings _placeHolder = PermissionsMappingSettings.Load(_taskSettings.PermissionsMappingOptions.PermissionsTemplateName, false, false);
                            if (_placeHolder != null && _placeHolder.PermissionsMapping != null)
                            {
                                _permissionMappingValues = _placeHolder.PermissionsMapping.PermissionsList;
                                _isMapDependents = _placeHolder.MapDependents;
                            }
                            // The NTFS mapping option is taken from the task settings even when
                            // the role-assignment template could not be loaded.
                            _ntfsMappingOption = _taskSettings.PermissionsMappingOptions.NTFSPermissionsMappingOptions;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + PERMISSION_TEMPLET_VALUE, ex.Message);
                    }
                    #endregion
                    #region Character Mapping
                    try
                    {
                        // A null FileOptions or CharacterMapping throws at this Trim and is logged
                        // by the catch. A blank name means no character mapping is applied to file
                        // names.
                        if (!string.IsNullOrEmpty(_taskSettings.FileOptions.CharacterMapping.Trim()))
                        {
                            CharacterMapping _characterMapping = new CharacterMapping(false);
                            _fileMappingValues = _characterMapping.Mappings(_taskSettings.FileOptions.CharacterMapping);
                            // A null result from Mappings means the named rule is gone. The run
                            // notes this and stores the quoted name followed by HAS_BEEN_DELETED
                            // for reporting, instead of the plain name.
                            if (_fileMappingValues == null)
                            {
                                // _isNamingRuleDeleted is shared by the file and folder checks.
                                // Either one can set it, and nothing in this method sets it back
                                // to false.
                                _isNamingRuleDeleted = true;
                                _fileNamingRuleDetails = StringFormat.Quotes(_taskSettings.FileOptions.CharacterMapping.Trim()) + CommonLibrary.Text.HAS_BEEN_DELETED;
                            }
                            else
                            {
                                _fileNamingRuleDetails = _taskSettings.FileOptions.CharacterMapping.Trim();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + FILE_MAPPING, ex.Message);
                    }
                    try
                    {
                        // Same handling as for file names, applied to the folder character
                        // mapping. Its results go to the folder fields, while the deleted flag is
                        // the same shared one.
                        if (!string.IsNullOrEmpty(_taskSettings.FolderOptions.CharacterMapping.Trim()))
                        {
                            CharacterMapping _characterMapping = new CharacterMapping(false);
                            _folderMappingValues = _characterMapping.Mappings(_taskSettings.FolderOptions.CharacterMapping);
                            if (_folderMappingValues == null)
                            {
                                _isNamingRuleDeleted = true;
                                _folderNamingRuleDetails = StringFormat.Quotes(_taskSettings.FolderOptions.CharacterMapping.Trim()) + CommonLibrary.Text.HAS_BEEN_DELETED;
                            }
                            else
                            {
                                _folderNamingRuleDetails = _taskSettings.FolderOptions.CharacterMapping.Trim();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + FOLDER_MAPPING, ex.Message);
                    }
                    #endregion 
                }
                else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, TASK_SETTINGS_NULL);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, ex.Message);
            }
            #endregion
                // Puts the UI into its calculation state while mapped network drives are examined.
                UpdateRunnerUI(CommonLibrary.Text.DETECTING_MACHINES_IN_NETWORK, 0, UIUpdateState.Calculation);
                #region Reveal underling Unc
                try
                {
                    RetrieveUncForAllNetworkDrives(); //Do this Before MigrationProcess - because evaluation limit may be  hit in migration process.
                    // The result mapping below reads _exportResult after this call. If
                    // MigrationProcess throws, the exception is only logged, and the mapping uses
                    // whatever _exportResult then holds.
                    MigrationProcess();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_MIGRATION, ex.Message);
                }
                #endregion
                #region Update TaskDetails Cancel and TaskResult Cancelled
                // This maps ExportResult to RunTaskResult one to one, except that CouldntContinue
                // and Failed both become Failed. Any value not listed leaves
                // returnValue at its Failed default.
                if (_exportResult == TaskRunner.ExportResult.Complete)
                    returnValue = RunTaskResult.Completed;
                else if (_exportResult == TaskRunner.ExportResult.CouldntContinue || _exportResult == TaskRunner.ExportResult.Failed)
                    returnValue = RunTaskResult.Failed;
                else if (_exportResult == TaskRunner.ExportResult.InCompleteByEvalLimit)
                    returnValue = RunTaskResult.ByEvalLimit;
                else if (_exportResult == TaskRunner.ExportResult.InCompleteByCancellation)
                    returnValue = RunTaskResult.ByCancellation;
                else if (_exportResult == TaskRunner.ExportResult.CompletedWithWarnings)
                    returnValue = RunTaskResult.CompletedWithWarnings;
                else if (_exportResult == TaskRunner.ExportResult.TaskNotStarted)
                    returnValue = RunTaskResult.FailedBeforeStart;
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, taskName, ex.Message);
            }
            // The result is logged here, before the move step can still downgrade it to Failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, returnValue.ToString());
            try
            {
                // Processed files are moved only for task types other than these two. For the
                // rest, the move happens only for Completed, CompletedWithWarnings or
                // Failed. Cancelled, evaluation-limited and not-started runs leave
                // their files where they are.
                if (_taskType != CommonLibrary.Text.SHAREPOINT_PERMISSIONS_TO_XPLICA && _taskType != CommonLibrary.Text.XPLICA_HISTORY_TO_SHAREPOINT)
                {
                    if((returnValue == RunTaskResult.Completed || returnValue == RunTaskResult.Failed || returnValue == RunTaskResult.CompletedWithWarnings))
                    {
                        // MoveProcess runs after the result is known, because the result decides
                        // whether it runs at all.
                        MoveProcessResult result = MoveProcess();
                        // A failed destination move downgrades even a completed run to
                        // Failed. The original status is logged first so that it
                        // is not lost.
                        if (result == MoveProcessResult.Incomplete)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.TASK_RESULT_UC, "MoveProcess failed,Actual task status was ", returnValue.ToString());
                            returnValue = RunTaskResult.Failed;                            
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.DEBUG_LOG_CAPTION, PROCESS_MANAGER + TASK_NAME_UC, taskName, ex.Message);
            }
            // The run's own result goes where its statistics were saved (TaskStatus.xml).
            _runnerListStatistics?.SaveResult(returnValue);
            // Callers get the final result, including any downgrade from the move step. The saved
            // statistics hold this same value.
            return returnValue;
        }
        #region Cancel Task
        /// <summary>
        /// Use this method to cancel Task
        /// This will stop the exporter in middle of the process even if it was not completly achived its goal.
        /// </summary>
        /// <returns>Returns success/failure status</returns>
        public bool CancelTask()
        {
            try
            {
                // The flag is set before the event is raised, so code that checks _isTaskCancelled
                // sees the cancel even if raising the event throws.
                _isTaskCancelled = true;
                // The event is raised with false. The call returns right away, and the running
                // task stops only when it next checks for the cancel.
                _eventSource.OnTaskRunnerCancel(false);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonLibrary.Text.ERROR_LOG_CAPTION, CommonLibrary.Text.ERROR_LOG_CATEGORY, ex.Message);
            }
            // Both paths end here, so the method returns false whether or not the cancel
            // succeeded. Callers cannot tell from the value whether it worked.
            return false;
        }
        #endregion
    }
}
