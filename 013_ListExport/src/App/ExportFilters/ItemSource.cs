/*
 * Keeps item rows of a sheet in an in-memory DataTable and writes them back to a delimited file.
 * An Open overload loads the sheet through SheetImporter, which receives this instance, then
 * rejects a loaded sheet lacking the Њ() column, or the Ќ() column when a physical file is
 * exported. AddRow, DeleteRow and UpdateValue edit rows found by the (Њ, Ќ) key, and WriteCsvFile
 * writes the current rows in order of the hidden К index. CloseConnection releases the connection
 * and adapter.
 */
using System;
using System.IO;
using System.Web;
using System.Text;
using System.Data;
using System.Xml.XPath;
using System.Data.OleDb;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.Windows.Application;
using ListExport;

namespace App.ExportFilters
{
    public partial class ItemSource : IPagedSheetReader, ISheetReader
    {
        #region NestedClasses

        public enum MoveItemOptions
        {
            MoveFirst,
            MovePrevious,
            MoveNext,
            MoveLast
        }

        #endregion NestedClasses

        #region Variables

        /// <summary>
        /// Set by both Open overloads; WriteCsvFile creates or overwrites the file at this path.
        /// </summary>
        string filePath;
        /// <summary>
        /// Passed by ref to GetConnectionString in CountRows, so that call can change it before the
        /// count query reads TableName.
        /// </summary>
        string tableName;
        string sourceType;
        TaskSettings taskSettings;
        bool isLoaded;

        // used on demand
        private OleDbConnection connection;
        private OleDbDataAdapter dataAdapter;

        /// <summary>
        /// Replaced by the constructor and the first Open overload, and set to null when either
        /// Open fails, so Table can then return null.
        /// </summary>
        private DataTable dataTable = new DataTable();
        #endregion Variables

        #region Constructors

