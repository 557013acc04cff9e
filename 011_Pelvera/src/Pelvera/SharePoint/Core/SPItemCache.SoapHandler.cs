using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.Common.Enums;
using Pelvera.SharePoint.Core.Exceptions;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.RestManagement;
using Pelvera.SharePoint.Core.SoapManagement;
using Pelvera.SharePoint.Core.VersionManagement;

namespace Pelvera.SharePoint.Core
{
    public partial class SPItemCache
    {
        private sealed partial class SoapHandler : HandlerBase,
            IPropertyLoader<XmlNode>
        {
            #region Defines

            private static string[] ReferenceFieldTypes = new[]
                                              {
                                                  "Lookup",
                                                  "LookupMulti",
                                                  "TaxonomyFieldType",
                                                  "TaxonomyFieldTypeMulti",
                                                  "User",
                                                  "UserMulti",
                                                  "WorkflowStatus",
                                                  "Geolocation",
                                                  "RelatedItems"
                                              };

            #endregion

            #region Variables

            private long loadCount;

            #endregion

            #region Constructors

            #region Test

            internal SoapHandler(SPItemCache parent) : base(parent)
            {
            }

            #endregion

            #endregion

            #region System Methods

            public void LoadProperties(XmlNode document)
            {
                // Only the first call on this handler parses the node; every later call returns at
                // once because the counter already exceeds 1, so a second node (or a retry after a
                // failed parse) never replaces the cached values.
                if (Interlocked.Increment(ref loadCount) > 1)
                {
                    return;
                }

                try
                {
                    Logger.Debug(() => Logger.Instance().WriteLine(Guid.Empty,
                        nameof(SPItemCache) + "." + nameof(SoapHandler),
                        nameof(LoadProperties),
                        "Node",
                        document.OuterXml));
                    var attributeLinkFileName = document.Attributes["ows_LinkFilename"];
                    FileName = attributeLinkFileName?.Value;

                    var attributeId = document.Attributes["ows_ID"];
                    ItemKey = attributeId?.Value;

                    var attributeFileSize = document.Attributes["ows_File_x0020_Size"];
                    if (attributeFileSize != null)
                    {
                        // The raw value carries a tagged form, so the tag is stripped before
                        // parsing; an unparsable size is stored as 0 rather than left
                        // half-written.
                        if (!long.TryParse(attributeFileSize.Value.IgnoreTag(), out FileSize))
                        {
                            FileSize = 0;
                        }
                    }

                    var attributeFileRef = document.Attributes["ows_FileRef"];
                    // A slash is always prefixed, so a missing ows_FileRef yields "/" rather than
                    // null.
                    ServerRelativeUrl = "/" + attributeFileRef?.Value?.IgnoreTag();

                    var attributeTitle = document.Attributes["ows_Title"];
                    Title = attributeTitle?.Value;

                    var attributeContentTypeId = document.Attributes["ows_ContentTypeId"];
                    ContentTypeId = attributeContentTypeId?.Value;

                    var attributeContentType = document.Attributes["ows_ContentType"];
                    ContentTypeName = attributeContentType?.Value;

                    var attributeCreated = document.Attributes["ows_Created"];
                    Created = attributeCreated?.Value;

                    var attributeModified = document.Attributes["ows_Modified"];
                    Modified = attributeModified?.Value;

                    var attributeAuthor = document.Attributes["ows_Author"];
                    // Only the tagged part of the person value is kept, unlike Title or Created
                    // which are stored as delivered.
                    Author = attributeAuthor?.Value.GetTag();

                    var attributeEditor = document.Attributes["ows_Editor"];
                    Editor = attributeEditor?.Value.GetTag();

                    var attributeModerationStatus =
                        document.Attributes["ows__ModerationStatus"];
                    ModerationStatus = attributeModerationStatus?.Value;

                    var attributeVersion = document.Attributes["ows__UIVersionString"];
                    VersionLabel = attributeVersion?.Value;

                    var attributeUniqueId = document.Attributes["ows_UniqueId"];
                    var stringUniqueId = attributeUniqueId?.Value.IgnoreTag();
                    // A missing ows_UniqueId leaves stringUniqueId null and the Guid constructor
                    // throws; the catch below then logs it, so FileSize, Url and the fields read
                    // before stay set while HasAttachments, UIVersion, ObjectType and IsFolder
                    // stay unread.
                    UniqueId = new Guid(stringUniqueId);

                    var hasAttachment = document.Attributes["ows_Attachments"]?.Value;
                    // An absent or empty attachment value leaves HasAttachments untouched; any
                    // value other than "0" counts as having attachments.
                    if (!string.IsNullOrEmpty(hasAttachment))
                    {
                        HasAttachments = hasAttachment != '0'.ToString(CultureInfo.InvariantCulture);
                    }

                    UIVersion = document.Attributes["ows__UIVersion"]?.Value;

                    var attributeFileObjectType = document.Attributes["ows_FSObjType"];
                    ObjectType = attributeFileObjectType?.Value?.IgnoreTag();

                    // IsFolder is only set for the two known object types; any other value, or
                    // none, keeps its prior value.
                    if (ObjectType == "1")
                    {
                        IsFolder = true;
                    }
                    else if (ObjectType == "0")
                    {
                        IsFolder = false;
                    }
                }
                catch (Exception e)
                {
                    // Parsing failures are logged and swallowed, so callers never see an exception
                    // from this method.
                    Logger.Instance()
                        .WriteError(Guid.Empty,
                            nameof(SPItemCache) + '.' + nameof(SoapHandler),
                            nameof(LoadProperties),
                            e.Message);
                }
            }

            protected override async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                var isAssigned = false;

                try
                {
                    // A fresh client context is opened for the item's web and disposed after the
                    // single query.
                    using (var context = Client.CreateClientContext(Item.ParentWeb.Url))
                    {
                        var item = context.Web.Lists.GetById(Item.ContainingList.ID).GetItemById(Item.ID);
                        context.Load(item, m => m.HasUniqueRoleAssignments);
                        await context.ExecuteQueryAsync();
                        isAssigned = item.HasUniqueRoleAssignments;
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance()
                        .WriteError(Guid.Empty,
                            nameof(SPItemCache) + '.' + nameof(SoapHandler),
                            nameof(DoesHaveUniquePermissionsAsync),
                            Item.ParentWeb.Url,
                            Item.ContainingList.ID.ToString(),
                            Item.ID,
                            e.Message);
                }

                return isAssigned;
            }

            protected internal override Task<string> GetFileNameAsync()
            {
                return Task.FromResult(FileName);
            }

            protected internal override Task<long> GetFileSizeAsync()
            {
                return Task.FromResult(FileSize);
            }

            protected internal override Task<string> GetServerRelativeUrlAsync()
            {
                return Task.FromResult(ServerRelativeUrl);
            }

            protected internal override Task MountAsync()
            {
                // Mounting waits on the item's property load rather than doing work of its own.
                return Item.ItemProperties;
            }

            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                // Content copying is never done by this handler; false is always returned.
                return Task.FromResult(false);
            }

