/*
 * Runs a SharePoint search through either the REST or the SOAP search endpoint and passes each hit
 * to an async callback as a SearchItem. The constructor picks one nested handler from the
 * context's ApiHandlerType, and the outer GetItemsAsync and BuildSearchQuery simply forward to it.
 * Each handler's GetItemsAsync first calls owner.BuildSearchQuery, which comes back to the same
 * handler. That call rebuilds the request text from the caller's query in SearchQuery plus paging
 * and option values read from the owner. The handler then sends the request, parses the XML reply
 * and invokes the callback once per result until the callback returns false. Failures while
 * building, sending or parsing are logged and swallowed, so callers get a completed task with
 * fewer items or none, never an exception from these paths.
 */
namespace Pelvera.SharePoint.Core {
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Xml;
    using System.Xml.XPath;
    using Pelvera.Logging;
    using Pelvera.SharePoint.Core.EnterpriseSearchManagement;

    /// <summary>
    /// Wraps one caller-supplied query and the handler that turns it into a request. The REST or
    /// SOAP choice is made once in the constructor and never changes for the life of the object.
    /// </summary>
    public class SPSearchRequestHandler : Query {
        /// <summary>
        /// Holds the caller's raw query text. The REST handler puts it at the front of its request,
        /// and the SOAP handler puts it inside a WHERE clause. Neither handler appends to this
        /// builder.
        /// </summary>
        internal StringBuilder SearchQuery { get; private set; }
        /// <summary>
        /// Supplies the web, the handler type, the HTTP cookies and credentials, and the document
        /// fetch used by the handlers.
        /// </summary>
        private readonly SPClaimsContext context;
        private readonly RequestHandler requestHandler;

        internal SPSearchRequestHandler(SPClaimsContext context, StringBuilder searchQuery, QuerySettings settings) : base(context.Web, null, settings) {
            this.context = context;
            SearchQuery = searchQuery;
            // Any value other than Rest falls through to the SOAP handler.
            if (this.context.ApiHandlerType == WebApiHandlerType.Rest) {
                requestHandler = new RestHandler(this, this.context, searchQuery);
                return;
            }
            requestHandler = new SoapHandler(this, this.context, searchQuery);
        }

        /// <summary>
        /// The returned task completes normally even when the search fails, because the handlers
        /// log and swallow exceptions. A callback result of false ends the enumeration early.
        /// </summary>
        internal Task GetItemsAsync(Func<SearchItem, Task<bool>> action) {
            return requestHandler.GetItemsAsync(action);
        }

        /// <summary>
        /// Forwards to the active handler, which rebuilds its own request text from the current
        /// owner values. Both handlers call this at the start of GetItemsAsync, so paging changes
        /// made between calls are picked up.
        /// </summary>
        protected override void BuildSearchQuery() {
            requestHandler.BuildSearchQuery();
        }

        /// <summary>
        /// Shared base for the two transports. It holds the owner and context and the request
        /// builder that BuildSearchQuery fills and GetItemsAsync sends.
        /// </summary>
        private abstract class RequestHandler {
            protected readonly SPClaimsContext context;
            protected readonly SPSearchRequestHandler owner;
            /// <summary>
            /// The initial builder is replaced in the constructor. After the first build, this
            /// holds the full request text rather than the caller's query.
            /// </summary>
            internal StringBuilder searchQuery = new StringBuilder();

            internal abstract void BuildSearchQuery();

            internal abstract Task GetItemsAsync(Func<SearchItem, Task<bool>> action);

            protected RequestHandler(SPSearchRequestHandler spSearchRequestHandler, SPClaimsContext context, StringBuilder searchQuery) {
                this.context = context;
                owner = spSearchRequestHandler;
                // At first this is the same builder object as owner.SearchQuery. BuildSearchQuery
                // replaces the reference instead of appending to it. That keeps the caller's query
                // unchanged and stops repeated calls from piling parameters onto it.
                this.searchQuery = searchQuery;
            }

