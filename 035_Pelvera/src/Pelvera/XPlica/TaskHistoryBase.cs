/*
 * Keeps a per-task run history as an in-memory DataSet with one TaskHistory table. The data is
 * loaded from XML the first time either data property is read, and SaveHistory writes it back.
 * With no history file path, loading merges the TaskHistory.xml files found in each subfolder of
 * the task's folder under TaskManagerBase.TaskHistoryFolderPath; otherwise it reads the one given
 * file. UnlockTaskHistory works straight on those subfolder files: it sets the Unlock flag on
 * their rows and rewrites each file in place. Dispose releases the table and set and clears both
 * fields, so a later property read rebuilds and reloads them.
 */
using System;
using System.Data;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using Pelvera.Windows.Application.DataControls;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
namespace Pelvera.XPlica
{
    /// <summary>
    /// Base class for Task History
    /// </summary>
    [Serializable]
    [XmlType("TaskHistoryBase")]
    public class TaskHistoryBase : IDisposable
    {
        string _taskType;
        string _taskName;
        /// <summary>
        /// Null or empty selects the merge-from-subfolders load in PrepareTaskHistory; otherwise
        /// this is the single file read at load time and the file SaveHistory writes.
        /// </summary>
        string _taskHistoryFilePath;
        /// <summary>
        /// Both data fields stay null until the first property read and become null again after
        /// Dispose; the getters rebuild them whenever either one is null.
        /// </summary>
        DataSet _taskHistorySet;
        DataTable _taskHistoryTable;

        /// <summary>
        /// Type of the task for which history is created.
        /// </summary>
        [XmlAttribute]
        public string TaskType
        {
            get { return _taskType; }
            set { _taskType = value; }
        }
        /// <summary>
        /// The task name also names the task folder under TaskHistoryFolderPath that loading,
        /// saving and unlocking use; it is not written into any row by this class.
        /// </summary>
        [XmlAttribute]
        public string TaskName
        {
            get { return _taskName; }
            set { _taskName = value; }
        }
        /// <summary>
        /// Skipped by XML serialization of this object; reading it triggers the lazy load, so the
        /// first read can touch the disk.
        /// </summary>
        [XmlIgnore]
        /// <summary>
        /// The history dataset for the task. 
        /// </summary>
        public DataSet TaskHistorySet
        {
            get
            {
                // PrepareTaskHistory assigns both fields before it does any file work, so the
                // returned set always comes with its table even when loading fails.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }
                return _taskHistorySet;
            }
        }

