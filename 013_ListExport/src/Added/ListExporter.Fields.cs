// Fields of the engine ListExporter (ExportJobBase half) and its nested handlers that the class reads and writes and no
// file declares; each typed from its uses (several are the same value under the names the halves read it by).
global using ExportEnvironment = RemoteSiteModel.ExportContext;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Net;
using System.Text;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.ProcessManagement;

namespace ListExport
{
    public partial class ListExporter
    {
        private bool _abTask;
        private DataTable _AttrListTable;
        private bool _bTransform;
        // The metadata file's own headers (added by WriteHeaders) under the names the item rows fill them by, in the
        // same order; null where the task leaves the header out.
        private string _CLM_APPROVALSTATUSEXTS { get { return modifiedColumn == null ? null : modifiedColumn.Key; } }
        private string _CLM_APPROVALSTATUSVAL { get { return createdColumn == null ? null : createdColumn.Key; } }
        private string _CLM_APPROVEDBY { get { return createdByColumn == null ? null : createdByColumn.Key; } }
        private string _CLM_DOCIDVAL { get { return documentColumn == null ? null : documentColumn.Key; } }
        private string _CLM_DOCREF { get { return physicalFileColumn == null ? null : physicalFileColumn.Key; } }
        private string _CLM_FOLDERCOLSVAL { get { return physicalFileDetailColumn == null ? null : physicalFileDetailColumn.Key; } }
        private string _CLM_FOLDERQRY { get { return secondDetailColumn == null ? null : secondDetailColumn.Key; } }
        private string _CLM_FOLDERVALPOL { get { return firstDetailColumn == null ? null : firstDetailColumn.Key; } }
        private string _CLM_MODIFIEDBY { get { return modifiedByColumn == null ? null : modifiedByColumn.Key; } }
        private string _CLM_PINH { get { return inheritedPermissionColumn == null ? null : inheritedPermissionColumn.Key; } }
        private string _CLM_UINC { get { return permissionColumn == null ? null : permissionColumn.Key; } }
        private string _CLM_WEBURLVAL { get { return statusColumn == null ? null : statusColumn.Key; } }
        private int _cntErrors;
        private ICredentials _credentials;
        private string _curTaskName;
        private DataTable _DataTable;
        private FieldSpec _dataUrlColumn;
        private DataTable _dtCondition;
        private DateTime _dtEnd;
        private DateTime _dtStart;
        private DataRow _DttRow;
        private FieldSpec _entityTypeColumn;
        private string _existingFileType;
        /// <summary>The export's outcome (fe) under the name RunTask reads it by.</summary>
        private ExportResult _exitStatus { get { return fe; } set { fe = value; } }
        private ExportWriterBase _exportedFile;
        private string _exportedFileName;
        private string _exportError;
        private ExportHostModel.ExportEventSource _exportHandler;
        /// <summary>The task's settings (_taskoptions, loaded by RunTask) under the names the export steps read them by.</summary>
        private TaskSettings _exportSettings { get { return _taskoptions; } set { _taskoptions = value; } }
        private bool _hasFileLength;
        private bool _hasFolderLength;
        private DataTable _HistoryLogDs;
        private DataRow _HLDttRow;
        private int _iFileIndex;
        private Hashtable _importHT;
        private FieldSpec _inheritedColumn;
        private int _iSubFileIndex;
        private DataTable _ItemTable;
        private int _iTotalInserted;
        /// <summary>The views exported so far (ListViews, set up by the constructor) under the name the metadata step reads them by.</summary>
        private List<Pelvera.SPListX.Exporting.Model.ListViewInformation> _listviewInfo { get { return ListViews; } set { ListViews = value; } }
        private DataSet _LogDs;
        private int _maxFileLength;
        private int _maxFolderNameLength;
        private Hashtable _metaDataHashTable;
        private DataTable _MetaDataTable;
        private int _NextLogId;
        private FieldSpec _parentPathColumn;
        private DataTable _PermissionTable;
        private string _permissionWarning;
        private string _previousURL;
        private bool _processComplete;
        private string _ProgressBarArg;
        private int _ReadStatus;
        private Hashtable _siteGroupingHashTable = new Hashtable();
        private string _siteURL;
        private int _SPDeletedListItems;
        private double _SPDownloadSizePerSec;
        private int _SPFailedListItems;
        private int _SPIncrementalListItems;
        private string _SPList;
        private int _SPListViewItems;
        private string _SPLogPath;
        private string _SPLogPathLink;
        private double _SPWriteSpeedPerSec;
        private int _statis_bytes;
        private int _statis_filesCount;
        private int _statis_itemsCount;
        private int _statis_listsCount;
        private int _statis_successlists;
        private List<string> _statistics_Metadata = new List<string>();
        private string _strComURL;
        private string _strDestination;
        private string _strDTTRandNum;
        private string _strError;
        private string _strFilter;
        private string _strFolderFilter;
        private string _strFrmRandNum;
        private string _strItemFilter;
        private string _strLastFileName;
        private string _strListName;
        private string _strListTitle;
        private string _strLogInfo;
        private string _strMessage;
        private string _strMsg;
        private string _strOldLocation;
        private string _strSiteUrl;
        private string _strStatus;
        private string _strStatusInfo;
        private string _strType;
        private string _strWebUrl;
        private string _successMessage;
        private int _SXAttachNegativeDownload;
        private int _SXAttachPositiveDownload;
        private int _SXAttachPositiveWrite;
        private int _SXNegativeDownload;
        private int _SXNegativeWrite;
        private int _SXPositiveDownload;
        private int _SXPositiveWrite;
        private bool _SyncFinished;
        private TaskSettings _taskoptions;
        private int _tmrProgress;
        private DataSet _TrackingLogDs;
        private int _usageCount;
        private DataTable _VerHistoryTable;
        private DataRow attachmentRow;
        private DataTable attachmentTable;
        /// <summary>True once the run is ready to export (isReady) under the name the export steps read it by.</summary>
        private bool bol { get { return isReady; } set { isReady = value; } }
        /// <summary>The cancellation (_abTask, set by CancelTask) under the names the export steps read it by.</summary>
        private bool bom { get { return _abTask; } set { _abTask = value; } }
        private int bon;
        private int boo;
        private int ResultNumber;
        private Hashtable columntypecollection;
        /// <summary>The column values of the metadata row (_metaDataHashTable, set up by ExportMetadata) under the name the row steps fill and read them by.</summary>
        private Hashtable columnValues { get { return _metaDataHashTable; } set { _metaDataHashTable = value; } }
        private StringBuilder completeErrorReport;
        /// <summary>The content type id of the folder being exported (tempPath, cleared by the constructor) under the name ExportItem reads it by.</summary>
        private string contentTypeId { get { return tempPath; } set { tempPath = value; } }
        private string createdBy;
        private FieldSpec createdByColumn;
        private FieldSpec createdColumn;
        private DateTime createdDate;
        private ICredentials creds { get { return _credentials; } set { _credentials = value; } }
        private string currentColumnName;
        private string currentExtension;
        private string currentFileName;
        private string currentFilePath;
        private double currentFileSize;
        private string currentFileSizeText;
        private string currentFlag;
        private string currentItemExportSize;
        private string currentItemGuid;
        private string currentItemName;
        private double currentListExportSize;
        private string currentSourceName;
        private string currentTargetName;
        private string destinationPath;
        private string details;
        private string dn;
        private string docSetName;
        private FieldSpec documentColumn;
        private string documentFolderUrl;
        private string documentSetPackagePath;
        private string documentSetPath;
        private string documentTitle;
        private string documentUrl;
        private string dp;
        private string dq;
        private string dr;
        private string ds;
        private string dt;
        private DataTable dtChanges;
        private string du;
        private DateTime dx;
        private int dynamiccounttotal;
        private string dz;
        private string LoggedObjectPath;
        private string ea;
        private string ec;
        private bool ed;
        private List<Pelvera.SPListX.Exporting.Model.ListViewInformation> ef;
        private string eg;
        private string eh;
        private bool ej;
        private bool el;
        private int errorCount;
        private string errorMessage;
        private string errorSummary;
        private string exportDateText;
        private double exportedBytes;
        private int exportedFileCount;
        private int exportedItemCount;
        private double exportedSize;
        private DateTime exportEndTime;
        private bool exportFailed;
        private string exportMode;
        private TaskSettings ExportSettings { get { return _taskoptions; } set { _taskoptions = value; } }
        private string exportSourceType;
        private DateTime exportStartTime;
        /// <summary>The metadata file's writer (_exportedFile) under the name the view loop closes it by.</summary>
        private ExportWriterBase exportWriter { get { return _exportedFile; } set { _exportedFile = value; } }
        private string extraInfo;
        private ExportResult fe;
        private string fileAction;
        private string fileBaseName;
        private int fileCount;
        private DateTime fileCreated;
        private string fileError;
        private string fileExtension;
        private string fileLocation;
        private string fileLogicalPath;
        private DateTime fileModified;
        private string filename;
        private string fileName;
        private string FileName;
        private DataTable fileNamejs;
        private double fileSize;
        private int fileStatus;
        private double fileVersion;
        private string filterError;
        private FieldSpec firstDetailColumn;
        private string folderAbsoluteUrl;
        private string folderCondition;
        private DateTime folderCreated;
        private string folderCreatedBy;
        private DateTime folderCreatedDate;
        private string folderLocation;
        private string folderLogicalPath;
        private DateTime folderModified;
        private string folderModifiedBy;
        private DateTime folderModifiedDate;
        private string folderName;
        private string folderPath;
        private string folderUrl;
        private string gu;
        private string gv;
        private bool hasDateTokens;
        private int failedCount;
        private string hh;
        private string hv;
        private FieldSpec inheritedPermissionColumn;
        private bool useItemLevelSecurity;
        private bool isDocumentSetItem;
        private bool isEnabled;
        private bool isReady;
        private bool isRuleApplied;
        private bool isStopped { get { return _abTask; } set { _abTask = value; } }
        private string itemAbsoluteUrl;
        private string itemCondition;
        private int itemCount;
        private int itemCounter;
        private string itemReference;
        private string itemRelativeUrl;
        private DataRow itemRow;
        private int itemState;
        private bool itemUniqueRoleAssignment;
        private string itemUrl;
        private int currentStepPercent;
        private string ObjectUrl;
        private string lastappendcolumn;
        private DateTime lastExportDate;
        private DateTime lastProcessed;
        private string lblcopyfilename;
        private string lblcopysitename;
        private string listCondition;
        private string ListExportMode;
        private string listId;
        private string listsettingspagelink_pp;
        private string listTitle;
        private string locationUrl;
        private bool logFileRow;
        private string writtenFileName;
        private List<string> metadataFileNames;
        private string MB3y8Z;
        private bool metadataEnabled;
        private StringBuilder metadataErrors;
        private string metadataFilePath;
        private string metadatafolderpath;
        private DataRow metadataRow;
        private DataTable metadataTable;
        /// <summary>The metadata file's writer (_exportedFile, opened by ExportMetadata) under the name the header and row steps write by.</summary>
        private ExportWriterBase metadataWriter { get { return _exportedFile; } set { _exportedFile = value; } }
        private string modifiedBy;
        private FieldSpec modifiedByColumn;
        private FieldSpec modifiedColumn;
        private DateTime modifiedDate;
        private string modifiedStatus;
        private int taskErrorCount;
        private string newVersionData;
        private List<string> noActiveDirectoryAccess;
        private int NoofSites_NoofitemsTotal;
        private List<string> noSharePointGroupAccess;
        private string oldFileLocation;
        private string oldFileUrl;
        private string oldFolderLocation;
        private string oldFolderUrl;
        private int OOkLy;
        private int overwrittenCount;
        private DataTable parentFolderTable;
        private double parentId;
        private string parentSiteName;
        private string parentSiteUrl;
        private FieldSpec permissionColumn;
        private string permissionsResult;
        private FieldSpec physicalFileColumn;
        private FieldSpec physicalFileDetailColumn;
        private int processedCount;
        private double processedProgress;
        private string recordTimestamp;
        private string recordType;
        private string remarks;
        private string reportDetail;
        private string reportFolderPath;
        private int reportFormat;
        private string reportItemName;
        private int reportItemType;
        private string reportListTitle;
        private string reportListUrl;
        private string reportMessage;
        private string reportSourceUrl;
        private int reportStatus;
        private DataTable reportTable;
        private string reportXmlFilePath;
        private string resolvedFolderCondition;
        private string resolvedItemCondition;
        private int result;
        private int resultCode;
        private DataRow resultRow;
        private string resultStatus;
        private string resultText;
        private string ruleError;
        private FieldSpec secondDetailColumn;
        private string seletedcontroltext;
        private string sequence;
        private string setName;
        private bool siteandlistuniqueRoleAssignment;
        private string siteUrl;
        private string sizecopiedsofar;
        private string sizeText;
        private bool skipFolderRules;
        private bool skipItemRules;
        private int skippedCount;
        private string spFolderName;
        private string spFolderPath;
        private string spFolderUrl;
        private string status;
        private FieldSpec statusColumn;
        private string statusDetails;
        private string strExportLogPath;
        private StringBuilder stringBuilderForVersions;
        private int subsiteOffsetCount;
        private string targetPath;
        private string TBRI1Z;
        private string tempErrorMessage;
        private string TemporaryFileDirectory;
        private bool topLevelFolderCreated;
        private ulong totalBytes;
        private double totalSelectedItems;
        private double totalSize;
        private int treeLevel;
        private string UploadedFile;
        private int versionCount;
        private string versionLabel;
        private string viewNamesXml;
        private string webId;
        private int XewKZ;
        private string xmlfldrPath;
        private DataTable xmlGenTable;
        private DataTable xmlWsStructureTable;
        private string ResultRemarks;
        private bool failureRecorded;
        private string taskMode;

