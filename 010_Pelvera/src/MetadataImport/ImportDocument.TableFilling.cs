using System;
using System.Text;
using System.Data.OleDb;
using System.Data;
using System.IO;
using DocumentImport;
using Evaluation;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace MetadataImport
{
    /// <summary>
    /// This class holds the document metadata table and its values for the process to be executed.
    /// Handles reading the metadata table in pages.
    /// </summary>
    public partial class ImportDocument : TemplateHost
    {
        /// <summary>
        /// Holds the path of the current data file.
        /// </summary>
        private String sourcePath;

        /// <summary>
        /// Holds the name of the table to read.
        /// </summary>
        private String tableName;

        /// <summary>
        /// Holds the open connection to the data file.
        /// </summary>
        private OleDbConnection dbConnection;

        /// <summary>
        /// Holds the adapter reading the data file.
        /// </summary>
        private OleDbDataAdapter dbAdapter;

        /// <summary>
        /// Holds whether the configured details are already loaded.
        /// </summary>
        private bool isDirty;

        #region SUPPLIMENTARY FUNCTIONS

        /// <summary>
        /// The property holds the path of the current data file.
        /// </summary>
        public String SourcePath
        {
            get
            {
                return sourcePath;
            }
            set
            {
                sourcePath = value;
            }
        }

        /// <summary>
        /// The property holds the actual name of the table or work sheet, to perform a SQL Operation.
        /// </summary>
        public String TableName
        {
            get
            {
                return tableName;
            }
            set
            {
                tableName = value;
            }
        }

        #endregion SUPPLIMENTARY FUNCTIONS

        /// <summary>
        /// This method fills a page of records of the data file into the metadata table. The connection is opened when
        /// reading starts at the first record and closed on request.
        /// </summary>
        public void FillTable(int startRecord, int maxRecords, bool closeConnection)
        {
            String errText = "";
            bool bError = false;

            // Setting IsDirty stops CreateSourceHandler from reloading configured details while
            // paging, unless the Integrator mode resets it.
            IsDirty = true;

            // The connection and adapter are created only when startRecord is 0. Later pages reuse
            // them, so the first call must start at record 0.
            if (startRecord == 0)
            {
                if (!File.Exists(SourcePath))
                {
                    errText = String.Format(ResourceStrings.MetadataFileNotFound(), SourcePath);
                    bError = true;

                    ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DoesMetadataFileExist, ResourceStrings.DoesMetadataFileExist());
                }
                else
                {
                    String workTableName = TableName;
                    StringBuilder workStr = new StringBuilder(DataFileConnection.Build(SourcePath, ref workTableName));
                    // Build may rewrite the table name through ref. The adjusted name is stored
                    // back so later pages query the same table.
                    TableName = workTableName;

                    try
                    {
                        dbConnection = new OleDbConnection(workStr.ToString());
                        dbConnection.Open();

                        dbAdapter = new OleDbDataAdapter(String.Format(ResourceStrings.ReadMetadataTableCore(), TableName), dbConnection);
                    }
                    catch (Exception mdOle)
                    {
                        // A connection failure is only written to the log here. It is raised as an
                        // exception after the close step below.
                        Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.MetadataConnection(), ResourceStrings.MetadataConnectionFailed(), mdOle.Message);
                        bError = true;
                    }
                }
            }

            // Nothing is read unless a table already exists from ImportFile or ImportFileCounted
            // and a connection was opened by a call with startRecord 0.
            if (dbConnection != null && dbAdapter != null && table != null)
            {
                // Clearing the columns as well as the rows makes each page rebuild its schema from
                // the file. This also drops the HTML-decoded column names set by ImportFile, so
                // the page's columns carry the names exactly as stored.
                table.Rows.Clear();
                table.Columns.Clear();

                // startRecord is zero-based. Example: startRecord 200 and maxRecords 100 load rows
                // 200 to 299, and the table then holds only that page.
                dbAdapter.Fill(startRecord, maxRecords, table);
            }

            // The caller passes true on the last page. Closing happens before the error is thrown,
            // so a failed open leaves no connection behind.
            if (closeConnection)
            {
                if (dbConnection != null)
                {
                    dbConnection.Close();
                    dbConnection.Dispose();
                    dbConnection = null;
                }

                if (dbAdapter != null)
                {
                    dbAdapter.Dispose();
                    dbAdapter = null;
                }
            }

            if (bError)
            {
                throw new Exception(errText);
            }
        }

        /// <summary>
        /// This method closes the connection to the data file.
        /// </summary>
        public void CloseConnections()
        {
            // This can be called more than once, because each field is set to null after it is
            // disposed.
            if (dbConnection != null)
            {
                dbConnection.Close();
                dbConnection.Dispose();
                dbConnection = null;
            }

            if (dbAdapter != null)
            {
                dbAdapter.Dispose();
                dbAdapter = null;
            }
        }

        /// <summary>
        /// Holds the metadata table read from the data file.
        /// </summary>
        public DataTable Data
        {
            get
            {
                return table;
            }
        }

        /// <summary>
        /// Holds whether the configured details are already loaded.
        /// </summary>
        public bool IsDirty
        {
            // FillTable sets this to true, and CreateSourceHandler skips loading configured
            // details while it is true.
            get
            {
                return isDirty;
            }
            set
            {
                isDirty = value;
            }
        }

        /// <summary>
        /// This method returns the record count to the caller for the current worksheet.
        /// </summary>
        public long GetRowCount()
        {
            return 0L;
        }
    }
}
