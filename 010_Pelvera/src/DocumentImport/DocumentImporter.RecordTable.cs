/*
 * Keeps an in-memory table of per-file records, filled from a log file through OLE DB and updated
 * as files are processed. CreateRecordTable builds sourceRows with four string columns and a
 * two-column key. It must run before LoadRecordsFromFile, which fills into that table, and before
 * SaveRecord, which does nothing while the table is null. Each failure is logged and swallowed
 * rather than thrown.
 */
using System;
using System.IO;
using System.Data;
using System.Data.OleDb;
using Logging;
using ResourceStrings = Resources.ResourceStrings;

namespace DocumentImport
{
    public partial class DocumentImporter
    {
        /*This function Creates Temp Table, which will be having structure as same as Log file*/
        private void CreateRecordTable()
        {
            try
            {
                // Replaces any earlier table, so records loaded or saved before this call are
                // dropped.
                sourceRows = new DataTable();

                sourceRows.Columns.Add(new DataColumn(ResourceStrings.bty(), typeof(string)));
                sourceRows.Columns.Add(new DataColumn(ResourceStrings.btz(), typeof(string)));
                sourceRows.Columns.Add(new DataColumn(ResourceStrings.bua(), typeof(string)));
                sourceRows.Columns.Add(new DataColumn(ResourceStrings.aqi(), typeof(string)));

                // Composite key of bty and aqi; Rows.Find takes its values in this order.
                sourceRows.PrimaryKey = new DataColumn[2] { sourceRows.Columns[ResourceStrings.bty()], sourceRows.Columns[ResourceStrings.aqi()] };
            }
            catch (Exception Ex)
            {
                // A failure is logged only, which leaves sourceRows possibly without its key.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bue(), Ex.Message);
            }
        }

        /* This function Adds modified datas to Temp Table */
        public void SaveRecord(string dtFilepath, string dtColumnName, DateTime dtModifiedDateandTime, string dtETag)
        {
            DataRow drFoundRow = null;
            try
            {
                if (sourceRows != null)
                {
                    // Looks up the key as (file path, column name) in key order; a match means
                    // this pair was recorded before.
                    drFoundRow = sourceRows.Rows.Find(new object[] { dtFilepath, dtColumnName });
                    //-- if TempLog Table does not contain the data for this file --//
                    if (drFoundRow == null)
                    {
                        // CurDataRow is a shared field that ends up holding the row last saved.
                        CurDataRow = sourceRows.NewRow();
                        CurDataRow[ResourceStrings.bty()] = dtFilepath;
                        // Stored as universal time text in the asc format, so readings taken on
                        // machines in different time zones compare as equal.
                        CurDataRow[ResourceStrings.btz()] = dtModifiedDateandTime.ToUniversalTime().ToString(ResourceStrings.asc());
                        CurDataRow[ResourceStrings.aqi()] = dtColumnName;
                        CurDataRow[ResourceStrings.bua()] = dtETag; //-- Modified ETag --//

                        sourceRows.Rows.Add(CurDataRow);
                        // AcceptChanges marks the row unchanged straight away, so the table
                        // carries no pending edits.
                        sourceRows.AcceptChanges();
                    }
                    else
                    {
                        // For an existing pair, only the time and the ETag are rewritten; the key
                        // columns stay as they are.
                        CurDataRow = drFoundRow;
                        CurDataRow[ResourceStrings.btz()] = dtModifiedDateandTime.ToUniversalTime().ToString(ResourceStrings.asc());
                        CurDataRow[ResourceStrings.bua()] = dtETag;
                        sourceRows.AcceptChanges();
                    }
                }
            }
            catch (Exception Ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.bud(), Ex.Message);
            }
        }

        //private Function::This function loads Log File from file //
        private bool LoadRecordsFromFile(string strLogFilePath)
        {
            //-- If Log file not exists then return it as false--//
            if (!File.Exists(strLogFilePath))
            {
                return false;
            }

            // The OLE DB connection uses historyFolderPath as its folder, and only the file name
            // goes into the query, so the log is read from that folder whatever directory
            // strLogFilePath names.
            string strConnectionString = ResourceStrings.btv();
            string strConnection = ResourceStrings.btw() + historyFolderPath + ResourceStrings.λ() + strConnectionString;

            //Gets the file name of the log file//
            string strLogFileName = strLogFilePath.Substring(strLogFilePath.LastIndexOf(ResourceStrings.ο()) + 1);

            OleDbDataAdapter OleFillData = null;

            try
            {
                // The ayp query text is formatted with the file name as its only argument.
                OleFillData = new OleDbDataAdapter(string.Format(ResourceStrings.ayp(), strLogFileName), strConnection);

                //-- Fills the existing log file to the table --//
                OleFillData.Fill(sourceRows);
                // Fill matches rows on the table's primary key, so loaded rows with keys already
                // present update those rows instead of adding duplicates.
                sourceRows.AcceptChanges();
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.buc(), ex.Message);
                // Any read failure is logged and reported as false; rows filled before the failure
                // stay in the table.
                return false;
            }
            finally
            {
                if (OleFillData != null)
                {
                    // Disposed in finally so that the adapter is released on both the success and
                    // the failure path.
                    OleFillData.Dispose();
                    OleFillData = null;
                }
            }
            return true;
        }
    }
}
