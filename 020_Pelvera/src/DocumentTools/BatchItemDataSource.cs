/*
 * Keeps a task's batch items in one DataTable and writes that table back to the batch data file as
 * quoted, delimited UTF-16 text. The object passes itself to FileReader. Its explicit
 * ISpreadsheetSource and IPagedDataSource members forward to the public properties, which give the
 * file path, the directory path (SheetName2), the filter, the selected columns, the table, the
 * connection and the adapter. A caller validates a file first, which sets m_FilePath and loads
 * columns, then reads pages or the whole file. Items are edited by destination path and saved to
 * that same path; saving writes only for task ids M101 and M301.
 */
using System;
using System.Text;
using System.Data;
using System.Data.OleDb;
using System.IO;

namespace DocumentTools
{
    /// <summary>
    /// Holds the batch items of a task and reads/saves them through a batch data file.
    /// </summary>
    public class BatchItemDataSource : IPagedDataSource, ISpreadsheetSource
    {
        #region Data Members

        /// <summary>
        /// Defines the batch data file path.
        /// </summary>
        private string m_FilePath;

        /// <summary>
        /// Defines the batch data file directory path.
        /// </summary>
        private string m_FileDirectoryPath;

        /// <summary>
        /// Defines the task identifier.
        /// </summary>
        private string m_TaskId;

        /// <summary>
        /// Defines the row filter.
        /// </summary>
        private string m_Filter;

        /// <summary>
        /// Defines the columns to select.
        /// </summary>
        private string m_SelectColumns;

        /// <summary>
        /// Defines the data table containing batch data. This would be passed on to Reader.
        /// </summary>
        private DataTable m_ParsedDataTable;

        /// <summary>
        /// A flag that indicates whether this object has been disposed or not.
        /// </summary>
        bool m_Disposed;

        /// <summary>
        /// Set through Connection2 or the IPagedDataSource.Connection member; CloseConnection
        /// closes it, disposes it and sets it back to null, and does the same for the adapter
        /// below.
        /// </summary>
        OleDbConnection m_DbConnection;

        OleDbDataAdapter m_OleDbAdapter;
        #endregion


        #region APIs

        /// <summary>
        /// Initializes the object.
        /// </summary>
        internal BatchItemDataSource(string taskId)
        {
            // Builds an empty table with a hidden double SNo column followed by the three columns
            // SaveBatchFile writes. For task ids M101 and M301 only, SNo auto-increments and
            // Destination Path becomes the primary key. AddItem and RemoveItem depend on that key,
            // because DataRowCollection.Find throws when the table has none.
            this.m_TaskId = taskId;
            m_Disposed = false;
            m_ParsedDataTable = new DataTable();
            m_Filter = string.Empty;
            m_SelectColumns = "*";
            m_ParsedDataTable.Columns.Add(new DataColumn("SNo", typeof(double), string.Empty, MappingType.Hidden));
            m_ParsedDataTable.Columns.Add(new DataColumn("Destination Path", typeof(string)));
            m_ParsedDataTable.Columns.Add(new DataColumn("Title", typeof(string)));
            m_ParsedDataTable.Columns.Add(new DataColumn("Action", typeof(string)));
            if (m_TaskId == "M101" || m_TaskId == "M301")
            {
                m_ParsedDataTable.Columns["SNo"].AutoIncrement = true;
                m_ParsedDataTable.PrimaryKey = new DataColumn[] { m_ParsedDataTable.Columns["Destination Path"] };

            }
        }

        /// <summary>
        /// Reads and writes m_FileDirectoryPath; ISpreadsheetSource.SheetName maps to this
        /// property, and both ValidateBatchTable overloads set the field.
        /// </summary>
        public string SheetName2
        {
            get
            {
                return m_FileDirectoryPath;
            }
            set
            {
                m_FileDirectoryPath = value;
            }
        }

        /// <summary>
        /// Reads the batch file.
        /// </summary>
        public bool Read()
        {
            // When m_Disposed is set, the method reports success without reading anything.
            if (m_Disposed)
                return true;

            // SNo auto-increments only during the FileReader call, so rows the table gains then
            // can take generated numbers. Rows added later by AddItem carry the number AddItem
            // computes. The method returns true whatever ReadFile returns.
            this.m_ParsedDataTable.Columns["SNo"].AutoIncrement = true;
            FileReader.ReadFile(this);
            this.m_ParsedDataTable.Columns["SNo"].AutoIncrement = false;
            return true;
        }

        /// <summary>
        /// Gets/sets the row filter.
        /// </summary>
        public string Filter
        {
            get
            {
                return this.m_Filter;
            }
            set
            {
                this.m_Filter = value;
            }
        }