            /// <summary>
            /// No filter condition by default. Only the SOAP handler overrides this.
            /// </summary>
            internal virtual string GetSearchCondition(SearchResultType searchResultType) {
                return string.Empty;
            }
        }

        /// <summary>
        /// Sends the query as URL parameters and reads the reply as XML with key/value elements.
        /// </summary>
        private sealed class RestHandler : RequestHandler {
            internal RestHandler(SPSearchRequestHandler spSearchRequestHandler, SPClaimsContext context, StringBuilder searchQuery) : base(spSearchRequestHandler, context, searchQuery) {
            }

            internal override void BuildSearchQuery() {
                try {
                    // A fresh builder on every call, so parameters from an earlier build are not
                    // repeated.
                    searchQuery = new StringBuilder();
                    // The caller's text comes first and each parameter below starts with an
                    // ampersand. The owner's text therefore has to end where URL parameters can
                    // follow.
                    searchQuery.Append(owner.SearchQuery);
                    // Requests the four properties that GetItemsAsync reads, plus Description and
                    // Author, which it does not read.
                    searchQuery.Append("&selectproperties='Title,Path,Description,contentclass,LastModifiedTime,Author'");
                    // Paging comes from the owner, so moving StartAt and calling GetItemsAsync
                    // again fetches the next page.
                    searchQuery.Append("&startrow=" + owner.StartAt.ToString());
                    searchQuery.Append("&rowlimit=" + owner.RowLimit.ToString());
                    // These values use default formatting and are not lower-cased, unlike the same
                    // options in the SOAP packet.
                    searchQuery.AppendFormat("&enablestemming='{0}'", owner.EnableStemming);
                    searchQuery.AppendFormat("&trimduplicates='{0}'", owner.TrimDuplicates);
                    searchQuery.AppendFormat("&ignoreallnoisequery='{0}'", owner.IgnoreAllNoiseQuery);
                } catch (Exception ex) {
                    // On failure, the builder keeps whatever was appended before the exception,
                    // and GetItemsAsync still sends that text.
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.RestHandler", "BuildSearchQuery", ex.Message);
                }
            }

