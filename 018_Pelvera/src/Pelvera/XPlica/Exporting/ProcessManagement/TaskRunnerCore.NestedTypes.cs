/*
 * Declares small enums and a delegate nested in TaskRunnerCore, plus plain data holders for list,
 * item and page export. The enums name the outcomes of metadata rule checks and export runs, the
 * UI progress stages, and which side or origin a value comes from. LookupStructure pairs a source
 * list with one of its lookup fields. SelfLookupHandler holds the identity, version and paths of
 * the current item. WebPartManager groups a source and target web and list with per-file details
 * kept in FileWebParts. The holders only store values and run no logic beyond field defaults.
 */
using System;
using System.Web.UI;
using System.Windows;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Web.Services;
using System.Data.OleDb;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Security.Cryptography;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Mail;

using Pelvera.DMS;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.General;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.SOM;

using WF.RaltaTix.Cloud.Exporting;
using WF.RaltaTix.Cloud.Exporting.Source;
using WF.RaltaTix.Cloud.Exporting.Destination;
using WF.RaltaTix.Cloud.Exporting.Destination.Connector;
using WF.RaltaTix.Cloud.Exporting.Destination.SpfxWpPage.Model;
using WF.RaltaTix.Cloud.Exporting.ProcessManagement.Manager;
using WF.RaltaTix.Cloud.Exporting.ProcessManagement.EventsManager;

