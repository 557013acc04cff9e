/*
 * Holds the saved settings of one import, export or report task as single-row tables and two child
 * tables inside the base task's DataSet, and checks a tabular metadata file before a task uses it.
 * GenerateStructure builds the tables and relations in Dataset, and the constructors read saved
 * settings, accept the loaded rows and fill the typed fields. IsValidMetadataTable opens the file
 * through OLE DB, checks the Path and destination-path columns for the task type, records each
 * outcome through CheckSumUpdater and keeps the header table for ExtractedMetadataTable. The item
 * lists load on first access, and Save writes the task and then, for imports, its item list.
 */
using System;
using System.Data;
using System.Text;
using System.Data.OleDb;
using Pelvera.DMS;
using System.Web;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.IO;
using static Pelvera.Dockit.Importing.ProcessManagement.TaskValidator;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.CredentialManagement;
using Pelvera.Dockit.Importing.Repository.Helpers;

namespace Pelvera.Dockit.Importing.Model
{
    public class OldTaskSettings : TaskBase
    {
        #region Public Variables

        /// <summary>
        /// The page the user is on. The three-argument IsValidMetadataTable requires a
        /// destination-path column for imports only when this equals PageNames.FileBrowser.
        /// </summary>
        public string m_SelectedPage;
        private SiteDetails m_Site;
        /// <summary>
        /// Null until the ItemsToImport getter or getItemsToImport fills it. Code that reads this
        /// public field directly gets no lazy load.
        /// </summary>
        public ItemsToImport m_ItemsToImport;
        private FolderOptions m_FolderOptions;
        private FileOptions m_FileOptions;
        private Metadata m_Metadata;
        private FolderMetadataRuleSettings m_MetadataRuleSettings;
        /// <summary>
        /// Header table from the last metadata file that IsValidMetadataTable checked. It is set to
        /// null whenever that check fails, so ExtractedMetadataTable returns null after a failed
        /// check.
        /// </summary>
        private DataTable m_ExtractedMetadataTable;
        private ReimportOptions _reimportOptions;
        private ItemsToReimport _itemsToReimport;
        private ErrorItemsToFixOnReimport _errorItemsToFixOnReimport;
        private SourceMoveItem _sourceMoveItem;
        private BatchFile _batchFile;
        private bool _isTaskReimport;
        private bool _isReimportTaskCreation;
        /// <summary>
        /// For import tasks, a missing Path column reports ERRMSG_PATH_WHOLESITE instead of
        /// ERRMSG_PATH when this is set. In the two-argument check it also makes the
        /// destination-path column required.
        /// </summary>
        public bool _isBatchFile;
        /// <summary>
        /// When true, getItemsToImport does not read the whole item file, which is left to the page
        /// reader. Import tasks always set it to false.
        /// </summary>
        private bool _isPagewiseWork;

        #endregion

        #region Public Properties

        public SiteDetails Site
        {
            get { return m_Site; }
        }
        public FolderOptions FolderOptions
        {
            get { return m_FolderOptions; }
        }
        public FileOptions FileOptions
        {
            get { return m_FileOptions; }
        }
        public Metadata Metadata
        {
            get { return m_Metadata; }
        }
        public ItemsToImport ItemsToImport
        {
            get
            {
                // Loads on first access only. getItemsToImport assigns the object before its early
                // returns, so a task with no item file gets an empty list here, and later accesses
                // do not try again.
                if (m_ItemsToImport == null)
                    getItemsToImport();
                return m_ItemsToImport;
            }
        }
        public bool IsTaskReimport
        {
            get { return _isTaskReimport; }
            set { _isTaskReimport = value; }
        }

        public bool IsReimportTaskCreation
        {
            get { return _isReimportTaskCreation; }
            set { _isReimportTaskCreation = value; }
        }

        public ItemsToReimport ReimportItems
        {
            get
            {
                // Built on first access from the earlier run's re-import files.
                if (_itemsToReimport == null)
                    PopulateItemsToReimport();
                return _itemsToReimport;
            }
        }