        /// <summary>
        /// Gets/sets the columns to select.
        /// </summary>
        public string SelectColumns
        {
            get
            {
                return this.m_SelectColumns;
            }
            set
            {
                this.m_SelectColumns = value;
            }

        }

        /// <summary>
        /// Adds the specified item to the batch data table.
        /// </summary>
        public bool AddItem(string destinationPath, string title, string action)
        {
            // Looks up a row by the Destination Path key; a match makes this a duplicate, and the
            // method returns false without changing the table.
            DataRow sameRow = this.m_ParsedDataTable.Rows.Find(new object[] { destinationPath });
            DataRow lastRow;
            // The new serial number is one more than the SNo of the last row in the collection,
            // not the row count, so numbering keeps rising after removals. If the last row has SNo
            // 5, the new row gets 6; an empty table gives 1.
            double serialNumber = this.m_ParsedDataTable.Rows.Count;
            if (serialNumber == 0) serialNumber = 1;
            else
            {
                lastRow = this.m_ParsedDataTable.Rows[this.m_ParsedDataTable.Rows.Count - 1];
                // A row removed by RemoveItem stays in Rows as Deleted until changes are accepted,
                // and reading its current version throws, so its Original SNo is read instead.
                if (lastRow.RowState == DataRowState.Deleted)
                {
                    serialNumber = Convert.ToDouble(lastRow["SNo", DataRowVersion.Original]) + 1;
                }
                else
                {
                    serialNumber = Convert.ToDouble(lastRow["SNo", DataRowVersion.Default]) + 1;
                }
            }
            // The row gets the computed SNo explicitly, which takes the place of any
            // auto-increment value.
            if (sameRow == null)
            {
                sameRow = this.m_ParsedDataTable.NewRow();
                sameRow["SNo"] = serialNumber;
                sameRow["Destination Path"] = destinationPath;
                sameRow["Title"] = title;
                sameRow["Action"] = action;
                this.m_ParsedDataTable.Rows.Add(sameRow);
                return true;

            }
            return false;
        }

        /// <summary>
        /// Clears the batch data table.
        /// </summary>
        public void ClearItems()
        {
            // Clear removes the rows outright rather than marking them Deleted, so the next
            // AddItem starts again at SNo 1.
            this.m_ParsedDataTable.Clear();
        }

        /// <summary>
        /// Deletes the specified item.
        /// </summary>
        public void RemoveItem(string destinationPath)
        {
            // A path not in the table is ignored. Delete only marks an accepted row as Deleted,
            // and drops a row that was added and never accepted at once.
            DataRow sameRow = this.m_ParsedDataTable.Rows.Find(new object[] { destinationPath });
            if (sameRow != null)
                sameRow.Delete();
        }

