/*
 * Loads metadata from a data file into the DataTable of an IDataFileReadable or IDataFilePageable
 * object, either whole or from a starting row, and counts the rows such a file holds. Each method
 * picks a reader by file extension: names ending in the workbook extension go to OpenXmlManager,
 * and every other file goes through the delimited-text TextReader using the delimiter from a fresh
 * ProductSettings. Failures are logged and turned into a plain Exception whose message is the text
 * gathered in errorMessage. The object's ContentTable is the shared state: it is replaced or
 * refilled here, and one Fill overload also appends rule filters to the given TaskSettings.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.IO;
    using Pelvera.Windows.Application.Data;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica.Exporting.Properties;
    using TextReader = Pelvera.Windows.Application.Data.TextReader;

    /// <summary>
    /// Provides methods to read data from data-files.
    /// </summary>
    internal static class DataFileReader
    {
        /// <summary>
        /// Fills data-table <see cref="IDataFileReadable.ContentTable"/> of object which implements the interface <see cref="IDataFileReadable"/>
        /// with data from data-file specified by the value of property <see cref="IDataFileReadable.FileName"/>
        /// along with the specific worksheet <see cref="IDataFileReadable.SheetName"/> for excel data-files.
        /// </summary>
        /// <param name="readableFile">Readable file to fill its data-table.</param>
        /// <returns>Returns a boolean indicating whether the table is filled with data from data-file successfully or not.</returns>
        internal static bool Fill(IDataFileReadable readableFile)
        {
            // succeeded only becomes true once the chosen reader has returned without throwing;
            // the check after the catch relies on it.
            bool succeeded = false;
            string errorMessage = "";

            // A missing file returns false without throwing, unlike FillPage and GetRowCount,
            // which throw for the same case.
            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format(Resources.FileNotFound, readableFile.FileName);

                return false;
            }

            string sheetName = readableFile.SheetName;

            try
            {
                // The suffix test decides the reader: anything not ending in the workbook
                // extension, compared case-insensitively, is treated as delimited text, whatever
                // its actual extension.
                if (!readableFile.FileName.EndsWith(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The text reader fills the table passed to it, so a null table is replaced by
                    // an empty one first; an existing table keeps its columns and is filled in
                    // place.
                    if (readableFile.ContentTable == null)
                    {
                        readableFile.ContentTable = new DataTable();
                    }
                    else
                    {
                        // With AutoIncrement on, rows the text reader adds without an ID value get
                        // sequential IDs from the column; it is switched off again once reading is
                        // done.
                        if (readableFile.ContentTable.Columns.Contains(Resources.ID))
                        {
                            readableFile.ContentTable.Columns[Resources.ID].AutoIncrement = true;
                        }
                    }

                    // The property value is copied to a local because a property cannot be passed
                    // by ref, and the result is written back afterwards.
                    DataTable contentTable = readableFile.ContentTable;
                    ProductSettings productSettings = new ProductSettings();
                    // errorMessage is passed by ref so the reader can report a problem; whatever
                    // it leaves there becomes the start of the exception message if a later step
                    // throws.
                    TextReader.GetCSVMetadataTable(readableFile.FileName, productSettings.JetTextDelimiter, ref contentTable, ref errorMessage);
                    readableFile.ContentTable = contentTable;
                    // AcceptChanges marks every loaded row Unchanged, so later RowState checks
                    // only see edits made after loading.
                    readableFile.ContentTable.AcceptChanges();

                    // Turning AutoIncrement off means rows added later must supply their own ID
                    // instead of receiving generated numbers.
                    if (readableFile.ContentTable.Columns.Contains(Resources.ID))
                    {
                        readableFile.ContentTable.Columns[Resources.ID].AutoIncrement = false;
                    }
                }
                else
                {
                    // The workbook branch replaces ContentTable with the table OpenXmlManager
                    // returns, so any columns the caller set up on the old table are not kept.
                    readableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(readableFile.FileName, sheetName, ref errorMessage);
                }
                succeeded = true;
            }
            catch (Exception ex)
            {
                // The exception text is appended after any message the reader already reported; if
                // that was empty the result starts with a newline, for example "" becomes NewLine
                // + "bad format".
                errorMessage = errorMessage + Environment.NewLine + ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorFileDataTable, ex.Message);
            }

            // On failure the table is set to null before throwing, so callers never keep a partly
            // filled table.
            if (!succeeded)
            {
                readableFile.ContentTable = null;
                throw new Exception(errorMessage);
            }

            return succeeded;
        }

        /// <summary>
        /// Fills data-table <see cref="IDataFileReadable.ContentTable"/> of object which implements the interface <see cref="IDataFileReadable"/>
        /// with data from data-file specified by the value of property <see cref="IDataFileReadable.FileName"/>
        /// along with the specific worksheet <see cref="IDataFileReadable.SheetName"/> for excel data-files.
        /// </summary>
        /// <param name="readableFile">Readable file to fill its data-table.</param>
        /// <returns>Returns a boolean indicating whether the table is filled with data from data-file successfully or not.</returns>
        internal static bool Fill(IDataFileReadable readableFile, bool isOldSettings, TaskSettings taskSettings)
        {
            // Unlike the first overload, the text branch reads into a staging table and copies
            // each row into the existing ContentTable, adding status columns and rule filters from
            // taskSettings.
            bool succeeded = false;
            string errorMessage = "";

            // As in the first overload, a missing file returns false rather than throwing.
            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format(Resources.FileNotFound, readableFile.FileName);

                return false;
            }

            string sheetName = readableFile.SheetName;

            try
            {
                if (!readableFile.FileName.EndsWith(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
                {
                    // The staging table gets a fixed schema so the text reader has typed columns
                    // to fill; ID, SP_DATA_TYPE and VALUE_STATUS are marked MappingType.Hidden.
                    DataTable table = new DataTable();

                    table.Columns.Add(new DataColumn(Resources.ID, typeof(Double), String.Empty, MappingType.Hidden));
                    table.Columns.Add(new DataColumn(Resources.NAME, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.LEVEL, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.PATH, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.ATTNAME, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.VALUE, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.SP_DATA_TYPE, typeof(int), String.Empty, MappingType.Hidden));
                    table.Columns.Add(new DataColumn(Resources.IS_EXTENDED, typeof(bool)));
                    table.Columns.Add(new DataColumn(Resources.VALUE_STATUS, typeof(System.String), String.Empty, MappingType.Hidden));
                    table.Columns.Add(new DataColumn(Resources.TARGET_EXISTS, typeof(bool)));
                    table.Columns.Add(new DataColumn(Resources.CAN_EXCLUDE, typeof(bool)));
                    table.Columns.Add(new DataColumn(Resources.IS_READ_ONLY, typeof(bool)));
                    table.Columns.Add(new DataColumn(Resources.LINE_MSG, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.SOURCE_TYPE, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.CUSTOMFORMAT, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.CREATED, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.MODIFIED, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.CREATEDBY, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.MODIFIEDBY, typeof(string)));
                    table.Columns.Add(new DataColumn(Resources.STRING_TYPE, typeof(string)));

                    table.Columns[Resources.ID].AutoIncrement = true;
                    // NAME plus PATH is the primary key, so the DataTable rejects any added row
                    // whose pair already exists or where either value is null.
                    table.PrimaryKey = new DataColumn[] { table.Columns[Resources.NAME], table.Columns[Resources.PATH] };

                    if (table.Columns.Contains(Resources.ID))
                    {
                        table.Columns[Resources.ID].AutoIncrement = true;
                    }

                    DataTable contentTable = table;
                    ProductSettings productSettings = new ProductSettings();
                    // Rows are read into the local staging table only; readableFile.ContentTable
                    // is not replaced in this branch.
                    TextReader.GetCSVMetadataTable(readableFile.FileName, productSettings.JetTextDelimiter, ref contentTable, ref errorMessage);

                    // Each staging row becomes a new row of readableFile.ContentTable, which must
                    // already exist and hold every column written below, including IMPORT_STATUS,
                    // IS_PROCESSED and the error-cell flags; a missing column throws and ends in
                    // the catch.
                    foreach (DataRow row in contentTable.Rows)
                    {
                        // NewRow takes the destination table's schema, so values are copied column
                        // by column instead of importing the staging row.
                        DataRow contentRow = readableFile.ContentTable.NewRow();

                        contentRow[Resources.ID] = row[Resources.ID];
                        contentRow[Resources.NAME] = row[Resources.NAME];
                        contentRow[Resources.LEVEL] = row[Resources.LEVEL];
                        contentRow[Resources.PATH] = row[Resources.PATH];
                        contentRow[Resources.ATTNAME] = row[Resources.ATTNAME];
                        contentRow[Resources.VALUE] = row[Resources.VALUE];
                        contentRow[Resources.SP_DATA_TYPE] = row[Resources.SP_DATA_TYPE];
                        // Status and error flags start at fixed initial values: IMPORT_STATUS 0
                        // and the Boolean flags false; CAN_APPLY_RULES may be set true further
                        // down.
                        contentRow[Resources.IMPORT_STATUS] = 0;
                        contentRow[Resources.IS_PROCESSED] = false;
                        contentRow[Resources.VALUE_STATUS] = row[Resources.VALUE_STATUS];
                        contentRow[Resources.TARGET_EXISTS] = row[Resources.TARGET_EXISTS];
                        contentRow[Resources.CAN_EXCLUDE] = row[Resources.CAN_EXCLUDE];
                        contentRow[Resources.IS_READ_ONLY] = row[Resources.IS_READ_ONLY];
                        contentRow[Resources.LINE_MSG] = row[Resources.LINE_MSG];
                        contentRow[Resources.INVALID_DATE_ERROR_CELL] = false;
                        contentRow[Resources.CAN_APPLY_RULES] = false;
                        contentRow[Resources.VALUE_NOT_FOUND_ERROR_CELL] = false;
                        contentRow[Resources.INVALID_VALUE_ERROR_CELL] = false;
                        contentRow[Resources.SUCCESSFULLY_IMPORTED] = false;

                        // The SP_DATA_TYPE text selects the IS_WEBAPPLICATION label: ROOTSITE and
                        // WEB map to WEBSITE, and LIST, FOLDER and ITEM map to their own labels; a
                        // value matching none, including DBNull whose ToString is empty, leaves
                        // the column at its default.
                        if (row[Resources.SP_DATA_TYPE].ToString() == Resources.ROOTSITE || row[Resources.SP_DATA_TYPE].ToString() == Resources.WEB)
                        {
                            contentRow[Resources.IS_WEBAPPLICATION] = Resources.WEBSITE;
                        }
                        if (row[Resources.SP_DATA_TYPE].ToString() == Resources.LIST)
                        {
                            contentRow[Resources.IS_WEBAPPLICATION] = Resources.LIST_POLITE;
                        }
                        if (row[Resources.SP_DATA_TYPE].ToString() == Resources.FOLDER)
                        {
                            contentRow[Resources.IS_WEBAPPLICATION] = Resources.FOLDER_POLITE;
                        }
                        if (row[Resources.SP_DATA_TYPE].ToString() == Resources.ITEM)
                        {
                            contentRow[Resources.IS_WEBAPPLICATION] = Resources.ITEM_POLITE;
                        }
                        // The same lookup file, sheet, date format and time format from
                        // taskSettings are stored on every row.
                        contentRow[Resources.LOOKUP_FILE] = taskSettings.Lookup.MetadataFile;
                        contentRow[Resources.LOOKUP_SHEET] = taskSettings.Lookup.MetadataSheet;
                        contentRow[Resources.DATEFORMAT] = taskSettings.Lookup.DateFormat;
                        contentRow[Resources.TIMEFORMAT] = taskSettings.Lookup.TimeFormat;
                        // If migration conditions are enabled for any of the four levels, every
                        // row gets a rule filter carrying all four rule sets, not only the enabled
                        // ones.
                        if (taskSettings.WebRuleSettings.ApplyMigrationCondition || taskSettings.ListRuleSettings.ApplyMigrationCondition
                            || taskSettings.FolderRuleSettings.ApplyMigrationCondition || taskSettings.ItemRuleSettings.ApplyMigrationCondition)
                        {
                            RulePair filter = new RulePair(row[Resources.NAME].ToString(), row[Resources.PATH].ToString());
                            filter.WebMetadataRules = taskSettings.WebMetadataRules;
                            filter.ListMetadataRules = taskSettings.ListMetadataRules;
                            filter.FolderMetadataRules = taskSettings.FolderMetadataRules;
                            filter.ItemMetadataRules = taskSettings.ItemMetadataRules;
                            filter.WebRuleSettings = taskSettings.WebRuleSettings;
                            filter.ListRuleSettings = taskSettings.ListRuleSettings;
                            filter.FolderRuleSettings = taskSettings.FolderRuleSettings;
                            filter.ItemRuleSettings = taskSettings.ItemRuleSettings;
                            filter.IsBasicFilter = false;
                            // The filter goes into the shared taskSettings.RuleSettings.Filters
                            // list, so each call adds one filter per row and filters from earlier
                            // calls stay.
                            taskSettings.RuleSettings.Filters.Add(filter);
                            contentRow[Resources.CAN_APPLY_RULES] = true;
                        }

                        readableFile.ContentTable.Rows.Add(contentRow);
                    }
                    // AcceptChanges marks the copied rows Unchanged, as in the first overload.
                    readableFile.ContentTable.AcceptChanges();

                    if (readableFile.ContentTable.Columns.Contains(Resources.ID))
                    {
                        readableFile.ContentTable.Columns[Resources.ID].AutoIncrement = false;
                    }
                }
                else
                {
                    readableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(readableFile.FileName, sheetName, ref errorMessage);
                }
                succeeded = true;
            }
            catch (Exception ex)
            {
                errorMessage = errorMessage + Environment.NewLine + ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorFileDataTable, ex.Message);
            }

            if (!succeeded)
            {
                readableFile.ContentTable = null;
                throw new Exception(errorMessage);
            }

            return succeeded;
        }


        /// <summary>
        /// Fills specified number of records in content-table of the object of interface <see cref="IDataFilePageable"/> with data from data-file
        /// , using the specified values of <paramref name="startIndex"/> and <paramref name="count"/>.
        /// </summary>
        /// <param name="pageableFile">The dataFile object implements the interface <see cref="IDataFilePageable"/>.</param>
        /// <param name="startIndex">The index of the data-row having the starting-data-row-number.</param>
        /// <param name="count">The number of records to be filled in data-table <see cref="IDataFilePageable.ContentTable"/>.</param>
        /// <returns>Returns a boolean indicating whether the table is filled with data from data-file successfully or not.</returns>
        internal static bool FillPage(IDataFilePageable pageableFile, int startIndex, int count)
        {
            string errorMessage = "";
            bool isError = false;
            ProductSettings productSettings = new ProductSettings();

            // Checks run in order: file exists, then a workbook must have a sheet name, then the
            // text path; only the first failing check sets the message.
            if (!File.Exists(pageableFile.FileName))
            {
                errorMessage = string.Format(Resources.FileNotFound, pageableFile.FileName);
                isError = true;
            }
            else if (Path.GetExtension(pageableFile.FileName).Equals(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
            {
                // A workbook cannot be read without a sheet, so an empty or null SheetName is
                // reported instead of calling OpenXmlManager.
                if (string.IsNullOrEmpty(pageableFile.SheetName))
                {
                    errorMessage = string.Format(Resources.NoSheetNameError, pageableFile.FileName);
                    isError = true;
                }
                else
                {
                    try
                    {
                        // The workbook row passed is two above startIndex: for startIndex 0 it is
                        // incremented to 1 and passed as 2, while the text branch passes 1 for the
                        // same input.
                        startIndex++;
                        pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName, pageableFile.SheetName, startIndex+1, count, ref errorMessage);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorLoadingContent, ex.Message);
                        isError = true;
                    }
                }
            }
            else
            {
                try
                {
                    string fileName = pageableFile.FileName;
                   
                    // The caught exception's text is only logged; the exception thrown afterwards
                    // carries whatever the reader left in errorMessage.
                    pageableFile.ContentTable = TextReader.GetCSVMetadataTable(fileName, productSettings.JetTextDelimiter,  startIndex+1, count, ref errorMessage);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorLoadingCSVData, ex.Message);
                    isError = true;
                }
            }
            // Reaching the return means no error, so the method either returns true or throws.
            if (isError)
            {
                throw new Exception(errorMessage);
            }

            return !isError;
        }

        /// <summary>
        /// Fills the content-table of the object of interface <see cref="IDataFilePageable"/> with data from data-file
        /// , using the specified value of <paramref name="startIndex"/>.
        /// </summary>
        /// <param name="pageableFile">The dataFile object implements the interface <see cref="IDataFilePageable"/>.</param>
        /// <param name="startIndex">The index of the data-row having the starting-data-row-number.</param>
        /// <returns>Returns a boolean indicating whether the table is filled with data from data-file successfully or not.</returns>
        internal static bool FillPage(IDataFilePageable pageableFile, int startIndex)
        {
            string errorMessage = "";
            bool isError = false;
            ProductSettings productSettings = new ProductSettings();

            // Only a start of 0 checks the file and loads it from its first row; other start
            // values go straight to the reload below.
            if (startIndex == 0)
            {
                if (!File.Exists(pageableFile.FileName))
                {
                    errorMessage = string.Format(Resources.FileNotFound, pageableFile.FileName);
                    isError = true;
                }
                else if (Path.GetExtension(pageableFile.FileName).Equals(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // Row 1 with a count of int.MaxValue asks OpenXmlManager for every row of
                        // the sheet.
                        pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName, pageableFile.SheetName, 1, int.MaxValue, ref errorMessage);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorLoadingContent, ex.Message);
                        isError = true;
                    }
                }
                else
                {
                    try
                    {
                        string fileName = pageableFile.FileName;

                        // This path reads through the object's own Reader instance, not the static
                        // TextReader used by the other methods.
                        pageableFile.ContentTable = pageableFile.Reader.GetCSVMetadataTable(fileName, productSettings.JetTextDelimiter, 0, ref errorMessage);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorLoadingCSVData, ex.Message);
                        isError = true;
                    }
                }
            }
            if (isError)
            {
                throw new Exception(errorMessage);
            }
            // This reload runs for every startIndex, outside any try, so its exceptions reach the
            // caller without being logged. For startIndex 0 the table loaded above is replaced
            // again by a read from row 1.
            if (pageableFile.FileName.EndsWith(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
            {
                // Rows.Clear needs an existing ContentTable; with a nonzero startIndex nothing
                // above creates one, so the caller must have loaded it before.
                pageableFile.ContentTable.Rows.Clear();
                    pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName, pageableFile.SheetName, startIndex + 1, int.MaxValue, ref errorMessage);
            }
            else
            {
                pageableFile.ContentTable.Rows.Clear();
                // The text reload starts at startIndex + 1, for example 50 reads from 51, and its
                // table replaces the cleared one.
                pageableFile.ContentTable = pageableFile.Reader.GetCSVMetadataTable(pageableFile.FileName, 
                    productSettings.JetTextDelimiter, startIndex + 1, ref errorMessage);
            }
            if (isError)
            {
                throw new Exception(errorMessage);
            }

            return !isError;
        }

        /// <summary>
        /// Gets the count of data-table rows with data existing from specific data-file <see cref="IDataFileReadable.SheetName"/>.
        /// </summary>
        /// <param name="readableFile">The dataFile object implements the interface <see cref="IDataFileReadable"/>.</param>
        /// <returns>Returns number of records in the data-table.</returns>
        internal static long GetRowCount(IDataFileReadable readableFile)
        {
            bool isError = false;
            string errorMessage = "";
            long rowCount = 0;

            // A missing file or a failed read throws; otherwise the returned count comes straight
            // from the reader.
            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format(Resources.FileNotFound, readableFile.FileName);
                isError = true;
            }
            else if (Path.GetExtension(readableFile.FileName).Equals(Resources.ExtensionHashXLSX, StringComparison.InvariantCultureIgnoreCase))
            {
               
                    try
                    {
                        // For workbooks the count is taken for the sheet named by SheetName.
                        rowCount = OpenXmlManager.GetRowCount(readableFile.FileName, readableFile.SheetName, ref errorMessage);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorLoadingContent, ex.Message);
                        isError = true;
                    }
                
            }
            else
            {
                string sheetName = readableFile.SheetName;

                try
                {
                    // Text files are counted by lines through TextReader.GetFileLinesCount.
                    rowCount = TextReader.GetFileLinesCount(readableFile.FileName, ref errorMessage);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ErrorHead, Resources.ErrorGettingRecordCount, ex.Message);
                    isError = true;
                }
            }
            if (isError)
            {
                throw new Exception(errorMessage);
            }

            return rowCount;
        }

        /// <summary>
        /// Gets the count of data-table rows with data existing from specific data-file <see cref="IDataFilePageable.SheetName"/>.
        /// </summary>
        /// <param name="pageableFile">The dataFile object implements the interface <see cref="IDataFilePageable"/>.</param>
        /// <returns>Returns number of records in the data-table.</returns>
        internal static long GetRowCount(IDataFilePageable pageableFile, string columnName)
        {
            bool isError = false;
            string errorMessage = "";
            long rowCount = 0;
            // cmd starts as null so the finally block can tell whether it was created before
            // disposing it.
            OleDbCommand cmd = null;
            try
            {
                cmd = new OleDbCommand();
                // The command uses the object's existing connection; this method neither opens nor
                // closes it, so it must already be open.
                cmd.Connection = pageableFile.Connection;
                // Both the column name and the sheet name pass through EscapeIdentifier before
                // being placed into the query text.
                cmd.CommandText = string.Format(Resources.LoadMetadataRecordCountQuery, EscapeIdentifier(columnName), EscapeIdentifier(pageableFile.SheetName));
                // ExecuteScalar returns the first column of the first row; Convert.ToInt64 turns a
                // null result into 0.
                rowCount = Convert.ToInt64(cmd.ExecuteScalar());              
            }    
           
            catch (Exception ex)
            {
                isError = true;
                errorMessage = ex.Message;
            }
            finally
            {
                // The command is disposed on both success and failure; the connection it used
                // stays with pageableFile.
                if (cmd != null)
                {
                    cmd.Dispose();
                    cmd = null;
                }
            }

            if (isError)
            {
                throw new Exception(errorMessage);
            }
            return rowCount;
        }

        /// <summary>
        /// Escapes closing brackets in a name used as an identifier in a query.
        /// </summary>
        /// <param name="value">The identifier to escape.</param>
        /// <returns>Returns the escaped identifier.</returns>
        private static string EscapeIdentifier(string value)
        {
            // Doubling each "]" is the escape for names enclosed in square brackets, so "Sheet]1"
            // becomes "Sheet]]1"; null passes through unchanged.
            return value == null ? null : value.Replace("]", "]]");
        }
    }
}
