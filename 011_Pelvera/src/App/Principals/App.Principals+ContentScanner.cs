/*
 * Walks the items of a list through a Lists web-service client, one page at a time. Each page's
 * query is built from ResourceStrings fragments: fixed view fields, an OR-style set of
 * content-type conditions, and a server-relative path filter. Each returned row is handed to a
 * caller callback, and a false return from the callback stops both the current page and all
 * further paging. The class also resolves DocumentConnector instances by loading one for an id, by
 * scanning the owner's weak-reference cache for a URL, or by building an absolute URL. Failures
 * are logged rather than thrown, except in ResolveContextAsync.
 */
using System;
using System.Collections.Generic;
using System.Security;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core.ListManagement;

namespace App.Principals
{
    public partial class ContentScanner
    {
        private abstract partial class ListBase
        {
            /// <summary>
            /// Get Items
            /// </summary>
            internal async Task ProcessFilesAndFoldersAsync(string folderPath, Func<DocumentConnector, Task<bool>> action)
            {
                // Any failure while building the XML is logged under the get-items message and not
                // rethrown, so the returned Task still completes normally. Such failures include
                // an InnerXml fragment that does not parse.
                try
                {
                    var document = new XmlDocument();
                    // The variable names do not follow the element names: rootElement is the
                    // view-fields element, itemsElement holds the query that is rebuilt for each
                    // page, and viewElement holds the content-type conditions and is passed in the
                    // query-options position.
                    XmlElement rootElement = document.CreateElement(ResourceStrings.ViewFieldsElement());
                    XmlElement itemsElement = document.CreateElement(ResourceStrings.QueryElement());
                    XmlElement viewElement = document.CreateElement(ResourceStrings.QueryOptionsElement());
                    // The folder path is XML-escaped before it is spliced into markup, so a path
                    // containing characters such as & or < does not break the InnerXml assignment
                    // below.
                    string baseQuery = string.Concat(ResourceStrings.FileRefQueryStart(), SecurityElement.Escape(folderPath), ResourceStrings.FileRefQueryEnd());
                    // currentName carries the paging token between iterations; an empty value
                    // means the first page is being requested.
                    string currentName = string.Empty;
                    StringBuilder fieldsBuilder = new StringBuilder();
                    string currentPath = ResourceStrings.ItemViewFields();
                    rootElement.InnerXml = currentPath;

                    // The ten shared filters plus one chosen by the list's base type give eleven
                    // conditions in all.
                    List<string> fieldNames = new List<string>();
                    fieldNames.Add(ResourceStrings.ContentTypeFilter1());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter2());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter3());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter4());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter5());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter6());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter7());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter8());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter9());
                    fieldNames.Add(ResourceStrings.ContentTypeFilter10());
                    if (owner.BaseType == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary)
                        fieldNames.Add(ResourceStrings.LibraryContentTypeFilter());
                    else
                        fieldNames.Add(ResourceStrings.ListContentTypeFilter());

                    foreach (string fieldName in fieldNames)
                    {
                        // Each name is wrapped in the OrOpen and OrClose fragments through the
                        // format string, and the conditions are joined in list order.
                        fieldsBuilder.Append(string.Format(ResourceStrings.ContentTypeConditionFormat(), ResourceStrings.OrOpen(), fieldName, ResourceStrings.OrClose()));
                    }
                    viewElement.InnerXml = fieldsBuilder.ToString();

                    try
                    {
                        // The cast throws if context is not a ConnectorBase; the inner catch then
                        // logs it. The client is disposed after the last page.
                        using (Lists lists = new Lists((ConnectorBase)context))
                        {
                            // Trimming the trailing slash keeps a web URL such as ".../site/" from
                            // producing a doubled slash before the service path.
                            lists.Url = string.Concat(owner.ApiHandler.WebUrl.TrimEnd('/'), ResourceStrings.ListsServicePath());
                            do
                            {
                                // The first request uses the bare path query; later ones append a
                                // paging clause that carries the quoted token from the previous
                                // response.
                                if (string.IsNullOrWhiteSpace(currentName))
                                    itemsElement.InnerXml = baseQuery ?? "";
                                else
                                    itemsElement.InnerXml = string.Concat(baseQuery, ResourceStrings.PagingStart(), StringExtensions.FormatQuoted(currentName), ResourceStrings.PagingEnd());

                                // The list is identified by the owner's Id as a string, and an
                                // empty string is passed for the view argument.
                                XmlNode itemsResult = await ListsHelper.GetListItemsAsync(lists, owner.Id.ToString(), "", rootElement, viewElement, itemsElement);

                                var resultDocument = new XmlDocument();
                                // RowsetHeader is prepended so the returned fragment parses as a
                                // standalone document; the data element is then taken as a direct
                                // child of its root. If that element is absent, dataRow is null
                                // and the next line throws into the inner catch, ending paging.
                                resultDocument.LoadXml(string.Concat(ResourceStrings.RowsetHeader(), itemsResult.OuterXml));
                                var dataRow = resultDocument.DocumentElement[ResourceStrings.DataElementName()];

                                // The next-page token is read before any row is processed.
                                // GetAttribute returns an empty string when the attribute is
                                // missing, which makes this the last page. The token is
                                // HTML-encoded before it is embedded in the next query.
                                currentName = dataRow.GetAttribute(ResourceStrings.NextPageAttribute());
                                currentName = HttpUtility.HtmlEncode(currentName);
                                foreach (XmlNode currentNode in dataRow.ChildNodes)
                                {
                                    try
                                    {
                                        // A row without the FileRef attribute throws here; the
                                        // per-row catch logs it and moves on to the next row.
                                        bool filterResult = await action(new DocumentConnector(owner, currentNode.Attributes[ResourceStrings.FileRefAttribute()].Value));
                                        if (!filterResult)
                                        {
                                            // Clearing the token both ends this page (through
                                            // break) and fails the while condition, so a false
                                            // result stops the walk completely.
                                            currentName = string.Empty;
                                            LogHost.GetLogger().WriteWarning(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { ResourceStrings.LogItemsLabel(), ResourceStrings.PageBreakNote() });
                                            break;
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        // Per-row failures, including exceptions thrown by the
                                        // callback, are logged and skipped; paging continues.
                                        LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, exception.Message });
                                    }
                                }
                            }
                            while (!string.IsNullOrWhiteSpace(currentName));
                        }
                    }
                    catch (Exception exceptionCopy)
                    {
                        // A failed request or unparsable response ends the whole walk; rows
                        // already passed to the callback stay processed.
                        LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.GetItemsMethodName(), ResourceStrings.GetItemsErrorMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, exceptionCopy.Message });
                    }
                }
                catch (Exception lastException)
                {
                    LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.GetItemsMethodName(), ResourceStrings.GetItemsErrorMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, lastException.Message });
                }
            }

            /// <summary>
            /// Follows the same paging pattern as ProcessFilesAndFoldersAsync but with a smaller
            /// content-type set. It builds a FolderItem for each row, with name, detail and size,
            /// and passes that to the filter.
            /// </summary>
            internal async Task ProcessFolderItemsAsync(FolderItem folderInfo, Func<FolderItem, Task<bool>> itemFilter)
            {
                // Declared outside the try so every catch block can include the path in its log
                // entry.
                string folderPath = string.Empty;
                try
                {
                    folderPath = folderInfo?.ServerRelativeUrl ?? string.Empty;
                    string escapedPath = SecurityElement.Escape(folderPath);
                    // A folder reported as missing produces a warning and no query at all.
                    if (!folderInfo.Exists)
                    {
                        LogHost.GetLogger().WriteWarning(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, folderPath, ResourceStrings.FolderMissingNote() });
                        return;
                    }

                    var document = new XmlDocument();
                    XmlElement viewFields = document.CreateElement(ResourceStrings.ViewFieldsElement());
                    XmlElement query = document.CreateElement(ResourceStrings.QueryElement());
                    XmlElement contentTypeQuery = document.CreateElement(ResourceStrings.QueryOptionsElement());
                    string baseQuery = string.Concat(ResourceStrings.FileRefQueryStart(), escapedPath, ResourceStrings.FileRefQueryEnd());
                    string nextPage = string.Empty;
                    StringBuilder filterBuilder = new StringBuilder();
                    string viewFieldsXml = ResourceStrings.ItemViewFields();
                    viewFields.InnerXml = viewFieldsXml;

                    // Only three of the shared filters are used here; a non-library list adds
                    // nothing, whereas the other method adds the list filter.
                    List<string> contentTypes = new List<string>() { ResourceStrings.ContentTypeFilter1(), ResourceStrings.ContentTypeFilter3(), ResourceStrings.ContentTypeFilter8() };
                    if (owner.BaseType == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary)
                    {
                        contentTypes.Add(ResourceStrings.LibraryContentTypeFilter());
                    }

                    foreach (string contentTypeName in contentTypes)
                    {
                        filterBuilder.Append(string.Format(ResourceStrings.ContentTypeConditionFormat(), ResourceStrings.OrOpen(), contentTypeName, ResourceStrings.OrClose()));
                    }
                    contentTypeQuery.InnerXml = filterBuilder.ToString();

                    try
                    {
                        using (Lists lists = new Lists((ConnectorBase)context))
                        {
                            lists.Url = string.Concat(owner.ApiHandler.WebUrl.TrimEnd('/'), ResourceStrings.ListsServicePath());
                            do
                            {
                                if (string.IsNullOrWhiteSpace(nextPage))
                                    query.InnerXml = baseQuery ?? "";
                                else
                                    query.InnerXml = string.Concat(baseQuery, ResourceStrings.PagingStart(), StringExtensions.FormatQuoted(nextPage), ResourceStrings.PagingEnd());

                                XmlNode itemsResult = await ListsHelper.GetListItemsAsync(lists, owner.Id.ToString(), "", viewFields, contentTypeQuery, query);

                                var resultDocument = new XmlDocument();
                                resultDocument.LoadXml(string.Concat(ResourceStrings.RowsetHeader(), itemsResult.OuterXml));
                                var dataRow = resultDocument.DocumentElement[ResourceStrings.DataElementName()];

                                nextPage = dataRow.GetAttribute(ResourceStrings.NextPageAttribute());
                                nextPage = HttpUtility.HtmlEncode(nextPage);
                                foreach (XmlNode row in dataRow.ChildNodes)
                                {
                                    try
                                    {
                                        // Attributes are read with null-conditional access, so a
                                        // missing attribute yields null instead of throwing.
                                        string fileRef = row.Attributes[ResourceStrings.FileRefAttribute()]?.Value;

                                        string nameValue = row.Attributes[ResourceStrings.ItemNameAttribute()]?.Value;
                                        // AfterSeparator is applied only when a value exists; for
                                        // a missing name, Concat treats null as empty and the
                                        // result is the prefix alone.
                                        string itemName = string.Concat(ResourceStrings.ItemNamePrefix(), nameValue == null ? null : StringExtensions.AfterSeparator(nameValue));

                                        string detailValue = row.Attributes[ResourceStrings.ItemDetailAttribute()]?.Value;
                                        string itemDetail = detailValue == null ? null : StringExtensions.AfterSeparator(detailValue);

                                        string sizeValue = row.Attributes[ResourceStrings.FileSizeAttribute()]?.Value;
                                        string sizeText = sizeValue == null ? null : StringExtensions.AfterSeparator(sizeValue);

                                        long size = 0L;
                                        // long.TryParse fails on null or non-numeric text, so the
                                        // size falls back to 0 in those cases.
                                        if (!long.TryParse(sizeText, out size))
                                            size = 0L;

                                        // Rows without a file reference are skipped with a warning
                                        // instead of throwing as they do in
                                        // ProcessFilesAndFoldersAsync.
                                        if (string.IsNullOrWhiteSpace(fileRef))
                                        {
                                            LogHost.GetLogger().WriteWarning(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { ResourceStrings.LogContextLabel(), ResourceStrings.LogItemsLabel(), ResourceStrings.MissingFileRefNote(), folderPath });
                                            continue;
                                        }

                                        // Unlike DocumentConnector above, FolderItem is built from
                                        // context rather than owner.
                                        bool filterResult = await itemFilter(new FolderItem(context, fileRef, itemName, itemDetail, size));
                                        if (!filterResult)
                                        {
                                            nextPage = string.Empty;
                                            LogHost.GetLogger().WriteWarning(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { ResourceStrings.LogContextLabel(), ResourceStrings.LogItemsLabel(), ResourceStrings.PageBreakNote(), fileRef, itemName });
                                            break;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.ProcessItemsMethodName(), ResourceStrings.ProcessItemsMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, folderPath, ex.Message });
                                    }
                                }
                            }
                            while (!string.IsNullOrWhiteSpace(nextPage));
                        }
                    }
                    catch (Exception ex)
                    {
                        LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.GetItemsMethodName(), ResourceStrings.GetItemsErrorMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, folderPath, ex.Message });
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.GetItemsMethodName(), ResourceStrings.GetItemsErrorMessage(), new string[] { owner.ApiHandler.WebUrl, owner.Path, folderPath, ex.Message });
                }
            }

            /// <summary>
            /// The connector is loaded before it is returned, so callers receive it ready to use;
            /// any exception from LoadAsync propagates because nothing here catches it.
            /// </summary>
            internal async Task<DocumentConnector> ResolveContextAsync(string itemId)
            {
                var contextItem = new DocumentConnector(owner, itemId);
                await contextItem.LoadAsync();
                return contextItem;
            }

            /// <summary>
            /// Performs a linear scan of the owner's cache and returns the first connector whose
            /// URL matches; entries whose targets have been collected are skipped.
            /// </summary>
            internal async Task<DocumentConnector> FindByUrlAsync(Uri targetUri)
            {
                foreach (WeakReference<DocumentConnector> reference in owner.ConnectorCache.Values)
                {
                    try
                    {
                        DocumentConnector connector = null;
                        if (!reference.TryGetTarget(out connector))
                            continue;

                        // Url is awaited, so fetching it may itself fail; that failure is caught
                        // below and the scan continues.
                        string url = await connector.Url;
                        string absolutePath = targetUri.AbsolutePath;
                        string decodedPath = HttpUtility.UrlDecode(absolutePath);
                        // The comparison runs on both the raw and the URL-decoded path, ignoring
                        // case. For example, "/s/My%20Doc.docx" decodes to "/s/My Doc.docx" and
                        // matches a stored URL containing a space.
                        if (absolutePath.Equals(url, StringComparison.InvariantCultureIgnoreCase) || decodedPath.Equals(url, StringComparison.InvariantCultureIgnoreCase))
                        {
                            return connector;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors are logged with an empty Guid because no list id is tied to this
                        // lookup.
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.FindByUrlMethodName(), ResourceStrings.FindByUrlErrorMessage(), new string[] { targetUri.AbsoluteUri, ex.Message });
                    }
                }

                // null signals that no live cached connector has a matching URL.
                return null;
            }

            internal async Task<string> GetAbsoluteUrlAsync()
            {
                string relativeUrl = await ServerRelativeUrlValue.Value;
                var absoluteUri = new Uri(new Uri(owner.apiHandler.WebUrl.TrimEnd('/')), relativeUrl);
                return absoluteUri.OriginalString;
            }
        }
    }
}
