/*
 * Creates the local folder that mirrors one list folder item, as one task in a larger export run.
 * The base class drives the calls: InitializeAsync loads the source item and its keys,
 * CanExportAsync applies the skip rules, ExportItemAsync calls PrepareAsync when content export is
 * on, and PrepareAsync builds TargetPath and hands off to ExecuteAsync. ExecuteAsync runs
 * CreateTargetFolder on a pool thread. Each step writes its outcome into ResultInfo and
 * RecordData, where Revision 1 means in progress or done, 0 means skipped and -1 means failed.
 * Shared counters on Connection and Settings are raised with Interlocked because several tasks
 * update them.
 */
using System;
using System.Linq;
using Pelvera.SPListX;
using ExportTasks;
using App.Resources;
using FileSystem;

namespace ExportTasks
{
    internal sealed partial class ItemExporter5 : ExportTaskBase
    {
        /// <summary>
        /// TargetPath starts empty and is only filled by PrepareAsync, so a task that returns early
        /// from PrepareAsync never creates a folder.
        /// </summary>
        internal ItemExporter5(ExportApi.ExportFile context, SharePointListExporter exporter, string path, ItemExporter6 settings, ExportApi.IListItem listItem) : base(context, exporter, path, settings, listItem)
        {
            TargetPath = string.Empty;
        }

