/*
 * Reads a SharePoint list item's properties, version history and user principals for the item
 * cache, and most of its methods log failures to the database logger instead of throwing.
 * GetItemVersionPropertiesAsync pulls version rows field by field through the Lists SOAP service
 * and passes each row to a caller's callback, which can stop the walk by returning false.
 * GetMetadataAsync and GetItemPropertiesAsync share the metadataLoadCount counter. Until one full
 * metadata load succeeds, property requests query the metadata directly; after that, they filter
 * listItem.ItemProperties. GetPrincipalAsync only looks up principals that the site user info list
 * has already resolved.
 */
namespace Pelvera.SharePoint.Core
{
    using Microsoft.Identity.Client;
    using Microsoft.SharePoint.Client;
    using Microsoft.SharePoint.Client.Utilities;
    using System;
    using System.Collections.Concurrent;
    using System.Collections.Generic;
    using System.Xml;
    using System.Threading;
    using System.Threading.Tasks;
    using Pelvera.SharePoint.Core.Utilities;
    using System.Collections;
    using Pelvera.SharePoint.Core.ListManagement;
    using System.Xml.XPath;

    public partial class SPItemCache
    {
        private sealed partial class SearchResultItemHandler
        {
            private XPathNavigator _listItemCollection;
            private readonly AsyncLazy<bool> _structuredQueryMode;
            private readonly Dictionary<SPFieldCache, string> _selectedFields;
        }

