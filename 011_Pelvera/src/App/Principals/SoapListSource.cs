/*
 * Reads one list's data through SharePoint SOAP services: a single item by folder path, the field
 * definitions, the views, the list URL, the list properties and the list metadata. Each call makes
 * a Lists, Views or SiteData client from context. It points the client's Url at
 * owner.apiHandler.fwf, with trailing slashes trimmed, plus a service suffix from the resources,
 * and awaits one helper call. Failures are logged and turned into a default result instead of
 * being thrown. Raw schema XML is kept in _fieldsSchemaXml and _viewsSchemaXml, and
 * GetListUrlAsync runs MountAsync on demand when listUrl is still blank.
 */
using System;
using System.Collections.Generic;
using System.Security;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.SiteDataManagement;
using Pelvera.SharePoint.Core.ViewManagement;

namespace App.Principals
{
    public partial class ContentScanner
    {
        private sealed partial class SoapListSource : ListBase, IDocumentSource<XmlElement>
        {
            /// <summary>
            /// Builds query, view-field and query-option elements, asks the Lists service for
            /// matching items and returns the first result node that becomes a DocumentConnector
            /// and completes aby. It returns null if no node does or if any step fails. There are
            /// three error levels: a failing item is logged and the next one is tried, a failing
            /// service call is logged under eql, and a failure while building the request is logged
            /// under eqm.
            /// </summary>
            private async Task<DocumentConnector> GetItemByUrlAsync(Uri folderUrl)
            {
                try
                {
                    // Slashes are trimmed at both ends and escapes are decoded, so an AbsolutePath
                    // of "/sites/a/Shared%20Docs/" becomes "sites/a/Shared Docs".
                    string folderPath = Uri.UnescapeDataString(folderUrl.AbsolutePath.Trim(new char[]
                    {
                        '/'
                    }));
                    XmlDocument document = new XmlDocument();
                    XmlElement queryOptions = document.CreateElement(Resources.ResourceStrings.eon());
                    XmlElement viewFields = document.CreateElement(Resources.ResourceStrings.eoo());
                    XmlElement query = document.CreateElement(Resources.ResourceStrings.Π());
                    string queryOptionsXml = Resources.ResourceStrings.eop();
                    StringBuilder viewFieldsBuilder = new StringBuilder();
                    // SecurityElement.Escape turns &, <, >, quotes and apostrophes into entities,
                    // so the path cannot break the XML that InnerXml parses on the next line. An
                    // unparsable result would throw into the outermost catch.
                    string queryXml = string.Format(Resources.ResourceStrings.eqf(), (object)SecurityElement.Escape(folderPath));
                    query.InnerXml = queryXml;
                    // Fifteen fixed field names, plus one more chosen by the list's base type,
                    // make sixteen view fields in all.
                    List<string> fieldNames = new List<string>();
                    fieldNames.Add(Resources.ResourceStrings.dyp());
                    fieldNames.Add(Resources.ResourceStrings.epp());
                    fieldNames.Add(Resources.ResourceStrings.eoq());
                    fieldNames.Add(Resources.ResourceStrings.enl());
                    fieldNames.Add(Resources.ResourceStrings.epq());
                    fieldNames.Add(Resources.ResourceStrings.epr());
                    fieldNames.Add(Resources.ResourceStrings.eps());
                    fieldNames.Add(Resources.ResourceStrings.ept());
                    fieldNames.Add(Resources.ResourceStrings.eor());
                    fieldNames.Add(Resources.ResourceStrings.epu());
                    fieldNames.Add(Resources.ResourceStrings.epv());
                    fieldNames.Add(Resources.ResourceStrings.eqg());
                    fieldNames.Add(Resources.ResourceStrings.eqh());
                    fieldNames.Add(Resources.ResourceStrings.eqi());
                    fieldNames.Add(Resources.ResourceStrings.eqj());
                    // Document libraries get a different sixteenth field from other list types.
                    if (owner.BaseType == SPBaseType.DocumentLibrary)
                        fieldNames.Add(Resources.ResourceStrings.eos());
                    else
                        fieldNames.Add(Resources.ResourceStrings.epw());

                    foreach (string fieldName in fieldNames)
                    {
                        // Each name is wrapped between the same prefix and suffix strings, and the
                        // pieces are joined with no separator.
                        viewFieldsBuilder.Append(string.Format(Resources.ResourceStrings.eot(), (object)Resources.ResourceStrings.eou(), (object)fieldName, (object)Resources.ResourceStrings.eov()));
                    }

                    // Assigning InnerXml parses the joined fragment, so malformed markup throws
                    // here, before any service call.
                    viewFields.InnerXml = viewFieldsBuilder.ToString();
                    try
                    {
                        using (Lists listsClient = new Lists((ConnectorBase)context))
                        {
                            listsClient.Url = string.Concat(owner.apiHandler.fwf.TrimEnd(new char[]
                            {
                                '/'
                            }), Resources.ResourceStrings.ejj());
                            // A null options string becomes empty, which leaves the element with
                            // no children instead of failing.
                            queryOptions.InnerXml = queryOptionsXml ?? "";
                            // The list is addressed by owner.Id, and the view name argument is
                            // empty.
                            XmlNode itemsResult = await ListsHelper.GetListItemsAsync(listsClient, owner.Id.ToString(), "", query, viewFields, queryOptions);
                            XmlDocument resultDocument = new XmlDocument();
                            // The returned node is re-parsed after the resource prefix string into
                            // a standalone document. That lets the indexer on DocumentElement find
                            // the element that holds the items. If that element is absent,
                            // itemsRoot is null and the loop throws into the list-level catch.
                            resultDocument.LoadXml(string.Concat(Resources.ResourceStrings.emo(), itemsResult.OuterXml));
                            XmlElement itemsRoot = resultDocument.DocumentElement[Resources.ResourceStrings.eoz()];
                            // The loop returns on the first node that succeeds, so later nodes are
                            // never examined.
                            foreach (XmlNode child in itemsRoot.ChildNodes)
                            {
                                try
                                {
                                    DocumentConnector item = new DocumentConnector(owner, child);
                                    await item.aby();
                                    return item;
                                }
                                catch (Exception itemsError)
                                {
                                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(owner.Id, Resources.ResourceStrings.eka(), Resources.ResourceStrings.eqk(), new string[]
                                    {
                                        owner.ApiHandler.fwf,
                                        itemsError.Message
                                    });
                                }
                            }
                        }
                    }
                    catch (Exception listError)
                    {
                        Diagnostics2.LogHost.GetActiveLogWriter().WriteError(owner.Id, Resources.ResourceStrings.eka(), Resources.ResourceStrings.eql(), new string[]
                        {
                            owner.ApiHandler.fwf,
                            listError.Message
                        });
                    }
                }
                catch (Exception loadError)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(owner.Id, Resources.ResourceStrings.eje(), Resources.ResourceStrings.eqm(), new string[]
                    {
                        owner.ApiHandler.fwf,
                        loadError.Message
                    });
                }

