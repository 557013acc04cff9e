/*
 * Loads XML documents over HTTP through the context's LoadXmlDocumentAsync and turns them into
 * results for one list: a single page connector, the list's server-relative URL, its views, its
 * properties, and paged walks over items and folder items. Each method formats a resource-string
 * URL template with the owner's API handler base (trailing '/' trimmed) and an id, then reads
 * nodes with XPath under SharePointClient.DefaultNamespaces. Failures are logged through LogHost
 * and replaced by a fallback result such as null, an empty string or a partial list, not thrown.
 * The two walkers keep requesting a follow-up URL read from each response until it is blank or
 * their callback returns false.
 */
namespace App.Principals
{
    using App.Helpers;
    using Diagnostics2;
    using System;
    using System.Collections.Generic;
    using System.Net.Http;
    using System.Threading;
    using System.Threading.Tasks;
    using System.Web;
    using System.Xml.XPath;

    public partial class ContentScanner
    {
        private sealed partial class ListContentScanner : ListBase, IDocumentSource<XPathNavigator>
        {
            /// <summary>
            /// Returns a connector for the page named in the response, or null when the document,
            /// the name node or its value is missing, or when any step throws.
            /// </summary>
            public async Task<DocumentConnector> GetDocumentAsync(Uri sourceUri)
            {
                try
                {
                    // Uri puts anything after '#' into Fragment, so it is decoded and put back
                    // onto the path; "/a/b" with fragment "#c" becomes "/a/b#c". Any query string
                    // is not carried into the request.
                    string fragment = HttpUtility.UrlDecode(sourceUri.Fragment);
                    string localPath = string.IsNullOrEmpty(fragment) ? sourceUri.LocalPath : (sourceUri.LocalPath + fragment);
                    string pagePath = StringExtensions.EscapeUri(localPath);
                    string requestUrl = string.Empty;
                    // Both templates receive the same base and escaped path; only the template
                    // chosen depends on whether the owner reports ServerRelativePath support.
                    if (this.owner.SupportsFeature(FeatureSupported.ServerRelativePath))
                    {
                        requestUrl = string.Format(ResourceStrings.ert(), this.owner.ApiHandler.fwg.TrimEnd('/'), StringExtensions.FormatEscaped(pagePath));
                    }
                    else
                    {
                        requestUrl = string.Format(ResourceStrings.eru(), this.owner.ApiHandler.fwg.TrimEnd('/'), StringExtensions.FormatEscaped(pagePath));
                    }
                    // A default CancellationToken is passed, so the request cannot be cancelled
                    // from here.
                    XPathDocument document = await this.context.LoadXmlDocumentAsync(requestUrl, new CancellationToken());
                    if (document != null)
                    {
                        XPathNavigator navigator = document.CreateNavigator();
                        // The null-conditional chain lets a missing node yield a null name, which
                        // falls through to the null result.
                        string pageName = navigator?.SelectSingleNode(ResourceStrings.erv(), SharePointClient.DefaultNamespaces)?.Value;
                        if (!string.IsNullOrEmpty(pageName))
                        {
                            DocumentConnector page = new DocumentConnector(this.owner, pageName);
                            // Awaiting aby happens before the return, so an exception from it is
                            // caught below and the caller gets null.
                            await page.aby();
                            return page;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Every failure type ends here with only its message logged, so callers cannot
                    // tell a missing page from a failed request.
                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eje(), ResourceStrings.erw(), new string[] { ex.Message });
                }
                return null;
            }

            public async Task<string> GetServerRelativeUrlAsync()
            {
                try
                {
                    // The raw XML is stored in _serverRelativeUrlSchemaXml before any node lookup,
                    // so it is kept even when the lookup below fails.
                    XPathDocument document = await this.context.LoadXmlDocumentAsync(string.Format(ResourceStrings.erp(), this.owner.apiHandler.fwg.TrimEnd('/'), this.Id), new CancellationToken());
                    XPathNavigator navigator = document.CreateNavigator();
                    this._serverRelativeUrlSchemaXml = navigator.OuterXml;
                    XPathNavigator viewsNode = navigator.SelectSingleNode(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                    // If viewsNode is null the dereference throws; that and any other failure end
                    // in the catch, which yields string.Empty.
                    return XPathExtensions.RequireNavigator(viewsNode.SelectSingleNode(ResourceStrings.erq(), SharePointClient.DefaultNamespaces), ResourceStrings.err()).Value;
                }
                catch (Exception ex)
                {
                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.ers(), new string[] { ex.Message });
                }
                return string.Empty;
            }

            /// <summary>
            /// Never returns null: a failure of the whole request leaves the list empty, or holding
            /// the views built before the failure.
            /// </summary>
            public async Task<IList<SharePointView>> GetViewsAsync()
            {
                List<SharePointView> views = new List<SharePointView>();
                try
                {
                    XPathDocument document = await this.context.LoadXmlDocumentAsync(string.Format(ResourceStrings.ern(), this.owner.apiHandler.fwg.TrimEnd('/'), this.Id), new CancellationToken());
                    XPathNavigator navigator = document.CreateNavigator();
                    // The full response XML is kept in _viewsSchemaXml before the nodes are read.
                    this._viewsSchemaXml = navigator.OuterXml;
                    XPathNodeIterator nodeIterator = navigator.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                    foreach (XPathNavigator currentNode in nodeIterator)
                    {
                        // The per-node try lets one node that SharePointView cannot build be
                        // logged and skipped while the rest are still added.
                        try
                        {
                            views.Add(new SharePointView(this.owner, currentNode));
                        }
                        catch (Exception itemError)
                        {
                            LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.ero(), new string[] { itemError.Message });
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The outer failure is reported through WriteLine, not WriteError as the
                    // per-node failure is.
                    LogHost.GetDefaultInstance().WriteLine(Guid.Empty, ResourceStrings.eka(), ResourceStrings.ero(), new string[] { ex.Message });
                }
                return views;
            }

            public async Task LoadListPropertiesAsync()
            {
                try
                {
                    // The request uses owner.listId rather than this.Id; a null document leaves
                    // the properties as they were.
                    XPathDocument document = await this.context.LoadXmlDocumentAsync(string.Format(ResourceStrings.erm(), this.owner.apiHandler.fwg.TrimEnd('/'), this.owner.listId), new CancellationToken());
                    if (document != null)
                    {
                        XPathNavigator navigator = document.CreateNavigator();
                        XPathNavigator propertiesNode = navigator.SelectSingleNode(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                        this.LoadProperties(propertiesNode);
                    }
                }
                catch (AggregateException aggregateError)
                {
                    // The predicate returns true for every inner exception, so Handle rethrows
                    // none; only HttpRequestException inners are logged and the rest are dropped
                    // silently.
                    aggregateError.Handle(inner =>
                    {
                        if (inner is HttpRequestException)
                        {
                            LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.ejo(), new string[] { inner.Message });
                        }
                        return true;
                    });
                }
                catch (Exception ex)
                {
                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.ejo(), new string[] { ex.Message });
                }
            }

            /// <summary>
            /// Walks the list page by page and hands each node to the predicate as a
            /// DocumentConnector; returning false stops the whole walk, not just the current page.
            /// </summary>
            public async Task ForEachItemAsync(Func<DocumentConnector, Task<bool>> predicate)
            {
                string listUrl = string.Empty;
                string nextUrl = string.Empty;
                try
                {
                    do
                    {
                        // nextUrl is empty only on the first pass, because a blank nextUrl ends
                        // the loop; later pages use the returned URL exactly as given.
                        if (string.IsNullOrEmpty(nextUrl))
                        {
                            listUrl = string.Format(ResourceStrings.erl(), this.owner.ApiHandler.fwg.TrimEnd('/'), this.Id);
                        }
                        else
                        {
                            listUrl = nextUrl;
                        }
                        XPathDocument document = await this.context.LoadXmlDocumentAsync(listUrl, new CancellationToken());
                        // A null document makes the navigator and iterator null, which takes the
                        // else branch and ends the walk.
                        XPathNavigator navigator = document?.CreateNavigator();
                        XPathNodeIterator nodeIterator = navigator?.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                        if (nodeIterator != null)
                        {
                            XPathNavigator nextNode = navigator?.SelectSingleNode(ResourceStrings.erd(), SharePointClient.DefaultNamespaces);
                            // The follow-up URL is read before the items are processed so that a
                            // stop from the predicate can clear it. GetAttribute yields an empty
                            // string when the attribute is absent, and a missing node yields null.
                            // For example, if page one has a link and page two has none, the walk
                            // ends after page two.
                            nextUrl = nextNode?.GetAttribute(ResourceStrings.ere(), SharePointClient.DefaultNamespaces.DefaultNamespace);
                            foreach (XPathNavigator currentNode in nodeIterator)
                            {
                                try
                                {
                                    // An exception from the predicate is logged by the catch below
                                    // and the next node is still offered, so only a false result
                                    // stops paging.
                                    bool isMatch = await predicate(new DocumentConnector(this.owner, currentNode));
                                    if (!isMatch)
                                    {
                                        nextUrl = string.Empty;
                                        LogHost.GetDefaultInstance().WriteWarning(Guid.Empty, ResourceStrings.eka(), ResourceStrings.erj(), new string[] { ResourceStrings.eph(), ResourceStrings.epj() });
                                        break;
                                    }
                                }
                                catch (Exception itemError)
                                {
                                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.erj(), new string[] { ResourceStrings.eph(), itemError.Message });
                                }
                            }
                        }
                        else
                        {
                            nextUrl = string.Empty;
                        }
                    }
                    while (!string.IsNullOrWhiteSpace(nextUrl));
                }
                catch (Exception ex)
                {
                    // A request or parse failure on any page ends the walk here; nodes already
                    // passed to the predicate stay processed.
                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.erk(), ResourceStrings.ene(), new string[] { ex.Message });
                }
            }

