/*
 * Keeps a task's run history as an ADO.NET table of nine attribute-mapped columns and moves it to
 * and from XML files. The table is built lazily, on first access to either data property. A null
 * or empty file path merges the history file found in each subfolder of the task's folder under
 * AppDirectories.lt. A given path reads just that one file. SaveHistory writes the in-memory set
 * back to the given path. MarkAllProcessed rewrites each subfolder file on disk without touching
 * the in-memory table, and Dispose releases the set and table so a later access rebuilds them.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;
using System.Text;
using System.Xml.Serialization;
using App.Core;

namespace Pelvera.SPListX
{
    /// <summary>
    /// XML serialization writes TaskType and TaskName as attributes, and the history data is kept
    /// out by XmlIgnore on both data properties.
    /// </summary>
    [Serializable]
    [XmlType("TaskHistoryBase")]
    public class TaskHistoryBase : IDisposable
    {
        private string _taskType;
        private string _taskName;

        /// <summary>
        /// A null or empty value selects merge-from-subfolders loading in
        /// InitializeTaskHistoryTable, and SaveHistory writes to this path.
        /// </summary>
        private string _taskHistoryFilePath;
        /// <summary>
        /// Created together with _taskHistoryTable, which is its only table. Both are set to null
        /// together in Dispose.
        /// </summary>
        private DataSet _taskHistorySet;
        private DataTable _taskHistoryTable;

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

        /// <summary>
        /// If either field is null, both are rebuilt and reloaded from disk. After Dispose, the
        /// next access from either property reads the files again.
        /// </summary>
        [XmlIgnore]
        public DataSet TaskHistorySet
        {
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    InitializeTaskHistoryTable();
                }

                return _taskHistorySet;
            }
        }

        /// <summary>
        /// Shares the same lazy rebuild as TaskHistorySet, so both properties return the same set
        /// and table pair.
        /// </summary>
        [XmlIgnore]
        public DataTable TaskHistoryTable
        {
            get
            {
                if (_taskHistorySet == null || _taskHistoryTable == null)
                {
                    InitializeTaskHistoryTable();
                }

                return _taskHistoryTable;
            }
        }

        /// <summary>
        /// With no file path, the first data access gathers history from every subfolder of the
        /// task folder.
        /// </summary>
        public TaskHistoryBase(string taskName, string taskType)
        {
            _taskName = taskName;

            _taskType = taskType;

            _taskHistoryFilePath = null;
        }

        /// <summary>
        /// With a path, the first data access reads only that file.
        /// </summary>
        public TaskHistoryBase(string taskName, string taskType, string taskHistoryFilePath)
        {
            _taskName = taskName;

            _taskType = taskType;

            _taskHistoryFilePath = taskHistoryFilePath;
        }

        /// <summary>
        /// The suffix from StringTable.σ() is concatenated onto the combined path rather than added
        /// as a further path segment. For example, a directory "H" and task "T" give "H\T" followed
        /// directly by the suffix.
        /// </summary>
        public static string GetHistoryPath(string taskName)
        {
            return Path.Combine(AppDirectories.lt, taskName) + StringTable.σ();
        }

        /// <summary>
        /// Builds the schema and primary key first, then fills the table from disk. Read errors are
        /// logged rather than thrown, so a failed load leaves an empty or partly filled table.
        /// </summary>
        private void InitializeTaskHistoryTable()
        {
            _taskHistorySet = new DataSet(StringTable.Ύ());

            _taskHistoryTable = new DataTable(StringTable.Ύ());

            // Each column is mapped as an attribute, so every row is written as a single element
            // carrying its values as attributes.
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.Ϊ(), typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.Ϋ(), typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.ά(), typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.έ(), typeof(DateTime), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.ή(), typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.ί(), typeof(string), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.ΰ(), typeof(Boolean), "", MappingType.Attribute));

            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.α(), typeof(Boolean), "", MappingType.Attribute));
            _taskHistoryTable.Columns.Add(new DataColumn(StringTable.β(), typeof(string), "", MappingType.Attribute));

            // The composite key of the first column (string) and the third column (DateTime)
            // identifies a row. Load relies on it to match incoming rows against existing ones.
            _taskHistoryTable.PrimaryKey = new DataColumn[] { _taskHistoryTable.Columns[StringTable.Ϊ()], _taskHistoryTable.Columns[StringTable.ά()] };

            _taskHistorySet.Tables.Add(_taskHistoryTable);

            if (string.IsNullOrEmpty(_taskHistoryFilePath))
            {
                try
                {
                    // The temp table has the same columns but no primary key, so a file is read
                    // into it as-is. Matching on the key happens only when its rows are loaded
                    // into the keyed main table.
                    DataSet taskHistorySetTemp = new DataSet(StringTable.Ύ()); ;

                    DataTable taskHistoryTableTemp = new DataTable(StringTable.Ύ());

                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.Ϊ(), typeof(string), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.Ϋ(), typeof(string), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ά(), typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.έ(), typeof(DateTime), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ή(), typeof(string), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ί(), typeof(string), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ΰ(), typeof(Boolean), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.α(), typeof(Boolean), "", MappingType.Attribute));
                    taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.β(), typeof(string), "", MappingType.Attribute));

                    taskHistorySetTemp.Tables.Add(taskHistoryTableTemp);


                    // Only immediate subfolders of this folder are searched. Each may hold one
                    // history file named by StringTable.ο().
                    string taskHistoryLocation = Path.Combine(AppDirectories.lt, _taskName);

                    if (Directory.Exists(taskHistoryLocation))
                    {
                        foreach (string subFolder in Directory.GetDirectories(taskHistoryLocation))
                        {
                            string taskHistoryFilePath = Path.Combine(subFolder, StringTable.ο());

                            // A failure on one file is logged with that file's path, and the loop
                            // moves on to the next subfolder.
                            try
                            {
                                if (File.Exists(taskHistoryFilePath))
                                {
                                    if (File.Exists(taskHistoryFilePath))
                                    {
                                        // Nothing in this loop calls Clear on the temp table, so
                                        // rows from earlier files are loaded again with each later
                                        // file. The primary key makes those repeats overwrite the
                                        // matching rows instead of adding copies.
                                        taskHistoryTableTemp.ReadXml(taskHistoryFilePath);
                                    }

                                    if (taskHistoryTableTemp != null)
                                    {
                                        using (DataTableReader _taskHistorySetTempReader = taskHistoryTableTemp.CreateDataReader())
                                        {
                                            if (_taskHistorySetTempReader != null)
                                            {
                                                // OverwriteChanges replaces the values of a row
                                                // whose key already exists and adds rows with new
                                                // keys. Two files that each hold a row keyed ("A",
                                                // the same DateTime) end up as one row holding the
                                                // later file's values.
                                                _taskHistoryTable.Load(_taskHistorySetTempReader, LoadOption.OverwriteChanges);
                                            }

                                            // Marks the merged rows Unchanged, so the table starts
                                            // with no pending changes.
                                            _taskHistoryTable.AcceptChanges();
                                        }
                                        taskHistoryTableTemp.Dispose();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.δ(), new Object[] { ex.Message, taskHistoryFilePath });
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches failures outside the per-file handler, such as enumerating the
                    // subfolders. Rows merged before the failure stay in the table.
                    LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.δ(), ex.Message);
                }
            }
            else
            {
                try
                {
                    // A missing file is not an error here; the table simply stays empty with its
                    // schema in place.
                    if (File.Exists(_taskHistoryFilePath))
                    {
                        _taskHistoryTable.ReadXml(_taskHistoryFilePath);
                    }
                }
                catch (Exception ex)
                {
                    LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.δ(), new Object[] { StringTable.ς(), ex.Message });
                }
            }
        }


        /// <summary>
        /// Commits pending changes, then writes the whole set to _taskHistoryFilePath. It reads the
        /// field directly, so the set must already have been created through one of the data
        /// properties.
        /// </summary>
        public void SaveHistory()
        {
            _taskHistorySet.AcceptChanges();

            // Creates the task folder under AppDirectories.lt if it is missing. The file itself
            // goes wherever _taskHistoryFilePath points.
            if (!Directory.Exists(Path.Combine(AppDirectories.lt, _taskName)))
                Directory.CreateDirectory(Path.Combine(AppDirectories.lt, _taskName));

            XmlTextWriter writer = null;

            try
            {
                // Writes the XML as UTF-16 (Encoding.Unicode), creating or overwriting the file.
                // Errors are logged and not rethrown to the caller.
                writer = new XmlTextWriter(_taskHistoryFilePath, System.Text.Encoding.Unicode);

                _taskHistorySet.WriteXml(writer);
            }
            catch (Exception ex)
            {
                LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.ρ(), ex.Message);
            }
            finally
            {
                // Runs whether or not WriteXml succeeded, so the file handle is released whenever
                // the writer was created.
                if (writer != null)
                {
                    writer.Flush();
                    writer.Close();

                    writer = null;
                }
            }
        }


        /// <summary>
        /// Walks the same subfolder files as the merge load and sets the StringTable.ΰ() column to
        /// true on every row. Each file is then written back in place; the in-memory table of this
        /// object is not changed.
        /// </summary>
        public void MarkAllProcessed()
        {
            try
            {
                DataSet taskHistorySetTemp = new DataSet(StringTable.Ύ()); ;

                DataTable taskHistoryTableTemp = new DataTable(StringTable.Ύ());

                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.Ϊ(), typeof(string), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.Ϋ(), typeof(string), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ά(), typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.έ(), typeof(DateTime), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ή(), typeof(string), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ί(), typeof(string), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.ΰ(), typeof(Boolean), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.α(), typeof(Boolean), "", MappingType.Attribute));
                taskHistoryTableTemp.Columns.Add(new DataColumn(StringTable.β(), typeof(string), "", MappingType.Attribute));

                taskHistorySetTemp.Tables.Add(taskHistoryTableTemp);


                string taskHistoryLocation = Path.Combine(AppDirectories.lt, _taskName);

                if (Directory.Exists(taskHistoryLocation))
                {
                    foreach (string subFolder in Directory.GetDirectories(taskHistoryLocation))
                    {
                        string taskHistoryFilePath = Path.Combine(subFolder, StringTable.ο());

                        if (File.Exists(taskHistoryFilePath))
                        {
                            if (File.Exists(taskHistoryFilePath))
                            {
                                taskHistoryTableTemp.ReadXml(taskHistoryFilePath);
                            }

                            if (taskHistoryTableTemp != null)
                            {
                                foreach (DataRow taskHistoryRow in taskHistoryTableTemp.Rows)
                                {
                                    // Each row is committed right after the change, so the write
                                    // below carries the new value with no pending edits.
                                    taskHistoryRow[StringTable.ΰ()] = true;

                                    taskHistoryRow.AcceptChanges();
                                }

                                taskHistoryTableTemp.AcceptChanges();

                                taskHistorySetTemp.AcceptChanges();

                                // Overwrites the file it was just read from, using the same UTF-16
                                // encoding as SaveHistory.
                                XmlTextWriter writer = new XmlTextWriter(taskHistoryFilePath, System.Text.Encoding.Unicode);

                                try
                                {
                                    taskHistorySetTemp.WriteXml(writer);

                                    writer.Flush();
                                    writer.Close();
                                }
                                finally
                                {
                                    if (writer != null)
                                    {
                                        writer.Dispose();
                                    }
                                }

                                // Empties the temp table so the next subfolder's file is read into
                                // an empty table. Without this, rows from earlier files would be
                                // written into later ones.
                                taskHistoryTableTemp.Clear();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // One catch surrounds the whole loop, so the first failure stops processing of the
                // remaining folders. Files already rewritten keep their changes.
                LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.π(), ex.Message);
            }
        }

        /// <summary>
        /// Releases the table and then the set, and nulls both so the data properties can rebuild
        /// them. Exceptions are logged rather than rethrown.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (_taskHistoryTable != null)
                {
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
                LoggerProvider.GetErrorLogWriter().WriteToLog(StringTable.ν(), StringTable.ξ(), ex.Message);
            }
        }
    }
}
