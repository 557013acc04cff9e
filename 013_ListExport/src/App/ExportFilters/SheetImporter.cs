/*
 * Loads a worksheet into a reader object's ContentTable in one of three ways: the whole sheet, one
 * page at a time, or only a row count. File names ending in the Open XML extension go through
 * SheetReader. All other files go through an OLE DB connection string from
 * ExportHostModel.ConnectionBuilder, which may rewrite the sheet name, and that name is then
 * stored back on the reader. LoadPage keeps its OLE DB connection and adapter on the reader
 * between calls. CountFilteredRows queries over the reader's Connection, which in this file only
 * LoadPage sets. Failures are logged, and callers see them as a plain Exception carrying the
 * gathered message.
 */
using System;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Text;
using ListExport;
using Properties = Pelvera.SPListX.Exporting.Properties;

namespace App.ExportFilters
{
    internal static class SheetImporter
    {
        /// <summary>
        /// Reads the whole sheet in one pass. It returns false, without throwing, only when the
        /// file does not exist, and returns true on success. Any other failure clears ContentTable
        /// and throws. Here TemplateException is set to true on success, which is the opposite of
        /// how the other methods in this class use it.
        /// </summary>
        internal static bool LoadSheet(ISheetReader OleDbDataExport)
        {
            bool TemplateException = false;
            string exceptionMessage = "";
            OleDbDataAdapter xlsAdapter = null;
            if (!File.Exists(OleDbDataExport.FileName))
            {

                exceptionMessage = string.Format(Properties.Resources.ExcelFileNotFound, OleDbDataExport.FileName);
                return false;
            }
            string sheetName = OleDbDataExport.SheetName;
            try
            {
                // This extension test ignores case, while LoadPage and CountRows use
                // case-sensitive matches. A file whose extension differs only in case can
                // therefore take different paths in those methods.
                if (!OleDbDataExport.FileName.EndsWith(Properties.Resources.OpenXmlFileExtension, StringComparison.InvariantCultureIgnoreCase))
                {
                    // GetConnectionString takes the sheet name by ref and may change it. The next
                    // line stores the result, so the query text and later calls all use the same
                    // name.
                    StringBuilder xlsConnectionSTR = new StringBuilder(ExportHostModel.ConnectionBuilder.GetConnectionString(OleDbDataExport.FileName, ref sheetName));
                    OleDbDataExport.SheetName = sheetName;
                    xlsAdapter = new OleDbDataAdapter(string.Format(Properties.Resources.ExcelFileFormatSheetName, OleDbDataExport.SheetName), xlsConnectionSTR.ToString());
                    // An existing table is reused, so Fill loads into whatever rows and columns it
                    // already holds rather than into a fresh table.
                    if (OleDbDataExport.ContentTable == null)
                    {
                        OleDbDataExport.ContentTable = new DataTable();
                    }
                    xlsAdapter.Fill(OleDbDataExport.ContentTable);
                    // AcceptChanges marks the loaded rows as Unchanged, so later code that checks
                    // row state does not see them as pending additions.
                    OleDbDataExport.ContentTable.AcceptChanges();
                    // The column is looked up by name. If the sheet has no such column, the
                    // indexer returns null, and the resulting NullReferenceException is caught
                    // below, making the load fail.
                    OleDbDataExport.ContentTable.Columns[Properties.Resources.ExcelFileColumnContentType].AutoIncrement = false;
                }
                else
                {
                    // On this path the table is replaced rather than filled. GetDataTable may
                    // write to exceptionMessage, but only a thrown exception counts as failure
                    // here.
                    OleDbDataExport.ContentTable = SheetReader.GetDataTable(OleDbDataExport.FileName, sheetName, ref exceptionMessage);
                }
                TemplateException = true;
            }
            catch (Exception ex)
            {
                // The caught message is appended after any text already gathered, joined by a
                // string-table entry, so the exception thrown below carries both.
                exceptionMessage = string.Concat(exceptionMessage, StringTable.ReadStringAt13914Len2(), ex.Message);
                Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ExcelFileProcessingData, Properties.Resources.ExceptionText, ex.Message);
            }
            finally
            {
                // The adapter is disposed on every outcome. The Open XML path never creates one,
                // so it is still null and nothing happens here.
                if (xlsAdapter != null)
                {
                    xlsAdapter.Dispose();
                    xlsAdapter = null;
                }
            }
            // Setting ContentTable to null before throwing means a failed load does not leave a
            // partly filled table on the reader.
            if (!TemplateException)
            {
                OleDbDataExport.ContentTable = null;
                throw new Exception(exceptionMessage);
            }
            return TemplateException;
        }