using SP = Microsoft.SharePoint.Client;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase , ITaskRunner 
    {
        /// <summary>
        /// Tells a loop whether to go on with the next element or stop; None means neither was
        /// chosen.
        /// </summary>
        internal enum ProcessState
        {
            None,
            Continue,
            Break
        }

        #region Validate Metadata Record

        /// <summary>
        /// Keeps a failure to evaluate a rule apart from the rule simply not being met.
        /// </summary>
        private enum MetadataRuleValidationResult
        {
            NotSatisfied,
            Satisfied,
            ErrorOccurred
        }

        /// <summary>
        /// The first three stages take the default values 0, 1 and 2.
        /// </summary>
        public enum UIUpdateState
        {
            Calculation,
            Migration,
            Updating,
            // No stage: the row's status index .ExportWeb sets after a page check-in (as .ExportProcess sets -1 for an unavailable item).
            Undefined = -1
        }

        /// <summary>
        /// Says whether a metadata value comes from the SharePoint item itself or from a lookup.
        /// </summary>
        private enum AssignMetadataFrom
        {
            SharePoint,
            LookUp
        }
        /// <summary>
        /// Selects the source or the destination SharePoint side.
        /// </summary>
        private enum SharePointEnvironment
        {
            SourceSharePoint,
            DestinationSharePoint
        }

        #endregion

        /// <summary>
        /// Final status of an export. The incomplete variants separate stopping at an evaluation
        /// limit from stopping on cancellation.
        /// </summary>
        private enum ExportResult
        {
            Incomplete,
            Complete,
            InCompleteByEvalLimit,
            InCompleteByCancellation,
            CouldntContinue,
            CompleteWithNonfatalErrors,
            TaskNotStarted,
            // The export climbed to the root object of the source (.ExportProcess reports it as complete).
            RootObjectReached
        }

        /// <summary>
        /// Callback signature that takes a file name and its folder URL and returns the alternate
        /// name as a string.
        /// </summary>
        private delegate string FetchAlternateFileNameDelegate(string fileName, string folderUrl);
    }

    /// <summary>
    /// List Field Wise lookup information
    /// </summary>
    public partial class LookupStructure
    {
        /// <summary>
        /// Stores both arguments as given, without null checks.
        /// </summary>
        public LookupStructure(SPList sourceList, SPField lookupField)
        {
            SourceList = sourceList;
            LookupField = lookupField;
        }
    }

    /// <summary>
    /// Providing the Current Item basic attributes
    /// </summary>
    public class SelfLookupHandler
    {
        /// <summary>
        /// The string fields start as empty strings, so the getters return empty rather than null
        /// until a caller assigns null.
        /// </summary>
        private string _iD = string.Empty;
        private string _title = string.Empty;
        private string _requiredTitle = string.Empty;
        /// <summary>
        /// Both flags default to false.
        /// </summary>
        private bool _isItemExists;
        private bool _isDuplicate;
        private string _sourceVersion = string.Empty;
        private string _sourcePath = string.Empty;
        private string _targetPath = string.Empty;

        #region Filed Mapping Handler
        public string ID
        {
            get { return _iD; }
            set { _iD = value; }
        }
        public string Title
        {
            get { return _title; }
            set { _title = value; }
        }
        public string RequiredTitle
        {
            get { return _requiredTitle; }
            set { _requiredTitle = value; }
        }
        public bool IsItemExists
        {
            get { return _isItemExists; }
            set { _isItemExists = value; }
        }
        public string SourceVersion
        {
            get { return _sourceVersion; }
            set { _sourceVersion = value; }
        }
        public string SourcePath
        {
            get { return _sourcePath; }
            set { _sourcePath = value; }
        }
        public string TargetPath
        {
            get { return _targetPath; }
            set { _targetPath = value; }
        }
        public bool IsDuplicate
        {
            get { return _isDuplicate; }
            set { _isDuplicate = value; }
        }
        #endregion
    }

    /// <summary>
    /// Providing the web part level attributes
    /// </summary>
    public partial class WebPartManager
    {
        private string _sourceURl = string.Empty;
        private string _targetUrl = string.Empty;
        /// <summary>
        /// Starts as an empty list, so callers can add entries at once. The setter can replace it
        /// with any value, including null.
        /// </summary>
        private List<FileWebParts> _fileWebPartDetails = new List<FileWebParts>();

        #region WebPartLevel Property

        public SPList TargetList
        {
            get { return _targetList; }
            set { _targetList = value; }
        }
        public SPList SourceList
        {
            get { return _sourcelist; }
            set { _sourcelist = value; }
        }
        public string SourceURl
        {
            get { return _sourceURl; }
            set { _sourceURl = value; }
        }
        public string TargetUrl
        {
            get { return _targetUrl; }
            set { _targetUrl = value; }
        }
        public SPWeb TargetWeb
        {
            get { return _targetWeb; }
            set { _targetWeb = value; }
        }
        public SPWeb SourceWeb
        {
            get { return _sourceWeb; }
            set { _sourceWeb = value; }
        }

        public List<FileWebParts> FileWebPartDetails
        {
            get { return _fileWebPartDetails; }
            set { _fileWebPartDetails = value; }
        }
        #endregion
    }

    public class FileWebParts
    {
        /// <summary>
        /// Defaults to false, so a file is not published unless a caller sets this flag.
        /// </summary>
        private bool _isFilePublishNeeded;
        private string _sourceFileName = string.Empty;
        private string _targetFileName = string.Empty;
        private string _sourceParentFolderUrl = string.Empty;
        private string _targetParentFolderUrl = string.Empty;
        /// <summary>
        /// A new entry starts as Pending with an empty comment until the caller copies in the real
        /// approval state.
        /// </summary>
        private SPContentApprovalStatusType _contentApprovalStatus = SPContentApprovalStatusType.Pending;
        private string _contentApprovalStatusComment = "";
        /// <summary>
        /// The local times are read from the clock when the object is created. The UTC fields start
        /// at DateTime.MinValue, so the two pairs disagree until a caller sets them.
        /// </summary>
        private DateTime _fileTimeCreated = DateTime.Now;
        private DateTime _fileTimeCreatedUtc = DateTime.MinValue;
        private DateTime _fileTimeLastModified = DateTime.Now;
        private DateTime _fileTimeLastModifiedUtc = DateTime.MinValue;
        /// <summary>
        /// Both user ids default to the string "1"; Convert.ToString on a string returns that
        /// string unchanged.
        /// </summary>
        private string _fileCreatedById = Convert.ToString("1");
        private string _fileModifiedById = Convert.ToString("1");
        private string _fileCheckInComment = string.Empty;
        public string SourceFileName
        {
            get { return _sourceFileName; }
            set { _sourceFileName = value; }
        }
        public string TargetFileName
        {
            get { return _targetFileName; }
            set { _targetFileName = value; }
        }
        public string SourceParentFolderUrl
        {
            get { return _sourceParentFolderUrl; }
            set { _sourceParentFolderUrl = value; }
        }
        public string TargetParentFolderUrl
        {
            get { return _targetParentFolderUrl; }
            set { _targetParentFolderUrl = value; }
        }
        public bool IsFilePublishNeeded
        {
            get { return _isFilePublishNeeded; }
            set { _isFilePublishNeeded = value; }
        }
        public SPContentApprovalStatusType ContentApprovalStatus
        {
            get { return _contentApprovalStatus; }
            set { _contentApprovalStatus = value; }
        }
        public string ContentApprovalStatusComment
        {
            get { return _contentApprovalStatusComment; }
            set { _contentApprovalStatusComment = value; }
        }
        public DateTime FileTimeCreated
        {
            get { return _fileTimeCreated; }
            set { _fileTimeCreated = value; }
        }
        public DateTime FileTimeCreatedUtc
        {
            get { return _fileTimeCreatedUtc; }
            set { _fileTimeCreatedUtc = value; }
        }
        public DateTime FileTimeLastModified
        {
            get { return _fileTimeLastModified; }
            set { _fileTimeLastModified = value; }
        }
        public DateTime FileTimeLastModifiedUtc
        {
            get { return _fileTimeLastModifiedUtc; }
            set { _fileTimeLastModifiedUtc = value; }
        }
        public string FileCreatedById
        {
            get { return _fileCreatedById; }
            set { _fileCreatedById = value; }
        }
        public string FileModifiedById
        {
            get { return _fileModifiedById; }
            set { _fileModifiedById = value; }
        }
        public string FileCheckInComment
        {
            get { return _fileCheckInComment; }
            set { _fileCheckInComment = value; }
        }
    }

}
