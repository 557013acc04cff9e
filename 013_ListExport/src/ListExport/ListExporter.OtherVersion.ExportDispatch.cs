/*
 * Exports a job's source rows one at a time. For each row it reads a single-row page, works out
 * the target URL, the export path and the folder or site traversal options. It then either runs a
 * paged search over that URL and dispatches each buffered result page, or resolves the remote
 * object at the URL and exports its web, list or site tree. Status fields such as resultCode,
 * errorDetails, lastResponse and statusCategory are reset at the start of each row and set before
 * calls such as WriteCompletedItem, AddOrUpdateItem, WriteSummaryRow and SaveReport. The cached
 * ExportConfig, ExportLicense and currentWebUrl carry over from row to row so that rows under the
 * same web reuse one fetch. Helper methods map option strings onto folder and site settings, fill
 * folder-name templates, and pick a search-result worker from the shape of a path.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.BackgroundProcessing;
using ExportHelpers;
using ExportNaming;
using Logging;
using RemoteObjects;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Drives the whole run. FinishExport sits outside the guarding if, so it runs when the
        /// guard fails, when the loop ends normally, and when a break leaves the loop early.
        /// </summary>
        internal override void ExecuteExport()
        {

            // These locals live across loop iterations. lastExportPath lets the metadata writer be
            // closed only when the export path changes. currentWebUrl caches the last resolved web
            // so later rows under it skip a fetch. errorDescription is handed by ref to the tree
            // exports.
            string lastExportPath = string.Empty;
            string currentWebUrl = string.Empty;
            string errorDescription = string.Empty;
            DataRow dataRow = null;
            // Taken once per run, so every timestamp subfolder created below gets the same name
            // for all rows, however long the export takes.
            DateTime startTime = DateTime.Now;
            string fileName = string.Empty;

            // Short-circuit evaluation means StartExportSession is called only after
            // ApplyVersionRules returns true; if either returns false, the loop is skipped and
            // only FinishExport runs.
            if (ApplyVersionRules() && StartExportSession())
            {
                // In the exportMode equal to ExportStrings.й(), totalItemCount is instead built up
                // page by page in DispatchBufferedResults from totalResults. In every other mode
                // it is simply the number of source rows.
                if (exportMode != ExportStrings.й())
                {
                    totalItemCount = (UInt64)itemCount;
                }
                // index counts rows that are treated as consumed, and pageIndex counts pages
                // actually read. They advance together, but an empty URL decrements index only.
                // Example: with itemCount 3 and an empty URL at page 0, index goes 0 to -1 and
                // back to 0 while pageIndex moves to 1, so pages 1 to 3 fill indexes 0 to 2.
                int index = 0;
                int pageIndex = 0;
                for (; index < itemCount; index++, pageIndex++)
                {
                    // Cleared first so that a failed read below leaves it null, and the row is
                    // then skipped without touching any state.
                    dataRow = null;
                    fileName = BuildFileName(null);

                    // A fresh list per row, so changes recorded for one source row never carry
                    // into the next.
                    ChangedItems = new List<string>();
                    try
                    {
                        // Browse-mode search over the source type ExportStrings.й() pages through
                        // SearchItems; every other combination pages through ExportItems. In both
                        // cases only Rows[0] of the page is used, so each page stands for one
                        // source row.
                        if (ExportSettings.SearchOptions.SearchBy == Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode && ExportSettings.GetExportSourceType() == ExportStrings.й())
                        {
                            ExportSettings.SearchItems.ReadPage(pageIndex);
                            dataRow = ExportSettings.SearchItems.CurrentPage.Rows[0];
                        }
                        else
                        {
                            // The substring is stripped from FilterText and stored back before the
                            // page is read. After the first row, the Contains check is false and
                            // nothing more changes.
                            if (ExportSettings.ExportItems.FilterText.Contains(ExportStrings.aqr()))
                            {
                                ExportSettings.ExportItems.FilterText = ExportSettings.ExportItems.FilterText.Replace(ExportStrings.aqr(), "");
                            }
                            ExportSettings.ExportItems.ReadPage(pageIndex);
                            dataRow = ExportSettings.ExportItems.CurrentPage.Rows[0];
                        }
                    }
                    catch (System.Exception e)
                    {
                        // A read failure is only logged. dataRow becomes null, the rest of the
                        // body is skipped, and both counters still advance to the next page.
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bnq(), e.Message);
                        dataRow = null;
                    }
                    if (dataRow != null)
                    {
                        // This flag is checked here, in the search paging loops and in
                        // DispatchBufferedResults. Once it reads false, the whole row loop ends
                        // and FinishExport runs.
                        if (!IsBufferingEnabled)
                        {
                            break;
                        }
                        // Progress weights restart for each row. IsEnabled stays false until the
                        // row finishes normally further down.
                        TotalWeight = 1.0;
                        CompletedWeight = 0.0;
                        IsEnabled = false;
                        processedCount = processedCount + 1;
                        currentIndex = index;
                        // Columns are cleared as well as rows because the search branch re-adds
                        // the same four named columns for each row. DataColumnCollection.Add
                        // throws DuplicateNameException on a repeated name.
                        if (ItemTable != null)
                        {
                            ItemTable.Clear();
                            ItemTable.Columns.Clear();
                        }
                        // DBNull in a URL or path column is read as an empty string. An empty URL
                        // later makes the row not count against itemCount.
                        if (System.DBNull.Value.Equals(dataRow[ExportStrings.abs()]))
                        {
                            currentUrl = "";
                        }
                        else
                        {
                            currentUrl = dataRow[ExportStrings.abs()].ToString();
                        }
                        // Everything from the last occurrence of ExportStrings.њ() onward is cut
                        // off before decoding.
                        if (currentUrl.Contains(ExportStrings.њ()))
                        {
                            currentUrl = currentUrl.Substring(0, currentUrl.LastIndexOf(ExportStrings.њ()));
                        }
                        // The trim runs before the backslash replace, so a trailing backslash
                        // survives as a trailing slash. For example, "a\b\" becomes "a\b\" after
                        // the trim and "a/b/" after the replace.
                        currentUrl = DecodeUrlSegment(currentUrl);
                        currentUrl = currentUrl.TrimEnd('/');
                        currentUrl = currentUrl.Replace('\\', '/');
                        if (System.DBNull.Value.Equals(dataRow[ExportStrings.р()]))
                        {
                            exportPath = "";
                        }
                        else
                        {
                            exportPath = dataRow[ExportStrings.р()].ToString();
                        }
                        // Stays null unless one of the two source-type branches below sets it. A
                        // null option leaves the current folder settings unchanged, because
                        // ApplyFolderImportOption ignores null or empty input.
                        string folderOption = null;
                        parentUrl = string.Empty;
                        // For this source type, the row itself carries the folder option, the
                        // parent URL, the source name, the source id and an optional tag.
                        if (ExportSettings.GetExportSourceType() == ExportStrings.adm())
                        {
                            if (System.DBNull.Value.Equals(dataRow[ExportStrings.aeg()]))
                            {
                                folderOption = "";
                            }
                            else
                            {
                                folderOption = dataRow[ExportStrings.aeg()].ToString();
                            }
                            if (System.DBNull.Value.Equals(dataRow[ExportStrings.aej()]))
                            {
                                parentUrl = "";
                            }
                            else
                            {
                                parentUrl = dataRow[ExportStrings.aej()].ToString();
                            }
                            if (System.DBNull.Value.Equals(dataRow[ExportStrings.Ф()]))
                            {
                                sourceName = "";
                            }
                            else
                            {
                                sourceName = dataRow[ExportStrings.Ф()].ToString();
                            }
                            if (System.DBNull.Value.Equals(dataRow[ExportStrings.aeh()]))
                            {
                                sourceId = 0;
                            }
                            else
                            {
                                // A non-numeric value here is treated like an empty value, so the
                                // export loop goes on with the remaining rows.
                                int parsedSourceId;
                                sourceId = Int32.TryParse(dataRow[ExportStrings.aeh()].ToString(), out parsedSourceId) ? parsedSourceId : 0;
                            }
                            // The tag column is optional, and indexing a DataRow by a missing
                            // column name throws ArgumentException, so it is tested first. When
                            // the column is absent, sourceTag is not assigned here and keeps
                            // whatever value it already had.
                            if (dataRow.Table.Columns.Contains(ExportStrings.aek()))
                            {
                                sourceTag = System.DBNull.Value.Equals(dataRow[ExportStrings.aek()]) ? "" : dataRow[ExportStrings.aek()].ToString();
                            }
                        }
                        else if (ExportSettings.GetExportSourceType() == ExportStrings.adn())
                        {
                            // For this source type, the option comes from the URL's suffix instead
                            // of a column. The suffix is cut off at the last ExportStrings.ј() and
                            // the object at the remaining URL is fetched to learn its type. If no
                            // suffix matches, currentUrl and folderOption are left as they were.
                            string originalUrl = currentUrl;
                            RemoteObjectType objectType = RemoteObjectType.Unknown;
                            if (originalUrl.EndsWith(ExportStrings.aoy()) || originalUrl.EndsWith(ExportStrings.bnr()) || originalUrl.EndsWith(ExportStrings.bns()) || originalUrl.EndsWith(ExportStrings.ό()))
                            {
                                currentUrl = DecodeUrlSegment(currentUrl.Substring(0, currentUrl.LastIndexOf(ExportStrings.ј())));

                                // Stored in the field, so DispatchExport and later calls use this
                                // manager until another one is created.
                                requestManager = new ExportRequests.RequestManager(serverAddress, GetCredentials(), authenticationMode, ExportSettings.SourceSite.Provider, requestTimeout);

                                // objectType is updated by ref. If it comes back Unknown, File or
                                // Item, neither branch below matches and folderOption stays null.
                                FetchRemoteObject(currentUrl, requestManager, ref objectType);

                                // A web or site maps the suffix to a folder import option. A
                                // suffix of ExportStrings.ό() gives bnk here, but in the list
                                // branch it falls through to bnf.
                                if (objectType == RemoteObjectType.Web || objectType == RemoteObjectType.Site)
                                {
                                    if (originalUrl.EndsWith(ExportStrings.aoy()))
                                    {
                                        folderOption = ExportStrings.bnl();
                                    }
                                    else if (originalUrl.EndsWith(ExportStrings.bnr()))
                                    {
                                        folderOption = ExportStrings.bni();
                                    }
                                    else if (originalUrl.EndsWith(ExportStrings.bns()))
                                    {
                                        folderOption = ExportStrings.bnj();
                                    }
                                    else if (originalUrl.EndsWith(ExportStrings.ό()))
                                    {
                                        folderOption = ExportStrings.bnk();
                                    }
                                    else
                                    {
                                        folderOption = ExportStrings.bni();
                                    }
                                }
                                else if (objectType == RemoteObjectType.List)
                                {
                                    if (originalUrl.EndsWith(ExportStrings.aoy()))
                                    {
                                        folderOption = ExportStrings.bng();
                                    }
                                    else if (originalUrl.EndsWith(ExportStrings.bnr()))
                                    {
                                        folderOption = ExportStrings.bnf();
                                    }
                                    else if (originalUrl.EndsWith(ExportStrings.bns()))
                                    {
                                        folderOption = ExportStrings.bnh();
                                    }
                                    else
                                    {
                                        folderOption = ExportStrings.bnf();
                                    }
                                }
                            }
                        }
                        // The three traversal options go to ApplySiteExportOption; everything
                        // else, null included, goes to ApplyFolderImportOption. The match here
                        // ignores case, but both apply methods compare with ==. An option that
                        // differs only in case passes this test and then falls to the default
                        // branch there, which gives ExportAllSites.
                        if (string.Equals(folderOption, ExportStrings.bnf(), StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(folderOption, ExportStrings.bnh(), StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(folderOption, ExportStrings.bng(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            ApplySiteExportOption(folderOption);
                        }
                        else
                        {
                            ApplyFolderImportOption(folderOption);
                        }

                        // Per-row status is reset before the first progress write, so values left
                        // by the previous row are not reported for this one.
                        ListRootUrl = currentUrl;
                        currentListUrl = currentUrl;
                        currentExportPath = exportPath;
                        startStatus = ExportStrings.Ь();
                        endStatus = ExportStrings.Ь();
                        errorDetails = "";
                        warningText = "";
                        lastResponse = "";
                        resultCode = 0;
                        // The first of two progress writes for the row. It happens even for an
                        // empty URL, which is then not counted against itemCount.
                        ExportToFile();

                        // currentUrl is a string, so only the empty-string test can be true. The
                        // decrement makes the next page reuse this index, so empty-URL rows do not
                        // use up itemCount.
                        if (System.DBNull.Value.Equals(currentUrl) || currentUrl == "")
                        {
                            index--;
                        }
                        else
                        {
                            // The ExportItems connection is closed once the last counted row is
                            // reached, before that row is exported. A failure to close is only
                            // logged.
                            if (index == (itemCount - 1))
                            {
                                try
                                {
                                    ExportSettings.ExportItems.CloseConnection();
                                }
                                catch (System.Exception e)
                                {
                                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bnq(), e.Message);
                                    dataRow = null;
                                }
                            }
                            // The second progress write for the row, with the action and search
                            // status set.
                            currentAction = ExportStrings.bnt();
                            searchStatus = ExportStrings.bnu();
                            ExportToFile();

                            // With physical-file export on, a missing target folder is either
                            // created or the row fails with resultCode -2. In both cases a
                            // completed item with zero counts is recorded. After a successful
                            // creation, processing goes on.
                            if (ExportSettings.FileOptions.ExportPhysicalFile == true)
                            {
                                bool folderFailed = false;

                                if (DirectoryHelper.Exists(exportPath) == false)
                                {
                                    if (ExportSettings.FolderOptions.CreateUnavailableFolder == true)
                                    {
                                        try
                                        {
                                            DirectoryHelper.CreateDirectory(exportPath);
                                            resultCode = 1;
                                            errorDetails = "";
                                            warningText = "";
                                            lastResponse = ExportStrings.ы();
                                            endStatus = ExportStrings.Ь();
                                        }
                                        catch (System.Exception e)
                                        {
                                            folderFailed = true;
                                            ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnq(), new object[]{ExportStrings.ble(),exportPath,e.Message});
                                            resultCode = -2;
                                            errorDetails = e.Message;
                                            lastResponse = ExportStrings.bag();
                                        }
                                    }
                                    else
                                    {
                                        folderFailed = true;
                                        resultCode = -2;
                                        errorDetails = ExportStrings.bnv();
                                        lastResponse = ExportStrings.bnw();
                                        statusCategory = ExportStrings.bnx();
                                    }
                                    WriteCompletedItem();
                                    AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                }

                                // continue skips the metadata checks, the export itself, the
                                // exportedListCount update and the IsEnabled and flag resets at
                                // the end of the row.
                                if (folderFailed)
                                {
                                    continue;
                                }

                                // The subfolder is named from startTime, so all rows in one run
                                // share the same stamp. Only exportPath gains the subfolder;
                                // currentExportPath, already set above, keeps the path without it.
                                if (ExportSettings.FolderOptions.CreateTimeStampUnderTargetLocation == true)
                                {
                                    exportPath = System.IO.Path.Combine(exportPath, startTime.ToString(ExportStrings.Τ()));
                                    DirectoryHelper.CreateDirectory(exportPath);
                                }
                            }
                            // When metadata follows the list path, the metadata folder is the
                            // (possibly timestamped) exportPath. If that folder is missing and
                            // creation is not allowed, the row fails with -2 and is skipped. If
                            // creation is allowed, no folder is created here, but a completed item
                            // is still recorded and processing goes on.
                            if (ExportSettings.Metadata.CreateMetadataFile == true)
                            {
                                bool metadataFolderFailed = false;
                                if (ExportSettings.Metadata.UseListPathForMetadata == true)
                                {
                                    ExportSettings.Metadata.MetadataFileExportPath = exportPath;
                                    if (DirectoryHelper.Exists(ExportSettings.Metadata.MetadataFileExportPath) == false)
                                    {
                                        if (ExportSettings.Metadata.CreateUnavailableFolder != true)
                                        {
                                            metadataFolderFailed = true;
                                            resultCode = -2;
                                            errorDetails = ExportStrings.bny();
                                            lastResponse = ExportStrings.bxn();
                                            statusCategory = ExportStrings.bnz();
                                        }
                                        WriteCompletedItem();
                                        AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                    }
                                    if (metadataFolderFailed)
                                    {
                                        continue;
                                    }
                                }
                            }

                            // Any exception from the export is logged with its message and the
                            // URL, and the row then still reaches the counter update and flag
                            // resets after the try. Result codes set in this block are 1, -101,
                            // -500, -700, -800, -801 and -900.
                            try
                            {
                                if (exportMode == ExportStrings.й())
                                {
                                    // Search mode: the query is built for this row's URL from the
                                    // search rule settings.
                                    BuildSearchQuery(ExportSettings.SearchRuleSettings, currentUrl);

                                    // The progress text names the metadata folder when a metadata
                                    // file is being written, and the export folder otherwise.
                                    if (ExportSettings.Metadata.CreateMetadataFile)
                                    {
                                        CurrentStep = string.Format(ExportStrings.boa(), ExportSettings.Metadata.MetadataFileExportPath, reportName, DateTime.Now.ToString(ExportStrings.Τ()));
                                    }
                                    else
                                    {
                                        CurrentStep = string.Format(ExportStrings.boa(), exportPath, reportName, DateTime.Now.ToString(ExportStrings.Τ()));
                                    }

                                    // Runs when the search service type is anything but
                                    // SearchServiceType.FastServerForSharePoint.
                                    if (searchServiceType != SearchServiceType.FastServerForSharePoint)
                                    {
                                        if (string.IsNullOrEmpty(scopeMessage))
                                        {
                                            // These four string columns are the ones
                                            // DispatchBufferedResults reads by name, so they must
                                            // exist before any search fills ItemTable.
                                            ItemTable.Columns.Add(ExportStrings.Ф(), Type.GetType(ExportStrings.ф()));
                                            ItemTable.Columns.Add(ExportStrings.abs(), Type.GetType(ExportStrings.ф()));
                                            ItemTable.Columns.Add(ExportStrings.bno(), Type.GetType(ExportStrings.ф()));
                                            ItemTable.Columns.Add(ExportStrings.avr(), Type.GetType(ExportStrings.ф()));
                                            rowLimit = ExportSettings.SearchRuleSettings.rowLimit;
                                            // Servers at or below SPVersionFamily.SPO15 are
                                            // queried with RunPrimarySearch, starting at whatever
                                            // ExportId holds. Newer ones use RunSimpleSearch from
                                            // offset 0.
                                            if (searchClient.GetServerInfo().GetVersionFamily() <= SPVersionFamily.SPO15)
                                            {
                                                RunPrimarySearch(ExportId, rowLimit);
                                            }
                                            else
                                            {
                                                RunSimpleSearch(0, rowLimit);
                                            }
                                            // Counts pages already fetched; the first page was
                                            // fetched just above.
                                            int page = 1;
                                            // No results and no response text is treated as
                                            // success (resultCode 1). The diagnostics text stands
                                            // in lastResponse for the summary row, the report and
                                            // the completed item. Then lastResponse becomes
                                            // savedResponse: ExportStrings.bob() if it was empty,
                                            // or the old value followed by ExportStrings.boc().
                                            if (totalResults == 0 && string.IsNullOrEmpty(responseText))
                                            {
                                                ExportConfig = null;
                                                resultCode = 1;
                                                string savedResponse = string.Empty;
                                                if (string.IsNullOrEmpty(lastResponse))
                                                {
                                                    lastResponse = BuildDiagnosticsText();
                                                    savedResponse = ExportStrings.bob();
                                                }
                                                else
                                                {
                                                    savedResponse = lastResponse + ExportStrings.boc();
                                                    lastResponse = BuildDiagnosticsText();
                                                }

                                                WriteSummaryRow();
                                                SaveReport();
                                                WriteCompletedItem();
                                                lastResponse = savedResponse;
                                                AddItemCountsForFolder(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                            }
                                            else if (!string.IsNullOrEmpty(responseText))
                                            {
                                                lastResponse = responseText;
                                                resultCode = -800;
                                                WriteSummaryRow();
                                                SaveReport();

                                                WriteCompletedItem();
                                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                            }
                                            else
                                            {
                                                // With buffering, each page is dispatched right
                                                // after it is fetched, so ItemTable holds at most
                                                // one page at a time. Paging goes on until pageCount
                                                // is reached or the buffering flag turns false.
                                                if (ExportSettings.SearchRuleSettings.EnableSearchBuffering == true)
                                                {
                                                    if (pageCount == 1)
                                                    {
                                                        DispatchBufferedResults();
                                                    }
                                                    else if (pageCount > 1)
                                                    {
                                                        DispatchBufferedResults();
                                                        while (page < pageCount && IsBufferingEnabled)
                                                        {
                                                            // Start positions are 1-based. With rowLimit 50,
                                                            // page 1 starts at 51 and page 2 at 101.
                                                            // Convert.ToInt16 throws OverflowException for a
                                                            // rowLimit above 32767, and the outer catch then
                                                            // logs it.
                                                            ExportId = page * Convert.ToInt16(ExportSettings.SearchRuleSettings.rowLimit) + 1;
                                                            if (searchClient.GetServerInfo().GetVersionFamily() <= SPVersionFamily.SPO15)
                                                            {
                                                                RunPrimarySearch(ExportId, rowLimit);
                                                            }
                                                            else
                                                            {
                                                                RunSimpleSearch(ExportId, rowLimit);
                                                            }
                                                            page++;
                                                            DispatchBufferedResults();
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    // Without buffering, the later pages are fetched
                                                    // with the same start-position rule, but
                                                    // DispatchBufferedResults is not called for any
                                                    // page.
                                                    if (pageCount > 1)
                                                    {
                                                        for (; page < pageCount && IsBufferingEnabled; page++)
                                                        {
                                                            ExportId = page * Convert.ToInt16(ExportSettings.SearchRuleSettings.rowLimit) + 1;
                                                            if (searchClient.GetServerInfo().GetVersionFamily() <= SPVersionFamily.SPO15)
                                                            {
                                                                RunPrimarySearch(ExportId, rowLimit);
                                                            }
                                                            else
                                                            {
                                                                RunSimpleSearch(ExportId, rowLimit);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        else if (!string.IsNullOrEmpty(scopeMessage))
                                        {
                                            resultCode = -500;
                                            errorDetails = scopeMessage;
                                            lastResponse = ExportStrings.bod();
                                            exportResult = ExportResult.Incomplete;
                                            WriteCompletedItem();
                                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                        }
                                        else
                                        {
                                            resultCode = 1;
                                            lastResponse = ExportStrings.boe();
                                            exportResult = ExportResult.Complete;
                                            statusCategory = ExportStrings.җ();
                                            WriteCompletedItem();
                                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(ConditionText) && searchServiceType == SearchServiceType.FastServer)
                                    {
                                        resultCode = -101;
                                        lastResponse = ExportStrings.awq();
                                        errorDetails = "";
                                    }
                                    else if (searchClient != null && searchClient.GetServerInfo().GetVersionFamily() == SPVersionFamily.SPO12 && searchServiceType == SearchServiceType.FastServerForSharePoint)
                                    {
                                        resultCode = -900;
                                        lastResponse = ExportStrings.bof();
                                        errorDetails = ExportStrings.ayd();
                                        statusCategory = ExportStrings.җ();
                                        WriteCompletedItem();
                                        AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                    }
                                    else
                                    {
                                        // Any other case takes lastResponse from responseText and
                                        // ends with resultCode -801.
                                        lastResponse = responseText;
                                        statusCategory = ExportStrings.җ();
                                        resultCode = -801;
                                        WriteCompletedItem();
                                        AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                    }
                                }
                                else
                                {
                                    // The web is fetched again only when none is cached, or when
                                    // the URL neither equals the cached web URL (ignoring case)
                                    // nor starts with it followed by ExportStrings.ћ(). Otherwise
                                    // the ExportConfig and ExportLicense from an earlier row are
                                    // reused.
                                    if (currentWebUrl == string.Empty || (string.Compare(currentWebUrl, currentUrl, true, System.Globalization.CultureInfo.InvariantCulture) != 0 && (!FieldNameResolver.ValueFormatter.StartsWithText(currentUrl.ToLower(), currentWebUrl.ToLower() + ExportStrings.ћ()))))
                                    {
                                        TaskRunnerEventSource.SetBusy(true);
                                        currentAction = ExportStrings.ќ();
                                        searchStatus = ExportStrings.ў();
                                        ListRootUrl = currentUrl;
                                        currentListUrl = currentUrl;
                                        currentExportPath = exportPath;
                                        startStatus = ExportStrings.Ь();
                                        endStatus = ExportStrings.Ь();

                                        // The folder path and author are cleared so that values
                                        // from the previous row are not written with this row's
                                        // progress.
                                        FolderPath = "";
                                        FolderAuthor = "";

                                        ExportToFile();

                                        // A new request manager is built for each fetch and set to
                                        // the client object model connection type.
                                        requestManager = new ExportRequests.RequestManager(serverAddress, GetCredentials(), authenticationMode, ExportSettings.SourceSite.Provider, requestTimeout);
                                        requestManager.SetConnectionType(ConnectionType.ClientObjectModel);
                                        RemoteObjectType remoteObjectType = RemoteObjectType.Unknown;
                                        // When the URL is not under the cached web, the cached
                                        // ExportLicense is dropped so it cannot be mistaken for
                                        // this row's list.
                                        if (!FieldNameResolver.ValueFormatter.StartsWithText(currentUrl.ToLower(), currentWebUrl.ToLower() + ExportStrings.ћ()))
                                        {
                                            ExportLicense = null;
                                        }
                                        object obj = FetchRemoteObject(currentUrl, requestManager, ref remoteObjectType);

                                        // A null object or an Unknown type ends the row with
                                        // resultCode -700. currentWebUrl falls back to the root
                                        // web of any cached ExportConfig, or to empty. The error
                                        // text is errorDetails if set, otherwise
                                        // ExportStrings.Җ(). continue then skips the end-of-row
                                        // resets.
                                        if (obj == null || remoteObjectType == RemoteObjectType.Unknown)
                                        {
                                            currentWebUrl = ExportConfig == null ? string.Empty : ExportConfig.GetRootWeb().GetUrl();
                                            errorDescription = errorDetails == "" ? ExportStrings.Җ() : errorDetails;

                                            statusCategory = ExportStrings.җ();
                                            resultCode = -700;
                                            errorDetails = errorDescription;
                                            lastResponse = ExportStrings.aye();
                                            exportNote = string.Empty;
                                            retryState = 2;
                                            IsFileExport = true;
                                            WriteCompletedItem();
                                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                            WriteSummaryRow();
                                            lastResponse = ExportStrings.bog();
                                            SaveReport();
                                            continue;
                                        }

                                        // The old web is disposed before it is replaced, so at
                                        // most one ExportConfig is held at a time.
                                        if (ExportConfig != null)
                                        {
                                            ExportConfig.Dispose();
                                            ExportConfig = null;
                                        }

                                        // A list object becomes ExportLicense and ExportConfig
                                        // stays null, which sends the row to the tree export
                                        // further down.
                                        if (remoteObjectType == RemoteObjectType.List)
                                        {
                                            if (ExportLicense != null)
                                            {
                                                ExportLicense.Dispose();
                                                ExportLicense = null;
                                            }
                                            ExportLicense = (SiteNode)obj;
                                        }
                                        else
                                        {
                                            // For a web, file, site or item, ExportConfig is set
                                            // to the containing web and ExportLicense to its
                                            // GetList result. For any other type, ExportConfig
                                            // stays null and the else branch further down ends the
                                            // row with -700.
                                            ItemFilter = "";
                                            if (remoteObjectType == RemoteObjectType.Web)
                                            {
                                                ExportConfig = (DocumentEntry)obj;
                                                ExportLicense = ExportConfig.GetList();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.File)
                                            {
                                                AttachmentItem attachmentItem = (AttachmentItem)obj;
                                                ExportConfig = attachmentItem.GetWeb();
                                                ExportLicense = ExportConfig.GetList();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.Site)
                                            {
                                                ExportBatch exportBatch = (ExportBatch)obj;
                                                ExportConfig = exportBatch.GetWeb();
                                                ExportLicense = ExportConfig.GetList();
                                            }
                                            else if (remoteObjectType == RemoteObjectType.Item)
                                            {
                                                ExportJob exportJob = (ExportJob)obj;
                                                ExportConfig = exportJob.GetWeb();
                                                ExportLicense = ExportConfig.GetList();
                                            }
                                            try
                                            {
                                                // The log folder name is the text after the last
                                                // ExportStrings.ј() in the server-relative URL,
                                                // trimmed and passed through SanitizeFileName. The
                                                // folder is created under logFolder if missing. Any
                                                // failure here is only logged and the export goes
                                                // on.
                                                String listName = ExportLicense.GetServerRelativeUrl().Substring(ExportLicense.GetServerRelativeUrl().LastIndexOf(ExportStrings.ј()) + 1).Trim();
                                                listName = SanitizeFileName(listName);
                                                string logFolderPath = Path.Combine(logFolder, listName);
                                                if (Directory.Exists(logFolderPath) == false)
                                                {
                                                    Directory.CreateDirectory(logFolderPath);
                                                }
                                                ExportLicense.SetLogFilePath(string.Format(ExportStrings.blq(), logFolderPath, ExportStrings.bbf()));
                                            }
                                            catch (System.Exception e)
                                            {
                                                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnq(), new Object[]{ExportStrings.bls(),e.Message});
                                            }
                                            // Metadata rules with no explicit filter query switch
                                            // appendCustomCamlQuery off for SPVersionFamily.SPO12
                                            // and on for every other version family, and then
                                            // RemoveDefaultRules runs.
                                            if ((ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0) || (ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0))
                                            {
                                                if (ExportConfig.GetList().GetServerInfo().GetVersionFamily() == SPVersionFamily.SPO12)
                                                {
                                                    ExportSettings.appendCustomCamlQuery = false;
                                                }
                                                else
                                                {
                                                    ExportSettings.appendCustomCamlQuery = true;
                                                }

                                                RemoveDefaultRules();
                                            }
                                            if (ExportConfig != null)
                                            {
                                                // columnSource is filled by ref. currentWebUrl
                                                // becomes this web's URL, so later rows under it
                                                // skip the fetch.
                                                LoadColumnSource(ExportConfig, ref columnSource, true);
                                                currentWebUrl = ExportConfig.GetUrl();

                                                // When any export condition applies, ConditionText
                                                // is cleared and the folder queries are built before
                                                // the item queries.
                                                if (ExportSettings.ListRuleSettings.ApplyExportCondition || ExportSettings.FolderRuleSettings.ApplyExportCondition || ExportSettings.ItemRuleSettings.ApplyExportCondition)
                                                {
                                                    ConditionText = "";
                                                    // This repeats the earlier metadata-rule test. It
                                                    // only matters when the flag was switched off for
                                                    // SPVersionFamily.SPO12: a web whose template id is
                                                    // 101 turns it back on.
                                                    if ((ExportSettings.ItemRuleSettings.ItemFilterQuery == string.Empty && ExportSettings.ItemMetadataRules.Count > 0) || (ExportSettings.FolderRuleSettings.FolderFilterQuery == string.Empty && ExportSettings.FolderMetadataRules.Count > 0))
                                                    {
                                                        if (!ExportSettings.appendCustomCamlQuery)
                                                        {
                                                            if (ExportConfig.GetTemplateId() == 101)
                                                            {
                                                               ExportSettings.appendCustomCamlQuery = true;
                                                            }
                                                        }
                                                    }

                                                    BuildFilterQuery(ExportSettings.FolderMetadataRules);
                                                    BuildFilterQueryForVersion(ExportSettings.ItemMetadataRules);
                                                }

                                            }
                                            else
                                            {
                                                currentWebUrl = string.Empty;
                                                resultCode = -700;
                                                errorDetails = errorDescription;
                                                lastResponse = ExportStrings.ғ();
                                                WriteCompletedItem();
                                                WriteSummaryRow();
                                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0, 0, 0, 0);
                                                lastResponse = ExportStrings.Җ();
                                                statusCategory = ExportStrings.җ();
                                                SaveReport();
                                                continue;
                                            }
                                        }
                                    }

                                    // The comparison ignores case. When metadata follows the list
                                    // path and the export path changes, the open metadata writer
                                    // is closed and released, so it is never shared between two
                                    // different export paths.
                                    if (!string.Equals(lastExportPath, exportPath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (metadataWriter != null)
                                        {
                                            if (ExportSettings.Metadata.UseListPathForMetadata)
                                            {
                                                metadataWriter.Close();
                                                metadataWriter = null;
                                            }
                                        }
                                    }

                                    // Updated after the comparison, so the next row compares
                                    // against this row's path.
                                    lastExportPath = exportPath;

                                    // A resolved web is exported directly. The schema and the
                                    // NameNormalizer names and list must be set before ExportItem
                                    // runs. A ProcessState.Break result ends the whole row loop,
                                    // not just this row.
                                    if (ExportConfig != null)
                                    {
                                        EnsureDataColumns();
                                        listSchemaInfo = ExportConfig.GetListSchema();
                                        NameNormalizer.CurrentName = ExportConfig.GetName();
                                        NameNormalizer.CurrentDisplayName = ExportConfig.GetDisplayName();
                                        NameNormalizer.CurrentList = ExportConfig.GetList();

                                        if (ExportItem(fileName) == ListExporter.ProcessState.Break)
                                        {
                                            break;
                                        }
                                    }
                                    else if (ExportLicense != null)
                                    {
                                        // A list with only ExportLicense is exported from its root
                                        // web node when that node has a non-empty id, otherwise as
                                        // a site tree. Both calls can update errorDescription and
                                        // currentWebUrl by ref.
                                        WebNode rootNode = ExportLicense.GetRootWebNode();

                                        if (rootNode != null && !object.Equals(rootNode.GetId(), Guid.Empty))
                                        {
                                            ExportWebTree(rootNode, exportPath, ref errorDescription, ref currentWebUrl, fileName, true);
                                        }
                                        else
                                        {
                                            ExportSiteTree(ExportLicense, exportPath, ref errorDescription, ref currentWebUrl, fileName, true);
                                        }
                                    }
                                    else
                                    {
                                        // Neither a web nor a list is available, so the row is
                                        // only logged.
                                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnq(), ExportStrings.boh());
                                    }
                                }
                            }
                            catch (System.Exception ex)
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.boi(), new Object[] { ex.Message, currentUrl });
                            }
                            // Outside search mode, every row that reaches here counts as one
                            // exported list, even when the export threw. In search mode,
                            // DispatchExport updates the same counter for each dispatched path.
                            if (exportMode != ExportStrings.й())
                            {
                                exportedListCount = exportedListCount + 1;
                            }

                            // Rows that leave through continue skip these resets, and so do the
                            // final progress write and the counter update.
                            IsEnabled = true;
                            ExportToFile();

                            IsStarted = false;
                            isProcessing = false;
                        }
                    }
                }
            }

            FinishExport();
        }

        #region AsyncMethods for Search.

        /// <summary>
        /// Sends the rows of the current ItemTable page to a DirectSearchSink, ordered by the
        /// ExportStrings.Ф() column. It also counts the rows whose ExportStrings.abs() column is
        /// empty into emptyPathCount, and adds totalResults to totalItemCount on each call. If the
        /// buffering flag turns false mid-page, the search request is cancelled and the method
        /// returns. The finally block clears the rows but keeps the columns, so the next fetch
        /// fills the same four columns and earlier rows are never dispatched twice.
        /// </summary>
        private void DispatchBufferedResults()
        {
            try
            {
                // OrderBy uses the default string comparer on the ExportStrings.Ф() column. The
                // query is deferred, so it is evaluated by Count and again by the foreach below.
                var orderedRows = ItemTable.AsEnumerable().OrderBy(row => row.Field<String>(ExportStrings.Ф()));
                var sourceEnumerable = from b in orderedRows.AsEnumerable()
                                       where b.Field<String>(ExportStrings.abs()).Equals("")
                                       select b;
                // Field<String> returns null for DBNull, and calling Equals on it then throws; the
                // catch logs that, and the finally still clears the rows.
                emptyPathCount = sourceEnumerable.Count();
                totalItemCount = totalItemCount + ((UInt64)totalResults);
                DirectSearchSink searchSink = new DirectSearchSink(this);
                foreach (DataRow row in orderedRows)
                {
                    if (IsBufferingEnabled)
                    {
                        searchSink.DispatchSearchResult(row[ExportStrings.Ф()].ToString(), row[ExportStrings.abs()].ToString(), row[ExportStrings.bno()].ToString(), row[ExportStrings.avr()].ToString());
                    }
                    else
                    {
                        searchClient.RequestManager.CancelRequest(RequestType.ThreadCancelled);
                        return;
                    }
                }
                return;
            }
            catch (System.Exception excep)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnp(), excep.Message);
            }
            finally
            {
                if (ItemTable != null)
                {
                    ItemTable.Clear();
                }
            }
        }

        /// <summary>
        /// Fills the SearchFolderName template for an item (ExportJob) or a file (AttachmentItem).
        /// Placeholders are replaced in a fixed order, so a value that contains a later placeholder
        /// is replaced too. An empty template gives an empty string. Any other object type returns
        /// the template unchanged. On an exception, the text built so far is returned after the
        /// error is logged.
        /// </summary>
        private String BuildSearchFolderName(Object source, RemoteObjectType objectType)
        {
            string exportfolderName = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(ExportSettings.FolderOptions.SearchFolderName))
                {
                    exportfolderName = ExportSettings.FolderOptions.SearchFolderName;

                    if (objectType == RemoteObjectType.Item)
                    {
                        ExportJob exportJob = (ExportJob)source;
                        exportfolderName = exportfolderName.Replace(ExportStrings.Π(), exportJob.GetWeb().GetTitle());
                        exportfolderName = exportfolderName.Replace(ExportStrings.Ρ(), exportJob.GetList().GetTitle());
                        exportfolderName = exportfolderName.Replace(ExportStrings.Υ(), ExportSettings.GetSourceUrl());
                        exportfolderName = exportfolderName.Replace(ExportStrings.bnm(), exportJob.GetFileName());
                        // The timestamp uses the current time, not the run's startTime, so two
                        // names built at different moments can differ.
                        exportfolderName = exportfolderName.Replace(ExportStrings.Σ(), System.DateTime.Now.ToString(ExportStrings.Τ()));
                        // Only the creator and modifier names pass through SanitizeFileName2. The
                        // titles, the source URL and the file name are inserted as they are.
                        exportfolderName = exportfolderName.Replace(ExportStrings.ε(), SanitizeFileName2(exportJob.GetCreatedBy()));
                        exportfolderName = exportfolderName.Replace(ExportStrings.δ(), SanitizeFileName2(exportJob.GetModifiedBy()));
                    }
                    else if (objectType == RemoteObjectType.File)
                    {
                        AttachmentItem attachmentItem = (AttachmentItem)source;

                        exportfolderName = exportfolderName.Replace(ExportStrings.Π(), attachmentItem.GetWeb().GetTitle());
                        exportfolderName = exportfolderName.Replace(ExportStrings.Ρ(), attachmentItem.GetList().GetTitle());
                        exportfolderName = exportfolderName.Replace(ExportStrings.Υ(), ExportSettings.GetSourceUrl());
                        exportfolderName = exportfolderName.Replace(ExportStrings.bnm(), attachmentItem.GetFileName());
                        exportfolderName = exportfolderName.Replace(ExportStrings.Σ(), System.DateTime.Now.ToString(ExportStrings.Τ()));
                        exportfolderName = exportfolderName.Replace(ExportStrings.ε(), SanitizeFileName2(attachmentItem.GetCreatedBy()));
                        exportfolderName = exportfolderName.Replace(ExportStrings.δ(), SanitizeFileName2(attachmentItem.GetModifiedBy()));
                    }
                }
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnn(),e.Message);
            }
            return exportfolderName;

        }

        /// <summary>
        /// Chooses a worker from the shape of the path: a path starting with ExportStrings.ª() goes
        /// to FileExportWorker, a physical path according to requestManager goes to
        /// ListSearchHandler, and anything else goes to PathSearchHandler. requestManager must
        /// already be set from an earlier fetch. Each call adds one to exportedListCount.
        /// </summary>
        private void DispatchExport(string path)
        {
            if (path.StartsWith(ExportStrings.ª()))
            {
                ((ExportTaskBase)new ListExporter.FileExportWorker(this)).ExportSearchResult(path);
            }
            else if (requestManager.IsPhysicalPath(path))
            {
                ((ExportTaskBase)new ListExporter.ListSearchHandler(this)).ExportSearchResult(path);
            }
            else
            {
                ((ExportTaskBase)new ListExporter.PathSearchHandler(this)).ExportSearchResult(path);
            }
            exportedListCount = exportedListCount + 1;
        }

        #endregion

        #region Helper Methods

        /// <summary>
        /// Sets the four folder import flags from an option string. A null or empty option leaves
        /// the flags as the previous row set them. An unknown option gets the same flags as
        /// ExportStrings.bni(). DoNotImportAnyContent is set to false in every branch.
        /// </summary>
        private void ApplyFolderImportOption(string option)
        {
            if (!String.IsNullOrEmpty(option))
            {
                if (option == ExportStrings.bni())
                {
                    ExportSettings.FolderOptions.ImportTopLevelOnly = false;
                    ExportSettings.FolderOptions.ImportWithFolderStructure = true;
                    ExportSettings.FolderOptions.ImportFolderStructureOnly = false;
                    ExportSettings.FolderOptions.DoNotImportAnyContent = false;

                }
                else if (option == ExportStrings.bnj())
                {
                    // ExportStrings.bnj() is the only option that clears all four flags.
                    ExportSettings.FolderOptions.ImportTopLevelOnly = false;
                    ExportSettings.FolderOptions.ImportWithFolderStructure = false;
                    ExportSettings.FolderOptions.ImportFolderStructureOnly = false;
                    ExportSettings.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (option == ExportStrings.bnk()) //Import only folder structure
                {
                    ExportSettings.FolderOptions.ImportTopLevelOnly = false;
                    ExportSettings.FolderOptions.ImportWithFolderStructure = true;
                    ExportSettings.FolderOptions.ImportFolderStructureOnly = true;
                    ExportSettings.FolderOptions.DoNotImportAnyContent = false;

                }
                else if (option == ExportStrings.bnl()) //Only top level folders
                {
                    ExportSettings.FolderOptions.ImportTopLevelOnly = true;
                    ExportSettings.FolderOptions.ImportWithFolderStructure = false;
                    ExportSettings.FolderOptions.ImportFolderStructureOnly = false;
                    ExportSettings.FolderOptions.DoNotImportAnyContent = false;

                }
                else
                {
                    ExportSettings.FolderOptions.ImportTopLevelOnly = false;
                    ExportSettings.FolderOptions.ImportWithFolderStructure = true;
                    ExportSettings.FolderOptions.ImportFolderStructureOnly = false;
                    ExportSettings.FolderOptions.DoNotImportAnyContent = false;
                }
            }
        }

        /// <summary>
        /// Sets the site traversal option from an option string. A null or empty option leaves the
        /// previous setting unchanged, and an unknown option falls back to ExportAllSites.
        /// </summary>
        private void ApplySiteExportOption(string option)
        {
            if (!String.IsNullOrEmpty(option))
            {
                if (option == ExportStrings.bnf()) // Export All SharePoint Objects in all Sites under Selected Site Location
                {
                    ExportSettings.SiteTraversalOptions.ExportSiteoption = Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportAllSites;

                }
                else if (option == ExportStrings.bng()) // Export SharePoint Objects only in the Subsite Selected
                {
                    ExportSettings.SiteTraversalOptions.ExportSiteoption = Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportTopSite;
                }
                else if (option == ExportStrings.bnh()) // Export All SharePoint Objects in all Subsites under Selected Site Location
                {
                    ExportSettings.SiteTraversalOptions.ExportSiteoption = Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportAllSubsites;
                }
                else
                {
                    ExportSettings.SiteTraversalOptions.ExportSiteoption = Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption.ExportAllSites;
                }
            }
        }

        /// <summary>
        /// Builds the reader from the current ExportLicense. A failure, a null ExportLicense
        /// included, is only logged, and remoteReader then keeps its previous value.
        /// </summary>
        private void CaptureRemoteReader()
        {
            try
            {
                remoteReader = ExportLicense.CreateReader();
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bnd(), ExportStrings.bne(), e.Message);
            }
        }

        /// <summary>
        /// Joins basePath with the name after SanitizeFileName2. If that throws, the current
        /// timestamp is used as the folder name and the error is logged with the original name and
        /// the fallback path. The timestamp set first is overwritten on both paths, and if basePath
        /// itself makes Path.Combine throw, the fallback throws too and the exception leaves the
        /// method.
        /// </summary>
        private string CombineExportPath(string basePath, string name)
        {
            string combinedPath = System.DateTime.Now.ToString(ExportStrings.Τ());
            try
            {
                combinedPath = System.IO.Path.Combine(basePath, SanitizeFileName2(name));
            }
            catch (System.Exception e)
            {
                combinedPath = System.IO.Path.Combine(basePath, System.DateTime.Now.ToString(ExportStrings.Τ()));
                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bnb(), new Object[] { e.Message, ExportStrings.bnc(), name, combinedPath });
            }
            return combinedPath;
        }

        #endregion
    }
}
