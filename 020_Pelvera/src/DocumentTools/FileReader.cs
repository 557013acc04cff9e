/*
 * Static helpers that load tabular data from the file named by a source object into that object's
 * DataTable. Files ending in .xlsx go through OpenXmlManager, and all other files go through OLE
 * DB with a connection string from MetadataFileHelper. For paging, FillPage with start index 0
 * opens a connection and adapter and stores them on the data source, and later pages reuse them.
 * CountColumnValues needs that stored connection, while CountRows opens its own. Every failure
 * surfaces as a thrown Exception carrying the cause's message.
 */
using System;
using System.IO;
using System.Data;
using System.Text;
using System.Data.OleDb;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Data;
using ActivityViews;

namespace DocumentTools
{
    public class FileReader
    {
        #region Methods - Public - Static

        /// <summary>
        /// Loads all selected rows in one pass and never returns false: every failure sets
        /// ContentTable to null and throws, so a caller only needs try/catch.
        /// </summary>
        public static bool ReadFile(ISpreadsheetSource source)
        {
            bool success = false;
            string error = "";

            OleDbDataAdapter adapter = null;

            if (!File.Exists(source.FileName))
            {
                error = string.Format("Unable to locate / access {0}", source.FileName);
                source.ContentTable = null;
                throw new Exception(error);
            }

            // The extension test ignores case, so "DATA.XLSX" takes this branch; an empty error
            // string after the call is taken as success.
            if (source.FileName.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                source.ContentTable = OpenXmlManager.GetExtractedMetadataTable(source.FileName,
                                                                               source.SheetName,
                                                                               ref error);

                if (String.IsNullOrEmpty(error))
                    success = true;
            }
            else
            {
                StringBuilder ConnectionString;
                string sheetName = source.SheetName;

                try
                {
                    // The helper may adjust the sheet name through its ref argument, and the
                    // adjusted value is written back so the query and later calls use the same
                    // name.
                    ConnectionString = new StringBuilder(MetadataFileHelper.BuildTextConnectionString(source.FileName, ref sheetName));
                    source.SheetName = sheetName;

                    // Fields and FilterString are inserted as-is: Fields "[Name]", SheetName
                    // "data.csv" and FilterString "WHERE [Id] > 5" give "Select [Name] from
                    // [data.csv] WHERE [Id] > 5".
                    adapter = new OleDbDataAdapter(String.Format("Select {0} from [{1}] {2}",
                                                   source.Fields,
                                                   source.SheetName,
                                                   source.FilterString
                                                  ), ConnectionString.ToString());

                    if (source.ContentTable == null)
                        source.ContentTable = new DataTable();

                    adapter.Fill(source.ContentTable);
                    // Marks the loaded rows Unchanged so later edits can be told apart from the
                    // load.
                    source.ContentTable.AcceptChanges();

                    success = true;
                }
                catch (Exception ex)
                {
                    error += ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("FileReader", "ReadFile", ex.Message);
                }
                finally
                {
                    if (adapter != null)
                    {
                        adapter.Dispose();
                        adapter = null;
                    }
                }
            }

            if (!success)
            {
                source.ContentTable = null;
                throw new Exception(error);
            }

            return success;
        }

