// Members of TaskRunner that its callers use and that no file of the first commit holds, written from those callers:
// the ITaskRunner/ICheckSumUpdater members that the UI (027 TaskProgressForm, MoveItemsDialog) and the settings model
// (TaskValidator.CheckSumUpdater) call, the validation-activity record that RunTask and the activity log update, and
// the log and rule-table names of TaskRunner.MetadataRuleRows and the run's own log captions (placeholders holding their own names,
// BUILD.md; only the separators that the code splits and filters by have their plain values), and the file and folder
// properties that the metadata rules and mappings read (TaskRunner.CreatedByAndFolderApproval, FolderSystemMetadata, MetadataRuleRows, FileImportConditions, SolveFormula).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner
    {
        /// <summary>The task-type names TaskRunner.ImportProcess compares the task's type with.</summary>
        private readonly TaskTypeNames _settings = new TaskTypeNames();

        /// <summary>A business data record found for a field's content, kept by the content (TaskRunner.FieldsAndBusinessData).</summary>
        internal class LobIDCache
        {
            internal LobIDCache(string compiledValue, Pelvera.XPlica.Exporting.XPlicaListManagement12.LobSystemDetails details)
            {
                CompiledValue = compiledValue;
                Details = details;
            }

            internal string CompiledValue { get; }

            internal Pelvera.XPlica.Exporting.XPlicaListManagement12.LobSystemDetails Details { get; }
        }

        #region Log captions of the run (TaskRunner.RunAndCancelTask)
        private const string PROCESS_MANAGER = nameof(PROCESS_MANAGER);
        private const string TASK_NAME_UC = nameof(TASK_NAME_UC);
        private const string CREDENTIAL = nameof(CREDENTIAL);
        private const string USER_CREDENTIALS = nameof(USER_CREDENTIALS);
        private const string NETWORK_CREDENTIAL = nameof(NETWORK_CREDENTIAL);
        private const string MAPPING_TEMPLTE_FOLDER = nameof(MAPPING_TEMPLTE_FOLDER);
        private const string PERMISSION_DOMAIN_TEMPLTE_FOLDER = nameof(PERMISSION_DOMAIN_TEMPLTE_FOLDER);
        private const string PERMISSION_USER_TEMPLTE_FOLDER = nameof(PERMISSION_USER_TEMPLTE_FOLDER);
        private const string PERMISSION_PERMISSION_TEMPLTE_FOLDER = nameof(PERMISSION_PERMISSION_TEMPLTE_FOLDER);
        private const string DOMAIN_TEMPLET_VALUE = nameof(DOMAIN_TEMPLET_VALUE);
        private const string USER_TEMPLET_VALUE = nameof(USER_TEMPLET_VALUE);
        private const string PERMISSION_TEMPLET_VALUE = nameof(PERMISSION_TEMPLET_VALUE);
        private const string TASK_SETTINGS_NULL = nameof(TASK_SETTINGS_NULL);
        private const string TASK_MIGRATION = nameof(TASK_MIGRATION);
        private const string PROVIDER_TYPE = nameof(PROVIDER_TYPE);
        private const string PRODUCT_GLOBAL_SETTINGS = nameof(PRODUCT_GLOBAL_SETTINGS);
        private const string FOLDER_MAPPING = nameof(FOLDER_MAPPING);
        private const string FILE_OPTION = nameof(FILE_OPTION);
        private const string FILE_MAPPING = nameof(FILE_MAPPING);
        private const string CREATED_ON = nameof(CREATED_ON);
        private const string InventoriesProcessed = nameof(InventoriesProcessed);
        /// <summary>Put in front of a task type to mark a re-import run of it (RunTask toggles it).</summary>
        internal const string REIMPORT_TASK_PREFIX = nameof(REIMPORT_TASK_PREFIX);
        private const string TASK_CSV_NAME = nameof(TASK_CSV_NAME);
        private const string REIMPORT_CSV_NAME = nameof(REIMPORT_CSV_NAME);
        private const string ReimportSuccessfulFileName = nameof(ReimportSuccessfulFileName);
        private const string ReimportFailedFileName = nameof(ReimportFailedFileName);
        #endregion

        #region Names of TaskRunner.MetadataRuleRows (log entries, rule-table columns, filter fragments)
        private const string _EventIdentifier_Information = nameof(_EventIdentifier_Information);
        private const string _EventIdentifier_Warning = nameof(_EventIdentifier_Warning);
        private const string _MessageCategory = nameof(_MessageCategory);
        private const string _str_MessageCategory_Information = nameof(_str_MessageCategory_Information);
        private const string _str_MessageGetMediaAttributes = nameof(_str_MessageGetMediaAttributes);
        private const string _MessageCopyDefaultValue = nameof(_MessageCopyDefaultValue);
        private const string _MessageCopyMetadataRow = nameof(_MessageCopyMetadataRow);
        private const string _MessageEmptyString = nameof(_MessageEmptyString);
        private const string _MessageEmptyTemplate = nameof(_MessageEmptyTemplate);
        private const string _MessageErrorOccurred = nameof(_MessageErrorOccurred);
        private const string _MessageGetAdvancedAttributes = nameof(_MessageGetAdvancedAttributes);
        private const string _MessageGetAdvancedProperties = nameof(_MessageGetAdvancedProperties);
        private const string _MessageGetMediaAttributes = nameof(_MessageGetMediaAttributes);
        private const string _MessageGetMediaEncoded = nameof(_MessageGetMediaEncoded);
        private const string _MessageInvalidImportedDate = nameof(_MessageInvalidImportedDate);
        private const string _MessageInvalidImportedDateCreated = nameof(_MessageInvalidImportedDateCreated);
        private const string _MessageMetadataFileName = nameof(_MessageMetadataFileName);
        private const string _MessageMetadataValidation = nameof(_MessageMetadataValidation);
        private const string _MessageOriginalFileInfo = nameof(_MessageOriginalFileInfo);
        private const string _MessageSetFileSystemProperty = nameof(_MessageSetFileSystemProperty);
        private const string _MessageSharePointVersionError = nameof(_MessageSharePointVersionError);
        private const string _MessageSiteRelativeUrl = nameof(_MessageSiteRelativeUrl);
        private const string _MessageTemplateFallback = nameof(_MessageTemplateFallback);
        private const string _MessageUsingActualFileName = nameof(_MessageUsingActualFileName);
        private const string _str_Attributes = nameof(_str_Attributes);
        private const string _str_Comment = nameof(_str_Comment);
        private const string _str_CommentText = nameof(_str_CommentText);
        private const string _str_Company = nameof(_str_Company);
        private const string _str_Computer = nameof(_str_Computer);
        private const string _str_Copyright = nameof(_str_Copyright);
        private const string _str_DateAcquired = nameof(_str_DateAcquired);
        // The base type name of a document library (SharePoint's BaseType.DocumentLibrary, as List.BaseType gives it).
        private const string _str_DocumentLibrary = "DocumentLibrary";
        private const string _str_FileName = nameof(_str_FileName);
        private const string _str_FileNameExtension = nameof(_str_FileNameExtension);
        private const string _str_FileSize = nameof(_str_FileSize);
        private const string _str_FileType = nameof(_str_FileType);
        private const string _str_Group = nameof(_str_Group);
        private const string _str_Height = nameof(_str_Height);
        private const string _str_ItemName = nameof(_str_ItemName);
        private const string _str_ItemPath = nameof(_str_ItemPath);
        private const string _str_Keywords = nameof(_str_Keywords);
        private const string _str_MediaAvgLevel = nameof(_str_MediaAvgLevel);
        private const string _str_MediaBitRate = nameof(_str_MediaBitRate);
        private const string _str_MediaChannels = nameof(_str_MediaChannels);
        private const string _str_MediaDuration = nameof(_str_MediaDuration);
        private const string _str_MediaEncodedSoftware = nameof(_str_MediaEncodedSoftware);
        private const string _str_MediaLengthInSeconds = nameof(_str_MediaLengthInSeconds);
        private const string _str_MediaProtected = nameof(_str_MediaProtected);
        private const string _str_MediaSampleRate = nameof(_str_MediaSampleRate);
        private const string _str_MediaWriter = nameof(_str_MediaWriter);
        private const string _str_MetadataTemplate = nameof(_str_MetadataTemplate);
        private const string _str_NameWithoutExtension = nameof(_str_NameWithoutExtension);
        private const string _str_Owner = nameof(_str_Owner);
        private const string _str_ParsingPath = nameof(_str_ParsingPath);
        private const string _str_PropertyAuthor = nameof(_str_PropertyAuthor);
        private const string _str_Rating = nameof(_str_Rating);
        private const string _str_Subject = nameof(_str_Subject);
        private const string _str_TimeAccessed = nameof(_str_TimeAccessed);
        private const string _str_TimeCreated = nameof(_str_TimeCreated);
        private const string _str_TimeCreatedUTC = nameof(_str_TimeCreatedUTC);
        private const string _str_TimeModified = nameof(_str_TimeModified);
        private const string _str_TimeModifiedUTC = nameof(_str_TimeModifiedUTC);
        private const string _str_Title = nameof(_str_Title);
        private const string _str_User = nameof(_str_User);
        private const string _str_Width = nameof(_str_Width);
        private const string _txt_CreatedDate = nameof(_txt_CreatedDate);
        private const string _txt_ModifiedDate = nameof(_txt_ModifiedDate);
        private const string _txt_DateTimeFormat = nameof(_txt_DateTimeFormat);
        private const string _txt_ErrorOccured = nameof(_txt_ErrorOccured);
        private const string _txt_ImportSinceLastImported = nameof(_txt_ImportSinceLastImported);
        private const string _txt_ImportSinceLastImportedCreated = nameof(_txt_ImportSinceLastImportedCreated);
        private const string _txt_ImportSinceLastImportedCreatedDate = nameof(_txt_ImportSinceLastImportedCreatedDate);
        private const string _txt_ImportSinceLastImportedModified = nameof(_txt_ImportSinceLastImportedModified);
        // Separators: a file name is split at its last dot, a path loses a trailing slash, a filter value is quoted.
        private const string _txt_Dot = ".";
        private const string _txt_Path = "/";
        private const string _txt_Quote = "'";
        private const string _txt_And = "AND";
        private const string _txt_LessThan = "<";
        private const string _txt_GreaterThan = ">";
        private const string _txt_Percentage = "%";
        /// <summary>The status of an entry whose rules are not satisfied (TaskRunner.FileImportConditions).</summary>
        private const string NotSatisfied = nameof(NotSatisfied);
        #endregion

        #region Nested types (as in the migrator's runner of the same family, 018 TaskRunnerCore.NestedTypes)
        /// <summary>
        /// Outcome of checking one metadata rule; ErrorOccurred is kept apart from NotSatisfied so a failed check is
        /// not read as a rule that simply did not match.
        /// </summary>
        private enum MetadataRuleValidationResult
        {
            NotSatisfied,
            Satisfied,
            ErrorOccurred
        }

        /// <summary>The same outcome for a renaming rule.</summary>
        private enum RenamingRuleValidationResult
        {
            NotSatisfied,
            Satisfied,
            ErrorOccurred
        }

        /// <summary>
        /// Final state of a run. The incomplete values keep apart why a run stopped: the evaluation limit, a user
        /// cancel, or a failure that left it unable to go on.
        /// </summary>
        /// <summary>Which folders below an entry get the entry's metadata (the request handlers carry it).</summary>
        public enum FolderOption
        {
            UpdateTopFolderOnly,
            UpdateAllFolders,
            UpdateAllFoldersOnly,
            UpdateAllFilesAndFolders
        }

        private enum ExportResult
        {
            NotSpecified,
            Incomplete,
            Complete,
            CompletedWithWarnings,
            InCompleteByEvalLimit,
            InCompleteByCancellation,
            CouldntContinue,
            Failed,
            TaskNotStarted
        }
        #endregion

        #region ITaskRunner / ICheckSumUpdater
        /// <summary>The activity log file of a run, beside its move and trace logs (TaskRunner.ActivityTracking).</summary>
        private const string ActivityLogFile = @"\TaskActivity.jet";
        private const string ErrorActivityLogFile = @"\TaskErrorActivity.jet";
        private const string ValidationActivityFile = @"\TaskValidation.xml";

        private Dictionary<TaskActivityType, string> _taskValidationActivity;
        private Dictionary<string, Dictionary<TaskLibraryActivityType, string>> _taskLibraryValidationActivity;

        /// <summary>The runner's event source: the progress form and the move dialog listen to it.</summary>
        public Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource TaskRunnerEventSource
        {
            get { return _eventSource; }
        }

        /// <summary>
        /// Opens the run's activity log and error activity log in activityLogPath (each with its header row), before
        /// RunTask; CloseTaskActivityPersistance closes them. The run is initialized first (TaskRunner.ConstructorsAndPhases Initialize:
        /// a fresh validation record and the product's text delimiter, which the logs' rows are joined with).
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool success = false;
            Initialize();
            try
            {
                _activityLogPath = activityLogPath;
                if (!Directory.Exists(activityLogPath))
                {
                    Directory.CreateDirectory(activityLogPath);
                }
                string header = StringFormat.DoubleQuotes("LoggingTime") + _textDelimiter +
                                StringFormat.DoubleQuotes("SN") + _textDelimiter +
                                StringFormat.DoubleQuotes("SourcePath") + _textDelimiter +
                                StringFormat.DoubleQuotes("DestinationPath") + _textDelimiter +
                                StringFormat.DoubleQuotes("Version") + _textDelimiter +
                                StringFormat.DoubleQuotes("Size") + _textDelimiter +
                                StringFormat.DoubleQuotes("Result") + _textDelimiter +
                                StringFormat.DoubleQuotes("Remarks") + _textDelimiter +
                                StringFormat.DoubleQuotes("Status") + _textDelimiter +
                                StringFormat.DoubleQuotes("Info") + _textDelimiter +
                                StringFormat.DoubleQuotes("FileVersion");
                _activityLogWriter = new StreamWriter(activityLogPath + ActivityLogFile, false, Encoding.Unicode);
                _activityLogWriter.WriteLine(header);
                _activityLogWriter.Flush();
                _errorActivityLogWriter = new StreamWriter(activityLogPath + ErrorActivityLogFile, false, Encoding.Unicode);
                _errorActivityLogWriter.WriteLine(header);
                _errorActivityLogWriter.Flush();
                success = true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CreateTaskActivityPersistance", "Failed to create Activity Log.", ex.Message);
            }
            return success;
        }

        /// <summary>
        /// Checks a task without importing: the run goes through every step with the validation flag set, so items are
        /// read and counted and nothing is written to the destination.
        /// </summary>
        public Pelvera.DocKIT.RunTaskResult ValidateTaskSettings(TaskBase taskBase)
        {
            _isTaskValidationRun = true;
            return RunTask(taskBase.TaskName, false);
        }

        /// <summary>Starts an empty validation record (TaskRunner.ConstructorsAndPhases Initialize).</summary>
        private void InitializeTaskValidationActivity()
        {
            _taskValidationActivity = new Dictionary<TaskActivityType, string>();
            _taskLibraryValidationActivity = new Dictionary<string, Dictionary<TaskLibraryActivityType, string>>(StringComparer.InvariantCultureIgnoreCase);
        }

        public void UpdateTaskActivity(TaskActivityType activityName, string activityValue)
        {
            if (_taskValidationActivity == null)
                InitializeTaskValidationActivity();
            _taskValidationActivity[activityName] = activityValue;
        }

        public void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue)
        {
            if (_taskLibraryValidationActivity == null)
                InitializeTaskValidationActivity();
            Dictionary<TaskLibraryActivityType, string> library;
            if (!_taskLibraryValidationActivity.TryGetValue(libraryName ?? string.Empty, out library))
            {
                library = new Dictionary<TaskLibraryActivityType, string>();
                _taskLibraryValidationActivity[libraryName ?? string.Empty] = library;
            }
            library[activityName] = activityValue;
        }

        /// <summary>Writes the validation record to the run's folder (after each activity-log entry and once the task is read).</summary>
        private void SerializeTaskValidationActivity()
        {
            try
            {
                if (_taskValidationActivity == null)
                    return;
                XElement root = new XElement("TaskValidation", new XAttribute("TaskName", _taskName ?? string.Empty));
                foreach (KeyValuePair<TaskActivityType, string> activity in _taskValidationActivity)
                    root.Add(new XElement("Activity", new XAttribute("Name", activity.Key.ToString()), activity.Value ?? string.Empty));
                foreach (KeyValuePair<string, Dictionary<TaskLibraryActivityType, string>> library in _taskLibraryValidationActivity)
                {
                    XElement libraryElement = new XElement("Library", new XAttribute("Name", library.Key));
                    foreach (KeyValuePair<TaskLibraryActivityType, string> activity in library.Value)
                        libraryElement.Add(new XElement("Activity", new XAttribute("Name", activity.Key.ToString()), activity.Value ?? string.Empty));
                    root.Add(libraryElement);
                }
                if (!Directory.Exists(_taskRunUpdationPath))
                    Directory.CreateDirectory(_taskRunUpdationPath);
                root.Save(_taskRunUpdationPath + ValidationActivityFile);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.SerializeTaskValidationActivity", ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// A source path or URL with its percent-escapes decoded (as the list updater's runner of the same family does,
        /// 023 TaskRunnerCore.Formulas): Uri's decoding, else the web decoding; empty when neither can.
        /// </summary>
        private string UnescapeDataString(string url)
        {
            try
            {
                return Uri.UnescapeDataString(url);
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, "UnescapeDataString", url, e.Message);
            }
            try
            {
                return System.Web.HttpUtility.UrlDecode(url);
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>The delimiter of the run's text logs and source lists: the product's text delimiter (Initialize).</summary>
        private void InitializeProductDelimiter()
        {
            _textDelimiter = _productSettings.JetTextDelimiter;
        }

        #region Content type of an item (carried over from 023 TaskRunnerCore.FolderMetadataValues SetContentType, over the one target model)
        // Messages of the content type step (placeholders holding their own names, BUILD.md).
        private const string ContentTypeNotApplicable = nameof(ContentTypeNotApplicable);
        private const string ContentTypeNotFound = nameof(ContentTypeNotFound);

        /// <summary>
        /// Gives the item (a file or folder) the library's content type of the given name or id: the content type and
        /// content type id fields are set on the item and contentType is the type found. Returns an empty string on
        /// success, otherwise a message: a type that is not found, or whose id does not fit the item (documents
        /// 0x0101, folders 0x0120), is not applied.
        /// </summary>
        private string SetContentType(Pelvera.SharePoint.Lists.RemoteItem target, string contentTypeName, Pelvera.SharePoint.Lists.ListField contentTypeField, Pelvera.SharePoint.Lists.ListField contentTypeIdField, ref Microsoft.SharePoint.Client.ContentType contentType)
        {
            string result = string.Empty;
            try
            {
                contentType = null;
                if (contentTypeName != null)
                {
                    contentType = target.List.GetContentType(contentTypeName.Trim());
                    string prefix = target is Pelvera.SharePoint.Lists.RemoteFolder ? "0x0120" : "0x0101";
                    if (contentType != null && contentType.StringId.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (contentTypeField != null)
                            target.SetFieldValue(contentTypeField.GetInternalName(), contentType.Name);
                        if (contentTypeIdField != null)
                            target.SetFieldValue(contentTypeIdField.GetInternalName(), contentType.StringId);
                    }
                    else
                    {
                        result = string.Format(ContentTypeNotApplicable, contentTypeName);
                    }
                    if (contentType == null)
                    {
                        result = string.Format(ContentTypeNotFound, contentTypeName);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunner), nameof(SetContentType), ex.Message);
            }
            return result;
        }
        #endregion

        #region Value of a field of an item
        /// <summary>
        /// Sets a mapped value on a field of the item being imported (TaskRunner.FieldValueAssignment, FieldsAndBusinessData): managed-metadata fields through
        /// SetMetadataValueForTaxonomy, external-data fields through SetMetadataValueForBDC, any other field as it
        /// stands. compiledValue is the value as set for the field; the result is the message of what failed (empty
        /// when nothing did).
        /// </summary>
        private string SetMetadataValue(Pelvera.SharePoint.Lists.RemoteItem remoteObject, Pelvera.SharePoint.Lists.ListField field, string value, out string compiledValue)
        {
            string type = field.GetMappingType();
            if (type.StartsWith("TaxonomyFieldType", StringComparison.OrdinalIgnoreCase))
                return SetMetadataValueForTaxonomy(remoteObject, field, value, out compiledValue);
            if (string.Equals(type, "BusinessData", StringComparison.OrdinalIgnoreCase))
                return SetMetadataValueForBDC(remoteObject, field, value, out compiledValue);
            compiledValue = value;
            remoteObject.SetFieldValue(field.GetInternalName(), value);
            return string.Empty;
        }
        #endregion

        #region System data of an item (carried over from 018 TaskRunnerCore.PersistSystemData PersistSystemData, over the item's default fields)
        /// <summary>
        /// Writes the item's system dates, users and approval status, as the mapping asks, through the server service
        /// (_x64updater): the values are the item's default fields (DefaultItemFields), dates in universal time where
        /// one was read. Nothing is written without the service. Always returns true: the service's client logs failures.
        /// </summary>
        private bool PersistSystemData(Pelvera.SharePoint.Lists.List list, Pelvera.SharePoint.Lists.RemoteItem item, FieldValues[] defaultFields)
        {
            if (_x64updater == null || !_x64updater.CanUpdateSystemMetadata || _mappingSettings == null || defaultFields == null || defaultFields.Length <= (int)DefaultItemFields.HTMLCONVERSIONMODIFIEDBY)
                return true;
            bool isFolder = item is Pelvera.SharePoint.Lists.RemoteFolder;
            MetadataSettings settings = _mappingSettings.MetadataSettings;
            var details = new Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateDetails();
            details.UpdateType = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
            details.IsFolder = isFolder;
            // The item gets no new version from the system update.
            details.SuppressVersion = true;

            FieldValues status = defaultFields[(int)DefaultItemFields.FILECONTENTAPPROVALSTATUS];
            if (list.IsContentApprovalEnabled && status != null && status.FieldValue is SPContentApprovalStatusType && (SPContentApprovalStatusType)status.FieldValue != SPContentApprovalStatusType.Undefined)
            {
                details.UpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                details.ApprovalStatusType = (Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType)(int)(SPContentApprovalStatusType)status.FieldValue;
                details.Comment = Convert.ToString(defaultFields[(int)DefaultItemFields.FILECONTENTAPPROVALSTATUS_APPROVALCOMMENTS]?.FieldValue);
            }

            if (isFolder ? settings.ImportFolderCreatedDate : settings.ImportFileCreatedDate)
            {
                details.UpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                details.SystemDateUpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                details.CreatedKind = SystemDate(defaultFields[(int)DefaultItemFields.FILECREATEDDATE], out details.Created);
            }
            if (isFolder ? settings.ImportFolderModifiedDate : settings.ImportFileModifiedDate)
            {
                details.UpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                details.SystemDateUpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                details.ModifiedKind = SystemDate(defaultFields[(int)DefaultItemFields.FILEMODIFIEDDATE], out details.Modified);
            }
            if (isFolder ? settings.ImportFolderCreatedBy : settings.ImportFileCreatedBy)
            {
                details.UpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                details.SystemUserUpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                details.CreatedBy = SystemUser(defaultFields[(int)DefaultItemFields.HTMLCONVERSIONCREATEDBY]);
            }
            if (isFolder ? settings.ImportFolderModifiedBy : settings.ImportFileModifiedBy)
            {
                details.UpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                details.SystemUserUpdateType |= Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                details.ModifiedBy = SystemUser(defaultFields[(int)DefaultItemFields.HTMLCONVERSIONMODIFIEDBY]);
            }

            if (details.UpdateType != Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
            {
                if (isFolder)
                    _x64updater.UpdateSystemMetadataForFolder(item.GetUrl(), details);
                else
                    _x64updater.UpdateSystemMetadata(item.GetUrl(), details);
            }
            return true;
        }

        /// <summary>A date default field's value: its universal time when one was read, else the local time.</summary>
        private static Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemDateTimeKind SystemDate(FieldValues field, out DateTime value)
        {
            if (field != null && field.SecondaryValue is DateTime && (DateTime)field.SecondaryValue != DateTime.MinValue)
            {
                value = (DateTime)field.SecondaryValue;
                return Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemDateTimeKind.Utc;
            }
            value = field != null && field.FieldValue is DateTime ? (DateTime)field.FieldValue : DateTime.MinValue;
            return Pelvera.XPlica.Exporting.XPlicaListManagement12.SPSystemDateTimeKind.Local;
        }

        /// <summary>A user default field's value: the user's identity where one was resolved, else the value read.</summary>
        private static string SystemUser(FieldValues field)
        {
            if (field == null)
                return string.Empty;
            return Convert.ToString(field.SecondaryValue ?? field.FieldValue);
        }
        #endregion

        #region Name and length rules of a destination (carried over from the other copy, DocumentImport/ImportTask.ValidationAndActivity:
        // IsValidFileName and IsWithinLengthLimits)
        // The reserved name marker and prefix of that copy's string table (placeholders holding their own names, BUILD.md).
        private const string ReservedNameMarker = nameof(ReservedNameMarker);
        private const string ReservedNamePrefix = nameof(ReservedNamePrefix);

        /// <summary>
        /// Checks only the last path segment, with its extension removed. The online character set is smaller than the
        /// on-premises one; allowEscapeChars (SharePoint 2013 or later, TaskRunner.FileImportConditions, FolderImportConditions) also lets '#' and '%' through.
        /// </summary>
        private bool IsValidFileName(string path, bool isOnline, bool allowEscapeChars)
        {
            string name = path;
            char[] invalidCharacters = new char[] { '"', '#', '%', '&', '*', ':', '<', '>', '?', '/', '{', '|', '}', '~', '\\' };
            char[] invalidOnlineCharacters = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|', '#', '%' };
            if (allowEscapeChars)
            {
                invalidCharacters = invalidCharacters.Where(c => c != '#' && c != '%').ToArray();
                invalidOnlineCharacters = invalidOnlineCharacters.Where(c => c != '#' && c != '%').ToArray();
            }

            int slashIndex = path.LastIndexOf('/');
            if (slashIndex != -1 && slashIndex + 1 != path.Length)
            {
                name = path.Substring(slashIndex + 1);
            }
            int dotIndex = name.LastIndexOf('.');
            if (dotIndex != -1)
            {
                name = name.Substring(0, dotIndex);
            }

            if (isOnline)
            {
                return !name.EndsWith(ReservedNameMarker) && name.IndexOfAny(invalidOnlineCharacters) == -1;
            }
            if (name.StartsWith(ReservedNameMarker) || name.StartsWith(ReservedNamePrefix) || name.EndsWith(ReservedNameMarker))
            {
                return false;
            }
            return name.IndexOfAny(invalidCharacters) == -1;
        }

        /// <summary>Online a name may have up to 256 characters and the path up to 250; on premises 128 and 260.</summary>
        private bool IsValidLength(string path, bool isOnline)
        {
            string name = string.Empty;
            int slashIndex = path.LastIndexOf('/');
            if (slashIndex != -1 && slashIndex + 1 != path.Length)
            {
                name = path.Substring(slashIndex + 1);
            }
            if (isOnline)
            {
                return name.Length <= 256 && path.Length <= 250;
            }
            return name.Length <= 128 && path.Length <= 260;
        }
        #endregion

        #region Content approval status of an item (carried over from 023 TaskRunner.Sharepoint.Core SetContentApprovalStatus)
        private const string ContentApprovalStatusNotValid = nameof(ContentApprovalStatusNotValid);

        /// <summary>
        /// The approval status named by a value (Approved, Rejected or Denied, Pending, Draft, Scheduled; case and
        /// surrounding blanks ignored). The default is Approved; a file in a library with content approval starts as
        /// Pending. A value that names no status keeps the default and gives a message naming it.
        /// </summary>
        private SPContentApprovalStatusType SetContentApprovalStatus(Pelvera.SharePoint.Lists.List list, string contentApprovalStatus, bool isFolder, out string errorMessage)
        {
            errorMessage = string.Empty;
            SPContentApprovalStatusType status = SPContentApprovalStatusType.Approved;
            try
            {
                if (!isFolder && list.IsContentApprovalEnabled)
                    status = SPContentApprovalStatusType.Pending;
                if (contentApprovalStatus != null)
                {
                    string name = contentApprovalStatus.Trim();
                    if (string.Equals(name, "Rejected", StringComparison.InvariantCultureIgnoreCase))
                        name = SPContentApprovalStatusType.Denied.ToString();
                    SPContentApprovalStatusType named;
                    if (Enum.TryParse(name, true, out named) && named <= SPContentApprovalStatusType.Scheduled && !int.TryParse(name, out _))
                        status = named;
                    else
                        errorMessage = string.Format(ContentApprovalStatusNotValid, contentApprovalStatus);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunner), nameof(SetContentApprovalStatus), ex.Message);
            }
            return status;
        }
        #endregion

        /// <summary>The target library of the entry being imported (TaskRunner.TargetConnectAndMigration opens it through the web of the entry's destination).</summary>
        internal Pelvera.SharePoint.Lists.List _list;

        /// <summary>The web of the entry's destination and the connection it was found through (TaskRunner.TargetConnectAndMigration).</summary>
        private Pelvera.SharePoint.Lists.TargetWeb _web;
        private Pelvera.SharePoint.Remoting.RequestManagement.SPRequestManager _destinationRequestManager;

        /// <summary>The target folder of the entry (TaskRunner.TargetConnectAndMigration) and the document set that later files go into (TaskRunner.FolderProcess, ImportProcess).</summary>
        private Pelvera.SharePoint.Lists.RemoteFolder _folder;
        private Pelvera.SharePoint.Lists.RemoteFolder _docSetFolder;
        /// <summary>The content type of the folder last processed (TaskRunner.FolderProcess sets it, TaskRunner.ImportProcess reads it).</summary>
        private Microsoft.SharePoint.Client.ContentType _folderCType;

        // The request parity a connection is opened with, as the list pages make it (carried over from 022
        // SharePointLibraryLists.RequestParityProvider; its key values are the first commit's placeholders, and
        // HttpRequestManager checks the parity as it stands).
        private const string REQUEST_PARITY = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest";
        private const string PARITY_PASSPHRASE = "<passphrase>";
        private const string PARITY_SALTVALUE = "<salt>";
        private const int PARITY_ITERATIONS = 367;
        private const string PARITY_INITVECTOR = "<init-vector>";
        private const short PARITY_KEYSIZE = 256;

        private static string GetRequestParity()
        {
            return Cryptographer.AesEncrypt(PARITY_PASSPHRASE, PARITY_SALTVALUE, PARITY_INITVECTOR, PARITY_ITERATIONS, REQUEST_PARITY, PARITY_KEYSIZE);
        }

        #region Counters of the run and its imported items (each file and folder step ends in one of these)
        // The counters feed the progress and the summary (TaskRunner.ActivityTracking, TaskRunner.ConstructorsAndPhases); the library statistics and
        // the entry's remaining files, folders and bytes are kept in TaskStatus.xml and the task entries. A handled
        // file or folder, whatever its result, is read off its entry's remaining count.
        private void CountFile(int entryIndex, string libraryUrl, double size, string counter)
        {
            _runnerListStatistics?.AddResult(libraryUrl, counter, size);
            _runnerEntries?.ModifyEntryDetails(entryIndex, "TotalFileRead", 1, true, size);
        }

        private void CountFolder(int entryIndex, string libraryUrl, string counter)
        {
            _runnerListStatistics?.AddResult(libraryUrl, counter, 0);
            _runnerEntries?.ModifyEntryDetails(entryIndex, "TotalFolderRead", 1, false, 0);
        }

        internal void IncrementFileImported(int entryIndex, string libraryUrl, double size)
        {
            _totalFiles++;
            _totalSize += size;
            CountFile(entryIndex, libraryUrl, size, "FilesImported");
        }

        internal void IncrementFileError(int entryIndex, string libraryUrl, double size)
        {
            _fileImportErrors++;
            _errorSize += size;
            CountFile(entryIndex, libraryUrl, size, "FileErrors");
        }

        internal void IncrementFileIgnored(int entryIndex, string libraryUrl, double size)
        {
            _filesIgnored++;
            CountFile(entryIndex, libraryUrl, size, "FilesIgnored");
        }

        /// <summary>A folder imported; one that the run itself created for the path (isNewFolder) is not counted.</summary>
        internal void IncrementFolderImported(int entryIndex, string libraryUrl, bool isNewFolder)
        {
            if (isNewFolder)
                return;
            _totalFolders++;
            CountFolder(entryIndex, libraryUrl, "FoldersImported");
        }

        internal void IncrementFolderError(int entryIndex, string libraryUrl, string sourcePath, string folderUrl, string remarks)
        {
            _folderImportErrors++;
            CountFolder(entryIndex, libraryUrl, "FolderErrors");
        }

        internal void IncrementFolderIgnored(int entryIndex, string libraryUrl, string sourcePath, string folderUrl, string remarks)
        {
            _foldersIgnored++;
            CountFolder(entryIndex, libraryUrl, "FoldersIgnored");
        }

        /// <summary>An entry whose destination can't be reached: none of it is imported.</summary>
        internal void IncrementError(int entryIndex, string sourcePath, string destinationPath, string message)
        {
            _inputErrors++;
            ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, sourcePath, destinationPath, message);
        }

        /// <summary>The items this task imported (ImportedItems.xml in the task's audit folder), one row a destination and source.</summary>
        private void CreateImportedItemsTable()
        {
            _tableImportedItems = new DataTable("ImportedItem");
            DataColumn destination = _tableImportedItems.Columns.Add("DestinationPath", typeof(string));
            DataColumn source = _tableImportedItems.Columns.Add("SourcePath", typeof(string));
            _tableImportedItems.Columns.Add("ImportedDate", typeof(DateTime));
            _tableImportedItems.Columns.Add("TaskHistoryPath", typeof(string));
            _tableImportedItems.PrimaryKey = new[] { destination, source };
        }

        private void LoadImportedItemsIntoDatatable(string importedItemsFilePath)
        {
            _tableImportedItems.ReadXml(importedItemsFilePath);
        }

        private void WriteImportedItems(string importedItemsFolderPath, string importedItemsFilePath)
        {
            if (!Directory.Exists(importedItemsFolderPath))
                Directory.CreateDirectory(importedItemsFolderPath);
            _tableImportedItems.WriteXml(importedItemsFilePath, XmlWriteMode.WriteSchema);
        }

        /// <summary>Records an imported item; one imported again keeps its row with the new date and history.</summary>
        internal void AddImportedItems(string destinationPath, string sourcePath, DateTime importDate, string taskHistoryPath)
        {
            if (_tableImportedItems == null)
                return;
            DataRow row = _tableImportedItems.Rows.Find(new object[] { destinationPath, sourcePath });
            if (row == null)
            {
                row = _tableImportedItems.NewRow();
                row["DestinationPath"] = destinationPath;
                row["SourcePath"] = sourcePath;
                _tableImportedItems.Rows.Add(row);
            }
            row["ImportedDate"] = importDate;
            row["TaskHistoryPath"] = taskHistoryPath;
        }
        #endregion

        #region Document properties of the file being imported (DSOFile)
        // The run opens the properties of each source file once (CreateInstanceForFilePropertyContainers, TaskRunner.ImportProcess)
        // and reads the mapped ones by name until it clears them; as the engine's other copy reads them
        // (DocumentImporter.PropertiesAndItemMetadata ReadCustomProperty / ReadDocumentProperties): a custom property of that name, else the
        // summary property of that name.
        private readonly Dictionary<string, DSOFile.OleDocumentProperties> _filePropertyContainers =
            new Dictionary<string, DSOFile.OleDocumentProperties>(StringComparer.InvariantCultureIgnoreCase);

        private void CreateInstanceForFilePropertyContainers(string sourcePath)
        {
            ClearFilePropertyContainers();
            if (System.IO.File.Exists(sourcePath))
                FilePropertyContainer(sourcePath);
        }

        private DSOFile.OleDocumentProperties FilePropertyContainer(string filePath)
        {
            DSOFile.OleDocumentProperties properties;
            if (!_filePropertyContainers.TryGetValue(filePath, out properties))
            {
                properties = new DSOFile.OleDocumentProperties();
                properties.Open(filePath, true, DSOFile.dsoFileOpenOptions.dsoOptionOpenReadOnlyIfNoWriteAccess);
                _filePropertyContainers.Add(filePath, properties);
            }
            return properties;
        }

        private void ClearFilePropertyContainers()
        {
            foreach (DSOFile.OleDocumentProperties properties in _filePropertyContainers.Values)
                properties.Close(false);
            _filePropertyContainers.Clear();
        }

        /// <summary>The value of the file's document property propertyName; errorMessage says why there is none.</summary>
        private string FetchFileProperties(string propertyName, string filePath, out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                DSOFile.OleDocumentProperties properties = FilePropertyContainer(filePath);
                foreach (DSOFile.CustomProperty custom in properties.CustomProperties)
                {
                    if (string.Equals(custom.Name, propertyName, StringComparison.InvariantCultureIgnoreCase))
                        return Convert.ToString(custom.get_Value());
                }
                System.Reflection.PropertyInfo summary = typeof(DSOFile.SummaryProperties).GetProperty(propertyName.Trim(),
                    System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                if (summary != null)
                    return Convert.ToString(summary.GetValue(properties.SummaryProperties));
                errorMessage = "No document property " + propertyName;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, "FetchFileProperties", filePath, ex.Message);
            }
            return string.Empty;
        }

        /// <summary>
        /// The value of the folder's property propertyName as the file system holds it (Name, FullName, CreationTime,
        /// LastWriteTime, Attributes …; TaskRunner.FolderSystemMetadata, FileImportConditions: folder names, dates and users from folder properties);
        /// errorMessage says why there is none.
        /// </summary>
        private string FetchFolderProperties(string propertyName, string folderPath, out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                System.Reflection.PropertyInfo property = typeof(DirectoryInfo).GetProperty(propertyName.Trim(),
                    System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                if (property != null)
                    return Convert.ToString(property.GetValue(new DirectoryInfo(folderPath)), System.Globalization.CultureInfo.CurrentCulture);
                errorMessage = "No folder property " + propertyName;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, "FetchFolderProperties", folderPath, ex.Message);
            }
            return string.Empty;
        }

        /// <summary>
        /// The shell property propertyName (SystemProperty) of a file or folder, for the file system and media columns of a
        /// metadata rule row (TaskRunner.MetadataRuleRows). The shell's property store is not on this system: the file system gives the
        /// attributes, path and names, the run's user and computer, the document properties (DSOFile) the summary
        /// ones; any other property (media, image) has no value, and action says so.
        /// </summary>
        private void RetriveFilePropertyFor(string path, string propertyName, out string propertyValue, out string action)
        {
            propertyValue = string.Empty;
            action = string.Empty;
            try
            {
                switch (propertyName)
                {
                    case SystemProperty._str_Attributes: propertyValue = System.IO.File.GetAttributes(path).ToString(); return;
                    case SystemProperty._str_ItemPathDisplay:
                    case SystemProperty._str_ParsingPath: propertyValue = System.IO.Path.GetFullPath(path); return;
                    case SystemProperty._str_NameWithoutExtension: propertyValue = System.IO.Path.GetFileNameWithoutExtension(path); return;
                    case SystemProperty._str_UserName: propertyValue = Environment.UserName; return;
                    case SystemProperty._str_ComputerName: propertyValue = Environment.MachineName; return;
                }
                DSOFile.SummaryProperties summary = FilePropertyContainer(path).SummaryProperties;
                switch (propertyName)
                {
                    case SystemProperty._proTitle: propertyValue = summary.Title; return;
                    case SystemProperty._proSubject: propertyValue = summary.Subject; return;
                    case SystemProperty._proDescriptionAuthor: propertyValue = summary.Author; return;
                    case SystemProperty._proKeywords: propertyValue = summary.Keywords; return;
                    case SystemProperty._proComment: propertyValue = summary.Comments; return;
                    case SystemProperty._proCompany: propertyValue = summary.Company; return;
                }
                action = propertyName;
            }
            catch (Exception ex)
            {
                action = propertyName + " " + ex.Message;
            }
        }

        /// <summary>
        /// The value a formula names (TaskRunner.SolveFormula): a metadata column of the item's row for the metadata source, else
        /// a document property of the file (as the list updater's runner of the same family does for its row,
        /// 023 TaskRunnerCore.Formulas ValueFromSource). A name the row does not hold gives an empty value and a log entry.
        /// </summary>
        private string ValueFromSource(string fieldName, string sourceType, Dictionary<string, object> metadata, string filePath)
        {
            string errorMessage;
            if (!string.Equals(sourceType, Compat.EvaluateFormula_SourceType_MetaData(), StringComparison.InvariantCultureIgnoreCase))
                return FetchFileProperties(fieldName.Trim(), filePath, out errorMessage);
            object value;
            if (metadata != null && metadata.TryGetValue(fieldName.Trim(), out value))
                return Convert.ToString(value);
            ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, "ValueFromSource", fieldName, filePath);
            return string.Empty;
        }
        #endregion
    }
}
