/*
 * Loads and checks a spreadsheet of import metadata through OLE DB, and holds the project's
 * DataSet tables for file share, library and restructure imports. The constructors read an
 * existing project file when a path is set. CountRows and LoadColumns fill the shared
 * previewTable, check it for the Path and destination path columns each project type needs, post
 * the results through ReportFieldValidation, and throw one combined message if any check failed.
 * GenerateStructure builds the tables and nested relations. Save marks the DataSet dirty and, for
 * file share projects, also saves the lazily created MetadataWriter.
 */
namespace Export.Data {
    
    
    public partial class MetadataDataSet : Contracts.DataProjectBase {
        
        public SiteConnectionSettings SourceFiles {
            get {
                return sourceFiles;
            }
        }
        
        public FlagTable Folders {
            get {
                return folders;
            }
        }
        
        public BufferingSettings Fields {
            get {
                return fields;
            }
        }
        
        public DocumentMetadataRow Imports {
            get {
                return imports;
            }
        }

        /// <summary>
        /// Creates the writer on first access through InitializeWriter. InitializeWriter is public
        /// and replaces writer on every call, so calling it directly discards the instance handed
        /// out earlier.
        /// </summary>
        public MetadataWriter Writer {
            get {
                if (writer == null)
                    InitializeWriter();
                
                return writer;
            }
        }

        /// <summary>
        /// Save ORs this flag with ForceSave to decide whether the DataSet is marked dirty before
        /// the base save.
        /// </summary>
        public bool HasChanges {
            get {
                return hasChanges;
            }
            set {
                hasChanges = value;
            }
        }

        public bool ForceSave {
            get {
                return forceSave;
            }
            set {
                forceSave = value;
            }
        }

        public FileEntryTable Validator {
            get {
                if (validator == null)
                    InitValidator();
                
                return validator;
            }
        }

        public ActivityReporter Reporter {
            get {
                if (reporter == null)
                    InitReporter();
                
                return reporter;
            }
        }
        
        public CustomPropertySource Pages {
            get {
                return pages;
            }
        }
        
        public AttributeFlagsRow Logs {
            get {
                return logs;
            }
        }
        
        public MoveRuleTable Tasks {
            get {
                return tasks;
            }
        }
        
        public TextValueTable Settings {
            get {
                return settings;
            }
        }
        
        /// <summary>
        /// Reads the project file named by the base path when that path is not empty. For library
        /// and online library projects, it then copies the imported element's name and title into
        /// the settings text when no primary text is stored yet.
        /// </summary>
        public MetadataDataSet(string filePath, string projectType) : 
                base(filePath, projectType) {
            writer = null;
            validator = null;
            reporter = null;

            if (GetFilePath() != "") {
                Read();
                // Accepting changes right after Read means rows just loaded from disk do not count
                // as pending edits.
                GetDataSet().AcceptChanges();
                RefreshState();
            }
            if (!Imports.IsMetadataHidden)
                Imports.IsMetadataHidden = false;
            if (Fields.Revision == 1)
                Fields.Revision = 1;
            // Example: a library project whose settings PrimaryText is empty and whose
            // Imports.ElementName is set gets ElementName as PrimaryText and ElementTitle as
            // SecondaryText. A stored PrimaryText is never overwritten.
            if (projectType == ImportMessages.LibraryProjectType() || projectType == ImportMessages.OnlineLibraryProjectType()) {
                if (string.IsNullOrEmpty(settings.PrimaryText) && !string.IsNullOrEmpty(Imports.ElementName)) {
                    settings.PrimaryText = Imports.ElementName;
                    settings.SecondaryText = Imports.ElementTitle;
                }
            }
        }