            internal override async Task GetItemsAsync(Func<SearchItem, Task<bool>> action) {
                try {
                    // Rebuilds the request through the owner so the current StartAt, RowLimit and
                    // option values are used.
                    owner.BuildSearchQuery();
                    // No cancellation is possible here. Any retry behaviour lives inside the
                    // context call.
                    XPathDocument document = await context.GetDocumentAsyncWithRetry(searchQuery.ToString(), CancellationToken.None);
                    // The d prefix in these XPath expressions is resolved through
                    // SPClaimsContext.DefaultNamespaces.
                    XPathNodeIterator queryNodes = document.CreateNavigator().Select("//d:query", SPClaimsContext.DefaultNamespaces);
                    foreach (XPathNavigator queryNode in queryNodes) {
                        XPathNodeIterator tableNodes = queryNode.Select("//d:Table", SPClaimsContext.DefaultNamespaces);
                        foreach (XPathNavigator tableNode in tableNodes) {
                            // Each element carries one Key and one Value child. A missing child
                            // gives null through the null-conditional operator instead of
                            // throwing.
                            XPathNodeIterator elementNodes = tableNode.Select("//d:element", SPClaimsContext.DefaultNamespaces);
                            // These four values accumulate across elements and are cleared only
                            // after an item is emitted. The order in which the keys arrive does
                            // not matter.
                            string path = string.Empty;
                            string title = string.Empty;
                            string contentClass = string.Empty;
                            string modifiedTime = string.Empty;
                            // Example: elements Title, Path, contentclass and LastModifiedTime
                            // arrive in that order with non-empty values. The first three only
                            // store their value. The fourth sees the other three filled, emits one
                            // SearchItem and resets all four.
                            foreach (XPathNavigator elementNode in elementNodes) {
                                string key = elementNode.SelectSingleNode("d:Key", SPClaimsContext.DefaultNamespaces)?.Value;
                                string value = elementNode.SelectSingleNode("d:Value", SPClaimsContext.DefaultNamespaces)?.Value;
                                bool itemComplete;
                                switch (key) {
                                    case "Path":
                                        path = value;
                                        // An item is complete when the value just read is stored
                                        // and the other three are already non-empty. The new value
                                        // itself is not checked here.
                                        itemComplete = !string.IsNullOrEmpty(title) && !string.IsNullOrEmpty(contentClass) && !string.IsNullOrEmpty(modifiedTime);
                                        break;
                                    case "Title":
                                        title = value;
                                        itemComplete = !string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(contentClass) && !string.IsNullOrEmpty(modifiedTime);
                                        break;
                                    case "contentclass":
                                        contentClass = value;
                                        itemComplete = !string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(title) && !string.IsNullOrEmpty(modifiedTime);
                                        break;
                                    case "LastModifiedTime":
                                        modifiedTime = value;
                                        itemComplete = !string.IsNullOrEmpty(path) && !string.IsNullOrEmpty(title) && !string.IsNullOrEmpty(contentClass);
                                        break;
                                    // Inside the switch, continue moves on to the next element, so
                                    // keys such as Description or Author are skipped without
                                    // touching itemComplete.
                                    default:
                                        continue;
                                }
                                if (!itemComplete) {
                                    continue;
                                }
                                // The modified time is parsed only at emit time. A text that
                                // cannot be parsed gives DateTime.MinValue rather than dropping
                                // the item.
                                if (!await action(new SearchItem() { Path = path, ItemName = title, ItemType = contentClass, LastModifiedDate = GetDateTime(modifiedTime) })) {
                                    // A false result from the callback stops reading any
                                    // further results.
                                    return;
                                }
                                // Resetting here keeps values from one result out of the next
                                // result's completeness check.
                                path = string.Empty;
                                title = string.Empty;
                                contentClass = string.Empty;
                                modifiedTime = string.Empty;
                            }
                        }
                    }
                } catch (Exception ex) {
                    // Logs the caller's original query rather than the built request. The
                    // exception is swallowed, so items already passed to the callback stay
                    // delivered.
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchService.RestHandler", "GetItemsAsync", owner.SearchQuery.ToString(), ex.Message);
                }
            }

            /// <summary>
            /// Turns a modified-time text into a DateTime, returning DateTime.MinValue when parsing
            /// fails.
            /// </summary>
            private DateTime GetDateTime(string modifiedDate) {
                DateTime date = DateTime.MinValue;
                try {
                    // Keeps only the first space-separated token, so a multi-valued field uses its
                    // first value. A time part after a space is dropped as well.
                    string[] newdate = modifiedDate.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    if (newdate.Length > 0) {
                        modifiedDate = newdate[0];
                    }
                } catch (Exception ex) {
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchService", "GetDateTime", "Handling multiple modified / created date values", ex.Message);
                }
                try {
                    // Convert.ToDateTime parses with the current culture. The result therefore
                    // depends on the machine's regional settings.
                    date = Convert.ToDateTime(modifiedDate);
                } catch (Exception ex) {
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchService", "GetDateTime", "Parsing modified / created date", ex.Message);
                }
                return date;
            }
        }

        /// <summary>
        /// Sends the query as an MSSQLFT QueryPacket to the search.asmx web service and reads
        /// results from Properties elements.
        /// </summary>
        private sealed class SoapHandler : RequestHandler {
            public SoapHandler(SPSearchRequestHandler spSearchRequestHandler, SPClaimsContext context, StringBuilder searchQuery) : base(spSearchRequestHandler, context, searchQuery) {
            }

