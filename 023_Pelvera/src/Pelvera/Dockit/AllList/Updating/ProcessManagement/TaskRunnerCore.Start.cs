/*
 * Runs the start-up half of an update task: the constructor prepares library settings and per-item
 * counters, PrepareUpdateProcess resets tracking, and BeginUpdateProcess loads mapping, metadata
 * and source counts before items are processed. Metadata comes from an external file (paged when a
 * batch file doubles as the lookup file, read whole otherwise) or from custom metadata when no
 * file is set. Exceptions in the two loading steps are logged, not rethrown, so the run continues
 * with whatever counts were set. The many fields hold per-run and per-item state shared with other
 * parts of this partial class.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Data;
using System.Data.OleDb;
using Dmxml;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ServiceManagement.ListService;
using Pelvera.SharePoint.Remoting.ServiceManagement.UserGroupService;
using Pelvera.SharePoint.Remoting.ServiceManagement.WebService;
using Pelvera.SharePoint.Remoting.ServiceManagement.PeopleService;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.AllList.Updating.ClientControlCore;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.AllList.Updating.SPClientManagement;
using Pelvera.XPlica.Exporting.XPlicaWeb12;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaUser12;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaAlert12;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using TaskRunnerStatusUpdateEventSource = Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Holds function definitions used by the task; starts empty and is filled elsewhere in the
        /// class.
        /// </summary>
        private System.Data.DataTable _functionTable = new System.Data.DataTable();
        private System.Data.DataTable _errorList = new System.Data.DataTable();

        private string _importConditionQuery = string.Empty;
        private string _deleteConditionQuery = string.Empty;

        private string function = string.Empty;
        private string result = string.Empty;
        List<string> FunctionList = new List<string>();
        /// <summary>
        /// Five fixed function names taken from the i members, kept in this order for matching
        /// elsewhere.
        /// </summary>
        string[] dayFunctionList = new string[] { i.zu(), i.zv(), i.zw(), i.ug(), i.zx() };

        /// <summary>
        /// Matching ignores case, so function text in any casing is recognised.
        /// </summary>
        Regex regexFunction = new Regex(i.zy(), RegexOptions.IgnoreCase);
        /// <summary>
        /// Characters stripped from both ends of values: double quotes, forward slashes and spaces.
        /// </summary>
        char[] trimCharater = new char[] { '"', '/', ' ' };
        string _destinationPath = string.Empty;
        string _sourceDomainUserName = string.Empty;

        string _doesMetadataFileExists = string.Empty;
        string _verifySystemDateUpdate = "";
        string _verifySystemUserUpdate = "";

        string _prepareInternalRuleError = "";

        string _referenceColumnDisplayName = "";
        string _referenceValue = "";

        string _createdChangedFromColumnName = string.Empty;
        string _modifiedChangedFromColumnName = string.Empty;
        List<ChangedColumn> _columnList = new List<ChangedColumn>();

        string _previousBaseUrl = string.Empty;

        string _referenceColumnInternalName = "", _actionColumn = "", _actionValue = "", _attachmentColumn = "", _attachmentValue = "";
        ItemActionOptions _action = ItemActionOptions.UpdateOrCreate;

        FolderDeleteOption _deleteOption = FolderDeleteOption.None;

        /// <summary>
        /// Defaults to true until task settings or processing change it.
        /// </summary>
        bool _useDistinuguisedNameForSecurityDistributionGroupInSP2010 = true;

        // rename

        string _newName = string.Empty, _newFolder = string.Empty;

        bool _doesRuleAllowToValidate = true;

        /// <summary>
        /// Local times default to the current time at construction, while UTC counterparts default
        /// to DateTime.MinValue.
        /// </summary>
        DateTime _fileTimeCreated = DateTime.Now, _fileTimeCreatedUtc = DateTime.MinValue;
        DateTime _fileTimeLastModified = DateTime.Now, _fileTimeLastModifiedUtc = DateTime.MinValue;
        DateTime _folderTimeCreated = DateTime.Now, _folderTimeCreatedUtc = DateTime.MinValue;
        DateTime _folderTimeLastModified = DateTime.Now, _folderTimeLastModifiedUtc = DateTime.MinValue;

        /// <summary>
        /// Creator and modifier ids for files start at the value of i.kp() rather than empty.
        /// </summary>
        string _fileCreatedById = i.kp(), _fileModifiedById = i.kp();
        string _fileCreatedBy = string.Empty, _fileModifiedBy = string.Empty;
        string _fileCreatedByLoginName = string.Empty, _fileModifiedByLoginName = string.Empty;
        string _fileType = string.Empty, _fileContentType = string.Empty, _fileApprovalStatus = string.Empty;
        string _fileApproverComments = string.Empty, _fileCheckInComment = string.Empty;
        string _fileName = string.Empty, _fileContentTypeName = string.Empty;

        DateTime _folderCreatedTime = DateTime.Now, _folderModifiedTime = DateTime.MinValue;
        string _folderName = string.Empty;
        string _folderCreatedUser = string.Empty, _folderModifiedUser = string.Empty;
        string _folderContentTypeName = string.Empty, _folderApprovalStatus = string.Empty;

        string _itemCreatedBy = string.Empty, _itemModifiedBy = string.Empty;

        string _listType = string.Empty, _baseType = string.Empty;

        string _folderCreatedById = i.kp(), _folderModifiedById = i.kp();
        string _folderCreatedBy = string.Empty, _folderModifiedBy = string.Empty;
        string _folderCreatedByLoginName = string.Empty, _folderModifiedByLoginName = string.Empty;
        string _folderExtension = string.Empty, _folderContentType = string.Empty;

        string _metadataErrorDescription = "", _contentTypeErrorDescription = "";
        string _contentApprovalStatusErrorDescription = "", _createdDateErrorDescription = "", _modifiedDateErrorDescription = "";
        string _createdByErrorDescription = "", _modifiedByErrorDescription = "";

        Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType _contentApprovalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Undefined;
        string _contentApprovalStatusComment = "";


        private TaskRunnerStatusUpdateEventSource _eventSource = new TaskRunnerStatusUpdateEventSource();

        private string _previousActionSource = string.Empty;
        private string _previousActionDestination = string.Empty;
        string _actionBaseUrl = "", _actionReferenceValue = "";

        bool _canIncludeInOverallProgress = true;

        /// <summary>
        /// Base construction stores task identity, credentials, authentication mode and cookies;
        /// library settings and the item count set are then initialised before the statistics
        /// manager instance is created.
        /// </summary>
        public TaskRunnerCore(string taskName, string taskType, System.Net.ICredentials destinationCredential, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode authentication, System.Net.CookieContainer cookieContainer)
            : base(taskName, taskType, destinationCredential, authentication, cookieContainer)
        {
            this.InitializeLibrarySettings();
            this.InitializeListItemProcessCountSet();

            Pelvera.Windows.Application.Usage.ProductStatisticsManager.CreateInstance();
        }

        internal override void Initialize()
        {

        }

        /// <summary>
        /// Clears earlier track entries before recording counts again, so counts from a previous
        /// run are not mixed into this one.
        /// </summary>
        internal override bool PrepareUpdateProcess()
        {
            this.ClearTrackEntries();
            this.TrackListItemProcessCount();

            return true;
        }

        /// <summary>
        /// Mapping settings are rebuilt on each call from the current task settings, replacing any
        /// earlier instance.
        /// </summary>
        internal override bool BeginUpdateProcess()
        {
            _mappingSettings = Pelvera.DMS.Controls.MappingSettings.CreateInstance("", false);
            _mappingSettings.MetadataSettings = _taskSettings.GetTaskMetadataSettings();
            _mappingSettings.ColumnMapping = _taskSettings.GetTaskColumnMappingSettings();

            try
            {
                if (_taskSettings.Lookup.MetadataFile != "")
                {
                    // A configured metadata file clears this marker; without a file it is set to
                    // the value of i.zq() before custom metadata is read.
                    _doesMetadataFileExists = "";

                    if (_taskSettings.IsBatchFileUsedAsLookupFile == true)
                    {
                        // The paged reader also sets _importSourceCount through its out parameter.
                        this.ReadExternalMetadataTableAsPage(out _importSourceCount);
                    }
                    else
                    {
                        this.ReadExternalMetadataTable();
                    }
                }
                else
                {
                    _doesMetadataFileExists = i.zq();
                    this.ReadCustomMetadata();
                }
            }
            catch (Exception ex)
            {
                // Any failure while loading metadata is written to the error log and processing
                // goes on.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.zr(), i.zs(), ex.Message);
            }

            try
            {
                // Only the two task types compared here read the total row count from the update
                // items; for these it replaces any count set by the paged metadata read.
                if ((_taskType == i.к()) || _taskType == i.л())
                {
                    string strErrorMessage = string.Empty;
                    _importSourceCount = _taskSettings.UpdateItems.GetTotalRowCount(out strErrorMessage);

                    // A count of -1 is treated as an error only when a message came back; -1 with
                    // an empty message is kept as the count.
                    if ((_importSourceCount == -1) && !string.IsNullOrEmpty(strErrorMessage))
                    {
                        // Thrown only to reach the catch below, which logs the message and
                        // continues.
                        throw new Exception(strErrorMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.zr(), i.zt(), ex.Message);
            }

            // Counts are tracked again because metadata loading and row counting may have changed
            // them since PrepareUpdateProcess.
            this.TrackListItemProcessCount();
            this.PrepareMetadataRuleTableStructure();

            // Reset to -1 so no source row counts as processed yet.
            _importSourceIndex = -1;
            // Each source item's share of overall progress in percent; 1.0 forces floating-point
            // division, so 4 items give 25 and 200 items give 0.5, where integer division would
            // give 0.
            _overallProgressIndex = 1.0 / (_importSourceCount) * 100;
            return true;
        }
    }
}