        /// <summary>
        /// Same steps as the two-argument constructor, except that projectFilePath replaces the
        /// path given to the base before the read check, so the project is loaded from
        /// projectFilePath.
        /// </summary>
        public MetadataDataSet(string filePath, string projectType , string projectFilePath) : 
                base(filePath, projectType) {
            writer = null;
            validator = null;
            reporter = null;
            // This has to come before GetFilePath is tested; otherwise the read would use the path
            // passed to the base.
            SetFilePath(projectFilePath);

            if (GetFilePath() != "") {
                Read();
                GetDataSet().AcceptChanges();
                RefreshState();
            }
            if (!Imports.IsMetadataHidden)
                Imports.IsMetadataHidden = false;
            if (Fields.Revision == 1)
                Fields.Revision = 1;
            if (projectType == ImportMessages.LibraryProjectType() || projectType == ImportMessages.OnlineLibraryProjectType()) {
                if (string.IsNullOrEmpty(settings.PrimaryText) && !string.IsNullOrEmpty(Imports.ElementName)) {
                    settings.PrimaryText = Imports.ElementName;
                    settings.SecondaryText = Imports.ElementTitle;
                }
            }
        }

        /// <summary>
        /// Opens the metadata sheet, loads its columns and at most one row into previewTable, runs
        /// the same column checks as LoadColumns, then counts rows with a scalar query. It returns
        /// true on success and throws on every failure; any error message gathered from the checks
        /// is joined with the message of any exception.
        /// </summary>
        public bool CountRows(string metadataFile, string sheetName , out long rowCount) {
            System.Data.OleDb.OleDbConnection connection = null;
            System.Data.OleDb.OleDbDataAdapter adapter = null;
            System.Data.OleDb.OleDbCommand command = null;
            bool hasError = false;
            string errorMessage = "";
            // rowCount is zeroed first so it holds 0 whenever the method throws.
            rowCount = 0;

            //check whether the file exist or not
            if (!System.IO.File.Exists(metadataFile)) {
                errorMessage = ImportMessages.MetadataFileMissing();
                hasError = true;
                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DoesMetadataFileExist, ImportMessages.MetadataFileNotFoundActivity());
            } else {
                // sheetName is passed by ref, so both queries below use the value the helper
                // leaves in it.
                System.Text.StringBuilder connectionString = new System.Text.StringBuilder(Contracts.ConnectionStringHelper.BuildConnectionString(metadataFile, ref sheetName));
                try {
                    connection = new System.Data.OleDb.OleDbConnection(connectionString.ToString());
                    connection.Open();
                    adapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(ImportMessages.SelectAllQuery(), sheetName), connection);
                    // The previous preview table is disposed before a new one is filled, because
                    // every call replaces the shared previewTable.
                    if ((previewTable) != null) {
                        previewTable.Dispose();
                        previewTable = null;
                    }
                    previewTable = new System.Data.DataTable();
                    // Fill with startRecord 1 and maxRecords 1 skips the first record (startRecord
                    // is zero-based) and keeps at most one. That is enough to get the column
                    // schema without reading the whole sheet.
                    adapter.Fill(1, 1, new System.Data.DataTable[] {
                                previewTable});
                    // Restructure projects do not need a Path column. Every other project type
                    // fails here when it is missing, with a different message for library projects
                    // that check the destination path.
                    if (((base.GetProjectType() != ImportMessages.RestructureProjectType()) 
                                && (previewTable.Columns.IndexOf(ImportMessages.PathColumn()) == -1))) {
                        if ((base.GetProjectType() == ImportMessages.LibraryProjectType())) {
                            // This branch reads checkDestinationPath, but the library destination
                            // check further down uses importMode. LoadColumns uses
                            // checkDestinationPath for both.
                            if (checkDestinationPath) {
                                errorMessage = ImportMessages.PathColumnMissingWithDestination();
                                hasError = true;
                            }
                            else {
                                errorMessage = ImportMessages.PathColumnMissing();
                                hasError = true;
                            }
                        }
                        else {
                            errorMessage = ImportMessages.PathColumnMissing();
                            hasError = true;
                        }
                        // Reports column status even on failure, so the process manager shows
                        // which checks failed before the exception is thrown.
                        ReportFieldValidation();
                    }
                    else {
                        App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldCheck, ImportMessages.PathColumnFound());
                        string projectType = base.GetProjectType();
                        if (projectType == ImportMessages.FileShareProjectType()) {
                            // A single column means the sheet holds only Path, with no metadata
                            // fields to import.
                            if (previewTable.Columns.Count == 1) {
                                errorMessage = ImportMessages.NoMetadataColumns();
                                hasError = true;
                            }
                        }
                        else if (projectType == ImportMessages.LibraryProjectType()) {
                            if (previewTable.Columns.Count == 1) {
                                errorMessage = ImportMessages.NoMetadataColumns();
                                hasError = true;
                            }
                            // Library projects need a destination path column only in the
                            // destination import mode.
                            if ((importMode == ImportMessages.DestinationImportMode())) {
                                if ((previewTable.Columns.IndexOf(ImportMessages.DestinationPathColumn()) == -1)) {
                                    errorMessage = ImportMessages.DestinationPathColumnMissing();
                                    hasError = true;
                                    App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnNotFound());
                                }
                                else {
                                    App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnFound());
                                }
                            }
                        }
                        else if (projectType == ImportMessages.RestructureProjectType()) {
                            // Restructure projects always need a destination path column, since
                            // they do not use Path.
                            if ((previewTable.Columns.IndexOf(ImportMessages.DestinationPathColumn()) == -1)) {
                                errorMessage = ImportMessages.DestinationColumnRequired();
                                hasError = true;
                                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnAbsent());
                            }
                            else {
                                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnFound());
                            }
                        }
                        ReportFieldValidation();
                    }
                    // Column names are HTML-decoded only when every check passed. For example, a
                    // header read as "Doc&amp;Type" becomes "Doc&Type".
                    if (!hasError) {
                        for (int index = 0; index < previewTable.Columns.Count; index++) {
                            previewTable.Columns[index].ColumnName = System.Web.HttpUtility.HtmlDecode(previewTable.Columns[index].ColumnName);
                        }
                    }
                    // The count still runs after a failed check. It uses the first column's name
                    // together with the sheet name, so any exception it raises is added to the
                    // final message.
                    rowCount = 0;
                    command = new System.Data.OleDb.OleDbCommand();
                    command.Connection = connection;
                    command.CommandText = string.Format(ImportMessages.CountRowsQuery(), previewTable.Columns[0].ColumnName, sheetName);
                    rowCount = System.Convert.ToInt64(command.ExecuteScalar());
                    command.Dispose();
                    command = null;
                }
                catch (System.Exception ex) {
                    hasError = true;
                    errorMessage = errorMessage + ImportMessages.MessageSeparator() + ex.Message;
                }
                finally {
                    if ((connection != null)) {
                        connection.Close();
                        connection.Dispose();
                        connection = null;
                    }
                    if ((adapter != null)) {
                        adapter.Dispose();
                        adapter = null;
                    }
                }
            }
            // Clearing previewTable on failure means GetPreviewTable returns null after any failed
            // load.
            if (hasError) {
                previewTable = null;
                throw new System.Exception(errorMessage);
            }
            return true;
        }

        /// <summary>
        /// Fills previewTable with the whole sheet, not just one row, and applies the same Path,
        /// metadata-column and destination checks as CountRows. It throws with the combined message
        /// on failure, so a return value is only ever true.
        /// </summary>
        public bool LoadColumns(string metadataFile, string sheetName) {
            System.Data.OleDb.OleDbDataAdapter adapter = null;
            bool hasError = false;
            string errorMessage = "";
            //check whether the file exist or not
            if (!System.IO.File.Exists(metadataFile)) {
                errorMessage = ImportMessages.MetadataFileMissing();
                hasError = true;
                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DoesMetadataFileExist, ImportMessages.MetadataFileNotFoundActivity());
            } else {
                System.Text.StringBuilder connectionString = new System.Text.StringBuilder(Contracts.ConnectionStringHelper.BuildConnectionString(metadataFile, ref sheetName));
                try {
                    // The adapter is built from a connection string, so it opens and closes its
                    // own connection during Fill.
                    adapter = new System.Data.OleDb.OleDbDataAdapter(string.Format(ImportMessages.SelectAllQuery(), sheetName), connectionString.ToString());
                    previewTable = new System.Data.DataTable();
                    adapter.Fill(previewTable);
                    if (((base.GetProjectType() != ImportMessages.RestructureProjectType()) 
                                && (previewTable.Columns.IndexOf(ImportMessages.PathColumn()) == -1))) {
                        if ((base.GetProjectType() == ImportMessages.LibraryProjectType())) {
                            if (checkDestinationPath) {
                                errorMessage = ImportMessages.PathColumnMissingWithDestination();
                                hasError = true;
                            }
                            else {
                                errorMessage = ImportMessages.PathColumnMissing();
                                hasError = true;
                            }
                        }
                        else {
                            errorMessage = ImportMessages.PathColumnMissing();
                            hasError = true;
                        }
                        ReportFieldValidation();
                    }
                    else {
                        string projectType = base.GetProjectType();
                        if (projectType == ImportMessages.FileShareProjectType()) {
                            if (previewTable.Columns.Count == 1) {
                                errorMessage = ImportMessages.NoMetadataColumns();
                                hasError = true;
                            }
                        }
                        else if (projectType == ImportMessages.LibraryProjectType()) {
                            // Same single-column rule as for file shares, but with the
                            // library-specific message.
                            if (previewTable.Columns.Count == 1) {
                                errorMessage = ImportMessages.NoMetadataColumnsForLibrary();
                                hasError = true;
                            }
                            // Here the library destination check follows checkDestinationPath. A
                            // successful check posts the found status; restructure projects below
                            // post only the absent status.
                            if (checkDestinationPath) {
                                if ((previewTable.Columns.IndexOf(ImportMessages.DestinationPathColumn()) == -1)) {
                                    errorMessage = ImportMessages.DestinationPathColumnMissing();
                                    hasError = true;
                                    App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnNotFound());
                                }
                                else {
                                    App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnFound());
                                }
                            }
                        }
                        else if (projectType == ImportMessages.RestructureProjectType()) {
                            if ((previewTable.Columns.IndexOf(ImportMessages.DestinationPathColumn()) == -1)) {
                                errorMessage = ImportMessages.DestinationColumnRequiredForRestructure();
                                hasError = true;
                                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, ImportMessages.DestinationPathColumnAbsent());
                            }
                        }
                        ReportFieldValidation();
                    }
                    if (!hasError) {
                        for (int index = 0; index < previewTable.Columns.Count; index++) {
                            previewTable.Columns[index].ColumnName = System.Web.HttpUtility.HtmlDecode(previewTable.Columns[index].ColumnName);
                        }
                    }
                }
                catch (System.Exception ex) {
                    hasError = true;
                    errorMessage = errorMessage + ImportMessages.MessageSeparator() + ex.Message;
                }
                finally {
                    if ((adapter != null)) {
                        adapter.Dispose();
                        adapter = null;
                    }
                }
            }
            // As in CountRows, a failure leaves previewTable null before the exception is raised.
            if (hasError) {
                previewTable = null;
                throw new System.Exception(errorMessage);
            }
            return !hasError;
        }

        /// <summary>
        /// Returns the table from the last successful CountRows or LoadColumns call, or null after
        /// a failure or before any load.
        /// </summary>
        public System.Data.DataTable GetPreviewTable() {
            return previewTable;
        }

        /// <summary>
        /// Creates a fresh wrapper for every table and adds their tables to the DataSet. It then
        /// links the imports table to its value-source and default-source child tables on the
        /// element key column.
        /// </summary>
        public override void GenerateStructure() {
            string keyColumn = ImportMessages.ElementKeyColumn();
            sourceFiles = new SiteConnectionSettings();
            folders = new FlagTable();
            fields = new BufferingSettings();
            imports = new DocumentMetadataRow();
            settings = new TextValueTable();
            pages = new CustomPropertySource();
            logs = new AttributeFlagsRow();
            tasks = new MoveRuleTable();
            // The tables must already be in the DataSet before Relations.Add, because a relation
            // can only join tables of the same DataSet.
            base.GetDataSet().Tables.Add(sourceFiles.SchemaTable);
            base.GetDataSet().Tables.Add(folders.SchemaTable);
            base.GetDataSet().Tables.Add(fields.Table);
            base.GetDataSet().Tables.Add(imports.SchemaTable);
            base.GetDataSet().Tables.Add(settings.SchemaTable);
            base.GetDataSet().Tables.Add(imports.ValueSource.SchemaTable);
            base.GetDataSet().Tables.Add(imports.DefaultSource.SchemaTable);
            base.GetDataSet().Tables.Add(pages.SchemaTable);
            base.GetDataSet().Tables.Add(pages.Details.SchemaTable);
            base.GetDataSet().Tables.Add(logs.Table);
            base.GetDataSet().Tables.Add(tasks.SchemaTable);
            // Passing true for createConstraints adds a unique constraint on the parent key and a
            // foreign key constraint on the child key. A child row whose key has no matching
            // imports row is then rejected.
            System.Data.DataRelation valueRelation = new System.Data.DataRelation(ImportMessages.ValueSourceRelation(), imports.SchemaTable.Columns[keyColumn], imports.ValueSource.SchemaTable.Columns[keyColumn], true);
            System.Data.DataRelation defaultRelation = new System.Data.DataRelation(ImportMessages.DefaultSourceRelation(), imports.SchemaTable.Columns[keyColumn], imports.DefaultSource.SchemaTable.Columns[keyColumn], true);
            base.GetDataSet().Relations.Add(valueRelation);
            // Nested relations make the child rows serialize inside their parent imports element
            // in the DataSet's XML.
            valueRelation.Nested = true;
            base.GetDataSet().Relations.Add(defaultRelation);
            defaultRelation.Nested = true;
        }

        /// <summary>
        /// Returns false without touching the writer when the base save fails. For file share
        /// projects, the writer is saved after the project, pointed at the current metadata file
        /// path.
        /// </summary>
        public override bool Save() {
            // The non-short-circuit | evaluates both flags; the DataSet is marked dirty when
            // either one is true.
            SetDirty(ForceSave | HasChanges);
            if (!base.Save())
                return false;
            if (GetProjectType() == ImportMessages.FileShareProjectType()) {
                // The Writer getter builds the writer on first use, then its source path is reset
                // so it always follows the current metadata file.
                Writer.SourcePath = GetMetadataFilePath();
                Writer.Save();
            }
            return true;
        }

        /// <summary>
        /// Builds four status strings from the columns in previewTable and posts them, together
        /// with a metadata field count status, to the process manager. An empty validation string
        /// is posted as the passed message. Example: a file share sheet with a text Path column and
        /// no destination column posts Path found, passed, an empty destination status, and passed.
        /// </summary>
        private void ReportFieldValidation() {
            string pathCheck = "";
            string pathValidation = "";
            string destinationCheck = "";
            string destinationValidation = "";
            // Path status is reported only for file share and library projects; restructure
            // projects leave both path strings empty.
            if ((previewTable.Columns.IndexOf(ImportMessages.PathColumn()) != -1)) {
                if (((base.GetProjectType() == ImportMessages.FileShareProjectType()) 
                            || (base.GetProjectType() == ImportMessages.LibraryProjectType()))) {
                    pathCheck = ImportMessages.PathColumnFound();
                    // The type check uses the DataType that the adapter's Fill gave the column, so
                    // a Path column filled as a non-string type is reported as not text.
                    if ((previewTable.Columns[ImportMessages.PathColumn()].DataType != typeof(string))) {
                        pathValidation = pathValidation + ImportMessages.PathColumnNotText();
                    }
                }
            }
            else {
                if (((base.GetProjectType() == ImportMessages.FileShareProjectType()) 
                            || (base.GetProjectType() == ImportMessages.LibraryProjectType()))) {
                    pathCheck = ImportMessages.PathColumnNotFound();
                    pathValidation = pathValidation + ImportMessages.ColumnMissingDetail();
                }
            }
            // A destination column is reported for library and restructure projects when present.
            // Its absence is reported only for restructure projects, which require it.
            if ((previewTable.Columns.IndexOf(ImportMessages.DestinationPathColumn()) != -1)) {
                if (((base.GetProjectType() == ImportMessages.LibraryProjectType()) 
                            || (base.GetProjectType() == ImportMessages.RestructureProjectType()))) {
                    destinationCheck = destinationCheck + ((destinationCheck.Trim() == "") ? "" : ImportMessages.MessageSeparator());
                    destinationCheck = destinationCheck + ImportMessages.DestinationPathColumnFound();
                    if ((previewTable.Columns[ImportMessages.DestinationPathColumn()].DataType != typeof(string))) {
                        destinationValidation = destinationValidation + ((destinationValidation.Trim() == "") ? "" : ImportMessages.MessageSeparator());
                        destinationValidation = destinationValidation + ImportMessages.DestinationPathColumnNotText();
                    }
                }
            }
            else {
                if ((base.GetProjectType() == ImportMessages.RestructureProjectType())) {
                    destinationCheck = destinationCheck + ((destinationCheck.Trim() == "") ? "" : ImportMessages.MessageSeparator());
                    destinationCheck = destinationCheck + ImportMessages.DestinationPathColumnNotFoundDetail();
                    destinationValidation = destinationValidation + ImportMessages.ColumnMissingDetail();
                }
            }
            App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldCheck, pathCheck);
            App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldValidate, ((pathValidation == "") 
                            ? ImportMessages.ValidationPassed() : pathValidation));
            App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck, destinationCheck);
            App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldValidate, ((destinationValidation == "") 
                            ? ImportMessages.ValidationPassed() : destinationValidation));
            // One column means no metadata fields beyond the single path column.
            if ((previewTable.Columns.Count == 1)) {
                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.ReadMetadataFields, ImportMessages.NoMetadataFieldsFound());
            }
            else {
                App.Importing.ProcessManager.Instance.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.ReadMetadataFields, ImportMessages.ValidationPassed());
            }
        }
        
        /// <summary>
        /// Creates a new writer for the project type, then sets its source from the project: the
        /// metadata file for file shares, the settings text for libraries, the imported element for
        /// restructure. It returns early with an unset source when that value is empty. Otherwise
        /// it loads the writer's XML unless SkipWriterFlush is true.
        /// </summary>
        public void InitializeWriter() {
            writer = new MetadataWriter(this.GetProjectType());
            string projectType = this.GetProjectType();
            if (projectType == ImportMessages.FileShareProjectType()) {
                // Every early return leaves writer created, so the Writer getter does not retry,
                // but without a source and without LoadFromXml.
                if ((this.GetFilePath() == "")) {
                    return;
                }
                this.writer.SourcePath = this.GetMetadataFilePath();
            }
            else if (projectType == ImportMessages.LibraryProjectType()) {
                if ((this.settings.PrimaryText == "")) {
                    return;
                }
                this.writer.SourcePath = this.settings.PrimaryText;
                this.writer.SourceTitle = this.settings.SecondaryText;
                // Library projects always clear the skip flag, so the XML load below runs for
                // them. The other types keep whatever value the flag already has.
                this.SkipWriterFlush = false;
            }
            else if (projectType == ImportMessages.RestructureProjectType()) {
                // The element name is logged before the empty check, so the log records the value
                // even when the method returns early.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.WriterSourceLogMessage(), Imports.ElementName);
                if ((Imports.ElementName == "")) {
                    return;
                }
                this.writer.SourcePath = this.Imports.ElementName;
                this.writer.SourceTitle = this.Imports.ElementTitle;
            }
            // Reached only when a source was set for file share, library or restructure; other
            // project types get here with no source set.
            if ((this.SkipWriterFlush == false)) {
                writer.LoadFromXml();
            }
        }
        
        public void InitValidator() {
        }
        
        public void InitReporter() {
        }

        /// <summary>
        /// Read by InitializeWriter. When true, the writer's XML is not loaded, except for library
        /// projects, which reset the flag first.
        /// </summary>
        public bool SkipWriterFlush {
            get {
                return skipWriterFlush;
            }
            set {
                skipWriterFlush = value;
            }
        }
    }
    
    public partial class SummaryPropertySource : Contracts.EditableRowBase {
        
        /// <summary>
        /// Builds an in-memory table of two boolean columns and creates the child accessor. The
        /// flags are then read and written through the current row managed by the base class.
        /// </summary>
        internal SummaryPropertySource() {
            dataTable = new System.Data.DataTable(ImportMessages.SummaryPropertyTableName());
            // MappingType.Attribute writes both flags as XML attributes of the row element instead
            // of as child elements.
            dataTable.Columns.Add(new System.Data.DataColumn(ImportMessages.ReadOnlyColumn(), typeof(bool), "", System.Data.MappingType.Attribute));
            dataTable.Columns.Add(new System.Data.DataColumn(ImportMessages.HiddenColumn(), typeof(bool), "", System.Data.MappingType.Attribute));
            childTable = new SummaryPropertyAccessor();
        }

        internal System.Data.DataTable OptionsTable {
            get {
                return dataTable;
            }
        }

        public SummaryPropertyAccessor ChildTable {
            get {
                return childTable;
            }
        }

        /// <summary>
        /// Returns false both when there is no row and when the column holds DBNull, so an unset
        /// flag reads as not read-only.
        /// </summary>
        public bool IsReadOnly {
            get {
                if (!HasRow()) {
                    return false;
                }
                currentColumn = ImportMessages.ReadOnlyColumn();
                if (((currentRow[currentColumn]) == (System.DBNull.Value))) {
                    return false;
                }
                return (bool)(currentRow[currentColumn]);
            }
            // Calls EnsureRow before writing, then stores the value in the read-only column of
            // currentRow. Both branches store the same value.
            set {
                EnsureRow();
                currentColumn = ImportMessages.ReadOnlyColumn();
                if ((value == false)) {
                    currentRow[currentColumn] = value;
                }
                else {
                    currentRow[currentColumn] = value;
                }
            }
        }

        /// <summary>
        /// The default is the opposite of IsReadOnly: with no row, or a DBNull value, the property
        /// reports hidden (true).
        /// </summary>
        public bool IsHidden {
            get {
                if (!HasRow()) {
                    return true;
                }
                currentColumn = ImportMessages.HiddenColumn();
                if (((currentRow[currentColumn]) == (System.DBNull.Value))) {
                    return true;
                }
                return (bool)(currentRow[currentColumn]);
            }
            // Calls EnsureRow before writing, then stores the value in the hidden column of
            // currentRow; an explicit false overrides the hidden default.
            set {
                EnsureRow();
                currentColumn = ImportMessages.HiddenColumn();
                if ((value == false)) {
                    currentRow[currentColumn] = value;
                }
                else {
                    currentRow[currentColumn] = value;
                }
            }
        }
    }
}
