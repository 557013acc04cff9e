/*
 * Runs a list update row by row. UpdateProcess reads one source row at a time, takes its URL,
 * reference value and action, and opens a new site connection only when the URL leaves the site
 * already connected. With a connection open, ResolveItemAction and ApplyFolderOptions turn the
 * action into folder-traversal flags, and ResolveTargetFolder resolves and caches the target
 * folder. ProcessCurrentItem then picks the folder, the matched items or a create target, and
 * ProcessTarget hands each one to the folder or retrieved-item processors. The methods share
 * instance fields such as contextUrl, referenceType, itemActionOptions, targetFolder, searchColumn
 * and the result fields, so each step relies on the earlier ones having set them for the current
 * row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Windows.Forms;
using Pelvera.DocKIT;
using Pelvera.DocKIT.AllList;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application;
using LogAccess;
using __n69dfa637ed187d595d4ec424;
using __n7c39e98d38fce0853e82c4d1;
using RemoteConnection;
using __n974c715118d440903e19d2c3;
using __n996edcd1924174a0acd96828;
using RemoteSiteModel;
using __nad23ee7753e71e09db47aadf;
using __nc3aabf9d072d911f7f281961;
using __nd696e69bc17857f94b8e2375;
using __ne20ac245617c64d67760949a;
using __nfa26e30032c8877e071430fd;
namespace ListUpdaterEngine
{
    /// <summary>
    /// Fields such as managerObject, managerType, progressDocKITAPI, targetFolder and searchColumn
    /// are read and written by every method below. progressDocKITAPI holds the one open site
    /// connection, which later rows on the same site reuse.
    /// </summary>
    public class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// The row loop runs only when PrepareUpdateProcess and BeginUpdateProcess both return
        /// true. Otherwise a single failure result may be written for a lookup-file run.
        /// </summary>
        internal override void UpdateProcess()
        {
            // URL reported by the current connection. Empty means there is no connection, which
            // forces a connect on the next row.
            string connectedSiteUrl = string.Empty;
            // Holds the error text of a failed connect from the connect attempt until the failure
            // result is written after target resolution.
            string tempCompletionStatement = string.Empty;
            System.Data.DataRow itemToUpdate = null;
            // Because of short-circuit evaluation, BeginUpdateProcess is not called when
            // PrepareUpdateProcess returns false.
            if (PrepareUpdateProcess() && BeginUpdateProcess())
            {
                int rowCounter = 0;
                int pageRowCounter = 0;
                // rowCounter counts rows toward totalUpdates, while pageRowCounter is the index of
                // the page row being read. They advance together unless an empty-URL row is
                // skipped.
                for (; rowCounter < this.totalUpdates; rowCounter++, pageRowCounter++)
                {
                    itemToUpdate = null;
                    try
                    {
                        // Each pass reads a one-row page at pageRowCounter and sets sourceUrl to
                        // match. For the u.ua() type with the batch file as lookup it reads the
                        // lookup file; for the u.º() and u.tz() types it reads the update-items
                        // set. Any other combination leaves itemToUpdate null, so the row is
                        // skipped.
                        if (this.managerType == u.ua() && this.managerObject.IsBatchFileUsedAsLookupFile)
                        {
                            this.sourceUrl = this.managerObject.Lookup.MetadataFile;
                            this.managerObject.Lookup.ReadPage(pageRowCounter, 1, false);
                            itemToUpdate = this.managerObject.Lookup.CurrentPage.Rows[0];
                        }
                        else if (this.managerType == u.º() || this.managerType == u.tz())
                        {
                            this.sourceUrl = this.managerObject.DestinationSite.TargetLibraryUrl.Trim();
                            this.managerObject.UpdateItems.ReadPage(pageRowCounter, 1, false);
                            itemToUpdate = this.managerObject.UpdateItems.CurrentPage.Rows[0];
                        }
                    }
                    catch (Exception exception)
                    {
                        // A read failure is logged under u.agb() and only this row is skipped; the
                        // run goes on.
                        DocKITLogManager.Instance().WriteToLog(u.ui(), u.agb(), exception.Message);
                        itemToUpdate = null;
                    }
                    // A null row still uses up one of totalUpdates, because only the empty-URL
                    // case below undoes the loop's increment.
                    if (itemToUpdate != null)
                    {
                        // stopProgress is checked only after a row has been read. The break still
                        // leads to CompleteUpdate.
                        if (this.stopProgress)
                        {
                            break;
                        }
                        // Per-row progress and context fields are reset so that nothing from the
                        // previous row carries over. completedReferenceCount equals the number of
                        // rows counted before this one.
                        this.trackElementProgress = 1.0;
                        this.currentProgressValue = 0.0;
                        this.hasProcessStopped = false;
                        this.completedReferenceCount = rowCounter;
                        this.currentContextUrl = string.Empty;
                        this.sharepointContentUrl = string.Empty;
                        // For the u.ua() type the reference, action and attachment column names
                        // are taken from Metadata again on every row.
                        if (this.managerType == u.ua())
                        {
                            this.referenceColumnName = this.managerObject.Metadata.ReferenceColumn;
                            this.actionColumnName = this.managerObject.Metadata.ActionColumn;
                            this.attachmentColumnName = this.managerObject.Metadata.AttachmentColumn;
                            // The u.agi() and u.agj() columns are optional. When a column is
                            // absent, or its cell is DBNull, sharepointContentUrl and
                            // currentContextUrl stay empty. ResolveCreateTarget later uses
                            // currentContextUrl as a subfolder name.
                            if (itemToUpdate.Table.Columns.IndexOf(u.agi()) != -1)
                            {
                                this.sharepointContentUrl = DBNull.Value.Equals(itemToUpdate[u.agi()]) ? "" : itemToUpdate[u.agi()].ToString();
                            }
                            if (itemToUpdate.Table.Columns.IndexOf(u.agj()) != -1)
                            {
                                this.currentContextUrl = DBNull.Value.Equals(itemToUpdate[u.agj()]) ? "" : itemToUpdate[u.agj()].ToString();
                            }
                            // With ReferenceOption on, referenceType and destinationReference both
                            // take the cell text. If that column is missing, destinationReference
                            // is empty while referenceType keeps its earlier value. With the
                            // option off both are empty, which ProcessCurrentItem treats as
                            // working on the target folder at top level.
                            if (this.managerObject.Metadata.ReferenceOption)
                            {
                                this.destinationReference = string.Empty;
                                if (itemToUpdate.Table.Columns.IndexOf(this.referenceColumnName) != -1)
                                {
                                    this.referenceType = DBNull.Value.Equals(itemToUpdate[this.referenceColumnName]) ? "" : itemToUpdate[this.referenceColumnName].ToString();
                                    this.destinationReference = this.referenceType;
                                }
                            }
                            else
                            {
                                this.referenceType = "";
                                this.destinationReference = "";
                            }
                            // The action and attachment texts are read only when their option is
                            // on and the column exists. Otherwise baseActionType and attachmentUrl
                            // keep the previous row's values.
                            if (this.managerObject.Metadata.MixedActionOption && itemToUpdate.Table.Columns.IndexOf(this.actionColumnName) != -1)
                            {
                                this.baseActionType = DBNull.Value.Equals(itemToUpdate[this.actionColumnName]) ? "" : itemToUpdate[this.actionColumnName].ToString();
                            }
                            if (this.managerObject.Metadata.AttachmentOption && itemToUpdate.Table.Columns.IndexOf(this.attachmentColumnName) != -1)
                            {
                                this.attachmentUrl = DBNull.Value.Equals(itemToUpdate[this.attachmentColumnName]) ? "" : itemToUpdate[this.attachmentColumnName].ToString();
                            }
                        }
                        // This call must come after the column reads, because in mixed-action mode
                        // it maps the baseActionType that was just read.
                        this.ResolveItemAction();
                        string sharepointSiteDestination = "";
                        // The u.ts() column gives the row's URL, passed through NormalizeUrl. For
                        // the u.º() and u.tz() types it becomes contextUrl only, and
                        // sharepointSiteDestination stays empty. For other types it is also kept
                        // in sharepointSiteDestination for ResolveTargetFolder and the folder
                        // check below.
                        if (this.managerType == u.º() || this.managerType == u.tz())
                        {
                            this.contextUrl = DBNull.Value.Equals(itemToUpdate[u.ts()]) ? "" : itemToUpdate[u.ts()].ToString();
                            this.contextUrl = this.NormalizeUrl(this.contextUrl);
                            this.evaluationResults = this.contextUrl;
                        }
                        else
                        {
                            sharepointSiteDestination = DBNull.Value.Equals(itemToUpdate[u.ts()]) ? "" : itemToUpdate[u.ts()].ToString();
                            sharepointSiteDestination = this.NormalizeUrl(sharepointSiteDestination);
                            this.contextUrl = sharepointSiteDestination;
                            this.evaluationResults = sharepointSiteDestination;
                        }
                        // For the u.º() and u.tz() types the action comes from the u.Ε() column
                        // and overrides anything set before. A value equal to u.afz() (a
                        // case-sensitive match here) gives Delete when isItemExport is set and
                        // DeleteAll otherwise; every other value gives UpdateAll.
                        if (this.managerType == u.º() || this.managerType == u.tz())
                        {
                            this.baseActionType = DBNull.Value.Equals(itemToUpdate[u.Ε()]) ? "" : itemToUpdate[u.Ε()].ToString();
                            if (this.baseActionType == u.afz())
                            {
                                if (this.isItemExport)
                                {
                                    this.itemActionOptions = ItemActionOptions.Delete;
                                }
                                else
                                {
                                    this.itemActionOptions = ItemActionOptions.DeleteAll;
                                }
                            }
                            else
                            {
                                this.itemActionOptions = ItemActionOptions.UpdateAll;
                            }
                        }
                        // The result fields are cleared before UpdateProgress reports the new row.
                        sourceReference = this.contextUrl;
                        this.destinationUrl = u.vr();
                        this.redirectUrlTitle = u.vr();
                        this.resultErrorCode = string.Empty;
                        this.resultReason = string.Empty;
                        this.resultCode = 0;
                        this.UpdateProgress();
                        // A row with an empty URL is not counted toward totalUpdates.
                        if (DBNull.Value.Equals((object)this.contextUrl) || this.contextUrl == "")
                        {
                            // Example: totalUpdates is 3 and page rows 0 to 3 are read, with row 1
                            // empty. Row 0 is counted. Row 1 sets rowCounter back to 0, and the
                            // loop's increment brings it back to 1. Rows 2 and 3 are then counted
                            // as 1 and 2, so rows 0, 2 and 3 are processed.
                            rowCounter--;
                        }
                        else
                        {
                            // On the last counted row the lookup connection is closed before the
                            // row is processed. A close failure is only logged.
                            if (rowCounter == this.totalUpdates - 1L)
                            {
                                try
                                {
                                    this.managerObject.Lookup.CloseConnection();
                                }
                                catch (Exception exception)
                                {
                                    DocKITLogManager.Instance().WriteToLog(u.ui(), u.agb(), exception.Message);
                                    itemToUpdate = null;
                                }
                            }
                            // Records whether this row opened a new connection; the header and
                            // site-log steps after target resolution depend on it.
                            bool siteConnectionRequired = false;
                            this.currentItemPath = u.agk();
                            sourceReference = this.contextUrl;
                            this.destinationUrl = u.vr();
                            this.redirectUrlTitle = u.vr();
                            this.evaluationResults = this.contextUrl;
                            // Reconnects when nothing is connected, or when the row URL differs
                            // from the connected URL and is not beneath it. Example: if the row
                            // URL equals the connected URL apart from letter case, the
                            // case-insensitive comparison matches and the connection is kept. If
                            // the row URL is the connected URL followed by the u.agl() text and
                            // more, the lower-cased ordinal prefix test also keeps it.
                            if (connectedSiteUrl == string.Empty || string.Compare(connectedSiteUrl, this.contextUrl, true, System.Globalization.CultureInfo.InvariantCulture) != 0 && !TextUtilities.FilterQuoter.StartsWithOrdinal(this.contextUrl.ToLower(), string.Concat(connectedSiteUrl.ToLower(), u.agl())))
                            {
                                siteConnectionRequired = true;
                                // The old connection's term store is closed before the connection
                                // is disposed. The field is then set to null so the old connection
                                // cannot stay in use if the connect below fails.
                                if (this.progressDocKITAPI != null)
                                {
                                    TermStoreConnectionClose(this.termStoreProvider, this.destinationContext);
                                    this.progressDocKITAPI.Dispose();
                                    this.progressDocKITAPI = null;
                                }
                                // Paired with the false call after ResolveTargetFolder. That false
                                // call is made for every row with a URL, whether or not a connect
                                // happened.
                                TaskRunnerEventSource.EmitPendingActionWithDelayBegin(true);
                                UpdateProgress();
                                // A new DocKITLibProvider is built for each connect from the
                                // destination context, the connection settings and the destination
                                // site's provider. The destination site's CSOM setting is applied
                                // before ConnectToSite uses it. A null result is treated as a
                                // failed connect.
                                this.siteProvider = new DocKITLibProvider(this.destinationContext, GetConnectionSettings(), this.managerObject.DestinationSite.Provider, null);
                                this.siteProvider.SetUseCsomApi(this.managerObject.DestinationSite.UseCsomApi);
                                this.progressDocKITAPI = ConnectToSite(this.contextUrl, this.siteProvider, SharePointEnvironment.DestinationSharePoint);
                                if (this.progressDocKITAPI != null)
                                {
                                    // The u.º() type loads list settings and the search column
                                    // directly. Other types first clear sourceContextUrl and call
                                    // SourceContextGetClientContext, and load list settings only
                                    // if sourceContextUrl is still empty afterwards.
                                    if (this.managerType == u.º())
                                    {
                                        SetCurrentSite(this.progressDocKITAPI);
                                        this.LoadListSettings();
                                        this.LoadSearchColumn();
                                    }
                                    else
                                    {
                                        this.sourceContextUrl = "";
                                        SetCurrentSite(this.progressDocKITAPI);
                                        this.SourceContextGetClientContext();
                                        if (string.IsNullOrEmpty(this.sourceContextUrl))
                                        {
                                            this.LoadListSettings();
                                        }
                                        this.LoadSearchColumn();
                                        // For actions other than CreateNew, the search column's
                                        // title must match the configured reference column name,
                                        // compared ignoring case. If it does not match, FindColumn
                                        // looks the column up by that name.
                                        if (this.itemActionOptions != ItemActionOptions.CreateNew)
                                        {
                                            if (this.searchColumn == null || string.Compare(this.referenceColumnName, this.searchColumn.GetTitle(), true, System.Globalization.CultureInfo.InvariantCulture) != 0)
                                            {
                                                // One case is handled differently: a search column
                                                // with internal name u.agg() while the reference
                                                // column name is u.vp(). This is logged under
                                                // u.agm(), and ReferenceOption is turned off on the
                                                // shared Metadata, so it stays off for every later
                                                // row of the run.
                                                if (this.searchColumn != null && this.searchColumn.GetInternalName() == u.agg() &&
                                                    string.Compare(this.referenceColumnName, u.vp(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                                                {
                                                    DocKITLogManager.Instance().WriteToLog(u.ut(), u.agb(), u.agm());
                                                    this.managerObject.Metadata.ReferenceOption = false;
                                                }
                                                else
                                                {
                                                    this.searchColumn = FindColumn(this.referenceColumnName);
                                                }
                                            }
                                        }
                                    }
                                    // The found column is adopted, so referenceColumnName becomes
                                    // the field's title and referenceColumnInternalName is set.
                                    // Both stay in force for later rows on this connection,
                                    // because the search column is chosen only when connecting.
                                    if (this.searchColumn != null)
                                    {
                                        this.referenceColumnName = this.searchColumn.GetTitle();
                                        this.referenceColumnInternalName = this.searchColumn.GetInternalName();
                                        if (this.searchColumn.RequiresCheckIn())
                                        {
                                            this.searchColumn.SetCheckInType(this.resetCheckInType);
                                        }
                                    }
                                    else
                                    {
                                        // With no search column the row gets a -700 result with
                                        // reason u.agn() and is logged. The break then ends the
                                        // whole run, not just this row.
                                        this.resultCode = -700;
                                        this.resultErrorCode = "";
                                        this.resultReason = u.agn();
                                        this.WriteResult();
                                        this.LogItemResult();
                                        this.RefreshStatus();
                                        break;
                                    }
                                }
                                else
                                {
                                    // A failed connect keeps any error code set during the
                                    // attempt, or falls back to u.ago(). The failure result itself
                                    // is written after ResolveTargetFolder.
                                    tempCompletionStatement = this.resultErrorCode == "" ? u.ago() : this.resultErrorCode;
                                }
                                // A connection whose server version family is Microsoft2003 is
                                // disposed right after setup. progressDocKITAPI becomes null, so
                                // the failure branch below writes a -700 result with u.agp() as
                                // the error text.
                                if (this.progressDocKITAPI != null && this.progressDocKITAPI.GetSiteInfo().GetServerVersion().GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.Microsoft2003)
                                {
                                    this.progressDocKITAPI.Dispose();
                                    this.progressDocKITAPI = null;
                                    tempCompletionStatement = u.agp();
                                }
                            }
                            // Runs for every row, newly connected or not, and does nothing when
                            // there is no connection.
                            this.ResolveTargetFolder(sharepointSiteDestination, itemToUpdate);
                            TaskRunnerEventSource.EmitPendingActionWithDelayBegin(false);
                            if (siteConnectionRequired)
                            {
                                // After a successful connect, connectedSiteUrl takes the
                                // connection's own URL, so the next row's site check compares
                                // against that URL rather than the row text. The result fields are
                                // cleared again before WriteSiteHeader and StartSiteLog.
                                if (this.progressDocKITAPI != null)
                                {
                                    EvaluateSiteConnection();
                                    connectedSiteUrl = this.progressDocKITAPI.GetUrl();
                                    this.evaluationResults = this.progressDocKITAPI.GetUrl();
                                    GenerateDestinationLog(this.progressDocKITAPI);
                                    sourceReference = this.contextUrl;
                                    this.destinationUrl = u.vr();
                                    this.redirectUrlTitle = u.vr();
                                    this.resultErrorCode = string.Empty;
                                    this.resultReason = string.Empty;
                                    this.resultCode = 0;
                                    this.WriteSiteHeader();
                                    this.StartSiteLog();
                                }
                                else if (this.progressDocKITAPI == null)
                                {
                                    // After a failed connect, connectedSiteUrl is cleared so the
                                    // next row tries to connect again. This row gets a -700 result
                                    // with reason u.agq(), then resultReason is set to u.ago()
                                    // before RefreshStatus. continue skips the decrement, so the
                                    // row still counts toward totalUpdates.
                                    connectedSiteUrl = string.Empty;
                                    this.resultCode = -700;
                                    this.resultErrorCode = tempCompletionStatement;
                                    this.resultReason = u.agq();
                                    this.WriteResult();
                                    this.LogItemResult();
                                    this.resultReason = u.ago();
                                    this.RefreshStatus();
                                    continue;
                                }
                            }
                            // Actions that can create an item, and any action when
                            // overwriteModifiedSettings is set, first check that the row's folder
                            // exists.
                            if (this.itemActionOptions == ItemActionOptions.CreateNew ||
                                this.itemActionOptions == ItemActionOptions.UpdateOrCreate ||
                                this.itemActionOptions == ItemActionOptions.OverwriteItem ||
                                this.overwriteModifiedSettings)
                            {
                                string tempSharepointUrlInstance = sharepointSiteDestination;
                                RemoteSiteModel.LibraryFolder targetFolderObject;
                                object remoteObject;
                                Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType;
                                // Trailing '/' and '\' characters are trimmed before GetFolder;
                                // for example a path ending in "/docs//" becomes one ending in
                                // "/docs".
                                sharepointSiteDestination = tempSharepointUrlInstance.TrimEnd(new char[] { '/', '\\' });
                                targetFolderObject = this.progressDocKITAPI.GetFolder(sharepointSiteDestination);
                                if (!targetFolderObject.Exists())
                                {
                                    // With CreateUnavailableFolders set, a missing folder is
                                    // created through EnsureFolderExists. If that fails, the row
                                    // gets a -2 result with u.agr() and u.afm(), and only
                                    // WriteResult is called before the next row.
                                    if (this.managerObject.FolderOptions.CreateUnavailableFolders)
                                    {
                                        if (!this.EnsureFolderExists(ref targetFolderObject))
                                        {
                                            this.resultCode = -2;
                                            this.resultErrorCode = u.agr();
                                            this.resultReason = u.afm();
                                            this.WriteResult();
                                            targetFolderObject.Dispose();
                                            targetFolderObject = null;
                                            continue;
                                        }
                                    }
                                    else
                                    {
                                        // Without folder creation, the row URL must still resolve
                                        // to some remote object. A lookup exception is logged
                                        // under u.ut() and treated as no object found.
                                        remoteObject = null;
                                        remoteObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.None;
                                        try
                                        {
                                            remoteObject = this.progressDocKITAPI.GetObject(this.contextUrl, ref remoteObjectType);
                                        }
                                        catch (Exception ex)
                                        {
                                            DocKITLogManager.Instance().WriteToLog(u.ut(), u.agb(), ex.Message);
                                        }
                                        // When no object is found, the row gets a -2 result with
                                        // u.ags() and u.agt() and the next row starts.
                                        if (remoteObject == null || remoteObjectType == RequestManagement.RemoteObjectType.None)
                                        {
                                            this.resultCode = -2;
                                            this.resultErrorCode = u.ags();
                                            this.resultReason = u.agt();
                                            this.WriteResult();
                                            targetFolderObject.Dispose();
                                            targetFolderObject = null;
                                            continue;
                                        }
                                        // When an object is found, CreateNew becomes
                                        // UpdateOrCreate for this row.
                                        if (this.itemActionOptions == ItemActionOptions.CreateNew)
                                        {
                                            this.itemActionOptions = ItemActionOptions.UpdateOrCreate;
                                        }
                                    }
                                }
                            }
                            // Only a true return is tallied and logged here. On false nothing more
                            // is written for the row and the loop moves to the next one.
                            if (this.ProcessCurrentItem())
                            {
                                if ( this.updateResult == UpdateResult.Complete || this.updateResult == UpdateResult.None)
                                {
                                    // Complete and None get the same reason text. The exception is
                                    // None with failedItemsCount above 0, which gets u.agu(), the
                                    // same text used for CouldntContinue.
                                    if (this.failedItemsCount > 0 && this.updateResult == UpdateResult.None)
                                    {
                                        this.resultReason = u.agu();
                                    }
                                    else
                                    {
                                        this.resultReason = u.agv();
                                    }
                                }
                                else if (this.updateResult == UpdateResult.CouldntContinue)
                                {
                                    this.resultReason = u.agu();
                                }
                                else if (this.updateResult == UpdateResult.InCompleteByEvalLimit)
                                {
                                    this.resultReason = u.agw();
                                }
                                else if (this.updateResult == UpdateResult.InCompleteByCancellation)
                                {
                                    this.resultReason = u.agx();
                                }
                                // Every true return counts as a successful item whatever
                                // updateResult is, and overall progress is set to 100 before the
                                // item result is logged.
                                this.hasProcessStopped = true;
                                this.overallProgressValue = 100;
                                this.successfulItemsCount = this.successfulItemsCount + 1;
                                this.UpdateProgress();
                                this.LogItemResult();
                                this.RefreshStatus();
                                // An evaluation-limit or cancellation result stops the whole run
                                // after the row has been logged.
                                if (this.updateResult == UpdateResult.InCompleteByEvalLimit || this.updateResult == UpdateResult.InCompleteByCancellation)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            else if (this.managerType == u.ua() && this.managerObject.IsBatchFileUsedAsLookupFile && (int)this.managerObject.Lookup.MetadataOption == 0)
            {
                // Runs only when setup did not succeed, for a u.ua() run that uses the batch file
                // as lookup with MetadataOption 0. It reads just the first row, fills the
                // reference, action and URL fields the way the loop does, and writes one -701
                // result with error text u.ahb().
                DocKITLogManager.Instance().WriteToLog(u.ut(), u.agb(), u.agy());
                this.managerObject.Lookup.ReadPage(0, 1, false);
                itemToUpdate = this.managerObject.Lookup.CurrentPage.Rows[0];
                this.referenceColumnName = this.managerObject.Metadata.ReferenceColumn;
                this.actionColumnName = this.managerObject.Metadata.ActionColumn;
                if (this.managerObject.Metadata.ReferenceOption)
                {
                    this.destinationReference = string.Empty;
                    if (itemToUpdate.Table.Columns.IndexOf(this.referenceColumnName) != -1)
                    {
                        this.destinationReference = DBNull.Value.Equals(itemToUpdate[this.referenceColumnName]) ? "" : itemToUpdate[this.referenceColumnName].ToString();
                    }
                }
                if (this.managerObject.Metadata.MixedActionOption)
                {
                    this.baseActionType = string.Empty;
                    if (itemToUpdate.Table.Columns.IndexOf(this.actionColumnName) != -1)
                    {
                        this.baseActionType = DBNull.Value.Equals(itemToUpdate[this.actionColumnName]) ? "" : itemToUpdate[this.actionColumnName].ToString();
                    }
                }
                this.contextUrl = DBNull.Value.Equals(itemToUpdate[u.ts()]) ? "" : itemToUpdate[u.ts()].ToString();
                this.contextUrl = this.NormalizeUrl(this.contextUrl);
                this.evaluationResults = this.contextUrl;
                sourceReference = this.contextUrl;
                this.redirectUrlTitle = u.vr();
                this.resultCode = -701;
                // The reason text depends on whether the action text equals u.afu() ignoring case,
                // the same text ResolveItemAction maps to CreateNew.
                if (string.Equals(this.baseActionType, u.afu(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    this.resultReason = u.agz();
                }
                else
                {
                    this.resultReason = u.aha();
                }
                this.resultErrorCode = u.ahb();
                this.WriteResult();
            }
            // Runs after either branch, however the loop ended.
            this.CompleteUpdate();
        }
        /// <summary>
        /// Picks the list field used to find items by reference value. For base type 1 it looks up
        /// the field u.agg(); for other base types it tries u.Δ() and falls back to u.acg().
        /// </summary>
        private void LoadSearchColumn()
        {
            try
            {
                // Cleared first, so a failed lookup leaves null rather than a field from the
                // previous site. UpdateProcess then tries FindColumn, or stops the run if there is
                // still no column.
                this.searchColumn = null;
                if (this.progressDocKITAPI.GetBaseType() == 1)
                {
                    this.searchColumn = this.progressDocKITAPI.GetFields().FindField(u.agg());
                }
                else
                {
                    this.searchColumn = this.progressDocKITAPI.GetFields().FindField(u.Δ());
                    if (this.searchColumn == null)
                    {
                        this.searchColumn = this.progressDocKITAPI.GetFields().FindField(u.acg());
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under u.agh() and not rethrown.
                DocKITLogManager.Instance().WriteToLog(u.ut(), u.agh(), ex.Message);
            }
        }
        /// <summary>
        /// Turns the configured traversal choice for one action family into the three FolderOptions
        /// flags; ProcessCurrentItem reads ProcessFolderStructureOnly from these. It acts only for
        /// the u.ua() type, and a choice that matches no case leaves the flags unchanged.
        /// </summary>
        private void ApplyFolderOptions(BaseActionType actionType)
        {
            try
            {
                if (this.managerType == u.ua())
                {
                    if (actionType == BaseActionType.Delete)
                    {
                        // Example: DeleteFolderItemsInstantly sets both ProcessTopLevelOnly and
                        // ProcessWithFolderStructure, while DeleteTopLevelItemsOnly sets only
                        // ProcessTopLevelOnly. No delete choice sets ProcessFolderStructureOnly.
                        switch (this.managerObject.FolderOptions.TraverseFolderForDeleteAction)
                        {
                            case FolderDeleteOption.DeleteFolderItems:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = false;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = true;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                            case FolderDeleteOption.DeleteFolderItemsInstantly:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = true;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = true;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                            case FolderDeleteOption.DeleteItemButKeepFoldersIntact:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = false;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = false;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                            case FolderDeleteOption.DeleteTopLevelItemsOnly:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = true;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = false;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                        }
                    }
                    else if (actionType == BaseActionType.Update)
                    {
                        // UpdateSubFoldersButNotItems is the only choice that sets
                        // ProcessFolderStructureOnly. UpdateAllItemsButNotSubFolders clears all
                        // three flags, the same as DeleteItemButKeepFoldersIntact.
                        switch (this.managerObject.FolderOptions.TraverseFolderForUpdateAction)
                        {
                            case FolderUpdateOption.UpdateAllItemsAndSubFolders:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = false;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = true;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                            case FolderUpdateOption.UpdateAllItemsButNotSubFolders:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = false;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = false;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                            case FolderUpdateOption.UpdateSubFoldersButNotItems:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = false;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = true;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = true;
                                break;
                            case FolderUpdateOption.UpdateTopLevelItemsOnly:
                                this.managerObject.FolderOptions.ProcessTopLevelOnly = true;
                                this.managerObject.FolderOptions.ProcessWithFolderStructure = false;
                                this.managerObject.FolderOptions.ProcessFolderStructureOnly = false;
                                break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is logged under u.agf() and not rethrown, so the caller carries on.
                DocKITLogManager.Instance().WriteToLog(u.ut(), u.agf(), ex.Message);
            }
        }
        /// <summary>
        /// Sets itemActionOptions for the row, then the matching traversal flags. For the u.ua()
        /// type the action comes from the row's action text in mixed-action mode, otherwise from
        /// Metadata.ItemAction. Other types keep their itemActionOptions, and the final switch has
        /// no effect for them because ApplyFolderOptions also checks for u.ua(). Exceptions are
        /// logged under u.age().
        /// </summary>
        private void ResolveItemAction()
        {
            try
            {
                if (this.managerType == u.ua())
                {
                    if (this.managerObject.Metadata.MixedActionOption)
                    {
                        // Cleared on every mixed-action row and set again only by the u.afx() and
                        // u.afy() texts, so version suppression does not carry from one row to the
                        // next.
                        this.managerObject.FileOptions.VersionSuppressRequired = false;
                        // An empty action text skips the mapping, so itemActionOptions keeps the
                        // previous row's value.
                        if (!string.IsNullOrEmpty(this.baseActionType))
                        {
                            // Texts are compared ignoring case with fixed values. For example, a
                            // text equal to u.afq() in any letter case gives UpdateOrCreate, and
                            // u.afu() gives CreateNew.
                            if (string.Compare(this.baseActionType, u.afo(), true) == 0 ||
                                string.Compare(this.baseActionType, u.afp(), true) == 0 ||
                                string.Compare(this.baseActionType, u.aey(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.Update;
                            }
                            else if (string.Compare(this.baseActionType, u.afq(), true) == 0 ||
                                string.Compare(this.baseActionType, u.afr(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.UpdateOrCreate;
                            }
                            else if (string.Compare(this.baseActionType, u.afs(), true) == 0 ||
                                     string.Compare(this.baseActionType, u.aft(), true) == 0 ||
                                     string.Compare(this.baseActionType, u.afu(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.CreateNew;
                            }
                            else if (string.Compare(this.baseActionType, u.afv(), true) == 0 ||
                                     string.Compare(this.baseActionType, u.afw(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.OverwriteItem;
                            }
                            else if (string.Compare(this.baseActionType, u.afx(), true) == 0 ||
                                     string.Compare(this.baseActionType, u.afy(), true) == 0)
                            {
                                // These two texts give a plain Update and also turn version
                                // suppression on.
                                this.itemActionOptions = ItemActionOptions.Update;
                                this.managerObject.FileOptions.VersionSuppressRequired = true;
                            }
                            else if (string.Compare(this.baseActionType, u.afz(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.Delete;
                            }
                            else if (string.Compare(this.baseActionType, u.aga(), true) == 0)
                            {
                                this.itemActionOptions = ItemActionOptions.DeleteAttachments;
                            }
                            else
                            {
                                // An unrecognised text gives None, which the final switch maps to
                                // no folder options.
                                this.itemActionOptions = ItemActionOptions.None;
                            }
                        }
                    }
                    else
                    {
                        // Without mixed actions the configured action is mapped case by case;
                        // OverwriteVersion becomes Update.
                        switch (this.managerObject.Metadata.ItemAction)
                        {
                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.CreateNew:
                                this.itemActionOptions = ItemActionOptions.CreateNew;
                                break;
                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.UpdateOrCreate:
                                this.itemActionOptions = ItemActionOptions.UpdateOrCreate;
                                break;
                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.OverwriteItem:
                                this.itemActionOptions = ItemActionOptions.OverwriteItem;
                                break;
                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.OverwriteVersion:
                                this.itemActionOptions = ItemActionOptions.Update;
                                break;
                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.Delete:
                                this.itemActionOptions = ItemActionOptions.Delete;
                                break;
                            // Any other configured value is logged under u.agc() and replaced by
                            // the manager's default action. Update and Delete map directly;
                            // anything else gives None and a second log entry under u.agd().
                            default:
                                DocKITLogManager.Instance().WriteToLog(u.ut(), u.agb(), u.agc());
                                switch (this.managerObject.GetDefaultAction())
                                {
                                    case BaseActionType.Update:
                                        this.itemActionOptions = ItemActionOptions.Update;
                                        break;
                                    case BaseActionType.Delete:
                                        this.itemActionOptions = ItemActionOptions.Delete;
                                        break;
                                    default:
                                        this.itemActionOptions = ItemActionOptions.None;
                                        DocKITLogManager.Instance().WriteToLog(u.ut(), u.agb(), u.agd());
                                        break;
                                }
                                break;
                        }
                    }
                }
                // Update-type actions, including CreateNew and both overwrite actions, use the
                // update traversal choice, and the three delete actions use the delete choice.
                // None leaves FolderOptions unchanged.
                switch (this.itemActionOptions)
                {
                    case ItemActionOptions.Update:
                    case ItemActionOptions.UpdateOrCreate:
                    case ItemActionOptions.UpdateAll:
                    case ItemActionOptions.CreateNew:
                    case ItemActionOptions.OverwriteItem:
                    case ItemActionOptions.OverwriteVersion:
                        this.ApplyFolderOptions(BaseActionType.Update);
                        break;
                    case ItemActionOptions.Delete:
                    case ItemActionOptions.DeleteAll:
                    case ItemActionOptions.DeleteAttachments:
                        this.ApplyFolderOptions(BaseActionType.Delete);
                        break;
                    default:
                        break;
                }
            }

            catch (Exception ex)
            {
                DocKITLogManager.Instance().WriteToLog(u.ut(), u.age(), ex.Message);
            }
        }

        /// <summary>
        /// For the u.ua() type with an open connection, resolves the row URL to targetFolder and
        /// widens the action for folder-wide reference values. sourceReferenceInstance caches the
        /// last URL that resolved to a folder or site, so a following row with the same URL
        /// (ignoring case) skips the remote GetObject call and is treated as a folder.
        /// </summary>
        private void ResolveTargetFolder(string sharepointContentUrlInstance, System.Data.DataRow itemParameterToUpdate)
        {
            if (this.progressDocKITAPI != null && this.managerType == u.ua())
            {
                Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType = RequestManagement.RemoteObjectType.None;
                if (this.sourceReferenceInstance == string.Empty || string.Compare(this.sourceReferenceInstance, sharepointContentUrlInstance, true, System.Globalization.CultureInfo.InvariantCulture) != 0)
                {
                    object objectInstance = this.progressDocKITAPI.GetObject(sharepointContentUrlInstance, ref remoteObjectType);
                    // A folder URL becomes the target directly, and a site URL uses the site's
                    // root folder. Either way the URL is cached.
                    if (remoteObjectType == RequestManagement.RemoteObjectType.Folder)
                    {
                        this.sourceReferenceInstance = sharepointContentUrlInstance;
                        this.targetFolder = objectInstance as RemoteSiteModel.LibraryFolder;
                    }
                    else if (remoteObjectType == RequestManagement.RemoteObjectType.Site)
                    {
                        this.sourceReferenceInstance = sharepointContentUrlInstance;
                        this.targetFolder = this.progressDocKITAPI.GetRootFolder();
                    }
                    else
                    {
                        // Any other object type clears the cache and targetFolder, so
                        // ProcessCurrentItem resolves contextUrl itself.
                        this.sourceReferenceInstance = string.Empty;
                        this.targetFolder = null;
                    }
                }
                else
                {
                    remoteObjectType = RequestManagement.RemoteObjectType.Folder;
                }
                if (remoteObjectType == RequestManagement.RemoteObjectType.Folder || remoteObjectType == RequestManagement.RemoteObjectType.Site)
                {
                    // Only rows with a reference value and an action other than CreateNew are
                    // widened, and contextUrl is set to the folder URL. The reference values are
                    // compared case-sensitively: u.to() turns every action except Delete into
                    // UpdateAll, and u.afk() turns Delete into DeleteAll and any other action into
                    // UpdateAll.
                    if (!string.IsNullOrEmpty(this.referenceType) && this.itemActionOptions != ItemActionOptions.CreateNew)
                    {
                        this.contextUrl = sharepointContentUrlInstance;
                        if (this.referenceType == u.to())
                        {
                            if (this.itemActionOptions != ItemActionOptions.Delete)
                            {
                                this.itemActionOptions = ItemActionOptions.UpdateAll;
                            }
                        }
                        else if (this.referenceType == u.afk())
                        {
                            if (this.itemActionOptions == ItemActionOptions.Delete)
                            {
                                this.itemActionOptions = ItemActionOptions.DeleteAll;
                            }
                            else
                            {
                                this.itemActionOptions = ItemActionOptions.UpdateAll;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Finds where a new item goes and returns it through the two ref parameters. It starts
        /// from targetFolder, or from that folder's subfolder named by currentContextUrl (joined
        /// with u.с()) once EnsureFolderExists succeeds. It returns false only when that subfolder
        /// cannot be ensured, after writing a -2 result. If the parent folder does not exist or the
        /// reference is blank, it returns true with the ref values unchanged.
        /// </summary>
        private bool ResolveCreateTarget(ref object sharepointUrlTemp, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType sharepointRemoteObjectType)
        {
            string folderTargetUrl = string.Empty;
            RemoteSiteModel.LibraryFolder parentFolderObject = this.targetFolder;
            if (!string.IsNullOrEmpty(this.currentContextUrl))
            {
                folderTargetUrl = string.Concat(this.targetFolder.GetUrl(), u.с(), this.currentContextUrl);
                parentFolderObject = progressDocKITAPI.GetFolder(folderTargetUrl);
                if (!EnsureFolderExists(ref parentFolderObject))
                {
                    this.resultCode = -2;
                    this.resultErrorCode = u.afl();
                    this.resultReason = u.afm();
                    this.WriteResult();
                    parentFolderObject.Dispose();
                    parentFolderObject = null;
                    return false;
                }
            }
            parentFolderObject.ResetStatus();
            if (this.progressDocKITAPI.GetBaseType() == 1)
            {
                // For base type 1 the item is fetched by URL: parent URL + u.с() + referenceType +
                // u.afn(). It is handed back as a RetrievedFolder.
                if ((parentFolderObject != null) && (parentFolderObject.Exists()) && (!string.IsNullOrEmpty(this.referenceType.Trim())))
                {
                    string sharepointContentPathUrl = string.Concat(parentFolderObject.GetUrl(), u.с(), this.referenceType, u.afn());
                    sharepointUrlTemp = this.progressDocKITAPI.GetItemByUrl(sharepointContentPathUrl);
                    sharepointRemoteObjectType = RequestManagement.RemoteObjectType.RetrievedFolder;
                }
            }
            else if ((parentFolderObject != null) && (parentFolderObject.Exists()))
            {
                // For other base types the parent folder's site item is handed back as a
                // RetrievedSite.
                sharepointUrlTemp = parentFolderObject.GetSiteItem();
                sharepointRemoteObjectType = RequestManagement.RemoteObjectType.RetrievedSite;
            }
            return true;
        }

        /// <summary>
        /// Chooses what the row acts on and passes it to ProcessTarget. When no target folder was
        /// resolved, that is the object at contextUrl. Otherwise it is the target folder itself,
        /// the items whose search column matches referenceType, or a create target. Returns false
        /// when a create target cannot be prepared or ProcessTarget reports a stop or an error.
        /// </summary>
        internal bool ProcessCurrentItem()
        {
            RemoteSiteModel.LibraryFolder folderObject = null;
            Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType sharepointRemoteObjectType = RequestManagement.RemoteObjectType.None;
            List<RemoteSiteModel.LibraryFolder.__n170fc4542b4ec625ab159f61> mergedPathReferenceList = null;
            object sharepointUrlTemp_ = null;
            bool isTopLevelItemsOnly = false;
            // destinationReference is reset to the row's reference value here, whatever the
            // earlier steps set.
            this.destinationReference = this.referenceType;
            if (this.targetFolder == null)
            {
                sharepointUrlTemp_ = this.progressDocKITAPI.GetObject(this.contextUrl, ref sharepointRemoteObjectType);
                // With no resolved folder, processing stays at top level when either
                // ProcessRootFolderOnly or ProcessFolderStructureOnly is set.
                isTopLevelItemsOnly = this.managerObject.FolderOptions.ProcessRootFolderOnly || this.managerObject.FolderOptions.ProcessFolderStructureOnly;
            }
            else
            {
                this.evaluationResults = this.targetFolder.GetUrl();
                if (this.itemActionOptions == ItemActionOptions.CreateNew)
                {
                    // On a base-type-1 list without reference matching, CreateNew becomes Update
                    // on the target folder itself, and isTopLevelItemsOnly is true because
                    // ReferenceOption is off. Every other CreateNew row takes its target from
                    // ResolveCreateTarget.
                    if (this.progressDocKITAPI.GetBaseType() == 1 && !this.managerObject.Metadata.ReferenceOption)
                    {
                        this.itemActionOptions = ItemActionOptions.Update;
                        isTopLevelItemsOnly = string.IsNullOrEmpty(this.referenceType) || !this.managerObject.Metadata.ReferenceOption;
                        sharepointUrlTemp_ = this.targetFolder;
                        sharepointRemoteObjectType = RequestManagement.RemoteObjectType.Folder;
                    }
                    else if (!this.ResolveCreateTarget(ref sharepointUrlTemp_, ref sharepointRemoteObjectType))
                    {
                        return false;
                    }
                }
                else if (string.IsNullOrEmpty(this.referenceType) || this.referenceType == u.to() || this.referenceType == u.afk() || !this.managerObject.Metadata.ReferenceOption)
                {
                    // Reached for a blank reference, a reference equal to u.to() or u.afk(), or
                    // ReferenceOption off. Only the blank and option-off cases limit processing to
                    // the top level, so the two folder-wide values walk the whole folder.
                    isTopLevelItemsOnly = string.IsNullOrEmpty(this.referenceType) || !this.managerObject.Metadata.ReferenceOption;
                    sharepointUrlTemp_ = this.targetFolder;
                    sharepointRemoteObjectType = RequestManagement.RemoteObjectType.Folder;
                }
                else
                {
                    // Searches the target folder for items whose searchColumn value equals
                    // referenceType; the ref parameter returns an object type.
                    mergedPathReferenceList = this.targetFolder.FindItems(searchColumn, this.referenceType, ref sharepointRemoteObjectType);
                    if (sharepointRemoteObjectType == RequestManagement.RemoteObjectType.None)
                    {
                        if (this.itemActionOptions == ItemActionOptions.UpdateOrCreate ||
                            this.itemActionOptions == ItemActionOptions.OverwriteItem ||
                            this.itemActionOptions == ItemActionOptions.OverwriteVersion ||
                            this.overwriteModifiedSettings)
                        {
                            // When the type comes back None, an update-or-create action, either
                            // overwrite action, or overwriteModifiedSettings turns the row into
                            // UpdateOrCreate and prepares a create target. Other actions keep type
                            // None, which ProcessTarget reports as result -702.
                            this.itemActionOptions = ItemActionOptions.UpdateOrCreate;
                            if (!this.ResolveCreateTarget(ref sharepointUrlTemp_, ref sharepointRemoteObjectType))
                            {
                                return false;
                            }
                        }
                        else
                        {
                            isTopLevelItemsOnly = true;
                        }
                    }
                    else
                    {
                        isTopLevelItemsOnly = true;
                    }
                }
            }
            // A null list means no search ran, so the single chosen target is processed. An empty
            // list also processes the chosen target, which after a miss is the create target or a
            // None type.
            if (mergedPathReferenceList != null)
            {
                if (mergedPathReferenceList.Count == 0)
                {
                    if (!ProcessTarget(folderObject, sharepointRemoteObjectType, sharepointUrlTemp_, isTopLevelItemsOnly))
                    {
                        return false;
                    }
                }
                else
                {
                    // Each match is processed with its own item and object type. An exception on
                    // one match is logged and the remaining matches still run, but a false from
                    // ProcessTarget ends the whole row.
                    foreach (RemoteSiteModel.LibraryFolder.__n170fc4542b4ec625ab159f61 progressDocKITInstance in mergedPathReferenceList)
                    {
                        try
                        {
                            sharepointUrlTemp_ = progressDocKITInstance.Item;
                            sharepointRemoteObjectType = progressDocKITInstance.ObjectType;
                            if (!ProcessTarget(folderObject, sharepointRemoteObjectType, sharepointUrlTemp_, isTopLevelItemsOnly))
                            {
                                return false;
                            }
                        }
                        catch (Exception ex)
                        {
                            DocKITLogManager.Instance().WriteToLog(u.ut(), u.aey(), ex.Message);
                        }
                    }
                }
            }
            else
            {
                if (!ProcessTarget(folderObject, sharepointRemoteObjectType, sharepointUrlTemp_, isTopLevelItemsOnly))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Runs the action on one target according to its object type and records updateResult.
        /// Folders and sites go through ProcessFolder; retrieved folders and sites go through
        /// ProcessRetrievedFolder and ProcessRetrievedSite. A None type writes a -702 result
        /// without changing updateResult. folderObject is used only as a local slot.
        /// </summary>
        private bool ProcessTarget(RemoteSiteModel.LibraryFolder folderObject, Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType sharepointRemoteObjectType, object targetPathInstance, bool isTopLevelItemsOnly)
        {
            bool fileProcessStatus = true;
            RemoteSiteModel.DocumentRecord retrievedFolder = null;
            RemoteSiteModel.ExportItem retrievedSite = null;
            try
            {
                if (sharepointRemoteObjectType == RequestManagement.RemoteObjectType.Folder || sharepointRemoteObjectType == RequestManagement.RemoteObjectType.Site)
                {
                    // A site is processed through its root folder.
                    folderObject = sharepointRemoteObjectType == RequestManagement.RemoteObjectType.Site ? this.progressDocKITAPI.GetRootFolder() : targetPathInstance as RemoteSiteModel.LibraryFolder;
                    // The third argument is true for every base type other than 1.
                    ProcessFolder(this.itemActionOptions, folderObject, (this.progressDocKITAPI.GetBaseType() != 1), isTopLevelItemsOnly);
                    // The checks run in this order, so a process that stopped reports
                    // CouldntContinue even when abortProcess is also set. A failing
                    // CheckApplicationHealth is recorded as InCompleteByEvalLimit.
                    if (!this.processInProgress)
                    { this.updateResult = UpdateResult.CouldntContinue; }
                    else if (this.abortProcess)
                    { this.updateResult = UpdateResult.InCompleteByCancellation; }
                    else if (!DocKITCoreAPI.CheckApplicationHealth())
                    { this.updateResult = UpdateResult.InCompleteByEvalLimit; }
                    else
                    { this.updateResult = UpdateResult.Complete; }
                    // targetFolder is reused by later rows through the sourceReferenceInstance
                    // cache, so only a folder that is not equal to it is disposed here.
                    if (!folderObject.Equals(this.targetFolder))
                    {
                        folderObject.Dispose();
                        folderObject = null;
                    }
                }
                else if (sharepointRemoteObjectType == RequestManagement.RemoteObjectType.RetrievedFolder)
                {
                    // Per-element progress starts over before a retrieved item is processed.
                    trackElementProgress = 1;
                    currentProgressValue = 0;
                    retrievedFolder = targetPathInstance as RemoteSiteModel.DocumentRecord;
                    ProcessRetrievedFolder(this.itemActionOptions, retrievedFolder);
                    if (!this.processInProgress)
                    { this.updateResult = UpdateResult.CouldntContinue; }
                    else if (this.abortProcess)
                    { this.updateResult = UpdateResult.InCompleteByCancellation; }
                    else if (!DocKITCoreAPI.CheckApplicationHealth())
                    { this.updateResult = UpdateResult.InCompleteByEvalLimit; }
                    else
                    { this.updateResult = UpdateResult.Complete; }
                    // Each retrieved item is disposed once it has been processed.
                    retrievedFolder.Dispose();
                    retrievedFolder = null;
                }
                else if (sharepointRemoteObjectType == RequestManagement.RemoteObjectType.RetrievedSite)
                {
                    trackElementProgress = 1;
                    currentProgressValue = 0;
                    retrievedSite = targetPathInstance as RemoteSiteModel.ExportItem;
                    ProcessRetrievedSite(this.itemActionOptions, retrievedSite);
                    if (!this.processInProgress)
                    { this.updateResult = UpdateResult.CouldntContinue; }
                    else if (this.abortProcess)
                    { this.updateResult = UpdateResult.InCompleteByCancellation; }
                    else if (!DocKITCoreAPI.CheckApplicationHealth())
                    { this.updateResult = UpdateResult.InCompleteByEvalLimit; }
                    else
                    { this.updateResult = UpdateResult.Complete; }
                    retrievedSite.Dispose();
                    retrievedSite = null;
                }
                else if (sharepointRemoteObjectType == RequestManagement.RemoteObjectType.None)
                {
                    this.resultCode = -702;
                    // With no connection or base type 1, the result uses the u.aff() and u.afg()
                    // texts; other base types use u.afh() and u.afi().
                    if (this.progressDocKITAPI == null || this.progressDocKITAPI.GetBaseType() == 1)
                    {
                        this.resultErrorCode = u.aff();
                        this.resultReason = u.afg();
                    }
                    else
                    {
                        this.resultErrorCode = u.afh();
                        this.resultReason = u.afi();
                    }
                    this.WriteResult();
                    this.UpdateProgress();
                }
                // Only cancellation and the health-check stop return false here. CouldntContinue
                // and Complete return true, so UpdateProcess still counts and logs the row.
                if (updateResult == UpdateResult.InCompleteByEvalLimit || updateResult == UpdateResult.InCompleteByCancellation)
                { return false; }
            }
            catch (Exception ex)
            {
                // Any exception fails this target and is logged under u.afj().
                fileProcessStatus = false;
                DocKITLogManager.Instance().WriteToLog(u.ut(), u.afj(), ex.Message);
            }
            return fileProcessStatus;
        }
    }
}
