/*
 * Holds one task's settings in a DataSet whose TaskInfo table stores the task's name, type, source
 * name and reimport flag, and writes them to Details.XML and the schedule to ScheduleDetails.XML.
 * A separate DataSet holds the task's run history and is saved to TaskHistory.xml. Every settings
 * file path comes from TaskSettingsFolderPath, which is either a custom TaskSettingsPath or a
 * per-task folder under TaskManager.TasksFolderPath. The constructor builds TaskInfo and then
 * calls the abstract GenerateStructure, so derived tasks can add their own tables. Read fills the
 * set from disk, and Save replaces the TaskInfo row from the properties before writing.
 */
using System;
using System.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Schedule;
using System.Data;
using System.Xml.Serialization;

namespace Pelvera.DocKIT
{
    public abstract class TaskBase
    {
        #region Fields
        private string m_TaskType;
        private string m_TaskName;
        /// <summary>
        /// Names the folder that holds TaskHistory.xml; when it is null or empty,
        /// PrepareTaskHistory uses TaskManager.TaskHistoryFolderPath instead.
        /// </summary>
        [XmlIgnore]
        private string _historyPath ;
        /// <summary>
        /// The constructor sets this to "New"; RetrieveTaskDetailsFromDataSet later overwrites it
        /// with the SourceTaskName cell.
        /// </summary>
        [XmlIgnore]
        private string _source;
        /// <summary>
        /// Holds TaskInfo plus whatever tables GenerateStructure adds, and is the whole content
        /// written to and read from Details.XML.
        /// </summary>
        private DataSet m_Dataset;
        /// <summary>
        /// Only row 0 is ever read, by LoadRow and RetrieveTaskDetailsFromDataSet, and Save clears
        /// the table before adding a single fresh row.
        /// </summary>
        private DataTable _taskDetailsTable;
        /// <summary>
        /// Set only by PrepareTaskHistory; SaveHistory writes the history set to this path.
        /// </summary>
        private string _taskHistoryFilePath;
        private DataSet _taskHistorySet;
        private DataTable _taskHistoryTable;
        private ScheduleTaskSettings _scheduleSettings;
        /// <summary>
        /// Holds the column name the last property getter looked up. It is protected, so derived
        /// classes read and set the same value.
        /// </summary>
        protected string m_FieldName;
        // Designate the Data row for the saving the values for future use.
        protected DataRow m_DetailsRow;
        /// <summary>
        /// Supplies the value whenever TaskInfo has no row or a null cell. Save writes this field,
        /// not the property, into the row it creates.
        /// </summary>
        private bool _createdThroughReimportFeature;
        #endregion

        /// <summary>
        /// Called from the base constructor after TaskInfo is in m_Dataset, so an override runs
        /// before the derived constructor's body and can rely only on the base state and on derived
        /// field initializers.
        /// </summary>
        public abstract void GenerateStructure();

        #region Public Properties
        public string TaskType
        {
            get { return m_TaskType; }
            set { m_TaskType = value; }
        }
        public string TaskName
        {
            get { return m_TaskName; }
            set { m_TaskName = value; }
        }
        /// <summary>
        /// Re-points m_DetailsRow at the first TaskInfo row on every call, because Save clears and
        /// re-adds that row and leaves an earlier reference detached. The field stays null when the
        /// table is empty.
        /// </summary>
        protected void LoadRow()
        {
            m_DetailsRow = null;

            if (_taskDetailsTable.Rows.Count > 0)
            {
                m_DetailsRow = _taskDetailsTable.Rows[0];
            }
        }
        public bool CreatedThroughReimportFeature
        {
            get
            {
                LoadRow();
                m_FieldName = "CreatedThroughReimportFeature";

                // Missing row or empty cell reads as the backing field. Only a non-null cell overwrites the
                // backing field, and the setter keeps that cell in step with the value it sets.
                if (m_DetailsRow == null || System.DBNull.Value.Equals(m_DetailsRow[m_FieldName]))
                {
                    return _createdThroughReimportFeature;
                }

                // Caches the row's value in the backing field, so a later Save writes back what
                // was last read.
                _createdThroughReimportFeature = Convert.ToBoolean(m_DetailsRow[m_FieldName]);

                return _createdThroughReimportFeature;
            }
            set
            {
                _createdThroughReimportFeature = value;
                LoadRow();
                // With no row yet, only the field changes; Save later copies it into the row it
                // creates.
                if (m_DetailsRow != null)
                {
                    m_DetailsRow["CreatedThroughReimportFeature"] = value;
                }
            }
        }
        /// <summary>
        /// Serialized as an XML attribute when XmlSerializer writes this object; Save also copies
        /// it into the SourceTaskName column.
        /// </summary>
        [XmlAttribute]
        public string SourceTaskName
        {
            get { return _source; }
            set { _source = value; }
        }

