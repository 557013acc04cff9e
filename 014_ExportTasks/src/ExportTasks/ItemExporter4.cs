/*
 * Exports one target's lists. A host name is first resolved through a referrer resolver backed by
 * the target's URL name map, and a statistics record and an action log record describing the
 * target are written. The web's lists are then fetched. Each list that passes the exporter's
 * metadata rules gets a metadata exporter posted to the metadata handler and a per-item context
 * posted to the target resolver. The exporter's csg flag is checked again between these awaited
 * steps, so a halt stops any further posting. Failures are logged and swallowed at the item, run
 * and helper levels.
 */
using System;
using System.Threading.Tasks;
using System.Web;
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using ExportApi;
using Metrics;

namespace ExportTasks
{
    /// <summary>
    /// Runs one export target: fills the per-target resolution cache, records statistics and an
    /// action log entry, then checks each item against the metadata rules and queues the matches.
    /// The outcome is always written to exporter.RunResult, whatever path the run takes.
    /// </summary>
    internal class ItemExporter4
    {
        private readonly ExportTarget target;
        private readonly ExportApi.ExportContext context;
        private readonly SharePointListExporter exporter;
        /// <summary>
        /// Destination text that becomes the statistics SiteTitle, the action ActionDestination and
        /// the title of every per-item context.
        /// </summary>
        private readonly string peopleCopyDestination = string.Empty;
        /// <summary>
        /// Filled once per run by _peopleMetadata and then handed to ExtendedLog.
        /// </summary>
        private readonly ExportStatistics statistics = new ExportStatistics();
        /// <summary>
        /// Set by GetPeopleMetadata to the target's cache from ResolutionCachesByPage, or to a new
        /// cache when none is registered.
        /// </summary>
        ResolutionCaches combining;

