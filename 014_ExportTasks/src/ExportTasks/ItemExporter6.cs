/*
 * Exports one SharePoint list, or a folder or item inside it, to a local destination, along with
 * an optional metadata file, permission data and role definitions. ExportAsync drives the run in
 * order: it loads the item index, picks the export type, reads the time zone, sets version-folder
 * options, and prepares the target folder and metadata writer. It then resolves and logs the list
 * action, runs the metadata rules and queues every item. Items pass through a dataflow chain.
 * folderBlock runs folder tasks and stamps their dates, then fileBlock runs all other tasks.
 * Metadata rows flow separately through metadataInput into a single-threaded writer block.
 * FinishFolderAsync completes both chains, drains the per-path zip writers, prunes empty
 * directories and records the list. Modified dates on folders are applied only after that.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using System.Web;
using System.Xml;
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using ExportApi;
using FileSystem;
using PermissionExport;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SPListX.HyperExport.Permissions;

namespace ExportTasks
{
    internal partial class ItemExporter6
    {
        /// <summary>
        /// Starts as the destination handed to the constructor. PrepareExportTargetAsync may extend
        /// it with the list title and, in per-version mode, the item title. Tasks created after
        /// that receive the extended path.
        /// </summary>
        private string destinationPath;
        /// <summary>
        /// List-level record that FinishFolderAsync fills with the source URL and writes through
        /// the exporter's ListRecorder. PrepareExportTargetAsync bumps its FolderCount when it
        /// creates a new list folder.
        /// </summary>
        private readonly ExportContext2 itemDataRecord;
        /// <summary>
        /// Maps an item title to its id. It is filled by LoadItemIndexAsync, which keeps only the
        /// first id it meets for each title.
        /// </summary>
        internal Dictionary<string, int> IdByTitle;
        /// <summary>
        /// Replaced wholesale by the index loaded in LoadItemIndexAsync. The empty dictionary from
        /// the constructor stays in place only when no item cache exists or the load fails.
        /// </summary>
        internal ConcurrentDictionary<int, ItemDetails> ItemsById;

        /// <summary>
        /// Holds -1 until ExportAsync reads the web's time zone. SetCreatedDate and SetModifiedDate
        /// pass it to the date parser.
        /// </summary>
        private int timeZoneId;
        private List<FieldKey> metadataColumns;
        /// <summary>
        /// Folder last-write times waiting to be applied. folderBlock adds to it from parallel
        /// tasks under a lock on the list itself. ApplyModifiedDates reads it only after the
        /// pipeline has finished.
        /// </summary>
        private List<ModifiedDateEntry> pendingModifiedDates;
        /// <summary>
        /// Internal field names, in column order, used as keys when metadata rows are written.
        /// Position for position, it lines up with columnInternalNames.
        /// </summary>
        private List<string> columnNames;
        /// <summary>
        /// Despite its name, this is built from display names in BuildColumnListAsync and written
        /// as the metadata file's header row.
        /// </summary>
        private List<string> columnInternalNames;
        private readonly List<string> exportLogColumns;
        private MetadataStream metadataStream;
        private FileMetadataWriter metadataFile;
        /// <summary>
        /// Head of the item pipeline. Its capacity is limited to the processor count, so producers
        /// awaiting SendAsync slow down when downstream blocks fall behind.
        /// </summary>
        private BufferBlock<ExportTaskBase> itemQueue;
        private TransformBlock<ExportTaskBase, ExportTaskBase> folderBlock;
        private ActionBlock<ExportTaskBase> fileBlock;
        private BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>> metadataInput;
        /// <summary>
        /// Single-threaded consumer of metadata row batches. It is internal so that item exporters
        /// can reach it, and it must not be completed before all batches are sent.
        /// </summary>
        internal ActionBlock<Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>> MetadataOutputBlock;
        private readonly VersionFolderOptions versionOptions;
        private readonly ExportStatistics statistics;
        private ResolutionCaches resolutionCaches;
        private readonly List<string> extraColumns;
        private readonly bool logListAction;
        private readonly SqliteWriter sqliteWriter;
        private readonly MetadataRuleExporter2 ruleExporter;
        private ItemExportType exportType;
        internal readonly ExportTarget SourceItem;
        internal bool HasPendingWork;
        /// <summary>
        /// Outcome code for the list action log: 1 by default, set to -1 when preparing the target
        /// folder throws.
        /// </summary>
        private int actionResult;
        private string actionStatus;
        private string owner;
        /// <summary>
        /// One lazily opened zip writer per path. GetOrLoadSite adds entries, RemoveSiteTask drops
        /// them, and DrainSiteTasksAsync processes and disposes whatever remains at the end.
        /// </summary>
        private readonly ConcurrentDictionary<string, Task<ZipArchiveWriter>> siteTasks;

        internal ItemExporter6(SharePointListExporter exporter, ExportContext context, IListItem item, string destination, bool listAction)
        {
            // These defaults are set before the arguments are applied. destinationPath is
            // overwritten a few lines below.
            destinationPath = string.Empty;
            // -1 marks the time zone as not yet loaded. ExportAsync fetches it only while the
            // value is still -1.
            timeZoneId = -1;
            metadataColumns = new List<FieldKey>();
            exportLogColumns = new List<string>();
            versionOptions = new VersionFolderOptions();
            statistics = new ExportStatistics();
            extraColumns = new List<string>();
            // An action is treated as successful unless PrepareExportTargetAsync records a
            // failure.
            actionResult = 1;
            actionStatus = StringTable.ReadText369();
            owner = "";
            sourceList = context.list;
            this.exporter = exporter;
            destinationPath = destination;
            listItem = item;
            // The site context is taken from the list, so sourceList must be assigned before this
            // line.
            siteContext = sourceList.GetSiteContext();
            // The blocks are built here so MetadataInputQueue and MetadataOutputBlock exist as
            // soon as the object does. Their delegates read fields such as columnNames only when
            // messages arrive.
            CreatePipeline();
            InitializeLogColumns();
            DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.ReadText343(), StringTable.ReadTextAt25748Length22(), new string[]
            {
                StringTable.ReadTextAt18038Length18()
            });
            itemDataRecord = new ExportContext2();
            sqliteWriter = context.info;
            logListAction = listAction;
            ruleExporter = new MetadataRuleExporter2(sourceList);
            SourceItem = context.definition;
            // The collections below are created after CreatePipeline. The pipeline delegates reach
            // them only once items are queued, long after construction.
            siteTasks = new ConcurrentDictionary<string, Task<ZipArchiveWriter>>();
            pendingModifiedDates = new List<ModifiedDateEntry>();
            IdByTitle = new Dictionary<string, int>();
            ItemsById = new ConcurrentDictionary<int, ItemDetails>();
        }

        /// <summary>
        /// Any exception in the main sequence is logged rather than thrown. The finally block then
        /// always sets exporter.Result, checking in priority order: cannot proceed, cancelled,
        /// outside the evaluation limit, and otherwise Complete. A caught exception alone therefore
        /// still yields Complete.
        /// </summary>
        internal async Task ExportAsync()
        {
            try
            {
                try
                {
                    // The item index comes first so that IdByTitle and ItemsById are ready before
                    // any task is created.
                    await LoadItemIndexAsync();
                    // The export type is derived from two settings as flags. Physical files plus a
                    // metadata file gives Content|Metadata (3). Physical files alone gives Content
                    // (1). In every other case the type is Metadata (2), even when no metadata
                    // file is requested.
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && SharePointListExporter.TaskSettings.Metadata.CreateMetadataFile)
                    {
                        exportType = ItemExportType.Content | ItemExportType.Metadata;
                    }
                    else if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile)
                    {
                        exportType = ItemExportType.Content;
                    }
                    else
                    {
                        exportType = ItemExportType.Metadata;
                    }

                    // The time zone is read from the web only once per exporter, so a repeat run
                    // on the same instance keeps the earlier value.
                    if (timeZoneId == -1)
                    {
                        timeZoneId = await sourceList.GetWeb().GetTimeZoneIdAsync();
                    }
                    InitializeVersionOptions();
                    // This step must run before the items are queued. It settles destinationPath
                    // and opens the metadata writer, and both are used by the tasks created later.
                    await PrepareExportTargetAsync();
                    await InitializeSiteAsync();
                    // Rules are exported only when at least one item or folder metadata rule is
                    // configured.
                    if (SharePointListExporter.TaskSettings.ItemMetadataRules.Count > 0 || SharePointListExporter.TaskSettings.FolderMetadataRules.Count > 0)
                    {
                        await ruleExporter.ExportAsync();
                    }
                    await ExportItemsAsync();
                    // FinishFolderAsync waits for every queued task to finish. Only then are all
                    // folder entries present in pendingModifiedDates.
                    await FinishFolderAsync();
                    if (SharePointListExporter.TaskSettings.FileOptions.RetainModifiedDate)
                    {
                        // Modified dates are applied last because writing files into a folder
                        // updates that folder's last-write time. Stamping the folders earlier
                        // would have the stamp overwritten.
                        ApplyModifiedDates();
                    }
                }
                catch (Exception exception_)
                {
                    DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText244(), new string[]
                    {
                        exception_.Message
                    });
                }
            }
            finally
            {
                if (!exporter.CanProceed)
                {
                    exporter.Result = SharePointListExporter.ExportResult.CouldntContinue;
                }
                else if (exporter.IsCancelled)
                {
                    exporter.Result = SharePointListExporter.ExportResult.InCompleteByCancellation;
                }
                else if (!Metrics.EvalLimitGuard.IsWithinLimit())
                {
                    exporter.Result = SharePointListExporter.ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    exporter.Result = SharePointListExporter.ExportResult.Complete;
                }
            }
        }

        /// <summary>
        /// Applies each queued folder date in insertion order, then empties the list. If the loop
        /// throws, the error is logged and the remaining entries stay in the list.
        /// </summary>
        private void ApplyModifiedDates()
        {
            try
            {
                foreach (ModifiedDateEntry current in pendingModifiedDates)
                {
                    SetModifiedDate(current.Path, current.Modified, current.ErrorID);
                }
                pendingModifiedDates.Clear();
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadTextAt2354Length52(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Per-version mode for a non-item target pages through the list's web service for the
        /// selected item. Every other case reads item ids from the SQLite store.
        /// </summary>
        private async Task ExportItemsAsync()
        {
            if (SharePointListExporter.TaskSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.MaintainEachVersionFiles && SourceItem.Kind != SharePointListExporter.ItemType.Item)
            {
                await FetchListItemsAsync();
            }
            else
            {
                await ExportItemRowsAsync();
            }
        }

        /// <summary>
        /// Resolves a name for the list's current URL and records the list action and statistics.
        /// The caches come from the exporter's per-index map when present. Otherwise a fresh
        /// ResolutionCaches is used only by this exporter, because it is not stored back into the
        /// map.
        /// </summary>
        private async Task InitializeSiteAsync()
        {
            try
            {
                await sourceList.GetServerRelativeUrlAsync();
                exporter.ResolutionCachesByIndex.TryGetValue(SourceItem.Index, out resolutionCaches);
                if (resolutionCaches == null)
                {
                    resolutionCaches = new ResolutionCaches();
                }
                ReferrerResolver resolver = new ReferrerResolver(resolutionCaches.UrlNameMap, sourceList);
                string referrer = string.Empty;
                string resolvedName = string.Empty;
                // The resolver can fill referrer by reference alongside the returned name. Both
                // start empty, so an unresolved URL leaves the statistics fields empty.
                resolvedName = resolver.ResolveFromCurrentUrl(ref referrer);
                // The list action is logged only when the exporter was asked to log it, and only
                // for list or folder targets, never single items.
                if (logListAction && SourceItem.Kind != SharePointListExporter.ItemType.Item)
                {
                    ConcurrentDictionary<string, string> urlNameMap = resolutionCaches.UrlNameMap;
                    string listUrl = await sourceList.GetServerRelativeUrlAsync();
                    // TryAdd keeps the first name registered for a list URL. A second exporter for
                    // the same URL does not overwrite it.
                    urlNameMap.TryAdd(listUrl, resolvedName);
                    statistics.ContentType = resolvedName;
                    statistics.Tag = referrer;
                    statistics.ListUrl = sourceList.GetTitle();
                    // LogAction reads actionResult and actionStatus, which
                    // PrepareExportTargetAsync has already set, because ExportAsync calls that
                    // method before this one.
                    LogAction();
                    await WriteStatisticsAsync();
                }
                // In per-version mode the name is registered again against the referrer map. A
                // second statistics row is written, titled with the item rather than the list.
                if (SharePointListExporter.TaskSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.MaintainEachVersionFiles && SourceItem.Kind != SharePointListExporter.ItemType.Item)
                {
                    resolvedName = resolver.RegisterResolvedUrl(resolvedName, ref referrer, resolutionCaches.ReferrerNameMap);
                    statistics.Tag = referrer;
                    statistics.ContentType = resolvedName;
                    statistics.ListUrl = listItem.GetTitle();
                    await WriteStatisticsAsync();
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText410(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// All version-folder fields are reset to neutral defaults first, so only the branch chosen
        /// by the settings changes them. An exception leaves the options partly set and is logged.
        /// </summary>
        private void InitializeVersionOptions()
        {
            try
            {
                versionOptions.LatestVersionFolderName = string.Empty;
                versionOptions.VersionFolderName = StringTable.ReadTextAt27678Length32();
                versionOptions.CustomFileVersionSeparateName = string.Empty;
                versionOptions.LatestVersionToBeDownloadedinRootFolder = false;
                versionOptions.AllVersionsWithLatestVersioninRootFolder = false;
                // When versions beyond the latest are exported, either a version folder name is
                // used or a separate version-file name. The folder option takes precedence when
                // both are set.
                if (SharePointListExporter.TaskSettings.FileOptions.VersionType != Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.OnlyLatestVersion)
                {
                    if (SharePointListExporter.TaskSettings.FileOptions.VersionFolderOption)
                    {
                        versionOptions.VersionFolderName = SharePointListExporter.TaskSettings.FileOptions.VersionFolderName;
                        // Without a separate latest-version folder, all versions go into the
                        // version folder while the latest version sits in the root.
                        if (!SharePointListExporter.TaskSettings.FileOptions.CreateLatestVersionFolder)
                        {
                            versionOptions.AllVersionsWithLatestVersioninRootFolder = true;
                        }
                    }
                    else if (SharePointListExporter.TaskSettings.FileOptions.VersionFileOption)
                    {
                        versionOptions.CustomFileVersionSeparateName = SharePointListExporter.TaskSettings.FileOptions.VersionFileName;
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.OnlyLatestVersion)
                {
                    // When only the latest version is exported, it goes either into a named folder
                    // or directly into the root folder.
                    if (SharePointListExporter.TaskSettings.FileOptions.CreateLatestVersionFolder)
                    {
                        versionOptions.LatestVersionFolderName = SharePointListExporter.TaskSettings.FileOptions.VersionFolderName;
                    }
                    else
                    {
                        versionOptions.LatestVersionToBeDownloadedinRootFolder = true;
                    }
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadTextAt22824Length50(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Nine fixed export-log column names are added in this order. Readers of
        /// ExportLogColumnsList depend on the order.
        /// </summary>
        private void InitializeLogColumns()
        {
            exportLogColumns.Add(StringTable.ReadTextAt26106Length10());
            exportLogColumns.Add(StringTable.ReadTextAt25832Length8());
            exportLogColumns.Add(StringTable.ReadTextAt7040Length14());
            exportLogColumns.Add(StringTable.ReadTextAt21062Length12());
            exportLogColumns.Add(StringTable.ReadTextAt21062Length8());
            exportLogColumns.Add(StringTable.ReadFileExtensionText());
            exportLogColumns.Add(StringTable.ReadTextAt20576Length10());
            exportLogColumns.Add(StringTable.ReadTextAt24518Length10());
            exportLogColumns.Add(StringTable.ReadTextAt24366Length22());
        }

        /// <summary>
        /// Used in per-version mode. It reads the item's schema XML, builds query options with an
        /// optional folder filter, and calls the Lists web service page by page. Each page's rows
        /// are queued as export tasks. Any failure outside the inner handlers is logged and ends
        /// the method.
        /// </summary>
        private async Task FetchListItemsAsync()
        {
            try
            {
                // The pipeline is rebuilt here. The fields then point at fresh blocks, and
                // CompletePipelineAsync later completes and awaits these blocks.
                CreatePipeline();
                string listUrl = await sourceList.GetServerRelativeUrlAsync();
                // Nothing is queued when the list URL or the item's schema XML is missing. The
                // pipeline still gets completed later in FinishFolderAsync.
                if (string.IsNullOrEmpty(listUrl) || string.IsNullOrEmpty(listItem.GetSchemaXml()))
                {
                    return;
                }
                string value = HttpUtility.HtmlDecode(listItem.GetSchemaXml());
                string text = value;
                XmlNode xmlNode = null;
                XmlNode xmlNode2 = null;
                XmlDocument xmlDocument = new XmlDocument();
                XmlElement xmlElement = xmlDocument.CreateElement(StringTable.ReadText385());
                XmlElement xmlElement2 = xmlDocument.CreateElement(StringTable.ReadText386());
                XmlElement queryOptions = xmlDocument.CreateElement(StringTable.ReadText387());
                string baseOptions = StringTable.ReadText388();
                // For a folder target, the base options wrap SourceItem.FilterQuery between two
                // fixed fragments, restricting the query to that folder.
                if (SourceItem.Kind == SharePointListExporter.ItemType.Folder)
                {
                    baseOptions = StringTable.ReadText389() + SourceItem.FilterQuery + StringTable.ReadText390();
                }
                string position = string.Empty;
                try
                {
                    if (!string.IsNullOrEmpty(text))
                    {
                        XmlDocument xmlDocument2 = new XmlDocument();
                        XmlNamespaceManager xmlNamespaceManager = new XmlNamespaceManager(xmlDocument2.NameTable);
                        xmlNamespaceManager.AddNamespace(StringTable.ReadNamespacePrefix(), StringTable.ReadText391());
                        xmlDocument2.LoadXml(text);
                        string path = StringTable.ReadText392();
                        string path2 = StringTable.ReadText393();
                        string xPath = StringTable.ReadText394();
                        // Sites older than the SharePoint 2013 family use a different set of XPath
                        // expressions for the same three nodes.
                        if (siteContext.GetVersionFamily() < SPVersionFamily.SP2013)
                        {
                            path = StringTable.ReadText395();
                            path2 = StringTable.ReadText396();
                            xPath = StringTable.ReadText397();
                        }
                        try
                        {
                            // An attribute is added to the selected node only when it is absent.
                            // If the node is not found, the resulting exception is logged here and
                            // parsing continues with the next lookups.
                            XmlNode xmlNode3 = xmlDocument2.SelectSingleNode(path, xmlNamespaceManager);
                            if (xmlNode3.Attributes[StringTable.ReadText398()] == null)
                            {
                                XmlAttribute xmlAttribute = xmlDocument2.CreateAttribute(StringTable.ReadText398());
                                xmlAttribute.Value = StringTable.ReadText399();
                                xmlNode3.Attributes.Append(xmlAttribute);
                            }
                        }
                        catch (Exception exception_)
                        {
                            DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText400(), new string[]
                            {
                                StringTable.ReadText401(),
                                sourceList.GetTitle(),
                                listItem.GetTitle(),
                                listItem.GetSchemaXml(),
                                exception_.Message
                            });
                        }
                        xmlNode = xmlDocument2.SelectSingleNode(xPath, xmlNamespaceManager);
                        xmlElement.InnerXml = xmlNode.InnerXml;
                        xmlNode2 = xmlDocument2.SelectSingleNode(path2, xmlNamespaceManager);
                        xmlElement2.InnerXml = xmlNode2.InnerXml;
                        XmlNode xmlNode4 = xmlDocument2.SelectSingleNode(StringTable.ReadText402());
                        if (xmlNode4 != null)
                        {
                            xmlNode4.ParentNode.RemoveChild(xmlNode4);
                            text = xmlDocument2.InnerXml;
                        }
                    }
                }
                catch (Exception exception_2)
                {
                    text = value;
                    DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText400(), new string[]
                    {
                        StringTable.ReadText403(),
                        sourceList.GetTitle(),
                        listItem.GetTitle(),
                        listItem.GetSchemaXml(),
                        exception_2.Message
                    });
                }
                using (Lists lists = new Lists(siteContext))
                {
                    lists.Url = sourceList.GetWeb().GetUrl().TrimEnd(new char[]
                    {
                        '/'
                    }) + StringTable.ReadText404();
                    // Paging loop. position holds the token of the next page. Each request clears
                    // it first, and it is set again only when the response carries the paging
                    // attribute. The loop ends when a page has no token or a request fails.
                    do
                    {
                        if (string.IsNullOrWhiteSpace(position))
                        {
                            queryOptions.InnerXml = baseOptions;
                        }
                        else
                        {
                            // The token is HTML-encoded and escaped before it is spliced into the
                            // query options XML, so reserved characters in it cannot break the
                            // markup.
                            string encodedPosition = HttpUtility.HtmlEncode(position);
                            queryOptions.InnerXml = baseOptions + StringTable.ReadText405() + Converters.ValueConverter.Escape(encodedPosition) + StringTable.ReadText406();
                        }
                        XmlNode result = null;
                        try
                        {
                            result = await ListsHelper.GetListItemsAsync(lists, sourceList.GetId().ToString(), listItem.GetId(), null, null, queryOptions);
                            position = string.Empty;
                        }
                        catch (Exception exception_3)
                        {
                            DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), sourceList.GetTitle(), new string[]
                            {
                                StringTable.ReadText400(),
                                exception_3.Message
                            });
                            // A failed request clears the token and leaves result null, so the
                            // loop stops after logging instead of retrying the same page.
                            position = string.Empty;
                        }
                        if (result != null)
                        {
                            XmlDocument xmlDocument3 = new XmlDocument
                            {
                                InnerXml = result.InnerXml
                            };
                            // The response is reloaded with a fixed prefix before its outer XML.
                            // The rows container is then read as a child of the document element.
                            xmlDocument3.LoadXml(StringTable.ReadText407() + result.OuterXml);
                            XmlElement xmlElement3 = xmlDocument3.DocumentElement[StringTable.ReadText408()];
                            if (xmlElement3 != null && xmlElement3.HasAttribute(StringTable.ReadText409()))
                            {
                                // The token is read before the rows are queued, so the next
                                // iteration requests the following page once this page's tasks
                                // have been handed to the pipeline.
                                position = xmlElement3.Attributes[StringTable.ReadText409()].Value;
                            }
                            else
                            {
                                position = string.Empty;
                            }
                            // When the rows container is absent, a null element is passed.
                            // QueueItemsAsync then fails on ChildNodes, logs the error and queues
                            // nothing for this page.
                            await QueueItemsAsync(xmlElement3);
                        }
                    }
                    while (!string.IsNullOrWhiteSpace(position));
                }
            }
            catch (Exception exception_4)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText400(), new string[]
                {
                    exception_4.Message
                });
            }
        }

        /// <summary>
        /// Sorts the page's rows by one normalized attribute, looks each item up by another, and
        /// sends one export task per row into itemQueue. Any exception stops the remaining rows of
        /// this page and is logged with the list title.
        /// </summary>
        private async Task QueueItemsAsync(XmlElement rows)
        {
            try
            {
                // OrderBy is applied to the normalized attribute values with the default comparer
                // for their type. Rows are queued in that order, not in the order returned.
                IEnumerable<XmlElement> orderedRows = rows.ChildNodes.Cast<XmlElement>()
                    .OrderBy(row => Converters.ValueConverter.Normalize(row.Attributes[StringTable.ReadText384()].Value));
                foreach (XmlElement row in orderedRows)
                {
                    string text = Converters.ValueConverter.Normalize(row.Attributes[StringTable.ReadText382()].Value);
                    ListItemInfo itemInfo = await sourceList.GetItemByIdAsync(text);
                    ExportTaskBase task = ExportTaskBase.Create(itemInfo, exporter, destinationPath, this, listItem);
                    // SendAsync waits while itemQueue is at capacity, so this loop advances no
                    // faster than the pipeline consumes tasks.
                    await itemQueue.SendAsync(task).ConfigureAwait(false);
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText383(), new string[]
                {
                    sourceList.GetTitle(),
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Builds two independent chains. itemQueue feeds folderBlock, which feeds fileBlock.
        /// metadataInput feeds MetadataOutputBlock. The links propagate completion, so completing
        /// the head of a chain eventually completes its tail.
        /// </summary>
        private void CreatePipeline()
        {
            // Capacity equal to the processor count. On an 8-core machine, at most 8 tasks wait
            // here before SendAsync callers are held back.
            itemQueue = new BufferBlock<ExportTaskBase>(new DataflowBlockOptions
            {
                BoundedCapacity = Environment.ProcessorCount
            });
            // Runs only non-folder tasks. Folder tasks also arrive here, because folderBlock
            // forwards every task, and they are skipped. MaxDegreeOfParallelism -1 lets file tasks
            // run without a concurrency limit.
            fileBlock = new ActionBlock<ExportTaskBase>(async task =>
            {
                // The pause check runs before every task that reaches this block, including folder
                // tasks that are then skipped.
                ExportHooks.WaitIfPaused();
                if (!task.Item.IsFolder())
                {
                    await task.RunAsync();
                }
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = 1000,
                MaxDegreeOfParallelism = -1
            });
            // Runs folder tasks and passes every task on. Output order follows input order by
            // default, so a task queued after its folder reaches fileBlock only once that folder's
            // task has finished.
            folderBlock = new TransformBlock<ExportTaskBase, ExportTaskBase>(async task =>
            {
                if (task.Item.IsFolder())
                {
                    await task.RunAsync();
                    // The created date can be set at once, because adding files later does not
                    // change a directory's creation time.
                    if (SharePointListExporter.TaskSettings.FileOptions.RetainCreatedDate)
                    {
                        SetCreatedDate(task.Destination, task.Item.GetCreated(), task.LogId);
                    }
                    if (SharePointListExporter.TaskSettings.FileOptions.RetainModifiedDate)
                    {
                        // The lock is needed because this delegate runs in parallel for many
                        // folders and List is not thread-safe.
                        lock (pendingModifiedDates)
                        {
                            pendingModifiedDates.Add(new ModifiedDateEntry
                            {
                                Path = task.Destination,
                                Modified = task.Item.GetModified(),
                                ErrorID = task.LogId
                            });
                        }
                    }
                }
                return task;
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = 1000,
                MaxDegreeOfParallelism = -1
            });
            folderBlock.LinkTo(fileBlock, new DataflowLinkOptions
            {
                PropagateCompletion = true
            });
            itemQueue.LinkTo(folderBlock, new DataflowLinkOptions
            {
                PropagateCompletion = true
            });
            // Producers post pairs of row data and their ItemExporter here. Capacity equals the
            // processor count, so senders wait while the writer is busy.
            metadataInput = new BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>>(new DataflowBlockOptions
            {
                BoundedCapacity = Environment.ProcessorCount
            });
            // Writes one batch at a time, with capacity 1 and one worker, so rows from different
            // items never interleave in a writer. Exceptions are caught per batch, because an
            // unhandled one would fault the block and reject all later batches.
            MetadataOutputBlock = new ActionBlock<Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>>(async info =>
            {
                try
                {
                    // When the item has finished and per-file metadata is enabled, the rows are
                    // written synchronously and the item's export is finalized. Otherwise they are
                    // appended asynchronously to the item's writer.
                    if (info.Item2.ExportCompleted && SharePointListExporter.TaskSettings.Metadata.CreateMetadataForEachFile)
                    {
                        info.Item2.MetadataWriter.WriteRows(info.Item1, columnNames);
                        info.Item2.FinalizeExport();
                    }
                    else
                    {
                        await info.Item2.MetadataWriter.WriteRowsAsync(info.Item1, columnNames);
                    }
                }
                catch (Exception exception_)
                {
                    DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), sourceList.GetTitle(), new string[]
                    {
                        StringTable.ReadText345(),
                        exception_.Message
                    });
                }
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = 1,
                MaxDegreeOfParallelism = 1
            });
            metadataInput.LinkTo(MetadataOutputBlock, new DataflowLinkOptions
            {
                PropagateCompletion = true
            });
        }

        /// <summary>
        /// Acts only on existing directories, so file paths are skipped. The date is applied only
        /// when the text parses with the list's time zone. Failures are logged under the task's log
        /// id.
        /// </summary>
        private void SetCreatedDate(string path, string created, Guid logId)
        {
            try
            {
                if (LongPathFile2.DirectoryExists(path))
                {
                    DateTime dateTime = DateTime.MinValue;
                    if (SharePointListExporter.TaskSettings.FileOptions.RetainCreatedDate && ExportTaskBase.TryParseDate(created, timeZoneId, out dateTime, logId))
                    {
                        LongPathFile2.SetCreationTime(path, dateTime);
                    }
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(logId, StringTable.ReadText001(), StringTable.ReadTextAt20014Length50(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Same rules as SetCreatedDate, applied to the last-write time. It is called from
        /// ApplyModifiedDates after all files are in place.
        /// </summary>
        private void SetModifiedDate(string path, string modified, Guid logId)
        {
            try
            {
                if (LongPathFile2.DirectoryExists(path))
                {
                    DateTime dateTime = DateTime.MinValue;
                    if (SharePointListExporter.TaskSettings.FileOptions.RetainModifiedDate && ExportTaskBase.TryParseDate(modified, timeZoneId, out dateTime, logId))
                    {
                        LongPathFile2.SetLastWriteTime(path, dateTime);
                    }
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(logId, StringTable.ReadText001(), StringTable.ReadTextAt22534Length52(), new string[]
                {
                    path ?? string.Empty,
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Awaits each zip writer's creation, processes it and disposes it, then clears the map. An
        /// exception stops the loop and skips the Clear, so the remaining writers stay in the map
        /// unprocessed.
        /// </summary>
        private async Task DrainSiteTasksAsync()
        {
            try
            {
                foreach (Task<ZipArchiveWriter> siteTask in siteTasks.Values)
                {
                    ZipArchiveWriter writer = await siteTask;
                    await writer.ProcessAsync();
                    writer.Dispose();
                }
                siteTasks.Clear();
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadText343(), StringTable.ReadText381(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Runs after all items are queued. It waits for the pipelines, finishes zip output,
        /// removes an empty target tree when allowed, and then writes the list record with the
        /// decoded absolute list URL.
        /// </summary>
        private async Task FinishFolderAsync()
        {
            try
            {
                // The pipelines must finish before the zip writers are drained. Otherwise tasks
                // still running could add to a writer after it was processed and disposed.
                await CompletePipelineAsync().ConfigureAwait(false);
                await DrainSiteTasksAsync();
                string listType = string.Empty;

                // The target folder is deleted only for physical exports where empty top-level
                // folders are not wanted. It is deleted only if the recursive check finds no files
                // anywhere beneath it, and that check has already deleted the empty subfolders.
                if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && !SharePointListExporter.TaskSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems && LongPathFile2.DirectoryExists(destinationPath) && RemoveEmptyDirectories(destinationPath))
                {
                    LongPathFile2.DeleteDirectory(destinationPath, false);
                }
                // listType is not reassigned in this method, so ListType is written empty and
                // ListTitle takes its empty branch.
                itemDataRecord.ListType = listType;
                string result = await sourceList.GetServerRelativeUrlAsync();
                // The server-relative URL is resolved against the web URL and then URL-decoded.
                // For example, a web URL with a relative path "/sites/a/Shared%20Documents"
                // becomes an absolute URL ending in "Shared Documents".
                string text = new Uri(new Uri(sourceList.GetWeb().GetUrl()), result).AbsoluteUri;
                text = HttpUtility.UrlDecode(text);
                itemDataRecord.SourceUrl = text;
                itemDataRecord.ListTitle = (string.IsNullOrEmpty(listType)) ? string.Empty : PathHelper.GetParentDirectory(listType);
                await exporter.ListRecorder.WriteAsync(itemDataRecord);
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), sourceList.GetTitle(), new string[]
                {
                    StringTable.ReadText380(),
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Returns true when path holds no files and each subdirectory was itself empty and has
        /// been deleted. Given A/B with nothing in it and C holding one file, B is deleted, A
        /// returns true and is deleted, and C is kept and logged. The caller gets false. Errors
        /// also yield false, so nothing above a failing folder is removed.
        /// </summary>
        private bool RemoveEmptyDirectories(string path)
        {
            bool result = false;
            int fileCount = 0;
            int keptCount = 0;

            try
            {
                DirectoryInfo directoryInfo = new DirectoryInfo(path);
                // The loop stops at the first file, because only the presence of a file matters,
                // not the count.
                foreach (FileInfo file in directoryInfo.EnumerateFiles())
                {
                    Interlocked.Increment(ref fileCount);
                    break;
                }
                foreach (DirectoryInfo child in directoryInfo.EnumerateDirectories())
                {
                    // Recursion runs depth-first, so the innermost empty folders are deleted
                    // before their parents are tested.
                    if (RemoveEmptyDirectories(child.FullName))
                    {
                        LongPathFile2.DeleteDirectory(child.FullName, false);
                    }
                    else
                    {
                        Interlocked.Increment(ref keptCount);
                        // The kept-folder message is queued to the logger through a delegate
                        // rather than written inline.
                        DiagnosticLogger.Enqueue(delegate
                        {
                            DiagnosticLogger.GetInstance().WriteLine(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText378(), new string[]
                            {
                                StringTable.ReadText379(),
                                child.FullName
                            });
                        });
                    }
                }
                // A folder counts as empty only when it has no files and no surviving subfolders.
                result = (fileCount == 0 && keptCount == 0);
            }
            catch (Exception exception_)
            {
                result = false;
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText378(), new string[]
                {
                    path,
                    exception_.Message
                });
            }
            return result;
        }

        /// <summary>
        /// Completes the item chain first, then the metadata chain. Each wait has its own handler,
        /// so a failure in the item chain still lets the metadata chain be completed and flushed.
        /// </summary>
        private async Task CompletePipelineAsync()
        {
            try
            {
                if (itemQueue != null)
                {
                    itemQueue.Complete();
                    // Waiting on fileBlock also covers folderBlock. Because completion propagates,
                    // fileBlock completes only after folderBlock has finished and forwarded
                    // everything.
                    await Task.WhenAll(new Task[]
                    {
                        itemQueue.Completion,
                        fileBlock.Completion
                    }).ConfigureAwait(false);
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText375(), new string[]
                {
                    StringTable.ReadText376(),
                    exception_.Message
                });
            }
            try
            {
                if (metadataInput != null)
                {
                    // Must come after the item chain completes, because tasks running in that
                    // chain may still post metadata batches into metadataInput.
                    metadataInput.Complete();
                    await Task.WhenAll(new Task[]
                    {
                        metadataInput.Completion,
                        MetadataOutputBlock.Completion
                    }).ConfigureAwait(false);
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText375(), new string[]
                {
                    StringTable.ReadText377(),
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Fixes the target folder and, when a metadata file is wanted, builds the columns and
        /// opens or reuses the shared metadata writer. It returns early when the exporter is not
        /// running, when no metadata file is requested or the list is empty, and when per-file
        /// metadata is chosen.
        /// </summary>
        internal async Task PrepareExportTargetAsync()
        {
            try
            {
                if (!exporter.IsRunning)
                {
                    return;
                }
                string targetFolder = string.Empty;
                try
                {
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile)
                    {
                        // Item and folder targets export straight into the given destination. A
                        // list target gets its own subfolder named after the sanitized list title.
                        if (SourceItem.Kind == SharePointListExporter.ItemType.Item || SourceItem.Kind == SharePointListExporter.ItemType.Folder)
                        {
                            targetFolder = destinationPath;
                        }
                        else
                        {
                            // The status reports whether the list folder already existed. Only a
                            // new folder increments FolderCount on the list record.
                            if (Directory.Exists(Path.Combine(destinationPath, SharePointListExporter.SanitizeFileName(sourceList.GetTitle().TrimEnd()))))
                            {
                                actionStatus = StringTable.ReadText368();
                            }
                            else
                            {
                                Interlocked.Increment(ref itemDataRecord.FolderCount);
                                actionStatus = StringTable.ReadText369();
                            }
                            // Trailing dots are trimmed from the title before it is sanitized and
                            // combined. destinationPath itself is replaced, so every later task
                            // uses the list folder.
                            destinationPath = targetFolder = SharePointListExporter.CombineSafePath(destinationPath, SharePointListExporter.SanitizeFileName(sourceList.GetTitle().TrimEnd(new char[]
                            {
                                '.'
                            })));
                            // In per-version mode, a further subfolder named after the item title
                            // is appended below the list folder.
                            if (SharePointListExporter.TaskSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.MaintainEachVersionFiles && SourceItem.Kind != SharePointListExporter.ItemType.Item)
                            {
                                destinationPath = targetFolder = SharePointListExporter.CombineSafePath(destinationPath, SharePointListExporter.SanitizeFileName(listItem.GetTitle().TrimEnd(new char[]
                                {
                                    '.'
                                })));
                            }
                        }
                    }
                    else
                    {
                        targetFolder = destinationPath;
                        // Without physical file export, the destination is still created, because
                        // the metadata file is written there.
                        LongPathFile2.CreateDirectory(destinationPath);
                    }
                }
                catch (Exception exception_)
                {
                    // A failure here is recorded as -1 with a failure status for the action log.
                    // Metadata preparation still continues.
                    actionResult = -1;
                    actionStatus = StringTable.ReadText370();
                    DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText371(), new string[]
                    {
                        exception_.Message
                    });
                }
                // Nothing more is needed when no metadata file is requested or the list reports no
                // items.
                if (!SharePointListExporter.TaskSettings.Metadata.CreateMetadataFile || sourceList.GetItemCount() <= 0)
                {
                    return;
                }
                await BuildColumnListAsync();
                if (!Directory.Exists(SharePointListExporter.TempFolder))
                {
                    Directory.CreateDirectory(SharePointListExporter.TempFolder);
                }
                if (SharePointListExporter.TaskSettings.Metadata.UseDifferentPathForMetadata)
                {
                    // A separate metadata path overrides the folder computed above, but only for
                    // the metadata and permission output.
                    targetFolder = SharePointListExporter.TaskSettings.Metadata.MetadataFileExportPath.Trim();
                }
                // In per-file mode the columns are built, but no shared writer is opened and
                // permissions are not exported here.
                if (SharePointListExporter.TaskSettings.Metadata.CreateMetadataForEachFile)
                {
                    return;
                }
                // The metadata is first written to a uniquely named temporary file in TempFolder.
                // The exporter's MetadataFilePaths maps it to its final path.
                string tempPath = Path.Combine(SharePointListExporter.TempFolder, UniqueIdGenerator.GenerateUniqueId() + StringTable.ReadDotText() + SharePointListExporter.TaskSettings.Metadata.MetadataFileFormat);
                metadataStream = new MetadataStream(tempPath);
                // The key combines the site, web and list ids, and the item id when an item is
                // set. Exporters with the same key share one writer through
                // exporter.MetadataFilesByKey.
                string key = string.Format(StringTable.ReadText372(), siteContext.GetSite().GetId(), sourceList.GetWeb().GetId(), sourceList.GetId());
                DiagnosticLogger.GetInstance().WriteLine(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText373(), new string[]
                {
                    key
                });
                if (listItem != null)
                {
                    key += listItem.GetId().ToString();
                }
                // The first exporter for a key creates the writer, opens or appends the file,
                // writes the headers and registers both maps. Later ones only reuse the stored
                // writer.
                if (!exporter.MetadataFilesByKey.ContainsKey(key))
                {
                    metadataFile = FileMetadataWriter.Open(tempPath, SharePointListExporter.TaskSettings.Metadata.MetadataFileFormat, metadataStream, sourceList.GetTitle(), sourceList);
                    string fileName = FileNameBuilder.BuildMetadataFilePath(sourceList, listItem, targetFolder, metadataFile.Extension);
                    string metadataPath = Path.Combine(targetFolder, fileName + metadataFile.Extension);
                    // The file is opened before Initialize and the header row are written. In
                    // append mode the copied existing file is reopened first.
                    OpenMetadataFile(metadataPath, tempPath);
                    metadataFile.Initialize();
                    metadataFile.WriteColumnHeaders(columnInternalNames);
                    exporter.MetadataFilePaths.TryAdd(tempPath, metadataPath);
                    exporter.MetadataFilesByKey.TryAdd(key, metadataFile);
                    DiagnosticLogger.GetInstance().WriteLine(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText374(), new string[]
                    {
                        sourceList.GetListTypeName(),
                        sourceList.GetTitle(),
                        metadataPath
                    });
                }
                else
                {
                    metadataFile = exporter.MetadataFilesByKey[key];
                }
                // Permission rows are written into the shared metadata writer, so this requires
                // the writer set just above.
                if (SharePointListExporter.TaskSettings.PermissionOptions.ExportPermission)
                {
                    await ExportPermissionsAsync(targetFolder);
                }
            }
            catch (Exception exception_2)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText373(), new string[]
                {
                    exception_2.Message
                });
            }
        }

        /// <summary>
        /// Builds and records one action log entry for the list, using the current destinationPath,
        /// actionResult and actionStatus. The server-relative URL is awaited synchronously through
        /// Result.
        /// </summary>
        private void LogAction()
        {
            try
            {
                ActionLogEntry entry = new ActionLogEntry();
                entry.SourceIndex = 0;
                entry.ActionSourceAbsoluteURL = HttpUtility.UrlDecode(new Uri(new Uri(sourceList.GetWeb().GetUrl()), sourceList.GetServerRelativeUrlAsync().Result).AbsoluteUri);
                entry.ActionSourceBaseURL = entry.ActionSourceAbsoluteURL;
                entry.ActionItemName = sourceList.GetTitle();
                entry.ActionDestination = destinationPath;
                entry.ActionResult = actionResult;
                entry.ActionStatus = actionStatus;
                entry.ActionItemType = 1;
                entry.ActionID = StringTable.ReadText365();
                exporter.LogItemRecord(entry);
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadTextAt17664Length36(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Fills the shared statistics object with the destination, the action outcome and the
        /// decoded absolute list URL, then writes it. Fields that InitializeSiteAsync set before
        /// the call, such as ContentType and Tag, are kept as they are.
        /// </summary>
        private async Task WriteStatisticsAsync()
        {
            try
            {
                string str = await sourceList.GetServerRelativeUrlAsync();
                string str2 = HttpUtility.UrlDecode(new Uri(new Uri(sourceList.GetWeb().GetUrl()), str).AbsoluteUri);
                statistics.SiteTitle = destinationPath;
                statistics.OutputFolder = StringTable.ReadText365();
                statistics.SiteUrl = StringTable.ReadText365();
                statistics.Status = "";
                statistics.Level = 1;
                statistics.Owner = owner;
                statistics.Author = "";
                statistics.Revision = actionResult;
                statistics.ListDescription = actionStatus;
                statistics.ListTitle = str2;
                statistics.ExitCode = 0;
                statistics.Category = StringTable.ReadText366();
                statistics.FolderPath = StringTable.ReadEmptyFolderText();
                statistics.Notes = string.Empty;
                statistics.ExportedBytes = 0L;
                statistics.TotalBytes = 0L;
                exporter.StatisticsWriter.Write(statistics);
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText367(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Creates the folder if needed, then appends site and list permission rows to the metadata
        /// writer, using columnNames as keys. The membership file is skipped for the SharePoint
        /// 2007 family.
        /// </summary>
        private async Task ExportPermissionsAsync(string folder)
        {
            try
            {
                if (!LongPathFile2.DirectoryExists(folder))
                {
                    LongPathFile2.CreateDirectory(folder);
                }
                if (SharePointListExporter.TaskSettings.PermissionOptions.ExportSitePermissions)
                {
                    Dictionary<string, Dictionary<string, string>> result = await new PermissionsExporter(sourceList.GetWeb(), folder).GetPermissionsAsync();
                    metadataFile.WriteRows(result, columnNames);
                }
                if (SharePointListExporter.TaskSettings.PermissionOptions.ExportListPermissions)
                {
                    Dictionary<string, Dictionary<string, string>> result2 = await new PermissionDataProvider(sourceList, folder).GetPermissionsAsync();
                    metadataFile.WriteRows(result2, columnNames);
                }
                if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile && siteContext.GetVersionFamily() != SPVersionFamily.SP2007)
                {
                    await ExportRoleDefinitionsAsync(folder, sourceList.GetTitle());
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText364(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Writes the web's role definitions to a file in the given folder. Each role's permission
        /// list starts with one fixed entry followed by its permission kinds. The file name is
        /// formatted from the metadata file name built for the list.
        /// </summary>
        internal async Task ExportRoleDefinitionsAsync(string folder, string listTitle)
        {
            try
            {
                RoleDefinitionInformation roleInformation = new RoleDefinitionInformation();
                string fileName = FileNameBuilder.BuildMetadataFilePath(sourceList, null, folder, StringTable.ReadFileExtensionText());
                roleInformation.roleInfoFilePath = Path.Combine(folder, string.Format(StringTable.ReadText361(), fileName));
                List<SPRoleCache> roles = await sourceList.GetWeb().GetRoleDefinitionsAsync();
                foreach (SPRoleCache current in roles)
                {
                    RoleDefinition roleDefinition = new RoleDefinition();
                    roleDefinition.PermissionKindCollection.Add(StringTable.ReadText362());
                    foreach (Microsoft.SharePoint.Client.PermissionKind permissionKind in current.PermissionKinds)
                    {
                        roleDefinition.PermissionKindCollection.Add(permissionKind.ToString());
                    }
                    roleInformation.RoleDefinitonCollection.Add(new RoleDefinition
                    {
                        Name = current.Name,
                        PermissionKindCollection = roleDefinition.PermissionKindCollection
                    });
                }
                await roleInformation.SaveToFileAsync(roleInformation.roleInfoFilePath);
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText363(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Builds two parallel column lists, columnNames as internal-name keys and
        /// columnInternalNames as display-name headers. Both get the same fixed prefix length, then
        /// the selected field columns. The finally block logs the key count, and it runs even when
        /// building failed.
        /// </summary>
        private async Task BuildColumnListAsync()
        {
            try
            {
                try
                {
                    IList<FieldKey> fields = await sourceList.GetFieldsAsync();
                    // The five extended columns are added only for the SharePoint 2016 family, and
                    // never in the custom-column mode, which resets this flag.
                    bool addExtendedColumns = (siteContext.GetVersionFamily() == SPVersionFamily.SP2016);
                    // In per-version mode the columns come from the item's view fields, in view
                    // order. One field name is swapped before lookup, and view fields with no
                    // matching list field are dropped.
                    if (SharePointListExporter.TaskSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.MaintainEachVersionFiles && SourceItem.Kind != SharePointListExporter.ItemType.Item)
                    {
                        List<string> viewFields = await listItem.GetViewFieldsAsync();
                        foreach (string current in viewFields)
                        {
                            string fieldName = current;
                            if (fieldName == StringTable.ReadText349())
                            {
                                fieldName = StringTable.ReadText350();
                            }
                            FieldKey field = fields.Where(f => f.GetInternalName() == fieldName).FirstOrDefault();
                            if (field != null)
                            {
                                metadataColumns.Add(field);
                            }
                        }
                        columnNames = metadataColumns.Select(f => f.GetInternalName()).ToList();
                        columnInternalNames = metadataColumns.Select(f => f.GetDisplayName()).ToList();
                    }
                    else
                    {
                        // Fixed internal names that count as standard when all available columns
                        // are chosen. Discussion boards add one more.
                        List<string> standardColumns = new List<string>();
                        standardColumns.Add(StringTable.ReadText291());
                        standardColumns.Add(StringTable.ReadText292());
                        standardColumns.Add(StringTable.ReadText293());
                        standardColumns.Add(StringTable.ReadText003());
                        standardColumns.Add(StringTable.ReadText006());
                        standardColumns.Add(StringTable.ReadText294());
                        standardColumns.Add(StringTable.ReadText295());
                        standardColumns.Add(StringTable.ReadText296());
                        standardColumns.Add(StringTable.ReadFileRefColumn());
                        standardColumns.Add(StringTable.ReadText350());
                        SPListTemplateType templateType = await sourceList.GetTemplateTypeAsync();
                        if (templateType == SPListTemplateType.DiscussionBoard)
                        {
                            standardColumns.Add(StringTable.ReadText351());
                        }
                        switch (SharePointListExporter.TaskSettings.Metadata.ExportMetadataColumns)
                        {
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.AllDefaultColumn:
                                // Non-hidden fields are kept, plus one hidden field matched by
                                // internal name.
                                metadataColumns = fields.Where(f => !f.IsHidden() || f.GetInternalName() == StringTable.ReadText299()).ToList();
                                columnNames = metadataColumns.Select(f => f.GetInternalName()).ToList();
                                columnInternalNames = metadataColumns.Select(f => f.GetDisplayName()).ToList();
                                break;
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.AllAvailableColumns:
                                // Custom fields are kept, along with any field whose internal name
                                // is in the standard set above.
                                metadataColumns = fields.Where(f => f.IsCustomField() || standardColumns.Contains(f.GetInternalName())).ToList();
                                columnNames = metadataColumns.Select(f => f.GetInternalName()).ToList();
                                columnInternalNames = metadataColumns.Select(f => f.GetDisplayName()).ToList();
                                break;
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.CustomDefinedMetadataColumns:
                                addExtendedColumns = false;
                                // Requested names are matched to display names, ignoring case.
                                // Hidden fields and names with no match are skipped, and a name
                                // listed twice adds its field twice.
                                foreach (string columnName in SharePointListExporter.TaskSettings.Metadata.MetadataColumns)
                                {
                                    FieldKey field = fields.FirstOrDefault(f => string.Equals(columnName, f.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase));
                                    if (field != null && !field.IsHidden())
                                    {
                                        metadataColumns.Add(field);
                                    }
                                }
                                // The name lists are taken here. The two fields appended below are
                                // added to metadataColumns but appear in neither columnNames nor
                                // columnInternalNames.
                                columnNames = metadataColumns.Select(f => f.GetInternalName()).ToList();
                                columnInternalNames = metadataColumns.Select(f => f.GetDisplayName()).ToList();
                                FieldKey permissionField = fields.FirstOrDefault(f => string.Equals(StringTable.ReadText299(), f.GetInternalName(), StringComparison.InvariantCultureIgnoreCase));
                                if (permissionField != null)
                                {
                                    metadataColumns.Add(permissionField);
                                }
                                // The name field is added only when the user's selection does not
                                // already include it.
                                FieldKey nameField = metadataColumns.FirstOrDefault(f => string.Equals(StringTable.ReadText350(), f.GetInternalName(), StringComparison.InvariantCultureIgnoreCase));
                                if (nameField == null)
                                {
                                    nameField = fields.FirstOrDefault(f => string.Equals(StringTable.ReadText350(), f.GetInternalName(), StringComparison.InvariantCultureIgnoreCase));
                                    if (nameField != null)
                                    {
                                        metadataColumns.Add(nameField);
                                    }
                                }
                                break;
                            // Every field is used by both internal and display name, plus one
                            // extra fixed column at the end. metadataColumns is left unchanged
                            // here.
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.DefaultColumnsExceptPermission:
                                columnNames = fields.Select(f => f.GetInternalName()).ToList();
                                columnNames.Add(StringTable.ReadText299());
                                columnInternalNames = fields.Select(f => f.GetDisplayName()).ToList();
                                columnInternalNames.Add(StringTable.ReadText299());
                                break;
                        }
                    }
                    // Header prefix: ID, then the file-name column only for physical exports from
                    // document libraries, then two fixed columns, the extended columns, and
                    // permission columns when enabled. For a library with physical export and
                    // inherited permissions outside SP2016, that makes six header entries before
                    // the field columns.
                    List<string> list = new List<string>();
                    list.Add(StringTable.ReadIdColumn());
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && sourceList.GetBaseType() == SPBaseType.DocumentLibrary)
                    {
                        list.Add(StringTable.ReadFileNameColumn());
                    }
                    list.Add(StringTable.ReadText352());
                    list.Add(StringTable.ReadText306());
                    if (addExtendedColumns)
                    {
                        list.Add(StringTable.ReadText353());
                        list.Add(StringTable.ReadText354());
                        list.Add(StringTable.ReadText355());
                        list.Add(StringTable.ReadText356());
                        list.Add(StringTable.ReadText357());
                    }
                    if (SharePointListExporter.TaskSettings.PermissionOptions.ExportPermission)
                    {
                        list.Add(StringTable.ReadPermissionColumn());
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            list.Add(StringTable.ReadInheritedColumn());
                        }
                    }
                    list.AddRange(columnInternalNames);
                    columnInternalNames = list;
                    // Lists that are not document libraries get one trailing column when physical
                    // files are exported.
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && sourceList.GetBaseType() != SPBaseType.DocumentLibrary)
                    {
                        columnInternalNames.Add(StringTable.ReadText358());
                    }
                    // The key prefix mirrors the header prefix position by position, so the row
                    // values line up with their headers. Its second fixed entry differs from the
                    // header's.
                    List<string> list2 = new List<string>();
                    list2.Add(StringTable.ReadIdColumn());
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && sourceList.GetBaseType() == SPBaseType.DocumentLibrary)
                    {
                        list2.Add(StringTable.ReadFileNameColumn());
                    }
                    list2.Add(StringTable.ReadText352());
                    list2.Add(StringTable.ReadText350());
                    if (addExtendedColumns)
                    {
                        list2.Add(StringTable.ReadText353());
                        list2.Add(StringTable.ReadText354());
                        list2.Add(StringTable.ReadText355());
                        list2.Add(StringTable.ReadText356());
                        list2.Add(StringTable.ReadText357());
                    }
                    if (SharePointListExporter.TaskSettings.PermissionOptions.ExportPermission)
                    {
                        list2.Add(StringTable.ReadPermissionColumn());
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            list2.Add(StringTable.ReadInheritedColumn());
                        }
                    }
                    list2.AddRange(columnNames);
                    columnNames = list2;
                    if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile && sourceList.GetBaseType() != SPBaseType.DocumentLibrary)
                    {
                        columnNames.Add(StringTable.ReadText358());
                    }
                }
                catch (Exception exception_)
                {
                    DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText359(), new string[]
                    {
                        exception_.Message
                    });
                }
            }
            finally
            {
                DiagnosticLogger.GetInstance().WriteLine(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText359(), new string[]
                {
                    string.Format(StringTable.ReadText360(), columnNames.Count)
                });
            }
        }

        /// <summary>
        /// With append enabled and an existing file, the old file is copied over the temp path and
        /// opened for append. If the copy fails, neither open call happens. In every other case a
        /// new file is created.
        /// </summary>
        private void OpenMetadataFile(string metadataPath, string tempPath)
        {
            try
            {
                if (SharePointListExporter.TaskSettings.Metadata.AppendMetadataFile && LongPathFile.FileExists(metadataPath))
                {
                    if (LongPathFile.CopyFile(metadataPath, tempPath))
                    {
                        metadataFile.OpenForAppend();
                    }
                }
                else
                {
                    metadataFile.Create();
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadTextAt36050Length44(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Reads link records from SQLite with a fixed query and hands each one to
        /// ProcessEntityAsync. Without a SQLite writer, only a warning is logged and nothing is
        /// queued.
        /// </summary>
        private async Task ExportItemRowsAsync()
        {
            try
            {
                if (!exporter.IsRunning)
                {
                    return;
                }
                string text = string.Format(StringTable.ReadText347(), Array.Empty<object>());
                if (sqliteWriter != null)
                {
                    await sqliteWriter.ReadEntitiesAsync<ItemLinkRecord>(new SQLiteCommand(text), new Func<ItemLinkRecord, Task<bool>>(ProcessEntityAsync));
                }
                else
                {
                    DiagnosticLogger.GetInstance().WriteWarning(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText344(), new string[]
                    {
                        StringTable.ReadText348()
                    });
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText344(), new string[]
                {
                    exception_.Message
                });
            }
        }

        /// <summary>
        /// Returns one shared writer task per path. A new writer is built lazily and offered with
        /// TryAdd. If another thread added one first, that stored task is returned and an
        /// informational line is logged. If the entry vanished in the meantime, an error is logged
        /// and null is returned.
        /// </summary>
        internal Task<ZipArchiveWriter> GetOrLoadSite(string path)
        {
            Task<ZipArchiveWriter> task = null;
            if (siteTasks.TryGetValue(path, out task))
            {
                return task;
            }
            AsyncLazy<ZipArchiveWriter> lazyWriter = new AsyncLazy<ZipArchiveWriter>(new Func<ZipArchiveWriter>(() =>
            {
                ZipArchiveWriter writer = new ZipArchiveWriter(path);
                writer.OpenArchive();
                // The writer opens its archive inside the lazy factory, so callers awaiting the
                // task get an already opened archive.
                return writer;
            }), LazyThreadSafetyMode.PublicationOnly);
            task = lazyWriter.Value;
            if (siteTasks.TryAdd(path, task))
            {
                return task;
            }
            if (siteTasks.TryGetValue(path, out task) && task != null)
            {
                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.ReadText343(), StringTable.ReadTextAt12656Length48(), new string[]
                {
                    StringTable.ReadTextAt7778Length112()
                });
                return task;
            }
            DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadText343(), StringTable.ReadTextAt12656Length48(), new string[]
            {
                StringTable.ReadTextAt17774Length158()
            });
            return null;
        }

        /// <summary>
        /// Drops a path's writer from the map so DrainSiteTasksAsync will not process or dispose
        /// it. Returns false when the path has no entry.
        /// </summary>
        internal bool RemoveSiteTask(string path)
        {
            Task<ZipArchiveWriter> value = null;
            return siteTasks.TryRemove(path, out value);
        }

        /// <summary>
        /// Loads the site's item index and builds IdByTitle from it. The load is skipped when the
        /// exporter is not running or the site has no item cache. It stops adding titles as soon as
        /// the exporter stops.
        /// </summary>
        internal async Task LoadItemIndexAsync()
        {
            try
            {
                if (!exporter.IsRunning || siteContext.GetItemCache() == null)
                {
                    return;
                }
                ItemIndex itemIndex = await siteContext.LoadItemIndexAsync();
                ItemsById = itemIndex.GetItemsById();
                foreach (KeyValuePair<int, ItemDetails> current in ItemsById)
                {
                    if (!exporter.IsRunning)
                    {
                        break;
                    }
                    // Titles can repeat. Only the first id enumerated for a title is kept, and
                    // enumeration order of a ConcurrentDictionary is not defined.
                    if (!IdByTitle.ContainsKey(current.Value.Title))
                    {
                        IdByTitle.Add(current.Value.Title, current.Key);
                    }
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadExporterSourceName(), StringTable.ReadText346(), new string[]
                {
                    exception_.Message
                });
            }
        }

        internal List<string> ColumnNamesList
        {
            get
            {
                return columnNames;
            }
        }

        internal FileMetadataWriter MetadataFile
        {
            get
            {
                return metadataFile;
            }
        }

        internal List<string> ExportLogColumnsList
        {
            get
            {
                return exportLogColumns;
            }
        }

        /// <summary>
        /// Returns the header list, which holds display names, not internal names.
        /// </summary>
        internal List<string> ColumnInternalNamesList
        {
            get
            {
                return columnInternalNames;
            }
        }

        internal List<FieldKey> MetadataColumnItems
        {
            get
            {
                return metadataColumns;
            }
        }

        /// <summary>
        /// Producers post row batches here. Completing the item chain first in
        /// CompletePipelineAsync ensures batches from running tasks arrive before this queue is
        /// closed.
        /// </summary>
        internal BufferBlock<Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>> MetadataInputQueue
        {
            get
            {
                return metadataInput;
            }
        }

        internal ExportContext2 ItemDataRecord
        {
            get
            {
                return itemDataRecord;
            }
        }

        internal VersionFolderOptions VersionOptionsRecord
        {
            get
            {
                return versionOptions;
            }
        }

        internal ExportStatistics ActionRecordProperty
        {
            get
            {
                return statistics;
            }
        }

        internal List<string> ExtraColumnsList
        {
            get
            {
                return extraColumns;
            }
        }

        internal MetadataRuleExporter2 RuleExporterProperty
        {
            get
            {
                return ruleExporter;
            }
        }

        internal ItemExportType ExportType
        {
            get
            {
                return exportType;
            }
        }

        internal ExportTarget CurrentItem
        {
            get
            {
                return SourceItem;
            }
        }

        /// <summary>
        /// Creates and queues one export task for a stored item id while the exporter is running.
        /// Failures are logged per record. The return value reports whether the exporter is still
        /// running.
        /// </summary>
        private async Task<bool> ProcessEntityAsync(ItemLinkRecord entity)
        {
            try
            {
                if (exporter.IsRunning)
                {
                    ListItemInfo itemInfo = await sourceList.GetItemByIdAsync(entity.ItemId);
                    // Unlike QueueItemsAsync, no parent item is passed, because these records are
                    // exported relative to the list itself.
                    ExportTaskBase item = ExportTaskBase.Create(itemInfo, exporter, destinationPath, this, null);
                    await itemQueue.SendAsync(item).ConfigureAwait(false);
                }
            }
            catch (Exception exception_)
            {
                DiagnosticLogger.GetInstance().WriteError(sourceList.GetId(), StringTable.ReadText343(), StringTable.ReadText344(), new string[]
                {
                    exception_.Message
                });
            }
            return exporter.IsRunning;
        }

        /// <summary>
        /// One folder waiting for its last-write time. ErrorID is the log id used if applying the
        /// date fails.
        /// </summary>
        internal class ModifiedDateEntry
        {
            internal string Path
            {
                get;
                set;
            }

            internal string Modified
            {
                get;
                set;
            }

            internal Guid ErrorID
            {
                get;
                set;
            }
        }

        /// <summary>
        /// Flags, so Content | Metadata combine to 3 when both files and metadata are exported.
        /// </summary>
        [Flags]
        internal enum ItemExportType
        {
            Content = 1,
            Metadata = 2
        }
    }
}
