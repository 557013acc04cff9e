/*
 * Exports a single remote object (a list, folder, file or list item) for one export configuration
 * and records the outcome in a status row and report files. ExportItem resolves CurrentUrl through
 * the configuration's web, picks a branch by object type, and hands the work to other ExportItem
 * and ExportDocument overloads. SearchAndExport does the same for search mode and can reuse an
 * object the caller already resolved. Both methods write a list row and XML report first, set
 * shared per-item fields, map the run's flags to exportResult and a status message, and then write
 * the summary row and report. CloseExport releases the stream, reports, configuration and
 * connections after a run, and the remaining helpers build a user name, shorten titles, load a
 * batch file and open a site to fetch an object.
 */
using Pelvera.SPListX;
using Pelvera.SPListX.Exporting.Model;
namespace ListExport
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Net;
    using System.Web.Services.Protocols;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting.UI;
    using Pelvera.Windows.Application;
    using Pelvera.Windows.Application.TaskManagementEngine;
    using Pelvera.SPListX.Exporting;
    using Pelvera.SPListX.Exporting.Model;
    using ExportModel;
    using ExportResources;

    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Returns Break only when the run ends at the evaluation limit or by cancellation, and
        /// None in every other case. Any exception is logged and also gives None, so the return
        /// value alone can't separate a failure from a normal finish.
        /// </summary>
        internal ProcessState ExportItem(string viewName)
        {
            try
            {
                // A row and the XML report are saved before anything is resolved, so the
                // configuration is recorded even if a later step throws.
                AddListRow(this.ExportConfig);
                SaveXmlReport();
                isRootItem = true;
                this.islastnone = false;
                // Shared export state is reset only when LastProcessedUrl is null or differs from
                // the configuration's URL, so repeated calls for the same URL keep what has built
                // up. islastnone records whether that reset happened, and the folder, file and
                // item branches later set it to true anyway.
                if (LastProcessedUrl == null || LastProcessedUrl != this.ExportConfig.GetUrl())
                {
                    ResetExportState();
                    this.islastnone = true;
                }

                string exportMode = ExportMode;
                // Only list, batch and search modes do any work. In any other mode the method goes
                // straight to the outcome mapping with exportResult as earlier code left it.
                if (exportMode == ExportStrings.ListExportMode() || exportMode == ExportStrings.BatchExportMode() || exportMode == ExportStrings.SearchExportMode())
                {
                    remotefilepath = ExportStrings.InitialStatusTitle();
                    searchStatus = ExportStrings.InitialStatusText();
                    ExportToFile();
                    RemoteObjectType objectType = RemoteObjectType.Unknown;
                    // objectType is filled by reference. It stays Unknown when nothing matches,
                    // and that case falls to the unsupported-object branch at the end of the
                    // chain.
                    object remoteObject = this.ExportConfig.GetWeb().GetObjectByUrl(CurrentUrl, ref objectType);
                    TaskRunnerEventSource.SetBusyState(false);

                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.ExportItemMethodName(), objectType.ToString());
                    if (objectType == RemoteObjectType.List)
                    {
                        // Clears the entry-kind flags and directories. TotalWeight 1 and
                        // CompletedWeight 0 let the nested export report progress from zero for
                        // this object.
                        _isFolderEntry = false;
                        _isFileEntry = false;
                        _isListItemEntry = false;
                        SourceDirectory = "";
                        TargetDirectory = "";
                        TotalWeight = 1D;
                        CompletedWeight = 0D;
                        DocumentEntry objList = (DocumentEntry)remoteObject;
                        CurrentUrl = objList.GetUrl();
                        objectTypeLabel = ExportStrings.ListObjectLabel();
                        IsFileExport = true;
                        exportpath = DestinationPath;
                        // When ShouldExportList rejects the configuration, the else branch writes
                        // a filtered-out row with all four sizes set to zero instead of exporting.
                        if (ShouldExportList(ExportConfig))
                        {
                            // The relative path drops the root URL and the one separator after it.
                            // For example, a root URL of 20 characters and an object URL of 35
                            // leave 14 characters. When CurrentUrl is no longer than the root URL,
                            // the relative path is empty.
                            ExportItem(CurrentUrl.Substring(Math.Min(CurrentUrl.Length, this.ExportConfig.GetWeb().GetRootUrl().Length + 1)), DestinationPath, ExportSettings.FolderOptions.CreateRootFolder, 1.0D, remoteObject, viewName, false);
                        }
                        else
                        {
                            currentlyprocesseditem = this.ExportConfig.GetUrl();
                            currentExportPath = "";
                            // isRootItem false here makes the final message Skipped rather than
                            // Completed when there are no errors.
                            isRootItem = false;
                            lastResponse = ExportStrings.FilteredOutMessage();
                            WriteCompletedItem();
                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                        }

                        // The checks run in order and the first match wins. For example, a run
                        // with RetryAllowed false ends as CouldntContinue even if IsRunning is
                        // true or the evaluation limit is reached. The same chain follows every
                        // branch below.
                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.Folder)
                    {
                        // The folder branch also sets islastnone to true, so the nested export
                        // sees a fresh start.
                        _isFolderEntry = true;
                        this.islastnone = true;
                        TotalWeight = 1D;
                        CompletedWeight = 0D;
                        ExportBatch objFolder = (ExportBatch)remoteObject;
                        CurrentUrl = objFolder.GetUrl();
                        objectTypeLabel = ExportStrings.FolderObjectLabel();
                        IsFileExport = true;

                        // With exactly one folder metadata rule, ExportIfRuleSatisfied is forced
                        // to true. This changes the shared settings object, so the change stays in
                        // place for later calls.
                        if (ExportSettings.FolderMetadataRules.Count == 1)
                        {
                            ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (ShouldExportList(ExportConfig))
                        {
                            // Counts the folder and flushes status to file. It then writes one
                            // audit entry with the begin, record and end calls in that order,
                            // before the nested export runs.
                            foldersexported++;
                            ExportToFile();
                            ExportTracking.ExportAudit.BeginEntry();
                            ExportTracking.ExportAudit.RecordExport(listID, ExportMode, ExportSettings.GetTaskName());
                            ExportTracking.ExportAudit.EndEntry();
                            // Passes the folder's path relative to the root URL, found by dropping
                            // the root URL and one separator. The final argument is true here,
                            // where the list branch passes false.
                            ExportItem(CurrentUrl.Substring(this.ExportConfig.GetWeb().GetRootUrl().Length + 1), DestinationPath, ExportSettings.FolderOptions.CreateRootFolder, 1.0D, remoteObject, viewName, true);
                        }
                        else
                        {
                            currentlyprocesseditem = this.ExportConfig.GetUrl();
                            currentExportPath = "";
                            isRootItem = false;
                            lastResponse = ExportStrings.FilteredOutMessage();
                            WriteCompletedItem();
                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                        }

                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.File)
                    {
                        // A single file, so isSingleItem is set. The file's hash is kept as text
                        // and passed to ExportDocument later.
                        _isFileEntry = true;
                        this.islastnone = true;
                        AttachmentItem objFile = (AttachmentItem)remoteObject;
                        CurrentUrl = objFile.GetUrl();
                        hash = objFile.GetHash().ToString();
                        IsFileExport = true;
                        isSingleItem = true;
                        // If the file's properties hold the content type id key, its value goes
                        // into SavedPath. If not, SavedPath keeps whatever an earlier call left,
                        // and that value is still passed on.
                        if (objFile.GetProperties().ContainsKey(ExportStrings.ContentTypeIdKey()))
                        {
                            SavedPath = objFile.GetProperties()[ExportStrings.ContentTypeIdKey()].ToString();
                        }

                        // The title is the text after the last path separator. If no separator
                        // occurs, LastIndexOf returns -1 and the whole URL is kept.
                        string filetitle = CurrentUrl.Substring(CurrentUrl.LastIndexOf(ExportStrings.PathSeparator()) + 1);
                        filetitle = TrimFileName(filetitle);
                        // fileexportpath is only stored in currentExportPath for status rows. The
                        // export itself gets DestinationPath and the title as separate arguments.
                        string fileexportpath = DestinationPath + ExportStrings.PathSeparator() + filetitle;
                        TotalWeight = 1D;
                        CompletedWeight = 0D;

                        // Creating export path directory if it does not exist ' 
                        if (!DirectoryHelper.Exists(DestinationPath))
                        {
                            DirectoryHelper.Create(DestinationPath);
                        }

                        // ListRootUrl is set to the file URL itself, so the rows written by
                        // AddOrUpdateItem are keyed on it. The per-item status fields are cleared
                        // so values from an earlier item don't carry into this row.
                        ListRootUrl = CurrentUrl;
                        currentlyprocesseditem = this.ExportConfig.GetUrl();
                        currentExportPath = fileexportpath;
                        cloudsearchitemcode = 0;
                        statusDetail = "";
                        version = "";
                        lastResponse = "";
                        ViewName = viewName;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        // When buffering is off, nothing is exported and no row is written for the
                        // file, but the outcome chain below still runs and can report Complete.
                        if (IsBufferingEnabled)
                        {
                            if (ShouldExportList(ExportConfig))
                            {
                                ExportDocument(DestinationPath, filetitle, hash, SavedPath, 1.0D, remoteObject, Guid.Empty, string.Empty);
                            }
                            else
                            {
                                isRootItem = false;
                                currentExportPath = "";
                                lastResponse = ExportStrings.FilteredOutMessage();
                                WriteCompletedItem();
                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                            }
                        }

                        remoteObject = null;
                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.ListItem)
                    {
                        // Same steps as the file branch, except that the item's own hash and
                        // version go to the eight-argument ExportItem overload and SavedPath is
                        // not touched.
                        _isListItemEntry = true;
                        this.islastnone = true;
                        ExportJob objitem = (ExportJob)remoteObject;
                        CurrentUrl = objitem.GetUrl();
                        string itemHash = objitem.GetHash().ToString();
                        string itemVersion = objitem.GetVersion();
                        isSingleItem = true;
                        string itemtitle = CurrentUrl.Substring(CurrentUrl.LastIndexOf(ExportStrings.PathSeparator()) + 1);
                        itemtitle = TrimFileName(itemtitle);
                        string fileexportpath = DestinationPath + ExportStrings.PathSeparator() + itemtitle;
                        TotalWeight = 1D;
                        CompletedWeight = 0D;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (!DirectoryHelper.Exists(DestinationPath))
                        {
                            DirectoryHelper.Create(DestinationPath);
                        }

                        ListRootUrl = CurrentUrl;
                        currentlyprocesseditem = this.ExportConfig.GetUrl();
                        currentExportPath = fileexportpath;
                        cloudsearchitemcode = 0;
                        statusDetail = "";
                        version = "";
                        lastResponse = "";
                        ViewName = viewName;
                        if (IsBufferingEnabled)
                        {
                            if (ShouldExportList(ExportConfig))
                            {
                                ExportItem(DestinationPath, itemtitle, itemVersion, itemHash, 1.0D, remoteObject, false, Guid.Empty);
                            }
                            else
                            {
                                isRootItem = false;
                                currentExportPath = "";
                                lastResponse = ExportStrings.FilteredOutMessage();
                                WriteCompletedItem();
                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                            }
                        }

                        remoteObject = null;
                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (ExportSettings.GetExportMode() != ExportStrings.SearchExportMode())
                    {
                        cloudsearchitemcode = -3;
                        lastResponse = ExportStrings.UnsupportedObjectMessage();
                        WriteCompletedItem();
                        AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                    }
                }

                TaskRunnerEventSource.SetBusyState(false);
                // For a finished run, errors win over skipping and skipping wins over plain
                // completion. For example, errorCount 2 gives the completed-with-errors message
                // even when isRootItem is false.
                if (this.exportResult == ExportResult.Complete || this.exportResult == ExportResult.CompleteWithSuccess)
                {
                    if (errorCount > 0)
                    {
                        lastResponse = ExportStrings.CompletedWithErrorsMessage();
                    }
                    else if (!isRootItem)
                    {
                        lastResponse = ExportStrings.SkippedMessage();
                    }
                    else
                    {
                        lastResponse = ExportStrings.CompletedMessage();
                    }

                    // When statusDetail contains the partial-result marker and there were errors,
                    // the message goes back to Completed and the result is set to Complete. This
                    // overrides the error message chosen just above.
                    if (statusDetail.Contains(ExportStrings.PartialResultMarker()) && errorCount > 0)
                    {
                        lastResponse = ExportStrings.CompletedMessage();
                        this.exportResult = ExportResult.Complete;
                    }
                }
                else if (this.exportResult == ExportResult.CouldntContinue)
                {
                    lastResponse = ExportStrings.CompletedWithErrorsMessage();
                }
                else if (this.exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    lastResponse = ExportStrings.EvalLimitMessage();
                }
                else if (this.exportResult == ExportResult.InCompleteByCancellation)
                {
                    lastResponse = ExportStrings.CancelledMessage();
                }

                // Progress is set to 100, and status, summary row and report are written in that
                // order on every path that doesn't throw.
                progressPercent = 100;
                ExportToFile();
                WriteSummaryRow();
                SaveReport();
                // Only the evaluation-limit and cancellation outcomes tell the caller to stop.
                // CouldntContinue still returns None.
                if (this.exportResult == ExportResult.InCompleteByEvalLimit || this.exportResult == ExportResult.InCompleteByCancellation)
                {
                    return ProcessState.Break;
                }
            }
            catch (Exception exc)
            {
                // An exception skips every step after the point where it was thrown, including the
                // final summary and report writes.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.ExportItemMethodName(), exc.Message);
            }

            return ProcessState.None;
        }

        /// <summary>
        /// Search-mode counterpart of ExportItem. The caller may pass an object it already
        /// resolved; only an Unknown type makes the method resolve CurrentUrl itself. Lists and
        /// folders are exported here only when search enumeration is at folder level.
        /// </summary>
        internal ProcessState SearchAndExport(string viewName, RemoteObjectType objectType, object remoteObject)
        {
            try
            {
                AddListRow(this.ExportConfig);
                SaveXmlReport();
                isRootItem = true;
                if (LastProcessedUrl == null || LastProcessedUrl != this.ExportConfig.GetUrl())
                {
                    ResetExportState();
                }

                string exportMode = ExportMode;
                if (exportMode == ExportStrings.SearchExportMode())
                {
                    // Fills the search row's fields before the object is known (item counter 1,
                    // export path set to the destination, version and id set to the not-available
                    // text) and flushes them to file.
                    remotefilepath = ExportStrings.InitialStatusTitle();
                    searchStatus = ExportStrings.InitialStatusText();
                    ListRootUrl = CurrentUrl;
                    currentlyprocesseditem = CurrentUrl;
                    searchKeyword = "";
                    searchItemType = ExportStrings.SearchItemTypeText();
                    itemCounter = 1;
                    currentExportPath = DestinationPath;
                    cloudsearchitemversion = ExportStrings.NotAvailableText();
                    itemid = ExportStrings.NotAvailableText();
                    ExportToFile();
                    if (objectType == RemoteObjectType.Unknown)
                    {
                        remoteObject = this.ExportConfig.GetWeb().GetObjectByUrl(CurrentUrl, ref objectType);
                    }

                    TaskRunnerEventSource.SetBusyState(false);
                    // The primary scope label is used when enumeration is Folder or the type's
                    // numeric value is below List's, which depends on the enum's declared order.
                    // The file and list item branches set the primary label again anyway.
                    if (ExportSettings.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Folder || (int)objectType < (int)RemoteObjectType.List)
                    {
                        remotesearchtermslist = ExportStrings.PrimaryScopeLabel();
                    }
                    else
                    {
                        remotesearchtermslist = ExportStrings.SecondaryScopeLabel();
                    }

                    if (objectType == RemoteObjectType.Unknown)
                    {
                        // When isitemvalid is false, a not-found row with code -700 and item
                        // counter 0 is written, and the summary and report are saved at once. The
                        // common tail later writes the summary and report a second time.
                        if (!isitemvalid)
                        {
                            cloudsearchitemcode = -700;
                            itemCounter = 0;
                            lastResponse = ExportStrings.ObjectNotFoundMessage();
                            statusDetail = ExportStrings.ObjectNotFoundDetail();
                            WriteCompletedItem();
                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                            WriteSummaryRow();
                            SaveReport();
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.SearchAndExportMethodName(), new object[] { objectType.ToString(), CurrentUrl });
                        }
                    }
                    else if (objectType == RemoteObjectType.List && ExportSettings.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Folder)
                    {
                        TotalWeight = 1D;
                        CompletedWeight = 0D;
                        DocumentEntry objList = (DocumentEntry)remoteObject;
                        CurrentUrl = objList.GetUrl();
                        if (ShouldExportList(ExportConfig))
                        {
                            ExportItem(CurrentUrl.Substring(Math.Min(CurrentUrl.Length, this.ExportConfig.GetWeb().GetRootUrl().Length + 1)), DestinationPath, ExportSettings.FolderOptions.CreateRootFolder, 1.0D, remoteObject, viewName, false);
                        }
                        else
                        {
                            currentlyprocesseditem = this.ExportConfig.GetUrl();
                            currentExportPath = "";
                            isRootItem = false;
                            lastResponse = ExportStrings.FilteredOutMessage();
                            WriteCompletedItem();
                            AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                        }

                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.Folder && ExportSettings.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.Folder)
                    {
                        // Same as ExportItem's folder branch, except that it neither counts the
                        // folder nor flushes status first.
                        TotalWeight = 1D;
                        CompletedWeight = 0D;
                        ExportBatch objFolder = (ExportBatch)remoteObject;
                        CurrentUrl = objFolder.GetUrl();

                        if (ExportSettings.FolderMetadataRules.Count == 1)
                        {
                            ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (ShouldExportList(ExportConfig))
                        {
                            ExportTracking.ExportAudit.BeginEntry();
                            ExportTracking.ExportAudit.RecordExport(listID, ExportMode, ExportSettings.GetTaskName());
                            ExportTracking.ExportAudit.EndEntry();
                            ExportItem(CurrentUrl.Substring(this.ExportConfig.GetWeb().GetRootUrl().Length + 1), DestinationPath, ExportSettings.FolderOptions.CreateRootFolder, 1.0D, remoteObject, viewName, true);
                        }
                        else
                        {
                            // The filtered-out folder case writes a completed row but doesn't call
                            // AddOrUpdateItem, unlike the other filtered-out paths.
                            currentlyprocesseditem = this.ExportConfig.GetUrl();
                            currentExportPath = "";
                            isRootItem = false;
                            lastResponse = ExportStrings.FilteredOutMessage();
                            WriteCompletedItem();
                        }

                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.File)
                    {
                        // In search mode the file is exported with a null hash, and ViewName isn't
                        // set. SavedPath is passed as earlier calls left it, because this branch
                        // never reads the file's properties.
                        remotesearchtermslist = ExportStrings.PrimaryScopeLabel();
                        AttachmentItem objFile = (AttachmentItem)remoteObject;
                        CurrentUrl = objFile.GetUrl();
                        isSingleItem = true;
                        string filetitle = CurrentUrl.Substring(CurrentUrl.LastIndexOf(ExportStrings.PathSeparator()) + 1);
                        filetitle = TrimFileName(filetitle);
                        string fileexportpath = DestinationPath + ExportStrings.PathSeparator() + filetitle;
                        TotalWeight = 1D;
                        CompletedWeight = 0D;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        // Creating export path directory if it does not exist ' 
                        if (!DirectoryHelper.Exists(DestinationPath))
                        {
                            DirectoryHelper.Create(DestinationPath);
                        }

                        ListRootUrl = CurrentUrl;
                        currentlyprocesseditem = this.ExportConfig.GetUrl();
                        currentExportPath = fileexportpath;
                        cloudsearchitemcode = 0;
                        statusDetail = "";
                        version = "";
                        lastResponse = "";
                        if (IsBufferingEnabled)
                        {
                            if (ShouldExportList(ExportConfig))
                            {
                                ExportDocument(DestinationPath, filetitle, null, SavedPath, 1.0D, remoteObject, Guid.Empty, string.Empty);
                            }
                            else
                            {
                                isRootItem = false;
                                currentExportPath = "";
                                lastResponse = ExportStrings.FilteredOutMessage();
                                WriteCompletedItem();
                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                            }
                        }

                        remoteObject = null;
                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                    else if (objectType == RemoteObjectType.ListItem)
                    {
                        // In search mode the item's version and hash aren't read, so the overload
                        // gets null for both.
                        remotesearchtermslist = ExportStrings.PrimaryScopeLabel();
                        ExportJob objitem = (ExportJob)remoteObject;
                        CurrentUrl = objitem.GetUrl();
                        isSingleItem = true;
                        string itemtitle = CurrentUrl.Substring(CurrentUrl.LastIndexOf(ExportStrings.PathSeparator()) + 1);
                        itemtitle = TrimFileName(itemtitle);
                        string fileexportpath = DestinationPath + ExportStrings.PathSeparator() + itemtitle;
                        TotalWeight = 1D;
                        CompletedWeight = 0D;

                        if (ExportSettings.ItemMetadataRules.Count == 1)
                        {
                            ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
                        }

                        if (!DirectoryHelper.Exists(DestinationPath))
                        {
                            DirectoryHelper.Create(DestinationPath);
                        }

                        ListRootUrl = CurrentUrl;
                        currentlyprocesseditem = this.ExportConfig.GetUrl();
                        currentExportPath = fileexportpath;
                        cloudsearchitemcode = 0;
                        statusDetail = "";
                        version = "";
                        lastResponse = "";
                        if (IsBufferingEnabled)
                        {
                            if (ShouldExportList(ExportConfig))
                            {
                                ExportItem(DestinationPath, itemtitle, null, null, 1.0D, remoteObject, false, Guid.Empty);
                            }
                            else
                            {
                                isRootItem = false;
                                currentExportPath = "";
                                lastResponse = ExportStrings.FilteredOutMessage();
                                WriteCompletedItem();
                                AddOrUpdateItem(ListRootUrl, currentExportPath, 0D, 0D, 0D, 0D);
                            }
                        }

                        remoteObject = null;
                        if (!RetryAllowed)
                        {
                            this.exportResult = ExportResult.CouldntContinue;
                        }
                        else if (IsRunning)
                        {
                            this.exportResult = ExportResult.InCompleteByCancellation;
                        }
                        else if (!ExportTracking.UsageStatistics.IsEvalModeExportAllowed())
                        {
                            this.exportResult = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            this.exportResult = ExportResult.Complete;
                        }
                    }
                }

                // Field activity is written before the outcome mapping. Unlike ExportItem, there
                // is no partial-result override after the messages are chosen.
                WriteFieldActivity();
                TaskRunnerEventSource.SetBusyState(false);
                if (this.exportResult == ExportResult.Complete || this.exportResult == ExportResult.CompleteWithSuccess)
                {
                    if (errorCount > 0)
                    {
                        lastResponse = ExportStrings.CompletedWithErrorsMessage();
                    }
                    else if (!isRootItem)
                    {
                        lastResponse = ExportStrings.SkippedMessage();
                    }
                    else
                    {
                        lastResponse = ExportStrings.CompletedMessage();
                    }
                }
                else if (this.exportResult == ExportResult.CouldntContinue)
                {
                    lastResponse = ExportStrings.CompletedWithErrorsMessage();
                }
                else if (this.exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    lastResponse = ExportStrings.EvalLimitMessage();
                }
                else if (this.exportResult == ExportResult.InCompleteByCancellation)
                {
                    lastResponse = ExportStrings.CancelledMessage();
                }

                progressPercent = 100;
                ExportToFile();
                WriteSummaryRow();
                SaveReport();
                if (this.exportResult == ExportResult.InCompleteByEvalLimit || this.exportResult == ExportResult.InCompleteByCancellation)
                {
                    return ProcessState.Break;
                }
            }
            catch (Exception exc)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.SearchAndExportMethodName(), exc.Message);
            }

            return ProcessState.None;
        }

        /// <summary>
        /// Tears down a run in this order: the file stream and item table, the file-table and item
        /// reports, the configuration, the progress reporter and the throttle. It then closes one
        /// item-source connection and finally downgrades a Complete result that had failures. An
        /// exception in the first block skips the rest of that block, but the connection step and
        /// the downgrade still run.
        /// </summary>
        internal override void CloseExport()
        {
            try
            {
                if (this.fileStream != null)
                {
                    // flag turns false only when closing the stream or table throws. The finally
                    // block then writes a row, the XML report, the summary and the report, so the
                    // close error, which was added to Prefix, is recorded.
                    bool flag = true;
                    try
                    {
                        // The intermediate table text, view list and search terms are reset before
                        // the stream is closed, so a later run starts with empty collections.
                        intermediateTable = "";
                        ViewList = new List<ListViewInformation>();
                        searchTerms = new List<string>();

                        this.fileStream.Close();
                        // The stream and table are set to null after closing, so a second call
                        // skips this block because fileStream is null.
                        this.fileStream = null;

                        if (this.ItemTable != null)
                        {
                            this.ItemTable.Clear();
                            this.ItemTable.Dispose();
                            this.ItemTable = null;
                        }
                    }
                    catch (Exception exc)
                    {
                        flag = false;
                        Prefix = AppendPathSegment(Prefix, ExportStrings.CloseStreamErrorPrefix() + exc.Message);
                        failureCount++;
                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.BaseExporterClassName(), ExportStrings.CloseStreamMethodName(), exc.Message);
                    }
                    finally
                    {
                        if (!flag)
                        {
                            AddListRow(this.ExportConfig);
                            SaveXmlReport();
                            WriteSummaryRow();
                            SaveReport();
                        }
                    }
                }

                // Each report is written only if its object exists, so a run that never created a
                // workbook or item report skips it.
                if (this.reportWorkbook != null)
                {
                    WriteFileTableReport(this.reportFileName, this.reportSheetName);
                }

                if (this.itemReport != null)
                {
                    WriteItemReport();
                }

                if (this.ExportConfig != null)
                {
                    // The configuration is disposed and set to null. Any later use of ExportConfig
                    // on this instance needs a new configuration.
                    this.ExportConfig.Dispose();
                    this.ExportConfig = null;
                }

                if (this.ProgressReporter != null)
                {
                    this.ProgressReporter.Stop();
                }

                if (this.Throttle != null)
                {
                    this.Throttle.Release();
                }
            }
            catch (Exception exc2)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.BaseExporterClassName(), ExportStrings.CloseExportMethodName(), new object[] { ExportStrings.CloseExportErrorContext(), exc2.Message });
            }

            try
            {
                // ExportItems is closed unless IncludeFolders is true and the mode is list mode.
                // That excluded case reaches the else branch, which closes SearchItems when the
                // mode differs from search mode or search isn't in browse mode.
                if (!this.IncludeFolders || this.ExportMode != ExportStrings.ListExportMode())
                {
                    ExportSettings.ExportItems.CloseConnection();
                }
                else if (!this.IncludeFolders || this.ExportMode != ExportStrings.SearchExportMode() || ExportSettings.SearchOptions.SearchBy != Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode)
                {
                    ExportSettings.SearchItems.CloseConnection();
                }
            }
            catch (Exception exc3)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.BaseExporterClassName(), ExportStrings.CloseExportMethodName(), exc3.Message);
            }

            // failureCount includes close errors and batch-load errors, so any of them turns a
            // Complete result into Incomplete.
            if (this.exportResult == ExportResult.Complete && this.failureCount > 0)
            {
                this.exportResult = ExportResult.Incomplete;
            }
        }

        /// <summary>
        /// Sets cancelRequested before asking the filter to stop, so the flag is already set even
        /// if that call throws. The method returns false on every path.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                this.cancelRequested = true;
                this.ExportFilter.CancelTaskExecution(false);
            }
            catch (Exception exc)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, exc.Message);
            }

            return false;
        }

        private string GetCredentialUser(System.Net.ICredentials icExternal)
        {
            // The default name is the forms user name for FBA sites. Otherwise it is the process's
            // Windows domain and user joined by the domain separator.
            string userName = string.Empty;
            if (this.ExportSettings.SourceSite.Provider == StsProvider.FBA)
            {
                userName = ExportStrings.FormsUserName();
            }
            else
            {
                userName = Environment.UserDomainName + ExportStrings.DomainSeparator() + Environment.UserName;
            }

            try
            {
                if (icExternal != null)
                {
                    // The cast throws for credential types other than NetworkCredential. That
                    // exception is caught and logged, and the default name is kept.
                    System.Net.NetworkCredential userLogin = (NetworkCredential)icExternal;

                    // if domain and username are available then, prepare using domain username ' 
                    if (!string.IsNullOrEmpty(userLogin.Domain) && !string.IsNullOrEmpty(userLogin.UserName))
                    {
                        userName = userLogin.Domain + ExportStrings.DomainSeparator() + userLogin.UserName;
                    }
                    else if (!string.IsNullOrEmpty(userLogin.UserName) && userLogin.UserName.Contains(ExportStrings.EmailSeparator()))
                    {
                        // or use email address ' 
                        userName = userLogin.UserName;
                    }
                    else if (!string.IsNullOrEmpty(userLogin.UserName))
                    {
                        userName = userLogin.UserName;
                    }
                }
            }
            catch (Exception exc)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.GetCredentialUserMethodName(), exc.Message);
            }

            return userName;
        }

        private string TrimFileName(string title)
        {
            // Splits off the extension at the last extension separator. The IndexOf check only
            // tests whether the separator occurs at all.
            string itemtitle = title;
            string fileextension = "";
            if (itemtitle.IndexOf(ExportStrings.ExtensionSeparator()) >= 0)
            {
                fileextension = itemtitle.Substring(itemtitle.LastIndexOf(ExportStrings.ExtensionSeparator()));
                itemtitle = itemtitle.Substring(0, itemtitle.LastIndexOf(ExportStrings.ExtensionSeparator()));
            }

            // The stem is cut to MaxRetries minus the extension length. For example, a
            // 12-character stem with a 5-character extension and MaxRetries 10 keeps 5 characters
            // of the stem. If the limit works out to zero or less, Truncate leaves the stem whole.
            if (this.truncateByPathLength)
            {
                itemtitle = Truncate(itemtitle, this.MaxRetries - fileextension.Length);
            }

            // Removing space in begin and end of string ' 
            itemtitle = itemtitle.Trim() + fileextension;
            return itemtitle.Trim();
        }

        /// <summary>
        /// Like TrimFileName but without extension handling: the value is cut to RetryDelay
        /// characters only when CustomFolderNameCharacterRestrictLimit is set, then trimmed.
        /// </summary>
        private string TrimValue(string title)
        {
            string itemtitle = title;
            if (this.CustomFolderNameCharacterRestrictLimit)
            {
                itemtitle = Truncate(itemtitle, this.RetryDelay);
            }

            return itemtitle.Trim();
        }

        /// <summary>
        /// Returns the first maxLength characters, or the text unchanged when it already fits or
        /// when maxLength is zero or negative. For example, ("abcdef", 4) gives "abcd" and ("abc",
        /// 0) gives "abc".
        /// </summary>
        private string Truncate(string text, int maxLength)
        {
            if (text.Length <= maxLength || maxLength <= 0)
            {
                return text;
            }

            return text.Substring(0, maxLength);
        }

        /// <summary>
        /// Fills batchEntries through the out argument and leaves a status message in Separator. It
        /// returns true only when LoadBatch succeeds.
        /// </summary>
        private bool LoadBatchFile()
        {
            try
            {
                if (this.ExportSettings.ExportItems.LoadBatch(this.ExportSettings.BatchOptions.BatchFileName, this.ExportSettings.BatchOptions.BatchSheetName, out batchEntries))
                {
                    Separator = ExportStrings.BatchLoadedMessage();
                    return true;
                }
                else
                {
                    Separator = ExportStrings.BatchLoadFailedMessage();
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.LoadBatchFileMethodName(), ExportStrings.BatchLoadFailedLogText());
                }
            }
            catch (Exception exc)
            {
                // An exception counts as a failure, which CloseExport later uses to downgrade a
                // Complete result. The message reports a missing file if the batch file doesn't
                // exist, and the exception text otherwise.
                failureCount++;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.LoadBatchFileErrorMethodName(), exc.Message);
                if (!System.IO.File.Exists(this.ExportSettings.BatchOptions.BatchFileName))
                {
                    Separator = ExportStrings.BatchFileMissingMessage();
                }
                else
                {
                    Separator = exc.Message.Trim();
                }
            }

            return false;
        }

        /// <summary>
        /// Opens the site at url into ExportLicense unless one is already held, points its mirror
        /// store at a folder under mirrorRoot, and then resolves the object according to siteMode.
        /// The finally block disposes and clears ExportLicense on every path, so each call opens
        /// the site again.
        /// </summary>
        private object FetchRemoteObject(string url, ExportRequests.RequestManager requestManager, ref RemoteObjectType objectType)
        {
            object remoteObject = null;
            try
            {
                // objectType is reset to Unknown first, so any failure below returns null with
                // type Unknown.
                objectType = RemoteObjectType.Unknown;
                string openMessage = string.Empty;

                if (this.ExportLicense == null)
                {
                    this.ExportLicense = requestManager.OpenSite(url, ref openMessage, null);
                }

                try
                {
                    // The mirror folder is named after the text following the last separator of
                    // the site's root URL, trimmed and passed through SanitizeFileName, and it is
                    // created if missing. An error here is logged and the lookup still goes ahead.
                    string s = this.ExportLicense.GetRootUrl().Substring(this.ExportLicense.GetRootUrl().LastIndexOf(ExportStrings.PathSeparator()) + 1).Trim();
                    s = SanitizeFileName(s);
                    var mirrorPath = System.IO.Path.Combine(mirrorRoot, s);
                    if (!Directory.Exists(mirrorPath))
                    {
                        Directory.CreateDirectory(mirrorPath);
                    }

                    this.ExportLicense.SetMirrorStore(string.Format(ExportStrings.MirrorStoreFormat(), mirrorPath, ExportStrings.MirrorStoreSuffix()));
                }
                catch (Exception exc)
                {
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterClassName(), ExportStrings.FetchRemoteObjectMethodName(), new object[] { ExportStrings.MirrorStoreErrorContext(), exc.Message });
                }

                // With siteMode 128, a list is looked up by id first, then by title. Failing both,
                // it is looked up by URL, with the request manager's root web as a fallback when
                // the site returns null.
                if (this.siteMode == 128)
                {
                    if (!string.IsNullOrEmpty(this.listIdText))
                    {
                        remoteObject = this.ExportLicense.GetListById(this.listIdText);
                        objectType = RemoteObjectType.List;
                    }
                    else if (!string.IsNullOrEmpty(this.listTitleText))
                    {
                        remoteObject = this.ExportLicense.GetListByTitle(this.listTitleText);
                        objectType = RemoteObjectType.List;
                    }
                    else
                    {
                        remoteObject = this.ExportLicense.GetObjectByUrl(url, ref objectType);
                        if (remoteObject == null)
                        {
                            remoteObject = requestManager.GetRootWeb().GetObjectByUrl(url, ref objectType);
                        }
                    }
                }
                else if (this.siteMode == 0 || this.siteMode == 256 || this.siteMode == 512 || this.siteMode == 1024)
                {
                    remoteObject = this.ExportLicense.GetObjectByUrl(url, ref objectType);

                    if (remoteObject == null)
                    {
                        remoteObject = requestManager.GetRootWeb().GetObjectByUrl(url, ref objectType);
                    }
                }
                else
                {
                    // Any other siteMode returns the opened site itself as a SiteCollection. The
                    // finally block disposes that same object before it is returned.
                    remoteObject = this.ExportLicense;
                    objectType = RemoteObjectType.SiteCollection;
                }
            }
            catch (SoapException soapExc)
            {
                // A SOAP fault stores the inner text of its detail in statusDetail. Other
                // exceptions store their message there. In both cases the method returns whatever
                // remoteObject held when the exception was thrown.
                this.statusDetail = soapExc.Detail.InnerText;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.RemoteObjectClassName(), ExportStrings.FetchRemoteObjectMethodName(), new object[] { url, this.statusDetail, soapExc.Message });
            }
            catch (Exception exc2)
            {
                this.statusDetail = exc2.Message;
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.RemoteObjectClassName(), ExportStrings.FetchRemoteObjectMethodName(), new object[] { url, exc2.Message });
            }
            finally
            {
                if (this.ExportLicense != null)
                {
                    this.ExportLicense.Dispose();
                    this.ExportLicense = null;
                }
            }

            return remoteObject;
        }
    }
}
