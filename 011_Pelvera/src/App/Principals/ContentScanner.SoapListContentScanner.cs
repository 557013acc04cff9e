/*
 * Holds two list scanners nested in ContentScanner, both reading and changing one list through
 * owner's endpoints and context. ListContentScanner sends a field's combined choice values as a
 * JSON body with a form digest, and reads the list's role-assignment XML. SoapListContentScanner
 * is filled from an XML element by LoadProperties, and GetContentTypesAsync then uses the Id it
 * parsed, so LoadProperties must run first. Its unique-permission check is computed lazily.
 * Failures are written to LoggingManager and turned into fallback results, not thrown, except that
 * an empty list Id throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core.Utilities;
using Newtonsoft.Json;

namespace App.Principals
{
    using Pelvera.SharePoint.Core;

    public partial class ContentScanner
    {
        private sealed partial class ListContentScanner : ListBase, IDocumentSource<System.Xml.XPath.XPathNavigator>
        {
            protected internal override async System.Threading.Tasks.Task UpdateChoiceFieldAsync(FieldDefinition field, string formDigest)
            {
                // The logger holds the field so that a successful update can be logged for that
                // field later.
                var logger = new ItemLogger();
                logger.item = field;
                try
                {
                    // Existing choices come first and unresolved ones after, with duplicates kept,
                    // so the request carries both sets in that order.
                    var choices = new List<string>();
                    choices.AddRange(field.ChoiceValues);
                    choices.AddRange(field.UnresolvedChoices2);
                    // The metadata type name depends only on whether FieldTypeKind2 equals 6;
                    // every other kind gets the second name.
                    string contentTypeName = field.FieldTypeKind2 == 6 ? ResourceStrings.eqq() : ResourceStrings.eqp();
                    var requestBody = new
                    {
                        __metadata = new { type = contentTypeName },
                        FieldTypeKind = field.FieldTypeKind2,
                        Choices = new
                        {
                            __metadata = new { type = ResourceStrings.eqr() },
                            results = choices
                        }
                    };

                    // The constructor sets a content type, but the next lines replace it so that
                    // an extra parameter can be attached to it.
                    var content = new StringContent(JsonConvert.SerializeObject(requestBody), Encoding.UTF8, ResourceStrings.eqs());
                    content.Headers.Add(ResourceStrings.ebz(), formDigest);
                    content.Headers.Add(ResourceStrings.eqt(), ResourceStrings.equ());
                    content.Headers.ContentType = new MediaTypeHeaderValue(ResourceStrings.eqs());
                    content.Headers.ContentType.Parameters.Add(new NameValueHeaderValue(ResourceStrings.eqv(), ResourceStrings.eqw()));

                    // TrimEnd('/') on fwg keeps the formatted URL from getting a doubled slash
                    // where the format string joins it to the list and field ids.
                    string requestUrl = string.Format(ResourceStrings.eqx(), owner.ApiHandler.fwg.TrimEnd('/'), owner.Id, field.Id);
                    using (HttpResponseMessage response = await context.zd(requestUrl, content))
                    {
                        // Success only schedules logger.LogItem through LogHost. A failed status
                        // logs the reason phrase and the joined choices instead, and nothing is
                        // thrown.
                        if (response.IsSuccessStatusCode)
                        {
                            LogHost.Run(new Action(logger.LogItem));
                        }
                        else
                        {
                            LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.eoh(), new string[] { field.DisplayName2, response.ReasonPhrase, ResourceStrings.eqy(), string.Join(ResourceStrings.eqz(), choices) });
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any exception, including one from serialising or sending, is logged with the
                    // field name, so the method never faults its caller.
                    LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.eoh(), new string[] { field.DisplayName2, ex.Message });
                }
            }

            protected override async System.Threading.Tasks.Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                try
                {
                    // It passes a default token, so the request can't be cancelled from here.
                    XPathDocument document = await context.WeYkDZ(string.Format(ResourceStrings.eqn(), owner.apiHandler.fwg.TrimEnd('/'), Id), default(CancellationToken));
                    XPathNavigator navigator = document.CreateNavigator();
                    return navigator.OuterXml;
                }
                catch (Exception ex)
                {
                    LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.eqo(), new string[] { ex.Message });
                }
                // On failure the caller gets an empty string, which looks the same as an empty
                // document.
                return string.Empty;
            }
        }

        private sealed partial class SoapListContentScanner : ListBase, IDocumentSource<XmlElement>
        {
            private string listUrl;
            private readonly LazyTask<bool> lazyHasUniquePermissions;
            private Pelvera.SharePoint.Core.SiteDataManagement.ListMetadata listMetadata;

            internal SoapListContentScanner(ContentScanner scanner) : base(scanner)
            {
                // The permission check is deferred until Value is first awaited, and the
                // thread-safety mode is passed through to LazyTask.
                lazyHasUniquePermissions = new LazyTask<bool>(() => ComputeHasUniquePermissionsAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);

            }

            protected override async System.Threading.Tasks.Task<bool> DoesHaveUniquePermissionsAsync()
            {
                // listMetadata is read only when the lazy task reports true. A false result logs
                // an error and reports no unique permissions.
                if (await lazyHasUniquePermissions.Value)
                {
                    return !listMetadata._listMetadata.InheritedSecurity;
                }

                LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eje(), ResourceStrings.ejv(), new string[] { ResourceStrings.ejw() });
                return false;
            }

            protected override async System.Threading.Tasks.Task<System.Collections.Generic.IList<ContentType>> GetContentTypesAsync()
            {
                var contentTypes = new List<ContentType>();
                // This check sits outside the try, so an unset Id reaches the caller as an
                // exception rather than being logged.
                if (Id.Equals(Guid.Empty))
                    throw new ApplicationException(ResourceStrings.ejc());

                try
                {
                    using (var lists = new Pelvera.SharePoint.Core.ListManagement.Lists((ISoapRequestConfigurator)context))
                    {
                        lists.Url = owner.apiHandler.fwf.TrimEnd('/') + ResourceStrings.ejj();
                        XmlNode schemaResult = await Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetListContentTypesAsync(lists, Id.ToString());
                        // The raw schema is stored before the loop, so it survives even if a later
                        // child element fails.
                        _contentTypeSchemaXml = schemaResult.OuterXml;

                        // An error inside the loop lands in the catch below, and the caller gets
                        // whatever content types were added before it.
                        foreach (XmlElement childElement in schemaResult.ChildNodes)
                        {
                            await Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetListContentTypeInformationAsync(lists, Id.ToString(), childElement.Attributes[ResourceStrings.dyp()].Value);
                            contentTypes.Add(new ContentType(owner, childElement));
                        }
                    }
                }
                catch (Exception ex)
                {
                    LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eje(), ResourceStrings.eji(), new string[] { ex.Message });
                }

                return contentTypes;
            }

            public void LoadProperties(System.Xml.XmlElement document)
            {
                // The whole element is kept as the schema before any attribute is parsed.
                SchemaXml2 = document.OuterXml;
                // A parsed Id is also copied to owner.listId. On failure Id is Guid.Empty, which
                // makes GetContentTypesAsync throw.
                if (Guid.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.dyp()), out Id))
                    owner.listId = Id;
                else Id = Guid.Empty;

                Path = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.enl());
                Title = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fir());
                var lastModifiedText = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.epr());
                // An unreadable date falls back to the current UTC time and is logged with the raw
                // text.
                if (!DateTime.TryParse(lastModifiedText, out LastModified))
                {
                    LastModified = DateTime.UtcNow;
                    LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.eka(), ResourceStrings.eun(), new string[] { ResourceStrings.fis(), lastModifiedText });
                }
                
                listUrl = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fit());
                // bool.TryParse leaves these flags false when the attribute is missing or
                // malformed, and nothing is logged.
                bool.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fiu()), out IsReadOnly);
                bool.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fiv()), out IsLocked);

                // The prefix is cut by fwg's length alone, without checking that listUrl really
                // starts with fwg.
                if (!string.IsNullOrWhiteSpace(listUrl) && listUrl.Length > this.owner.apiHandler.fwg.Length)
                {
                    // For a remainder such as "/A/B", the split without empty entries gives ["A",
                    // "B"].
                    string[] components = listUrl.Substring(this.owner.apiHandler.fwg.Length).Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);

                    var firstSegment = components.FirstOrDefault();
                    if (string.IsNullOrWhiteSpace(firstSegment))
                    {
                        LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.fiw(), ResourceStrings.fix(), new string[] { ResourceStrings.eky(), listUrl });
                        firstSegment = string.Empty;
                    }
                    else if (firstSegment.Equals(ResourceStrings.ekz(), StringComparison.InvariantCultureIgnoreCase)
                        || firstSegment.Equals(ResourceStrings.ela(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (components.Length >= 2 && !string.IsNullOrWhiteSpace(components[1]))
                            firstSegment = components[1] + firstSegment;
                        else
                        {
                            // A matching first segment with no usable second segment is logged,
                            // and the name falls back to empty.
                            LoggingManager.Instance.WriteError(Guid.Empty, ResourceStrings.fiw(), ResourceStrings.fix(), new string[] { ResourceStrings.eky(), listUrl });
                            firstSegment = string.Empty;
                        }
                    }
                    // Decoding comes before encoding, so "My%20List" becomes "My List" and then
                    // "My_x0020_List", a valid XML name.
                    string decodedName = System.Web.HttpUtility.UrlDecode(firstSegment);
                    DefaultViewUrl = XmlConvert.EncodeName(decodedName);
                }
                
                // A missing or non-numeric count becomes 0 and logs a warning that includes fwf
                // and listUrl.
                if (!int.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fiy()), out ItemCount))
                {
                    ItemCount = 0;
                    LoggingManager.Instance.WriteWarning(Guid.Empty, ResourceStrings.eje(), ResourceStrings.eun(), new string[] { ResourceStrings.fiz(),  this.owner.ApiHandler.fwf, listUrl });
                }

                // If parsing fails, BaseType keeps the enum's default value and nothing is logged.
                Enum.TryParse<SPBaseType>(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fbq()), out BaseType);

                // These flags follow the same rule as the ones above: false on bad input, with no
                // log.
                bool.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fja()), out IsHidden);
                bool.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fjb()), out IsCatalog);
                bool.TryParse(XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.Ә()), out IsSystemList);
                ServerPath = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.fbp());


            }
        }

    }
}