        /// <summary>
        /// Loads one page into ContentTable. ColIndex 0 marks the first call, which checks the file
        /// and sets up the source; later calls reuse what that call stored on the reader. Here
        /// TemplateException means failure. Any setup failure throws, and every other outcome
        /// returns true.
        /// </summary>
        internal static bool LoadPage(IPagedSheetReader OleDbDataExport, int ColIndex, int RowIndex, bool closeConnection)
        {
            string exceptionMessage = "";
            bool TemplateException = false;
            if (ColIndex == 0)
            {
                if (!File.Exists(OleDbDataExport.FileName))
                {
                    exceptionMessage = string.Format(Properties.Resources.ExcelFileNotFound, OleDbDataExport.FileName);
                    TemplateException = true;
                }
                else if (System.IO.Path.GetExtension(OleDbDataExport.FileName).Equals(Properties.Resources.OpenXmlFileExtension))
                {
                    try
                    {
                        OleDbDataExport.ContentTable = SheetReader.GetDataTable(OleDbDataExport.FileName, OleDbDataExport.SheetName, ref exceptionMessage);
                    }
                    catch (Exception ex)
                    {
                        // The error is only logged. exceptionMessage keeps whatever GetDataTable
                        // wrote through its ref argument, possibly nothing, and that is what the
                        // thrown exception carries.
                        Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ExcelFileProcessingData, Properties.Resources.ExcelFileReadCawt, ex.Message);
                        TemplateException = true;
                    }
                }
                else
                {
                    StringBuilder xlsConnectionSTR;
                    string sheetName = OleDbDataExport.SheetName;
                    try
                    {
                        xlsConnectionSTR = new StringBuilder(ExportHostModel.ConnectionBuilder.GetConnectionString(OleDbDataExport.FileName, ref sheetName));
                        OleDbDataExport.SheetName = sheetName;
                        // The open connection and the adapter built on it are stored on the
                        // reader. Later pages and CountFilteredRows use them without reconnecting.
                        OleDbDataExport.Connection = new OleDbConnection(xlsConnectionSTR.ToString());
                        OleDbDataExport.Connection.Open();
                        OleDbDataExport.Adapter = new OleDbDataAdapter(string.Format(Properties.Resources.ExcelFileFormatSheetName, OleDbDataExport.SheetName), OleDbDataExport.Connection);
                        if (OleDbDataExport.ContentTable == null)
                        {
                            OleDbDataExport.ContentTable = new DataTable();
                        }
                    }
                    catch (Exception ex)
                    {
                        Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ExcelFileProcessingData, Properties.Resources.ExcelFileReadData, ex.Message);
                        TemplateException = true;
                    }
                }
            }
            // On the OLE DB path, ColIndex is the zero-based start record and RowIndex the maximum
            // record count, so ColIndex 200 and RowIndex 100 load records 200 to 299. Rows are
            // cleared first so the table holds only this page. An exception from Fill is not
            // caught here: it reaches the caller directly, and the closeConnection step does not
            // run.
            if (!TemplateException && OleDbDataExport.Connection != null && OleDbDataExport.Adapter != null && OleDbDataExport.ContentTable != null)
            {
                OleDbDataExport.ContentTable.Rows.Clear();
                OleDbDataExport.Adapter.Fill(ColIndex, RowIndex, new DataTable[] { OleDbDataExport.ContentTable });
            }
            else if (!TemplateException && OleDbDataExport.FileName.EndsWith(Properties.Resources.OpenXmlFileExtension))
            {
                OleDbDataExport.ContentTable.Rows.Clear();
                // Traces of the two adjustments, where the value passed on is ColIndex plus one.
                // With RowIndex 1, ColIndex 5 becomes 6 and GetDataTable gets 7 and 1. With
                // RowIndex 100, ColIndex 0 becomes 1 and ColIndex 200 becomes 201, so GetDataTable
                // gets 2 or 202 with 100. ColIndex 0 with RowIndex 1 stays at 1, because the
                // second test sees the already incremented value.
                if (RowIndex == 1)
                {
                    ColIndex = ColIndex + 1;
                }
                if (ColIndex == 0 || RowIndex > 1)
                {
                    ColIndex = ColIndex + 1;
                }
                if (RowIndex > 1)
                {
                    // When the shifted start is 1, the columns are cleared and a read with 1 and 1
                    // runs first. The page read on the next line then replaces ContentTable.
                    if (ColIndex == 1)
                    {
                        OleDbDataExport.ContentTable.Columns.Clear();
                        OleDbDataExport.ContentTable = SheetReader.GetDataTable(OleDbDataExport.FileName, OleDbDataExport.SheetName, 1, 1, ref exceptionMessage);
                    }
                    OleDbDataExport.ContentTable = SheetReader.GetDataTable(OleDbDataExport.FileName, OleDbDataExport.SheetName, ColIndex + 1, RowIndex, ref exceptionMessage);
                }
                else
                {
                    OleDbDataExport.ContentTable = SheetReader.GetDataTable(OleDbDataExport.FileName, OleDbDataExport.SheetName, ColIndex + 1, RowIndex, ref exceptionMessage);
                }
            }
            // The close request runs before the failure check, so it also happens when setup
            // failed.
            if (closeConnection)
            {
                OleDbDataExport.CloseConnection();
            }
            if (TemplateException)
            {
                throw new Exception(exceptionMessage);
            }
            return !TemplateException;
        }

        /// <summary>
        /// Returns the sheet's row count without loading any rows. The Open XML path asks
        /// SheetReader.GetRows. The OLE DB path opens a connection of its own and runs the count
        /// query from resources. TemplateException means failure, and any failure throws.
        /// </summary>
        internal static long CountRows(ISheetReader OleDbDataExport)
        {
            OleDbConnection sheetConnection = null;
            OleDbCommand sheetCommand = null;
            bool TemplateException = false;
            string exceptionMessage = "";
            long ringBond = 0;

            if (!File.Exists(OleDbDataExport.FileName))
            {
                exceptionMessage = string.Format(Properties.Resources.ExcelFileNotFound, OleDbDataExport.FileName);
                TemplateException = true;
            }
            else if (System.IO.Path.GetExtension(OleDbDataExport.FileName).Equals(Properties.Resources.OpenXmlFileExtension))
            {
                try
                {
                    ringBond = SheetReader.GetRows(OleDbDataExport.FileName, OleDbDataExport.SheetName, ref exceptionMessage);
                }
                catch (Exception ex)
                {
                    Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ExcelFileProcessingData, Properties.Resources.ExcelFileReadCawt, ex.Message);
                    TemplateException = true;
                }
            }
            else
            {
                StringBuilder sheetConnectionSTR;
                string sheetName = OleDbDataExport.SheetName;
                try
                {

                    sheetConnectionSTR = new StringBuilder(ExportHostModel.ConnectionBuilder.GetConnectionString(OleDbDataExport.FileName, ref sheetName));
                    OleDbDataExport.SheetName = sheetName;
                    sheetConnection = new OleDbConnection(sheetConnectionSTR.ToString());
                    sheetConnection.Open();
                    ringBond = 0;
                    sheetCommand = new OleDbCommand();
                    sheetCommand.Connection = sheetConnection;
                    sheetCommand.CommandText = string.Format(Properties.Resources.ExcelFileGetExcelRecordCount, OleDbDataExport.SheetName);
                    // Convert.ToInt64 turns a null scalar into 0 and widens or converts numeric
                    // results, such as int or double, to long.
                    ringBond = Convert.ToInt64(sheetCommand.ExecuteScalar());
                    sheetCommand.Dispose();
                    sheetCommand = null;
                }
                catch (Exception ex)
                {
                    // The detail goes only to the log. This branch never sets exceptionMessage, so
                    // the exception thrown below carries an empty message.
                    Diagnostics.LogProvider.GetInstance().WriteToLog(Properties.Resources.ExcelFileProcessingData, Properties.Resources.ExcelFileGetExcelRecord, ex.Message);
                    TemplateException = true;
                }
                finally
                {
                    // The connection is closed and disposed on every outcome, because, unlike in
                    // LoadPage, it is not kept on the reader.
                    if (sheetConnection != null)
                    {
                        sheetConnection.Close();
                        sheetConnection.Dispose();
                        sheetConnection = null;
                    }
                }
            }
            if (TemplateException)
            {
                throw new Exception(exceptionMessage);
            }
            return ringBond;
        }

        /// <summary>
        /// Counts rows with a query built from the ExcelFileSelectCommand resource, stringElement
        /// and the sheet name, run over the reader's stored Connection. That connection must
        /// already be open, as it is after LoadPage with ColIndex 0 on the OLE DB path. Otherwise
        /// ExecuteScalar throws, and its message is rethrown.
        /// </summary>
        internal static long CountFilteredRows(IPagedSheetReader OleDbDataExport, string stringElement)
        {
            bool TemplateException = false;
            string exceptionMessage = "";
            long ringBond = 0;
            OleDbCommand sheetCommand = null;
            try
            {
                sheetCommand = new OleDbCommand();
                sheetCommand.Connection = OleDbDataExport.Connection;
                sheetCommand.CommandText = string.Format(Properties.Resources.ExcelFileSelectCommand, stringElement, OleDbDataExport.SheetName);
                ringBond = Convert.ToInt64(sheetCommand.ExecuteScalar());
            }
            catch (Exception ex)
            {
                // Only the message is kept. It is rethrown as a plain Exception, so the caller
                // loses the original exception type and stack trace.
                TemplateException = true;
                exceptionMessage = ex.Message;
            }
            finally
            {
                // The command is disposed here. The connection belongs to the reader and stays
                // open.
                if (sheetCommand != null)
                {
                    sheetCommand.Dispose();
                    sheetCommand = null;
                }
            }
            if (TemplateException)
            {
                throw new Exception(exceptionMessage);
            }
            return ringBond;
        }
    }
}
