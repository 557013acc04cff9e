/*
 * Exports list column metadata into one table of a desktop database over OLE DB. Open builds the
 * database path, creates or reuses the file according to the FileMode and the overwrite flag, and
 * opens the connection. WriteRows then settles the table name, reusing a matching table in append
 * mode, builds a table-creation command and a parameterised insert command with HeaderFields first
 * and the column items after them, and calls LoadTable to fill a DataSet and attach the insert
 * command. For each row, WriteFooter fills a new DataRow through WriteText, Flush adds it and
 * sends batches of 1000 through the adapter, and Close sends the rest. Most errors are logged and
 * recorded on TrackingInfo and OperationResult instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.OleDb;
using System.IO;
using System.Data;
using Microsoft.SharePoint.Client;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    /// <summary>
    /// Writes column metadata into one table of a desktop database through OLE DB. Open creates or
    /// opens the file, WriteRows creates or reuses the table and prepares the insert command,
    /// WriteFooter and Flush stage rows, and Close saves whatever is still pending.
    /// </summary>
    class AccessExporter : ExportWriterBase
    {
        /// <summary>
        /// Full database path built by Open; FileName, OpenConnection and the file checks all work
        /// from this value, not from the arguments given to Open.
        /// </summary>
        string fileName;

        /// <summary>
        /// WriteRows passes these to FindAlternateHeader to pick the header name for each column.
        /// </summary>
        List<AlternateHeader> alHeaders;
        /// <summary>
        /// Target table for every select, update, drop and existence check. In append mode
        /// WriteRows replaces it with a numbered name when the existing table's columns do not
        /// match.
        /// </summary>
        public string tableName = StringTable.DefaultTableName();
        /// <summary>
        /// Gets or sets the value of alternate headers.
        /// </summary>
        public override List<AlternateHeader> AlternateHeaders
        {
            get { return alHeaders; }
            set { alHeaders = value; }
        }

        /// <summary>
        /// Set by OpenConnection and set to null when opening fails, which makes Close, WriteRows
        /// and TableExists skip their database work.
        /// </summary>
        public OleDbConnection connection;


        /// <summary>
        /// Created by LoadTable; Flush and Close push pending rows through it, so LoadTable must
        /// have run before the first Flush.
        /// </summary>
        public OleDbDataAdapter dataAdapter;


        /// <summary>
        /// Replaced by a fresh DataSet on each LoadTable; Flush and Close update the table named
        /// tableName inside it.
        /// </summary>
        protected DataSet dataSet = new DataSet();
        protected DataTable dataTable;

        /// <summary>
        /// Copied from Open; CreateNew changes how Open treats the file and Append changes how
        /// WriteRows picks the table.
        /// </summary>
        public FileMode FileMode;

        /// <summary>
        /// Built by WriteFooter, filled by WriteText and added by Flush, so WriteFooter must run
        /// before the other two for each row.
        /// </summary>
        protected DataRow currentRow;



        /// <summary>
        /// Suffix for a replacement table name in append mode. It starts at 2 and goes up each
        /// time the existing table's columns do not match, skipping names already in the database,
        /// so every later mismatch gets a new table name.
        /// </summary>
        public int uniqueNameCounter = 2;

        /// <summary>
        /// Built by WriteRows; LoadTable attaches it as the adapter's insert command only when it
        /// is not empty.
        /// </summary>
        protected string insertCommandText;
        public System.Collections.IEnumerator itemEnumerator;
        /// <summary>
        /// Column list passed to Open; ColumnsMatchQuery compares it with the existing table's
        /// column names.
        /// </summary>
        protected string existingQuery;
        protected int columnIndex;


        protected List<String> columnNames;

        /// <summary>
        /// Count of rows added since this instance was created. Flush flushes to the
        /// database each time this reaches a multiple of 1000.
        /// </summary>
        private int DtRowCount;
        
        /// <summary>
        /// Leaves the file, connection and adapter unset; Open must be called before any write.
        /// </summary>
        internal AccessExporter()
        {
            this.fileName = null;
            this.connection = null;
            this.dataAdapter = null;
        }

        /// <summary>
        /// Same starting state as the parameterless constructor, with the tracker handed to the
        /// base class.
        /// </summary>
        internal AccessExporter(IMetadataTracker tracker)
            : base(tracker)
        {
            this.fileName = null;
            this.connection = null;
            this.dataAdapter = null;
        }

        /// <summary>
        /// Only clears references; it neither closes the connection nor saves rows, so callers need
        /// Close for that.
        /// </summary>
        ~AccessExporter()
        {
            this.fileName = null;
            this.connection = null;
            this.dataAdapter = null;
        }
        /// <summary>
        /// Gets the value of File Type.
        /// </summary>
        public override MetadataOptions.MetadataFileType FileType
        {
            get { return MetadataOptions.MetadataFileType.MDB; }
        }

        /// <summary>
        /// Gets the value of File Name.
        /// </summary>
        public override string FileName
        {
            get { return fileName; }
        }

        /// <summary>
        /// Opens or creates the database file that receives the metadata.
        /// </summary>
        /// <param name="filePath">Specifies the source or destination  metadata 
        /// file path.</param>
        /// <param name="fileName">Specifies the source or destination  metadata file name.</param>
        public override void Open(String filePath, String fileName, string listName,
            FileMode fileMode, bool overwriteExisting, string existingQuery)
        {
            // Tracks whether the file is ready; in CreateNew mode a connection is opened only once
            // this is true.
            bool result = false;
            this.existingQuery = existingQuery;
            // The path combines filePath with the file name after GetValidFileName; later
            // recreation and the connection string use this stored path.
            string dataSource = string.Format(StringTable.DatabasePathFormat(), filePath,
                ExportWriterBase.GetValidFileName(fileName));
            this.fileName = dataSource;
            this.FileMode = fileMode;
            try
            {
                // CreateNew never reuses a file as it is: it creates a missing file, deletes and
                // recreates an existing one when overwriteExisting is set, and otherwise fails
                // with the file-exists remark.
                if (fileMode == FileMode.CreateNew)
                {
                    if (FileSystemHelpers.FileHelper.Exists(this.fileName) == false)
                    {
                        try
                        {
                            DatabaseFiles.AccessDatabase.Create(
                                FileSystemHelpers.FileHelper.GetFullPath(this.fileName));
                            result = true;
                            TrackingInfo.MetadataRemarks = StringTable.DatabaseCreatedRemark();
                        }
                        catch (System.ApplicationException ex)
                        {
                            result = false;
                            OperationResult = false;
                            TrackingInfo.MetadataRemarks = ex.InnerException.Message;
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.OpenLogName(),
                                new object[] { ex.Message, ex.InnerException.Message });
                        }
                    }
                    else if (overwriteExisting == true)
                    {
                        try
                        {
                            FileSystemHelpers.FileHelper.Delete(this.fileName);
                            DatabaseFiles.AccessDatabase.Create(
                                FileSystemHelpers.FileHelper.GetFullPath(this.fileName));
                            result = true;

                        }
                        catch (Exception ex)
                        {
                            // A failed overwrite logs the error, leaves result false and sets
                            // OperationResult and the remark.
                            OperationResult = false;
                            TrackingInfo.MetadataRemarks = ex.Message;
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.OverwriteLogName(), ex.Message);

                        }



                    }
                    else
                    {
                        result = false;
                        OperationResult = false;
                        TrackingInfo.MetadataRemarks = StringTable.FileExistsRemark();
                    }
                    // Only a newly created or recreated file gets a connection here; on any
                    // failure above no connection is opened, so WriteRows and Close do nothing
                    // with the database.
                    if (result)
                    {
                        result = OpenConnection();


                    }

                }
                else if (FileSystemHelpers.FileHelper.Exists(this.fileName) == true)
                {
                    result = OpenConnection();

                }
                else
                {
                    DatabaseFiles.AccessDatabase.Create(
                        FileSystemHelpers.FileHelper.GetFullPath(this.fileName));
                    result = OpenConnection();

                }
            }
            catch (OleDbException ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.OpenLogName(), ex.Message);
            }


        }
        /// <summary>
        /// Saves the pending rows and closes the connection.
        /// </summary>
        public override void Close()
        {
            try
            {
                if (connection != null)
                {
                    if (connection.State == ConnectionState.Open)
                    {
                        if (dataAdapter != null)
                        {
                            // Sends the rows added since the last 1000-row batch in Flush; it runs
                            // only on an open connection with an adapter, and then the connection
                            // is disposed and cleared.
                            dataAdapter.Update(dataSet, tableName);
                        }
                        connection.Close();
                        connection.Dispose();
                        connection = null;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.CloseLogSourceName(), StringTable.CloseLogName(), ex.Message);
            }
        }

        internal override void WriteRows(System.Collections.IEnumerator columnItems)
        {
            FieldSpec altrheader = null;


            ColumnDefinition itemrule = null;

            OleDbCommand OleDbCommandas;
            string InstQue = null;
            // Set only when append mode finds a matching table; it skips the table-creation
            // command.
            bool TblExists = false;


            StringBuilder Appendque = null;

            StringBuilder worker = null;
            StringBuilder worker1 = null;
            try
            {
                // In append mode an existing table is reused only when its columns match the list
                // given to Open; otherwise a new numbered name is chosen.
                if (FileMode == FileMode.Append)
                {
                    if (ColumnsMatchQuery() == false)
                    {
                        // For example, with uniqueNameCounter at 2 the first name tried is the
                        // prefix plus 2 and the counter becomes 3; if that table exists the prefix
                        // plus 3 is tried, and so on until TableExists returns false.
                        do
                        {
                            tableName = StringTable.TableNamePrefix() + uniqueNameCounter;
                            uniqueNameCounter++;
                        }
                        while (TableExists());
                    }
                    else
                        TblExists = true;
                }

                // worker collects column definitions, worker1 column names and Appendque parameter
                // markers, with one entry each per column item.
                worker = new StringBuilder();
                worker1 = new StringBuilder();
                Appendque = new StringBuilder();
                if (columnItems != null)
                {
                    while (columnItems.MoveNext())
                    {
                        itemrule = (ColumnDefinition)columnItems.Current;

                        // The header name comes from the alternate headers; a missing or empty one
                        // falls back to the default header name.
                        string tp = FindAlternateHeader(alHeaders, itemrule.GetFieldName());
                        if (string.IsNullOrEmpty(tp) == true)
                            tp = StringTable.DefaultHeaderName();

                        altrheader = RegisterHeader(new FieldSpec(tp, itemrule.GetFieldType()));
                        worker.AppendFormat(StringTable.ColumnDefinitionFormat(), altrheader.Key, GetColumnType(altrheader.Value));
                        worker1.AppendFormat(StringTable.ColumnNameFormat(), altrheader.Key);
                        Appendque.AppendFormat(StringTable.ParameterMarkerFormat());

                    }
                }

                // When HeaderFields is null or empty neither text is rebuilt, so InstQue stays
                // null and insertCommandText keeps any earlier value.
                if (HeaderFields != null)
                {
                    if (HeaderFields.Count > 0)
                    {
                        // The column-item parts built above are saved and the builders cleared.
                        // Each text then starts again with the table name, so the header fields
                        // come first and the saved column-item parts follow them.
                        InstQue = worker.ToString();
                        insertCommandText = worker1.ToString();
                        worker.Remove(0, worker.Length);
                        worker1.Remove(0, worker1.Length);

                        worker.Append(StringTable.CreateTablePrefix() + tableName + StringTable.TableNameSuffix());
                        worker1.Append(StringTable.InsertIntoPrefix() + tableName + StringTable.TableNameSuffix());

                        // The first header field uses its own formats and marker and the rest use
                        // the Next ones, so the first entry is written differently from those
                        // after it.
                        altrheader = HeaderFields[0];
                        worker.AppendFormat(StringTable.FirstColumnDefinitionFormat(), altrheader.Key, GetColumnType(altrheader.Value));
                        worker1.AppendFormat(StringTable.FirstColumnNameFormat(), altrheader.Key);
                        Appendque.Append(StringTable.FirstParameterMarker());

                        for (int i = 1; i < HeaderFields.Count; i++)
                        {
                            altrheader = HeaderFields[i];
                            worker.AppendFormat(StringTable.NextColumnDefinitionFormat(), altrheader.Key, GetColumnType(altrheader.Value));
                            worker1.AppendFormat(StringTable.ColumnNameFormat(), altrheader.Key);
                            Appendque.Append(StringTable.NextParameterMarker());
                        }
                        worker.Append(InstQue);
                        worker1.Append(insertCommandText);

                        worker.Append(StringTable.CreateTableSuffix());
                        // The marker list holds the column-item markers followed by the header
                        // markers, one per column, and is placed through InsertValuesFormat.
                        worker1.AppendFormat(StringTable.InsertValuesFormat(), Appendque.ToString());

                        InstQue = worker.ToString();
                        insertCommandText = worker1.ToString();
                        TrackingInfo.InsertQuery = insertCommandText;

                    }
                }
                if (connection != null)
                {
                    if (connection.State == ConnectionState.Open)
                    {
                        try
                        {
                            // The table-creation command runs for every new table, and a reused
                            // table is only loaded. LoadTable runs after insertCommandText is
                            // built here, so it now attaches the insert command.
                            if (!TblExists)
                            {
                                OleDbCommandas = new OleDbCommand(InstQue, connection);
                                OleDbCommandas.ExecuteNonQuery();

                            }
                            LoadTable();
                        }
                        catch (OleDbException ex)
                        {
                            OperationResult = false;
                            TrackingInfo.MetadataRemarks = ex.Message;
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.WriteItemsLogName(), ex.Message);
                            // The whole table-creation text is logged next to the error so the
                            // failing statement can be inspected.
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.WriteItemsLogName(), InstQue);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                OperationResult = false;
                TrackingInfo.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.WriteItemsLogName(), ex.Message);
            }
        }

        /// <summary>
        /// Builds a new row from the header values.
        /// </summary>
        internal override void WriteFooter()
        {
            Object objval = null;

            // Cleared first so a remark left by the previous row is not carried onto this one.
            TrackingInfo.MetadataRemarks = "";

            // dataTable exists only after a successful LoadTable; without it no row is built and
            // currentRow keeps its previous value.
            if ((dataTable != null))
            {
                
                try
                {
                    // WriteText uses columnIndex as its write cursor. Resetting it to 0 here
                    // lines column i of the row up with HeaderFields[i].
                    columnIndex = 0;
                    currentRow = dataTable.NewRow();


                    

                    for (int i = 0; i < HeaderFields.Count; i++)
                    {
                        // Values are read from headersTL by each header field's key, in
                        // HeaderFields order, so column i of the row receives HeaderFields[i].
                        objval = headersTL[HeaderFields[i].Key];
                        // Null values go in as empty strings. WriteText leaves blank values
                        // unset, so those cells stay DBNull.
                        WriteText(objval != null ? objval.ToString() : "");
                    }
                }
                catch (OleDbException ex)
                {
                    // -551 marks the row as failed on TrackingInfo; Flush sets the same code.
                    TrackingInfo.ActionResult = -551;
                    TrackingInfo.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.BuildRowLogName(),ex.Message);

                }
                catch (Exception ex)
                {
                    TrackingInfo.ActionResult = -551;
                    TrackingInfo.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.BuildRowLogName(), ex.Message);
                }


            }
        }

        internal override void WriteText(string valobj)
        {
            bool succeeded = false;
            string vobj = "";
            int index;
            string columnName;

            // The cursor moves on before the write, so a failed assignment still advances to the
            // next column and the later values stay in line.
            index = columnIndex++;
            try
            {
                TrackingInfo.MetadataRemarks = "";
                if (valobj != null)
                {
                    vobj = valobj.ToString();
                    // Whitespace-only values are skipped like empty ones, which leaves the cell
                    // DBNull.
                    if (vobj.Trim().Length > 0)
                    {
                        currentRow[index] = valobj;
                    }
                }
                succeeded = true;

            }
            catch (Exception ex)
            {
                // The name used in the error message comes from ColumnFields, while WriteFooter walks
                // HeaderFields. The message is accurate only when the two lists have the same
                // order.
                columnName = ColumnFields[index].Key;
                TrackingInfo.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.SetColumnValueLogName(), string.Format(StringTable.ColumnValueErrorFormat(), columnName, ex.Message));
            }
            finally
            {
                // TrackMetadata runs only when a value could not be set; a skipped blank value
                // still counts as success.
                if (succeeded == false)
                {
                    TrackingInfo.TrackMetadata();
                }
            }
        }

        /// <summary>
        /// Adds the current row to the table.
        /// </summary>
        internal override void Flush()
        {
            bool succeeded = false;
            try
            {
                TrackingInfo.MetadataRemarks = "";
                // The counter rises before Rows.Add, so a row that fails to be added still counts
                // toward the next batch boundary.
                DtRowCount++;
                dataTable.Rows.Add(currentRow);
                // For example, with 2500 rows the adapter updates after rows 1000 and 2000 and
                // Close sends the last 500. The counter is never reset on this instance.
                if (DtRowCount % 1000 == 0)
                {
                    // Update sends the rows added since the last update through the insert command
                    // that LoadTable attached.
                    dataAdapter.Update(dataSet, tableName);
                }
                succeeded = true;

            }
            catch (Exception ex)
            {
                TrackingInfo.ActionResult = -551;
                TrackingInfo.MetadataRemarks = ex.Message;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.AddRowLogName(),ex.Message);

            }

            finally
            {
                if (succeeded == false)
                {
                    TrackingInfo.TrackMetadata();
                }
            }
        }

        public bool OpenConnection()
        {
            bool diesEdge = false;


            // The connection string is the fixed prefix followed by the full database path passed
            // through FilterFormatter.Format.
            string conenctionstr = StringTable.ConnectionStringPrefix() + CryptoHelper.FilterFormatter.Format(
                FileSystemHelpers.FileHelper.GetFullPath(this.fileName));
            // The new connection replaces the field before opening, which is why a failure below
            // sets the field back to null.
            connection = new OleDbConnection(conenctionstr);

            try
            {

                connection.Open();
                diesEdge = true;

            }
            catch (OleDbException ex)
            {
                OperationResult = false;
                TrackingInfo.MetadataRemarks = ex.Message;
                connection = null;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.OpenConnectionLogName(),ex.Message);
            }

            // True only when the connection opened.
            return diesEdge;
        }


        public bool LoadTable()
        {
            bool diesEdge = false;
            // Assumes connection is not null. WriteRows checks this, but ColumnsMatchQuery calls
            // this method without checking.
            if (connection.State == ConnectionState.Open)
            {
                try
                {

                    // The adapter selects from the whole table; filling a fresh DataSet gives
                    // dataTable the table's current columns and rows and drops any earlier
                    // DataSet.
                    dataAdapter = new OleDbDataAdapter(StringTable.SelectFromPrefix() + tableName, connection);



                    if (dataAdapter == null)
                    {

                        OperationResult = false;
                        TrackingInfo.MetadataRemarks = StringTable.AdapterNotCreatedRemark();
                        Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.LoadTableLogName(), StringTable.AdapterNotCreatedRemark());

                    }
                    else
                    {

                        diesEdge = true;
                        dataSet = new DataSet();


                        dataAdapter.Fill(dataSet, tableName);
                        dataTable = dataSet.Tables[tableName];

                        // The insert command is attached only after WriteRows has built its text.
                        // A load from ColumnsMatchQuery beforehand gives a select-only adapter.
                        if (string.IsNullOrEmpty(insertCommandText) == false)
                        {
                            dataAdapter.InsertCommand = new OleDbCommand(insertCommandText, connection);
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.LoadTableLogName(), insertCommandText);
                            // Adds one VarChar parameter per ColumnFields entry, bound through
                            // SourceColumn to the DataRow column of the same name. OLE DB binds
                            // command parameters by position, so ColumnFields must follow the
                            // column order of insertCommandText.
                            for (int i = 0; i < ColumnFields.Count; i++)
                            {
                                FieldSpec altrheader = ColumnFields[i];
                                dataAdapter.InsertCommand.Parameters.Add(altrheader.Key, OleDbType.VarChar).SourceColumn =
                                    altrheader.Key;
                            }
                        }
                    }
                }

                catch (OleDbException ex)
                {
                    OperationResult = false;
                    TrackingInfo.MetadataRemarks = ex.Message;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.LoadTableLogName(), ex.Message);
                }
            }
            // True once the adapter exists, even when Fill or the insert setup then threw an OLE
            // DB error.
            return diesEdge;
        }

        public bool TryDropTable()
        {
            bool diesEdge = false;

            // A new connection is opened on each call and replaces the field; its result shows
            // only through the null and state checks below.
            OpenConnection();

            if (connection != null)
            {
                if (connection.State == ConnectionState.Open)
                {
                    try
                    {

                        if (TableExists())
                        {
                            OleDbCommand _OleDbCommand = new OleDbCommand(StringTable.DropTablePrefix() + tableName, connection);
                            _OleDbCommand.ExecuteNonQuery();
                        }


                        // Success and the dropped remark are reported both when the table was
                        // dropped and when it did not exist.
                        diesEdge = true;
                        TrackingInfo.MetadataRemarks = StringTable.TableDroppedRemark();
                    }

                    catch (OleDbException ex)
                    {
                        OperationResult = false;
                        TrackingInfo.MetadataRemarks = StringTable.TableNotDroppedRemark();
                        Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.DropTableLogName(), ex.Message);
                    }
                }
            }
            return diesEdge;
        }


        public bool TableExists()
        {
            bool diesEdge = false;
            List<String> alltables = new List<String>();
            // The fourth restriction filters the schema Tables collection by table type; the
            // catalog, schema and name restrictions are left open.
            string[] restrictions = { null, null, null, StringTable.TableTypeRestriction() };
            try
            {
                if (connection != null)
                {
                    if (connection.State == ConnectionState.Open)
                    {
                        foreach (DataRow row in
                            connection.GetSchema(StringTable.TablesCollectionName(), restrictions).Rows)
                        {
                            alltables.Add(row[StringTable.TableNameColumn()].ToString());
                        }
                    }
                }
                // Contains compares names exactly, case included. With no open connection the list
                // is empty and the result is false.
                if (alltables.Contains(tableName))
                {
                    diesEdge = true;
                }
            }
            catch (OleDbException ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.LogSourceName(), StringTable.TableExistsLogName(), ex.Message);
            }
            return diesEdge;
        }

        /// <summary>
        /// Every column gets the same text type whatever fieldType is, which matches the VarChar
        /// parameters that LoadTable binds.
        /// </summary>
        public string GetColumnType(string fieldType)
        {
            return StringTable.TextColumnType();
        }

        public bool ColumnsMatchQuery()
        {
            // True only when the table exists and its column list equals existingQuery.
            bool diesEdge = false;
            StringBuilder ColsNames = new StringBuilder();
            columnNames = new List<string>();

            try
            {
                if (TableExists())
                {
                    LoadTable();
                    // A second adapter reads the table with a separate query only to learn its
                    // column names.
                    OleDbDataAdapter da = new OleDbDataAdapter(StringTable.ReadStringAt5228Len30() + tableName + StringTable.ReadStringAt114Len2(), connection);
                    DataSet ds = new DataSet();
                    da.Fill(ds, tableName);

                    foreach (DataColumn Col in ds.Tables[tableName].Columns)
                    {
                        ColsNames.AppendFormat(StringTable.ReadStringAt33846Len12(), Col.ColumnName);
                    }


                    // The last occurrence of a fixed marker is found and the text from it onward
                    // is removed; when the marker is absent Test_Que stays empty.
                    int strint = ColsNames.ToString().LastIndexOf(StringTable.ReadStringAt2160Len2());
                    {
                        
                        string Test_Que = string.Empty;
                        if (strint > -1)
                        {
                            Test_Que = ColsNames.ToString().Remove(strint);
                        }

                        // The comparison ignores case under the invariant culture, so only the
                        // spelling and order of the names decide the match.
                        if (string.Compare(existingQuery, Test_Que, StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            diesEdge = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any error counts as a mismatch, so append mode then moves on to a new numbered
                // table.
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt12488Len26(), StringTable.ReadStringAt36666Len36(), ex.Message);
            }
            return diesEdge;
        }
    }
}