            /// <summary>
            /// Maps a result type to a full-text filter expression. Types not listed here,
            /// including AllResults, give an empty string. FormLibrary yields the same condition as
            /// DocumentLibrary. The Office document types match on a list of FileExtension values
            /// joined with OR.
            /// </summary>
            internal override string GetSearchCondition(SearchResultType searchResultType) {
                string condition = string.Empty;
                switch (searchResultType) {
                    case SearchResultType.Announcements:
                        condition = "ContentClass='STS_ListItem_Announcements'";
                        break;
                    case SearchResultType.Contacts:
                        condition = "ContentClass='STS_ListItem_Contacts'";
                        break;
                    case SearchResultType.GenericList:
                        condition = "ContentClass='STS_ListItem_GenericList'";
                        break;
                    case SearchResultType.DocumentLibrary:
                        condition = "ContentClass='STS_ListItem_DocumentLibrary'";
                        break;
                    case SearchResultType.DataConnectionLibrary:
                        condition = "ContentClass='STS_List_DataConnectionLibrary'";
                        break;
                    case SearchResultType.DiscussionBoard:
                        condition = "ContentClass='STS_ListItem_DiscussionBoard'";
                        break;
                    case SearchResultType.AllDocuments:
                        condition = "IsDocument=1";
                        break;
                    case SearchResultType.Events:
                        condition = "ContentClass='STS_ListItem_Events'";
                        break;
                    case SearchResultType.ExcelDocuments:
                        condition = "FileExtension='xls' OR FileExtension='xlsx' OR FileExtension='xlsm' OR FileExtension='xlsb' OR FileExtension='ods'";
                        break;
                    case SearchResultType.FormLibrary:
                        condition = "ContentClass='STS_ListItem_DocumentLibrary'";
                        break;
                    case SearchResultType.Issues:
                        condition = "ContentClass='STS_ListItem_IssueTracking'";
                        break;
                    case SearchResultType.KPIList:
                        condition = "ContentClass='STS_ListItem_432'";
                        break;
                    case SearchResultType.Links:
                        condition = "ContentClass='STS_ListItem_Links'";
                        break;
                    case SearchResultType.PictureLibrary:
                        condition = "ContentClass='STS_ListItem_PictureLibrary'";
                        break;
                    case SearchResultType.PowerPointPresentation:
                        condition = "FileExtension='ppt' OR FileExtension='pptx' OR FileExtension='pptm' OR FileExtension='odp'";
                        break;
                    case SearchResultType.ProjectTasks:
                        condition = "ContentClass='STS_ListItem_GanttTasks'";
                        break;
                    case SearchResultType.Report:
                        condition = "ContentClass='STS_ListItem_433'";
                        break;
                    case SearchResultType.Survey:
                        condition = "ContentClass='STS_ListItem_Survey'";
                        break;
                    case SearchResultType.Tasks:
                        condition = "ContentClass='STS_ListItem_Tasks'";
                        break;
                    case SearchResultType.WikiPageLibrary:
                        condition = "ContentClass='STS_ListItem_WebPageLibrary'";
                        break;
                    case SearchResultType.WordDocuments:
                        condition = "FileExtension='doc' OR FileExtension='docx' OR FileExtension='dot' OR FileExtension='docm' OR FileExtension='odt'";
                        break;
                }
                return condition;
            }

            internal override async Task GetItemsAsync(Func<SearchItem, Task<bool>> action) {
                try {
                    owner.BuildSearchQuery();
                    // The service address is the web URL plus the fixed search.asmx path. The
                    // cookie container and credentials of the context's handler are reused, so the
                    // call runs under the same session as other requests.
                    string queryResult = await SearchHelper.QueryAsync(new QueryService() { Url = context.Web.Url + "/_vti_bin/search.asmx", CookieContainer = context.Handler.CookieContainer, Credentials = context.Handler.Credentials }, searchQuery.ToString());
                    // The raw reply string is passed on, and all interpretation and callback
                    // invocation happen in ProcessStandardSearchResult.
                    await ProcessStandardSearchResult(queryResult, action);
                } catch (Exception ex) {
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchService.SoapHandler", "GetItemsAsync", owner.SearchQuery.ToString(), ex.Message);
                }
            }

