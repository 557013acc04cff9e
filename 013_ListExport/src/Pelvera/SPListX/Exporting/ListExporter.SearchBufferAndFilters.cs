/*
 * Runs one export task: a loop reads export or search rows one at a time, turns each row's URL
 * into a list, folder, web or search target, exports it, and records the outcome. beginExport
 * drives the order: PrepareExport2, then InitializeExport, then the per-row loop, and CloseExport
 * at the end. Status fields such as ResultNumber, ec, ResultRemarks, dz and LoggedObjectPath are
 * shared by every step. SaveTrackingRow copies them into trackTable and rewrites the tracking XML
 * file. In search mode the ga table collects search rows page by page, and
 * DispatchBufferedSearchResults hands them on sorted. ResolveSearchFolderName fills in the tokens
 * of a configured folder-name template.
 */
using System;
using System.Net;
using Pelvera.SPListX.Exporting.Model;
using System.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SharePoint.Remoting;
using System.Collections.Generic;
using System.IO;
using System.Globalization;
using __na963f81adc3205f5338c655e;
using Logger = LogAccess.ErrorLogAccess;
using VersionSelector = RemoteConnection.WebConnection;

namespace Pelvera.SPListX.Exporting
{
    /// <summary>
    /// SharePoint Object Model based export class.
    /// </summary>
    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Writes the current item's status into the tracking table and then rewrites the whole
        /// tracking file. One row is kept per list URL: the row is added on the first save for a
        /// URL and updated in place on later saves for the same URL. Any exception is logged and
        /// swallowed, so a failed save never stops the export loop.
        /// </summary>
        private void SaveTrackingRow()
        {
            string stringFieldValue = "";
            try
            {
                // The URL comes from the open list if there is one. With no list and taskMode
                // equal to b.ar.bam(), ObjectUrl is used instead. Otherwise the URL is empty.
                if (currentList != null)
                {
                    stringFieldValue = currentList.GetFullUrl();
                }
                else if (taskMode == b.ar.bam())
                {
                    stringFieldValue = ObjectUrl;
                }
                else
                {
                    stringFieldValue = "";
                }

                // A new row is added when there is no current row yet or when the URL differs from
                // the last saved one (TBRI1Z), ignoring case. For example, "/Sites/A/List" after
                // "/sites/a/list" updates the existing row, while "/sites/a/Other" adds a new one.
                if (ZKG82Z == null || String.Compare(stringFieldValue, TBRI1Z, true) != 0)
                {

                    // The 24 values must match trackTable's column order, and must stay in the
                    // same order as the ItemArray assignment below. DataRowCollection.Add throws
                    // if it gets more values than the table has columns.
                    ZKG82Z = trackTable.Rows.Add(new object[]{dv, LoggedObjectPath.ToLower(), dz,
                        stringFieldValue, writtenFileName, en, totalSize, eu, handledItemCount, ez, fa, fb, fc, fd,
                        NNjy9, fe, ff, overwrittenCount, fh,failedCount,ec,ResultRemarks,fl,ed});
                    // Remembers the URL and dz of the row just added, so later saves for the same
                    // URL update this row instead of adding another.
                    TBRI1Z = stringFieldValue;
                    dq = dz;
                }
                else
                {
                    // Same URL as the last save, so the existing row's values are replaced in
                    // place.
                    ZKG82Z.ItemArray = new object[]{dv, LoggedObjectPath.ToLower(), dz,
                    stringFieldValue, writtenFileName, en, totalSize, eu, handledItemCount, ez, fa, fb,
                    fc, fd, NNjy9, fe, ff, overwrittenCount,fh,failedCount,ec,ResultRemarks,fl,ed};
                }
                // Commits the pending row changes on trackTable and on di before di is serialized.
                trackTable.AcceptChanges();
                di.AcceptChanges();

                #region FileMode.Append work around
                // The file is reopened on every save and holds the full current snapshot of di,
                // not an appended log.
                string trackItemCountFile =
                                 string.Concat(cx, b.ar.akb());

                // File.Exists picks a mode that can open the path. FileMode.Truncate throws if the
                // file is missing, and CreateNew throws if it already exists. If the file appears
                // or vanishes between the check and the open, the exception reaches the catch
                // below.
                using (FileStream fileStream = new FileStream(trackItemCountFile,
                File.Exists(trackItemCountFile) ? FileMode.Truncate : FileMode.CreateNew,
                FileAccess.Write))
                {
                    di.WriteXml(fileStream);
                }

                #endregion

            }
            catch (Exception exc)
            {
                // A failed save only writes to the error log. The in-memory rows keep the changes
                // accepted above.
                Logger.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.akc(), exc.Message);
            }
        }

        /// <summary>
        /// Write-only setters that store their value in backing fields. UzRRZ sets ResultNumber,
        /// the numeric status that later tracking rows carry.
        /// </summary>
        public string azu { set { dw = value; } }
        public int UzRRZ { set { ResultNumber = value; } }
        /// <summary>
        /// Sets the Site Name
        /// </summary>
        public string azv { set { dr = value; } }
        /// <summary>
        /// Sets the web name
        /// </summary>
        public string azw { set { ds = value; } }

        /// <summary>
        /// Gets or sets fetch metadata status
        /// </summary>
        /// <value>fetch metadata</value>
        /// <returns>status to be used</returns>
        public string azx { get { return listsettingspagelink_pp; } set { listsettingspagelink_pp = value; } }

        /// <summary>
        /// Appends a path built from dr and ds (set through azv and azw) to eb. A second call
        /// appends it again, so call it at most once per item; beginExport clears eb for each row.
        /// </summary>
        public void TrackMetadata()
        {
            eb = JoinPath(eb, dr + b.ar.aka() + ds + b.ar.agd());
        }

        /// <summary>
        /// Returns the next filter parameter name. A null or empty argument starts a new top-level
        /// name: the nested counter du is reset, and the name is formatted from the pre-incremented
        /// dt. A non-empty argument gives a name nested under it, using the pre-incremented du.
        /// Example: if dt is 0, the first top-level call formats 1; nested calls after it then use
        /// 1, 2, and so on. dt is never reset here, so top-level numbers keep rising across items.
        /// </summary>
        private string NextFilterParameter(string filterParameter)
        {
            if (string.IsNullOrEmpty(filterParameter))
            {
                ResetFilterCounter();
                return string.Format(b.ar.bap(), ++dt);
            }
            else
            {
                return string.Format(b.ar.vi(), filterParameter, ++du);
            }
        }

        /// <summary>
        /// Clears the nested counter and MB3y8Z. NextFilterParameter calls it before each new
        /// top-level parameter.
        /// </summary>
        private void ResetFilterCounter()
        {
            du = 0;
            MB3y8Z = string.Empty;
        }

        /// <summary>
        /// Instantiates export wizard
        /// </summary>
        /// <param name="siteUrl">Web Url</param>
        /// <param name="pIdentifier">Process Identitier</param>
        /// <param name="pExportConfigFile">Export Configuration File</param>
        /// <param name="userCredentials">User Credentials</param>
        /// <param name="implementItemLevelSecurity"> Implement item level security</param>
        /// <param name="exportCurrentAndPreviousDocumentSetVersions">Export all document set versions</param>
        /// <param name="folderRelativeURL">ParentFolderRelativeURL</param>
        public ListExporter(string siteUrl, string pIdentifier, string pExportConfigFile, ICredentials userCredentials, bool implementItemLevelSecurity, bool exportCurrentAndPreviousDocumentSetVersions, string folderRelativeURL)
            : base(siteUrl, pIdentifier, pExportConfigFile, userCredentials)
        {
            // The base constructor has already run with the site URL, process id, config file and
            // credentials. This block gives every field a non-null starting value so later string
            // comparisons and list appends do not hit null.
            _eventSource = new __na963f81adc3205f5338c655e.ExportEventSource();
            TBRI1Z = string.Empty;
            dq = string.Empty;
            LoggedObjectPath = b.ar.aab();
            ed = string.Empty;
            ee = string.Empty;
            el = true;
            en = new List<ListViewInformation>();
            MB3y8Z = b.ar.aab();
            eq = b.ar.ajz();
            // Search paging starts at row 1. lz receives this value as the start row of the first
            // page.
            searchStartRow = 1;
            fo = true;
            UnXh8 = string.Empty;
            fw = string.Empty;
            fx = string.Empty;
            IYLp6Z = string.Empty;
            // ga is filled with search result rows. The export loop and
            // DispatchBufferedSearchResults clear both its rows and its columns.
            ga = new DataTable();
            lastListUrl = string.Empty;
            gk = b.ar.aab();
            gl = b.ar.aab();
            gm = b.ar.aab();
            u8iPj = b.ar.aab();
            go = 15;
            gq = 15;
            // Timestamps start at construction time and are overwritten later.
            gs = System.DateTime.Now;
            HxMKR = System.DateTime.Now;
            gt = System.DateTime.Now;
            gv = string.Empty;
            CVXtkZ = string.Empty;
            gx = true;
            gz = new List<string>();
            ha = new List<string>();
            hb = new List<string>();
            hc = new ADSettings();
            hd = true;
            hf = string.Empty;
            hg = string.Empty;
            WHr13Z = DateTime.Now;
            hh = DateTime.Now;
            itemCreatedDate = DateTime.Now;
            hi = DateTime.Now;
            hj = string.Empty;
            modifiedByAccount = string.Empty;
            hk = string.Empty;
            BP2AZ = string.Empty;
            PjDBl = string.Empty;
            hl = string.Empty;
            y0wycZ = string.Empty;
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            hm = string.Empty;
            oAwdGZ = string.Empty;
            hn = string.Empty;
            hOgfZZ = string.Empty;
            ho = string.Empty;
            hq = string.Empty;
            hr = string.Empty;
            hs = string.Empty;
            hu = string.Empty;
            hv = string.Empty;
            hw = string.Empty;
            clImz = string.Empty;
            ib = b.ar.aab();
            ImportedMetadataTable = new DataTable();
            rulesValid = true;
            // The REST search service is the default; in search mode, items are queried only when
            // searchServiceType is something other than REST. A REST setting is reported with status -900
            // when the site is SharePoint 2010, and with -801 otherwise.
            searchServiceType = SearchServiceType.RestSearchService;
            // The three extra constructor arguments are stored only after the defaults above are
            // set. This way the folder-relative URL overrides the default given to u8iPj earlier.
            useItemLevelSecurity = implementItemLevelSecurity;
            bOaGt = exportCurrentAndPreviousDocumentSetVersions;
            u8iPj = folderRelativeURL;
            exportClient = new __na963f81adc3205f5338c655e.ExportClient();
            // ix and iz run last, after every field above has its starting value.
            ix();
            iz();
        }

        #region Protected Member Functions

        /// <summary>
        /// Empty override, so nothing runs before export preparation.
        /// </summary>
        internal override void OnBeforeExport()
        {
        }
        /// <summary>
        /// First preparation step of an export run. The per-item counter taskErrorCount is reset before the
        /// first tracking row is written.
        /// </summary>
        internal override bool PrepareExport2()
        {
            taskErrorCount = 0;

            // iw and ja run before the first SaveTrackingRow, so the first tracking row already
            // reflects their work.
            iw();
            ja();
            SaveTrackingRow();

            // Returns true unless a call above throws. beginExport relies on this to go on to
            // InitializeExport.
            return true;
        }

        /// <summary>
        /// Second preparation step. It handles batch and keyword setup, saves a tracking row, sets
        /// fn to the number of source rows, creates the working folders and tables, and computes
        /// the progress step. It returns true unless a call throws.
        /// </summary>
        internal override bool InitializeExport()
        {
            if (taskMode == b.ar.aaq() && fz.BatchOptions.BatchFileName != b.ar.aab() || fz.BatchOptions.BatchSheetName != b.ar.aab())
            {
                // Within this branch, task mode b.ar.aaq() runs M6LcrZ, and any other mode sets gk
                // to b.ar.І(). Keyword search mode runs M6LcrZ through the else-if below.
                if (taskMode == b.ar.aaq())
                {
                    M6LcrZ();
                }
                else
                {
                    gk = b.ar.І();
                }
            }
            else if (taskMode == b.ar.bam() && fz.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.KeywordMode)
            {
                M6LcrZ();
            }
            ja();
            SaveTrackingRow();

            // fm starts at -1 because the loop increments it once per processed row, so the first
            // row gets 0.
            fm = -1;
            // In browse-mode search tasks the rows come from SearchItems, otherwise from
            // ExportItems. beginExport must read from the same source that fn counted.
            if ((fz.GetTaskType() == b.ar.bam()) && (fz.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.BrowseMode))
            {
                fn = fz.SearchItems.GetTotalRowCount();
            }
            else
            {
                fn = fz.ExportItems.GetTotalRowCount();
            }

            // ahVR2 builds the temporary paths and files before je, and before W1Lgh runs for the
            // rule settings.
            ahVR2();
            je();

            // W1Lgh runs only when at least one of the list, folder or item rule settings has
            // ApplyExportCondition set.
            if (fz.ListRuleSettings.ApplyExportCondition ||
                fz.FolderRuleSettings.ApplyExportCondition ||
                fz.ItemRuleSettings.ApplyExportCondition)
            {
                W1Lgh();
            }

            // Percentage of progress per row. For example, fn = 4 gives 1 / 4 * 100 = 25. With fn
            // = 0 the double division gives positive infinity instead of throwing.
            percentPerStep = (double)1 / (double)fn * 100;

            // These progress values are set again for each row at the top of the loop.
            azr = 1;
            azs = 0;

            return true;
        }

        /// <summary>
        /// Builds the working folder fp under the temporary folder returned by B8dm8, plus two
        /// paths inside it (fq and PsCGoZ). It then runs the setup steps that use them. Any
        /// exception is logged and not rethrown, so InitializeExport goes on even if setup failed
        /// partway.
        /// </summary>
        internal void ahVR2()
        {
            try
            {
                string tempFolderPath = __n50b53c3f47d9ba6326c782b6.B8dm8();
                // fp is built from the temporary folder and cw. fq and PsCGoZ are built from fp,
                // so fp must be assigned first.
                fp = tempFolderPath + b.ar.μ() + cw;
                fq = fp + b.ar.ajw();

                PsCGoZ = fp + b.ar.ajx();
                // a.u.lDpGfZ is called with fp only when a.u.pg(fp) returns false.
                if (!a.u.pg(fp))
                    a.u.lDpGfZ(fp);

                Icb0y();
                ki();

                // Hpu0D runs only when the metadata file is set to be appended or overwritten.
                if (fz.Metadata.AppendMetadataFile ||
                    fz.Metadata.OverwriteMetadataFile)
                {
                    Hpu0D();
                }

                // ko gets fq only when a.t.pb(fq) returns true.
                if (a.t.pb(fq))
                {
                    ko(fq);
                }
            }
            catch (Exception exc)
            {
                Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ajy(), exc.Message);
            }
        }

        internal void je()
        {
            // kq runs only once, while attachmentTable is still null.
            if (attachmentTable == null)
            {
                kq();
            }
        }

        /// <summary>
        /// Main export run. After both preparation steps succeed, each of the fn source rows is
        /// read. Its URL is normalized and checked against target and metadata folders. It is then
        /// handled either as a search target or as a remote object whose list or web is exported.
        /// Per-item failures are recorded in the status fields and the loop goes on. CloseExport
        /// runs in every case.
        /// </summary>
        internal override void beginExport()
        {
            String listName = string.Empty;
            String url = string.Empty;
            DataRow searchResultRow = null;
            // Captured once before the loop, so every item in one run gets the same timestamp
            // folder name.
            DateTime dtNow = DateTime.Now;
            string filterParam = string.Empty;

            if (PrepareExport2() && InitializeExport())
            {
                // iResultIndex is the source row read next, and iExportCounter counts rows toward
                // fn. They drift apart when a row with an empty URL is skipped: the counter steps
                // back while the index still advances.
                for (int iExportCounter = 0, iResultIndex = 0; iExportCounter < fn; iExportCounter++, iResultIndex++)
                {
                    // Each row starts with no search row and a new top-level filter parameter,
                    // which also resets the nested filter counter.
                    searchResultRow = null;

                    //Initialize Filter Param
                    filterParam = NextFilterParameter(null);

                    //Getting List
                    try
                    {
                        if ((fz.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.BrowseMode) && fz.GetTaskType() == b.ar.bam())
                        {
                            // Reads a page of one row at iResultIndex and takes its first row. If
                            // the read fails, or no row comes back so Rows[0] throws, the catch
                            // below leaves the row null.
                            fz.SearchItems.ReadPage(iResultIndex, 1, false);
                            searchResultRow = fz.SearchItems.bai.Rows[0];
                        }
                        else
                        {
                            fz.ExportItems.ReadPage(iResultIndex, 1, false);
                            searchResultRow = fz.ExportItems.bai.Rows[0];
                        }
                    }
                    catch (Exception exc)
                    {
                        // A row that cannot be read is logged and skipped. No tracking row or
                        // status is written for it, and the counter still advances.
                        Logger.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ajb(), exc.Message);
                        searchResultRow = null;
                    }

                    if (searchResultRow != null)
                    {
                        // The loop ends as soon as azy is false. CloseExport still runs after the
                        // loop.
                        if (!azy)
                        {
                            break;
                        }

                        azr = 1;
                        azs = 0;
                        // fo stays false while the row is being processed and is set back to true
                        // after it completes normally. dv, the row number, is the first value of
                        // the tracking row.
                        fo = false;
                        fm++;
                        dv = iExportCounter;
                        // Removing the columns as well as the rows lets the search branch add its
                        // four columns again without a duplicate column name error.
                        if (ga != null)
                        {
                            ga.Clear();
                            ga.Columns.Clear();
                        }

                        // A DBNull URL becomes an empty string, which is skipped further down.
                        ObjectUrl = (DBNull.Value.Equals(searchResultRow[b.ar.vj()])) ? string.Empty : searchResultRow[b.ar.vj()].ToString();

                        // Everything from the last occurrence of b.ar.aiq() onward is cut off the
                        // URL.
                        if (ObjectUrl.Contains(b.ar.aiq()))
                        {
                            ObjectUrl = ObjectUrl.Substring(0, ObjectUrl.LastIndexOf(b.ar.aiq()));
                        }

                        // After js, trailing '/' characters are trimmed and backslashes become
                        // '/'. This normalized form is what the list-name comparison below uses.
                        ObjectUrl = js(ObjectUrl);
                        ObjectUrl = ObjectUrl.TrimEnd(new char[] { '/' });
                        ObjectUrl = ObjectUrl.Replace('\\', '/');

                        // When physical files are exported, the target folder comes from the row.
                        // Otherwise it is a fixed path under the folder returned by G0OCGZ.
                        if (fz.FileOptions.ExportPhysicalFile)
                        {
                            gc = (DBNull.Value.Equals(searchResultRow[b.ar.acm()])) ? string.Empty : searchResultRow[b.ar.acm()].ToString();
                        }
                        else
                        {
                            gc = Path.Combine(__n50b53c3f47d9ba6326c782b6.G0OCGZ(), b.ar.ajc());
                        }

                        string webTemplate = null;

                        // For task type b.ar.aap() the web template is read from the row. For
                        // b.ar.aaq() it is chosen from the URL's ending, and for any other task
                        // type it stays null when passed to GTCDfZ.
                        if (fz.GetTaskType() == b.ar.aap())
                        {
                            webTemplate = (DBNull.Value.Equals(searchResultRow[b.ar.ajd()])) ? string.Empty : searchResultRow[b.ar.ajd()].ToString();
                        }
                        else if (fz.GetTaskType() == b.ar.aaq())
                        {
                            // Each recognized ending removes the last b.ar.vp()-separated segment
                            // from ObjectUrl, runs js on the rest, and sets the matching template.
                            // A URL with none of these endings keeps its form and gets b.ar.aim().
                            if (ObjectUrl.EndsWith(b.ar.aex()))
                            {
                                ObjectUrl = js(ObjectUrl.Substring(0, ObjectUrl.LastIndexOf(b.ar.vp())));
                                webTemplate = b.ar.aip();
                            }
                            else if (ObjectUrl.EndsWith(b.ar.aje()))
                            {
                                ObjectUrl = js(ObjectUrl.Substring(0, ObjectUrl.LastIndexOf(b.ar.vp())));
                                webTemplate = b.ar.aim();
                            }
                            else if (ObjectUrl.EndsWith(b.ar.ajf()))
                            {
                                ObjectUrl = js(ObjectUrl.Substring(0, ObjectUrl.LastIndexOf(b.ar.vp())));
                                webTemplate = b.ar.ain();
                            }
                            else if (ObjectUrl.EndsWith(b.ar.ф()))
                            {
                                ObjectUrl = js(ObjectUrl.Substring(0, ObjectUrl.LastIndexOf(b.ar.vp())));
                                webTemplate = b.ar.aio();
                            }
                            else
                            {
                                webTemplate = b.ar.aim();
                            }
                        }

                        GTCDfZ(webTemplate);

                        // Per-item status fields are cleared here so values from the previous row
                        // do not carry into this row's tracking or log entries.
                        LoggedObjectPath = ObjectUrl;
                        dy = ObjectUrl;
                        dz = gc;
                        eh = b.ar.Ѕ();
                        ei = b.ar.Ѕ();
                        ResultRemarks = string.Empty;
                        eb = string.Empty;
                        ec = string.Empty;
                        ResultNumber = 0;
                        Lrplb();

                        // An empty URL does not count toward fn. The counter steps back, so one
                        // more source row is read in its place.
                        if (DBNull.Value.Equals(ObjectUrl) || ObjectUrl == b.ar.aab())
                        {
                            iExportCounter--;
                            continue;
                        }

                        // On the last counted row, ExportItems' connection is closed before the
                        // item is exported. A failure here is only logged.
                        if (iExportCounter == fn - 1)
                        {
                            try
                            {
                                fz.ExportItems.CloseConnection();
                            }
                            catch (Exception exc)
                            {
                                Logger.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ajb(), exc.Message);
                                searchResultRow = null;
                            }
                        }

                        dw = b.ar.ajg();
                        dx = b.ar.ajh();
                        Lrplb();

                        // Target folder check. If a.u.pg(gc) is false, the folder is either
                        // created (status 1) or the item fails with -2. The result is recorded
                        // through it() and kl().
                        if (fz.FileOptions.ExportPhysicalFile)
                        {
                            bool flag = false;

                            if (!a.u.pg(gc))
                            {
                                if (fz.FolderOptions.CreateUnavailableFolder)
                                {
                                    try
                                    {
                                        a.u.lDpGfZ(gc);
                                        ResultNumber = 1;
                                        ResultRemarks = string.Empty;
                                        eb = string.Empty;
                                        ec = b.ar.vv();
                                        ei = b.ar.Ѕ();
                                    }
                                    catch (Exception exc)
                                    {
                                        flag = true;
                                        Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ajb(), b.ar.agr(), gc, exc.Message);
                                        ResultNumber = -2;
                                        ResultRemarks = exc.Message;
                                        ec = b.ar.wd();
                                    }
                                }
                                else
                                {
                                    flag = true;
                                    ResultNumber = -2;
                                    ResultRemarks = b.ar.aji();
                                    ec = b.ar.ajj();
                                    eo = b.ar.ajk();
                                }

                                // Runs for both the created and the failed case, so creating a
                                // folder is also recorded.
                                it();

                                kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                            }

                            // On failure, continue skips the rest of the item, including the fo
                            // reset and Lrplb at the end of the loop body.
                            if (flag)
                            {
                                continue;
                            }
                            else
                            {
                                if (fz.FolderOptions.CreateTimeStampUnderTargetLocation)
                                {
                                    // With timestamp folders on, gc gains a subfolder named from
                                    // dtNow. Because dtNow is captured once, all items of the run
                                    // share it. The subfolder is created here only when the
                                    // metadata file uses the list path.
                                    gc = Path.Combine(gc, dtNow.ToString(b.ar.adx()));

                                    if (fz.Metadata.UseListPathForMetadata)
                                    {
                                        a.u.lDpGfZ(gc);
                                    }
                                }
                            }
                        }

                        // When the metadata file uses the list path, its export path is gc,
                        // including any timestamp subfolder. A missing folder is recorded through
                        // it() and kl(). The item is skipped only when creating missing folders is
                        // not allowed.
                        if (fz.Metadata.CreateMetadataFile)
                        {
                            bool flag = false;

                            if (fz.Metadata.UseListPathForMetadata)
                            {
                                fz.Metadata.MetadataFileExportPath = gc;
                                if (!a.u.pg(fz.Metadata.MetadataFileExportPath))
                                {
                                    if (!fz.Metadata.CreateUnavailableFolder)
                                    {
                                        flag = true;
                                        ResultNumber = -2;
                                        ResultRemarks = b.ar.ajl();
                                        ec = b.ar.ajm();
                                        eo = b.ar.ajn();
                                    }

                                    it();

                                    kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                }
                            }

                            if (flag)
                            {
                                continue;
                            }
                        }

                        try
                        {
                            // Search mode. lv gets the search rules and the URL. The REST service
                            // skips the item query and leads only to the -900 or -801 status. The
                            // other service types query pages through lz when ig is empty, and
                            // record -500 when it is not.
                            if (taskMode == b.ar.bam())
                            {
                                lv(fz.SearchRuleSettings, ObjectUrl);
                                if (searchServiceType != SearchServiceType.RestSearchService)
                                {
                                    if (string.IsNullOrEmpty(ig))
                                    {
                                        // Four string-typed columns. DispatchBufferedSearchResults
                                        // reads them in this order.
                                        ga.Columns.Add(b.ar.abp(), System.Type.GetType(b.ar.Ί()));
                                        ga.Columns.Add(b.ar.vj(), System.Type.GetType(b.ar.Ί()));
                                        ga.Columns.Add(b.ar.aiy(), System.Type.GetType(b.ar.Ί()));
                                        ga.Columns.Add(b.ar.aiz(), System.Type.GetType(b.ar.Ί()));
                                        fj = fz.SearchRuleSettings.RowLimit;
                                        // searchStartRow is the 1-based start row of the page to fetch and
                                        // fj the page size.
                                        lz(searchStartRow, fj);

                                        // When fk is 0, ec is swapped for hk2WK() only while the
                                        // tracking row is saved. The tracking file then holds
                                        // hk2WK(), and kn later sees trackStatus: either
                                        // b.ar.ajo(), or the earlier ec followed by b.ar.ajp().
                                        if (fk == 0)
                                        {
                                            currentList = null;
                                            ResultNumber = 1;
                                            string trackStatus = string.Empty;
                                            if (string.IsNullOrEmpty(ec))
                                            {
                                                ec = hk2WK();
                                                trackStatus = b.ar.ajo();
                                            }
                                            else
                                            {
                                                trackStatus = ec + b.ar.ajp();
                                                ec = hk2WK();
                                            }
                                            ja();
                                            SaveTrackingRow();
                                            it();
                                            ec = trackStatus;

                                            kn(LoggedObjectPath, dz, 0, 0, 0, 0);
                                        }
                                        else if (!string.IsNullOrEmpty(searchErrorMessage))
                                        {
                                            // A non-empty search error marks the item -800 and
                                            // saves it to the tracking file.
                                            ec = searchErrorMessage;
                                            ResultNumber = -800;
                                            ja();
                                            SaveTrackingRow();
                                            it();

                                            kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                        }
                                        else if (fz.SearchRuleSettings.EnableSearchBuffering)
                                        {
                                            // With buffering on, any further pages are fetched
                                            // into ga and then dispatched together, sorted. One
                                            // page (fi == 1) is dispatched directly. With
                                            // buffering off, the further pages are still fetched,
                                            // but nothing is dispatched here.
                                            if (fi == 1)
                                            {
                                                DispatchBufferedSearchResults();
                                            }
                                            else if (fi > 1)
                                            {
                                                for (int i = 1; i < fi && azy; i++)
                                                {
                                                    // Start row of page i + 1. With RowLimit 100 and fi
                                                    // = 3, pages start at 101 and 201. Paging stops
                                                    // early when azy turns false. Convert.ToInt16 throws
                                                    // OverflowException for a value above 32767, and the
                                                    // outer catch logs it.
                                                    searchStartRow = ((i * Convert.ToInt16(fz.SearchRuleSettings.RowLimit)) + 1);
                                                    lz(searchStartRow, fj);
                                                }

                                                DispatchBufferedSearchResults();
                                            }
                                        }
                                        else if (fi > 1)
                                        {
                                            for (int i = 1; i < fi && azy; i++)
                                            {
                                                searchStartRow = ((i * Convert.ToInt16(fz.SearchRuleSettings.RowLimit)) + 1);
                                                lz(searchStartRow, fj);
                                            }
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(ig))
                                    {
                                        // A non-empty ig ends the search for this item as
                                        // Incomplete with status -500. ig itself is kept as the
                                        // remark.
                                        ResultNumber = -500;
                                        ResultRemarks = ig;
                                        ec = b.ar.ajq();
                                        fl = ExportResult.Incomplete;
                                        it();

                                        kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                    }
                                    else
                                    {
                                        ResultNumber = 1;
                                        ec = b.ar.ajr();
                                        fl = ExportResult.Complete;
                                        eo = b.ar.acw();
                                        it();

                                        kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                    }
                                }
                                else if (!string.IsNullOrEmpty(ib) && searchServiceType == SearchServiceType.FullTextsearchService)
                                {
                                    // Full-text search with a non-empty ib gets status -101.
                                    // Unlike the other outcomes, this branch calls neither it()
                                    // nor kl().
                                    ResultNumber = -101;
                                    ec = b.ar.Θ();
                                    ResultRemarks = b.ar.aab();
                                }
                                else if (ih != null && ih.GetObjectVersion().GetServerFamily() == SPVersionFamily.Sp2010 && searchServiceType == SearchServiceType.RestSearchService)
                                {
                                    // Checks ih for null before asking its server version.
                                    ResultNumber = -900;
                                    ec = b.ar.ajs();
                                    ResultRemarks = b.ar.ι();
                                    eo = b.ar.acw();
                                    it();

                                    kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                }
                                else
                                {
                                    ec = searchErrorMessage;
                                    eo = b.ar.acw();
                                    ResultNumber = -801;
                                    it();

                                    kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                }
                            }
                            else
                            {
                                // listName caches the URL of the last list opened. A new
                                // connection is made only when ObjectUrl is neither that URL
                                // (compared ignoring case with the invariant culture) nor starts
                                // with it followed by b.ar.air(). Consecutive rows from the same
                                // list therefore reuse the open list.
                                if (listName == string.Empty || (((string.Compare(listName, ObjectUrl, true,
                                    CultureInfo.InvariantCulture) != 0) &&
                                    !TextUtilities.FilterQuoter.StartsWithOrdinal(ObjectUrl.ToLower(), listName.ToLower() + b.ar.air()))))
                                {
                                    TaskRunnerEventSource.ShowServerBusy(true);
                                    dw = b.ar.ais();
                                    dx = b.ar.ait();
                                    LoggedObjectPath = ObjectUrl;
                                    dz = gc;
                                    eh = b.ar.Ѕ();
                                    ei = b.ar.Ѕ();
                                    Lrplb();
                                    // A new connection object is built for each list change.
                                    // WLqt4Z resolves the URL through it and reports the kind of
                                    // object it found in remoteObjectType.
                                    fy = new VersionSelector(cz, db(), fz.SourceSite.Provider, OVau3Z);
                                    RemoteObjectType remoteObjectType = RemoteObjectType.Web;
                                    Object remoteObject = WLqt4Z(ObjectUrl, fy, ref remoteObjectType);

                                    // No object, or an object that resolved to a web, records
                                    // -700. The tracking file gets ec set to b.ar.ajt(), while
                                    // it() and kl() see b.ar.κ().
                                    if (remoteObject == null || remoteObjectType == RemoteObjectType.Web)
                                    {
                                        listName = currentList == null ? string.Empty : currentList.GetRootFolder().GetFullUrl();
                                        // url keeps the remarks present at this point. If these
                                        // still equal b.ar.aab(), b.ar.bao() is used. url outlives
                                        // this row and is reused by the -700 branch further down.
                                        url = ResultRemarks == b.ar.aab() ? b.ar.bao() : ResultRemarks;
                                        eo = b.ar.acw();
                                        ResultNumber = -700;
                                        ResultRemarks = url;
                                        ec = b.ar.κ();
                                        ek = string.Empty;
                                        OOkLy = 2;
                                        el = true;
                                        it();

                                        kl(LoggedObjectPath, dz, 0, 0, 0, 0);

                                        ja();
                                        ec = b.ar.ajt();
                                        SaveTrackingRow();

                                        continue;
                                    }
                                    else
                                    {
                                        // The previous list is disposed before being replaced so
                                        // it is not left open.
                                        if (currentList != null)
                                        {
                                            currentList.Dispose();
                                            currentList = null;
                                        }

                                        // A List result is taken as the site object and
                                        // currentList stays null, so the code below exports it
                                        // through the currentWeb branch.
                                        if (remoteObjectType == RemoteObjectType.List)
                                        {
                                            if (currentWeb != null)
                                            {
                                                currentWeb.Dispose();
                                                currentWeb = null;
                                            }

                                            currentWeb = (RemoteSiteModel.ConnectedSiteInfo)remoteObject;
                                        }
                                        else
                                        {
                                            hw = b.ar.aab();

                                            // For recycle bin, folder, file and document set
                                            // version results, the list and its web are taken from
                                            // the object itself.
                                            if (remoteObjectType == RemoteObjectType.RecycleBin)
                                            {
                                                currentList = (RemoteSiteModel.SiteList)remoteObject;
                                                currentWeb = currentList.GetWeb();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.Folder)
                                            {
                                                RemoteSiteModel.DocumentRecord folder = (RemoteSiteModel.DocumentRecord)remoteObject;
                                                currentList = folder.GetList();
                                                currentWeb = currentList.GetWeb();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.File)
                                            {
                                                RemoteSiteModel.LibraryFolder file = (RemoteSiteModel.LibraryFolder)remoteObject;
                                                currentList = file.GetList();
                                                currentWeb = currentList.GetWeb();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.DocumentSetVersion)
                                            {
                                                RemoteSiteModel.ExportItem documentSetVersion = (RemoteSiteModel.ExportItem)remoteObject;
                                                currentList = documentSetVersion.GetList();
                                                currentWeb = currentList.GetWeb();
                                            }

                                            // currentList is null here when the object type is none of
                                            // the four handled ones; that case is recorded as -700
                                            // and the item is skipped.
                                            if (currentList != null)
                                            {
                                                // InitializeExport is called with the list and
                                                // ColumnSet. Storing listName lets the following
                                                // rows of this list skip the reconnect.
                                                InitializeExport(currentList, ref ColumnSet, true);
                                                listName = currentList.GetFullUrl();

                                                if (fz.ListRuleSettings.ApplyExportCondition ||
                                                    fz.FolderRuleSettings.ApplyExportCondition ||
                                                    fz.ItemRuleSettings.ApplyExportCondition)
                                                {
                                                    // ib is cleared before the folder and item metadata
                                                    // rules run through lg and lh.
                                                    ib = string.Empty;
                                                    lg(fz.FolderMetadataRules);
                                                    lh(fz.ItemMetadataRules);
                                                
                                                }
                                            }
                                            else
                                            {
                                                // An unhandled object type clears listName, so the
                                                // next row connects again. The remark reuses url,
                                                // which may hold a value from an earlier row.
                                                listName = string.Empty;
                                                ResultNumber = -700;
                                                ResultRemarks = url;
                                                ec = b.ar.aib();
                                                it();
                                                ja();

                                                kl(LoggedObjectPath, dz, 0, 0, 0, 0);
                                                ec = b.ar.bao();
                                                eo = b.ar.acw();

                                                SaveTrackingRow();
                                                continue;
                                            }
                                        }
                                    }
                                }
                                
                                // With a list open, the list's fields and settings are loaded and
                                // jk exports using this row's filter parameter. A Break result
                                // from jk ends the whole loop, not only this row.
                                if (currentList != null)
                                {
                                    PrepareCustomMetadataRuleTableStructure();
                                    listColumns = currentList.GetListFields();
                                    b.x.TimeOffsetMinutes = currentList.b3xyB();
                                    b.x.baf = currentList.__n44743630dc4ac83e8f128480();
                                    b.x.bae = currentList.GetWeb();
                                    if (jk(filterParam) == ProcessState.Break)
                                    {
                                        break;
                                    }
                                }
                                else if (currentWeb != null)
                                {
                                    // Without a list, the web is checked for folder properties
                                    // with a non-empty id. If found, it goes through
                                    // ExportFolderNode, otherwise through ji. Both may update url
                                    // and listName by reference.
                                    RemoteSiteModel.FolderNode documentSetProperties = currentWeb.B6Xkh();

                                    if (documentSetProperties != null && !Guid.Equals(documentSetProperties.gXBce(), Guid.Empty))
                                    {
                                        ExportFolderNode(documentSetProperties, gc, ref url, ref listName, filterParam);
                                    }
                                    else
                                    {
                                        ji(currentWeb, gc, ref url, ref listName, filterParam);
                                    }
                                }
                                else
                                {
                                    Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ajb(), b.ar.aju());
                                }
                            }                            
                        }
                        catch (Exception exc)
                        {
                            // Any exception from this row is logged with its URL, and the loop
                            // moves on to the next row.
                            Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ajv(), exc.Message, ObjectUrl);
                        }
                        // Reached only when the row was not skipped by continue. The fo flag set
                        // to false at the start of the row is restored here.
                        fo = true;
                        Lrplb();
                    }
                }
            }
            // Runs even when preparation returned false or the loop stopped early.
            CloseExport();
        }

        /// <summary>
        /// Sends the buffered search rows in ga to a DirectSearchSink in URL order, one by one, as
        /// long as azy stays true. Exceptions are logged, and ga is emptied in every case, so the
        /// next item starts with an empty, column-less table.
        /// </summary>
        private void DispatchBufferedSearchResults()
        {
            try
            {
                // The query is deferred, so sorting happens when the foreach starts and a sort
                // failure reaches the catch. Field<string> turns DBNull into null, and nulls sort
                // first under the default string comparer.
                var sortedRows = from searchResultRow in ga.AsEnumerable() orderby searchResultRow.Field<string>(b.ar.vj()) select searchResultRow;
                DirectSearchSink searchResultDispatcher = new DirectSearchSink(this);

                foreach (DataRow searchResultRow in sortedRows)
                {
                    if (azy)
                    {
                        // Values are passed in the column order set up in beginExport. ToString
                        // turns DBNull into an empty string.
                        searchResultDispatcher.DispatchSearchResult(
                            searchResultRow[b.ar.abp()].ToString(),
                            searchResultRow[b.ar.vj()].ToString(),
                            searchResultRow[b.ar.aiy()].ToString(),
                            searchResultRow[b.ar.aiz()].ToString());
                    }
                    else
                    {
                        // When azy turns false partway through, ZYKeJ is called with ObjectLookup
                        // and the method returns. The finally block still clears ga.
                        ih.RequestManager.ZYKeJ(RequestType.ObjectLookup);
                        return;
                    }
                }                
            }
            catch (Exception exc)
            {
                Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.aja(), exc.Message);
            }
            finally
            {
                if (ga != null)
                {
                    ga.Clear();
                    ga.Columns.Clear();
                }
            }
        }

        /// <summary>
        /// Builds a folder name from the configured template by replacing its tokens with values
        /// from a folder or document set version. An empty template gives an empty string. Other
        /// object types get the template back unchanged.
        /// </summary>
        private string ResolveSearchFolderName(Object remotelist, RemoteObjectType remoteObjectType)
        {            
            string eventTitle = string.Empty;

            try
            {
                if (!string.IsNullOrEmpty(fz.FolderOptions.SearchFolderName))
                {
                    eventTitle = fz.FolderOptions.SearchFolderName;

                    if (remoteObjectType == RemoteObjectType.DocumentSetVersion)
                    {
                        RemoteSiteModel.ExportItem documentSetVersion = (RemoteSiteModel.ExportItem)remotelist;

                        // Tokens are replaced one after another. Text put in by an earlier
                        // replacement, such as a list title, can itself match a later token and be
                        // replaced too.
                        eventTitle = eventTitle.Replace(b.ar.adv(), documentSetVersion.GetList().BYp5WZ());
                        eventTitle = eventTitle.Replace(b.ar.aeb(), documentSetVersion.GetWeb().BYp5WZ());
                        eventTitle = eventTitle.Replace(b.ar.aec(), fz.GetTaskName());
                        eventTitle = eventTitle.Replace(b.ar.aiw(), documentSetVersion.__na9ab47c819acd40444456dc7());
                        // The timestamp uses the current time of this call, not the run-wide dtNow
                        // used for the timestamp folder.
                        eventTitle = eventTitle.Replace(b.ar.adw(), System.DateTime.Now.ToString(b.ar.adx()));
                        eventTitle = eventTitle.Replace(b.ar.ael(), kb(documentSetVersion.GetLastModifiedBy()));
                        eventTitle = eventTitle.Replace(b.ar.aek(), kb(documentSetVersion.nQbPw()));
                    }
                    else if (remoteObjectType == RemoteObjectType.Folder)
                    {
                        RemoteSiteModel.DocumentRecord folder = (RemoteSiteModel.DocumentRecord)remotelist;

                        eventTitle = eventTitle.Replace(b.ar.adv(), folder.GetList().BYp5WZ());
                        eventTitle = eventTitle.Replace(b.ar.aeb(), folder.GetWeb().BYp5WZ());
                        eventTitle = eventTitle.Replace(b.ar.aec(), fz.GetTaskName());
                        eventTitle = eventTitle.Replace(b.ar.aiw(), folder.__na9ab47c819acd40444456dc7());
                        eventTitle = eventTitle.Replace(b.ar.adw(), System.DateTime.Now.ToString(b.ar.adx()));
                        eventTitle = eventTitle.Replace(b.ar.ael(), kb(folder.GetLastModifiedBy()));
                        eventTitle = eventTitle.Replace(b.ar.aek(), kb(folder.nQbPw()));
                    }
                }
            }
            catch (Exception exc)
            {
                // On an exception, the error is logged and the template is returned with only the
                // replacements made before the failure.
                Logger.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.aix(), exc.Message);
            }

            return eventTitle;            
        }

        #endregion

    }
}
