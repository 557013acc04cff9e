using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Data;
using Pelvera.Windows.Application.Usage;
using PelveraTaskScheduler;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Abstract base class for tasks.
    /// UpdateTaskBase class provides field names in the Task and binds them with the corresponding Dataset,
    /// also provides various common features like saving and retrieving task settings
    /// </summary>
    public abstract class UpdateTaskBase
    {
        #region Fields
        private string m_TaskType;
        private string m_TaskName;
        private string _categoryName = String.Empty;
        private string _description = string.Empty;
        private string _validationLastRun = string.Empty;
        private string _sourceTotalSize = string.Empty;

        /// <summary>
        /// XmlIgnore on private fields has no effect, because XmlSerializer only reads public
        /// members. Whether a value is stored is decided by the public properties.
        /// </summary>
        [XmlIgnore]
        private string _historyPath = null;

        [XmlIgnore]
        private string _source = null;

        [XmlIgnore]
        private bool _createdThroughReimportFeature = false;

        /// <summary>
        /// XML Dataset object to store task information in an XML
        /// </summary>
        private DataSet m_Dataset;

        /// <summary>
        /// Stores Task Details in XML - Taskname, TaskType, etc
        /// </summary>
        private DataTable _taskDetailsTable;

        private string _taskHistoryFilePath;

        private DataSet _taskHistorySet;

        private DataTable _taskHistoryTable;

        private ScheduleTaskSettings _scheduleSettings;

        /// <summary>
        /// True is also the value RetrieveTaskDetailsFromDataSet falls back to when the stored
        /// attribute is missing or cannot be parsed.
        /// </summary>
        private bool _IsRunRequires = false;

        /// <summary>
        /// Fieldname in SharePoint
        /// </summary>
        protected string m_FieldName = null;

        /// <summary>
        /// Task Details row in the dataset
        /// </summary>
        protected DataRow m_DetailsRow = null;

        #endregion Fields

        #region Public methods
        /// <summary>
        /// Generates Dataset structure for Task details. Information will be saved in the Dataset.
        /// </summary>
        public abstract void GenerateStructure();
        #endregion Public methods
        #region Public properties
        /// <summary>
        /// Task Type
        /// </summary>
        public string TaskType
        {
            get { return m_TaskType; }
            set { m_TaskType = value; }
        }

        ///<summary>
        /// Task Name
        ///</summary>
        public string TaskName
        {
            get { return m_TaskName; }
            set { m_TaskName = value; }
        }

        ///<summary>
        /// Created through Reimport
        ///</summary>
        [XmlAttribute]
        public bool CreatedThroughReimportFeature
        {
            get { return _createdThroughReimportFeature; }
            set { _createdThroughReimportFeature = value; }
        }

        ///<summary>
        /// Source task name
        ///</summary>
        [XmlAttribute]
        public string SourceTaskName
        {
            get { return _source; }
            set { _source = value; }
        }

        ///<summary>
        /// Category Name
        ///</summary>
        [XmlAttribute]
        public string CategoryName
        {
            get { return _categoryName; }
            set { _categoryName = value; }
        }

        ///<summary>
        /// Description
        ///</summary>
        [XmlAttribute]
        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        ///<summary>
        /// Validation last ran on
        ///</summary>
        [XmlAttribute]
        public string ValidationLastRun
        {
            get { return _validationLastRun; }
            set { _validationLastRun = value; }
        }

        ///<summary>
        /// Task Total Size (Data Source)
        ///</summary>
        [XmlAttribute]
        public string SourceTotalSize
        {
            get { return _sourceTotalSize; }
            set { _sourceTotalSize = value; }
        }

        /// <summary>
        /// IsRunRequire
        /// </summary>
        [XmlAttribute]
        public bool IsRunRequires
        {
            get { return _IsRunRequires; }
            set { _IsRunRequires = value; }
        }

        [XmlIgnore]
        public string HistoryPath
        {
            get { return _historyPath; }
            // Assigning this property rebuilds the history DataSet and table from scratch, so any
            // rows already loaded or added are dropped. Set it before adding or reading history.
            set { _historyPath = value; PrepareTaskHistory(); }
        }

        ///<summary>
        /// Created On
        ///</summary>
        [XmlIgnore]
        public string CreatedOn
        {
            get
            {
                try
                {
                    // This reads the creation time of the Details.XML file itself, not of the task
                    // folder. It follows a custom TaskSettingsPath when one is set. If the read
                    // fails, "Nil" is returned.
                    DateTime TaskFolderDateTime = Directory.GetCreationTime(TaskSettingsFile);
                    return TaskFolderDateTime.ToString();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "CreatedOn", ex.Message);
                }
                return ("Nil");
            }
        }

        ///<summary>
        /// Modified On
        ///</summary>
        [XmlIgnore]
        public string LastModified
        {
            get
            {
                try
                {
                    // The same file lookup as CreatedOn, using the write time.
                    DateTime TaskFolderDateTime = Directory.GetLastWriteTime(TaskSettingsFile);
                    return TaskFolderDateTime.ToString();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "LastModified", ex.Message);
                }
                return "Nil";
            }
        }

        ///<summary>
        /// Total data transferred
        ///</summary>
        [XmlIgnore]
        public string TotalDataTransferred
        {
            get
            {
                try
                {
                    // Statistics are keyed by the name together with the CreatedOn string, so a
                    // creation time that fails to resolve reads the statistics under "Nil". Each
                    // call to this getter reads them again.
                    ProductStatisticsManager.Read(TaskName, CreatedOn);
                    return ProductStatisticsManager.TotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalDataTransferred", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Total Items processed
        ///</summary>
        [XmlIgnore]
        public string TotalItemsProcessed
        {
            get
            {
                try
                {
                    ProductStatisticsManager.Read(TaskName, CreatedOn);
                    return ProductStatisticsManager.TotalItemProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalItemsProceed", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Total Files processed
        ///</summary>
        [XmlIgnore]
        public string TotalFilesProcessed
        {
            get
            {
                try
                {
                    // This getter does not call Read first. It returns whatever statistics the
                    // last TotalDataTransferred or TotalItemsProcessed call loaded, which may
                    // belong to another task.
                    return ProductStatisticsManager.TotalFilesProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalFilesProcessed", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Total Folders processed
        ///</summary>
        [XmlIgnore]
        public string TotalFoldersProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.TotalFoldersProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalFoldersProcessed", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Product data transferred
        ///</summary>
        [XmlIgnore]
        public string ProductTotalDataTransferred
        {
            get
            {
                try
                {
                    // The Product totals also depend on an earlier Read and reflect the most
                    // recently loaded task.
                    return ProductStatisticsManager.ProductTotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalDataTransferred", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Product Items processed
        ///</summary>
        [XmlIgnore]
        public string ProductTotalItemsProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalItemsProceeded;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalItemsProcessed", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Product Files processed
        ///</summary>
        [XmlIgnore]
        public string ProductTotalFilesProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalFilesProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalFilesProcessed", ex.Message);
                }
                return "";
            }
        }

        ///<summary>
        /// Product Folders processed
        ///</summary>
        [XmlIgnore]
        public string ProductTotalFoldersProcessed
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalFoldersProceeded;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalFoldersProcessed", ex.Message);
                }
                return "";
            }
        }

        /// <summary>
        /// Task History: Rule saves the history of the Task after import completes.
        /// </summary>
        [XmlIgnore]
        public DataSet TaskHistorySet
        {
            get
            {
                // The DataSet is built lazily. The first access creates an empty schema, and rows
                // are not loaded from the history file here.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                    PrepareTaskHistory();
                return _taskHistorySet;
            }
        }

        /// <summary>
        /// Task History: Rule saves the history of the Task after import completes.
        /// </summary>
        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                    PrepareTaskHistory();
                return _taskHistoryTable;
            }
        }

        /// <summary>
        /// contains Task details columns
        /// </summary>
        public DataSet Dataset
        {
            get { return m_Dataset; }
        }
      
        /// <summary>
        /// Schedule settings
        /// </summary>
        public ScheduleTaskSettings ScheduleSettings
        {
            get { return _scheduleSettings; }
        }

      
        #endregion Public properties
        #region Constructor
        /// <summary>
        /// Constructor for UpdateTaskBase
        /// </summary>
        /// <param name="taskName">Task Name</param>
        /// <param name="taskType">Task Type</param>
        public UpdateTaskBase(string taskName, string taskType)
        {
            
                m_TaskName = taskName;
                m_TaskType = taskType;
                _source = "New";

                // The name is assigned before loading, and the object returned by
                // LoadScheduleSettings then replaces this instance. The description is therefore
                // set on the loaded settings and overrides any stored description.
                _scheduleSettings = new ScheduleTaskSettings();
                _scheduleSettings.ScheduleTaskName = taskName;
                _scheduleSettings = _scheduleSettings.LoadScheduleSettings(taskName);
                // This sets the description on the loaded schedule settings and overrides any
                // stored description.
                _scheduleSettings.ScheduleTaskDescription = "Dockit Task Wizard";
       
                   
                // create dataset for serialization
                m_Dataset = new DataSet("TaskSettings");
                // Header information
                _taskDetailsTable = new DataTable("TaskInfo");
                // Save writes the columns of this table by index, 0 to 8, so changing the order or
                // inserting a column shifts every value in Details.XML. The Boolean columns hold
                // typed values.
                _taskDetailsTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("SourceTaskName", typeof(string), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("CreatedThroughReimportFeature", typeof(System.Boolean), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("CategoryName", typeof(string), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("Description", typeof(string), "", MappingType.Attribute));            
                // The column name PreValidationLastRun differs from the ValidationLastRun
                // property. The attribute name in the file follows the column.
                _taskDetailsTable.Columns.Add(new DataColumn("PreValidationLastRun", typeof(string), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("IsRunRequires", typeof(System.Boolean), "", MappingType.Attribute));
                _taskDetailsTable.Columns.Add(new DataColumn("SourceContentSize", typeof(string), "", MappingType.Attribute));
                this.m_Dataset.Tables.Add(_taskDetailsTable);

                // This virtual call runs before any derived constructor body, so overrides must
                // not rely on derived fields that those constructors initialize.
                this.GenerateStructure();
        }
        #endregion Constructor

        #region Methods
        /// <summary>
        /// Get/Set property holds the Path of the task settings
        /// </summary>
        public string TaskSettingsPath
        {
            get
            {

                // When no custom path is set, this falls back to the shared tasks folder.
                // TaskSettingsFolderPath uses that fallback to decide whether to append the task
                // name.
                if (_taskSettingsPath != null)
                    return _taskSettingsPath;
                else
                    return TaskManagerBase.TasksFolderPath;
            }
            set
            {
                _taskSettingsPath = value;
            }

        }
        /// <summary>
        /// Get the  Task setting folder path
        /// </summary>
        public string TaskSettingsFolderPath
        {
            get
            {
                // A custom settings path is treated as the task's own folder and gets no task name
                // appended. The default folder gets a subfolder per task. For example, the default
                // path plus task "T1" gives the folder T1 under it. If a custom path equals the
                // default folder, it is treated as the default.
                if (TaskManagerBase.TasksFolderPath != TaskSettingsPath)
                    return TaskSettingsPath;
                else
                    return TaskSettingsPath + "\\" + m_TaskName;
            }
        }
        /// <summary>
        /// Get the Task settings File [Details.XML]
        /// </summary>
        public string TaskSettingsFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\Details.XML";
            }
        }

        /// <summary>
        /// Get the Permissions Mapping settings File [PermissionsMapping.XML]
        /// </summary>
        public string PermissionMappingSettingsFile
        {
            get
            {

                return TaskSettingsFolderPath + "\\PermissionsMapping.XML";
            }

        }

        /// <summary>
        /// Gets the Schedule Task Settings File
        /// </summary>
        public string ScheduleTaskSettingsFile
        {

            get
            {
                return TaskSettingsFolderPath + "\\ScheduleDetails.XML";
            }
        }
        /// <summary>
        /// Get the Task settings csv file [ItemsToImport.CSV]
        /// </summary>
        public string TaskSettingsCSVFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\ItemsToImport.CSV";
            }
        }

        /// <summary>
        /// Get the Task settings csv file [ItemsToReimport.CSV]
        /// </summary>
        public string TaskSettingsReimportCSVFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\ItemsToReimport.CSV";
            }
        }

        /// <summary>
        /// Get the Task settings csv file [ErrorItemsToFixOnReimport.CSV]
        /// </summary>
        public string TaskSettingsErrorItemsToFixOnReimportCSVFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\ErrorItemsToFixOnReimport.CSV";
            }
        }

        /// <summary>
        /// Get the Task settings csv file [ItemsToReimport.CSV]
        /// </summary>
        public string TaskSettingReimportXMLFile
        {
            get
            {
                // This returns the same file as TaskSettingsReimportCSVFile, despite the XML in
                // its name.
                return TaskSettingsFolderPath + "\\ItemsToReimport.CSV";
            }
        }

        /// <summary>
        /// Get the Task activity log file [ActivityLog.txt]
        /// </summary>
        public string TaskSettingReimportActivityFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\ActivityLog.txt";
            }
        }

        /// <summary>
        /// Get the Task settings File [ProcessedItems.TXT] - In case of a failure while processing,
        /// Last inserted item will not exist in the CSV file but will exist in ProcessedItems.TXT
        /// </summary>
        public string TaskSettingsProcessedItemsFile
        {
            get
            {
                return TaskSettingsFolderPath + "\\ProcessedItems.TXT";
            }
        }

        /// <summary>
        /// Deserializes XML file and and loads the Dataset for reading purposes
        /// </summary>
        /// <returns>True or False</returns>
        public virtual bool Read()
        {
            _scheduleSettings.ScheduleTaskName = m_TaskName;
            // The returned settings object is discarded here, unlike in the constructor, so
            // _scheduleSettings is not replaced. It keeps only what LoadScheduleSettings does to
            // this instance.
            _scheduleSettings.LoadScheduleSettings(m_TaskName);
            // ReadXml merges rows into the existing tables and does not replace them. The copy
            // into fields is done separately by RetrieveTaskDetailsFromDataSet, and Read does not
            // call it. A missing file throws to the caller.
            this.m_Dataset.ReadXml(this.TaskSettingsFile);
            return true;
        }

        /// <summary>
        /// Serializes the Dataset to the XML File from Dataset and saves the Information in the XML
        /// </summary>
        public virtual bool Save(bool includeSaveScheduleTask)
        {
            try
            {
                string strScheduleServiceMessage;
                if (includeSaveScheduleTask)
                {
                    // A stored schedule with a user name but no password gets its password from
                    // the saved profile credential. The credential is used only when it holds a
                    // non-empty password.
                    if (string.IsNullOrEmpty(_scheduleSettings.Password) && !string.IsNullOrEmpty(_scheduleSettings.UserName))
                    {
                        NetworkCredential schCred = ProfileManagerBase.GetNetworkCredential(_scheduleSettings.UserName) as NetworkCredential;
                        if (schCred != null && !string.IsNullOrEmpty(schCred.Password))
                            _scheduleSettings.Password = schCred.Password;
                    }

                    // if the task is being saved for first time, ScheduleSettings.ScheduleTaskName will not
                    // have a value.
                    _scheduleSettings.ScheduleTaskName = m_TaskName;
                    strScheduleServiceMessage = string.Empty;
                    // With scheduling disabled, SaveSettings is not called, so the message stays
                    // empty and no box is shown. A leftover schedule file is removed later by
                    // SerializeScheduleTaskSettings.
                    if (_scheduleSettings.EnableSchedule)
                        _scheduleSettings.SaveSettings(ref strScheduleServiceMessage);

                    // if the schedule could not be setup, popup the error message thrown by
                    // the schedule service
                    if (!string.IsNullOrEmpty(strScheduleServiceMessage))
                        MessageBox.Show("Unable to create or update schedule task due to " + strScheduleServiceMessage, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Hand);

                }

                if (_taskDetailsTable != null)
                {
                    // The table always holds at most one row, and RetrieveTaskDetailsFromDataSet
                    // reads only row 0.
                    this._taskDetailsTable.Rows.Clear();
                    DataRow row = _taskDetailsTable.NewRow();
                    row[0] = TaskName;
                    row[1] = TaskType;
                    row[2] = SourceTaskName;
                    row[3] = CreatedThroughReimportFeature;
                    row[4] = CategoryName;
                    row[5] = Description;
                    row[6] = ValidationLastRun;
                    row[7] = IsRunRequires;
                    row[8] = SourceTotalSize;
                    _taskDetailsTable.Rows.Add(row);
                    _taskDetailsTable.AcceptChanges();
                }
                // Save returns false when an error is logged, so callers can detect a failed
                // write from the result.
                m_Dataset.AcceptChanges();
                if (!Directory.Exists(TaskSettingsFolderPath))
                    Directory.CreateDirectory(TaskSettingsFolderPath);

                XmlTextWriter xw = null;
                try
                {
                    // Details.XML is written as UTF-16. Any reader that assumes UTF-8 must honour
                    // the encoding declaration.
                    xw = new XmlTextWriter(TaskSettingsFile, System.Text.Encoding.Unicode);
                    m_Dataset.WriteXml(xw);
                    // Save schedule task settings if scheduling is enabled
                    SerializeScheduleTaskSettings(ScheduleTaskSettingsFile);
                }
                catch (Exception ex1)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", ex1.Message);
                    return false;
                }
                finally
                {
                    if (xw != null)
                    {
                        xw.Flush();
                        xw.Close();
                        xw = null;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", e.Message);
                return false;
            }
            return true;
        }

        /// <summary>
        /// copies task details from dataset into our instance variables
        /// </summary>
        protected void RetrieveTaskDetailsFromDataSet()
        {
            if (this._taskDetailsTable != null)
            {
                DataRow row = null;
                if (_taskDetailsTable.Rows.Count > 0)
                    row = _taskDetailsTable.Rows[0];

                if (row != null)
                {
                    m_TaskType = row["TaskType"].ToString();
                    _source = row["SourceTaskName"].ToString();
                    // An empty or DBNull value, for example in an older file that lacks the
                    // attribute, yields false, and the fields below also tolerate missing
                    // values.
                    Boolean.TryParse(row["CreatedThroughReimportFeature"].ToString(), out _createdThroughReimportFeature);
                    // A missing attribute comes back as DBNull, and ToString gives an empty
                    // string, so these fall back to "". The null test alone never triggers for a
                    // column that exists.
                    _categoryName = row["CategoryName"] != null && !string.IsNullOrEmpty(row["CategoryName"].ToString()) ? row["CategoryName"].ToString() : "";
                    _description = row["Description"] != null && !string.IsNullOrEmpty(row["Description"].ToString()) ? row["Description"].ToString() : "";              
                    _validationLastRun = row["PreValidationLastRun"] != null && !string.IsNullOrEmpty(row["PreValidationLastRun"].ToString()) ? row["PreValidationLastRun"].ToString() : "";
                    // TryParse writes into _IsRunRequires itself, and the field is then
                    // reassigned. An empty or unparseable value yields true, and a parsed "False"
                    // stays false.
                    _IsRunRequires = row["IsRunRequires"] != null && !string.IsNullOrEmpty(row["IsRunRequires"].ToString()) && Boolean.TryParse(row["IsRunRequires"].ToString(), out _IsRunRequires) ? _IsRunRequires : true;
                    _sourceTotalSize = row["SourceContentSize"] != null && !string.IsNullOrEmpty(row["SourceContentSize"].ToString()) ? row["SourceContentSize"].ToString() : "";
                }
            }
        }

        /// <summary>
        /// serializes schedule task settings to absoluteFilePath
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        protected void SerializeScheduleTaskSettings(string absoluteFilePath)
        {
            if (this.ScheduleSettings.EnableSchedule)
            {
                // writing the schedule settings is allowed to fail; the error is logged
                try
                {
                    // Truncate is used for an existing file and CreateNew otherwise, so stale
                    // trailing XML from a longer earlier file is never left behind.
                    using (FileStream fs = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(ScheduleTaskSettings));
                        x.Serialize(fs, _scheduleSettings);
                        fs.Close();
                    }
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SerializeScheduleTaskSettings", "Creating schedule details", e.Message, e.StackTrace);
                }
            }
            else
            {
                // deleting the schedule settings is allowed to fail; the error is logged
                try
                {
                    // Turning scheduling off removes the stored schedule file so that it is not
                    // loaded again.
                    if (File.Exists(absoluteFilePath))
                        File.Delete(absoluteFilePath);
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SerializeScheduleTaskSettings", "Deleting schedule details", e.Message, e.StackTrace);
                }
            }
        }

        #endregion Methods

        ///<summary>
        /// Task Settings File
        ///</summary>
        private string _taskSettingsPath = null;

        ///<summary>
        /// Static method to get the Task Details
        ///</summary>
        public static string GetTaskSettingsFile(string taskName)
        {
            // Appending "\\Details.XML" after Combine produces the same layout as TaskSettingsFile
            // for the default folder.
            return (System.IO.Path.Combine(TaskManagerBase.TasksFolderPath, taskName) + "\\Details.XML");
        }

        public static string GetTaskSettingsFile(string taskName, string taskSettingsPath)
        {
            // This mirrors TaskSettingsFolderPath: a custom path holds Details.XML directly, and
            // the task name is ignored.
            if (TaskManagerBase.TasksFolderPath != taskSettingsPath)
                return System.IO.Path.Combine(taskSettingsPath, "Details.XML");
            else
                return GetTaskSettingsFile(taskName); 
        }

        ///<summary>
        /// Returns Task History file
        ///</summary>
        public static string GetTaskHistoryFile(string taskName)
        {
            // The history file sits in a folder named after the task. This path differs from
            // the one PrepareTaskHistory uses.
            return (System.IO.Path.Combine(TaskManagerBase.TaskHistoryFolderPath, taskName) + "\\TaskHistory.XML");

        }

        /// <summary>
        /// Prepares the Dataset for Task History
        /// </summary>
        private void PrepareTaskHistory()
        {
            _taskHistorySet = new DataSet("TaskHistory");
            _taskHistoryTable = new DataTable("TaskHistory");
            _taskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
            // The key of TaskName plus StartTime means that adding a second run of the same task
            // with an identical start time throws.
            _taskHistoryTable.PrimaryKey = new DataColumn[] { _taskHistoryTable.Columns["TaskName"], _taskHistoryTable.Columns["StartTime"] };
            _taskHistorySet.Tables.Add(_taskHistoryTable);
            // History goes to TaskHistory.xml directly in HistoryPath or in the shared history
            // folder, not in the per-task folder that SaveHistory creates.
            _taskHistoryFilePath = string.IsNullOrEmpty(_historyPath) ? Path.Combine(TaskManagerBase.TaskHistoryFolderPath, "TaskHistory.xml") : Path.Combine(_historyPath, "TaskHistory.xml");
        }

        /// <summary>
        /// save file
        /// </summary>
        public void SaveHistory()
        {
            // This uses the field directly, so SaveHistory throws if neither the TaskHistorySet
            // getter nor the HistoryPath setter has run first.
            _taskHistorySet.AcceptChanges();

            // This creates the per-task history folder, although the file is written to
            // _taskHistoryFilePath, which lies outside it.
            if (!Directory.Exists(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, m_TaskName)))
                Directory.CreateDirectory(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, m_TaskName));

            XmlTextWriter xw = null;
            try
            {
                // The history file is also UTF-16, and each save overwrites the whole file with
                // the rows currently in memory.
                xw = new XmlTextWriter(_taskHistoryFilePath, System.Text.Encoding.Unicode);
                _taskHistorySet.WriteXml(xw);

            }
            catch (Exception ex1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SaveHistory", ex1.Message);
            }
            finally
            {
                if (xw != null)
                {
                    xw.Flush();
                    xw.Close();
                    xw = null;
                }
            }
        }
    }
}
