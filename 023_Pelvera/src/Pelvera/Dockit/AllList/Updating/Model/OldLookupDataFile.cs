using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.IO;
using System.Data;
using System.Data.OleDb;
using Pelvera.Common.AllListSettings;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.AllList.Updating.Model;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Web;
using System.Web.UI;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>
    /// Lookup file details.
    /// </summary>
    [XmlType("LookupFileOptions", Namespace = "http://schemas.pelvera.com/Dockit2010/lookupfile/")]
    public class OldLookupDataFile : IDataFilePageable, IDataFileReadable
    {
        /// <summary>
        /// Private fields are not serialized. The table, connection and adapter exist only at run
        /// time.
        /// </summary>
        [XmlIgnore]
        private DataTable _lookupTable;
        /// <summary>
        /// The connection and adapter stay open only between a FillPage call with startIndex 0 and
        /// CloseConnection. DataFileReader reaches them through the Connection and Adapter
        /// properties.
        /// </summary>
        private OleDbConnection _connectionPageRead;
        private OleDbDataAdapter _adapterPageRead;
        private string _filterString = "";
        /// <summary>
        /// Used as the select list in the query that DataFileReader formats.
        /// </summary>
        private string _fields = ListManagement.i.ч();
        private string _fileName;
        private string _sheetName;

        /// <summary>
        /// Gets columns in the collection which have been selected by the user to be imported as metadata.
        /// </summary>
        ///<returns>A collection of columns that have been selected by the user to be imported as metadata.</returns>
        public System.Collections.ObjectModel.ReadOnlyCollection<string> SelectedColumns()
        {
            List<string> selectedColumns = new List<string>();

            // Takes one value per row from the column named by ListManagement.i.ª(). Throws if no
            // table is loaded or that column is absent.
            foreach (DataRow selectedRow in _lookupTable.Rows)
            {
                selectedColumns.Add(selectedRow[ListManagement.i.ª()].ToString());
            }

            return selectedColumns.AsReadOnly();
        }

        /// <summary>
        /// Checks whether the metadata table is well formed or not.
        /// </summary>
        /// <param name="metadataFile">The metadata file path.</param>
        /// <param name="sheetName">The sheet name containing the metadata.</param>
        /// <param name="recordCount">The number of metadata records.</param>
        /// <returns>true is the metadata file is valid; otherwise, false.</returns>
        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {
            bool hasErrorsOccurred = false;
            string errorMessage = string.Empty;
            recordCount = 0;
            try
            {
                // Stored first because FillPage reads the path and sheet through FileName and
                // SheetName.
                _fileName = metadataFile;
                _sheetName = sheetName;
                if (_lookupTable != null)
                {
                    _lookupTable.Dispose();
                    _lookupTable = null;
                }
                // A fresh table makes sure columns from an earlier file do not carry over into
                // this check.
                _lookupTable = new DataTable();

                // Reads only the first record (start 0, count 1) to get the columns. The
                // connection is kept open for the row count below.
                if (DataFileReader.FillPage(this, 0, 1, false))
                {
                    // The required column must exist, with at least one other column beside it. A
                    // table holding only that column is rejected.
                    if (_lookupTable.Columns.IndexOf(ListManagement.i.е()) == -1)
                    {
                        errorMessage = ListManagement.i.є();
                        hasErrorsOccurred = true;
                    }
                    else if (_lookupTable.Columns.Count == 1)
                    {
                        errorMessage = ListManagement.i.ѕ();
                        hasErrorsOccurred = true;
                    }
                    // This flag is set even when validation fails, and it is checked against the
                    // column names before they are HTML-decoded.
                    _doesMetadataContainForDocumentVersions = (_lookupTable.Columns.IndexOf(
                                                              ListManagement.i.ђ()) == -1) ? false : true;

                    if (!hasErrorsOccurred)
                    {
                        foreach (DataColumn col in _lookupTable.Columns)
                        {
                            // Names are decoded only after the checks, so the required and version
                            // columns are looked up under their names as read.
                            col.ColumnName = HttpUtility.HtmlDecode(col.ColumnName);
                        }
                        // Counts by the required column over the still-open connection. The
                        // finally block below then closes it.
                        recordCount = DataFileReader.GetRowCount(this, ListManagement.i.е());
                    }
                }
            }
            catch (Exception exp)
            {
                hasErrorsOccurred = true;
                errorMessage = exp.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.щ(), ListManagement.i.и(), exp.Message);
            }
            finally
            {
                // Runs on every path, including a failure inside FillPage.
                CloseConnection();
            }

            if (hasErrorsOccurred)
            {
                // On failure the table is dropped, so SelectedColumns and ContentTable do not
                // expose a partly checked file.
                _lookupTable = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        /// <summary>
        /// Checks whether the metadata table is well formed or not.
        /// </summary>
        /// <param name="metadataFile">The metadata file path.</param>
        /// <param name="sheetName">The sheet name containing the metadata.</param>
        /// <returns>true is the metadata file is valid; otherwise, false.</returns>
        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            bool hasErrorsOccurred = false;
            string errorMessage = string.Empty;

            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                // Loads the whole file and gives no record count. _lookupTable is replaced
                // first, so Fill does not add rows to a table already loaded.
                _lookupTable = new DataTable();
                if (DataFileReader.Fill(this))
                {
                    if (_lookupTable.Columns.IndexOf(ListManagement.i.е()) == -1)
                    {
                        errorMessage = ListManagement.i.є();
                        hasErrorsOccurred = true;
                    }
                    else if (_lookupTable.Columns.Count == 1)
                    {
                        errorMessage = ListManagement.i.ѕ();
                        hasErrorsOccurred = true;
                    }
                    _doesMetadataContainForDocumentVersions = (_lookupTable.Columns.IndexOf(
                                                              ListManagement.i.ђ()) == -1) ? false : true;

                    if (!hasErrorsOccurred)
                    {
                        foreach (DataColumn col in _lookupTable.Columns)
                        {
                            col.ColumnName = HttpUtility.HtmlDecode(col.ColumnName);
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                hasErrorsOccurred = true;
                errorMessage = exp.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.щ(), ListManagement.i.и(), exp.Message);
            }

            if (hasErrorsOccurred)
            {
                _lookupTable = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        /// <summary>
        /// The file name (Including path) of the lookup/metadata file.
        /// </summary>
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

        /// <summary>
        /// File sheet where metadata is configured.
        /// </summary>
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

        ///<summary>
        /// Filter string.
        ///</summary>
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

        ///<summary>
        /// Fields.
        ///</summary>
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

        #region Metadata

        #region Public variables

        [XmlAttribute]
        public UserIDQueryType MetadataUserIDQueryType = UserIDQueryType.LookupID;

        [XmlAttribute]
        public string DateFormat = "";

        [XmlAttribute]
        public string TimeFormat = "";

        /// <summary>
        /// MetadataFile and MetadataSheet are the saved values, while FileName and SheetName are
        /// the runtime ones. Nothing in this class copies one pair to the other.
        /// </summary>
        [XmlAttribute]
        public string MetadataFile = "";

        [XmlAttribute]
        public string MetadataSheet = "";

        [XmlAttribute]
        public MetadataOptions MetadataOption = MetadataOptions.ImportAll;

        [XmlArray("MetadataColumns")]
        [XmlArrayItem("MetadataColumn")]
        public List<string> Columns = new List<string>();

        private bool _doesMetadataContainForDocumentVersions;

        ///<summary>
        /// Does metadata contain versions also.
        ///</summary>
        [XmlIgnore]
        public bool DoesMetadataContainForDocumentVersions
        {
            get
            {
                return _doesMetadataContainForDocumentVersions;
            }
        }

        ///<summary>
        /// Reads metadata records from metadata file.
        ///</summary>
        ///<returns>true if the records were retrieved successfully; otherwise, false.</returns>
        public bool Read()
        {
            // Always returns true. A failure inside Fill surfaces as an exception.
            DataFileReader.Fill(this);
            return true;
        }

        #endregion Public variables

        #endregion Metadata

        #region IDataFilePageable Members

        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            try
            {
                // Errors are logged and not rethrown, so callers get no failure signal from this
                // method.
                DataFileReader.FillPage(this, startIndex, count, closeConnection);
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.щ(), ListManagement.i.й(), exp.Message);
            }
        }

        public void CloseConnection()
        {
            if (_connectionPageRead != null)
            {
                // The connection is closed before the adapter that uses it is disposed. Both are
                // nulled, so a repeat call does nothing and the next FillPage from 0 starts
                // afresh.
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

        #endregion

        #region IDataFileReadable Members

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
        /// Gets the total row count in the file.
        /// </summary>
        /// <param name="errorMessage">The error message, if any occurred.</param>
        /// <returns>The total row count in the file , If the function fails to gets the row count the function returns -1.</returns>
        public long GetTotalRowCount(out string errorMessage)
        {
            errorMessage = string.Empty;

            try
            {
                // Returns -1 on failure, with the reason passed back through errorMessage.
                return DataFileReader.GetRowCount(this);
            }
            catch (Exception oExp)
            {
                errorMessage = oExp.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.щ(), ListManagement.i.д(), oExp.Message);
                return -1;
            }
        }

        #endregion

        #region "Properties"

        [XmlIgnore]
        public OleDbConnection Connection
        {
            get { return _connectionPageRead; }
            set { _connectionPageRead = value; }
        }

        [XmlIgnore]
        public OleDbDataAdapter Adapter
        {
            get { return _adapterPageRead; }
            set { _adapterPageRead = value; }
        }

        #endregion
    }
}