        /// <summary>
        /// Serves one page of rows per call; it returns true or throws.
        /// </summary>
        public static bool FillPage(IPagedDataSource dataSource, int iStartIndex, int iMaxRecords, bool disconnectWhenDone)
        {
            string error = "";
            bool hasError = false;

            // Non-zero start indexes skip all setup, so if no connection and adapter were stored
            // earlier, nothing is filled and the call still returns true.
            if (iStartIndex == 0)
            {
                if (!File.Exists(dataSource.FileName))
                {
                    error = string.Format("Unable to locate / access {0}", dataSource.FileName);
                    hasError = true;
                }
                else if (dataSource.FileName.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                {
                    // This branch sets only ContentTable, so the paged fill below runs only if
                    // Connection and Adapter were already set on dataSource.
                    dataSource.ContentTable = OpenXmlManager.GetExtractedMetadataTable(dataSource.FileName,
                                                                                       dataSource.SheetName,
                                                                                       ref error);
                    if (!String.IsNullOrEmpty(error))
                        hasError = true;
                }
                else
                {
                    StringBuilder ConnectionString;
                    string sheetName = dataSource.SheetName;

                    try
                    {
                        ConnectionString = new StringBuilder(MetadataFileHelper.BuildTextConnectionString(dataSource.FileName, ref sheetName));
                        dataSource.SheetName = sheetName;

                        // The connection stays open after return unless disconnectWhenDone is set,
                        // so it can serve later pages and CountColumnValues.
                        dataSource.Connection = new OleDbConnection(ConnectionString.ToString());
                        dataSource.Connection.Open();

                        dataSource.Adapter = new OleDbDataAdapter(String.Format("Select {0} from [{1}] {2}",
                                                                                dataSource.Fields,
                                                                                dataSource.SheetName,
                                                                                dataSource.FilterString
                                                                               ),
                                                                  dataSource.Connection);

                        if (dataSource.ContentTable == null)
                            dataSource.ContentTable = new DataTable();
                    }
                    catch (Exception ex)
                    {
                        error += ex.Message;
                        hasError = true;
                    }
                }
            }

            if (!hasError && dataSource.Connection != null && dataSource.Adapter != null && dataSource.ContentTable != null)
            {
                // Clearing first leaves only the requested page: iStartIndex 100 and iMaxRecords
                // 50 give zero-based records 100 through 149, or fewer at the end of the data.
                dataSource.ContentTable.Rows.Clear();
                dataSource.Adapter.Fill(iStartIndex, iMaxRecords, new DataTable[] { dataSource.ContentTable });
            }

            // Runs before any error is thrown, so a failed first page can still release the
            // connection when asked.
            if (disconnectWhenDone)
            {
                dataSource.CloseConnection();
            }

            if (hasError == true)
                throw new Exception(error);

            return (!hasError);
        }

        /// <summary>
        /// Uses a short-lived connection of its own, closed in the finally block, so it neither
        /// needs nor disturbs a paging connection.
        /// </summary>
        public static long CountRows(ISpreadsheetSource source)
        {
            OleDbConnection cnOLEDB = null;
            OleDbCommand cmdOLEDB = null;

            bool hasError = false;
            string error = "";

            long TotalRecords = 0;

            if (!File.Exists(source.FileName))
            {
                error = string.Format("Unable to locate / access {0}", source.FileName);
                hasError = true;
            }
            else
            {
                StringBuilder ConnectionString;
                string sheetName = source.SheetName;

                try
                {
                    ConnectionString = new StringBuilder(MetadataFileHelper.BuildTextConnectionString(source.FileName, ref sheetName));
                    source.SheetName = sheetName;

                    cnOLEDB = new OleDbConnection(ConnectionString.ToString());

                    cnOLEDB.Open();

                    TotalRecords = 0;

                    cmdOLEDB = new OleDbCommand();
                    cmdOLEDB.Connection = cnOLEDB;
                    // Counts every row of the sheet; FilterString is not applied, so the total can
                    // exceed the rows a filtered ReadFile or FillPage returns.
                    cmdOLEDB.CommandText = string.Format("SELECT count(*) from [{0}]", source.SheetName);

                    TotalRecords = Convert.ToInt64(cmdOLEDB.ExecuteScalar());

                    cmdOLEDB.Dispose();
                    cmdOLEDB = null;
                }
                catch (Exception ex)
                {
                    error += ex.Message;
                    hasError = true;
                }
                finally
                {
                    if (cnOLEDB != null)
                    {
                        cnOLEDB.Close();
                        cnOLEDB.Dispose();
                        cnOLEDB = null;
                    }
                }
            }

            if (hasError == true)
                throw new Exception(error);

            return TotalRecords;
        }

        /// <summary>
        /// Reuses dataSource.Connection, which must already be open, as left by a FillPage call
        /// with iStartIndex 0 and without disconnectWhenDone.
        /// </summary>
        public static long CountColumnValues(IPagedDataSource dataSource, string column)
        {
            bool hasError = false;
            string error = "";

            long TotalRecords = 0;

            OleDbCommand cmdOLEDB = null;

            try
            {
                cmdOLEDB = new OleDbCommand();
                cmdOLEDB.Connection = dataSource.Connection;

                // COUNT over a column counts only non-null values, so this can be lower than
                // CountRows for the same sheet.
                cmdOLEDB.CommandText = string.Format("SELECT count([{0}]) from [{1}]", column, dataSource.SheetName);

                TotalRecords = Convert.ToInt64(cmdOLEDB.ExecuteScalar());
            }
            catch (Exception ex)
            {
                hasError = true;
                error = ex.Message;
            }
            finally
            {
                if (cmdOLEDB != null)
                {
                    cmdOLEDB.Dispose();
                    cmdOLEDB = null;
                }
            }

            if (hasError == true)
                throw new Exception(error);

            return TotalRecords;
        }
        #endregion
    }
}
