/*
 * Holds one list-updating task's settings as an XML-serialized object and converts its column
 * mappings to and from the `Pelvera.DMS.Controls` mapping types. `CreateInstance` either
 * deserializes a saved task and calls `Read`, or builds a new one. `Save` writes the XML and, for
 * updating and deletion tasks, the update-items file. The update-items data is created lazily on
 * first access to `UpdateItems`, so `Paginate` must be set before that access to change whether
 * rows are read. `GetTaskMetadataSettings` and `GetTaskColumnMappingSettings` split
 * `Metadata.columnMapping` into system columns and ordinary columns, and
 * `SaveTemplateMappingToTaskMapping` rebuilds that list from a template, using
 * `GetCommonEnumValues` and `GetDefaultValues` as inverse lookups between type strings and option
 * enums.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Exception;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Data;
using Pelvera.Dockit.AllList.Updating.Model;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [Serializable]
    [XmlType("TaskSettings", Namespace = "http://schemas.pelvera.com/Dockit2010/tasksettings/")]
    public partial class TaskSettings : TaskBase
    {
        
        /// <summary>
        /// Category and description are written as XML attributes on the root element, and both
        /// start empty rather than null.
        /// </summary>
        [XmlAttribute]
        public string CategoryName = string.Empty;

        [XmlAttribute]
        public string Description = string.Empty;

        /// <summary>
        /// Each nested section is created by its initializer, so a task built without a file still
        /// has every section to read and write.
        /// </summary>
        [XmlElement]
        public FileOptions FileOptions = new FileOptions();

        /// <summary>
        /// The lookup file's `MetadataFile` and `MetadataSheet` are compared with the batch file
        /// and sheet in `IsBatchFileUsedAsLookupFile`.
        /// </summary>
        [XmlElement]
        public LookupDataFile Lookup = new LookupDataFile();
        /// <summary>
        /// `columnMapping` inside this section is the list that the mapping methods below read, and
        /// that `SaveTemplateMappingToTaskMapping` clears and rebuilds; its content-type fields are
        /// also filled from templates.
        /// </summary>
        [XmlElement]
        public MetadataSettings Metadata = new MetadataSettings();
        /// <summary>
        /// `BatchFileName` and `BatchSheetName` decide which file and sheet batch-mode tasks load
        /// in `PrepareUpdateItems`.
        /// </summary>
        [XmlElement]
        public BatchFileOptions BatchOptions = new BatchFileOptions();
        [XmlElement]
        public SiteDetails DestinationSite = new SiteDetails();
        [XmlElement]
        public FolderOptions FolderOptions = new FolderOptions();

        [XmlElement]
        public MetadataRuleSettings UpdateRuleSettings = new MetadataRuleSettings();

        [XmlElement]
        public DeleteRuleSettings DeleteRuleSettings = new DeleteRuleSettings();


        /// <summary>
        /// Rule lists are written as a wrapper element holding one child element per rule.
        /// </summary>
        [XmlArray("MetadataRules")]
        [XmlArrayItem("MetadataRule")]
        public List<UpdateRules> metadataRules = new List<UpdateRules>();


        [XmlArray("DeleteRules")]
        [XmlArrayItem("DeleteRule")]
        public List<DeleteRules> deleteRules = new List<DeleteRules>();


        /// <summary>
        /// File and folder metadata columns are serialized as separate wrapper elements with their
        /// own item names.
        /// </summary>
        [XmlArray("FileMetadataColumns")]
        [XmlArrayItem("FileMetadata")]
        public List<FileMetadata> FileMetadataColumns = new List<FileMetadata>();

        [XmlArray("FolderMetadataColumns")]
        [XmlArrayItem("FolderMetadata")]
        public List<FolderMetadata> FolderMetadataColumns = new List<FolderMetadata>();

        /// <summary>
        /// This is an auto-property rather than a field, but it is serialized the same way, as a
        /// wrapper with one `FieldName` element per entry.
        /// </summary>
        [XmlArray("FieldNameCollection")]
        [XmlArrayItem("FieldName")]
        public List<FieldNameCollection> FieldNameCollection { get; set; } = new List<FieldNameCollection>();

        /// <summary>
        /// Only the named constructors seed this list with four fixed codes; the parameterless
        /// constructor used during deserialization leaves it empty, so a loaded task holds just the
        /// codes stored in its file.
        /// </summary>
        [XmlArray("ErrorNumbers")]
        [XmlArrayItem("ErrorCode")]
        public List<int> ErrorNumbers = new List<int>();

        /// <summary>
        /// Both flags are plain XML attributes and are false unless set or read from the file.
        /// </summary>
        [XmlAttribute]
        public bool IsRunRequires;

        [XmlAttribute]
        public bool IsScheduleTask;

        /// <summary>
        /// Backing field for `Paginate`; it is not saved, so each loaded instance starts
        /// unpaginated.
        /// </summary>
        [XmlIgnore]
        bool _paginate;

        /// <summary>
        /// Cache for `UpdateItems`: null means it has not been prepared yet, or that the task type
        /// has no update items.
        /// </summary>
        [XmlIgnore]
        private UpdateItemsDataFile _updateItems;

        private const string METADATA_FILE = "Metadata File";
        private const string SPECIFIC_VALUE = "None";
        private const string SHAREPOINT_DEFAULT = "None";
        private const string FILE_PROPERTIES = "File Properties";
        private const string USE_FUNCTION = "Use Function";
        private const string CUSTOM_PROPERTIES = "Custom Properties";

        #region Constructors

        /// <summary>
        /// Deserialization uses this constructor, so it passes empty name and type to the base and
        /// adds no error codes; the values come from the XML afterwards.
        /// </summary>
        public TaskSettings() : base("", "")
        {
            _updateItems = null;
        }

        /// <summary>
        /// Used for a new task that has no saved file yet; it seeds the four default error codes.
        /// </summary>
        internal TaskSettings(string taskName, string taskType) : base(taskName, taskType)
        {   
            _updateItems = null;
            ErrorNumbers.Add(-700); ErrorNumbers.Add(-702); ErrorNumbers.Add(-703); ErrorNumbers.Add(-704);
        }

        /// <summary>
        /// Same as the two-argument constructor, but it also records the folder that holds the
        /// task's settings.
        /// </summary>
        internal TaskSettings(string taskName, string taskType, string taskSettingsPath) : base(taskName, taskType)
        {
            _updateItems = null;
            ErrorNumbers.Add(-700); ErrorNumbers.Add(-702); ErrorNumbers.Add(-703); ErrorNumbers.Add(-704);
            //Get the task settings path value here
            TaskSettingsPath = taskSettingsPath;
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// Hides the base factory. A non-empty name loads the saved task; an empty name builds a
        /// new one. Only the empty string chooses the new-task branch, so any other value, null
        /// included, goes to the load branch.
        /// </summary>
        public new static TaskSettings CreateInstance(string taskName, string taskType)
        {
            if (taskName != "")
            {
                TaskSettings _this;
                // The `taskType` argument is not used on this path; everything except what `Read`
                // adds comes from the deserialized file.
                _this = XmlSerializationManager<TaskSettings>.Deserialize(TaskBase.GetTaskSettingsFile(taskName));
                // `Read` runs on the fully deserialized object, after every serialized field has
                // been filled.
                _this.Read();
                return _this;
            }
            else
            {
                return new TaskSettings(taskName, taskType);
            }
            
        }

        /// <summary>
        /// Same as the two-argument factory, but the settings file is resolved against an explicit
        /// folder.
        /// </summary>
        public new static TaskSettings CreateInstance(string taskName, string taskType, string taskSettingsPath)
        {
            if (taskName != "")
            {
                TaskSettings _this;
                // The file is located from both the name and the given folder before
                // deserializing.
                _this = XmlSerializationManager<TaskSettings>.Deserialize(TaskBase.GetTaskSettingsFile(taskName, taskSettingsPath));
                // The path is assigned after deserialization and before `Read`, so the loaded
                // instance carries the folder it was read from.
                _this.TaskSettingsPath = taskSettingsPath;
                _this.Read();
                return _this;
            }
            else
            {
                return new TaskSettings(taskName, taskType, taskSettingsPath);
            }
        }


        /// <summary>
        /// Returns false and writes nothing when the base save fails. Otherwise it serializes this
        /// object and, for updating and deletion tasks, writes the update items next to it, then
        /// returns true.
        /// </summary>
        public override bool Save(bool isIncludeSchedule)
        {
            if (!base.Save(isIncludeSchedule)) return false;
            // The whole object, including rules, mappings and error codes, is written to the file
            // given by `TaskSettingsFile`.
            XmlSerializationManager<TaskSettings>.Serialize(this, TaskSettingsFile);

            // Batch-mode tasks take their rows from the batch file, so only these two task types
            // save update items.
            if (TaskType == ListManagement.AllListUpdatingTask || TaskType == ListManagement.AllListDeletionTask)
            {
                // Reading `UpdateItems` here may build and read the items if they were not
                // prepared yet. The file name is reassigned so the items go to this task's CSV
                // file even if preparation returned before setting it.
                UpdateItems.FileName = TaskSettingsCSVFile;
                UpdateItems.SaveUpdateItems();
            }
            return true;
        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Builds `_updateItems` for the current task type and reads its rows unless pagination is
        /// on. Task types not listed leave `_updateItems` null.
        /// </summary>
        private void PrepareUpdateItems()
        {
            switch (TaskType)
            {
                case ListManagement.AllListUpdatingTask:
                case ListManagement.AllListDeletionTask:

                    // A new item set is created for updating and deletion tasks; an unnamed task
                    // has no CSV file yet, so it returns before setting a file name and before
                    // reading.
                    _updateItems = new UpdateItemsDataFile(this.TaskType);
                    if (this.TaskName == "") return;
                    _updateItems.FileName = TaskSettingsCSVFile;
                    break;

                // Batch mode reads from the user's batch file and sheet instead of the task's CSV
                // file.
                case ListManagement.AllListUpdatingBatchMode:
                    _updateItems = new UpdateItemsDataFile(this.TaskType);
                    // With no batch file chosen, the empty item set is kept unread.
                    if (BatchOptions.BatchFileName == "") return;
                    // The batch file name is logged before it is used as the source.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.UI_LOG_HEADER, ListManagement.BatchProcessingFile, BatchOptions.BatchFileName);
                    _updateItems.FileName = BatchOptions.BatchFileName;
                    _updateItems.SheetName = BatchOptions.BatchSheetName;
                    break;
            }

            // With pagination on, rows are left unread here; a null `_updateItems` (other task
            // types) skips reading.
            if (!Paginate && _updateItems != null)
                _updateItems.Read();
        }
        #endregion Private Methods

        #region Properties
        /// <summary>
        /// Must be set before the first `UpdateItems` access to stop the rows from being read,
        /// because preparation runs only while `_updateItems` is null.
        /// </summary>
        [XmlIgnore]
        public bool Paginate
        {
            get { return _paginate; }
            set { _paginate = value; }
        }

        /// <summary>
        /// Lazily prepares the item set on first access. For task types `PrepareUpdateItems` does
        /// not handle, this returns null and repeats preparation on every access.
        /// </summary>
        [XmlIgnore]
        public UpdateItemsDataFile UpdateItems
        {
            get
            {
                if (_updateItems == null)
                {
                    PrepareUpdateItems();
                }
                return _updateItems;
            }
        }

        /// <summary>
        /// True when the batch file and sheet are the same as the lookup metadata file and sheet.
        /// For example, a batch file `a.xlsx` with sheet `S1`, and lookup `a.xlsx` with `S1`, gives
        /// true, while a different sheet gives false. Any exception during the comparison is logged
        /// and the result stays false.
        /// </summary>
        [XmlIgnore]
        public bool IsBatchFileUsedAsLookupFile
        {
            get
            {
                bool isUsed = false;
                try
                {
                    isUsed = (BatchOptions.BatchFileName == Lookup.MetadataFile && BatchOptions.BatchSheetName == Lookup.MetadataSheet);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.UI_LOG_HEADER, ListManagement.BatchFileException, ex.Message);
                }
                return isUsed;
            }
        }

        #endregion Properties

        #region Metadata Mapping

        /// <summary>
        /// Builds the system-column settings (name, dates, users, content types, approval status
        /// and comments) from the first mapping whose target matches each system column, ignoring
        /// case. A system column with no mapping leaves its properties at the new object's
        /// defaults. Any exception stops the remaining columns, and the partly filled object is
        /// still returned.
        /// </summary>
        public Pelvera.DMS.Controls.MetadataSettings GetTaskMetadataSettings()
        {
            Pelvera.DMS.Controls.MetadataSettings MetadataSettings = new Pelvera.DMS.Controls.MetadataSettings();

            try
            {
                // Only the first matching mapping is used, so a duplicate target later in the list
                // has no effect here.
                ColumnMapping nameMapping = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.Name, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (nameMapping != null)
                {
                    // Source and default are trimmed, so whitespace-only values count as empty in
                    // the checks below.
                    string source = nameMapping.Source.Trim();
                    string defaultVal = nameMapping.Default.Trim();

                    // Table 0 of `GetCommonEnumValues` turns the stored type string into a name
                    // option; a string that is not in the table comes back as `string.Empty`, and
                    // this cast then throws.
                    Pelvera.DMS.Controls.MetadataNameOptions Options = (Pelvera.DMS.Controls.MetadataNameOptions)GetCommonEnumValues(nameMapping.Type.ToString(), 0);
                    // An Import type with a non-empty default becomes `Default`, and the default
                    // value replaces the source. For example, type Import, source `Title`, default
                    // `Report` gives option `Default` and a file name of `Report`.
                    if (Options == Pelvera.DMS.Controls.MetadataNameOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataNameOptions.Default;
                    }
                    // The name mapping drives files and folders alike, so each value is copied to
                    // both sides.
                    MetadataSettings.FolderNameOption = Options;
                    MetadataSettings.FileNameOption = Options;
                    MetadataSettings.AlternateFolderName = defaultVal;
                    MetadataSettings.AlternateFileName = defaultVal;
                    MetadataSettings.FileName = source;
                    MetadataSettings.FolderName = source;
                }

                // Both created and modified date mappings use table 1, whose Import fallback is
                // `CurrentSystemDateTime` instead of `Default`.
                ColumnMapping fileCreatedDate = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.FileCreateDate, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (fileCreatedDate != null)
                {
                    string source = fileCreatedDate.Source.Trim();
                    string defaultVal = fileCreatedDate.Default.Trim();

                    // `Type` is passed directly here; the other mappings call `ToString` on the
                    // same string field.
                    Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions Options = (Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions)GetCommonEnumValues(fileCreatedDate.Type, 1);
                    if (Options == Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CurrentSystemDateTime;
                    }

                    MetadataSettings.FileCreatedDateOptions = Options;
                    MetadataSettings.FolderCreatedDateOptions = Options;

                    // Import is turned on only when a source remains. For example, Import with
                    // source `Created` and empty default gives option `None` with the import flags
                    // true, while an empty source and empty default give `None` with the flags
                    // false.
                    MetadataSettings.ImportFileCreatedDate = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.ImportFolderCreatedDate = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.AlternateFileCreatedDate = defaultVal;
                    MetadataSettings.AlternateFolderCreatedDate = defaultVal;
                    MetadataSettings.FileCreatedDate = source;
                    MetadataSettings.FolderCreatedDate = source;
                }

                ColumnMapping fileModifiedDate = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.FileModifiedDate, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (fileModifiedDate != null)
                {
                    string source = fileModifiedDate.Source.Trim();
                    string defaultVal = fileModifiedDate.Default.Trim();

                    Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions Options = (Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions)GetCommonEnumValues(fileModifiedDate.Type.ToString(), 1);
                    if (Options == Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CurrentSystemDateTime;
                    }

                    MetadataSettings.FileModifiedDateOptions = Options;
                    MetadataSettings.FolderModifiedDateOptions = Options;
                    MetadataSettings.ImportFileModifiedDate = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.ImportFolderModifiedDate = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.AlternateFileModifiedDate = defaultVal;
                    MetadataSettings.AlternateFolderModifiedDate = defaultVal;
                    MetadataSettings.FileModifiedDate = source;
                    MetadataSettings.FolderModifiedDate = source;
                }

                // Created-by and modified-by use table 2, whose Import fallback is
                // `CurrentContributor`.
                ColumnMapping fileCreatedBy = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.FileCreatedBy, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (fileCreatedBy != null)
                {
                    string source = fileCreatedBy.Source.Trim();
                    string defaultVal = fileCreatedBy.Default.Trim();

                    Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions Options = (Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions)GetCommonEnumValues(fileCreatedBy.Type.ToString(), 2);
                    if (Options == Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentContributor;
                    }

                    MetadataSettings.FileCreatedBy = source;
                    MetadataSettings.FolderCreatedBy = source;
                    MetadataSettings.FolderCreatedByOptions = Options;
                    MetadataSettings.FileCreatedByOptions = Options;
                    MetadataSettings.ImportFileCreatedBy = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.ImportFolderCreatedBy = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.AlternateFileCreatedBy = defaultVal;
                    MetadataSettings.AlternateFolderCreatedBy = defaultVal;
                    // The alternate-user type is `User` when the default equals
                    // `ListManagement.DocContainerDefault`, and `Profile` for any other default,
                    // including an empty one.
                    MetadataSettings.AlternateFileCreatedByType = MetadataSettings.AlternateFileCreatedBy == ListManagement.DocContainerDefault ? Pelvera.DMS.Controls.AlternatevlaueType.User : Pelvera.DMS.Controls.AlternatevlaueType.Profile;
                    MetadataSettings.AlternateFolderCreatedByType = MetadataSettings.AlternateFolderCreatedBy == ListManagement.DocContainerDefault ? Pelvera.DMS.Controls.AlternatevlaueType.User : Pelvera.DMS.Controls.AlternatevlaueType.Profile;
                }

                // Same steps as created-by, applied to the modified-by properties.
                ColumnMapping fileModifiedBy = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.FileModifiedBy, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (fileModifiedBy != null)
                {
                    string source = fileModifiedBy.Source.ToString();
                    string defaultVal = fileModifiedBy.Default.ToString().Trim();

                    Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions Options = (Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions)GetCommonEnumValues(fileModifiedBy.Type.ToString(), 2);
                    if (Options == Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentContributor;
                    }
                    
                    MetadataSettings.FileModifiedBy = source;
                    MetadataSettings.FolderModifiedBy = source;

                    MetadataSettings.FolderModifiedByOptions = Options;
                    MetadataSettings.FileModifiedByOptions = Options;
                    MetadataSettings.ImportFileModifiedBy = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.ImportFolderModifiedBy = string.IsNullOrEmpty(source) ? false : true;
                    MetadataSettings.AlternateFileModifiedBy = defaultVal;
                    MetadataSettings.AlternateFolderModifiedBy = defaultVal;
                    MetadataSettings.AlternateFileModifiedByType = MetadataSettings.AlternateFileModifiedBy == ListManagement.DocContainerDefault ? Pelvera.DMS.Controls.AlternatevlaueType.User : Pelvera.DMS.Controls.AlternatevlaueType.Profile;
                    MetadataSettings.AlternateFolderModifiedByType = MetadataSettings.AlternateFolderModifiedBy == ListManagement.DocContainerDefault ? Pelvera.DMS.Controls.AlternatevlaueType.User : Pelvera.DMS.Controls.AlternatevlaueType.Profile;
                    
                }

                // File and folder content types are separate mappings, each setting only its own
                // side's three properties and using table 3.
                ColumnMapping contentType = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.ContentType, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (contentType != null)
                {
                    string source = contentType.Source.Trim();
                    string defaultVal = contentType.Default.Trim();

                    Pelvera.DMS.Controls.MetadataContentTypeOptions Options = (Pelvera.DMS.Controls.MetadataContentTypeOptions)GetCommonEnumValues(contentType.Type.ToString(), 3);
                    if (Options == Pelvera.DMS.Controls.MetadataContentTypeOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataContentTypeOptions.Default;
                    }
                    MetadataSettings.FileContentType = source;
                    MetadataSettings.FileContentTypeOption = Options;
                    MetadataSettings.AlternateFileContentType = defaultVal;
                }

                // Folder content type goes to the folder properties only; the file side is left to
                // the mapping above.
                ColumnMapping folderContentType = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.FolderContentType, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (folderContentType != null)
                {
                    string source = folderContentType.Source.Trim();
                    string defaultVal = folderContentType.Default.Trim();

                    Pelvera.DMS.Controls.MetadataContentTypeOptions Options = (Pelvera.DMS.Controls.MetadataContentTypeOptions)GetCommonEnumValues(folderContentType.Type.ToString(), 3);
                    if (Options == Pelvera.DMS.Controls.MetadataContentTypeOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataContentTypeOptions.Default;
                    }
                    MetadataSettings.FolderContentType = source;
                    MetadataSettings.FolderContentTypeOption = Options;
                    MetadataSettings.AlternateFolderContentType = defaultVal;
                }

                // Approval status uses table 6; the option goes to the status properties, and the
                // source becomes the column name on both sides.
                ColumnMapping contentApprovalStatus = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.ContentApprovalStatus, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (contentApprovalStatus != null)
                {
                    string source = contentApprovalStatus.Source.Trim();
                    string defaultVal = contentApprovalStatus.Default.Trim();

                    Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions Options = (Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions)GetCommonEnumValues(contentApprovalStatus.Type.ToString(), 6);
                    if (Options == Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        source = defaultVal;
                        Options = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.Default;
                    }
                    MetadataSettings.FolderContentApprovalStatus = Options;
                    MetadataSettings.FileContentApprovalStatus = Options;
                    MetadataSettings.FileContentApprovalStatusColumnName = source;
                    MetadataSettings.FolderContentApprovalStatusColumnName = source;
                    MetadataSettings.AlternateFileContentApprovalStatus = defaultVal;
                    MetadataSettings.AlternateFolderContentApprovalStatus = defaultVal;
                }

                // Check-in comments use table 4 and set one property set with no file and folder
                // split; source and default are not trimmed here.
                ColumnMapping checkInComments = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.CheckInComments, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (checkInComments != null)
                {
                    string source = checkInComments.Source.ToString();
                    string defaultVal = checkInComments.Default.ToString();

                    Pelvera.DMS.Controls.MetadataCheckInCommentOptions Options = (Pelvera.DMS.Controls.MetadataCheckInCommentOptions)GetCommonEnumValues(checkInComments.Type.ToString(), 4);
                    if (Options == Pelvera.DMS.Controls.MetadataCheckInCommentOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        Options = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Default;
                        source = defaultVal;
                    }

                    MetadataSettings.CheckInComments = source;
                    MetadataSettings.CheckInCommentOption = Options;
                    MetadataSettings.AlternateCheckInComments = defaultVal;
                }

                // Approval comments use table 5 and copy the same value to the file and folder
                // properties.
                ColumnMapping contentApprovalStatusComment = Metadata.columnMapping.Where(map => map.Target.ToString().Equals(ListManagement.ContentApprovalStatusComment, StringComparison.InvariantCultureIgnoreCase)).Select(map => map).FirstOrDefault();
                if (contentApprovalStatusComment != null)
                {
                    string source = contentApprovalStatusComment.Source.ToString();
                    string defaultVal = contentApprovalStatusComment.Default.ToString();

                    Pelvera.DMS.Controls.MetadataApproverCommentOptions Options = (Pelvera.DMS.Controls.MetadataApproverCommentOptions)GetCommonEnumValues(contentApprovalStatusComment.Type.ToString(), 5);
                    if (Options == Pelvera.DMS.Controls.MetadataApproverCommentOptions.None && !string.IsNullOrEmpty(defaultVal))
                    {
                        Options = Pelvera.DMS.Controls.MetadataApproverCommentOptions.Default;
                        source = defaultVal;
                    }
                    MetadataSettings.FileContentApprovalStatusComment = source;
                    MetadataSettings.FolderContentApprovalStatusComment = source;
                    MetadataSettings.FileApproverCommentsOption = Options;
                    MetadataSettings.FolderApproverCommentsOption = Options;
                    MetadataSettings.AlternateFileContentApprovalStatusComment = defaultVal;
                    MetadataSettings.AlternateFolderContentApprovalStatusComment = defaultVal;
                }
            }
            catch (Exception ex)
            {
                // Reached, for example, when a mapping's type string is not in the table, because
                // casting the returned empty string to an enum throws `InvalidCastException`; the
                // system columns after that one are left unset.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.UI_LOG_HEADER, ListManagement.GetTaskMetadata, ex);
            }

            return MetadataSettings;
        }

        /// <summary>
        /// Collects every mapping that is not one of the ten system columns handled by
        /// `GetTaskMetadataSettings` into the control's column list. A mapping that fails is logged
        /// and skipped, so the other columns still come through.
        /// </summary>
        public Pelvera.DMS.Controls.ColumnMapping GetTaskColumnMappingSettings()
        {
            Pelvera.DMS.Controls.ColumnMapping ColumnMapping = new Pelvera.DMS.Controls.ColumnMapping();

            try
            {
                // The outer catch covers failures of the enumeration itself; the inner catch
                // covers a single mapping.
                foreach (ColumnMapping m in Metadata.columnMapping)
                {
                    try
                    {
                        string lType = string.Empty;
                        string source = string.Empty;
                        string defaultVal = string.Empty;

                        // These ten targets are the ones `GetTaskMetadataSettings` reads, so
                        // excluding them keeps each mapping on exactly one side. The test is
                        // case-insensitive, matching the lookups there.
                        if (!m.Target.Equals(ListManagement.Name, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.FileCreateDate, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.FileCreatedBy, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.FileModifiedDate, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.FileModifiedBy, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.ContentType, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.FolderContentType, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.CheckInComments, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.ContentApprovalStatus, StringComparison.InvariantCultureIgnoreCase) && !m.Target.Equals(ListManagement.ContentApprovalStatusComment, StringComparison.InvariantCultureIgnoreCase))
                        {
                            lType = m.Type;
                            source = m.Source;
                            defaultVal = m.Default;

                            // The same Import-with-default rule as the system columns, expressed
                            // as strings. For example, type Import, source `Dept`, default `Sales`
                            // becomes type Specific with source `Sales` and default `Sales`.
                            if (lType == ListManagement.Import && !string.IsNullOrEmpty(defaultVal))
                            {
                                lType = ListManagement.Specific;
                                source = defaultVal;
                            }
                            // The target column comes first, followed by type, source and default
                            // in that order.
                            ColumnMapping.Columns.Add(new Pelvera.DMS.Controls.MappingColumns(m.Target, lType, source, defaultVal));
                        }
                    }
                    catch (Exception ex)
                    {
                        // The failing mapping is logged and skipped, and the loop goes on with the
                        // next one.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.InfoHeadingPrefix1, ListManagement.MappingDetailsEx, ex);
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged if enumerating the list fails; whatever columns were added before that
                // are returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.InfoHeadingPrefix1, ListManagement.TaskListMappingsFailed, ex);
            }
            return ColumnMapping;

        }

        /// <summary>
        /// Maps a stored type string to one of seven option enums chosen by `traverseIndex`: 0
        /// name, 1 date, 2 user, 3 content type, 4 check-in comment, 5 approver comment, 6 approval
        /// status. The result is boxed, so callers must cast it to the enum matching the index they
        /// passed.
        /// </summary>
        public object GetCommonEnumValues(string Value, int traverseIndex)
        {
            // Unmatched strings, a null value and any index outside 0 to 6 all return this empty
            // string rather than an enum, so a caller's cast to the enum throws.
            object result = string.Empty;
            // Every table maps the same six strings, so a new type string has to be added to all
            // seven tables and to `GetDefaultValues`.
            if (traverseIndex == 0)
            {
                switch (Value)
                {
                    // Import always maps to `None`; callers then turn `None` with a non-empty
                    // default into their fallback option.
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataNameOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataNameOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataNameOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataNameOptions.CustomProperties;
                        break;
                    // The `AzureColumn` string maps to each enum's `Specific` member in every
                    // table.
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataNameOptions.Specific;
                        break;
                    // `Specific` maps to this enum's fallback member, `Default` here, which is the
                    // same option that Import with a default turns into.
                    case ListManagement.Specific:result = Pelvera.DMS.Controls.MetadataNameOptions.Default;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 1)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.Specific;
                        break;
                    // In the date table, `Specific` maps to `CurrentSystemDateTime`, the date
                    // fallback.
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CurrentSystemDateTime;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 2)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.Specific;
                        break;
                    // In the user table, `Specific` maps to `CurrentContributor`, the user
                    // fallback.
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentContributor;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 3)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.Specific;
                        break;
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataContentTypeOptions.Default;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 4)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Specific;
                        break;
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Default;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 5)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.Specific;
                        break;
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataApproverCommentOptions.Default;
                        break;
                    default:
                        break;
                }
            }
            else if (traverseIndex == 6)
            {
                switch (Value)
                {
                    case ListManagement.Import: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.None;
                        break;
                    case ListManagement.SpecificColumn: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.SpecificColumn;
                        break;
                    case ListManagement.Function: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.Function;
                        break;
                    case ListManagement.CustomProperties: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.CustomProperties;
                        break;
                    case ListManagement.AzureColumn: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.Specific;
                        break;
                    case ListManagement.Specific: result = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.Default;
                        break;
                    default:
                        break;
                }
            }

            return result;
        }

        /// <summary>
        /// Reverse of `GetCommonEnumValues`: turns an option enum back into the stored type string
        /// for `selection` 0 to 5. It returns an empty string when the selection is unsupported or
        /// the value is not defined in that enum, and returns the Import string when an exception
        /// is caught.
        /// </summary>
        public string GetDefaultValues(object prop, int selection)
        {
            // This starting value is also the result if a later step throws before any branch
            // assigns a new one.
            string HeadingColum = ListManagement.Import;

            try
            {
                // The short-circuit means `IsDefined` is checked only against the enum that
                // matches the selection; a `prop` of another enum type makes `IsDefined` throw,
                // which the catch logs.
                if (selection == 0 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataNameOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataNameOptions)prop)
                    {
                        // `None` and `Default` both become Import, so the fallback is stored as
                        // Import plus a default value. `GetTaskMetadataSettings` turns that pair
                        // back into `Default` when it reads the mapping.
                        case Pelvera.DMS.Controls.MetadataNameOptions.None:
                        case Pelvera.DMS.Controls.MetadataNameOptions.Default://Added For SDK
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataNameOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataNameOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataNameOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        // `Specific` becomes the `AzureColumn` string, reversing table 0 of
                        // `GetCommonEnumValues`.
                        case Pelvera.DMS.Controls.MetadataNameOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else if (selection == 1 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions)prop)
                    {
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.None:
                        // `CurrentSystemDateTime` is the date fallback, so it is stored as Import
                        // like `None`.
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CurrentSystemDateTime://Added for SDK
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else if (selection == 2 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions)prop)
                    {
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.None:
                        // `CurrentContributor` is the user fallback, so it is stored as Import
                        // like `None`.
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentContributor://Added for SDK
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else if (selection == 3 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataContentTypeOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataContentTypeOptions)prop)
                    {
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.None:
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.Default:
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        case Pelvera.DMS.Controls.MetadataContentTypeOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else if (selection == 4 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataCheckInCommentOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataCheckInCommentOptions)prop)
                    {
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.None:
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Default:
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        case Pelvera.DMS.Controls.MetadataCheckInCommentOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else if (selection == 5 && Enum.IsDefined(typeof(Pelvera.DMS.Controls.MetadataApproverCommentOptions), prop))
                {
                    switch ((Pelvera.DMS.Controls.MetadataApproverCommentOptions)prop)
                    {
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.None:
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.Default:
                            HeadingColum = ListManagement.Import;
                            break;
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.SpecificColumn:
                            HeadingColum = ListManagement.SpecificColumn;
                            break;
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.Function:
                            HeadingColum = ListManagement.Function;
                            break;
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.CustomProperties:
                            HeadingColum = ListManagement.CustomProperties;
                            break;
                        case Pelvera.DMS.Controls.MetadataApproverCommentOptions.Specific:
                            HeadingColum = ListManagement.AzureColumn;
                            break;
                        default:
                            break;
                    }
                }
                else
                {
                    // Reached for a selection outside 0 to 5, including the approval-status table
                    // 6, or for a value that is not defined in the selected enum.
                    HeadingColum = "";
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, and the method still returns the Import
                // string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.Message, ListManagement.InputHeading, ex.Message);
            }

            return HeadingColum;
        }

        /// <summary>
        /// Rebuilds `Metadata.columnMapping` from a template: the name mapping first, then one
        /// mapping per template column. Content types are copied only into empty task fields. It
        /// returns false only if the outer block fails; a column that fails alone is logged and
        /// skipped, and the method still returns true.
        /// </summary>
        public bool SaveTemplateMappingToTaskMapping(Pelvera.DMS.Controls.MappingSettings Templatemapping)
        {
            Pelvera.DMS.Controls.MappingSettings TaskMapping = new Pelvera.DMS.Controls.MappingSettings();
            // The list is cleared before the try, so even a failed call leaves the old mappings
            // removed.
            Metadata.columnMapping.Clear();
            Pelvera.DMS.Controls.MetadataSettings MetadataSettings = Templatemapping.MetadataSettings;
            try
            {
                // The name mapping is always first. A template alternate name equal to
                // `DocContainerDefault` is stored as an empty default, so when it is read back the
                // Import type stays `None` instead of becoming `Default`.
                Metadata.columnMapping.Add(new ColumnMapping(GetDefaultValues(MetadataSettings.FileNameOption, 0), MetadataSettings.FileName, ListManagement.Name, MetadataSettings.AlternateFileName == ListManagement.DocContainerDefault ? "" : MetadataSettings.AlternateFileName));

                // A template content type fills the task's value only when the task has none, so a
                // content type already set on the task is kept. The option enum is cast between
                // the two libraries' types by its underlying value.
                if (!string.IsNullOrEmpty(MetadataSettings.FileContentType) && string.IsNullOrEmpty(Metadata.FileContentType))
                {
                    Metadata.FileContentType = MetadataSettings.FileContentType;
                    Metadata.FileContentTypeOption = (Pelvera.DocKIT.Controls.ContentTypeOptions)MetadataSettings.FileContentTypeOption;
                }
                if (!string.IsNullOrEmpty(MetadataSettings.FolderContentType) && string.IsNullOrEmpty(Metadata.FolderContentType))
                {
                    Metadata.FolderContentType = MetadataSettings.FolderContentType;
                    Metadata.FolderContentTypeOption = (Pelvera.DocKIT.Controls.ContentTypeOptions)MetadataSettings.FolderContentTypeOption;
                }

                // Template columns carry their type as a control value, which
                // `GetCustomMappingValue` turns into the stored type string.
                foreach (Pelvera.DMS.Controls.MappingColumns column in Templatemapping.ColumnMapping.Columns)
                {
                    try
                    {
                        // The argument order here is type, source, destination, default, matching
                        // the name mapping above.
                        Metadata.columnMapping.Add(new ColumnMapping(Pelvera.DMS.Controls.MappingSettings.GetCustomMappingValue(column.type), column.Source, column.Destination, column.DefaultValue));
                    }
                    catch (Exception ex)
                    {
                        // A failing column is logged and left out, and the remaining template
                        // columns are still added.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.UI_LOG_HEADER, ListManagement.GetTaskColumn, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.UI_LOG_HEADER, ListManagement.GetTaskDetails, ex.Message);
                // Mappings added before the failure stay in the list, so the task may hold a
                // partial mapping after a false result.
                return false;
            }

            return true;
        }

        #endregion
    }
}
