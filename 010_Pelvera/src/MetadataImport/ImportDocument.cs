using System;
using System.Text;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Web;
using DocumentImport;
using Evaluation;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace MetadataImport
{
    /// <summary>
    /// This class holds the document metadata table and its values for the process to be executed.
    /// </summary>
    public partial class ImportDocument : TemplateHost, IImportSource
    {
        /// <summary>
        /// Holds the main table schema instance.
        /// </summary>
        private DataTableSchema mainTable;

        /// <summary>
        /// Holds the connection table schema instance.
        /// </summary>
        private ConnectionTableSchema secondaryTable;

        /// <summary>
        /// Holds the import options instance.
        /// </summary>
        private ImportOptions config;

        /// <summary>
        /// Holds the source table instance.
        /// </summary>
        private SourceTable source;

        /// <summary>
        /// Holds the destination table instance.
        /// </summary>
        private DestinationTable destination;

        /// <summary>
        /// Holds the query context instance.
        /// </summary>
        private QueryContext records;

        /// <summary>
        /// Holds the flag record instance.
        /// </summary>
        private FlagRecord log;

        /// <summary>
        /// Holds the move rule table instance.
        /// </summary>
        private MoveRuleTable processes;

        /// <summary>
        /// Holds the export file handler instance.
        /// </summary>
        private ExportFileHandler exportHandler;

        /// <summary>
        /// Holds the data writer instance.
        /// </summary>
        private DataWriter tableHandler;

        /// <summary>
        /// Holds the metadata table read from the data file.
        /// </summary>
        private DataTable table;

        /// <summary>
        /// Holds whether the settings are exported on save.
        /// </summary>
        private bool exportOnSave;

        /// <summary>
        /// Holds whether the report files are copied on save.
        /// </summary>
        private bool copyFiles;

        /// <summary>
        /// Holds whether the process is a file transfer.
        /// </summary>
        private bool isFileTransfer;

        /// <summary>
        /// Holds the transfer mode of the process.
        /// </summary>
        private String transferMode;

        /// <summary>
        /// Constructor loads the document metadata table schema.
        /// </summary>
        public ImportDocument(String targetName, String targetType)
            : base(targetName, targetType)
        {
            // The lazy properties build these handlers on first access, after the stored settings
            // are loaded below.
            sourceHandler = null;
            exportHandler = null;
            tableHandler = null;

            // An empty self path means there is no stored job file to read, so the tables keep the
            // values they were created with.
            if (GetSelfPath() != "")
            {
                Read();
                // Accepting changes right after reading marks the loaded rows unchanged, so only
                // later edits show as changes.
                GetDataSet().AcceptChanges();
                // Attributes are erased after AcceptChanges, so the erasure shows as a pending
                // change.
                EraseObsoleteAttributes();
            }

            if (!Source.HasFixedSiteStructure)
            {
                Source.HasFixedSiteStructure = false;
            }

            if (!Config.IsPathRequired)
            {
                Config.IsPathRequired = false;
            }

            if (Config.AttachmentPathFormat == 0x7800)
            {
                Config.AttachmentPathFormat = 0x7800;
            }

            if (targetType == ResourceStrings.Integrator() ||
                targetType == ResourceStrings.TeamSiteTechnique())
            {
                // The environment server is copied only when the destination has none, so an
                // existing destination server is never overwritten. The user is copied with the
                // URL so the two stay a pair.
                if (String.IsNullOrEmpty(destination.ProductionServer)
                    && !String.IsNullOrEmpty(Source.EnvironmentServerUrl))
                {
                    destination.ProductionServer = Source.EnvironmentServerUrl;
                    destination.ProductionServerUser = Source.EnvironmentServerUser;
                }
            }
        }

        /// <summary>
        /// Constructor loads the document metadata table schema.
        /// </summary>
        public ImportDocument(string targetName, string targetType, string locationRefFile)
            : base(targetName, targetType)
        {
            sourceHandler = null;
            exportHandler = null;
            tableHandler = null;

            // The custom path is set before GetSelfPath so Read uses the given location file.
            SetCustomFilePath(locationRefFile);            

            if (GetSelfPath() != "")
            {
                Read();
                GetDataSet().AcceptChanges();
                EraseObsoleteAttributes();
            }

            if (!Source.HasFixedSiteStructure)
            {
                Source.HasFixedSiteStructure = false;
            }

            if (!Config.IsPathRequired)
            {
                Config.IsPathRequired = false;
            }

            if (Config.AttachmentPathFormat == 0x7800)
            {
                Config.AttachmentPathFormat = 0x7800;
            }

            if (targetType == ResourceStrings.Integrator() ||
                targetType == ResourceStrings.TeamSiteTechnique())
            {
                if (String.IsNullOrEmpty(destination.ProductionServer)
                    && !String.IsNullOrEmpty(Source.EnvironmentServerUrl))
                {
                    destination.ProductionServer = Source.EnvironmentServerUrl;
                    destination.ProductionServerUser = Source.EnvironmentServerUser;
                }
            }
        }

        /// <summary>
        /// This property holds the main table schema of the document metadata table.
        /// </summary>
        public DataTableSchema Main
        {
            get
            {
                return mainTable;
            }
        }

        /// <summary>
        /// This property holds the connection table schema of the document metadata table.
        /// </summary>
        public ConnectionTableSchema Secondary
        {
            get
            {
                return secondaryTable;
            }
        }

        /// <summary>
        /// This property holds the import options of the document metadata table.
        /// </summary>
        public ImportOptions Config
        {
            get
            {
                return config;
            }
        }

        /// <summary>
        /// This property holds the source details.
        /// </summary>
        public SourceTable Source
        {
            get
            {
                return source;
            }
        }

        /// <summary>
        /// This property holds whether the settings are exported on save.
        /// </summary>
        public bool ExportOnSave
        {
            get
            {
                return exportOnSave;
            }
            set
            {
                exportOnSave = value;
            }
        }

        /// <summary>
        /// This property holds whether the report files are copied on save.
        /// </summary>
        public bool CopyFiles
        {
            get
            {
                return copyFiles;
            }
            set
            {
                copyFiles = value;
            }
        }

        /// <summary>
        /// Holds the export file handler, created on first use.
        /// </summary>
        public ExportFileHandler ExportHandler
        {
            get
            {
                if (exportHandler == null)
                {
                    CreateExportHandler();
                }

                return exportHandler;
            }
        }

        /// <summary>
        /// Holds the data writer, created on first use.
        /// </summary>
        public DataWriter TableHandler
        {
            get
            {
                if (tableHandler == null)
                {
                    CreateTableHandler();
                }

                return tableHandler;
            }
        }

        /// <summary>
        /// This property holds the query context of the document metadata table.
        /// </summary>
        public QueryContext Records
        {
            get
            {
                return records;
            }
        }

        /// <summary>
        /// This property holds the flag record of the document metadata table.
        /// </summary>
        public FlagRecord Log
        {
            get
            {
                return log;
            }
        }

        /// <summary>
        /// This property holds the move rule table of the document metadata table.
        /// </summary>
        public MoveRuleTable Processes
        {
            get
            {
                return processes;
            }
        }

        /// <summary>
        /// This property holds the destination details of the document metadata table.
        /// </summary>
        public DestinationTable Destination
        {
            get
            {
                return destination;
            }
        }

        /// <summary>
        /// This method reads a MS ACCESS database file, fills the first record into the metadata table, validates the
        /// required columns and counts the records of the table.
        /// </summary>
        public bool ImportFileCounted(string dbFilePath, String tableName, out long recordCount)
        {
            OleDbConnection threadDBConn = null;
            OleDbDataAdapter threadDBAdapter = null;
            OleDbCommand tableRecordCount = null;

            bool bError = false;
            String errText = "";
            recordCount = 0;

            if (!File.Exists(dbFilePath))
            {
                errText = ResourceStrings.MetadataFileMissing();
                bError = true;

                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DoesMetadataFileExist, ResourceStrings.DoesMetadataFileExist());
            }
            else
            {
                // Build may rewrite tableName through ref. The adjusted name is used by the read
                // query and the count query below.
                StringBuilder workStr = new StringBuilder(DataFileConnection.Build(dbFilePath, ref tableName));

                try
                {
                    threadDBConn = new OleDbConnection(workStr.ToString());
                    threadDBConn.Open();

                    threadDBAdapter = new OleDbDataAdapter(String.Format(ResourceStrings.ReadMetadataTableCore(), tableName), threadDBConn);

                    // A repeat call replaces the table, so the earlier one is disposed first.
                    if (table != null)
                    {
                        table.Dispose();
                        table = null;
                    }

                    table = new DataTable();
                    // At most one row is loaded. The checks below use only the column schema, and
                    // the row total comes from the separate count query.
                    threadDBAdapter.Fill(1, 1, table);

                    // Suggesting to move the file upload location into metadata file if it does not exist.
                    if (GetWorkingMode() != ResourceStrings.ContentMigrator() && table.Columns.IndexOf(ResourceStrings.FilePath()) == -1)
                    {
                        // We need to suggest the current working mode(Integration transfers without local hard drive requirements)
                        if (GetWorkingMode() == ResourceStrings.Integrator())
                        {
                            // isFileTransfer only selects the file-transfer wording of the same
                            // error.
                            if(isFileTransfer)
                            {
                                errText = ResourceStrings.UploadLocationColumnMissingFT();
                                bError = true;
                            }
                            else
                            {
                                errText = ResourceStrings.UploadLocationColumnMissing();
                                bError = true;
                            }
                        }
                        else
                        {
                            errText = ResourceStrings.UploadLocationColumnMissing();
                            bError = true;
                        }
                        ValidateColumDataRange();
                    }
                    else
                    {
                        ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.PathFieldCheck, ResourceStrings.PathFieldCheck());

                        String workingMode = GetWorkingMode();

                        if (workingMode == ResourceStrings.Uploader())
                        {
                            // A single column can only be the path column, so no metadata fields
                            // exist.
                            switch (table.Columns.Count)
                            {
                                case 1:
                                    // In case, the metadata file holds only the Path as single field, the metadata information is missing.
                                    errText = ResourceStrings.MinimalFieldCheck();
                                    bError = true;
                                    break;
                            }
                        }
                        else if (workingMode == ResourceStrings.Integrator())
                        {
                            if (table.Columns.Count == 1)
                            {
                                errText = ResourceStrings.MinimalFieldCheck();
                                bError = true;
                            }

                            // Here the destination path check depends on transferMode. The message
                            // choice above depends on the separate isFileTransfer field.
                            if (transferMode == ResourceStrings.FileTransfer())
                            {
                                if (table.Columns.IndexOf(ResourceStrings.DestinationPath()) == -1)
                                {
                                    errText = ResourceStrings.DestinationPathMissing();
                                    bError = true;

                                    ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck,
                                                                             ResourceStrings.EmptyDestinationPath());
                                }
                                else
                                {
                                    ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck,
                                                                             ResourceStrings.DestinationPathFieldCheck());                                
                                }
                            }
                        }
                        else if (workingMode == ResourceStrings.ContentMigrator())
                        {
                            if (table.Columns.IndexOf(ResourceStrings.DestinationPath()) == -1)
                            {
                                errText = ResourceStrings.ContentMigratorDestinationPathMissing();
                                bError = true;

                                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck,
                                                                         ResourceStrings.CMMetadataDestPathMissing());
                            }
                            else
                            {
                                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck,
                                                                         ResourceStrings.DestinationPathFieldCheck());
                            }
                        }

                        ValidateColumDataRange();
                    }
                    
                    // Column names are decoded only after all checks pass. The checks above
                    // compare against the names as stored, e.g. a column stored as "A&amp;B" stays
                    // so during the checks and becomes "A&B" here.
                    String countColName = table.Columns[0].ColumnName;
                    if(!bError)
                    {
                        // Do the character conversion only if everything is fine.
                        foreach (DataColumn mdCol in table.Columns)
                        {
                            mdCol.ColumnName = HttpUtility.HtmlDecode(mdCol.ColumnName);
                        }
                    }                    

                    #region RECORD COUNT

                    // The count runs even after a failed check. The error is still thrown at the
                    // end, and recordCount is then not used by a successful return.
                    recordCount = 0L;

                    tableRecordCount = new OleDbCommand();
                    tableRecordCount.Connection = threadDBConn;
                    // This needs at least one column; a table with none throws when the name is
                    // read above and the catch below reports it. The count uses the first column
                    // name as stored, before decoding.
                    tableRecordCount.CommandText = String.Format(ResourceStrings.SelectColCommand(), countColName, tableName);

                    recordCount = Convert.ToInt64(tableRecordCount.ExecuteScalar());

                    tableRecordCount.Dispose();
                    tableRecordCount = null;

                    #endregion RECORD COUNT
                }
                catch (Exception mdOle)
                {
                    bError = true;
                    // Each failed check replaces errText, so only the last check's message is
                    // kept. Any exception message is appended after a newline.
                    errText += ResourceStrings.Newline() + mdOle.Message;
                }
                finally
                {
                    // The connection and adapter are closed in finally, on success and on failure
                    // alike.
                    if (threadDBConn != null)
                    {
                        threadDBConn.Close();
                        threadDBConn.Dispose();
                        threadDBConn = null;
                    }

                    if (threadDBAdapter != null)
                    {
                        threadDBAdapter.Dispose();
                        threadDBAdapter = null;
                    }
                }
            }

            if (bError)
            {
                // On failure the table is cleared so GetDataTable and Data return null rather than
                // a half-checked table. Callers get an Exception with the collected text and never
                // a false result.
                table = null;
                throw new Exception(errText);
            }

            return true;
        }

        /// <summary>
        /// This method reads a MS ACCESS database file, fills all its records into the metadata table and validates the
        /// required columns.
        /// </summary>
        public bool ImportFile(string dbFilePath, String tableName)
        {
            OleDbDataAdapter threadDBAdapter = null;

            bool bError = false;
            String errText = "";

            if (!File.Exists(dbFilePath))
            {
                errText = ResourceStrings.MetadataFileMissing();
                bError = true;

                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DoesMetadataFileExist, ResourceStrings.DoesMetadataFileExist());
            }
            else
            {
                StringBuilder workStr = new StringBuilder(DataFileConnection.Build(dbFilePath, ref tableName));

                try
                {                    
                    // The adapter gets a connection string rather than a connection, so Fill opens
                    // and closes its own connection.
                    threadDBAdapter = new OleDbDataAdapter(String.Format(ResourceStrings.ReadMetadataTableCore(), tableName), workStr.ToString());

                    // The earlier table is replaced here without being disposed.
                    table = new DataTable();
                    // All rows of the table are loaded into memory in one call.
                    threadDBAdapter.Fill(table);

                    // Suggesting to move the file upload location into metadata file if it does not exist.
                    if (GetWorkingMode() != ResourceStrings.ContentMigrator() && table.Columns.IndexOf(ResourceStrings.FilePath()) == -1)
                    {
                        // We need to suggest the current working mode(Integration transfers without local hard drive requirements)
                        if (GetWorkingMode() == ResourceStrings.Integrator())
                        {
                            if (isFileTransfer)
                            {
                                errText = ResourceStrings.UploadLocationColumnMissingFT();
                                bError = true;
                            }
                            else
                            {
                                errText = ResourceStrings.UploadLocationColumnMissing();
                                bError = true;
                            }
                        }
                        else
                        {
                            errText = ResourceStrings.UploadLocationColumnMissing();
                            bError = true;
                        }
                        ValidateColumDataRange();
                    }
                    else
                    {
                        String workingMode = GetWorkingMode();

                        if (workingMode == ResourceStrings.Uploader())
                        {
                            switch (table.Columns.Count)
                            {
                                case 1:
                                    // In case, the metadata file holds only the Path as single field, the metadata information is missing.
                                    errText = ResourceStrings.MinimalFieldCheck();
                                    bError = true;
                                    break;
                            }
                        }
                        else if (workingMode == ResourceStrings.Integrator())
                        {
                            if (table.Columns.Count == 1)
                            {
                                // The Integrator mode uses its own minimal-field message here.
                                errText = ResourceStrings.MinimalFieldCheckIntegrator();
                                bError = true;
                            }

                            // This method keys the destination path check on isFileTransfer.
                            if (isFileTransfer)
                            {
                                if (table.Columns.IndexOf(ResourceStrings.DestinationPath()) == -1)
                                {
                                    errText = ResourceStrings.DestinationPathMissing();
                                    bError = true;

                                    ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck, 
                                                                             ResourceStrings.EmptyDestinationPath());
                                }
                                else
                                {
                                    ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck, 
                                                                             ResourceStrings.DestinationPathFieldCheck());
                                }
                            }
                        }
                        else if (workingMode == ResourceStrings.ContentMigrator())
                        {
                            // If the destination column is present, this branch logs nothing;
                            // ValidateColumDataRange logs the check below.
                            if (table.Columns.IndexOf(ResourceStrings.DestinationPath()) == -1)
                            {
                                errText = ResourceStrings.ContentMigratorDestinationPathMissing();
                                bError = true;

                                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck, 
                                                                         ResourceStrings.CMMetadataDestPathMissing());
                            }
                        }

                        ValidateColumDataRange();
                    }

                    if (!bError)
                    {
                        // Do the character conversion only if everything is fine.
                        foreach (DataColumn mdCol in table.Columns)
                        {
                            mdCol.ColumnName = HttpUtility.HtmlDecode(mdCol.ColumnName);
                        }
                    }
                }
                catch (Exception mdOle)
                {
                    bError = true;
                    errText += ResourceStrings.Newline() + mdOle.Message;
                }
                finally
                {
                    if (threadDBAdapter != null)
                    {
                        threadDBAdapter.Dispose();
                        threadDBAdapter = null;
                    }
                }
            }

            if (bError)
            {
                table = null;
                throw new Exception(errText);
            }

            // This is always true when reached, because any error throws above.
            return !bError;
        }

        /// <summary>
        /// This method returns the collected metadata table instance.
        /// </summary>
        /// <returns>Data table holding the metadata</returns>
        public DataTable GetDataTable()
        {
            return table;
        }

        /// <summary>
        /// This method generates the structure of the Data Set to accommodate the contents of other tables
        /// </summary>
        public override void GenerateStructure()
        {
            String relColName = ResourceStrings.FileId();

            mainTable = new DataTableSchema();
            secondaryTable = new ConnectionTableSchema();
            config = new ImportOptions();
            source = new SourceTable();
            destination = new DestinationTable();
            records = new QueryContext();
            log = new FlagRecord();
            processes = new MoveRuleTable();

            // Every table must be in the DataSet before the relations below are added, since a
            // relation between tables outside the set is rejected.
            GetDataSet().Tables.Add(mainTable.Table);
            GetDataSet().Tables.Add(secondaryTable.Table);
            GetDataSet().Tables.Add(config.Table);
            GetDataSet().Tables.Add(source.Table);
            GetDataSet().Tables.Add(destination.Table);
            GetDataSet().Tables.Add(source.Storage.Table);
            GetDataSet().Tables.Add(source.Templates.Table);
            GetDataSet().Tables.Add(records.Table);
            GetDataSet().Tables.Add(records.Details.Table);
            GetDataSet().Tables.Add(log.Table);
            GetDataSet().Tables.Add(processes.Schema);

            // With createConstraints true, FileId gets a unique constraint on the source table and
            // a foreign key on the storage table. A storage row must then reference an existing
            // source FileId.
            DataRelation drStore = new DataRelation(ResourceStrings.StorageRelation(),
                                       source.Table.Columns[relColName],
                                       source.Storage.Table.Columns[relColName],
                                       true);

            // The same constraints apply to template rows, which must reference an existing source
            // FileId.
            DataRelation drDocTemplate = new DataRelation(ResourceStrings.TemplateRelation(),
                                           source.Table.Columns[relColName],
                                           source.Templates.Table.Columns[relColName],
                                           true);

            GetDataSet().Relations.Add(drStore);                        // Adding Storage
            // Nested relations write storage and template rows as child elements of their source
            // row in the XML file.
            drStore.Nested = true;

            GetDataSet().Relations.Add(drDocTemplate);
            drDocTemplate.Nested = true;
        }

        /// <summary>
        /// This method saves the DataSet of the current object's tables to the XML file, applies the handler settings and
        /// copies the report files when requested.
        /// </summary>
        public override bool Save()
        {
            // The flag is true when either copying or exporting is requested, and it is set before
            // the base save runs.
            IsReCreateProcess(CopyFiles || ExportOnSave);

            // If the base save fails, no handler settings are applied and no reports are copied.
            if(!base.Save())
            {
                return false;
            }

            if (GetWorkingMode() == ResourceStrings.Uploader())
            {
                // Reading SourceHandler creates it on first use. The server is refreshed before
                // SetDescription writes the description.
                this.SourceHandler.ProductionServer = GetDocumentStorageServer();
                this.SourceHandler.SetDescription();
            }

            if (ExportOnSave)
            {
                // Reading ExportHandler creates it on first use. When CopyFiles is set, creation
                // skips loading details, so the site is set here instead.
                ExportHandler.DestinationSite = GetDestinationSharePointObjectName();
                ExportHandler.SetDescription();

                TableHandler.SourceSitePhysicalPath = GetSourceSite();
                TableHandler.SetDescription();

                if (CopyFiles)
                {
                    if (File.Exists(ExportHandler.ConfirmReportPath))
                    {
                        // The target is the synchronized text file path with the suffix appended
                        // directly. An existing copy is overwritten.
                        File.Copy(ExportHandler.ConfirmReportPath, GetSynchronizedTextFilePath() + ResourceStrings.StartLog(), true);
                    }

                    // Just in case the processor has uploaded with no errors, this error log file may not exist.
                    // Therefore a check is needed.
                    if (File.Exists(ExportHandler.ReportPathForManualUse))
                    {
                        File.Copy(ExportHandler.ReportPathForManualUse, GetSynchronizedTextFilePath() + ResourceStrings.ErrorLogXml(), true);
                    }
                    else if (File.Exists(ExportHandler.ErrorPath))
                    {
                        File.Copy(ExportHandler.ErrorPath, GetSynchronizedTextFilePath() + ResourceStrings.ErrorLogXml(), true);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Checks the path and destination path columns of the metadata table and logs the results.
        /// </summary>
        private void ValidateColumDataRange()
        {
            String pathCheck = "";
            String pathValidate = "";
            String destCheck = "";
            String destValidate = "";

            // This method only logs results and never sets an error, so the callers' error flags
            // are decided elsewhere.
            if (table.Columns.IndexOf(ResourceStrings.FilePath()) != -1)
            {
                if (GetWorkingMode() == ResourceStrings.Uploader() || GetWorkingMode() == ResourceStrings.Integrator())
                {
                    pathCheck = ResourceStrings.PathFieldCheck();

                    if (table.Columns[ResourceStrings.FilePath()].DataType != typeof(string))
                    {
                        pathValidate += ResourceStrings.PathFieldNotText();
                    }
                }
            }
            else if (GetWorkingMode() == ResourceStrings.Uploader() || GetWorkingMode() == ResourceStrings.Integrator())
            {
                pathCheck = ResourceStrings.PathFieldMissing();
                pathValidate += ResourceStrings.FieldMissing();
            }

            if (table.Columns.IndexOf(ResourceStrings.DestinationPath()) != -1)
            {
                if (GetWorkingMode() == ResourceStrings.Integrator() || GetWorkingMode() == ResourceStrings.ContentMigrator())
                {
                    destCheck += destCheck.Trim() != "" ? ResourceStrings.Newline() : "";
                    destCheck += ResourceStrings.DestinationPathFieldCheck();

                    if (table.Columns[ResourceStrings.DestinationPath()].DataType != typeof(string))
                    {
                        destValidate += destValidate.Trim() != "" ? ResourceStrings.Newline() : "";
                        destValidate += ResourceStrings.DestinationPathFieldNotText();
                    }
                }
            }
            else if (GetWorkingMode() == ResourceStrings.ContentMigrator())
            {
                destCheck += destCheck.Trim() != "" ? ResourceStrings.Newline() : "";
                destCheck += ResourceStrings.DestinationPathFieldMissing();
                destValidate += ResourceStrings.FieldMissing();
            }

            // All four entries are always logged. The check text is empty when the mode does not
            // apply, and FieldValid is logged when no problem was found.
            ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.PathFieldCheck, pathCheck);
            ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.PathFieldValidate, pathValidate == "" ? ResourceStrings.FieldValid() : pathValidate);
            ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldCheck, destCheck);
            ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.DestinationPathFieldValidate, destValidate == "" ? ResourceStrings.FieldValid() : destValidate);

            // A single column means only the path column exists, so the metadata fields are
            // reported missing.
            if (table.Columns.Count == 1)
            {
                ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.ReadMetadataFields, ResourceStrings.MetadataFieldsMissing());
                return;
            }

            ProcessHost.StructurePanelFlow.LogUpdate(TaskActivityType.ReadMetadataFields, ResourceStrings.FieldValid());
        }
    }
}
