using System;
using System.IO;
using System.Web;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using System.Web.Services.Protocols;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Lists;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.SOM;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using static Pelvera.Dockit.Importing.Model.FolderOptions;

using Field = Pelvera.SharePoint.Lists.ListField;
using RemoteObject = Pelvera.SharePoint.Lists.RemoteItem;
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// This class runs the Task for file import
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region private variables

        /// <summary>
        /// File properties hashtable
        /// </summary>
        IDictionary<string, object> _fileProperties;
        /// <summary>
        /// Summary properties hashtable
        /// </summary>
        IDictionary<string, object> _summaryProperties;
        /// <summary>
        /// Advanced properties hashtable
        /// </summary>
        IDictionary<string, object> _advancedProperties;
        /// <summary>
        /// Custom properties hashtable
        /// </summary>
        IDictionary<string, object> _customProperties;

        private const int ERROR_SHARING_VIOLATION = 32;
        private const int ERROR_LOCK_VIOLATION = 33;

        /// <summary>
        /// Flag for indicating time taken by page error
        /// </summary>
        private bool _istime = true;

        /// <summary>
        /// Flag for formula error dection
        /// </summary>
        bool isFormulaError = false;

        /// <summary>
        /// Stores a flag set if the autobots file is imported as metadata
        /// </summary>
        bool _isBatchUsedAsMetadata;

        /// <summary>
        /// Stores whether the naming rule applied has been deleted
        /// </summary>
        bool _isNamingRuleDeleted;

        /// <summary>
        /// Stores whether the task is reimported
        /// </summary>
        bool _isTaskReimport;

        /// <summary>
        /// Stores whether the new folder has been created
        /// </summary>
        bool _isNewFolderCreated;

        /// <summary>
        /// A flag denoting whether the evaluation of the license is expired
        /// </summary>
        bool _IsEvaluationExpired;

        /// <summary>
        /// A flag denoting whether the dont import with error is enabled
        /// </summary>
        bool _isDonotImportWithError;

        /// <summary>
        /// Do versioning has been suppressed
        /// </summary>
        bool _versionSuppressRequired;

        /// <summary>
        /// Skip import if no chages to source has been made from the last import. This will be allowed only when previous import did not have error, Overwrite and Version are not suppressed.
        /// </summary>
        bool _isQualifiedForLastImport;

        /// <summary>
        /// Determine if there is metadata extraction error that will require the file to be reimport
        /// </summary>
        bool _doesContainMetadataExtractionError;

        /// <summary>
        /// Forcefully truncate the file name
        /// </summary>
        bool _isFileNameTruncationRequired;

        /// <summary>
        /// Forcefully truncate the folder name
        /// </summary>
        bool _isFolderNameTruncationRequired;


        /// <summary>
        /// determine if administration rights is acquired already
        /// </summary>
        bool IsAdminAlreadyAvailable;

        /// <summary>
        /// The folder renaming rule applied
        /// </summary>
        bool _folderRenamingRuleApplied;

        /// <summary>
        /// The file renaming rule applied
        /// </summary>
        bool _fileRenamingRuleApplied;

        /// <summary>
        /// The user has permission
        /// </summary>
        bool _hasUserHavePermission;

        /// <summary>
        /// The file already exist
        /// </summary>
        bool _isFileAlreadyExist;

        /// <summary>
        /// Is the file name truncated
        /// </summary>
        bool _isFileNameTruncated;

        /// <summary>
        /// Is folder name truncated
        /// </summary>
        bool _isFolderNameTruncated;

        /// <summary>
        /// Is the folder overwritten
        /// </summary>
        bool _isFolderOverWrite;

        /// <summary>
        /// Is the folder created
        /// </summary>
        bool _isFolderCreated;

        /// <summary>
        /// Is the item taken has subfolder
        /// </summary>
        bool _isSubFolder;

        /// <summary>
        /// Is the item taken has subfile
        /// </summary>
        bool _isSubfile;

        /// <summary>
        /// Variable to check if the item is a document set
        /// </summary>
        bool _isdocumentset;

        /// <summary>
        /// Total files 
        /// </summary>
        int _totalFiles;

        /// <summary>
        /// Total folder
        /// </summary>
        int _totalFolders;

        /// <summary>
        /// Previous Index
        /// </summary>
        int _previousIndex;
        /// <summary>
        /// Previous move index
        /// </summary>
        int _previousMoveIndex;

        /// <summary>
        /// To store SID from the OneDrive URL
        /// </summary>
        Dictionary<string, int> _OneDrive;

        /// <summary>
        /// Previous move activity details
        /// </summary>
        ItemActivityDetails _previousMoveActivityDetails;


        /// <summary>
        /// Maximum size of file that can be loaded
        /// </summary>
        int _maxAllowedFileNameLength;
        /// <summary>
        /// Maximum size of folder that can be loaded
        /// </summary>
        int _maxAllowedFolderNameLength;

        /// <summary>
        /// Store the Buffering size
        /// </summary>
        long _bufferingMaxSize;
        /// <summary>
        /// Store the Total size of the move
        /// </summary>
        double _totalSize;

        /// <summary>
        /// Format Specialfolders Changed on Today
        /// </summary>
        private const string Today = "Changed On Today";
        /// <summary>
        /// Format Specialfolders changed on Yesterday
        /// </summary>
        private const string Yesterday = "Changed On Yesterday";
        /// <summary>
        /// Format Specialfolders changed within this week
        /// </summary>
        private const string ThisWeek = "Changed Within This Week";
        /// <summary>
        /// Format Specialfolders changed within this month
        /// </summary>
        private const string ThisMonth = "Changed Within This Month";
        /// <summary>
        /// Format Specialfolders changed within last week
        /// </summary>
        private const string LastWeek = "Changed Within Last Week";
        /// <summary>
        /// Format Specialfolders changed within last month
        /// </summary>
        private const string LastMonth = "Changed Within Last Month";

        /// <summary>
        /// Format Specialfolders changed within last 1 week
        /// </summary>
        private const string LastOneWeek = "Changed Within Last 7 days";
        /// <summary>
        /// Format Specialfolders changed within last 2 week
        /// </summary>
        private const string LastTwoWeek = "Changed Within Last 14 days";
        /// <summary>
        /// Format Specialfolders changed within last N day
        /// </summary>
        private const string LastNDays = "Changed Within Last N days";

        /// <summary>
        /// Stores the list of seperators to be used if the multivalue seperators are different for the source and target list
        /// </summary>
        List<string> _sourceSepereator;

        /// <summary>
        /// Stores the source column details
        /// </summary>
        List<DataColumn> _columns;

        /// <summary>
        /// Stores the list of source details of the import  task
        /// </summary>
        List<SourceStatisticsDetails> _sourceDetails;

        /// <summary>
        /// Stores the list of resolved users or groups
        /// </summary>
        List<string> _sourceResolveUsersOrGroups;

        /// <summary>
        /// Stores the list of unresolved users or groups
        /// </summary>
        List<string> _sourceUnResolveUsersOrGroups;

        /// <summary>
        /// Stores the list of target resolved users or groups
        /// </summary>
        List<string> _targetResolveUsersOrGroups;

        /// <summary>
        /// Stores the list of target unresolved users or groups
        /// </summary>
        List<string> _targetUnResolveUsersOrGroups;

        /// <summary>
        /// User ID and SID
        /// </summary>
        Dictionary<string, string> _userSIDList;

        /// <summary>
        /// Drive To UNC
        /// </summary>
        Dictionary<string, string> _driveToUncList;
        /// <summary>
        /// Dictionary for entry target files
        /// </summary>
        Dictionary<string, int> _entryAcitivityRows;

        /// <summary>
        ///A Reader that reads the activity log 
        /// </summary>
        OleDbDataReader _moveActivityReader;

        /// <summary>
        /// Determines whether the upload limit has been set
        /// </summary>
        bool _isSetUploadLimit;

        /// <summary>
        /// Determines whether the upload limit has been set
        /// </summary>
        int _actualUploadLimit;

        /// <summary>
        /// Table data for Table Import
        /// </summary>
        DataRow _rowImportedItems;

        /// <summary>
        /// Stores the file mapping values
        /// </summary>
        DataRow[] _fileMappingValues;

        /// <summary>
        /// Stores the folder mapping values
        /// </summary>
        DataRow[] _folderMappingValues;

        /// <summary>
        /// /_errorList
        /// </summary>
        DataTable _errorList;

        /// <summary>
        /// Metadata table
        /// </summary>
        DataTable _metadataTable;

        /// <summary>
        /// Store the number of successfully imported item
        /// </summary>
        DataTable _tableImportedItems;

        /// <summary>
        /// File Metadata Table
        /// </summary>
        DataTable _fileMetadataRuleTable;

        /// <summary>
        /// Data mapping settings
        /// </summary>
        MappingSettings _mappingSettings;

        /// <summary>
        /// Product Global settings
        /// </summary>
        ProductGlobalSettings _productglobalSettings;

        /// <summary>
        /// File Extended Properties
        /// </summary>
        NTFSAttributeReader _ntfsAttributeReader;

        /// <summary>
        /// user mapping settings
        /// </summary>
        List<MappingUsers> _userMappingValues;

        /// <summary>
        /// Domain mapping settings
        /// </summary>
        List<MappingDomains> _doaminMappingValues;

        /// <summary>
        /// Permission mapping settings
        /// </summary>
        List<MappingPermissions> _permissionMappingValues;

        /// <summary>
        /// Task entries manager
        /// </summary>
        TaskEntriesManager _runnerEntries;

        /// <summary>
        /// Task libraries manager
        /// </summary>
        TaskLibrariesManager _runnerLibraries;

        /// <summary>
        /// Task Statistics Manager
        /// </summary>
        TaskStatisticsManager _runnerListStatistics;

        /// <summary>
        /// NTFS Mapping
        /// </summary>
        NTFSMappingOptions _ntfsMappingOption;

        /// <summary>
        /// buffering Options
        /// </summary>
        TaskBufferingOptions _bufferingOption;

        /// <summary>
        /// Check Out option
        /// </summary>
        CheckedOutUserOptions _userCheckOutOption;

        /// <summary>
        /// File options
        /// </summary>
        ExistingFileSettingsOptions _fileOption;

        /// <summary>
        /// Folder options
        /// </summary>
        ExistingFolderSettingsOption _folderOverwriteOption;

        /// <summary>
        /// the document parser to parse the document including the common metadata and word count
        /// </summary>
        OpenXmlManager _openXmlManager;

        bool _applyImportConditionForFolders;

        /// <summary>
        /// Total Source Size of the migration
        /// </summary>
        double _totalSourceSize;

        /// <summary>
        /// Total Source Files of the migration
        /// </summary>
        double _totalSourceFiles;

        /// <summary>
        /// Total Source Folders of the migration
        /// </summary>
        double _totalSourceFolders;

        /// <summary>
        /// Total Users
        /// </summary>
        double _totalUsers;

        /// <summary>
        /// Processed Users
        /// </summary>
        double _processedUsers;

        #endregion

        #region Variables used for statistics generation in UI

        /// <summary>
        /// Determines whether the task has been cancelled or not
        /// </summary>
        bool _isTaskCancelled;
        /// <summary>
        /// Stores the number of entries that has error in move activty status
        /// </summary>
        int _moveErrors;
        /// <summary>
        /// Index value of the source item that is(or waiting for) processing
        /// </summary>
        int _sourceIndex;
        /// <summary>
        /// Stores the result from the dockit action
        /// </summary>
        int _actionResult;
        /// <summary>
        /// Count of overall errors that has occured
        /// </summary>
        int _overallErrors;
        /// <summary>
        /// Count of files that is ignored during migration, like the existing file that will not be overwritten
        /// </summary>
        int _filesIgnored;
        /// <summary>
        /// Count of folders that is ignored during migration like the existing folder that will not be overwritten
        /// </summary>
        int _foldersIgnored;
        /// <summary>
        /// Count of errors that occured while importing file
        /// </summary>
        int _fileImportErrors;
        /// <summary>
        /// Count of errors that occured while importing folders
        /// </summary>
        int _folderImportErrors;
        /// <summary>
        /// Percentage completed for the current selected source entry
        /// </summary>
        int _percentageCompleted;
        /// <summary>
        /// Stores the previous action result for retry logic
        /// </summary>
        int _previousActionResult;
        /// <summary>
        /// counter to hold the number of time before selecting static statistics generation
        /// </summary>
        int _samePreviousActionResultCount;
        /// <summary>
        /// Variable to calculate the count of item processed in the source
        /// </summary>
        long _importSourceCount;
        /// <summary>
        /// Stores the error size
        /// </summary>
        double _errorSize;
        /// <summary>
        /// Stores the ignored file size or folder size
        /// </summary>
        double _ignoredSize;
        /// <summary>
        /// Variable to calculate the progress index for the ui 
        /// </summary>
        double _processIndex;
        /// <summary>
        /// Stores the progress max index of the total size that needs to be uploaded
        /// </summary>
        double _processIndexMax;
        /// <summary>
        /// Stores the overall progress index
        /// </summary>
        double _overallProgressIndex;

        #region Import success log file stream

        /// <summary>
        /// activity log file stream writer
        /// </summary>
        StreamWriter _activityLogWriter;
        /// <summary>
        /// move activity log file stream writer
        /// </summary>
        StreamWriter _moveActivityLogWriter;
        /// <summary>
        /// error activity log file stream writer
        /// </summary>
        StreamWriter _errorActivityLogWriter;
        /// <summary>
        /// itemstaken activityset stream writer
        /// </summary>
        StreamWriter _itemsTakenActivityLogWriter;

        /// <summary>
        /// items tracker activity log file stream writer
        /// </summary>
        StreamWriter _itemsTracker;

        #endregion

        /// <summary>
        /// The product settings has to be initialted
        /// </summary>
        private ProductSettings _productSettings;

        /// <summary>
        /// Enumerate for holding export parameters and settings
        /// </summary>
        ExportResult _exportResult;

        /// <summary>
        /// Global Audange list
        /// </summary>
        Dictionary<string, SPGlobalAudience> _globalAudiences;

        /// <summary>
        /// LOB ID Cache Handler
        /// </summary>
        Dictionary<string, LobIDCache> _lobIDCacheHandler;

        /// <summary>
        /// Task validation activity set
        /// </summary>
        DataSet _taskValidationActivitySet;

        /// <summary>
        /// Task validation activity table
        /// </summary>
        DataTable _taskValidationActivityTable;

        /// <summary>
        /// Task validation library activity table
        /// </summary>
        DataTable _taskValidationLibraryActivityTable;

        /// <summary>
        /// Task validation library unmatched column table
        /// </summary>
        DataTable _taskValidationLibraryUnmatchedColTable;

        /// <summary>
        /// Task validation location activity table
        /// </summary>
        DataTable _taskValidationLocationActivityTable;

        /// <summary>
        /// retrieve and enumerate all the files inside the folder
        /// </summary>
        /// <param name="destinationFolder"></param>
        /// <param name="entryIndex"></param>
        /// <param name="metadata"></param>
        /// <param name="folderOption"></param>
        internal void EnumerateFiles(ListRemoteObject destinationFolder, int entryIndex, Dictionary<string, object> metadata, FolderOption folderOption)
        {
            if (CanProceed)
            {
                FileRequestHandler f = null;
                Dictionary<string, object> m = metadata;
                _actionName = "EnumerateFiles";
                _actionDestination = destinationFolder.GetUrl();
                UpdateRunnerUI(_actionName, entryIndex, UIUpdateState.Updating);

                try
                {
                    // destinationFolder.GetUrl() has already been called above, so this null check
                    // on the folder cannot prevent a NullReferenceException for a null folder.
                    if (destinationFolder != null && _destinationRequestManager != null)
                    {
                        f = new FileRequestHandler(this, destinationFolder, entryIndex, m, folderOption);

                        // The request is only queued here. Files are listed later by
                        // FileRequestHandler, so errors raised then are not caught here.
                        _destinationRequestManager.RequestAsync(RequestType.GetFiles, f, false, "");
                    }
                }
                catch (SoapException se)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "RetrieveAllFiles : {0} : {1}", new object[] { se.Detail != null ? se.Detail.InnerText : se.Message, destinationFolder.GetUrl() });

                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "RetrieveAllFiles : {0} : {1}", new object[] { e.Message, destinationFolder.GetUrl() });

                }
                finally
                {
                    f = null;
                }
            }
        }

        /// <summary>
        /// retrieve and enumerate all the folders inside the folder
        /// </summary>
        /// <param name="destinationFolder"></param>
        /// <param name="entryIndex"></param>
        /// <param name="metadata"></param>
        /// <param name="folderOption"></param>
        internal void EnumerateFolders(ListRemoteObject destinationFolder, int entryIndex, Dictionary<string, object> metadata, FolderOption folderOption)
        {
            if (CanProceed)
            {
                FolderRequestHandler f = null;
                Dictionary<string, object> m = metadata;
                _actionName = "EnumerateFolders";
                _actionDestination = destinationFolder.GetUrl();
                UpdateRunnerUI(_actionName, entryIndex, UIUpdateState.Updating);

                try
                {
                    if (destinationFolder != null && _destinationRequestManager != null)
                    {
                        f = new FolderRequestHandler(this, destinationFolder, entryIndex, m, folderOption);
                        // The request is only queued here. Folders are listed later by
                        // FolderRequestHandler, outside this try block.
                        _destinationRequestManager.RequestAsync(RequestType.GetFolders, f, false, "");

                    }
                }
                catch (SoapException se)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "RetrieveAllFolders : {0} : {1}", new object[] { se.Detail != null ? se.Detail.InnerText : se.Message, destinationFolder.GetUrl() });

                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "RetrieveAllFolders : {0} : {1}", new object[] { e.Message, destinationFolder.GetUrl() });

                }
                finally
                {
                    f = null;
                }

            }
        }



        /// <summary>
        /// Validate Fields for local caching
        /// </summary>
        /// <param name="listDetailsCache"></param>
        /// <param name="list"></param>
        internal void ValidateFieldsForLocalCaching(ref ListDetailsCache listDetailsCache, ref List list)
        {
            if (listDetailsCache != null && list != null)
            {

                try
                {

                    foreach (Field f in listDetailsCache.ValidFields)
                    {
                        string fieldName = string.Empty;
                        try
                        {

                            fieldName = f.GetTitle();

                            // f.GetTitle() is called before the null check, so a null field throws
                            // inside the inner try and is logged without stopping the loop.
                            if (f != null && f.GetNeedToPerfromLocalCaching())
                            {
                                // Field is both key and value, so adding the same field twice
                                // throws. That duplicate is logged and the remaining fields
                                // continue.
                                listDetailsCache.LocalCachingFields.Add(f, f);

                            }

                        }
                        catch (Exception e)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.ValidationLogSource(), "ValidateFieldsForLocalCaching : {0}", new object[] { "Error adding local caching field : ", fieldName, e.Message });

                        }
                    }
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.ValidationLogSource(), "ValidateFieldsForLocalCaching : {0}", e.Message);

                }



            }

        }

        /// <summary>
        /// Determines whether [includes advanced column for import] [the specified valid fields].
        /// </summary>
        /// <param name="validFields">The valid fields.</param>
        /// <returns>
        ///   <c>true</c> if [includes advanced column for import] [the specified valid fields]; otherwise, <c>false</c>.
        /// </returns>
        bool DoesIncludeAdvancedColumnImport(System.Collections.ObjectModel.ReadOnlyCollection<Field> validFields)
        {
            bool o = false;
            try
            {
                foreach (Field f in validFields)
                {
                    // The "AX:" prefix on an internal name marks advanced columns. One match is
                    // enough to return true.
                    if (f.GetInternalName().StartsWith("AX:", StringComparison.InvariantCultureIgnoreCase))
                    {
                        o = true;
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                // Any error during the scan is treated as if no advanced column exists.
                o = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "DoesIncludeAdvancedColumnImport : {0}", e.Message);

            }
            return o;

        }

        /// <summary>
        /// Performs the local caching.
        /// </summary>
        /// <param name="listDetailsCache">The list details cache.</param>
        void PerformLocalCaching(ref ListDetailsCache listDetailsCache)
        {
            try
            {
                if (listDetailsCache != null)
                {
                    foreach (Field f in listDetailsCache.LocalCachingFields.Values)
                    {
                        try
                        {
                            _actionName = ProtectedStrings.LocalCachingActionName();
                            _actionDisplayName = ProtectedStrings.LocalCachingActionDisplayName();
                            _actionSource = f.GetTitle();
                            _actionDestination = _taskRunUpdationPath;
                            UpdateRunnerUI(_actionName, UIUpdateState.Updating);

                            // Each field caches into the task run updation path. If one field
                            // fails, it is logged and the others still run.
                            f.PerformLocalCaching(_taskRunUpdationPath);
                        }
                        catch (Exception e)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "PerformLocalCaching : {0}", new object[] { f.GetFieldName(), listDetailsCache.List.GetUrl(), e.Message });
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "PerformLocalCaching : {0}", e.Message);
            }
        }

        /// <summary>
        /// Gets the global audiences.
        /// </summary>
        /// <value>The global audiences.</value>
        public Dictionary<string, SPGlobalAudience> GlobalAudiences
        {
            get
            {
                return _globalAudiences;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [use distinuguished name for security distribution group in SP2010].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [use distinuguished name for security distribution group in SP2010]; otherwise, <c>false</c>.
        /// </value>
        public bool UseDistinuguisedNameForSecurityDistributionGroupInSP2010
        {
            get
            {
                return _useDistinuguisedNameForSecurityDistributionGroupInSP2010;
            }
            set
            {
                _useDistinuguisedNameForSecurityDistributionGroupInSP2010 = value;
            }
        }

        /// <summary>
        /// Loads the global audience.
        /// </summary>
        internal void LoadGlobalAudience()
        {
            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
            {
                // The dictionary is recreated only when the updater can update system metadata.
                // Otherwise _globalAudiences keeps its earlier value, possibly null, and
                // GetAudienceCompiledValue then skips the audience pass.
                _globalAudiences = new Dictionary<string, SPGlobalAudience>();
                try
                {
                    SPGlobalAudience[] audiences = null;
                    audiences = _x64updater.LoadGlobalAudience();
                    if (audiences != null)
                    {
                        foreach (SPGlobalAudience audience in audiences)
                        {

                            // Keys are lower-cased audience names. Two audiences whose names
                            // differ only by case make Add throw, and the catch then abandons the
                            // rest of the load with the dictionary only partly filled.
                            _globalAudiences.Add(audience.AudienceName.ToLowerInvariant(), audience);

                        }
                    }
                }
                catch (Exception e)
                {

                    string logMessage = ProtectedStrings.GlobalAudienceLoadErrorPrefix() + _list.GetSite().GetUrl() + ProtectedStrings.GlobalAudienceLoadErrorSuffix();

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "LoadGlobalAudience : {0} : {1}", new object[] { logMessage, e.Message });

                }
            }
        }

        /// <summary>
        /// Gets the audience compiled value.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="compiledValue">The compiled value.</param>
        /// <returns></returns>
        internal string GetAudienceCompiledValue(string value, out string compiledValue)
        {

            string o = string.Empty;
            string spgREsults = string.Empty;
            string otherResults = string.Empty;
            string rawValue = string.Empty;
            List<string> userGroups = new List<string>();
            List<string> unProcessed = new List<string>();

            try
            {
                // A value wrapped in the RPC multi-value delimiter at both ends is split as an RPC
                // multi-value string. Anything else is split on semicolons, and empty pieces are
                // kept and skipped later by the Trim checks.
                if (value.StartsWith(ProtectedStrings.RpcMultiValueDelimiter()) && value.EndsWith(ProtectedStrings.RpcMultiValueDelimiter()))
                {
                    userGroups.AddRange(RpcText.SplitRpcMultiValueString(value));
                }
                else
                {
                    userGroups.AddRange(value.Split(new char[] { ';' }));
                }

            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "GetAudienceCompiledValue : {0}", new object[] { ProtectedStrings.AudienceSplitError(), e.Message });

            }

            try
            {
                // Resolution runs in three passes: site users, then global audiences, then
                // directory paths. Each pass iterates a snapshot (ToArray) because it removes
                // matched entries from userGroups. Whatever is left unmatched after all three
                // passes ends up in unProcessed.
                foreach (string u in userGroups.ToArray())
                {

                    string xmlstring = ProtectedStrings.NoValue();
                    if (u.Trim() != string.Empty)
                    {

                        // A null result or a result equal to NoValue counts as unresolved here.
                        // The entry stays in userGroups so the later passes can still try it as an
                        // audience or a directory object.
                        Dictionary<string, string> result = _list.GetSite().ResolveUser(u.Trim(), UserIDQueryType.UDN, true);
                        if (result != null)
                        {
                            xmlstring = result[ProtectedStrings.ResolvedUserKey()].ToString();
                        }

                        if (xmlstring != ProtectedStrings.NoValue())
                        {
                            userGroups.Remove(u);
                            // Resolved user names are collected in rawValue with a trailing
                            // separator after each one. Three users give three separators and no
                            // leading one.
                            rawValue = rawValue + u.Trim() + ProtectedStrings.AudienceSeparator();
                            
                        }
                        else
                        {
                            unProcessed.Add(u);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "GetAudienceCompiledValue : {0}", new object[] { ProtectedStrings.AudienceUserResolveError(), e.Message });

            }

            try
            {

                if (_globalAudiences != null)
                {
                    foreach (string u in userGroups.ToArray())
                    {
                        string aid = ProtectedStrings.NoValue();
                        if (u.Trim() != string.Empty )
                        {
                            // Audience keys were stored lower-cased in LoadGlobalAudience, so the
                            // lookup lower-cases too, which makes the match case-insensitive.
                            string am = u.ToLowerInvariant().Trim();
                            if (_globalAudiences.ContainsKey(am))
                            {
                                aid = _globalAudiences[am].AudienceID;
                            }
                            if (aid != ProtectedStrings.NoValue())
                            {
                                // An entry the user pass could not resolve was added to
                                // unProcessed. It has to be taken out again once a later pass
                                // matches it, or it would be reported as unresolved even though it
                                // was stored.
                                if (unProcessed.Contains(u))
                                {
                                    unProcessed.Remove(u);
                                }

                                userGroups.Remove(u);
                                if (string.IsNullOrEmpty(spgREsults))
                                {
                                    spgREsults = aid.Trim();
                                }
                                else
                                {
                                    spgREsults = spgREsults + ProtectedStrings.AudienceSeparator() + aid.Trim();
                                }
                            }
                            else if (!unProcessed.Contains(u))
                            {
                                unProcessed.Add(u);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "GetAudienceCompiledValue : {0}", new object[] { ProtectedStrings.GlobalAudienceMatchError(), e.Message });
            }




            try
            {
                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                {

                    foreach (string u in userGroups.ToArray())
                    {

                        string em = ProtectedStrings.NoValue();
                        if (u.Trim() != string.Empty )
                        {

                            em = _x64updater.GetADsPath(u.Trim());

                            if (string.IsNullOrEmpty(em)==false )
                            {
                                // The ADs path prefix is cut off by a fixed seven characters. This
                                // leaves the distinguished name that is joined into otherResults.
                                if (em.StartsWith(ProtectedStrings.AdsPathPrefix(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    em = em.Substring(7);
                                }

                                try
                                {
                                    // On major server version 14, plain names are stored in place
                                    // of distinguished names unless
                                    // UseDistinuguisedNameForSecurityDistributionGroupInSP2010 is
                                    // set. If the version check throws, the distinguished name is
                                    // kept.
                                    if (_list.GetSite().GetServerVersion().GetMajorVersion() == 14 && _useDistinuguisedNameForSecurityDistributionGroupInSP2010 == false)
                                    {
                                        em = u.Trim();
                                    }

                                }
                                catch (Exception e)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.AudienceVersionLogSource(), "GetAudienceCompiledValue : {0}", new object[] { ProtectedStrings.ServerVersionCheckError(), e.Message });
                                }

                                if (unProcessed.Contains(u))
                                {
                                    unProcessed.Remove(u);
                                }
                                userGroups.Remove(u);
                                if (string.IsNullOrEmpty(otherResults))
                                {
                                    otherResults = em.Trim();
                                }
                                else
                                {
                                    otherResults = otherResults + ProtectedStrings.DistinguishedNameSeparator() + em.Trim();
                                }

                            }
                            else if (unProcessed.Contains(u) == false)
                            {
                                unProcessed.Add(u);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LogSource(), "GetAudienceCompiledValue : {0}", new object[] { ProtectedStrings.AdsPathResolveError(), e.Message });

            }

            // The compiled value always has three sections, audience IDs, distinguished names and
            // raw user names, with a section separator after the first two. Empty sections stay in
            // place, so if nothing resolves the result is just the two separators.
            o = string.Empty;
            if (string.IsNullOrEmpty(spgREsults)==false)
            {
                o += spgREsults;
            }
            o += ProtectedStrings.AudienceSectionSeparator();

            if (string.IsNullOrEmpty(otherResults) == false)
            {
                o += otherResults;
            }
            o += ProtectedStrings.AudienceSectionSeparator();

            if (string.IsNullOrEmpty(rawValue) == false)
                o += rawValue;

            compiledValue = o;
            // The return value lists the entries nobody could resolve. The value to store goes out
            // through compiledValue.
            return string.Join(ProtectedStrings.UnresolvedSeparator(), unProcessed.ToArray());
        }

        /// <summary>
        /// Sets the metadata value for BDC.
        /// </summary>
        /// <param name="oremoteObject">The oremote object.</param>
        /// <param name="ofield">The ofield.</param>
        /// <param name="ovalue">The ovalue.</param>
        /// <param name="compiledValue">The compiled value.</param>
        /// <returns></returns>
        internal string SetMetadataValueForBDC(RemoteObject oremoteObject, Field ofield, string ovalue, out string compiledValue)
        {

            string o = null;
            string internalName = null;
            RemoteObject remoteObject = null;
            Field field = null;
            compiledValue = string.Empty;

            string value = string.Empty;
            string filter = string.Empty;
            string queryValue = string.Empty;



            try
            {
                remoteObject = oremoteObject;
                field = ofield;
                value = ovalue;

                // The field is first written with the raw query value, or with the whole value
                // when no filter is present. This way something is stored even if compiling the
                // business-data value below yields nothing.
                if (GetLobFilterAndQueryValue(ovalue, out filter, out queryValue))
                {
                    SetBusinessDataValue(remoteObject, field.GetName(), queryValue);
                }
                else
                {
                    SetBusinessDataValue(remoteObject, field.GetName(), value);
                }

                // Compilation is given the untouched input value, not the extracted query value.
                compiledValue = field.GetBdcCompiledValue(value);


                if (string.IsNullOrEmpty(compiledValue) == false)
                {
                    value = compiledValue;
                    internalName = field.GetBdcFieldInternalName();

                    // API mode 1 lists take the RPC form of the business-data internal name.
                    if (field.GetParentList() != null && field.GetParentList().GetApiMode() == 1)
                    {
                        internalName = RpcText.GetRpcInternalName(field.GetBdcFieldInternalName());
                    }

                    SetBusinessDataValue(remoteObject, internalName, value);

                    // The input is parsed again so the filter and query value can be used for the
                    // entity lookup.
                    GetLobFilterAndQueryValue(ovalue, out filter, out queryValue);
                    if (string.IsNullOrEmpty(filter) == false)
                    {
                        EntityInstanceCollection collection = field.FindEntityInstances(filter, queryValue);

                        if (collection != null)
                        {
                            foreach (EntityInstance erecord in collection)
                            {

                                foreach (KeyValuePair<string, object> pair in erecord.FieldValues)
                                {


                                    if (string.Equals(pair.Key, field.GetBdcDisplayFieldName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        compiledValue = pair.Value == null ? "" : pair.Value.ToString();

                                        // Only the exact type ListDataRemoteObject receives the
                                        // display value as it is. Otherwise it also gets the bare
                                        // value when the request protocol type is above 2, and on
                                        // older protocols it gets the business-data prefix in
                                        // front.
                                        if (typeof(ListDataRemoteObject).Equals(remoteObject.GetType()))
                                        {
                                            value = compiledValue;
                                        }
                                        else if ((int)(field.GetParentList().GetSite().RequestManager.GetProtocolType()) > 2)
                                        {
                                            value = compiledValue;
                                        }
                                        else
                                        {
                                            value = ProtectedStrings.BusinessDataValuePrefix() + compiledValue;
                                        }
 
                                        SetBusinessDataValue(remoteObject, field.GetName(), value);

                                    }
                                    // Related-field keys are stored URL-encoded, so the entity
                                    // field name is encoded before the lookup.
                                    string encodedKey = HttpUtility.UrlEncode(pair.Key);

                                    if (field.GetBdcRelatedFields().ContainsKey(encodedKey))
                                    {
                                        string fstln = string.Empty;
                                        string fname = string.Empty;

                                        fname = field.GetBdcRelatedFields()[encodedKey];
                                        if (field.GetParentList() != null)
                                        {
                                            foreach (Field f in field.GetParentList().GetFields())
                                            {
                                                try
                                                {
                                                    // The business-data field itself is skipped. Only
                                                    // the first other field with a matching name,
                                                    // compared case-insensitively, receives the related
                                                    // value.
                                                    if (f.Equals(field) == false)
                                                    {
                                                        if (string.Equals(fname, f.GetName(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            if (typeof(ListItemRemoteObject).Equals(remoteObject.GetType()))
                                                            {
                                                                SetMetadataValue(remoteObject, f, pair.Value == null ? "" : pair.Value.ToString(), out fstln);
                                                            }
                                                            else
                                                            {
                                                                SetMetadataValue(remoteObject, f, pair.Value == null ? "" : pair.Value.ToString(), out fstln);
                                                            }
                                                            break;
                                                        }
                                                    }

                                                }
                                                catch (Exception e)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.MetadataLogSource(), "SetMetadataValueForBDC : {0}", new object[] { ProtectedStrings.RelatedFieldUpdateError(), e.Message });

                                                }
                                            }
                                        }
                                    }

                                }
                            }
                        }
                    }
                }


            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.MetadataLogSource(), "SetMetadataValueForBDC : {0}", e.Message);
            }
            // This always returns null. Results come back through compiledValue and the writes
            // made on remoteObject.
            return o;


        }

        /// <summary>
        /// Sets the business data value.
        /// </summary>
        /// <param name="remoteObject">The remote object.</param>
        /// <param name="internalName">Name of the internal.</param>
        /// <param name="compiledValue">The compiled value.</param>
        internal void SetBusinessDataValue(RemoteObject remoteObject, string internalName, string compiledValue)
        {
            // Types are compared exactly, so subclasses of these remote object types are ignored
            // and nothing is written for them.
            if (typeof(ListItemRemoteObject).Equals(remoteObject.GetType()))
            {
                ((ListItemRemoteObject)remoteObject).SetPropertyValue(internalName, compiledValue);
            }

            else if (typeof(ListRemoteObject).Equals(remoteObject.GetType()))
            {
                ((ListRemoteObject)remoteObject).SetPropertyValue(internalName, compiledValue);
            }

        }

        /// <summary>
        /// GetLobFilterAndQueryValue
        /// </summary>
        /// <param name="content"></param>
        /// <param name="filter"></param>
        /// <param name="queryValue"></param>
        /// <returns></returns>
        internal static bool GetLobFilterAndQueryValue(string content, out string filter, out string queryValue)
        {

            // Null content throws NullReferenceException on StartsWith, outside both try blocks,
            // so callers must pass a non-null string.
            bool o = false;
            filter = string.Empty;
            queryValue = string.Empty;


            // Two content forms are accepted. One is prefix + filter + suffix + query value, where
            // the offset 7 assumes the prefix and the suffix are both seven characters long. The
            // other is "filter:query". For "City:Paris" the filter is "City" and the query value
            // is "Paris". The split happens at the first colon, so any later colons stay in the
            // query value.
            if (content.StartsWith(ProtectedStrings.LobFilterPrefix(), StringComparison.InvariantCultureIgnoreCase) && content.LastIndexOf(ProtectedStrings.LobFilterSuffix(), StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                try
                {

                    int lpos = content.LastIndexOf(ProtectedStrings.LobFilterSuffix(), StringComparison.InvariantCultureIgnoreCase);

                    // The query value is everything after the last occurrence of the suffix.
                    // Taking the last match lets the filter text itself contain the suffix
                    // sequence.
                    queryValue = content.Substring(lpos + 7);
                    // If the suffix is found inside the first seven characters, lpos - 7 goes
                    // negative and Substring throws. The catch below then logs it and the method
                    // returns false with empty outputs.
                    filter = content.Substring(7, lpos - 7);
                    o = true;

                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LobLogSource(), "GetLobFilterAndQueryValue : {0} : {1}", new object[] { ProtectedStrings.LobFilterParseError(), e.Message });
                }

            }
            else
            {
                try
                {
                    // Content with no colon leaves both outputs empty and returns false. Callers
                    // then treat the whole content as a plain value.
                    int currValue = content.IndexOf(':');
                    if (currValue > -1)
                    {
                        filter = content.Substring(0, currValue);
                        queryValue = content.Substring(currValue + 1);
                        o = true;
                    }
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LobLogSource(), "GetLobFilterAndQueryValue : {0} : {1}", new object[] { ProtectedStrings.LobColonParseError(), e.Message });
                }
            }


            return o;
        }

        /// <summary>
        /// Gets the property ID compiled value.
        /// </summary>
        /// <param name="content">The content.</param>
        /// <param name="compiledValue">The compiled value.</param>
        /// <param name="details">The details.</param>
        /// <returns></returns>
        internal string GetPropertyIDCompiledValue(Field field, string content, out string compiledValue, out LobSystemDetails details)
        {

            string o = string.Empty;

            compiledValue = string.Empty;
            details = null;

            string filter;
            string queryValue;

            LobIDCache cacheObj = null;

            try
            {
                // Null or blank content returns empty with no details, and callers get the same
                // empty result as on success.
                if (content != null && content.Trim() != string.Empty)
                {

                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                    {

                        if (GetLobFilterAndQueryValue(content, out filter, out queryValue))
                        {
                            // The cache is keyed by site, list, field and the full raw content string, filter included.
                            // Identical content for the same field reuses its compiled value and details without
                            // asking the updater again.
                            string cacheKey = field.GetParentList().GetSite().GetUrl() + "\n" + field.GetParentList().GetID().ToString() + "\n" + field.GetName() + "\n" + content;
                            if (_lobIDCacheHandler != null && _lobIDCacheHandler.ContainsKey(cacheKey))
                            {
                                cacheObj = _lobIDCacheHandler[cacheKey];
                                compiledValue = cacheObj.CompiledValue;
                                details = cacheObj.Details;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LobLogSource(), "GetPropertyIDCompiledValue : {0} : {1}", new object[] { ProtectedStrings.LobCacheHit(), content });
                            }
                            else
                            {
                                details = _x64updater.GetPropertyID(field.GetParentList().GetSite().GetUrl(), field.GetParentList().GetID().ToString(), field.GetName(), filter, queryValue, out o);

                                // A result is cached only when all key parts are present. Failed
                                // lookups are not cached, so they are retried on every call.
                                if (details != null && details.PropertyFieldName != null && details.PropertyFieldKey != null && details.EncodedPropertyFieldKey != null)
                                {
                                    compiledValue = details.EncodedPropertyFieldKey;

                                    if (_lobIDCacheHandler == null)
                                    {
                                        _lobIDCacheHandler = new Dictionary<string, LobIDCache>();
                                    }

                                    if (_lobIDCacheHandler != null && _lobIDCacheHandler.ContainsKey(cacheKey) == false)
                                    {
                                        _lobIDCacheHandler.Add(cacheKey, new LobIDCache(compiledValue, details));
                                    }
                                }
                                else
                                {
                                    // o carries the updater's message when it is called, and here
                                    // that message is wrapped into the field error. An empty
                                    // return means success.
                                    o = ProtectedStrings.PropertyIDErrorPrefix() + field.GetTitle() + ProtectedStrings.PropertyIDErrorMiddle() + o + ProtectedStrings.PropertyIDErrorSuffix();
                                }
                            }
                        }
                        else
                        {
                            o = ProtectedStrings.InvalidLobValuePrefix() + field.GetTitle() + ProtectedStrings.FieldMessageSuffix();
                        }
                    }
                    else
                    {
                        o = ProtectedStrings.MetadataUpdaterUnavailablePrefix() + field.GetTitle() + ProtectedStrings.FieldMessageSuffix();
                    }
                }

            }
            catch (Exception e)
            {
                compiledValue = string.Empty;
                o = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.LobLogSource(), "GetPropertyIDCompiledValue : {0} : {1}", new object[] { ProtectedStrings.PropertyIDCompileError(), e.Message });
            }

            return o;
        }

        /// <summary>
        /// Gets the encoded property ID.
        /// </summary>
        /// <param name="propertyID">The property ID.</param>
        /// <returns></returns>
        internal string GetEncodedPropertyID(string propertyID)
        {
            // Returns empty when the updater is unavailable or when encoding throws.
            string encodedPropertyID = string.Empty;

            try
            {
                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                {
                    encodedPropertyID = _x64updater.GetEncodedPropertyID(propertyID);
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ProtectedStrings.MetadataLogSource(), "GetEncodedPropertyID : {0}: {1}", new object[] { ProtectedStrings.EncodedPropertyIDError(), e.Message });
            }

            return encodedPropertyID;
        }
        #endregion
    }
}