            /// <summary>
            /// Uses the same paging loop as ForEachItemAsync with different templates, but builds a
            /// FolderItem from fields of each node before calling the handler.
            /// </summary>
            public async Task ForEachFolderItemAsync(Func<FolderItem, Task<bool>> handler)
            {
                string listUrl = string.Empty;
                string nextUrl = string.Empty;
                try
                {
                    do
                    {
                        if (string.IsNullOrEmpty(nextUrl))
                        {
                            listUrl = string.Format(ResourceStrings.erb(), this.owner.ApiHandler.fwg.TrimEnd('/'), this.Id);
                        }
                        else
                        {
                            listUrl = nextUrl;
                        }
                        XPathDocument document = await this.context.LoadXmlDocumentAsync(listUrl, new CancellationToken());
                        XPathNavigator navigator = document?.CreateNavigator();
                        XPathNodeIterator nodeIterator = navigator?.Select(ResourceStrings.erc(), SharePointClient.DefaultNamespaces);
                        if (nodeIterator != null)
                        {
                            XPathNavigator nextNode = navigator?.SelectSingleNode(ResourceStrings.erd(), SharePointClient.DefaultNamespaces);
                            nextUrl = nextNode?.GetAttribute(ResourceStrings.ere(), SharePointClient.DefaultNamespaces.DefaultNamespace);
                            foreach (XPathNavigator currentNode in nodeIterator)
                            {
                                try
                                {
                                    XPathNavigator titleNode = currentNode.SelectSingleNode(ResourceStrings.erf(), SharePointClient.DefaultNamespaces);
                                    // A missing title or kind node leaves the value null, while
                                    // url falls back to an empty string and size to 0.
                                    string title = titleNode == null ? null : XPathExtensions.GetValueOrEmpty(titleNode);
                                    XPathNavigator kindNode = currentNode.SelectSingleNode(ResourceStrings.erg(), SharePointClient.DefaultNamespaces);
                                    string kind = kindNode == null ? null : XPathExtensions.GetValueOrEmpty(kindNode);
                                    XPathNavigator urlNode = currentNode.SelectSingleNode(ResourceStrings.erh(), SharePointClient.DefaultNamespaces);
                                    string url = (urlNode == null ? null : XPathExtensions.GetValueOrEmpty(urlNode)) ?? string.Empty;
                                    // ValueAsLong throws on a non-numeric value; the per-node
                                    // catch logs it and moves on to the next node.
                                    long size = currentNode.SelectSingleNode(ResourceStrings.eri(), SharePointClient.DefaultNamespaces)?.ValueAsLong ?? 0L;
                                    // Nodes with a blank title are skipped with a warning logged
                                    // under the owner's Id, and the handler is not called for
                                    // them.
                                    if (string.IsNullOrWhiteSpace(title))
                                    {
                                        LogHost.GetDefaultInstance().WriteWarning(this.owner.Id, ResourceStrings.eka(), ResourceStrings.erj(), new string[] { ResourceStrings.epg(), ResourceStrings.eph(), ResourceStrings.epi() });
                                        continue;
                                    }
                                    bool isAdded = await handler(new FolderItem(this.context, title, url, kind, size));
                                    // A false result clears the follow-up URL so no further page
                                    // is requested, and the warning records the title and url of
                                    // the item that stopped it.
                                    if (!isAdded)
                                    {
                                        nextUrl = string.Empty;
                                        LogHost.GetDefaultInstance().WriteWarning(this.owner.Id, ResourceStrings.eka(), ResourceStrings.erj(), new string[] { ResourceStrings.epg(), ResourceStrings.eph(), ResourceStrings.epj(), title, url });
                                        break;
                                    }
                                }
                                catch (Exception itemError)
                                {
                                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.erj(), new string[] { ResourceStrings.epg(), ResourceStrings.eph(), itemError.Message });
                                }
                            }
                        }
                        else
                        {
                            nextUrl = string.Empty;
                        }
                    }
                    while (!string.IsNullOrWhiteSpace(nextUrl));
                }
                catch (Exception ex)
                {
                    // As with the item walk, a failure on any page stops paging here, after the
                    // items already handed to the handler.
                    LogHost.GetDefaultInstance().WriteError(Guid.Empty, ResourceStrings.erk(), ResourceStrings.ene(), new string[] { ResourceStrings.epg(), ex.Message });
                }
            }
        }
    }
}
