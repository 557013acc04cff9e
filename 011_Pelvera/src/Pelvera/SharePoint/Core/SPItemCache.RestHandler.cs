/*
 * Reads one list item's data through SharePoint REST calls on the shared client and parses the XML
 * replies with XPath, using the d: and m: prefixes from SPClaimsContext.DefaultNamespaces. It
 * answers the handler's queries for file details, versions, field values, attachments, permissions
 * and role assignments. LoadProperties fills the item fields, including the id that the item
 * request URLs use, and keeps a clone of the property node for later XML export. For document
 * libraries, the file name, size, server-relative URL and unique id all come from one lazily run
 * /file request; other list types read the FileLeafRef, FileRef and UniqueId fields through
 * GetMetadataAsync instead. Several methods change query options on the shared client before a
 * request, and GetMetadataAsync puts them back afterwards. Some methods log failures and return
 * empty or default results, while others let exceptions reach the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.XPath;
using Pelvera.SharePoint.Core.Utilities;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.Interfaces;
using System.Xml;
using System.IO;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    public partial class SPItemCache
    {
        private sealed partial class RestHandler : HandlerBase, IPropertyLoader<XPathNavigator>
        {
            /// <summary>
            /// Creates the lazy file-properties load and an empty map of last field values; no
            /// request is sent until fileLoad.Value is first awaited.
            /// </summary>
            internal RestHandler(SPItemCache instance) : base(instance)
            {
                // PublicationOnly lets several threads run GetFilePropertiesAsync at once, and the
                // first result to finish is the one kept. The file properties request may
                // therefore be sent more than once, but every caller awaiting fileLoad sees the same
                // result.
                fileLoad = new AsyncLazy<bool>(() =>
                {
                    // GetFilePropertiesAsync logs and swallows its own exceptions, so the lazy
                    // task ends with false rather than faulting, and awaiting callers get a plain
                    // flag.
                    return this.GetFilePropertiesAsync();
                }, System.Threading.LazyThreadSafetyMode.PublicationOnly);
                // Maps each field from the latest GetMetadataAsync call to its raw Value string.
                lastFieldValues = new Dictionary<SPFieldCache, string>();
            }
            /// <summary>
            /// Copies the item properties out of one m:properties node into the instance fields; a
            /// null navigator leaves everything as it was.
            /// </summary>
            public void LoadProperties(XPathNavigator navigator)
            {
                if (navigator == null) return;
                // Any exception is logged and ends the method; fields assigned before the failing
                // step keep their new values, and propertiesNavigator is not replaced.
                try
                {
                    // The id read here is the value that the item request URLs built by the other
                    // methods interpolate.
                    this.id = navigator.SelectSingleNode("d:Id", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.title = navigator.SelectSingleNode("d:Title", SPClaimsContext.DefaultNamespaces).GetStringValue();

                    this.created = navigator.SelectSingleNode("d:Created", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.modified = navigator.SelectSingleNode("d:Modified", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.editorId = navigator.SelectSingleNode("d:EditorId", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.authorId = navigator.SelectSingleNode("d:AuthorId", SPClaimsContext.DefaultNamespaces).GetStringValue();

                    this.moderationStatus = navigator.SelectSingleNode("d:OData__ModerationStatus", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.moderationComments = navigator.SelectSingleNode("d:OData__ModerationComments", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.contentTypeId = navigator.SelectSingleNode("d:ContentTypeId", SPClaimsContext.DefaultNamespaces).GetStringValue();

                    var attachments = navigator.SelectSingleNode("d:Attachments", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    // An empty Attachments value leaves hasAttachments unchanged.
                    if (!string.IsNullOrEmpty(attachments))
                    {
                        // TryParse accepts true or false in any letter case; any other text sets
                        // hasAttachments to false, because a failed TryParse writes false to its
                        // out argument.
                        Boolean.TryParse(attachments, out this.hasAttachments);
                    }

                    this.uiVersionString = navigator.SelectSingleNode("d:OData__UIVersionString", SPClaimsContext.DefaultNamespaces).GetStringValue();

                    this.fileSystemObjectType = navigator.SelectSingleNode("d:FileSystemObjectType", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    this.relatedItems = navigator.SelectSingleNode("d:RelatedItems", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    // FileSystemObjectType 1 marks a folder and 0 a non-folder; any other value,
                    // including empty, leaves isFolder as it was.
                    if (this.fileSystemObjectType == "1")
                    {
                        this.isFolder = true;
                    }
                    else if (this.fileSystemObjectType == "0")
                    {
                        this.isFolder = false;
                    }
                    // A clone keeps its own position, so later moves on the caller's navigator do
                    // not change the node that GetItemPropertiesXmlAsync exports.
                    propertiesNavigator = navigator.Clone();
                }
                catch (Exception ex)
                {
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "LoadProperties", ex.Message);
                }
            }
            /// <summary>
            /// Fetches the item's file metadata for the fileLoad lazy and stores length, UI
            /// version, name, server-relative URL and unique id; it returns false only when an
            /// exception occurs.
            /// </summary>
            private async System.Threading.Tasks.Task<bool> GetFilePropertiesAsync()
            {
                var status = true;
                try
                {
                    // TrimEnd removes trailing slashes from the web URL, so exactly one slash
                    // comes before _api whether or not the URL ended with one.
                    var document = await client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parent.ContainingList.ID}')/Items({id})/file");
                    // A null document still returns true, with the file fields left at their
                    // current values.
                    if (document != null)
                    {
                        // If the response holds several m:properties nodes, each one overwrites
                        // the fields and the last one wins.
                        foreach (XPathNavigator node in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                        {
                            // A Length of 12345 gives a fileSize of 12345; empty or non-numeric
                            // text fails the parse, and fileSize is set to 0.
                            if (!long.TryParse(node.SelectSingleNode("d:Length", SPClaimsContext.DefaultNamespaces).GetStringValue(), out this.fileSize))
                            {
                                this.fileSize = 0;
                            }
                            this.uiVersion = node.SelectSingleNode("d:UIVersion", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            string text = node.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            this.fileName = text;
                            text = node.SelectSingleNode("d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            this.fileServerRelativeUrl = text;
                            string text2 = node.SelectSingleNode("d:UniqueId", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            // A blank UniqueId leaves fileUniqueId unchanged instead of being
                            // parsed.
                            if (!string.IsNullOrWhiteSpace(text2))
                            {
                                // The Guid constructor throws on malformed text. That is caught
                                // below, the status becomes false, and fileLoad then keeps false for
                                // every later caller.
                                this.fileUniqueId = new Guid(text2);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Library callers that see false return an empty name or URL, a size of 0 or a
                    // new random guid.
                    status = false;
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetFilePropertiesAsync", ex.Message);
                }
                return status;
            }

            /// <summary>
            /// Returns the item's file name, taken from the /file request for document libraries or
            /// from the FileLeafRef field value for other list types.
            /// </summary>
            protected internal override async Task<string> GetFileNameAsync()
            {
                if (parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                {
                    // File name, size, address and unique id for library items all come from the
                    // one /file request behind fileLoad. If that request failed, the method falls
                    // through and returns an empty string.
                    if (await fileLoad.Value)
                    {
                        return this.fileName;
                    }
                }
                else
                {
                    var fields = new List<SPFieldCache>();
                    // The field is matched by internal name, ignoring case; a list without
                    // FileLeafRef yields an empty string without any request.
                    var fileLeafRefField = (await parent.ContainingList.Fields).FirstOrDefault(q => q.InternalName.Equals("FileLeafRef", StringComparison.InvariantCultureIgnoreCase));
                    if (fileLeafRefField == null)
                    {
                        return string.Empty;
                    }
                    fields.Add(fileLeafRefField);
                    // GetMetadataAsync fetches only this one field, and a null ValueText is turned
                    // into an empty string.
                    return (await this.GetMetadataAsync(fields))[fileLeafRefField].ValueText ?? string.Empty;
                }
                return string.Empty;
            }
            /// <summary>
            /// File size is known only for document library items; other list types and a failed
            /// file load both give 0.
            /// </summary>
            protected internal override async Task<long> GetFileSizeAsync()
            {
                if (parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                {
                    if (await fileLoad.Value)
                    {
                        return this.fileSize;
                    }
                    return 0L;
                }
                return 0L;
            }
            /// <summary>
            /// Hands each version of the item's file to the callback as an SPItemVersionCache and
            /// stops when the callback returns false.
            /// </summary>
            protected internal override async Task GetVersionsAsync(Func<SPItemVersionCache, Task<bool>> action)
            {
                try
                {
                    var versionUrl = string.Empty;
                    // Library items reach their file through the item's /file/versions path; other
                    // list types go through the parent's server-relative URL.
                    if (this.parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                    {
                        versionUrl = $"{parent.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parent.ContainingList.ID}')/Items({id})/file/versions";
                    }
                    else
                    {
                        // The URL is encoded and then quoted into the @v alias, so the path
                        // travels as a parameter value rather than being spliced into the function
                        // call.
                        var serverRelativeUrl = (await this.parent.ServerRelativeUrl).EncodeServerRelativeUrl();
                        // Lists that report ServerRelativePath support use
                        // GetFileByServerRelativePath with decodedurl; others use
                        // GetFileByServerRelativeUrl.
                        if (parent.ContainingList.HasSupport(SPListCache.FeatureSupported.ServerRelativePath))
                        {
                            versionUrl = $"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/GetFileByServerRelativePath(decodedurl=@v)/versions?@v={serverRelativeUrl.Quoted()}";
                        }
                        else
                        {
                            versionUrl = $"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/GetFileByServerRelativeUrl(@v)/versions?@v={serverRelativeUrl.Quoted()}";
                        }
                    }
                    var document = await client.GetDocumentAsyncWithRetry(versionUrl);
                    if (document != null)
                    {
                        foreach (XPathNavigator node in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                        {
                            try
                            {
                                // Versions are handed over in response order; a false from the
                                // callback breaks the loop, and later versions are never built.
                                if (!(await action(new SPItemVersionCache(this.parent, this.parent.ContainingList, node)))) break;
                            }
                            catch (Exception ex)
                            {
                                // A failure for one version is logged with the parent item ID, and
                                // the loop moves on to the next version.
                                Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetVersionsAsync", "Innerloop", parent.ID, ex.Message);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Errors in building the URL or fetching the document are logged and end the
                    // enumeration without being rethrown.
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetVersionsAsync", ex.Message);
                }
            }
            /// <summary>
            /// Fetches the given fields for this item with one request per field and returns their
            /// values keyed by field; when no list is given, it loads only the list's UserMulti and
            /// LookupMulti fields.
            /// </summary>
            protected override async Task<Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync(IList<SPFieldCache> fields = null)
            {
                var values = new Dictionary<SPFieldCache, SPFieldValue>();
                try
                {
                    if (fields == null)
                    {
                        fields = await this.parent.ContainingList.Fields;
                        // ToArray turns the filtered sequence back into an IList for the fields
                        // variable.
                        fields = fields.Where(q => q.TypeAsString == "UserMulti" || q.TypeAsString == "LookupMulti").ToArray();
                    }
                    foreach (var fieldInfo in fields)
                    {
                        SPFieldValue fieldValue = new SPFieldValue();
                        // The shared client's $expand option is checked again for each field,
                        // because the finally block below changes it.
                        var expandExists = this.client.Client.QueryExists("$expand");
                        try
                        {
                            if (expandExists)
                            {
                                // $expand is removed so that the request carries only the $select
                                // for this field.
                                this.client.Client.RemoveQuery("$expand");
                            }
                            this.client.Client.AddQuery("$select", fieldInfo.InternalName);
                            // Each field costs one full item request, so N fields mean N round
                            // trips.
                            var document = await client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/Lists(guid'{parent.ContainingList.ID}')/items({id})");
                            if (document != null)
                            foreach (XPathNavigator row in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                            {
                                // The field's internal name becomes the element name under the d:
                                // prefix, so the value is read from the child that $select asked
                                // for.
                                fieldValue.Value = row.SelectSingleNode($"d:{fieldInfo.InternalName}/text()", SPClaimsContext.DefaultNamespaces).GetStringValue();
                                // ValueText starts as a copy of the raw text; multi-value fields
                                // replace both values below.
                                fieldValue.ValueText = fieldValue.Value;
                                if (fieldInfo.AllowMultipleValues)
                                {
                                    // Multi-value fields are parsed by
                                    // TaxonomyField.ParseMultiValue and joined again with a
                                    // semicolon and a space, each part written in its ValueId
                                    // form.
                                    var newKey = TaxonomyField.ParseMultiValue(fieldValue);
                                    var joinedValue = string.Join("; ", newKey.Select(q => q.ToString(SeparatorType.ValueId)));
                                    fieldValue.Value = joinedValue;
                                    fieldValue.ValueText = joinedValue;

                                }
                            }
                        }
                        finally
                        {
                            // The finally block always drops $select, so the next request on the
                            // shared client is not narrowed to this field.
                            this.client.Client.RemoveQuery("$select");
                            if (expandExists)
                            {
                                // If $expand was present before, it is put back with the value
                                // ModerationStatus.
                                this.client.Client.AddQuery("$expand", "ModerationStatus");
                            }
                        }
                        // Adding the same field twice throws, and the outer catch logs it; the
                        // values gathered up to that point are returned, and lastFieldValues is
                        // left as it was.
                        values.Add(fieldInfo, fieldValue);
                    }
                    // lastFieldValues is rebuilt from this call's values only, so it holds just the fields
                    // requested most recently.
                    lastFieldValues.Clear();
                    foreach (var pair in values)
                    {
                        // Only the raw Value is kept here, not ValueText.
                        this.lastFieldValues.Add(pair.Key, pair.Value.Value);
                    }
                }
                catch (Exception ex)
                {
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetMetadataAsync", this.parent.ID, ex.Message);
                }
                // After a logged failure, the dictionary can hold fewer entries than the fields
                // requested.
                return values;
            }

            /// <summary>
            /// Returns the item's server-relative URL, from the /file request for libraries or from
            /// the FileRef field for other lists, with an empty string when neither source gives
            /// one.
            /// </summary>
            protected internal override async Task<string> GetServerRelativeUrlAsync()
            {
                if (parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                {
                    if (await fileLoad.Value)
                    {
                        return this.fileServerRelativeUrl;
                    }
                }
                else
                {
                    var fields = new List<SPFieldCache>();
                    // FileRef is matched by internal name, ignoring case; a list that lacks it
                    // returns an empty string without a request.
                    var fileRefField = (await parent.ContainingList.Fields).FirstOrDefault(q => q.InternalName.Equals("FileRef", StringComparison.InvariantCultureIgnoreCase));
                    if (fileRefField == null)
                    {
                        return string.Empty;
                    }
                    fields.Add(fileRefField);
                    return (await this.GetMetadataAsync(fields))[fileRefField].ValueText ?? string.Empty;
                }
                return string.Empty;
            }
            /// <summary>
            /// Requests the item's /File entry; any failure, including a response with no
            /// m:properties node, is logged rather than thrown.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                try
                {
                    // Ordering and paging options left on the shared client by earlier list
                    // queries are removed before this single-item request.
                    this.client.Client.RemoveQuery("$orderby");
                    this.client.Client.RemoveQuery("$top");

                    var document = await this.client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parent.ContainingList.ID}')/Items({id})/File");
                    if (document != null)
                    {
                        // When no m:properties node exists, properties is null and the next line
                        // throws, which the catch logs.
                        var properties = document.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
                        var _fileName = properties.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).GetStringValue();
                        var _serverRelativeUrl = properties.SelectSingleNode("d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).GetStringValue();
                    }
                }
                catch (Exception ex)
                {
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "MountAsync", ex.Message);
                }
            }

            /// <summary>
            /// Downloads the item's file content into the caller's stream and returns the
            /// download's success flag.
            /// </summary>
            protected internal override async Task<bool> CopyToAsync(Stream stream)
            {
                var status = false;
                // An empty or null name, as after a failed file load, skips the download and
                // returns false.
                var fileName = await parent.Name;
                if (!string.IsNullOrEmpty(fileName))
                {
                    this.client.Client.RemoveQuery("$orderby");
                    this.client.Client.RemoveQuery("$top");
                    // The $value segment asks for the raw file bytes rather than the XML entry.
                    var queryString = $"{parent.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parent.ContainingList.ID}')/Items({id})/File/$value?$expand=ModerationStatus&$select=Author/Id,ModerationStatus/Id,Created,Modified,OData__ModerationStatus,OData__ModerationComments";
                    // Retries and the writing into the stream are handled by
                    // DownloadStreamAsyncWithRetry.
                    status = await client.Client.DownloadStreamAsyncWithRetry(queryString, stream);
                }
                return status;
            }
            /// <summary>
            /// Returns a folder wrapper for a document library item when the /folder request gives
            /// a non-null response, and null for other list types or a null response; the response
            /// content is not inspected.
            /// </summary>
            protected internal override async Task<SPFolderCache> AsFolder()
            {
                if (parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                {
                    var document = await this.client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/Lists(guid'{parent.ContainingList.ID}')/items({id})/folder");
                    if (document != null)
                    {
                        return new SPFolderCache(parent);
                    }
                }
                return null;
            }
            /// <summary>
            /// Collects the item's attachments for generic lists only; other list types get an
            /// empty list, never null.
            /// </summary>
            protected override async Task<IList<SPAttachmentCache>> GetAttachmentsAsync()
            {
                var attachments = new List<SPAttachmentCache>();
                if ((this.parent.ContainingList.BaseType == SPBaseType.GenericList) && (attachments != null))
                {
                    var document = await this.client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parent.ContainingList.ID}')/Items({id})/AttachmentFiles");
                    if (document != null)
                    {
                        // Each m:properties node in the AttachmentFiles response becomes one
                        // SPAttachmentCache.
                        foreach (XPathNavigator row in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                        {
                            attachments.Add(new SPAttachmentCache(parent, row));
                        }
                    }
                }
                return attachments;
            }
            /// <summary>
            /// Reads HasUniqueRoleAssignments from the item; a null response gives false, and
            /// request errors are not caught here.
            /// </summary>
            protected override async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                var status = false;
                var document = await this.client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/Lists(guid'{parent.ContainingList.ID}')/items({id})");
                if (document != null)
                {
                    foreach (XPathNavigator node in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                    {
                        // The flag is read as a number and compared with 1 through IsEqual; when
                        // there are several nodes, the last one decides.
                        status = node.SelectSingleNode("d:HasUniqueRoleAssignments", SPClaimsContext.DefaultNamespaces).GetDoubleValue().IsEqual(1);
                    }
                }
                return status;
            }
            /// <summary>
            /// Returns the item's unique id: the file's UniqueId for libraries, the UniqueId field
            /// for other lists, and a newly generated guid whenever neither gives a value.
            /// </summary>
            protected internal override async Task<Guid> GetUniqueIdAsync()
            {
                if (parent.ContainingList.BaseType == SPBaseType.DocumentLibrary)
                {
                    if (await fileLoad.Value)
                    {
                        return this.fileUniqueId;
                    }
                }
                else
                {
                    var fields = new List<SPFieldCache>();
                    var uniqueIdField = (await parent.ContainingList.Fields).FirstOrDefault(q => q.InternalName.Equals("UniqueId", StringComparison.InvariantCultureIgnoreCase));
                    if (uniqueIdField == null)
                    {
                        // A missing UniqueId field yields a fresh random guid, so repeated calls
                        // return different values.
                        return Guid.NewGuid();
                    }
                    fields.Add(uniqueIdField);
                    var values = await this.GetMetadataAsync(fields);
                    // A null text also gives a new random guid; text that is not a guid makes the
                    // constructor below throw to the caller.
                    if (values[uniqueIdField].ValueText == null)
                    {
                        return Guid.NewGuid();
                    }
                    return new Guid(values[uniqueIdField].ValueText);
                }
                // Reached when a library's file load returned false.
                return Guid.NewGuid();
            }
            /// <summary>
            /// Returns the inner XML of the item's m:properties node, taken from the navigator
            /// cached by LoadProperties when there is one or from a fresh item request otherwise;
            /// it returns an empty string when there is no data or after a logged error.
            /// </summary>
            protected override async Task<string> GetItemPropertiesXmlAsync(IList<SPFieldCache> fields = null)
            {
                string text = string.Empty;
                try
                {
                    var query = (XPathNavigator)null;
                    if (propertiesNavigator != null)
                    {
                        // Cloning again leaves the cached navigator's own position untouched for
                        // later calls.
                        query = propertiesNavigator.Clone();
                    }
                    else
                    {
                        query = await this.LoadItemAsync($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/Lists(guid'{parent.ContainingList.ID}')/items({id})");
                    }
                    if (query != null)
                    {
                        // InnerXml holds the child property elements without the enclosing
                        // m:properties element.
                        text = query.InnerXml;
                    }
                }
                catch (Exception ex)
                {
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetItemPropertiesXmlAsync", ex.Message);
                }
                return text;
            }
            /// <summary>
            /// Requests the URL and returns the first m:properties node of the response, or null
            /// when the response is null or holds none.
            /// </summary>
            private async Task<XPathNavigator> LoadItemAsync(string requestUrl)
            {
                XPathNavigator status = null;
                var document = await this.client.GetDocumentAsyncWithRetry(requestUrl);
                if (document != null)
                {
                    foreach (XPathNavigator row in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                    {
                        status = row;
                        break;
                    }
                }
                return status;
            }
            /// <summary>
            /// Builds a RoleAssignments XML string from the item's RoleAssignments REST entries; an
            /// error is logged and gives an empty string.
            /// </summary>
            protected override async Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                var text = string.Empty;
                try
                {
                    var schemaXml = new XmlDocument();
                    schemaXml.AppendChild(schemaXml.CreateElement("RoleAssignments"));
                    var xPathNavigator = (XPathNavigator)null;
                    var document = await this.client.GetDocumentAsyncWithRetry($"{parent.ParentWeb.Url.TrimEnd('/')}/_api/Web/Lists(guid'{parent.ContainingList.ID}')/items({id})/RoleAssignments");
                    if (document != null)
                    {
                        xPathNavigator = document.CreateNavigator();
                    }
                    // A null response skips the loop, so the result is the bare RoleAssignments
                    // root.
                    if (xPathNavigator != null)
                    {
                        var navigator = schemaXml.SelectSingleNode("RoleAssignments");
                        // Every m:properties node in the response is matched. When nothing
                        // matches, the result is an empty RoleAssignments element.
                        foreach (XPathNavigator xPathNavigator2 in xPathNavigator.Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                        {
                            var xmlElement = schemaXml.CreateElement("RoleAssignment");
                            // PrincipalId is written twice on each RoleAssignment element, once as
                            // PrincipalId and once as Member.
                            var @string = xPathNavigator2.SelectSingleNode("d:PrincipalId", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            xmlElement.SetAttribute("PrincipalId", @string);
                            xmlElement.SetAttribute("Member", @string);
                            var string2 = xPathNavigator2.SelectSingleNode("d:RoleDefinitionId", SPClaimsContext.DefaultNamespaces).GetStringValue();
                            xmlElement.SetAttribute("RoleDefId", string2);
                            // Each assignment gets one RoleDefinitionBindings child that repeats
                            // its RoleDefId; for PrincipalId 7 and RoleDefinitionId 3, the element
                            // carries PrincipalId 7, Member 7 and RoleDefId 3, and its child holds
                            // RoleDefId 3.
                            var xmlElement2 = schemaXml.CreateElement("RoleDefinitionBindings");
                            xmlElement2.SetAttribute("RoleDefId", string2);
                            xmlElement.AppendChild(xmlElement2);

                            navigator.AppendChild(xmlElement);
                        }
                    }
                    // OuterXml includes the RoleAssignments root element itself.
                    text = schemaXml.OuterXml;
                }
                catch (Exception ex)
                {
                    Configuration.ObjectFactory.GetLogWriter().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetRoleAssignmentsSchemaXmlAsync", ex.Message);
                }
                return text;
            }
        }
    }
}
