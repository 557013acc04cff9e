/*
 * Builds the query text used to read list items for an export, exports each returned item with its
 * attachments, and passes search results either into a row buffer or straight to the exporter. The
 * ae handler is set up by Prepare, which stores the ListExporter, list, web, destination, view and
 * filter. GetQueryString then picks the query text by server family, view and filter, using
 * MergeQuery and GetQueryElement to combine a view query with a filter, and Export is called once
 * per result. The ag request picks af or DirectSearchSink once in its constructor, and OnCollect
 * hands each collected result to that sink while the exporter's bqj flag is set. The remaining
 * small classes each hold one predicate or callback over views, credentials, metadata formats,
 * export rules, permissions or fields, or call the exporter's qb and nbI6w.
 */
namespace Pelvera.SPListX.Exporting
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Security.Cryptography.X509Certificates;
    using System.Windows.Forms;
    using System.Xml;
    using Microsoft.SharePoint.Client;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.Search;
    using Pelvera.SPListX.Exporting;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.SPListX.Exporting.ProcessManagement;
    using LogAccess;

    /// <summary>
    /// This class is a core class which implements the .SPLIstX suite exporting functionalities.
    /// </summary>
    public partial class ListExporter : u, __na963f81adc3205f5338c655e.C0mct, IMetadataTracker
    {
        private partial class ae : aa
        {
            /// <summary>
            /// Gets the DOM element with specified query.
            /// </summary>
            ///
            /// <param name="query"> The query.</param>
            ///
            /// <returns> The DOM element.</returns>
            private System.Xml.XmlNode GetQueryElement(string query)
            {
                // rowElement stays null unless every step below succeeds, so callers get null for
                // an empty query, text that fails to parse, no matching child, or a matching
                // element that has no children.
                System.Xml.XmlNode rowElement = null;

                try
                {
                    if (!string.IsNullOrEmpty(query))
                    {
                        XmlDocument doc = new XmlDocument();

                        // The query is parsed only after being placed between the strings from
                        // bg.abo() and bg.abp(); FirstChild below is the first node of that
                        // combined text.
                        doc.LoadXml(bg.abo() + query + bg.abp());

                        // Only direct children of the document's first child are searched, using
                        // the name from bg.Ө() and ignoring case, so deeper matches are not found;
                        // the sequence is lazy and is walked once by Count() and again by
                        // FirstOrDefault().
                        IEnumerable<System.Xml.XmlNode> queryElements
                            = doc
                              .FirstChild
                              .ChildNodes
                              .Cast<XmlNode>()
                              .Where(element => element.Name
                                                       .Equals(
                                                           bg.Ө(),
                                                           StringComparison
                                                               .InvariantCultureIgnoreCase
                                                       )
                                    );

                        if (queryElements.Count() > 0)
                        {
                            System.Xml.XmlNode xmlNode = queryElements.FirstOrDefault();

                            if (xmlNode != null)
                            {
                                // The first child of the first matching element is returned, not
                                // the element itself; e.g. for a match whose children are X then
                                // Y, X is returned.
                                rowElement = xmlNode.FirstChild;
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    // After logging, the method returns null, so a parse error never reaches the
                    // caller.
                    ErrorLogAccess
                                 .GetErrorLogWriter()
                                 .WriteToLog(
                                     bg.abq(),
                                     bg.abr(),
                                     query,
                                     exception.Message
                                 );
                }

                return rowElement;
            }

            /// <summary>
            /// Combines the view query and the query into one element.
            /// </summary>
            ///
            /// <param name="viewQuery"> The view query.</param>
            /// <param name="query"> The query.</param>
            ///
            /// <returns> The combined query.</returns>
            private string MergeQuery(string viewQuery, string query)
            {
                XmlNode firstView = null;
                XmlNode secondView = null;

                try
                {
                    // viewQuery is parsed first; if it yields nothing, query is never parsed and
                    // secondView stays null.
                    firstView = GetQueryElement(viewQuery);

                    if (firstView != null)
                    {
                        secondView = GetQueryElement(query);
                    }

                    // A merge happens only when both fragments yield a node; otherwise the filter
                    // query comes back unchanged, without the view's own query.
                    if (secondView != null)
                    {
                        XmlDocument doc = new XmlDocument();
                        // The root takes the same name bg.Ө() that GetQueryElement looks for, so
                        // the merged result can be parsed by GetQueryElement in turn.
                        XmlElement rootElement = doc.CreateElement(bg.Ө());

                        XmlElement viewElement
                            = doc.CreateElement(bg.abm());

                        // ImportNode with a deep copy is needed because nodes from another
                        // XmlDocument cannot be appended directly; AppendChild would throw
                        // ArgumentException.
                        XmlNode importNode = doc.ImportNode(firstView, true);
                        XmlNode secondViewNode = doc.ImportNode(secondView, true);

                        // Resulting shape: a bg.Ө() root holding one bg.abm() element that
                        // contains the view's node and then the filter's node; e.g. view child A
                        // and filter child B give root, then abm, then A, B.
                        doc.AppendChild(rootElement);
                        rootElement.AppendChild(viewElement);
                        viewElement.AppendChild(importNode);
                        viewElement.AppendChild(secondViewNode);

                        // Only the merged markup is returned, without the bg.abo() and bg.abp()
                        // strings that were added for parsing.
                        return rootElement.OuterXml;
                    }

                    return query;
                }
                catch (Exception exception)
                {
                    // On any exception the error is logged and the unmerged filter query is
                    // returned, as in the case where no merge is possible.
                    ErrorLogAccess
                                 .GetErrorLogWriter()
                                 .WriteToLog(
                                     bg.abe(),
                                     bg.abn(),
                                     exception.Message
                                 );
                }

                return query;
            }

            /// <summary>
            /// Gets the type of the export handler.
            /// </summary>
            ///
            /// <value> The type of the export handler.</value>
            public ListItemExportHandlerType qwP4V
            {
                // Always reports the Item handler type; no field affects it.
                get { return ListItemExportHandlerType.Item; }
            }

            /// <summary>
            /// Prepares the specified runner core.
            /// </summary>
            ///
            /// <param name="runnerCore"> The runner core.</param>
            /// <param name="sourceList"> The source list.</param>
            /// <param name="view"> The source view.</param>
            /// <param name="destinationUrl"> URL of the destination.</param>
            /// <param name="parentENodePath"> The parentENode path.</param>
            public void Prepare(
                ListExporter runnerCore,
                RemoteSiteModel.SiteList sourceList,
                RemoteSiteModel.ListViewInfo view,
                string destinationUrl, string parentENodePath
            )
            {
                // Prepare must run before GetQueryString or Export, which read tx, currentWeb, tw,
                // viewGuid, listView and filterText as set here.
                tx = runnerCore;
                currentList = sourceList;
                currentWeb = currentList.GetWeb();
                tw = destinationUrl;
                _listGuid = sourceList.GetObjectId();

                // When view is null, listView and viewGuid keep whatever they held before this call.
                if (view != null)
                {
                    listView = view;
                    viewGuid = view.GetObjectId();
                }

                // filterText is copied from tx.clImz at this moment, so later changes to clImz are
                // not seen until Prepare runs again.
                filterText = tx.clImz;
            }

            /// <summary>
            /// Applies the view and the custom query to the specified query.
            /// </summary>
            ///
            /// <param name="query"> The query.</param>
            ///
            /// <returns> The query.</returns>
            public RemoteSiteModel.ItemRequestQuery GetQueryString(
                ref RemoteSiteModel.ItemRequestQuery query
            )
            {
                // On server family 2 and above, text built with a filter or without a view gets
                // bg.abh() put in front; below 2, text is used bare and extra field checks decide
                // the default.
                if ((int)currentWeb.GetObjectVersion()
                        .GetServerFamily()
                    >= 2)
                {
                    // An empty viewGuid means no view has been applied; in that branch the view
                    // fields XML is not set, so query keeps whatever value it already had.
                    if (viewGuid.Equals(System.Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(filterText))
                        {
                            // With neither a view nor a filter, the text is just bg.abh().
                            query.SetQueryText(bg.abh());
                        }
                        else
                        {
                            query.SetQueryText(
                                string.Concat(
                                    bg.abh(), filterText
                                )
                            );
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(filterText))
                        {
                            // A view without a filter uses the view's own query text as is, with
                            // no bg.abh() prefix.
                            query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());

                            query.SetViewFieldsXml(
                                listView.GetViewFieldsXml()
                            );
                        }
                        else
                        {
                            // View plus filter are combined by MergeQuery and then prefixed; if
                            // MergeQuery cannot combine them, the prefix goes onto the filter text
                            // alone.
                            query.SetQueryText(
                                string.Concat(
                                    bg.abh(),
                                    MergeQuery(
                                        listView.GetCamlQuery().GetCamlQuery(),
                                        filterText
                                    )
                                )
                            );

                            query.SetViewFieldsXml(
                                listView.GetViewFieldsXml()
                            );
                        }
                    }
                }
                else
                {
                    if (viewGuid.Equals(System.Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(filterText))
                        {
                            // Default for older servers with no view and no filter: the field
                            // named by bg.abi() is checked first and bg.abk() only if the first is
                            // absent; e.g. a list with both gets bg.abj(), a list with neither
                            // gets empty text.
                            if (
                                currentList.GetListFields()
                                      .GetByInternalNameOrTitle(bg.abi())
                                != null
                            )
                            {
                                query.SetQueryText(bg.abj());
                            }
                            else if (
                                currentList.GetListFields()
                                      .GetByInternalNameOrTitle(bg.abk())
                                != null
                            )
                            {
                                query.SetQueryText(bg.abl());
                            }
                            else
                            {
                                query.SetQueryText(string.Empty);
                            }
                        }
                        else
                        {
                            // A filter without a view on older servers is passed on unchanged.
                            query.SetQueryText(filterText);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(filterText))
                        {
                            query.SetQueryText(listView.GetCamlQuery().GetCamlQuery());

                            query.SetViewFieldsXml(
                                listView.GetViewFieldsXml()
                            );
                        }
                        else
                        {
                            // Same merge as on newer servers, but without the bg.abh() prefix.
                            query.SetQueryText(
                                MergeQuery(
                                    listView.GetCamlQuery().GetCamlQuery(),
                                    filterText
                                )
                            );

                            query.SetViewFieldsXml(
                                listView.GetViewFieldsXml()
                            );
                        }
                    }
                }

                // query is changed through the ref parameter and also returned.
                return query;
            }

            /// <summary>
            /// Export the specified item result.
            /// </summary>
            ///
            /// <param name="itemResult"> The item result.</param>
            public void Export(RemoteConnection.ListItemResult itemResult)
            {
                // Folder results are skipped before any state changes, including the ty counter
                // below.
                if (itemResult.IsFolderResult())
                {
                    return;
                }

                bool isSucceed = true;

                try
                {
                    isSucceed = true;

                    // Runs only while ty is 0: tx.bqp is zeroed, tx.bqo is read from the result
                    // cast to __nac89c6f4c3baaaebcfa10cd7, then tx.bqp = ty++ stores 0 and leaves
                    // ty at 1, so later items skip this block unless ty is reset; a result of
                    // another type throws InvalidCastException, caught by the outer catch.
                    if (ty == 0)
                    {
                        tx.bqp = 0;

                        tx.bqo
                            = ((RemoteConnection.__nac89c6f4c3baaaebcfa10cd7)itemResult)
                              .__nf39aa3e85a3b7f8f08a00fcd();

                        tx.bqp = ty++;
                    }

                    // When tx.bqj is false no item is exported; ZYKeJ is called on the exporter
                    // web's request manager with RequestType.Exporting and the method returns,
                    // skipping the progress log.
                    if (!tx.bqj)
                    {
                        tx.currentWeb.RequestManager.ZYKeJ(RequestType.Exporting);

                        return;
                    }

                    if (itemResult.IsFolderResult())
                    {
                        return;
                    }

                    string fileName
                        = Path.Combine(
                              tw,
                              itemResult.GetResultPath()
                          );

                    // Declared outside the inner try so the finally block can dispose whatever
                    // item was obtained.
                    RemoteSiteModel.ExportItem xmlNode = null;

                    try
                    {
                        // Older servers (family below 2) look the item up by the URL from
                        // yOvfbZ(); newer ones ask the exporter's currentList to build it from the
                        // result's path, list id, item id, field values and level.
                        if (
                            (int)currentList.GetWeb()
                                  .GetObjectVersion()
                                  .GetServerFamily()
                            < 2
                        )
                        {
                            xmlNode
                                = currentList.GetItemByUrl(
                                      itemResult.yOvfbZ()
                                  );
                        }
                        else
                        {
                            // The field values must be a Dictionary<string, object> and the level
                            // a number in invariant format; e.g. "2" parses to 2, while text that
                            // is not a number throws FormatException, which the inner catch
                            // records as a failed item.
                            xmlNode
                                = tx.currentList
                                    .GetResultItem(
                                        itemResult.GetResultPath(),
                                        itemResult.GetResultListId(),
                                        itemResult.GetResultItemId(),
                                        (Dictionary<string, object>)itemResult
                                            .GetResultFieldValues(),
                                        int.Parse(
                                            itemResult.GetResultLevel(),
                                            CultureInfo.InvariantCulture
                                        )
                                    );
                        }

                        // The item goes to tx.ExportItemAndAttachments with tw as destination, the
                        // result path, the fixed values 1 and false, and the viewGuid stored by
                        // Prepare.
                        if (xmlNode != null)
                        {
                            tx.ExportItemAndAttachments(
                                tw,
                                itemResult.GetResultPath(),
                                1,
                                xmlNode,
                                false,
                                viewGuid
                            );
                        }
                        else
                        {
                            // A missing item is only logged; isSucceed stays true, so tx.rb() is
                            // not called for it.
                            ErrorLogAccess
                                         .GetErrorLogWriter()
                                         .WriteToLog(
                                             bg.ө(),
                                             bg.abb(),
                                             bg.abc()
                                         );
                        }
                    }
                    catch (Exception exception)
                    {
                        // A failure leaves ResultNumber at -11 and the exception message in
                        // ResultRemarks on tx before logging.
                        isSucceed = false;
                        tx.ResultNumber = -11;
                        tx.kx = bg.abd();
                        tx.ResultRemarks = exception.Message;

                        ErrorLogAccess
                                     .GetErrorLogWriter()
                                     .WriteToLog(
                                         bg.abe(),
                                         bg.abb(),
                                         exception.Message
                                     );
                    }
                    finally
                    {
                        // Disposal runs whether the export succeeded or failed, and before tx.rb()
                        // below.
                        if (xmlNode != null)
                        {
                            xmlNode.Dispose();
                            xmlNode = null;
                        }

                        // tx.rb() is called only after an exception in lookup or export.
                        if (!isSucceed)
                        {
                            tx.rb();
                        }
                    }

                    // Progress is logged when tx.handledItemCount is a multiple of 100, e.g. at
                    // 100 or 300 but not 150, and also at 0; this method does not change the
                    // count.
                    if (tx.handledItemCount % 100 == 0)
                    {
                        ErrorLogAccess
                                     .GetErrorLogWriter()
                                     .WriteToLog(
                                         bg.abe(),
                                         bg.abb(),
                                         bg.abf()
                                         + tx.handledItemCount.ToString()
                                     );
                    }
                }
                catch (Exception exception)
                {
                    // Any exception outside the inner try, including one from the first-item
                    // block, is logged here and not rethrown.
                    ErrorLogAccess
                                 .GetErrorLogWriter()
                                 .WriteToLog(
                                     bg.abe(),
                                     bg.abg(),
                                     exception.Message
                                 );
                }
            }

            /// <summary>
            /// Applies the same case-insensitive name test as the lambda in GetQueryElement to a
            /// single node.
            /// </summary>
            private static bool IsQueryElement(System.Xml.XmlNode element)
            {
                return element.Name
                              .Equals(
                                  bg.Ө(),
                                  System.StringComparison.InvariantCultureIgnoreCase
                              );
            }
        }

        internal partial class af : ISearchResultDispatcher
        {
            /// <summary>
            /// Keeps the exporter's hx.Rows collection, so each later DispatchSearchResult adds to
            /// it directly.
            /// </summary>
            internal af(ListExporter runnerCore)
            {
                IZSXLZ = runnerCore.hx.Rows;
            }

            /// <summary>
            /// Dispatches the search result.
            /// </summary>
            ///
            /// <param name="title"> The title.</param>
            /// <param name="path"> The path.</param>
            /// <param name="createdDate"> The created date.</param>
            /// <param name="modifiedDate"> The modified date.</param>
            public void DispatchSearchResult(
                string title, string path,
                string createdDate, string modifiedDate
            )
            {
                // One row per result, with the values placed by position in the order title, path,
                // created, modified.
                IZSXLZ.Add(new object[] {title, path, createdDate, modifiedDate});
            }
        }

        internal partial class DirectSearchSink : ISearchResultDispatcher
        {
            internal DirectSearchSink(ListExporter runnerCore)
            {
                // ub keeps the exporter passed in; each result is handed to it at once, with
                // nothing buffered.
                ub = runnerCore;
            }

            /// <summary>
            /// Dispatches the search result.
            /// </summary>
            ///
            /// <param name="title"> The title.</param>
            /// <param name="path"> The path.</param>
            /// <param name="createdDate"> The created date.</param>
            /// <param name="modifiedDate"> The modified date.</param>
            public void DispatchSearchResult(
                string title, string path,
                string createdDate, string modifiedDate
            )
            {
                // ub.oh receives the path first; feycZZ then gets the values with the modified
                // date before the created date, the reverse of this method's parameter order.
                ub.oh(path);
                ub.feycZZ(title, path, modifiedDate, createdDate);
            }
        }

        private partial class ag : __nb4d7df16034c50d179745818.ISearchRequest, RemoteConnection.IUrlRequest,
                           RemoteConnection.IResultCollector, RemoteConnection.IExportRequest
        {
            /// <summary>
            /// core is kept in ud, url in webUrl, the query in uc and the service type in Cpxj9.
            /// </summary>
            internal ag(ListExporter core, string url, __nb4d7df16034c50d179745818.ISearchQuery query,
                        Pelvera.SharePoint.Remoting.Search.SearchServiceType serviceType)
            {
                ud = core;
                webUrl = url;

                uc = query;
                Cpxj9 = serviceType;

                // The sink is picked once here: with buffering on, af adds rows to core.hx; with
                // it off, DirectSearchSink calls core for every result. Changing the setting later
                // does not affect this instance.
                if (core.hw.SearchRuleSettings.EnableSearchBuffering)
                {
                    ue = new ListExporter.af(core);
                }
                else
                {
                    ue = new ListExporter.DirectSearchSink(core);
                }
            }

            /// <summary>
            /// Gets the search query.
            /// </summary>
            ///
            /// <value> The search query.</value>
            public __nb4d7df16034c50d179745818.ISearchQuery SearchQuery
            {
                get { return uc; }
            }

            /// <summary>
            /// Gets the type of the search service.
            /// </summary>
            ///
            /// <value> The type of the search service.</value>
            public Pelvera.SharePoint.Remoting.Search.SearchServiceType SearchServiceType
            {
                get { return Cpxj9; }
            }

            /// <summary>
            /// Called when [collect].
            /// </summary>
            ///
            /// <param name="result"> The result.</param>
            public void OnCollect(
                RemoteConnection.__nac89c6f4c3baaaebcfa10cd7 result)
            {
                // A timestamp in the format from bg.һ() is logged for every collected result,
                // before the cast.
                ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.ҹ(), bg.Һ(), System.DateTime.Now.ToString(bg.һ()));
                // The cast sits outside the try, so a result that is not SearchResultParameters
                // throws InvalidCastException to the caller instead of being logged.
                var searchData = (__nb4d7df16034c50d179745818.SearchResultParameters)result;

                try
                {
                    // While ud.bqj is set, the result's four values are logged and then
                    // dispatched, with both dates turned into text by ToString().
                    if (ud.bqj)
                    {
                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.Ә(), bg.ә(),
                                                        new object[]
                                                        {
                                                            searchData.BYp5WZ(),
                                                            searchData.Path(),
                                                            searchData.Created().ToString(),
                                                            searchData.Modified().ToString()
                                                        });

                        ue.DispatchSearchResult(
                            searchData.BYp5WZ(),
                            searchData.Path(),
                            searchData.Created().ToString(),
                            searchData.Modified().ToString()
                        );
                    }
                    else
                    {
                        // Otherwise ZYKeJ is called on ud.jw's request manager with
                        // SearchAndExport and the result is not dispatched.
                        ud.jw.RequestManager.ZYKeJ(
                            Pelvera.SharePoint.Remoting.RequestManagement.RequestType.SearchAndExport);

                        return;
                    }
                }
                catch (Exception exception)
                {
                    // Errors from logging or dispatch are logged here and not rethrown.
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.Ә(), bg.ә(), exception.Message);
                }
            }

            /// <summary>
            /// Gets the URL.
            /// </summary>
            ///
            /// <value> The URL.</value>
            public string Url
            {
                get { return webUrl; }
            }
        }

        private partial struct ah
        {
            /// <summary>
            /// Initializes a new instance of the <see cref="ah"/> struct.
            /// </summary>
            ///
            /// <param name="expressionValue"> The expression value.</param>
            internal ah(string expressionValue)
            {
                // uf set to -1 marks the one-argument form, which g1ReX returns unchanged.
                uf = -1;
                ug = expressionValue;
            }

            /// <summary>
            /// Initializes a new instance of the <see cref="ah"/> struct.
            /// </summary>
            ///
            /// <param name="ancestorcount"> The ancestorcount.</param>
            /// <param name="attributeName"> Name of the attribute.</param>
            internal ah(int ancestorcount, string attributeName)
            {
                // Passing -1 as ancestorcount gives the same result as the one-argument
                // constructor.
                uf = ancestorcount;
                ug = attributeName;
            }

            ///
            /// <returns> A string.</returns>
            internal string g1ReX()
            {
                // Example: ah("x") returns "x", while ah(2, "name") returns string.Format(bg.Ҹ(),
                // "name", 2), with ug as {0} and uf as {1}.
                if (uf == -1)
                {
                    return ug;
                }

                return string.Format(
                    bg.Ҹ(),
                    ug,
                    uf
                );
            }
        }

        private sealed partial class aq
        {
            /// <summary>
            /// True when either the bg.aam() or the bg.aan() column of the row, as text, equals
            /// g6Esh ignoring case; the second column is read only if the first does not match, and
            /// a missing column makes the DataRow indexer throw ArgumentException.
            /// </summary>
            public bool za(System.Data.DataRow permissionString)
            {
                return permissionString[bg.aam()]
                           .ToString()
                           .Equals(g6Esh, System.StringComparison.InvariantCultureIgnoreCase)
                       || permissionString[bg.aan()]
                              .ToString()
                              .Equals(g6Esh, System.StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class ar
        {
            /// <summary>
            /// Matches the domain name ignoring case; a null DomainName gives false, while a null
            /// zc throws NullReferenceException.
            /// </summary>
            public bool zd(Pelvera.SPListX.Exporting.Model.ADCredentialsInformaitons c)
            {
                return zc.Equals(c.DomainName, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class at
        {
            /// <summary>
            /// The ten predicates in at share one shape: true only when columnType equals one bg
            /// constant and columnName equals ze, both ignoring case; they differ only in that
            /// constant, and a null columnType throws.
            /// </summary>
            public bool zf(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aal(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zg(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.ª(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zh(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aak(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zi(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aaj(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zj(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aai(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zk(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aah(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zl(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aag(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zm(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aaf(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool zn(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aae(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }

            /// <summary>
            /// Same shape as the predicates above, with the constant from bg.aad().
            /// </summary>
            public bool ySPBz(Pelvera.SPListX.Exporting.Model.MetadataFormats c)
            {
                return c.columnType.Equals(bg.aad(), StringComparison.InvariantCultureIgnoreCase)
                       && c.columnName.Equals(ze, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class au
        {
            /// <summary>
            /// Compares c's DisplayRule with zo's through Equals; zp below does the same against
            /// g0jbcZ.
            /// </summary>
            public bool LSgbwZ(Pelvera.SPListX.Exporting.Model.ExportRules c)
            {
                return c.DisplayRule.Equals(zo.DisplayRule);
            }

            public bool zp(Pelvera.SPListX.Exporting.Model.ExportRules c)
            {
                return c.DisplayRule.Equals(g0jbcZ.DisplayRule);
            }
        }

        private sealed partial class av
        {
            /// <summary>
            /// Uses == rather than the case-insensitive comparisons of the other predicates here.
            /// </summary>
            public bool zq(Pelvera.SPListX.Exporting.Model.ListViewInformation c)
            {
                return c.ViewName == Bmtde;
            }
        }

        private sealed partial class aw
        {
            /// <summary>
            /// Passes the exporter's current list and metadataFileName to nbI6w, reaching the
            /// exporter through zr; ax.zt does the same through its own parentExporter.
            /// </summary>
            public void zs()
            {
                zr.parentExporter.nbI6w(zr.parentExporter.currentList, metadataFileName);
            }
        }

        private sealed partial class ax
        {
            public void zt()
            {
                parentExporter.nbI6w(parentExporter.currentList, metadataFileName);
            }
        }

        private sealed partial class ay
        {
            public string zv()
            {
                // jh is cleared before qb runs, so each call starts from an empty jh; the id
                // passed is the text form of zu's object id.
                parentExporter.jh = string.Empty;

                return parentExporter.qb(parentExporter.currentList, zu.GetObjectId().ToString());
            }
        }

        private sealed partial class az
        {
            public string PvBhxZ()
            {
                // Same as ay.zv, but with the object id of zw.
                parentExporter.jh = string.Empty;

                return parentExporter.qb(parentExporter.currentList, zw.GetObjectId().ToString());
            }
        }

        private sealed partial class bb
        {
            /// <summary>
            /// Delegates to zx.Has for the given permission kind.
            /// </summary>
            public bool QQlDLZ(Microsoft.SharePoint.Client.PermissionKind c)
            {
                return zx.Has(c);
            }
        }

        private sealed partial class bc
        {
            /// <summary>
            /// Same domain name test as ar.zd, compared against zy.
            /// </summary>
            public bool zz(Pelvera.SPListX.Exporting.Model.ADCredentialsInformaitons c)
            {
                return zy.Equals(c.DomainName, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class bd
        {
            public bool EjdQ5Z(Pelvera.SPListX.Exporting.Model.ADCredentialsInformaitons c)
            {
                // Same domain name test, compared against aaa.
                return aaa.Equals(c.DomainName, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class be
        {
            public string KZhQ4Z()
            {
                // Clears jh the same way, but the id is the folder property stored under bg.aac(),
                // turned into text; a null value there throws NullReferenceException.
                parentExporter.jh = string.Empty;

                return parentExporter.qb(
                    parentExporter.currentList,
                    folder.GetItemProperties()[bg.aac()].ToString()
                );
            }
        }

        private sealed partial class bf
        {
            /// <summary>
            /// Matches the field's display name against aab, ignoring case.
            /// </summary>
            public bool ZkyctZ(RemoteSiteModel.RemoteListField c)
            {
                return c.GetDisplayName()
                        .Equals(aab, StringComparison.InvariantCultureIgnoreCase);
            }
        }
    }
}