        private abstract partial class HandlerBase
        {
            /// <summary>
            /// Walks the item's version history once per list field, calling action with the
            /// field's version row and the matching version element. A false answer from action is
            /// logged as a cancellation, and every exception is logged rather than rethrown.
            /// </summary>
            public async Task GetItemVersionPropertiesAsync(Func<XmlNode, XmlElement, SPFieldCache, Task<bool>> action)
            {
                try
                {
                    // One Lists proxy serves every per-field request below and is disposed only
                    // after all fields have been walked.
                    using (Lists lists = new Lists(soapConfigurator))
                    {
                        lists.Url = listItem.ContainingList.ParentWeb.Url + "/_vti_bin/lists.asmx";
                        Guid listId = listItem.ContainingList.ID;
                        string listGuidString = listId.ToString();
                        // The child nodes of this collection are the version rows; each field's
                        // rows are lined up against them by index.
                        XmlNode listItemCollection = await ListsHelper.GetVersionCollectionAsync(lists, listGuidString, listItem.ID, "_UIVersionString");
                        IList<SPFieldCache> fields = await listItem.ContainingList.Fields;
                        foreach (SPFieldCache field in fields)
                        {
                            // Modified is handled once per call instead of per version. Action
                            // gets the first version row and a null element.
                            if (field.InternalName == "Modified")
                            {
                                if (!await action(listItemCollection.ChildNodes[0], null, field))
                                {
                                    LogDebug.DatabaseLogger.WriteWarning(listItem.ContainingList.ID, "SPItemCache", "GetItemVersionProperties", new string[]
                                    {
                                        listItem.ContainingList.Title,
                                        listItem.ID,
                                        field.DisplayName,
                                        field.InternalName,
                                        "Cancellation Triggered"
                                    });
                                    // This break leaves the field loop entirely, so no field after
                                    // Modified is processed once this cancellation fires.
                                    break;
                                }
                                continue;
                            }

                            // The try is per field, so a failed request for one field is logged
                            // and the next field is still tried.
                            try
                            {
                                XmlNode resultMetadata = await ListsHelper.GetVersionCollectionAsync(lists, listGuidString, listItem.ID, field.InternalName);
                                int metadataCount = resultMetadata.ChildNodes.Count;
                                if (resultMetadata == null)
                                {
                                    continue;
                                }
                                int metadataIndex = 0;
                                // Example: version elements v3, v2, v1 and field rows r0, r1 (no
                                // Modified), r2, r3. v3 pairs with r0. v2 starts at r1, skips it
                                // and pairs with r2. v1 pairs with r3. When the rows run out,
                                // action receives null metadata.
                                foreach (XmlElement element in listItemCollection.ChildNodes)
                                {
                                    XmlNode metadata = (metadataCount > metadataIndex) ? resultMetadata.ChildNodes[metadataIndex] : null;
                                    try
                                    {
                                        // Elements without _UIVersionString get no callback, but
                                        // they still advance metadataIndex below, which shifts the
                                        // pairing for later elements.
                                        if (element.HasAttribute("_UIVersionString"))
                                        {
                                            // A row without a Modified attribute does not belong
                                            // to a version; skipping past such rows keeps this
                                            // field's rows in step with the version rows.
                                            while (metadata != null && metadata.Attributes["Modified"] == null)
                                            {
                                                metadataIndex++;
                                                metadata = (metadataCount > metadataIndex) ? resultMetadata.ChildNodes[metadataIndex] : null;
                                            }
                                            if (!await action(metadata, element, field))
                                            {
                                                LogDebug.DatabaseLogger.WriteWarning(listItem.ContainingList.ID, "SPItemCache", "GetItemVersionProperties", new string[]
                                                {
                                                    listItem.ContainingList.Title,
                                                    listItem.ID,
                                                    field.DisplayName,
                                                    field.InternalName,
                                                    "Cancellation Triggered"
                                                });
                                                // This break only ends the version walk for the
                                                // current field; the outer loop moves on to the next
                                                // field.
                                                break;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failure on one version element is logged with this
                                        // field's names, and the walk continues with the next
                                        // element.
                                        LogDebug.DatabaseLogger.WriteError(listItem.ContainingList.ID, "SPItemCache", "GetItemVersionProperties", new string[]
                                        {
                                            "resultMetadata enumeration",
                                            listItem.ContainingList.Title,
                                            listItem.ID,
                                            field.DisplayName,
                                            field.InternalName,
                                            ex.Message
                                        });
                                    }
                                    // The index advances once per element and once more per
                                    // skipped row, so each field row is paired with at most one
                                    // element.
                                    metadataIndex++;
                                }
                            }
                            catch (Exception ex2)
                            {
                                LogDebug.DatabaseLogger.WriteError(listItem.ContainingList.ID, "SPItemCache", "GetItemVersionProperties", new string[]
                                {
                                    "Fields",
                                    listItem.ContainingList.Title,
                                    listItem.ID,
                                    field.DisplayName,
                                    field.InternalName,
                                    ex2.Message
                                });
                            }
                        }
                    }
                }
                catch (Exception ex3)
                {
                    LogDebug.DatabaseLogger.WriteError(listItem.ContainingList.ID, "SPItemCache", "GetItemVersionProperties", new string[]
                    {
                        "Fields",
                        listItem.ContainingList.Title,
                        listItem.ID,
                        ex3.Message
                    });
                }
            }

            private static IEnumerable<T> TakeAlternate<T>(IEnumerable<T> items)
            {
                using (IEnumerator<T> enumerator = items.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        yield return enumerator.Current;
                        enumerator.MoveNext();
                    }
                }
            }

            public async Task<Dictionary<SPFieldCache, SPFieldValue>> GetItemPropertiesAsync(IList<SPFieldCache> fields)
            {
                Dictionary<SPFieldCache, SPFieldValue> dictionary = new Dictionary<SPFieldCache, SPFieldValue>();
                try
                {
                    // Before any successful full load has incremented metadataLoadCount, the
                    // requested fields are fetched directly, and that fetch does not bump the
                    // counter. After such a load, the item's cached ItemProperties are used.
                    if (Interlocked.Read(ref metadataLoadCount) < 1L)
                    {
                        dictionary = await GetMetadataAsync(fields);
                    }
                    else
                    {
                        Dictionary<SPFieldCache, SPFieldValue> result = await listItem.ItemProperties;
                        if (fields == null)
                        {
                            // A null field list returns the cached dictionary itself rather than a
                            // filtered copy.
                            return result;
                        }
                        foreach (SPFieldCache current in fields)
                        {
                            SPFieldValue value = null;
                            // Requested fields missing from the cached properties are left out of
                            // the result instead of being added with a null value.
                            if (result.TryGetValue(current, out value))
                            {
                                dictionary.Add(current, value);
                            }
                        }
                        return dictionary;
                    }
                }
                catch (Exception ex)
                {
                    // After an error, the caller gets whatever dictionary holds at that point.
                    // That is empty if the direct fetch failed, or partly filled if the failure
                    // came during filtering.
                    LogDebug.DatabaseLogger.WriteError(Guid.Empty, "SPItemCache.HandlerBase", "GetItemPropertiesAsync", new string[] { "Selected Fields", ex.Message });
                }
                return dictionary;
            }

            public async Task<IList<SPItemVersionCache>> GetVersionCollectionAsync()
            {
                List<SPItemVersionCache> versions = new List<SPItemVersionCache>();
                // Each version handed to the callback is appended in the order GetVersionsAsync
                // supplies it, and the callback answers every time with SPClaimsContext.TrueTask.
                await GetVersionsAsync(ver =>
                {
                    versions.Add(ver);
                    return SPClaimsContext.TrueTask;
                });
                return versions;
            }

            public async Task<string> GetItemPropertiesXmlAsync()
            {
                try
                {
                    string result = await GetItemPropertiesXmlAsync(null);
                    // The result is stored in itemPropertiesXml as well as returned, so the field
                    // reflects the latest call.
                    itemPropertiesXml = result;
                }
                catch (Exception ex)
                {
                    // On failure, the stored value is reset to string.Empty, so the field does not
                    // keep an older result.
                    itemPropertiesXml = string.Empty;
                    LogDebug.DatabaseLogger.WriteError(Guid.Empty, "SPItemCache.HandlerBase", "GetItemPropertiesAsync", new string[]
                    {
                        "Selected Fields",
                        ex.Message
                    });
                }
                return itemPropertiesXml;
            }

            public async Task<Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync()
            {
                Dictionary<SPFieldCache, SPFieldValue> metadata = new Dictionary<SPFieldCache, SPFieldValue>();
                try
                {
                    metadata = await GetMetadataAsync(null);
                    // The counter rises only after a load completes without throwing. A failed
                    // load leaves GetItemPropertiesAsync on the direct-fetch path.
                    Interlocked.Increment(ref metadataLoadCount);
                }
                catch (Exception ex)
                {
                    LogDebug.DatabaseLogger.WriteError(Guid.Empty, "SPItemCache.HandlerBase", "GetItemPropertiesAsync", new string[] { ex.Message });
                }
                return metadata;
            }

            public async Task<SPPrincipalCache> GetPrincipalAsync(string id)
            {
                if (string.IsNullOrWhiteSpace(id))
                {
                    return null;
                }
                int key = 0;
                // Only positive integers are accepted as keys. For example, "15" looks up 15,
                // while "abc", "0" and "-3" all return null.
                if (!int.TryParse(id, out key) || key <= 0)
                {
                    return null;
                }
                // The lookup only reads principals already in ResolvedPrincipals and does not
                // resolve a missing id; an unknown key returns null.
                ConcurrentDictionary<int, SPPrincipalCache> resolvedPrincipals = (await soapConfigurator.SiteUserInfoList).ResolvedPrincipals;
                if (resolvedPrincipals.ContainsKey(key))
                {
                    return resolvedPrincipals[key];
                }
                return null;
            }
        }
    }
}
