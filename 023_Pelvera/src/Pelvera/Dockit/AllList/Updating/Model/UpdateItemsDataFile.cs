/*
 * Keeps a list of rows for an update task in an in-memory DataTable, fills it from a data file
 * through DataFileReader, and writes it back as a delimited Unicode text file. The constructor
 * builds four columns and, for two task types, makes the second column the primary key that Add
 * and Remove search by. Read, ReadPage, GetTotalRowCount and both IsValidMetadataTable overloads
 * pass this object to DataFileReader, which can reach the file name, sheet, filter, field list,
 * connection, adapter and table through the public properties. CloseConnection releases whatever
 * connection and adapter those properties hold.
 */
using Microsoft.SharePoint.Client;
using System;
using System.IO;
using System.Text;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting;
using System.Data;
using System.Data.OleDb;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.InputOutput;
using Pelvera.Windows.Application.Logging;
using System.Web;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.Dockit.AllList.Updating.Model
{
   
    /// <summary>
    /// One table backs both the paging and whole-file interfaces, so a validation call replaces the
    /// same table that Add, Remove and the save methods work on.
    /// </summary>
    public class UpdateItemsDataFile : IDataFilePageable, IDataFileReadable
    {
        private string _fileName;

        private string _sheetName;

        private string _taskType;

        private string _filterString;

        private string _fields;

        /// <summary>
        /// Replaced wholesale by IsValidMetadataTable and the ContentTable setter, which drops the
        /// columns and primary key built in the constructor.
        /// </summary>
        private DataTable _dataTable;

        /// <summary>
        /// Read returns early when this is set; the constructor starts it false.
        /// </summary>
        private bool _isDataRead;

        /// <summary>
        /// Held open across calls when FillPage is asked not to close it; released only by
        /// CloseConnection.
        /// </summary>
        private OleDbConnection _connection;

        private OleDbDataAdapter _adapter;

        
        public enum MoveItemOptions
        {
            MoveFirst,
            MovePrevious,
            MoveNext,
            MoveLast
        }

        internal UpdateItemsDataFile(string taskType)
        {
            _taskType = taskType;
            _isDataRead = false;
            _dataTable = new DataTable();
            _filterString = string.Empty;
            _fields = ListManagement.i.ч();
 
            // The first column holds doubles and is marked MappingType.Hidden; its values set row
            // order for Add and both save methods.
            _dataTable.Columns.Add(new DataColumn(ListManagement.i.р(), typeof(double), "",MappingType.Hidden));
            _dataTable.Columns.Add(new DataColumn(ListManagement.i.е(), typeof(string)));
            _dataTable.Columns.Add(new DataColumn(ListManagement.i.о(), typeof(string)));
            _dataTable.Columns.Add(new DataColumn(ListManagement.i.п(), typeof(string)));
       
          
            // Only these two task types get a primary key; without one Rows.Find has no key to
            // search and throws.
            if (_taskType == ListManagement.i.к() || _taskType == ListManagement.i.л())
            {
                _dataTable.Columns[ListManagement.i.р()].AutoIncrement = true;
                _dataTable.PrimaryKey = new DataColumn[] { _dataTable.Columns[ListManagement.i.е()] };
            }
        }

        #region IDataFilePageable and IDataFileReadable Members
        public string SheetName
        {
            get
            {
                return _sheetName;
            }
            set
            {
                _sheetName = value;
            }
        }

        public bool Read()
        {
            if (_isDataRead)
                return true;

            // Numbering is switched on only while DataFileReader fills the table, so loaded rows
            // can get increasing values, then switched off again.
            _dataTable.Columns[ListManagement.i.р()].AutoIncrement = true;
            DataFileReader.Fill(this);
            _dataTable.Columns[ListManagement.i.р()].AutoIncrement = false;
          
            return true;
        }

        public string FilterString
        {
            get
            {
                return _filterString;
            }
            set
            {
                _filterString = value;
            }
        }

        public string Fields
        {
            get
            {
                return _fields;
            }
            set
            {
                _fields = value;
            }
        }

        public bool Add(string DestinationPath, string ReferenceValue,string ActionValue)
        {

            // Looks the path up in the primary-key column; a match means the path is already
            // listed.
            DataRow drExisting = _dataTable.Rows.Find(new object[] { DestinationPath });

           
            
            // An empty table starts at 1; otherwise the next value is the last row's value plus
            // one, so a last row of 5 gives 6.
            double indexValue=_dataTable.Rows.Count==0?1:0;
            DataRow dr;
            if(indexValue==0)
            {
                dr=_dataTable.Rows[_dataTable.Rows.Count-1];
                // A row deleted through Remove has no Default version and reading it would throw,
                // so its Original value is used; a deleted last row of 5 still gives 6.
                if (dr.RowState== DataRowState.Deleted)
                {
                    indexValue = Convert.ToDouble(dr[ListManagement.i.р(), DataRowVersion.Original]) + 1; 
                }
                else
                {
                    indexValue =Convert.ToDouble( dr[ListManagement.i.р(), DataRowVersion.Default]) + 1; 
                }
            }
 
            // A duplicate path returns false and leaves the table unchanged, though the next index
            // was already computed.
            if (drExisting == null)
            {
                drExisting = _dataTable.NewRow();
                drExisting[ListManagement.i.р()] = indexValue;
                drExisting[ListManagement.i.е()] = DestinationPath;
                drExisting[ListManagement.i.о()] = ReferenceValue;
                drExisting[ListManagement.i.п()] = ActionValue;
                _dataTable.Rows.Add(drExisting);
                return true;
            }
            return false;
        }

        public void Clear()
        {
            // Removes every row but keeps the columns and key, so the next Add starts again at 1.
            _dataTable.Clear();
        }

        public void Remove(string destinationPath)
        {
            DataRow drExisting = _dataTable.Rows.Find(new object[] { destinationPath });
            if (drExisting != null)
            {
                // Marks the row Deleted, or removes it outright if it was added since the last
                // AcceptChanges; deleted rows stay in Rows, which is why Add checks RowState.
                drExisting.Delete();
            }
        }

        public void Save()
        {

            try
            {
                // Other task types return without writing anything.
                if (_taskType != ListManagement.i.к() && _taskType != ListManagement.i.л())
                    return;

                string csvTextDelimiter = Product.JetTextDelimiter;
                // Falls back to a fixed delimiter when the product setting is empty.
                if (csvTextDelimiter == string.Empty)
                    csvTextDelimiter = ListManagement.i.м();

                // FileMode.Create overwrites any existing file at _fileName.
                using (FileStream fileStream = new FileStream(_fileName, FileMode.Create))
                {
                    using (StreamWriter writer = new StreamWriter(fileStream, Encoding.Unicode))
                    {
                        writer.WriteLine(string.Format(ListManagement.i.у(), ListManagement.i.ф(), csvTextDelimiter, ListManagement.i.е()));
                        // Select with an empty filter returns current rows only, so rows removed
                        // through Remove are skipped, and sorts them ascending by the first
                        // column.
                        foreach (DataRow rowItem in _dataTable.Select("", ListManagement.i.р()))
                        {
                            writer.WriteLine(string.Format(ListManagement.i.у(), rowItem[ListManagement.i.ф()].ToString(), csvTextDelimiter, rowItem[ListManagement.i.е()].ToString()));
                        }
                        writer.Flush();
                        writer.Close();
                    }
                    fileStream.Close();
                }
            }
            catch (Exception ex)
            {
                // Failures are only logged, not rethrown, so the caller cannot tell that the file
                // was not written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.с(), ListManagement.i.т(), ex.Message);
            }
        }

        public void SaveUpdateItems()
        {
            try
            {
                if(_taskType!= ListManagement.i.к() && _taskType != ListManagement.i.л())
                    return;

                string csvTextDelimiter = Product.JetTextDelimiter;
                if (csvTextDelimiter == string.Empty)
                    csvTextDelimiter = ListManagement.i.м();

                using (FileStream fileStream = new FileStream(_fileName, FileMode.Create))
                {
                    using (StreamWriter writer = new StreamWriter(fileStream, Encoding.Unicode))
                    {
                        // Writes a header of the three data column names, then one line per
                        // current row in the same order, joined by the delimiter.
                        writer.WriteLine(string.Format(ListManagement.i.н(),ListManagement.i.е(), csvTextDelimiter, ListManagement.i.о(), csvTextDelimiter, ListManagement.i.п()));
                        foreach (DataRow rowItem in _dataTable.Select("", ListManagement.i.р()))
                        {
                            writer.WriteLine(string.Format(ListManagement.i.н(), rowItem[ListManagement.i.е()].ToString(), csvTextDelimiter, rowItem[ListManagement.i.о()].ToString(), csvTextDelimiter, rowItem[ListManagement.i.п()].ToString()));
                           
                        }
                        writer.Flush();
                        writer.Close();
                    }
                    fileStream.Close();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.с(), ListManagement.i.т(), ex.Message);
            }
        }
 
        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            try
            {
                // Errors from the page read are logged and swallowed, leaving the table as
                // DataFileReader left it.
                DataFileReader.FillPage(this, startIndex, count, closeConnection);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.г(), ListManagement.i.й(), ex.Message);
            }
        }

        /// <summary>
        /// Closes and disposes each resource and nulls the field, so a second call does nothing.
        /// </summary>
        public void CloseConnection()
        {
            if (_connection != null)
            {
                _connection.Close();
                _connection.Dispose();
                _connection = null;

            }
            if (_adapter != null)
            {
                _adapter.Dispose();
                _adapter = null;
            }
        }

        /// <summary>
        /// Returns true or throws; it never returns false, and recordCount stays 0 when reading
        /// fails.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile,string sheetName, out long recordCount)
        {
            bool isSchemaNotRead = false;
            string message = string.Empty;
            recordCount = 0;
            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                if (_dataTable != null)
                {
                    _dataTable.Dispose();
                    _dataTable = null;
                }

                // The fresh table has none of the constructor's columns or primary key; its schema
                // comes from the file.
                _dataTable = new DataTable();

                // Reads one row from index 0 and keeps the connection open so the row count below
                // can reuse it.
                if (DataFileReader.FillPage(this, 0, 1, false))
                {
                    // The file must contain the same column that Add uses as its key, or
                    // validation fails with the file name in the message.
                    if (_dataTable.Columns.IndexOf(ListManagement.i.е()) == -1)
                    {
                        message = ListManagement.i.ж() + StringFormat.Quotes(_fileName);
                        isSchemaNotRead = true;
                    }

                    if (!isSchemaNotRead)
                    {
                        foreach (DataColumn columnItem in _dataTable.Columns)
                            columnItem.ColumnName = HttpUtility.HtmlDecode(columnItem.ColumnName);
                    }
                    // Counts rows using the first column's name; this runs even when the column
                    // check failed, and the exception is thrown afterwards anyway.
                    recordCount = DataFileReader.GetRowCount(this, _dataTable.Columns[0].ColumnName);
                }
            }
            catch (Exception ex)
            {
                isSchemaNotRead = true;
                message = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.з(), ListManagement.i.и(), ex.Message);
            }

            finally
            {
                // Runs on success and on failure, so the connection kept open above is always
                // released.
                CloseConnection();
            }

            if (isSchemaNotRead)
            {
                // The table is nulled before throwing, so ContentTable returns null after a failed
                // validation.
                _dataTable = null;
                throw new Exception(message);
            }
            return true;
        }

        /// <summary>
        /// Reads the whole file with Fill instead of one page and reports no record count; no
        /// CloseConnection call follows here.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            bool isSchemaNotRead = false;
            string message = string.Empty;

            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                _dataTable = new DataTable();
                if (DataFileReader.Fill(this))
                {
                    if (_dataTable.Columns.IndexOf(ListManagement.i.е()) == -1)
                    {
                        message = ListManagement.i.ж() + StringFormat.Quotes(_fileName);
                        isSchemaNotRead = true;
                    }

                    if (!isSchemaNotRead)
                    {
                        foreach (DataColumn columnItem in _dataTable.Columns)
                            columnItem.ColumnName = HttpUtility.HtmlDecode(columnItem.ColumnName);
                    }
                }
            }
            catch (Exception ex)
            {
                isSchemaNotRead = true;
                message = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.з(), ListManagement.i.и(), ex.Message);
            }

            if (isSchemaNotRead)
            {
                _dataTable = null;
                throw new Exception(message);
            }
            return true;
        }

        public string FileName
        {
            get
            {
                return _fileName;
            }
            set
            {
                _fileName = value;
            }
        }

        public DataTable ContentTable
        {
            get
            {
                return _dataTable;
            }
            // Replacing the table also replaces its key; Add and Remove need the new table to have
            // a primary key.
            set
            {
                _dataTable = value;
            }
        }

        public long GetTotalRowCount(out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                return DataFileReader.GetRowCount(this);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.г(), ListManagement.i.д(), ex.Message);
                // Returns -1 as the failure value, with the exception message in errorMessage.
                return -1;
            }
        }

        public OleDbConnection Connection
        {
            get
            {
                return _connection;
            }
            set
            {
                _connection = value;
            }
        }

        public OleDbDataAdapter Adapter
        {
            get
            {
                return _adapter;
            }
            set
            {
                _adapter = value;
            }
        }
        #endregion
    }
}
