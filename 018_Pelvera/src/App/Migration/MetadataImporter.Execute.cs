/*
 * Runs a batch migration one row at a time. Each page of the export-item table supplies one source
 * path and one destination path. For each row the method reuses or rebuilds the source and
 * destination connections, creates a missing destination site or list, copies site columns and
 * content types, and imports the content. It then carries over alerts, workflow associations and
 * task assignments before writing summary report rows. Nearly all working state lives in fields of
 * the partial class that the called helpers also read and write (objSourceList,
 * objDestinationList, objDestinationService, iState and the str* report fields), so each
 * WriteReport call records whatever those fields hold at that moment. After the loop it reapplies
 * broken permission inheritance, synchronizes web parts for the web pairs it collected, and resets
 * the query and crawler objects of both sides.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Web;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using AuthModels;
using Encryption;
using Logging;
using RemoteModel;
using SheetReading;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Methods

        /// <summary>
        /// Rows are processed only when both IsConfigured and CanExecute return true. Otherwise the
        /// code skips straight to the finishing steps after the loop: the finished log entry, the
        /// broken-hierarchy pass, web-part synchronization, Complete and the resets. Those steps
        /// run in every case.
        /// </summary>
        internal override void Execute()
        {
            // Holds the path of the last source list whose preparation finished. Each new row is
            // compared with it to decide whether the open source connection can be reused. It is
            // set only after both lists are resolved and is cleared on source failures, so an
            // empty value forces a reconnect on the next row.
            string strPreviousSource = string.Empty;
            // Plays the same role for the destination side: the last destination list path that
            // was fully prepared. It is cleared whenever a destination lookup fails so the next
            // row reconnects.
            string strPreviousDestination = string.Empty;
            // These locals are declared outside the loop, so each one keeps the previous row's
            // value when a row lacks the matching column. strName comes from the name column in
            // site mode and from the source suffix in list mode, and is then handed to
            // SetObjectType.
            string strName = string.Empty;
            string strShowSubWebs = string.Empty;
            string strSubSiteOption = string.Empty;
            string strCreateTopLevelSite = string.Empty;
            string strActivateFeature = string.Empty;

            // Created once per run rather than once per row, so skipped-column entries gathered by
            // the import helpers accumulate across all rows of the batch.
            dictSkippedColumns = new Dictionary<string, string>();

            DataRow drFilterRow = null;

            // Both checks must pass before any per-run list is allocated or any page is read. When
            // either fails, nothing inside this block runs.
            if (IsConfigured() && CanExecute())
            {
                // Progress totals use the row count from the batch file, counting one unit per
                // row.
                ulTotalItemCount = (ulong)iFilecount;
                // Buffering is read once per run from the product settings and then applies to
                // every row.
                bBufferingEnabled = ProductBufferingSettings.IsEnabled();
                // The template caches start empty. They are replaced with the templates of the
                // source and destination webs each time the destination connection is rebuilt.
                // Site columns are collected per prepared list and cleared again after they are
                // exported.
                lstDestinationWebTemplates = new List<WebTemplateInfo>();
                lstSourceWebTemplates = new List<WebTemplateInfo>();
                lstSourceListTemplates = new List<ListTemplateInfo>();
                lstDestinationListTemplates = new List<ListTemplateInfo>();
                lstSiteColumns = new List<ColumnDefinition>();
                lstExportSettings = new List<ExportSettings>();
                lstSkippedUsers = new List<SkippedPrincipal>();

                // Runs once, after the per-run lists are created and before the first page is
                // read.
                InitializeExport();

                // nIndex counts rows that had both a source and a destination, while nPageIndex
                // counts pages read. The two move together except when a blank row decrements
                // nIndex.
                int nIndex = 0;
                int nPageIndex = 0;

                // Each iteration handles one page, and each page carries a single row because only
                // Rows[0] is used. Example: with iFilecount 3 and a blank row on page 1, nIndex
                // goes to 1, back to 0 and then to 1 again while the page index moves on to 2.
                // Pages 0, 2 and 3 are therefore processed, and the blank row does not use up one
                // of the three counts.
                for (; nIndex < iFilecount; nIndex++, nPageIndex++)
                {
                    // Cleared first for the iteration. A null row below means the read failed, and
                    // the whole row body is then skipped.
                    drFilterRow = null;
                    try
                    {
                        // Loads the page for this iteration; only the first row of the page is
                        // used as the batch entry.
                        objConfig.ExportItems.ReadPage(nPageIndex);
                        // An empty page makes Rows[0] throw, and the catch below treats that like
                        // any other read failure.
                        drFilterRow = objConfig.ExportItems.CurrentPage.Rows[0];

                        // In list mode, when the batch file doubles as the lookup file, the lookup
                        // table is read at the same page index so its row lines up with the export
                        // row. dtLookupDetails is emptied first and then holds a copy of that
                        // single row's values.
                        if (ListName == Strings.ListMigrationMode() && objConfig.IsBatchFileUsedAsLookupFile)
                        {
                            objConfig.Lookup.ReadPage(nPageIndex);
                            dtLookupDetails.Rows.Clear();
                            DataRow drLookup = dtLookupDetails.NewRow();
                            drLookup.ItemArray = objConfig.Lookup.CurrentPage.Rows[0].ItemArray;
                            dtLookupDetails.Rows.Add(drLookup);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A read failure is logged at info level and the row is treated as
                        // missing. The body is skipped but the loop still advances both counters,
                        // so a failed row does count toward iFilecount.
                        ExportLogger.Instance().WriteToLog(Strings.LogSourceExport(), Strings.LogInfo(), ex.Message);
                        drFilterRow = null;
                    }

                    // Per-row flags. bListCreated records that this row created the destination
                    // list, which later chooses between the created-list reports, column export
                    // and the metadata update.
                    isMigrationDisabled = false;
                    bListCreated = false;
                    bItemStateChanged = false;
                    bSiteStateChanged = false;

                    // Per-row collections are rebuilt so values gathered while importing one row
                    // cannot leak into the next. lstBrokenHierarchy is also recreated here, so the
                    // hierarchy pass after the loop sees only what was gathered after the last
                    // iteration began.
                    dictAttachments = new Dictionary<string, List<FieldValueEntry>>();
                    dictFieldValues = new Dictionary<string, List<FieldValueEntry>>();

                    lstHiddenFieldIds = new List<string>();
                    lstBrokenHierarchy = new List<VersionMapping>();
                    lstSkippedCustomItemPermissions = new List<string>();
                    lstPendingParameters = new List<ExportParameters>();
                    lstParameterEntries = new List<ExportParameters>();

                    if (drFilterRow != null)
                    {
                        // When bIsRunning has turned false, the run stops before this row is
                        // processed. The finishing steps after the loop still run.
                        if (!bIsRunning)
                            break;

                        // The percentage trackers for the progress display start over for each
                        // row. IgnoreCounter stays false until the row's summary is written at the
                        // end of the iteration.
                        dNextExpectPercentage = 1d;
                        dPreviousUpdatedPercentage = 0d;
                        IgnoreCounter = false;
                        // iCurrentItemCount reports how many rows were already counted, so the
                        // first row shows 0.
                        iCurrentItemCount = nIndex;
                        // A null cell becomes an empty string. The value is then trimmed and
                        // passed through TrimTillSource before use, and the destination cell gets
                        // the same treatment.
                        strCurrentSource = System.DBNull.Value.Equals(drFilterRow[Strings.SourceColumn()]) ? "" : drFilterRow[Strings.SourceColumn()].ToString();
                        strCurrentSource = TrimTillSource(strCurrentSource.Trim());
                        strCurrentDestination = System.DBNull.Value.Equals(drFilterRow[Strings.DestinationColumn()]) ? "" : drFilterRow[Strings.DestinationColumn()].ToString();
                        strCurrentDestination = TrimTillSource(strCurrentDestination.Trim());
                        // Site migration reads optional columns one by one. IndexOf returning -1
                        // means the column is absent, and the variable then keeps the value an
                        // earlier row gave it.
                        if (objConfig.GetMigrationType() == Strings.SiteMigrationMode())
                        {
                            if (drFilterRow.Table.Columns.IndexOf(Strings.NameColumn()) != -1)
                                strName = System.DBNull.Value.Equals(drFilterRow[Strings.NameColumn()]) ? "" : drFilterRow[Strings.NameColumn()].ToString();
                            if (drFilterRow.Table.Columns.IndexOf(Strings.CreateSiteColumn()) != -1)
                                strCreateTopLevelSite = System.DBNull.Value.Equals(drFilterRow[Strings.CreateSiteColumn()]) ? "" : drFilterRow[Strings.CreateSiteColumn()].ToString();
                            if (drFilterRow.Table.Columns.IndexOf(Strings.TypeColumn()) != -1)
                                strSiteType = System.DBNull.Value.Equals(drFilterRow[Strings.TypeColumn()]) ? "" : drFilterRow[Strings.TypeColumn()].ToString();
                            if (drFilterRow.Table.Columns.IndexOf(Strings.ActivateFeatureColumn()) != -1)
                                strActivateFeature = System.DBNull.Value.Equals(drFilterRow[Strings.ActivateFeatureColumn()]) ? "" : drFilterRow[Strings.ActivateFeatureColumn()].ToString();

                            // CreateTopLevelSite changes only when the cell has text, so an empty
                            // cell keeps the setting from the previous row or from the
                            // configuration. Convert.ToBoolean accepts only true or false text,
                            // ignoring case. ActivateFeature instead goes through bool.TryParse,
                            // which stores false when the text does not parse.
                            if (!string.IsNullOrEmpty(strCreateTopLevelSite))
                                objConfig.SiteOptions.CreateTopLevelSite = System.Convert.ToBoolean(strCreateTopLevelSite);
                            if (!string.IsNullOrEmpty(strActivateFeature))
                                bool.TryParse(strActivateFeature, out objConfig.SiteOptions.ActivateFeature);
                        }
                        else if (objConfig.GetMigrationType() == Strings.ListMigrationMode())
                        {
                            // List migration marks the object type with a suffix on the source
                            // path. The four suffixes are tested in order, and the first match
                            // sets strName to the matching name. It also cuts the path at the last
                            // suffix separator, passes the rest through TrimTillSource again and
                            // records the suffix for later use.
                            if (strCurrentSource.EndsWith(Strings.SuffixFirst()))
                            {
                                strName = Strings.NameFirst();
                                strCurrentSource = TrimTillSource(strCurrentSource.Substring(0, strCurrentSource.LastIndexOf(Strings.SuffixSeparator())));
                                strSourceSuffix = Strings.SuffixFirst();
                            }
                            else if (strCurrentSource.EndsWith(Strings.SuffixSecond()))
                            {
                                strName = Strings.NameSecond();
                                strCurrentSource = TrimTillSource(strCurrentSource.Substring(0, strCurrentSource.LastIndexOf(Strings.SuffixSeparator())));
                                strSourceSuffix = Strings.SuffixSecond();
                            }
                            else if (strCurrentSource.EndsWith(Strings.SuffixThird()))
                            {
                                strName = Strings.NameThird();
                                strCurrentSource = TrimTillSource(strCurrentSource.Substring(0, strCurrentSource.LastIndexOf(Strings.SuffixSeparator())));
                                strSourceSuffix = Strings.SuffixThird();
                            }
                            else if (strCurrentSource.EndsWith(Strings.SuffixFourth()))
                            {
                                strName = Strings.NameFourth();
                                strCurrentSource = TrimTillSource(strCurrentSource.Substring(0, strCurrentSource.LastIndexOf(Strings.SuffixSeparator())));
                                strSourceSuffix = Strings.SuffixFourth();
                            }
                            else
                            {
                                // Without a recognised suffix the path is left whole, the second
                                // name is used as the default object type and the suffix is empty.
                                strName = Strings.NameSecond();
                                strSourceSuffix = "";
                            }

                            // The chosen suffix is logged for every list-mode row, including an
                            // empty one.
                            ExportLogger.Instance().WriteToLog(Strings.LogSourceExport(), Strings.LogInfo(), Strings.LogSuffixMessage(), strSourceSuffix);
                        }
                        // In site mode strName comes from the name column, or from an earlier row
                        // when this row lacks that column.
                        SetObjectType(strName);
                        // ListName decides this step. In site mode the show-subsites and
                        // subsite-option cells are passed to ApplySiteOptions, and each keeps its
                        // earlier value when its column is absent.
                        if (ListName == Strings.SiteMigrationMode())
                        {
                            if (drFilterRow.Table.Columns.IndexOf(Strings.ShowSubSitesColumn()) != -1)
                                strShowSubWebs = System.DBNull.Value.Equals(drFilterRow[Strings.ShowSubSitesColumn()]) ? "" : drFilterRow[Strings.ShowSubSitesColumn()].ToString();
                            if (drFilterRow.Table.Columns.IndexOf(Strings.SubSiteOptionColumn()) != -1)
                                strSubSiteOption = System.DBNull.Value.Equals(drFilterRow[Strings.SubSiteOptionColumn()]) ? "" : drFilterRow[Strings.SubSiteOptionColumn()].ToString();

                            ApplySiteOptions(strShowSubWebs, strSubSiteOption);
                        }
                        // The export and import formats are reset for each row; only the list-mode
                        // branch below fills the export format. The attachment column is reloaded
                        // from the configuration every time.
                        strExportFormat = string.Empty;
                        strImportFormat = string.Empty;
                        strAttachmentColumn = objConfig.AttachmentSettings.AttachmentColumn;

                        if (ListName == Strings.ListMigrationMode())
                        {
                            // In list mode a missing type column sets the default site type. In
                            // site mode a missing column instead leaves the previous row's value.
                            if (drFilterRow.Table.Columns.IndexOf(Strings.ExportFormatColumn()) != -1)
                                strExportFormat = System.DBNull.Value.Equals(drFilterRow[Strings.ExportFormatColumn()]) ? "" : drFilterRow[Strings.ExportFormatColumn()].ToString();
                            if (drFilterRow.Table.Columns.IndexOf(Strings.TypeColumn()) != -1)
                                strSiteType = System.DBNull.Value.Equals(drFilterRow[Strings.TypeColumn()]) ? "" : drFilterRow[Strings.TypeColumn()].ToString();
                            else
                                strSiteType = Strings.DefaultSiteType();
                        }

                        // The report fields are reset to the row's raw paths, with placeholder
                        // item values and a neutral state of 0, so nothing from the previous row
                        // shows for this one.
                        strSourcePath = strCurrentSource;
                        strSourceUrl = strCurrentSource;
                        strDestinationPath = strCurrentDestination;
                        strDestinationUrl = strCurrentDestination;
                        strItemType = Strings.EmptyValue();
                        strItemName = Strings.EmptyValue();
                        strItemPath = Strings.EmptyValue();
                        strMessage = "";
                        strStatus = "";
                        iState = 0;
                        strSkippedUsers = string.Empty;
                        // This is the row's first progress update and shows its raw paths.
                        UpdateProgress();

                        // A row needs both a source and a destination. Otherwise it is skipped
                        // without a report, summary or counter change.
                        if (System.DBNull.Value.Equals(strCurrentSource) || strCurrentSource == "" || System.DBNull.Value.Equals(strCurrentDestination) || strCurrentDestination == "")
                        {
                            // Undoing the increment that the loop header will apply keeps nIndex
                            // at the same count. Blank rows therefore do not count toward
                            // iFilecount, while nPageIndex still moves on to the next page.
                            nIndex--;
                            continue;
                        }

                        // The reader connection is closed as soon as the last counted row has been
                        // read, before that row is processed. A close failure is logged as an
                        // error and processing of the row goes on.
                        if (nIndex == iFilecount - 1)
                        {
                            try
                            {
                                objConfig.ExportItems.CloseConnection();
                            }
                            catch (Exception ex)
                            {
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceExport(), Strings.LogError(), ex.Message);
                                drFilterRow = null;
                            }
                        }

                        // Set when either connection is rebuilt on this row. It decides whether
                        // the content type, site column and view preparation further down runs.
                        bool bCheckSourceDestination = false;
                        strCurrentAction = Strings.ActionPreparing();

                        // The path fields are written again with cleared source and destination
                        // titles before the preparing status is shown.
                        strSourcePath = strCurrentSource;
                        strSourceUrl = strCurrentSource;
                        strDestinationPath = strCurrentDestination;
                        strDestinationUrl = strCurrentDestination;
                        strItemType = Strings.EmptyValue();
                        strItemName = Strings.EmptyValue();
                        strItemPath = Strings.EmptyValue();
                        strSourceTitle = "";
                        strDestinationTitle = "";
                        UpdateProgress();

                        // The source connection is rebuilt in three cases: there is no previous
                        // source; the new path differs (ignoring case) and is not beneath the
                        // previous one; or an earlier item set isSourceAnyPreviousItemDiffered.
                        // Example: with a previous path P, a row for P itself, or for P followed
                        // by the path delimiter and a folder name, reuses the open list, while any
                        // other path reconnects.
                        if (strPreviousSource == string.Empty || (string.Compare(strPreviousSource, strCurrentSource, true, CultureInfo.InvariantCulture) != 0
                            && !TokenEncoder.FormatHelper.ContainsText(strCurrentSource.ToLower(), string.Concat(strPreviousSource.ToLower(), Strings.PathDelimiter()))) || isSourceAnyPreviousItemDiffered)
                        {
                            bCheckSourceDestination = true;

                            // The old source objects are disposed and cleared before a new session
                            // is created. A failed lookup below then leaves them null instead of
                            // pointing at the previous list.
                            if (objSourceList != null)
                            {
                                objSourceList.Dispose();
                                objSourceList = null;
                            }

                            if (objSourceWeb != null)
                            {
                                objSourceWeb.Dispose();
                                objSourceWeb = null;
                            }

                            // Called with true whenever a connection is rebuilt, and called again
                            // with false once per row after the preparation checks.
                            TaskRunnerEventSource.ReleaseResources(true);
                            // The source session uses the user's credentials and authentication
                            // mode, while the destination session below uses the fallback
                            // credentials and mode. Both share the credential store, and each gets
                            // a newly built request token.
                            sessSource = new ContextProvider(UserCredentials, BuildRequestToken(), AuthenticationMode, objConfig.SourceSite.Provider, objCredentialStore);

                            // Returns the list for a list path, or null. objSourceWeb was cleared
                            // above, so a non-null web in the branch below can only have come from
                            // this call.
                            objSourceList = GetSharePointObject(strCurrentSource, sessSource, SharePointEnvironment.SourceSharePoint);
                            if (objSourceList != null)
                            {
                                // A source list excluded by the migration filter is reported as
                                // skipped with state 2, and the row ends. strPreviousSource is not
                                // updated, so the next row reconnects.
                                if (!ShouldMigrateListItem(objSourceList))
                                {
                                    iState = 2;
                                    // Both titles show the source list title, because no
                                    // destination has been looked up yet.
                                    strSourceTitle = objSourceList.GetTitle();
                                    strDestinationTitle = objSourceList.GetTitle();
                                    strStatus = Strings.StatusSkipped();
                                    WriteReport();

                                    continue;
                                }
                                // The list's parent web becomes the source web used for templates,
                                // service clients, content types and user lookups.
                                objSourceWeb = objSourceList.GetWeb();
                            }
                            else if (objSourceWeb != null)
                            {
                                // When only a web was found, its URL must equal the decoded,
                                // trimmed row path. A mismatch means the path named neither a list
                                // nor this web. The row is then reported with state -700 as source
                                // not found, skipped items are written, counters reset, and the
                                // next row reconnects.
                                if (!string.Equals(objSourceWeb.GetUrl(), HttpUtility.UrlDecode(strCurrentSource.Trim()), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    strPreviousSource = string.Empty;
                                    iState = -700;
                                    strMessage = Strings.MessageSourceMismatch();
                                    strStatus = Strings.StatusSourceNotFound();
                                    WriteReport();
                                    WriteSkippedItems();
                                    InitializeCounter();

                                    continue;
                                }

                                // A web excluded by the filter is reported as skipped, using its
                                // own URL and title on both sides of the report.
                                if (!ShouldMigrateWebItem(objSourceWeb))
                                {
                                    iState = 2;
                                    strSourcePath = objSourceWeb.GetUrl();
                                    strSourceUrl = objSourceWeb.GetUrl();
                                    strSourceTitle = objSourceWeb.GetTitle();
                                    strDestinationTitle = objSourceWeb.GetTitle();
                                    strStatus = Strings.StatusSkipped();
                                    WriteReport();

                                    continue;
                                }
                            }
                        }

                        // Applies the same reuse test as the source side to the destination path,
                        // again forced by isSourceAnyPreviousItemDiffered.
                        if (strPreviousDestination == string.Empty || (string.Compare(strPreviousDestination, strCurrentDestination, true, CultureInfo.InvariantCulture) != 0
                            && !TokenEncoder.FormatHelper.ContainsText(strCurrentDestination.ToLower(), string.Concat(strPreviousDestination.ToLower(), Strings.PathDelimiter()))) || isSourceAnyPreviousItemDiffered)
                        {
                            bCheckSourceDestination = true;

                            if (objDestinationList != null)
                            {
                                // The pending include result is flushed with the fallback
                                // credentials while the old destination list still exists. Only
                                // after that is the list disposed.
                                FlushIncludeResult(objIncludeResult, FallbackCredentials, false);
                                objDestinationList.Dispose();
                                objDestinationList = null;
                            }

                            if (objDestinationWeb != null)
                            {
                                objDestinationWeb.Dispose();
                                objDestinationWeb = null;
                            }

                            TaskRunnerEventSource.ReleaseResources(true);

                            // Stays true unless creating a top-level site fails. It also gates
                            // list creation below, so no list is created into a site whose
                            // creation failed.
                            bool bCreateResult = true;

                            sessDestination = new ContextProvider(FallbackCredentials, BuildRequestToken(), FallbackAuthenticationMode, objConfig.DestinationSite.Provider, objCredentialStore);
                            // A list path yields the destination list. For a web path the list
                            // stays null, and objDestinationWeb, cleared above, is whatever this
                            // call leaves set.
                            objDestinationList = GetSharePointObject(strCurrentDestination, sessDestination, SharePointEnvironment.DestinationSharePoint);

                            // A source list paired with a destination that resolved only to a web
                            // whose URL is not the row's destination path means the destination
                            // path is wrong, and the row is reported as destination not found.
                            // When the URLs match, the path named the web itself, and a list is
                            // found or created in it below.
                            if (objSourceList != null && objDestinationList == null && objDestinationWeb != null
                                && !string.Equals(objDestinationWeb.GetUrl(), HttpUtility.UrlDecode(strCurrentDestination.Trim()), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Clearing the previous destination path forces a reconnect on the
                                // next row, even if that row's path matches this one.
                                strPreviousDestination = string.Empty;
                                iState = -700;
                                strMessage = Strings.MessageDestinationMismatch();
                                strStatus = Strings.StatusDestinationNotFound();
                                WriteReport();
                                WriteSkippedItems();
                                InitializeCounter();
                                continue;
                            }

                            strCurrentAction = Strings.ActionConnecting();
                            UpdateProgress();

                            // Template lists are taken from whichever webs resolved. A side
                            // without a web keeps the empty list from the start of the run, or the
                            // lists loaded for an earlier connection.
                            if (objDestinationWeb != null)
                            {
                                lstDestinationWebTemplates = objDestinationWeb.GetWebTemplates();
                                lstDestinationListTemplates = objDestinationWeb.GetListTemplates();
                            }

                            if (objSourceWeb != null)
                            {
                                lstSourceWebTemplates = objSourceWeb.GetWebTemplates();
                                lstSourceListTemplates = objSourceWeb.GetListTemplates();
                            }

                            // Top-level site creation applies only when the option is on and the
                            // source row resolved to a web rather than a list.
                            if (objConfig.SiteOptions.CreateTopLevelSite && objSourceList == null)
                            {
                                bool bSkipCreateSite = false;
                                // Logged at warning level before any check, even when an existing
                                // subweb is then reused.
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogWarning(), Strings.LogCreatingSite());

                                string strWebTemplate = string.Empty;
                                if (objSourceWeb != null && objDestinationWeb != null)
                                {
                                    try
                                    {
                                        // An existing subweb with the source web's title is
                                        // reused: creation is skipped and the destination path
                                        // becomes that subweb's URL. Any error from the lookup is
                                        // swallowed, and creation is then attempted instead.
                                        ExportRequest objExistingWeb = objDestinationWeb.FindSubWeb(objSourceWeb.GetTitle());
                                        if (objExistingWeb != null)
                                        {
                                            bSkipCreateSite = true;
                                            strCurrentDestination = objExistingWeb.GetUrl();
                                        }
                                    }
                                    catch (Exception)
                                    {
                                    }

                                    if (!bSkipCreateSite)
                                    {
                                        // With the default site type and a source from the 2007
                                        // family on, the source web's own template is used.
                                        // Families up to 2010 read it through a list service
                                        // client, and later families through GetTemplateName. Any
                                        // other type is matched by title against the destination's
                                        // web templates, ignoring case, and the first match's name
                                        // is used.
                                        if (strSiteType == Strings.DefaultSiteType() && objSourceWeb.GetVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
                                        {
                                            if (objSourceWeb.GetVersion().GetFamily() <= SPVersionFamily.SharePoint2010)
                                            {
                                                objSourceService = new SharePointListClient(objSourceWeb.GetUrl(), objSourceWeb.GetConnection(),
                                                    objSourceWeb.RequestManager, objSourceWeb.GetVersion());

                                                // A source service that cannot connect means the
                                                // template cannot be read. The row is reported with
                                                // state -1 as template missing, with the message
                                                // chosen by migration mode, and skipped.
                                                if (objSourceService != null && objSourceService.IsConnected)
                                                {
                                                    string strTemplateError = string.Empty;
                                                    strWebTemplate = objSourceService.GetWebTemplate(out strTemplateError);
                                                    bCreateResult = ExportSite(strWebTemplate);
                                                }
                                                else
                                                {
                                                    bCreateResult = false;
                                                    iState = -1;
                                                    strStatus = Strings.StatusTemplateMissing();
                                                    if (objConfig.GetMigrationType() == Strings.SiteMigrationMode())
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingList();
                                                    }
                                                    else
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingSite();
                                                    }
                                                    WriteReport();
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                // Newer families expose the template name directly
                                                // on the web object, so no service client is needed.
                                                strWebTemplate = objSourceWeb.GetTemplateName();
                                                bCreateResult = ExportSite(strWebTemplate);
                                            }
                                        }
                                        else
                                        {
                                            // Example: a site type equal to a destination
                                            // template's title in any letter case selects that
                                            // template's Name for ExportSite. With no match, the
                                            // row fails as template missing.
                                            IEnumerable<WebTemplateInfo> lstTemplates = lstDestinationWebTemplates.Cast<WebTemplateInfo>().Where(temp => string.Equals(temp.Title, strSiteType,
                                                StringComparison.InvariantCultureIgnoreCase));
                                            if (lstTemplates.Any())
                                            {
                                                strWebTemplate = lstTemplates.First().Name;
                                                bCreateResult = ExportSite(strWebTemplate);
                                            }
                                            else
                                            {
                                                bCreateResult = false;
                                                iState = -1;
                                                strStatus = Strings.StatusTemplateMissing();
                                                if (objConfig.GetMigrationType() == Strings.SiteMigrationMode())
                                                {
                                                    // Sources of the 2003 family get their own message
                                                    // text in both migration modes.
                                                    if (objSourceWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2003)
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingList2003();
                                                    }
                                                    else
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingList();
                                                    }
                                                }
                                                else
                                                {
                                                    if (objSourceWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2003)
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingSite2003();
                                                    }
                                                    else
                                                    {
                                                        strMessage = Strings.MessageTemplateMissingSite();
                                                    }
                                                }
                                                WriteReport();
                                                continue;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // For a reused subweb no site is created. A list service
                                        // client is opened on its URL with a fresh destination
                                        // session.
                                        bSiteStateChanged = false;
                                        ContextProvider sessClient = new ContextProvider(FallbackCredentials, BuildRequestToken(), FallbackAuthenticationMode, objConfig.DestinationSite.Provider, objCredentialStore);
                                        // The client is stored in objDestinationService and kept
                                        // for the list creation and content type steps that test
                                        // it.
                                        objDestinationService = new SharePointListClient(strCurrentDestination, objDestinationWeb.GetConnection(), sessClient, objDestinationWeb.GetVersion());
                                    }
                                }

                                // A failed creation ends the row here, unless an existing subweb
                                // was found instead.
                                if (!bCreateResult && !bSkipCreateSite)
                                {
                                    continue;
                                }

                                // The destination is looked up again, because the site may just
                                // have been created or the path may now point at an existing
                                // subweb.
                                objDestinationList = GetSharePointObject(strCurrentDestination, sessDestination, SharePointEnvironment.DestinationSharePoint);
                            }

                            // When the destination path names a web, a list there with the source
                            // list's title is taken as the destination, and the destination path
                            // becomes that list's path.
                            if (objDestinationList == null && objDestinationWeb != null && objSourceList != null)
                            {
                                objDestinationList = objDestinationWeb.FindList(objSourceList.GetTitle());
                                if (objDestinationList != null)
                                    strCurrentDestination = objDestinationList.GetPath();
                            }

                            bool bCreateList = false;
                            if (objDestinationWeb != null && objSourceList != null)
                            {
                                // bCreateList is true only when the destination web is newer than
                                // the 2007 family, no destination list exists and site creation
                                // has not failed. Example: a 2013 destination without the list
                                // gives true. A 2007 destination always gives false, and its lists
                                // are created only through a connected destination service client,
                                // the second half of the condition below.
                                bCreateList = objDestinationWeb.GetVersion().GetFamily() <= SPVersionFamily.SharePoint2007 || objDestinationList != null ? false : bCreateResult;
                            }

                            // objDestinationService is a field, so the service client tested here
                            // may come from a subweb found above or from an earlier row.
                            if (bCreateList || (objDestinationList == null && objDestinationService != null && objDestinationService.IsConnected && objSourceList != null && bCreateResult))
                            {
                                // ListCreationDetails collects the settings used by the
                                // service-based creation call. The newer path passes the source
                                // list itself and takes only the template ID, document template ID
                                // and feature ID from these details.
                                ListCreationDetails lcDetails = new ListCreationDetails();
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogCreatingList());

                                // Progress shows the list title, the source list's web and the
                                // destination web while the list is created.
                                strCurrentAction = string.Concat(Strings.ActionCreatingListPrefix(), objSourceList.GetTitle(), Strings.ActionSuffix());
                                strSourceUrl = objSourceList.GetWeb().GetUrl();
                                strDestinationUrl = objDestinationWeb.GetUrl();
                                UpdateProgress();

                                // The template ID starts as the source list's ID. It may be
                                // replaced by the destination's ID for the same feature.
                                lcDetails.Description = objSourceList.GetDescription();
                                lcDetails.TemplateID = objSourceList.GetTemplateId();
                                string strTemplateFeatureName = string.Empty;
                                string strSourceFeatureID = string.Empty;

                                // The source template with the list's ID gives a feature name,
                                // which GetSourceFeatureId turns into a feature ID. A destination
                                // template from that feature, compared without case, then supplies
                                // both the template ID and the feature ID. A feature-based
                                // template therefore maps to the destination's own number for it.
                                IEnumerable<ListTemplateInfo> templates = lstSourceListTemplates.Cast<ListTemplateInfo>().Where(template => template.TemplateId == objSourceList.GetTemplateId());

                                if (templates.Any())
                                {
                                    strTemplateFeatureName = templates.First().FeatureName;
                                    strSourceFeatureID = GetSourceFeatureId(strTemplateFeatureName);

                                    if (!string.IsNullOrEmpty(strSourceFeatureID))
                                    {
                                        IEnumerable<ListTemplateInfo> availTemplates = lstDestinationListTemplates.Cast<ListTemplateInfo>().Where(temp => string.Equals(temp.FeatureId, strSourceFeatureID,
                                            StringComparison.InvariantCultureIgnoreCase));
                                        if (availTemplates.Any())
                                        {
                                            // When several destination templates share the feature
                                            // ID, the first one is used.
                                            lcDetails.TemplateID = availTemplates.First().TemplateId;
                                            lcDetails.TemplateFeatureID = availTemplates.First().FeatureId;
                                        }
                                    }
                                }

                                // Without a feature ID, the destination must offer a template with
                                // the same numeric ID. If none does, the row fails with state -1
                                // and a message naming the source template's feature name, which
                                // is empty when no source template matched.
                                if (string.IsNullOrEmpty(strSourceFeatureID))
                                {
                                    IEnumerable<ListTemplateInfo> availTemplates = lstDestinationListTemplates.Cast<ListTemplateInfo>().Where(temp => temp.TemplateId == lcDetails.TemplateID);
                                    if (!availTemplates.Any())
                                    {
                                        strMessage = string.Concat(Strings.MessageTemplatePrefix(), strTemplateFeatureName, Strings.MessageTemplateSuffix());
                                        iState = -1;
                                        strStatus = Strings.StatusFailed();
                                        strDestinationUrl = objDestinationWeb.GetUrl();
                                        strSourceUrl = objSourceList.GetWeb().GetUrl();
                                        WriteReport();
                                        continue;
                                    }
                                    lcDetails.TemplateFeatureID = availTemplates.First().FeatureId;
                                }

                                // DocumentTemplateID defaults to empty and only template 101 sets
                                // it. Templates 102, 106 and 600 copy their own type-specific
                                // settings, and other IDs add nothing here.
                                lcDetails.DocumentTemplateID = string.Empty;
                                switch (lcDetails.TemplateID)
                                {
                                    case 101:

                                        if (objSourceList.GetDocumentTemplateUrl() != string.Empty)
                                        {
                                            // The extension is the text after the last suffix
                                            // separator in the document template URL, lowercased
                                            // and normalised by CheckExtention. It is matched
                                            // against twelve known extensions, two of which map to
                                            // the same document template. An extension outside the
                                            // list leaves the ID empty, and an empty template URL
                                            // selects the default document template.
                                            string strExtention = objSourceList.GetDocumentTemplateUrl().Substring(objSourceList.GetDocumentTemplateUrl().LastIndexOf(Strings.SuffixSeparator()) + 1).ToLower();
                                            strExtention = CheckExtention(strExtention);
                                            if (strExtention == Strings.DocumentExtension1())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate1();
                                            else if (strExtention == Strings.DocumentExtension2())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate2();
                                            else if (strExtention == Strings.DocumentExtension3())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate3();
                                            else if (strExtention == Strings.DocumentExtension4())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate4();
                                            else if (strExtention == Strings.DocumentExtension5())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate5();
                                            else if (strExtention == Strings.DocumentExtension6())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate6();
                                            else if (strExtention == Strings.DocumentExtension7())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate7();
                                            else if (strExtention == Strings.DocumentExtension8())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate7();
                                            else if (strExtention == Strings.DocumentExtension9())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate8();
                                            else if (strExtention == Strings.DocumentExtension10())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate9();
                                            else if (strExtention == Strings.DocumentExtension11())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate10();
                                            else if (strExtention == Strings.DocumentExtension12())
                                                lcDetails.DocumentTemplateID = Strings.DocumentTemplate11();
                                        }
                                        else
                                            lcDetails.DocumentTemplateID = Strings.DefaultDocumentTemplate();
                                        break;

                                    case 102:
                                        lcDetails.ShowUser = objSourceList.GetShowUser();
                                        lcDetails.AllowMultiResponses = objSourceList.GetAllowMultipleResponses();
                                        break;

                                    case 106:
                                        lcDetails.EnablePeopleSelector = objSourceList.GetEnablePeopleSelector();
                                        break;

                                    case 600:
                                        lcDetails.ExternalDataSourceName = objSourceList.GetExternalDataSource();
                                        break;
                                }

                                // Quick launch here, and the offline-client exclusion below, are
                                // copied for every template.
                                lcDetails.QuickLaunch = objSourceList.GetOnQuickLaunch();

                                // Versioning, moderation, folder and content type settings are
                                // copied only for 2007-family destinations and for templates other
                                // than 102. Those destinations create lists through the service
                                // client, which takes these values from lcDetails.
                                if (lcDetails.TemplateID != 102 && objDestinationWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                {
                                    lcDetails.EnableVersioning = objSourceList.GetEnableVersioning();
                                    lcDetails.DraftVersionVisibility = (int)objSourceList.GetDraftVisibility();
                                    lcDetails.MajorVersionLimit = objSourceList.GetMajorVersionLimit();
                                    lcDetails.DraftMajorVersionsLimit = objSourceList.GetMajorWithMinorVersionLimit();
                                    lcDetails.EnableMinorVersion = objSourceList.GetEnableMinorVersions();
                                    lcDetails.ForceCheckout = objSourceList.GetForceCheckout();
                                    lcDetails.RequireModeration = objSourceList.GetRequireModeration();

                                    // Folder creation copies the source flag when the source is
                                    // newer than 2007. For older sources it is switched on only
                                    // for base type 1 and otherwise left at its default.
                                    if (objSourceList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                        lcDetails.EnableFolderCreation = objSourceList.GetEnableFolderCreation();
                                    else if (objSourceList.GetBaseType() == 1)
                                        lcDetails.EnableFolderCreation = true;

                                    // Content types are enabled when the source list has more than
                                    // two, and always for the listed template IDs whatever the
                                    // count. Example: a template 101 list with two content types
                                    // gets false, while a template 106 list with one type gets
                                    // true.
                                    if (objSourceList.GetContentTypes().Count > 2)
                                        lcDetails.EnableContentTypes = true;
                                    else lcDetails.EnableContentTypes = false;

                                    if (lcDetails.TemplateID == 130 || lcDetails.TemplateID == 108 || lcDetails.TemplateID == 851 || lcDetails.TemplateID == 480
                                    || lcDetails.TemplateID == 433 || lcDetails.TemplateID == 106 || lcDetails.TemplateID == 107 || lcDetails.TemplateID == 150 || lcDetails.TemplateID == 432 || lcDetails.TemplateID == 404
                                    || lcDetails.TemplateID == 403 || lcDetails.TemplateID == 405 || lcDetails.TemplateID == 402)
                                        lcDetails.EnableContentTypes = true;
                                }

                                lcDetails.ExcludeFromOfflineClient = objSourceList.GetExcludeFromOfflineClient();

                                string strCMError = string.Empty;
                                string strListCreationID = string.Empty;
                                // With bSkipListCreation set, nothing is created and the state is
                                // reset to 0. Destinations newer than 2007 create the list from
                                // the source list object, and 2007 and older through the service
                                // client. Either call reports its error text through its last
                                // argument.
                                if (bSkipListCreation)
                                {
                                    iState = 0;
                                }
                                else if (objDestinationWeb.GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                {
                                    strListCreationID = objDestinationWeb.CreateList(objSourceList, lcDetails.TemplateID, lcDetails.DocumentTemplateID, lcDetails.TemplateFeatureID, ref strCMError);
                                }
                                else
                                {
                                    strListCreationID = objDestinationService.CreateList(objSourceList.GetTitle(), lcDetails, out strCMError);
                                }
                                // The returned creation ID becomes the destination path and is
                                // resolved again. A null result from that lookup is handled as a
                                // failed creation.
                                strCurrentDestination = strListCreationID;

                                objDestinationList = GetSharePointObject(strCurrentDestination, sessDestination, SharePointEnvironment.DestinationSharePoint);

                                if (objDestinationList != null)
                                {
                                    // From here on bListCreated selects the created-list branches:
                                    // column export, the second created report and the metadata
                                    // update.
                                    bListCreated = true;
                                    // For template 102 lists, the multiple-responses and show-user
                                    // values are also set on the created list after creation.
                                    if (objSourceList.GetTemplateId() == 102)
                                    {
                                        objDestinationList.SetAllowMultipleResponses(objSourceList.GetAllowMultipleResponses());
                                        objDestinationList.SetShowUser(objSourceList.GetShowUser());
                                    }
                                    strMessage = "";
                                    iState = 0;
                                    // The success report shows the web URLs and list titles of
                                    // both sides, with state 0 and the list-created status.
                                    strSourceUrl = objSourceList.GetWeb().GetUrl();
                                    strSourceTitle = objSourceList.GetTitle();
                                    strDestinationUrl = objDestinationList.GetWeb().GetUrl();
                                    strDestinationTitle = objDestinationList.GetTitle();
                                    strStatus = Strings.StatusListCreated();
                                    WriteReport();

                                    // With web-part migration on, each source and destination web
                                    // pair is stored once, matched on both URLs without case.
                                    // SyncWebParts runs for every stored pair after the loop. An
                                    // error while recording is logged and does not stop the row.
                                    if (objConfig.Webparts.option == WebPartOptions.Migrate)
                                    {
                                        try
                                        {
                                            IEnumerable<MigrationGroup> availSubWebs = lstAssociatedWebs.Cast<MigrationGroup>().Where(mgr => string.Equals(mgr.SourceWebUrl, objSourceList.GetWeb().GetUrl(),
                                                StringComparison.InvariantCultureIgnoreCase) && string.Equals(mgr.DestinationWebUrl, objDestinationList.GetWeb().GetUrl(), StringComparison.InvariantCultureIgnoreCase));
                                            if (availSubWebs.Count() == 0)
                                            {
                                                // The stored group keeps the web objects as well as
                                                // their URLs; SyncWebParts later receives the
                                                // objects.
                                                MigrationGroup asWeb = new MigrationGroup
                                                {
                                                    SourceWeb = objSourceList.GetWeb(),
                                                    DestinationWeb = objDestinationList.GetWeb(),
                                                    SourceWebUrl = objSourceList.GetWeb().GetUrl(),
                                                    DestinationWebUrl = objDestinationList.GetWeb().GetUrl()
                                                };
                                                lstAssociatedWebs.Add(asWeb);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogWebParts(), ex.Message);
                                        }
                                    }
                                }
                                else
                                {
                                    // On failure, the message is the service's error text when the
                                    // service is connected, and the service-unavailable text for
                                    // 2007 destinations. Otherwise it is whatever strMessage
                                    // already held. UpdateMetadata is called with an empty path,
                                    // the source title and the destination web URL before the
                                    // failure report.
                                    strDestinationTitle = objSourceList.GetTitle();
                                    strDestinationUrl = objDestinationWeb.GetUrl();
                                    if (objDestinationService != null && objDestinationService.IsConnected)
                                        strMessage = strCMError;
                                    else if (objDestinationWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                        strMessage = Strings.MessageServiceUnavailable();
                                    iState = -1;
                                    strStatus = Strings.StatusFailed();
                                    objDestinationWeb.UpdateMetadata("", objSourceList.GetTitle(), objDestinationWeb.GetUrl());
                                    WriteReport();

                                    continue;
                                }
                            }
                            else if (objSourceList != null && objDestinationList == null && objDestinationService != null && !objDestinationService.IsConnected)
                            {
                                // A source list with no destination list and a disconnected
                                // destination service cannot get a list created. The row fails,
                                // with a specific message only for 2007 destinations.
                                strSourcePath = objSourceList.GetPath();
                                strSourceTitle = objSourceList.GetTitle();
                                strStatus = Strings.StatusFailed();
                                iState = -1;
                                if (objDestinationWeb != null && objDestinationWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                    strMessage = Strings.MessageCreateListUnavailable();
                                WriteReport();

                                continue;
                            }

                            if (objDestinationList != null && objSourceList != null)
                            {
                                // Both lists are now known, so the forced-reconnect flag is
                                // cleared and following rows can reuse these connections.
                                isSourceAnyPreviousItemDiffered = false;
                                // For a list that already existed, the report states that it
                                // exists and then checks versioning. A versioned source with an
                                // unversioned destination fails the row when versions would be
                                // needed: anything but the latest version is exported, or existing
                                // files (base type 1) or items (base type 0) are set to get a new
                                // version.
                                if (!bListCreated)
                                {
                                    strSourceUrl = objSourceList.GetWeb().GetUrl();
                                    strSourceTitle = objSourceList.GetTitle();
                                    strDestinationUrl = objDestinationList.GetWeb().GetUrl();
                                    strDestinationTitle = objDestinationList.GetTitle();
                                    strStatus = Strings.StatusListExists();
                                    if (objSourceList.GetEnableVersioning() && !objDestinationList.GetEnableVersioning())
                                    {
                                        if (objConfig.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion
                                            || (objDestinationList.GetBaseType() == 1 && objConfig.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.CreateNewVersion)
                                            || (objDestinationList.GetBaseType() == 0 && objConfig.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.CreateNewVersion))
                                        {
                                            strMessage = Strings.MessageVersioningMismatch();
                                            iState = -1;
                                            strStatus = Strings.StatusVersioningFailed();
                                            WriteReport();
                                            continue;
                                        }
                                    }
                                    else if (!objSourceList.GetEnableVersioning() && objDestinationList.GetEnableVersioning())
                                    {
                                        // A versioned destination with an unversioned source only
                                        // adds a warning with state 2, and the row goes on to the
                                        // import.
                                        strMessage = Strings.MessageVersioningDisabled();
                                        iState = 2;
                                    }
                                    else
                                    {
                                        strMessage = "";
                                        iState = 2;
                                    }
                                    WriteReport();
                                }

                                // List columns are exported only into a list created on this row,
                                // and only when column export is not None. Errors are logged and
                                // the row carries on.
                                if (bListCreated && objConfig.Metadata.ExportSharePointColumns != ColumnExportOptions.None)
                                {
                                    try
                                    {
                                        ExportListColumns();
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogColumns(), ex.Message);
                                    }
                                }
                            }

                            // A destination list on a 2003-family web is dropped and an
                            // unsupported message is set. With the list now null, the code below
                            // takes its missing-destination paths.
                            if (objDestinationList != null && objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2003)
                            {
                                objDestinationList.Dispose();
                                objDestinationList = null;
                                strMessage = Strings.MessageUnsupportedDestination();
                            }
                        }

                        // Per-row import state. enumObjectType and objSourceObject are filled only
                        // by the preparation branch, and bContinue stays true unless content type
                        // creation or association fails.
                        RemoteObjectType enumObjectType = default(RemoteObjectType);
                        object objSourceObject = null;
                        bContinue = true;
                        // Called with false on every row, after any reconnect above has already
                        // called it with true.
                        TaskRunnerEventSource.ReleaseResources(false);

                        // Preparation runs only on rows that rebuilt a connection and did not skip
                        // list creation. Rows under an already prepared list skip straight to the
                        // import further down.
                        if (bCheckSourceDestination && !bSkipListCreation)
                        {
                            if (objSourceList != null && objDestinationList != null)
                            {
                                // The previous paths are taken from the resolved lists, not from
                                // the row, so the next row's beneath-this-path test compares
                                // against the real list paths. They are set only here, so rows
                                // that never resolve both lists leave them unchanged.
                                strPreviousSource = objSourceList.GetPath();
                                strPreviousDestination = objDestinationList.GetPath();
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogPreparingColumns());
                                strCurrentAction = Strings.ActionContentTypes();
                                strSourceUrl = objSourceList.GetWeb().GetUrl();
                                strDestinationUrl = objDestinationWeb.GetUrl();
                                UpdateProgress();

                                List<ContentTypeNode> lstContentTypes = new List<ContentTypeNode>();
                                // For 2007-family and newer sources, the content types missing on
                                // the destination web are found by name. A missing type named like
                                // its parent is swapped for the parent. The chain is then walked
                                // upward, collecting each type the destination lacks and the
                                // source-web site columns its fields use, until a type the
                                // destination has is reached or a root type has been added.
                                // Missing types without a parent are not collected.
                                if (objSourceList.GetWeb().GetVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
                                {
                                    IEnumerable<ContentTypeNode> missingContentTypes = objSourceList.GetContentTypes().Cast<ContentTypeNode>().Where(ct =>
                                        objDestinationList.GetWeb().GetContentTypes().Find(ct.Name) == null);
                                    ContentTypeNode objContentType = null;
                                    try
                                    {
                                        foreach (ContentTypeNode objMissing in missingContentTypes)
                                        {
                                            if (objMissing.GetParent() != null)
                                            {
                                                if (objMissing.Name == objMissing.GetParent().Name)
                                                    objContentType = objMissing.GetParent();
                                                else
                                                    objContentType = objMissing;

                                                // If the destination web has no content types at
                                                // all, nothing is collected for this type and a log
                                                // entry notes it.
                                                if (objDestinationWeb.GetContentTypes().Count > 0)
                                                {
                                                    for (; objDestinationWeb.GetContentTypes().Find(objContentType.Name) == null; objContentType = objContentType.GetParent())
                                                    {
                                                        foreach (string strFieldId in objContentType.FieldIds)
                                                        {
                                                            Guid gFieldId = new Guid(strFieldId);
                                                            if (objSourceWeb.GetFields().Find(gFieldId) != null)
                                                            {
                                                                // A site column is added only once. A field ID the
                                                                // source web does not define is ignored.
                                                                IEnumerable<ColumnDefinition> existingColumns = lstSiteColumns.Cast<ColumnDefinition>().Where(column => column == objSourceWeb.GetFields().Find(gFieldId));
                                                                if (existingColumns.Count() == 0)
                                                                    lstSiteColumns.Add(objSourceWeb.GetFields().Find(gFieldId));
                                                            }
                                                        }
                                                        // The type is added even when none of its fields
                                                        // exist in the source web.
                                                        lstContentTypes.Add(objContentType);
                                                        if (objContentType.GetParent() == null)
                                                            break;
                                                    }
                                                }
                                                else
                                                {
                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogContentTypes(), Strings.LogNoDestinationContentTypes());
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogContentTypes(), ex.Message);
                                    }
                                    // Reversing puts ancestors before their children, so parents
                                    // are created first. Example: missing C whose parent B is also
                                    // missing and whose grandparent A exists yields C, B, which
                                    // reverses to B, C.
                                    lstContentTypes.Reverse();

                                    try
                                    {
                                        // Custom fields of the source list are added to the same
                                        // site-column list, skipping ones already present. Errors
                                        // are logged and preparation goes on.
                                        foreach (ColumnDefinition objField in objSourceList.GetFields())
                                        {
                                            if (objField.IsCustom())
                                            {
                                                IEnumerable<ColumnDefinition> existingColumns = lstSiteColumns.Cast<ColumnDefinition>().Where(column => Equals(column, objField));
                                                if (existingColumns.Count() == 0)
                                                    lstSiteColumns.Add(objField);
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogSiteColumns(), ex.Message);
                                    }
                                }

                                // The collected site columns are exported and then cleared, so the
                                // next prepared list starts with an empty set.
                                ExportSiteColumns(objConfig, objDestinationService, false);
                                lstSiteColumns.Clear();
                                strCurrentAction = Strings.ActionSiteColumns();
                                UpdateProgress();

                                // A new source service client is opened on every prepared row.
                                // Alerts are fetched only when alert migration is on, and the map
                                // from old to new alert item IDs is reset for this list; the alert
                                // step after the import reads it.
                                objSourceService = new SharePointListClient(objSourceWeb.GetUrl(), objSourceWeb.GetConnection(), objSourceWeb.RequestManager, objSourceWeb.GetVersion());
                                if (objSourceService != null && objSourceService.IsConnected && objConfig.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate)
                                {
                                    AlertDetail[] arrAlerts = objSourceService.GetAlerts();
                                    if (arrAlerts != null)
                                        lstAlerts = arrAlerts.ToList();
                                    dictOverWrittenAlerts = new Dictionary<int, int>();
                                }

                                // All content types count as requested when either the file option
                                // or the folder option is All.
                                bool bMigrateAllContentTypes = objMappingTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.All || objMappingTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.All;

                                // Content types are handled only for sources newer than the 2003
                                // family.
                                if (objSourceList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2003)
                                {
                                    if (objMigrationOptions.MigrateContentTypes)
                                    {
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogMigratingContentTypes());
                                        // Creation needs either a connected destination service or
                                        // a destination newer than 2007. 2007 destinations create
                                        // through the service from plain details, and 2010 and
                                        // 2013 destinations through the web's content type
                                        // collection. Any other family creates nothing here.
                                        if ((objDestinationService != null && objDestinationService.IsConnected) || objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                        {
                                            if (bMigrateAllContentTypes)
                                            {
                                                strCurrentAction = Strings.ActionCreatingContentTypes();
                                                UpdateProgress();
                                                switch (objDestinationList.GetWeb().GetVersion().GetFamily())
                                                {
                                                    case SPVersionFamily.SharePoint2007:
                                                        {
                                                            // Each node becomes a details record with its name,
                                                            // parent name (null for a root), description (empty
                                                            // when missing), group, and the Name attributes of
                                                            // the child elements under the node named by
                                                            // FieldRefsNode in its schema. A node that throws is
                                                            // logged and left out.
                                                            List<ContentTypeDetails> lstContentTypeDetails = new List<ContentTypeDetails>();
                                                            foreach (ContentTypeNode objNode in lstContentTypes)
                                                            {
                                                                try
                                                                {
                                                                    ContentTypeDetails ctDetails = new ContentTypeDetails();
                                                                    ctDetails.Name = objNode.Name;
                                                                    if (objNode.GetParent() != null)
                                                                        ctDetails.Parent = objNode.GetParent().Name;
                                                                    else
                                                                        ctDetails.Parent = null;
                                                                    if (objNode.Description != null)
                                                                        ctDetails.Description = objNode.Description;
                                                                    else
                                                                        ctDetails.Description = string.Empty;
                                                                    ctDetails.Group = objNode.Group;
                                                                    List<string> lstFieldNames = new List<string>();
                                                                    XmlElement xeFieldRefs = objNode.SchemaXml[Strings.FieldRefsNode()];
                                                                    if (xeFieldRefs != null)
                                                                    {
                                                                        foreach (XmlElement xeFieldRef in xeFieldRefs)
                                                                        {
                                                                            if (xeFieldRef.HasAttribute(Strings.NameAttribute()))
                                                                                lstFieldNames.Add(xeFieldRef.Attributes[Strings.NameAttribute()].Value);
                                                                        }
                                                                    }
                                                                    ctDetails.fieldNames = lstFieldNames.ToArray();
                                                                    lstContentTypeDetails.Add(ctDetails);
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogContentTypeFailed(), ex.Message);
                                                                }
                                                            }
                                                            // The batch call is made only when at least one
                                                            // details record was built. The lines it returns are
                                                            // only logged.
                                                            if (lstContentTypeDetails != null && lstContentTypeDetails.Count > 0)
                                                            {
                                                                string[] arrContentTypeResult = objDestinationService.CreateContentTypes(lstContentTypeDetails.ToArray());
                                                                if (arrContentTypeResult != null && arrContentTypeResult.Count() > 0)
                                                                {
                                                                    StringBuilder sbContentTypes = new StringBuilder();
                                                                    foreach (string strResult in arrContentTypeResult)
                                                                    {
                                                                        sbContentTypes.AppendLine(strResult);
                                                                    }
                                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogContentTypeResult(), sbContentTypes.ToString());
                                                                }
                                                            }
                                                        }
                                                        break;
                                                    case SPVersionFamily.SharePoint2010:
                                                    case SPVersionFamily.SharePoint2013:
                                                        {
                                                            // A non-empty error string fails the row with state
                                                            // -1, clears the titles and paths in the report,
                                                            // stops the import by clearing bContinue, and keeps
                                                            // the error for the final summary. Otherwise the
                                                            // created names are reported with state 1, without
                                                            // the leading comma.
                                                            if (lstContentTypes.Count > 0)
                                                            {
                                                                string strCreatedContentTypes = "";
                                                                string strContentTypeError = objDestinationWeb.GetContentTypes().CreateContentTypes(lstContentTypes, ref strCreatedContentTypes);
                                                                if (strContentTypeError != null && strContentTypeError != string.Empty)
                                                                {
                                                                    iState = -1;
                                                                    strSourceTitle = "";
                                                                    strItemName = "";
                                                                    strDestinationTitle = "";
                                                                    strItemPath = "";
                                                                    strStatus = Strings.StatusContentTypesFailed();
                                                                    strMessage = strContentTypeError;
                                                                    bContinue = false;
                                                                    WriteReport();
                                                                    // strContinueFailureDetails is set after the report
                                                                    // so that the summary for a created list can repeat
                                                                    // it.
                                                                    strContinueFailureDetails = strContentTypeError;
                                                                }
                                                                else
                                                                {
                                                                    iState = 1;
                                                                    strStatus = Strings.StatusContentTypesCreated();
                                                                    strMessage = strCreatedContentTypes.TrimStart(',');
                                                                    WriteReport();
                                                                }
                                                            }
                                                        }
                                                        break;
                                                }
                                            }
                                        }
                                        else if (objSourceWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                        {
                                            if (bMigrateAllContentTypes)
                                            {
                                                iState = -1;
                                                strStatus = Strings.StatusContentTypesFailed();
                                                if (objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                                {
                                                    strMessage = Strings.MessageContentTypesUnavailable();
                                                    strContinueFailureDetails = Strings.MessageContentTypesUnavailable();
                                                }
                                                bContinue = false;
                                                WriteReport();
                                            }
                                        }
                                    }
                                    else
                                    {
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogSkipped(), Strings.LogContentTypesSkipped());
                                    }
                                }

                                // Association runs under the same connection rule as creation,
                                // only while bContinue is still true, and only when the file or
                                // folder option is not None.
                                if (((objDestinationService != null && objDestinationService.IsConnected) || objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007) && bContinue)
                                {
                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogAssociatingContentTypes());
                                    if (objMappingTemplate.MetadataSettings.FileContentTypeOption != ContentTypeOptions.None || objMappingTemplate.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.None)
                                    {
                                        List<ContentTypeNode> lstAssociateContentTypes = new List<ContentTypeNode>();
                                        // For folder types, Specific takes the one named in the
                                        // mapping template, and All takes every source list type
                                        // whose Id starts with the folder prefix and that has a
                                        // parent. File types are chosen the same way, except that
                                        // All takes the types not starting with that prefix.
                                        if (objMappingTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.Specific)
                                        {
                                            lstAssociateContentTypes.Add(objSourceList.GetContentTypes().Find(objMappingTemplate.MetadataSettings.FolderContentType));
                                        }
                                        else if (objMappingTemplate.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.All && objSourceList.GetWeb().GetVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
                                        {
                                            foreach (ContentTypeNode objNode in objSourceList.GetContentTypes())
                                            {
                                                if (objNode.Id.StartsWith(Strings.FolderContentTypePrefix()) && objNode.GetParent() != null)
                                                    lstAssociateContentTypes.Add(objNode);
                                            }
                                        }

                                        if (objMappingTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.Specific)
                                        {
                                            lstAssociateContentTypes.Add(objSourceList.GetContentTypes().Find(objMappingTemplate.MetadataSettings.FileContentType));
                                        }
                                        else if (objMappingTemplate.MetadataSettings.FileContentTypeOption == ContentTypeOptions.All && objSourceList.GetWeb().GetVersion().GetFamily() >= SPVersionFamily.SharePoint2007)
                                        {
                                            foreach (ContentTypeNode objNode in objSourceList.GetContentTypes())
                                            {
                                                if (!objNode.Id.StartsWith(Strings.FolderContentTypePrefix()) && objNode.GetParent() != null)
                                                    lstAssociateContentTypes.Add(objNode);
                                            }
                                        }

                                        strCurrentAction = Strings.ActionAssociatingContentTypes();
                                        UpdateProgress();

                                        string[] arrAssociationErrors = new string[0];
                                        string strAssociatedContentTypes = "";
                                        if (lstAssociateContentTypes.Count > 0)
                                        {
                                            // Destinations newer than 2007 first drop four
                                            // excluded types, then associate through the list's
                                            // content type collection, turning a non-empty error
                                            // into a one-item array. 2007 destinations send the
                                            // type names to the service, which returns the errors
                                            // itself.
                                            if (objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                            {
                                                lstAssociateContentTypes.Remove(objSourceList.GetContentTypes().Find(Strings.ExcludedContentType1()));
                                                lstAssociateContentTypes.Remove(objSourceList.GetContentTypes().Find(Strings.ExcludedContentType2()));
                                                lstAssociateContentTypes.Remove(objSourceList.GetContentTypes().Find(Strings.ExcludedContentType3()));
                                                lstAssociateContentTypes.Remove(objSourceList.GetContentTypes().Find(Strings.ExcludedContentType4()));
                                                string strAssociateError = objDestinationList.GetContentTypes().AssociateContentTypes(lstAssociateContentTypes, ref strAssociatedContentTypes);
                                                if (strAssociateError != string.Empty)
                                                {
                                                    arrAssociationErrors = new string[] { strAssociateError };
                                                }
                                            }
                                            else
                                            {
                                                List<string> lstContentTypeNames = new List<string>();
                                                foreach (ContentTypeNode objNode in lstAssociateContentTypes)
                                                {
                                                    lstContentTypeNames.Add(objNode.Name);
                                                }
                                                arrAssociationErrors = objDestinationService.AssociateContentTypes(lstContentTypeNames.ToArray(), objDestinationList.GetTitle());
                                            }
                                            // After either call the destination list is refreshed
                                            // and updated.
                                            objDestinationList.Refresh();
                                            objDestinationList.Update();
                                        }

                                        // Any association error fails the row with state -1, stops
                                        // the import and lists each error on its own line.
                                        // Otherwise the associated names are reported with state
                                        // 1; this also happens, with an empty message, when
                                        // nothing was to be associated.
                                        if (arrAssociationErrors != null && arrAssociationErrors.Count() > 0)
                                        {
                                            iState = -1;
                                            strSourceUrl = objSourceList.GetPath();
                                            strDestinationUrl = objDestinationList.GetPath();
                                            strStatus = Strings.StatusAssociationFailed();
                                            bContinue = false;
                                            StringBuilder sbAssociation = new StringBuilder();
                                            foreach (string strError in arrAssociationErrors)
                                            {
                                                sbAssociation.Append(strError);
                                                sbAssociation.AppendLine();
                                            }
                                            strMessage = sbAssociation.ToString();
                                            WriteReport();
                                            strContinueFailureDetails = sbAssociation.ToString();
                                        }
                                        else
                                        {
                                            iState = 1;
                                            strStatus = Strings.StatusAssociated();
                                            strMessage = strAssociatedContentTypes.TrimStart(',');
                                            WriteReport();
                                        }

                                        // With workflow migration on and the import still going
                                        // ahead, active destination workflows are disabled (newer
                                        // than 2007) or paused (2007). The workflow section after
                                        // the import enables or resumes them again.
                                        if (objConfig.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && bContinue)
                                        {
                                            if (objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                            {
                                                DisableActiveWorkflows();
                                            }
                                            else if (objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                            {
                                                string strPauseError = string.Empty;
                                                // The names of paused workflows are kept in
                                                // lstSkippedWorkflows so the same ones can be
                                                // resumed later. A pause error is only logged.
                                                string[] arrPausedWorkflows = objDestinationService.PauseWorkflows(objDestinationList.GetTitle(), out strPauseError);
                                                if (arrPausedWorkflows != null && arrPausedWorkflows.Count() >= 0)
                                                    lstSkippedWorkflows = arrPausedWorkflows.ToList();
                                                if (strPauseError != string.Empty)
                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogPauseWorkflowsFailed(), strPauseError);
                                            }
                                        }
                                    }
                                }
                                else if (objDestinationService != null && !objDestinationService.IsConnected && objSourceWeb.GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                {
                                    if (objMappingTemplate.MetadataSettings.FileContentTypeOption != ContentTypeOptions.None || objMappingTemplate.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.None)
                                    {
                                        iState = -1;
                                        strSourceUrl = objSourceList.GetPath();
                                        strDestinationUrl = objDestinationList.GetPath();
                                        strStatus = Strings.StatusAssociationFailed();
                                        if (objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007 && (objDestinationService == null || !objDestinationService.IsConnected))
                                        {
                                            strMessage = Strings.MessageServiceUnavailable();
                                            strContinueFailureDetails = Strings.MessageServiceUnavailable();
                                        }
                                        else
                                        {
                                            strMessage = "";
                                            strContinueFailureDetails = "";
                                        }
                                        bContinue = false;
                                        WriteReport();
                                    }
                                }

                                // Custom CAML is appended to queries for every source except the
                                // 2003 family.
                                if (objSourceList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2003)
                                    objConfig.appendCustomCamlQuery = false;
                                else
                                    objConfig.appendCustomCamlQuery = true;

                                // Views are prepared before any content is exported.
                                PrepareViews();

                                // A result left from an earlier list is disposed here, so the
                                // include check before the import does not reuse it.
                                if (objIncludeResult != null)
                                {
                                    objIncludeResult.Dispose();
                                    objIncludeResult = null;
                                }

                                if (bContinue)
                                {
                                    // The row's source path is resolved to an object and its type.
                                    // A list, folder or list item counts as list content for
                                    // ExportItems, and the same object and type are later passed
                                    // to ImportListContent.
                                    objSourceObject = objSourceList.GetWeb().GetObject(strCurrentSource, ref enumObjectType);
                                    bool bIsListContent = false;
                                    if (enumObjectType == RemoteObjectType.LIST || enumObjectType == RemoteObjectType.FOLDER || enumObjectType == RemoteObjectType.LISTITEM)
                                        bIsListContent = true;
                                    ExportItems(false, objDestinationList.GetWeb(), bIsListContent);
                                }
                            }
                            else
                            {
                                // Without both lists, the failure is classified by
                                // bIsSourceDestinationSame and bSiteNotAvailable. Each case
                                // reports state -700, writes skipped items, resets counters and
                                // clears the matching previous path so the next row reconnects. A
                                // row that matches no case falls through to the checks below.
                                if (!bIsSourceDestinationSame && !bSiteNotAvailable)
                                {
                                    // Neither flag is set: a missing source list is reported
                                    // before a missing destination list.
                                    if (objSourceList == null)
                                    {
                                        strPreviousSource = string.Empty;
                                        iState = -700;
                                        strStatus = Strings.StatusSourceListNotFound();
                                        WriteReport();
                                        WriteSkippedItems();
                                        InitializeCounter();
                                        continue;
                                    }
                                    if (objDestinationList == null)
                                    {
                                        strPreviousDestination = string.Empty;
                                        iState = -700;
                                        strStatus = Strings.StatusDestinationListNotFound();
                                        WriteReport();
                                        WriteSkippedItems();
                                        InitializeCounter();
                                        continue;
                                    }
                                }
                                else if (bIsSourceDestinationSame && !bSiteNotAvailable)
                                {
                                    // Source and destination are flagged as the same while the
                                    // site is available. Only a missing destination web fails the
                                    // row.
                                    if (objDestinationWeb == null)
                                    {
                                        strPreviousDestination = string.Empty;
                                        iState = -700;
                                        strMessage = Strings.MessageDestinationMismatch();
                                        strStatus = Strings.StatusDestinationNotFound();
                                        WriteReport();
                                        WriteSkippedItems();
                                        InitializeCounter();
                                        continue;
                                    }
                                }
                                else if (!bIsSourceDestinationSame && bSiteNotAvailable)
                                {
                                    // The site is flagged unavailable. A missing destination list
                                    // fails the row, with a source-list status when there is no
                                    // source web and a destination-site status otherwise.
                                    // strPreviousSource is the path cleared here.
                                    if (objDestinationList == null)
                                    {
                                        strPreviousSource = string.Empty;
                                        iState = -700;
                                        if (objSourceWeb == null)
                                            strStatus = Strings.StatusSourceListNotFound();
                                        else
                                            strStatus = Strings.StatusDestinationSiteNotFound();
                                        WriteReport();
                                        WriteSkippedItems();
                                        InitializeCounter();
                                        continue;
                                    }
                                }
                                else if (objSourceWeb == null && bIsSourceDestinationSame)
                                {
                                    // Reached only when both flags are set, since the branches
                                    // above cover every other combination. A missing source web
                                    // fails the row with the source-site message.
                                    strPreviousSource = string.Empty;
                                    iState = -700;
                                    strMessage = Strings.MessageSourceSiteNotFound();
                                    strStatus = Strings.StatusSourceSiteNotFound();
                                    WriteReport();
                                    WriteSkippedItems();
                                    InitializeCounter();
                                    continue;
                                }
                                else if (objDestinationWeb == null && bSiteNotAvailable)
                                {
                                    // Also reached only with both flags set, when the source web
                                    // exists but the destination web does not.
                                    strPreviousDestination = string.Empty;
                                    iState = -700;
                                    strMessage = Strings.MessageDestinationMismatch();
                                    strStatus = Strings.StatusDestinationNotFound();
                                    WriteReport();
                                    WriteSkippedItems();
                                    InitializeCounter();
                                    continue;
                                }
                            }
                        }

                        // The import and follow-up steps run for every row that has both lists,
                        // including rows that reused the previous connections. CamlUtil's current
                        // view, base type and web are pointed at this source list first.
                        if (objSourceList != null && objDestinationList != null)
                        {
                            CamlUtil.CurrentView = objSourceList.GetDefaultView();
                            CamlUtil.CurrentBaseType = objSourceList.GetBaseType();
                            CamlUtil.CurrentWeb = objSourceList.GetWeb();

                            // Content is imported only when the include result says the list is
                            // included and no earlier step cleared bContinue.
                            if (objIncludeResult != null && objIncludeResult.IsIncluded && bContinue)
                            {
                                // A list created on this row is reported a second time, now with
                                // state 1, before the approval settings are applied.
                                if (bListCreated)
                                {
                                    strStatus = Strings.StatusListCreated();
                                    strSourceTitle = objSourceList.GetTitle();
                                    strDestinationTitle = objDestinationList.GetTitle();
                                    iState = 1;
                                    strSourcePath = objSourceList.GetPath();
                                    strDestinationPath = objDestinationList.GetPath();
                                    WriteReport();
                                }
                                ApplyApprovalSettings();

                                bool bIsUpdateAuthEditor = false;
                                // A template 102 destination that allows only one response is
                                // switched to multiple responses for the import.
                                // bIsUpdateAuthEditor records that it must be switched back, and
                                // the restore happens on both the failure path and the success
                                // path.
                                if (objDestinationList.GetTemplateId() == 102 && !objDestinationList.GetAllowMultipleResponses())
                                {
                                    objDestinationList.SetAllowMultipleResponses(true);
                                    bIsUpdateAuthEditor = true;
                                }
                                // A failed import ends the row after the restore. Alerts,
                                // workflows, the summary status and the counter update are all
                                // skipped for that row.
                                if (!ImportListContent(objSourceObject, enumObjectType))
                                {
                                    if (objDestinationList != null && bIsUpdateAuthEditor)
                                    {
                                        objDestinationList.SetAllowMultipleResponses(!bIsUpdateAuthEditor);
                                        bIsUpdateAuthEditor = false;
                                    }
                                    continue;
                                }

                                if (objDestinationList != null)
                                {
                                    if (bIsUpdateAuthEditor)
                                    {
                                        objDestinationList.SetAllowMultipleResponses(!bIsUpdateAuthEditor);
                                        bIsUpdateAuthEditor = false;
                                    }
                                }

                                // Fields whose IDs were collected during the import are hidden on
                                // the destination list afterwards, and the ID list is then
                                // cleared.
                                if (lstHiddenFieldIds != null && lstHiddenFieldIds.Count > 0)
                                {
                                    foreach (string strFieldId in lstHiddenFieldIds)
                                    {
                                        ColumnDefinition objHiddenField = objDestinationList.GetFields().Find(new Guid(strFieldId));
                                        objHiddenField.SetHidden(true);
                                    }
                                    lstHiddenFieldIds.Clear();
                                }

                                // Alert related operations
                                if (objConfig.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate && objDestinationService != null)
                                {
                                    string[] saAlertResult = null;
                                    string strAlertErrMsg = string.Empty;
                                    string[] saAlertErrResult = null;
                                    // lstAlert collects the alerts sent in one batch when the
                                    // destination service is connected.
                                    List<AlertDetail> lstAlert = new List<AlertDetail>();
                                    if (lstAlerts != null)
                                    {
                                        strCurrentAction = Strings.ActionAlerts();
                                        UpdateProgress();

                                        foreach (AlertDetail alert in lstAlerts)
                                        {
                                            // Only alerts whose list name equals the source list
                                            // title, ignoring case, belong to this row.
                                            if (string.Equals(alert.ListName, objSourceList.GetTitle(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                bool bNativeUsers = false;
                                                // An alert on an item whose ID changed during the
                                                // import is moved to the new ID recorded in
                                                // dictOverWrittenAlerts.
                                                if (dictOverWrittenAlerts.Count > 0 && dictOverWrittenAlerts.ContainsKey(alert.ItemID))
                                                {
                                                    int iKey;
                                                    dictOverWrittenAlerts.TryGetValue(alert.ItemID, out iKey);
                                                    alert.ItemID = iKey;
                                                }

                                                // The Skip and Merge settings map directly, and any
                                                // other setting means Replace.
                                                if (objConfig.SharePointContentOptions.ExistingAlerts == SPContentOptions.AlertsConflict.Skip)
                                                    alert.Conflict = ConflictType.Skip;
                                                else if (objConfig.SharePointContentOptions.ExistingAlerts == SPContentOptions.AlertsConflict.Merge)
                                                    alert.Conflict = ConflictType.Merge;
                                                else
                                                    alert.Conflict = ConflictType.Replace;

                                                try
                                                {
                                                    string userIDcount = string.Empty;
                                                    string strLogon = string.Empty;
                                                    string userPermissionDisplayName = string.Empty;
                                                    string permissionUsrEmail = string.Empty;
                                                    string parseString = string.Empty;

                                                    // The alert's user is resolved on the source web.
                                                    // For a known user, the login, email and display
                                                    // name are read from the user row. An unknown or
                                                    // invalid result falls back to the raw alert user
                                                    // name as the login.
                                                    string value = objSourceList.GetWeb().ResolveUser(alert.UserName, UserIDQueryType.LoginName, ref userIDcount);

                                                    if (value != Strings.UnknownUser() && value != Strings.InvalidUser())
                                                    {
                                                        DataRow permissionsRow = objSourceList.GetWeb().GetUserRow(value, UserIDQueryType.All, false);
                                                        if (permissionsRow != null)
                                                        {
                                                            strLogon = permissionsRow[Strings.LoginNameColumn()].ToString();
                                                            permissionUsrEmail = permissionsRow[Strings.EmailColumn()].ToString();
                                                            userPermissionDisplayName = permissionsRow[Strings.DisplayNameColumn()].ToString();
                                                        }
                                                    }
                                                    else
                                                        strLogon = alert.UserName;

                                                    // The login without its domain is one more form that
                                                    // is matched against user mappings.
                                                    parseString = LogonNameOnlyFromDomain(strLogon);

                                                    // User mappings are tried when a user template is
                                                    // configured and mappings exist. A mapping matches
                                                    // when its Source equals, ignoring case, the alert
                                                    // user name, login, email, bare name or display
                                                    // name. Each match resolves its Destination and, if
                                                    // the destination web has that user, puts the
                                                    // destination login into the alert. The loop does
                                                    // not stop at a match, so a later match overrides an
                                                    // earlier one.
                                                    if (!string.IsNullOrEmpty(objConfig.Lookup.UserTemplateName) && rmgUsers != null && rmgUsers.PermissionsMapping.UsersList.Count > 0)
                                                    {
                                                        List<MappingUsers> lstUsers = rmgUsers.PermissionsMapping.UsersList;
                                                        string destValue = LogonUserName(alert.UserName, objConfig.Metadata.SystemUserIDQueryType);
                                                        foreach (MappingUsers user in lstUsers)
                                                        {
                                                            if (string.Equals(alert.UserName, user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(strLogon,
                                                                user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissionUsrEmail, user.Source, StringComparison.InvariantCultureIgnoreCase)
                                                                || string.Equals(parseString, user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(userPermissionDisplayName, user.Source, StringComparison.InvariantCultureIgnoreCase))
                                                            {
                                                                destValue = LogonUserName(user.Destination, objConfig.Metadata.SystemUserIDQueryType);
                                                                string destIDCount = string.Empty;
                                                                if (destValue != Strings.UnknownUser() && destValue != Strings.InvalidUser())
                                                                {
                                                                    DataRow destUsrRow = objDestinationList.GetWeb().GetUserRow(destValue, UserIDQueryType.All, false);
                                                                    if (destUsrRow != null)
                                                                    {
                                                                        destIDCount = destUsrRow[Strings.LoginNameColumn()].ToString();
                                                                        alert.UserName = destIDCount;
                                                                        bNativeUsers = true;
                                                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogUserMapped(), strLogon, destIDCount);
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        // If destValue is still unknown or invalid after the
                                                        // loop, the catch-all mapping whose trimmed Source
                                                        // equals the AllUsers value is resolved the same
                                                        // way. Example: a user with no matching mapping,
                                                        // whose own name does not resolve, is assigned the
                                                        // catch-all destination when that account exists on
                                                        // the destination web.
                                                        if (destValue == Strings.UnknownUser() || destValue == Strings.InvalidUser())
                                                        {
                                                            IEnumerable<MappingUsers> allUsers = lstUsers.Cast<MappingUsers>().Where(mapping => string.Equals(mapping.Source.Trim(),
                                                                Strings.AllUsers(), StringComparison.InvariantCultureIgnoreCase));
                                                            if (allUsers != null && allUsers.Count() > 0)
                                                            {
                                                                // When several catch-all mappings exist, only the
                                                                // first one is used.
                                                                MappingUsers objAllUsers = allUsers.FirstOrDefault();
                                                                destValue = LogonUserName(objAllUsers.Destination, objConfig.Metadata.SystemUserIDQueryType);
                                                                string destIDCount = string.Empty;
                                                                if (destValue != Strings.UnknownUser() && destValue != Strings.InvalidUser())
                                                                {
                                                                    DataRow destUsrRow = objDestinationList.GetWeb().GetUserRow(destValue, UserIDQueryType.All, false);
                                                                    if (destUsrRow != null)
                                                                    {
                                                                        destIDCount = destUsrRow[Strings.LoginNameColumn()].ToString();
                                                                        alert.UserName = destIDCount;
                                                                        bNativeUsers = true;
                                                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogUserMapped(), strLogon, destIDCount);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // Domain mappings are used only when no user mapping
                                                    // applied. The source domain is compared with each
                                                    // comma-separated Source entry. On a match, the
                                                    // account is built as user, UPN separator and
                                                    // destination when the destination contains the
                                                    // first suffix value, or else as destination, domain
                                                    // separator and user. The inner loop stops at the
                                                    // first matching entry, but later mapping rows can
                                                    // still overwrite the account.
                                                    if (!bNativeUsers && rmgDomains != null && rmgDomains.PermissionsMapping.DomainsList.Count > 0)
                                                    {
                                                        List<MappingDomains> lstDomains = rmgDomains.PermissionsMapping.DomainsList;
                                                        string srcDomain = ParseSourceDomain(strLogon);
                                                        string parseUser = LogonNameOnlyFromDomain(strLogon);
                                                        string destDomain = string.Empty;
                                                        string destAccount = string.Empty;
                                                        foreach (MappingDomains domains in lstDomains)
                                                        {
                                                            foreach (string domain in domains.Source.Split(','))
                                                            {
                                                                if (string.Equals(domain.Trim(), srcDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    if (domains.Destination.Contains(Strings.SuffixFirst()))
                                                                    {
                                                                        destDomain = string.Concat(parseUser, Strings.UpnSeparator(), domains.Destination);
                                                                    }
                                                                    else
                                                                    {
                                                                        destDomain = string.Concat(domains.Destination, Strings.DomainSeparator(), parseUser);
                                                                    }
                                                                    // The result of LogonUserName is what the unknown
                                                                    // and invalid checks below test.
                                                                    destAccount = LogonUserName(destDomain, objConfig.Metadata.SystemUserIDQueryType);
                                                                    break;
                                                                }
                                                            }
                                                        }

                                                        // The built account replaces the alert user name
                                                        // only when it resolves and exists on the
                                                        // destination web.
                                                        if (destAccount != Strings.UnknownUser() && destAccount != Strings.InvalidUser())
                                                        {
                                                            DataRow destUsrRow = objDestinationList.GetWeb().GetUserRow(destAccount, UserIDQueryType.All, false);
                                                            if (destUsrRow != null)
                                                            {
                                                                destDomain = destUsrRow[Strings.LoginNameColumn()].ToString();
                                                                alert.UserName = destDomain;
                                                                bNativeUsers = true;
                                                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogDomainMapped(), strLogon, destDomain);
                                                            }
                                                        }
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    // A mapping error is logged, and the alert still
                                                    // goes on with whatever user name it has at that
                                                    // point.
                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogAlertUserFailed(), ex.Message);
                                                }

                                                // A connected service gets all alerts in one batch
                                                // after the loop. Otherwise each alert is added
                                                // through the destination web, but only when its
                                                // user exists there; a missing user is only logged.
                                                if (objDestinationService.IsConnected)
                                                {
                                                    lstAlert.Add(alert);
                                                }
                                                else
                                                {
                                                    DataRow drDestinationUser = objDestinationList.GetWeb().GetUserRow(alert.UserName, UserIDQueryType.LoginName, false);
                                                    if (drDestinationUser != null)
                                                    {
                                                        // An empty or unparseable alert time leaves
                                                        // MinValue, which selects the default day and time
                                                        // strings in the AddAlert call.
                                                        string dateTime = alert.AlertTime;
                                                        DateTime dtAlertTime = DateTime.MinValue;
                                                        if (!string.IsNullOrEmpty(dateTime))
                                                        {
                                                            DateTime.TryParse(dateTime, out dtAlertTime);
                                                        }

                                                        // The filter is rebuilt from the first field it
                                                        // mentions, tested in the order of CreatedField,
                                                        // ChangedField, DueDateField and ModifiedField. An
                                                        // empty filter, or one naming none of these, gets
                                                        // the default. Each rebuilt filter is URL-encoded
                                                        // and then has one encoded sequence replaced.
                                                        string filter = alert.Filter;
                                                        if (string.IsNullOrEmpty(filter))
                                                            filter = Strings.DefaultAlertFilter();
                                                        else if (filter.Contains(Strings.CreatedField()))
                                                        {
                                                            filter = HttpUtility.UrlEncode(string.Concat(new string[] {
                                                                Strings.NewItemFilterStart(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.CreatedField()),
                                                                Strings.NewItemFilterMiddle(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.EditorField()),
                                                                Strings.NewItemFilterTail(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ModifiedField()),
                                                                Strings.FilterEnd() })).Replace(Strings.EncodedFrom(), Strings.EncodedTo());
                                                        }
                                                        else if (filter.Contains(Strings.ChangedField()))
                                                        {
                                                            filter = HttpUtility.UrlEncode(string.Concat(new string[] {
                                                                Strings.ChangedFilterStart(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ChangedField()),
                                                                Strings.ChangedFilterMiddle(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ModifiedField()),
                                                                Strings.FilterEnd() })).Replace(Strings.EncodedFrom(), Strings.EncodedTo());
                                                        }
                                                        else if (filter.Contains(Strings.DueDateField()))
                                                        {
                                                            filter = HttpUtility.UrlEncode(string.Concat(new string[] {
                                                                Strings.DateFilterStart(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.DueDateField()),
                                                                Strings.DateFilterMiddle(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.DueDateFieldAlt()),
                                                                Strings.DateFilterEnd() })).Replace(Strings.EncodedFrom(), Strings.EncodedTo());
                                                        }
                                                        else if (filter.Contains(Strings.ModifiedField()))
                                                        {
                                                            filter = HttpUtility.UrlEncode(string.Concat(new string[] {
                                                                Strings.ModifiedFilterStart(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ObjectTypeField()),
                                                                Strings.FieldValueSeparator(),
                                                                TokenEncoder.FormatHelper.ToText(Strings.ModifiedField()),
                                                                Strings.ModifiedFilterEnd() })).Replace(Strings.EncodedFrom(), Strings.EncodedTo());
                                                        }
                                                        else
                                                            filter = Strings.DefaultAlertFilter();

                                                        // The list ID is wrapped in the configured prefix
                                                        // and suffix. Delivery channel 1 selects the email
                                                        // channel and any other value an empty one. The day
                                                        // is the DayOfWeek number, with Sunday as 0, and the
                                                        // time uses AlertTimeFormat.
                                                        objDestinationList.GetWeb().AddAlert(string.Concat(Strings.ListIdPrefix(), objDestinationList.GetId().ToString(), Strings.ListIdSuffix()),
                                                            drDestinationUser, alert.Title, alert.DeliveryChannel == 1 ? Strings.EmailChannel() : "", alert.EventType.ToString(), filter,
                                                            alert.AlwaysNotify.ToString(), alert.AlertFrequency.ToString(), dtAlertTime == DateTime.MinValue ? Strings.DefaultAlertDay() : ((int)dtAlertTime.DayOfWeek).ToString(),
                                                            dtAlertTime == DateTime.MinValue ? Strings.DefaultAlertTime() : dtAlertTime.ToString(Strings.AlertTimeFormat()));
                                                    }
                                                    else
                                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogAlertUserMissing(), Strings.LogAlertUserMissingDetail());
                                                }
                                            }
                                        }
                                    }

                                    // The batched alerts are created in one call, which returns
                                    // failure lines and also passes back an error message and a
                                    // second array of result lines.
                                    if (lstAlert.Count > 0)
                                    {
                                        saAlertResult = objDestinationService.CreateAlerts(lstAlert.ToArray(), out strAlertErrMsg, out saAlertErrResult);
                                    }

                                    // The error message is only logged.
                                    if (strAlertErrMsg != string.Empty)
                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogAlertErrors(), strAlertErrMsg);

                                    // Returned failure lines are reported together with state -1,
                                    // one per line.
                                    if (saAlertResult != null && saAlertResult.Count() > 0)
                                    {
                                        iState = -1;
                                        strSourceUrl = objSourceList.GetPath();
                                        strDestinationUrl = objDestinationList.GetPath();
                                        strStatus = Strings.StatusAlertsFailed();
                                        StringBuilder sbAlerts = new StringBuilder();
                                        foreach (string alert in saAlertResult)
                                        {
                                            sbAlerts.Append(alert);
                                            sbAlerts.AppendLine();
                                        }
                                        strMessage = sbAlerts.ToString();
                                        WriteReport();
                                    }

                                    // Lines from the second array are reported with state 0; the
                                    // text goes into the status and the message is left empty.
                                    if (saAlertErrResult != null && saAlertErrResult.Count() > 0)
                                    {
                                        iState = 0;
                                        strSourceUrl = objSourceList.GetPath();
                                        strDestinationUrl = objDestinationList.GetPath();
                                        StringBuilder sbAlertErrors = new StringBuilder();
                                        foreach (string alert in saAlertErrResult)
                                        {
                                            sbAlertErrors.Append(alert);
                                            sbAlertErrors.AppendLine();
                                        }
                                        strStatus = sbAlertErrors.ToString();
                                        strMessage = "";
                                        WriteReport();
                                    }
                                }

                                // Workflow association
                                if (objConfig.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate)
                                {
                                    // Content-type workflows are copied for sources newer than
                                    // 2003 unless the workflow type is List. A 2007 source reads
                                    // them through a source service client, and newer sources
                                    // through GetWorkflowDetails. A read error is only logged.
                                    if (objSourceList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2003 && objConfig.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.List)
                                    {
                                        List<WorkflowDetails> listWorkflowDetails = null;
                                        string strErrMessage = string.Empty;
                                        if (objSourceList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                        {
                                            objSourceService = new SharePointListClient(objSourceList.GetWeb().GetUrl(), objSourceList.GetWeb().GetConnection(),
                                               objSourceList.GetWeb().RequestManager, objSourceList.GetWeb().GetVersion());

                                            if (objSourceService != null && objSourceService.IsConnected)
                                            {
                                                WorkflowDetails[] arrWorkflows = objSourceService.GetContentTypeWorkflows(out strErrMessage);
                                                if (arrWorkflows != null && arrWorkflows.Count() > 0)
                                                {
                                                    listWorkflowDetails = arrWorkflows.ToList();
                                                }
                                            }
                                        }
                                        else
                                        {
                                            listWorkflowDetails = GetWorkflowDetails(out strErrMessage);
                                        }

                                        string[] resultWorkFlowChek = null;
                                        // Destinations newer than 2007 check the groups used by
                                        // each workflow and then associate through
                                        // ExportAssociations. A non-empty return is failure text,
                                        // trimmed of trailing commas and spaces. 2007 destinations
                                        // convert each workflow's association data first and
                                        // associate through the service client, reporting a
                                        // failure when that client is disconnected.
                                        if (listWorkflowDetails != null && strErrMessage.Equals(string.Empty) && objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                        {
                                            strCurrentAction = Strings.ActionWorkflows();
                                            UpdateProgress();

                                            // The workflow list is passed by reference, so
                                            // CheckAvailableGroupsInWorkflow can change it before
                                            // association.
                                            CheckAvailableGroupsInWorkflow(ref listWorkflowDetails, objDestinationWeb, false);

                                            string strAssociated = ExportAssociations(listWorkflowDetails, objDestinationList.GetWeb());
                                            if (strAssociated != string.Empty)
                                            {
                                                resultWorkFlowChek = new string[] { strAssociated.TrimEnd(',', ' ') };
                                            }
                                        }
                                        else if (listWorkflowDetails != null && strErrMessage.Equals(string.Empty) && objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                        {
                                            strCurrentAction = Strings.ActionWorkflows();
                                            UpdateProgress();

                                            if (objDestinationService != null && objDestinationService.IsConnected)
                                            {
                                                string strErrMessages = string.Empty;
                                                foreach (WorkflowDetails details in listWorkflowDetails)
                                                {
                                                    // Association data is converted in place for each
                                                    // workflow before it is sent.
                                                    details.AssociationData = ListAssociationDataForConversion(details.AssociationData, details.BaseTemplateName, details.AssociatedListName, details.ContentTypeName);
                                                }

                                                CheckAvailableGroupsInWorkflow(ref listWorkflowDetails, objDestinationWeb, false);
                                                resultWorkFlowChek = objDestinationService.AssociateWorkflows(listWorkflowDetails, out strErrMessages);

                                                if (strErrMessages != string.Empty)
                                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogWorkflowErrors(), strErrMessages);
                                            }
                                            else if (objDestinationService != null && !objDestinationService.IsConnected)
                                            {
                                                iState = -1;
                                                strSourceUrl = objSourceList.GetPath();
                                                strDestinationUrl = objDestinationList.GetPath();
                                                strStatus = Strings.StatusWorkflowsFailed();
                                                strMessage = Strings.MessageServiceUnavailable();
                                                WriteReport();
                                            }
                                        }
                                        else if (strErrMessage != string.Empty)
                                            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogWorkflowReadFailed(), strErrMessage);

                                        // Association failures are reported together with state
                                        // -1, one per line.
                                        if (resultWorkFlowChek != null && resultWorkFlowChek.Count() > 0)
                                        {
                                            iState = -1;
                                            strSourceUrl = objSourceList.GetPath();
                                            strDestinationUrl = objDestinationList.GetPath();
                                            strStatus = Strings.StatusWorkflowAssociationFailed();
                                            StringBuilder sbWorkFlow = new StringBuilder();
                                            foreach (string workFlow in resultWorkFlowChek)
                                            {
                                                sbWorkFlow.Append(workFlow);
                                                sbWorkFlow.AppendLine();
                                            }
                                            strMessage = sbWorkFlow.ToString();
                                            WriteReport();
                                        }
                                    }

                                    // Item workflow association
                                    if (objSourceList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2003 && objConfig.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.ContentType)
                                    {
                                        string[] resultItemWorkFlowChek = null;
                                        switch (objDestinationList.GetWeb().GetVersion().GetFamily())
                                        {
                                            // 2007 destinations take list workflows only from 2007
                                            // sources. These are read by list title through the
                                            // source service and associated through the
                                            // destination service.
                                            case SPVersionFamily.SharePoint2007:
                                                if (objSourceList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                                {
                                                    List<WorkflowDetails> lstListWorkflows = null;
                                                    string strListWorkflowError = string.Empty;
                                                    objSourceService = new SharePointListClient(objSourceList.GetWeb().GetUrl(), objSourceList.GetWeb().GetConnection(),
                                                        objSourceList.GetWeb().RequestManager, objSourceList.GetWeb().GetVersion());

                                                    if (objSourceService != null && objSourceService.IsConnected)
                                                    {
                                                        string[] arrLists = { objSourceList.GetTitle() };
                                                        WorkflowDetails[] arrListWorkflows = objSourceService.GetListWorkflows(arrLists, out strListWorkflowError);
                                                        if (arrListWorkflows != null && arrListWorkflows.Count() > 0)
                                                        {
                                                            lstListWorkflows = arrListWorkflows.ToList();
                                                        }
                                                    }

                                                    if (lstListWorkflows != null && strListWorkflowError.Equals(string.Empty))
                                                    {
                                                        strCurrentAction = Strings.ActionItemWorkflows();
                                                        UpdateProgress();

                                                        if (objDestinationService != null && objDestinationService.IsConnected)
                                                        {
                                                            string strErrMessages = string.Empty;
                                                            foreach (WorkflowDetails details in lstListWorkflows)
                                                            {
                                                                details.AssociationData = ListAssociationDataForConversion(details.AssociationData, details.BaseTemplateName, details.AssociatedListName, details.ContentTypeName);
                                                            }

                                                            CheckAvailableGroupsInWorkflow(ref lstListWorkflows, objDestinationWeb, false);
                                                            resultItemWorkFlowChek = objDestinationService.AssociateWorkflows(lstListWorkflows, out strErrMessages);

                                                            if (strErrMessages != string.Empty)
                                                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogItemWorkflowErrors(), strErrMessages);
                                                        }
                                                        else if (objDestinationService != null && !objDestinationService.IsConnected)
                                                        {
                                                            iState = -1;
                                                            strSourceUrl = objSourceList.GetPath();
                                                            strDestinationUrl = objDestinationList.GetPath();
                                                            strStatus = Strings.StatusItemWorkflowsFailed();
                                                            strMessage = Strings.MessageServiceUnavailable();
                                                            WriteReport();
                                                        }
                                                    }
                                                    else if (strListWorkflowError != string.Empty)
                                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogItemWorkflowReadFailed(), strListWorkflowError);
                                                }
                                                break;
                                            case SPVersionFamily.SharePoint2010:
                                            case SPVersionFamily.SharePoint2013:
                                                // 2010 and 2013 destinations read from a 2007 source
                                                // through the source service, or from a newer source
                                                // through GetWorkflows called with the destination
                                                // list's title. Both cases associate through
                                                // ExportAssociations.
                                                if (objSourceList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007)
                                                {
                                                    List<WorkflowDetails> lstListWorkflows = null;
                                                    string strListWorkflowError = string.Empty;
                                                    objSourceService = new SharePointListClient(objSourceList.GetWeb().GetUrl(), objSourceList.GetWeb().GetConnection(),
                                                        objSourceList.GetWeb().RequestManager, objSourceList.GetWeb().GetVersion());

                                                    if (objSourceService != null && objSourceService.IsConnected)
                                                    {
                                                        string[] arrLists = { objSourceList.GetTitle() };
                                                        WorkflowDetails[] arrListWorkflows = objSourceService.GetListWorkflows(arrLists, out strListWorkflowError);
                                                        if (arrListWorkflows != null && arrListWorkflows.Count() > 0)
                                                        {
                                                            lstListWorkflows = arrListWorkflows.ToList();
                                                        }
                                                    }

                                                    if (lstListWorkflows != null && strListWorkflowError.Equals(string.Empty))
                                                    {
                                                        strCurrentAction = Strings.ActionItemWorkflows();
                                                        UpdateProgress();

                                                        CheckAvailableGroupsInWorkflow(ref lstListWorkflows, objDestinationWeb, false);

                                                        string strAssociated = ExportAssociations(lstListWorkflows, objDestinationList.GetWeb());
                                                        if (strAssociated != string.Empty)
                                                        {
                                                            resultItemWorkFlowChek = new string[] { strAssociated.TrimEnd(',', ' ') };
                                                        }
                                                    }
                                                    else if (strListWorkflowError != string.Empty)
                                                        ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogItemWorkflowReadFailed2010(), strListWorkflowError);
                                                }
                                                else if (objSourceList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                                {
                                                    List<WorkflowDetails> lstListWorkflows = null;
                                                    string strListWorkflowError = string.Empty;
                                                    lstListWorkflows = GetWorkflows(objDestinationList.GetTitle(), out strListWorkflowError);

                                                    if (lstListWorkflows != null && strListWorkflowError.Equals(string.Empty))
                                                    {
                                                        strCurrentAction = Strings.ActionItemWorkflows();
                                                        UpdateProgress();

                                                        CheckAvailableGroupsInWorkflow(ref lstListWorkflows, objDestinationWeb, false);

                                                        string strAssociated = ExportAssociations(lstListWorkflows, objDestinationList.GetWeb());
                                                        if (strAssociated != string.Empty)
                                                        {
                                                            resultItemWorkFlowChek = new string[] { strAssociated.TrimEnd(',', ' ') };
                                                        }
                                                    }
                                                }
                                                break;
                                        }

                                        if (resultItemWorkFlowChek != null && resultItemWorkFlowChek.Count() > 0)
                                        {
                                            iState = -1;
                                            strSourceUrl = objSourceList.GetPath();
                                            strDestinationUrl = objDestinationList.GetPath();
                                            strStatus = Strings.StatusItemWorkflowAssociationFailed();
                                            StringBuilder sbWorkFlow = new StringBuilder();
                                            foreach (string workFlow in resultItemWorkFlowChek)
                                            {
                                                sbWorkFlow.Append(workFlow);
                                                sbWorkFlow.AppendLine();
                                            }
                                            strMessage = sbWorkFlow.ToString();
                                            WriteReport();
                                        }
                                    }

                                    // Workflows disabled or paused before the import are turned
                                    // back on. 2007 destinations resume the names kept in
                                    // lstSkippedWorkflows, and a resume error is only logged.
                                    if (objDestinationList.GetWeb().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                                    {
                                        EnableActiveWorkflows();
                                    }
                                    else if (objDestinationList.GetWeb().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007 &&
                                        objDestinationService != null && objDestinationService.IsConnected)
                                    {
                                        string errorMessage = objDestinationService.ResumeWorkflows(lstSkippedWorkflows, objDestinationList.GetTitle());
                                        // An empty list replaces the resumed names so they are not
                                        // resumed again for a later row.
                                        lstSkippedWorkflows = new List<string>();
                                        if (errorMessage != string.Empty)
                                        {
                                            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogResumeWorkflowsFailed(), errorMessage);
                                        }
                                    }

                                    #region Task Assignment

                                    // Each item's permission entries with role type 2 or 1026 are
                                    // matched to the item's own role assignment for the same
                                    // principal, which supplies the task assignment XML. An
                                    // assignment without XML uses the TaskAssignedTemplate
                                    // document instead.
                                    if (dictTaskAssignments.Count > 0)
                                    {
                                        foreach (KeyValuePair<FileItem, List<PermissionEntry2>> keyValue in dictTaskAssignments)
                                        {
                                            foreach (PermissionEntry2 itemMG in keyValue.Value)
                                            {
                                                if (itemMG.GetRoleType() == 2 || itemMG.GetRoleType() == 1026)
                                                {
                                                    if (keyValue.Key.GetRoleAssignments().Count > 0)
                                                    {
                                                        foreach (PermissionEntry2 item in keyValue.Key.GetRoleAssignments())
                                                        {
                                                            XmlNode xeTaskAssigned = null;
                                                            if (item.GetPrincipalId() == itemMG.GetPrincipalId())
                                                            {
                                                                if (!string.IsNullOrWhiteSpace(item.GetAssignmentXml()))
                                                                {
                                                                    // With the resolver set to null, loading the
                                                                    // assignment XML does not fetch external resources.
                                                                    XmlDocument xdTask = new XmlDocument();
                                                                    xdTask.XmlResolver = null;
                                                                    xdTask.LoadXml(item.GetAssignmentXml());
                                                                    xeTaskAssigned = xdTask.DocumentElement;
                                                                }

                                                                if (xeTaskAssigned == null)
                                                                {
                                                                    XmlDocument xdocTask = new XmlDocument();
                                                                    xdocTask.LoadXml(Strings.TaskAssignedTemplate());
                                                                    xeTaskAssigned = xdocTask.DocumentElement;
                                                                }

                                                                AclWriter.WriteTaskAssignment(keyValue.Key, item.GetPrincipal(), xeTaskAssigned);
                                                                // The break stops at the first assignment for the
                                                                // principal, so each entry writes at most one task
                                                                // assignment through AclWriter.
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    #endregion
                                }
                            }
                            else if (bListCreated)
                            {
                                // When the import did not run for a list created on this row, the
                                // destination metadata is updated. If that succeeds, the reason is
                                // reported: the include check's details, or otherwise the failure
                                // text saved when bContinue was cleared. A failed update is only
                                // logged.
                                bMetadataUpdated = objDestinationList.GetWeb().UpdateMetadata(objDestinationList.GetPath(), objDestinationList.GetTitle(),
                                    objDestinationList.GetWeb().GetUrl());
                                if (bMetadataUpdated)
                                {
                                    if (objIncludeResult != null && !objIncludeResult.IsIncluded)
                                    {
                                        strStatus = Strings.StatusVersionCheckFailed();
                                        strMessage = objIncludeResult.Details;
                                        strSourceTitle = "";
                                        strDestinationTitle = "";
                                        iState = -1;
                                        strSourcePath = objSourceList.GetPath();
                                        strDestinationPath = objDestinationList.GetPath();
                                        WriteReport();
                                    }
                                    else if (!bContinue)
                                    {
                                        strStatus = Strings.StatusFailed();
                                        strMessage = strContinueFailureDetails;
                                        strSourceTitle = "";
                                        strDestinationTitle = "";
                                        iState = -1;
                                        strSourcePath = objSourceList.GetPath();
                                        strDestinationPath = objDestinationList.GetPath();
                                        WriteReport();
                                    }
                                }
                                else
                                {
                                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), Strings.LogMetadataUpdateFailed());
                                }
                            }
                            else if (objIncludeResult != null && !objIncludeResult.IsIncluded)
                            {
                                // An existing list that the include check left out is reported
                                // with the version-check-skipped status, with the check's details
                                // as the message.
                                strStatus = Strings.StatusVersionCheckSkipped();
                                strMessage = objIncludeResult.Details;
                                strSourceTitle = "";
                                strDestinationTitle = "";
                                iState = -1;
                                strSourcePath = objSourceList.GetPath();
                                strDestinationPath = objDestinationList.GetPath();
                                WriteReport();
                            }
                        }
                        else if (objSourceWeb != null && objDestinationWeb != null)
                        {
                            RemoteRenamedItem objSourceRenamed = objSourceWeb.GetRenamedItem();
                            RemoteRenamedItem objDestinationRenamed = objDestinationWeb.GetRenamedItem();
                            // UpdateActuals receives strSourceSuffix, which only list-mode rows
                            // set, so in site mode it holds whatever an earlier row left.
                            UpdateActuals(strSourceSuffix);
                            if (objSourceRenamed != null && !object.Equals(objSourceRenamed.GetId(), Guid.Empty) && objDestinationRenamed != null)
                            {
                                MapRenamedItems(objSourceRenamed, objDestinationRenamed);
                            }
                            else
                            {
                                if (!ShouldMigrateWebItem(objSourceWeb))
                                {
                                    iState = 2;
                                    strSourcePath = objSourceWeb.GetUrl();
                                    strDestinationPath = objDestinationWeb.GetUrl();
                                    strSourceUrl = objSourceWeb.GetUrl();
                                    strDestinationUrl = objDestinationWeb.GetUrl();
                                    strSourceTitle = objSourceWeb.GetTitle();
                                    strDestinationTitle = objDestinationWeb.GetTitle();
                                    strStatus = Strings.StatusSkipped();
                                    WriteReport();

                                    continue;
                                }

                                ProcessSites(objSourceWeb, objDestinationWeb);

                                if (objSourceWeb != null && objDestinationWeb != null && objSourceWeb.GetVersion().GetFamily() > SPVersionFamily.SharePoint2007 &&
                                      objDestinationWeb.GetVersion().GetFamily() > SPVersionFamily.SharePoint2007 && objConfig.SiteOptions.ImportList)
                                {
                                    ImportSiteLists(objDestinationWeb.RequestManager);
                                }
                            }
                        }
                        else
                        {
                            // Nothing usable was resolved. The row is only logged, and it still
                            // gets the summary below.
                            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogError(), Strings.LogNothingToExport(), Strings.LogNothingToExportDetail());
                        }

                        // enumRes is left by the import steps. Complete or None gives partial when
                        // any item failed and completed otherwise, and CouldntContinue gives
                        // partial. The eval-limit and cancellation results get their own statuses.
                        if (enumRes == ExportResult.Complete || enumRes == ExportResult.None)
                        {
                            if (iFailedItemCount > 0)
                                strStatus = Strings.StatusPartial();
                            else
                                strStatus = Strings.StatusCompleted();
                        }
                        else if (enumRes == ExportResult.CouldntContinue)
                        {
                            strStatus = Strings.StatusPartial();
                        }
                        else if (enumRes == ExportResult.InCompleteByEvalLimit)
                        {
                            strStatus = Strings.StatusEvalLimit();
                        }
                        else if (enumRes == ExportResult.InCompleteByCancellation)
                        {
                            strStatus = Strings.StatusCancelled();
                        }

                        // The row is counted as one successful task whatever its status. Progress
                        // is set to 100 percent for the final update, skipped items are written,
                        // and the counters are reset for the next row.
                        IgnoreCounter = true;
                        dCounterPercentage = 100;
                        iSuccessItemCount = iSuccessItemCount + 1;
                        iTotalTaskCount = iTotalTaskCount + 1;
                        UpdateProgress();
                        WriteSkippedItems();
                        InitializeCounter();

                        try
                        {
                            // Author corrections run when pending parameters exist, and they walk
                            // lstParameterEntries. For each entry, the notes of entries with the
                            // same group key but a different suffix, compared trimmed and ignoring
                            // case, are joined with the value separator. Those are resolved as
                            // users through the author field on the destination item found by the
                            // entry's source path. Example: entries a and b in one group with
                            // notes n1 and n2 give n2 plus the separator for a.
                            if (lstPendingParameters.Count() > 0)
                            {
                                strCurrentAction = Strings.ActionFinalizing();
                                UpdateProgress();
                                foreach (ExportParameters objEntry in lstParameterEntries)
                                {
                                    IEnumerable<ExportParameters> lstMatches = lstParameterEntries.Cast<ExportParameters>().Where(entry => string.Equals(entry.GroupKey.Trim(), objEntry.GroupKey.Trim(),
                                        StringComparison.InvariantCultureIgnoreCase));
                                    bool bMatch = false;
                                    string newValue = string.Empty;
                                    string destinationAccount = string.Empty;
                                    string skippedValue = string.Empty;
                                    string errStr = string.Empty;
                                    foreach (ExportParameters objMatch in lstMatches)
                                    {
                                        if (!string.Equals(objMatch.Suffix.Trim(), objEntry.Suffix.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            newValue = string.Concat(newValue, objMatch.Note, Strings.ValueSeparator());
                                            bMatch = true;
                                        }
                                    }
                                    if (bMatch)
                                    {
                                        ColumnDefinition objAuthorField = objDestinationList.GetFields().Find(Strings.AuthorField());
                                        objAuthorField.ResolveUsers(newValue, ref destinationAccount, ref skippedValue, false);
                                        // The destination item is looked up through the field
                                        // found by AuthorFieldId and the entry's source path.
                                        FileItem objItem = objDestinationList.GetItem(objDestinationList.GetFields().Find(Strings.AuthorFieldId()), objEntry.SourcePath);
                                        // The editor is set to the user currently recorded as
                                        // author, resolved by ID on the destination web, before
                                        // the author is replaced with the resolved accounts.
                                        string strUpdatedOrgUser = objDestinationWeb.ResolveUser(objItem.GetAuthorId(), UserIDQueryType.Id, ref errStr);
                                        objItem.SetValue(Strings.EditorFieldName(), strUpdatedOrgUser);
                                        objItem.SetValue(Strings.AuthorField(), destinationAccount);
                                        objItem.Update();
                                    }
                                }
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogWarning(), Strings.LogAuthorsUpdated());
                                // The pending list is cleared only after a complete pass.
                                lstPendingParameters.Clear();
                            }
                        }
                        catch (Exception)
                        {
                            // Any exception stops the whole author pass and is logged as a
                            // warning, and in that case the pending list is left as it was.
                            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogWarning(), Strings.LogAuthorsFailed());
                        }

                        // Reaching the eval limit, or cancelling, stops the run after this row's
                        // summary.
                        if (enumRes == ExportResult.InCompleteByEvalLimit || enumRes == ExportResult.InCompleteByCancellation)
                            break;
                    }
                }
            }

            // From here on the code runs after the loop, and also when the run never passed the
            // configuration checks.
            ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogWarning(), Strings.LogExportFinished());

            #region Breaking Other Hierarchy

            try
            {
                // Broken-inheritance entries are processed roots first, because ordering by
                // !IsRoot puts false first. This happens only when the last row left both a source
                // list and a destination list.
                if (lstBrokenHierarchy.Count() > 0)
                {
                    strCurrentAction = Strings.ActionFinalizing();
                    UpdateProgress();
                }
                IOrderedEnumerable<VersionMapping> brokenItems = lstBrokenHierarchy.Cast<VersionMapping>().OrderBy(g => !g.IsRoot);
                if (objSourceList != null && objDestinationList != null)
                {
                    foreach (VersionMapping objBroken in brokenItems)
                    {
                        RemoteObjectType enumDestinationType = default(RemoteObjectType);
                        RemoteObjectType enumSourceType = default(RemoteObjectType);
                        ExportItem objParentFolder = null;
                        FileItem objBrokenItem = null;

                        // An entry is skipped when its source path starts with another entry's
                        // path followed by the path delimiter, ignoring case, or when it is
                        // already processed. Example: with entries F and F plus delimiter plus
                        // Doc, only F is handled here.
                        IEnumerable<VersionMapping> lstParents = lstBrokenHierarchy.Cast<VersionMapping>().Where(entry => !object.ReferenceEquals(entry, objBroken)
                            && entry.SourcePath != null && objBroken.SourcePath != null
                            && objBroken.SourcePath.StartsWith(string.Concat(entry.SourcePath, Strings.PathDelimiter()), StringComparison.InvariantCultureIgnoreCase));

                        if (lstParents.Count() == 0 && !objBroken.IsProcessed)
                        {
                            // The source and destination objects are resolved from the entry's two
                            // paths within the lists left by the last row.
                            object objSource = objSourceList.GetObject(objBroken.SourcePath, ref enumSourceType);
                            object objDestination = objDestinationList.GetObject(objBroken.DestinationPath, ref enumDestinationType);

                            // The parent folder is the list's root folder when the destination
                            // path is a web, the destination folder itself when it is a folder,
                            // and null otherwise.
                            if (enumDestinationType == RemoteObjectType.WEB)
                            {
                                objParentFolder = objDestinationList.GetRootFolder();
                            }
                            else if (enumDestinationType == RemoteObjectType.FOLDER)
                            {
                                objParentFolder = objDestination as ExportItem;
                            }

                            // Only list items are reapplied. The version range runs from the
                            // entry's starting version to the item's current major version,
                            // specific versions are selected, and these file options remain set on
                            // objConfig after the pass.
                            if (enumSourceType == RemoteObjectType.LISTITEM)
                            {
                                objBrokenItem = objSource as FileItem;
                                objConfig.FileOptions.VersionStartRange = objBroken.VersionStart;
                                objConfig.FileOptions.VersionEndRange = objBrokenItem.GetVersion().Major.ToString();
                                objConfig.FileOptions.VersionType = FileOptions.ExportVersionType.SpecificVersions;
                                ApplyBrokenInheritance(objBrokenItem, objParentFolder, 0d);
                                ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogInfo(), objBrokenItem.GetPath(), objBrokenItem.GetTitle());
                            }
                        }
                    }
                }
                else
                {
                    // Without both lists from the last row, the pass only logs that there is no
                    // hierarchy to break.
                    ExportLogger.Instance().WriteToLog(Strings.LogSourceImport(), Strings.LogHierarchy(), Strings.LogNoBrokenHierarchy());
                }
            }
            catch (Exception ex)
            {
                ExportLogger.Instance().WriteToLog(Strings.LogSourceCleanup(), Strings.LogWarning(), Strings.LogHierarchyFailed(), ex.Message);
            }

            #endregion

            try
            {
                // Web parts are synchronized for each web pair recorded when lists were created. A
                // failure ends the loop and is logged as a warning.
                foreach (MigrationGroup item in lstAssociatedWebs)
                {
                    SyncWebParts(item.SourceWeb, item.DestinationWeb);
                }
            }
            catch (Exception ex)
            {
                ExportLogger.Instance().WriteToLog(Strings.LogSourceCleanup(), Strings.LogWarning(), Strings.LogWebPartsFailed(), ex.Message);
            }

            #region Reset Objects

            // Complete runs first; after it, the query objects and crawler managers of both sides
            // are reset, each only when present.
            Complete();

            if (sui != null)
            {
                sui.DisableCAMLQuery();
            }

            if (m_objCrawlerManager != null)
            {
                m_objCrawlerManager.ResetObject();
            }

            if (sui_Destination != null)
            {
                sui_Destination.DisableCAMLQuery();
            }

            if (m_objCrawlerManager_Dest != null)
            {
                m_objCrawlerManager_Dest.ResetObject();
            }

            #endregion
        }

        #endregion
    }
}