        /// <summary>
        /// The history data table for the task.
        /// </summary>
        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                // Same lazy check as TaskHistorySet, so whichever property is read first builds
                // both.
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    PrepareTaskHistory();
                }
                return _taskHistoryTable;
            }
        }
        /// <summary>
        /// Prepares a history for the task with the given name.
        /// </summary>
        /// <param name="taskName">The name of the task</param>
        public TaskHistoryBase(string taskName, string taskType)
        {
            _taskName = taskName;
            _taskType = taskType;
            // A null path makes PrepareTaskHistory merge the per-run subfolder files rather than
            // read one file.
            _taskHistoryFilePath = null;
        }
        /// <summary>
        /// Prepares a history for the task with the given name and using the given path as its history file.
        /// </summary>
        /// <param name="taskName">The name of the task</param>
        /// <param name="taskHistoryFilePath">The history file path for this task</param>
        public TaskHistoryBase(string taskName, string taskType, string taskHistoryFilePath)
        {
            _taskName = taskName;
            _taskType = taskType;
            _taskHistoryFilePath = taskHistoryFilePath;
        }
        /// <summary>
        /// Gets the Task history file for the given task name.
        /// </summary>
        /// <param name="taskName">The task name for which history file needs to be obtained</param>
        /// <returns>TaskHistory.xml file name</returns>
        public static string GetTaskHistoryFile(string taskName)
        {
            // The history file sits in a folder named after the task.
            return (Path.Combine(TaskManagerBase.TaskHistoryFolderPath, taskName)) + "\\TaskHistory.XML";
        }
        /// <summary>
        /// Prepares the history for the Task 
        /// </summary>
        private void PrepareTaskHistory()
        {
            // Build the task history schema
            _taskHistorySet = new DataSet("TaskHistory");
            // The live table gets a primary key, unlike the scratch tables below, so rows with a
            // matching key update an existing row instead of adding a second one.
            _taskHistoryTable = new DataTable("TaskHistory");
            // MappingType.Attribute stores each column as an attribute on the row element, so a
            // history file holds one element per run with its fields as attributes.
            _taskHistoryTable.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("SourceDomainUserName", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn("ParentNode", typeof(string), "", MappingType.Attribute));
            // Composite key: for example, two rows for task A with the same StartTime count as one
            // run, and loading the second one overwrites the first.
            _taskHistoryTable.PrimaryKey = new DataColumn[] { _taskHistoryTable.Columns["TaskName"], _taskHistoryTable.Columns["StartTime"] };
            _taskHistorySet.Tables.Add(_taskHistoryTable);
            // An empty path means aggregate mode: every run subfolder of the task folder
            // contributes its TaskHistory.xml.
            if (string.IsNullOrEmpty(_taskHistoryFilePath))
            {
                try
                {
                    // This keyless copy of the schema takes the raw file rows; the key is only
                    // applied when those rows are loaded into the live table.
                    DataSet taskHistorySetWithSchema = new DataSet("TaskHistory");
                    DataTable taskHistoryTableWithSchema = new DataTable("TaskHistory");
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("SourceDomainUserName", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
                    taskHistoryTableWithSchema.Columns.Add(new DataColumn("ParentNode", typeof(string), "", MappingType.Attribute));

                    taskHistorySetWithSchema.Tables.Add(taskHistoryTableWithSchema);
                    // A missing task folder leaves the history empty rather than failing.
                    if (Directory.Exists(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)))
                    {
                        foreach (string historyFolder in Directory.GetDirectories(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)))
                        {
                            string historyFile = Path.Combine(historyFolder, "TaskHistory.xml");
                            // The per-file try logs a bad file together with its path, and the
                            // loop goes on to the next folder.
                            try
                            {
                                if (File.Exists(historyFile))
                                {
                                    if (File.Exists(historyFile))
                                    {
                                        // ReadXml adds to whatever rows the scratch table already
                                        // holds; the keyed Load below folds any repeated TaskName
                                        // and StartTime pairs into one row.
                                        taskHistoryTableWithSchema.ReadXml(historyFile);
                                    }

                                    if (taskHistoryTableWithSchema != null)
                                    {
                                        using (DataTableReader rdr = taskHistoryTableWithSchema.CreateDataReader())
                                        {
                                            if (rdr != null)
                                            {
                                                // OverwriteChanges sets both the current and the
                                                // original values of a matching row to the incoming
                                                // values; rows with no match are added.
                                                _taskHistoryTable.Load(rdr, LoadOption.OverwriteChanges);
                                            }
                                            // Puts the loaded rows in the Unchanged state, so
                                            // later edits show up as the only pending changes.
                                            _taskHistoryTable.AcceptChanges();
                                        }
                                        taskHistoryTableWithSchema.Dispose();
                                    }
                                }
                            }
                            catch (Exception exp)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", exp.Message, historyFile);
                            }
                        }
                    }
                }
                catch (Exception pDBLog)
                {
                    // Catches failures outside the per-file loop, such as listing the folder; rows
                    // loaded before the failure stay in the table.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", pDBLog.Message);
                }
            }
            else
            {

                try
                {
                    // Load the task history from the custom history file
                    if (File.Exists(_taskHistoryFilePath))
                    {
                        // Reads straight into the keyed live table; a missing file just gives an
                        // empty history.
                        _taskHistoryTable.ReadXml(_taskHistoryFilePath);
                    }
                }
                catch (Exception exp)
                {
                    // The error is logged and the table is left with whatever rows were read.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "PrepareTaskHistory", "Load existing file", exp.Message);
                }
            }

        }
        /// <summary>
        /// Saves the task history. 
        /// </summary>
        public void SaveHistory()
        {
            // Uses the field directly rather than the getter, so the history must already have
            // been loaded through a property. AcceptChanges drops deleted rows and marks the rest
            // Unchanged before the write.
            _taskHistorySet.AcceptChanges();
            // Creates the task folder; this sits outside the try, so a failure here reaches the
            // caller.
            if (!Directory.Exists(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)))
            {
                Directory.CreateDirectory(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName));
            }
            XmlTextWriter taskHistoryWriter = null;
            try
            {
                // Writes to the path given at construction; Encoding.Unicode produces UTF-16, and
                // an existing file is replaced.
                taskHistoryWriter = new XmlTextWriter(_taskHistoryFilePath, System.Text.Encoding.Unicode);
                _taskHistorySet.WriteXml(taskHistoryWriter);
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "SaveHistory", exp.Message);
            }
            finally
            {
                // Flush and Close run whether or not WriteXml succeeded, which releases the file
                // handle.
                if (taskHistoryWriter != null)
                {
                    taskHistoryWriter.Flush();
                    taskHistoryWriter.Close();
                    taskHistoryWriter = null;
                }
            }
        }
        /// <summary>
        /// Unlocks the task history table.
        /// </summary>
        public void UnlockTaskHistory()
        {
            try
            {
                // Build the task history schema
                DataSet taskHistorySetWithSchema = new DataSet("TaskHistory");
                // A keyless scratch table; each run file is read, edited and written back on its
                // own.
                DataTable taskHistoryTableWithSchema = new DataTable("TaskHistory");
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("TaskName", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("StartTime", typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("EndTime", typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("Remarks", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("SourceDomainUserName", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("DestinationDomainUserName", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("Unlock", typeof(bool), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("ActivityLogPath", typeof(string), "", MappingType.Attribute));
                taskHistoryTableWithSchema.Columns.Add(new DataColumn("ParentNode", typeof(string), "", MappingType.Attribute));

                taskHistorySetWithSchema.Tables.Add(taskHistoryTableWithSchema);
                // Without a task folder there is nothing to unlock and the method returns quietly.
                if (Directory.Exists(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)))
                {
                    foreach (string historyFolder in Directory.GetDirectories(Path.Combine(TaskManagerBase.TaskHistoryFolderPath, _taskName)))
                    {
                        string historyFile = Path.Combine(historyFolder, "TaskHistory.xml");
                        if (File.Exists(historyFile))
                        {
                            // Load the task history from the run's history file
                            if (File.Exists(historyFile))
                            {
                                // The scratch table holds only this file's rows, because it is
                                // cleared after each write below.
                                taskHistoryTableWithSchema.ReadXml(historyFile);
                            }

                            if (taskHistoryTableWithSchema != null)
                            {
                                foreach (DataRow row in taskHistoryTableWithSchema.Rows)
                                {
                                    // Sets the flag on every row of the file; the per-row
                                    // AcceptChanges leaves each row Unchanged, so the write holds
                                    // plain current values.
                                    row["Unlock"] = true;
                                    row.AcceptChanges();
                                }
                                taskHistoryTableWithSchema.AcceptChanges();

                                taskHistorySetWithSchema.AcceptChanges();

                                // Rewrites the same file it was read from, as UTF-16, replacing
                                // the old content with the updated rows.
                                using (System.Xml.XmlTextWriter writer = new System.Xml.XmlTextWriter(historyFile, System.Text.Encoding.Unicode))
                                {
                                    taskHistorySetWithSchema.WriteXml(writer);
                                    writer.Flush();
                                    writer.Close();
                                }
                                // Empties the scratch table so the next folder's file is not
                                // written with this file's rows.
                                taskHistoryTableWithSchema.Clear();
                            }
                        }
                    }
                }
            }
            catch (Exception pDBLog)
            {
                // One try covers the whole loop, so an error in one file stops the remaining
                // folders and is logged once.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "UnlockTaskHistory", pDBLog.Message);
            }
        }
        /// <summary>
        /// Dispose the current history object.
        /// </summary>
        public void Dispose()
        {
            try
            {
                // Dispose all the history objects
                if (_taskHistoryTable != null)
                {
                    // The table is released before the set that contains it; clearing both fields
                    // lets a later property read rebuild them.
                    _taskHistoryTable.Dispose();
                    _taskHistoryTable = null;
                }
                if (_taskHistorySet != null)
                {
                    _taskHistorySet.Dispose();
                    _taskHistorySet = null;
                }
            }
            catch (Exception ex)
            {
                // A failure while releasing is logged and not rethrown, so Dispose itself does not
                // throw.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskHistoryBase", "Dispose", ex.Message);
            }
        }
    }
}