        partial class DelegatingExportListener
        {
            private IListItemExportHandler exporter;
        }

        partial class FileNameResolver
        {
            private DateTime createdDate;
            private string fileExtension;
            private DateTime modifiedDate;
            private ListExporter owner;
            private System.IO.Packaging.Package package;
            private string packagePath;
            private Uri partUri;
        }

        partial class FileStreamWriter
        {
            private ListExporter owner;
        }

        partial class ItemExporter
        {
            private string destinationUrl;
            private string explicitPath;
            private string parentNodePath;
            private int prepareStep;
            private ListExporter runner;
            private Guid viewGuid;
        }
    }
}

// Members the engine reads through this, an owner or a runner reference (owner.StatusCode, this.ownerExporter.resolvedCamlFilter, ...).
namespace ListExport
{
    public partial class ListExporter
    {
        private ColumnCollectionView _structure;
        private ADSettings AD_Settings;
        private string ADProperty;
        private string adPropertyCaption;
        private string ADTagExportExlPath;
        private string ADTagExportPath;
        private string approvalStatus;
        private Dictionary<string, List<DateTime>> arrDateForCommonPath;
        private string assetId;
        private double attachmentSize;
        private int attemptedItemCount;
        private List<string> copyACLForSubFiles;
        private string createdByAccountID;
        private string createdDateTimeStamp;
        private string currentFolderPath;
        private double CurrentItemIndex;
        private string currentItemTitle;
        private string currentNumberingCount;
        private string currentSearchCondition;
        private string currentStep;
        private string currentUser;
        private string currentUserDomain;
        private string currentVersionModifiedBy;
        private DateTime currListItemExportTime;
        private DateTime dataFromADModifyTimeStamp;
        private bool DeleteOnFailure;
        private string DestinationPath;
        private string displayText;
        private string docSetCurrentItemInSubItemLoopCount;
        private RemoteSiteModel.ExportContext currentList;
        private string effectiveServerType;
        private string ErrorDetail;
        private string ErrorMessage;
        private double eventsToIncrease;
        private string ExplicitPath;
        private ExportHostModel.ExportClient exportClient;
        private int ExportedCount;
        private List<string> exportedFilePaths;
        private List<string> exportedFolderPaths;
        private string exportScope;
        private string exportSettingsFilePath;
        private string exportUserName;
        private List<string> failedItemPaths;
        private bool FileAlreadyExists;
        private string fileNameDestOption;
        private DataTable fileTable;
        private string filterQuery;
        private string camlFilterText;
        private string itemCamlFilter;
        private string ruleErrorMessage;
        private bool hasBrowserModeSyntax;
        private string IFolderListItemName;
        private bool isExportConditionSatisfied;
        private bool isFileNameConsolidationEnabled;
        private bool isItemCountFetchComplete;
        private string isItemExportApplicable;
        private bool isNewExport;
        private bool IsSaveContent;
        private string itemFileSize;
        private int itemLimit;
        private string itemName;
        private string itemNotes;
        private string itemOwner;
        private string itemPathNewName;
        private string itemPermissions;
        private double itemSize;
        private DataTable itemTable;
        private int itemType;
        private DateTime lastExportTime;
        private string lastExportVersionNumber;
        private string lastItemExportTimeStamp;
        private string lastListExportTimeStamp;
        private string LEjUr;
        private DateTime listExportStartTime;
        private string listName;
        private string listTemplate;
        private List<ListViewInformation> ListViews;
        private double loopCount;
        private string mappingXmlTemplate;
        private string mappingXmlTemplateName;
        private string metadatainfo;
        private string modifiedByAccountID;
        private string modifiedDateTimeStamp;
        private string numberingCountForPath;
        private DateTime preListItemExportTime;
        private DateTime preListItemModifiedTime;
        private DateTime previousExportTime;
        private int processedItemCount;
        private DateTime processedTime;
        private string proxyServerAddress;
        private bool hasDatePlaceholders;
        private string referenceManagementId;
        private string sanitizedListName;
        private string searchQuery;
        private string serviceUrl;
        private string setCreatedDateForCommonPath;
        private string setModifiedDateForCommonPath;
        private string site;
        private int SkippedCount;
        private int skippedItemCount;
        private string skipReason;
        private RemoteSiteModel.ExportContext sourceList;
        private int StatusCode;
        private string statusMessage;
        private string StatusText;
        private TemplateManager templateManager;
        private string tempPathForAttachments;
        private int totalCount;
        private bool rulesValid;
        private string userDomain;
        private string userToImpersonate;
        private double valueToIncreaseProgressBar;
        private string version;
        private int versionLimit;
        private string versionText;
        private bool waitingForCollect;
        private bool waitingForExport;
        private bool writeItemLog;
        private int writtenItemCount;


