/*
 * Holds the options and loaded content for an external metadata lookup file, named by a file and a
 * sheet, and checks that file through DataFileReader. A check stores the file and sheet, starts a
 * fresh _lookupTable, and asks DataFileReader to fill it through this object. It then checks the
 * table's columns and HTML-decodes their names. The paging members share the connection and
 * adapter fields, which CloseConnection releases. Every property carries XmlIgnore, so the XML
 * serializer writes only the public XmlAttribute fields and the Columns list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.OleDb;
using System.Xml.Serialization;
using System.Web;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.DocKIT.Controls
{
    [XmlType("LookupFileOptions", Namespace = "http://schemas.example/DocKIT2010/lookupfile/")]
    public class LookupDataFile : IDataFilePageable, IDataFileReadable
    {
        #region PrivateMembers_LookupFile

        [XmlIgnore]
        private DataTable _lookupTable;
        [XmlIgnore]
        private Boolean _ismappingTable;
        /// <summary>
        /// Connection and adapter used for page reads; they are exposed through Connection and
        /// Adapter and released by CloseConnection.
        /// </summary>
        private OleDbConnection _connectionPageRead;
        private OleDbDataAdapter _adapterPageRead;

       
        private string _fileName;
        private string _sheetName;
        
        /// <summary>
        /// Set only by the two-argument IsValidMetadataTable overload: true when the loaded table
        /// has a "Version Number" column.
        /// </summary>
        private bool _doesMetadataContainForDocumentVersions;
        
        #endregion
        #region FunctionMembers_LookupFile

        /// <summary>
        /// Collects the "Name" value of every row in _lookupTable, in row order; _lookupTable must
        /// not be null, which it is after a failed check.
        /// </summary>
        public ReadOnlyCollection<string> SelectedColumns()
        {
            List<string> availColumns = new List<string>();
            foreach (DataRow dr in _lookupTable.Rows)
            {
                availColumns.Add(dr["Name"].ToString());
            }
            return availColumns.AsReadOnly();
        }
        /// <summary>
        /// Checks the file from a one-row page, then counts its rows. It returns true or throws and
        /// never returns false. If the page read reports false, no check runs and the method
        /// returns true with recordCount still 0.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {
            Boolean isError = false;
            string error = string.Empty;
            recordCount = 0;
            _ismappingTable = false;

            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                // Disposing the previous table first keeps columns from an earlier file out of
                // this check.
                if (_lookupTable != null)
                {
                    _lookupTable.Dispose();
                    _lookupTable = null;
                }
                _lookupTable = new DataTable();

                
                    
                    // Requests one row from index 0 and passes false for closing the connection;
                    // the finally block below closes it instead.
                    if (DataFileReader.FillPage(this, 0, 1, false))
                    {
                        // These checks run on the raw column names, before decoding. Example: a
                        // sheet whose only column is "Path" fails the second check, while "Path"
                        // and "Title" pass.
                        if (_lookupTable.Columns.IndexOf("Path") == -1)
                        {
                            error = "No column with name 'Path' found in the metadata file";
                            isError = true;
                        }
                        else if (_lookupTable.Columns.Count == 1)
                        {
                            error = "External metadata file should contain more than one column.";
                            isError = true;
                        }

                        if (!isError)
                        {
                            foreach (DataColumn dc in _lookupTable.Columns)
                            {
                                // HTML-decodes each column name, so "R&amp;D" becomes "R&D".
                                dc.ColumnName = HttpUtility.HtmlDecode(dc.ColumnName); 
                            }
                            // Counts rows by the "Path" column.
                            recordCount = DataFileReader.GetRowCount((IDataFilePageable)this, "Path");
                        }
                    }
                
            }
            catch (Exception ex)
            {
                // Every exception becomes an error message and is logged. It is thrown again below
                // as a new Exception that carries only the message, so the original type and stack
                // trace are not kept.
                isError = true;
                error = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-LookUpDataFile", "IsValidMetadataTable", ex.Message);
                
            }
            finally
            {
                // Runs after success and after failure, so the page-read connection and adapter
                // are released either way.
                CloseConnection();
            }
            if (isError)
            {
                // Clears the table so a failed file leaves no partial content behind.
                _lookupTable = null;
                throw new Exception(error);
            }

            
            return true; 
        }
        
       

        /// <summary>
        /// Checks the file by filling it whole instead of by one page, and also records whether a
        /// "Version Number" column is present.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            Boolean isError = false;
            string error = string.Empty;
            _ismappingTable = false;
            try
            {
                 _fileName = metadataFile;
                 _sheetName = sheetName;
                _lookupTable = new DataTable();
                if (DataFileReader.Fill(this))
                {
                    if (_lookupTable.Columns.IndexOf("Path") == -1)
                    {
                        error = "No column with name 'Path' found in the metadata file";
                        isError = true;
                    }
                    else if (_lookupTable.Columns.Count == 1)
                    {
                        error = "External metadata file should contain more than one column.";
                        isError = true;
                    }

                    // Set even when a column check has failed, and computed from the names before
                    // they are HTML-decoded.
                    _doesMetadataContainForDocumentVersions =
                        !(_lookupTable.Columns.IndexOf("Version Number") == -1);

                    if (!isError)
                    {
                        foreach (DataColumn dc in _lookupTable.Columns)
                        {
                            dc.ColumnName = HttpUtility.HtmlDecode(dc.ColumnName); 
                        }
                    }
                }
                
            }
            catch (Exception ex)
            {
                isError = true;
                error = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-LookUpDataFile", "IsValidMetadataTable", ex.Message);
                
            }
            if (isError)
            {
                _lookupTable = null;
                throw new Exception(error);
            }


            return true;
        }
        #endregion
        #region Properties
        [XmlIgnore]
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
        [XmlIgnore]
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
        [XmlIgnore]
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

        [XmlIgnore]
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
        [XmlIgnore]
        public bool DoesMetadataContainForDocumentVersions
        {
            get
            {
                return _doesMetadataContainForDocumentVersions;
            }
        }

        #endregion
        #region IDataFileProvider Members

        /// <summary>
        /// Ignores Fill's result and always returns true; an exception from Fill reaches the
        /// caller.
        /// </summary>
        public bool Read()
        {
            DataFileReader.Fill(this);

            return true;
        }

       

        /// <summary>
        /// Exceptions are logged and swallowed, so a failed page read is not reported to the
        /// caller.
        /// </summary>
        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            try
            {
                DataFileReader.FillPage(this, startIndex, count, closeConnection);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-LookUpDataFile", "ReadPage", ex.Message);
                
            }
        }

        /// <summary>
        /// Closes and disposes the connection, then disposes the adapter, nulling each field; a
        /// second call finds both null and does nothing.
        /// </summary>
        public void CloseConnection()
        {
            if (_connectionPageRead != null)
            {
                _connectionPageRead.Close();
                _connectionPageRead.Dispose();
                _connectionPageRead = null;
            }
            if (_adapterPageRead != null)
            {
                _adapterPageRead.Dispose();
                _adapterPageRead = null;
            }
        }
        [XmlIgnore]
        public DataTable ContentTable
        {
            get
            {
                return _lookupTable;
            }
            set
            {
                _lookupTable = value;
            }
        }
        /// <summary>
        /// Returns -1 and sets errorMessage on failure; on success errorMessage stays empty.
        /// </summary>
        public long GetTotalRowCount(out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                // The cast selects the IDataFileReadable overload of GetRowCount, unlike the
                // "Path"-column count used during the check.
                return DataFileReader.GetRowCount((IDataFileReadable)this);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSettings-LookUpDataFile", "GetTotalRowCount", ex.Message);
                return -1;
            }
        }
        [XmlIgnore]
        public OleDbConnection Connection
        {
            get
            {
                return _connectionPageRead;
            }
            set
            {
                _connectionPageRead = value;
            }
        }

        [XmlIgnore]
        public OleDbDataAdapter Adapter
        {
            get
            {
                return _adapterPageRead;
            }
            set
            {
                _adapterPageRead = value;
            }
        }
        #endregion

        /// <summary>
        /// Public fields marked XmlAttribute are written as attributes of the LookupFileOptions
        /// element.
        /// </summary>
        [XmlAttribute]
        public UserIDQueryType MetadataUserIDQueryType = UserIDQueryType.None;
        [XmlAttribute]
        public string DateFormat = "";
        [XmlAttribute]
        public string TimeFormat = "";
        [XmlAttribute]
        public string MetadataFile = "";
        [XmlAttribute]
        public string MetadataSheet = "";
        /// <summary>
        /// Written as a MetadataColumns element with one MetadataColumn child per name.
        /// </summary>
        [XmlArrayItem("MetadataColumn"), XmlArray("MetadataColumns")]
        public List<string> Columns = new List<string>();

        private string _filterString = "";
        private string _fields = "*"; 

    }
}
