/*
 * Reads one SharePoint list item over the REST `_api/web/lists(guid'...')` endpoints, using the
 * shared `client` and the `item` this handler serves. Most methods build a URL from the web URL,
 * list ID and item ID, fetch an XML document and read it with XPath, using the prefixes in
 * `SPClaimsContext.DefaultNamespaces`. Every method catches its own exceptions and logs them
 * through `SPLogger`, then returns a fallback: null, false, nothing loaded, or an empty or partly
 * filled collection. GetMetadataAsync walks each child of `m:properties` from FieldValuesAsText
 * and pairs it with a list field to build display and raw values.
 */
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    public partial class SPItemCache
    {
        private sealed partial class RestHandler : ISPItemManagement, ISPFieldManagement<XPathNavigator>
        {
            /// <summary>
            /// Wraps the item in an SPFolderCache and mounts it before handing it back, so callers
            /// receive a folder whose own load has already been attempted.
            /// </summary>
            public async Task<SPFolderCache> AsFolder()
            {
                try
                {
                    SPFolderCache folder = new SPFolderCache(item);
                    await folder.MountAsync();
                    return folder;
                }
                catch (Exception ex)
                {
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "AsFolder", new string[] { ex.Message });
                }
                // Only reached when construction or mounting threw, so null means the folder could
                // not be built.
                return null;
            }

            /// <summary>
            /// Downloads the item's file content from the `/file/$value` endpoint into the caller's
            /// stream and reports whether the copy finished; the stream is neither disposed nor
            /// rewound here.
            /// </summary>
            public async Task<bool> CopyToAsync(Stream stream)
            {
                bool copied = false;
                // Starts as empty rather than null so the catch block has something to log if
                // reading `item.ItemUrl` itself throws.
                string itemUrl = string.Empty;
                try
                {
                    itemUrl = item.ItemUrl;
                    string id = item.ID;
                    SPListCache list = item.ContainingList;
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/items({2})/file/$value", list.ParentWebUrl.TrimEnd('/'), list.ID, id);
                    // The using block disposes the response once its body has been copied;
                    // `CancellationToken.None` means the request cannot be cancelled from here.
                    using (HttpResponseMessage response = await client.GetAsync(url, CancellationToken.None))
                    {
                        if (response == null)
                        {
                            SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "CopyToAsync", new string[] { itemUrl, "Response is NULL", url });
                        }
                        else if (response.IsSuccessStatusCode)
                        {
                            await response.Content.CopyToAsync(stream);
                            // Set only after the whole body has been written, so a failure partway
                            // through the copy still returns false.
                            copied = true;
                        }
                        else
                        {
                            SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "CopyToAsync", new string[] { itemUrl, "Response is NULL", url });
                        }
                    }
                }
                catch (Exception ex)
                {
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "CopyToAsync", new string[] { itemUrl, ex.Message });
                }
                return copied;
            }

            /// <summary>
            /// Fetches the item's own REST entry and passes its `m:properties` node to
            /// LoadProperties; when no document or no properties node comes back, nothing is loaded
            /// and no error is raised.
            /// </summary>
            public async Task MountAsync()
            {
                try
                {
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/items({2})", item.ParentWeb.Url, item.ContainingList.ID, item.ID);
                    XPathDocument document = await client.GetDocumentAsyncWithRetry(url, default(CancellationToken));
                    XPathNavigator navigator = document?.CreateNavigator();
                    // The `//` path selects the first `m:properties` node anywhere in the
                    // response.
                    XPathNavigator properties = navigator == null ? null : navigator.SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
                    if (properties != null)
                    {
                        LoadProperties(properties);
                    }
                }
                catch (Exception ex)
                {
                    // Logs the web URL, list ID and item ID, so the failed request can be rebuilt
                    // from the log entry.
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "MountAsync", new string[] { item.ParentWeb.Url, item.ContainingList.ID.ToString(), item.ID, ex.Message });
                }
            }

            /// <summary>
            /// Lists the item's attachments, turning each `m:properties` node in the
            /// AttachmentFiles response into one SPAttachmentCache.
            /// </summary>
            public async Task<IList<SPAttachmentCache>> GetAttachmentsAsync()
            {
                List<SPAttachmentCache> attachments = new List<SPAttachmentCache>();
                try
                {
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/GetItemById({2})/AttachmentFiles", item.ParentWeb.Url, item.ContainingList.ID, item.ID);
                    XPathDocument document = await client.GetDocumentAsyncWithRetry(url, default(CancellationToken));
                    XPathNavigator navigator = document?.CreateNavigator();
                    XPathNodeIterator entries = navigator == null ? null : navigator.Select("//m:properties", SPClaimsContext.DefaultNamespaces);
                    if (entries != null)
                    {
                        // If a constructor throws partway through, the attachments already added
                        // are kept and returned after the error is logged.
                        foreach (XPathNavigator entry in entries)
                        {
                            attachments.Add(new SPAttachmentCache(item, entry));
                        }
                    }
                }
                catch (Exception ex)
                {
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetAttachmentsAsync", new string[] { item.ItemUrl, ex.Message });
                }
                return attachments;
            }

            /// <summary>
            /// Asks for the item's first ancestor with unique permissions and treats the item as
            /// having its own permissions only when that object is the item itself.
            /// </summary>
            public async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                try
                {
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/Items({2})/FirstUniqueAncestorSecurableObject", item.ParentWeb.Url, item.ContainingList.ID, item.ID);
                    XPathDocument document = await client.GetDocumentAsyncWithRetry(url, default(CancellationToken));
                    if (document != null)
                    {
                        // Compares the returned Id with `item.ID` as strings, e.g. "7" against "7"
                        // gives true, while "12" against "7" gives false. A missing Id node throws
                        // here, and the catch then turns that into false.
                        return document.CreateNavigator().SelectSingleNode("//m:properties/d:Id", SPClaimsContext.DefaultNamespaces).Value == item.ID;
                    }
                }
                catch (Exception ex)
                {
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "DoesHaveUniquePermissionsAsync", new string[] { item.ParentWeb.Url, item.ContainingList.ID.ToString(), item.ID, ex.Message });
                }
                return false;
            }

            /// <summary>
            /// Returns field values keyed by SPFieldCache, each holding the FieldValuesAsText
            /// display text plus a raw value built per field type.
            /// </summary>
            public async Task<Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync(IList<SPFieldCache> fields)
            {
                Dictionary<SPFieldCache, SPFieldValue> metadata = new Dictionary<SPFieldCache, SPFieldValue>();
                try
                {
                    // When no field list is passed in, the containing list's full field set is
                    // used for matching.
                    if (fields == null)
                    {
                        fields = await item.ContainingList.Fields;
                    }
                    // This request uses `listItemId` where the other methods here use `item.ID`.
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/Items({2})/FieldValuesAsText", item.ParentWeb.Url, item.ContainingList.ID, listItemId);
                    XPathDocument document = await client.GetDocumentAsyncWithRetry(url, default(CancellationToken));
                    if (document != null)
                    {
                        // A response without `m:properties` gives a null navigator, so the next
                        // line throws and the outer catch returns an empty dictionary.
                        XPathNavigator navigator = document.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
                        navigator.MoveToFirstChild();
                        rawPropertyXml = navigator.OuterXml;
                        // Each pass handles one property element; the inner try/catch means one
                        // bad field is logged and skipped without stopping the others.
                        do
                        {
                            string fieldInternalName = string.Empty;
                            string fieldType = string.Empty;
                            try
                            {
                                string textValue = navigator.GetSafeValue();
                                string value = null;
                                // Decodes XML name escapes in the element name, then removes every
                                // "OData_" occurrence, e.g. "OData_Foo" becomes "Foo".
                                string decodedName = XmlConvert.DecodeName(navigator.LocalName);
                                fieldInternalName = decodedName.Replace("OData_", "");
                                // These two names are renamed to DocIcon and FileSizeDisplay so
                                // they match those list fields by internal name.
                                if (fieldInternalName == "File_x0020_Type")
                                {
                                    fieldInternalName = "DocIcon";
                                }
                                if (fieldInternalName == "File_x0020_Size")
                                {
                                    fieldInternalName = "FileSizeDisplay";
                                }
                                // Matching is exact and case-sensitive, and the first field with
                                // that internal name wins.
                                SPFieldCache field = fields.FirstOrDefault(candidate => candidate.InternalName == fieldInternalName);
                                if (field == null)
                                {
                                    // In a do/while loop, `continue` jumps to the `MoveToNext`
                                    // condition, so properties with no matching field are skipped
                                    // without ending the loop.
                                    continue;
                                }
                                int fieldTypeKind = field.FieldTypeKind;
                                fieldType = field.FieldType;
                                // The two named date columns match case-insensitively, and any
                                // field whose kind is DateTime takes this branch as well.
                                if (string.Equals(fieldInternalName, "Last_x0020_Modified", StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(fieldInternalName, "Created_x0020_Date", StringComparison.InvariantCultureIgnoreCase)
                                    || fieldTypeKind == (int)Microsoft.SharePoint.Client.FieldType.DateTime)
                                {
                                    DateTime date = DateTime.MinValue;
                                    // An empty value keeps MinValue and the original text. If
                                    // TryParse fails, DateTime.Parse either succeeds or throws,
                                    // and a throw sends this field to the inner catch so it is
                                    // left out.
                                    if (!string.IsNullOrEmpty(textValue) && !TryParse(textValue, out date))
                                    {
                                        date = DateTime.Parse(textValue);
                                    }
                                    if (date != DateTime.MinValue)
                                    {
                                        // A parsed date is rewritten with the default
                                        // DateTime.ToString format, and that one string is used as
                                        // both the display and the raw value.
                                        textValue = date.ToString();
                                    }
                                    // Add throws on a key already present, for example when two
                                    // property names map to the same field; the inner catch logs
                                    // it and keeps the first value.
                                    metadata.Add(field, new SPFieldValue(textValue, textValue));
                                }
                                else if (field.FieldType == "Lookup")
                                {
                                    // The lookup ID comes from the companion `<name>Id` node in
                                    // `propertiesNavigator`, not from the FieldValuesAsText
                                    // response.
                                    XPathNavigator idNode = propertiesNavigator.SelectSingleNode("d:" + fieldInternalName + "Id", SPClaimsContext.DefaultNamespaces);
                                    if (idNode != null)
                                    {
                                        value = idNode.GetSafeValue();
                                        // Builds "id;#text", e.g. ID "3" and text "Sales" give
                                        // "3;#Sales". Without an ID node the raw value stays null.
                                        value = value + ";#" + textValue;
                                    }
                                    metadata.Add(field, new SPFieldValue(textValue, value));
                                }
                                else if (field.FieldType == "LookupMulti")
                                {
                                    string[] values = SplitMultiValue(textValue);
                                    XPathNavigator idNode = propertiesNavigator.SelectSingleNode("d:" + fieldInternalName + "Id", SPClaimsContext.DefaultNamespaces);
                                    if (idNode != null)
                                    {
                                        int index = 0;
                                        // Each ID element is paired by position with the split
                                        // display values, e.g. IDs 3 and 5 with "A" and "B" give
                                        // "3 A;5 B;". More ID elements than split values makes the
                                        // array index throw, and the field is skipped.
                                        foreach (XPathNavigator element in idNode.Select("d:element", SPClaimsContext.DefaultNamespaces))
                                        {
                                            // Null entries add nothing, but the index still
                                            // advances so the later IDs stay lined up with their
                                            // labels.
                                            if (values[index] != null)
                                            {
                                                value = value + element.Value + " " + values[index] + ";";
                                            }
                                            index++;
                                        }
                                    }
                                    metadata.Add(field, new SPFieldValue(textValue, value));
                                }
                                else if (field.FieldType == "TaxonomyFieldType")
                                {
                                    // The raw taxonomy value is the text of the same-named node in
                                    // `propertiesNavigator`.
                                    XPathNavigator termNode = propertiesNavigator.SelectSingleNode("d:" + fieldInternalName, SPClaimsContext.DefaultNamespaces);
                                    if (termNode != null)
                                    {
                                        value = termNode.GetSafeValue();
                                    }
                                    metadata.Add(field, new SPFieldValue(textValue, value));
                                }
                                else if (field.FieldType == "TaxonomyFieldTypeMulti")
                                {
                                    // This branch has its own try, so a failure is logged and the
                                    // field is still added below with whatever raw value was built
                                    // before the error, possibly null.
                                    try
                                    {
                                        string[] values = SplitMultiValue(textValue);
                                        XPathNavigator termsNode = propertiesNavigator.SelectSingleNode("d:" + fieldInternalName, SPClaimsContext.DefaultNamespaces);
                                        if (termsNode != null)
                                        {
                                            int index = 0;
                                            foreach (XPathNavigator element in termsNode.Select("d:element", SPClaimsContext.DefaultNamespaces))
                                            {
                                                string termGuid = element.SelectSingleNode("d:TermGuid", SPClaimsContext.DefaultNamespaces).GetSafeValue();
                                                if (values[index] != null)
                                                {
                                                    // For each position, the term GUID is appended and
                                                    // then its display label, with nothing placed
                                                    // between them.
                                                    value = value + termGuid + values[index];
                                                }
                                                index++;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetMetadataAsync-TaxonomyFieldTypeMulti", new string[] { fieldInternalName, ex.Message });
                                    }
                                    metadata.Add(field, new SPFieldValue(textValue, value));
                                }
                                else
                                {
                                    // Other field types use the display text as their raw value
                                    // too.
                                    metadata.Add(field, new SPFieldValue(textValue, textValue));
                                }
                            }
                            catch (Exception ex)
                            {
                                SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetMetadataAsync-InnerLoop", new string[] { fieldInternalName, fieldType, ex.Message });
                            }
                        }
                        while (navigator.MoveToNext());
                    }
                }
                catch (Exception ex)
                {
                    SPLogger.GetLogger().WriteError(Guid.Empty, "SPItemCache.RestHandler", "GetMetadataAsync", new string[] { ex.Message });
                }
                // Holds every field handled successfully before any failure, and is empty when the
                // request or the properties lookup failed.
                return metadata;
            }
        }
    }
}