                // Reached only when no node produced an item or an exception was caught above.
                return null;
            }

            /// <summary>
            /// Thin pass-through to GetItemByUrlAsync; null still means not found or failed.
            /// </summary>
            public async Task<DocumentConnector> GetItemByFolderUrlAsync(Uri itemUrl)
            {
                DocumentConnector item = await GetItemByUrlAsync(itemUrl);
                return item;
            }

            /// <summary>
            /// Reads the list's field definitions by Id. An empty Id throws ApplicationException
            /// before the try, so that case reaches the caller unlogged. Other failures are logged
            /// with an empty Guid, and the fields gathered so far are returned, which may be an
            /// empty list.
            /// </summary>
            public async Task<IList<FieldDefinition>> GetFieldsAsync()
            {
                List<FieldDefinition> fields = new List<FieldDefinition>();
                if (Id.Equals(Guid.Empty))
                    throw new ApplicationException(Resources.ResourceStrings.ejc());

                try
                {
                    using (Lists listsClient = new Lists((ConnectorBase)context))
                    {
                        listsClient.Url = string.Concat(owner.apiHandler.fwf.TrimEnd(new char[]
                        {
                            '/'
                        }), Resources.ResourceStrings.ejj());
                        XmlNode resultNode = await ListsHelper.GetListInformationAsync(listsClient, Id.ToString());
                        // The raw schema is cached before parsing, so it is stored even if
                        // building a FieldDefinition later throws.
                        _fieldsSchemaXml = resultNode.OuterXml;
                        XmlElement rootElement = resultNode[Resources.ResourceStrings.enu()];
                        // The foreach casts every child to XmlElement, so a non-element child
                        // throws InvalidCastException. The catch below handles it, and the fields
                        // collected up to that point are returned.
                        foreach (XmlElement currentElement in rootElement.ChildNodes)
                        {
                            FieldDefinition currentField = new FieldDefinition(context, owner, (XmlNode)currentElement);
                            fields.Add(currentField);
                        }
                    }
                }
                catch (Exception loadError)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty, Resources.ResourceStrings.eje(), Resources.ResourceStrings.ejf(), new string[]
                    {
                        loadError.Message
                    });
                }

