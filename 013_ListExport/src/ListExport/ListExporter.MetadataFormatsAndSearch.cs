/*
 * Maps column type names to a base type and uses it to find custom or standard metadata formats,
 * and fills a field template's tokens from a column's value mappings while recording at most one
 * error entry per item name in metadataErrors. It also strips markup and source prefixes from
 * strings, and defines the request objects that feed search hits and list-view items into the
 * exporter. Search hits pass from SearchCollector.OnCollect to a dispatcher picked at
 * construction: RowCollector buffers them as rows of searchResultTable, while DirectSearchSink
 * exports each one at once. AsyncRequest<T> builds a view query from the export columns, prepares
 * a T handler, and sends each collected item to an IExportListener. That listener is replaced by a
 * delegating one from CreateExportTask when the owner is enabled or reports idle.
 */
using System;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    using System.Collections.Generic;

    using System.Data;

    using System.Linq;

    using System.Text;

    using Diagnostics;

    using ExportModel;



    using Pelvera.SharePoint.Remoting.RequestManagement;

    using Pelvera.SharePoint.Remoting.Search;

    using Pelvera.SPListX.Exporting.ProcessManagement;

    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        /// <summary>
        /// Used as a format argument in every metadata error entry that ResolveFieldToken appends.
        /// </summary>
        private static readonly string MetadataErrorHeader = StringTable.ReadText110();

        /// <summary>
        /// Used as a format argument in every error entry, placed between the item name and the
        /// message.
        /// </summary>
        private static readonly string MetadataErrorSeparator = StringTable.ReadText111();

        /// <summary>
        /// Shared by all instances and null until the first GetBaseColumnType call builds it. Keys
        /// are type names and aliases; values are base type names.
        /// </summary>
        private static Dictionary<string, string> baseColumnTypes;

        /// <summary>
        /// Returns the base type for a known type name, and null for a null or unknown name. The
        /// dictionary uses the default comparer, so the lookup is ordinal and case-sensitive,
        /// although the callers then compare the result with format entries ignoring case.
        /// </summary>
        private static string GetBaseColumnType(string columnType)
        {
            if (columnType == null)
            {
                return null;
            }

            if (baseColumnTypes == null)
            {
                // The capacity of 19 equals the number of Add calls below. Add throws on a
                // duplicate key, so every key text must be distinct. Some keys map to themselves,
                // and the others are aliases that map to one of those self-mapped entries.
                var types = new Dictionary<string, string>(19);
                types.Add(StringTable.ReadStringAt43936Len8(), StringTable.ReadStringAt43936Len8());
                types.Add(StringTable.ReadStringAt5960Len12(), StringTable.ReadStringAt5960Len12());
                types.Add(StringTable.ReadText128(), StringTable.ReadStringAt5960Len12());
                types.Add(StringTable.ReadColumnTypeAlias3(), StringTable.ReadStringAt37310Len26());
                types.Add(StringTable.ReadStringAt37310Len26(), StringTable.ReadStringAt37310Len26());
                types.Add(StringTable.ReadStringAt5944Len12(), StringTable.ReadStringAt5944Len12());
                types.Add(StringTable.ReadText129(), StringTable.ReadStringAt5944Len12());
                types.Add(StringTable.ReadStringAt8998Len12(), StringTable.ReadStringAt8998Len12());
                types.Add(StringTable.ReadColumnTypeAlias8(), StringTable.ReadStringAt8998Len12());
                types.Add(StringTable.ReadColumnTypeAlias9(), StringTable.ReadStringAt36344Len30());
                types.Add(StringTable.ReadText130(), StringTable.ReadStringAt36344Len30());
                types.Add(StringTable.ReadStringAt36344Len30(), StringTable.ReadStringAt36344Len30());
                types.Add(StringTable.ReadStringAt7474Len24(), StringTable.ReadStringAt7474Len24());
                types.Add(StringTable.ReadText131(), StringTable.ReadStringAt7474Len24());
                types.Add(StringTable.ReadText132(), StringTable.ReadStringAt33664Len32());
                types.Add(StringTable.ReadText133(), StringTable.ReadStringAt33664Len32());
                types.Add(StringTable.ReadStringAt33664Len32(), StringTable.ReadStringAt33664Len32());
                types.Add(StringTable.ReadStringAt5704Len22(), StringTable.ReadStringAt5704Len22());
                types.Add(StringTable.ReadText134(), StringTable.ReadStringAt14428Len26());
                // The map is assigned only after all entries are added. If an Add throws, the
                // field stays null and the next call tries to build it again.
                baseColumnTypes = types;
            }

            string baseColumnType;
            // An unknown key gives null rather than throwing, and both Find... methods treat null
            // as "no format".
            return baseColumnTypes.TryGetValue(columnType, out baseColumnType) ? baseColumnType : null;
        }

        /// <summary>
        /// Looks in the user-configured MetadataCustomFormats list for the first entry whose
        /// columnType equals the base type, ignoring case. It returns null when the type has no
        /// base type, when nothing matches (List.Find returns default), or when an exception is
        /// thrown; the exception is logged and swallowed.
        /// </summary>
        private MetadataFormats FindCustomMetadataFormat(string columnType, string fieldName)
        {
            MetadataFormats format = null;

            try
            {
                string baseColumnType = GetBaseColumnType(columnType);
                if (baseColumnType != null)
                {
                    format = ExportSettings.Metadata.MetadataCustomFormats.Find(
                            delegate(MetadataFormats ctype) { return ctype.columnType.Equals(baseColumnType, StringComparison.InvariantCultureIgnoreCase); });
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText135(), ex.Message);
            }

            return format;
        }

        /// <summary>
        /// Same lookup as FindCustomMetadataFormat, but it searches the standard
        /// MetadataTypeCustomization list, so a caller can try custom formats first and fall back
        /// to these.
        /// </summary>
        private MetadataFormats FindStandardMetadataFormat(string columnType)
        {
            MetadataFormats format = null;

            try
            {
                string baseColumnType = GetBaseColumnType(columnType);
                if (baseColumnType != null)
                {
                    // Find returns the first matching entry in list order, so an earlier entry for
                    // a base type hides later ones.
                    format =
                            MetadataFormat.MetadataTypeCustomization.Find(
                                    delegate(MetadataFormats ctype)
                                        {
                                            return ctype.columnType.Equals(
                                                    baseColumnType, StringComparison.InvariantCultureIgnoreCase);
                                        });
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText135(), ex.Message);
            }

            return format;
        }

        /// <summary>
        /// Fills a template from the column's value mappings, using three token texts that are
        /// checked in a fixed order. If the whole template equals the first token, the token
        /// becomes the mapped value through column.ResolveValue. A second token becomes the
        /// mapping's TargetValue and a third becomes its DisplayValue. When a mapping is missing,
        /// the template is replaced by the raw value and an error is recorded. Each later check
        /// runs on the result of the earlier ones.
        /// </summary>
        private string ResolveFieldToken(
            string fieldTemplate,
            string fieldValue,
            ColumnDefinition column)
        {
            // Collects any message that ResolveValue reports through ref. An empty string means no
            // problem was reported.
            string s = string.Empty;
            try
            {
                if (fieldTemplate.Equals(StringTable.ReadText121()))
                {
                    // Colons become pipes before the lookup, so "a:b" is looked up as "a|b". This
                    // changed fieldValue is also what the later lookups and fallbacks use.
                    if (fieldValue.Contains(':'))
                    {
                        fieldValue = fieldValue.Replace(':', '|');
                    }

                    var t = column.FindMapping(fieldValue);
                    
                    if (t != null)
                    {
                        fieldTemplate = fieldTemplate.Replace(
                                StringTable.ReadText121(), 
                                column.ResolveValue(t.TargetValue, fieldValue, ref s));
                    }
                    else
                    {
                        // Entries are kept to one per item by a substring test on all the error
                        // text so far. An item whose name already appears anywhere in that text,
                        // even inside another item's entry, gets no new entry.
                        if (!metadataErrors.ToString().Contains(currentItemName))
                        {
                            metadataErrors.AppendFormat(
                                StringTable.ReadText122(), 
                                MetadataErrorHeader, 
                                currentItemName, 
                                MetadataErrorSeparator, 
                                StringTable.ReadText123(), 
                                Environment.NewLine);
                        }

                        // When no mapping exists, the template becomes the value, so the later
                        // token checks test the value text itself.
                        fieldTemplate = fieldValue;
                    }
                }

                // This is not an else branch, so it also runs after the first block. It replaces
                // every occurrence of the token with the mapping's TargetValue.
                if (fieldTemplate.Contains(StringTable.ReadText124()))
                {
                    var t = column.FindMapping(fieldValue);
                    
                    if (t != null)
                    {
                        fieldTemplate = fieldTemplate.Replace(
                                StringTable.ReadText124(), 
                                t.TargetValue);
                    }
                    else
                    {
                        if (!metadataErrors.ToString().Contains(currentItemName))
                        {
                            metadataErrors.AppendFormat(
                                StringTable.ReadText122(), 
                                MetadataErrorHeader, 
                                currentItemName, 
                                MetadataErrorSeparator, 
                                StringTable.ReadText125(), 
                                Environment.NewLine);
                        }

                        fieldTemplate = fieldValue;
                    }
                }

                // This uses the same lookup as above but inserts DisplayValue, and it uses the
                // same error message text as the TargetValue case.
                if (fieldTemplate.Contains(StringTable.ReadText126()))
                {
                    var t = column.FindMapping(fieldValue);

                    if (t != null)
                    {
                        fieldTemplate = fieldTemplate.Replace(
                                StringTable.ReadText126(), 
                                t.DisplayValue);
                    }
                    else
                    {
                        if (!metadataErrors.ToString().Contains(currentItemName))
                        {
                            metadataErrors.AppendFormat(
                                StringTable.ReadText122(), 
                                MetadataErrorHeader, 
                                currentItemName, 
                                MetadataErrorSeparator, 
                                StringTable.ReadText125(), 
                                Environment.NewLine);
                        }

                        fieldTemplate = fieldValue;
                    }
                }

                // A message from ResolveValue overrides even a successful replacement. The filled
                // template is dropped and the raw value is returned.
                if (!string.IsNullOrEmpty(s))
                {
                    if (!metadataErrors.ToString().Contains(currentItemName))
                    {
                        metadataErrors.AppendFormat(
                            StringTable.ReadText122(), 
                            MetadataErrorHeader, 
                            currentItemName, 
                            MetadataErrorSeparator, 
                            s, 
                            Environment.NewLine);
                    }

                    // This is the local fieldValue, so colons are already pipes if the first token
                    // branch ran.
                    return fieldValue;
                }
            }
            catch (Exception ex)
            {
                // Any exception, including a null template or value, is recorded once per item
                // like a missing mapping.
                if (!metadataErrors.ToString().Contains(currentItemName))
                {
                    metadataErrors.AppendFormat(
                        StringTable.ReadText122(), 
                        MetadataErrorHeader, 
                        currentItemName, 
                        MetadataErrorSeparator, 
                        ex.Message, 
                        Environment.NewLine);
                }

                LogProvider.GetInstance().WriteToLog(
                    StringTable.ReadText119(), StringTable.ReadText127(), ex.Message);
                // On failure the caller gets the value rather than a partly filled template.
                return fieldValue;
            }

            return fieldTemplate;
        }

        /// <summary>
        /// Removes every run from '&lt;' through the next '&gt;' in one pass, keeping the text
        /// outside the brackets. The output can never be longer than the input, so the buffer is
        /// sized to input.Length. Examples: "a&lt;b&gt;c" gives "ac"; an unclosed "x&lt;y" gives
        /// "x"; a stray '&gt;' is dropped, so "a&gt;b" gives "ab"; "&lt;a&lt;b&gt;c&gt;" gives "c".
        /// A null input throws.
        /// </summary>
        public static string StripHtmlTags(string input)
        {
            char[] array = new char[input.Length];
            int arrayIndex = 0;
            bool inside = false;

            for (int i = 0; i < input.Length; i++)
            {
                char let = input[i];
                if (let == '<')
                {
                    inside = true;
                    continue;
                }

                if (let == '>')
                {
                    inside = false;
                    continue;
                }

                if (!inside)
                {
                    array[arrayIndex] = let;
                    arrayIndex++;
                }
            }

            return new string(array, 0, arrayIndex);
        }

        /// <summary>
        /// Returns the text after a separator when the value contains one of four marker texts. The
        /// first three markers are checked as an if/else chain; the fourth is checked on its own
        /// and, if it matches, its result replaces any earlier one. The first marker uses its own
        /// separator, while the other three use a shared one. If the separator is missing, IndexOf
        /// gives -1, so the +1 makes the substring start at 0 and the whole value is returned.
        /// </summary>
        private string StripSourcePrefix(string sourceValue)
        {
            string s = sourceValue;
            try
            {
                if (sourceValue.Contains(StringTable.ReadText114()))
                {
                    s = sourceValue.Substring(sourceValue.IndexOf(StringTable.ReadSourcePrefixSeparator()) + 1);
                }
                else if (sourceValue.Contains(StringTable.ReadText115()))
                {
                    s =
                            sourceValue.Substring(
                                    sourceValue.IndexOf(StringTable.ReadText116()) + 1);
                }
                else if (sourceValue.Contains(StringTable.ReadText117()))
                {
                    s =
                            sourceValue.Substring(
                                    sourceValue.IndexOf(StringTable.ReadText116()) + 1);
                }

                // Runs even when an earlier branch matched, so this result takes precedence.
                if (sourceValue.Contains(StringTable.ReadText118()))
                {
                    s = sourceValue.Substring(sourceValue.IndexOf(StringTable.ReadText116()) + 1);
                }

                return s;
            }
            catch (Exception ex)
            {
                // An exception, for example a null value failing on Contains, is logged, and the
                // value is returned unchanged.
                LogProvider.GetInstance().WriteToLog(StringTable.ReadText119(), StringTable.ReadText120(), ex.Message);

                return sourceValue;
            }
        }

        /// <summary>
        /// Buffers each search hit as a new row of the parent's searchResultTable.
        /// </summary>
        internal class RowCollector : ISearchResultDispatcher
        {
            private readonly DataRowCollection rows;

            internal RowCollector(ListExporter parentInstance)
            {
                // Keeps the Rows collection, so the table must exist before any collector is
                // built. Its columns must be in the order title, path, created date, modified
                // date, because that is the order Rows.Add fills them.
                this.rows = parentInstance.searchResultTable.Rows;
            }

            public void DispatchSearchResult(string title, string path, string createdDate, string modifiedDate)
            {
                this.rows.Add(title, path, createdDate, modifiedDate);
            }
        }

        /// <summary>
        /// Exports each search hit as soon as it arrives instead of buffering it.
        /// </summary>
        internal class DirectSearchSink : ISearchResultDispatcher
        {
            private readonly ListExporter exporter;

            internal DirectSearchSink(ListExporter parentInstance)
            {
                this.exporter = parentInstance;
            }

            public void DispatchSearchResult(string title, string path, string createdDate, string modifiedDate)
            {
                // The path is registered before the export call. Note that the dates are passed
                // modified first, created second.
                this.exporter.RegisterSearchResultPath(path);
                this.exporter.ExportSearchResult(title, path, modifiedDate, createdDate);
            }
        }

        private partial struct ExportItemInfo
        {
            /// <summary>
            /// -1 marks the label as a plain library address with no index.
            /// </summary>
            private readonly int index;

            private readonly string docSetFolderPath;

            internal ExportItemInfo(string libraryUrl)
            {
                this.index = -1;
                this.docSetFolderPath = libraryUrl;
            }

            internal ExportItemInfo(int index, string docSetFolderPath)
            {
                this.index = index;
                this.docSetFolderPath = docSetFolderPath;
            }

            /// <summary>
            /// Returns only the path for the -1 case; otherwise it formats the path and index with
            /// the same format text that CreateExportTask uses for item paths.
            /// </summary>
            internal string FormatLabel()
            {
                if (this.index == -1)
                {
                    return this.docSetFolderPath;
                }

                return string.Format(StringTable.ReadText038(), this.docSetFolderPath, this.index);
            }
        }

        /// <summary>
        /// Carries one search query, its service type and its URL, and sends each result to the
        /// dispatcher chosen once in the constructor.
        /// </summary>
        private class SearchCollector : ISearchRequest, IResultCollector, IUrlRequest, IExportRequest
        {
            private readonly ListExporter exporter;

            private readonly string url;

            private readonly ISearchQuery query;

            private readonly SearchServiceType serviceType;

            private readonly ISearchResultDispatcher dispatcher;

            internal SearchCollector(ListExporter parentInstance, string url, ISearchQuery query, SearchServiceType serviceType)
            {
                this.exporter = parentInstance;

                this.url = url;

                this.query = query;

                this.serviceType = serviceType;

                // When EnableSearchBuffering is on, hits are buffered into rows for later
                // processing; otherwise each hit is exported as it is collected.
                if (parentInstance.Settings.SearchRuleSettings.EnableSearchBuffering)
                {
                    this.dispatcher = new ListExporter.RowCollector(parentInstance);
                }
                else
                {
                    this.dispatcher = new ListExporter.DirectSearchSink(parentInstance);
                }
            }

            public ISearchQuery SearchQuery
            {
                get { return this.query; }
            }

            public SearchServiceType SearchServiceType
            {
                get { return this.serviceType; }
            }

            public void OnCollect(ICollectResult result)
            {
                // This is a hard cast outside the try block, so a result of another type throws to
                // the caller instead of being logged.
                var searchResultParameters = (SearchResultParameters)result;
                try
                {
                    // Once the exporter can no longer export, every pending SearchWait request is
                    // stopped and the current result is dropped.
                    if (this.exporter.CanExport)
                    {
                        LogProvider.GetInstance().WriteToLog(
                            StringTable.ReadText109(), 
                            StringTable.ReadText106(), 
                            searchResultParameters.Title(), 
                            searchResultParameters.Path(), 
                            searchResultParameters.Created().ToString(), 
                            searchResultParameters.Modified().ToString());
                        // The created and modified values are turned into text with ToString
                        // before they reach the dispatcher.
                        this.dispatcher.DispatchSearchResult(
                            searchResultParameters.Title(), 
                            searchResultParameters.Path(), 
                            searchResultParameters.Created().ToString(), 
                            searchResultParameters.Modified().ToString());
                    }
                    else
                    {
                        this.exporter.RequestContext.RequestManager.
                                StopRequests(RequestType.SearchWait);

                        return;
                    }
                }
                catch (Exception ex)
                {
                    // Errors while dispatching one hit are logged and swallowed, so collection
                    // goes on with the next hit.
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadText109(), StringTable.ReadText106(), ex.Message);
                }
            }

            public string Url
            {
                get { return this.url; }
            }
        }

        /// <summary>
        /// Runs one list-view collection for a list, turning each collected item into an export
        /// call through a listener. T is created with new() and prepared as the item handler.
        /// </summary>
        public class AsyncRequest<T> : IListViewRequest, IListItemCollector, IResultCollector, IUrlRequest, IExportRequest
            where T : IListItemExportHandler, new()
        {
            private readonly ListExporter owner;

            private readonly string url;

            private readonly string relativeUrl;

            private readonly string viewName;

            private readonly Guid listGuid;

            private readonly ListViewDefinition view;

            /// <summary>
            /// Starts equal to initialHierarchyLevel; both fields are set from the same constructor
            /// argument.
            /// </summary>
            private double treeViewHierarchyLevel;

            private double initialHierarchyLevel;

            private object exportOptions;

            private readonly string contextPrefix;

            private object sourceContext;

            private readonly ExportEnvironment environment;

            private ViewQueryBuilder viewQuery;

            private Guid viewGuid;

            private IListItemExportHandler itemExporter;

            private IExportListener listener;

            /// <summary>
            /// Reset to zero by OnPrepareCollect before each collection.
            /// </summary>
            private int collectCount;

            private int exportedCount;

            /// <summary>
            /// Increased on each non-folder CreateExportTask call, so each call gets a new item
            /// path number.
            /// </summary>
            private int folderIndex;

            /// <summary>
            /// Counts ignored items across this whole request; unlike collectCount, it is never
            /// reset here.
            /// </summary>
            private int ignoredCount;

            internal AsyncRequest
                    (ListExporter parentInstance, 
                     string siteUrl, 
                     string viewUrl, 
                     string viewName, 
                     Guid listGuid, 
                     ListViewDefinition view, 
                     double treeViewHierarchyLevel, 
                     string contextPrefix)
            {
                this.owner = parentInstance;
                this.url = siteUrl;
                this.relativeUrl = viewUrl;
                this.viewName = viewName;
                this.listGuid = listGuid;
                this.view = view;
                this.treeViewHierarchyLevel = treeViewHierarchyLevel;
                this.initialHierarchyLevel = treeViewHierarchyLevel;
                this.exportOptions = this.owner.ExportOptions;
                this.contextPrefix = contextPrefix;
                this.sourceContext = this.owner.ExportEnvironment.GetSiteContext();
                this.environment = this.owner.ExportEnvironment;

                // Steps: each export column's encoded internal name is wrapped in fixed text to
                // form the view fields; batch requests are turned on for the site context; the
                // query and query options are set to the same fixed text; then T is created and
                // prepared.
                this.viewQuery = new ViewQueryBuilder();
                if (view != null)
                {
                    this.viewGuid = view.GetId();
                }

                var stringBuilder = new StringBuilder();
                foreach (ColumnDefinition exportField in this.environment.GetExportColumns())
                {
                    stringBuilder.Append(StringTable.ReadText107() + CryptoHelper.FilterFormatter.EncodeValue(exportField.GetInternalName()) + StringTable.ReadText108());
                }

                this.viewQuery.SetViewFields(stringBuilder.ToString());
                this.environment.GetSiteContext().RequestManager.SetBatchRequests(true);
                this.viewQuery.SetQuery(StringTable.ReadText046());
                this.viewQuery.SetQueryOptions(StringTable.ReadText046());
                this.itemExporter = new T();
                this.itemExporter.Prepare(parentInstance, this.environment, this.view, this.viewName, contextPrefix);

                // When the owner is already enabled, a delegating listener is used straight away
                // and the constructor returns. In that case the handler's GetQueryString is never
                // applied to the view query.
                if (parentInstance.IsEnabled)
                {
                    this.listener = this.CreateExportTask();
                    return;
                }

                // Otherwise the handler may replace the view query, and items go through an
                // ExportListener around that handler until a CheckIdle notification swaps it out.
                this.viewQuery = this.itemExporter.GetQueryString(ref this.viewQuery);
                this.listener = new ListExporter.ExportListener(this.itemExporter);
            }

            public bool CollectFolderOnly
            {
                // Read from settings on every access, so a change made during a run takes effect
                // at once.
                get { return this.owner.Settings.FolderOptions.ImportFolderStructureOnly; }
            }

            public RequestResultType CollectResultType
            {
                get { return RequestResultType.SPRequestResultControl; }
            }

            public void OnEndCollect(ListItemCollectState state)
            {
            }

            public void OnPrepareCollect()
            {
                this.collectCount = 0;
            }

            public string RelativeUrl
            {
                get { return this.relativeUrl; }
            }

            public Guid ViewGuid
            {
                get { return this.viewGuid; }
            }

            public ViewQueryBuilder ViewQuery
            {
                get { return this.viewQuery; }
            }

            public Guid ListGuid
            {
                get { return this.listGuid; }
            }

            public string Url
            {
                get { return this.url; }
            }

            public int ExportedCount
            {
                get { return this.exportedCount; }
            }

            public void OnCollect(ICollectResult result)
            {
                try
                {
                    // Uses "as", so a result that is not an ExportItemResult reaches the listener
                    // as null. Listener exceptions are logged and swallowed.
                    this.listener.OnExport(result as ExportItemResult);
                }
                catch (Exception ex)
                {
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadText105(), StringTable.ReadText106(), ex.Message);
                }
            }

            public void OnNotify(NotificationEventType notificationEventType)
            {
                switch (notificationEventType)
                {
                    case NotificationEventType.CheckIdle:
                        // The type check is exact, so only a plain ExportListener is replaced.
                        // After the swap, the listener is a DelegatingExportListener, so later
                        // CheckIdle notifications do nothing.
                        if (typeof(ListExporter.ExportListener).Equals(this.listener.GetType()))
                        {
                            this.listener = this.CreateExportTask();
                            this.owner.IsEnabled = true;
                            LogProvider.GetInstance().WriteToLog(StringTable.ReadText097(), StringTable.ReadText103(), StringTable.ReadText104());
                        }

                        break;
                    default:
                        break;
                }
            }

            /// <summary>
            /// Builds the delegating listener. It first clears the owner's two waiting flags and
            /// notifies the task runner, and it refreshes the status when a current folder path is
            /// set; these steps happen even if creating the handler then fails. Folder handlers use
            /// FolderRequestPayload unless the folder export mode is 1, in which case they use
            /// ItemExporter. Any other handler type gets a FolderExportHandler under a numbered
            /// item path.
            /// </summary>
            private IExportListener CreateExportTask()
            {
                IExportListener exportHandler = null;
                try
                {
                    this.owner.waitingForCollect = false;
                    this.owner.waitingForExport = false;
                    this.owner.TaskRunnerEventSource.Notify(true);
                    if (!string.IsNullOrEmpty(this.owner.currentFolderPath))
                    {
                        this.owner.statusMessage = StringTable.ReadText099();
                        this.owner.UpdateStatus();
                    }

                    if (this.itemExporter.ExportHandlerType == ListItemExportHandlerType.Folder)
                    {
                        IListItemExportHandler folderHandler;
                        if (this.environment.GetFolderExportMode() != 1)
                        {
                            folderHandler = new ListExporter.FolderRequestPayload();
                        }
                        else
                        {
                            folderHandler = new ListExporter.ItemExporter();
                        }

                        folderHandler.Prepare(this.owner, this.environment, this.view, this.viewName, this.contextPrefix);
                        
                        exportHandler = new ListExporter.DelegatingExportListener(folderHandler);
                    }
                    else
                    {
                        // The assignment inside the argument gives the new value, so the first
                        // call formats contextPrefix with 1, the next with 2, and so on.
                        var itemPath = string.Format(StringTable.ReadText038(), this.contextPrefix, this.folderIndex = this.folderIndex + 1);
                        IListItemExportHandler fileHandler = new ListExporter.FolderExportHandler();
                        fileHandler.Prepare(this.owner, this.environment, this.view, this.viewName, itemPath);
                        
                        exportHandler = new ListExporter.DelegatingExportListener(fileHandler);
                    }
                }
                catch (Exception ex)
                {
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadText100(), StringTable.ReadText101(), ex.Message);
                }

                // Exceptions above are only logged, so a null handler here is turned into an
                // ApplicationException for the constructor or OnNotify to handle.
                if (exportHandler == null)
                {
                    throw new ApplicationException(StringTable.ReadText102());
                }

                return exportHandler;
            }

            /// <summary>
            /// Counts the ignored item and shows the running count together with the item's title,
            /// or with a text built from its id when the item element has no title attribute.
            /// </summary>
            public void OnIgnore(ICollectResult result)
            {
                try
                {
                    var exportResult = result as ExportItemResult;
                    // The count and the status message are set before the result is used. If the
                    // result is not an ExportItemResult, the null dereference below is logged, but
                    // those two updates remain.
                    this.ignoredCount++;
                    this.owner.statusMessage = string.Format(StringTable.ReadText094(), this.ignoredCount);
                    if (exportResult.GetItemElement() != null &&
                        exportResult.GetItemElement().HasAttribute(StringTable.ReadText095()))
                    {
                        this.owner.currentItemTitle = exportResult.GetItemElement().GetAttribute(StringTable.ReadText095());
                    }
                    else
                    {
                        this.owner.currentItemTitle = string.Format(StringTable.ReadText096(), exportResult.GetItemId());
                    }

                    this.owner.UpdateStatus();
                    this.owner.TaskRunnerEventSource.Notify(true);
                }
                catch (Exception ex)
                {
                    LogProvider.GetInstance().WriteToLog(StringTable.ReadText097(), StringTable.ReadText098(), ex.Message);
                }
            }
        }

        public partial class ExportListener : IExportListener
        {
            /// <summary>
            /// Keeps the handler in wrappedExporter; AsyncRequest creates one of these around its
            /// prepared T handler when the owner is not enabled.
            /// </summary>
            public ExportListener(IListItemExportHandler exportHandler)
            {
                this.wrappedExporter = exportHandler;
            }
        }
    }
}
