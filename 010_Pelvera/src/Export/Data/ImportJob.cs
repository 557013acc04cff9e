/*
 * Checks, counts and pages through an import task's batch file and metadata file, and saves the
 * task's settings tables together with its intermediate output. Text files are split into lines by
 * hand-written readers that end a line only at Environment.NewLine, and each line is split into
 * fields by GetEntityValues using the session delimiter; paths ending in the macro-enabled
 * workbook extension go through OpenXmlManager instead. The check methods build header-only tables
 * in importedTable or metadataColumns and record row counts, and the paging methods then refill
 * those same tables with one window of rows per call. OpenLogFile must run before ReadGroupCounts,
 * which walks the shared logReader forward and keeps one read-ahead row in the session fields, and
 * CloseReader ends that walk. Several helpers are created on first access, so the fields they read
 * (process type, MetadataFilePath, IsPageMode) must be set before then.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text;
using App.Importing;
using Contracts;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

namespace Export.Data
{
    public partial class ImportJob : DataProjectBase, IImportSource
    {
        #region Constructors
        /// <summary>
        /// Builds a job for an existing or new task; if the base class reports a non-empty loading
        /// value, the saved task is read in, the DataSet is marked unchanged and the base finishes
        /// organising the load.
        /// </summary>
        public ImportJob(string name, string id)
            : base(name, id)
        {
            batchFilePath = string.Empty;
            dataSheetName = string.Empty;
            statusMessage = string.Empty;
            warningMessage = string.Empty;
            metadataFilePath = string.Empty;
            secondaryFilePath = string.Empty;
            recordIndex = new Dictionary<int, string[]>();
            errorFile = string.Empty;
            sessionComment = string.Empty;
            tableLoader = null;
            importWriter = null;
            previewLoader = null;
            importedTable = new System.Data.DataTable();
            metadataColumns = new System.Data.DataTable();

            // InitSession must run before any parsing, because GetEntityValues splits on
            // separators[0], which is filled here.
            InitSession();

            // Only runs when a loading value is set; a new task skips reading and keeps the empty
            // structures.
            if (base.GetLoading() != "")
            {
                this.Read();
                // AcceptChanges resets every row's state to Unchanged, so data that was just
                // loaded is not later reported as an edit of the DataSet.
                base.GetDataSet().AcceptChanges();
                base.OrganizeLoad();
            }

            if (!this.FileSettings.ImportEnabled)
            {
                this.FileSettings.ImportEnabled = false;
            }
            if (this.StatisticsTable.Revision == 1L)
            {
                this.StatisticsTable.Revision = 1L;
            }
            // After this block ReportMissingFiles is true whatever the loaded settings held; this
            // and the checks above read FileSettings, StatisticsTable and ImportOptions, so those
            // objects must already exist when the constructor body runs.
            if (!this.ImportOptions.ReportMissingFiles)
            {
                this.ImportOptions.ReportMissingFiles = true;
            }
        }
        /// <summary>
        /// Same as the two-argument constructor, except that the given loading value is handed to
        /// the base before the load check, so a non-empty value makes the saved task be read.
        /// </summary>
        public ImportJob(string name, string id, string loading)
            : base(name, id)
        {
            batchFilePath = string.Empty;
            dataSheetName = string.Empty;
            statusMessage = string.Empty;
            warningMessage = string.Empty;
            metadataFilePath = string.Empty;
            secondaryFilePath = string.Empty;
            recordIndex = new Dictionary<int, string[]>();
            errorFile = string.Empty;
            sessionComment = string.Empty;
            tableLoader = null;
            importWriter = null;
            previewLoader = null;
            importedTable = new System.Data.DataTable();
            metadataColumns = new System.Data.DataTable();

            InitSession();

            // SetLoad has to come before GetLoading below; otherwise the load check would see the
            // base's previous value.
            base.SetLoad(loading);
            if (base.GetLoading() != "")
            {
                this.Read();
                base.GetDataSet().AcceptChanges();
                base.OrganizeLoad();
            }

            if (!this.FileSettings.ImportEnabled)
            {
                this.FileSettings.ImportEnabled = false;
            }
            if (this.StatisticsTable.Revision == 1L)
            {
                this.StatisticsTable.Revision = 1L;
            }
            if (!this.ImportOptions.ReportMissingFiles)
            {
                this.ImportOptions.ReportMissingFiles = true;
            }
        }
        #endregion

        #region Properties
        public SiteConnectionSettings MainTable
        {
            get { return mainTable; }
        }
        public Pelvera.DocKIT.Controls.ColumnMapping ColumnMappings
        {
            get { return columnMappings; }
            set { columnMappings = value; }
        }
        public ColumnMappingSettings FileSettings
        {
            get { return fileSettings; }
            set { fileSettings = value; }
        }
        public FlagTable MetadataSettingsTable
        {
            get { return metadataSettingsTable; }
        }
        public BufferingSettings StatisticsTable
        {
            get { return statisticsTable; }
        }
        /// <summary>
        /// Created on first read through InitTableLoader, so the process type, task identification
        /// and IsPageMode in effect at that moment decide how it is built.
        /// </summary>
        public MetadataWriter TableLoader
        {
            get
            {
                if (tableLoader == null)
                {
                    InitTableLoader();
                }
                return tableLoader;
            }
        }
        /// <summary>
        /// Built on first read by InitProcessSettings; the settings path is only given a value when
        /// a loading value is set at that moment.
        /// </summary>
        public a.ConnectionSettings ConnectionSettings
        {
            get
            {
                if (connectionSettings == null)
                {
                    InitProcessSettings();
                }
                return connectionSettings;
            }
        }
        public a.ImportOptions ImportOptions
        {
            get { return importOptions; }
        }
        public bool HasChanges
        {
            get { return hasChanges; }
            set { hasChanges = value; }
        }
        public bool CopyFiles
        {
            get { return copyFiles; }
            set { copyFiles = value; }
        }
        /// <summary>
        /// Created on first read with the MetadataFilePath in effect then; later changes to
        /// MetadataFilePath do not reach the existing writer unless InitImportWriter is called
        /// again.
        /// </summary>
        public FileEntryTable ImportWriter
        {
            get
            {
                if (importWriter == null)
                {
                    InitImportWriter();
                }
                return importWriter;
            }
        }
        /// <summary>
        /// Created on first read; the loader is handed this job and loads its XML straight away.
        /// </summary>
        public ActivityReporter PreviewLoader
        {
            get
            {
                if (previewLoader == null)
                {
                    InitPreviewLoader();
                }
                return previewLoader;
            }
        }
        public SummaryPropertySource SourceTables
        {
            get { return sourceTables; }
        }
        public CustomPropertySource TargetTables
        {
            get { return targetTables; }
        }
        public AttributeFlagsRow ExtraTables
        {
            get { return extraTables; }
        }
        public MoveRuleTable ErrorTables
        {
            get { return errorTables; }
        }
        public TextValueTable MappingSettings
        {
            get { return mappingSettings; }
            set { mappingSettings = value; }
        }
        /// <summary>
        /// Holds two slots, of which only the first is filled and used as the field delimiter by
        /// GetEntityValues.
        /// </summary>
        public string[] Separators
        {
            get { return separators; }
        }
        /// <summary>
        /// Must be set before ReadAsPage is asked for a single workbook row, because that path
        /// calls this reader rather than the static OpenXmlManager methods.
        /// </summary>
        public OpenXmlManager OpenXmlReader
        {
            get { return openXmlReader; }
            set { openXmlReader = value; }
        }
        /// <summary>
        /// Owned and positioned by the caller; ReadLinesAt reads forward from wherever this reader
        /// currently stands, so successive calls walk through the file.
        /// </summary>
        public StreamReader LineReader
        {
            get { return lineReader; }
            set { lineReader = value; }
        }
        public FileStream DataStream
        {
            get { return dataStream; }
            set { dataStream = value; }
        }
        /// <summary>
        /// Set to true by every paging method; once true, a TableLoader created afterwards skips
        /// loading its XML.
        /// </summary>
        public bool IsPageMode
        {
            get { return isPageMode; }
            set { isPageMode = value; }
        }
        public string BatchFilePath
        {
            get { return batchFilePath; }
            set { batchFilePath = value; }
        }
        public string DataSheetName
        {
            get { return dataSheetName; }
            set { dataSheetName = value; }
        }
        public string StatusMessage
        {
            get { return statusMessage; }
            set { statusMessage = value; }
        }
        public string WarningMessage
        {
            get { return warningMessage; }
            set { warningMessage = value; }
        }
        /// <summary>
        /// Filled by CountRecords for Update tasks, keyed by the integer in the second field of
        /// each data-file row.
        /// </summary>
        public Dictionary<int, string[]> RecordIndex
        {
            get
            {
                return recordIndex;
            }
            set
            {
                recordIndex = value;
            }
        }
        public string MetadataFilePath
        {
            get { return metadataFilePath; }
            set { metadataFilePath = value; }
        }
        public string SecondaryFilePath
        {
            get { return secondaryFilePath; }
            set { secondaryFilePath = value; }
        }
        /// <summary>
        /// Holds the metadata file's columns after CheckMetadataFile and its current page of rows
        /// after the metadata paging methods.
        /// </summary>
        public DataTable MetadataColumns
        {
            get { return metadataColumns; }
        }
        /// <summary>
        /// Holds the batch file's columns after CheckBatchFile and its current page of rows after
        /// ReadAsPage; those methods may replace the instance, so a caller should not keep an old
        /// reference.
        /// </summary>
        public DataTable ImportedTable
        {
            get { return importedTable; }
            set { importedTable = value; }
        }
        /// <summary>
        /// Set by CheckBatchFile; for text files this is the number of lines minus the header line,
        /// as computed by GetFileLinesCount.
        /// </summary>
        public long TotalRows
        {
            get { return totalRows; }
        }
        /// <summary>
        /// Set by CheckMetadataFile in the same way as TotalRows is set for the batch file.
        /// </summary>
        public long MetadataRowCount
        {
            get { return metadataRowCount; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Validates the batch file and loads only its header into importedTable; it either returns
        /// true or throws an Exception whose message is the last log message chosen, with task
        /// activity updates reported along the way.
        /// </summary>
        public bool CheckBatchFile()
        {
            bool error = false;
            long totalrows = 0;
            string value = string.Empty;
            string[] columns = null;
            string errormsg = string.Empty;
            string logmsg = string.Empty;

            // The table is emptied first so that a failed check never leaves columns from a
            // previous file behind.
            importedTable.Columns.Clear();
            importedTable.Rows.Clear();

            if (!File.Exists(BatchFilePath))
            {
                // A missing file is reported to the task activity through errormsg and then stops
                // the method through the throw at the end.
                error = true;
                errormsg = ImportMessages.File();
                logmsg = ImportMessages.BatchFileError();
            }
            else if (BatchFilePath.EndsWith(ImportMessages.Read(), StringComparison.InvariantCultureIgnoreCase))
            {
                // Paths ending in the extension returned by ImportMessages.Read are refused
                // outright as an unsupported batch format.
                error = true;
                errormsg = ImportMessages.UnSupportedBatchFormat();
                logmsg = ImportMessages.UnSupportedBatchFormatMessage();
            }
            else if (BatchFilePath.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Workbook branch: a table is requested from the named sheet with the
                    // arguments 1 and 1, and the row count is requested separately; any message
                    // returned through logmsg, or a null table, is turned into an exception so
                    // that the catch below replaces it with the generic access messages.
                    importedTable = OpenXmlManager.GetExtractedMetadataTable(BatchFilePath, DataSheetName, 1, 1, ref logmsg);
                    totalrows = OpenXmlManager.GetRowCount(BatchFilePath, DataSheetName, ref logmsg);
                    if (!string.IsNullOrEmpty(logmsg) || importedTable == null)
                    {
                        throw new System.Exception(logmsg);
                    }
                }
                catch
                {
                    error = true;
                    errormsg = ImportMessages.BatchFileAccessCheck();
                    logmsg = ImportMessages.BatchFileAccessCheckMessage();
                }
            }
            else
            {
                try
                {
                    value = ReadLineAt(BatchFilePath, 0);
                    columns = GetEntityValues(value);
                    foreach (string v in columns)
                    {
                        System.Data.DataColumn column = new System.Data.DataColumn();
                        column.ColumnName = v;
                        // For Upload tasks some columns are hidden: when the complete path is
                        // read, every column except the four path and type columns named below is
                        // marked Hidden; otherwise only the two entity path columns are Hidden,
                        // matched ignoring case.
                        if (base.GetProcessType() == ImportMessages.Upload())
                        {
                            if (base.IsReadCompletePath())
                            {
                                if (!string.Equals(v, ImportMessages.FilePath(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(v, ImportMessages.DestinationPath(), StringComparison.InvariantCultureIgnoreCase)
                                    && !string.Equals(v, ImportMessages.FolderPath(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(v, ImportMessages.BaseType(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    column.ColumnMapping = System.Data.MappingType.Hidden;
                                }
                            }
                            else if (string.Equals(v, ImportMessages.InternalEntityPath(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(v, ImportMessages.EntityPath(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                column.ColumnMapping = System.Data.MappingType.Hidden;
                            }
                        }
                        importedTable.Columns.Add(column);
                    }
                    // The count excludes the header line, so a file with a header and three data
                    // lines gives 3.
                    totalrows = this.GetFileLinesCount(BatchFilePath);
                }
                catch
                {
                    error = true;
                    errormsg = ImportMessages.BatchFileAccessCheck();
                    logmsg = ImportMessages.BatchFileAccessCheckMessage();
                }
            }

            // The count is stored even when the checks below fail, so TotalRows reflects the file
            // that was last examined.
            totalRows = totalrows;
            // An empty errormsg here means the file was found and read; a non-empty one carries
            // the user-facing failure text.
            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, errormsg);
            if (!error && importedTable != null)
            {
                // Every process type except DeleteObject needs a FilePath column; a missing one
                // fails the check without further activity updates.
                if (base.GetProcessType() != ImportMessages.DeleteObject() && importedTable.Columns.IndexOf(ImportMessages.FilePath()) == -1)
                {
                    error = true;
                    logmsg = ImportMessages.BatchFileAccessCheckMessage();
                }
                else
                {
                    ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.PathFieldCheck, ImportMessages.CheckPathField());
                    string processtype = base.GetProcessType();
                    // Update needs more than one column and a DestinationPath column; when both
                    // fail, the destination message assigned second is the one thrown.
                    if (processtype == ImportMessages.Update())
                    {
                        if (importedTable.Columns.Count == 1)
                        {
                            logmsg = ImportMessages.OnlyDestinationColumnAvailable();
                            error = true;
                        }
                        if (importedTable.Columns.IndexOf(ImportMessages.DestinationPath()) == -1)
                        {
                            logmsg = ImportMessages.DestinationPathColumnNotAvailablecheck();
                            error = true;
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathRequired());
                        }
                        else
                        {
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.OptionalDestinationPath());
                        }
                    }
                    else if (processtype == ImportMessages.DeleteObject())
                    {
                        // DeleteObject needs a DestinationPath column, and the activity text
                        // records whether it was found.
                        if (importedTable.Columns.IndexOf(ImportMessages.DestinationPath()) == -1)
                        {
                            logmsg = ImportMessages.BatchMappingEntityLevel();
                            error = true;
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.MandatoryDestinationPath());
                        }
                        else
                        {
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.OptionalDestinationPath());
                        }
                    }
                }
                // HTML entities in the column names are decoded only after all checks pass, and
                // the required-column lookups above use the names as read, before decoding.
                if (!error)
                {
                    foreach (System.Data.DataColumn column in importedTable.Columns)
                    {
                        column.ColumnName = System.Web.HttpUtility.HtmlDecode(column.ColumnName);
                    }
                }
            }
            // Any failure, from any branch, ends in this single throw carrying logmsg.
            if (error)
            {
                throw new System.Exception(logmsg);
            }
            return true;
        }
        /// <summary>
        /// Validates the metadata file named by fileSettings.SourceColumnName, using
        /// fileSettings.TargetColumnName as the sheet for workbooks, and loads only its header into
        /// metadataColumns; it returns true or throws, like CheckBatchFile.
        /// </summary>
        public bool CheckMetadataFile()
        {
            bool error = false;
            long totalrows = 0;
            string value = string.Empty;
            string[] columns = null;
            string errormsg = string.Empty;
            string logmsg = string.Empty;

            metadataColumns.Columns.Clear();
            metadataColumns.Rows.Clear();

            // A missing metadata file fails here, and the error goes to the task activity before
            // the throw at the end.
            if (!File.Exists(fileSettings.SourceColumnName))
            {
                error = true;
                errormsg = ImportMessages.File();
                logmsg = ImportMessages.MetadataFileError();
            }
            else if (fileSettings.SourceColumnName.EndsWith(ImportMessages.Read(), StringComparison.InvariantCultureIgnoreCase))
            {
                error = true;
                errormsg = ImportMessages.UnSupportedBatchFormat();
                logmsg = ImportMessages.UnSupportedBatchFormatMessage();
            }
            else if (fileSettings.SourceColumnName.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Unlike the batch check, a message returned through logmsg is not turned into
                    // a failure here; only an exception from the workbook calls fails this branch,
                    // and its own message is the one thrown.
                    metadataColumns = OpenXmlManager.GetExtractedMetadataTable(fileSettings.SourceColumnName, fileSettings.TargetColumnName, 1, 1, ref logmsg);
                    totalrows = OpenXmlManager.GetRowCount(fileSettings.SourceColumnName, fileSettings.TargetColumnName, ref logmsg);
                }
                catch (System.Exception ex)
                {
                    error = true;
                    errormsg = ImportMessages.MetadataFileAccessErrorUser();
                    logmsg = ex.Message;
                }
            }
            else
            {
                try
                {
                    value = ReadLineAt(fileSettings.SourceColumnName, 0);
                    columns = GetEntityValues(value);

                    foreach (string v in columns)
                    {
                        metadataColumns.Columns.Add(v);
                    }
                    totalrows = this.GetFileLinesCount(fileSettings.SourceColumnName);
                }
                catch (System.Exception ex)
                {
                    error = true;
                    errormsg = ImportMessages.MetadataFileAccessErrorUser();
                    logmsg = ex.Message;
                }
            }

            // Stored even when the later column checks fail.
            metadataRowCount = totalrows;
            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, errormsg);
            if (!error && metadataColumns != null)
            {
                // Every process type except DeleteObject needs a FilePath column in the metadata
                // file.
                if (base.GetProcessType() != ImportMessages.DeleteObject() && metadataColumns.Columns.IndexOf(ImportMessages.FilePath()) == -1)
                {
                    logmsg = ImportMessages.MetadataColumnCheckMessage();
                    error = true;
                }
                else
                {
                    ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.PathFieldCheck, ImportMessages.CheckMetadataPathField());
                    string processtype = base.GetProcessType();
                    // For Upload and Update, a file holding only one column fails, because it
                    // would carry the path and no metadata values.
                    if (processtype == ImportMessages.Upload() || processtype == ImportMessages.Update())
                    {
                        if (metadataColumns.Columns.Count == 1)
                        {
                            logmsg = ImportMessages.OnlyPathDataAvailableMessage();
                            error = true;
                        }
                    }
                    else if (processtype == ImportMessages.DeleteObject())
                    {
                        // DeleteObject needs a DestinationPath column, as in the batch check.
                        if (metadataColumns.Columns.IndexOf(ImportMessages.DestinationPath()) == -1)
                        {
                            logmsg = ImportMessages.BatchMappingEntityLevel();
                            error = true;
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.MandatoryDestinationPath());
                        }
                        else
                        {
                            ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, ImportMessages.OptionalDestinationPath());
                        }
                    }
                }

                if (!error)
                {
                    // Decoding happens only after the checks pass, and the outcome is reported as
                    // a success or failure of reading the metadata fields.
                    foreach (System.Data.DataColumn column in metadataColumns.Columns)
                    {
                        column.ColumnName = System.Web.HttpUtility.HtmlDecode(column.ColumnName);
                    }
                    ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, ImportMessages.ReadMetadataFieldsMessage());
                }
                else
                {
                    ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, ImportMessages.ReadMetadataFieldsFailureMessage());
                }
            }

            // Any failure ends in this throw with logmsg as the message.
            if (error)
            {
                throw new System.Exception(logmsg);
            }
            return true;
        }
        /// <summary>
        /// Reads a whole file into a new table, the first line supplying column names and every
        /// later line a row; it never throws, and a missing file gives an empty table.
        /// </summary>
        public System.Data.DataTable ReadFileTable(string path, string workbook)
        {
            string errormsg = "";
            string file = path;
            string worksheet = workbook;
            System.Data.DataTable metadatatable = new System.Data.DataTable();
            try
            {
                if (!File.Exists(file))
                {
                    errormsg = string.Format(ImportMessages.FileDoesnotExist(), file);
                }
                else if (file.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Workbooks are read whole from the given sheet through the three-argument
                    // overload.
                    metadatatable = OpenXmlManager.GetExtractedMetadataTable(file, worksheet, ref errormsg);
                }
                else
                {
                    System.Collections.Generic.IEnumerable<string> lines = null;
                    // ReadLines keeps the header line, so count 0 below is the header.
                    lines = ReadLines(file);
                    int count = 0;
                    foreach (string item in lines)
                    {
                        try
                        {
                            string[] vals = GetEntityValues(item);
                            // count only advances after a line is handled without error, so if the
                            // header throws (for example on a duplicate column name) the next line
                            // is taken as the header again.
                            if (count == 0)
                            {
                                foreach (string value in vals)
                                {
                                    metadatatable.Columns.Add(value);
                                }
                            }
                            else
                            {
                                System.Data.DataRow newrow = metadatatable.NewRow();
                                // A row with more values than there are columns throws, and is
                                // logged and skipped; a shorter row leaves the remaining columns
                                // at their defaults.
                                newrow.ItemArray = vals;
                                metadatatable.Rows.Add(newrow);
                            }
                            count++;
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.MetadataTableDataLoadFromBatchMetaFileErrorMessage(), new object[] { ImportMessages.Line(), item, ex.Message });
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Errors outside a single line, such as failing to read the file, are logged and
                // whatever has been built so far is returned.
                errormsg = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.InitializeSourceMessage(), errormsg);
            }
            return metadatatable;
        }
        /// <summary>
        /// Creates the settings and table objects behind the public properties and registers their
        /// DataTables in the base DataSet, in a fixed order.
        /// </summary>
        public override void GenerateStructure()
        {
            mainTable = new SiteConnectionSettings();
            metadataSettingsTable = new FlagTable();
            statisticsTable = new BufferingSettings();
            fileSettings = new ColumnMappingSettings();
            mappingSettings = new TextValueTable();
            sourceTables = new SummaryPropertySource();
            targetTables = new CustomPropertySource();
            extraTables = new AttributeFlagsRow();
            errorTables = new MoveRuleTable();
            importOptions = new a.ImportOptions();

            // Each table has to be in the base DataSet for it to be read and saved along with the
            // task.
            base.GetDataSet().Tables.Add(mainTable.SchemaTable);
            base.GetDataSet().Tables.Add(metadataSettingsTable.SchemaTable);
            base.GetDataSet().Tables.Add(statisticsTable.Table);
            base.GetDataSet().Tables.Add(importOptions.SchemaTable);
            base.GetDataSet().Tables.Add(mappingSettings.SchemaTable);
            base.GetDataSet().Tables.Add(fileSettings.SchemaTable);
            base.GetDataSet().Tables.Add(sourceTables.OptionsTable);
            base.GetDataSet().Tables.Add(sourceTables.ChildTable.SchemaTable);
            base.GetDataSet().Tables.Add(targetTables.SchemaTable);
            base.GetDataSet().Tables.Add(targetTables.Details.SchemaTable);
            base.GetDataSet().Tables.Add(extraTables.Table);
            base.GetDataSet().Tables.Add(errorTables.SchemaTable);
        }
        /// <summary>
        /// Saves the base task and then, when there are changes, writes the intermediate file and
        /// optionally backs up the source files; it returns false only when the base save fails.
        /// </summary>
        public override bool Save()
        {
            // The base is told to save when either flag is set, and this has to happen before
            // base.Save is called.
            base.SetSave(CopyFiles || HasChanges);
            if (!base.Save())
            {
                return false;
            }
            // The writer output and the file copies both depend on HasChanges, so CopyFiles alone
            // does not copy anything here.
            if (HasChanges)
            {
                // Reading ImportWriter may create the writer here, with the MetadataFilePath
                // current at that moment.
                ImportWriter.ExportPath = base.GetDataFilePath();
                ImportWriter.ExportToFile();
                if (CopyFiles)
                {
                    if (File.Exists(MetadataFilePath))
                    {
                        // Each copy overwrites an earlier backup; the task directory is joined to
                        // the file name by plain concatenation, so it must end with a path
                        // separator for the copy to land inside it.
                        System.IO.File.Copy(MetadataFilePath, base.GetTaskDirectory() + ImportMessages.BackupTaskLogMetadataFilename(), true);
                    }
                    if (File.Exists(SecondaryFilePath))
                    {
                        System.IO.File.Copy(SecondaryFilePath, base.GetTaskDirectory() + ImportMessages.BackupTaskIntermediateMetadataFilename(), true);
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Creates the writer for the current process type, gives it the task identification and
        /// this job as owner, and loads its XML unless paging has begun.
        /// </summary>
        public void InitTableLoader()
        {
            tableLoader = new MetadataWriter(base.GetProcessType());
            tableLoader.Credentials = base.GetTaskIdentification();
            tableLoader.Owner = this;

            if (!IsPageMode)
            {
                tableLoader.LoadFromXml();
            }
        }
        public void InitProcessSettings()
        {
            connectionSettings = new a.ConnectionSettings();
            // A settings path is set only for a task that was loaded; a new task leaves it unset.
            if (!string.IsNullOrEmpty(base.GetLoading()))
            {
                connectionSettings.SettingsPath = base.GetTaskDirectory();
            }
        }
        /// <summary>
        /// Creates the writer for the current process type over MetadataFilePath and loads its XML
        /// at once.
        /// </summary>
        public void InitImportWriter()
        {
            importWriter = new FileEntryTable(base.GetProcessType(), MetadataFilePath);
            importWriter.LoadFromXml();
        }
        public void InitPreviewLoader()
        {
            previewLoader = new ActivityReporter(this);
            previewLoader.LoadFromXml();
        }
        /// <summary>
        /// Prepares the session recorder and the statistics manager and chooses the field
        /// delimiter: the session's delimiter if it has one, otherwise the default.
        /// </summary>
        private void InitSession()
        {
            sessionRecorder = new SessionRecorder();
            ProductStatisticsManager.CreateInstance();
            // Only separators[0] is filled; GetEntityValues compares each single character to it,
            // so a delimiter longer than one character would never match.
            separators = new string[2];
            separators[0] = sessionRecorder.GetDelimiter();
            if (string.IsNullOrEmpty(separators[0]))
            {
                separators[0] = ImportMessages.DefaultDelimiter();
            }
        }
        /// <summary>
        /// Splits one line into fields on separators[0], with double-quote quoting; it returns null
        /// only if an exception occurs (for example a null line), and an empty line gives an empty
        /// array.
        /// </summary>
        public string[] GetEntityValues(string line)
        {
            string[] result = null;
            try
            {
                // Trimming drops the carriage return that the line readers leave at the end of
                // each CR LF line, as well as leading and trailing spaces.
                string value = line.Trim();
                bool contain = false;
                bool append = false;
                char prevch = '\0';
                List<string> entities = new List<string>();
                StringBuilder buffer = new StringBuilder();
                int len = value.Length;
                int index = 0;

                for (int i = 0; i < len; i++)
                {
                    index++;
                    char ch = value[i];
                    // Quote handling: a quote followed by another quote is skipped, and the second
                    // quote of the pair is kept as text when inside quotes; a lone quote opens or
                    // closes the quoted section. For example a,"b""c",d gives a, b"c and d.
                    if (ch == '"')
                    {
                        if (i >= (len - 1) || value[i + 1] != ch)
                        {
                            // Two quotes in a row outside a quoted section add nothing, so "" as a
                            // whole field yields an empty value.
                            if (prevch != ch)
                            {
                                contain = (contain ? false : true);
                            }
                            else if (contain)
                            {
                                buffer.Append(ch);
                            }
                        }
                    }
                    else if (ch.ToString() == separators[0])
                    {
                        // A delimiter ends the field only outside quotes; inside quotes it is kept
                        // as text.
                        if (!contain)
                        {
                            append = true;
                        }
                        else
                        {
                            buffer.Append(ch);
                        }
                    }
                    else
                    {
                        buffer.Append(ch);
                    }
                    // A field is emitted at each unquoted delimiter and at the last character. A
                    // trailing delimiter gives no empty last field, so a,b, gives two values.
                    if ((append) || (index == len))
                    {
                        entities.Add(buffer.ToString());
                        buffer.Clear();
                        append = false;
                    }
                    prevch = ch;
                }
                // Field count varies with the line, so callers compare it with the table's column
                // count.
                result = entities.ToArray();
            }
            catch (System.Exception ex)
            {
                // Errors are logged rather than thrown, and the method then returns null.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.GetTheEntitiesOfBatchFileException(), ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Fills importedTable with one page of the batch file: startIndex is the number of data
        /// rows already read, and count is the page size (1 or less means read a single row).
        /// </summary>
        public void ReadAsPage(int startIndex, int count)
        {
            string error = "";
            bool iserror = false;
            string filepath = BatchFilePath;
            string workbook = DataSheetName;
            // Marks paging as started, which affects how TableLoader is later created.
            IsPageMode = true;

            try
            {
                // A missing file is turned into an exception at the end, after being reported to
                // the task activity.
                if (!File.Exists(filepath))
                {
                    error = string.Format(ImportMessages.FileDoesnotExist(), filepath);
                    iserror = true;
                    ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, ImportMessages.File());
                }
                else if (filepath.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Workbook branch; rows from the previous page are dropped first.
                    importedTable.Rows.Clear();
                    // The start is shifted by one for the first page and for any multi-row page,
                    // so the call below passes startIndex plus 2 in those cases; a page of 50 from
                    // 0 passes 2 and 50.
                    if ((startIndex == 0) || (count > 1))
                        startIndex = startIndex + 1;
                    if (count > 1)
                    {
                        // On the first page the header is requested as well, but importedTable is
                        // then assigned again by the call that follows.
                        if (startIndex == 1)
                        {
                            importedTable.Columns.Clear();
                            importedTable = OpenXmlManager.GetExtractedMetadataTable(filepath, workbook, 1, 1, ref error);
                        }
                        importedTable = OpenXmlManager.GetExtractedMetadataTable(filepath, workbook, (startIndex + 1), count, ref error);
                    }
                    else
                    {
                        // Single-row reads go through the OpenXmlReader instance, which must
                        // already be set.
                        importedTable = openXmlReader.GetExtractedMetadataTable(startIndex + 1);
                    }
                }
                else
                {
                    // Text branch; columns are rebuilt only for the first page, so later pages
                    // keep the header read then.
                    if (importedTable != null)
                    {
                        importedTable.Rows.Clear();
                        if (startIndex == 0)
                        {
                            importedTable.Columns.Clear();
                            string line = ReadLineAt(filepath, startIndex);
                            string[] entities = GetEntityValues(line);
                            foreach (string v in entities)
                            {
                                System.Data.DataColumn column = new System.Data.DataColumn();
                                column.ColumnName = v;
                                // Column hiding here applies to Upload and CreateNewFolder, and
                                // only for multi-row pages; the entity path names are compared
                                // ordinally, so their case must match exactly.
                                if (base.GetProcessType() == ImportMessages.Upload() || base.GetProcessType() == ImportMessages.CreateNewFolder())
                                {
                                    if (count > 1)
                                    {
                                        if (base.IsReadCompletePath())
                                        {
                                            if (!string.Equals(v, ImportMessages.FilePath(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(v, ImportMessages.DestinationPath(), StringComparison.InvariantCultureIgnoreCase)
                                            && !string.Equals(v, ImportMessages.FolderPath(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(v, ImportMessages.BaseType(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                column.ColumnMapping = System.Data.MappingType.Hidden;
                                            }
                                        }
                                        else if (string.Equals(v, ImportMessages.HiddenEntityPath()) || string.Equals(v, ImportMessages.HiddenItemPath()))
                                        {
                                            column.ColumnMapping = System.Data.MappingType.Hidden;
                                        }
                                    }
                                }
                                importedTable.Columns.Add(column);
                            }
                            startIndex++;
                        }
                        else
                        {
                            if (count > 1)
                                startIndex += 1;
                        }
                        System.Collections.Generic.IEnumerable<string> lines = null;
                        if (count > 1)
                        {
                            System.Collections.Generic.IEnumerable<int> indexes = Enumerable.Range(startIndex, count);
                            lines = GetFileLines(filepath, indexes);
                        }
                        else
                        {
                            // Single-row reads continue from the LineReader position; after the
                            // first page startIndex is 1, which makes ReadLinesAt skip one line
                            // before returning the next.
                            lines = ReadLinesAt(filepath, startIndex);
                        }
                        foreach (string value in lines)
                        {
                            try
                            {
                                string[] entities = GetEntityValues(value);
                                if (entities != null)
                                {
                                    // A row with more values than columns gets extra columns named
                                    // with a fixed prefix and the position; three columns and a
                                    // five-value row add columns at positions 3 and 4.
                                    if (entities.Count() > importedTable.Columns.Count)
                                    {
                                        for (int j = importedTable.Columns.Count; j < entities.Count(); j++)
                                        {
                                            string newcolumn = ImportMessages.ContaminatedColumn() + j;
                                            if (!importedTable.Columns.Contains(newcolumn))
                                            {
                                                System.Data.DataColumn col = new System.Data.DataColumn(newcolumn);
                                                importedTable.Columns.Add(col);
                                            }
                                        }

                                    }
                                    // Rows with fewer values than columns leave the rest at their
                                    // defaults.
                                    importedTable.Rows.Add(entities);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.MetadataTableDataLoadFromBatchMetaFileErrorMessage(), new object[] { ImportMessages.Line(), value, ex.Message });
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Any failure, including a missing OpenXmlReader, is rethrown below as a plain
                // Exception carrying only the message.
                iserror = true;
                error = ex.Message;
            }
            if (iserror)
            {
                throw new System.Exception(error);
            }
        }
        /// <summary>
        /// Fills metadataColumns with one page of the metadata file, where startIndex is the number
        /// of data rows already read and count is the page size.
        /// </summary>
        public void ReadMetadataFileAsPage(int startIndex, int count)
        {
            string error = string.Empty;
            bool iserror = false;

            string filepath = fileSettings.SourceColumnName;
            string workbook = fileSettings.TargetColumnName;
            IsPageMode = true;

            // Only a missing file is turned into an exception here; errors from the workbook calls
            // propagate as thrown.
            if (!File.Exists(filepath))
            {
                error = string.Format(ImportMessages.FileDoesnotExist(), filepath);
                iserror = true;
                ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, ImportMessages.File());
            }
            else if (filepath.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
            {
                metadataColumns.Rows.Clear();
                // The start is always shifted by one, so a first page from 0 passes 2 as the start
                // to the workbook call below.
                startIndex = startIndex + 1;
                if (startIndex == 1)
                {
                    metadataColumns.Columns.Clear();
                    metadataColumns = OpenXmlManager.GetExtractedMetadataTable(filepath, workbook, 1, 1, ref error);
                }
                // metadataColumns is assigned again here, so the table kept is the one for the
                // requested rows.
                metadataColumns = OpenXmlManager.GetExtractedMetadataTable(filepath, workbook, (startIndex + 1), count, ref error);
            }
            else
            {
                if (metadataColumns != null)
                {
                    metadataColumns.Rows.Clear();
                    // Unlike ReadAsPage, the text branch rebuilds the columns from the header line
                    // on every call.
                    metadataColumns.Columns.Clear();

                    string line = ReadLineAt(filepath, 0);
                    string[] entities = GetEntityValues(line);
                    foreach (string v in entities)
                    {
                        metadataColumns.Columns.Add(v);
                    }

                    System.Collections.Generic.IEnumerable<int> indexes = Enumerable.Range(startIndex + 1, count);
                    System.Collections.Generic.IEnumerable<string> lines = GetFileLines(filepath, indexes);
                    foreach (string value in lines)
                    {
                        try
                        {
                            string[] entities2 = GetEntityValues(value);
                            if (entities2 != null)
                            {
                                // Extra values in a row get extra columns, named as in ReadAsPage.
                                if (entities2.Count() > metadataColumns.Columns.Count)
                                {
                                    for (int j = metadataColumns.Columns.Count; j < entities2.Count(); j++)
                                    {
                                        string newcolumn = ImportMessages.ContaminatedColumn() + j;
                                        if (!metadataColumns.Columns.Contains(newcolumn))
                                        {
                                            System.Data.DataColumn col = new System.Data.DataColumn(newcolumn);
                                            metadataColumns.Columns.Add(col);
                                        }
                                    }
                                }
                                metadataColumns.Rows.Add(entities2);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadMetaDataTableValuesMessage(), new object[] { ImportMessages.Line(), value, ex.Message });
                        }

                    }
                }
            }

            if (iserror)
            {
                throw new System.Exception(error);
            }
        }
        /// <summary>
        /// Loads the header and the first count data rows of the metadata file into
        /// metadataColumns; workbooks are read whole, and count is then not used.
        /// </summary>
        public void ReadMetadataFile(int count)
        {
            string error = string.Empty;
            bool iserror = false;

            string filepath = fileSettings.SourceColumnName;
            string workbook = fileSettings.TargetColumnName;
            // Marks paging as started, like the other paging methods.
            IsPageMode = true;

            if (!File.Exists(filepath))
            {
                error = string.Format(ImportMessages.FileDoesnotExist(), filepath);
                iserror = true;
                ProcessManager.Instance.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, ImportMessages.File());
            }
            else if (filepath.EndsWith(ImportMessages.MicrosoftExcelMacroEnabledWorkbook(), StringComparison.InvariantCultureIgnoreCase))
            {
                metadataColumns.Rows.Clear();
                metadataColumns.Columns.Clear();
                // The three-argument overload is used here, with no row range.
                metadataColumns = OpenXmlManager.GetExtractedMetadataTable(filepath, workbook, ref error);
            }
            else
            {
                if (metadataColumns != null)
                {
                    metadataColumns.Rows.Clear();
                    metadataColumns.Columns.Clear();

                    string line = ReadLineAt(filepath, 0);
                    string[] entities = GetEntityValues(line);
                    foreach (string v in entities)
                    {
                        // Any double quotes still at either end of a column name are trimmed off.
                        metadataColumns.Columns.Add(v.Trim(new char[] { '"' }));
                    }
                    System.Collections.Generic.IEnumerable<int> indexes = Enumerable.Range(1, count);
                    System.Collections.Generic.IEnumerable<string> lines = GetFileLines(filepath, indexes);
                    foreach (string value in lines)
                    {
                        try
                        {
                            string[] entities2 = GetEntityValues(value);
                            if (entities2 != null)
                            {
                                if (entities2.Count() > metadataColumns.Columns.Count)
                                {
                                    for (int j = metadataColumns.Columns.Count; j < entities2.Count(); j++)
                                    {
                                        string newcolumn = ImportMessages.ContaminatedColumn() + j;
                                        if (!metadataColumns.Columns.Contains(newcolumn))
                                        {
                                            System.Data.DataColumn col = new System.Data.DataColumn(newcolumn);
                                            metadataColumns.Columns.Add(col);
                                        }
                                    }
                                }
                                metadataColumns.Rows.Add(entities2);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadMetadataFileMessage(), new object[] { ImportMessages.Line(), value, ex.Message });
                        }
                    }
                }
            }

            // Only a missing file ends in this throw; per-line errors are logged and skipped.
            if (iserror)
            {
                throw new System.Exception(error);
            }
        }
        /// <summary>
        /// Maps the values 0 to 4 to their labels; any other value gives an empty string.
        /// </summary>
        public string GetLevelName(int option)
        {
            string result = string.Empty;
            int chosen = option;

            switch (chosen)
            {
                case 0:
                    result = ImportMessages.ZeroDigits();
                    break;
                case 1:
                    result = ImportMessages.OnePoint();
                    break;
                case 2:
                    result = ImportMessages.TwoPoint();
                    break;
                case 3:
                    result = ImportMessages.ThreePoint();
                    break;
                case 4:
                    result = ImportMessages.FourPoint();
                    break;
            }
            return result;
        }
        /// <summary>
        /// Picks the yes or the no label.
        /// </summary>
        public string GetYesNoLabel(bool flag)
        {
            string result = string.Empty;
            if (flag)
            {
                result = ImportMessages.YesLabel();
            }
            else
            {
                result = ImportMessages.NoLabel();
            }
            return result;
        }
        /// <summary>
        /// Returns the line at the zero-based index, reading from the start of the file each time;
        /// it gives an empty string when the index is past the end or reading fails.
        /// </summary>
        internal string ReadLineAt(string fileName, int index)
        {
            string line = string.Empty;
            int counter = 0;
            int novalue = 0;
            string newline = string.Empty;
            FileStream fs = null;
            try
            {
                newline = Environment.NewLine;
                novalue = newline.Length;
                // The file is opened with ReadWrite sharing, so it can be read while another
                // process has it open for writing.
                fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader sr = new StreamReader(fs))
                {
                    StringBuilder sb = new StringBuilder();
                    StringBuilder lastcto = new StringBuilder();
                    // Lines end only at the exact Environment.NewLine sequence; with CR LF, a bare
                    // LF stays inside the line, and a line break inside quotes still ends the
                    // line.
                    while (sr.Peek() >= 0)
                    {
                        char value = (char)sr.Read();
                        lastcto.Append(value);
                        // lastcto keeps a window of the last characters, as long as the newline;
                        // the single-character comparison covers a one-character newline. With CR
                        // LF the CR has already been appended to sb when the LF arrives, so the
                        // returned line ends in CR.
                        if (lastcto.ToString() == newline || value.ToString() == newline)
                        {
                            // Reading stops at the wanted line, so the rest of the file is not
                            // read.
                            if (counter == index)
                            {
                                line = sb.ToString();
                                sb.Clear();
                                break;
                            }
                            else
                            {
                                counter++;
                                sb.Clear();
                            }
                        }
                        else
                        {
                            sb.Append(value);
                        }
                        // Dropping all but the last character keeps the window in step, so a CR at
                        // the end of one step can pair with the LF that follows.
                        if (lastcto.Length == novalue)
                        {
                            lastcto = lastcto.Remove(0, novalue - 1);
                        }
                    }
                    // A last line with no newline after it is returned only when it is the wanted
                    // index.
                    if ((sb.Length != 0) && (sr.Peek() == -1) && (index == counter))
                    {
                        line = sb.ToString();
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Errors are logged and an empty string is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.GetLineMessage(), new object[] { ImportMessages.Message(), ex.Message });
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                }
            }
            return line;
        }
        public System.Collections.Generic.IEnumerable<string> GetFileLines(string path, System.Collections.Generic.IEnumerable<int> indexes)
        {
            int counter = 0;
            int novalue = 0;
            string newline = string.Empty;
            FileStream fs = null;
            StreamReader sr = null;
            System.Collections.Generic.List<string> result = null;
            try
            {
                newline = Environment.NewLine;
                novalue = newline.Length;
                result = new System.Collections.Generic.List<string>();
                fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                sr = new StreamReader(fs);
                if (sr != null)
                {
                    StringBuilder sb = new StringBuilder();
                    StringBuilder cto = new StringBuilder();
                    while (sr.Peek() >= 0)
                    {
                        char value = (char)sr.Read();
                        cto.Append(value);
                        if (cto.ToString() == newline || value.ToString() == newline)
                        {
                            // indexes is enumerated again for each line, so a cheap sequence such
                            // as Enumerable.Range works best.
                            if (indexes.Contains(counter))
                            {
                                result.Add(sb.ToString());
                            }
                            // If the indexes run past the end of the file this never matches, and
                            // the whole file is read.
                            if (result.Count() == indexes.Count())
                            {
                                sb.Clear();
                                break;
                            }
                            counter++;
                            sb.Clear();
                        }
                        else
                        {
                            sb.Append(value);
                        }
                        if (cto.Length == novalue)
                        {
                            cto = cto.Remove(0, novalue - 1);
                        }
                    }
                    // A last line with no newline after it is included when its index was asked
                    // for.
                    if ((sb.Length != 0) && (sr.Peek() == -1) && indexes.Contains(counter))
                    {
                        result.Add(sb.ToString());
                    }
                }
            }
            catch (System.Exception ex)
            {
                // On error the lines found so far are returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLinesMessage(), new object[] { ImportMessages.ErrorDetail(), ex.Message });
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                }
                if (fs != null)
                {
                    fs.Close();
                }
            }
            return result.AsEnumerable();
        }
        /// <summary>
        /// Reads forward from the shared LineReader and returns at most one line, or null when
        /// nothing was read; filepath is not used.
        /// </summary>
        public System.Collections.Generic.IEnumerable<string> ReadLinesAt(string filepath, int index)
        {
            int counter = 0;
            int novalue = 0;
            string newline = string.Empty;
            System.Collections.Generic.List<string> result = null;
            try
            {
                // counter starts at index, and the line read while counter is 1 is skipped. With
                // index 0 the next line is returned; with index 1 one line is skipped and the line
                // after it is returned; with any other index the next line is returned.
                counter = index;
                newline = Environment.NewLine;
                novalue = newline.Length;
                result = new System.Collections.Generic.List<string>();
                StringBuilder sb = new StringBuilder();
                StringBuilder cto = new StringBuilder();
                // Stops after one line so that the reader is left at the start of the following
                // line for the next call.
                while (result.Count < 1 && lineReader.Peek() != -1)
                {
                    char value = (char)lineReader.Read();
                    cto.Append(value);
                    if (cto.ToString() == newline || value.ToString() == newline)
                    {
                        if (counter != 1)
                        {
                            result.Add(sb.ToString());
                        }
                        counter++;
                        sb.Clear();
                    }
                    else
                    {
                        sb.Append(value);
                    }
                    if (cto.Length == novalue)
                    {
                        cto = cto.Remove(0, novalue - 1);
                    }
                }
                // A last line with no newline after it is still returned.
                if ((sb.Length != 0) && (lineReader.Peek() == -1))
                {
                    result.Add(sb.ToString());
                    sb.Clear();
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLinesMessage(), new object[] { ImportMessages.ErrorDetail(), ex.Message });
            }
            // Returning null rather than an empty sequence means callers must check before
            // enumerating.
            if (result.Count > 0)
            {
                return result.AsEnumerable();
            }
            return null;
        }
        /// <summary>
        /// Opens the log file through OLE DB and leaves the query's data reader in logReader for
        /// ReadGroupCounts; it never throws, and failures are only logged.
        /// </summary>
        public void OpenLogFile(string path)
        {
            try
            {
                // A missing file is logged, and logReader keeps whatever it held before.
                if (!File.Exists(path))
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.OpenLogFileMessage(), new object[] { ImportMessages.Line(), string.Format(ImportMessages.FileDoesnotExist(), path) });
                }
                else
                {
                    OleDbConnection connection = null;
                    OleDbCommand command = null;
                    StringBuilder connectionstring = null;
                    string properties = ImportMessages.ConnectionExtendedProperties();
                    string query = string.Empty;
                    // The connection string is built from the path and the extended properties,
                    // and the properties are passed by reference to the helper.
                    connectionstring = new StringBuilder(ConnectionStringHelper.Build(path, ref properties));
                    connection = new OleDbConnection(connectionstring.ToString());
                    try
                    {
                        connection.Open();
                        query = ImportMessages.LogQuery();
                        command = new OleDbCommand(query, connection);
                        // CloseConnection ties the connection's lifetime to the reader, so closing
                        // logReader in CloseReader also closes the connection.
                        logReader = command.ExecuteReader(CommandBehavior.CloseConnection);
                    }
                    catch
                    {
                        // If opening or querying fails, the command and connection are released
                        // here before the error is passed to the outer catch to be logged.
                        if (command != null)
                            command.Dispose();
                        connection.Dispose();
                        throw;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.OpenLogFileMessage(), ex.Message);
            }
        }
        /// <summary>
        /// Returns status comment to error count pairs for one batch position, reading logReader
        /// forward; it expects rows grouped by position in ascending order and calls made with
        /// rising positions.
        /// </summary>
        public Dictionary<string, int> ReadGroupCounts(int index)
        {
            Dictionary<string, int> result = null;
            try
            {
                result = new Dictionary<string, int>();
                // A row read ahead by the previous call, which belongs to this position, is added
                // first.
                if (index == this.sessionIndex)
                {
                    result.Add(this.sessionComment, this.sessionErrors);
                }
                // Rows with a lower position are passed over; a null logReader is caught below,
                // and an empty dictionary is returned.
                while (logReader.Read())
                {
                    int idx = 0;
                    int errors = 0;
                    string comment = string.Empty;
                    try
                    {
                        // Values that fail to parse count as 0.
                        Int32.TryParse(logReader[ImportMessages.BatchPosition()].ToString(), out idx);
                        comment = logReader[ImportMessages.StatusComment()].ToString();
                        Int32.TryParse(logReader[ImportMessages.TotalErrors()].ToString(), out errors);
                        if (idx == index)
                        {
                            // A repeated comment for the same position keeps the last count read.
                            if (result.ContainsKey(comment))
                            {
                                result.Remove(comment);
                            }
                            result.Add(comment, errors);
                        }
                        else if (idx > index)
                        {
                            // The first row of the next position is already consumed, so it is
                            // saved in the session fields for the next call. For rows (1,A,2),
                            // (1,B,0), (2,A,5), a call for 1 gives A=2 and B=0 and keeps (2,A,5);
                            // a call for 2 then starts with A=5.
                            sessionIndex = idx;
                            sessionComment = comment;
                            sessionErrors = errors;
                            break;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // A bad row is logged and skipped, and the walk goes on.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLogLines(), new object[] { ImportMessages.InnerMessage(), ex.Message });
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLogLines(), new object[] { ImportMessages.ErrorDetail(), ex.Message });
            }
            return result;
        }
        /// <summary>
        /// Ends the log walk; closing the reader also closes its connection, and errors are only
        /// logged.
        /// </summary>
        public void CloseReader()
        {
            try
            {
                if (logReader != null)
                    logReader.Close();
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.CloseLogfile(), ex.Message);
            }
        }
        #endregion

        internal System.Collections.Generic.IEnumerable<string> ReadAllLines(string filepath)
        {
            int counter = 0;
            int novalue = 0;
            string newline = string.Empty;
            FileStream fs = null;
            System.Collections.Generic.List<string> result = null;

            try
            {
                newline = Environment.NewLine;
                novalue = newline.Length;
                result = new System.Collections.Generic.List<string>();
                fs = new FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader sr = new StreamReader(fs))
                {
                    StringBuilder sb = new StringBuilder();
                    StringBuilder cto = new StringBuilder();
                    while (sr.Peek() >= 0)
                    {
                        char value = (char)sr.Read();
                        cto.Append(value);
                        if (cto.ToString() == newline || value.ToString() == newline)
                        {
                            // The header is skipped by its position, not by its content.
                            if (counter != 0)
                            {
                                result.Add(sb.ToString());
                            }
                            counter++;
                            sb.Clear();
                        }
                        else
                        {
                            sb.Append(value);
                        }
                        if (cto.Length == novalue)
                        {
                            cto = cto.Remove(0, novalue - 1);
                        }
                    }
                    // The last unterminated line is added only if a header line has already been
                    // passed.
                    if ((sb.Length != 0) && (sr.Peek() == -1) && (counter != 0))
                    {
                        result.Add(sb.ToString());
                        sb.Clear();
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLinesMessage(), new object[] { ImportMessages.ErrorDetail(), ex.Message });
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                }
            }
            return result.AsEnumerable();
        }
        /// <summary>
        /// Returns every line of the file, the header included, and a last line with no newline
        /// after it as well.
        /// </summary>
        public System.Collections.Generic.IEnumerable<string> ReadLines(string filepath)
        {
            int novalue = 0;
            string newline = string.Empty;
            FileStream fs = null;
            System.Collections.Generic.List<string> result = null;
            try
            {
                newline = Environment.NewLine;
                novalue = newline.Length;
                result = new System.Collections.Generic.List<string>();
                fs = new FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader sr = new StreamReader(fs))
                {
                    StringBuilder sb = new StringBuilder();
                    StringBuilder cto = new StringBuilder();
                    while (sr.Peek() >= 0)
                    {
                        char value = (char)sr.Read();
                        cto.Append(value);
                        if (cto.ToString() == newline || value.ToString() == newline)
                        {
                            // Empty lines are kept, as empty strings.
                            result.Add(sb.ToString());
                            sb.Clear();
                        }
                        else
                        {
                            sb.Append(value);
                        }
                        if (cto.Length == novalue)
                        {
                            cto = cto.Remove(0, novalue - 1);
                        }
                    }
                    // Any text after the last newline forms one more line.
                    if ((sb.Length != 0) && (sr.Peek() == -1))
                    {
                        result.Add(sb.ToString());
                        sb.Clear();
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadLinesMessage(), new object[] { ImportMessages.ErrorDetail(), ex.Message });
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                }
            }
            return result.AsEnumerable();
        }
        /// <summary>
        /// Counts the lines of a file and subtracts one for the header: header, two
        /// newline-terminated lines and a last unterminated line give 3.
        /// </summary>
        public int GetFileLinesCount(string path)
        {
            int count = 0;
            int novalue = 0;
            string newline = string.Empty;
            FileStream fs = null;
            try
            {
                newline = Environment.NewLine;
                novalue = newline.Length;
                fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader sr = new StreamReader(fs))
                {
                    StringBuilder sb = new StringBuilder();
                    StringBuilder cto = new StringBuilder();
                    while (sr.Peek() >= 0)
                    {
                        char value = (char)sr.Read();
                        cto.Append(value);
                        if (cto.ToString() == newline || value.ToString() == newline)
                        {
                            // Each full newline sequence counts one line.
                            count++;
                            sb.Clear();
                        }
                        else
                        {
                            sb.Append(value);
                        }
                        if (cto.Length == novalue)
                        {
                            cto = cto.Remove(0, novalue - 1);
                        }
                    }
                    // Trailing text with no newline after it counts as a line too.
                    if ((sb.Length != 0) && (sr.Peek() == -1))
                    {
                        count++;
                        sb.Clear();
                    }
                }
                // The header is taken off here, so an empty file gives -1; if the file cannot be
                // opened the count stays 0.
                count = count - 1;
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.GetFileLinesCountMessage(), new object[] { ImportMessages.GetFileLinesCountDetail(), ex.Message });
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                    fs.Dispose();
                    fs = null;
                }
            }
            return count;
        }
        /// <summary>
        /// Counts the data-file rows after the header and, for Update tasks, fills RecordIndex as
        /// it goes; rows that fail are logged and not counted.
        /// </summary>
        public long CountRecords()
        {
            long result = 0;
            System.Collections.Generic.IEnumerable<string> lines = null;
            try
            {
                // The path comes from the base task, and the header line is already left out by
                // ReadAllLines.
                lines = ReadAllLines(base.GetDataFilePath());
                foreach (string value in lines)
                {
                    try
                    {
                        string[] items = GetEntityValues(value);
                        // A null result from GetEntityValues skips the index step, and the line is
                        // still counted.
                        if ((items != null) && (base.GetProcessType() == ImportMessages.Update()))
                        {
                            // For Update, each row must have at least twelve fields; fields 0, 9,
                            // 10 and 11 are kept, and the row is keyed by field 1 converted to an
                            // integer.
                            string[] intermediaryrow = new string[4];
                            intermediaryrow[0] = items[0];
                            intermediaryrow[1] = items[9];
                            intermediaryrow[2] = items[10];
                            intermediaryrow[3] = items[11];
                            // recordIndex is not cleared here; a key already present, a short row
                            // or a non-numeric field 1 throws, and the row is then logged and not
                            // counted.
                            recordIndex.Add(System.Convert.ToInt32(items[1]), intermediaryrow);
                        }
                        // Only rows that got through the steps above are counted.
                        result++;
                    }
                    catch
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.MetadataTableDataLoadFromBatchMetaFileErrorMessage(), new object[] { ImportMessages.Line(), value });
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadColumnLogFile(), ImportMessages.ReadColumnLogFileMessage(), ex.Message);
            }
            return result;
        }
    }
}
