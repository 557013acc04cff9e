using System;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Common.SystemHelper;
using Pelvera.DocKIT.AllList.Updating.Common;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using System.Data.OleDb;
using System.Data;
using System.Collections.Generic;
using Pelvera.DocKIT.AllList.Updating.Common.CSV;
using Pelvera.DocKIT.AllList.Updating.Common.Excel;
using Pelvera.DocKIT.AllList.Updating.Common.DataType;
using System.Collections.ObjectModel;
using System.Web;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// Represents the LookupData file.
    /// </summary>
    [XmlType("LookupFileOptions",
        Namespace = "http://schemas.pelvera.com/DocKIT2010/lookupfile/")]
    public partial class LookupDataFile : ReplacementDataFile, ICSVManager
    {
        #region MEMBERS

        /// <summary>
        /// Represents the user query type.
        /// </summary>
        [XmlAttribute]
        public UserIDQueryType MetadataUserIDQueryType = UserIDQueryType.Domain;

        /// <summary>
        /// Represents the mapping option.
        /// </summary>
        [XmlAttribute]
        public MappingOptions MappingOption;

        /// <summary>
        /// Represents the date format.
        /// </summary>
        [XmlAttribute]
        public string DateFormat = "";

        /// <summary>
        /// Represents the time format.
        /// </summary>
        [XmlAttribute]
        public string TimeFormat = "";

        /// <summary>
        /// Represents the template name.
        /// </summary>
        [XmlAttribute]
        public string TemplateName = "";

        /// <summary>
        /// Represents the user template name.
        /// </summary>
        [XmlAttribute]
        public string UserTemplateName = "";

        /// <summary>
        /// Represents the domain template name.
        /// </summary>
        [XmlAttribute]
        public string DomainTemplateName = "";

        /// <summary>
        /// Represents the metadata file.
        /// </summary>
        [XmlAttribute]
        public string MetadataFile = "";

        /// <summary>
        /// Represents the metadata sheet.
        /// </summary>
        [XmlAttribute]
        public string MetadataSheet = "";

        /// <summary>
        /// Represents the metadata option.
        /// </summary>
        [XmlAttribute]
        public MetadataOptions MetadataOption = MetadataOptions.ImportAll;

        /// <summary>
        /// Represents the metadata column.
        /// </summary>
        [XmlArrayItem("MetadataColumn")]
        [XmlArray("MetadataColumns")]
        public List<string> Columns = new List<string>();

        /// <summary>
        /// These tables, the connection and the query are runtime state only and are never written
        /// to the settings XML.
        /// </summary>
        [XmlIgnore]
        private DataTable _table;
        [XmlIgnore]
        private DataTable _propertyFilterTable;
        [XmlIgnore]
        private bool _isPropertyFilter = false;
        private string _lookupFile;
        private string _lookupFileSheetName;
        private bool _hasFilterColumn;
        private string _tableName = "";
        /// <summary>
        /// Queries start with no filter until SelectQuery is assigned.
        /// </summary>
        private string _selectQuery = Labels.NoFilterString;

        private OleDbConnection _connection;
        private OleDbDataAdapter _adapter;

        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// Represents the process to get the Lookup File Columns.
        /// </summary>
        /// <returns>Retuns the lookup file columns.</returns>
        public ReadOnlyCollection<string> GetColumns()
        {
            List<string> columns = new List<string>();

            // This throws if ReadData has not filled _table, or if the table has no field-name
            // column.
            foreach (DataRow columnRow in _table.Rows)
            {
                columns.Add(columnRow[Consts.FILED_NAME].ToString());
            }
            return columns.AsReadOnly();
        }

        /// <summary>
        /// Reads the lookup data.
        /// </summary>
        /// <param name="lookupFile">The lookup file.</param>
        /// <param name="sheetName">The lookup file sheet name.</param>
        /// <param name="rowCount">The row count</param>
        /// <returns>True if successful otherwise false.</returns>
        public bool ReadData(string lookupFile, string sheetName, out long rowCount)
        {
            bool isError = false;
            string errorMessage = String.Empty;

            rowCount = 0;

            // Table refers to the main table again.
            _isPropertyFilter = false;

            try
            {
                _lookupFile = lookupFile;
                _lookupFileSheetName = sheetName;

                // Any table from an earlier read is disposed before a new one replaces it.
                if (_table != null)
                {
                    _table.Dispose();
                    _table = null;
                }

                _table = new DataTable();

                // Only one row from index 0 is loaded, which is enough to check the headers. If
                // PopulateReader returns false, the method still returns true.
                if (this.PopulateReader(0, 1, false))
                {
                    // An ID column is required, and a file that has only the ID column is also
                    // rejected.
                    if (_table.Columns.IndexOf(Consts.CSV_ID) == -1)
                    {
                        errorMessage = Consts.ID_ERROR;
                        isError = true;
                    }
                    else
                    {
                        if (_table.Columns.Count == 1)
                        {
                            errorMessage = Consts.IDFIELD_ONLY;
                            isError = true;
                        }
                    }

                    // The filters column is optional. Its presence is recorded even when
                    // validation fails.
                    _hasFilterColumn = _table.Columns.IndexOf(Consts.ATT_FILTERS) == -1 ? false : true;

                    if (!isError)
                    {
                        foreach (DataColumn column in _table.Columns)
                        {
                            // Header names are HTML-decoded only after the checks, so the ID and
                            // filters checks run against the raw header names.
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }

                        // The row count is taken from the ID column of the whole file, not from
                        // the single row loaded.
                        rowCount = this.GetRowCount(Consts.CSV_ID);
                    }
                }
            }
            catch (Exception e)
            {
                isError = true;
                errorMessage = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_LOOKUPDATAFILE, Consts.STR_READDATA, e.Message);
            }
            finally
            {
                // The connection is closed even after a failure. The other ReadData overload does
                // not close it.
                CloseConnection();
            }

            if (isError)
            {
                // On any error the table is cleared and the message is thrown again as a plain
                // Exception, so callers never receive a false return.
                _table = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        /// <summary>
        /// Gets the lookup data from lookup file.
        /// </summary>
        /// <param name="lookupFile">The lookup file.</param>
        /// <param name="sheetName">The lookup file sheet name.</param>
        /// <returns>True if successful otherwise false.</returns>
        public bool ReadData(string lookupFile, string sheetName)
        {
            bool isError = false;
            string errorMessage = String.Empty;

            _isPropertyFilter = false;

            try
            {
                _lookupFile = lookupFile;
                _lookupFileSheetName = sheetName;

                // This overload loads every row at once.
                if (this.PopulateReader())
                {
                    if (_table.Columns.IndexOf(Consts.CSV_ID) == -1)
                    {
                        errorMessage = Consts.ID_ERROR;
                        isError = true;
                    }
                    else
                    {
                        if (_table.Columns.Count == 1)
                        {
                            errorMessage = Consts.IDFIELD_ONLY;
                            isError = true;
                        }
                    }

                    _hasFilterColumn = _table.Columns.IndexOf(Consts.ATT_FILTERS) == -1 ? false : true;

                    if (!isError)
                    {
                        foreach (DataColumn column in _table.Columns)
                        {
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }
                    }

                }
            }
            catch (Exception e)
            {
                isError = true;
                errorMessage = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_LOOKUPDATAFILE, Consts.STR_READDATA, e.Message);
            }

            if (isError)
            {
                _table = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        /// <summary>
        /// Gets the property filter data from lookup file.
        /// </summary>
        /// <param name="lookupFile">The lookup file.</param>
        /// <param name="sheetName">The lookup file sheet name.</param>
        /// <returns>True if successful otherwise false.</returns>
        public bool ReadPropertyFilterData(string lookupFile, string sheetName)
        {
            bool isError = false;
            string errorMessage = String.Empty;
            // From here on, Table reads and writes _propertyFilterTable instead of the main table.
            _isPropertyFilter = true;

            try
            {
                _lookupFile = lookupFile;
                _lookupFileSheetName = sheetName;

                if (this.PopulateReader())
                {
                    // The required columns are checked in this order, and only the first missing
                    // one is reported.
                    if (_propertyFilterTable.Columns.IndexOf(Consts.ATTRIBUTE) == -1)
                    {
                        errorMessage = Consts.ATTRIBUTE_ERROR;
                        isError = true;
                    }
                    else if (_propertyFilterTable.Columns.IndexOf(Consts.VALUE) == -1)
                    {
                        errorMessage = Consts.VALUE_ERROR;
                        isError = true;
                    }
                    else if (_propertyFilterTable.Columns.IndexOf(Consts.CATEGORY) == -1)
                    {
                        errorMessage = Consts.CATEGORY_ERROR;
                        isError = true;
                    }
                    else if (_propertyFilterTable.Columns.IndexOf(Consts.OPERATOR) == -1)
                    {
                        errorMessage = Consts.OPERATOR_ERROR;
                        isError = true;
                    }

                    _hasFilterColumn = _propertyFilterTable.Columns.IndexOf(Consts.ATT_FILTERS) == -1 ? false : true;

                    if (!isError)
                    {
                        foreach (DataColumn column in _propertyFilterTable.Columns)
                        {
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                isError = true;
                errorMessage = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_LOOKUPDATAFILE, Consts.STR_READPROPERTYDATA, e.Message);
            }

            if (isError)
            {
                // On error only the property-filter table is cleared, and the Table property keeps
                // pointing at it.
                _propertyFilterTable = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        #endregion

        #region PROPERTIES

        /// <summary>
        /// Gets and sets the lookup file.
        /// </summary>
        /// <value>The lookup file.</value>
        [XmlIgnore]
        public string Lookupfile
        {
            get
            {
                return _lookupFile;
            }
            set
            {
                _lookupFile = value;
            }
        }

        /// <summary>
        /// Gets and sets the lookup file sheet name.
        /// </summary>
        /// <value>The lookup file sheet name.</value>
        [XmlIgnore]
        public string LookupfileSheetName
        {
            get
            {
                return _lookupFileSheetName;
            }
            set
            {
                _lookupFileSheetName = value;
            }
        }

        /// <summary>
        /// Gets and sets the table name.
        /// </summary>
        /// <value>The table name.</value>
        [XmlIgnore]
        public string TableName
        {
            get
            {
                return _tableName;
            }
            set
            {
                _tableName = value;
            }
        }

        /// <summary>
        /// Gets and sets the select query.
        /// </summary>
        [XmlIgnore]
        public string SelectQuery
        {
            get
            {
                return _selectQuery;
            }
            set
            {
                _selectQuery = value;
            }
        }

        /// <summary>
        /// Returns whether the read data holds a filters column.
        /// </summary>
        [XmlIgnore]
        public bool HasFilterColumn
        {
            get
            {
                return _hasFilterColumn;
            }
        }

        #endregion

        #region ICSVManager Members

        /// <summary>
        /// Reads this instance.
        /// </summary>
        /// <returns>True if pass otherwise false.</returns>
        public bool Read()
        {
            // The result of PopulateReader is ignored, so this always returns true.
            PopulateReader();
            return true;
        }

        /// <summary>
        /// Reads the page.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <param name="count">The count.</param>
        /// <param name="closeConnection">if set to <c>true</c> [close connection].</param>
        public void ReadPage(int startIndex, int count, bool closeConnection)
        {
            try
            {
                // Read failures are logged and swallowed, so a failed page simply leaves the table
                // as it was.
                PopulateReader(startIndex, count, closeConnection);
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_LOOKUPDATAFILE, Consts.STR_READPAGE, e.Message);
            }
        }

        /// <summary>
        /// Closes the connection.
        /// </summary>
        public void CloseConnection()
        {
            // This is safe to call more than once, because each resource is set to null after it
            // is disposed.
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
        /// Gets and sets the data table.
        /// </summary>
        /// <value>The data table.</value>
        [XmlIgnore]
        public DataTable Table
        {
            get
            {
                // The _isPropertyFilter flag chooses the table. It is set by the last ReadData or
                // ReadPropertyFilterData call.
                if (_isPropertyFilter)
                {
                    return this._propertyFilterTable;
                }
                else
                {
                    return this._table;
                }
            }
            set
            {
                if (_isPropertyFilter)
                {
                    this._propertyFilterTable = value;
                }
                else
                {
                    this._table = value;
                }
            }
        }

        /// <summary>
        /// Gets the total row count of the lookup file.
        /// </summary>
        /// <param name="errorMessage">The error message.</param>
        /// <returns>The row count, or -1 on failure.</returns>
        public long GetTotalRowCount(out string errorMessage)
        {
            errorMessage = string.Empty;

            try
            {
                // Failures are reported as -1 along with the message, instead of being thrown.
                return ((ICSVManager)this).GetRowCount();
            }
            catch (Exception e)
            {
                errorMessage = e.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Consts.STR_LOOKUPDATAFILE, Consts.STR_GETTOTALROWCOUNT, e.Message);
                return -1;
            }
        }

        /// <summary>
        /// Gets and sets the connection.
        /// </summary>
        [XmlIgnore]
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
        /// <summary>
        /// Gets and sets the adapter.
        /// </summary>
        [XmlIgnore]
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
