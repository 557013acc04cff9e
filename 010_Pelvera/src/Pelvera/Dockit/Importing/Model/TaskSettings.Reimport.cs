using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// What the runner (TaskRunner.LibraryProcess, InventoryProcess, ConstructorsAndPhases, HelpersAndEvaluate) reads of a re-import: the entries of the task's re-import item list
    /// (ReimportCollection, counted by GetReimportRowCount) and, entry by entry, the source paths and results that the
    /// earlier run's activity log holds for it. The bodies are those of the other versions' copies of these methods:
    /// GetReimportRowCount is App/Models/ImportJob.LoadRowCacheFromFile and Export/Data/ImportJob.CountRecords (010,
    /// same method under scrambled names), the activity reader is Pelvera.XPlica.TaskBase's
    /// InitializeReimportActivityReader, GetReimportActivityDetails and CloseReimportActivityReader (035). The copies
    /// read the activity log through the Jet text driver; here it is read with the task's page reader
    /// (TaskSettings.Reader), which reads the same delimited file.
    /// </summary>
    public partial class TaskSettings
    {
        private readonly Dictionary<int, string[]> _reimportCollection = new Dictionary<int, string[]>();
        private DataTable _reimportActivity;
        private int _reimportActivityRow;
        private int _previousIndex = 0;
        private string _previousSourcePath = string.Empty;
        private int _previousActionResult = 0;

        /// <summary>
        /// The entries of the re-import item list, keyed by their entry index (field 1), each with its fields 0, 9, 10
        /// and 11 (whether it is selected, and its folder count, file count and size).
        /// </summary>
        public Dictionary<int, string[]> ReimportCollection
        {
            get { return _reimportCollection; }
        }

        /// <summary>
        /// Reads the re-import item list (TaskSettingsReimportCSVFile) into ReimportCollection and returns the number of
        /// its lines. A line with fewer than 12 fields, a non-numeric index or an index already read is logged and not
        /// counted.
        /// </summary>
        public long GetReimportRowCount()
        {
            long rowCount = 0L;
            try
            {
                foreach (string line in GetFileLines(TaskSettingsReimportCSVFile))
                {
                    try
                    {
                        string[] values = GetEntityValues(line);
                        if (values != null)
                        {
                            string[] entry = new string[4];
                            entry[0] = values[0];
                            entry[1] = values[9];
                            entry[2] = values[10];
                            entry[3] = values[11];
                            _reimportCollection.Add(Convert.ToInt32(values[1]), entry);
                        }
                        rowCount++;
                    }
                    catch
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportRowCount", new object[] { "Parsing problem for line", line });
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "GetReimportRowCount", ex.Message);
            }
            return rowCount;
        }

        /// <summary>
        /// Opens the earlier run's activity log (its columns SourceIndex, Source and ActionResult) for
        /// GetReimportActivityDetails. A missing file is logged and leaves no reader. The task type is not used.
        /// </summary>
        public void InitializeReimportActivityReader(string fileName, string taskType)
        {
            try
            {
                if (System.IO.File.Exists(fileName) == false)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", new object[] { "Parsing problem", string.Format("Unable to locate / access {0}", fileName) });
                    return;
                }

                _reimportActivity = ReadPage(fileName, 1, GetFileLinesCount(fileName));
                _reimportActivityRow = 0;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "InitializeReimportActivityReader", ex.Message);
            }
        }

        /// <summary>
        /// The source paths of the activity log's rows for the entry index, each with its action result. Call
        /// InitializeReimportActivityReader first; indexes must be asked for in ascending order, because rows already
        /// passed are not read again (the first row of a higher index is kept for the next call).
        /// </summary>
        public Dictionary<string, int> GetReimportActivityDetails(int index)
        {
            Dictionary<string, int> activitySet = null;

            try
            {
                activitySet = new Dictionary<string, int>();

                if (index == _previousIndex)
                {
                    activitySet.Add(_previousSourcePath, _previousActionResult);
                }

                while (_reimportActivityRow < _reimportActivity.Rows.Count)
                {
                    DataRow row = _reimportActivity.Rows[_reimportActivityRow++];
                    int sourceIndex = 0;
                    int action = 0;
                    string sourcePath = string.Empty;

                    try
                    {
                        int.TryParse(row["SourceIndex"].ToString(), out sourceIndex);
                        sourcePath = row["Source"].ToString();
                        int.TryParse(row["ActionResult"].ToString(), out action);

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

        public void CloseReimportActivityReader()
        {
            _reimportActivity = null;
        }
    }
}