        partial class ExportListener
        {
            private IListItemExportHandler wrappedExporter;
        }

        partial class ExportStateTracker
        {
            private string lastSearchResultUrl;
            private ListExporter trackerExporter;
        }

        partial class FolderExportHandler
        {
            private string parentEntryPath;
            private string filterText;
            private RemoteSiteModel.ExportContext currentList;
            private string handlerDestination;
            private ListExporter handlerExporter;
            private int handlerResultCount;
            private int folderBatchNumber;
            private RemoteSiteModel.ListViewInfo listView;
        }

        partial class FolderRequestPayload
        {
            private string filterText;
            private RemoteSiteModel.ExportContext currentList;
            private string requestDestination;
            private ListExporter requestExporter;
            private int requestResultCount;
            private RemoteSiteModel.ListViewInfo listView;
        }

        partial class ItemExporter
        {
            private RemoteSiteModel.ExportContext sourceList;
            private RemoteSiteModel.ListViewInfo view;
        }

        partial class SearchResultExporter
        {
            private ListExporter ownerExporter;
        }
    }
}

// Members the engine reads in ListExporter.ItemFilters.cs (of the same half) and beside it.
namespace ListExport
{
    public partial class ListExporter
    {
        private string assetFile;
        private int assetFileCount;
        /// <summary>The item/folder CAML filter (filterQuery, built by ApplyFilterRules) under the name the item handlers read it by.</summary>
        private string clImz { get { return filterQuery; } set { filterQuery = value; } }
        private int fileCollection;
        private RemoteSiteModel.ColumnDefinitions filterProperties;
        private string resolvedCamlFilter;
        private int GfrrfZ;
        private ExportModel.RemoteClientFactory hd;
        private RemoteSiteModel.ColumnDefinitions listColumns;
        private bool isAccountExportExceeded;
        private bool isItemSkipped;
        private string itemAppendedPath;
        private string itemAssetType;
        private string itemCreatedBy;
        private string itemExportStatus;
        private DateTime itemExportTime;
        private int itemFileCount;
        private string itemFileVersion;
        private string itemModifiedBy;
        private int itemStatusCode;
        private string itemStatusDetail;
        private int itemVersionCount;
        private string itemVersionLabel;
        private string lastListUrl = string.Empty;
        private string MetadataPath;
        private string searchResultUrl;
        private int pageMaximumLimit;
        private RemoteSiteModel.ListNode currentWeb;
        private List<App.ExportFilters.CompositeRule> rulesCollectionObject;
        private double totalDocumentSize;
        private int handledItemCount;