            /// <summary>
            /// Interprets a SOAP search reply. Known error markers are checked first; otherwise
            /// each Properties element is turned into one SearchItem.
            /// </summary>
            private async Task ProcessStandardSearchResult(string result, Func<SearchItem, Task<bool>> action) {
                try {
                    // Plain substring checks over the whole reply, tried in this order. The first
                    // marker found is logged with WriteLine and the method returns without ever
                    // calling the callback.
                    if (result.Contains("System.ServiceProcess.TimeoutException")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "System.ServiceProcess.TimeoutException", result);
                        return;
                    } else if (result.Contains("System.Runtime.InteropServices.COMException")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "System.Runtime.InteropServices.COMException", result);
                        return;
                    } else if (result.Contains("Microsoft.Office.Server.Search.Query.InvalidPropertyException")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Microsoft.Office.Server.Search.Query.InvalidPropertyException", result);
                        return;
                    } else if (result.Contains("ERROR_NO_RESULTS_FOUND")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "ERROR_NO_RESULTS_FOUND", result);
                        return;
                    } else if (result.Contains("ERROR_NO_RESPONSE")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "ERROR_NO_RESPONSE", result);
                        XmlDocument xdoc = new XmlDocument();
                        // The reply is loaded with an XML declaration prepended in front of it. If
                        // parsing fails, the outer catch logs the exception.
                        xdoc.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" + result);
                        // Only the first DebugErrorMessage element is logged when several are
                        // present.
                        XmlNodeList respNodeList = xdoc.GetElementsByTagName("DebugErrorMessage");
                        if (respNodeList.Count > 0) {
                            LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", respNodeList[0].InnerText);
                        }
                        return;
                    } else if (result.Contains("ERROR_BAD_QUERY")) {
                        LogManager.GetLogger().WriteLine(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "ERROR_BAD_QUERY", result);
                        return;
                    }

