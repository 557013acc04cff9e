using System;
using System.Data;
using System.Data.OleDb;
using System.Xml.Serialization;  
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using System.Web;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;


namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// Lookup File Options (.XML)
    /// </summary>
    [XmlTypeAttribute(Namespace = "http://schemas.vendor.example/xplica2010/lookupfile/", TypeName = "LookupFileOptions")]
    public class LookupDataFile : IDataFilePageable, IDataFileReadable
    {
        /// <summary>
        /// Indicates the MetadataUserIDQueryType.  The values for MetadataUserIDQueryType are 
        /// defined in Pelvera.SharePoint.Remoting.RequestManagement namespace.        
        /// </summary>
        [XmlAttribute]
        public UserIDQueryType MetadataUserIDQueryType = UserIDQueryType.WhenNeeded;

        /// <summary>
        /// Date format.
        /// </summary>
        [XmlAttribute]
        public string DateFormat = "";


        /// <summary>
        /// Time format.
        /// </summary>
        [XmlAttribute]
        public string TimeFormat = "";
        
       
        /// <summary>
        /// Import User Template Name
        /// </summary>
        [XmlAttribute]
        public string UserTemplateName = "";

        /// <summary>
        /// Mapped User Name
        /// </summary>
        [XmlAttribute]
        public string MappedUserName = "";

        /// <summary>
        /// Map to Running User
        /// </summary>
        [XmlAttribute]
        public bool MapToRunningUser = true;

        /// <summary>
        /// Domain Template Name
        /// </summary>
        [XmlAttribute]
        public string DomainTemplateName = "";

        /// <summary>
        /// Column Mapping Template
        /// </summary>
        [XmlAttribute]
        public string ColumnMappingTemplate = "";

        /// <summary>
        /// Column Creation Option template name.
        /// </summary>
        [XmlAttribute]
        public string ColumnCreationOptionTemplateName = "";

        /// <summary>
        /// List Creation Option template name.
        /// </summary>
        [XmlAttribute]
        public string ListCreationOptionTemplateName = "";

        /// <summary>
        /// Permission Mapping Template
        /// </summary>
        [XmlAttribute]
        public string PermissionMappingTemplate = "";

        /// <summary>
        /// Matadata file name
        /// </summary>
        [XmlAttribute]
        public string MetadataFile = "";

        /// <summary>
        /// Matadata sheet name
        /// </summary>
        [XmlAttribute]
        public string MetadataSheet = "";

        /// <summary>
        /// MetadataOption ImportAll, SelectiveImport
        /// </summary>
        [XmlAttribute]
        public MetadataOptions MetadataOption=MetadataOptions.ImportAll;

        /// <summary>
        /// Metadata Field Columns
        /// </summary>
        [XmlArray("MetadataColumns"), XmlArrayItem("MetadataColumn")]
        public System.Collections.Generic.List<string> Columns = new System.Collections.Generic.List<string>();

        /// <summary>
        /// Mapping Option
        /// </summary>
        [XmlAttribute]
        public MappingOptions MappingOption;

        /// <summary>
        /// Use Internal Name For Mapping
        /// </summary>
        [XmlAttribute]
        public bool UseInternalNameForMapping;

        /// <summary>
        /// XmlSerializer writes only public members, so XmlIgnore on these private fields has no
        /// effect. The tables and the flag never reach the profile XML.
        /// </summary>
        [XmlIgnore]
        private  DataTable _lookupTable;

        [XmlIgnore]
        private DataTable _mappinglookupTable;

        /// <summary>
        /// Chooses which table ContentTable reads and writes. It starts false, so ContentTable uses
        /// _lookupTable.
        /// </summary>
        [XmlIgnore]
        private bool _ismappingTable = false;

        /// <summary>
        /// Checks whether the metadata contains the path column and at least one metadata column.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {
            // Returns true or throws; it never returns false. Only the first data row is read to
            // obtain the column headers, and the row count comes from a separate call. Errors are
            // collected and thrown only after the finally block has closed the connection.
            bool isErrorOccurred = false;
            string sErrorMessage = string.Empty;
            recordCount = 0;

            try
            {
                // FillPage receives this object, so FileName and SheetName must be set before it
                // is called.
                _fileName = metadataFile;
                _sheetName = sheetName;

                // A fresh empty table is used so that columns from an earlier file cannot carry
                // over into the checks below.
                if (_lookupTable != null)
                {
                    _lookupTable.Dispose();
                    _lookupTable = null;
                }
                _lookupTable = new DataTable();
                if (DataFileReader.FillPage(this, 0, 1))
                {
                    // The header name is compared before HTML decoding, so an encoded header does
                    // not match here.
                    if (_lookupTable.Columns.IndexOf(CommonStrings.m_sPathToMetadataColumnHeader) == -1)
                    {
                        sErrorMessage = CommonStrings.m_sMissingColumnExceptionMessage;
                        isErrorOccurred = true;
                    }
                    else if (_lookupTable.Columns.Count == 1)
                    {
                        // A single column can only be the path column, so there is no metadata to
                        // import. For example, {path} fails and {path, Title} passes.
                        sErrorMessage = CommonStrings.m_sMissingMetadataColumnExceptionMessage;
                        isErrorOccurred = true;
                    }


                    // This flag is set even when a check above has failed. That table is then
                    // cleared before the throw.
                    _doesMetadataContainForDocumentVersions = (_lookupTable.Columns.IndexOf(CommonStrings.m_sVersionLabelMetadataColumnHeader) != -1);

                  
                    // Header names are decoded only for a valid table. For example, "R&amp;D"
                    // becomes "R&D".
                    if (!isErrorOccurred)
                    {
                        foreach (DataColumn column in _lookupTable.Columns)
                        {
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }
                    }
                    recordCount = DataFileReader.GetRowCount(this);
                }
            }
            catch (Exception ex)
            {
                // The original exception type and stack trace are dropped; only the message is
                // logged and rethrown as a plain Exception.
                isErrorOccurred = true;
                sErrorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonStrings.m_sApplicationName, CommonStrings.m_sErrorLogName, ex.Message);

            }
            finally
            {
                // Close connection
                CloseConnection();
            }
            if (isErrorOccurred)
            {
                // After any failure, ContentTable returns null until the next successful read.
                _lookupTable = null;
                throw new Exception(sErrorMessage);
            }

            return true;
        }

        /// <summary>
        /// Checks whether the metadata contains the path column and at least one metadata column.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            // Reads the whole file with Fill instead of one row, and reports no row count. The
            // column rules are the same as in the paged overload.
            bool isErrorOccurred = false;
            string sErrorMessage = string.Empty;

            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                _lookupTable = new DataTable();
                if (DataFileReader.Fill(this))
                {
                    if (_lookupTable.Columns.IndexOf(CommonStrings.m_sPathToMetadataColumnHeader) == -1)
                    {
                        sErrorMessage = CommonStrings.m_sMissingColumnExceptionMessage;
                        isErrorOccurred = true;
                    }
                    else if (_lookupTable.Columns.Count == 1)
                    {
                        sErrorMessage = CommonStrings.m_sMissingMetadataColumnExceptionMessage;
                        isErrorOccurred = true;
                    }

                    _doesMetadataContainForDocumentVersions = (_lookupTable.Columns.IndexOf(CommonStrings.m_sVersionLabelMetadataColumnHeader) != -1);

                
                    if (!isErrorOccurred)
                    {
                        foreach (DataColumn column in _lookupTable.Columns)
                        {
                            column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                isErrorOccurred = true;
                sErrorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonStrings.m_sApplicationName, CommonStrings.m_sErrorLogName, ex.Message);

            }
            if (isErrorOccurred)
            {
                _lookupTable = null;
                throw new Exception(sErrorMessage);
            }
            return true;
        }


       

        #region IDataFileReadable Members
        /// <summary>
        /// Gets or sets the fileName.
        /// </summary>
        /// <value>The name of the file.</value>
        [XmlIgnore]
        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value; }
        }

        /// <summary>
        /// Gets or sets the name of the sheet.
        /// </summary>
        /// <value>The name of the sheet.</value>
        [XmlIgnore]
        public string SheetName
        {
            get { return _sheetName; }
            set { _sheetName = value; }
        }

        /// <summary>
        /// Specifies whether metadata contains Document versions.
        /// </summary>
        [XmlIgnore]
        public bool DoesMetadataContainForDocumentVersions
        {
            get { return _doesMetadataContainForDocumentVersions; }
        }

        /// <summary>
        /// Reads the file.
        /// </summary>
        public bool Read()
        {
            // The result of Fill is ignored, so this always returns true.
            DataFileReader.Fill(this);
            return true;
        }
       

        #endregion

        #region IDataFilePageable Members

        /// <summary>
        /// Reads the page.
        /// </summary>
        /// <param name="startIndex">Start index.</param>
        /// <param name="count">Count.</param>
        public void ReadPage(int startIndex, int count)
        {
            DataFileReader.FillPage(this, startIndex, count);
        }

        /// <summary>
        /// Reads the page.
        /// </summary>
        /// <param name="startIndex">Start index.</param>
        public void ReadPage(int startIndex)
        {
            // Reads exactly one row starting at startIndex.
            DataFileReader.FillPage(this, startIndex, 1);
        }

        /// <summary>
        /// Closes the connection.
        /// </summary>
        public void CloseConnection()
        {
            // The connection is closed before the adapter is disposed. The fields are nulled, so
            // repeated calls do nothing.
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

        /// <summary>
        /// Gets or sets the content table.
        /// </summary>
        /// <value>The content table.</value>
        [XmlIgnore]
        public DataTable ContentTable
        {
            get
            {
                // When the flag is set, reads and writes go to the mapping table and leave
                // _lookupTable untouched.
                if (_ismappingTable)
                {
                    return _mappinglookupTable;
                }
                else
                {
                    return _lookupTable;
                }
            }
            set
            {
                if (_ismappingTable)
                {
                    _mappinglookupTable = value;
                }
                else
                {
                    _lookupTable = value;
                }
            }
        }
    
        /// <summary>
        /// Gets the total row count of the data file.
        /// </summary>
        public long GetTotalRowCount()
        {
            return DataFileReader.GetRowCount(this);
        }

        #endregion

        #region Private Variables
        /// <summary>
        /// These fields are private, so XmlSerializer never writes the reading handles into the
        /// profile. Fields without a modifier are private as well.
        /// </summary>
        private OleDbConnection _connectionPageRead = null;
        private OleDbDataAdapter _adapterPageRead = null;
        OpenXmlManager _openXMLReader = null;
        TextReader _textReader = null;
        private string _fileName;
        private string _sheetName;
        private bool _doesMetadataContainForDocumentVersions;

        /// <summary>
        /// Gets or sets the connection.
        /// </summary>
        /// <value>The connection.</value>
        [XmlIgnore]
        public OleDbConnection Connection
        {
            // This holds the connection that CloseConnection closes and disposes.
            get { return _connectionPageRead; }
            set { _connectionPageRead = value; }
        }

        /// <summary>
        /// Gets or sets the adapter.
        /// </summary>
        /// <value>The adapter.</value>
        [XmlIgnore]
        public OleDbDataAdapter Adapter
        {
            get { return _adapterPageRead; }
            set { _adapterPageRead = value; }
        }

        /// <summary>
        /// Gets or sets the Text Reader.
        /// </summary>
        /// <value>The Text Reader</value>
        [XmlIgnore]
        public TextReader Reader
        {
            get { return _textReader; }
            set { _textReader = value; }
        }

        /// <summary>
        /// Gets or sets the Open XML Reader.
        /// </summary>
        /// <value>The Open XML Reader</value>
        [XmlIgnore]
        public OpenXmlManager OpenXMLReader
        {
            get { return _openXMLReader; }
            set { _openXMLReader = value; }
        }
        #endregion
    }
}
