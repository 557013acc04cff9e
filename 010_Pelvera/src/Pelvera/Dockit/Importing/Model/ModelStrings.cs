// Constants and string tables of the importer that its files use and the first commit does not hold.
// String-table members return their own name (placeholders per BUILD.md); no text of the product is written here, but for
// the ten re-import table columns, which take the names 027's ReImportFilter reads them by (its designer's column names).
namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>String table of the importer model (table and column names, log captions); missing from the first commit. Each member returns its own name (placeholder, see BUILD.md), but the re-import columns (below).</summary>
    public static class LocalizableString
    {
        public const string AllowWriteStreamBuffering = "AllowWriteStreamBuffering";
        public const string AppendText = "AppendText";
        public const string BufferingMaxSizeKB = "BufferingMaxSizeKB";
        public const string CheckedOutUserAction = "CheckedOutUserAction";
        public const string CheckinComments = "CheckinComments";
        public const string CheckinCommentsOption = "CheckinCommentsOption";
        public const string Destination = "Destination";
        public const string DoNotImportWithErrors = "DoNotImportWithErrors";
        public const string DockingTaskType = "DockingTaskType";
        public const string DocumentCopyTaskType = "DocumentCopyTaskType";
        public const string ErrorDuringInitializingWriter = "ErrorDuringInitializingWriter";
        public const string ErrorDuringRemovingLogEntryIndexFormat = "ErrorDuringRemovingLogEntryIndexFormat";
        public const string ErrorDuringWriteRefreshPointFormat = "ErrorDuringWriteRefreshPointFormat";
        public const string ErrorLogAllSourceColumnsQuery = "ErrorLogAllSourceColumnsQuery";
        public const string ErrorLogSourceIndexColumn = "ErrorLogSourceIndexColumn";
        public const string ErrorLogTableColumnSource = "ErrorLogTableColumnSource";
        public const string ErrorLogTableSource = "ErrorLogTableSource";
        public const string ErrorRowsFielterColumn = "ErrorRowsFielterColumn";
        public const string ErrorRowsFielterName = "ErrorRowsFielterName";
        public const string FormatReimportActionWriteAllColumnswithFormat = "FormatReimportActionWriteAllColumnswithFormat";
        public const string ImportLogActionMode = "ImportLogActionMode";
        public const string ImportLogActionRemarks = "ImportLogActionRemarks";
        public const string ImportLogActionResult = "ImportLogActionResult";
        // The re-import table's columns that 027's ReImportFilter lists: the names its grid columns have in its designer,
        // which it reads both from the grid and from the table (ReImportFilter.Names.vb).
        public const string ImportLogActionSerialNumber = "SerialColumn";
        public const string ImportLogActionStatus = "ImportLogActionStatus";
        public const string ImportLogCharacterMapping = "ImportLogCharacterMapping";
        public const string ImportLogCleanupStarted = "ImportLogCleanupStarted";
        public const string ImportLogDestinationCheckSum = "UnprocessedColumn";
        public const string ImportLogDestinationPath = "Destination";
        public const string ImportLogDestinationPlusSourceCheckSum = "TotalColumn";
        public const string ImportLogDestinationPlusSourceSize = "ImportLogDestinationPlusSourceSize";
        public const string ImportLogDestinationPlusSourceTotalChecksumBytes = "Errors";
        public const string ImportLogDestinationSize = "Completed";
        public const string ImportLogDoesInclude = "DoesIncludeColumn";
        public const string ImportLogFileSize = "TotalSizeColumn";
        public const string ImportLogSourceAttributes = "ImportLogSourceAttributes";
        public const string ImportLogSourceCreationTime = "ImportLogSourceCreationTime";
        public const string ImportLogSourceDirectoryPart = "ImportLogSourceDirectoryPart";
        public const string ImportLogSourceIndex = "Index";
        public const string ImportLogSourceMode = "ImportLogSourceMode";
        public const string ImportLogSourcePath = "SettingsColumn";
        public const string ImportLogSourceSize = "ImportLogSourceSize";
        public const string ItemIndexAddedAttributeName = "ItemIndexAddedAttributeName";
        public const string ItemIndexChangeIndexAttributeName = "ItemIndexChangeIndexAttributeName";
        public const string ItemIndexChangesElementName = "ItemIndexChangesElementName";
        public const string ItemIndexCommentsAttributeName = "ItemIndexCommentsAttributeName";
        public const string ItemIndexCreationTimeAttributeName = "ItemIndexCreationTimeAttributeName";
        public const string ItemIndexDestinationAttributeName = "ItemIndexDestinationAttributeName";
        public const string ItemIndexErrorCheckedOutAttributeName = "ItemIndexErrorCheckedOutAttributeName";
        public const string ItemIndexErrorDescription = "ItemIndexErrorDescription";
        public const string ItemIndexErrorNotFoundAttributeName = "ItemIndexErrorNotFoundAttributeName";
        public const string ItemIndexErrorTypeAttributeName = "ItemIndexErrorTypeAttributeName";
        public const string ItemIndexFileIndexAttributeName = "ItemIndexFileIndexAttributeName";
        public const string ItemIndexModifiedAttributeName = "ItemIndexModifiedAttributeName";
        public const string ItemIndexRemovedAttributeName = "ItemIndexRemovedAttributeName";
        public const string ItemIndexRenamedAttributeName = "ItemIndexRenamedAttributeName";
        public const string ItemIndexSourceAttributeName = "ItemIndexSourceAttributeName";
        public const string JETOLEDBProviderNewer = "JETOLEDBProviderNewer";
        public const string MaxAllowedFileNameLength = "MaxAllowedFileNameLength";
        public const string NotConfigured = "NotConfigured";
        public const string PrependText = "PrependText";
        public const string ProductName = "ProductName";
        public const string ProductNameDockIt = "ProductNameDockIt";
        public const string ReImportEntryRemarksAttributeName = "ReImportEntryRemarksAttributeName";
        public const string ReImportEntryResultAttributeName = "ReImportEntryResultAttributeName";
        public const string ReimportAction = "ReimportAction";
        public const string StretchWidthAction = "StretchWidthAction";
        public const string TaskFailed = "TaskFailed";
        public const string TaskFileOptions = "TaskFileOptions";
        public const string VersionSuppressRequired = "VersionSuppressRequired";
        public const string char34 = "char34";
        public const string one2 = "one2";
    }

    /// <summary>Column and table names of the importer settings tables; missing from the first commit. Each name is its own identifier.</summary>
    public static class ColumnNames
    {
        public const string MetadataDateFormat = "MetadataDateFormat";
        public const string MetadataDoNotImportAndPropagate = "MetadataDoNotImportAndPropagate";
        public const string MetadataFile = "MetadataFile";
        public const string MetadataFileContentApprovalStatus = "MetadataFileContentApprovalStatus";
        public const string MetadataFileContentApprovalStatusColumnName = "MetadataFileContentApprovalStatusColumnName";
        public const string MetadataFileContentApprovalStatusComment = "MetadataFileContentApprovalStatusComment";
        public const string MetadataFileContentType = "MetadataFileContentType";
        public const string MetadataFileContentTypeOption = "MetadataFileContentTypeOption";
        public const string MetadataFileCreatedBy = "MetadataFileCreatedBy";
        public const string MetadataFileCreatedByOptions = "MetadataFileCreatedByOptions";
        public const string MetadataFileCreatedDate = "MetadataFileCreatedDate";
        public const string MetadataFileCreatedDateOptions = "MetadataFileCreatedDateOptions";
        public const string MetadataFileModifiedBy = "MetadataFileModifiedBy";
        public const string MetadataFileModifiedByOptions = "MetadataFileModifiedByOptions";
        public const string MetadataFileModifiedDate = "MetadataFileModifiedDate";
        public const string MetadataFileModifiedDateOptions = "MetadataFileModifiedDateOptions";
        public const string MetadataFillInFieldAppendType = "MetadataFillInFieldAppendType";
        public const string MetadataFolderContentApprovalStatus = "MetadataFolderContentApprovalStatus";
        public const string MetadataFolderContentApprovalStatusColumnName = "MetadataFolderContentApprovalStatusColumnName";
        public const string MetadataFolderContentApprovalStatusComment = "MetadataFolderContentApprovalStatusComment";
        public const string MetadataFolderContentType = "MetadataFolderContentType";
        public const string MetadataFolderContentTypeOption = "MetadataFolderContentTypeOption";
        public const string MetadataFolderCreatedBy = "MetadataFolderCreatedBy";
        public const string MetadataFolderCreatedByOptions = "MetadataFolderCreatedByOptions";
        public const string MetadataFolderCreatedDate = "MetadataFolderCreatedDate";
        public const string MetadataFolderCreatedDateOptions = "MetadataFolderCreatedDateOptions";
        public const string MetadataFolderModifiedBy = "MetadataFolderModifiedBy";
        public const string MetadataFolderModifiedByOptions = "MetadataFolderModifiedByOptions";
        public const string MetadataFolderModifiedDate = "MetadataFolderModifiedDate";
        public const string MetadataFolderModifiedDateOptions = "MetadataFolderModifiedDateOptions";
        // The metadata table and its nested column and file-property tables are joined on this column: its
        // name is the one MetadataColumns gives its id column ("_id").
        public const string MetadataID = "_id";
        public const string MetadataImportFileCreatedBy = "MetadataImportFileCreatedBy";
        public const string MetadataImportFileCreatedDate = "MetadataImportFileCreatedDate";
        public const string MetadataImportFileModifiedBy = "MetadataImportFileModifiedBy";
        public const string MetadataImportFileModifiedDate = "MetadataImportFileModifiedDate";
        public const string MetadataImportFolderCreatedBy = "MetadataImportFolderCreatedBy";
        public const string MetadataImportFolderCreatedDate = "MetadataImportFolderCreatedDate";
        public const string MetadataImportFolderModifiedBy = "MetadataImportFolderModifiedBy";
        public const string MetadataImportFolderModifiedDate = "MetadataImportFolderModifiedDate";
        public const string MetadataOption = "MetadataOption";
        public const string MetadataOverrideFileSystemProperties = "MetadataOverrideFileSystemProperties";
        public const string MetadataSheet = "MetadataSheet";
        public const string MetadataSystemDateFailSafeOptions = "MetadataSystemDateFailSafeOptions";
        public const string MetadataSystemDateFormat = "MetadataSystemDateFormat";
        public const string MetadataSystemTimeFormat = "MetadataSystemTimeFormat";
        public const string MetadataSystemUserIDQueryType = "MetadataSystemUserIDQueryType";
        public const string MetadataSystemUserUpdateFailSafeOptions = "MetadataSystemUserUpdateFailSafeOptions";
        public const string MetadataTable = "MetadataTable";
        public const string MetadataTimeFormat = "MetadataTimeFormat";
        public const string MetadataUserIDQueryType = "MetadataUserIDQueryType";
    }

    /// <summary>Constants of the importer model (structure names, user-context tags, messages); missing from the first commit. Each value is its own name (placeholder).</summary>
    public static class ModelConstants
    {
        public const string COLUMN_PATH = "COLUMN_PATH";
        public const string ERRMSG_DESTINATIONPATH = "ERRMSG_DESTINATIONPATH";
        public const string ERRMSG_DESTINATIONPATH1 = "ERRMSG_DESTINATIONPATH1";
        public const string ERRMSG_HEADERFIELD = "ERRMSG_HEADERFIELD";
        public const string ERRMSG_METADATAFILE = "ERRMSG_METADATAFILE";
        public const string ERRMSG_PATH = "ERRMSG_PATH";
        public const string ERRMSG_PATH1 = "ERRMSG_PATH1";
        public const string ERRMSG_PATH_WHOLESITE = "ERRMSG_PATH_WHOLESITE";
        public const string ERRMSG_REPORTCOLUMNHEADER = "ERRMSG_REPORTCOLUMNHEADER";
        public const string ERRMSG_REPORTTASKNOTSUPPORTED = "ERRMSG_REPORTTASKNOTSUPPORTED";
        public const string ERR_HEADERS_ONTENTASK = "ERR_HEADERS_ONTENTASK";
        public const string FALSE = "FALSE";
        public const string IDCURRENTUSERCONTEXT = "IDCURRENTUSERCONTEXT";
        public const string IDDOMAINUSERCONTEXT = "IDDOMAINUSERCONTEXT";
        public const string IDUSERTAGLAST = "IDUSERTAGLAST";
        public const string QRY_READCOLUMNS = "QRY_READCOLUMNS";
        public const string QRY_RECORDCOUNT = "QRY_RECORDCOUNT";
        public const string STRUCTURE_FILEPROPERTIES = "STRUCTURE_FILEPROPERTIES";
        public const string STRUCTURE_SITEDETAILS = "STRUCTURE_SITEDETAILS";
        public const string SYM_NEWLINE = "SYM_NEWLINE";
        public const string TRUE = "TRUE";
    }

    /// <summary>Element and attribute names of the task settings XML shared by the importer model; missing from the first commit. Each name is its own identifier.</summary>
    public static class SharableConstants
    {
        public const string COLUMN_PATH = "COLUMN_PATH";
        public const string METAREX_DESTINATION_PATH = "METAREX_DESTINATION_PATH";
        // The metadata table and its nested column and file-property tables are joined on this column: its
        // name is the one MetadataColumns gives its id column ("_id").
        public const string METAXMLELEMENT_ID = "_id";
        public const string METAXML_ADMINCENTERURL = "METAXML_ADMINCENTERURL";
        public const string METAXML_ATTR_PERFORMSTRICTVERSIONCHECKINGPRIORTOIMPORT = "METAXML_ATTR_PERFORMSTRICTVERSIONCHECKINGPRIORTOIMPORT";
        public const string METAXML_ATTR_REIMPORTALLFAILEDITEMS = "METAXML_ATTR_REIMPORTALLFAILEDITEMS";
        public const string METAXML_ATTR_REIMPORTALLPENDINGITEMS = "METAXML_ATTR_REIMPORTALLPENDINGITEMS";
        public const string METAXML_AUTHENTICATION = "METAXML_AUTHENTICATION";
        public const string METAXML_COLUMNS = "METAXML_COLUMNS";
        public const string METAXML_DOMAINUSERNAME = "METAXML_DOMAINUSERNAME";
        public const string METAXML_HASSHAREDCREDENTIALS = "METAXML_HASSHAREDCREDENTIALS";
        public const string METAXML_ONEDRIVEUSERCOUNT = "METAXML_ONEDRIVEUSERCOUNT";
        public const string METAXML_PROVIDER = "METAXML_PROVIDER";
        public const string METAXML_REIMPORTOPTIONS = "METAXML_REIMPORTOPTIONS";
        public const string METAXML_SAVECREDENTIALS = "METAXML_SAVECREDENTIALS";
        public const string METAXML_SITEURL = "METAXML_SITEURL";
        public const string METAXML_USECURRENTLYLOGGEDONUSER = "METAXML_USECURRENTLYLOGGEDONUSER";
    }

    /// <summary>Names of the task data objects of the importer model; missing from the first commit. Each name is its own identifier.</summary>
    public static class TaskDataObjectStrings
    {
        public static string DataObjectId() { return nameof(DataObjectId); }
        public static string Migration() { return nameof(Migration); }
        public static string MigrationOptions() { return nameof(MigrationOptions); }
        public static string MoveOptions() { return nameof(MoveOptions); }
        public static string Path() { return nameof(Path); }
        public static string Port() { return nameof(Port); }
        public static string Server() { return nameof(Server); }
        public static string Source() { return nameof(Source); }
        public static string Target() { return nameof(Target); }
        public static string TaskDomainMapping() { return nameof(TaskDomainMapping); }
        public static string TaskPermissionMapping() { return nameof(TaskPermissionMapping); }
        public static string TaskUserMapping() { return nameof(TaskUserMapping); }
    }

    /// <summary>Task type names of the importer (stored with each task and compared by the wizard and the runner); missing from the first commit. Each type is named by its own identifier.</summary>
    public static class TaskTypes
    {
        public const string ClaimsToAADTask = "ClaimsToAADTask";
        public const string CloudImport = "CloudImport";
        public const string CloudMetadataTask = "CloudMetadataTask";
        public const string CloudQuickImport = "CloudQuickImport";
        public const string CloudQuickImportNextPart = "CloudQuickImportNextPart";
        public const string CopyFileTask = "CopyFileTask";
        public const string CopyFolderTask = "CopyFolderTask";
        public const string ExtMigrationTask = "ExtMigrationTask";
        public const string FileLinkExport = "FileLinkExport";
        public const string FileMultipleExport = "FileMultipleExport";
        public const string GoogleCloudImport = "GoogleCloudImport";
        public const string GoogleCloudMetadataTask = "GoogleCloudMetadataTask";
        public const string GoogleCloudQuickImport = "GoogleCloudQuickImport";
        public const string GoogleCloudQuickImportNextPart = "GoogleCloudQuickImportNextPart";
        public const string MetadataTask = "MetadataTask";
        public const string MigrationTask = "MigrationTask";
        public const string QuickImportNextPart = "QuickImportNextPart";
        public const string SharepointOnlineExport = "SharepointOnlineExport";
        public const string SharepointOnlineImport = "SharepointOnlineImport";
        public const string SharepointOnlineWSReport = "SharepointOnlineWSReport";
        public const string TASKTYPE_CONTENTMIGRATOR = "TASKTYPE_CONTENTMIGRATOR";
        public const string TASKTYPE_NTFSIMPORTER = "TASKTYPE_NTFSIMPORTER";
        public const string UpdateTask = "UpdateTask";
    }

    /// <summary>String table of the importer model (favourites, file properties and item lists); missing from the first commit. Each member returns its own name (placeholder, see BUILD.md).</summary>
    public static class Res
    {
        public const string BIJECTION = "BIJECTION";
        public const string COL_APPEND_TEXT = "COL_APPEND_TEXT";
        public const string COL_CHAR_MAPPING = "COL_CHAR_MAPPING";
        public const string COL_CHECK = "COL_CHECK";
        public const string COL_CONTENT_SIZE = "COL_CONTENT_SIZE";
        public const string COL_CREATE_ROOT_FOLDER = "COL_CREATE_ROOT_FOLDER";
        public const string COL_CREATE_TOP_LEVEL_FOLDER = "COL_CREATE_TOP_LEVEL_FOLDER";
        public const string COL_CREATE_UNAVAILABLE_FOLDERS = "COL_CREATE_UNAVAILABLE_FOLDERS";
        // The items file (ItemsToImport.Save) is the runner's entry list (TaskRunner.ConstructorsAndPhases, .FolderImportConditions): its header takes the runner's names.
        public const string COL_DESTINATION_PATH = ProcessManagement.StringResource.DestinationUrlColumnName;
        public const string COL_DO_NOT_IMPORT_ANY_CONTENT = "COL_DO_NOT_IMPORT_ANY_CONTENT";
        public const string COL_FAVORITE_LOCATION = "COL_FAVORITE_LOCATION";
        public const string COL_FAVORITE_SHORTCUT_PATH = "COL_FAVORITE_SHORTCUT_PATH";
        public const string COL_FILES_INFO = "COL_FILES_INFO";
        public const string COL_FOLDERS_INFO = "COL_FOLDERS_INFO";
        public const string COL_FOLDER_OPTION = "COL_FOLDER_OPTION";
        public const string COL_FOLDER_OPTIONS = "COL_FOLDER_OPTIONS";
        public const string COL_FOLDER_SETTINGS = "COL_FOLDER_SETTINGS";
        public const string COL_IMPORT_ONLY_FOLDER_STURCTURE = "COL_IMPORT_ONLY_FOLDER_STURCTURE";
        public const string COL_IMPORT_ONLY_TOP_FOLDER = "COL_IMPORT_ONLY_TOP_FOLDER";
        public const string COL_IMPORT_WITH_FOLDER_STURCTURE = "COL_IMPORT_WITH_FOLDER_STURCTURE";
        // The metadata table and its nested column and file-property tables are joined on this column: its
        // name is the one MetadataColumns gives its id column ("_id").
        public const string COL_INDEX = "_id";
        public const string COL_ITEM_IMAGE = "COL_ITEM_IMAGE";
        public const string COL_LIST_ID = "COL_LIST_ID";
        public const string COL_LIST_TITLE = "COL_LIST_TITLE";
        public const string COL_MAX_FOLDER_LENGTH = "COL_MAX_FOLDER_LENGTH";
        public const string COL_ORDER_INDEX = "COL_ORDER_INDEX";
        public const string COL_PERSONAL_SITE = "COL_PERSONAL_SITE";
        public const string COL_PREPEND_TEXT = "COL_PREPEND_TEXT";
        public const string COL_PROPERTIES = "COL_PROPERTIES";
        public const string COL_SELECTED_PROPERTIES = "COL_SELECTED_PROPERTIES";
        public const string COL_SOURCE_PATH = ProcessManagement.StringResource.SourcePathColumnName;
        public const string COL_TYPE = "COL_TYPE";
        public const string COL_USER_DISPLAY = "COL_USER_DISPLAY";
        public const string DISPLAY_CONTENT = "DISPLAY_CONTENT";
        public const string DISPLAY_CONTENT_FIXED = "DISPLAY_CONTENT_FIXED";
        public const string DISPLAY_CONTENT_FORMAT = "DISPLAY_CONTENT_FORMAT";
        public const string DISPLAY_NODATA = "DISPLAY_NODATA";
        public const string FILE_EXT_XML = "FILE_EXT_XML";
        // A line of the items file: its fields and delimiters as ItemsToImport.Save hands them (12 fields, 11 for other types).
        public const string FORMAT_1013 = "{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}{11}{12}{13}{14}{15}{16}{17}{18}{19}{20}{21}{22}";
        public const string FORMAT_OTHERS = "{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}{11}{12}{13}{14}{15}{16}{17}{18}{19}{20}";
        public const string FUNC_ERROR_TITLE = "FUNC_ERROR_TITLE";
        public const string ITEMS_SELECTED_FILE = "ITEMS_SELECTED_FILE";
        public const string ITEMS_SELECTED_PATH = "ITEMS_SELECTED_PATH";
        public const string MSG_ERRORED_ROW = "MSG_ERRORED_ROW";
        public const string MSG_METADATA_NOTFOUND = "MSG_METADATA_NOTFOUND";
        public const string PROCESS_MSG_ITEM_READ_SIZE = "PROCESS_MSG_ITEM_READ_SIZE";
        public const string STATUS_ERROR_TITLE = "STATUS_ERROR_TITLE";
        public const string STATUS_FAILURE = "STATUS_FAILURE";
        public const string SUBJCT_DISPLAY_ERROR = "SUBJCT_DISPLAY_ERROR";
        public const string SUBJCT_FILE_ERROR = "SUBJCT_FILE_ERROR";
        public const string SUBJCT_GENERAL_ERROR = "SUBJCT_GENERAL_ERROR";
        public const string SUBJCT_METADATA_ERROR = "SUBJCT_METADATA_ERROR";
        public const string SUBJCT_READ_EXCEPTION = "SUBJCT_READ_EXCEPTION";
        // The type whose items file (TaskSettingsCSVFile) the runner reads as its entries (TaskRunner.ConstructorsAndPhases).
        public const string TASK_COMMAND_LINE = ProcessManagement.TaskTypeValue.DocumentMigration;
        public const string TASK_SHAREPOINT1013 = "TASK_SHAREPOINT1013";
        public const string TRAVERSAL_ALL = "TRAVERSAL_ALL";
        public const string TRAVERSAL_FILE = "TRAVERSAL_FILE";
        public const string TRAVERSAL_FILE2 = "TRAVERSAL_FILE2";
        public const string TRAVERSAL_FOLDER = "TRAVERSAL_FOLDER";
        public const string TRAVERSAL_NONE = "TRAVERSAL_NONE";
        // The item list's check column as Save writes it (a Boolean's text), which Read keeps only in this form.
        public const string VALUE_FALSE = "False";
        public const string VALUE_TRUE = "True";
        public const string VALUE_ZERO = "VALUE_ZERO";
    }

    /// <summary>Names of the importer wizard's pages, as a task records the page it was opened from.</summary>
    public static class PageNames
    {
        public const string FileBrowser = "FileBrowser";
    }
}
