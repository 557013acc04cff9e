/*
 * Builds, reads and writes a task's run history as a DataSet with one table of attribute columns,
 * keyed on task name plus start time. When no file path is given, the table is filled by merging
 * every TaskHistory.xml found in the direct subfolders of the task's folder; when a path is given,
 * only that file is read. TaskHistorySet and TaskHistoryTable build and load the table on first
 * access, and SaveHistory writes the set to the given path. UnlockTaskHistory rewrites each
 * subfolder file with its Unlock flag set. Dispose drops the set and table, so the next property
 * access rebuilds them from disk.
 */
#region Import Directives

using System;
using System.Configuration.Install;
using System.IO;
using System.Xml.Serialization;
using System.Xml;

using System.Data;

using DocumentTools;
using Pelvera.Windows.Application.Logging;

#endregion

namespace Pelvera.DocKIT
{
    /// <summary>
    /// Pelvera DocKIT Task History Object Base Class
    /// </summary>
    [Serializable, XmlType("TaskHistoryBase")]
    public class TaskHistoryBase : IDisposable
    {
        #region Private Members

        private string _taskType;
        private string _taskName;
        /// <summary>
        /// Null when the two-argument constructor is used. PrepareTaskHistory checks it to choose
        /// between merging subfolder files and reading one file, and SaveHistory writes to it.
        /// </summary>
        private string _taskHistoryFilePath;

        /// <summary>
        /// Created together by PrepareTaskHistory; both are null before the first property access
        /// and again after Dispose.
        /// </summary>
        private DataSet _taskHistorySet;
        private DataTable _taskHistoryTable;

        #endregion

        #region Public Properties Declaration

        /// <summary>
        /// Task Type for the current instance of Task History
        /// </summary>
        [XmlAttributeAttribute()]
        public string TaskType
        {
            get { return _taskType; }
            set { _taskType = value; }
        }

        /// <summary>
        /// Task Name for the current instance of Task History
        /// </summary>
        [XmlAttributeAttribute()]
        public string TaskName
        {
            get { return _taskName; }
            set { _taskName = value; }
        }

        /// <summary>
        /// Task History Dataset Representing Each Task History Object
        /// </summary>
        [XmlIgnoreAttribute()]
        public DataSet TaskHistorySet
        {
            get
            {
                // If either reference is null, the whole structure is rebuilt, which also rereads
                // the history files from disk and drops unsaved rows.
                if ((_taskHistorySet == null) || (_taskHistoryTable == null))
                {
                    PrepareTaskHistory();
                }

                return _taskHistorySet;
            }
        }

        /// <summary>
        /// Task History Table of Task History Dataset Representing Each Task History Object
        /// </summary>
        [XmlIgnoreAttribute()]
        public DataTable TaskHistoryTable
        {
            get
            {
                if ((_taskHistorySet == null) || (_taskHistoryTable == null))
                {
                    PrepareTaskHistory();
                }

                return _taskHistoryTable;
            }
        }
        #endregion

        #region Constructor(s) and Destructor

        /// <summary>
        /// Create A Task History Object That Can Useful For Tracking Task Details
        /// </summary>
        /// <param name="taskName">Task Name</param>
        /// <param name="taskType">Task Type</param>
        public TaskHistoryBase(string taskName, string taskType)
        {
            this._taskName = taskName;
            this._taskType = taskType;
            // With no file path, the history is later collected from the subfolders of the task
            // folder.
            this._taskHistoryFilePath = null;
        }

