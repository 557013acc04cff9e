/*
 * Builds an in-memory table of items to import again for one task, and saves that table as a
 * delimited text file. Read picks the source from the task type. Docking and document-copy tasks
 * load rows from the task's error log through OLE DB. Any other task type streams an XML item
 * index and turns each element with non-zero change counters into a row. Add, Update and Remove
 * let callers change the table. Save writes a header row and then one line per row to
 * ReimportItemPath. All of these methods share the DataTable built in the constructor, so it must
 * exist before any of them runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Xml;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using System.IO;
using System.Data.OleDb;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Owns the reimport table and the paths it is read from and saved to; callers reach the rows
    /// through ReimportTable and change them through the methods below.
    /// </summary>
    public class ItemsToReimport
    {
        /// <summary>
        /// The single table every method reads or writes; it is created once in the constructor and
        /// never replaced, and Clear empties it without dropping its columns.
        /// </summary>
        private DataTable _itemsToReimportTable;
        /// <summary>
        /// XML item index that Read parses when the task type is neither docking nor document copy.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Target file for Save; it stays empty until a caller sets ReimportItemPath, and Save
        /// fails and logs if it is still empty.
        /// </summary>
        private string _itemPath = string.Empty;
        private string _itemActivityPath = string.Empty;
        /// <summary>
        /// Error-log database that GetErrorsLogReader opens for docking and document-copy tasks.
        /// </summary>
        private string _itemActivityErrorPath = string.Empty;
        /// <summary>
        /// Compared against the docking and document-copy task type strings in Read to choose
        /// between the error-log source and the XML source.
        /// </summary>
        private string _taskType = string.Empty;
        private string _taskName = string.Empty;
        private string _logFolderPath = string.Empty;

        /// <summary>
        /// Stores the task identity and paths, then defines the column schema; Read, Save and the
        /// Add and Update methods index rows by these column names, so a rename here must be
        /// matched there.
        /// </summary>
        internal ItemsToReimport(string taskType, string filePath, string taskName, string itemActivityErrorPath)
        {
            _taskName = taskName;
            _taskType = taskType;
            _filePath = filePath;
            _itemActivityErrorPath = itemActivityErrorPath;
            _itemsToReimportTable = new DataTable();
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogActionSerialNumber, typeof(int)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDoesInclude, typeof(bool)));
            // Columns mapped as Hidden take no part in XML serialization of the table but remain
            // ordinary columns for code and for Save.
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceIndex, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceDirectoryPart, typeof(string), ""));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceSize, typeof(string), ""));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceMode, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceAttributes, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourceCreationTime, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogSourcePath, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationPath, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationPlusSourceSize, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationPlusSourceCheckSum, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationPlusSourceTotalChecksumBytes, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationSize, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogDestinationCheckSum, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ImportLogFileSize, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ItemIndexErrorNotFoundAttributeName, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ItemIndexErrorCheckedOutAttributeName, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(LocalizableString.ItemIndexCreationTimeAttributeName, typeof(string), "", MappingType.Hidden));
            // The serial number column numbers rows itself starting at 1 in steps of 1, so paths
            // that never assign it, such as the XML branch of Read, still get sequential values.
            _itemsToReimportTable.Columns[LocalizableString.ImportLogActionSerialNumber].AutoIncrement = true;
            _itemsToReimportTable.Columns[LocalizableString.ImportLogActionSerialNumber].AutoIncrementSeed = 1;
            _itemsToReimportTable.Columns[LocalizableString.ImportLogActionSerialNumber].AutoIncrementStep = 1;
        }

        public DataTable ReimportTable { get { return _itemsToReimportTable; } }
        public string ReimportItemPath { get { return _itemPath; } set { _itemPath = value; } }
        public string ReimportItemActivityPath { get { return _itemActivityPath; } set { _itemActivityPath = value; } }
        public string ReimportItemActivityErrorPath { get { return _itemActivityErrorPath; } set { _itemActivityErrorPath = value; } }
        /// <summary>
        /// Appends one row for a source and destination pair and returns true, or returns false and
        /// leaves the table unchanged when Rows.Find already locates a row for that pair.
        /// </summary>
        public bool Add(bool doesInclude, string sourceIndex, string sourcePath, string destinationPath, string version, string actionResult, string actionRemarks, string actionStatus)
        {
            DataRow dr = _itemsToReimportTable.Rows.Find(new object[] { sourcePath, destinationPath });
            // The next serial is one more than the last row's serial, not the row count; for
            // example, with three rows whose last serial is 7, the new row gets 8. An empty table
            // starts at 1.
            double serialNumber = _itemsToReimportTable.Rows.Count; ;
            if (serialNumber == 0)
            {
                serialNumber = 1;
            }
            else
            {
                serialNumber = Convert.ToDouble(_itemsToReimportTable.Rows[_itemsToReimportTable.Rows.Count - 1][LocalizableString.ImportLogActionSerialNumber]) + 1;
            }
            // A new row is built only when no match was found, so a duplicate pair never adds a
            // second row.
            if (dr == null)
            {
                dr = _itemsToReimportTable.NewRow();
                dr[LocalizableString.ImportLogActionSerialNumber] = serialNumber;
                dr[LocalizableString.ImportLogDoesInclude] = doesInclude;
                dr[LocalizableString.ErrorLogSourceIndexColumn] = sourceIndex;
                dr[LocalizableString.ImportLogSourcePath] = sourcePath;
                dr[LocalizableString.ImportLogDestinationPath] = destinationPath;
                dr[LocalizableString.ImportLogActionMode] = version;
                dr[LocalizableString.ImportLogActionResult] = actionResult;
                dr[LocalizableString.ImportLogActionRemarks] = actionRemarks;
                dr[LocalizableString.ImportLogActionStatus] = actionStatus;
                _itemsToReimportTable.Rows.Add(dr);
                return true;
            }
            return false;
        }
        /// <summary>
        /// Same as the overload above but keyed by destination path alone, for rows that have no
        /// source path, such as those loaded from the error log.
        /// </summary>
        public bool Add(bool doesInclude, string sourceIndex, string destinationPath, string version, string actionResult, string actionRemarks, string actionStatus)
        {
            // The key array has one value here, against two in the overload above, so the lookup
            // matches on destination only.
            DataRow dr = _itemsToReimportTable.Rows.Find(new object[] { destinationPath });
            double serialNumber = _itemsToReimportTable.Rows.Count; ;
            if (serialNumber == 0)
            {
                serialNumber = 1;
            }
            else
            {
                serialNumber = Convert.ToDouble(_itemsToReimportTable.Rows[_itemsToReimportTable.Rows.Count - 1][LocalizableString.ImportLogActionSerialNumber]) + 1;
            }
            if (dr == null)
            {
                dr = _itemsToReimportTable.NewRow();
                dr[LocalizableString.ImportLogActionSerialNumber] = serialNumber;
                dr[LocalizableString.ImportLogDoesInclude] = doesInclude;
                dr[LocalizableString.ErrorLogSourceIndexColumn] = sourceIndex;
                dr[LocalizableString.ImportLogDestinationPath] = destinationPath;
                dr[LocalizableString.ImportLogActionMode] = version;
                dr[LocalizableString.ImportLogActionResult] = actionResult;
                dr[LocalizableString.ImportLogActionRemarks] = actionRemarks;
                dr[LocalizableString.ImportLogActionStatus] = actionStatus;
                _itemsToReimportTable.Rows.Add(dr);
                return true;
            }
            return false;
        }
        /// <summary>
        /// Sets the include flag on the first row whose source path, destination path and source
        /// index all equal the arguments, ignoring case under the invariant culture. If no row
        /// matches, nothing changes.
        /// </summary>
        public void Update(bool doesInclude, string sourceIndex, string destination, string source)
        {
            DataRow dr = null;
            try
            {
                if (_itemsToReimportTable != null)
                {
                    // The query is lazy: Count() and First() each run it over the rows again, and
                    // a row that holds null in a compared column produces an empty string from
                    // ToString and so cannot match a non-empty argument.
                    IEnumerable<DataRow> _dataRow = from row in _itemsToReimportTable.Rows.Cast<DataRow>()
                                                    where string.Equals(row[LocalizableString.ImportLogSourcePath].ToString(), source, StringComparison.InvariantCultureIgnoreCase) && string.Equals(row[LocalizableString.ImportLogDestinationPath].ToString(), destination, StringComparison.InvariantCultureIgnoreCase) && string.Equals(row[LocalizableString.ImportLogSourceIndex].ToString(), sourceIndex, StringComparison.InvariantCultureIgnoreCase)
                                                    select row;
                    if (_dataRow.Count() > 0)
                    {
                        dr = _dataRow.First();
                        if (dr != null)
                        {
                            dr[LocalizableString.ImportLogDoesInclude] = doesInclude;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged with the source index and not rethrown, so a caller cannot
                // tell a failed update from a row that was not found.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizableString.ProductNameDockIt, LocalizableString.ErrorDuringRemovingLogEntryIndexFormat, sourceIndex, ex.Message);
            }
        }
        /// <summary>
        /// Overload for rows without a source path; it matches on destination path and source index
        /// only, with the same case-insensitive rule.
        /// </summary>
        public void Update(bool doesInclude, string sourceIndex, string destination)
        {
            DataRow dr = null;
            try
            {
                if (_itemsToReimportTable != null)
                {
                    IEnumerable<DataRow> _dataRow = from row in _itemsToReimportTable.Rows.Cast<DataRow>()
                                                    where string.Equals(row[LocalizableString.ImportLogDestinationPath].ToString(), destination, StringComparison.InvariantCultureIgnoreCase) && string.Equals(row[LocalizableString.ImportLogSourceIndex].ToString(), sourceIndex, StringComparison.InvariantCultureIgnoreCase)
                                                    select row;
                    if (_dataRow.Count() > 0)
                    {
                        dr = _dataRow.First();
                        if (dr != null)
                        {
                            dr[LocalizableString.ImportLogDoesInclude] = doesInclude;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizableString.ProductNameDockIt, LocalizableString.ErrorDuringRemovingLogEntryIndexFormat, sourceIndex, ex.Message);
            }
        }

        /// <summary>
        /// Deletes the row found for the source and destination pair; if none is found the call
        /// does nothing.
        /// </summary>
        public void Remove(string sourcePath, string destinationPath, string version)
        {
            DataRow dr = _itemsToReimportTable.Rows.Find(new object[] { sourcePath, destinationPath });
            if (dr != null)
            {
                // AcceptChanges right after Delete drops the row from Rows at once instead of
                // leaving it marked Deleted, so Rows.Count, the last-row serial lookup in Add and
                // the loop in Save no longer see it.
                dr.Delete();
                _itemsToReimportTable.AcceptChanges();
            }
        }
        /// <summary>
        /// Destination-only counterpart of the removal above, matching the destination-only Add.
        /// </summary>
        public void Remove(string destinationPath, string version)
        {
            DataRow dr = _itemsToReimportTable.Rows.Find(new object[] { destinationPath });
            if (dr != null)
            {
                dr.Delete();
                _itemsToReimportTable.AcceptChanges();
            }
        }
        #region Custom

        /// <summary>
        /// Loads rows for docking and document-copy tasks from the error log at
        /// ReimportItemActivityErrorPath. It first reads a row count and then reads at most that
        /// many records, so the count caps how many rows are added even if the reader returns more.
        /// </summary>
        private void GetErrorsLogReader()
        {
            bool doesAttributeExist = true;
            OleDbConnection _comparisonConnection = null;
            long errorLogTableRowCount;
            string readerErrorsQuery = "";

            // The provider goes in by ref, so GenerateConnectionString may replace it with a
            // different provider while building the connection string.
            string connectionProvider = LocalizableString.JETOLEDBProviderNewer;
            OleDbDataReader _readerErrors = null;

            try
            {
                string _connectionString = new StringBuilder(Pelvera.DocKIT.FileInfoFetcher.GenerateConnectionString(this.ReimportItemActivityErrorPath, ref connectionProvider)).ToString();
                _comparisonConnection = new OleDbConnection(_connectionString);
                _comparisonConnection.Open();
                errorLogTableRowCount = 0;
                OleDbCommand _oleDbCommand = new OleDbCommand();
                _oleDbCommand.Connection = _comparisonConnection;
                _oleDbCommand.CommandText = LocalizableString.ErrorLogTableSource;
                // The first scalar query gives the number of error-log rows; it is used below as
                // the loop limit.
                errorLogTableRowCount = Convert.ToInt64(_oleDbCommand.ExecuteScalar());

                _oleDbCommand.CommandText = LocalizableString.ErrorLogTableColumnSource;
                Convert.ToInt64(_oleDbCommand.ExecuteScalar());

                string whereClause = string.Empty;
                // doesAttributeExist is set to true above and not changed, so the filter text is
                // always appended to the query.
                if (doesAttributeExist)
                    whereClause = LocalizableString.ErrorRowsFielterName;
                else
                    whereClause = "";

                readerErrorsQuery = LocalizableString.ErrorLogAllSourceColumnsQuery;

                if (!string.IsNullOrEmpty(whereClause))
                {
                    readerErrorsQuery = readerErrorsQuery + LocalizableString.ErrorRowsFielterColumn + whereClause;
                }
                OleDbCommand _oleDbCommandForReader;


                _oleDbCommandForReader = new OleDbCommand(readerErrorsQuery, _comparisonConnection);
                _readerErrors = _oleDbCommandForReader.ExecuteReader();
                long _index = 0;
                long _recordCount = errorLogTableRowCount;
                DataRow dataRow = null;
                dataRow = _itemsToReimportTable.NewRow();
                if (_readerErrors != null)
                {
                    try
                    {
                        // Stops at whichever comes first, the counted limit or the end of the
                        // reader.
                        while (_index < _recordCount && _readerErrors.Read())
                        {
                            // Row numbering: an empty table gets serial 1, and otherwise the
                            // serial is the loop position plus one. For example, the third record
                            // read (_index 2) gets serial 3 once the table already holds rows.
                            double serialNumber = _itemsToReimportTable.Rows.Count;
                            if (serialNumber == 0)
                            {
                                serialNumber = 1;
                            }
                            else
                            {
                                serialNumber = _index + 1;
                            }
                            dataRow = _itemsToReimportTable.NewRow();
                            dataRow[LocalizableString.ImportLogActionSerialNumber] = serialNumber;
                            dataRow[LocalizableString.ImportLogSourceIndex] = _readerErrors[LocalizableString.ErrorLogSourceIndexColumn];
                            dataRow[LocalizableString.ImportLogDoesInclude] = true;
                            // Error-log rows carry no source path, so they are keyed only by
                            // destination; this matches the destination-only overloads of Add,
                            // Update and Remove.
                            dataRow[LocalizableString.ImportLogSourcePath] = "";
                            dataRow[LocalizableString.ImportLogDestinationPath] = _readerErrors[LocalizableString.ItemIndexDestinationAttributeName];
                            // This column holds strings, so the boolean true is stored as its
                            // string form.
                            dataRow[LocalizableString.ImportLogSourceDirectoryPart] = true;

                            _itemsToReimportTable.Rows.Add(dataRow);
                            _index++;
                        }
                    }
                    catch (Exception)
                    { }
                }
                return;
            }
            catch (Exception Exc)
            {
                // Failures in opening the connection or running the count query are logged and the
                // table stays as it was.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizableString.ProductName, LocalizableString.ImportLogCleanupStarted, LocalizableString.ErrorDuringInitializingWriter, Exc.Message);
                return;
            }
            finally
            {
                if (_readerErrors != null)
                {
                    if (!_readerErrors.IsClosed)
                    {
                        _readerErrors.Close();
                    }
                    _readerErrors = null;
                }
                if (_comparisonConnection != null)
                {
                    if (_comparisonConnection.State != ConnectionState.Closed)
                    {
                        _comparisonConnection.Close();
                    }
                    _comparisonConnection.Dispose();
                    _comparisonConnection = null;
                }
            }
        }
        /// <summary>
        /// Writes the table to ReimportItemPath as UTF-16 text. The first line holds the column
        /// names and each following line holds one row, both formatted with the same format string,
        /// so the twelve values must keep the same order in both calls. Serial numbers and the
        /// counter and size columns are not written.
        /// </summary>
        public void Save()
        {
            try
            {
                ProductSettings _productSettings = new ProductSettings();
                string jetTextDelimiter = _productSettings.JetTextDelimiter;
                // When no delimiter is configured in the product settings, the text delimiter
                // falls back to LocalizableString.char34.
                if (jetTextDelimiter == string.Empty)
                    jetTextDelimiter = LocalizableString.char34;

                // FileMode.Create overwrites an existing file, so each save replaces the earlier
                // contents instead of appending to them.
                using (FileStream itemIndex = new FileStream(this._itemPath, FileMode.Create))
                {
                    using (StreamWriter _itemIndexWriter = new StreamWriter(itemIndex, Encoding.Unicode))
                    {
                        _itemIndexWriter.WriteLine(string.Format(LocalizableString.FormatReimportActionWriteAllColumnswithFormat,
                            jetTextDelimiter,
                            LocalizableString.ImportLogDoesInclude,
                            LocalizableString.ImportLogSourceIndex,
                            LocalizableString.ImportLogSourcePath,
                            LocalizableString.ImportLogDestinationPath,
                            LocalizableString.ImportLogSourceDirectoryPart,
                            LocalizableString.ImportLogSourceSize,
                            LocalizableString.ImportLogSourceMode,
                            LocalizableString.ImportLogSourceAttributes,
                            LocalizableString.ImportLogSourceCreationTime,
                            LocalizableString.ItemIndexErrorNotFoundAttributeName,
                            LocalizableString.ItemIndexErrorCheckedOutAttributeName,
                            LocalizableString.ItemIndexCreationTimeAttributeName));

                        // Rows removed through Remove have already been dropped by AcceptChanges,
                        // so only current rows are written.
                        foreach (DataRow dr in _itemsToReimportTable.Rows)
                        {
                            _itemIndexWriter.WriteLine(string.Format(LocalizableString.FormatReimportActionWriteAllColumnswithFormat,
                                jetTextDelimiter,
                                dr[LocalizableString.ImportLogDoesInclude].ToString(),
                                dr[LocalizableString.ImportLogSourceIndex].ToString(),
                                dr[LocalizableString.ImportLogSourcePath].ToString(),
                                dr[LocalizableString.ImportLogDestinationPath].ToString(),
                                dr[LocalizableString.ImportLogSourceDirectoryPart].ToString(),
                                dr[LocalizableString.ImportLogSourceSize].ToString(),
                                dr[LocalizableString.ImportLogSourceMode].ToString(),
                                dr[LocalizableString.ImportLogSourceAttributes].ToString(),
                                dr[LocalizableString.ImportLogSourceCreationTime].ToString(),
                                dr[LocalizableString.ItemIndexErrorNotFoundAttributeName].ToString(),
                                dr[LocalizableString.ItemIndexErrorCheckedOutAttributeName].ToString(),
                                dr[LocalizableString.ItemIndexCreationTimeAttributeName].ToString()));
                        }
                        _itemIndexWriter.Flush();
                        _itemIndexWriter.Close();
                    }
                    itemIndex.Close();
                }
            }
            catch (Exception Exc)
            {
                // Any I/O or formatting error, including an unset item path, is logged and not
                // rethrown, and the caller gets no sign that the save failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizableString.ProductNameDockIt, LocalizableString.ErrorDuringWriteRefreshPointFormat, Exc.Message);
            }
        }
        /// <summary>
        /// Removes all rows but keeps the column definitions, so the table can be filled again by
        /// Read or Add.
        /// </summary>
        public void Clear()
        {
            _itemsToReimportTable.Clear();
        }
        /// <summary>
        /// Fills the table from the source that matches the task type. It returns false only when
        /// an exception reaches the outer catch. Rows added before that point stay in the table, so
        /// a false result can still leave a partial table.
        /// </summary>
        internal bool Read()
        {
            try
            {
                // Docking and document-copy tasks read the error log; every other task type parses
                // the XML item index at _filePath.
                if (_taskType == LocalizableString.DockingTaskType || _taskType == LocalizableString.DocumentCopyTaskType)
                {
                    _itemsToReimportTable.NewRow();
                    this.GetErrorsLogReader();

                }
                else
                {
                    XmlReaderSettings _itemIndexSettings = new XmlReaderSettings();
                    _itemIndexSettings.IgnoreWhitespace = true;
                    using (XmlReader reader = XmlReader.Create(_filePath, _itemIndexSettings))
                    {
                        while (reader.Read())
                        {
                            // Only elements with the change element name, matched ignoring case,
                            // and that carry attributes are considered.
                            if (reader.NodeType == XmlNodeType.Element && string.Equals(reader.Name, LocalizableString.ItemIndexChangesElementName, StringComparison.InvariantCultureIgnoreCase) && reader.HasAttributes)
                            {
                                // An element counts as a change when any one of the modified,
                                // removed, renamed or added counters is non-zero. For example,
                                // counters of 0, 0, 1 and 0 pass, while four zeros skip the
                                // element. A missing or non-numeric counter makes int.Parse throw,
                                // which ends Read with false.
                                if (int.Parse(reader.GetAttribute(LocalizableString.ItemIndexModifiedAttributeName)) != 0 || int.Parse(reader.GetAttribute(LocalizableString.ItemIndexRemovedAttributeName)) != 0 || int.Parse(reader.GetAttribute(LocalizableString.ItemIndexRenamedAttributeName)) != 0 || int.Parse(reader.GetAttribute(LocalizableString.ItemIndexAddedAttributeName)) != 0)
                                {
                                    string sourcePath = string.Empty;
                                    string destPath = string.Empty;
                                    string ignore = string.Empty;
                                    string comments = string.Empty;
                                    string actionStatus = string.Empty;
                                    string filterPath = string.Empty;
                                    string modifiedText = string.Empty;
                                    string removedText = string.Empty;
                                    string totalText = string.Empty;
                                    string renamedText = string.Empty;
                                    string creationTime = string.Empty;
                                    string fileSize = string.Empty;
                                    string actionResult = string.Empty;
                                    int sourceIndexValue = 0;
                                    string actionRemarks = string.Empty;
                                    double _changeIndex = 0;
                                    double fileRowIndex = 0;
                                    double modifiedCount = 0;
                                    double removedCount = 0;
                                    double errorNotFoundCount = 0;
                                    double errorCheckedOutCount = 0;
                                    double RenamedCount = 0;
                                    double AddedCount = 0;
                                    double totalCount = 0;
                                    DataRow dataRow = null;

                                    // Every attribute parsed with int.Parse or double.Parse must
                                    // be present and numeric. The checksum, size and time values
                                    // are read as text instead.
                                    sourceIndexValue = int.Parse(reader.GetAttribute(LocalizableString.ImportLogSourceIndex));
                                    sourcePath = reader.GetAttribute(LocalizableString.ItemIndexSourceAttributeName);
                                    destPath = reader.GetAttribute(LocalizableString.ItemIndexDestinationAttributeName);
                                    _changeIndex = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexChangeIndexAttributeName));
                                    fileRowIndex = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexFileIndexAttributeName));
                                    modifiedCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexModifiedAttributeName));
                                    removedCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexRemovedAttributeName));
                                    errorNotFoundCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexErrorNotFoundAttributeName));
                                    errorCheckedOutCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexErrorCheckedOutAttributeName));
                                    RenamedCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexRenamedAttributeName));
                                    AddedCount = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexAddedAttributeName));
                                    actionResult = reader.GetAttribute(LocalizableString.ReImportEntryResultAttributeName).ToString();
                                    actionRemarks = reader.GetAttribute(LocalizableString.ReImportEntryRemarksAttributeName).ToString();
                                    double _fileSizeInKBytes = 0;
                                    // The file size uses TryParse, so a non-numeric value gives 0
                                    // KB instead of failing. The value is multiplied by 1024
                                    // before ConvertSize formats it; for example 2.5 KB becomes
                                    // 2560.
                                    double.TryParse(reader.GetAttribute(LocalizableString.ImportLogFileSize).ToString(), out _fileSizeInKBytes);
                                    fileSize = ProductStatisticsManager.ConvertSize((_fileSizeInKBytes * 1024).ToString());
                                    // The creation time goes through double.Parse and back to a
                                    // string, so it must be numeric and is stored in the current
                                    // culture's number format.
                                    creationTime = double.Parse(reader.GetAttribute(LocalizableString.ItemIndexCreationTimeAttributeName)).ToString();
                                    ignore = reader.GetAttribute(LocalizableString.ItemIndexErrorTypeAttributeName);
                                    comments = reader.GetAttribute(LocalizableString.ItemIndexCommentsAttributeName);
                                    actionStatus = reader.GetAttribute(LocalizableString.ItemIndexErrorDescription);

                                    // This else branch is only reached for other task types, so
                                    // this condition is always true here and the counter texts are
                                    // always computed.
                                    if (_taskType != LocalizableString.DockingTaskType && _taskType != LocalizableString.DocumentCopyTaskType)
                                    {
                                        // The base total is modified plus not-found; for example,
                                        // 2 modified and 1 not-found give 3.
                                        totalCount = modifiedCount + errorNotFoundCount;
                                        // If the source file exists on disk, the counters are
                                        // reported as read and the filter path stays empty.
                                        if (File.Exists(sourcePath))
                                        {
                                            filterPath = string.Empty;
                                            modifiedText = modifiedCount.ToString();
                                            removedText = errorNotFoundCount.ToString();
                                            renamedText = RenamedCount.ToString();
                                            totalText = totalCount.ToString();
                                        }
                                        else
                                        {
                                            // If the source file is missing, the filter path is
                                            // the change index plus the file row index minus one.
                                            // For example, 3 and 2 give "4", while both zero give
                                            // LocalizableString.one2.
                                            filterPath = _changeIndex + fileRowIndex == 0 ? LocalizableString.one2 : (_changeIndex + fileRowIndex - 1).ToString();
                                            // The missing-file case merges counters in pairs:
                                            // modified plus removed, not-found plus checked-out,
                                            // and renamed plus added. The total also adds removed
                                            // and checked-out; for example, 2 modified, 1
                                            // not-found, 4 removed and 1 checked-out give 3 + 4 +
                                            // 1 = 8.
                                            modifiedText = (modifiedCount + removedCount).ToString();
                                            removedText = (errorNotFoundCount + errorCheckedOutCount).ToString();
                                            renamedText = (RenamedCount + AddedCount).ToString();
                                            totalText = (totalCount + removedCount + errorCheckedOutCount).ToString();
                                        }
                                    }

                                    // No serial number is assigned here; the AutoIncrement setting
                                    // from the constructor supplies it as the row is created.
                                    dataRow = _itemsToReimportTable.NewRow();
                                    dataRow[LocalizableString.ImportLogSourceIndex] = sourceIndexValue;
                                    dataRow[LocalizableString.ImportLogDoesInclude] = true;
                                    dataRow[LocalizableString.ImportLogSourcePath] = sourcePath;
                                    dataRow[LocalizableString.ImportLogDestinationPath] = destPath;
                                    // Several columns are reused to hold values other than their
                                    // names suggest: action result, remarks, error type, comments
                                    // and error description go into the directory, size, mode,
                                    // attributes and creation-time columns. Save writes those
                                    // columns under their own header names.
                                    dataRow[LocalizableString.ImportLogSourceDirectoryPart] = actionResult;
                                    dataRow[LocalizableString.ImportLogSourceSize] = actionRemarks;
                                    dataRow[LocalizableString.ImportLogSourceMode] = ignore;
                                    dataRow[LocalizableString.ImportLogSourceAttributes] = comments;
                                    dataRow[LocalizableString.ImportLogSourceCreationTime] = actionStatus;
                                    dataRow[LocalizableString.ImportLogDestinationPlusSourceSize] = filterPath;
                                    // The checksum and size columns hold the computed counter
                                    // texts, which stay empty unless the missing-file or
                                    // existing-file branch above ran.
                                    dataRow[LocalizableString.ImportLogDestinationPlusSourceTotalChecksumBytes] = removedText;
                                    dataRow[LocalizableString.ImportLogDestinationPlusSourceCheckSum] = totalText;
                                    dataRow[LocalizableString.ImportLogDestinationSize] = modifiedText;
                                    dataRow[LocalizableString.ImportLogDestinationCheckSum] = renamedText;
                                    dataRow[LocalizableString.ImportLogFileSize] = fileSize;
                                    dataRow[LocalizableString.ItemIndexCreationTimeAttributeName] = creationTime;
                                    dataRow[LocalizableString.ItemIndexErrorNotFoundAttributeName] = errorNotFoundCount.ToString();
                                    dataRow[LocalizableString.ItemIndexErrorCheckedOutAttributeName] = errorCheckedOutCount.ToString();
                                    _itemsToReimportTable.Rows.Add(dataRow);

                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Any parse or I/O failure from either source ends the read here; it is logged
                // with the task-failed message and false is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizableString.ProductNameDockIt, LocalizableString.TaskFailed, exc.Message);
                return false;
            }
            return true;
        }

        #endregion
    }

}
