/*
 * Exports content for each row of a source table, one row per loop pass. RunExport reads a row
 * from the search-items or export-items reader, takes a site URL and target location from it, and
 * applies that row's folder options. It then checks or creates the target and metadata folders.
 * Next it either runs a search and hands each result row to a sender, or connects to the remote
 * object and exports a web, a site tree or a farm hierarchy. Per-row state lives in inherited
 * fields that UpdateExportStatus and the notification calls read, so the order in which those
 * fields are set matters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;

namespace Pelvera.SPListX.Exporting.Search
{
    /// <summary>
    /// Passes itself to the result senders: ProcessSearchResults hands `this` to a
    /// SearchResultSender, and ExportSearchResultFile hands it to one of three farm result senders.
    /// Those senders see this exporter through the notifier and receiver interfaces it implements.
    /// </summary>
    public class SearchResultExporter : ListExportBase, ISPListXExportNotifier, ISearchResultReceiver
    {
        /// <summary>
        /// Walks totalItemsAvailable source rows and exports each one in turn. A row can leave the
        /// loop early through `continue`, either after a read failure or after a folder or
        /// connection failure. In that case totalItemsExported is not incremented and the
        /// end-of-row progress refresh does not run. A `break` happens on cancellation or when the
        /// web export returns ProcessState.Break, and it stops all remaining rows.
        /// SendExportCompletedNotifications runs in every case, even when the start-up checks fail.
        /// </summary>
        internal override void RunExport()
        {
            // Holds the previous row's export location. When the location changes, the open
            // siteLogCollection is closed so that the next log starts at the new place.
            string lastExportLocation = string.Empty;

            // URL of the last root web that was connected. An empty value forces a new connection.
            // A row whose site URL matches it, or lies beneath it, reuses the existing rootWeb and
            // site.
            string getLastSiteUrl = string.Empty;

            // Carries the last connection error text from one row to later rows. It is passed by
            // ref to the farm and site-tree helpers, which can update it.
            string lastMessage = string.Empty;

            DataRow getRow = null;
            // Taken once, before the loop, so every row's timestamp subfolder gets the same name.
            DateTime exportStartTime = DateTime.Now;

            string itemName = string.Empty;

            // When either check fails, no rows are read, but the completion notification at the
            // end is still sent.
            if (CheckConditions() && CheckExportLocation())
            {

                // Outside search mode each source row counts as one item. In search mode
                // totalItemCount starts from its current value and grows by searchRows per page in
                // ProcessSearchResults.
                if (exportOption != Resources.SearchExportMode)
                {
                    totalItemCount = (ulong)totalItemsAvailable;
                }

                // count is the logical row index and bounds the loop. rowCount is the physical
                // read offset into the reader.
                int count = 0;
                int rowCount = 0;
                // The two indexes drift apart when a row has no site URL: count is decremented and
                // rowCount is not. Example: the row at offset 2 is empty, so the next pass reads
                // offset 3 with count still 2. The loop therefore runs until it has handled
                // totalItemsAvailable rows that have a URL. Read failures do not get this
                // correction.
                for (; count < totalItemsAvailable; count++, rowCount++)
                {
                    // Cleared at the start of each pass, so that a failed read leaves null and the
                    // row is skipped below.
                    getRow = null;
                    // The top-level item name for this row. The farm and site helpers derive child
                    // names from it with GetChildItemName when they recurse.
                    itemName = GetChildItemName(null);
                    listData = new List<string>();

                    try
                    {
                        // Source rows come from SearchItems only in browse mode with a search
                        // source. Every other case reads from ExportItems.
                        if (listExportProperties.SearchOptions.SearchBy == Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode && listExportProperties.GetSourceType() == Resources.SearchExportMode)
                        {
                            // Reads a one-row page at offset rowCount, so the row is always at
                            // index 0 of the refreshed results table.
                            listExportProperties.SearchItems.ReadPage(rowCount, 1, false);
                            getRow = listExportProperties.SearchItems.searchResultsTable.Rows[0];
                        }
                        else
                        {
                            // Removes every occurrence of the marker from the client query before
                            // the read. After the first pass the Contains test is false and the
                            // query stays as it is.
                            if (listExportProperties.ExportItems.clientQuery.Contains(Resources.ClientQueryMarker))
                            {
                                listExportProperties.ExportItems.clientQuery = listExportProperties.ExportItems.clientQuery.Replace(Resources.ClientQueryMarker, "");
                            }

                            listExportProperties.ExportItems.ReadPage(rowCount, 1, false);
                            getRow = listExportProperties.ExportItems.searchResultsTable.Rows[0];
                        }

                    }
                    catch (Exception ex)
                    {
                        // A failed read is logged and the row is skipped. count is not
                        // decremented, so the failure uses up one of the totalItemsAvailable
                        // passes.
                        ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryReader, Resources.LogSourceExportSearchResults, ex.Message);
                        getRow = null;
                    }

                    if (getRow == null)
                    {
                        continue;
                    }

                    // Cancellation is checked after the read and before any per-row state changes,
                    // so a stopped export leaves the previous row's status untouched.
                    if (!IsListExportActive)
                    {
                        break;
                    }

                    // Resets the per-row progress values that RefreshProgress reports.
                    progressIncrement = 1D;

                    exportProgressPersentage = 0D;

                    isAnyActionOccurs = false;

                    // totalItems counts every row that was read, including rows later skipped for
                    // an empty site URL.
                    totalItems++;
                    getCurrentIndex = count;

                    // Clears both rows and columns left from the previous row's search. The
                    // new-style search adds its four columns again, and adding a column name that
                    // already exists would throw a DuplicateNameException.
                    if (searchResultsTable != null)
                    {
                        searchResultsTable.Clear();
                        searchResultsTable.Columns.Clear();
                    }

                    // A DBNull path becomes an empty string, which sends the row to the empty-URL
                    // skip further down.
                    currentSiteUrl = DBNull.Value.Equals(getRow[Resources.PathColumn]) ? "" : getRow[Resources.PathColumn].ToString();

                    // Cuts the path at the last separator and keeps only the text before it. For
                    // example, a path of the form "X<sep>Y" becomes "X".
                    if (currentSiteUrl.Contains(Resources.PathQuerySeparator))
                    {
                        currentSiteUrl = currentSiteUrl.Substring(0, currentSiteUrl.LastIndexOf(Resources.PathQuerySeparator));
                    }
                    // The URL is normalised, then trailing forward slashes are trimmed, and only
                    // after that are backslashes turned into forward slashes.
                    currentSiteUrl = NormalizeUrl(currentSiteUrl);
                    currentSiteUrl = currentSiteUrl.TrimEnd(new char[] { '/' });

                    currentSiteUrl = currentSiteUrl.Replace('\\', '/');

                    // The FileRef column supplies the target folder for this row. A DBNull value
                    // becomes an empty string.
                    exportLocation = DBNull.Value.Equals(getRow[Resources.FileRefColumn]) ? "" : getRow[Resources.FileRefColumn].ToString();

                    // Remains null for source types other than the two handled below.
                    // GetExportFolderOptions then leaves FolderOptions as the previous row set
                    // them.
                    string getFolderImportOption = null;

                    itemChildCount = string.Empty;

                    // For this source type the folder option and the item child count come from
                    // their own columns in the row.
                    if (listExportProperties.GetSourceType() == Resources.SourceTypeServer2013)
                    {
                        getFolderImportOption = DBNull.Value.Equals(getRow[Resources.FolderChildCountColumn]) ? "" : getRow[Resources.FolderChildCountColumn].ToString();
                        itemChildCount = DBNull.Value.Equals(getRow[Resources.ItemChildCountColumn]) ? "" : getRow[Resources.ItemChildCountColumn].ToString();
                    }
                    else if (listExportProperties.GetSourceType() == Resources.SourceTypeServer2010)
                    {
                        // For this source type the folder option is encoded as a suffix on the
                        // site URL. Each branch strips everything from the last marker onward,
                        // normalises what is left, and maps the suffix to an option value.
                        // Example: "<url><marker><suffix>" becomes "<url>" with the matching
                        // option.
                        if (currentSiteUrl.EndsWith(Resources.SuffixTopLevelOnly))
                        {
                            currentSiteUrl = NormalizeUrl(currentSiteUrl.Substring(0, currentSiteUrl.LastIndexOf(Resources.FolderOptionSuffixMarker)));
                            getFolderImportOption = Resources.FolderOptionTopLevelOnly;
                        }
                        else if (currentSiteUrl.EndsWith(Resources.SuffixWithStructure))
                        {
                            currentSiteUrl = NormalizeUrl(currentSiteUrl.Substring(0, currentSiteUrl.LastIndexOf(Resources.FolderOptionSuffixMarker)));
                            getFolderImportOption = Resources.FolderOptionWithStructure;
                        }
                        else if (currentSiteUrl.EndsWith(Resources.SuffixItemsOnly))
                        {
                            currentSiteUrl = NormalizeUrl(currentSiteUrl.Substring(0, currentSiteUrl.LastIndexOf(Resources.FolderOptionSuffixMarker)));
                            getFolderImportOption = Resources.FolderOptionItemsOnly;
                        }
                        else if (currentSiteUrl.EndsWith(Resources.SuffixFoldersOnly))
                        {
                            currentSiteUrl = NormalizeUrl(currentSiteUrl.Substring(0, currentSiteUrl.LastIndexOf(Resources.FolderOptionSuffixMarker)));
                            getFolderImportOption = Resources.FolderOptionFoldersOnly;
                        }
                        else
                        {
                            // A URL with none of the four suffixes is treated as "with folder
                            // structure", so the option is never left empty for this source type.
                            getFolderImportOption = Resources.FolderOptionWithStructure;
                        }
                    }
                    // Must run before the export itself, because the list, site and farm exporters
                    // read the FolderOptions flags that this call sets.
                    GetExportFolderOptions(getFolderImportOption); // set export options using folder option from search items table

                    // Resets the site, target and status fields before the first progress refresh,
                    // so the display never shows the previous row's values.
                    siteUrl = currentSiteUrl;
                    srcRelPath = currentSiteUrl;
                    trgPath = exportLocation;
                    lastListExportStatus = Resources.ExportStatusNone;
                    lastWebExportStatus = Resources.ExportStatusNone;
                    exportMessage = "";
                    outPut = "";
                    statusMessage = "";
                    lastOperationid = 0;
                    RefreshProgress();

                    if (DBNull.Value.Equals(currentSiteUrl) || currentSiteUrl == "")
                    {
                        // A row without a site URL does not consume a slot. Together with the loop
                        // increment, the decrement keeps count unchanged while rowCount moves on
                        // to the next row.
                        count--;
                        continue;
                    }

                    // On the last logical row the export-items connection is closed before that
                    // row is processed, because no further ReadPage calls follow. A failure to
                    // close is logged only.
                    if (count == totalItemsAvailable - 1)
                    {
                        try
                        {
                            listExportProperties.ExportItems.CloseConnection();
                        }
                        catch (Exception ex)
                        {
                            ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryReader, Resources.LogSourceExportSearchResults, ex.Message);
                        }
                    }

                    LastOperationStatus = Resources.ExportStatusExportStarted;
                    LastOperationStatusMessage = Resources.ExportMessageExportStarting;
                    RefreshProgress();

                    // Physical files need the target folder to exist. When it is missing, the
                    // folder is created if CreateUnavailableFolder allows it; otherwise the row is
                    // marked as skipped.
                    if (listExportProperties.FileOptions.ExportPhysicalFile)
                    {
                        bool hasErrors = false;
                        if (!DirectoryHelper.Exists(exportLocation))
                        {
                            if (listExportProperties.FolderOptions.CreateUnavailableFolder)
                            {
                                try
                                {
                                    DirectoryHelper.CreateDirectory(exportLocation);

                                    // A successful creation is still reported below through
                                    // UpdateExportStatus and a list notification, with the
                                    // folder-created message.
                                    lastOperationid = 1;
                                    exportMessage = "";
                                    outPut = "";
                                    statusMessage = Resources.ExportMessageExportFolderCreated;
                                    lastWebExportStatus = Resources.ExportStatusNone;
                                }
                                catch (Exception ex)
                                {
                                    hasErrors = true;
                                    // A creation failure is logged with the target path. The row
                                    // is then skipped by the hasErrors check.
                                    ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportSearchResults, Resources.ExportMessageExportFolder, exportLocation, ex.Message);
                                    lastOperationid = -2;
                                    exportMessage = ex.Message;
                                    statusMessage = Resources.ExportMessageExportStatusFailed;
                                }
                            }
                            else
                            {
                                hasErrors = true;
                                lastOperationid = -2;
                                exportMessage = Resources.ExportMessageErrorTargetLocationUnavailable;
                                statusMessage = Resources.ExportMessageTargetLocationUnavailable;
                                exportStatus = Resources.ExportStatusExportSkipped;
                            }
                            // Runs whenever the folder was missing, whether it was created or not,
                            // so the result is always reported.
                            UpdateExportStatus();
                            SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                        }

                        if (hasErrors)
                        {
                            // Skips the whole row. The counters and flags at the end of the loop
                            // body are not updated for it.
                            continue;
                        }
                        else
                        {

                            // Adds a subfolder named from exportStartTime and creates it.
                            // exportLocation now points into that subfolder, while trgPath keeps
                            // the location without it for notifications.
                            if (listExportProperties.FolderOptions.CreateTimeStampUnderTargetLocation)
                            {
                                exportLocation = Path.Combine(exportLocation, exportStartTime.ToString(Resources.FolderTimestampFormat));
                                DirectoryHelper.CreateDirectory(exportLocation);
                            }
                        }
                    }

                    if (listExportProperties.Metadata.CreateMetadataFile)
                    {
                        bool hasErrors = false;
                        if (listExportProperties.Metadata.UseListPathForMetadata)
                        {
                            // With UseListPathForMetadata the metadata path follows
                            // exportLocation, including any timestamp subfolder added above.
                            listExportProperties.Metadata.MetadataFileExportPath = exportLocation;
                            if (!DirectoryHelper.Exists(listExportProperties.Metadata.MetadataFileExportPath))
                            {
                                // A missing metadata folder stops the row only when creation is
                                // not allowed. When creation is allowed, this block only reports
                                // status and continues, without creating the folder.
                                if (!listExportProperties.Metadata.CreateUnavailableFolder)
                                {
                                    hasErrors = true;
                                    lastOperationid = -2;
                                    exportMessage = Resources.ExportMessageErrorMetadataLocationUnavailable;
                                    statusMessage = Resources.ExportMessageMetadataLocationUnavailable;
                                    exportStatus = Resources.ExportStatusMetadataSkipped;
                                }
                                UpdateExportStatus();
                                SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                            }

                            if (hasErrors)
                            {
                                continue;
                            }
                        }
                    }

                    // Any exception during the row's search or export is logged with the site URL.
                    // The end-of-row counters and progress refresh still run afterwards.
                    try
                    {
                        if (exportOption == Resources.SearchExportMode)
                        {
                            // The branches below read searchServiceType, resultsSearchedWithRow
                            // and errorInfo after this call returns.
                            RunSearch(listExportProperties.SearchRuleSettings, currentSiteUrl);

                            if (listExportProperties.Metadata.CreateMetadataFile)
                            {
                                // appendQry records the destination, the current folder option and
                                // the current time. The destination is the metadata path when a
                                // metadata file is requested, and the export location otherwise.
                                appendQry = string.Format(Resources.CustomQueryCommentFormat, listExportProperties.Metadata.MetadataFileExportPath, currentFolderOption, DateTime.Now.ToString(Resources.FolderTimestampFormat));
                            }
                            else
                            {
                                appendQry = string.Format(Resources.CustomQueryCommentFormat, exportLocation, currentFolderOption, DateTime.Now.ToString(Resources.FolderTimestampFormat));
                            }

                            if (searchServiceType != SearchServiceType.Legacy)
                            {

                                if (string.IsNullOrEmpty(resultsSearchedWithRow)) // no search errors from server
                                {
                                    // add new columns for default metadata to resultdatatable for new style search.
                                    searchResultsTable.Columns.Add(Resources.TitleColumn, Type.GetType(Resources.StringTypeName));
                                    // ProcessSearchResults reads these four columns by name. They
                                    // must exist before the first page arrives.
                                    searchResultsTable.Columns.Add(Resources.PathColumn, Type.GetType(Resources.StringTypeName));
                                    searchResultsTable.Columns.Add(Resources.SiteUrlColumn, Type.GetType(Resources.StringTypeName));
                                    searchResultsTable.Columns.Add(Resources.CreatedColumn, Type.GetType(Resources.StringTypeName));

                                    searchRowLimit = listExportProperties.SearchRuleSettings.rowLimit;

                                    // search for the 1st page.
                                    if (searchCaller.GetVersion().GetVersionFamily() <= SPVersionFamily.SPServer2013)
                                    {
                                        // Server families up to this version page from
                                        // searchStartRow. Later families use a skip count,
                                        // starting at zero for the first page.
                                        SearchByPaging(searchStartRow, searchRowLimit);
                                    }
                                    else
                                    {
                                        SearchBySkipCount(0, searchRowLimit);
                                    }

                                    // Starts at 1 because the first page has already been
                                    // requested above.
                                    int srchPgCnt = 1;

                                    // This branch handles no results and no server error. rootWeb
                                    // is set to null, and the row is reported as a success with
                                    // the no-items message.
                                    if (searchRows == 0 && string.IsNullOrEmpty(errorInfo)) // no item available to export from search.
                                    {
                                        rootWeb = null;

                                        lastOperationid = 1;

                                        string addmsg = string.Empty;

                                        // Builds two texts. UpdateExportStatus records the
                                        // no-items message. After that, statusMessage is replaced
                                        // with addmsg for the site notification. addmsg is a
                                        // general detail text, or the earlier status text placed
                                        // in front of it.
                                        if (string.IsNullOrEmpty(statusMessage))
                                        {
                                            statusMessage = GetNoItemsFoundMessage();
                                            addmsg = Resources.ExportMessageSystemAttribuesHasMoreDetails;
                                        }
                                        else
                                        {
                                            addmsg = statusMessage + Resources.ExportMessageSystemAttribuesHasMoreDetailsFor;
                                            statusMessage = GetNoItemsFoundMessage();
                                        }

                                        BeginProgressUpdate();
                                        EndProgressUpdate();
                                        UpdateExportStatus();
                                        statusMessage = addmsg;
                                        SendSiteExportStatusNotifications(siteUrl, trgPath, 0, 0, 0d, 0d);
                                    }
                                    else if (!string.IsNullOrEmpty(errorInfo)) // search errors from server
                                    {
                                        // Reports the server's error text as the status message
                                        // for this row.
                                        statusMessage = errorInfo;
                                        lastOperationid = -800;
                                        BeginProgressUpdate();
                                        EndProgressUpdate();
                                        UpdateExportStatus();
                                        SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                                    }
                                    else if (listExportProperties.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        // With buffering, the first page is processed at once, and
                                        // each later page is fetched and processed before the next
                                        // one is requested.
                                        if (searchPageCount == 1)
                                        {
                                            ProcessSearchResults();
                                        }
                                        else if (searchPageCount > 1)
                                        {
                                            ProcessSearchResults();
                                            // Paging stops early when the export is cancelled.
                                            // ProcessSearchResults also returns early on
                                            // cancellation.
                                            while (srchPgCnt < searchPageCount && IsListExportActive)
                                            {
                                                // Computes a one-based start row for the page.
                                                // Example with rowLimit 50: page 1 starts at 51 and
                                                // page 2 at 101. The skip-count call gets 50 and
                                                // 100. Convert.ToInt16 requires rowLimit to fit in a
                                                // 16-bit signed integer.
                                                searchStartRow = srchPgCnt * Convert.ToInt16(listExportProperties.SearchRuleSettings.rowLimit) + 1;
                                                if (searchCaller.GetVersion().GetVersionFamily() <= SPVersionFamily.SPServer2013)
                                                {
                                                    SearchByPaging(searchStartRow, searchRowLimit);
                                                }
                                                else
                                                {
                                                    SearchBySkipCount(searchStartRow - 1, searchRowLimit);
                                                }
                                                srchPgCnt++;
                                                ProcessSearchResults();
                                            }
                                        }
                                    }
                                    else if (searchPageCount > 1)
                                    {
                                        for (; srchPgCnt < searchPageCount && IsListExportActive; srchPgCnt++)
                                        {
                                            searchStartRow = srchPgCnt * Convert.ToInt16(listExportProperties.SearchRuleSettings.rowLimit) + 1;
                                            if (searchCaller.GetVersion().GetVersionFamily() <= SPVersionFamily.SPServer2013)
                                            {
                                                SearchByPaging(searchStartRow, searchRowLimit);
                                            }
                                            else
                                            {
                                                SearchBySkipCount(searchStartRow - 1, searchRowLimit);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // A non-empty resultsSearchedWithRow marks the search as
                                    // failed. The list result is set to Incomplete, and the row is
                                    // reported before moving on.
                                    lastOperationid = -500;
                                    exportMessage = resultsSearchedWithRow;
                                    statusMessage = Resources.ExportMessageSearchFailed;
                                    totalListExportStatus = ExportResult.Incomplete;
                                    UpdateExportStatus();
                                    SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                                }
                            }
                            else if (searchCaller != null && searchCaller.GetVersion().GetVersionFamily() == SPVersionFamily.SPServer2007 && searchServiceType == SearchServiceType.Legacy)
                            {
                                // Legacy search on the oldest server family is reported as not
                                // supported. The export status is still set to completed.
                                lastOperationid = -900;
                                statusMessage = Resources.ExportMessageSearchNotSupported;
                                exportMessage = Resources.ExportMessageSPServerNotSupportedForExportSearchResults;
                                exportStatus = Resources.ExportStatusExportCompleted;
                                UpdateExportStatus();
                                SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                            }
                            else
                            {
                                // Any other legacy case reports errorInfo as its status.
                                statusMessage = errorInfo;
                                exportStatus = Resources.ExportStatusExportCompleted;
                                lastOperationid = -801;
                                UpdateExportStatus();
                                SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);
                            }
                        }
                        else
                        {
                            // && binds tighter than ||. A new connection is made when there is no
                            // previous URL, or when the URL differs from it (ignoring case) and
                            // does not start with the previous URL plus the separator. Example:
                            // previous L, current L + separator + "sub" reuses the connection,
                            // while an unrelated URL reconnects.
                            if (getLastSiteUrl == string.Empty || string.Compare(getLastSiteUrl, currentSiteUrl, true, CultureInfo.InvariantCulture) != 0 && !UrlHelper.StartsWith(currentSiteUrl.ToLower(), getLastSiteUrl.ToLower() + Resources.UrlSeparator))
                            {
                                // when another sitecollection comes for export, start timer again to refresh the session object in sharepoint server.
                                TaskRunnerEventSource.StartSessionService(true);

                                LastOperationStatus = Resources.ExportStatusConnecting;
                                LastOperationStatusMessage = Resources.ExportMessageConnectingToSite;

                                siteUrl = currentSiteUrl;
                                trgPath = exportLocation;
                                lastListExportStatus = Resources.ExportStatusNone;
                                lastWebExportStatus = Resources.ExportStatusNone;
                                webDisplayName = "";
                                listDisplayName = "";
                                RefreshProgress();

                                // A new caller is built for each site collection from the stored
                                // credentials and the source provider. It is set to the JSOM/REST
                                // connection type before connecting.
                                listConnectionCaller = new SharePointWedCaller(userName, GetUserDomain(), password, listExportProperties.SourceSite.Provider, serverVersionType);
                                listConnectionCaller.SetConnectionType(ConnectionType.JSOMRest);

                                RemoteObjectType objectType = RemoteObjectType.None;
                                // The ref argument reports which kind of remote object came back.
                                // That kind decides how rootWeb and site are derived below.
                                object o = ConnectToRemoteObject(currentSiteUrl, listConnectionCaller, ref objectType);

                                if (o == null || objectType == RemoteObjectType.None)
                                {
                                    // rootWeb still holds the previous row's web at this point. If
                                    // that web exists, its root URL stays the reuse base.
                                    // Otherwise the next row is forced to reconnect.
                                    getLastSiteUrl = rootWeb == null ? string.Empty : rootWeb.GetRootWeb().GetUrl();
                                    lastMessage = exportMessage == "" ? Resources.ExportErrorMessageNotDefinedError : exportMessage;
                                    exportStatus = Resources.ExportStatusExportCompleted;

                                    lastOperationid = -700;

                                    exportMessage = lastMessage;

                                    statusMessage = Resources.ExportMessageSPListXNotConnected;

                                    listTitle = string.Empty;

                                    // isConnectionFailedBefore and the status code stay set after
                                    // this row, for later code that reads them.
                                    lastOperationStatusCode = 2;

                                    isConnectionFailedBefore = true;

                                    UpdateExportStatus();

                                    SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);

                                    BeginProgressUpdate();

                                    // The status is switched to the list-information message
                                    // between BeginProgressUpdate and EndProgressUpdate, after the
                                    // failure has been reported.
                                    statusMessage = Resources.ExportMessageRetrieveListInformation;

                                    EndProgressUpdate();

                                    continue;
                                }

                                // The previous row's web is disposed before a new one is assigned,
                                // so only one web handle is held at a time.
                                if (rootWeb != null)
                                {
                                    rootWeb.Dispose();
                                    rootWeb = null;
                                }

                                // A site result leaves rootWeb null, so the export further down
                                // takes the site branch, going through either the farm or the site
                                // tree.
                                if (objectType == RemoteObjectType.Site)
                                {
                                    if (site != null)
                                    {
                                        site.Dispose();
                                        site = null;
                                    }

                                    site = (SPSiteCaller)o;
                                }
                                else
                                {
                                    serviceErrInfo = "";
                                    if (objectType == RemoteObjectType.Web)
                                    {
                                        // For a web or any list kind, the web is taken from the
                                        // object and the site from that web. Both rootWeb and site
                                        // are replaced.
                                        rootWeb = (SPWebCaller)o;

                                        site = rootWeb.GetSite();
                                    }
                                    else if (objectType == RemoteObjectType.List_Server)
                                    {
                                        SPListCaller_Server serverList = (SPListCaller_Server)o;

                                        rootWeb = serverList.GetWeb();

                                        site = rootWeb.GetSite();
                                    }
                                    else if (objectType == RemoteObjectType.List_Client)
                                    {
                                        SPListCaller_Client clientList = (SPListCaller_Client)o;

                                        rootWeb = clientList.GetWeb();

                                        site = rootWeb.GetSite();
                                    }
                                    else if (objectType == RemoteObjectType.List_Csom)
                                    {
                                        SPListCaller_Csom csomList = (SPListCaller_Csom)o;

                                        rootWeb = csomList.GetWeb();

                                        site = rootWeb.GetSite();
                                    }

                                    // Metadata rules with no matching filter query need the CAML
                                    // query rebuilt. The flag is off for the oldest server family
                                    // and on for all others, and then RefreshCamlQuery rebuilds
                                    // the query from it.
                                    if ((listExportProperties.ItemRuleSettings.ItemFilterQuery == string.Empty && listExportProperties.ItemMetadataRules.Count > 0) || (listExportProperties.FolderRuleSettings.FolderFilterQuery == string.Empty && listExportProperties.FolderMetadataRules.Count > 0))
                                    {
                                        if (rootWeb.GetSite().GetVersion().GetVersionFamily() == SPVersionFamily.SPServer2007)
                                        {
                                            listExportProperties.appendCustomCamlQuery = false;
                                        }
                                        else
                                        {
                                            listExportProperties.appendCustomCamlQuery = true;
                                        }
                                        RefreshCamlQuery();
                                    }

                                    if (rootWeb != null)
                                    {
                                        // The connected web's URL becomes the base for deciding
                                        // whether the following rows can reuse this connection.
                                        CheckSiteLicense(rootWeb, ref siteLicenseType, true);
                                        getLastSiteUrl = rootWeb.GetUrl();
                                        // Item and folder metadata rules are applied only when at
                                        // least one of the three rule groups has
                                        // ApplyExportCondition set.
                                        if (listExportProperties.ListRuleSettings.ApplyExportCondition || listExportProperties.FolderRuleSettings.ApplyExportCondition || listExportProperties.ItemRuleSettings.ApplyExportCondition)
                                        {
                                            applyCondition = "";

                                            if ((listExportProperties.ItemRuleSettings.ItemFilterQuery == string.Empty && listExportProperties.ItemMetadataRules.Count > 0) || (listExportProperties.FolderRuleSettings.FolderFilterQuery == string.Empty && listExportProperties.FolderMetadataRules.Count > 0))
                                            {
                                                // Can only switch the flag on, never off, and only
                                                // when VersionOfSP returns 101.
                                                if (!listExportProperties.appendCustomCamlQuery && rootWeb.VersionOfSP() == 101)
                                                {
                                                    listExportProperties.appendCustomCamlQuery = true;
                                                }
                                            }
                                            // Folder rules are applied before item rules.
                                            SPFolderRulesApplyOnSPFolders(listExportProperties.FolderMetadataRules);
                                            SPRulesApplyOnSPItems(listExportProperties.ItemMetadataRules);
                                        }

                                    }
                                    else
                                    {
                                        // Reached when the object kind produced no rootWeb. The
                                        // row is reported as failed, and the next row is forced to
                                        // reconnect.
                                        getLastSiteUrl = string.Empty;

                                        lastOperationid = -700;

                                        exportMessage = lastMessage;

                                        statusMessage = Resources.ExportStatusExportFailed;

                                        UpdateExportStatus();
                                        BeginProgressUpdate();
                                        SendListExportStatusNotifications(siteUrl, trgPath, 0d, 0d, 0d, 0d);

                                        statusMessage = Resources.ExportErrorMessageNotDefinedError;

                                        exportStatus = Resources.ExportStatusExportCompleted;

                                        EndProgressUpdate();

                                        continue;
                                    }
                                }
                            }

                            // The comparison ignores case, so a change in letter case alone does
                            // not close the log.
                            if (!string.Equals(lastExportLocation, exportLocation, StringComparison.InvariantCultureIgnoreCase) && siteLogCollection != null)
                            {
                                siteLogCollection.Close();
                                siteLogCollection = null;
                            }
                            lastExportLocation = exportLocation;

                            if (rootWeb != null)
                            {
                                // Web state is reset and the session's web name, server URL and
                                // site are filled in before the document-library export reads
                                // them.
                                ResetWebState();

                                rootWebContext = rootWeb.GetContext();
                                ExportSession.Current.WebName = rootWeb.GetName();
                                ExportSession.Current.ServerUrl = rootWeb.GetServerUrl();
                                ExportSession.Current.Site = rootWeb.GetSite();

                                // ProcessState.Break ends the whole row loop, not just this row.
                                if (GetWebDocumentLibrariesAndDependenciesAndTheirItems(itemName) == ProcessState.Break)
                                {
                                    break;
                                }
                            }
                            else if (site != null)
                            {
                                SPFarmCaller farm = site.GetFarm();
                                // A farm with a non-empty id is exported through the farm and its
                                // vaults. Otherwise the site and its sub sites are exported as a
                                // folder tree.
                                if (farm != null && !object.Equals(farm.GetId(), Guid.Empty))
                                {
                                    CreateFarmLocation(farm, exportLocation, ref lastMessage, ref getLastSiteUrl, itemName);
                                }
                                else
                                {
                                    GetSPList_FarmRootWebPropertiesItems(site, exportLocation, ref lastMessage, ref getLastSiteUrl, itemName);
                                }
                            }
                            else
                            {
                                // Reached when neither a web nor a site is available. The row is
                                // logged, and it still counts as exported below outside search
                                // mode.
                                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportSearchResults, Resources.ErrorMessageNoSiteToExport);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportItem, ex.Message, currentSiteUrl);
                    }

                    // In search mode exported items are counted per result in
                    // ExportSearchResultFile instead of once per row.
                    if (exportOption != Resources.SearchExportMode)
                        totalItemsExported++;

                    isAnyActionOccurs = true;
                    RefreshProgress();
                    // These flags are cleared so that the next row starts without the previous
                    // row's completion state.
                    currIterationCompleted = false;
                    isExportCompletedBefore = false;
                }



            }

            // Sent even when the start-up checks failed or the loop ended through a break.
            SendExportCompletedNotifications();
        }


        /// <summary>
        /// Takes one page of search results and sends each row to a SearchResultSender in Path
        /// order. totalItemCount grows by searchRows for every page. searchRowsWithUrl counts the
        /// rows whose path contains the HTTP prefix. Cancellation stops dispatch and cancels
        /// pending exported-row requests. The finally block clears the table's rows and columns
        /// whether the page succeeds or fails, so RunExport can add the columns again for the next
        /// row.
        /// </summary>
        private void ProcessSearchResults()
        {
            try
            {
                // The sort is deferred and runs when the rows are enumerated. It uses the default
                // string comparer on the Path column.
                OrderedEnumerableRowCollection<DataRow> sortResults = from searchResultRow in searchResultsTable.AsEnumerable()
                                                                      orderby searchResultRow.Field<string>(Resources.PathColumn)
                                                                      select searchResultRow;

                // A row whose Path is DBNull yields null here, and Contains then throws. Because
                // Count runs before any dispatch, none of that page's rows are sent, and the
                // exception is logged by the catch below.
                IEnumerable<DataRow> withUrlResults = from sorted in sortResults.AsEnumerable()
                                                      where sorted.Field<string>(Resources.PathColumn).Contains(Resources.HttpPrefix)
                                                      select sorted;

                searchRowsWithUrl = withUrlResults.Count();

                // Adds this page's searchRows, so across pages the total reflects every result the
                // search returned.
                totalItemCount = totalItemCount + (UInt64)searchRows;

                SearchResultSender resultSender = new SearchResultSender(this);

                foreach (DataRow dataRow in sortResults)
                {
                    if (!IsListExportActive)
                    {
                        // Outstanding exported-row requests are cancelled before returning, so no
                        // further results are handled after cancellation.
                        searchCaller.RequestManager.Cancel(RequestType.ExportedSearchRow);
                        return;
                    }

                    // Indexer values are converted with ToString, so a DBNull field arrives as an
                    // empty string.
                    resultSender.DispatchSearchResult(dataRow[Resources.TitleColumn].ToString(), dataRow[Resources.PathColumn].ToString(), dataRow[Resources.SiteUrlColumn].ToString(), dataRow[Resources.CreatedColumn].ToString());
                }
            }
            catch (Exception ex)
            {
                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceProcessSearchResults, ex.Message);
            }
            finally
            {
                if (searchResultsTable != null)
                {
                    searchResultsTable.Clear();
                    searchResultsTable.Columns.Clear();
                }
            }
        }
        /// <summary>
        /// Fills in the SearchFolderName template for a CSOM or server list object. It replaces the
        /// web, site and list titles, the user domain and the current time. The domain and farm
        /// names are passed through MapPath before they are inserted. Other object kinds return the
        /// template unchanged. An empty template returns an empty string. If a lookup throws, the
        /// exception is logged and the path is returned with only the replacements done so far.
        /// </summary>
        private string GetDomainQualifiedTargetPath(object o, RemoteObjectType objectType)
        {
            string trgpath = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(listExportProperties.FolderOptions.SearchFolderName))
                {
                    trgpath = listExportProperties.FolderOptions.SearchFolderName;
                    if (objectType == RemoteObjectType.List_Csom)
                    {
                        SPListCaller_Csom cl = (SPListCaller_Csom)o;

                        trgpath = trgpath.Replace(Resources.WebTitleSegment, cl.GetWeb().GetTitle());

                        trgpath = trgpath.Replace(Resources.SiteTitleSegment, cl.GetSite().GetTitle());

                        trgpath = trgpath.Replace(Resources.UserDomainSegment, listExportProperties.GetUserDomain());

                        trgpath = trgpath.Replace(Resources.ListTitleSegment, cl.GetCaption());

                        trgpath = trgpath.Replace(Resources.DateSegment, DateTime.Now.ToString(Resources.FolderTimestampFormat));

                        trgpath = trgpath.Replace(Resources.TargetDomainNameSegment, MapPath(cl.GetDomainName()));
                        trgpath = trgpath.Replace(Resources.TargetFarmNameSegment, MapPath(cl.GetFarmName()));
                    }
                    else if (objectType == RemoteObjectType.List_Server)
                    {
                        SPListCaller_Server sl = (SPListCaller_Server)o;

                        trgpath = trgpath.Replace(Resources.WebTitleSegment, sl.GetWeb().GetTitle());

                        trgpath = trgpath.Replace(Resources.SiteTitleSegment, sl.GetSite().GetTitle());

                        trgpath = trgpath.Replace(Resources.UserDomainSegment, listExportProperties.GetUserDomain());

                        trgpath = trgpath.Replace(Resources.ListTitleSegment, sl.GetCaption());

                        trgpath = trgpath.Replace(Resources.DateSegment, DateTime.Now.ToString(Resources.FolderTimestampFormat));

                        trgpath = trgpath.Replace(Resources.TargetDomainNameSegment, MapPath(sl.GetDomainName()));
                        trgpath = trgpath.Replace(Resources.TargetFarmNameSegment, MapPath(sl.GetFarmName()));
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceSearchFolderName, ex.Message);
            }

            return trgpath;
        }

        /// <summary>
        /// Chooses a sender by the form of the path. A path starting with the HTTP prefix goes to
        /// the site sender, a list URL goes to the list sender, and anything else goes to the web
        /// sender. A path without the prefix needs listConnectionCaller to be set. Each call adds
        /// one to totalItemsExported, whatever the sender does.
        /// </summary>
        private void ExportSearchResultFile(string resultPath)
        {
            SPSearchResultSender resultSender = null;

            if (resultPath.StartsWith(Resources.HttpPrefix))
            {
                resultSender = new SPSite_FarmResultSender(this);

                resultSender.ExportSearchResult(resultPath);
            }
            else if (listConnectionCaller.IsListUrl(resultPath))
            {
                resultSender = new SPList_FarmResultSender(this);

                resultSender.ExportSearchResult(resultPath);

            }
            else
            {
                resultSender = new SPWeb_FarmResultSender(this);

                resultSender.ExportSearchResult(resultPath);

            }

            totalItemsExported++;


        }
        /// <summary>
        /// Maps an option value onto the four import flags. With structure sets only
        /// ImportWithFolderStructure. Items only clears all four. Folders only sets both structure
        /// flags. Top level only sets only ImportTopLevelOnly. An unknown value behaves like with
        /// structure. A null or empty value leaves the flags unchanged. DoNotImportAnyContent is
        /// cleared in every branch.
        /// </summary>
        private void GetExportFolderOptions(string getFolderImportOption)
        {
            if (!(string.IsNullOrEmpty(getFolderImportOption)))
            {
                if (getFolderImportOption == Resources.FolderOptionWithStructure)
                {
                    listExportProperties.FolderOptions.ImportTopLevelOnly = false;
                    listExportProperties.FolderOptions.ImportWithFolderStructure = true;
                    listExportProperties.FolderOptions.ImportFolderStructureOnly = false;
                    listExportProperties.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (getFolderImportOption == Resources.FolderOptionItemsOnly)
                {
                    listExportProperties.FolderOptions.ImportTopLevelOnly = false;
                    listExportProperties.FolderOptions.ImportWithFolderStructure = false;
                    listExportProperties.FolderOptions.ImportFolderStructureOnly = false;
                    listExportProperties.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (getFolderImportOption == Resources.FolderOptionFoldersOnly)
                {
                    listExportProperties.FolderOptions.ImportTopLevelOnly = false;
                    listExportProperties.FolderOptions.ImportWithFolderStructure = true;
                    listExportProperties.FolderOptions.ImportFolderStructureOnly = true;
                    listExportProperties.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (getFolderImportOption == Resources.FolderOptionTopLevelOnly)
                {
                    listExportProperties.FolderOptions.ImportTopLevelOnly = true;
                    listExportProperties.FolderOptions.ImportWithFolderStructure = false;
                    listExportProperties.FolderOptions.ImportFolderStructureOnly = false;
                    listExportProperties.FolderOptions.DoNotImportAnyContent = false;
                }
                else
                {
                    listExportProperties.FolderOptions.ImportTopLevelOnly = false;
                    listExportProperties.FolderOptions.ImportWithFolderStructure = true;
                    listExportProperties.FolderOptions.ImportFolderStructureOnly = false;
                    listExportProperties.FolderOptions.DoNotImportAnyContent = false;
                }
            }
        }
        private string targetLocationPath(string getCurrExptloction, string farmurl)
        {
            string path;
            string info;
            int startIndex;
            int startLoc;

            try
            {
                UriBuilder farmUrl = new UriBuilder(farmurl);

                // Trims slashes, backslashes and spaces from both ends of the path. Forward
                // slashes are then turned into backslashes so that a single LastIndexOf finds the
                // last segment.
                path = farmUrl.Path.Trim(new char[] { '\\', '/', ' ' });
                path = path.Replace('/', '\\');

                startIndex = path.LastIndexOf('\\');

                startLoc = 0;

                if (startIndex > -1)
                {
                    startLoc = startIndex + 1;
                }

                path = path.Substring(startLoc);

                if (string.IsNullOrEmpty(path))
                {
                    info = Path.Combine(getCurrExptloction, farmUrl.Host + Resources.HostPortSeparator + farmUrl.Port);
                }
                else
                {
                    info = Path.Combine(getCurrExptloction, path);
                }

            }
            catch (Exception ex)
            {
                info = Path.Combine(getCurrExptloction, DateTime.Now.ToString(Resources.FolderTimestampFormat));
                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceTargetLocation, ex.Message, Resources.ErrorMessageMappingSPFarmUrlToDestinationFolder, farmurl, info);
            }

            return info;
        }

        /// <summary>
        /// Exports a site and then, recursively, each of its sub sites. When CreateRootFolder is
        /// set, each level nests its folder inside its parent's folder through targetLocationPath.
        /// The reassignment of s1 stays local, so sibling sites share the parent's path. Status is
        /// reported only when the folder step succeeded. A Break from the mapping returns before
        /// the sub sites are visited. A failing sub site is logged, and its siblings still run.
        /// </summary>
        private void GetSPList_FarmRootWebPropertiesItems(SPSiteCaller o, string s1, ref string lastMessage, ref string lastSiteUrl, string itemName)
        {
            try
            {
                if (listExportProperties.FolderOptions.CreateRootFolder)
                {
                    s1 = targetLocationPath(s1, o.GetUrl());
                }

                // folderReady records whether the folder step threw. createFolder records whether
                // this call created the folder, which selects the starting message over the
                // completed message.
                bool folderReady = false, createFolder = false;

                // Same rule as in RunExport: metadata rules without a filter query rebuild the
                // CAML query, with the append flag off only for the oldest server family.
                if (
                (listExportProperties.ItemRuleSettings.ItemFilterQuery == string.Empty && listExportProperties.ItemMetadataRules.Count > 0)
                || (listExportProperties.FolderRuleSettings.FolderFilterQuery == string.Empty && listExportProperties.FolderMetadataRules.Count > 0)
                )
                {
                    if (o.GetVersion().GetVersionFamily() == SPVersionFamily.SPServer2007)
                    {
                        listExportProperties.appendCustomCamlQuery = false;
                    }
                    else
                    {
                        listExportProperties.appendCustomCamlQuery = true;
                    }
                    RefreshCamlQuery();
                }

                try
                {
                    // The folder is created only for physical-file exports. Without physical files
                    // folderReady is still true, and the folder may not exist.
                    if
                        (listExportProperties.FileOptions.ExportPhysicalFile && !DirectoryHelper.Exists(s1))
                    {
                        DirectoryHelper.CreateDirectory(s1);
                        createFolder = true;
                    }
                    folderReady = true;
                }
                catch (Exception ex)
                {
                    ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportSite, Resources.ExportMessageSiteFolder, ex.Message);

                    folderReady = false;
                }
                finally
                {
                    // Reporting runs in finally, but only when the folder step did not throw. A
                    // failure is just logged above.
                    if (folderReady)
                    {
                        srcRelPath = o.GetUrl();
                        siteUrl = o.GetUrl();
                        trgPath = s1;
                        listTitle = o.GetTitle();
                        lastOperationid = 1;
                        exportMessage = "";
                        outPut = "";
                        listExportStartTime = DateTime.Now;
                        listExportStatus = Resources.ListExportStatusStarted;
                        currentItemName = itemName;
                        lastRowsCnt = 0;
                        lastOperationStatusCode = 1;

                        if (createFolder)
                        {
                            statusMessage = Resources.ExportMessageSiteExportStarting;
                            lastWebExportStatus = "";
                        }
                        else
                        {
                            // A folder that is still missing counts as completed with error,
                            // unless CreateTopLevelFolderForEmptyListItems is set.
                            if (!DirectoryHelper.Exists(s1) && !listExportProperties.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                            {
                                statusMessage = Resources.ExportMessageExportCompletedWithError;
                            }
                            else
                            {
                                statusMessage = Resources.ExportMessageExportCompleted;
                            }

                        }
                        UpdateExportStatus();
                        SendSiteExportStatusNotifications(siteUrl, trgPath, 0, 0, 0d, 0d);
                    }
                }

                // ProcessState.Break from the mapping skips this site's sub sites.
                if (CreateMappingForSPList_FarmRootWeb(o, s1, ref lastMessage, ref lastSiteUrl, itemName) == ProcessState.Break)
                {
                    return;
                }

                foreach (SPSiteCaller subSite in o.GetSubSites())
                {
                    try
                    {
                        // Each sub site gets a child item name derived from this site's name. The
                        // shared lastMessage and lastSiteUrl are passed on by ref.
                        GetSPList_FarmRootWebPropertiesItems(subSite, s1, ref lastMessage, ref lastSiteUrl, GetChildItemName(itemName));
                    }
                    catch (Exception ex)
                    {
                        ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportSite, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportSite, ex.Message);
            }

        }

        /// <summary>
        /// Exports a farm into a folder named after it inside s1, creating that folder for
        /// physical-file exports. It then maps the farm's site, and after that recurses into each
        /// vault, so every vault folder sits inside its parent farm's folder. A Break from the
        /// mapping skips the vaults. A failing vault is logged, and the other vaults still run.
        /// </summary>
        private void CreateFarmLocation(SPFarmCaller farm, string s1, ref string lastMessage, ref string lastSiteUrl, string itemName)
        {
            try
            {
                s1 = Path.Combine(s1, farm.GetName());

                if (listExportProperties.FileOptions.ExportPhysicalFile && !DirectoryHelper.Exists(s1))
                {
                    DirectoryHelper.CreateDirectory(s1);
                }

                if (CreateMappingForSPList_FarmRootWeb(farm.GetSite(), s1, ref lastMessage, ref lastSiteUrl, itemName) == ProcessState.Break)
                {
                    return;
                }

                foreach (SPFarmCaller vault in farm.GetVaults())
                {
                    try
                    {
                        CreateFarmLocation(vault, s1, ref lastMessage, ref lastSiteUrl, GetChildItemName(itemName));
                    }
                    catch (Exception ex)
                    {
                        ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportVault, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLog.GetSingletonObject().WriteToLog(Resources.LogCategoryExport, Resources.LogSourceExportFarm, ex.Message);
            }
        }
    }
}