            protected internal override Task<Guid> GetUniqueIdAsync()
            {
                return Task.FromResult(UniqueId);
            }

            #endregion

            #region Private Methods

            private void LoadDocumentProperties(XmlDocument document)
            {
                var itemUrlOrMessage = ServerRelativeUrl ?? "Item Url Not Set";

                try
                {
                    Logger.Debug(() => Logger.Instance().WriteLine(Guid.Empty,
                        nameof(SPItemCache) + '.' + nameof(SoapHandler),
                        nameof(GetMetadataAsync),
                        "Item URL",
                        itemUrlOrMessage,
                        "Document Element",
                        document.DocumentElement.OuterXml,
                        "Data",
                        document.DocumentElement["rs:data"].OuterXml));
                    // Only the first row under rs:data is loaded; the loop breaks after one node,
                    // and an empty rs:data loads nothing.
                    foreach (XmlNode node in document.DocumentElement["rs:data"].ChildNodes)
                    {
                        LoadProperties(node);
                        break;
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance()
                        .WriteError(Guid.Empty,
                            nameof(SPItemCache) + '.' + nameof(SoapHandler),
                            "LoadPropertiesAsync",
                            itemUrlOrMessage,
                            "Built-in fields",
                            e.Message);
                }
            }

            private bool IsReferenceField(SPFieldCache field)
            {
                if (field == null)
                {
                    return false;
                }

                // A field counts as a reference either when it names a lookup list or when its
                // type is one of ReferenceFieldTypes; the type match is exact and case-sensitive.
                return !string.IsNullOrWhiteSpace(field.LookupList)
                       || ReferenceFieldTypes.Any(type => type.Equals(field.Type));
            }

            private void LogMissingDocument()
            {
                Logger.Instance().WriteLine(Guid.Empty,
                    nameof(SPItemCache) + '.' + nameof(SoapHandler),
                    nameof(GetMetadataAsync),
                    ServerRelativeUrl ?? "Item URL Not Set",
                    "Document is null",
                    Item.ContainingList.IsLookupThresholdCaused
                        ? "Lookup Threshold Caused"
                        : string.Empty);
            }

            #endregion
        }

#if OTHER_VERSION // repeat of RestHandler members built from SPItemCache.RestHandler.cs
        private sealed partial class RestHandler : Handler,
            ICache<XPathNavigator>
        {
            #region System Methods

            protected override async Task<string> GetItemPropertiesXmlAsync(
                IList<SPFieldCache> fields = null)
            {
                try
                {
                    // Two requests are made for the same item: raw metadata and the text-rendered
                    // field values. Each returns null on failure instead of throwing.
                    var metadataXpath = await GetNavigatorAsync(string.Format(
                        "{0}/_api/web/lists(guid'{1}')/Items({2})",
                        Item.ParentWeb.Url,
                        Item.ContainingList.ID,
                        ItemKey));
                    var fieldsXpath = await GetNavigatorAsync(string.Format(
                        "{0}/_api/web/lists(guid'{1}')/Items({2})/FieldValuesAsText",
                        Item.ParentWeb.Url,
                        Item.ContainingList.ID,
                        ItemKey));

                    // When both succeed they are wrapped as siblings under one "entries" root,
                    // metadata first, so readers can find both in one document.
                    if (metadataXpath != null && fieldsXpath != null)
                    {
                        var metadataEntryNodeElement = XDocument.Load(metadataXpath.ReadSubtree());
                        var fieldsEntryNodeElement = XDocument.Load(fieldsXpath.ReadSubtree());

                        return new XDocument(
                            new XDeclaration("1.0", "utf-8", "no"),
                            new XElement(
                                "entries",
                                metadataEntryNodeElement.Root, fieldsEntryNodeElement.Root)).CreateNavigator().OuterXml;
                    }

                    // If only one request succeeded, that response is returned alone, without the
                    // "entries" wrapper, so consumers must accept either shape.
                    if (metadataXpath != null)
                    {
                        return metadataXpath.OuterXml;
                    }

                    if (fieldsXpath != null)
                    {
                        return fieldsXpath.OuterXml;
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance()
                        .WriteError(Item.ContainingList.ID,
                            nameof(RestHandler),
                            nameof(GetItemPropertiesXmlAsync),
                            ItemKey,
                            e.Message);
                }

                // An empty string means neither request produced a document or merging failed.
                return string.Empty;
            }

            protected override async Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                try
                {
                    // Unlike the property requests, this URL starts from the web's server-relative
                    // URL with its trailing slash trimmed, and puts the item key in quotes.
                    var response = await
                        Client.GetDocumentAsyncWithRetry(string.Format(
                            "{0}/_api/Web/Lists(guid'{1}')/Items('{2}')/roleassignments",
                            Item.ContainingList.ParentWeb.ServerRelativeUrl.TrimEnd('/'),
                            Item.ContainingList.ID,
                            ItemKey));

                    var xpather = response.CreateNavigator();

                    return xpather.OuterXml;
                }
                catch (Exception e)
                {
                    Logger.Instance()
                        .WriteError(
                            Guid.Empty,
                            nameof(SPListCache),
                            nameof(GetRoleAssignmentsSchemaXmlAsync),
                            e.Message);
                }

                // Any failure, including a null response, is logged and reported as an empty
                // string.
                return string.Empty;
            }

            #endregion

            #region Private Methods

            private async Task<XPathNavigator> GetNavigatorAsync(string requestUrl)
            {
                try
                {
                    // A null document is treated like a failure and turned into a null navigator
                    // for the caller.
                    var document = await Client.GetDocumentAsyncWithRetry(requestUrl);
                    if (document != null)
                    {
                        return document.CreateNavigator();
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance()
                        .WriteError(Item.ContainingList.ID,
                            nameof(RestHandler),
                            nameof(GetItemPropertiesXmlAsync),
                            ItemKey,
                            e.Message);
                }

                return null;
            }

            #endregion
        }
#endif
    }
}