        /// <summary>
        /// Errors here are recorded on the result and logged, not rethrown, so the base class still
        /// goes on to call CanExportAsync, which reads FileKey again.
        /// </summary>
        protected override async System.Threading.Tasks.Task InitializeAsync()
        {
            try
            {
                this.ResultInfo.Revision = 1;
                this.RecordData.Revision = 1;
                // Destination stays at SourceKey unless CreateTargetFolder later replaces it with
                // the real target path.
                this.Destination = this.SourceKey;
                SourceItem = await ListItem.GetExportItemAsync();
                // An empty key marks the item failed and counts an error, but execution continues
                // so the remaining fields are still set.
                FileKey = Converters.UrlHelper.BuildKey(this.SourceItem.GetServerRelativeUrl());
                if (string.IsNullOrEmpty(FileKey))
                {
                    this.ResultInfo.Revision = (-1);
                    this.RecordData.Revision = (-1);
                    System.Threading.Interlocked.Increment(ref this.Connection.Statistics.ErrorCount);
                }
                SourceAddress = Converters.UrlHelper.BuildKey(new System.Uri(ListItem.GetParentList().GetWeb().GetUrl()), SourceItem.GetServerRelativeUrl());
                CurrentItemName = SourceItem.GetName();
                LogGuid = SourceItem.GetUniqueId();
                Author = StringTable.DecodeAt17742Len6();
                // ItemTotal counts every item that reaches this point, including one whose key
                // turned out empty just above.
                System.Threading.Interlocked.Increment(ref this.Settings.ItemDataRecord.ItemTotal);
                this.HasChanges = true;
            }
            catch (System.Exception ex)
            {
                // LogGuid may still be unset if the failure happened before the unique id was
                // read.
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = StringTable.ReadText370();
                this.ResultInfo.ErrorMessage = ex.Message;
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText332(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Returns false for a stopped run or any skip rule; a skip sets Revision 0, adds to
        /// SkippedTally and leaves RecordData untouched.
        /// </summary>
        protected override async System.Threading.Tasks.Task<bool> CanExportAsync()
        {
            if (!this.Connection.IsRunning)
            {
                return false;
            }
            // An empty FileKey only re-marks the item failed; it does not stop the checks below
            // from returning true.
            if (string.IsNullOrEmpty(FileKey))
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
            }
            bool canExport = true;
            try
            {
                // "import only top level" case - skip this item
                if (this.Settings.CurrentItem.Options.ImportTopLevelOnly)
                {
                    this.ResultInfo.Revision = 0;
                    this.ResultInfo.Message = (StringTable.ReadText329());
                    System.Threading.Interlocked.Increment(ref this.Connection.Statistics.SkippedTally);
                    return false;
                } 

                // If this run is not with "import top level" nor folder structure nor DoNot import 
                // then skip this item
                if (!this.Settings.CurrentItem.Options.ImportTopLevelOnly && !this.Settings.CurrentItem.Options.ImportWithFolderStructure && !this.Settings.CurrentItem.Options.ImportFolderStructureOnly && !this.Settings.CurrentItem.Options.DoNotImportAnyContent)
                {
                    // Reached when none of the four import options is set, so an export goes ahead
                    // only when one of the folder-structure options or the do-not-import-content
                    // option is on.
                    this.ResultInfo.Revision = 0;
                    this.ResultInfo.Message = (StringTable.ReadText329());
                    System.Threading.Interlocked.Increment(ref this.Connection.Statistics.SkippedTally);
                    return false;
                }
                // For folders, if Create Root Folder option is unchecked - skip this Task when the item has no relative path
                if (this.Settings.CurrentItem.ItemType == SharePointListExporter.ItemType.Folder && !(SharePointListExporter.TaskSettings.FolderOptions.CreateRootFolder))
                {
                    var cFcornerContainingEqualsFolderTasksPath = await ListItem.GetParentList().GetServerRelativeUrl();
                    var cFbrokenPathProcessedByFolderTasks = cFcornerContainingEqualsFolderTasksPath;
                    var cFbrokenPathRemainingAfterFlat = SourceItem.GetServerRelativeUrl()?.Substring(cFbrokenPathProcessedByFolderTasks.Length).Trim('/');
                    if (cFbrokenPathRemainingAfterFlat != null)
                    {
                        cFbrokenPathRemainingAfterFlat = cFbrokenPathRemainingAfterFlat.Replace(StringTable.ReadSeparatorSource(), StringTable.ReadSeparatorTarget());
                    }
                    // Without CreateRootFolder, a folder that has no path relative to the export
                    // root is the root itself, so it is skipped rather than created.
                    if (string.IsNullOrEmpty(GetRelativeUrl(SourceItem.GetServerRelativeUrl())))
                    {
                        this.ResultInfo.Revision = 0;
                        this.ResultInfo.Message = (StringTable.DecodeAt16002Len64());
                        System.Threading.Interlocked.Increment(ref this.Connection.Statistics.SkippedTally);
                        return false;
                    }
                }
                // applying metadata rule based skipping for folder items
                if (SharePointListExporter.TaskSettings.FolderMetadataRules.Count > 0)
                {
                    App.Sharepoint.Export.ExportResultInfo ruleResult;
                    ruleResult = new App.Sharepoint.Export.ExportResultInfo();
                    // This is the parent path: the last segment (the item name) is removed and the
                    // trailing '/' trimmed.
                    string itemPath = SourceItem.GetServerRelativeUrl();
                    // Keeps the parent path, for example "/sites/a/Lib/F1/F2" becomes
                    // "/sites/a/Lib/F1/" and then "/sites/a/Lib/F1" after the trim.
                    itemPath = itemPath.Substring(0, itemPath.LastIndexOf('/') + 1);
                    itemPath = itemPath.TrimEnd('/');
                    // If the parent folder was skipped earlier, this folder is skipped too, and
                    // its own URL is added so its children follow; this cascade works only when a
                    // parent is checked before its children.
                    if (this.Settings.ExtraColumnsList.Any(itemPath.Equals))
                    {
                        this.ResultInfo.Revision = 0;
                        this.ResultInfo.Message = (StringTable.ReadText330());
                        this.Settings.ExtraColumnsList.Add(SourceItem.GetServerRelativeUrl());
                        System.Threading.Interlocked.Increment(ref this.Connection.Statistics.SkippedTally);
                        return false;
                    } 

                    // Rules are tested only when the list has folder metadata rules; if
                    // EvaluateRuleAsync returns false, the item is exported.
                    MetadataRuleExporter3 ruleExporter = new MetadataRuleExporter3(SourceItem, ListItem, ruleResult, Connection, Settings.RuleExporterProperty.FolderRules);

                    if (await ruleExporter.EvaluateRuleAsync())
                    {
                        // When a rule applies, ExportRuleAsync decides; false skips the folder and
                        // records its URL for the cascade check above.
                        bool shouldExport = await ruleExporter.ExportRuleAsync();
                        if (shouldExport)
                        {   
                            // export as usual
                        }
                        else
                        {
                            this.ResultInfo.Revision = 0;
                            this.ResultInfo.Message = (StringTable.ReadText330());
                            this.Settings.ExtraColumnsList.Add(SourceItem.GetServerRelativeUrl());
                            System.Threading.Interlocked.Increment(ref this.Connection.Statistics.SkippedTally);
                            return false;
                        }
                    }
                } 
                // canExport is set to false only when an exception is caught below, after marking
                // the item failed.
                return canExport;
            }
            catch (System.Exception ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                this.ResultInfo.ErrorMessage = ex.Message;
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText331(), new string[] { ex.Message });
                // The only route to a false result that is not a skip is this catch, which also
                // marks the item failed.
                canExport = false;
            }
            return canExport;
        }

        /// <summary>
        /// Without the Content flag, the folder is counted as completed and processed but nothing
        /// is created on disk.
        /// </summary>
        protected override async System.Threading.Tasks.Task ExportItemAsync()
        {
            try
            {
                ExportApi.ExportHooks.CheckState(); 

                // Content file
                if (Settings.ExportType.HasFlag(ItemExporter6.ItemExportType.Content))
                {
                    await PrepareAsync();
                }
                else
                {
                    this.ResultInfo.Message = (StringTable.ReadText279());
                    System.Threading.Interlocked.Increment(ref this.Connection.Statistics.CompletedTally);
                    System.Threading.Interlocked.Increment(ref this.Connection.Statistics.ProcessedTally);
                }

                // UpdateVersionCache runs after both branches but is skipped when an exception
                // jumps to the catch.
                UpdateVersionCache();
            }
            catch (System.Exception ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                this.ResultInfo.ErrorMessage = ex.Message;
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText328(), new string[] { ex.Message });
            }
            finally
            {
                // Connection.Result is shared, so the task that finishes last sets it; the order
                // of checks gives not-able-to-proceed priority over cancellation, then the
                // evaluation limit.
                if (!this.Connection.CanProceed)
                {
                    this.Connection.Result = SharePointListExporter.ExportResult.CouldntContinue;
                }
                else if (this.Connection.IsCancelled)
                {
                    this.Connection.Result = SharePointListExporter.ExportResult.InCompleteByCancellation;
                }
                else if (!Metrics.EvalLimitGuard.IsWithinLimit())
                {
                    this.Connection.Result = SharePointListExporter.ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    this.Connection.Result = SharePointListExporter.ExportResult.Complete;
                }
            }
        }

