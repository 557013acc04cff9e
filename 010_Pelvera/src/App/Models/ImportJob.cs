/*
 * Holds an import job's settings and reads its batch file and metadata file into DataTables: paths
 * ending in the Messages.bsi() suffix go through OpenXmlManager, and all other files are scanned
 * as delimited text by a character-by-character line reader and the quote-aware splitter
 * GetEntityValues. Construction sets the field delimiter and, when the base reports a saved
 * settings file, loads those settings. ValidateBatchFile and ValidateMetadataFile build header
 * columns and row counts, and ReadAsPage, ReadMetadataFileAsPage and ReadMetadataFile fill in data
 * rows while also setting IsPagedRead, which stops a loader created later from loading its own
 * file. Field mappings in SourceSettings become MetadataSettings and ColumnMapping objects through
 * the Build methods and are written back by ApplyMappingSettings. The mapping data reader is used
 * as OpenMappingDataReader, then BuildRowDictionary for each row in ascending order, then
 * CloseOleDbReader.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Messages = Resources.Messages;

namespace App.Models
{
    /// <summary>
    /// Holds the settings and the batch / metadata file data of an import job.
    /// </summary>
    public class ImportJob : ExportContracts.ImportTaskBase, IMetadataSource
    {
        #region Private Member Variables

        /// <summary>
        /// Created by GenerateStructure together with the other settings objects whose tables join
        /// the base settings DataSet; the General property returns null until that has run.
        /// </summary>
        private KeyTable keyTable;
        private FileNameTable fileNameTable;
        private SourceTable sourceTable;
        /// <summary>
        /// Settable through ColumnMappingData. BuildColumnMapping returns a new ColumnMapping
        /// instead of storing one here, so a caller that wants it kept must assign it.
        /// </summary>
        private ColumnMapping columnMapping;
        /// <summary>
        /// Besides holding FieldMappings, its ColumnName and ColumnTitle act as the metadata file
        /// path and sheet name in ValidateMetadataFile and the three metadata read methods.
        /// </summary>
        private MetadataImportSettings sourceSettings;
        private SettingsRow settingsRow;
        private ImportOptions importOptions;
        /// <summary>
        /// Built lazily through Loader. InitializeMetadataLoader assigns a new instance on every
        /// call, dropping any earlier one.
        /// </summary>
        private global::Export.Data.MetadataWriter loader;
        private a.ConnectionSettings outputSettings;
        private App.Permissions.PermissionSettings permissionSettings;
        /// <summary>
        /// When true, Save exports the metadata writer's content to the task CSV file after the
        /// base save succeeds; Save does not reset it.
        /// </summary>
        private bool isMetadataModified;
        /// <summary>
        /// Acts in Save only together with IsMetadataModified for the attachment copies, but on its
        /// own it still makes the base save-request flag true.
        /// </summary>
        private bool copyAttachmentsOnSave;
        /// <summary>
        /// Built lazily through Writer from ConfigFilePath, the saved settings file and
        /// AuxiliaryFilePath, using the values they hold at the moment of first access.
        /// </summary>
        private MetadataWriter metadataWriter;
        /// <summary>
        /// Exposed as MappingReader and created with this job passed in as its source.
        /// </summary>
        private HistoryView historyView;
        private OptionsRow optionsRow;
        private ConfigOptions configOptions;
        private ImportOptionsTable optionsTable;
        private MoveSettings moveSettings;
        private ChangeFilter changeFilter;
        private SettingEntry settingEntry;
        /// <summary>
        /// Only element 0 is filled and read: the field delimiter that GetEntityValues splits on.
        /// Both constructors set it before any line can be parsed.
        /// </summary>
        private string[] separators;
        /// <summary>
        /// Used as an instance only by ReadAsPage's single-row workbook path; every other workbook
        /// read calls static OpenXmlManager methods, so this must be set through OpenXmlReader
        /// before a count-1 workbook page is read.
        /// </summary>
        private OpenXmlManager openXmlManager;
        /// <summary>
        /// Must be positioned on the batch file before ReadAsPage is called with count 1.
        /// GetFileLinesFromReader moves it forward on each call and never rewinds or closes it.
        /// </summary>
        private StreamReader pageReader;
        private FileStream pageStream;
        /// <summary>
        /// Checked by ValidateBatchFile and ReadAsPage; its suffix, compared without regard to
        /// case, chooses the rejection, workbook or text path.
        /// </summary>
        private string batchFilePath;
        /// <summary>
        /// Passed as the sheet name, and only on the workbook path.
        /// </summary>
        private string batchFileArgument;
        private string selectionText;
        private string exportPath;
        private string configFilePath;
        private string secondaryFilePath;
        private string auxiliaryFilePath;
        /// <summary>
        /// Filled by LoadRowCacheFromFile, keyed by the integer in value 1 of each task CSV line.
        /// Nothing in this class removes entries.
        /// </summary>
        private Dictionary<int, string[]> rowCache;
        /// <summary>
        /// pendingKey, pendingIndex and pendingValue hold the one record BuildRowDictionary read
        /// past the end of the requested row, so that the next call can start with it instead of
        /// losing it.
        /// </summary>
        private string pendingKey;
        private int pendingIndex;
        private int pendingValue;
        /// <summary>
        /// The workbook paths of ValidateBatchFile and ReadAsPage assign a new table here rather
        /// than refilling this one, so a reference taken from BatchTable before a read may no
        /// longer be the table the job holds.
        /// </summary>
        private DataTable batchTable;
        private DataTable metadataTable;
        /// <summary>
        /// Created only to supply the list delimiter for separators.
        /// </summary>
        private ExportContracts.ExportWriter exportWriter;
        /// <summary>
        /// Set on every ValidateBatchFile call, failing ones included, so a failed header check
        /// still leaves the row count read before it.
        /// </summary>
        private long batchRowCount;
        private long metadataRowCount;
        /// <summary>
        /// Opened by OpenMappingDataReader, read forward only by BuildRowDictionary and closed by
        /// CloseOleDbReader; closing it also closes its connection.
        /// </summary>
        private OleDbDataReader mappingDataReader;
        /// <summary>
        /// Set by the page readers. Once true, a newly created loader skips LoadFromFile.
        /// </summary>
        private bool isPagedRead;

        #endregion //Private Member Variables

        #region Public Properties

        public KeyTable General
        {
            get { return keyTable; }
        }

        public FileNameTable Advanced
        {
            get { return fileNameTable; }
        }

        public SourceTable Tables
        {
            get { return sourceTable; }
        }

        public ColumnMapping ColumnMappingData
        {
            get { return columnMapping; }
            set { columnMapping = value; }
        }

        public MetadataImportSettings SourceSettings
        {
            get { return sourceSettings; }
            set { sourceSettings = value; }
        }

        public SettingsRow Profile
        {
            get { return settingsRow; }
        }

        public ImportOptions Options
        {
            get { return importOptions; }
        }

        /// <summary>
        /// Gets the loader; it is created on first use.
        /// </summary>
        public global::Export.Data.MetadataWriter Loader
        {
            get
            {
                if (loader == null)
                {
                    InitializeMetadataLoader();
                }
                return loader;
            }
        }

        /// <summary>
        /// Gets the output settings; they are created on first use.
        /// </summary>
        public a.ConnectionSettings Output
        {
            get
            {
                if (outputSettings == null)
                {
                    InitializeOutputSettings();
                }
                return outputSettings;
            }
        }

        public App.Permissions.PermissionSettings Validation
        {
            get { return permissionSettings; }
        }

        public bool IsMetadataModified
        {
            get { return isMetadataModified; }
            set { isMetadataModified = value; }
        }

        public bool CopyAttachmentsOnSave
        {
            get { return copyAttachmentsOnSave; }
            set { copyAttachmentsOnSave = value; }
        }

        /// <summary>
        /// Gets the metadata writer; it is created on first use.
        /// </summary>
        public MetadataWriter Writer
        {
            get
            {
                if (metadataWriter == null)
                {
                    InitializeMetadataWriter();
                }
                return metadataWriter;
            }
        }

        /// <summary>
        /// Gets the mapping reader; it is created on first use.
        /// </summary>
        public HistoryView MappingReader
        {
            get
            {
                if (historyView == null)
                {
                    InitializeMappingReader();
                }
                return historyView;
            }
        }

        public OptionsRow Columns
        {
            get { return optionsRow; }
        }

        public ConfigOptions Values
        {
            get { return configOptions; }
        }

        public ImportOptionsTable Lookup
        {
            get { return optionsTable; }
        }

        public MoveSettings Summary
        {
            get { return moveSettings; }
        }

        public ChangeFilter Extra
        {
            get { return changeFilter; }
        }

        public SettingEntry ColumnOption
        {
            get { return settingEntry; }
            set { settingEntry = value; }
        }

        public string[] Separators
        {
            get { return separators; }
        }

        public OpenXmlManager OpenXmlReader
        {
            get { return openXmlManager; }
            set { openXmlManager = value; }
        }

        public StreamReader PageReader
        {
            get { return pageReader; }
            set { pageReader = value; }
        }

        public FileStream PageStream
        {
            get { return pageStream; }
            set { pageStream = value; }
        }

        public bool IsPagedRead
        {
            get { return isPagedRead; }
            set { isPagedRead = value; }
        }

        public string BatchFilePath
        {
            get { return batchFilePath; }
            set { batchFilePath = value; }
        }

        public string BatchFileArgument
        {
            get { return batchFileArgument; }
            set { batchFileArgument = value; }
        }

        public string SelectionText
        {
            get { return selectionText; }
            set { selectionText = value; }
        }

        public string ExportPath
        {
            get { return exportPath; }
            set { exportPath = value; }
        }

        /// <summary>
        /// Assigning a fresh dictionary empties the cache that LoadRowCacheFromFile adds to.
        /// </summary>
        public Dictionary<int, string[]> RowCache
        {
            get { return rowCache; }
            set { rowCache = value; }
        }

        public string ConfigFilePath
        {
            get { return configFilePath; }
            set { configFilePath = value; }
        }

        public string SecondaryFilePath
        {
            get { return secondaryFilePath; }
            set { secondaryFilePath = value; }
        }

        public string AuxiliaryFilePath
        {
            get { return auxiliaryFilePath; }
            set { auxiliaryFilePath = value; }
        }

        public DataTable MetadataTable
        {
            // The validate and read methods may swap in a new table, so read this property again
            // after each of those calls instead of keeping the old reference.
            get { return metadataTable; }
        }

        public DataTable BatchTable
        {
            // Assigning here replaces the table that ValidateBatchFile and ReadAsPage work on;
            // ReadAsPage skips its text path entirely while this is null.
            get { return batchTable; }
            set { batchTable = value; }
        }

        public long BatchRowCount
        {
            // Counts data rows only: for text files the line count minus the header line, and for
            // workbook files whatever OpenXmlManager.GetRowCount reports.
            get { return batchRowCount; }
        }

        public long BatchLineCount
        {
            // Returns the same field as BatchRowCount; there is no separate line count.
            get { return batchRowCount; }
        }

        public long MetadataRowCount
        {
            // Set only by ValidateMetadataFile, with the same header-excluded meaning as
            // BatchRowCount.
            get { return metadataRowCount; }
        }

        #endregion //Public Properties

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ImportJob" /> class.
        /// </summary>
        public ImportJob(string taskName, string configPath)
            : base(taskName, configPath)
        {
            // Both constructors run the same steps. The path fields start as empty strings rather
            // than null, so calls such as EndsWith on them work on a fresh job and File.Exists
            // simply reports false.
            batchFilePath = string.Empty;
            batchFileArgument = string.Empty;
            selectionText = string.Empty;
            exportPath = string.Empty;
            configFilePath = string.Empty;
            secondaryFilePath = string.Empty;
            auxiliaryFilePath = string.Empty;
            rowCache = new Dictionary<int, string[]>();
            pendingKey = string.Empty;
            loader = null;
            metadataWriter = null;
            historyView = null;
            // Both tables start with no columns and get them from the validate or read methods.
            batchTable = new DataTable();
            metadataTable = new DataTable();
            // Must come before any GetEntityValues call, because that method reads separators[0].
            InitializeSeparators();
            if (base.GetSavedSettingsFile() != "")
            {
                // Runs only when the base reports a saved settings file. AcceptChanges then marks
                // every loaded row as unchanged, so the DataSet's change tracking starts from the
                // loaded state before ReadTaskDetails runs.
                Read();
                base.GetSettingsDataSet().AcceptChanges();
                base.ReadTaskDetails();
            }
            // SourceSettings, Options and Validation are read unconditionally from here on, so
            // they must already exist; GenerateStructure is what creates them in this class.
            if (!SourceSettings.ShouldOverwrite)
            {
                SourceSettings.ShouldOverwrite = false;
            }
            if (Options.MaxFileSize == 1L)
            {
                Options.MaxFileSize = 1L;
            }
            // Forces ApplyRecursively to true, so every job leaves the constructor with it set
            // whatever the saved value was.
            if (!Validation.ApplyRecursively)
            {
                Validation.ApplyRecursively = true;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ImportJob" /> class.
        /// </summary>
        public ImportJob(string taskName, string configPath, string argument)
            : base(taskName, configPath)
        {
            batchFilePath = string.Empty;
            batchFileArgument = string.Empty;
            selectionText = string.Empty;
            exportPath = string.Empty;
            configFilePath = string.Empty;
            secondaryFilePath = string.Empty;
            auxiliaryFilePath = string.Empty;
            rowCache = new Dictionary<int, string[]>();
            pendingKey = string.Empty;
            loader = null;
            metadataWriter = null;
            historyView = null;
            batchTable = new DataTable();
            metadataTable = new DataTable();
            InitializeSeparators();
            // This is the only difference from the other constructor. argument goes to SetCustomFilePath
            // before the Read step.
            base.SetCustomFilePath(argument);
            if (base.GetSavedSettingsFile() != "")
            {
                Read();
                base.GetSettingsDataSet().AcceptChanges();
                base.ReadTaskDetails();
            }
            if (!SourceSettings.ShouldOverwrite)
            {
                SourceSettings.ShouldOverwrite = false;
            }
            if (Options.MaxFileSize == 1L)
            {
                Options.MaxFileSize = 1L;
            }
            if (!Validation.ApplyRecursively)
            {
                Validation.ApplyRecursively = true;
            }
        }

        #endregion //Constructors

        #region Validation

        /// <summary>
        /// Reads the header of the batch file and checks its mandatory columns.
        /// </summary>
        /// <returns><c>true</c> when the batch file is valid; otherwise an exception is thrown.</returns>
        public bool ValidateBatchFile()
        {
            // Works in three stages: choose a reader by file existence and suffix, log the
            // existence check, then test the mandatory columns. Each failure is recorded in
            // hasError and errorMessage and thrown as one plain Exception at the end, so the
            // method never returns false.
            bool hasError = false;
            long rowCount = 0L;
            string headerLine = string.Empty;
            string[] headers = null;
            string activityMessage = string.Empty;
            string errorMessage = string.Empty;
            // On the text and rejection branches this keeps columns from a previously validated
            // file from surviving a failed validation.
            batchTable.Columns.Clear();
            batchTable.Rows.Clear();
            if (!File.Exists(BatchFilePath))
            {
                hasError = true;
                activityMessage = Messages.cum();
                errorMessage = Messages.cvw();
            }
            else if (BatchFilePath.EndsWith(Messages.cvk(), StringComparison.InvariantCultureIgnoreCase))
            {
                // Files with the Messages.cvk() suffix are rejected outright, before any read is
                // attempted; the comparison ignores case.
                hasError = true;
                activityMessage = Messages.cvl();
                errorMessage = Messages.cvm();
            }
            else if (BatchFilePath.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Only the first row (start 1, count 1) is extracted, which is enough to build
                    // the header columns; the row count comes from a separate call. A null table
                    // or any error text is turned into an exception so that the shared catch below
                    // records it.
                    batchTable = OpenXmlManager.GetExtractedMetadataTable(BatchFilePath, BatchFileArgument, 1, 1, ref errorMessage);
                    rowCount = OpenXmlManager.GetRowCount(BatchFilePath, BatchFileArgument, ref errorMessage);
                    if (!string.IsNullOrEmpty(errorMessage) || batchTable == null)
                    {
                        throw new Exception(errorMessage);
                    }
                }
                catch (Exception ex)
                {
                    hasError = true;
                    activityMessage = Messages.cvx();
                    errorMessage = ex.Message;
                }
            }
            else
            {
                try
                {
                    headerLine = GetFileLineByIndex(BatchFilePath, 0);
                    headers = GetEntityValues(headerLine);
                    DataColumn column;
                    foreach (string header in headers)
                    {
                        column = new DataColumn();
                        // Names are trimmed, so two headers that differ only by surrounding spaces
                        // collide; DataColumnCollection.Add then throws and the catch reports it
                        // as a read failure.
                        column.ColumnName = header.Trim();
                        // Only the four task types listed get hidden columns. Jobs created through
                        // reimport hide every column except bkv, bsp, bsq and bst; other jobs hide
                        // only cvy, cvz, cur and cwa. These comparisons use the untrimmed header
                        // text and ignore case.
                        if (base.GetTaskType() == Messages.bks() || base.GetTaskType() == Messages.bhd() || base.GetTaskType() == Messages.bov() || base.GetTaskType() == Messages.bow())
                        {
                            if (base.IsCreatedThroughReimport())
                            {
                                if (!string.Equals(header, Messages.bkv(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bsp(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bsq(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bst(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    column.ColumnMapping = System.Data.MappingType.Hidden;
                                }
                            }
                            else if (string.Equals(header, Messages.cvy(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.cvz(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.cur(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.cwa(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                column.ColumnMapping = System.Data.MappingType.Hidden;
                            }
                        }
                        batchTable.Columns.Add(column);
                    }
                    // GetFileLinesCount has already subtracted the header line, so this is the
                    // number of data rows.
                    rowCount = GetFileLinesCount(BatchFilePath);
                }
                catch (Exception ex)
                {
                    hasError = true;
                    activityMessage = Messages.cwb();
                    errorMessage = ex.Message;
                }
            }
            batchRowCount = rowCount;
            // Logged before the column checks run; activityMessage stays empty when the file was
            // read without trouble.
            DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, activityMessage);
            if (!hasError && batchTable != null)
            {
                // Every task type except Messages.bfo() needs a Messages.bkv() column; the bfo
                // type needs Messages.bsp() instead, which is checked further down.
                if (base.GetTaskType() != Messages.bfo() && batchTable.Columns.IndexOf(Messages.bkv()) == -1)
                {
                    hasError = true;
                    errorMessage = Messages.cwc();
                }
                else
                {
                    DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.PathFieldCheck, Messages.cwd());
                    string taskType = base.GetTaskType();
                    if (taskType != null)
                    {
                        if (taskType == Messages.bke() || taskType == Messages.bkf())
                        {
                            // For bke and bkf, a lone column fails and a missing bsp column fails
                            // too. When both happen, the bsp message wins because it is assigned
                            // later.
                            if (batchTable.Columns.Count == 1)
                            {
                                errorMessage = Messages.cwe();
                                hasError = true;
                            }
                            if (batchTable.Columns.IndexOf(Messages.bsp()) == -1)
                            {
                                errorMessage = Messages.cwf();
                                hasError = true;
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cwg());
                            }
                            else
                            {
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
                            }
                        }
                        else if (taskType == Messages.bfo())
                        {
                            if (batchTable.Columns.IndexOf(Messages.bsp()) == -1)
                            {
                                errorMessage = Messages.cvr();
                                hasError = true;
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvs());
                            }
                            else
                            {
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
                            }
                        }
                    }
                }
                // Decoding runs after the checks, so the mandatory names are matched against the
                // headers as written in the file; a header written as A&amp;B is only renamed to
                // A&B here.
                if (!hasError)
                {
                    foreach (DataColumn column in batchTable.Columns)
                    {
                        column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                    }
                }
            }
            if (hasError)
            {
                // A plain Exception carrying the last message assigned; callers have to catch it
                // rather than test a return value.
                throw new Exception(errorMessage);
            }
            return true;
        }

        /// <summary>
        /// Reads the header of the metadata file and checks its mandatory columns.
        /// </summary>
        /// <returns><c>true</c> when the metadata file is valid; otherwise an exception is thrown.</returns>
        public bool ValidateMetadataFile()
        {
            // Same three-stage shape as ValidateBatchFile, but the path and sheet name come from
            // sourceSettings.ColumnName and ColumnTitle, no columns are hidden, and the per-type
            // rules differ.
            bool hasError = false;
            long rowCount = 0L;
            string headerLine = string.Empty;
            string[] headers = null;
            string activityMessage = string.Empty;
            string errorMessage = string.Empty;
            metadataTable.Columns.Clear();
            metadataTable.Rows.Clear();
            // File.Exists returns false for a null or empty ColumnName, so an unset path is
            // reported as a missing file.
            if (!File.Exists(sourceSettings.ColumnName))
            {
                hasError = true;
                activityMessage = Messages.cum();
                errorMessage = Messages.cvj();
            }
            else if (sourceSettings.ColumnName.EndsWith(Messages.cvk(), StringComparison.InvariantCultureIgnoreCase))
            {
                hasError = true;
                activityMessage = Messages.cvl();
                errorMessage = Messages.cvm();
            }
            else if (sourceSettings.ColumnName.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Unlike the batch path, neither a null result nor the extractor's error text
                    // raises here. With a null table the column checks below are skipped, and the
                    // method returns true.
                    metadataTable = OpenXmlManager.GetExtractedMetadataTable(sourceSettings.ColumnName, sourceSettings.ColumnTitle, 1, 1, ref errorMessage);
                    rowCount = OpenXmlManager.GetRowCount(sourceSettings.ColumnName, sourceSettings.ColumnTitle, ref errorMessage);
                }
                catch (Exception ex)
                {
                    hasError = true;
                    activityMessage = Messages.cvn();
                    errorMessage = ex.Message;
                }
            }
            else
            {
                try
                {
                    headerLine = GetFileLineByIndex(sourceSettings.ColumnName, 0);
                    headers = GetEntityValues(headerLine);
                    foreach (string header in headers)
                    {
                        // Columns.Add(string) throws on a duplicate trimmed header, and the catch
                        // below reports it as a read failure.
                        metadataTable.Columns.Add(header.Trim());
                    }
                    rowCount = GetFileLinesCount(sourceSettings.ColumnName);
                }
                catch (Exception ex)
                {
                    hasError = true;
                    activityMessage = Messages.cvn();
                    errorMessage = ex.Message;
                }
            }
            metadataRowCount = rowCount;
            DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, activityMessage);
            if (!hasError && metadataTable != null)
            {
                // Same mandatory Messages.bkv() rule as the batch file, for every task type except
                // Messages.bfo().
                if (base.GetTaskType() != Messages.bfo() && metadataTable.Columns.IndexOf(Messages.bkv()) == -1)
                {
                    errorMessage = Messages.cvo();
                    hasError = true;
                }
                else
                {
                    DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.PathFieldCheck, Messages.cvp());
                    string taskType = base.GetTaskType();
                    if (taskType != null)
                    {
                        if (taskType == Messages.bks() || taskType == Messages.bke() || taskType == Messages.bhd() || taskType == Messages.bkf())
                        {
                            // For bks, bke, bhd and bkf a single column fails; having passed the
                            // check above, that one column can only be the Messages.bkv() key.
                            if (metadataTable.Columns.Count == 1)
                            {
                                errorMessage = Messages.cvq();
                                hasError = true;
                            }
                        }
                        else if (taskType == Messages.bfo())
                        {
                            // The bfo type must carry a Messages.bsp() column in its metadata
                            // file, as in its batch file.
                            if (metadataTable.Columns.IndexOf(Messages.bsp()) == -1)
                            {
                                errorMessage = Messages.cvr();
                                hasError = true;
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvs());
                            }
                            else
                            {
                                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
                            }
                        }
                    }
                }
                // ReadMetadataFields is logged with a success or failure text only when a table
                // exists; decoding again follows the checks.
                if (!hasError)
                {
                    foreach (DataColumn column in metadataTable.Columns)
                    {
                        column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
                    }
                    DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, Messages.cvu());
                }
                else
                {
                    DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, Messages.cvv());
                }
            }
            if (hasError)
            {
                throw new Exception(errorMessage);
            }
            return true;
        }

        #endregion //Validation

        #region Public Methods

        /// <summary>
        /// Loads the whole file into a data table; the first line holds the column names.
        /// </summary>
        /// <param name="filePath">The file path.</param>
        /// <param name="sheetName">The sheet name for Excel files.</param>
        /// <returns>The loaded data table.</returns>
        public DataTable LoadDataTableFromFile(string filePath, string sheetName)
        {
            // Reads the whole file at once, unlike the paged readers. A missing file yields an
            // empty table and nothing is thrown; any other failure is logged, and whatever was
            // loaded so far is returned.
            string errorMessage = "";
            DataTable table = new DataTable();
            try
            {
                if (!File.Exists(filePath))
                {
                    errorMessage = string.Format(Messages.bkz(), filePath);
                }
                else if (filePath.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Workbook files use the extractor overload without a row range; sheetName is
                    // used only here.
                    table = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, ref errorMessage);
                }
                else
                {
                    IEnumerable<string> lines = null;
                    // ReadFileLineList returns every line including the header, and an empty list
                    // when the file cannot be opened.
                    lines = ReadFileLineList(filePath);
                    int lineIndex = 0;
                    string[] values;
                    DataRow row;
                    foreach (string line in lines)
                    {
                        try
                        {
                            values = GetEntityValues(line);
                            // lineIndex advances only after a line is handled without error, so if
                            // the first line fails, the next line is taken as the header instead.
                            if (lineIndex == 0)
                            {
                                foreach (string value in values)
                                {
                                    table.Columns.Add(value);
                                }
                            }
                            else
                            {
                                row = table.NewRow();
                                // ItemArray throws when a line has more values than the table has
                                // columns; the catch logs that line and skips it. Shorter lines
                                // leave the remaining cells at their default value.
                                row.ItemArray = values;
                                table.Rows.Add(row);
                            }
                            lineIndex++;
                        }
                        catch (Exception ex)
                        {
                            ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cua(), new object[] { Messages.ceo(), line, ex.Message });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cvi(), errorMessage);
            }
            return table;
        }

        /// <summary>
        /// Gets the folder traversal option from the suffix of the path.
        /// </summary>
        /// <param name="path">The path with the option suffix.</param>
        /// <param name="folderPath">Receives the path without the suffix.</param>
        /// <returns>The folder traversal option.</returns>
        public FolderTraversalOption ParseFolderTraversalOption(string path, ref string folderPath)
        {
            // Looks at the end of path for one of four suffixes and cuts path at the last
            // Messages.bfd(). The checks run in this order and the first match wins; with no
            // suffix the result is AllFilesAndFolders and the whole path.
            FolderTraversalOption option = FolderTraversalOption.AllFilesAndFolders;
            try
            {
                if (path.EndsWith(Messages.box()))
                {
                    option = FolderTraversalOption.AllFilesAndFolders;
                    // LastIndexOf returns -1 when Messages.bfd() is absent, and Substring(0, -1)
                    // throws. The catch then falls back to AllFilesAndFolders with the unchanged
                    // path; a null path takes the same route through EndsWith.
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.boc()))
                {
                    option = FolderTraversalOption.FoldersOnly;
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.boy()))
                {
                    option = FolderTraversalOption.FilesOnly;
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.bpc()))
                {
                    option = FolderTraversalOption.TopLevelFilesOnly;
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else
                {
                    option = FolderTraversalOption.AllFilesAndFolders;
                    folderPath = path;
                }
            }
            catch (Exception ex)
            {
                option = FolderTraversalOption.AllFilesAndFolders;
                folderPath = path;
                ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bvv(), ex.Message);
            }
            return option;
        }

        /// <summary>
        /// Gets the display name of the folder traversal option from the suffix of the path.
        /// </summary>
        /// <param name="path">The path with the option suffix.</param>
        /// <param name="folderPath">Receives the path without the suffix.</param>
        /// <returns>The display name of the option.</returns>
        public string ParseFolderTraversalName(string path, ref string folderPath)
        {
            // Mirrors ParseFolderTraversalOption step for step but returns a display name: box
            // gives ccr, boc gives cct, boy gives ccs, bpc gives ccu, and anything else gives ccr.
            // These are the names GetTraversalModeName returns for modes 0, 3, 1 and 2.
            string optionName = Messages.ccr();
            try
            {
                if (path.EndsWith(Messages.box()))
                {
                    optionName = Messages.ccr();
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.boc()))
                {
                    optionName = Messages.cct();
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.boy()))
                {
                    optionName = Messages.ccs();
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else if (path.EndsWith(Messages.bpc()))
                {
                    optionName = Messages.ccu();
                    folderPath = path.Substring(0, path.LastIndexOf(Messages.bfd()));
                }
                else
                {
                    optionName = Messages.ccr();
                    folderPath = path;
                }
            }
            catch (Exception ex)
            {
                optionName = Messages.ccr();
                folderPath = path;
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.bvv(), ex.Message);
            }
            return optionName;
        }

        /// <summary>
        /// Generates the structure.
        /// </summary>
        public override void GenerateStructure()
        {
            // Creates the objects behind Tables, Profile, Options, SourceSettings, ColumnOption,
            // Columns, Values, Lookup, Summary, Validation, General and Extra, then registers
            // their tables in the base settings DataSet.
            sourceTable = new SourceTable();
            settingsRow = new SettingsRow();
            importOptions = new ImportOptions();
            sourceSettings = new MetadataImportSettings();
            settingEntry = new SettingEntry();
            optionsRow = new OptionsRow();
            configOptions = new ConfigOptions();
            optionsTable = new ImportOptionsTable();
            moveSettings = new MoveSettings();
            permissionSettings = new App.Permissions.PermissionSettings();
            keyTable = new KeyTable();
            changeFilter = new ChangeFilter();
            // Some objects contribute a second, inner table (sourceTable.Columns,
            // sourceSettings.ImportProfiles and FieldMappings, optionsRow.Rows,
            // configOptions.Extras), and each is added right after its owner's table.
            base.GetSettingsDataSet().Tables.Add(sourceTable.Table);
            base.GetSettingsDataSet().Tables.Add(sourceTable.Columns.InnerTable);
            base.GetSettingsDataSet().Tables.Add(settingsRow.Table);
            base.GetSettingsDataSet().Tables.Add(importOptions.Table);
            base.GetSettingsDataSet().Tables.Add(permissionSettings.Table);
            base.GetSettingsDataSet().Tables.Add(settingEntry.Table);
            base.GetSettingsDataSet().Tables.Add(sourceSettings.Table);
            base.GetSettingsDataSet().Tables.Add(sourceSettings.ImportProfiles.InnerTable);
            base.GetSettingsDataSet().Tables.Add(sourceSettings.FieldMappings.InnerTable);
            base.GetSettingsDataSet().Tables.Add(optionsRow.Table);
            base.GetSettingsDataSet().Tables.Add(optionsRow.Rows.InnerTable);
            base.GetSettingsDataSet().Tables.Add(configOptions.Table);
            base.GetSettingsDataSet().Tables.Add(configOptions.Extras.InnerTable);
            base.GetSettingsDataSet().Tables.Add(optionsTable.Table);
            base.GetSettingsDataSet().Tables.Add(moveSettings.Table);
            base.GetSettingsDataSet().Tables.Add(keyTable.Table);
            base.GetSettingsDataSet().Tables.Add(changeFilter.Table);
        }

        /// <summary>
        /// Saves this instance and, when the metadata was modified, the metadata and its attachments.
        /// </summary>
        public override bool Save()
        {
            // The base save is requested when either flag is set. A false result from the base
            // stops everything below, so neither the metadata nor the attachments are written.
            base.SetSaveRequested(CopyAttachmentsOnSave || IsMetadataModified);
            if (!base.Save())
            {
                return false;
            }
            // The metadata export and the attachment copies happen only after a successful base
            // save and only for modified metadata; exceptions from either are not caught here and
            // reach the caller.
            if (IsMetadataModified)
            {
                // The writer target is set before ExportToFile runs.
                Writer.ExportPath = base.GetTaskSettingsCSVFile();
                // Reading Writer creates the metadata writer on first use, and that creation loads
                // its file before this export runs.
                Writer.ExportToFile();
                if (CopyAttachmentsOnSave)
                {
                    // Each attachment is copied only if its source exists, overwriting any file
                    // with the target name; a missing one is skipped silently. The target path is
                    // the task folder path concatenated with a fixed name, so any directory
                    // separator must come from one of those two parts.
                    if (File.Exists(ConfigFilePath))
                    {
                        File.Copy(ConfigFilePath, string.Concat(base.GetTaskFolderPath(), Messages.cfd()), true);
                    }
                    if (File.Exists(SecondaryFilePath))
                    {
                        File.Copy(SecondaryFilePath, string.Concat(base.GetTaskFolderPath(), Messages.bih()), true);
                    }
                    if (File.Exists(AuxiliaryFilePath))
                    {
                        File.Copy(AuxiliaryFilePath, string.Concat(base.GetTaskFolderPath(), Messages.bip()), true);
                    }
                }
            }
            // IsMetadataModified is left unchanged, so a later Save with it still true exports
            // again.
            return true;
        }

        /// <summary>
        /// Each call replaces the loader. LoadFromFile runs only when no paged read has started on this
        /// job.
        /// </summary>
        public void InitializeMetadataLoader()
        {
            loader = new global::Export.Data.MetadataWriter(base.GetTaskType());
            loader.Credentials = base.GetTaskName();
            loader.Owner = this;
            if (!IsPagedRead)
            {
                loader.LoadFromFile();
            }
        }

        /// <summary>
        /// Output calls this only while outputSettings is null, but a direct call replaces the
        /// existing instance.
        /// </summary>
        public void InitializeOutputSettings()
        {
            outputSettings = new a.ConnectionSettings();
            // SettingsPath is set only when the base returns a non-empty value. Otherwise OutputSettings
            // keeps its own default.
            if (!string.IsNullOrEmpty(base.GetSavedSettingsFile()))
            {
                outputSettings.SettingsPath = base.GetTaskFolderPath();
            }
        }

        /// <summary>
        /// Called lazily by Writer. The constructor gets ConfigFilePath, the saved settings file
        /// and AuxiliaryFilePath as they are now, and LoadFromFile runs at once; unlike the loader,
        /// no flag can suppress that load.
        /// </summary>
        public void InitializeMetadataWriter()
        {
            metadataWriter = new MetadataWriter(base.GetTaskType(), ConfigFilePath, base.GetSavedSettingsFile(), AuxiliaryFilePath);
            metadataWriter.LoadFromFile();
        }

        /// <summary>
        /// Called lazily by MappingReader; the view receives this job and loads from file straight
        /// away.
        /// </summary>
        public void InitializeMappingReader()
        {
            historyView = new HistoryView(this);
            historyView.LoadFromFile();
        }

        /// <summary>
        /// Builds the metadata settings from the stored field mappings.
        /// </summary>
        /// <returns>The metadata settings.</returns>
        public MetadataSettings BuildMetadataSettings()
        {
            // Looks up to ten system-field entries in SourceSettings.FieldMappings by key. For
            // each one found, the ч cell feeds the column settings, cve feeds the Alternate
            // settings and cvd, through ConvertMetadataOption, feeds the option settings, for file
            // and folder alike. A missing entry leaves those settings at their MetadataSettings
            // defaults.
            MetadataSettings settings = new MetadataSettings();
            try
            {
                DataRow nameRow = SourceSettings.FieldMappings.FindEntry(Messages.љ());
                string nameColumn, alternateName;
                MetadataNameOptions nameOption;
                if (nameRow != null)
                {
                    nameColumn = nameRow[Messages.ч()].ToString().Trim();
                    alternateName = nameRow[Messages.cve()].ToString();
                    // ConvertMetadataOption returns string.Empty for text it does not recognise,
                    // and casting that to the enum throws InvalidCastException. The outer catch
                    // logs it, so fields read before the failing one stay filled and every later
                    // field keeps its default.
                    nameOption = (MetadataNameOptions)ConvertMetadataOption(nameRow[Messages.cvd()].ToString(), 0);
                    settings.FolderNameOption = nameOption;
                    settings.FileNameOption = nameOption;
                    settings.AlternateFolderName = alternateName;
                    settings.AlternateFileName = alternateName;
                    // One row drives both file and folder: the same trimmed ч value becomes
                    // FileName and FolderName.
                    settings.FileName = nameColumn;
                    settings.FolderName = nameColumn;
                }
                DataRow createdDateRow = SourceSettings.FieldMappings.FindEntry(Messages.bqa());
                string createdDateColumn, alternateCreatedDate;
                MetadataSystemDateUpdateOptions createdDateOption;
                if (createdDateRow != null)
                {
                    createdDateColumn = createdDateRow[Messages.ч()].ToString().Trim();
                    alternateCreatedDate = createdDateRow[Messages.cve()].ToString();
                    // Kind 1 is the date option set. The import flags below are true only when the
                    // trimmed ч cell is non-empty, so a cell of spaces alone gives an empty column
                    // and both ImportFileCreatedDate and ImportFolderCreatedDate false.
                    createdDateOption = (MetadataSystemDateUpdateOptions)ConvertMetadataOption(createdDateRow[Messages.cvd()].ToString(), 1);
                    settings.FileCreatedDateOptions = createdDateOption;
                    settings.FolderCreatedDateOptions = createdDateOption;
                    settings.ImportFileCreatedDate = !string.IsNullOrEmpty(createdDateColumn);
                    settings.ImportFolderCreatedDate = !string.IsNullOrEmpty(createdDateColumn);
                    settings.AlternateFileCreatedDate = alternateCreatedDate;
                    settings.AlternateFolderCreatedDate = alternateCreatedDate;
                    settings.FileCreatedDate = createdDateColumn;
                    settings.FolderCreatedDate = createdDateColumn;
                }
                DataRow modifiedDateRow = SourceSettings.FieldMappings.FindEntry(Messages.bqb());
                string modifiedDateColumn, alternateModifiedDate;
                MetadataSystemDateUpdateOptions modifiedDateOption;
                if (modifiedDateRow != null)
                {
                    modifiedDateColumn = modifiedDateRow[Messages.ч()].ToString().Trim();
                    alternateModifiedDate = modifiedDateRow[Messages.cve()].ToString();
                    modifiedDateOption = (MetadataSystemDateUpdateOptions)ConvertMetadataOption(modifiedDateRow[Messages.cvd()].ToString(), 1);
                    settings.FileModifiedDateOptions = modifiedDateOption;
                    settings.FolderModifiedDateOptions = modifiedDateOption;
                    settings.ImportFolderModifiedDate = !string.IsNullOrEmpty(modifiedDateColumn);
                    settings.ImportFileModifiedDate = !string.IsNullOrEmpty(modifiedDateColumn);
                    settings.AlternateFolderModifiedDate = alternateModifiedDate;
                    settings.AlternateFileModifiedDate = alternateModifiedDate;
                    settings.FileModifiedDate = modifiedDateColumn;
                    settings.FolderModifiedDate = modifiedDateColumn;
                }
                DataRow createdByRow = SourceSettings.FieldMappings.FindEntry(Messages.cpk());
                string createdByColumn, alternateCreatedBy;
                MetadataSystemUserUpdateOptions createdByOption;
                if (createdByRow != null)
                {
                    // User rows differ from name and date rows: the ч cell is not trimmed, but the
                    // cve alternate value is, and that trimmed value decides the alternate type
                    // below.
                    createdByColumn = createdByRow[Messages.ч()].ToString();
                    alternateCreatedBy = createdByRow[Messages.cve()].ToString().Trim();
                    createdByOption = (MetadataSystemUserUpdateOptions)ConvertMetadataOption(createdByRow[Messages.cvd()].ToString(), 2);
                    settings.FileCreatedBy = createdByColumn;
                    settings.FolderCreatedBy = createdByColumn;
                    settings.FolderCreatedByOptions = createdByOption;
                    settings.FileCreatedByOptions = createdByOption;
                    settings.ImportFileCreatedBy = !string.IsNullOrEmpty(createdByColumn);
                    settings.ImportFolderCreatedBy = !string.IsNullOrEmpty(createdByColumn);
                    settings.AlternateFileCreatedBy = alternateCreatedBy;
                    settings.AlternateFolderCreatedBy = alternateCreatedBy;
                    // An alternate value equal to Messages.cor() selects
                    // AlternatevlaueType.SharePointDefault; any other value, an empty one
                    // included, selects Specified.
                    settings.AlternateFileCreatedByType = settings.AlternateFileCreatedBy == Messages.cor() ? AlternatevlaueType.SharePointDefault : AlternatevlaueType.Specified;
                    settings.AlternateFolderCreatedByType = settings.AlternateFolderCreatedBy == Messages.cor() ? AlternatevlaueType.SharePointDefault : AlternatevlaueType.Specified;
                }
                DataRow modifiedByRow = SourceSettings.FieldMappings.FindEntry(Messages.coy());
                string modifiedByColumn, alternateModifiedBy;
                MetadataSystemUserUpdateOptions modifiedByOption;
                if (modifiedByRow != null)
                {
                    modifiedByColumn = modifiedByRow[Messages.ч()].ToString();
                    alternateModifiedBy = modifiedByRow[Messages.cve()].ToString().Trim();
                    modifiedByOption = (MetadataSystemUserUpdateOptions)ConvertMetadataOption(modifiedByRow[Messages.cvd()].ToString(), 2);
                    settings.FileModifiedBy = modifiedByColumn;
                    settings.FolderModifiedBy = modifiedByColumn;
                    settings.FolderModifiedByOptions = modifiedByOption;
                    settings.FileModifiedByOptions = modifiedByOption;
                    settings.ImportFileModifiedBy = !string.IsNullOrEmpty(modifiedByColumn);
                    settings.ImportFolderModifiedBy = !string.IsNullOrEmpty(modifiedByColumn);
                    settings.AlternateFileModifiedBy = alternateModifiedBy;
                    settings.AlternateFolderModifiedBy = alternateModifiedBy;
                    settings.AlternateFileModifiedByType = settings.AlternateFileModifiedBy == Messages.cor() ? AlternatevlaueType.SharePointDefault : AlternatevlaueType.Specified;
                    settings.AlternateFolderModifiedByType = settings.AlternateFolderModifiedBy == Messages.cor() ? AlternatevlaueType.SharePointDefault : AlternatevlaueType.Specified;
                }
                DataRow fileContentTypeRow = SourceSettings.FieldMappings.FindEntry(Messages.cre());
                string fileContentTypeColumn;
                MetadataContentTypeOptions fileContentTypeOption;
                if (fileContentTypeRow != null)
                {
                    fileContentTypeColumn = fileContentTypeRow[Messages.ч()].ToString();
                    // Kind 3 is the content-type option set. Content type has no import flag, only
                    // the column, the option and the alternate value.
                    fileContentTypeOption = (MetadataContentTypeOptions)ConvertMetadataOption(fileContentTypeRow[Messages.cvd()].ToString(), 3);
                    settings.FileContentType = fileContentTypeColumn;
                    settings.FileContentTypeOption = fileContentTypeOption;
                    settings.AlternateFileContentType = fileContentTypeRow[Messages.cve()].ToString();
                }
                DataRow approvalStatusRow = SourceSettings.FieldMappings.FindEntry(Messages.cva());
                string approvalStatusColumn;
                MetadataContentApprovalStatusOptions approvalStatusOption;
                if (approvalStatusRow != null)
                {
                    approvalStatusColumn = approvalStatusRow[Messages.ч()].ToString();
                    // Approval status is the only kind-6 conversion in this class, and it is
                    // shared by file and folder.
                    approvalStatusOption = (MetadataContentApprovalStatusOptions)ConvertMetadataOption(approvalStatusRow[Messages.cvd()].ToString(), 6);
                    settings.FolderContentApprovalStatus = approvalStatusOption;
                    settings.FileContentApprovalStatus = approvalStatusOption;
                    settings.FileContentApprovalStatusColumnName = approvalStatusColumn;
                    settings.FolderContentApprovalStatusColumnName = approvalStatusColumn;
                    settings.AlternateFileContentApprovalStatus = approvalStatusRow[Messages.cve()].ToString();
                    settings.AlternateFolderContentApprovalStatus = approvalStatusRow[Messages.cve()].ToString();
                }
                DataRow folderContentTypeRow = SourceSettings.FieldMappings.FindEntry(Messages.cuz());
                string folderContentTypeColumn;
                MetadataContentTypeOptions folderContentTypeOption;
                if (folderContentTypeRow != null)
                {
                    folderContentTypeColumn = folderContentTypeRow[Messages.ч()].ToString();
                    folderContentTypeOption = (MetadataContentTypeOptions)ConvertMetadataOption(folderContentTypeRow[Messages.cvd()].ToString(), 3);
                    settings.FolderContentType = folderContentTypeColumn;
                    settings.FolderContentTypeOption = folderContentTypeOption;
                    settings.AlternateFolderContentType = folderContentTypeRow[Messages.cve()].ToString();
                }
                DataRow approverCommentRow = SourceSettings.FieldMappings.FindEntry(Messages.cvb());
                string approverCommentColumn;
                MetadataApproverCommentOptions approverCommentOption;
                if (approverCommentRow != null)
                {
                    approverCommentColumn = approverCommentRow[Messages.ч()].ToString();
                    approverCommentOption = (MetadataApproverCommentOptions)ConvertMetadataOption(approverCommentRow[Messages.cvd()].ToString(), 5);
                    settings.FileContentApprovalStatusComment = approverCommentColumn;
                    settings.FolderContentApprovalStatusComment = approverCommentColumn;
                    settings.FileApproverCommentsOption = approverCommentOption;
                    settings.FolderApproverCommentsOption = approverCommentOption;
                    // The approver comment row writes its alternate value to
                    // AlternateCheckInComments. The check-in comment row is read afterwards, so
                    // its alternate value replaces this one when both rows exist.
                    settings.AlternateCheckInComments = approverCommentRow[Messages.cve()].ToString();
                }
                DataRow checkInCommentRow = SourceSettings.FieldMappings.FindEntry(Messages.cvc());
                if (checkInCommentRow != null)
                {
                    string checkInCommentColumn = checkInCommentRow[Messages.ч()].ToString();
                    MetadataCheckInCommentOptions checkInCommentOption = (MetadataCheckInCommentOptions)ConvertMetadataOption(checkInCommentRow[Messages.cvd()].ToString(), 4);
                    settings.CheckInComments = checkInCommentColumn;
                    settings.CheckInCommentOption = checkInCommentOption;
                    settings.AlternateCheckInComments = checkInCommentRow[Messages.cve()].ToString();
                }
            }
            catch (Exception ex)
            {
                // One catch covers every field, so the settings returned may be only partly
                // filled.
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cvh(), ex.Message);
            }
            return settings;
        }

        /// <summary>
        /// Builds the column mapping from the stored field mappings, leaving out the system fields.
        /// </summary>
        /// <returns>The column mapping.</returns>
        public ColumnMapping BuildColumnMapping()
        {
            // Turns every field-mapping entry except the ten system keys into a MappingColumns
            // item, with cuy as destination, cvd as type, ч as source and cve as default. The
            // excluded keys are exactly those BuildMetadataSettings reads, so the two methods
            // split the entries between them.
            ColumnMapping mapping = new ColumnMapping();
            try
            {
                string mappingType, sourceColumn, defaultValue;
                foreach (DataRow row in SourceSettings.FieldMappings.GetEntries())
                {
                    try
                    {
                        mappingType = string.Empty;
                        sourceColumn = string.Empty;
                        defaultValue = string.Empty;
                        // Rows whose table lacks a cuy column are skipped entirely; the
                        // comparisons with the system keys ignore case.
                        if (row.Table.Columns.Contains(Messages.cuy()) && !row[Messages.cuy()].ToString().Equals(Messages.љ(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.bqa(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cpk(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.bqb(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.coy(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cre(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cuz(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cva(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cvb(), StringComparison.InvariantCultureIgnoreCase) && !row[Messages.cuy()].ToString().Equals(Messages.cvc(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            mappingType = row[Messages.cvd()].ToString();
                            sourceColumn = row[Messages.ч()].ToString();
                            defaultValue = row[Messages.cve()].ToString();
                            // A Messages.byg() entry with a non-empty default is rewritten as
                            // Messages.bef() with the default as its source. For example, cvd byg,
                            // ч Title and cve Draft become type bef, source Draft and default
                            // Draft; with an empty cve the entry stays byg with source Title.
                            if (mappingType == Messages.byg() && !string.IsNullOrEmpty(defaultValue))
                            {
                                mappingType = Messages.bef();
                                sourceColumn = defaultValue;
                            }
                            mapping.Columns.Add(new MappingColumns(row[Messages.cuy()].ToString(), mappingType, sourceColumn, defaultValue));
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failing row is logged and skipped, and the other rows still reach the
                        // mapping.
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cvf(), ex);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cvg(), ex);
            }
            return mapping;
        }

        /// <summary>
        /// Converts the stored option text to the metadata option of the given kind.
        /// </summary>
        /// <param name="optionText">The stored option text.</param>
        /// <param name="optionType">The kind of option (0 name, 1 date, 2 user, 3 content type, 4 check-in comment, 5 approver comment, 6 approval status).</param>
        /// <returns>The option, or an empty string when the text is unknown.</returns>
        public object ConvertMetadataOption(string optionText, int optionType)
        {
            // Starts as string.Empty, which is also what comes back for unknown text or a kind
            // outside 0 to 6. Matching is exact and case-sensitive. Every kind uses the same six
            // texts (bed, bee, beg, bec, byg, bef); only the enum type changes. Callers cast the
            // result, so an empty-string result makes their cast throw.
            object option = string.Empty;
            try
            {
                if (optionType == 0)
                {
                    // Example: for kind 0, Messages.byg() gives MetadataNameOptions.FromMetadata
                    // and Messages.bef() gives Specified; for kind 1 the same two texts give
                    // MetadataFileColumn and UseSpecifiedValue.
                    if (optionText == Messages.bed()) option = MetadataNameOptions.UseDefault;
                    else if (optionText == Messages.bee()) option = MetadataNameOptions.Usefunction;
                    else if (optionText == Messages.beg()) option = MetadataNameOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataNameOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataNameOptions.FromMetadata;
                    else if (optionText == Messages.bef()) option = MetadataNameOptions.Specified;
                }
                else if (optionType == 1)
                {
                    if (optionText == Messages.bed()) option = MetadataSystemDateUpdateOptions.None;
                    else if (optionText == Messages.bee()) option = MetadataSystemDateUpdateOptions.UseFunction;
                    else if (optionText == Messages.beg()) option = MetadataSystemDateUpdateOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataSystemDateUpdateOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataSystemDateUpdateOptions.MetadataFileColumn;
                    else if (optionText == Messages.bef()) option = MetadataSystemDateUpdateOptions.UseSpecifiedValue;
                }
                else if (optionType == 2)
                {
                    if (optionText == Messages.bed()) option = MetadataSystemUserUpdateOptions.None;
                    else if (optionText == Messages.bee()) option = MetadataSystemUserUpdateOptions.UseFunction;
                    else if (optionText == Messages.beg()) option = MetadataSystemUserUpdateOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataSystemUserUpdateOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataSystemUserUpdateOptions.MetadataFileColumn;
                    else if (optionText == Messages.bef()) option = MetadataSystemUserUpdateOptions.UseSpecifiedValue;
                }
                else if (optionType == 3)
                {
                    if (optionText == Messages.bed()) option = MetadataContentTypeOptions.UseDefault;
                    else if (optionText == Messages.bee()) option = MetadataContentTypeOptions.Usefunction;
                    else if (optionText == Messages.beg()) option = MetadataContentTypeOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataContentTypeOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataContentTypeOptions.FromMetadata;
                    else if (optionText == Messages.bef()) option = MetadataContentTypeOptions.Specified;
                }
                else if (optionType == 4)
                {
                    if (optionText == Messages.bed()) option = MetadataCheckInCommentOptions.Default;
                    else if (optionText == Messages.bee()) option = MetadataCheckInCommentOptions.UseFunction;
                    else if (optionText == Messages.beg()) option = MetadataCheckInCommentOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataCheckInCommentOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataCheckInCommentOptions.FromMetadata;
                    else if (optionText == Messages.bef()) option = MetadataCheckInCommentOptions.Specified;
                }
                else if (optionType == 5)
                {
                    if (optionText == Messages.bed()) option = MetadataApproverCommentOptions.None;
                    else if (optionText == Messages.bee()) option = MetadataApproverCommentOptions.UseFunction;
                    else if (optionText == Messages.beg()) option = MetadataApproverCommentOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataApproverCommentOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataApproverCommentOptions.MetadataFileColumn;
                    else if (optionText == Messages.bef()) option = MetadataApproverCommentOptions.UseSpecifiedValue;
                }
                else if (optionType == 6)
                {
                    if (optionText == Messages.bed()) option = MetadataContentApprovalStatusOptions.DoNotUpdate;
                    else if (optionText == Messages.bee()) option = MetadataContentApprovalStatusOptions.UseFunction;
                    else if (optionText == Messages.beg()) option = MetadataContentApprovalStatusOptions.Overwrite;
                    else if (optionText == Messages.bec()) option = MetadataContentApprovalStatusOptions.Preserve;
                    else if (optionText == Messages.byg()) option = MetadataContentApprovalStatusOptions.MetadataFileColumn;
                    else if (optionText == Messages.bef()) option = MetadataContentApprovalStatusOptions.UseSpecifiedValue;
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cux(), ex);
            }
            return option;
        }

        /// <summary>
        /// Converts the metadata option of the given kind to its stored text.
        /// </summary>
        /// <param name="option">The metadata option.</param>
        /// <param name="optionType">The kind of option (0 name, 1 date, 2 user, 3 content type, 4 check-in comment, 5 approver comment).</param>
        /// <returns>The option text.</returns>
        public string ConvertOptionToText(object option, int optionType)
        {
            // Reverse of ConvertMetadataOption for kinds 0 to 5. FromMetadata and Specified (or
            // MetadataFileColumn and UseSpecifiedValue) both become Messages.byg(), so a round
            // trip turns Specified into FromMetadata. Kind 6, and any value not defined in the
            // kind's enum, falls to the final else and gets an empty string.
            string text = Messages.byg();
            try
            {
                // Enum.IsDefined throws ArgumentException when option is an enum of a different
                // type; the catch then logs it and the initial Messages.byg() is returned.
                if (optionType == 0 && Enum.IsDefined(typeof(MetadataNameOptions), option))
                {
                    switch ((MetadataNameOptions)option)
                    {
                        case MetadataNameOptions.FromMetadata:
                        case MetadataNameOptions.Specified:
                            text = Messages.byg();
                            break;
                        case MetadataNameOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataNameOptions.UseDefault:
                            text = Messages.bed();
                            break;
                        case MetadataNameOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataNameOptions.Usefunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else if (optionType == 1 && Enum.IsDefined(typeof(MetadataSystemDateUpdateOptions), option))
                {
                    switch ((MetadataSystemDateUpdateOptions)option)
                    {
                        case MetadataSystemDateUpdateOptions.MetadataFileColumn:
                        case MetadataSystemDateUpdateOptions.UseSpecifiedValue:
                            text = Messages.byg();
                            break;
                        case MetadataSystemDateUpdateOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataSystemDateUpdateOptions.None:
                            text = Messages.bed();
                            break;
                        case MetadataSystemDateUpdateOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataSystemDateUpdateOptions.UseFunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else if (optionType == 2 && Enum.IsDefined(typeof(MetadataSystemUserUpdateOptions), option))
                {
                    switch ((MetadataSystemUserUpdateOptions)option)
                    {
                        case MetadataSystemUserUpdateOptions.MetadataFileColumn:
                        case MetadataSystemUserUpdateOptions.UseSpecifiedValue:
                            text = Messages.byg();
                            break;
                        case MetadataSystemUserUpdateOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataSystemUserUpdateOptions.None:
                            text = Messages.bed();
                            break;
                        case MetadataSystemUserUpdateOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataSystemUserUpdateOptions.UseFunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else if (optionType == 3 && Enum.IsDefined(typeof(MetadataContentTypeOptions), option))
                {
                    switch ((MetadataContentTypeOptions)option)
                    {
                        case MetadataContentTypeOptions.FromMetadata:
                        case MetadataContentTypeOptions.Specified:
                            text = Messages.byg();
                            break;
                        case MetadataContentTypeOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataContentTypeOptions.UseDefault:
                            text = Messages.bed();
                            break;
                        case MetadataContentTypeOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataContentTypeOptions.Usefunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else if (optionType == 4 && Enum.IsDefined(typeof(MetadataCheckInCommentOptions), option))
                {
                    switch ((MetadataCheckInCommentOptions)option)
                    {
                        case MetadataCheckInCommentOptions.FromMetadata:
                        case MetadataCheckInCommentOptions.Specified:
                            text = Messages.byg();
                            break;
                        case MetadataCheckInCommentOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataCheckInCommentOptions.Default:
                            text = Messages.bed();
                            break;
                        case MetadataCheckInCommentOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataCheckInCommentOptions.UseFunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else if (optionType == 5 && Enum.IsDefined(typeof(MetadataApproverCommentOptions), option))
                {
                    switch ((MetadataApproverCommentOptions)option)
                    {
                        case MetadataApproverCommentOptions.MetadataFileColumn:
                        case MetadataApproverCommentOptions.UseSpecifiedValue:
                            text = Messages.byg();
                            break;
                        case MetadataApproverCommentOptions.Preserve:
                            text = Messages.bec();
                            break;
                        case MetadataApproverCommentOptions.None:
                            text = Messages.bed();
                            break;
                        case MetadataApproverCommentOptions.Overwrite:
                            text = Messages.beg();
                            break;
                        case MetadataApproverCommentOptions.UseFunction:
                            text = Messages.bee();
                            break;
                    }
                }
                else
                {
                    text = "";
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cuv(), Messages.cuw(), ex.Message);
            }
            return text;
        }

        /// <summary>
        /// Stores the given mapping settings as field mappings.
        /// </summary>
        /// <param name="settings">The mapping settings.</param>
        /// <returns><c>true</c> if stored; otherwise, <c>false</c>.</returns>
        public bool ApplyMappingSettings(MappingSettings settings)
        {
            // Runs before any AddEntry call.
            SourceSettings.FieldMappings.ClearEntries();
            // Read outside the try, so a null settings argument throws to the caller instead of
            // returning false, and the entries have already been cleared by then.
            MetadataSettings metadata = settings.MetadataSettings;
            try
            {
                // Of the system fields, only the name under key Messages.љ() is written; dates,
                // users and the other system fields are not stored here. Both calls pass option
                // text, source, destination key and default in that order, and an alternate equal
                // to Messages.cor() is stored as an empty string.
                SourceSettings.FieldMappings.AddEntry(ConvertOptionToText(metadata.FileNameOption, 0), metadata.FileName, Messages.љ(), metadata.AlternateFileName == Messages.cor() ? "" : metadata.AlternateFileName);
                foreach (MappingColumns column in settings.ColumnMapping.Columns)
                {
                    try
                    {
                        // A column that fails is logged and left out, and the method still returns
                        // true.
                        SourceSettings.FieldMappings.AddEntry(MappingSettings.GetOptionText(column.type), column.Source, column.Destination, column.DefaultValue);
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cut(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuu(), ex.Message);
                // false only when the name entry or the column enumeration itself fails.
                return false;
            }
            return true;
        }

        /// <summary>
        /// Splits a line into its values, honouring quoted values.
        /// </summary>
        /// <param name="line">The line.</param>
        /// <returns>The values of the line.</returns>
        public string[] GetEntityValues(string line)
        {
            // Walks the trimmed line one character at a time, splitting on separators[0] outside
            // double quotes. A lone quote toggles quoting and is dropped, while a doubled quote
            // inside quotes gives one literal quote. Returns null only after a logged exception,
            // for example for a null line.
            string[] values = null;
            try
            {
                // Trimming also removes the trailing carriage return that this class's line
                // readers leave on each line when the newline is CR LF.
                string text = line.Trim();
                bool insideQuotes = false;
                bool endOfField = false;
                char previous = '\0';
                List<string> fields = new List<string>();
                StringBuilder field = new StringBuilder();
                int length = text.Length;
                int processed = 0;
                for (int index = 0; index < length; index++)
                {
                    processed++;
                    char current = text[index];
                    if (current == '"')
                    {
                        // A quote followed by another quote is skipped here; the second one then
                        // sees previous equal to a quote and, inside quotes, appends one quote. So
                        // the quoted field "x""y" yields x"y.
                        if (index >= length - 1 || text[index + 1] != current)
                        {
                            if (previous != current)
                            {
                                insideQuotes = !insideQuotes;
                            }
                            else if (insideQuotes)
                            {
                                field.Append(current);
                            }
                        }
                    }
                    else if (current.ToString() == separators[0])
                    {
                        // Each character is compared as a one-character string with separators[0],
                        // so only a single-character delimiter can ever match.
                        if (!insideQuotes)
                        {
                            endOfField = true;
                        }
                        else
                        {
                            field.Append(current);
                        }
                    }
                    else
                    {
                        field.Append(current);
                    }
                    // A field closes at a separator outside quotes or at the last character. With
                    // a comma, a,"b,c",d gives a, b,c and d. A trailing separator closes the last
                    // field without opening another, so a,b, gives two values, while ,b gives an
                    // empty first value and then b.
                    if (endOfField || processed == length)
                    {
                        fields.Add(field.ToString());
                        field.Clear();
                        endOfField = false;
                    }
                    previous = current;
                }
                // An empty line never enters the loop and gives an empty array, not null.
                values = fields.ToArray();
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cus(), ex.Message);
            }
            return values;
        }

        /// <summary>
        /// Reads a page of rows from the batch file.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <param name="count">The number of rows.</param>
        public void ReadAsPage(int startIndex, int count)
        {
            string errorMessage = "";
            bool hasError = false;
            string filePath = BatchFilePath;
            string sheetName = BatchFileArgument;
            // Set before anything else. InitializeMetadataLoader skips loader.LoadFromFile() when this
            // flag is true, so it only has that effect if this method runs before Loader is first
            // read.
            IsPagedRead = true;
            try
            {
                if (!File.Exists(filePath))
                {
                    errorMessage = string.Format(Messages.bkz(), filePath);
                    hasError = true;
                    DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, Messages.cum());
                }
                else if (filePath.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Workbook path. startIndex is bumped for the first page or any multi-row
                    // page, and the extractor gets startIndex + 1, so pages (0, 50) and (50, 50)
                    // start at workbook rows 2 and 52.
                    batchTable.Rows.Clear();
                    if (startIndex == 0 || count > 1)
                    {
                        startIndex++;
                    }
                    if (count > 1)
                    {
                        if (startIndex == 1)
                        {
                            // On the first page a header-only extraction is made, and the next
                            // statement then assigns the data page in its place.
                            batchTable.Columns.Clear();
                            batchTable = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, 1, 1, ref errorMessage);
                        }
                        batchTable = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, startIndex + 1, count, ref errorMessage);
                    }
                    else
                    {
                        // Single-row reads go through the OpenXmlReader instance. For example, (0,
                        // 1) asks for row 2, and (5, 1) asks for row 6 because no bump applies.
                        batchTable = openXmlManager.GetExtractedMetadataTable(startIndex + 1);
                    }
                }
                else if (batchTable != null)
                {
                    batchTable.Rows.Clear();
                    if (startIndex == 0)
                    {
                        batchTable.Columns.Clear();
                        string headerLine = GetFileLineByIndex(filePath, startIndex);
                        string[] headers = GetEntityValues(headerLine);
                        DataColumn column;
                        foreach (string header in headers)
                        {
                            column = new DataColumn();
                            column.ColumnName = header.Trim();
                            if (base.GetTaskType() == Messages.bks() || base.GetTaskType() == Messages.bov() || base.GetTaskType() == Messages.bow() || base.GetTaskType() == Messages.bhd())
                            {
                                // Columns are hidden only on multi-row pages, and the non-reimport
                                // list here (cuq, Җ, cur, btn, bik, bil) differs from the one
                                // ValidateBatchFile uses.
                                if (count > 1)
                                {
                                    if (base.IsCreatedThroughReimport())
                                    {
                                        if (!string.Equals(header, Messages.bkv(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bsp(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bsq(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(header, Messages.bst(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            column.ColumnMapping = System.Data.MappingType.Hidden;
                                        }
                                    }
                                    else if (string.Equals(header, Messages.cuq(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.Җ(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.cur(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.btn(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.bik(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(header, Messages.bil(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        column.ColumnMapping = System.Data.MappingType.Hidden;
                                    }
                                }
                            }
                            batchTable.Columns.Add(column);
                        }
                        startIndex++;
                    }
                    else if (count > 1)
                    {
                        startIndex++;
                    }
                    string[] values;
                    string extraColumnName;
                    IEnumerable<string> lines = null;
                    if (count > 1)
                    {
                        IEnumerable<int> indexes = Enumerable.Range(startIndex, count);
                        lines = GetFileLines(filePath, indexes);
                    }
                    else
                    {
                        // With count 1 the index only matters for GetFileLinesFromReader's skip at
                        // lineIndex 1: (0, 1) arrives as 1, so the first line the page reader
                        // yields is dropped and the following one returned. A null result from an
                        // exhausted reader makes the foreach below throw, which surfaces as this
                        // method's Exception.
                        lines = GetFileLinesFromReader(filePath, startIndex);
                    }
                    foreach (string line in lines)
                    {
                        try
                        {
                            values = GetEntityValues(line);
                            if (values != null)
                            {
                                // Rows wider than the header get extra columns named
                                // Messages.cun() plus the column index. With three header columns
                                // and a five-value row, cun()+3 and cun()+4 are added before the
                                // row; narrower rows leave the remaining cells DBNull.
                                if (values.Length > batchTable.Columns.Count)
                                {
                                    for (int columnIndex = batchTable.Columns.Count; columnIndex < values.Length; columnIndex++)
                                    {
                                        extraColumnName = string.Concat(Messages.cun(), columnIndex);
                                        if (!batchTable.Columns.Contains(extraColumnName))
                                        {
                                            batchTable.Columns.Add(new DataColumn(extraColumnName));
                                        }
                                    }
                                }
                                batchTable.Rows.Add(values);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A bad line is logged and skipped without failing the page.
                            ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cua(), new object[] { Messages.ceo(), line, ex.Message });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                hasError = true;
                errorMessage = ex.Message;
            }
            if (hasError)
            {
                throw new Exception(errorMessage);
            }
        }

        /// <summary>
        /// Reads a page of rows from the metadata file.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <param name="count">The number of rows.</param>
        public void ReadMetadataFileAsPage(int startIndex, int count)
        {
            // Metadata-file counterpart of ReadAsPage, using sourceSettings.ColumnName and
            // ColumnTitle. It has no outer try, so extractor and file-access exceptions reach the
            // caller unchanged, and the header is read again and the columns rebuilt on every
            // call.
            string errorMessage = "";
            bool hasError = false;
            string filePath = sourceSettings.ColumnName;
            string sheetName = sourceSettings.ColumnTitle;
            IsPagedRead = true;
            if (!File.Exists(filePath))
            {
                errorMessage = string.Format(Messages.bkz(), filePath);
                hasError = true;
                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, Messages.cum());
            }
            else if (filePath.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
            {
                metadataTable.Rows.Clear();
                // Excel start row. (0, n) passes 2 and (50, n) passes 52.
                startIndex++;
                if (startIndex == 1)
                {
                    metadataTable.Columns.Clear();
                    metadataTable = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, 1, 1, ref errorMessage);
                }
                // The extractor's error text is not turned into an exception here; hasError is set
                // only by the missing-file branch.
                metadataTable = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, startIndex + 1, count, ref errorMessage);
            }
            else if (metadataTable != null)
            {
                metadataTable.Rows.Clear();
                metadataTable.Columns.Clear();
                string headerLine = GetFileLineByIndex(filePath, 0);
                string[] headers = GetEntityValues(headerLine);
                foreach (string header in headers)
                {
                    metadataTable.Columns.Add(header.Trim());
                }
                string[] values;
                string extraColumnName;
                IEnumerable<int> indexes = Enumerable.Range(startIndex + 1, count);
                IEnumerable<string> lines = GetFileLines(filePath, indexes);
                foreach (string line in lines)
                {
                    try
                    {
                        values = GetEntityValues(line);
                        if (values != null)
                        {
                            if (values.Length > metadataTable.Columns.Count)
                            {
                                for (int columnIndex = metadataTable.Columns.Count; columnIndex < values.Length; columnIndex++)
                                {
                                    extraColumnName = string.Concat(Messages.cun(), columnIndex);
                                    if (!metadataTable.Columns.Contains(extraColumnName))
                                    {
                                        metadataTable.Columns.Add(new DataColumn(extraColumnName));
                                    }
                                }
                            }
                            metadataTable.Rows.Add(values);
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cup(), new object[] { Messages.ceo(), line, ex.Message });
                    }
                }
            }
            if (hasError)
            {
                throw new Exception(errorMessage);
            }
        }

        /// <summary>
        /// Reads the first rows of the metadata file.
        /// </summary>
        /// <param name="count">The number of rows.</param>
        public void ReadMetadataFile(int count)
        {
            // Loads the first count data rows, always from the top of the file. Unlike the paged
            // method, header names here also lose any surrounding double quotes.
            string errorMessage = "";
            bool hasError = false;
            string filePath = sourceSettings.ColumnName;
            string sheetName = sourceSettings.ColumnTitle;
            IsPagedRead = true;
            if (!File.Exists(filePath))
            {
                errorMessage = string.Format(Messages.bkz(), filePath);
                hasError = true;
                DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, Messages.cum());
            }
            else if (filePath.EndsWith(Messages.bsi(), StringComparison.InvariantCultureIgnoreCase))
            {
                metadataTable.Rows.Clear();
                metadataTable.Columns.Clear();
                // The workbook overload without a row range is used, so count has no effect on
                // this path, and its error text is not raised.
                metadataTable = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, ref errorMessage);
            }
            else if (metadataTable != null)
            {
                metadataTable.Rows.Clear();
                metadataTable.Columns.Clear();
                string headerLine = GetFileLineByIndex(filePath, 0);
                string[] headers = GetEntityValues(headerLine);
                foreach (string header in headers)
                {
                    metadataTable.Columns.Add(header.Trim().Trim('"'));
                }
                string[] values;
                string extraColumnName;
                IEnumerable<int> indexes = Enumerable.Range(1, count);
                IEnumerable<string> lines = GetFileLines(filePath, indexes);
                foreach (string line in lines)
                {
                    try
                    {
                        values = GetEntityValues(line);
                        if (values != null)
                        {
                            if (values.Length > metadataTable.Columns.Count)
                            {
                                for (int columnIndex = metadataTable.Columns.Count; columnIndex < values.Length; columnIndex++)
                                {
                                    extraColumnName = string.Concat(Messages.cun(), columnIndex);
                                    if (!metadataTable.Columns.Contains(extraColumnName))
                                    {
                                        metadataTable.Columns.Add(new DataColumn(extraColumnName));
                                    }
                                }
                            }
                            metadataTable.Rows.Add(values);
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuo(), new object[] { Messages.ceo(), line, ex.Message });
                    }
                }
            }
            if (hasError)
            {
                throw new Exception(errorMessage);
            }
        }

        /// <summary>
        /// Gets the display name of the traversal mode.
        /// </summary>
        /// <param name="mode">The traversal mode.</param>
        /// <returns>The display name.</returns>
        public string GetTraversalModeName(int mode)
        {
            // Modes outside 0 to 4 give an empty string. Mode 4 (ccv) has no matching suffix in
            // the two parse methods.
            string modeName = string.Empty;
            switch (mode)
            {
                case 0:
                    modeName = Messages.ccr();
                    break;
                case 1:
                    modeName = Messages.ccs();
                    break;
                case 2:
                    modeName = Messages.ccu();
                    break;
                case 3:
                    modeName = Messages.cct();
                    break;
                case 4:
                    modeName = Messages.ccv();
                    break;
            }
            return modeName;
        }

        /// <summary>
        /// Gets the display text for the flag.
        /// </summary>
        /// <param name="enabled">The flag.</param>
        /// <returns>The display text.</returns>
        public string GetEnabledText(bool enabled)
        {
            // Returns Messages.bss() for true and Messages.bsr() for false.
            string text = string.Empty;
            if (enabled)
            {
                text = Messages.bss();
            }
            else
            {
                text = Messages.bsr();
            }
            return text;
        }

        /// <summary>
        /// Gets the line of the file at the given index.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <param name="lineIndex">The zero based line index.</param>
        /// <returns>The line text.</returns>
        internal string GetFileLineByIndex(string path, int lineIndex)
        {
            // Scans characters until the requested line ends, spotting Environment.NewLine through
            // a small tail buffer. Returns an empty string when the index lies past the end or the
            // file cannot be opened; errors are logged, not thrown.
            int currentLine = 0;
            int newLineLength = 0;
            string result = string.Empty;
            string newLine = string.Empty;
            FileStream stream = null;
            try
            {
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                // FileShare.ReadWrite lets the file be read while another handle still has it open
                // for writing.
                stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader reader = new StreamReader(stream))
                {
                    StringBuilder lineText = new StringBuilder();
                    StringBuilder tail = new StringBuilder();
                    while (reader.Peek() >= 0)
                    {
                        char ch = (char)reader.Read();
                        tail.Append(ch);
                        // With CR LF the CR is appended to lineText before the LF completes the
                        // match, so each returned line ends in CR, which GetEntityValues trims. A
                        // file with bare LF endings has no breaks under CR LF and reads as one
                        // line. The second test handles a one-character newline.
                        if (tail.ToString() == newLine || ch.ToString() == newLine)
                        {
                            if (currentLine == lineIndex)
                            {
                                result = lineText.ToString();
                                lineText.Clear();
                                break;
                            }
                            currentLine++;
                            lineText.Clear();
                        }
                        else
                        {
                            lineText.Append(ch);
                        }
                        if (tail.Length == newLineLength)
                        {
                            // Keeps only the last character. Example with CR LF: after reading a
                            // and CR the tail is CR, and the next LF makes it CR LF, which ends
                            // the line.
                            tail = tail.Remove(0, newLineLength - 1);
                        }
                    }
                    // Picks up a last line that has no trailing newline, but only when it is the
                    // requested one.
                    if (lineText.Length != 0 && reader.Peek() == -1 && lineIndex == currentLine)
                    {
                        result = lineText.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuk(), new object[] { Messages.cul(), ex.Message });
            }
            finally
            {
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                }
            }
            return result;
        }

        /// <summary>
        /// Gets the lines of the file at the given indexes.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <param name="indexes">The zero based line indexes.</param>
        /// <returns>The lines.</returns>
        public IEnumerable<string> GetFileLines(string path, IEnumerable<int> indexes)
        {
            // Same character scan as GetFileLineByIndex, collecting in file order every line whose
            // zero-based index is in indexes. Indexes beyond the end just give fewer lines, and on
            // an error the lines gathered so far are returned.
            int lineIndex = 0;
            int newLineLength = 0;
            string newLine = string.Empty;
            FileStream stream = null;
            StreamReader reader = null;
            List<string> lines = null;
            try
            {
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                lines = new List<string>();
                stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                reader = new StreamReader(stream);
                StringBuilder lineText = new StringBuilder();
                StringBuilder tail = new StringBuilder();
                while (reader.Peek() >= 0)
                {
                    char ch = (char)reader.Read();
                    tail.Append(ch);
                    if (tail.ToString() == newLine || ch.ToString() == newLine)
                    {
                        // indexes is enumerated again for each completed line; the callers pass
                        // Enumerable.Range, which gives the same answer every time.
                        if (indexes.Contains(lineIndex))
                        {
                            lines.Add(lineText.ToString());
                        }
                        if (lines.Count == indexes.Count())
                        {
                            lineText.Clear();
                            break;
                        }
                        lineIndex++;
                        lineText.Clear();
                    }
                    else
                    {
                        lineText.Append(ch);
                    }
                    if (tail.Length == newLineLength)
                    {
                        tail = tail.Remove(0, newLineLength - 1);
                    }
                }
                // A last line with no newline is added only if its index is wanted.
                if (lineText.Length != 0 && reader.Peek() == -1 && indexes.Contains(lineIndex))
                {
                    lines.Add(lineText.ToString());
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuf(), new object[] { Messages.ceu(), ex.Message });
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }
                if (stream != null)
                {
                    stream.Close();
                }
            }
            return lines;
        }

        /// <summary>
        /// Reads the next line from the page reader.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <param name="startIndex">The start index.</param>
        /// <returns>The line read, or <c>null</c> when nothing was read.</returns>
        public IEnumerable<string> GetFileLinesFromReader(string path, int startIndex)
        {
            // Reads the next line from the shared pageReader field and carries on from where the
            // previous call stopped. The loop ends after one line is collected. A lineIndex of 1
            // drops that line, which happens only for the first line read when startIndex is 1.
            // Returns null when nothing was collected, a logged error included.
            int lineIndex = 0;
            int newLineLength = 0;
            string newLine = string.Empty;
            List<string> lines = null;
            try
            {
                lineIndex = startIndex;
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                lines = new List<string>();
                StringBuilder lineText = new StringBuilder();
                StringBuilder tail = new StringBuilder();
                // PageReader must be set first; with a null reader this throws, the catch logs it,
                // and the method returns null.
                while (lines.Count < 1 && pageReader.Peek() != -1)
                {
                    char ch = (char)pageReader.Read();
                    tail.Append(ch);
                    if (tail.ToString() == newLine || ch.ToString() == newLine)
                    {
                        if (lineIndex != 1)
                        {
                            lines.Add(lineText.ToString());
                        }
                        lineIndex++;
                        lineText.Clear();
                    }
                    else
                    {
                        lineText.Append(ch);
                    }
                    if (tail.Length == newLineLength)
                    {
                        tail = tail.Remove(0, newLineLength - 1);
                    }
                }
                // A last line with no newline is still returned once the reader reaches its end.
                if (lineText.Length != 0 && pageReader.Peek() == -1)
                {
                    lines.Add(lineText.ToString());
                    lineText.Clear();
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuf(), new object[] { Messages.ceu(), ex.Message });
            }
            if (lines.Count > 0)
            {
                return lines;
            }
            return null;
        }

        /// <summary>
        /// Opens a data reader over the mapping file.
        /// </summary>
        /// <param name="filePath">The mapping file path.</param>
        /// <param name="taskType">The task type.</param>
        public void OpenMappingDataReader(string filePath, string taskType)
        {
            // Must run before BuildRowDictionary. The connection stays open for the reader, and
            // CloseOleDbReader closes it with the reader.
            try
            {
                // A missing file is only logged. mappingDataReader keeps whatever it held before,
                // so BuildRowDictionary would then work on an earlier reader or a null one.
                if (!File.Exists(filePath))
                {
                    ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cui(), new object[] { Messages.ceo(), string.Format(Messages.bkz(), filePath) });
                }
                else
                {
                    OleDbConnection connection = null;
                    OleDbCommand command = null;
                    StringBuilder connectionString = null;
                    string errorMessage = Messages.cep();
                    string query = string.Empty;
                    connectionString = new StringBuilder(ExportContracts.FileConnectionBuilder.GenerateConnectionString(filePath, ref errorMessage));
                    connection = new OleDbConnection(connectionString.ToString());
                    try
                    {
                        connection.Open();
                        // Reimported jobs of type bfw or bfo query with Messages.cuj(); every
                        // other case uses Messages.ceq().
                        if ((taskType == Messages.bfw() || taskType == Messages.bfo()) && base.IsCreatedThroughReimport())
                        {
                            query = Messages.cuj();
                        }
                        else
                        {
                            query = Messages.ceq();
                        }
                        command = new OleDbCommand(query, connection);
                        mappingDataReader = command.ExecuteReader(CommandBehavior.CloseConnection);
                    }
                    catch
                    {
                        // On failure the command and connection are disposed before rethrowing,
                        // and the outer catch only logs, so callers see no exception and the
                        // reader field is left unchanged.
                        if (command != null)
                            command.Dispose();
                        connection.Dispose();
                        throw;
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cui(), ex.Message);
            }
        }

        /// <summary>
        /// Reads the mapping entries of the given row from the open data reader.
        /// </summary>
        /// <param name="rowIndex">The row index.</param>
        /// <returns>The entries of the row.</returns>
        public Dictionary<string, int> BuildRowDictionary(int rowIndex)
        {
            // Moves forward through the open mappingDataReader, collecting ч keys with bib values
            // for records whose bii index equals rowIndex. Records with smaller indexes are passed
            // over, and the first record with a larger index ends the call and is kept for the
            // next one. Complete rows therefore need records in ascending bii order and calls with
            // ascending row indexes.
            Dictionary<string, int> entries = null;
            try
            {
                entries = new Dictionary<string, int>();
                // Example: records (1, A, 5), (1, B, 7), (2, C, 3). Calling with 1 returns A 5 and
                // B 7 and keeps C as pending; calling with 2 starts with C 3 and reads on. A call
                // that jumps past the pending index leaves that record out.
                if (rowIndex == pendingIndex)
                {
                    entries.Add(pendingKey, pendingValue);
                }
                while (mappingDataReader.Read())
                {
                    int index = 0;
                    int value = 0;
                    string key = string.Empty;
                    try
                    {
                        // An index or value cell that does not parse becomes 0 through TryParse.
                        int.TryParse(mappingDataReader[Messages.bii()].ToString(), out index);
                        key = mappingDataReader[Messages.ч()].ToString();
                        int.TryParse(mappingDataReader[Messages.bib()].ToString(), out value);
                        if (index == rowIndex)
                        {
                            // A key seen twice in one row keeps its last value.
                            if (entries.ContainsKey(key))
                            {
                                entries.Remove(key);
                            }
                            entries.Add(key, value);
                        }
                        else if (index > rowIndex)
                        {
                            // The read-ahead record cannot be pushed back into the reader, so it
                            // is held here and replayed when its row is requested.
                            pendingIndex = index;
                            pendingKey = key;
                            pendingValue = value;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuh(), new object[] { Messages.cet(), ex.Message });
                    }
                }
            }
            catch (Exception ex)
            {
                // A null reader, when none was opened, ends up here; the dictionary is still
                // returned, possibly empty.
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuh(), new object[] { Messages.ceu(), ex.Message });
            }
            return entries;
        }

        /// <summary>
        /// Closes the mapping data reader.
        /// </summary>
        public void CloseOleDbReader()
        {
            // The field keeps the closed reader until OpenMappingDataReader assigns a new one.
            try
            {
                if (mappingDataReader != null)
                {
                    // Closing the reader closes its connection. Safe to call when
                    // OpenMappingDataReader never opened one.
                    mappingDataReader.Close();
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cug(), ex.Message);
            }
        }

        /// <summary>
        /// Reads all lines of the file except the first one.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <returns>The lines.</returns>
        internal IEnumerable<string> ReadAllLinesFromFile(string path)
        {
            int lineIndex = 0;
            int newLineLength = 0;
            string newLine = string.Empty;
            FileStream stream = null;
            List<string> lines = null;
            try
            {
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                lines = new List<string>();
                stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader reader = new StreamReader(stream))
                {
                    StringBuilder lineText = new StringBuilder();
                    StringBuilder tail = new StringBuilder();
                    while (reader.Peek() >= 0)
                    {
                        char ch = (char)reader.Read();
                        tail.Append(ch);
                        if (tail.ToString() == newLine || ch.ToString() == newLine)
                        {
                            if (lineIndex != 0)
                            {
                                lines.Add(lineText.ToString());
                            }
                            lineIndex++;
                            lineText.Clear();
                        }
                        else
                        {
                            lineText.Append(ch);
                        }
                        if (tail.Length == newLineLength)
                        {
                            tail = tail.Remove(0, newLineLength - 1);
                        }
                    }
                    // lineIndex != 0 stops a file with one line and no trailing newline from
                    // returning that header line.
                    if (lineText.Length != 0 && reader.Peek() == -1 && lineIndex != 0)
                    {
                        lines.Add(lineText.ToString());
                        lineText.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuf(), new object[] { Messages.ceu(), ex.Message });
            }
            finally
            {
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                }
            }
            return lines;
        }

        /// <summary>
        /// Reads all lines of the file.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <returns>The lines.</returns>
        public IEnumerable<string> ReadFileLineList(string path)
        {
            // Returns every line in order, header included. A trailing newline adds no empty last
            // line, but a blank line in the middle comes back as an empty string, or as a lone CR
            // under CR LF, as explained in GetFileLineByIndex.
            int newLineLength = 0;
            string newLine = string.Empty;
            FileStream stream = null;
            List<string> lines = null;
            try
            {
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                lines = new List<string>();
                stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader reader = new StreamReader(stream))
                {
                    StringBuilder lineText = new StringBuilder();
                    StringBuilder tail = new StringBuilder();
                    while (reader.Peek() >= 0)
                    {
                        char ch = (char)reader.Read();
                        tail.Append(ch);
                        if (tail.ToString() == newLine || ch.ToString() == newLine)
                        {
                            lines.Add(lineText.ToString());
                            lineText.Clear();
                        }
                        else
                        {
                            lineText.Append(ch);
                        }
                        if (tail.Length == newLineLength)
                        {
                            tail = tail.Remove(0, newLineLength - 1);
                        }
                    }
                    if (lineText.Length != 0 && reader.Peek() == -1)
                    {
                        lines.Add(lineText.ToString());
                        lineText.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cuf(), new object[] { Messages.ceu(), ex.Message });
            }
            finally
            {
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                }
            }
            return lines;
        }

        /// <summary>
        /// Gets the total number of rows present in the file, the header excluded.
        /// </summary>
        /// <param name="path">The file path.</param>
        /// <returns>The number of rows.</returns>
        public int GetFileLinesCount(string path)
        {
            // Counts completed lines plus a final unterminated one, then subtracts one for the
            // header. h, r1, r2 separated by CR LF gives 3 - 1 = 2, the same text with a trailing
            // CR LF after r2 still gives 2, and an empty file gives -1.
            int lineCount = 0;
            int newLineLength = 0;
            string newLine = string.Empty;
            FileStream stream = null;
            try
            {
                newLine = Environment.NewLine;
                newLineLength = newLine.Length;
                stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                using (StreamReader reader = new StreamReader(stream))
                {
                    StringBuilder lineText = new StringBuilder();
                    StringBuilder tail = new StringBuilder();
                    while (reader.Peek() >= 0)
                    {
                        char ch = (char)reader.Read();
                        tail.Append(ch);
                        if (tail.ToString() == newLine || ch.ToString() == newLine)
                        {
                            lineCount++;
                            lineText.Clear();
                        }
                        else
                        {
                            lineText.Append(ch);
                        }
                        if (tail.Length == newLineLength)
                        {
                            tail = tail.Remove(0, newLineLength - 1);
                        }
                    }
                    if (lineText.Length != 0 && reader.Peek() == -1)
                    {
                        lineCount++;
                        lineText.Clear();
                    }
                }
                // Skipped when opening or reading fails, so a failed read returns 0 rather than
                // -1.
                lineCount--;
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cud(), new object[] { Messages.cue(), ex.Message });
            }
            finally
            {
                if (stream != null)
                {
                    stream.Close();
                    stream.Dispose();
                    stream = null;
                }
            }
            return lineCount;
        }

        /// <summary>
        /// Reads the rows of the task file into the row cache.
        /// </summary>
        /// <returns>The number of rows read.</returns>
        public long LoadRowCacheFromFile()
        {
            // Parses each data line of the task CSV, header skipped by ReadAllLinesFromFile. For
            // the bke and bkf task types it caches values 0, 9, 10 and 11 under the integer in
            // value 1; a line whose value 1 is 17 stores rowCache[17] = {v0, v9, v10, v11}. The
            // return value counts every line handled without error, whether cached or not.
            long rowCount = 0L;
            IEnumerable<string> lines = null;
            try
            {
                lines = ReadAllLinesFromFile(base.GetTaskSettingsCSVFile());
                string[] values, cacheValues;
                foreach (string line in lines)
                {
                    try
                    {
                        values = GetEntityValues(line);
                        // && binds tighter than ||, so the null test guards only the bke
                        // comparison; for bkf a null values array throws inside the try and that
                        // line is logged and not counted.
                        if ((values != null && base.GetTaskType() == Messages.bke()) || base.GetTaskType() == Messages.bkf())
                        {
                            cacheValues = new string[4];
                            cacheValues[0] = values[0];
                            cacheValues[1] = values[9];
                            cacheValues[2] = values[10];
                            cacheValues[3] = values[11];
                            // A line with fewer than twelve values, a non-numeric value 1 or a key
                            // already in rowCache throws here, and the catch logs it without
                            // counting it. Keys from an earlier call stay in rowCache, so
                            // repeating the load on the same file makes Add throw for each line it
                            // caches.
                            rowCache.Add(Convert.ToInt32(values[1]), cacheValues);
                        }
                        rowCount++;
                    }
                    catch
                    {
                        ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cua(), new object[] { Messages.ceo(), line });
                    }
                }
            }
            catch (Exception ex)
            {
                ActiveErrorLogWriter.WriteToLog(Messages.cub(), Messages.cuc(), ex.Message);
            }
            return rowCount;
        }

        #endregion //Public Methods

        #region Private Methods

        /// <summary>
        /// Creates the export writer and takes the field separator from it.
        /// </summary>
        private void InitializeSeparators()
        {
            // Runs in both constructors before any parsing. The delimiter comes from the export
            // writer's GetListDelimiter, with Messages.bfy() as the fallback when that is null or
            // empty; separators[1] stays null because GetEntityValues reads only element 0.
            exportWriter = new ExportContracts.ExportWriter();
            Pelvera.Windows.Application.Usage.ProductStatisticsManager.CreateInstance();
            separators = new string[2];
            separators[0] = exportWriter.GetListDelimiter();
            if (string.IsNullOrEmpty(separators[0]))
            {
                separators[0] = Messages.bfy();
            }
        }

        #endregion //Private Methods
    }
}