        partial class FolderExportHandler
        {
            private Guid viewGuid;
            private RemoteSiteModel.ListNode currentWeb;
        }

        partial class FolderRequestPayload
        {
            private Guid viewGuid;
            private RemoteSiteModel.ListNode currentWeb;
        }
    }
}

// Members whose type shows in how they are read (a task's options, tables, a metadata writer, the event source).
namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>The metadata file's writer (_exportedFile) under the name the closing step closes it by.</summary>
        private ExportWriterBase MetadataFileWriter { get { return _exportedFile; } set { _exportedFile = value; } }
        private ExportWriterBase ExcelAccessStreamer;
        private DataTable gw;
        private TaskSettings taskSettings { get { return _taskoptions; } set { _taskoptions = value; } }
        private DataTable hf;
        private string QHQfc;
        private DataTable searchResultTable;
        /// <summary>The task's settings (_taskoptions) under the name the file writers and requests read them by.</summary>
        private TaskSettings Settings { get { return _taskoptions; } set { _taskoptions = value; } }
        private App.Core.EventPublisher TaskRunnerEventSource;
        private string tempPath;
        private DataTable RuleConditionTable;
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>Whether an export step lets the export go on or breaks it off.</summary>
        internal enum ProcessState
        {
            None,
            Break
        }
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>The list being exported (currentList), under the name the metadata and value code reads it by.</summary>
        private ExportEnvironment ExportEnvironment
        {
            get { return currentList; }
        }
    }
}