                    try {
                        XmlDocument soapResult = new XmlDocument();
                        // The same declaration prefix is added for the normal result path as for
                        // the ERROR_NO_RESPONSE path.
                        soapResult.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" + result);
                        // Every Properties element anywhere in the reply counts as one result,
                        // whatever its depth.
                        XmlNodeList nodeList = soapResult.GetElementsByTagName("Properties");
                        string title = string.Empty;
                        string path = string.Empty;
                        string contentClass = string.Empty;
                        DateTime createdDate = DateTime.MinValue;
                        DateTime modifiedDate = DateTime.MinValue;
                        // One dictionary is reused for all results. The finally block below
                        // empties it after each result.
                        Dictionary<string, string> propName = new Dictionary<string, string>();
                        if (nodeList != null) {
                            // Walks the results in document order. A false from the callback
                            // breaks out of this loop.
                            for (int xmlNodeCount = 0; xmlNodeCount <= nodeList.Count - 1; xmlNodeCount++) {
                                try {
                                    try {
                                        title = string.Empty;
                                        path = string.Empty;
                                        contentClass = string.Empty;
                                        createdDate = DateTime.MinValue;
                                        modifiedDate = DateTime.MinValue;
                                        XmlNode nNodeList = nodeList.Item(xmlNodeCount);
                                        if (nNodeList != null) {
                                            // Each child of a Properties element is one property.
                                            // Its first child node holds the name and its third
                                            // holds the value.
                                            foreach (XmlNode node in nNodeList) {
                                                // Names are upper-cased so the lookups below match
                                                // regardless of case. A repeated name makes Add
                                                // throw, and so does a property with fewer than
                                                // three child nodes. In either case the result is
                                                // logged and skipped without a callback.
                                                propName.Add(node.ChildNodes[0].InnerText.ToUpper(), node.ChildNodes[2].InnerText);
                                            }
                                        }
                                        // title, path, contentClass and the dates are reset at
                                        // the start of each result, so a property that is missing
                                        // or empty keeps its default.
                                        if (propName.ContainsKey("TITLE") && !string.IsNullOrEmpty(propName["TITLE"])) {
                                            title = propName["TITLE"];
                                        }
                                        if (propName.ContainsKey("PATH") && !string.IsNullOrEmpty(propName["PATH"])) {
                                            path = propName["PATH"];
                                        }
                                        if (propName.ContainsKey("CONTENTCLASS") && !string.IsNullOrEmpty(propName["CONTENTCLASS"])) {
                                            contentClass = propName["CONTENTCLASS"];
                                        }
                                        // CREATED is read only if the reply carries it. The SELECT
                                        // built in BuildSearchQuery does not name it, so
                                        // createdDate often stays DateTime.MinValue.
                                        if (propName.ContainsKey("CREATED") && !string.IsNullOrEmpty(propName["CREATED"])) {
                                            string createdDateString = propName["CREATED"];
                                            try {
                                                // As with the modified time, only the first
                                                // space-separated token is parsed, so a time part
                                                // after a space is dropped.
                                                string[] newdate = createdDateString.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                                                if (newdate.Length > 0) {
                                                    createdDateString = newdate[0];
                                                }
                                            } catch (Exception ex) {
                                                LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Handling multiple create date values", createdDateString, ex.Message);
                                            }
                                            try {
                                                // If parsing fails, createdDate stays
                                                // DateTime.MinValue.
                                                createdDate = Convert.ToDateTime(createdDateString);
                                            } catch (Exception ex) {
                                                LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Parsing created date", createdDateString, ex.Message);
                                            }
                                        }
                                        if (propName.ContainsKey("LASTMODIFIEDTIME") && !string.IsNullOrEmpty(propName["LASTMODIFIEDTIME"])) {
                                            string modifiedDateString = propName["LASTMODIFIEDTIME"];
                                            try {
                                                // The modified time gets the same first-token
                                                // handling as the created date.
                                                string[] newdate = modifiedDateString.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                                                if (newdate.Length > 0) {
                                                    modifiedDateString = newdate[0];
                                                }
                                            } catch (Exception ex) {
                                                LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Handling multiple modify date values", modifiedDateString, ex.Message);
                                            }
                                            try {
                                                modifiedDate = Convert.ToDateTime(modifiedDateString);
                                            } catch (Exception ex) {
                                                LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Parsing modified date", modifiedDateString, ex.Message);
                                            }
                                        }
                                        // Unlike the REST path, every result is emitted even when
                                        // title, path or class is empty, with empty strings and
                                        // MinValue dates as defaults.
                                        if (!await action(new SearchItem() { Path = path, ItemName = title, CreatedDate = createdDate, LastModifiedDate = modifiedDate, ItemType = contentClass })) {
                                            // Leaving the loop still runs the finally block, so
                                            // the dictionary is cleared before the method returns.
                                            break;
                                        }
                                    } catch (Exception ex) {
                                        // This catch is per result, so one malformed result is
                                        // skipped and the loop continues with the next.
                                        LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Loading search results into dictionary", ex.Message);
                                    }
                                } finally {
                                    // Clearing is required because the next result usually repeats
                                    // the same names, and Add would otherwise throw on every
                                    // result after the first.
                                    propName.Clear();
                                }
                            }
                        }
                        nodeList = null;
                        title = null;
                        path = null;
                        contentClass = null;
                        propName = null;
                    } catch (Exception ex) {
                        LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", "Process result", ex.Message);
                    }
                } catch (Exception ex) {
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "ProcessStandardSearchResult", ex.Message);
                }
            }

            /// <summary>
            /// Builds the SOAP QueryPacket XML, placing the caller's query inside an MSSQLFT SELECT
            /// and adding paging and option elements from the owner.
            /// </summary>
            internal override void BuildSearchQuery() {
                try {
                    // A fresh builder on every call, so the packet is never appended twice.
                    searchQuery = new StringBuilder();
                    searchQuery.Append("<?xml version='1.0' encoding='utf-8' ?>");
                    searchQuery.Append("<QueryPacket xmlns='urn:Microsoft.Search.Query' Revision='1000'><Query domain='QDomain'><SupportedFormats><Format>urn:Microsoft.Search.Response.Document.Document</Format></SupportedFormats><Context>");
                    searchQuery.Append("<QueryText type='MSSQLFT'>");
                    string condition = string.Empty;
                    // A blank caller query produces a SELECT with no WHERE clause. Otherwise the
                    // text is wrapped in parentheses inside WHERE, so an OR in it stays grouped.
                    if (string.IsNullOrWhiteSpace(owner.SearchQuery.ToString())) {
                        searchQuery.Append("Select title,path,description,contentclass,author,lastmodifiedtime from scope()");
                    } else {
                        searchQuery.Append("Select title,path,description,contentclass,author,lastmodifiedtime from scope() where (" + owner.SearchQuery.ToString() + ")");
                    }
                    SearchResultType searchResultType = SearchResultType.AllResults;
                    if (searchResultType != SearchResultType.AllResults && !string.IsNullOrWhiteSpace(GetSearchCondition(searchResultType))) {
                        if (string.IsNullOrWhiteSpace(condition)) {
                            searchQuery.Append(" WHERE " + searchResultType.ToString());
                        } else {
                            searchQuery.Append(" AND (" + searchResultType.ToString() + ")");
                        }
                    }
                    // Results come back in descending rank order.
                    searchQuery.Append(" ORDER BY Rank DESC");
                    searchQuery.Append("</QueryText></Context>");
                    // StartAt and Count come from the owner's paging values, matching startrow and
                    // rowlimit on the REST path.
                    searchQuery.Append("<Range><StartAt>" + owner.StartAt.ToString() + "</StartAt>");
                    searchQuery.Append("<Count>" + owner.RowLimit.ToString() + "</Count></Range>");
                    // Option values are lower-cased, so a value that renders as True is sent as
                    // true.
                    searchQuery.Append("<EnableStemming>" + Convert.ToString(owner.EnableStemming).ToLower() + "</EnableStemming>");
                    searchQuery.Append("<TrimDuplicates>" + Convert.ToString(owner.TrimDuplicates).ToLower() + "</TrimDuplicates>");
                    searchQuery.Append("<IncludeRelevanceResults>" + Convert.ToString(owner.IncludeRelevanceResults).ToLower() + "</IncludeRelevanceResults>");
                    searchQuery.Append("<IgnoreAllNoiseQuery>" + Convert.ToString(owner.IgnoreAllNoiseQuery).ToLower() + "</IgnoreAllNoiseQuery>");
                    // Two element names differ from the owner properties they read:
                    // ImplicitAndBehavior comes from ImplicitAndBehaviour, and
                    // IncludeHighConfidenceResults comes from HighConfidenceDefinitionResults.
                    searchQuery.Append("<ImplicitAndBehavior>" + Convert.ToString(owner.ImplicitAndBehaviour).ToLower() + "</ImplicitAndBehavior>");
                    searchQuery.Append("<IncludeSpecialTermResults>" + Convert.ToString(owner.IncludeSpecialTermResults).ToLower() + "</IncludeSpecialTermResults>");
                    searchQuery.Append("<IncludeHighConfidenceResults>" + Convert.ToString(owner.HighConfidenceDefinitionResults).ToLower() + "</IncludeHighConfidenceResults>");
                    searchQuery.Append("</Query></QueryPacket>");
                } catch (Exception ex) {
                    // On failure, the partly built packet stays in the builder and GetItemsAsync
                    // still sends it.
                    LogManager.GetLogger().WriteError(Guid.Empty, "SPSearchRequestHandler.SoapHandler", "BuildSearchQuery", ex.Message);
                }
            }
        }

        /// <summary>
        /// Plain data passed to the callback. The REST path never sets CreatedDate, so it keeps
        /// DateTime.MinValue there, and any date that failed to parse is also DateTime.MinValue.
        /// </summary>
        public class SearchItem {
            public string ItemType;
            public string ItemName;
            public DateTime LastModifiedDate;
            public DateTime CreatedDate;
            public string Path;

            public SearchItem() {
            }
        }
    }
}
