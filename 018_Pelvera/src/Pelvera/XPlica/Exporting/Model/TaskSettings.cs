/*
 * Holds the saved settings of one export task as an object that round-trips through XML, plus
 * helper objects for its item list, reference settings, rule settings and reimport data.
 * CreateInstance either deserializes a saved settings file and calls Read on it, or builds a fresh
 * instance with defaults. The helper objects are built on first access of their properties and
 * cached in private fields, so their file names follow TaskType, TaskName, BatchOptions, retry and
 * Paginate as they stand at that first access. Save first writes the helper files for the task
 * type matched against br.tc(), then serializes this object, then optionally saves the rule
 * settings.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;

using Pelvera.XPlica.Exporting.XPlicaListManagement15;

using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.Model
{
    [Serializable]
    [XmlType("TaskSettings", Namespace = "http://schemas.pelvera.example/xplica2010/tasksettings/")]
    public partial class TaskSettings : TaskBase
    {        
        /// <summary>
        /// Backs Paginate. When true, PrepareExportItems and PrepareReferenceSettings give their
        /// data file objects a file name but skip the Read call, so nothing is loaded from disk.
        /// </summary>
        private bool _paginate = false;
        /// <summary>
        /// Cache for the RuleSettings property; stays null until that getter first runs.
        /// </summary>
        private RuleSettings _ruleSettings = null;                       
        /// <summary>
        /// Cache for ExportItems. A non-null value stops PrepareExportItems from running again,
        /// even when it returned early without setting a file name.
        /// </summary>
        [XmlIgnore]
        ExportItemsDataFile _exportItems = null;                
        /// <summary>
        /// Runtime flag for the source side, exposed through DirtySource; XmlIgnore keeps it out of
        /// the saved file.
        /// </summary>
        [XmlIgnore]
        bool _isDirtySource = false;
        /// <summary>
        /// Runtime flag for the target side, exposed through DirtyTarget and likewise not saved.
        /// </summary>
        [XmlIgnore]
        bool _isDirtyTarget = false;
        /// <summary>
        /// Backs IsTaskReimport. When true, Save skips writing the export items and reference
        /// settings files.
        /// </summary>
        [XmlIgnore]
        bool _isTaskReimport = false;
        [XmlIgnore]
        bool _isReimportTaskCreation = false;
        /// <summary>
        /// These private fields are not written directly, but their public properties have no
        /// XmlIgnore, so XmlSerializer saves and restores them through those properties.
        /// </summary>
        bool _createdThroughReimportFeature = false;
        bool _IsRunRequires = false;
        bool _IsScheduleTask = false;
        bool _isOldTaskSettings = false;
        bool _isListLevelMigrationReplaceList = false;
        /// <summary>
        /// The reimport item and activity file names are copied into ItemsToReimport by
        /// PopulateItemsToReimport. All four reimport strings start empty.
        /// </summary>
        [XmlIgnore]
        string _reimportItemFileName = string.Empty;
        [XmlIgnore]
        string _reimportActivityFileName = string.Empty;
        [XmlIgnore]
        string _reimportActivity = string.Empty;
        [XmlIgnore]
        string _reimportInventoryFileName = string.Empty;
        /// <summary>
        /// Cache for ReimportItems; replaced on every PopulateItemsToReimport call.
        /// </summary>
        [XmlIgnore]
        ItemsToReimport _itemsToReimport = null;
        /// <summary>
        /// Cache for ReferenceSettings, built by PrepareReferenceSettings.
        /// </summary>
        [XmlIgnore]
        ReferenceSettingsDataFile _referenceSettings = null;

        /// <summary>
        /// For every task type except br.tc(), br.td() and the final fallback, PrepareExportItems
        /// checks retry.option. CurrentJob reads the internal retry file, and any other option
        /// reads the batch file and sheet.
        /// </summary>
        [XmlElement]
        public RetrySettings retry = new RetrySettings();

        /// <summary>
        /// XmlSerializer calls the parameterless constructor and then sets only the elements
        /// present in the XML. Any option element missing from a saved file therefore keeps the
        /// fresh instance created here.
        /// </summary>
        [XmlElement]
        public FileOptions FileOptions = new FileOptions();
        [XmlElement]
        public ItemOptions ItemOptions = new ItemOptions();
        /// <summary>
        /// Lookup.MetadataFile and Lookup.MetadataSheet are compared against the batch file and
        /// sheet in IsBatchFileUsedAsLookupFile.
        /// </summary>
        [XmlElement]
        public LookupDataFile Lookup = new LookupDataFile();
        [XmlElement]
        public MetadataSettings Metadata = new MetadataSettings();
        [XmlElement]
        public AttachmentSettings AttachmentSettings = new AttachmentSettings();
        [XmlElement]
        public SPPermissionSettings PermissionSettings = new SPPermissionSettings();
        [XmlElement]
        public WebParts Webparts = new WebParts();
        /// <summary>
        /// Supplies BatchFileName, BatchSheetName and InternalItemsToRetryFile to
        /// PrepareExportItems. An empty BatchFileName makes the batch branches return without
        /// reading anything.
        /// </summary>
        [XmlElement]
        public BatchFileOptions BatchOptions = new BatchFileOptions();
        [XmlElement]
        public BulkImportUserInfoOptions BulkImportUserOptions = new BulkImportUserInfoOptions();
        [XmlElement]
        public BulkExportVersionOption BulkExportVersion = new BulkExportVersionOption();
        [XmlElement]
        public BulkExportSecurityOption BulkExportSecurity = new BulkExportSecurityOption();
        [XmlElement]
        public BulkImportOverwrite BulkImportOverwrite = new BulkImportOverwrite();
        [XmlElement]
        public BulkWebParts BulkWebParts = new BulkWebParts();
        [XmlElement]
        public BulkGeneralSettings BulkGeneralSettings = new BulkGeneralSettings();
        /// <summary>
        /// A settings file without this element keeps 10000.
        /// </summary>
        [XmlElement]
        public int BulkBatchSize = 10000;
        /// <summary>
        /// Has no initializer, so a file without this element leaves the enum at its zero value.
        /// </summary>
        [XmlElement]
        public BulkMigrationObjectType BulkMigrationObjectType;
        [XmlElement]
        public SiteDetails SourceSite = new SiteDetails();
        [XmlElement]
        public SiteDetails DestinationSite = new SiteDetails();
        [XmlElement]
        public bool SPlitRequired;
        [XmlElement]
        public FolderOptions FolderOptions = new FolderOptions();
        [XmlElement]
        public SiteOptions SiteOptions = new SiteOptions();        
        [XmlElement]
        public bool IsBasicFilter = true;
        [XmlElement]
        public WebRuleSettings WebRuleSettings = new WebRuleSettings();
        [XmlElement]
        public ListRuleSettings ListRuleSettings = new ListRuleSettings();
        [XmlElement]
        public FolderRuleSettings FolderRuleSettings = new FolderRuleSettings();
        [XmlElement]
        public ItemRuleSettings ItemRuleSettings = new ItemRuleSettings();
        /// <summary>
        /// Each list is written as a wrapper element with one child per rule. The wrapper and child
        /// names come from these attributes, not from the field names; ListMetadataRules, for
        /// example, is stored as "MetadataRules". Changing an attribute name stops existing files
        /// from loading into that list.
        /// </summary>
        [XmlArray("FolderMetadataRules")]
        [XmlArrayItem("FolderMetadataRule")]
        public List<MigrationRules> FolderMetadataRules = new List<MigrationRules>();
        [XmlArray("ItemMetadataRules")]
        [XmlArrayItem("ItemMetadataRule")]
        public List<MigrationRules> ItemMetadataRules = new List<MigrationRules>();
        [XmlArray("MetadataRules")]
        [XmlArrayItem("MetadataRule")]
        public List<MigrationRules> ListMetadataRules = new List<MigrationRules>();
        [XmlArray("WebMetadataRules")]
        [XmlArrayItem("WebMetadataRule")]
        public List<MigrationRules> WebMetadataRules = new List<MigrationRules>();
        [XmlArray("FieldNameCollection")]
        [XmlArrayItem("FieldName")]
        public List<FieldNameCollection> FieldNameCollection = new List<FieldNameCollection>();
        [XmlElement]
        public WebPageOptions WebPageOption = new WebPageOptions();
        [XmlElement]
        public ListOptions ListOption = new ListOptions();
        [XmlElement]
        public SPContentOptions SharePointContentOptions = new SPContentOptions();        
        /// <summary>
        /// Written as an attribute on the root element; a new or attribute-less task gets
        /// ThisMonth.
        /// </summary>
        [XmlAttribute]
        public ChangedTypes ChangedType = ChangedTypes.ThisMonth;
        /// <summary>
        /// Kept as a string attribute, empty by default. Nothing in this class parses it.
        /// </summary>
        [XmlAttribute]
        public string NDays = String.Empty;        
        /// <summary>
        /// AddExclusionList fills this map. The second argument of each Add call is the value
        /// tested with ContainsKey beforehand.
        /// </summary>
        [XmlElement]
        public FeatureManager ExcludeManager = new FeatureManager();
        [XmlElement]
        public bool appendCustomCamlQuery;

        /// <summary>
        /// Defaults to true and is saved through IsColumnMappingYes.
        /// </summary>
        private bool _isColumnMappingYes = true;
        [XmlAttribute]
        public string Category = string.Empty;
        [XmlAttribute]
        public string Description = string.Empty;
        /// <summary>
        /// TaskMode and IncrementalMode have no initializer, so missing attributes leave them at
        /// the enum's zero value.
        /// </summary>
        [XmlAttribute]
        public TaskModes TaskMode;
        [XmlAttribute]
        public IncrementalModes IncrementalMode;

        /// <summary>
        /// Save sets this to the opposite of its isOldTask argument. PrepareExportItems passes the
        /// negation back into ExportItemsDataFile, so a task saved with isOldTask true builds its
        /// export items with true.
        /// </summary>
        [XmlAttribute]
        public bool IsUpgradedTask = false;
        /// <summary>
        /// Defaults to true and is saved through IsImportList.
        /// </summary>
        private bool _isImportList = true;
        /// <summary>
        /// The public parameterless constructor is what XmlSerializer uses during deserialization.
        /// It passes empty strings to the base, and the real values then come from the XML.
        /// </summary>
        public TaskSettings()
            :
            base("", "")
        {            
            _exportItems = null;
        }

        /// <summary>
        /// CreateInstance uses this constructor with the task name and task type when there is no
        /// saved file to load.
        /// </summary>
        internal TaskSettings(string c, string e)
            :
            base(c, e)
        {            
            _exportItems = null;
        }

        /// <summary>
        /// Also records the settings folder, so later file-name properties can resolve against it
        /// before any Save.
        /// </summary>
        internal TaskSettings(string c, string e, string f)
            :
            base(c, e)
        {
            _exportItems = null;
            this.TaskSettingsPath = f;
        }

        /// <summary>
        /// Loads a saved task by name or starts a new one. For example, a name with no settings
        /// file yields a fresh instance with field defaults, and Read is not called. A null or
        /// empty name always yields a fresh instance without touching the file system.
        /// </summary>
        public static TaskSettings CreateInstance(string taskName, string taskType)
        {
            if (!String.IsNullOrEmpty(taskName))
            {
                // The file path is computed once for the existence check and again for the load.
                // Both calls take the same name, so they point at the same file.
                if (System.IO.File.Exists(GetTaskSettingsFile(taskName)))
                {
                    TaskSettings taskSettings = XmlSerializationManager<TaskSettings>.Deserialize(GetTaskSettingsFile(taskName));
                    // Read runs only on instances loaded from disk, after every serialized field
                    // has been set.
                    taskSettings.Read();
                    return taskSettings;
                }
                else
                {
                    return new TaskSettings(taskName, taskType);
                }
            }
            else
            {
                return new TaskSettings(taskName, taskType);
            }
        }

        /// <summary>
        /// Unlike the two-argument overload, this one does not check that the file exists before
        /// deserializing. Only an exact empty string takes the new-instance branch, so a null name
        /// goes down the load path.
        /// </summary>
        public static TaskSettings CreateInstance(string taskName, string taskType, string taskSettingsPath)
        {
            if (taskName != "")
            {
                TaskSettings taskSettings = XmlSerializationManager<TaskSettings>.Deserialize(GetTaskSettingsFile(taskName, taskSettingsPath));
                // Set after deserialization so the in-memory path is the folder actually read
                // from, overwriting whatever deserialization left in this property.
                taskSettings.TaskSettingsPath = taskSettingsPath;
                taskSettings.Read();
                return taskSettings;
            }
            else
            {
                return new TaskSettings(taskName, taskType, taskSettingsPath);
            }
        }

        /// <summary>
        /// Adds a fixed set of exclusion entries, each only when its key is absent, so calling this
        /// repeatedly does not duplicate anything. Several keys are checked more than once, some
        /// with a different first argument. Once an earlier branch has added a key, the later check
        /// of that key skips its Add, so the value first paired with a key is the one kept.
        /// </summary>
        public void AddExclusionList()
        {
            // A key already present from a loaded settings file keeps its stored value; only
            // missing keys are filled in.
            if (!this.ExcludeManager.ContainsKey(br.tj()))
            {
                this.ExcludeManager.Add(br.tk(), br.tj());
            }
            if (!this.ExcludeManager.ContainsKey(br.tl()))
            {
                this.ExcludeManager.Add("", br.tl());
            }
            if (!this.ExcludeManager.ContainsKey(br.tm()))
            {
                this.ExcludeManager.Add("", br.tm());
            }

            if (!this.ExcludeManager.ContainsKey(br.tn()))
            {
                this.ExcludeManager.Add(br.to(), br.tn());
            }

            if (!this.ExcludeManager.ContainsKey(br.tp()))
            {
                this.ExcludeManager.Add(br.tq(), br.tp());
            }
            if (!this.ExcludeManager.ContainsKey(br.tr()))
            {
                this.ExcludeManager.Add(br.ts(), br.tr());
            }
            if (!this.ExcludeManager.ContainsKey(br.tt()))
            {
                this.ExcludeManager.Add(br.tu(), br.tt());
            }
            if (!this.ExcludeManager.ContainsKey(br.tv()))
            {
                this.ExcludeManager.Add(br.tw(), br.tv());
            }
            if (!this.ExcludeManager.ContainsKey(br.tx()))
            {
                this.ExcludeManager.Add(br.ty(), br.tx());
            }
            if (!this.ExcludeManager.ContainsKey(br.tz()))
            {
                this.ExcludeManager.Add(br.ua(), br.tz());
            }
            if (!this.ExcludeManager.ContainsKey(br.ub()))
            {
                this.ExcludeManager.Add(br.uc(), br.ub());
            }
            if (!this.ExcludeManager.ContainsKey(br.ud()))
            {
                this.ExcludeManager.Add(br.ue(), br.ud());
            }
            if (!this.ExcludeManager.ContainsKey(br.uf()))
            {
                this.ExcludeManager.Add(br.ug(), br.uf());
            }
            if (!this.ExcludeManager.ContainsKey(br.uh()))
            {
                this.ExcludeManager.Add(br.ui(), br.uh());
            }
            // The same key is checked again further down with br.uy() as the first argument. When
            // this branch adds it first, the later pairing is skipped.
            if (!this.ExcludeManager.ContainsKey(br.uj()))
            {
                this.ExcludeManager.Add(br.uk(), br.uj());
            }
            if (!this.ExcludeManager.ContainsKey(br.ul()))
            {
                this.ExcludeManager.Add(br.um(), br.ul());
            }
            if (!this.ExcludeManager.ContainsKey(br.un()))
            {
                this.ExcludeManager.Add(br.uo(), br.un());
            }
            if (!this.ExcludeManager.ContainsKey(br.up()))
            {
                this.ExcludeManager.Add(br.uq(), br.up());
            }
            if (!this.ExcludeManager.ContainsKey(br.ur()))
            {
                this.ExcludeManager.Add(br.us(), br.ur());
            }
            if (!this.ExcludeManager.ContainsKey(br.ut()))
            {
                this.ExcludeManager.Add("", br.ut());
            }
            if (!this.ExcludeManager.ContainsKey(br.uu()))
            {
                this.ExcludeManager.Add(br.uv(), br.uu());
            }
            // From here on, most keys repeat earlier ones. Only br.uw(), br.uz(), br.vf() and
            // br.vh() appear for the first time below, so for keys added above these branches add
            // nothing.
            if (!this.ExcludeManager.ContainsKey(br.tx()))
            {
                this.ExcludeManager.Add(br.ty(), br.tx());
            }
            if (!this.ExcludeManager.ContainsKey(br.uh()))
            {
                this.ExcludeManager.Add(br.ui(), br.uh());
            }
            if (!this.ExcludeManager.ContainsKey(br.uw()))
            {
                this.ExcludeManager.Add(br.ux(), br.uw());
            }
            if (!this.ExcludeManager.ContainsKey(br.uj()))
            {
                this.ExcludeManager.Add(br.uy(), br.uj());
            }
            if (!this.ExcludeManager.ContainsKey(br.uz()))
            {
                this.ExcludeManager.Add(br.va(), br.uz());
            }
            if (!this.ExcludeManager.ContainsKey(br.ul()))
            {
                this.ExcludeManager.Add(br.vb(), br.ul());
            }
            if (!this.ExcludeManager.ContainsKey(br.un()))
            {
                this.ExcludeManager.Add(br.vc(), br.un());
            }
            if (!this.ExcludeManager.ContainsKey(br.up()))
            {
                this.ExcludeManager.Add(br.vd(), br.up());
            }
            if (!this.ExcludeManager.ContainsKey(br.uh()))
            {
                this.ExcludeManager.Add(br.ve(), br.uh());
            }
            // One of the few keys first checked in the later part of the method; it is added with
            // br.vg() as its first argument.
            if (!this.ExcludeManager.ContainsKey(br.vf()))
            {
                this.ExcludeManager.Add(br.vg(), br.vf());
            }
            if (!this.ExcludeManager.ContainsKey(br.vh()))
            {
                this.ExcludeManager.Add("", br.vh());
            }
            if (!this.ExcludeManager.ContainsKey(br.uw()))
            {
                this.ExcludeManager.Add(br.ux(), br.uw());
            }
            if (!this.ExcludeManager.ContainsKey(br.uj()))
            {
                this.ExcludeManager.Add(br.uy(), br.uj());
            }
            if (!this.ExcludeManager.ContainsKey(br.uz()))
            {
                this.ExcludeManager.Add(br.va(), br.uz());
            }
            if (!this.ExcludeManager.ContainsKey(br.ul()))
            {
                this.ExcludeManager.Add(br.vb(), br.ul());
            }
            if (!this.ExcludeManager.ContainsKey(br.un()))
            {
                this.ExcludeManager.Add(br.vc(), br.un());
            }
            if (!this.ExcludeManager.ContainsKey(br.up()))
            {
                this.ExcludeManager.Add(br.vd(), br.up());
            }
            if (!this.ExcludeManager.ContainsKey(br.uh()))
            {
                this.ExcludeManager.Add(br.ve(), br.uh());
            }
            if (!this.ExcludeManager.ContainsKey(br.ur()))
            {
                this.ExcludeManager.Add(br.vi(), br.ur());
            }
        }

        /// <summary>
        /// Returns false only when includeSch is set and the base save fails, in which case nothing
        /// in this class is written. Otherwise it writes the files described below and returns
        /// true.
        /// </summary>
        public override bool Save(bool includeSch = false, bool includeFilter = false, bool isOldTask = false)
        {
            // Set before any writing so the serialized IsUpgradedTask attribute reflects the
            // isOldTask argument. For example, isOldTask false gives true.
            this.IsUpgradedTask = !isOldTask;
            if (includeSch)
            {
                if (!base.Save(includeSch, includeFilter, isOldTask))
                {
                    return false;
                }
            }

            // The & operator evaluates both operands. The helper files are written only for the
            // br.tc() task type and only when the task is not a reimport.
            if ((this.TaskType == br.tc()) & this.IsTaskReimport == false)
            {
                this.IsUpgradedTask = !isOldTask;
                // Reading ExportItems may first build and read the data file. Its FileName is
                // reset to the current CSV path before saving, so a renamed task writes to the new
                // location.
                this.ExportItems.FileName = this.TaskSettingsCSVFile;
                this.ExportItems.Save();

                // As with ExportItems, the getter may build and read the reference settings first.
                // The XML path is then reassigned before saving.
                this.ReferenceSettings.FileName = this.ReferenceSettingsXMLFile;
                this.ReferenceSettings.Save();
            }

            // The settings file is written after the helper files. Fields and properties marked
            // XmlIgnore, including every lazy cache, stay out of it.
            XmlSerializationManager<TaskSettings>.Serialize(this, this.TaskSettingsFile);
            if (this.TaskType == br.tc())
            {
                if (includeFilter == true)
                {
                    // The task name is pushed into the rule settings first, because the cached
                    // object may have been created under an earlier name.
                    this.RuleSettings.SetTaskName(this.TaskName);
                    this.RuleSettings.Save(includeSch, includeFilter, false);
                }
            }
            return true;
        }        

        /// <summary>
        /// Builds a new export items object and picks its source by task type. Each early return
        /// leaves the object in the cache with no file name assigned and nothing read, and the
        /// getter does not call this again.
        /// </summary>
        private void PrepareExportItems()
        {            
            // The third argument is the negation of IsUpgradedTask, so upgraded tasks pass false.
            _exportItems = new ExportItemsDataFile(this.TaskType, this, !this.IsUpgradedTask);
            string taskType = this.TaskType;
            // The task type is compared against each br value in turn. Any type that matches none
            // of them falls through to the final branch, which also uses the CSV file.
            if (taskType == br.tc())
            {
                if (this.TaskName == "")
                {
                    return;
                }
                this._exportItems.FileName = this.TaskSettingsCSVFile;
            }
            else if (taskType == br.td())
            {
                // The batch task type needs a batch file name; without one, nothing is loaded.
                if (this.BatchOptions.BatchFileName == "")
                {
                    return;
                }
                // The batch file path is logged before it is assigned, so the log shows which file
                // a failing read used.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.ti(), this.BatchOptions.BatchFileName);
                this._exportItems.FileName = this.BatchOptions.BatchFileName;
                this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
            }
            else if (taskType == br.te())
            {
                // For example, with retry.option CurrentJob and an empty InternalItemsToRetryFile,
                // the method returns at once with nothing read. The CurrentJob path also sets no
                // sheet name.
                if (this.retry.option == RetryOptions.CurrentJob)
                {
                    if (this.BatchOptions.InternalItemsToRetryFile == "")
                    {
                        return;
                    }
                    this._exportItems.FileName = this.BatchOptions.InternalItemsToRetryFile;
                }
                else
                {
                    if (this.BatchOptions.BatchFileName == "")
                    {
                        return;
                    }
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.ti(), this.BatchOptions.BatchFileName);
                    this._exportItems.FileName = this.BatchOptions.BatchFileName;
                    this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
                }
            }
            else if (taskType == br.tf())
            {
                // Same retry-or-batch selection as the previous branch, applied to the br.tf()
                // task type.
                if (this.retry.option == RetryOptions.CurrentJob)
                {
                    if (this.BatchOptions.InternalItemsToRetryFile == "")
                    {
                        return;
                    }
                    this._exportItems.FileName = this.BatchOptions.InternalItemsToRetryFile;
                }
                else
                {
                    if (this.BatchOptions.BatchFileName == "")
                    {
                        return;
                    }
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.ti(), this.BatchOptions.BatchFileName);
                    this._exportItems.FileName = this.BatchOptions.BatchFileName;
                    this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
                }
            }
            else if (taskType == br.tg())
            {
                // Same selection again, for the br.tg() task type.
                if (this.retry.option == RetryOptions.CurrentJob)
                {
                    if (this.BatchOptions.InternalItemsToRetryFile == "")
                    {
                        return;
                    }
                    this._exportItems.FileName = this.BatchOptions.InternalItemsToRetryFile;
                }
                else
                {
                    if (this.BatchOptions.BatchFileName == "")
                    {
                        return;
                    }
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.ti(), this.BatchOptions.BatchFileName);
                    this._exportItems.FileName = this.BatchOptions.BatchFileName;
                    this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
                }
            }
            else if (taskType == br.th())
            {
                // Same selection again, for the br.th() task type.
                if (this.retry.option == RetryOptions.CurrentJob)
                {
                    if (this.BatchOptions.InternalItemsToRetryFile == "")
                    {
                        return;
                    }
                    this._exportItems.FileName = this.BatchOptions.InternalItemsToRetryFile;
                }
                else
                {
                    if (this.BatchOptions.BatchFileName == "")
                    {
                        return;
                    }
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.ti(), this.BatchOptions.BatchFileName);
                    this._exportItems.FileName = this.BatchOptions.BatchFileName;
                    this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
                }
            }
            else
            {
                // Task types not matched above use the task's own CSV file, so they need a task
                // name, as the br.tc() branch does.
                if (this.TaskName == "")
                {
                    return;
                }
                this._exportItems.FileName = this.TaskSettingsCSVFile;
            }
            // Only non-paginated tasks load the rows here. With Paginate true the file name stays
            // set but nothing is read.
            if (this.Paginate == false)
            {
                this._exportItems.Read();
            }
        }

        /// <summary>
        /// Only the br.tc() task type gets an explicit file name. Other types go straight to Read
        /// when not paginating, using whatever FileName the data file object starts with.
        /// </summary>
        private void PrepareReferenceSettings()
        {
            _referenceSettings = new ReferenceSettingsDataFile(this.TaskType);
            if (this.TaskType == br.tc())
            {
                if (this.TaskName == "")
                {
                    return;
                }
                _referenceSettings.FileName = this.ReferenceSettingsXMLFile;
            }
            if (this.Paginate == false)
            {
                this._referenceSettings.Read();
            }
        }            

        /// <summary>
        /// Created from TaskName and TaskType as they are on first access; later changes to either
        /// reach the rule settings only through SetTaskName in Save.
        /// </summary>
        [XmlIgnore]
        public RuleSettings RuleSettings
        {
            get
            {
                if (_ruleSettings == null)
                {
                    _ruleSettings = Pelvera.XPlica.Exporting.Model.RuleSettings.CreateInstance(this.TaskName, this.TaskType);
                }
                return _ruleSettings;
            }
        }
        /// <summary>
        /// Has effect only if set before the first access of ExportItems or ReferenceSettings,
        /// because those objects are cached after they are built.
        /// </summary>
        [XmlIgnore]
        public bool Paginate
        {
            get
            {
                return _paginate;
            }
            set
            {
                _paginate = value;
            }
        }

        /// <summary>
        /// Writes a log entry on every access, not only on the first one that builds the object.
        /// </summary>
        [XmlIgnore]
        public ExportItemsDataFile ExportItems
        {
            get
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ta(), br.tb());
                if (_exportItems == null)
                {
                    this.PrepareExportItems();
                }
                return _exportItems;
            }
        }

        /// <summary>
        /// Read by PopulateItemsToReimport, so it must be set before ReimportItems is first
        /// accessed.
        /// </summary>
        [XmlIgnore]
        public string ReimportItemsFileName
        {
            get
            {
                return _reimportItemFileName;
            }
            set
            {
                _reimportItemFileName = value;
            }
        }
        /// <summary>
        /// Runtime-only flag; XmlIgnore keeps it out of the saved file, and nothing else in this
        /// class reads it.
        /// </summary>
        [XmlIgnore]
        public bool DirtySource
        {
            get
            {
                return _isDirtySource;
            }
            set
            {
                _isDirtySource = value;
            }
        }
        /// <summary>
        /// Runtime-only flag for the target side, handled the same way as DirtySource.
        /// </summary>
        [XmlIgnore]
        public bool DirtyTarget
        {
            get
            {
                return _isDirtyTarget;
            }
            set
            {
                _isDirtyTarget = value;
            }
        }
        /// <summary>
        /// Copied into ItemsToReimport.ActivityLogPath by PopulateItemsToReimport.
        /// </summary>
        [XmlIgnore]
        public string ReimportActivityFileName
        {
            get
            {
                return _reimportActivityFileName;
            }
            set
            {
                _reimportActivityFileName = value;
            }
        }
        /// <summary>
        /// Stored only; nothing in this class reads it.
        /// </summary>
        [XmlIgnore]
        public string ReimportActivity
        {
            get
            {
                return _reimportActivity;
            }
            set
            {
                _reimportActivity = value;
            }
        }
        /// <summary>
        /// Stored only; nothing in this class reads it.
        /// </summary>
        [XmlIgnore]
        public string ReimportInventoryFileName
        {
            get
            {
                return _reimportInventoryFileName;
            }
            set
            {
                _reimportInventoryFileName = value;
            }
        }
        /// <summary>
        /// Checked by Save to skip writing the helper files. It is not saved, so a loaded task
        /// always starts with false.
        /// </summary>
        [XmlIgnore]
        public bool IsTaskReimport
        {
            get
            {
                return _isTaskReimport;
            }
            set
            {
                _isTaskReimport = value;
            }
        }
        /// <summary>
        /// Runtime-only flag, not saved and not read elsewhere in this class.
        /// </summary>
        [XmlIgnore]
        public bool IsReimportTaskCreation
        {
            get
            {
                return _isReimportTaskCreation;
            }
            set
            {
                _isReimportTaskCreation = value;
            }
        }

        /// <summary>
        /// Has no XmlIgnore, so it is saved as an element and restored on load.
        /// </summary>
        public bool CreatedThroughReimportFeature
        {
            get
            {
                return _createdThroughReimportFeature;
            }
            set
            {
                _createdThroughReimportFeature = value;
            }
        }

        /// <summary>
        /// Saved as an element; defaults to false.
        /// </summary>
        public bool IsRunRequires
        {
            get
            {
                return _IsRunRequires;
            }
            set
            {
                _IsRunRequires = value;
            }
        }

        /// <summary>
        /// Saved as an element; defaults to false.
        /// </summary>
        public bool IsScheduleTask
        {
            get
            {
                return _IsScheduleTask;
            }
            set
            {
                _IsScheduleTask = value;
            }
        }
        /// <summary>
        /// Saved as an element; a new task starts with true.
        /// </summary>
        public bool IsColumnMappingYes
        {
            get
            {
                return _isColumnMappingYes;
            }
            set
            {
                _isColumnMappingYes = value;
            }
        }
        /// <summary>
        /// Saved as an element; defaults to false.
        /// </summary>
        public bool IsOldTaskSettings
        {
            get
            {
                return _isOldTaskSettings;
            }
            set
            {
                _isOldTaskSettings = value;
            }
        }
        /// <summary>
        /// Saved as an element; a new task starts with true.
        /// </summary>
        public bool IsImportList
        {
            get
            {
                return this._isImportList;
            }
            set
            {
                this._isImportList = value;
            }
        }
        /// <summary>
        /// Saved as an element; defaults to false.
        /// </summary>
        public bool IsListLevelMigrationReplaceList
        {
            get
            {
                return _isListLevelMigrationReplaceList;
            }
            set
            {
                _isListLevelMigrationReplaceList = value;
            }
        }

        /// <summary>
        /// Builds a new reimport object on every call and replaces the cached one. It copies the
        /// current activity and item file names at that moment, so those properties must be set
        /// first.
        /// </summary>
        public void PopulateItemsToReimport()
        {
            _itemsToReimport = new ItemsToReimport(this.TaskType);
            _itemsToReimport.ActivityLogPath = this.ReimportActivityFileName;
            _itemsToReimport.ProcessedItemFilePath = this.ReimportItemsFileName;
            _itemsToReimport.FileName = this.TaskSettingsReimportCSVFile;
            // Loads the processed item details immediately, so the returned object is already
            // populated.
            _itemsToReimport.ReadProcessedItemsDetails();
        }

        /// <summary>
        /// Built by PopulateItemsToReimport on first access and reused afterwards.
        /// </summary>
        [XmlIgnore]
        public ItemsToReimport ReimportItems
        {
            get
            {
                if (_itemsToReimport == null)
                {
                    this.PopulateItemsToReimport();                   
                }
                return _itemsToReimport;
            }
        }

        /// <summary>
        /// Built by PrepareReferenceSettings on first access. An early return there still caches
        /// the unread object.
        /// </summary>
        [XmlIgnore]
        public ReferenceSettingsDataFile ReferenceSettings
        {
            get
            {
                if (_referenceSettings == null)
                {                    
                    this.PrepareReferenceSettings();
                }
                return _referenceSettings;
            }
        }

        /// <summary>
        /// True only when both the batch file name and the sheet name equal the lookup ones. The
        /// strings are compared ordinally and case-sensitively, so "a.xlsx" against "A.xlsx" gives
        /// false.
        /// </summary>
        [XmlIgnore]
        public bool IsBatchFileUsedAsLookupFile
        {
            get
            {
                bool flg = false;
                try
                {
                    flg = (this.BatchOptions.BatchFileName == this.Lookup.MetadataFile && this.BatchOptions.BatchSheetName == this.Lookup.MetadataSheet);
                }
                catch (Exception ex)
                {
                    // Any exception during the comparison is logged and reported as false rather
                    // than passed to the caller.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.sx(), br.sz(), ex.Message);
                }
                return flg;
            }
        }
    }
}