                return fields;
            }

            /// <summary>
            /// Loads list properties on first use, but only when listUrl is blank and owner.listId
            /// is set. MountAsync logs instead of throwing, so the value returned can still be null
            /// or blank.
            /// </summary>
            public async Task<string> GetListUrlAsync()
            {
                if (string.IsNullOrWhiteSpace(listUrl) && !owner.listId.Equals(Guid.Empty))
                {
                    await MountAsync();
                }

                return listUrl;
            }

            /// <summary>
            /// Reads every view of the list by Id. On failure it logs with an empty Guid and
            /// returns whatever views were built before the error.
            /// </summary>
            public async Task<IList<SharePointView>> GetViewsAsync()
            {
                List<SharePointView> views = new List<SharePointView>();
                try
                {
                    using (Views viewsClient = new Views((ConnectorBase)context))
                    {
                        viewsClient.Url = string.Concat(owner.apiHandler.fwf.TrimEnd(new char[]
                        {
                            '/'
                        }), Resources.ResourceStrings.elr());
                        XmlNode schemaNode = await ViewsHelper.GetAllViewInformationAsync(viewsClient, Id.ToString());
                        // Like the field schema, the raw views XML is cached before any
                        // SharePointView is constructed.
                        _viewsSchemaXml = schemaNode.OuterXml;
                        foreach (XmlElement currentElement in schemaNode.ChildNodes)
                        {
                            SharePointView currentView = new SharePointView(owner, currentElement);
                            views.Add(currentView);
                        }
                    }
                }
                catch (Exception viewsError)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty, Resources.ResourceStrings.eje(), Resources.ResourceStrings.eqe(), new string[]
                    {
                        viewsError.Message
                    });
                }

                return views;
            }

            /// <summary>
            /// Fetches the list information for owner.listId and hands the same element first to
            /// LoadProperties and then to owner.apiHandler.agm. A null reply skips both calls, and
            /// errors are logged and swallowed.
            /// </summary>
            public async Task MountAsync()
            {
                try
                {
                    using (Lists listsClient = new Lists((ConnectorBase)context))
                    {
                        listsClient.Url = string.Concat(owner.apiHandler.fwf.TrimEnd(new char[]
                        {
                            '/'
                        }), Resources.ResourceStrings.ejj());
                        XmlNode listNode = await ListsHelper.GetListInformationAsync(listsClient, owner.listId.ToString());
                        if (listNode != null)
                        {
                            // The "as" cast gives null if the node is not an element, and that
                            // null is what both calls then receive.
                            XmlElement listElement = listNode as XmlElement;
                            LoadProperties(listElement);
                            owner.apiHandler.agm(listElement);
                        }
                    }
                }
                catch (Exception loadError)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty, Resources.ResourceStrings.eje(), Resources.ResourceStrings.ejo(), new string[]
                    {
                        loadError.Message
                    });
                }
            }

            /// <summary>
            /// Fetches list metadata through the SiteData service, using its own resource suffix,
            /// and stores it in listMetadata. It returns true only when the helper completes
            /// without throwing, even if the value it returns is null. On failure it logs and
            /// returns false, leaving listMetadata unchanged.
            /// </summary>
            public async Task<bool> LoadListMetadataAsync()
            {
                bool succeeded = false;
                try
                {
                    using (SiteData siteDataClient = new SiteData((ConnectorBase)context))
                    {
                        siteDataClient.Url = string.Concat(owner.apiHandler.fwf.TrimEnd(new char[]
                        {
                            '/'
                        }), Resources.ResourceStrings.ejl());
                        listMetadata = await SiteDataHelper.GetListMetadataAsync(siteDataClient, owner.listId.ToString());
                        succeeded = true;
                    }
                }
                catch (Exception loadError)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(Guid.Empty, Resources.ResourceStrings.eje(), Resources.ResourceStrings.ejo(), new string[]
                    {
                        loadError.Message
                    });
                }

                return succeeded;
            }
        }
    }
}
