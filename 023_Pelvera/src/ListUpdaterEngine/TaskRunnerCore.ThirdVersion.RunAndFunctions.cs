/*
 * Runs the per-task steps of a list update. These steps read configured folder and file metadata
 * into one-row tables, load batch items from a sheet, connect to a remote list and build its
 * reader, and feed mapped destination columns into a new item processor that caches each field
 * locally. ReadMetadata fills fm, which PrepareItemProcessor later passes to the processor along
 * with the file and folder column lists it collects. ku evaluates a table of text and date
 * functions against a source row through EvaluateFunction and GetLookupValue; these share
 * rowErrors so that each row's errors reach PropertiesTable. Most failures are logged and counted,
 * or turned into status text, instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Net;
using System.Web.Services.Protocols;
using System.Globalization;
using System.IO;
using Pelvera.DocKIT.AllList.Updating.Model;

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {

    #region Methods

        /// <summary>
        /// Builds one one-row table for folder metadata and one for file metadata, each with a
        /// column per configured entry, named after the entry and holding its value. It then lists
        /// all their columns in fm, folder columns first. If anything throws, it logs, raises
        /// taskErrorCount and returns false. For example, two entries in one set with the same name
        /// make Columns.Add reject the duplicate.
        /// </summary>
        private bool ReadMetadata()
        {
            System.Data.DataColumn dc = null;
            System.Data.DataRow dr;
            try
            {
                // fm and both tables are replaced on every call. fm is filled only after both
                // tables are complete, so a failure in either loop leaves it empty.
                fm = new List<DataColumn>(); 
                this._folderMetadataTable = new System.Data.DataTable();
                this._fileMetadataTable = new System.Data.DataTable();

                dc = null;

                dr = _folderMetadataTable.NewRow();

                foreach (FolderMetadata folderColumn in _taskSettings.FolderMetadataColumns)
                {
                    dc = new System.Data.DataColumn();
                    dc.ColumnName = folderColumn.ColumnName;
                    _folderMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = folderColumn.Value;

                }
                // The row is added only when at least one column was configured, so an empty
                // configuration gives a table with no columns and no rows.
                if (_taskSettings.FolderMetadataColumns != null && _taskSettings.FolderMetadataColumns.Count > 0)
                {
                    _folderMetadataTable.Rows.Add(dr);
                }


                dr = _fileMetadataTable.NewRow();
                foreach (FileMetadata fileColumn in _taskSettings.FileMetadataColumns)
                {
                    dc = new System.Data.DataColumn();
                    dc.ColumnName = fileColumn.ColumnName;
                    _fileMetadataTable.Columns.Add(dc);
                    dr[dc.ColumnName] = fileColumn.Value;
                }
                if (_taskSettings.FileMetadataColumns != null && _taskSettings.FileMetadataColumns.Count > 0)
                {
                    _fileMetadataTable.Rows.Add(dr);

                }

                // fm holds the same DataColumn objects as the two tables. A name that appears in
                // both the folder and the file set is listed twice in fm.
                foreach (DataColumn dtc in _folderMetadataTable.Columns)
                {
                    fm.Add(dtc);

                }
                foreach (DataColumn dtc in _fileMetadataTable.Columns)
                {
                    fm.Add(dtc);

                }


                return true;
            }
            catch (System.Exception ex)
            {
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                   u.ui(),
                   u.adb(),
                   ex.Message);
                taskErrorCount++;
                return false;
            }

        }

        /// <summary>
        /// Reads the batch sheet into _importSourceCount and sets the status text fu. Returns true only on a
        /// successful read.
        /// </summary>
        private bool LoadBatchItems()
        {
            try
            {
                // ry receives the batch file and sheet names and fills _importSourceCount. A false
                // result sets status u.acw() and is logged, but unlike the exception path below it
                // does not raise taskErrorCount.
                if (_taskSettings.UpdateItems.ry(_taskSettings.BatchOptions.BatchFileName, _taskSettings.BatchOptions.BatchSheetName, out _importSourceCount))
                {

                    fu = u.xv();
                    return true;
                }
                else
                {
                    fu = u.acw();
                    ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                         u.ut(),
                         u.acx(),
                         u.acy());
                }


            }
            catch (Exception ex)
            {
                taskErrorCount++;
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                  u.ut(),
                  u.acz(),
                  ex.Message);
                // The status separates a missing batch file, which gets the fixed text u.ada(),
                // from any other failure, which shows the trimmed exception message.
                if (!File.Exists(_taskSettings.BatchOptions.BatchFileName))
                {
                    fu = u.ada();
                }
                else
                {
                    fu = ex.Message.Trim();

                }
            }


            return false;
        }

        private bool IsListReaderReady
        {
            get
            {
                return _x64updater != null && _x64updater.axc;
            }
        }

        /// <summary>
        /// Fixed at false; no setting is consulted.
        /// </summary>
        private bool IsOptionalModeEnabled { get { return false; } }

        /// <summary>
        /// Opens the site and list for a URL. For SharePoint Online, on a server other than SP2007,
        /// it also sets the list's batch size and builds the list reader. Returns null on any
        /// failure, with the SOAP detail or message kept in ResultRemarks.
        /// </summary>
        private RemoteSiteModel.SiteList GetListObject(string listUrl, RemoteConnection.WebConnection processor, SharePointEnvironment environment)
        {
            RemoteSiteModel.ConnectedSiteInfo site = null;
            RemoteSiteModel.SiteList listObject = null;
            string errorMessage = ""; 
            try
            {
                // ConnectToWeb must return a site. A null result makes the next line throw, and
                // the general catch turns that into ResultRemarks and a null return.
                site = processor.ConnectToWeb(listUrl, ref errorMessage);
                site.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                // Settings go to the site before the list is fetched, and again to the list in the
                // SPOnline branch.
                listObject = site.GetList(listUrl);

                if (listObject != null)
                {

                    // The taxonomy fetch count, the distinguished-name flag and the reader are set
                    // up only when the server is outside the SP2007 family and the environment is
                    // SPOnline. Otherwise _x64updater and the flag keep their earlier values.
                    if (site.GetObjectVersion().GetServerFamily() != Pelvera.SharePoint.Remoting.SPVersionFamily.SP2007 && environment == SharePointEnvironment.SPOnline)
                    {
                        try
                        {
                            listObject.SetButtonSettings(_taskSettings.Metadata.AllowFillInSettings);
                            // A new TaskManager supplies both the fetch count and the
                            // distinguished-name flag for this list.
                            __nd696e69bc17857f94b8e2375.TaskManager bvc = new __nd696e69bc17857f94b8e2375.TaskManager();
                            listObject.SetDefaultTaxonomyFetchCount(bvc.MaxTaxonomyRetrieveCount());
                            UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = bvc.UseDistinuguisedNameForSecurityDistributionGroupInSP2010();
                        }
                        catch (System.Exception ex)
                        {
                            ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                               u.ui(),
                               u.ҝ(),
                               u.act(), listUrl, site.GetObjectUrl(), ex.Message);
                            // If the batch setting cannot be applied, the list falls back to 100
                            // and UseDistinuguisedNameForSecurityDistributionGroupInSP2010 is forced to true, so processing can continue.
                            listObject.SetDefaultTaxonomyFetchCount(100);
                            UseDistinuguisedNameForSecurityDistributionGroupInSP2010 = true;
                        }

                        try
                        {
                            // The previous reader is disposed before it is replaced, so only one
                            // is ever held. If construction fails, _x64updater stays null and
                            // IsListReaderReady reports false.
                            if (_x64updater != null)
                            {
                                _x64updater.Dispose();
                                _x64updater = null;
                            }

                            // The reader gets the site URL and the caller's connection, not the
                            // list URL.
                            _x64updater = new b.SPMetadataRemoteUpdater(site.GetObjectUrl(), processor);

                        }
                        catch (System.Exception ex)
                        {
                            _x64updater = null;
                            ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                                 u.ui(),
                                 u.acu(),
                                 listUrl, site.GetObjectUrl(), ex.Message);

                        }
                        finally
                        {
                            // hy() runs whether or not the reader was built.
                            hy();

                        }

                    }

                    // The list receives one combined format: the configured date format, then the
                    // separator u.vz(), then the time format.
                    listObject.__n9d60999e0873437f81ae32ae(_taskSettings.Lookup.DateFormat + u.vz() + _taskSettings.Lookup.TimeFormat);
                    
                    // A processor built for an earlier list is disposed here, so none bound to a
                    // previous list outlives the switch.
                    if (_listCache != null) { _listCache.Dispose(); _listCache = null; }


                    return listObject;
                }
                else
                {
                    listObject = null;
                }


               
            }
            catch (SoapException exSoap)
            {
                // For SOAP faults, the text of the detail element is used when present, and the
                // exception message otherwise.
                ResultRemarks = exSoap.Detail != null ? exSoap.Detail.InnerText : exSoap.Message;
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    u.acv(),
                    u.ҝ(),
                    listUrl, ResultRemarks, exSoap.Message);
            }

            catch (System.Exception ex)
            {
                // ResultRemarks is overwritten on each failure, so it holds only the latest error.
                ResultRemarks = ex.Message;
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    u.acv(),
                    u.ҝ(),
                    listUrl, ex.Message);
            }
            finally
            {
                // The site is disposed on every path, including success, so only the returned list
                // object outlives this call.
                if (site != null)
                {
                    site.Dispose();
                    site = null;
                }
            }
            return null;
        }
        /// <summary>
        /// Collects the trimmed, distinct destination columns for files and folders, skipping those
        /// ending in u.to(). It then builds a fresh processor and runs it. Nothing happens while _destinationList
        /// is null.
        /// </summary>
        private void PrepareItemProcessor()
        {

           
            // The old processor is disposed and both column lists are rebuilt before a new
            // processor is made, so repeated calls start from empty lists.
            if (this._destinationList != null)
            {

                if (_listCache != null)
                {
                    _listCache.Dispose();
                    _listCache = null;
                }
                this.fn = new System.Collections.Generic.List<string>();
                this.HCi25 = new System.Collections.Generic.List<string>();


                if (this.dv != null)
                {
                    // A mapping goes to fn when its type is u.acr() and to HCi25 when it is
                    // u.acs(); other types are ignored. Names are trimmed before the duplicate
                    // check, so " Title" and "Title " are kept once as "Title".
                    foreach (Pelvera.DocKIT.Controls.MappingColumns mc in this.dv.ColumnMapping.Columns)
                    {

                        if (mc.type == u.acr())
                        {
                            string fileColumn = mc.Destination;
                            if (fileColumn.Trim().EndsWith(u.to()))
                            {
                                continue;
                            }

                            if (fn.Contains(fileColumn.Trim()))
                            {
                                continue;

                            }
                            fn.Add(fileColumn.Trim());
                        }
                        else if (mc.type == u.acs())
                        {
                            string folderColumn = mc.Destination;

                            if (!folderColumn.Trim().EndsWith(u.to()))
                            {
                                if (!HCi25.Contains(folderColumn.Trim()))
                                {
                                    HCi25.Add(folderColumn.Trim());

                                }

                            }
                        }

                    }

                }
                // When dv is null the lists stay empty, but the processor is still built and run.
                // fm comes from ReadMetadata; DHnxq and verifySystemUserUpdate are passed through
                // as they are.
                _listCache = new eVnf1Z(
                    this._destinationList, this._taskSettings,
                     this.fm, this.fn, this.HCi25, DHnxq, verifySystemUserUpdate);
                // fx is cleared before ProcessItems so the new run does not start with a flag left
                // by the previous one.
                ResetProcessingFlag();
               
                ProcessItems();
            }
        }

        private bool IsProcessingAllowed
        {
            get
            {
                return __nd696e69bc17857f94b8e2375.__nb572e6d50f507556cf64d7e2.xc3OUZ() && aws && !awt;


            }

        }

        /// <summary>
        /// Any positive size up to 1024 reports 1, so a non-empty size never shows 0. Larger sizes
        /// round size/1024 with Math.Round's default round-half-to-even: 1536 gives 2, 2560 also
        /// gives 2, and 3584 gives 4.
        /// </summary>
        private double ConvertToKilobytes(double size)
        {
            if (size <= 0)
            {
                return 0;
            }

            else if (size <= 1024)
            {
                return 1;
            }

            return Math.Round(size / 1024);


        }

        private void ResetProcessingFlag()
        {
            fx = false;
        }

        private void ProcessItems()
        {

            try
            {
                // Does nothing until PrepareItemProcessor has built _listCache.
                if (_listCache != null)
                {

                    // A failure on one field is logged with the field's identifier and the list
                    // URL, and the loop moves on, so one bad field does not stop the rest.
                    foreach (RemoteSiteModel.RemoteListField item in _listCache.awg)
                        try
                        {
                            // The action fields are set and the UI refreshed before
                            // LocalCacheAllData, so the display names the field being cached while
                            // that call runs.
                            _actionName = u.acp();
                            _actionSource = item.GetDisplayName();
                            _actionDestination = _taskRunUpdationPath;
                            UpdateImportProcessUI();
                            item.LocalCacheAllData(_taskRunUpdationPath);
                        }

                        catch (System.Exception ex)
                        {
                            ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                               u.ut(),
                               u.acq(),
                               item.BYp5WZ(), _destinationList.GetFullUrl(), ex.Message);
                        }
                    // After all items are handled, the collected results are passed to the
                    // processor, but only when _referenceField reports it has any.
                    if (_referenceField != null && _referenceField.__ncf41e033f3c781e2bc94b62d())
                    {
                        _listCache.cr(_referenceField);
                    }

                }
            }


            catch (Exception ex)
            {

                // Errors outside the per-field handler, such as those from enumerating awg or from
                // cr, end here and are only logged.
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                    u.ut(),
                    u.acq(),
                    ex.Message);

            }
        }

        private bool IsUpdateAllowed
        {
            get
            {
                // Always true; no condition is checked.
                return true;
            }


        }
        /// <summary>
        /// Appends text to message, inserting u.aco() first when message is non-empty and does not
        /// already end with u.acn(). An empty message returns text alone, so a status built this
        /// way starts without a leading separator.
        /// </summary>
        private string AppendMessage(string message, string text
                                                    )
        {
            string combined = message;


            if ((combined != string.Empty) && (!combined.EndsWith(u.acn())))
            {
                combined = combined + u.aco();

            }
            combined = combined + text;

            return combined;


        }

        public System.Data.DataTable PropertiesTable
        {
            get
            {
                // Backed by F0Iah. ku adds its three columns while it has none, and then one row
                // per function row it processes.
                return this.F0Iah;
            }
            set
            {
                this.F0Iah = value;
            }
        }

        /// <summary>
        /// Folder
        /// </summary>
        public System.Data.DataTable awp
        {
            get
            {
                // Backed by fj. ku reads this table in place of a named one when isFolder is true.
                return this.fj;
            }
            set
            {
                this.fj = value;
            }
        }
        /// <summary>
        /// Evaluates every row of a function table against sourceRow and returns the results joined
        /// together. The table is awp for folders, otherwise the table named tableName in dw. Each
        /// row's function name, value and status go into PropertiesTable. errorMessage gets u.acm()
        /// when no table is found, and otherwise the errors left after the last row.
        /// </summary>
        public string ku(string tableName, System.Data.DataRow sourceRow, bool isFolder, out string errorMessage)
        {
            System.Data.DataRow functionRow;
            System.Text.StringBuilder result = new System.Text.StringBuilder();
            // fi is rebuilt on each call and lists the names evaluated as functions.
            // FindFunctionStart also matches against it.
            fi = new System.Collections.Generic.List<string>();

            fi.AddRange(new string[] { u.acc(), u.aax(), u.aav(), u.acd(), u.aaz(), u.abc(), u.aat(), u.abe(), u.abg(), u.abk(), u.abi(), u.abm() });

            // Columns are added only while the table has none, so later calls add rows to the same
            // three columns. Rows.Add below fills them in this order: name, value, status.
            if (this.F0Iah.Columns.Count == 0)
            {
                PropertiesTable.Columns.Add(u.ace());
                PropertiesTable.Columns.Add(u.acf());
                PropertiesTable.Columns.Add(u.Ы());
            }

            if (isFolder)
            {
                fieldsTable = this.awp;
            }
            else
            {
                fieldsTable = this.dw.Tables[tableName];
            }

            if (fieldsTable != null)
            {
                // The key is set on the u.acg() column, and rows are fetched by key values 0, 1, 2
                // and so on. Output order therefore follows those key values, not row order: a
                // table with keys 2, 0, 1 still yields the key-0 row first.
                fieldsTable.PrimaryKey = new System.Data.DataColumn[] { fieldsTable.Columns[u.acg()] };
                for (int index = 0; index < fieldsTable.Rows.Count; index++)
                {
                    functionRow = fieldsTable.Rows.Find(index);
                    // GX4LWZ and IivfM are fields that are reset for each row. IivfM starts empty,
                    // so a row that matches no case adds nothing to the result.
                    GX4LWZ = functionRow[u.ach()].ToString();
                    IivfM = "";




                    // Rows whose function name equals u.acc() (any case) are not evaluated. They
                    // are still recorded below with an empty value, because IivfM is cleared at
                    // the start of each row.
                    if (!string.Equals(GX4LWZ, u.acc(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Only names listed in fi are evaluated as functions. A name that is not
                        // listed but contains u.abo() is read as a column reference, with the text
                        // before the last dot naming the column. Any other name yields an empty
                        // value.
                        if (fi.Contains(GX4LWZ))
                        {
                            try
                            {

                                IivfM = this.EvaluateFunction(GX4LWZ, functionRow, sourceRow);
                            }
                            catch (System.Exception ex)
                            {
                                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                                   u.ui(),
                                   u.aci(),
                                   u.acj() + GX4LWZ + u.vz() + ex.Message);

                                IivfM = "";
                                this.F0Iah.Rows.Add(GX4LWZ, IivfM, ex.Message);
                                // AppendMessage joins u.ack() and the exception text into
                                // rowErrors, which the status step below records and logs.
                                rowErrors = this.AppendMessage(u.ack(), ex.Message);
                            }

                        }
                        else if (GX4LWZ.Contains(u.abo()))
                        {                            
                            IivfM = this.GetLookupValue(GX4LWZ.Substring(0, GX4LWZ.LastIndexOf('.')), u.abp(), sourceRow);
                        }




                    }
                    // rowErrors collects per-row errors from GetLookupValue or a failed function. It
                    // is cleared after each row is recorded, so one row's error never spills into
                    // the next row's status.
                    if (string.IsNullOrEmpty(rowErrors))
                    {

                        // A row without errors is recorded with status u.acl(). A row with errors
                        // is recorded with them as its status and is also logged with its function
                        // name.
                        this.F0Iah.Rows.Add(GX4LWZ, IivfM, u.acl());
                        rowErrors = "";
                    }
                    else
                    {
                        this.F0Iah.Rows.Add(GX4LWZ, IivfM, rowErrors);
                        ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                            u.ui(),
                            u.aci(),
                            u.acj() + GX4LWZ + u.vz() + rowErrors
                            );
                        rowErrors = "";
                    }


                    // Results are joined with no separator: rows yielding "AB", "" and "12" give
                    // "AB12".
                    result.Append(IivfM);
                }
            }
            else
            {
                // The out parameter must be set on every return. Here it carries u.acm(), and the
                // result is empty.
                errorMessage = u.acm();

                return "";
            }



            // rowErrors was cleared at the end of the last row, so this only carries errors raised
            // after that point.
            errorMessage = rowErrors;
            rowErrors = string.Empty;
            return result.ToString();
        }


        /// <summary>
        /// Dispatches on functionName, with most cases matching either of two names. Inputs come
        /// from functionRow: u.abn() holds the value, and u.abq(), u.abr(), u.abv() and u.abw()
        /// hold case parameters. An input containing u.abo() is replaced by the source row's column
        /// named by its text before the last dot, so "Author.x" reads column "Author". Unmatched
        /// names return an empty string. Parse failures and out-of-range positions throw to the
        /// caller.
        /// </summary>
        private string EvaluateFunction(string functionName, System.Data.DataRow functionRow, System.Data.DataRow sourceRow)
        {

            string result = string.Empty;
            // YXkUvZ is cleared on every call and set only by the time-of-day case, so afterwards
            // it tells whether the last evaluation was that case.
            YXkUvZ = false;

            if (functionName == u.aas() || functionName == u.aat())
            {
                string value = functionRow[u.abn()].ToString();


                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                int length = value.Length;


                string searchType = functionRow[u.abq()].ToString();
                string position = functionRow[u.abr()].ToString();

                // With value "ab-cd" and marker "-", the u.zj() type gives "-cd" and the u.zl()
                // type gives "ab-". With value "Report" and position "2", u.abs() gives "port" and
                // u.abt() gives "Rep".
                if (searchType == u.zj())
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        // The search types differ by anchor. Some count from the index of a marker
                        // found in the value, others from a numeric position. Forward types take
                        // the rest of the value from the anchor, backward ones the value up to and
                        // including it.
                        result = value.Substring(value.IndexOf(position), length - value.IndexOf(position));
                    }
                }
                else if (searchType == u.zl())
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        result = value.Substring(0, value.IndexOf(position) + 1);

                    }
                }
                else if (searchType == u.abs())
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        result = value.Substring(int.Parse(position), length - int.Parse(position));

                    }
                }
                else if (searchType == u.abt())
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        result = value.Substring(0, int.Parse(position) + 1);
                    }
                }
            }
            else if (functionName == u.aau() || functionName == u.aav())
            {
                string value = functionRow[u.abn()].ToString();
                // Keeps the first count characters: "Report" with 3 gives "Rep". A count above the
                // length, or an empty value, returns the value unchanged.
                int count = int.Parse(functionRow[u.abq()].ToString());

                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (count > value.Length || string.IsNullOrEmpty(value))
                {
                    result = value;
                }
                else
                {
                    if (value != null)
                    {
                        result = value.Substring(0, count);

                    }

                }
            }
            else if (functionName == u.aaw() || functionName == u.aax())
            {
                string value = functionRow[u.abn()].ToString();
                // Keeps the last count characters: "Report" with 3 gives "ort". A count above the
                // length returns the whole value.
                int count = int.Parse(functionRow[u.abq()].ToString());

                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (count > value.Length || string.IsNullOrEmpty(value))
                {
                    result = value;
                }
                else
                {
                    if (value != null)
                    {
                        result = value.Substring(value.Length - count, count);

                    }

                }
            }
            else if (functionName == u.aay() || functionName == u.aaz())
            {
                string value = functionRow[u.abn()].ToString();
                // Drops the first count characters: "Report" with 2 gives "port". A count above
                // the length yields an empty string instead of the value.
                int count = int.Parse(functionRow[u.abq()].ToString());

                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (count > value.Length || string.IsNullOrEmpty(value))
                {
                    result = "";
                }
                else
                {
                    if (value != null)
                    {
                        result = value.Substring(count, value.Length - count);

                    }

                }
            }
            else if (functionName == u.aba() || functionName == u.abb())
            {
                string value = functionRow[u.abn()].ToString();
                // Drops the last count characters: "Report" with 2 gives "Repo". A count equal to
                // the length gives an empty string, and so does a count above it.
                int count = int.Parse(functionRow[u.abq()].ToString());

                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (count > value.Length || string.IsNullOrEmpty(value))
                {
                    result = "";
                }
                else
                {
                    if (value != null)
                    {
                        result = value.Substring(0, value.Length - count);

                    }

                }
            }
            else if (functionName == u.abc())
            {
                string value = functionRow[u.abn()].ToString();
                string condition = functionRow[u.abq()].ToString();
                string compareValue = functionRow[u.abr()].ToString();
                string trueValue = functionRow[u.abv()].ToString();
                string falseValue = functionRow[u.abw()].ToString();


                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (trueValue != null && trueValue.Contains(u.abo()))
                {
                    trueValue = GetLookupValue(trueValue.Substring(0, trueValue.LastIndexOf('.')), u.abp(), sourceRow);

                }

                if (falseValue != null && falseValue.Contains(u.abo()))
                {
                    falseValue = GetLookupValue(falseValue.Substring(0, falseValue.LastIndexOf('.')), u.abp(), sourceRow);

                }

                // The u.zj() and u.zl() checks trim value but not compareValue and compare
                // case-sensitively. The u.abu() check trims both and ignores case, so " Yes "
                // against "yes" picks trueValue. A condition matching none of the three leaves the
                // result empty.
                string conditionType = condition.Trim();

                if (conditionType == u.zj())
                {
                    if (value.Trim().StartsWith(compareValue))
                    {
                        result = trueValue;
                    }
                    else
                    {
                        result = falseValue;
                    }
                }
                else if (conditionType == u.abu())
                {
                    int compareResult = string.Compare(value.Trim(), compareValue.Trim(), true);

                    if (compareResult == 0)
                    {
                        result = trueValue;
                    }
                    else
                    {
                        result = falseValue;
                    }
                }
                else if (conditionType == u.zl())
                {
                    if (value.Trim().EndsWith(compareValue))
                    {
                        result = trueValue;
                    }
                    else
                    {
                        result = falseValue;
                    }
                }
            }
            else if (functionName == u.abd() || functionName == u.abe())
            {
                // Without a column reference the date stays DateTime.Now, so the result is today's
                // day of month. A referenced value is parsed loosely with the invariant culture
                // when the configured date format equals u.abx(), and exactly against that format
                // otherwise. A value that does not match throws to ku.
                DateTime date = DateTime.Now;
                string value = functionRow[u.abn()].ToString();
                string dateFormat = string.Empty;

                if (_taskSettings != null)
                {
                    dateFormat = _taskSettings.Lookup.DateFormat;

                }
                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                    if (string.Equals(dateFormat, u.abx(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        date = DateTime.Parse(value, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        date = DateTime.ParseExact(value, dateFormat, CultureInfo.InvariantCulture);


                    }

                }

                result = date.Day.ToString();
            }
            else if (functionName == u.abf() || functionName == u.abg())
            {
                DateTime date = DateTime.Now;
                string value = functionRow[u.abn()].ToString();
                string monthFormat = functionRow[u.abq()].ToString();
                string dateFormat = string.Empty;

                if (_taskSettings != null)
                {
                    dateFormat = _taskSettings.Lookup.DateFormat;
                }

                string month = string.Empty;

                if (value != null && value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                    if (string.Equals(dateFormat, u.abx(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        date = DateTime.Parse(value, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        date = DateTime.ParseExact(value, dateFormat, CultureInfo.InvariantCulture);


                    }

                }

                // The u.aby() format gives the month number. u.abz() gives the first three
                // characters of the date formatted with u.aby() in culture u.aca(). Any other
                // format gives that same text with its last two characters removed and then
                // trimmed, so a ten-character text keeps eight.
                if (string.Equals(monthFormat, u.aby(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    month = date.Month.ToString();
                }
                else if (string.Equals(monthFormat, u.abz(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    string monthName = date.ToString(u.aby(), CultureInfo.CreateSpecificCulture(u.aca()));
                    month = monthName.Trim().Substring(0, 3);
                }
                else
                {
                    string monthName = date.ToString(u.aby(), CultureInfo.CreateSpecificCulture(u.aca()));
                    month = monthName.Trim().Remove(monthName.Trim().Length - 2, 2).Trim();

                }



                result = month;
            }
            else if (functionName == u.abh() || functionName == u.abi())
            {
                DateTime date2 = DateTime.Now;
                string value = functionRow[u.abn()].ToString();
                string datePart = string.Empty;
                string timePart = string.Empty;
                // Both parts stay empty, so the combined format always equals u.vz() and a
                // referenced value is parsed with DateTime.Parse. The result is the time of day as
                // TimeSpan text, such as "14:30:00". Without a reference, the current time also
                // carries fractional seconds.
                YXkUvZ = true;


                if (value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                    string dateTimeFormat = datePart + u.vz() + timePart;

                    if (dateTimeFormat == u.vz())
                    {
                        date2 = DateTime.Parse(value, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        date2 = DateTime.ParseExact(value, dateTimeFormat, CultureInfo.InvariantCulture);

                    }
                }

                result = date2.TimeOfDay.ToString();
            }
            else if (functionName == u.abj() || functionName == u.abk())
            {
                DateTime date = DateTime.Now;
                string value = functionRow[u.abn()].ToString();
                // The u.abq() column serves as both the parse format and the output selector.
                // u.abx() parses loosely, and any other text is used as an exact format. u.acb()
                // also drops the first two characters of the year, so a four-digit year keeps only
                // its last two digits.
                string yearFormat = functionRow[u.abq()].ToString();

                if (value.Contains(u.abo()))
                {
                    value = GetLookupValue(value.Substring(0, value.LastIndexOf('.')), u.abp(), sourceRow);

                    if (string.Equals(yearFormat, u.abx(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        date = DateTime.Parse(value, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        date = DateTime.ParseExact(value, yearFormat, CultureInfo.InvariantCulture);


                    }
                }
                result = date.Year.ToString();

                if (string.Equals(yearFormat, u.acb(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    result = result.Substring(2);
                }
            }
            else if (functionName == u.abl() || functionName == u.abm())
            {
                // Returns firstDate minus secondDate in days, as text. Dates ten days apart give
                // "10", the reverse order gives "-10", and an extra twelve-hour gap adds 0.5.
                // References go through the configured date format, as in the other date cases.
                DateTime firstDate = DateTime.Now;
                DateTime secondDate = DateTime.Now;
                string firstValue = functionRow[u.abn()].ToString();
                string secondValue = functionRow[u.abq()].ToString();
                string dateFormat = _taskSettings.Lookup.DateFormat;

                // A field without a column reference is parsed as a date here. Column references
                // are read and parsed below.
                if (!firstValue.Contains(u.abo()))
                {
                    firstDate = DateTime.Parse(firstValue, CultureInfo.InvariantCulture);
                }
                if (!secondValue.Contains(u.abo()))
                {
                    secondDate = DateTime.Parse(secondValue, CultureInfo.InvariantCulture);
                }

                if (firstValue != null && firstValue.Contains(u.abo()))
                {
                    firstValue = GetLookupValue(firstValue.Substring(0, firstValue.LastIndexOf('.')), u.abp(), sourceRow);

                    if (string.Equals(dateFormat, u.abx(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        firstDate = DateTime.Parse(firstValue, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        firstDate = DateTime.ParseExact(firstValue, dateFormat, CultureInfo.InvariantCulture);


                    }
                }

                if (secondValue != null && secondValue.Contains(u.abo()))
                {
                    secondValue = GetLookupValue(secondValue.Substring(0, secondValue.LastIndexOf('.')), u.abp(), sourceRow);

                    if (string.Equals(dateFormat, u.abx(), System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        secondDate = DateTime.Parse(secondValue, CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        secondDate = DateTime.ParseExact(secondValue, dateFormat, CultureInfo.InvariantCulture);


                    }
                }
                TimeSpan difference = firstDate.Subtract(secondDate);

                result = difference.TotalDays.ToString();
            }
            return result;
        }

        /// <summary>
        /// Walks backward from index - 1, growing a candidate made of text[position..index - 1],
        /// and returns the first position where the trimmed candidate is a name in fi. With fi
        /// holding "AB", text "1 AB(" and index 4, the candidates are "B" and then "AB", so 2 is
        /// returned. With no match the result is 0, the same as a match at position 0.
        /// </summary>
        private int FindFunctionStart(string text, int index)
        {
            int start = 0;

            System.Collections.Generic.List<char> characters = new List<char>();

            for (int position = index - 1; position > -1; position--)
            {
                characters.Add(text[position]);

                // Characters are collected in reverse order, so the list is flipped to read
                // forward for the candidate and flipped back before the next character is added.
                characters.Reverse();

                string candidate = new string(characters.ToArray());

                if (fi.Contains(candidate.Trim()))
                {
                    start = position;
                    break;
                }
                characters.Reverse();
            }

            return start;
        }


        /// <summary>
        /// Gets the value of the given column from the source row
        /// </summary>
        /// <param name="columnName">string</param>
        /// <param name="suffix">string</param>
        /// <param name="sourceRow">System.Data.DataRow</param>
        /// <returns>String</returns>
        private string GetLookupValue(string columnName, string suffix, System.Data.DataRow sourceRow)
        {
            // Returns an empty string when the row is null or the column is missing. In those
            // cases rowErrors is set, so the caller records the error for this row.
            string value = string.Empty;
            try
            {
                if (sourceRow == null)
                {
                    rowErrors = u.aao();
                }
                else
                {
                    // The column name is trimmed before the lookup. A successful read leaves
                    // rowErrors unchanged, so an earlier error in the same row is kept. DataRow's
                    // indexer throws for an unknown column, and the catch turns that into a
                    // message naming the column.
                    value = sourceRow[columnName.Trim()].ToString();
                }
            }
            catch (System.Exception ex)
            {
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                   u.ut(),
                   u.aap(),
                   ex.Message);
                rowErrors = u.aaq() + columnName + u.aar();

            }
            return value;
        }

        /// <summary>
        /// Method to convert Escape character to normal character
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private string UnescapeValue(string value)
        {
            string unescaped = string.Empty;
            try
            {
                // Percent-escapes are decoded with Uri.UnescapeDataString first. If that throws,
                // the failure is logged and HttpUtility.UrlDecode is tried, which also turns '+'
                // into a space. If both fail, an empty string is returned.
                unescaped = System.Uri.UnescapeDataString(value);
            }
            catch (Exception ex)
            {
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                  u.ut(),
                  u.aan(),
                  value, ex.Message);
                try
                {
                    unescaped = System.Web.HttpUtility.UrlDecode(value);
                }
                catch (Exception)
                {
                    unescaped = string.Empty;
                }
            }
            return unescaped;
        }

        /// <summary>
        /// Method is used to get user name
        /// </summary>
        /// <param name="credentials">System.Net.ICredentials</param>
        /// <returns>string</returns>
        private string GetUserName(System.Net.ICredentials credentials)
        {
            // Starts from the process account as domain, u.va(), user name, and keeps that when
            // credentials are null or hold no user name.
            string userName = System.Environment.UserDomainName + u.va() + System.Environment.UserName;
            try
            {
                if (credentials != null)
                {
                    // The cast throws for credential types other than NetworkCredential. The catch
                    // logs it, and the process account name is returned.
                    System.Net.NetworkCredential networkCredential = (System.Net.NetworkCredential)credentials;
                    // With both domain and user the result is domain, u.va(), user. A user without
                    // a domain is returned as given, whether or not it contains u.axt().
                    if (!string.IsNullOrEmpty(networkCredential.Domain) && !string.IsNullOrEmpty(networkCredential.UserName))
                    {
                        userName = networkCredential.Domain + u.va() + networkCredential.UserName;
                    }
                    else if (!string.IsNullOrEmpty(networkCredential.UserName) && networkCredential.UserName.Contains(u.axt()))
                    {
                        userName = networkCredential.UserName;
                    }
                    else if (!string.IsNullOrEmpty(networkCredential.UserName))
                    {
                        userName = networkCredential.UserName;
                    }
                }
            }
            catch (Exception ex)
            {
                ListUpdaterEngine.LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
                   u.ut(),
                   u.aam(),
                   ex.Message);
            }
            return userName;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Property is used to decide whether versioning need to be done or not
        /// </summary>
        private bool IsVersionSuppressRequired
        {
            get
            {
                // True only when gc is UpdateVersion and the file options ask for version
                // suppression; either one alone is not enough.
                return this.gc == VersioningPolicyOptions.UpdateVersion && this._taskSettings.FileOptions.VersionSuppressRequired;
            }
        }

        public bool IsTaskSoftCancelSignaled
        {
            get
            {

                // Always false, so this property never reports a soft cancel.
                return false;
            }


        }
                
        #endregion

    }
}