        [XmlIgnore]
        public string HistoryPath
        {
            get { return _historyPath; }
            set
            {
                _historyPath = value;
                // Rebuilds the history set and table as new, empty objects, so any rows held in
                // the previous TaskHistorySet are dropped.
                PrepareTaskHistory();
            }
        }

        [XmlIgnore]
        public string CreatedOn
        {
            get
            {
                string _temp;

                // On failure the error is logged and the text "Nil" is returned; on success the
                // date is formatted by DateTime.ToString under the current culture.
                try
                {
                    // The path given here is the Details.XML file itself, not its folder, and it
                    // follows a custom TaskSettingsPath when one is set.
                    _temp = Directory.GetCreationTime(TaskSettingsFile).ToString();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "CreatedOn", ex.Message);
                    return "Nil";
                }
                return _temp;
            }
        }
        [XmlIgnore]
        public string LastModified
        {
            get
            {
                string _temp;
                try
                {
                    // Uses the same file and the same "Nil" fallback as CreatedOn, here with the
                    // last write time, which each successful Save moves forward.
                    _temp = Directory.GetLastWriteTime(TaskSettingsFile).ToString();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "LastModified", ex.Message);
                    return "Nil";
                }
                return _temp;
            }
        }
        //Properties based on history of the task, saved in TaskHistory.XML file
        [XmlIgnore]
        public DataSet TaskHistorySet
        {
            get
            {
                // Builds the set only when one of the two objects is missing, so repeated reads
                // return the same objects until HistoryPath is set again.
                if (_taskHistorySet == null || _taskHistoryTable == null) PrepareTaskHistory();
                return _taskHistorySet;
            }
        }
        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                // Shares the lazy set-up with TaskHistorySet, so both properties return objects
                // from the same PrepareTaskHistory call.
                if (_taskHistorySet == null || _taskHistoryTable == null) PrepareTaskHistory();
                return _taskHistoryTable;
            }
        }
        //Properties associated with the Task Settings
        public DataSet Dataset
        {
            // No setter: the set made in the constructor lasts for the object's life, and Read and
            // Save work on it in place.
            get { return m_Dataset; }
        }
        public ScheduleTaskSettings ScheduleSettings
        {
            get { return _scheduleSettings; }
        }
        #endregion
        #region Constructor
        public TaskBase(string taskName, string taskType)
        {
            this.m_TaskName = taskName;
            this.m_TaskType = taskType;
            this._source = "New";

            // The schedule name given here is reassigned from m_TaskName before each Read and
            // Save, so a later rename reaches the schedule.
            _scheduleSettings = new ScheduleTaskSettings(taskName, 0);
            _scheduleSettings.ScheduleTaskDescription = "DocKIT Task Wizard";

            // Both lines set static members of ScheduleTaskSettings, so every construction
            // reassigns them for the whole process; the runner path points into the application's
            // startup folder.
            ScheduleTaskSettings.AssociateProductScheduleHandle(TaskManager.JobSchedulerProgID, TaskManager.JobSchedulerHandle);
            ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath + "\\DocKITTaskRunner.exe";

            //Create a DataSet with the TaskInfo table
            m_Dataset = new DataSet("TaskSettings");

            //TaskInfo table
            _taskDetailsTable = new DataTable("TaskInfo");
            // The four columns map to XML attributes, so each TaskInfo row is written as one
            // element with attributes. Save fills them by index 0 to 3 in this order.
            _taskDetailsTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn("SourceTaskName", typeof(string), "", MappingType.Attribute));
            _taskDetailsTable.Columns.Add(new DataColumn("CreatedThroughReimportFeature", typeof(bool), "", MappingType.Attribute));
            m_Dataset.Tables.Add(_taskDetailsTable);
            GenerateStructure();
        }
        #endregion

        #region Public TaskSettingsPath/TaskSettingsFile Methods
        /// <summary>
        /// Null means the default tasks folder, and SetBaseDate sets it back to null.
        /// </summary>
        private string _taskSettingsPath;
        public string TaskSettingsPath
        {
            get
            {
                if (_taskSettingsPath != null) return _taskSettingsPath;
                return TaskManager.TasksFolderPath;
            }
            set { _taskSettingsPath = value; }
        }
        /// <summary>
        /// Bases the settings on the named task in the current tasks folder: settings read from an older
        /// location (through TaskSettingsPath) are then saved, and dated, as that task.
        /// </summary>
        public void SetBaseDate(string taskName)
        {
            this.m_TaskName = taskName;
            _taskSettingsPath = null;
        }
        public string TaskSettingsFolderPath
        {
            get
            {
                // Example: with TasksFolderPath T and task name Job1, the folder is T\Job1 and
                // TaskSettingsFile is T\Job1\Details.XML. With TaskSettingsPath set to another
                // folder F, the folder is F itself. A custom path equal to T behaves like the
                // default.
                if (TaskManager.TasksFolderPath != TaskSettingsPath) return TaskSettingsPath;
                return TaskSettingsPath + "\\" + this.m_TaskName;
            }
        }
        public string TaskSettingsFile
        {
            get { return TaskSettingsFolderPath + "\\Details.XML"; }
        }
        public string PermissionMappingSettingsFile
        {
            get { return TaskSettingsFolderPath + "\\PermissionsMapping.XML"; }
        }
        public string ScheduleTaskSettingsFile
        {
            get { return TaskSettingsFolderPath + "\\ScheduleDetails.XML"; }
        }
        public string TaskSettingsCSVFile
        {
            get { return TaskSettingsFolderPath + "\\ItemsToImport.CSV"; }
        }
        public string TaskSettingsReimportCSVFile
        {
            get { return TaskSettingsFolderPath + "\\ItemsToReimport.CSV"; }
        }
        public string TaskSettingsErrorItemsToFixOnReimportCSVFile
        {
            get { return TaskSettingsFolderPath + "\\ErrorItemsToFixOnReimport.CSV"; }
        }
        public string TaskSettingsProcessedItemsFile
        {
            get { return TaskSettingsFolderPath + "\\ProcessedItems.TXT"; }
        }
        #endregion

        #region Public Read/Save Methods
        /// <summary>
        /// Read the Task Settings from the Details.XML through DataSet
        /// </summary>
        /// <returns></returns>
        public virtual bool Read()
        {
            // The schedule loads first under the current task name, and then ReadXml fills
            // m_Dataset's existing tables from Details.XML. Nothing here catches, so a missing or
            // malformed file throws to the caller.
            _scheduleSettings.ScheduleTaskName = this.m_TaskName;
            _scheduleSettings.LoadScheduleSettings();
            m_Dataset.ReadXml(TaskSettingsFile);
            return true;
        }

        /// <summary>
        /// Save the Task Settings into the xml file
        /// </summary>
        /// <returns></returns>
        public virtual bool Save()
        {
            try
            {
                // The schedule is saved first and separately from Details.XML, under the current
                // task name.
                _scheduleSettings.ScheduleTaskName = this.m_TaskName;
                _scheduleSettings.SaveScheduleSettings();

                //Update the TaskInfo table details
                if (_taskDetailsTable != null)
                {
                    // TaskInfo is rebuilt from the properties on each save, and clearing first
                    // keeps exactly one row whatever Read loaded.
                    _taskDetailsTable.Rows.Clear();

                    DataRow dr = _taskDetailsTable.NewRow();
                    dr[0] = this.TaskName;
                    dr[1] = this.TaskType;
                    dr[2] = this.SourceTaskName;
                    dr[3] = this._createdThroughReimportFeature;

                    _taskDetailsTable.Rows.Add(dr);
                    _taskDetailsTable.AcceptChanges();
                }

                this.m_Dataset.AcceptChanges();

                // The folder has to exist before the XmlTextWriter opens Details.XML inside it.
                if (!Directory.Exists(TaskSettingsFolderPath))
                {
                    Directory.CreateDirectory(TaskSettingsFolderPath);
                }

                System.Xml.XmlTextWriter textwriter = null;
                try
                {
                    // Details.XML is written as UTF-16 through Encoding.Unicode, and the finally
                    // block flushes and closes the writer even when writing fails.
                    textwriter = new System.Xml.XmlTextWriter(TaskSettingsFile, System.Text.Encoding.Unicode);
                    // Schedule details are written next, while the writer is still open. That
                    // method logs its own failures, so they do not turn Save's result to false.
                    this.m_Dataset.WriteXml(textwriter);

                    //Schedule Area
                    SerializeScheduleTaskSettings(this.ScheduleTaskSettingsFile);

                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", ex.Message);
                    return false;
                }
                finally
                {
                    if (textwriter != null)
                    {
                        textwriter.Flush();
                        textwriter.Close();
                        textwriter = null;
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures in the schedule save, the TaskInfo rebuild and the folder
                // creation, which all run outside the inner try.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", ex.Message);
                return false;
            }
            // Returns false when a failure was logged, true otherwise.
            return true;
        }

        #endregion

        #region Protected Methods
        protected void RetrieveTaskDetailsFromDataSet()
        {
            if (_taskDetailsTable != null)
            {
                DataRow dr = null;
                if (_taskDetailsTable.Rows.Count > 0)
                {
                    dr = _taskDetailsTable.Rows[0];
                }

                if (dr != null)
                {
                    // Copies only TaskType and SourceTaskName from row 0 and leaves TaskName as
                    // constructed. A null cell becomes an empty string through DBNull.ToString.
                    m_TaskType = dr["TaskType"].ToString();
                    _source = dr["SourceTaskName"].ToString();
                }
            }

        }

        protected void SerializeScheduleTaskSettings(string absoluteFilePath)
        {
            // When scheduling is off, the file is deleted instead of left behind, so whether
            // ScheduleDetails.XML exists follows EnableSchedule.
            if (this.ScheduleSettings.EnableSchedule)
            {
                try
                {
                    // Truncate empties an existing file and CreateNew makes a missing one, so a
                    // shorter schedule leaves no trailing bytes from an older one.
                    using (FileStream fs = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) == true ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        System.Xml.Serialization.XmlSerializer obj = new System.Xml.Serialization.XmlSerializer(typeof(ScheduleTaskSettings));
                        obj.Serialize(fs, this._scheduleSettings);
                        fs.Close();
                    }
                }
                catch (Exception ex)
                {
                    // Failures in either branch are logged and swallowed, and the caller gets no
                    // result.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SerializeScheduleTaskSettings", new object[] { "Creating schedule details", ex.Message });
                }
            }
            else
            {
                try
                {
                    if (File.Exists(absoluteFilePath))
                    {
                        File.Delete(absoluteFilePath);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SerializeScheduleTaskSettings", new object[] { "Deleting schedule details", ex.Message });
                }
            }
        }
        #endregion

        public static string GetTaskSettingsFile(string taskName)
        {
            // Mirrors TaskSettingsFile for the default layout: the tasks folder, then a folder
            // named after the task, then Details.XML.
            return Path.Combine(TaskManager.TasksFolderPath, taskName) + "\\Details.XML";
        }

        public static string GetTaskSettingsFile(string taskName, string taskSettingsPath)
        {
            // Treats a custom path as the task's folder itself, as TaskSettingsFolderPath does, so
            // taskName is then ignored; passing TasksFolderPath gives the per-task form.
            if (TaskManager.TasksFolderPath != taskSettingsPath) return Path.Combine(taskSettingsPath, "Details.XML");

            return GetTaskSettingsFile(taskName);
        }

        /// <summary>
        /// Never consults an instance's HistoryPath and always builds under
        /// TaskManager.TaskHistoryFolderPath.
        /// </summary>
        public static string GetTaskHistoryFile(string taskName)
        {
            // The history file sits in a folder named after the task.
            return Path.Combine(TaskManager.TaskHistoryFolderPath, taskName) + "\\TaskHistory.XML";
        }

        /// <summary>
        /// Replaces both history objects with a fresh, empty schema on each call; no rows are read
        /// from disk here.
        /// </summary>
        private void PrepareTaskHistory()
        {
            //Create a DataSet with a table, the history of the task
            _taskHistorySet = new DataSet("TaskHistory");

            //TaskHistory table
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

            //Define Compound Primary Key
            _taskHistoryTable.PrimaryKey = new[] { _taskHistoryTable.Columns["TaskName"], _taskHistoryTable.Columns["StartTime"] };

            //Add to set
            _taskHistorySet.Tables.Add(_taskHistoryTable);

            //Create File Path
            _taskHistoryFilePath = string.IsNullOrEmpty(_historyPath) ?
                                        Path.Combine(TaskManager.TaskHistoryFolderPath, "TaskHistory.xml") :
                                        Path.Combine(_historyPath, "TaskHistory.xml");
        }

        public void SaveHistory()
        {
            // Requires the history set to exist already, built by setting HistoryPath or by
            // reading TaskHistorySet or TaskHistoryTable.
            this._taskHistorySet.AcceptChanges();

            // The folder created here is the per-task folder under TaskHistoryFolderPath named by
            // m_TaskName, while the file written is the one at _taskHistoryFilePath.
            if (!Directory.Exists(Path.Combine(TaskManager.TaskHistoryFolderPath, m_TaskName)))
            {
                Directory.CreateDirectory(Path.Combine(TaskManager.TaskHistoryFolderPath, m_TaskName));
            }

            System.Xml.XmlTextWriter textwriter = null;

            try
            {
                textwriter = new System.Xml.XmlTextWriter(_taskHistoryFilePath, System.Text.Encoding.Unicode);
                this._taskHistorySet.WriteXml(textwriter);
            }
            catch (Exception ex)
            {
                // Write failures are only logged, and the method returns nothing, so callers
                // cannot tell whether the file was written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SaveHistory", ex.Message);
            }
            finally
            {
                if (textwriter != null)
                {
                    textwriter.Flush();
                    textwriter.Close();
                    textwriter = null;
                }
            }
        }

    }
}
