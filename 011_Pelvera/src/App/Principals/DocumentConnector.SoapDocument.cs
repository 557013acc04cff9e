/*
 * Reads one SharePoint list item or document through the SOAP Lists and Versions web services,
 * plus one client-object-model query for permissions, and caches its properties. GetMetadataAsync
 * and GetItemPropertiesXmlAsync fetch the item's row XML through GetPropertiesXmlAsync.
 * LoadXmlDocument hands the first row to LoadProperties, which fills the cached fields that the
 * simple getters return. LoadMetadataAsync then runs batch queries for marked field nodes and
 * feeds their results back through the same path. Failures are logged and swallowed, so callers
 * get defaults such as false, an empty string, an empty document or an empty collection instead of
 * exceptions.
 */
using App.Helpers;
using Diagnostics2;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.VersionManagement;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        private sealed partial class SoapDocument : CacheBase, ICacheSource<XmlNode>
        {
            /// <summary>
            /// Copies the attributes of one row node into the cached fields. The counter check lets
            /// only the first call parse; every later call, including a concurrent one, returns at
            /// once, so the fields keep the values from the first node ever passed in.
            /// </summary>
            public void LoadProperties(XmlNode document)
            {
                if (Interlocked.Increment(ref cacheTicks) > 1L)
                    return;
                try
                {
                    // The message is built inside a delegate, so LogHost.Trace decides whether the
                    // full row XML is written at all.
                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.eun(), new string[] { ResourceStrings.euo(), document.OuterXml }));

                    fileName = document.Attributes[ResourceStrings.fkf()]?.Value;
                    fileTitle = document.Attributes[ResourceStrings.epb()]?.Value;

                    // A missing size attribute leaves fileSize untouched, and text that does not
                    // parse as a long sets it to 0.
                    if (document.Attributes[ResourceStrings.epe()] != null)
                    {
                        var size = StringExtensions.AfterSeparator(document.Attributes[ResourceStrings.epe()].Value);
                        if (!Int64.TryParse(size, out fileSize))
                            fileSize = 0;
                    }
                    // Concatenating with a null attribute value still gives a string, so a missing
                    // attribute yields the prefix alone rather than null.
                    serverRelativeUrl = ResourceStrings.eav() + document.Attributes[ResourceStrings.epc()]?.Value?.AfterSeparator();
                    createdBy = document.Attributes[ResourceStrings.fkg()]?.Value;
                    modifiedBy = document.Attributes[ResourceStrings.fkh()]?.Value;
                    createdDate = document.Attributes[ResourceStrings.fki()]?.Value;
                    modifiedDate = document.Attributes[ResourceStrings.fkj()]?.Value;
                    checkedOutBy = document.Attributes[ResourceStrings.fkk()]?.Value;
                    // The null-conditional chain skips BeforeSeparator when the attribute is
                    // missing, so the field becomes null.
                    contentTypeId = document.Attributes[ResourceStrings.fkl()]?.Value.BeforeSeparator();
                    contentTypeName = document.Attributes[ResourceStrings.fkm()]?.Value.BeforeSeparator();
                    versionLabel = document.Attributes[ResourceStrings.fkn()]?.Value;
                    comments = document.Attributes[ResourceStrings.fko()]?.Value;
                    // If the id attribute is missing or not a GUID, the Guid constructor throws.
                    // The catch below logs it, and the fields assigned after this point keep their
                    // earlier values.
                    string id = document.Attributes[ResourceStrings.fkp()]?.Value.AfterSeparator();
                    uniqueId = new Guid(id);
                    string uniquePermissions = document.Attributes[ResourceStrings.fkq()]?.Value;
                    // A missing or empty value leaves isUniquePermissions unchanged. A value equal
                    // to the marker string sets it to false, and any other non-empty value sets it
                    // to true.
                    if (!string.IsNullOrEmpty(uniquePermissions))
                    {
                        if (uniquePermissions == ResourceStrings.dzk())
                            isUniquePermissions = false;
                        else
                            isUniquePermissions = true;
                    }
                    checkoutState = document.Attributes[ResourceStrings.fkr()]?.Value;
                    ownerName = document.Attributes[ResourceStrings.epd()]?.Value?.AfterSeparator();
                    // Only the two marker values change isPublished. Any other owner value leaves
                    // it as it was.
                    if (ownerName == ResourceStrings.Қ())
                        isPublished = true;
                    else if (ownerName == ResourceStrings.dzk())
                        isPublished = false;
                }
                catch (Exception exception)
                {
                    // The counter was already incremented, so a parse failure here is not retried
                    // by a later call.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.eun(), new[] { exception.Message });
                }
            }

            /// <summary>
            /// Asks the client object model for just HasUniqueRoleAssignments on this item, using
            /// the parent list id and item id. Any failure is logged with the site URL, list id and
            /// item id, and the result is false.
            /// </summary>
            protected override async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                try
                {
                    using (var ctx = Client2.CreateContext(Source.Web.Url))
                    {
                        var item = ctx.Web.Lists.GetById(Source.ParentList.Id).GetItemById(Source.Id);
                        ctx.Load(item, i => i.HasUniqueRoleAssignments);
                        await ctx.ExecuteQueryAsync();

                        return item.HasUniqueRoleAssignments;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.ejv(),
                        new[] { Source.Site.Url, Source.ParentList.Id.ToString(), Source.Id, exception.Message });
                }
                return false;
            }

            /// <summary>
            /// Returns the value cached by LoadProperties, or the field's default if no row has
            /// been loaded yet.
            /// </summary>
            protected internal override Task<string> GetFileNameAsync()
            {
                return Task.FromResult(fileName);
            }
            protected internal override Task<long> GetFileSizeAsync()
            {
                return Task.FromResult(fileSize);
            }

            /// <summary>
            /// Streams the item's earlier versions to the callback, which returns false to stop.
            /// Document libraries use the Versions service on the file URL. Other lists use three
            /// Lists.GetVersionCollection calls.
            /// </summary>
            protected internal override async Task GetVersionsAsync(Func<FileVersion, Task<bool>> action)
            {
                try
                {
                    if (Source.List.BaseType == SPBaseType.DocumentLibrary)
                    {
                        // Without a file URL the Versions service cannot be queried, so this logs
                        // and returns without calling the callback.
                        if (string.IsNullOrEmpty(serverRelativeUrl))
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euh(), new[] { ResourceStrings.eui() });
                            return;
                        }

                        using (var ts = new Versions((ISoapRequestConfigurator)Client2))
                        {
                            // The service endpoint is the web URL plus a fixed suffix, so each
                            // request goes to the item's own web.
                            ts.Url = Source.Web.Url + ResourceStrings.euj();
                            var result = await VersionsHelper.GetVersionInformationAsync(ts, serverRelativeUrl);
                            var nodes = result.ChildNodes;
                            foreach (XmlElement node in nodes)
                            {
                                try
                                {
                                    // Only child elements with the expected name become versions.
                                    // A failure on one node is logged and the loop moves on to the
                                    // next node.
                                    if (node.Name.Equals(ResourceStrings.euk()))
                                    {
                                        var item = new FileVersion(Source, Source.List, node);
                                        // The current version is skipped, so the callback sees
                                        // only earlier versions.
                                        if (item.IsCurrent) continue;
                                        // Breaking here ends the enumeration, matching the stop
                                        // signal from the callback.
                                        if (!await action(new FileVersion(Source, Source.List, node))) break;
                                    }
                                }
                                catch (Exception exception)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euh(), new[] { ResourceStrings.eul(), exception.Message });
                                }
                            }
                        }
                    }
                    else
                    {
                        using (var ils = new Lists((ISoapRequestConfigurator)Client2))
                        {
                            ils.Url = Source.Web.Url + ResourceStrings.ejj();
                            // The three calls pass different field names for the same list and
                            // item. The results are combined by position below, and the third
                            // call's child nodes are passed to each FileVersion.
                            var versions = ils.GetVersionCollection(Source.List.Id.ToString(), Source.Id, ResourceStrings.eps());
                            var versionList = ils.GetVersionCollection(Source.List.Id.ToString(), Source.Id, ResourceStrings.eum());
                            var fields = ils.GetVersionCollection(Source.List.Id.ToString(), Source.Id, ResourceStrings.eoq());
                            // Versions and version-list entries are paired by their 1-based
                            // position. For example, the 2nd version is reported only if the 2nd
                            // entry is not hidden. When the action returns false, the whole
                            // enumeration stops.
                            var versionIndex = 0;
                            foreach (XmlElement version in versions.ChildNodes)
                            {
                                versionIndex++;
                                var fieldIndex = 0;
                                foreach (XmlElement fieldElement in versionList.ChildNodes)
                                {
                                    fieldIndex++;
                                    // Convert.ToBoolean returns false for null, so a missing
                                    // attribute counts as not hidden. Text that is not a boolean
                                    // throws, and the outer catch ends the whole enumeration.
                                    var hiddenText = fieldElement.Attributes[ResourceStrings.eum()]?.Value;
                                    var isHidden = Convert.ToBoolean(hiddenText);
                                    // The inner loop scans every entry for each version. For the
                                    // 3rd version, only the entry with fieldIndex 3 can match.
                                    if (!isHidden && versionIndex == fieldIndex)
                                    {
                                        // Returning here leaves both loops, so no further versions
                                        // are offered after the callback declines.
                                        if (!await action(new FileVersion(Source, Source.List, version, fields.ChildNodes))) return;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (System.Web.Services.Protocols.SoapException soapError)
                {
                    // SOAP faults carry their reason in Detail, so its inner text is logged, with
                    // a fixed fallback when there is none.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euh(),
                        new[] { serverRelativeUrl ?? ResourceStrings.euf(), soapError?.Detail?.InnerText ?? ResourceStrings.epn() });
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euh(),
                        new[] { serverRelativeUrl ?? ResourceStrings.euf(), exception.Message });
                }
            }

            /// <summary>
            /// Name fragments that ShouldIncludeField matches as substrings of a field's name.
            /// </summary>
            private static string[] systemFieldNames = new[] { ResourceStrings.dze(), ResourceStrings.dzf(), ResourceStrings.etk(), ResourceStrings.etl(), ResourceStrings.etf(), ResourceStrings.eti(), ResourceStrings.fkb(), ResourceStrings.fkc(), ResourceStrings.fkd() };

            /// <summary>
            /// With a field list, it fetches only those fields and returns metadata whose
            /// InternalName2 matches one of them, ignoring case. With no field list, it loads every
            /// field into a local dictionary that is not returned, and the method reaches the empty
            /// dictionary at the end. Its effect in that case is the cached state set by
            /// LoadXmlDocument.
            /// </summary>
            protected override async Task<Dictionary<FieldDefinition, TextPair>> GetMetadataAsync(IList<FieldDefinition> fields = null)
            {
                try
                {
                    if (fields == null)
                    {
                        LogSummary();
                        var document = await GetPropertiesXmlAsync();
                        LoadXmlDocument(document);
                        await LoadMetadataAsync(document, new Dictionary<FieldDefinition, TextPair>());
                    }
                    else
                    {
                        var names = new List<string>();
                        foreach (FieldDefinition field in fields)
                            names.Add(field.InternalName2);
                        var document = await GetPropertiesXmlAsync(fields);
                        LoadXmlDocument(document);
                        var metadata = new Dictionary<FieldDefinition, TextPair>();
                        await LoadMetadataAsync(document, metadata);
                        // For example, a requested internal name "Title" keeps an entry whose key
                        // has InternalName2 "title".
                        return metadata
                            .Where(pair => names.Exists(name => name.Equals(pair.Key.InternalName2, StringComparison.InvariantCultureIgnoreCase)))
                            .ToDictionary(pair => pair.Key, pair => pair.Value);
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etq(),
                        new[] { serverRelativeUrl ?? ResourceStrings.esr(), ResourceStrings.fke(), exception.Message });
                }

                return new Dictionary<FieldDefinition, TextPair>();
            }

            /// <summary>
            /// Returns true for any lookup field, or for a field whose Name contains one of the
            /// systemFieldNames fragments (ordinal, case-sensitive). A null field gives false.
            /// </summary>
            private bool ShouldIncludeField(FieldDefinition e)
            {
                if (e == null)
                    return false;

                return !string.IsNullOrWhiteSpace(e.LookupList2) || systemFieldNames.Any(name => e.Name.Contains(name));
            }

            /// <summary>
            /// An extra marker string is logged only when the list has IsLookupThresholdCaused set.
            /// Otherwise the empty string fills that slot.
            /// </summary>
            private void LogSummary() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etg(),
                new[] { serverRelativeUrl ?? ResourceStrings.eue(), ResourceStrings.fjz(), Source.List.IsLookupThresholdCaused ? ResourceStrings.fka() : "" });

            protected internal override Task<string> GetServerRelativeUrlAsync()
            {
                return Task.FromResult(serverRelativeUrl);
            }
            /// <summary>
            /// Awaiting this waits for the source's own load task to finish.
            /// </summary>
            protected internal override Task MountAsync()
            {
                return Source.LoadTask;
            }

            /// <summary>
            /// Content copying is not done here: the stream is left untouched and the result is
            /// always false.
            /// </summary>
            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                return Task.FromResult(false);
            }

            /// <summary>
            /// Resolves the folder through Source using the cached URL from LoadProperties.
            /// </summary>
            protected internal override async Task<SiteMetadataLoader> AsFolder()
            {
                return await Source.GetFolderAsync(serverRelativeUrl);
            }

            /// <summary>
            /// Each attachment's name is the last '/'-separated segment of its text. For example,
            /// "/sites/a/Lists/L/Attachments/5/report.pdf" gives "report.pdf". On failure, the
            /// attachments collected so far are returned, possibly none.
            /// </summary>
            protected override async Task<IList<RemoteFile>> GetAttachmentsAsync()
            {
                var lst = new List<RemoteFile>();
                try
                {
                    using (var lists = new Lists((ISoapRequestConfigurator)Client2))
                    {
                        lists.Url = Source.Web.Url + ResourceStrings.eur();
                        var attachments = await lists.GetAttachmentCollectionAsync(Source.ParentList.Id.ToString(), Source.Id);
                        foreach (XmlNode attachment in attachments.ChildNodes)
                        {
                            var segments = attachment.InnerText.Split('/');
                            var name = segments[segments.Length - 1];
                            var file = new RemoteFile(Source, attachment, name);
                            lst.Add(file);
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.eus(), new[] { exception.Message });
                }
                return lst;
            }

            protected internal override Task<Guid> GetUniqueIdAsync()
            {
                return Task.FromResult(uniqueId);
            }

            /// <summary>
            /// Returns the row XML as text. On failure it returns an empty string, and the empty
            /// document from GetPropertiesXmlAsync also yields an empty string.
            /// </summary>
            protected override async Task<string> GetItemPropertiesXmlAsync(IList<FieldDefinition> fields = null)
            {
                try
                {
                    var document = await GetPropertiesXmlAsync(fields);
                    return document.OuterXml;
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etq(),
                        new[] { serverRelativeUrl ?? ResourceStrings.esr(), exception.Message });
                }

                return string.Empty;
            }

            /// <summary>
            /// With no field list, it requests the item with default query nodes. Otherwise it
            /// builds a view-fields element with one child per field's InternalName2, so only those
            /// columns come back. Any failure is logged and yields an empty XmlDocument.
            /// </summary>
            private async Task<XmlDocument> GetPropertiesXmlAsync(IList<FieldDefinition> e = null)
            {
                try
                {
                    using (var ls = new Lists((ISoapRequestConfigurator)Client2))
                    {
                        ls.Url = Source.Web.Url + ResourceStrings.euq();
                        if (e == null)
                        {
                            LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euv());
                            return await ls.GetListItemsAsync(Source.List.Id.ToString(), Source.Id, new QueryNode(), new ViewFieldsNode(), new RowLimitNode(), new QueryOptionsNode());
                        }

                        var document = new XmlDocument();
                        var viewFields = document.CreateElement(ResourceStrings.eux());

                        foreach (FieldDefinition field in e)
                        {
                            var viewField = document.CreateElement(ResourceStrings.euy());
                            viewField.InnerText = field.InternalName2;
                            viewFields.AppendChild(viewField);
                            // Logs each requested field with its lookup list, which shows which
                            // columns went into the request.
                            LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euv(), new[] { field.InternalName2, field.LookupList2 });
                        }

                        return await ls.GetListItemsAsync(Source.List.Id.ToString(), Source.Id, new QueryNode(), new ViewFieldsNode(viewFields), new RowLimitNode(), new QueryOptionsNode());
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euw(), new[] { exception.Message });
                }
                return new XmlDocument();
            }

            /// <summary>
            /// Passes only the first row under the results element to LoadProperties; the break
            /// skips the rest. An empty document has no DocumentElement, so the lookup throws and
            /// is logged here.
            /// </summary>
            private void LoadXmlDocument(XmlDocument e)
            {
                var listTitle = serverRelativeUrl ?? ResourceStrings.ess();
                try
                {
                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.euz(), new[] { e.OuterXml }));

                    // The results element's children are the returned rows.
                    var results = e.DocumentElement[ResourceStrings.eoz()];
                    foreach (XmlNode node in results.ChildNodes)
                    {
                        LoadProperties(node);
                        break;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etq(),
                        new[] { listTitle, ResourceStrings.fke(), exception.Message });
                }
            }

            /// <summary>
            /// Reads a count attribute from the node after the document's first child. It derives
            /// the host root from the list URL, then runs a batch query for every field node
            /// carrying the marker attribute value.
            /// </summary>
            private async Task LoadMetadataAsync(XmlDocument e, Dictionary<FieldDefinition, TextPair> h)
            {
                try
                {
                    var countText = e.FirstChild.NextSibling[ResourceStrings.eva()].GetAttribute(ResourceStrings.eve());
                    var count = Convert.ToInt32(countText);

                    var listUrl = Source.Web.Url + Source.List.RootFolder.ServerRelativeUrl;
                    var segments = listUrl.Split('/');
                    var hostUrl = segments[0] + "//" + segments[2];
                    // Runs the batch against the host, loads the resulting items by the cached
                    // URL, and feeds them back through LoadXmlDocument and this method with the
                    // same dictionary.
                    async Task loadBatch(int itemCount, XmlElement batch)
                    {
                        var context = await BatchQueryHelper.ExecuteBatchAsync(Client2, hostUrl, batch.OuterXml);
                        var items = await BatchQueryHelper.LoadItemsAsync(Client2, context, serverRelativeUrl);
                        LoadXmlDocument(items);
                        await LoadMetadataAsync(items, h);
                    }
                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etg(), new[] { countText, count.ToString() }));

                    var fieldNodes = e[ResourceStrings.eow()][ResourceStrings.epf()];
                    foreach (XmlElement node in fieldNodes.ChildNodes)
                    {
                        // A node triggers a batch only when its attribute equals the marker value
                        // and the list root folder has a non-blank URL.
                        if (node.GetAttribute(ResourceStrings.epg()) == ResourceStrings.eph())
                        {
                            if (!string.IsNullOrWhiteSpace(Source.List.RootFolder.ServerRelativeUrl))
                            {
                                await loadBatch(count, node);
                            }
                        }
                    }
                }
                catch (System.Web.Services.Protocols.SoapException soapError)
                {
                    // As in GetVersionsAsync, the SOAP fault detail text is logged, and other
                    // errors log their message. Neither is rethrown.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etq(),
                        new[] { serverRelativeUrl ?? ResourceStrings.esr(), soapError?.Detail?.InnerText ?? ResourceStrings.epn() });
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.epk(), ResourceStrings.etq(),
                        new[] { serverRelativeUrl ?? ResourceStrings.esr(), exception.Message });
                }
            }
        }
    }
}
