/*
 * Runs a search through a SharePoint client and passes each result to an async callback supplied
 * by the caller, as a SearchResultItem. The constructor picks one of two strategies from the
 * client's handler type. The REST strategy reads rows of property names and values out of an XPath
 * document. The web-service strategy sends the query through QueryService and parses the XML it
 * returns by tag name. Both strategies read the owner's query builder vb and its setting fields.
 * ProcessResultsAsync calls ExecuteAsync, which first rebuilds the query through BuildSearchQuery
 * and then delivers results until the callback returns false or the input ends. Errors are logged
 * and not thrown, so a failed search produces fewer callbacks or none.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.EnterpriseSearchManagement;
using LogHost = Diagnostics2.LogHost;
using ResourceStrings = App.Principals.Resources.ResourceStrings;

namespace App.Principals
{
    /// <summary>
    /// Keeps the REST-or-web-service choice inside a private strategy object, so callers only use
    /// ProcessResultsAsync and the BuildSearchQuery override.
    /// </summary>
    public class SearchQueryBuilder2 : SearchQueryBase
    {
        /// <summary>
        /// Kept for the handler-type check in the constructor. Each strategy gets its own reference
        /// as context.
        /// </summary>
        private readonly SharePointClient client;
        /// <summary>
        /// Chosen once in the constructor and never replaced, so the handler type in effect at
        /// construction decides the protocol for the life of this builder.
        /// </summary>
        private readonly QueryStrategy strategy;

        /// <summary>
        /// The same queryString object becomes the base field vb and is also handed to the
        /// strategy. The strategies read vb as the caller's query text. When ApiHandlerType2 is any
        /// value other than Rest, the web-service strategy is used.
        /// </summary>
        internal SearchQueryBuilder2(SharePointClient sharePointClient, StringBuilder queryString, ItemWriter writer) : base(sharePointClient.Options, null, writer)
        {
            this.client = sharePointClient;
            vb = queryString;
            if (client.ApiHandlerType2 == WebApiHandlerType.Rest)
                strategy = new RestQueryStrategy(this, client, queryString);
            else
                strategy = new SearchWS(this, client, queryString);
        }

        /// <summary>
        /// The callback gets one item at a time and returns true to continue or false to stop. Each
        /// call rebuilds the query first, so changes made to vb or to the settings fields before a
        /// call are used.
        /// </summary>
        internal Task ProcessResultsAsync(Func<SearchResultItem, Task<bool>> callback)
        {
            return strategy.ExecuteAsync(callback);
        }

        /// <summary>
        /// Called by each strategy's ExecuteAsync, which keeps the built text in step with the
        /// current vb and settings at run time.
        /// </summary>
        protected override void BuildSearchQuery()
        {
            strategy.BuildQuery();
        }

        /// <summary>
        /// Base for the two protocols. BuildQuery fills queryText, and ExecuteAsync runs the query
        /// and turns the response into SearchResultItem callbacks.
        /// </summary>
        private abstract class QueryStrategy
        {
            protected readonly SharePointClient context;
            protected readonly SearchQueryBuilder2 owner;
            /// <summary>
            /// Starts as the caller's builder from the constructor, but both BuildQuery overrides
            /// swap in a new builder, so the caller's builder is never appended to through this
            /// field.
            /// </summary>
            internal StringBuilder queryText = new StringBuilder();

            protected QueryStrategy(SearchQueryBuilder2 searchCore, SharePointClient sharePointClient, StringBuilder queryString)
            {
                this.context = sharePointClient;
                this.owner = searchCore;
                this.queryText = queryString;
            }

            internal abstract void BuildQuery();

            /// <summary>
            /// The base version returns an empty string for every filter, and the REST strategy
            /// keeps this version. Only SearchWS maps filters to names.
            /// </summary>
            internal virtual string GetResultTypeName(SearchResultType filter)
            {
                return string.Empty;
            }

            internal abstract Task ExecuteAsync(Func<SearchResultItem, Task<bool>> function);
        }

        private sealed class RestQueryStrategy : QueryStrategy
        {
            internal RestQueryStrategy(SearchQueryBuilder2 searchCore, SharePointClient sharePointClient, StringBuilder queryString) : base(searchCore, sharePointClient, queryString)
            {
            }

            /// <summary>
            /// Builds the request text as the caller's vb, then fixed resource segments, then the
            /// owner's uq, up, ur, ut and us values. If a step throws, the error is logged and
            /// queryText keeps whatever was appended up to that point.
            /// </summary>
            internal override void BuildQuery()
            {
                try
                {
                    // A fresh builder, so repeated executions don't stack one query on top of an
                    // earlier one.
                    queryText = new StringBuilder();
                    queryText.Append(this.owner.vb);
                    queryText.Append(ResourceStrings.eeh());
                    queryText.Append(ResourceStrings.eei() + this.owner.uq);
                    queryText.Append(ResourceStrings.eej() + this.owner.up);
                    // These three segments are format strings that take the owner value as
                    // argument {0}, where the two lines above it use plain concatenation.
                    queryText.AppendFormat(ResourceStrings.eek(), this.owner.ur);
                    queryText.AppendFormat(ResourceStrings.eel(), this.owner.ut);
                    queryText.AppendFormat(ResourceStrings.eem(), this.owner.us);
                }
                catch (Exception ex)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.fez(), ResourceStrings.een(), new[] { ex.Message });
                }
            }

            /// <summary>
            /// Walks three nested XPath selections: result sets, then result rows, then the
            /// property entries of each row. A row yields an item only once all four recognised
            /// properties have been collected.
            /// </summary>
            internal override async Task ExecuteAsync(Func<SearchResultItem, Task<bool>> function)
            {
                try
                {
                    // Must run before queryText is read below, because BuildQuery replaces
                    // queryText.
                    owner.BuildSearchQuery();
                    // The whole built text goes to the client's XML loader, and no cancellation
                    // token is supplied, so the load cannot be cancelled from here.
                    XPathDocument xDocument = await context.LoadXmlDocumentAsync(queryText.ToString(), default(CancellationToken));
                    var xPathNavigator = xDocument.CreateNavigator();
                    var nodeIterator = xPathNavigator.Select
                        (ResourceStrings.enf(), SharePointClient.DefaultNamespaces);
                    while (nodeIterator.MoveNext())
                    {
                        var eventNavigator = nodeIterator.Current;
                        var nodeValuesIterator = eventNavigator.Select(ResourceStrings.eng(), SharePointClient.DefaultNamespaces);
                        while (nodeValuesIterator.MoveNext())
                        {
                            var eventValueNavigator = nodeValuesIterator.Current;
                            var sampleIterator = eventValueNavigator.Select(ResourceStrings.enh(), SharePointClient.DefaultNamespaces);
                            // Declared inside the row loop, so a row that lacks one of the four
                            // properties is dropped and its partial values don't leak into the
                            // next row.
                            var title = string.Empty;
                            var url = string.Empty;
                            var description = string.Empty;
                            var date = string.Empty;
                            while (sampleIterator.MoveNext())
                            {
                                var innergetInfo = sampleIterator.Current;
                                // Each property entry carries a name node and a value node. A
                                // missing node gives null through the ?. operator, and a null name
                                // matches none of the branches below.
                                var prop = innergetInfo.SelectSingleNode(ResourceStrings.eni(), SharePointClient.DefaultNamespaces)?.Value;
                                var value = innergetInfo.SelectSingleNode(ResourceStrings.enj(), SharePointClient.DefaultNamespaces)?.Value;
                                // Each branch stores its value and skips the callback while any of
                                // the other three fields is still empty. Example: entries arrive
                                // as title, url, description, date. The first three hit continue,
                                // and the date entry finds the others filled and falls through to
                                // the callback. The field just assigned is not checked, so an
                                // empty value for it still lets the item through.
                                if (prop == ResourceStrings.enk())
                                {
                                    title = value;
                                    if (string.IsNullOrEmpty(url) || string.IsNullOrEmpty(description) ||
                                        string.IsNullOrEmpty(date)
                                    ) continue;
                                }
                                else if (prop == ResourceStrings.enl())
                                {
                                    url = value;
                                    if (string.IsNullOrEmpty(title) || string.IsNullOrEmpty(description) ||
                                        string.IsNullOrEmpty(date)
                                    ) continue;
                                }
                                else if (prop == ResourceStrings.enm())
                                {
                                    description = value;
                                    if (string.IsNullOrEmpty(title) || string.IsNullOrEmpty(url) ||
                                        string.IsNullOrEmpty(date)
                                    ) continue;
                                }
                                else if (prop == ResourceStrings.enn())
                                {
                                    date = value;
                                    if (string.IsNullOrEmpty(title) || string.IsNullOrEmpty(url) ||
                                        string.IsNullOrEmpty(description)
                                    ) continue;
                                }
                                else
                                {
                                    // Property names outside the four recognised ones are ignored
                                    // and never trigger a callback.
                                    continue;
                                }

                                // The REST path never sets createdDate, so it stays
                                // DateTime.MinValue in every item from this strategy.
                                var previewOrCancel = await function(new SearchResultItem
                                {
                                    title = title,
                                    url = url,
                                    description = description,
                                    modifiedDate = StringToDateConversion(date)
                                });
                                // Returning false stops reading any further results.
                                if (!previewOrCancel) return;
                                // Cleared so that the next four properties in the same row can
                                // form another item.
                                title = string.Empty;
                                url = string.Empty;
                                description = string.Empty;
                                date = string.Empty;
                            }
                        }
                    }
                }
                catch (Exception exp)
                {
                    // Covers failures in loading or navigating and exceptions thrown by the
                    // callback. The rest of the response is abandoned, and the log entry includes
                    // vb.
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.eno(),
                        ResourceStrings.ene(), new[] { owner.vb.ToString(),
                        exp.Message });
                }
            }

            /// <summary>
            /// Keeps only the text before the first space and converts that. Example: a value made
            /// of a date part, a space and a time part becomes the date part alone, at midnight.
            /// Any failure is logged, and DateTime.MinValue is returned.
            /// </summary>
            private DateTime StringToDateConversion(string date)
            {
                var dateTime = DateTime.MinValue;
                try
                {
                    // A null date throws here. That is caught and logged, and the second step
                    // still runs on the null value.
                    var split = date.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    if (split.Length > 0)
                    {
                        date = split[0];
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.fev(),
                        ResourceStrings.few(), new[] { ResourceStrings.fex(),
                        exception.Message });
                }
                // Convert.ToDateTime parses with the current culture, so the accepted formats
                // depend on the machine's settings. A null string gives DateTime.MinValue, not an
                // exception.
                try
                {
                    dateTime = Convert.ToDateTime(date);
                }
                catch (Exception exception)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.fev(),
                        ResourceStrings.few(), new[] { ResourceStrings.fey(),
                        exception.Message });
                }
                return dateTime;
            }
        }

        /// <summary>
        /// Web-service strategy: the query text is sent through a QueryService whose address comes
        /// from the client options, and the XML reply is parsed by tag name.
        /// </summary>
        private sealed class SearchWS : QueryStrategy
        {

            public SearchWS(SearchQueryBuilder2 searchCore, SharePointClient sharePointClient, StringBuilder queryString) : base(searchCore, sharePointClient, queryString)
            {

            }

            /// <summary>
            /// Maps each filter to its resource-string name. DocumentLibrary and FormLibrary share
            /// one name, and a value not listed here gives an empty string.
            /// </summary>
            internal override string GetResultTypeName(SearchResultType filter)
            {
                string type = string.Empty;
                switch (filter)
                {
                    case SearchResultType.Announcements:
                        type = ResourceStrings.feb();
                        break;
                    case SearchResultType.Contacts:
                        type = ResourceStrings.fec();
                        break;
                    case SearchResultType.GenericList:
                        type = ResourceStrings.fed();
                        break;
                    case SearchResultType.DocumentLibrary:
                    case SearchResultType.FormLibrary:
                        type = ResourceStrings.fee();
                        break;
                    case SearchResultType.DataConnectionLibrary:
                        type = ResourceStrings.fef();
                        break;
                    case SearchResultType.DiscussionBoard:
                        type = ResourceStrings.feg();
                        break;
                    case SearchResultType.AllDocuments:
                        type = ResourceStrings.feh();
                        break;
                    case SearchResultType.Events:
                        type = ResourceStrings.fei();
                        break;
                    case SearchResultType.ExcelDocuments:
                        type = ResourceStrings.fej();
                        break;
                    case SearchResultType.Issues:
                        type = ResourceStrings.fek();
                        break;
                    case SearchResultType.KPIList:
                        type = ResourceStrings.fel();
                        break;
                    case SearchResultType.Links:
                        type = ResourceStrings.fem();
                        break;
                    case SearchResultType.PictureLibrary:
                        type = ResourceStrings.fen();
                        break;
                    case SearchResultType.PowerPointPresentation:
                        type = ResourceStrings.feo();
                        break;
                    case SearchResultType.ProjectTasks:
                        type = ResourceStrings.fep();
                        break;
                    case SearchResultType.Report:
                        type = ResourceStrings.feq();
                        break;
                    case SearchResultType.Survey:
                        type = ResourceStrings.fer();
                        break;
                    case SearchResultType.Tasks:
                        type = ResourceStrings.fes();
                        break;
                    case SearchResultType.WikiPageLibrary:
                        type = ResourceStrings.fet();
                        break;
                    case SearchResultType.WordDocuments:
                        type = ResourceStrings.feu();
                        break;
                }
                return type;
            }

            /// <summary>
            /// Builds an XML request in a fixed order: a prefix, header segments, the caller's text
            /// or a fallback, and then one prefix/suffix pair per owner setting. Errors are logged
            /// and leave a partial builder, as in the REST version.
            /// </summary>
            internal override void BuildQuery()
            {
                try
                {
                    queryText = new StringBuilder();
                    queryText.Append(ResourceStrings.emo());
                    queryText.Append(ResourceStrings.fda());
                    queryText.Append(ResourceStrings.fdb());
                    // Text that is empty or only whitespace is replaced by the fixed fdc segment.
                    // Otherwise the caller's text is wrapped between fdd and ehw.
                    if (string.IsNullOrWhiteSpace(owner.vb.ToString()))
                        queryText.Append(ResourceStrings.fdc());
                    else
                        queryText.Append(string.Concat(ResourceStrings.fdd(), owner.vb.ToString(), ResourceStrings.ehw()));
                    queryText.Append(ResourceStrings.fdg());
                    queryText.Append(ResourceStrings.fdh());
                    queryText.Append(ResourceStrings.fdi() + owner.uq + ResourceStrings.fdj());
                    queryText.Append(ResourceStrings.fdk() + owner.up + ResourceStrings.fdl());
                    // Each setting is converted with Convert.ToString and then lowercased. For a
                    // Boolean setting, for example, True is written as true.
                    queryText.Append(ResourceStrings.fdm() + Convert.ToString(owner.ur).ToLower() + ResourceStrings.fdn());
                    queryText.Append(ResourceStrings.fdo() + Convert.ToString(owner.ut).ToLower() + ResourceStrings.fdp());
                    queryText.Append(ResourceStrings.fdq() + Convert.ToString(owner.vWaC).ToLower() + ResourceStrings.fdr());
                    queryText.Append(ResourceStrings.fds() + Convert.ToString(owner.us).ToLower() + ResourceStrings.fdt());
                    queryText.Append(ResourceStrings.fdu() + Convert.ToString(owner.yXrG3).ToLower() + ResourceStrings.fdv());
                    queryText.Append(ResourceStrings.fdw() + Convert.ToString(owner.uu).ToLower() + ResourceStrings.fdx());
                    queryText.Append(ResourceStrings.fdy() + Convert.ToString(owner.uv).ToLower() + ResourceStrings.fdz());
                    queryText.Append(ResourceStrings.fea());
                }
                catch (Exception ex)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(), ResourceStrings.een(), new[] { ex.Message });
                }
            }

            /// <summary>
            /// Creates a QueryService for one request, sends the query, and hands the raw reply to
            /// ParseResponseAsync. Any failure is logged with the query text, and no callbacks are
            /// made for it.
            /// </summary>
            internal override async Task ExecuteAsync(Func<SearchResultItem, Task<bool>> function)
            {
                QueryService qs = null;
                string responsexml = null;
                try
                {
                    owner.BuildSearchQuery();
                    qs = new QueryService();
                    // The service address is the options value fwf followed by a fixed path from
                    // the resources.
                    qs.Url = string.Concat(context.Options.fwf, ResourceStrings.њ());
                    // Reuses the client handler's cookies and credentials, so the service call
                    // runs in the same session and with the same identity as the client.
                    qs.CookieContainer = context.ClientHandler.CookieContainer;
                    qs.Credentials = context.ClientHandler.Credentials;
                    // The text sent is the owner's vb string.
                    responsexml = await SearchHelper.QueryAsync(qs, owner.vb.ToString());

                    await ParseResponseAsync(responsexml, function);

                    qs = null;
                    responsexml = null;
                }
                catch (Exception exp)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.end(),
                        ResourceStrings.ene(), new[] { owner.vb.ToString(),
                        exp.Message });
                }

            }


            /// <summary>
            /// Tests the reply for a list of marker strings in a fixed order. The first marker
            /// found is logged, and no results are produced for that reply. Only a reply with none
            /// of the markers is parsed for results.
            /// </summary>
            private async Task ParseResponseAsync(string responsexml, Func<SearchResultItem, Task<bool>> function)
            {
                try
                {
                    // If the reply is null, Contains throws. The outer catch logs that, and the
                    // callback is never called.
                    if (responsexml.Contains(ResourceStrings.emh()))
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.emh(),
                            responsexml });
                    else if (responsexml.Contains(ResourceStrings.emk()))
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.emk(),
                            responsexml });
                    else if (responsexml.Contains(ResourceStrings.eml()))
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.eml(),
                            responsexml });
                    else if (responsexml.Contains(ResourceStrings.emm()))
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.emm(),
                            responsexml });
                    else if (responsexml.Contains(ResourceStrings.emn()))
                    {
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.emn(),
                            responsexml });

                        // For this marker only, the reply is also loaded as XML so that any emp
                        // elements can be logged.
                        var doc = new XmlDocument();
                        doc.LoadXml(ResourceStrings.emo() + responsexml);
                        var element = doc.GetElementsByTagName(ResourceStrings.emp());
                        if (element.Count > 0)
                            LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                                ResourceStrings.emj(), new[] { element.ToString() });

                    }
                    else if (responsexml.Contains(ResourceStrings.fxi()))
                    {
                        LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.emi(),
                            ResourceStrings.emj(), new[] { ResourceStrings.fxi(),
                            responsexml });
                    }
                    else
                    {
                        try
                        {
                            // The reply is given the emo prefix before parsing, the same prefix
                            // that BuildQuery puts at the start of the request.
                            var doc = new XmlDocument();
                            doc.LoadXml(ResourceStrings.emo() + responsexml);
                            // Each element with the emq tag counts as one result.
                            // GetElementsByTagName returns an empty list when none exist, so the
                            // loop then does not run.
                            var relevantResults = doc.GetElementsByTagName(ResourceStrings.emq());

                            // These fields are reset at the start of each result, so a field that
                            // a result lacks or has empty keeps its default.
                            var url = string.Empty;
                            var title = string.Empty;
                            var description = string.Empty;
                            var createdTime = DateTime.MinValue;
                            var modifiedTime = DateTime.MinValue;
                            var valuepair = new Dictionary<string, string>();
                            if (relevantResults != null)
                                for (var i = 0; i <= relevantResults.Count - 1; i++)
                                {
                                    try
                                    {
                                        // Done inside the try so that every result, including one
                                        // that follows a failed result, starts from default
                                        // values.
                                        url = string.Empty;
                                        title = string.Empty;
                                        description = string.Empty;
                                        createdTime = DateTime.MinValue;
                                        modifiedTime = DateTime.MinValue;
                                        XmlNode xmlNode = relevantResults.Item(i);
                                        if (xmlNode != null)
                                            foreach (XmlNode wssId in xmlNode)
                                            {
                                                // Each child of a result must have at least three
                                                // children: the first holds the key and the third
                                                // holds the value. Keys are uppercased, so the
                                                // lookups below only match keys in that form. A
                                                // child with fewer children, or a key that repeats
                                                // within one result, throws here, and the per-result
                                                // catch logs it and skips that result.
                                                valuepair.Add(wssId.ChildNodes[0].InnerText.ToUpper(), wssId.ChildNodes[2].InnerText);
                                            }
                                        // Each field is taken only when its key is present and its
                                        // value is non-empty, so an empty value leaves the default
                                        // in place.
                                        if (valuepair.ContainsKey(ResourceStrings.ems()))
                                            if (!string.IsNullOrEmpty(valuepair[ResourceStrings.ems()]))
                                                url = valuepair[ResourceStrings.ems()];
                                        if (valuepair.ContainsKey(ResourceStrings.emt()))
                                            if (!string.IsNullOrEmpty(valuepair[ResourceStrings.emt()]))
                                                title = valuepair[ResourceStrings.emt()];
                                        if (valuepair.ContainsKey(ResourceStrings.emu()))
                                            if (!string.IsNullOrEmpty(valuepair[ResourceStrings.emu()]))
                                                description = valuepair[ResourceStrings.emu()];
                                        // Same first-token-then-convert steps as
                                        // StringToDateConversion, with a separate log entry for
                                        // each step. A failed conversion leaves createdTime at
                                        // DateTime.MinValue.
                                        if (valuepair.ContainsKey(ResourceStrings.emv()))
                                        {
                                            if (!string.IsNullOrEmpty(valuepair[ResourceStrings.emv()]))
                                            {
                                                var date = valuepair[ResourceStrings.emv()];
                                                try
                                                {
                                                    var split = date.Split(new[] { ' ' },
                                                        StringSplitOptions.RemoveEmptyEntries);
                                                    if (split.Length > 0)
                                                        date = split[0];
                                                }
                                                catch (Exception exception)
                                                {
                                                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                                        ResourceStrings.emj(), new[] { ResourceStrings.emw(),
                                                        date, exception.Message });
                                                }

                                                try
                                                {
                                                    createdTime = Convert.ToDateTime(date);
                                                }
                                                catch (Exception exception)
                                                {
                                                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                                        ResourceStrings.emj(), new[] { ResourceStrings.emx(),
                                                        date, exception.Message });
                                                }
                                            }
                                        }

                                        // Same handling for the modified date. On failure,
                                        // modifiedTime stays at DateTime.MinValue.
                                        if (valuepair.ContainsKey(ResourceStrings.emy()))
                                        {
                                            if (!string.IsNullOrEmpty(valuepair[ResourceStrings.emy()]))
                                            {
                                                var date = valuepair[ResourceStrings.emy()];
                                                try
                                                {
                                                    var split = date.Split(new[] { ' ' },
                                                        StringSplitOptions.RemoveEmptyEntries);
                                                    if (split.Length > 0)
                                                        date = split[0];
                                                }
                                                catch (Exception exception)
                                                {
                                                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                                        ResourceStrings.emj(), new[] { ResourceStrings.emz(),
                                                        date, exception.Message });
                                                }

                                                try
                                                {
                                                    modifiedTime = Convert.ToDateTime(date);
                                                }
                                                catch (Exception exception)
                                                {
                                                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                                        ResourceStrings.emj(), new[] { ResourceStrings.ena(),
                                                        date, exception.Message });
                                                }
                                            }
                                        }


                                        // The item is sent even when none of the fields were
                                        // found. In that case the fields keep their defaults.
                                        var previewOrCancel = await function(new SearchResultItem
                                        {
                                            title = title,
                                            url = url,
                                            createdDate = createdTime,
                                            modifiedDate = modifiedTime,
                                            description = description
                                        });
                                        // Leaves the result loop. The finally block below still
                                        // clears the dictionary first.
                                        if (!previewOrCancel)
                                            break;
                                    }
                                    catch (Exception exp)
                                    {
                                        // Catches failures in reading a result and exceptions
                                        // thrown by the callback. Either way, the loop moves on to
                                        // the next result.
                                        LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                            ResourceStrings.emj(), new[] { ResourceStrings.enb(),
                                            exp.Message });
                                    }
                                    finally
                                    {
                                        // The dictionary is shared by all results, so it must be
                                        // emptied after each one. Without this, the next result's
                                        // keys would collide through Add and every later result
                                        // would be skipped.
                                        valuepair.Clear();
                                    }
                                }
                            doc = null;
                            relevantResults = null;
                            url = null;
                            title = null;
                            description = null;
                            valuepair = null;
                        }
                        catch (Exception exp)
                        {
                            LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                                ResourceStrings.emj(), new[] { ResourceStrings.enc(),
                                exp.Message });
                        }
                    }
                }
                catch (Exception exp)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.emi(),
                        ResourceStrings.emj(), new[] { exp.Message });
                }
            }
        }

        /// <summary>
        /// Plain data carrier passed to the callback, with public fields and no checks on them.
        /// </summary>
        public class SearchResultItem
        {
            public string description;
            public string url;
            public DateTime modifiedDate;
            /// <summary>
            /// Filled only by the web-service strategy. The REST strategy leaves it at the default
            /// DateTime.MinValue.
            /// </summary>
            public DateTime createdDate;
            public string title;
        }
    }
}
