/*
 * Holds one task's definition and its helpers: identity values serialized as XML attributes, file
 * paths derived from a settings folder, schedule settings loaded and saved through
 * ScheduleTaskSettings, statistics read from ProductStatisticsManager, a task-history DataSet
 * written to XML, and reimport activity data read from text files through OleDb. The history
 * fields are built by PrepareTaskHistory, which runs when HistoryPath is set or when
 * TaskHistorySet or TaskHistoryTable finds them null. SaveHistory uses those fields directly, so
 * one of these must run first. Reimport data comes in two forms: LoadReimportActivityTable copies
 * a whole file into a table that GetReimportActivityRow searches, while
 * InitializeReimportActivityReader leaves a forward-only reader open for
 * GetReimportActivityDetails to consume in ascending index order until
 * CloseReimportActivityReader. Failures inside the try blocks are written to ErrorLog and turned
 * into default return values rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using PelveraTaskScheduler;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("TaskBase")]
    public partial class TaskBase
    {
        /// <summary>
        /// Backing fields for the public properties below; the XML attribute names come from those
        /// properties, not from these fields.
        /// </summary>
        [XmlIgnore]
        private BaseActionType _actionType;
        [XmlIgnore]
        private string _taskType;
        [XmlIgnore]
        private string _bulkTaskType;
        [XmlIgnore]
        private string _taskName;
        [XmlIgnore]
        private string _categoryName = "";
        [XmlIgnore]
        private string _historyPath;
        /// <summary>
        /// Not part of the task's own XML; Save writes it to ScheduleDetails.XML or deletes that
        /// file, and the constructors and Read replace it with whatever LoadScheduleSettings
        /// returns.
        /// </summary>
        [XmlIgnore]
        public ScheduleTaskSettings ScheduleSettings;
        [XmlIgnore]
        private string _source;
        /// <summary>
        /// Set only by PrepareTaskHistory and read by SaveHistory as the output file.
        /// </summary>
        private string _taskHistoryFilePath;
        private DataSet _taskHistorySet;
        private DataTable _taskHistoryTable;
        private string _taskSettingsPath;
        /// <summary>
        /// Carry-over state for GetReimportActivityDetails: the first row with a higher SourceIndex
        /// is held here so that the next call, for that index, can start with it.
        /// </summary>
        private int _previousIndex = 0;
        private string _previousSourcePath = string.Empty;
        private int _previousActionResult = 0;
        /// <summary>
        /// Shared by InitializeReimportActivityReader and LoadReimportActivityTable, which both
        /// assign it, and by GetReimportActivityDetails and CloseReimportActivityReader, which use
        /// whichever reader was assigned last.
        /// </summary>
        private OleDbDataReader _reimportReader;
        /// <summary>
        /// Filled by LoadReimportActivityTable and searched by GetReimportActivityRow; stays null
        /// until a load succeeds.
        /// </summary>
        private DataTable activityReimportTable;

        [XmlAttribute]
        public string TaskType
        {
            get
            {
                return _taskType;
            }
            set
            {
                _taskType = value;
            }
        }

        [XmlAttribute]
        public BaseActionType ActionType
        {
            get
            {
                return _actionType;
            }
            set
            {
                _actionType = value;
            }
        }

        [XmlAttribute]
        public string BulkTaskType
        {
            get
            {
                return _bulkTaskType;
            }
            set
            {
                _bulkTaskType = value;
            }
        }

        [XmlAttribute]
        public string TaskName
        {
            get
            {
                return _taskName;
            }
            set
            {
                _taskName = value;
            }
        }

        [XmlAttribute]
        public string SourceTaskName
        {
            get
            {
                return _source;
            }
            set
            {
                _source = value;
            }
        }

        [XmlIgnore]
        public string HistoryPath
        {
            get
            {
                return _historyPath;
            }
            // Setting the path rebuilds an empty history set, so rows added to the previous set
            // are no longer reachable through this object.
            set
            {
                _historyPath = value;
                PrepareTaskHistory();
            }
        }

        [XmlIgnore]
        public string CreatedOn
        {
            get
            {
                try
                {
                    // This follows a custom TaskSettingsPath when one is set. Directory.GetCreationTime
                    // also accepts a file path. "Nil" is returned only when an exception is thrown.
                    DateTime creationTime = Directory.GetCreationTime(TaskSettingsFile);
                    return creationTime.ToString();
                }
                catch(Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "CreatedOn", ex.Message);
                }

                return "Nil";
            }
        }

        [XmlIgnore]
        public string LastModified
        {
            get
            {
                try
                {
                    // Same pattern as CreatedOn: it follows TaskSettingsFile, and the text "Nil"
                    // is returned only when an exception is caught.
                    DateTime lastWriteTime = Directory.GetLastWriteTime(TaskSettingsFile);
                    return lastWriteTime.ToString();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "LastModified", ex.Message);
                }

                return "Nil";
            }
        }

        [XmlIgnore]
        public string TotalDataTransferred
        {
            get
            {
                try
                {
                    // The task is looked up by its name together with the CreatedOn text, which is
                    // the culture-formatted creation time or "Nil" when that could not be read.
                    ProductStatisticsManager.Read(this.TaskName, this.CreatedOn);
                    return ProductStatisticsManager.TotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalDataTransferred", ex.Message);
                }

                return "";
            }
        }

        [XmlIgnore]
        public string TotalItemsProcessed
        {
            get
            {
                try
                {
                    ProductStatisticsManager.Read(this.TaskName, this.CreatedOn);
                    return ProductStatisticsManager.TotalItemProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalItemsProceed", ex.Message);
                }

                return "";
            }
        }

        [XmlIgnore]
        public string TotalFilesProcessed
        {
            get
            {
                try
                {
                    // Unlike the two getters above, this one makes no Read call and returns
                    // ProductStatisticsManager's current value as it stands; an exception gives an
                    // empty string.
                    return ProductStatisticsManager.TotalFilesProcessed;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalFilesProcessed", ex.Message);
                }

                return "";
            }
        }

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

        /// <summary>
        /// The Product* getters below follow the same pattern: they make no Read call, and they
        /// return an empty string when the value throws.
        /// </summary>
        [XmlIgnore]
        public string ProductTotalDataTransferred
        {
            get
            {
                try
                {
                    return ProductStatisticsManager.ProductTotalDataTransferred;
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalDataTransferred", ex.Message);
                }

                return "";
            }
        }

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
        /// Lazy: if either history field is null, the whole schema is rebuilt. The rebuilt set is
        /// empty, because nothing in this class loads an existing history file into it.
        /// </summary>
        [XmlIgnore]
        public DataSet TaskHistorySet
        {
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }
                return _taskHistorySet;
            }
        }

        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }
                return _taskHistoryTable;
            }
        }

        /// <summary>
        /// The source is marked "New". The settings object gets the task name and is then replaced
        /// by the result of LoadScheduleSettings, so the description set afterwards applies to the
        /// loaded object and overrides any loaded value.
        /// </summary>
        public TaskBase(string taskName, string taskType)
        {
            _taskName = taskName;
            _taskType = taskType;
            _source = "New";
            ScheduleSettings = new ScheduleTaskSettings();
            ScheduleSettings.ScheduleTaskName = taskName;
            ScheduleSettings = ScheduleSettings.LoadScheduleSettings(taskName);
            ScheduleSettings.ScheduleTaskDescription = "Dockit Task Wizard";
        }
        /// <summary>
        /// Same as the constructor above, except that the source task name is taken from the caller
        /// instead of "New".
        /// </summary>
        public TaskBase(string taskName, string taskType, string sourceTaskName)
        {
            _taskName = taskName;
            _taskType = taskType;
            _source = sourceTaskName;
            ScheduleSettings = new ScheduleTaskSettings();
            ScheduleSettings.ScheduleTaskName = taskName;
            ScheduleSettings = ScheduleSettings.LoadScheduleSettings(taskName);
            ScheduleSettings.ScheduleTaskDescription = "Dockit Task Wizard";
        }

        /// <summary>
        /// Null means the shared TasksFolderPath; assigning null brings the default back.
        /// </summary>
        [XmlIgnore]
        public string TaskSettingsPath
        {
            get
            {
                if(_taskSettingsPath != null)
                {
                    return _taskSettingsPath;
                }
                return TaskManagerBase.TasksFolderPath;
            }
            set
            {
                _taskSettingsPath = value;
            }
        }

        /// <summary>
        /// A settings path different from TasksFolderPath is treated as the task's own folder. For
        /// example, with TasksFolderPath "Tasks" and name "Alpha" the result is "Tasks\Alpha",
        /// while a custom path "Other" gives "Other" itself. The comparison is ordinal, so the same
        /// folder written with a trailing backslash counts as custom.
        /// </summary>
        [XmlIgnore]
        public string TaskSettingsFolderPath
        {
            get
            {
                if(TaskManagerBase.TasksFolderPath != TaskSettingsPath)
                {
                    return TaskSettingsPath;
                }

                return TaskSettingsPath + "\\" + _taskName;
            }
        }

        /// <summary>
        /// This and the file properties that follow are fixed file names inside
        /// TaskSettingsFolderPath, so they all move together when TaskSettingsPath changes.
        /// </summary>
        [XmlIgnore]
        public string TaskSettingsFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\Details.XML");
            }
        }

        [XmlIgnore]
        public string RuleSettingsFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\Rules.XML");
            }
        }

        [XmlIgnore]
        public string ScheduleTaskSettingsFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\ScheduleDetails.XML");
            }
        }

        [XmlIgnore]
        public string TaskSettingsCSVFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\ItemsToMigrate.CSV");
            }
        }

        [XmlIgnore]
        public string ReferenceSettingsXMLFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\ReferenceSettings.XML");
            }
        }
        
        /// <summary>
        /// The only location here in a subfolder ("Reimport") of the task folder; nothing in this
        /// class creates that subfolder.
        /// </summary>
        [XmlIgnore]
        public string TaskSettingsReimportCSVFile
        {
            get
            {
                return (TaskSettingsFolderPath + "\\Reimport\\ItemsToReimport.CSV");
            }
        }

        /// <summary>
        /// Reloads only the schedule settings and returns true whenever no exception escapes;
        /// derived classes can override it to read more.
        /// </summary>
        public virtual bool Read()
        {
            ScheduleSettings.ScheduleTaskName = _taskName;
            ScheduleSettings = ScheduleSettings.LoadScheduleSettings(_taskName);
            return true;
        }

        /// <summary>
        /// Returns false only when an exception reaches the outer catch; schedule problems reported
        /// through strMessage and failed deletes are shown or logged, but still return true.
        /// </summary>
        public virtual bool Save(bool includeSch, bool includeRule, bool isOldTask)
        {
            bool blnRet = false;

            try
            {
                if (Directory.Exists(TaskSettingsFolderPath) == false)
                {
                    Directory.CreateDirectory(TaskSettingsFolderPath);
                }

                // SaveSettings is called only when the schedule is enabled; it reports problems
                // through strMessage, which is shown in an error dialog, so this path needs a UI
                // thread.
                if (includeSch)
                {
                    ScheduleSettings.ScheduleTaskName = _taskName;
                    string strMessage = string.Empty;
                    if (ScheduleSettings.EnableSchedule)
                    {
                        ScheduleSettings.SaveSettings(ref strMessage);
                    }

                    if(string.IsNullOrEmpty(strMessage) == false)
                    {
                        MessageBox.Show("Unable to create or update schedule task due to " + strMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }

                // Runs whether or not includeSch is set: a disabled schedule deletes
                // ScheduleDetails.XML, and an enabled one rewrites it from the current settings.
                if (ScheduleSettings.EnableSchedule == false)
                {
                    try
                    {
                        if (File.Exists(ScheduleTaskSettingsFile))
                        {
                            File.Delete(ScheduleTaskSettingsFile);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", new object[] { "Deleting schedule details", ex.Message });
                    }
                }
                else
                {
                    XmlSerializationManager<ScheduleTaskSettings>.Serialize(ScheduleSettings, ScheduleTaskSettingsFile);
                }

                blnRet = true;
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "Save", exp.Message);
            }

            return blnRet;
        }

        /// <summary>
        /// Always uses the default layout TasksFolderPath\taskName, and ignores any custom
        /// TaskSettingsPath.
        /// </summary>
        public static string GetTaskSettingsFile(string taskName)
        {
            return Path.Combine(TaskManagerBase.TasksFolderPath, taskName) + "\\Details.XML";
        }

        public static string GetRuleSettingsFile(string taskName)
        {
            return Path.Combine(TaskManagerBase.TasksFolderPath, taskName) + "\\Rules.XML";
        }

        /// <summary>
        /// Mirrors TaskSettingsFolderPath: a path other than TasksFolderPath holds Details.XML
        /// directly, and otherwise the default per-task folder is used.
        /// </summary>
        public static string GetTaskSettingsFile(string taskName, string taskSettingsPath)
        {
            if (TaskManagerBase.TasksFolderPath != taskSettingsPath)
            {
                return Path.Combine(taskSettingsPath, "Details.XML");
            }

            return GetTaskSettingsFile(taskName);
        }

        public static string GetTaskHistoryFile(string taskName)
        {
            // The history file sits in a folder named after the task.
            return Path.Combine(TaskManagerBase.TaskHistoryFolderPath, taskName) + "\\TaskHistory.XML";
        }

        /// <summary>
        /// Reads every row of [activity.txt] from the file's OleDb connection into a new
        /// activityReimportTable. A missing file is logged and returns early, which leaves any
        /// earlier table in place. Each call replaces both the table and _reimportReader.
        /// </summary>
        public void LoadReimportActivityTable(string fileName)
        {
            try
            {
                if (File.Exists(fileName) == false)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", new object[] { "Parsing problem", string.Format("Unable to locate / access {0}", fileName) });
                    return;
                }

                if (fileName != null)
                {
                    OleDbConnection oledbConnection = null;
                    OleDbCommand oledbCommand = null;

                    string locDefaultfileName = "untitled";
                    string password = string.Empty;
                    StringBuilder sb1 = new StringBuilder(FileInfoFetcher.GenerateConnectionString(fileName, ref locDefaultfileName));
                    string conString = sb1.ToString();
                    oledbConnection = new OleDbConnection(conString);
                    oledbConnection.Open();

                    // The table name in brackets is the text file name read through the connection
                    // string built from fileName.
                    oledbCommand = new OleDbCommand("select * from [activity.txt]", oledbConnection);
                    _reimportReader = oledbCommand.ExecuteReader();

                    activityReimportTable = new DataTable();
                    activityReimportTable.Columns.Add(new DataColumn("SourceIndex", typeof(Int32)));
                    activityReimportTable.Columns.Add(new DataColumn("Source", typeof(string)));
                    activityReimportTable.Columns.Add(new DataColumn("Destination", typeof(string), ""));
                    activityReimportTable.Columns.Add(new DataColumn("Status", typeof(Int32)));
                    activityReimportTable.Columns.Add(new DataColumn("SVersion", typeof(string), ""));

                    while (_reimportReader.Read())
                    {
                        Int32 sourceIndex = 0;
                        Int32 actionValue = 0;
                        string sourcePath = string.Empty;
                        string destinationPath = string.Empty;
                        string sVersion = string.Empty;

                        try
                        {
                            // The file's "Index" and "Status" columns go into SourceIndex and
                            // Status. TryParse leaves 0 for text that is not a number, so such
                            // rows are kept with index or status 0.
                            Int32.TryParse(_reimportReader["Index"].ToString(), out sourceIndex);
                            sourcePath = _reimportReader["Source"].ToString();
                            Int32.TryParse(_reimportReader["Status"].ToString(), out actionValue);
                            destinationPath = _reimportReader["Destination"].ToString();
                            sVersion = _reimportReader["SVersion"].ToString();

                            DataRow activityRow = activityReimportTable.NewRow();
                            activityRow["SourceIndex"] = sourceIndex;
                            activityRow["Source"] = sourcePath;
                            activityRow["Destination"] = destinationPath;
                            activityRow["Status"] = actionValue;
                            activityRow["SVersion"] = sVersion;
                            activityReimportTable.Rows.Add(activityRow);
                        }
                        catch (Exception exp)
                        {
                            // A row that throws, for example because a named column is missing, is
                            // logged and skipped, and reading goes on with the next row.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportActivityDetails", new object[] { "Parsing problem for line", exp.Message });
                        }
                    }
                    if (oledbConnection != null)
                    {
                        oledbConnection.Close();
                        oledbConnection.Dispose();
                        oledbConnection = null;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", ex.Message);
            }
        }

        /// <summary>
        /// Opens a reader over [activitylog.txt] and keeps it open in _reimportReader for
        /// GetReimportActivityDetails. CommandBehavior.CloseConnection makes closing the reader
        /// also close the connection. The _previous* carry-over fields are not reset here.
        /// </summary>
        public void InitializeReimportActivityReader(string fileName)
        {
            try
            {
                if (File.Exists(fileName) == false)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", new object[] { "Parsing problem", string.Format("Unable to locate / access {0}", fileName) });
                    return;
                }

                if (fileName != null)
                {
                    OleDbConnection oledbConnection = null;
                    OleDbCommand oledbCommand = null;

                    string locDefaultfileName = "untitled";
                    string password = string.Empty;
                    StringBuilder sb1 = new StringBuilder(FileInfoFetcher.GenerateConnectionString(fileName, ref locDefaultfileName));
                    string conString = sb1.ToString();
                    oledbConnection = new OleDbConnection(conString);
                    oledbConnection.Open();

                    oledbCommand = new OleDbCommand("select * from [activitylog.txt]", oledbConnection);
                    _reimportReader = oledbCommand.ExecuteReader(CommandBehavior.CloseConnection);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", ex.Message);
            }
        }

        /// <summary>
        /// Consumes the forward-only reader to collect Source to ActionResult pairs for one
        /// SourceIndex. Rows must be sorted by SourceIndex and calls made with ascending indexes,
        /// because rows already read cannot be revisited. For example, with rows (1,a,2), (1,b,3),
        /// (2,c,1), a call for 1 returns {a:2, b:3} and holds back (2,c,1), and a call for 2 then
        /// starts from {c:1}. If the reader was never opened or is closed, the exception is logged
        /// and the pairs collected so far are returned.
        /// </summary>
        public Dictionary<string, int> GetReimportActivityDetails(int index)
        {
            Dictionary<string, int> activitySet = null;

            try
            {
                activitySet = new Dictionary<string, int>();

                // The held-back row is used only when the requested index matches it; a call for
                // any other index drops it.
                if (index == _previousIndex)
                {
                    activitySet.Add(_previousSourcePath, _previousActionResult);
                }

                while (_reimportReader.Read())
                {
                    Int32 sourceIndex = 0;
                    Int32 action = 0;
                    string sourcePath = string.Empty;

                    try
                    {
                        // This file uses the column names SourceIndex, Source and ActionResult,
                        // not the Index and Status names read by LoadReimportActivityTable.
                        Int32.TryParse(_reimportReader["SourceIndex"].ToString(), out sourceIndex);
                        sourcePath = _reimportReader["Source"].ToString();
                        Int32.TryParse(_reimportReader["ActionResult"].ToString(), out action);

                        // When a source appears more than once for the same index, the last row
                        // read wins.
                        if (sourceIndex == index)
                        {
                            if (activitySet.ContainsKey(sourcePath))
                            {
                                activitySet.Remove(sourcePath);
                            }
                            activitySet.Add(sourcePath, action);
                        }
                        else if (sourceIndex > index)
                        {
                            // The first row past the requested index ends this call and is kept
                            // for the next one; rows with a lower index are skipped without being
                            // stored.
                            _previousIndex = sourceIndex;
                            _previousSourcePath = sourcePath;
                            _previousActionResult = action;
                            break;
                        }
                    }
                    catch (Exception exp)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportActivityDetails", new object[] { "Parsing problem for line", exp.Message });
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportActivityDetails", new object[] { "Unable to read lines", ex.Message });
            }

            return activitySet;
        }

        /// <summary>
        /// Returns null if no table has been loaded or if Select throws, and an empty array if no
        /// row matches; SVersion defaults to "0".
        /// </summary>
        public DataRow[] GetReimportActivityRow(string Source, string index, string SVersion = "0")
        {
            DataRow[] rows = null;
            try
            {
                if (activityReimportTable != null)
                {
                    // Each value is passed through StringFormat.Quotes before it is placed in the
                    // filter; SourceIndex is an Int32 column, so the quoted index is converted by
                    // the DataTable expression rules when it is compared.
                    rows = activityReimportTable.Select(string.Format("[Source]={0} AND [SourceIndex]={1} AND [SVersion]={2}", StringFormat.Quotes(Source), StringFormat.Quotes(index), StringFormat.Quotes(SVersion)));
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportActivityDetails", new object[] { "Unable to read lines", ex.Message });
            }

            return rows;
        }

        /// <summary>
        /// Closes whichever reader was assigned last; for the reader from
        /// InitializeReimportActivityReader, this also closes its connection. The field keeps the
        /// closed reader, so a later GetReimportActivityDetails call throws inside and logs it.
        /// </summary>
        public void CloseReimportActivityReader()
        {
            try
            {
                if (_reimportReader != null)
                {
                    _reimportReader.Close();
                }
            }catch(Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "CloseReimportActivityReader", exp.Message);
            }
        }

        /// <summary>
        /// Builds a new, empty history schema. Each column maps to an XML attribute, so each row is
        /// written as a single element carrying all its values as attributes.
        /// </summary>
        private void PrepareTaskHistory()
        {
            _taskHistorySet = new DataSet("TaskHistory");
            _taskHistoryTable = new DataTable("TaskHistory");
            _taskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(String), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(String), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("SourceDomainUserName", typeof(String), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(String), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(Boolean), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(Boolean), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(String), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("ParentNode", typeof(String), "", MappingType.Attribute));

            // The key is TaskName plus StartTime, so adding a second row with the same pair throws
            // a ConstraintException.
            _taskHistoryTable.PrimaryKey = new DataColumn[] { _taskHistoryTable.Columns["TaskName"], _taskHistoryTable.Columns["StartTime"] };
            _taskHistorySet.Tables.Add(_taskHistoryTable);
            // With no HistoryPath the file is TaskHistory.xml directly in TaskHistoryFolderPath,
            // not in the per-task folder that GetTaskHistoryFile and SaveHistory use.
            _taskHistoryFilePath = string.IsNullOrEmpty(_historyPath) ? Path.Combine(TaskManagerBase.TaskHistoryFolderPath, "TaskHistory.xml") : Path.Combine(_historyPath, "TaskHistory.xml");
        }

        public void SaveHistory()
        {
            // Outside the try, so it throws if PrepareTaskHistory has not run; afterwards all rows
            // count as unchanged, so GetChanges finds nothing.
            _taskHistorySet.AcceptChanges();
            // Creates the per-task folder under TaskHistoryFolderPath; the file itself goes to
            // _taskHistoryFilePath as PrepareTaskHistory set it.
            if (Directory.Exists(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)) == false)
            {
                Directory.CreateDirectory(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName));
            }

            XmlTextWriter _taskHistoryTextWriter = null;
            
            try
            {
                // The writer creates or overwrites the file in UTF-16. Write errors are logged and
                // not rethrown, and the finally block flushes and closes the writer whenever it
                // was created.
                _taskHistoryTextWriter = new XmlTextWriter(_taskHistoryFilePath, Encoding.Unicode);
                this._taskHistorySet.WriteXml(_taskHistoryTextWriter);
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "SaveHistory", exp.Message);
            }
            finally
            {
                if (_taskHistoryTextWriter != null)
                {
                    _taskHistoryTextWriter.Flush();
                    _taskHistoryTextWriter.Close();
                    _taskHistoryTextWriter = null;
                }
            }
        }
    }
}