        /// <summary>
        /// Builds TargetPath from SourceKey and the item's path, decides ShouldCreate, then calls
        /// ExecuteAsync.
        /// </summary>
        protected override async System.Threading.Tasks.Task PrepareAsync()
        {
            try
            {
                // A run stopped before this point leaves the result as InitializeAsync set it.
                if (!this.Connection.IsRunning)
                {
                    return;
                } 


                string rootUrl = await ListItem.GetParentList().GetServerRelativeUrl();
                string targetRoot = SourceKey;
                // Path of the item below the list root with the source separator replaced, for
                // example root "/sites/a/Lib" and item "/sites/a/Lib/F1/F2" give "F1/F2" before
                // the replace.
                string relativePath = SourceItem.GetServerRelativeUrl().Substring(rootUrl.Length).Trim('/').Replace(StringTable.ReadSeparatorSource(), StringTable.ReadSeparatorTarget());
                if (Settings.CurrentItem.ItemType == SharePointListExporter.ItemType.Folder)
                {
                    int index = 0;
                    if (Settings.CurrentItem.SourceItem != null)
                    {
                        // For a folder, the cut starts at the last '/' of the current settings
                        // item, so its own name is kept: with "/sites/a/Lib/F1" and item
                        // "/sites/a/Lib/F1/F2" the result is "/F1/F2"; with no source item the
                        // index is 0 and the whole URL is kept.
                        index = Settings.CurrentItem.SourceItem.GetServerRelativeUrl().LastIndexOf('/');
                    } 

                    relativePath = SourceItem.GetServerRelativeUrl().Substring(index);
                    relativePath = relativePath.Replace(StringTable.ReadSeparatorSource(), StringTable.ReadSeparatorTarget());


                    if (!(SharePointListExporter.TaskSettings.FolderOptions.CreateRootFolder))
                    {
                        // Without CreateRootFolder the path from GetRelativeUrl replaces the one
                        // above, and an empty result ends the task with no folder and no message.
                        relativePath = GetRelativeUrl(SourceItem.GetServerRelativeUrl());
                        if (string.IsNullOrEmpty(relativePath))
                        {
                            return ;
                        } 
                    }
                }
                // Removes leading backslash characters so the join below does not produce a
                // doubled separator.
                if (relativePath.StartsWith(StringTable.ReadSeparatorTarget()))
                {
                    relativePath = relativePath.TrimStart('\\');
                }
                TargetPath = targetRoot + StringTable.ReadSeparatorTarget() + relativePath;
                TargetPath = TargetPath.Trim();
                // The export root is created even when ShouldCreate ends up false.
                LongPathFile2.CreateDirectory(targetRoot);
                // With the do-not-overwrite option, an existing target folder is left alone and
                // CreateTargetFolder only sets a message.
                if (SharePointListExporter.TaskSettings.FileOptions.FileDoNotOverWriteOption)
                {
                    ShouldCreate = !LongPathFile2.DirectoryExists(TargetPath);
                }
                else
                {
                    ShouldCreate = true;
                }
                // The run is checked again because it may have stopped while the list URL was
                // awaited.
                if (!this.Connection.IsRunning)
                {
                    return;
                } 

                await ExecuteAsync();
            }
            catch (System.UnauthorizedAccessException ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                // Access errors get a fixed message instead of the exception text; the exception
                // text still goes to the log.
                this.ResultInfo.ErrorMessage = StringTable.DecodeAt14594Len254();
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText002(), new string[] { ex.Message });
            }
            catch (System.Exception ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                this.ResultInfo.ErrorMessage = ex.Message;
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText002(), new string[] { ex.Message });
            }
        }

        protected override async System.Threading.Tasks.Task ExecuteAsync()
        {
            try
            {
                // Directory creation blocks, so it runs on a pool thread; exceptions thrown there
                // are caught below through the await.
                await System.Threading.Tasks.Task.Run(new System.Action(CreateTargetFolder));
            }
            catch (System.UnauthorizedAccessException ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                this.ResultInfo.ErrorMessage = StringTable.DecodeAt14594Len254();
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText313(), new string[] { ex.Message });
            }
            catch (System.Exception ex)
            {
                this.ResultInfo.Revision = (-1);
                this.RecordData.Revision = (-1);
                this.ResultInfo.Message = (StringTable.ReadText370());
                this.ResultInfo.ErrorMessage = ex.Message;
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(LogGuid, StringTable.DecodeAt16540Len28(), StringTable.ReadText315(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// A folder has no versions to collect, so this finishes at once.
        /// </summary>
        protected internal override System.Threading.Tasks.Task EnumerateVersionsAsync()
        {
            return ExportApi.ExportHooks.CompletedTask;
        }

        /// <summary>
        /// Runs on a pool thread, which is why the shared counters are raised with Interlocked.
        /// </summary>
        private void CreateTargetFolder()
        {
            if (ShouldCreate)
            {
                // Destination is updated only when a folder is created; otherwise it keeps
                // SourceKey from InitializeAsync.
                Destination = TargetPath;
                LongPathFile2.CreateDirectory(TargetPath); 

                // log message
                ResultInfo.Message = (StringTable.ReadTextAt8666Length36());
                System.Threading.Interlocked.Increment(ref this.Settings.ItemDataRecord.FolderCount);
                System.Threading.Interlocked.Increment(ref this.Connection.Statistics.ProcessedTally);
                System.Threading.Interlocked.Increment(ref this.Connection.Statistics.CompletedTally);
                // The usage record is written between Begin and Commit, in that order, once for
                // each created folder.
                Metrics.UsageCounter.Begin(); 


                Metrics.UsageCounter.Record(Connection.SiteUrl, Connection.ListName, SharePointListExporter.TaskSettings.GetTaskName());
                Metrics.UsageCounter.Commit();
            }
            else
            {
                // An existing folder under the do-not-overwrite option raises no processed,
                // completed or folder counters.
                ResultInfo.Message = (StringTable.ReadText368());
            }
        }
    }
}