        /// <summary>
        /// Saves the batch data table.
        /// </summary>
        public void SaveSourceMapping()
        {
            try
            {
                // Other task ids return before the file is opened, so its contents stay as they
                // were.
                if (m_TaskId != "M101" && m_TaskId != "M301")
                    return;
                // An empty configured delimiter falls back to a comma.
                string delimiter = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                    delimiter = ",";
                // Select with no filter returns current rows only, sorted by SNo, so deleted items
                // are left out and file order follows the serial numbers.
                DataRow[] rows = this.m_ParsedDataTable.Select(string.Empty, "SNo");
                if (rows.Length > 0 && !this.m_ParsedDataTable.Columns.Contains("Source Path"))
                    throw new InvalidOperationException("No column with name 'Source Path' found in the batch table.");
                // FileMode.Create creates or empties the file at m_FilePath, the path the batch
                // file was validated from. With delimiter ; a row with source a and destination b
                // is written as "a";"b".
                using (System.IO.FileStream fs = new FileStream(m_FilePath, FileMode.Create))
                {
                    using (System.IO.StreamWriter sw = new StreamWriter(fs, Encoding.Unicode))
                    {
                        sw.WriteLine(string.Format("\"{0}\"{1}\"{2}\"", "Source Path", delimiter, "Destination Path"));
                        foreach (DataRow DestinationPathColumnValue in rows)
                        {
                            // Needs a "Source Path" column, which the constructor does not add.
                            // Its presence is checked before the file is replaced.
                            sw.WriteLine(string.Format("\"{0}\"{1}\"{2}\"", DestinationPathColumnValue["Source Path"].ToString(),
                                delimiter, DestinationPathColumnValue["Destination Path"].ToString()));
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception e) { Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateItemsDataFile", "Save", e.Message); throw; }
        }

        /// <summary>
        /// Rewrites the file at m_FilePath with a quoted header of Destination Path, Title and
        /// Action. Then it writes one quoted line per current row in SNo order, with the configured
        /// delimiter or a comma. It writes only for task ids M101 and M301. Any exception is logged
        /// and rethrown with its stack kept.
        /// </summary>
        public void SaveBatchFile()
        {

            try
            {
                if (m_TaskId != "M101" && m_TaskId != "M301")
                    return;

                string delimiter = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                    delimiter = ",";
                using (System.IO.FileStream fs = new FileStream(m_FilePath, FileMode.Create))
                {
                    using (System.IO.StreamWriter sw = new StreamWriter(fs, Encoding.Unicode))
                    {
                        sw.WriteLine(string.Format("\"{0}\"{1}\"{2}\"{3}\"{4}\"", "Destination Path",
                            delimiter, "Title", delimiter, "Action"));
                        foreach (DataRow row in this.m_ParsedDataTable.Select(string.Empty, "SNo"))
                        {
                            sw.WriteLine(string.Format("\"{0}\"{1}\"{2}\"{3}\"{4}\"", row["Destination Path"].ToString(),
                                delimiter, row["Title"].ToString(), delimiter, row["Action"].ToString()));
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception e) { Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateItemsDataFile", "Save", e.Message); throw; }
        }

        /// <summary>
        /// Reads the items in page.
        /// </summary>
        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            // closeConnection is passed straight to FillPage. Exceptions are logged and swallowed
            // here, so the caller gets no sign that a page failed.
            try
            {
                FileReader.FillPage(this, startIndex, count, closeConnection);
            }
            catch (Exception e)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-UpdateItemsDataFile", "ReadPage", e.Message);
            }
        }

        public void CloseConnection()
        {
            // Each object is released once and then set to null, so a second call does nothing.
            if (m_DbConnection != null)
            {
                m_DbConnection.Close();
                m_DbConnection.Dispose();
                m_DbConnection = null;
            }
            if (m_OleDbAdapter != null)
            {
                m_OleDbAdapter.Dispose();
                m_OleDbAdapter = null;
            }
        }

        /// <summary>
        /// Initializes the underlying stuffs.
        /// </summary>
        public bool ValidateBatchTable(string filePath, string fileDirectoryPath, out long noofRows)
        {
            // Loads only a first page (start 0, count 1, connection kept open) to check the file's
            // columns, then counts values of the first column into noofRows. The finally block
            // always calls CloseConnection.
            bool error = false;
            string errorMessage = string.Empty;
            noofRows = 0;
            try
            {
                m_FilePath = filePath;
                m_FileDirectoryPath = fileDirectoryPath;
                if (m_ParsedDataTable != null)
                {
                    m_ParsedDataTable.Dispose();
                    m_ParsedDataTable = null;
                }
                // The fresh table replaces the constructor's, so it lacks the SNo column and the
                // Destination Path key and holds only what FillPage loads.
                m_ParsedDataTable = new DataTable();
                // If FillPage returns false, no check runs and the method returns true with
                // noofRows still 0.
                if (FileReader.FillPage(this, 0, 1, false))
                {
                    if (m_ParsedDataTable.Columns.IndexOf("Destination Path") == -1)
                    {
                        errorMessage = "No column with name 'Destination Path' found in the batch file " +
                            Pelvera.Windows.Application.Text.StringFormat.Quotes(m_FilePath);
                        error = true;
                    }
                    string countColumnName = m_ParsedDataTable.Columns[0].ColumnName;
                    // Decode all the columns
                    if (!error)
                    {
                        foreach (DataColumn metaDataColumn in m_ParsedDataTable.Columns)
                        {
                            // HTML-decodes each column name, so a header stored as Title &amp;
                            // Notes becomes Title & Notes.
                            metaDataColumn.ColumnName = System.Web.HttpUtility.HtmlDecode(metaDataColumn.ColumnName);
                        }
                    }
                    // The column count is taken even when the Destination Path check has failed;
                    // the error still throws afterwards. It names the first column as stored,
                    // before decoding.
                    noofRows = FileReader.CountColumnValues(this, countColumnName);

                }
            }
            catch (Exception e)
            {
                error = true;
                errorMessage = e.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "IsValidMetadataTable", e.Message);
            }
            finally
            {
                CloseConnection();
            }

            // On any failure the table is set to null and a plain Exception with the collected
            // message is thrown.
            if (error)
            {
                m_ParsedDataTable = null;
                throw new Exception(errorMessage);
            }
            else
                return true;
        }

        /// <summary>
        /// Reads the whole file through FileReader.ReadFile into the current table, which is not
        /// replaced first. It checks for a Destination Path column and HTML-decodes the column
        /// names only when that column exists. On failure the table is set to null and a plain
        /// Exception is thrown.
        /// </summary>
        public bool ValidateBatchTable(string filePath, string fileDirectoryPath)
        {
            bool error = false;
            string errorMessage = string.Empty;
            try
            {
                m_FilePath = filePath;
                m_FileDirectoryPath = fileDirectoryPath;

                // If ReadFile returns false, nothing is checked and the method still returns true.
                if (FileReader.ReadFile(this))
                {
                    if (m_ParsedDataTable.Columns.IndexOf("Destination Path") == -1)
                    {
                        errorMessage = "No column with name 'Destination Path' found in the batch file " +
                            Pelvera.Windows.Application.Text.StringFormat.Quotes(m_FilePath);
                        error = true;
                    }
                    // Decode all the columns
                    if (!error)
                    {
                        foreach (DataColumn metaDataColumn in m_ParsedDataTable.Columns)
                        {
                            metaDataColumn.ColumnName = System.Web.HttpUtility.HtmlDecode(metaDataColumn.ColumnName);
                        }
                    }

                }
            }
            catch (Exception e)
            {
                error = true;
                errorMessage = e.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings", "IsValidMetadataTable", e.Message);
            }

            if (error)
            {
                m_ParsedDataTable = null;
                throw new Exception(errorMessage);
            }
            else
                return true;
        }

        /// <summary>
        /// The batch file path; ISpreadsheetSource.FileName maps to it, and both save methods
        /// overwrite the file at this path.
        /// </summary>
        public string SourcePath
        {
            get
            {
                return m_FilePath;
            }
            set
            {
                m_FilePath = value;
            }
        }

        /// <summary>
        /// A table set here is what AddItem, RemoveItem and the save methods then use, so it needs
        /// SNo, Destination Path and, for Find, a primary key.
        /// </summary>
        public DataTable BatchTable
        {
            get
            {
                return m_ParsedDataTable;
            }
            set
            {
                m_ParsedDataTable = value;
            }
        }

        /// <summary>
        /// Returns -1 and puts the exception message in errorMessage when FileReader.CountRows
        /// throws; otherwise errorMessage stays empty.
        /// </summary>
        public long GetTotalRowCount(out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                return FileReader.CountRows(this);
            }
            catch (Exception e)
            {
                errorMessage = e.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-UpdateItemsDataFile", "GetTotalRowCount", e.Message);
                return -1;
            }

        }

        public OleDbConnection Connection2
        {
            get
            {
                return this.m_DbConnection;
            }
            set
            {
                this.m_DbConnection = value;
            }
        }
        public OleDbDataAdapter DataAdapter
        {
            get
            {
                return this.m_OleDbAdapter;
            }
            set
            {
                this.m_OleDbAdapter = value;
            }
        }

        /// <summary>
        /// Each explicit member forwards to the public property beside it, so both names share one
        /// field.
        /// </summary>
        string ISpreadsheetSource.FileName { get => SourcePath; set => SourcePath = value; }

        string ISpreadsheetSource.SheetName { get => SheetName2; set => SheetName2 = value; }

        string ISpreadsheetSource.FilterString { get => Filter; set => Filter = value; }

        string ISpreadsheetSource.Fields { get => SelectColumns; set => SelectColumns = value; }

        DataTable ISpreadsheetSource.ContentTable { get => BatchTable; set => BatchTable = value; }

        /// <summary>
        /// The connection and adapter seen through IPagedDataSource are the same fields that
        /// CloseConnection releases.
        /// </summary>
        OleDbConnection IPagedDataSource.Connection { get => Connection2; set => Connection2 = value; }

        OleDbDataAdapter IPagedDataSource.Adapter { get => DataAdapter; set => DataAdapter = value; }


        #endregion

        /// <summary>
        /// An enumeration that specifies the eplanation of a single move/rearrange item operation.
        /// </summary>
        public enum MoveItemOptions
        {
            /// <summary>
            /// Indicates that the item to be moved to first place.
            /// </summary>
            MoveFirst,

            /// <summary>
            /// Indicates that the item to be moved once up.
            /// </summary>
            MovePrevious,

            /// <summary>
            /// Indicates that the item to be moved once down
            /// </summary>
            MoveNext,

            /// <summary>
            /// Indicates that the item to be moved to last place.
            /// </summary>
            MoveLast
        }
    }
}