        internal ItemExporter4(ExportApi.ExportContext exportContext, SharePointListExporter listExporter, ExportTarget exportTarget, string destination)
        {
            context = exportContext;
            exporter = listExporter;
            target = exportTarget;
            peopleCopyDestination = destination;
        }
        /// <summary>
        /// The lists come from source, while the context field supplies the object ID, URL, title
        /// and path used for logging and metadata.
        /// </summary>
        internal async Task ExecuteAsync(ExportApi.ExportContext source)
        {
            try
            {
                try
                {
                    // Runs before the csg check, so the statistics and action entries are written
                    // even when the exporter is already halted.
                    GetPeopleMetadata();
                    if (!exporter.csg)
                    {
                        // An early return still passes through finally, so RunResult is set.
                        return;
                    }
                    ExportHooks.AwaitThrottling();
                    var items = await source.GetWebListsAsync();
                    foreach (var item in items)
                    {
                        // csg is checked again after each await; break leaves the remaining lists
                        // unprocessed.
                        if (!exporter.csg)
                        {
                            break;
                        }
                        // Per-item guard: a failing list is logged with its stack trace, object
                        // ID, title and message, and the loop goes on to the next list.
                        try
                        {
                            if (await exporter.HasMetadataRulesAsync(item))
                            {
                                if (!exporter.csg)
                                {
                                    break;
                                }
                                await exporter.MetadataHandler.PostItemAsync(new MetadataExporter(exporter, item)).ConfigureAwait(false);
                                // This is the unqualified ExportContext type, not
                                // ExportApi.ExportContext; it carries the list, the destination
                                // and the target, with info left null.
                                ExportContext itemContext = new ExportContext()
                                {
                                    TargetList = item,
                                    title = peopleCopyDestination,
                                    info = null,
                                    definition = target
                                };
                                if (!exporter.csg)
                                {
                                    break;
                                }
                                await exporter.TargetResolver.PostItemAsync(itemContext).ConfigureAwait(false);
                            }
                        }
                        catch (Exception ex)
                        {
                            DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText282(),
                                StringTable.ReadText283(), new string[] { ex.StackTrace, item.GetObjectId().ToString(),
                                    item.GetListTitle(), ex.Message });
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches failures outside the per-item guard, such as from GetWebListsAsync,
                    // in which case no list is processed.
                    DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText282(), StringTable.ReadText284(), new string[] { ex.Message });
                }
            }
            finally
            {
                // The checks run in a fixed order, and the first one that matches decides the
                // result. When NotHalted is false the run counts as unable to continue, even if a cancel
                // was also flagged. A cancel is reported ahead of the evaluation limit.
                if (!exporter.NotHalted)
                {
                    exporter.RunResult = SharePointListExporter.ExportResult.CouldntContinue;
                }
                else if (exporter.WasCancelled)
                {
                    exporter.RunResult = SharePointListExporter.ExportResult.InCompleteByCancellation;
                }
                else if (!EvalLimitGuard.xc3OUZ())
                {
                    exporter.RunResult = SharePointListExporter.ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    exporter.RunResult = SharePointListExporter.ExportResult.Complete;
                }
            }
        }
        /// <summary>
        /// Sets up the resolution cache and records the resolved host before either log entry is
        /// written. The action log entry (_peopleplanMetadata) is written before the statistics
        /// entry (_peopleMetadata). An exception during resolution skips both entries.
        /// </summary>
        private void GetPeopleMetadata()
        {
            try
            {
                // TryGetValue leaves combining null when the key is missing, and the next check
                // replaces it with an empty cache. The new cache is not stored back into ResolutionCachesByPage.
                this.exporter.ResolutionCachesByPage.TryGetValue(this.target.Index, out this.combining);
                if (this.combining == null)
                {
                    this.combining = new ResolutionCaches();
                }
                ReferrerResolver referrerResolver = new ReferrerResolver(this.combining.UrlNameMap, this.context);
                // Passed by ref so the resolver can fill it; the result becomes statistics.Tag.
                string location = string.Empty;
                string hostName = referrerResolver.ResolveFromReferrer(ref location);
                // TryAdd keeps any host name already mapped to this server-relative path instead
                // of overwriting it.
                this.combining.UrlNameMap.TryAdd(this.context.GetServerRelativePath(), hostName);
                statistics.ContentType = hostName;
                statistics.Tag = location;
                _peopleplanMetadata();
                _peopleMetadata();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText282(), StringTable.ReadTextAt35400Length40(), new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Fills the statistics for the target with zero byte counts and exit code, and level and
        /// revision set to 1, then writes it to the exporter's extended log.
        /// </summary>
        private void _peopleMetadata()
        {
            try
            {
                this.statistics.SiteTitle = this.peopleCopyDestination;
                this.statistics.OutputFolder = StringTable.ReadText365();
                this.statistics.SiteUrl = StringTable.ReadText365();
                this.statistics.Status = String.Empty;
                this.statistics.ListUrl = this.context.ReadTitle();
                this.statistics.Level = 1;
                this.statistics.Owner = String.Empty;
                this.statistics.Author = String.Empty;
                this.statistics.Revision = 1;
                // URL-decoded, so an object URL containing "My%20List" is stored as "My List".
                this.statistics.ListTitle = HttpUtility.UrlDecode(this.context.GetObjectUrl());
                this.statistics.ListDescription = StringTable.ReadTextAt3138Length46();
                this.statistics.ExitCode = 0;
                this.statistics.Category = StringTable.ReadTextAt1324Length8();
                this.statistics.FolderPath = StringTable.Ε();
                this.statistics.Notes = String.Empty;
                this.statistics.ExportedBytes = 0L;
                this.statistics.TotalBytes = 0L;
                this.exporter.ExtendedLog.WriteEntry(this.statistics);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText282(), StringTable.DecodeAt23390Len54(), new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Builds one action log entry for the target, with source index and item type 0 and
        /// ActionResult 1. The object URL is used as both the absolute and the base source URL.
        /// </summary>
        private void _peopleplanMetadata()
        {
            try
            {
                ActionLogEntry exportingAction = new ActionLogEntry();
                exportingAction.SourceIndex = 0;
                exportingAction.ActionSourceAbsoluteURL = this.context.GetObjectUrl();
                exportingAction.ActionSourceBaseURL = this.context.GetObjectUrl();
                exportingAction.ActionItemName = this.context.ReadTitle();
                exportingAction.ActionDestination = this.peopleCopyDestination;
                exportingAction.ActionFileVersion = StringTable.ReadText365();
                exportingAction.ActionFileSize = StringTable.ReadText365();
                exportingAction.ActionResult = 1;
                exportingAction.ActionRemarks = String.Empty;
                exportingAction.ActionResolutionTip = String.Empty;
                exportingAction.ActionStatus = StringTable.ReadText279();
                exportingAction.ActionItemType = 0;
                exportingAction.ActionID = StringTable.ReadText365();
                this.exporter.LogItemRecord(exportingAction);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText282(), StringTable.ReadTextAt1314Length34(), new string[] { ex.Message });
            }
        }
    }
}
