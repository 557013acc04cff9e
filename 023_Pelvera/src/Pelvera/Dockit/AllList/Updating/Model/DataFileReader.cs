/*
 * Loads tabular data from a file into the ContentTable of an IDataFileReadable or
 * IDataFilePageable object, and counts its rows. Each method picks a path by file name suffix.
 * Names ending in the string from co() are rejected with a fixed message. Names ending in the
 * string from Ә() are read through OpenXmlManager. Any other file is queried through OLE DB, using
 * a connection string from FileInfoFetcher that may also rewrite the sheet name written back to
 * the object. Fill reads the whole file in one call, while FillPage opens a connection and adapter
 * on the object at startIndex 0 and reuses them for later pages until closeConnection is true.
 * Most failures are gathered into one message and thrown as a plain Exception.
 */
using System;
using System.Data;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Xml.Xsl;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Data;
using Pelvera.DocKIT;
using Pelvera.Windows.Application.Logging;
using Pelvera.Common.AllListSettings;
using Pelvera.Common.PicklistBuilder;
using Pelvera.SharePoint.DMS.Filtration;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.TaskManager;
using Pelvera.SharePoint.Remoting.TaskExecution;
using Pelvera.Common.Settings;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>
    /// A helper class to read data files.
    /// </summary>
    internal static class DataFileReader
    {
        ///<summary>
        /// Fills the data file in a data table.
        ///</summary>
        ///<param name="readableFile">An instance of IDataFileReadable interface.</param>
        ///<returns>A bool value which specifies whether the data file has been filled successfully.</returns>
        internal static bool Fill(IDataFileReadable readableFile)
        {
            bool isDataFileLoaded = false;
            string errorMessage = "";
            string sheetName = readableFile.SheetName;
            OleDbDataAdapter adapter = null;

            if (!File.Exists(readableFile.FileName))
            {
                // The formatted message is not used on this path: a missing file makes Fill return
                // false without throwing, unlike the other failures below.
                errorMessage = string.Format(ListManagement.i.Ө(),
                                             readableFile.FileName);
                return false;
            }

            if (readableFile.FileName.EndsWith(ListManagement.i.co(), StringComparison.InvariantCultureIgnoreCase))
            {
                // isDataFileLoaded stays false, so this message reaches the throw at the end of
                // the method.
                errorMessage = ListManagement.i.cp();
            }
            else if (readableFile.FileName.EndsWith(ListManagement.i.Ә(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    readableFile.ContentTable = OpenXmlManager.
                        GetExtractedMetadataTable(readableFile.FileName,
                        sheetName,
                        ref errorMessage);

                    // OpenXmlManager reports problems through the ref message as well as by
                    // exceptions, so an empty message is the only sign of success.
                    if (String.IsNullOrEmpty(errorMessage))
                        isDataFileLoaded = true;
                }
                catch (Exception exp)
                {
                    // The exception text is appended to any message the call had already set,
                    // joined by the cq() text.
                    errorMessage = errorMessage + ListManagement.i.cq() +
                                   exp.Message;
                }
            }
            else
            {
                try
                {
                    // GenerateConnectionString takes the sheet name by ref, and the value it
                    // leaves is stored back so the query and later calls use it.
                    StringBuilder connectionString = new StringBuilder(FileInfoFetcher.GenerateConnectionString(readableFile.FileName, ref sheetName));
                    readableFile.SheetName = sheetName;

                    // Read metadata file.
                    adapter = new OleDbDataAdapter(
                            string.Format(ListManagement.i.cr(),
                                  readableFile.Fields, readableFile.SheetName, readableFile.FilterString),
                                  connectionString.ToString());

                    // An existing table is kept, so adapter.Fill adds rows to whatever it already
                    // holds. OldLookupDataFile.IsValidMetadataTable assigns a new table before
                    // calling Fill for that reason.
                    if (readableFile.ContentTable == null)
                    {
                        readableFile.ContentTable = new DataTable();
                    }

                    adapter.Fill(readableFile.ContentTable);
                    // Marks the loaded rows Unchanged, so the table does not later report them as
                    // Added.
                    readableFile.ContentTable.AcceptChanges();
                    isDataFileLoaded = true;
                }
                catch (Exception exp)
                {
                    errorMessage = errorMessage + exp.Message;
                    // Besides going into the thrown message, OLE DB failures are also written to
                    // the error log.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagement.i.cs(),
            ListManagement.i.ct(), exp.Message);
                }
                finally
                {
                    // The adapter is disposed on success and on failure. It was built from a
                    // connection string, so its Fill opens and closes its own connection and
                    // nothing stays open after this method.
                    if (adapter != null)
                    {
                        adapter.Dispose();
                        adapter = null;
                    }
                }
            }

            if (!isDataFileLoaded)
            {
                // Clearing the table leaves no partial result for the rejected suffix, an OpenXml
                // error message or an OLE DB exception.
                readableFile.ContentTable = null;

                throw new Exception(errorMessage);
            }
            return isDataFileLoaded;
        }

        ///<summary>
        /// Fills the data file in a data table in page by page.
        ///</summary>
        ///<param name="pageableFile">An instance of IDataFilePageable interface.</param>
        ///<param name="startIndex">The start index of record where page start should begin.</param>
        ///<param name="count">The count of records to be displayed in a page.</param>
        ///<param name="closeConnection">A value that specifies whether the connection/resource has to be closed afterwards.</param>
        ///<returns>A bool value which specifies whether the page has been filled successfully.</returns>
        internal static bool FillPage(IDataFilePageable pageableFile, int startIndex, int count, bool closeConnection)
        {
            string errorMessage = "";
            bool hasErrorsOccurred = false;

            // Setup runs only for the first page. Later calls skip the file checks and rely on the
            // Connection, Adapter and ContentTable stored on the object here.
            if (startIndex == 0)
            {
                if (!File.Exists(pageableFile.FileName))
                {
                    errorMessage = string.Format(ListManagement.i.Ө(),
                                                 pageableFile.FileName);
                    hasErrorsOccurred = true;
                }
                else if (pageableFile.FileName.EndsWith(ListManagement.i.co(), StringComparison.InvariantCultureIgnoreCase))
                {
                    errorMessage = ListManagement.i.cp();
                    hasErrorsOccurred = true;
                }
                else if (pageableFile.FileName.EndsWith(ListManagement.i.Ә(), StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // On the first page only, an extract is made with the arguments 1 and 1.
                        // The page rows are read further down.
                        pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName,
                            pageableFile.SheetName, 1, 1, ref errorMessage);
                        if (!String.IsNullOrEmpty(errorMessage))
                            hasErrorsOccurred = true;
                    }
                    catch (Exception exp)
                    {
                        errorMessage = errorMessage + ListManagement.i.cq() + exp.Message;
                        hasErrorsOccurred = true;
                    }
                }
                else
                {
                    string sheetName = pageableFile.SheetName;
                    try
                    {
                        StringBuilder connectionString = new StringBuilder(
                            FileInfoFetcher.GenerateConnectionString(pageableFile.FileName, ref sheetName));
                        pageableFile.SheetName = sheetName;

                        // The open connection is kept on the object and not disposed here. The
                        // adapter is bound to it, so later pages and GetRowCount(pageableFile,
                        // columnName) reuse it until CloseConnection.
                        pageableFile.Connection = new OleDbConnection(connectionString.ToString());
                        pageableFile.Connection.Open();
                        // Read metadata file.
                        pageableFile.Adapter = new OleDbDataAdapter(
                                string.Format(ListManagement.i.cr(),
                                      pageableFile.Fields, pageableFile.SheetName, pageableFile.FilterString),
                                      pageableFile.Connection);

                        if (pageableFile.ContentTable == null)
                        {
                            pageableFile.ContentTable = new DataTable();
                        }
                    }
                    catch (Exception exp)
                    {
                        errorMessage = errorMessage + exp.Message;
                        hasErrorsOccurred = true;
                    }
                }
            }
            // Files with this suffix are re-read on every page rather than through a held adapter.
            // The table's rows are cleared, and the table is then replaced by the returned one.
            if (pageableFile.FileName.EndsWith(ListManagement.i.Ә(), StringComparison.InvariantCultureIgnoreCase))
            {
                pageableFile.ContentTable.Rows.Clear();
                // The reader is passed startIndex + 2, while the OLE DB path uses startIndex as
                // is. For example, a page at record 0 asks for position 2, and a page at record 50
                // asks for 52.
                pageableFile.ContentTable = OpenXmlManager.GetExtractedMetadataTable(pageableFile.FileName,
                    pageableFile.SheetName, startIndex + 2, count, ref errorMessage);
                if (!String.IsNullOrEmpty(errorMessage))
                    hasErrorsOccurred = true;
            }
            else if (!hasErrorsOccurred)
            {
                // If any of the three objects is null, for example on a later page after
                // CloseConnection, nothing is read and the method still returns true.
                if (pageableFile.Connection != null &&
                    pageableFile.Adapter != null && pageableFile.ContentTable != null)
                {
                    pageableFile.ContentTable.Rows.Clear();
                    // Skips startIndex records and adds up to count. With 100 and 50 it loads the
                    // records numbered 100 to 149, counting from 0.
                    pageableFile.Adapter.Fill(startIndex, count, pageableFile.ContentTable);
                }
            }
            // Closing comes before the error throw, so a failed first page with closeConnection
            // true still releases the connection.
            if (closeConnection)
            {
                pageableFile.CloseConnection();
            }

            if (hasErrorsOccurred)
            {
                throw new Exception(errorMessage);
            }

            return !hasErrorsOccurred;
        }

        ///<summary>
        /// Gets the total row count of the file.
        ///</summary>
        ///<param name="readableFile">An instance of IDataFileReadable interface.</param>
        ///<returns>A long value that specifies the total row count in the file.</returns>
        internal static long GetRowCount(IDataFileReadable readableFile)
        {
            // This overload opens and closes its own connection, unlike the pageable overload,
            // which borrows the object's connection.
            OleDbConnection connection = null;
            bool hasErrorsOccurred = false;
            string errorMessage = "";
            long totalCount = 0;

            if (!File.Exists(readableFile.FileName))
            {
                errorMessage = string.Format(ListManagement.i.Ө(),
                                             readableFile.FileName);
                hasErrorsOccurred = true;
            }
            else if (readableFile.FileName.EndsWith(ListManagement.i.Ә(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    totalCount = OpenXmlManager.GetRowCount(readableFile.FileName, readableFile.SheetName, ref errorMessage);
                    if (!String.IsNullOrEmpty(errorMessage))
                        hasErrorsOccurred = true;
                }
                catch (Exception exp)
                {
                    hasErrorsOccurred = true;
                    errorMessage = exp.Message;
                }

            }
            else
            {
                string sheetName = readableFile.SheetName;
                try
                {
                    StringBuilder connectionString = new StringBuilder(FileInfoFetcher.GenerateConnectionString(readableFile.FileName, ref sheetName));
                    // The sheet name resolved by GenerateConnectionString is stored back before it
                    // is formatted into the count query.
                    readableFile.SheetName = sheetName;
                    connection = new OleDbConnection(connectionString.ToString());
                    connection.Open();
                    totalCount = 0;

                    OleDbCommand count = new OleDbCommand();
                    count.Connection = connection;
                    count.CommandText = string.Format(ListManagement.i.ө(),
                         readableFile.SheetName);
                    // ExecuteScalar returns the first column of the first row, which
                    // Convert.ToInt64 turns into the count.
                    totalCount = Convert.ToInt64(count.ExecuteScalar());
                    count.Dispose();
                }
                catch (Exception exp)
                {
                    errorMessage = errorMessage + exp.Message;
                    hasErrorsOccurred = true;
                }
                finally
                {
                    // The connection is closed and disposed whether or not the count succeeded.
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                        connection = null;
                    }
                }
            }

            if (hasErrorsOccurred)
            {
                throw new Exception(errorMessage);
            }

            return totalCount;
        }

        ///<summary>
        /// Gets the total row count of the file.
        ///</summary>
        ///<param name="pageableFile">An instance of IDataFilePageable interface.</param>
        ///<param name="columnName">The column name whose data has to be fetched.</param>
        ///<returns>A long value that specifies the total row count of the file.</returns>
        internal static long GetRowCount(IDataFilePageable pageableFile, string columnName)
        {
            bool hasErrorsOccurred = false;
            string errorMessage = "";
            long totalCount = 0;
            OleDbCommand count = null;

            // There is no File.Exists check here, since this overload expects a file already
            // opened by FillPage.
            if (pageableFile.FileName.EndsWith(ListManagement.i.Ә(), StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    totalCount = OpenXmlManager.GetRowCount(pageableFile.FileName, pageableFile.SheetName,
                                                           ref errorMessage);
                    if (!String.IsNullOrEmpty(errorMessage))
                        hasErrorsOccurred = true;
                }
                catch (Exception exp)
                {
                    hasErrorsOccurred = true;
                    errorMessage = exp.Message;
                }
            }
            else
            {
                try
                {
                    count = new OleDbCommand();
                    // The command borrows pageableFile.Connection, so this call must come after
                    // FillPage with startIndex 0 and before CloseConnection. IsValidMetadataTable
                    // calls them in that order. With a null connection, ExecuteScalar throws and
                    // its message is rethrown below.
                    count.Connection = pageableFile.Connection;
                    // The query text comes from ә(), formatted with the column name and the sheet
                    // name.
                    count.CommandText = string.Format(ListManagement.i.ә(),
                       columnName, pageableFile.SheetName);
                    totalCount = Convert.ToInt64(count.ExecuteScalar());
                }
                catch (Exception exp)
                {
                    hasErrorsOccurred = true;
                    errorMessage = exp.Message;
                }
                finally
                {
                    // Only the command is disposed, and the shared connection stays open for the
                    // caller to close.
                    if (count != null)
                    {
                        count.Dispose();
                        count = null;
                    }
                }
            }

            if (hasErrorsOccurred)
            {
                throw new Exception(errorMessage);
            }

            return totalCount;
        }
    }
}
