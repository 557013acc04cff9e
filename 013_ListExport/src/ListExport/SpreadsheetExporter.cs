/*
 * Writes exported list rows into a spreadsheet workbook through OleDb, one worksheet table at a
 * time. Open builds the output path and opens the connection; in CreateNew mode it first decides
 * from wf and the overwrite flag whether to pass the existing path to JDuol or refuse. WriteRows
 * then picks a table name, assembles the table's command and the insert text from the columns,
 * runs the first, and calls PrepareAdapter, which loads the table into a DataSet and attaches a
 * parameterised insert command. For each record WriteFooter fills a new DataRow through WriteText
 * and Flush adds it, pushing to the file every 1000 rows and moving to a new numbered table when
 * one is full. The code needs Open, then WriteRows, then WriteFooter and Flush per row, then
 * Close, which pushes what remains and releases the connection, set and adapter.
 */
namespace ListExport
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.Collections;
    using System.Collections.Generic;
    using System.Text;
    using System.Resources;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.SPListX.Exporting;
    using System.IO;

    internal class SpreadsheetExporter : ExportWriterBase
    {
        /// <summary>
        /// Set by Open; FileName returns it, and OpenConnection and ColumnsMatch read it, so Open
        /// must run before either.
        /// </summary>
        private string outputFilePath;
        public System.Data.OleDb.OleDbConnection connection;
        public System.Data.OleDb.OleDbDataAdapter dataAdapter;
        /// <summary>
        /// Replaced by PrepareAdapter with the set it fills, and set to null by Close and by Flush
        /// when a table is full.
        /// </summary>
        protected DataSet dataSet = new DataSet();
        protected DataTable dataTable;
        /// <summary>
        /// Row being built: WriteFooter creates it, WriteText fills it cell by cell, Flush adds it
        /// to dataTable.
        /// </summary>
        protected DataRow currentRow;
        protected List<string> existingColumns;
        /// <summary>
        /// Text of the adapter's insert command; inside WriteRows it briefly holds only the
        /// per-column part before the full text is assembled.
        /// </summary>
        protected string insertQuery;
        /// <summary>
        /// Passed to Open and compared, ignoring case, with the column list ColumnsMatch builds
        /// from an existing table.
        /// </summary>
        protected string existingQuery;
        /// <summary>
        /// Cursor into currentRow for WriteText; WriteFooter resets it to 0 before each row.
        /// </summary>
        protected int columnIndex;
        /// <summary>
        /// Name of the table being written; WriteRows and Flush replace it with
        /// StringTable.ReadStringAt8742Len10() followed by a number from tableNameIndex.
        /// </summary>
        public string tableName = StringTable.ReadStringAt13582Len12();
        /// <summary>
        /// Next number to try when a numbered name is needed; it starts at 2 and only grows.
        /// </summary>
        public int tableNameIndex = 2;
        /// <summary>
        /// Stored by Open; WriteRows uses it to choose between reusing an existing table and moving
        /// to a free name.
        /// </summary>
        public FileMode openMode;
        /// <summary>
        /// Column enumerator from the first WriteRows call, kept so Flush can rebuild the same
        /// columns for a new table.
        /// </summary>
        private IEnumerator recordEnumerator;
        /// <summary>
        /// Rows added to the current table, including those already present when ColumnsMatch
        /// accepted it; drives the periodic and full-table flushes in Flush.
        /// </summary>
        private int rowCount;
        #region Constructor
        /// <summary>
        /// Both constructors leave the path, connection and adapter empty, so Open must run before
        /// anything that writes.
        /// </summary>
        internal SpreadsheetExporter()
        {
            this.outputFilePath = null;
            this.connection = null;
            this.dataAdapter = null;
        }

        /// <summary>
        /// Same as the parameterless constructor, but hands tracker to the base class.
        /// </summary>
        internal SpreadsheetExporter(IMetadataTracker tracker)
            : base(tracker)
        {
            this.outputFilePath = null;
            this.connection = null;
            this.dataAdapter = null;
        }

        ~SpreadsheetExporter()
        {
            this.outputFilePath = null;
            this.connection = null;
            this.dataAdapter = null;
        }
        #endregion
        #region Method Overrides
        public override MetadataOptions.MetadataFileType FileType
        {
            get { return MetadataOptions.MetadataFileType.XLSX; }
        }

        public override string FileName
        {
            get { return this.outputFilePath; }
        }

        private List<AlternateHeader> alternateHeaders;
        /// <summary>
        /// Passed to GetAlternateColumnName in WriteRows to choose the header each column gets in
        /// the file.
        /// </summary>
        public override List<AlternateHeader> AlternateHeaders
        {
            get
            {
                return this.alternateHeaders;
            }
            set
            {
                this.alternateHeaders = value;
            }
        }

        /// <summary>
        /// Builds the output path and opens the connection; failures inside the try are logged and
        /// reported through IsSuccessful and qi.MetadataRemarks rather than thrown.
        /// </summary>
        public override void Open(string filePath, string fileName, string listName, FileMode fileMode, bool overwriteExisting, string existingQuery)
        {
            this.existingQuery = existingQuery;
            bool flag = false;
            string str = string.Format(StringTable.ReadStringAt12996Len24(), filePath, ExportWriterBase.lpbwK(fileName));
            this.outputFilePath = str;
            this.openMode = fileMode;
            try
            {

                // Only CreateNew looks at what is already at the path; every other mode connects
                // straight away to whatever is there.
                if (fileMode == FileMode.CreateNew)
                {
                    // When wf returns false for the path, a connection is opened at once and, on
                    // success, the remark β is recorded.
                    if (!FileSystemHelpers.FileHelper.wf(this.outputFilePath))
                    {
                        flag = this.OpenConnection();
                        if (flag)
                        {
                            this.qi.MetadataRemarks = StringTable.β();
                        }
                    }
                    else
                    {
                        // With overwriteExisting the path is passed to JDuol; if that throws, the
                        // error is logged and the connection is still attempted.
                        if (overwriteExisting)
                        {
                            try
                            {
                                FileSystemHelpers.FileHelper.JDuol(this.outputFilePath);
                            }
                            catch (Exception ex)
                            {
                                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt11602Len36(), ex.Message);
                            }
                            flag = true;
                        }
                        else
                        {
                            // Without permission to overwrite, no connection is opened, so
                            // WriteRows later finds connection null and no table or adapter is
                            // made.
                            flag = false;
                            this.IsSuccessful = false;
                            this.qi.MetadataRemarks = StringTable.ε();
                        }

                        if (flag)
                        {
                            flag = this.OpenConnection();
                        }
                    }
                }
                else
                {
                    flag = this.OpenConnection();
                }

            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.γ(), ex.Message);
            }

        }

        /// <summary>
        /// Pushes rows still held in dataSet to the table, then closes and disposes; all of this
        /// happens only while the connection is open.
        /// </summary>
        public override void Close()
        {
            try
            {
                if (this.connection != null && this.connection.State == ConnectionState.Open)
                {
                    if (this.dataAdapter != null)
                    {
                        // Rows added since Flush's last Update reach the file only through this
                        // call.
                        this.dataAdapter.Update(this.dataSet, this.tableName);
                    }
                    this.connection.Close();
                    this.connection.Dispose();

                    if (this.dataSet != null)
                    {
                        this.dataSet.Dispose();
                    }
                    if (this.dataAdapter != null)
                    {
                        this.dataAdapter.Dispose();
                    }
                    this.connection = null;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ΰ(), ex.Message);
            }
            finally
            {
                // Runs even when the connection was never open, so the adapter and set are dropped
                // every time and a second Close does nothing.
                this.dataAdapter = null;
                this.dataSet = null;
            }
        }

        /// <summary>
        /// Chooses the table name, builds from the columns the command that makes the table and the
        /// insert text, runs the first unless an existing table is reused, and ends with
        /// PrepareAdapter. Flush calls it again with the saved enumerator when a table fills up.
        /// </summary>
        internal override void WriteRows(IEnumerator en)
        {
            FieldSpec fieldSpec = null;

            RemoteSiteModel.ColumnDefinition column = null;
            OleDbCommand dbCommand = null;
            string str = null;
            bool flag = false;
            StringBuilder builder = null;
            StringBuilder builder2 = null;
            StringBuilder builder3 = null;
            try
            {
                // Open mode, first call only: step back to the last numbered table found and reuse
                // it if its columns match. Example: if the starting name and prefix+2 exist but
                // prefix+3 does not, the loop leaves tableNameIndex at 4 and the name is set back
                // to prefix+2.
                if (this.openMode == FileMode.Open && this.recordEnumerator == null)
                {


                    while (this.TableExists())
                    {
                        this.tableName = StringTable.ReadStringAt8742Len10() + this.tableNameIndex;
                        this.tableNameIndex++;
                    }

                    this.tableName = StringTable.ReadStringAt8742Len10() + (this.tableNameIndex - 2);
                   

                    // If the columns differ from existingQuery, a name is built from the current
                    // index, which then advances; otherwise flag marks the table as reused, so the
                    // command in str is not run below.
                    if (!this.ColumnsMatch())
                    {
                        this.tableName = StringTable.ReadStringAt8742Len10() + this.tableNameIndex;
                        this.tableNameIndex++;
                    }
                    else
                    {
                        flag = true;
                    }
                }
                else if (this.openMode == FileMode.Append)
                {
                    while (this.TableExists())
                    {
                        this.tableName = StringTable.ReadStringAt8742Len10() + this.tableNameIndex;
                        this.tableNameIndex++;
                    }

                }

                builder2 = new StringBuilder();
                builder3 = new StringBuilder();
                builder = new StringBuilder();

                // The first call keeps en; later calls rewind the kept enumerator. When Flush
                // passes that same enumerator as en, the rewind lets the loop below walk all
                // columns again.
                if (this.recordEnumerator == null)
                {
                    this.recordEnumerator = en;
                }
                else
                {
                    this.recordEnumerator.Reset();
                }
                if (en != null)
                {
                    while (en.MoveNext())
                    {

                        // Each item must be a RemoteSiteModel.ColumnDefinition; any other type
                        // throws InvalidCastException, which the outer catch logs.
                        column = ((RemoteSiteModel.ColumnDefinition)en.Current);
                        string metadataColumnName2 = this.GetAlternateColumnName(this.alternateHeaders, column.BYp5WZ());
                                
                        // An empty or null header from GetAlternateColumnName falls back to
                        // StringTable.Ο().
                        if (string.IsNullOrEmpty(metadataColumnName2))
                        {
                             metadataColumnName2 = StringTable.Ο();
                        }

                        // The key and type come back from qw; builder gets an entry with
                        // GetColumnType's text, builder2 the key, builder3 one fixed fragment, so
                        // all three grow once per column.
                        fieldSpec = this.qw(new FieldSpec(metadataColumnName2, column.GetFieldTypeName()));
                        builder.AppendFormat(StringTable.Π(), fieldSpec.Key,  this.GetColumnType(fieldSpec.Value));
                        builder2.AppendFormat(StringTable.Ρ(), fieldSpec.Key);
                        builder3.AppendFormat(StringTable.Σ(), new object[0]);
                    }
                }

                // Statements are assembled only when qg has entries. The per-column text is saved,
                // the builders restart with tableName, qg's entries go first (the first with its
                // own format) and the saved column text follows. Example: with two qg entries and
                // three columns, builder2 lists five keys and builder3 holds three column
                // fragments, Ω() once and Ϋ() once.
                if (this.qg != null && this.qg.Count > 0)
                {
                    str = builder.ToString();
                    this.insertQuery = builder2.ToString();
                    builder.Remove(0, builder.Length);
                    builder2.Remove(0, builder2.Length);
                    builder.Append(StringTable.Τ() +  this.tableName + StringTable.Υ());
                    builder2.Append(StringTable.Φ() +  this.tableName + StringTable.Υ());

                    fieldSpec = this.qg[0];
                    builder.AppendFormat(StringTable.Χ(), fieldSpec.Key, this.GetColumnType(fieldSpec.Value));
                    builder2.AppendFormat(StringTable.Ψ(), fieldSpec.Key);

                    builder3.Append(StringTable.Ω());
                    for (int j = 1; j < this.qg.Count; j++)
                    {
                        fieldSpec = this.qg[j];
                        builder.AppendFormat(StringTable.Ϊ(), fieldSpec.Key, this.GetColumnType(fieldSpec.Value));
                        builder2.AppendFormat(StringTable.Ρ(), fieldSpec.Key);
                        builder3.Append(StringTable.Ϋ());
                    }

                    builder.Append(str);
                    builder2.Append(this.insertQuery);
                    builder.Append(StringTable.ά());
                    builder2.AppendFormat(StringTable.έ(), builder3.ToString());

                    str = builder.ToString();
                    this.insertQuery = builder2.ToString();
                    // The finished insert text is also stored on qi.InsertQuery; PrepareAdapter
                    // reads insertQuery for the adapter's insert command.
                    this.qi.InsertQuery = this.insertQuery;
                }
                // With no open connection nothing is run and no adapter is made, so WriteFooter
                // later finds no table to build a row for.
                if (this.connection != null && this.connection.State == ConnectionState.Open)
                {
                    try
                    {
                        if (!flag)
                        {

                            dbCommand = new OleDbCommand(str, this.connection);
                            dbCommand.ExecuteNonQuery();
                        }

                        this.PrepareAdapter();
                    }
                    catch (OleDbException ex)
                    {
                        this.IsSuccessful = false;
                        this.qi.MetadataRemarks = ex.Message;
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ή(), ex.Message);                      
                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ή(), str);

                    }

                }

            }
            catch (Exception ex)
            {
                this.IsSuccessful = false;
                this.qi.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ή(), ex.Message);
            }

        }

        /// <summary>
        /// Builds currentRow from CurrentRowValues but does not add it; Flush must follow to put
        /// the row into dataTable. When dataTable is null nothing happens.
        /// </summary>
        internal override void WriteFooter()
        {
            object obj2 = null;
            this.qi.MetadataRemarks = "";
           
            if (this.dataTable != null)
            {
                try
                {
                    // Reset so WriteText's first call for this row fills column 0.
                    this.columnIndex = 0;
                    this.currentRow = this.dataTable.NewRow();
                    // Cells are filled in field order; WriteText moves through the row by its
                    // own counter, so each value must be passed in the same order as the columns.
                    for (int i = 0; i < this.qg.Count; i++)
                    {
                        // A field with no value becomes an empty string, and WriteText leaves
                        // blank text unwritten, so that cell keeps its default.
                        obj2 = CurrentRowValues[qg[i].Key];
                        this.WriteText(((obj2 != null) ? obj2.ToString() : ""));
                    }
                }
                catch (OleDbException ex)
                {
                    // ActionResult -0x227 marks the failure; the partly filled currentRow is kept,
                    // and a following Flush still adds it.
                    this.qi.ActionResult = -0x227;
                    this.qi.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Μ(), ex.Message);
                }
                catch (Exception ex)
                {
                    this.qi.ActionResult = -0x227;
                    this.qi.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Μ(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Writes data into the next cell of currentRow. columnIndex is advanced before the write,
        /// so each call takes the next cell even when its value is skipped or the write fails.
        /// </summary>
        internal override void WriteText(string data)
        {
            bool flag = false;
            string expr = "";

            this.columnIndex++;
            int index = this.columnIndex - 1;
            try
            {
                this.qi.MetadataRemarks = "";

                if ((data != null) && (this.currentRow != null))
                {
                    expr = data.ToString();
                    // The trim is only a test; non-blank text is stored untrimmed.
                    if (expr.Trim().Length > 0)
                    {
                        this.currentRow[index] = data;
                    }
                }
                flag = true;
            }
            catch (OleDbException exception)
            {
                // The field named in the log is taken from qh at the cell's index, so qh has to
                // line up with the row's columns.
                string fieldName = this.qh[index].Key;
                this.qi.MetadataRemarks = exception.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Κ(), string.Format(StringTable.Λ(), fieldName, exception.Message));
            }
            catch (Exception exception2)
            {
                string str3 = this.qh[index].Key;
                this.qi.MetadataRemarks = exception2.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Κ(), string.Format(StringTable.Λ(), str3, exception2.Message));
            }
            finally
            {

                // flag stays false only when an exception was caught, so qi.TrackMetadata runs
                // just for failed cells.
                if (!flag)
                {
                    this.qi.TrackMetadata();
                }
            }
        }

        /// <summary>
        /// Adds currentRow to dataTable and counts it. Example: rows 1000, 2000 and so on each
        /// trigger an Update, so at most 999 rows wait in memory; if ColumnsMatch found 500 rows,
        /// the first Update comes after 500 new ones.
        /// </summary>
        internal override void Flush()
        {
            bool flag = false;
            try
            {
                this.rowCount++;
                // If no adapter was prepared, dataTable is null, so this throws and the catch sets
                // ActionResult to -0x227.
                this.dataTable.Rows.Add(this.currentRow);
                if ((this.rowCount % 1000) == 0)
                {
                    this.dataAdapter.Update(this.dataSet, this.tableName);
                }
                // 0x100000 is 1,048,576, the sheet row limit, less one row for the header: the rest
                // is flushed, the adapter, set and table are dropped, and writing goes on in the
                // next free sheet.
                if (this.rowCount == 0x100000 - 1)
                {
                    this.dataAdapter.Update(this.dataSet, this.tableName);
                    this.dataAdapter.Dispose();
                    this.dataAdapter = null;
                    this.dataSet.Dispose();
                    this.dataSet = null;
                    this.dataTable.Dispose();
                    this.dataTable = null;
                    this.rowCount = 0;
                    // qh is emptied and qw is called again for every qg entry, ahead of the qw
                    // calls WriteRows makes per column.
                    this.qh.Clear();
                    foreach (FieldSpec fieldSpec in this.qg)
                    {
                        this.qw(fieldSpec);
                    }
                    // The loop starts from the name just filled, so it moves to a numbered name
                    // TableExists does not report.
                    while (this.TableExists())
                    {
                        this.tableName = StringTable.ReadStringAt8742Len10() + this.tableNameIndex;
                        this.tableNameIndex++;
                    }
                    // WriteRows rewinds the saved enumerator and builds the new sheet's create
                    // and insert statements from it.
                    this.WriteRows(this.recordEnumerator);
                }
                flag = true;
            }
            catch (Exception exception)
            {
                this.qi.ActionResult = -0x227;
                this.qi.MetadataRemarks = exception.Message;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Ι(), exception.Message);
            }
            finally
            {
                if (!flag)
                {
                    this.qi.TrackMetadata();
                }
            }
        }

        /// <summary>
        /// Builds the connection string from two StringTable pieces around
        /// Quotes(vx(outputFilePath)) and assigns a new connection over any current one. Only
        /// OleDbException is caught, clearing connection and returning false; any other exception
        /// reaches the caller.
        /// </summary>
        public bool OpenConnection()
        {
            bool flag = false;
            try
            {
                string str2 = CryptoHelper.FilterFormatter.Quotes(FileSystemHelpers.FileHelper.vx(outputFilePath));

                string connectionString = StringTable.ReadStringAt13148Len92() + str2 + StringTable.ReadStringAt44818Len90();

                this.connection = new OleDbConnection(connectionString);
                this.connection.Open();
                flag = true;
            }
            catch (OleDbException ex)
            {
                this.IsSuccessful = false;
                this.qi.MetadataRemarks = ex.Message;
                this.connection = null;
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt42998Len16(), ex.Message);
            }
            return flag;
        }

        /// <summary>
        /// Needs an open connection and insertQuery from WriteRows; otherwise returns false and
        /// leaves the adapter as it was.
        /// </summary>
        public bool PrepareAdapter()
        {
            bool flag = false;
            if ((this.connection != null) && (this.connection.State == ConnectionState.Open))
            {
                try
                {
                    this.dataAdapter = new OleDbDataAdapter(StringTable.ReadStringAt5228Len28() +  this.tableName, this.connection);

                    if (this.dataAdapter == null)
                    {
                        this.IsSuccessful = false;
                        this.qi.MetadataRemarks =  StringTable.Ε();

                        Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.Ζ(), StringTable.Ε());

                    }
                    else
                    {
                        flag = true;
                        this.dataSet = new DataSet( StringTable.ReadStringAt786Len8());
                        // Fill loads the table's existing rows and columns, giving NewRow its
                        // schema; the loaded rows are marked unchanged, so Update does not insert
                        // them again.
                        this.dataAdapter.Fill(this.dataSet, this.tableName);
                        this.dataTable = this.dataSet.Tables[this.tableName];
                        this.dataAdapter.InsertCommand = new OleDbCommand(this.insertQuery, this.connection);
                        // One VarChar parameter per qh entry, fed from the column of the same
                        // name; OleDb binds parameters by position, so qh's order must match the
                        // key order in insertQuery.
                        for (int i = 0; i < this.qh.Count; i++)
                        {
                            FieldSpec field = this.qh[i];
                            this.dataAdapter.InsertCommand.Parameters.Add(field.Key, OleDbType.VarChar).SourceColumn = field.Key;
                        }
                    }
                }
                catch (DataException ex)
                {
                    this.IsSuccessful = false;
                    this.qi.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt39664Len18(), ex.Message);
                    
                }
            }
            return flag;
        }

        /// <summary>
        /// Opens a new connection itself, assigning over any current one, and runs the command only
        /// when TableExists finds tableName. Returns true only then; the remark Α() is set whether
        /// or not anything ran.
        /// </summary>
        public bool DropTable()
        {
            bool flag = false;
            this.OpenConnection();
            OleDbCommand dbCommand = new OleDbCommand( StringTable.ReadStringAt39208Len24() + this.tableName, this.connection);
            if ((this.connection != null) && (this.connection.State == ConnectionState.Open))
            {
                try
                {
                    if (this.TableExists())
                    {
                        flag = true;
                        dbCommand.ExecuteNonQuery();
                    }
                    this.qi.MetadataRemarks =  StringTable.Α();
                }
                catch (OleDbException ex)
                {
                    this.IsSuccessful = false;
                    this.qi.MetadataRemarks = StringTable.Β();
                    Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt36796Len26(), ex.Message);
                }
            }
            return flag;
        }

        /// <summary>
        /// Reads the table list from the connection's schema with only the fourth restriction set.
        /// Without an open connection, or on an OleDbException, it returns false.
        /// </summary>
        public bool TableExists()
        {
            bool flag = false;
            string str2;
            List<string> list = new List<string>();
            string[] restrictionValues = new string[4];

            restrictionValues[3] = StringTable.Ή();
            try
            {
                if ((this.connection != null) && (this.connection.State == ConnectionState.Open))
                {
                    DataTable schema = this.connection.GetSchema(StringTable.Ί(), restrictionValues);
                    foreach (DataRow row in schema.Rows)
                    {
                        // A leading and a trailing ю() string are removed; then only names ending
                        // in ReadStringAt14350Len2() are kept, with their last character cut off.
                        str2 = row[StringTable.Ό()].ToString();
                        if (str2.StartsWith(StringTable.ю()))
                        {
                            str2 = str2.Substring(1);
                        }
                        if (str2.EndsWith(StringTable.ю()))
                        {
                            str2 = str2.Substring(0, str2.Length - 1);
                        }
                        if (str2.EndsWith(StringTable.ReadStringAt14350Len2()))
                        {
                            list.Add(str2.Substring(0, str2.Length - 1));
                        }
                    }
                }
                // List.Contains uses default string equality, so the match is case-sensitive.
                if (list.Contains(this.tableName))
                {
                    flag = true;
                }
            }
            catch (OleDbException ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt35372Len24(), ex.Message);
            }
           
            return flag;
        }

        /// <summary>
        /// Reads the table at tableName and joins its formatted column names, dropping everything
        /// from the last ReadStringAt2160Len2() on; the result must equal existingQuery ignoring
        /// case. Needs wf to accept the path and TableExists to be true; any exception yields
        /// false.
        /// </summary>
        public bool ColumnsMatch()
        {
            bool flag = false;
            StringBuilder builder = new StringBuilder();

            this.existingColumns = new List<string>();
            try
            {
                if (FileSystemHelpers.FileHelper.wf(this.outputFilePath) && this.TableExists())
                {
                    OleDbDataAdapter adapter = new OleDbDataAdapter( StringTable.ReadStringAt5228Len30() + this.tableName + StringTable.ReadStringAt114Len2(), this.connection);
                    DataSet dataSet = new DataSet();

                    adapter.Fill(dataSet, this.tableName);
                    foreach (DataColumn column in dataSet.Tables[this.tableName].Columns)
                    {
                        builder.AppendFormat(StringTable.ReadStringAt33846Len12(), column.ColumnName);
                    }

                    int index = builder.ToString().LastIndexOf(StringTable.ReadStringAt2160Len2());
                    string str = string.Empty;
                    // When the separator never occurs, str stays empty and matches only an empty
                    // existingQuery.
                    if (index > -1)
                    {
                        str = builder.ToString().Remove(index);
                    }
                    if (string.Compare(this.existingQuery, str, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        flag = true;
                        // On a match rowCount starts at the rows already in the table, so Flush's
                        // periodic updates and full-table check count them.
                        this.rowCount = dataSet.Tables[this.tableName].Rows.Count;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt33574Len58(), ex.Message);

            }
            return flag;
        }
        #endregion

        /// <summary>
        /// Ignores data and returns one fixed string, so every column entry WriteRows builds
        /// carries the same type text.
        /// </summary>
        public string GetColumnType(string data)
        {
            return StringTable.Έ();
        }
    }
}