        /// <summary>
        /// Create A Task History Object That Can Useful For Tracking Task Details
        /// </summary>
        /// <param name="taskName">Task Name</param>
        /// <param name="taskType">Task Type</param>
        /// <param name="taskHistoryFilePath">Existing Task History'S XML File Path</param>
        public TaskHistoryBase(string taskName, string taskType, string taskHistoryFilePath)
        {
            this._taskName = taskName;
            this._taskType = taskType;
            // With a path, that single file is the one read on first access and written by
            // SaveHistory.
            this._taskHistoryFilePath = taskHistoryFilePath;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Method Is Used To Get Path of a TaskHistory XML File for a Specified Task Name
        /// </summary>
        /// <param name="taskName">Task Name For Which Path is Required</param>
        /// <returns>System.String</returns>
        public static string GetTaskHistoryFilePath(string taskName)
        {
            // The history file sits in a folder named after the task.
            return Path.Combine(AppStorage.MyTaskFolderPath, taskName) + "\\TaskHistory.XML";
        }

        /// <summary>
        /// Method is Used to Prepare TaskHistory Dataset and DataTable
        /// </summary>
        void PrepareTaskHistory()
        {
            //Create the new structure of the data set 
            this._taskHistorySet = new DataSet("TaskHistory");

            this._taskHistoryTable = new DataTable("TaskHistory");
            this._taskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
            this._taskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
            // Because the key is TaskName plus StartTime, two runs of the same task with the same
            // start time cannot exist as separate rows, and merging collapses them into one.
            this._taskHistoryTable.PrimaryKey = new DataColumn[] { this._taskHistoryTable.Columns["TaskName"], this._taskHistoryTable.Columns["StartTime"] };

            this._taskHistorySet.Tables.Add(this._taskHistoryTable);

            // An empty path takes the merge branch; any other path takes the single-file branch
            // below.
            if (String.IsNullOrEmpty(this._taskHistoryFilePath))
            {
                try
                {
                    // This staging set and table repeat the main table's columns but have no key;
                    // each subfolder file is read into them before being merged.
                    DataSet monthlyTaskHistorySet = new DataSet("TaskHistory");

                    DataTable monthlyTaskHistoryTable = new DataTable("TaskHistory");
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
                    monthlyTaskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
                    monthlyTaskHistorySet.Tables.Add(monthlyTaskHistoryTable);

                    string pathOfTaskFolder = Path.Combine(AppStorage.MyTaskFolderPath, this._taskName);

                    if (Directory.Exists(pathOfTaskFolder))
                    {
                        string taskHisFilePath;

                        // Only direct subfolders of the task folder are checked, and each
                        // contributes at most its own TaskHistory.xml.
                        foreach (string subDir in Directory.GetDirectories(pathOfTaskFolder))
                        {
                            taskHisFilePath = Path.Combine(subDir, @"TaskHistory.xml");

                            try
                            {
                                if (File.Exists(taskHisFilePath))
                                {
                                    if (File.Exists(taskHisFilePath))
                                    {
                                        monthlyTaskHistoryTable.ReadXml(taskHisFilePath);
                                    }

                                    if (monthlyTaskHistoryTable != null)
                                    {
                                        using (DataTableReader dtr = monthlyTaskHistoryTable.CreateDataReader())
                                        {
                                            if (dtr != null)
                                            {
                                                // Loading with OverwriteChanges merges by primary
                                                // key: a row whose TaskName and StartTime are
                                                // already present replaces the earlier values, and
                                                // other rows are appended. For example, two files
                                                // each holding a run starting at the same time leave
                                                // one row, holding the values from the file
                                                // enumerated later.
                                                this._taskHistoryTable.Load(dtr, LoadOption.OverwriteChanges);
                                            }
                                            // Accepting changes marks the merged rows as original
                                            // data, so they are not seen as pending edits.
                                            this._taskHistoryTable.AcceptChanges();
                                        }
                                        monthlyTaskHistoryTable.Dispose();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure on one subfolder file is logged with its path, and the
                                // loop continues with the next subfolder.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", new object[] { ex.Message, taskHisFilePath });
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", ex.Message);
                }
            }
            else
            {
                try
                {
                    // A missing file leaves the table empty without logging anything.
                    if (File.Exists(this._taskHistoryFilePath))
                    {
                        this._taskHistoryTable.ReadXml(this._taskHistoryFilePath);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", new object[] { "Load existing file", ex.Message });
                }
            }
        }

        /// <summary>
        /// Saves The Current Task History Object To Its XML File
        /// </summary>
        public void SaveHistory()
        {
            // Accepting changes before writing means the XML holds current row values without
            // change-tracking state.
            this._taskHistorySet.AcceptChanges();

            // Creates the task folder if needed; the file itself is written to the path given to
            // the constructor.
            if (!Directory.Exists(Path.Combine(AppStorage.MyTaskFolderPath, this._taskName)))
            {
                Directory.CreateDirectory(Path.Combine(AppStorage.MyTaskFolderPath, this._taskName));
            }

            XmlTextWriter xtw = null;

            try
            {
                // The file is written as UTF-16 and its whole content is replaced by the current
                // set.
                xtw = new XmlTextWriter(this._taskHistoryFilePath, System.Text.Encoding.Unicode);
                this._taskHistorySet.WriteXml(xtw);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "SaveHistory", ex.Message);
            }
            finally
            {
                if (xtw != null)
                {
                    xtw.Flush();
                    xtw.Close(); xtw = null;
                }
            }
        }

        /// <summary>
        /// Method is Used to Unlock All the Monthly TaskHistory Files
        /// </summary>
        public void UnlockTaskHistory()
        {
            try
            {
                // The staging table uses the same columns as PrepareTaskHistory, so the rewritten
                // files keep every attribute they were read with.
                DataSet monthlyTaskHistorySet = new DataSet("TaskHistory");

                DataTable monthlyTaskHistoryTable = new DataTable("TaskHistory");
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
                monthlyTaskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
                monthlyTaskHistorySet.Tables.Add(monthlyTaskHistoryTable);

                string pathOfTaskFolder = Path.Combine(AppStorage.MyTaskFolderPath, this._taskName);

                if (Directory.Exists(pathOfTaskFolder))
                {
                    string taskHisFilePath;

                    foreach (string subDir in Directory.GetDirectories(pathOfTaskFolder))
                    {
                        taskHisFilePath = Path.Combine(subDir, @"TaskHistory.xml");

                        if (File.Exists(taskHisFilePath))
                        {
                            if (File.Exists(taskHisFilePath))
                            {
                                monthlyTaskHistoryTable.ReadXml(taskHisFilePath);
                            }

                            if (monthlyTaskHistoryTable != null)
                            {
                                // Every row in the file gets Unlock set to true, and the file is
                                // then written back in place.
                                foreach (DataRow htRow in monthlyTaskHistoryTable.Rows)
                                {
                                    htRow["Unlock"] = true;
                                    htRow.AcceptChanges();
                                }
                                monthlyTaskHistoryTable.AcceptChanges();
                                monthlyTaskHistorySet.AcceptChanges();

                                using (XmlTextWriter xtw = new XmlTextWriter(taskHisFilePath, System.Text.Encoding.Unicode))
                                {
                                    monthlyTaskHistorySet.WriteXml(xtw);
                                    xtw.Flush();
                                    xtw.Close();
                                }
                                // Clearing the staging table before the next subfolder keeps one
                                // file's rows from being written into another file.
                                monthlyTaskHistoryTable.Clear();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // One try block covers the whole loop, so a failure leaves the remaining
                // subfolders unchanged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "UnlockTaskHistory", ex.Message);
            }
        }
        #endregion

        #region IDisposable Implement

        /// <summary>
        /// Dispose the TaskHistoryObject.
        /// </summary>
        public void Dispose()
        {
            try
            {
                // Setting both fields to null after disposing lets TaskHistorySet and
                // TaskHistoryTable rebuild them on the next access.
                if (this._taskHistoryTable != null)
                {
                    this._taskHistoryTable.Dispose();
                    this._taskHistoryTable = null;
                }
                if (this._taskHistorySet != null)
                {
                    this._taskHistorySet.Dispose();
                    this._taskHistorySet = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "Dispose", ex.Message);
            }
        }
        #endregion
    }
}