        public ErrorItemsToFixOnReimport ErrorReimportItems
        {
            get
            {
                if (_errorItemsToFixOnReimport == null)
                    PopulateErrorItemsToFixOnReimport();
                return _errorItemsToFixOnReimport;
            }
        }

        public FolderMetadataRuleSettings Rule
        {
            get { return m_MetadataRuleSettings; }
        }

        public ReimportOptions ReimportOptions
        {
            get { return _reimportOptions; }
        }

        public SourceMoveItem SourceMoveItem
        {
            get { return _sourceMoveItem; }
        }

        public BatchFile BatchFile
        {
            get { return _batchFile; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Loads a task by name. An empty name skips reading, so the task starts without saved
        /// values.
        /// </summary>
        public OldTaskSettings(string taskname, string type)
            : base(taskname, type)
        {
            // Null item lists make the lazy getters load them on first access, after the settings
            // below are read.
            m_ItemsToImport = null;
            _itemsToReimport = null;
            _errorItemsToFixOnReimport = null;
            if (TaskName != "")
            {
                Read();
                // AcceptChanges marks every loaded row Unchanged, so only later edits count as
                // pending changes in the DataSet.
                Dataset.AcceptChanges();
                // Kept after Read and AcceptChanges because it works from the rows just loaded.
                RetrieveTaskDetailsFromDataSet();
            }


            if (!Metadata.DoNotImportAndPropagate)
            {
                Metadata.DoNotImportAndPropagate = false;
            }
            if (FileOptions.BufferingMaxSizeKB == 1)
            {
                FileOptions.BufferingMaxSizeKB = 1;
            }

            // For SharePoint Online import and export, a task saved with only a metadata file gets
            // that file and sheet copied into the batch-file settings, because getItemsToImport
            // reads import items from the batch file. For example, BatchFileName "" with
            // MetadataFile "items.xlsx" becomes BatchFileName "items.xlsx".
            if (type == TaskTypes.SharepointOnlineImport || type == TaskTypes.SharepointOnlineExport)
            {
                if (string.IsNullOrEmpty(_batchFile.BatchFileName) && !string.IsNullOrEmpty(Metadata.MetadataFile))
                {
                    _batchFile.BatchFileName = Metadata.MetadataFile;
                    _batchFile.BatchSheetName = Metadata.MetadataSheet;
                }
            }
        }

        /// <summary>
        /// Same as the two-argument constructor, except that TaskSettingsPath is set first so it is
        /// in place before Read runs.
        /// </summary>
        public OldTaskSettings(string taskname, string type, string tasksettingspath)
            : base(taskname, type)
        {
            m_ItemsToImport = null;
            _itemsToReimport = null;
            _errorItemsToFixOnReimport = null;
            TaskSettingsPath = tasksettingspath;
            if (TaskName != "")
            {
                // Read
                Read();
                Dataset.AcceptChanges();

                RetrieveTaskDetailsFromDataSet();
            }

            // Solving the upward compatibility issue
            if (!Metadata.DoNotImportAndPropagate)
            {
                Metadata.DoNotImportAndPropagate = false;
            }
            if (FileOptions.BufferingMaxSizeKB == 1)
            {
                FileOptions.BufferingMaxSizeKB = 1;
            }


            if (type == TaskTypes.SharepointOnlineImport || type == TaskTypes.SharepointOnlineExport)
            {
                // Same batch-file fallback as in the other constructor.
                if (string.IsNullOrEmpty(_batchFile.BatchFileName) && !string.IsNullOrEmpty(Metadata.MetadataFile))
                {
                    _batchFile.BatchFileName = Metadata.MetadataFile;
                    _batchFile.BatchSheetName = Metadata.MetadataSheet;
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Checks a metadata file's headers for this task type and counts its records. It returns
        /// true or throws, and never returns false. The header row and at most one data row are
        /// kept in m_ExtractedMetadataTable. Every failure, including a missing file or any OLE DB
        /// exception, clears that table and throws an Exception whose message holds the validation
        /// text followed by the exception text.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {

            var con = default(OleDbConnection);
            var da = default(OleDbDataAdapter);
            var cmd = default(OleDbCommand);
            var flagError = false;
            var errorMessage = "";
            recordCount = 0;

            // A missing file is recorded as a DoesMetadataFileExist failure, and no reading is
            // attempted.
            if (File.Exists(metadataFile) == false)
            {
                errorMessage = ModelConstants.ERRMSG_METADATAFILE;
                flagError = true;
                CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, ModelConstants.FALSE);
            }
            else
            {
                // sheetName is passed by reference, so the connection-string builder may change
                // it. The changed name is the one both queries below use.
                var sSecondaryStrCon = new StringBuilder(FileInfoFetcher.GenerateConnectionString(metadataFile, ref sheetName));
                try
                {
                    con = new OleDbConnection(sSecondaryStrCon.ToString());
                    con.Open();
                    da = new OleDbDataAdapter(string.Format(ModelConstants.QRY_READCOLUMNS, sheetName), con);

                    // Disposes the table from an earlier call before replacing it.
                    if (m_ExtractedMetadataTable != null)
                    {
                        m_ExtractedMetadataTable.Dispose();
                        m_ExtractedMetadataTable = null;
                    }

                    m_ExtractedMetadataTable = new DataTable();

                    // Fill(1, 1, ...) starts at record 1 and takes at most one record. That is
                    // enough to build the column schema without loading the whole sheet; the
                    // record count comes from the separate query below.
                    da.Fill(1, 1, m_ExtractedMetadataTable);

                    // Every task type except the report requires a Path column. When it is
                    // missing, the error text depends on the task type and batch mode, and the
                    // per-type checks in the else branch are skipped.
                    if (TaskType != TaskTypes.SharepointOnlineWSReport && m_ExtractedMetadataTable.Columns.IndexOf(ModelConstants.COLUMN_PATH) == -1)
                    {
                        if (TaskType == TaskTypes.SharepointOnlineImport)
                        {
                            if (_isBatchFile)
                            {
                                errorMessage = ModelConstants.ERRMSG_PATH_WHOLESITE;
                                flagError = true;
                            }
                            else
                            {
                                errorMessage = ModelConstants.ERRMSG_PATH;
                                flagError = true;
                            }
                        }
                        else
                        {
                            errorMessage = ModelConstants.ERRMSG_PATH;
                            flagError = true;
                        }
                        // Records the detailed path and destination-path results even though this
                        // check has already failed.
                        ValidatePathFieldForTaskValidation();
                    }
                    else
                    {
                        // Written before the per-type checks. ValidatePathFieldForTaskValidation
                        // writes PathFieldCheck again afterwards, with an empty value for report
                        // tasks.
                        CheckSumUpdater.UpdateTaskActivity(TaskActivityType.PathFieldCheck, ModelConstants.TRUE);

                        switch (TaskType)
                        {
                            case TaskTypes.SharepointOnlineExport:
                                // A single column means the sheet has Path and no metadata fields.
                                if (m_ExtractedMetadataTable.Columns.Count == 1)
                                {
                                    errorMessage = ModelConstants.ERRMSG_HEADERFIELD;
                                    flagError = true;
                                }
                                break;
                            case TaskTypes.SharepointOnlineImport:
                                if (m_ExtractedMetadataTable.Columns.Count == 1)
                                {
                                    errorMessage = ModelConstants.ERRMSG_HEADERFIELD;
                                    flagError = true;
                                }
                                // For imports, the destination-path column is required only on the
                                // file-browser page. errorMessage is overwritten rather than
                                // appended, so a one-column sheet opened from that page reports
                                // only the destination-path error.
                                if (m_SelectedPage == PageNames.FileBrowser)
                                {
                                    if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.METAREX_DESTINATION_PATH) == -1)
                                    {
                                        errorMessage = ModelConstants.ERRMSG_DESTINATIONPATH;
                                        flagError = true;
                                        CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.FALSE);
                                    }
                                    else
                                    {
                                        CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.TRUE);
                                    }
                                }
                                break;
                            case TaskTypes.SharepointOnlineWSReport:
                                if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.METAREX_DESTINATION_PATH) == -1)
                                {
                                    errorMessage = ModelConstants.ERRMSG_REPORTCOLUMNHEADER;
                                    flagError = true;
                                    CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.FALSE);
                                }
                                else
                                {
                                    CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.TRUE);
                                }
                                break;
                        }
                        // Runs after the switch, so its DestinationPathFieldCheck entry is written
                        // after the one set above.
                        ValidatePathFieldForTaskValidation();
                    }

                    // Column names are HTML-decoded only when validation passed. For example, a
                    // header read as &quot;Title&quot; becomes "Title" with real quote marks.
                    if (!flagError)
                    {
                        foreach (DataColumn dc in m_ExtractedMetadataTable.Columns)
                        {
                            dc.ColumnName = HttpUtility.HtmlDecode(dc.ColumnName); // To cater for double quotes.
                        }
                    }

                    recordCount = 0;

                    // Runs even after a validation error and puts the first column's name into the
                    // count query. A sheet with no columns makes Columns[0] throw, and the catch
                    // turns that into part of the message.
                    cmd = new OleDbCommand();
                    cmd.Connection = con;
                    cmd.CommandText = string.Format(ModelConstants.QRY_RECORDCOUNT, m_ExtractedMetadataTable.Columns[0].ColumnName, sheetName);

                    recordCount = Convert.ToInt64(cmd.ExecuteScalar());

                    cmd.Dispose();
                    cmd = null;
                }
                catch (Exception ex)
                {
                    // Any exception, from opening the file to counting, is appended on a new line
                    // after whatever validation message is already set.
                    flagError = true;
                    errorMessage += ModelConstants.SYM_NEWLINE + ex.Message;
                }
                finally
                {
                    // The connection and adapter are closed here whether or not an exception
                    // occurred.
                    if (con != null)
                    {
                        con.Close();
                        con.Dispose();
                        con = null;
                    }
                    if (da != null)
                    {
                        da.Dispose();
                        da = null;
                    }
                }
            }

            // Failure is reported only by exception. The header table is dropped first, so
            // ExtractedMetadataTable returns null.
            if (flagError == true)
            {
                m_ExtractedMetadataTable = null;
                throw new Exception(errorMessage);
            }

            return true;
        }

        /// <summary>
        /// Two-argument check with the same Path rules as the other overload, but it loads the
        /// whole sheet into m_ExtractedMetadataTable and counts no records. For imports it requires
        /// the destination-path column whenever _isBatchFile is set, not by page. It throws on any
        /// failure, so it only ever returns true.
        /// </summary>
        public bool IsValidMetadataTable(string MetadataFile, string SheetName)
        {
            OleDbDataAdapter da = null;
            bool flagError = false;
            string errorMessage = "";

            if (File.Exists(MetadataFile) == false)
            {
                errorMessage = ModelConstants.ERRMSG_METADATAFILE;
                flagError = true;
                CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, ModelConstants.FALSE);
            }
            else
            {
                StringBuilder constring = new StringBuilder(FileInfoFetcher.GenerateConnectionString(MetadataFile, ref SheetName));
                try
                {
                    // The adapter is given a connection string rather than a connection, so Fill
                    // opens and closes its own connection.
                    da = new OleDbDataAdapter(string.Format(ModelConstants.QRY_READCOLUMNS, SheetName), constring.ToString());
                    m_ExtractedMetadataTable = new DataTable();
                    // Fills every row, not just one as the three-argument overload does.
                    da.Fill(m_ExtractedMetadataTable);

                    if (TaskType != TaskTypes.SharepointOnlineWSReport && m_ExtractedMetadataTable.Columns.IndexOf(ModelConstants.COLUMN_PATH) == -1)
                    {
                        if (TaskType == TaskTypes.SharepointOnlineImport)
                        {
                            if (_isBatchFile)
                            {
                                errorMessage = ModelConstants.ERRMSG_PATH_WHOLESITE;
                                flagError = true;
                            }
                            else
                            {
                                errorMessage = ModelConstants.ERRMSG_PATH;
                                flagError = true;
                            }
                        }
                        else
                        {
                            errorMessage = ModelConstants.ERRMSG_PATH;
                            flagError = true;
                        }
                        ValidatePathFieldForTaskValidation();
                    }
                    else
                    {
                        switch (TaskType)
                        {
                            case TaskTypes.SharepointOnlineImport:
                                if (m_ExtractedMetadataTable.Columns.Count == 1)
                                {
                                    // Imports with a single column report ERR_HEADERS_ONTENTASK
                                    // here instead of ERRMSG_HEADERFIELD.
                                    errorMessage = ModelConstants.ERR_HEADERS_ONTENTASK;
                                    flagError = true;
                                }
                                if (_isBatchFile)
                                {
                                    if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.METAREX_DESTINATION_PATH) == -1)
                                    {
                                        errorMessage = ModelConstants.ERRMSG_DESTINATIONPATH;
                                        flagError = true;
                                        CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.FALSE);
                                    }
                                    else
                                    {
                                        CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.TRUE);
                                    }
                                }
                                break;
                            case TaskTypes.SharepointOnlineExport:
                                if (m_ExtractedMetadataTable.Columns.Count == 1)
                                {
                                    errorMessage = ModelConstants.ERRMSG_HEADERFIELD;
                                    flagError = true;
                                }
                                break;
                            case TaskTypes.SharepointOnlineWSReport:
                                // A report task without a destination-path column fails. When the
                                // column is present, only ValidatePathFieldForTaskValidation
                                // records the result.
                                if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.METAREX_DESTINATION_PATH) == -1)
                                {
                                    errorMessage = ModelConstants.ERRMSG_REPORTCOLUMNHEADER;
                                    flagError = true;
                                    CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ModelConstants.FALSE);
                                }
                                break;
                        }
                        ValidatePathFieldForTaskValidation();
                    }

                    if (!flagError)
                    {
                        foreach (DataColumn dc in m_ExtractedMetadataTable.Columns)
                        {
                            dc.ColumnName = HttpUtility.HtmlDecode(dc.ColumnName); // To cater for double quotes.
                        }
                    }

                }
                catch (Exception ex)
                {
                    flagError = true;
                    errorMessage += ModelConstants.SYM_NEWLINE + ex.Message;
                }
                finally
                {
                    if (da != null)
                    {
                        da.Dispose();
                        da = null;
                    }
                }
            }

            if (flagError == true)
            {
                m_ExtractedMetadataTable = null;
                throw new Exception(errorMessage);
            }

            return !flagError;
        }

        /// <summary>
        /// Null before any check and after a failed one.
        /// </summary>
        public DataTable ExtractedMetadataTable()
        {
            return m_ExtractedMetadataTable;
        }

        /// <summary>
        /// Creates the settings components and adds their tables to Dataset. The tables must be
        /// added before the relations, because a DataRelation can only be added between tables of
        /// the same DataSet. The item lists are not part of this structure.
        /// </summary>
        public override void GenerateStructure()
        {
            string metadataColumnNameId = SharableConstants.METAXMLELEMENT_ID;

            m_Site = new SiteDetails();
            m_FolderOptions = new FolderOptions();
            m_FileOptions = new FileOptions();
            m_Metadata = new Metadata();
            _batchFile = new BatchFile();

            m_MetadataRuleSettings = new FolderMetadataRuleSettings();
            _reimportOptions = new ReimportOptions();
            _sourceMoveItem = new SourceMoveItem();

            // Add tables to dataset
            Dataset.Tables.Add(m_Site.Table);
            Dataset.Tables.Add(m_FolderOptions.Table);
            Dataset.Tables.Add(m_FileOptions.Table);
            Dataset.Tables.Add(m_Metadata.Table);
            Dataset.Tables.Add(_batchFile.Table);
            Dataset.Tables.Add(m_Metadata.Columns.Table);
            Dataset.Tables.Add(m_Metadata.FileProperties.Table);
            Dataset.Tables.Add(m_MetadataRuleSettings.Table);
            Dataset.Tables.Add(m_MetadataRuleSettings.Rules.Table);
            Dataset.Tables.Add(_reimportOptions.Table);
            Dataset.Tables.Add(_sourceMoveItem.Table);

            // Apply relations
            DataRelation relationColumns = new DataRelation(SharableConstants.METAXML_COLUMNS, m_Metadata.Table.Columns[metadataColumnNameId], m_Metadata.Columns.Table.Columns[metadataColumnNameId], true);
            DataRelation relationProperties = new DataRelation(ModelConstants.STRUCTURE_FILEPROPERTIES, m_Metadata.Table.Columns[metadataColumnNameId], m_Metadata.FileProperties.Table.Columns[metadataColumnNameId], true);
            Dataset.Relations.Add(relationColumns);
            relationColumns.Nested = true;
            Dataset.Relations.Add(relationProperties);
            relationProperties.Nested = true;
        }

        /// <summary>
        /// Saves the task settings through the base class, then, for import tasks, writes the item
        /// list to the task's CSV file. When the base save fails it returns false without touching
        /// the items.
        /// </summary>
        public virtual bool Save(bool doesincludeSchedule)
        {
            // Set before base.Save so the re-import flag is saved with the task.
            this.CreatedThroughReimportFeature = this.IsReimportTaskCreation || this.IsTaskReimport;
            if (base.Save() == false)
            {
                return false;
            }
            if (base.TaskType == TaskTypes.SharepointOnlineImport)
            {
                // Reading ItemsToImport loads the list first if it was never accessed. An import's
                // items are therefore read from its batch file and then written to
                // TaskSettingsCSVFile.
                ItemsToImport.ContentFileName = this.TaskSettingsCSVFile;
                ItemsToImport.Save();
            }

            return true;
        }

        /// <summary>
        /// Records detailed path results through CheckSumUpdater. Path is checked only for import
        /// and export tasks: if present it records TRUE, plus ERRMSG_PATH1 when the column's type
        /// is not string; if missing it records FALSE and ERRMSG_PATH. Report tasks leave the path
        /// check empty. A present destination-path column is checked for import, export and report
        /// tasks, but its absence is recorded only for reports. Empty error text is recorded as
        /// FALSE.
        /// </summary>
        private void ValidatePathFieldForTaskValidation()
        {
            var pathField = "";
            var pathFieldError = "";

            var destPathField = "";
            var destPathFieldError = "";

            if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.COLUMN_PATH) != -1)
            {
                if (TaskType == TaskTypes.SharepointOnlineImport || TaskType == TaskTypes.SharepointOnlineExport)
                {
                    pathField = ModelConstants.TRUE;
                    if (m_ExtractedMetadataTable.Columns[SharableConstants.COLUMN_PATH].DataType != typeof(string))
                    {
                        pathFieldError += ModelConstants.ERRMSG_PATH1;
                    }
                }
            }
            else
            {
                if (TaskType == TaskTypes.SharepointOnlineImport || TaskType == TaskTypes.SharepointOnlineExport)
                {
                    pathField = ModelConstants.FALSE;
                    pathFieldError += ModelConstants.ERRMSG_PATH;
                }
            }

            if (m_ExtractedMetadataTable.Columns.IndexOf(SharableConstants.METAREX_DESTINATION_PATH) != -1)
            {
                if (TaskType == TaskTypes.SharepointOnlineImport || TaskType == TaskTypes.SharepointOnlineWSReport || TaskType == TaskTypes.SharepointOnlineExport)
                {
                    destPathField += destPathField.Trim() != "" ? ModelConstants.SYM_NEWLINE : "";
                    destPathField += ModelConstants.TRUE;

                    if (m_ExtractedMetadataTable.Columns[SharableConstants.METAREX_DESTINATION_PATH].DataType != typeof(string))
                    {
                        destPathFieldError += destPathFieldError.Trim() != "" ? ModelConstants.SYM_NEWLINE : "";
                        destPathFieldError += ModelConstants.ERRMSG_DESTINATIONPATH1;
                    }
                }
            }
            else
            {
                if (TaskType == TaskTypes.SharepointOnlineWSReport)
                {
                    destPathField += destPathField.Trim() != "" ? ModelConstants.SYM_NEWLINE : "";
                    destPathField += ModelConstants.FALSE;
                    destPathFieldError += ModelConstants.ERRMSG_DESTINATIONPATH1;
                }
            }

            CheckSumUpdater.UpdateTaskActivity(TaskActivityType.PathFieldCheck, pathField);
            CheckSumUpdater.UpdateTaskActivity(TaskActivityType.PathFieldValidate, pathFieldError == "" ? ModelConstants.FALSE : pathFieldError);

            CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, destPathField);
            CheckSumUpdater.UpdateTaskActivity(TaskActivityType.DestinationPathFieldValidate, destPathFieldError == "" ? ModelConstants.FALSE : destPathFieldError);

            // A single column is recorded as a header error in ReadMetadataFields, in addition to
            // whatever the caller already found.
            if (m_ExtractedMetadataTable.Columns.Count == 1)
            {
                CheckSumUpdater.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, ModelConstants.ERRMSG_HEADERFIELD);
            }
            else
            {
                CheckSumUpdater.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, ModelConstants.FALSE);
            }
        }

        /// <summary>
        /// Builds a new item list on each call, replacing the current one, and points it at the
        /// file for this task type. Exports use the task's CSV file, imports the batch file and
        /// sheet, and reports the metadata file and sheet. If there is no file name it returns
        /// before reading, which leaves an empty list.
        /// </summary>
        public void getItemsToImport()
        {
            m_ItemsToImport = new ItemsToImport(this.TaskType);
            // The task reads its item file page by page (TaskSettings.Reader).
            m_ItemsToImport.PagewiseReader = this as IReadPage;
            switch (TaskType)
            {
                case TaskTypes.SharepointOnlineExport:
                    if (TaskName == "")
                        return;
                    m_ItemsToImport.ContentFileName = this.TaskSettingsCSVFile;
                    break;
                case TaskTypes.SharepointOnlineImport:
                    if (_batchFile.BatchFileName == "")
                        return;
                    m_ItemsToImport.ContentFileName = _batchFile.BatchFileName;
                    m_ItemsToImport.ContentSheetName = _batchFile.BatchSheetName;
                    // Imports always read the whole batch file at once, whatever the page-wise
                    // setting was before.
                    this.IsPagewiseWork = false;
                    break;
                case TaskTypes.SharepointOnlineWSReport:
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Importing.GetItemsToImport()", ModelConstants.ERRMSG_REPORTTASKNOTSUPPORTED, Metadata.MetadataFile);
                    if (m_Metadata.MetadataFile == "")
                        return;
                    m_ItemsToImport.ContentFileName = m_Metadata.MetadataFile;
                    m_ItemsToImport.ContentSheetName = m_Metadata.MetadataSheet;
                    break;
            }

            // For page-wise export or report tasks the list is left unread here.
            if (!this.IsPagewiseWork)
            {
                m_ItemsToImport.Read();
            }
        }

        /// <summary>
        /// Always replaces the current list. It is read from the earlier run's files that the
        /// re-import screens choose (the item index, and the error activity file for docking and
        /// document-copy tasks), and is saved to the task's re-import file.
        /// </summary>
        public void PopulateItemsToReimport()
        {
            // If this task does not implement IReadPage, the cast yields null and the next line
            // throws a NullReferenceException.
            IReadPage reimportFiles = this as IReadPage;
            _itemsToReimport = new ItemsToReimport(this.TaskType, reimportFiles.ReimportItemsFileName, this.TaskName, reimportFiles.ReimportErrorActivityFileName);
            _itemsToReimport.ReimportItemActivityPath = reimportFiles.ReimportActivityFileName;
            _itemsToReimport.ReimportItemPath = this.TaskSettingsReimportCSVFile;
            _itemsToReimport.Read();
        }

        /// <summary>
        /// Always replaces the current list with an empty one, which the failed-items dialog
        /// reads and marks.
        /// </summary>
        public void PopulateErrorItemsToFixOnReimport()
        {
            _errorItemsToFixOnReimport = new ErrorItemsToFixOnReimport();
        }
        /// <summary>
        /// getItemsToImport sets this to false for import tasks.
        /// </summary>
        public bool IsPagewiseWork
        {
            get { return _isPagewiseWork; }
            set { _isPagewiseWork = value; }
        }

        #endregion
    }
}