        /// <summary>
        /// Builds the working table with eight columns, three of them (К, Н, И) hidden. Only for
        /// the ReadStringAt2820Len8 source type, or ReadStringAt758Len8 in BrowseMode search, is К
        /// made auto-incrementing and (Њ, Ќ) made the primary key that Rows.Find in the row-editing
        /// methods depends on.
        /// </summary>
        internal ItemSource(string type, TaskSettings settings)
        {
            sourceType = type;
            taskSettings = settings;
            isLoaded = false;

            dataTable = new DataTable();
            dataTable.Columns.Add(new DataColumn(StringTable.К(), typeof(double), "", MappingType.Hidden));
            dataTable.Columns.Add(new DataColumn(StringTable.Њ(), typeof(string)));
            dataTable.Columns.Add(new DataColumn(StringTable.Ќ(), typeof(string)));
            dataTable.Columns.Add(new DataColumn(StringTable.Ж(), typeof(string)));
            dataTable.Columns.Add(new DataColumn(StringTable.З(), typeof(string)));
            dataTable.Columns.Add(new DataColumn(StringTable.Н(), typeof(bool), "", MappingType.Hidden));
            dataTable.Columns.Add(new DataColumn(StringTable.И(), typeof(int), "", MappingType.Hidden));
            dataTable.Columns.Add(new DataColumn(StringTable.Й(), typeof(string)));

            if ((sourceType == StringTable.ReadStringAt2820Len8()) ||
                (sourceType == StringTable.ReadStringAt758Len8() && taskSettings.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.BrowseMode))
            {
                dataTable.Columns[StringTable.К()].AutoIncrement = true;
                dataTable.PrimaryKey = new DataColumn[] { dataTable.Columns[StringTable.Њ()], dataTable.Columns[StringTable.Ќ()] };
            }
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// Loads the source sheet
        /// </summary>
        public bool Read()
        {
            if (isLoaded)
            {
                return true;
            }
            // The LoadSheet result is ignored, so Read returns true whenever it returns; unlike
            // the constructor, this marks К auto-incrementing whatever the source type.
            dataTable.Columns[StringTable.К()].AutoIncrement = true;
            SheetImporter.LoadSheet(this);
            return true;
        }

        /// <summary>
        /// Returns true after adding a row; an existing (itemId, location) pair is left untouched
        /// and false returned. Rows.Find throws MissingPrimaryKeyException on a table without a
        /// primary key.
        /// </summary>
        public bool AddRow(string itemId, string title, string location, string details, int level, string remarks)
        {
            DataRow row = null;
            row = dataTable.Rows.Find(new object[] { itemId, location });
            DataRow lastRow;
            // The next К is one more than the last row's К, not the row count, so gaps stay: К
            // values 1, 2, 5 give 6. A deleted last row has no Default version, hence the Original
            // read; an empty table starts at 1.
            double nextIndex = dataTable.Rows.Count;
            if (nextIndex == 0)
            {
                nextIndex = 1;
            }
            else
            {
                lastRow = dataTable.Rows[dataTable.Rows.Count - 1];
                if (lastRow.RowState == DataRowState.Deleted)
                {
                    nextIndex = Convert.ToDouble(lastRow[StringTable.К(), DataRowVersion.Original]) + 1;
                }
                else
                {
                    nextIndex = Convert.ToDouble(lastRow[StringTable.К(), DataRowVersion.Default]) + 1;
                }
            }
            if (row == null)
            {
                row = dataTable.NewRow();
                row[StringTable.К()] = nextIndex;
                row[StringTable.Њ()] = itemId;
                row[StringTable.Ќ()] = location;
                row[StringTable.Ж()] = title;
                row[StringTable.З()] = details;
                row[StringTable.И()] = level;
                row[StringTable.Й()] = remarks;
                dataTable.Rows.Add(row);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Clear does not mark rows as deleted, so the next AddRow starts again at index 1.
        /// </summary>
        public void ClearRows()
        {
            dataTable.Clear();
        }

        /// <summary>
        /// A row still in the Added state is removed outright; any other stays in Rows marked
        /// Deleted, the case AddRow reads through the Original version.
        /// </summary>
        public void DeleteRow(string uid, string location)
        {
            DataRow row = dataTable.Rows.Find(new object[] { uid, location });
            if (row != null)
            {
                row.Delete();
            }
        }

        /// <summary>
        /// Only a differing location is written; Equals compares the stored object with the string,
        /// so DBNull counts as different. If (itemId, newLocation) already exists the assignment
        /// throws ConstraintException, which is logged and the old location kept.
        /// </summary>
        public void UpdateValue(string itemId, string location, string newLocation)
        {
            try
            {
                DataRow row = dataTable.Rows.Find(new object[] { itemId, location });
                if (row != null && !Equals(row[StringTable.Ќ()], newLocation))
                {
                    row[StringTable.Ќ()] = newLocation;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Г(), StringTable.М(), ex.Message);
            }
        }

        /// <summary>
        /// Writes nothing for the ReadStringAt2470Len8 source type or for ReadStringAt758Len8
        /// searched ByID. Otherwise the delimiter comes from the export client, with
        /// ReadStringAt2160Len2 used when it is empty, and filePath is created or overwritten in
        /// UTF-16 with a header of six column names (К and Н left out) and one Е()-formatted line
        /// per row. Errors are logged, not rethrown.
        /// </summary>
        public void WriteCsvFile()
        {
            ExportHostModel.ExportClient client = null;
            try
            {
                if (sourceType == StringTable.ReadStringAt2470Len8())
                {
                    return;
                }
                if (sourceType == StringTable.ReadStringAt758Len8() && taskSettings.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.ByID)
                {
                    return;
                }
                client = new ExportHostModel.ExportClient();
                string separator = client.GetListDelimiter();
                if (separator == string.Empty)
                {
                    separator = StringTable.ReadStringAt2160Len2();
                }
                using (FileStream stream = new FileStream(filePath, FileMode.Create))
                {
                    using (StreamWriter writer = new StreamWriter(stream, System.Text.Encoding.Unicode))
                    {
                        writer.WriteLine(String.Format(StringTable.Е(),
                        StringTable.Њ(), separator, StringTable.Ќ(),
                        separator, StringTable.Ж(), separator, StringTable.З(),
                        separator, StringTable.И(), separator, StringTable.Й()));
                        // An empty filter with a sort returns the current rows, deleted ones
                        // excluded, ordered by К, so lines follow the index AddRow assigned.
                        DataRow[] rows = dataTable.Select("", StringTable.К());
                        foreach (DataRow row in rows)
                        {
                            writer.WriteLine(String.Format(StringTable.Е(),
                            row[StringTable.Њ()].ToString(), separator, row[StringTable.Ќ()].ToString(),
                            separator, row[StringTable.Ж()].ToString(), separator, row[StringTable.З()].ToString(),
                            separator, row[StringTable.И()].ToString(), separator, row[StringTable.Й()].ToString()));
                        }
                        writer.Flush();
                        writer.Close();
                    }
                    stream.Close();
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Г(), StringTable.Л(), ex.Message);
            }
        }

        /// <summary>
        /// Reads batch of records
        /// </summary>
        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            SheetImporter.LoadPage(this, startIndex, count, closeConnection);
        }

        /// <summary>
        /// Gets the count of total record present in source file
        /// </summary>
        /// <returns></returns>
        public long CountRows()
        {
            // Uses its own connection, not the Connection property, built from the Б() path and
            // tableName, and returns the scalar from the В() command on TableName as a long. If no
            // file exists at that path, or the query fails, a plain Exception is thrown; the
            // connection is closed in finally either way.
            OleDbConnection dbConnection = null;
            OleDbCommand command = null;
            bool failed = false;
            string message = "";
            long count = 0;
            StringBuilder builder = new StringBuilder(ExportHostModel.ConnectionBuilder.GetConnectionString(StringTable.Б(), ref tableName));
            if (!File.Exists(StringTable.Б()))
            {
                failed = true;
            }
            else
            {
                try
                {
                    dbConnection = new OleDbConnection(builder.ToString());
                    dbConnection.Open();
                    count = 0;
                    command = new OleDbCommand();
                    command.Connection = dbConnection;
                    command.CommandText = String.Format(StringTable.В(), TableName);
                    count = Convert.ToInt64(command.ExecuteScalar());
                    command.Dispose();
                    command = null;
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Г(), StringTable.Д(), ex.Message);
                    failed = true;
                }
                finally
                {
                    if (dbConnection != null)
                    {
                        dbConnection.Close();
                        dbConnection.Dispose();
                        dbConnection = null;
                    }
                }
            }
            if (failed)
            {
                throw new Exception(message);
            }
            return count;
        }

        /// <summary>
        /// Both objects are nulled after release, so a repeated call does nothing; the first Open
        /// overload calls this in finally.
        /// </summary>
        public void CloseConnection()
        {
            if (Connection != null)
            {
                Connection.Close();
                Connection.Dispose();
                Connection = null;
            }
            if (DataAdapter != null)
            {
                DataAdapter.Dispose();
                DataAdapter = null;
            }
        }

        /// <summary>
        /// Probes the sheet by loading one row from index 0, then validates the columns,
        /// HTML-decodes their names and counts rows: through SheetReader.GetRowCount when the
        /// extension is exactly А() (ordinal, case-sensitive), otherwise through CountFilteredRows
        /// on the first column. If LoadPage returns false, the method still returns true with
        /// rowCount 0.
        /// </summary>
        public bool Open(string path, string sheetName, out long rowCount)
        {
            bool failed = false;
            string message = string.Empty;
            rowCount = 0;
            try
            {
                filePath = path;
                tableName = sheetName;
                if (dataTable != null)
                {
                    // The old table with the constructor's columns and key is discarded, so the
                    // checks below see only the columns that loading adds.
                    dataTable.Dispose();
                    dataTable = null;
                }
                dataTable = new DataTable();
                if (SheetImporter.LoadPage(this, 0, 1, false))
                {
                    if (dataTable.Columns.IndexOf(StringTable.Њ()) == -1)
                    {
                        message = StringTable.Ћ() + CryptoHelper.FilterFormatter.Quotes(filePath);
                        failed = true;
                    }
                    else if (taskSettings.FileOptions.ExportPhysicalFile && dataTable.Columns.IndexOf(StringTable.Ќ()) == -1)
                    {
                        message = StringTable.Ў() + CryptoHelper.FilterFormatter.Quotes(filePath);
                        failed = true;
                    }
                    if (!failed)
                    {
                        foreach (DataColumn column in dataTable.Columns)
                        {
                            // Decoding comes after the required-column checks, so those checks
                            // match the names as loaded.
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }

                        if (Path.GetExtension(path).Equals(StringTable.А()))
                        {
                            rowCount = DataReaders.SheetReader.GetRowCount(path, sheetName, ref message);
                        }
                        else
                        {
                            rowCount = SheetImporter.CountFilteredRows(this, dataTable.Columns[0].ColumnName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                failed = true;
                message = ex.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt22176Len24(), StringTable.Џ(), ex.Message);
            }
            finally
            {
                CloseConnection();
            }
            if (failed)
            {
                // The table is dropped, so Table returns null until the next load, and the
                // message, a missing-column text or the exception text, is thrown in a new
                // Exception.
                dataTable = null;
                throw new Exception(message);
            }
            return true;
        }

        /// <summary>
        /// Same validation as the overload above, but loads the whole sheet through LoadSheet
        /// without replacing the table first, counts no rows and does not call CloseConnection.
        /// </summary>
        public bool Open(string path, string sheetName)
        {
            bool failed = false;
            string message = string.Empty;
            try
            {
                filePath = path;
                tableName = sheetName;
                if (SheetImporter.LoadSheet(this))
                {
                    if (dataTable.Columns.IndexOf(StringTable.Њ()) == -1)
                    {
                        message = StringTable.Ћ() + CryptoHelper.FilterFormatter.Quotes(filePath);
                        failed = true;
                    }
                    else if (taskSettings.FileOptions.ExportPhysicalFile && dataTable.Columns.IndexOf(StringTable.Ќ()) == -1)
                    {
                        message = StringTable.Ў() + CryptoHelper.FilterFormatter.Quotes(filePath);
                        failed = true;
                    }
                    if (!failed)
                    {
                        foreach (DataColumn column in dataTable.Columns)
                        {
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                failed = true;
                message = ex.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt22176Len24(), StringTable.Џ(), ex.Message);
            }
            if (failed)
            {
                dataTable = null;
                throw new Exception(message);
            }
            return true;
        }
        #endregion Public Methods

        #region Properties

        public string TableName
        {
            get { return tableName; }
            set { tableName = value; }
        }

        public string FilePath
        {
            get { return filePath; }
            set { filePath = value; }
        }

        /// <summary>
        /// The setter lets other code swap the table; row editing then relies on the new table's
        /// primary key.
        /// </summary>
        public DataTable Table
        {
            get { return dataTable; }
            set { dataTable = value; }
        }

        /// <summary>
        /// Returns total row count
        /// </summary>
        /// <returns></returns>
        public long GetTotalRowCount()
        {
            // Counts through SheetImporter, unlike CountRows, which queries over its own
            // connection.
            return SheetImporter.CountRows(this);
        }

        #region OleDbConnection
        /// <summary>
        /// Gets or sets the OleDbConnection object used to
        /// interact with the data source.
        /// </summary>
        /// <value></value>
        public OleDbConnection Connection
        {
            get { return connection; }
            set { connection = value; }
        }
        #endregion


        #region OleDbDataAdapter
        /// <summary>
        /// Gets or sets the OleDbDataAdapter object used to
        /// interact with the data source.
        /// </summary>
        /// <value></value>
        public OleDbDataAdapter DataAdapter
        {
            get { return dataAdapter; }
            set
            {
                dataAdapter = value;
            }
        }

        #endregion
        #endregion Properties
    }
}
