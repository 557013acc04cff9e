/*
 * Keeps SharePoint field schemas in step with resolved choice values, and reads a list's base
 * template. UpdateFieldChoicesFromTerms gets a form digest, picks the fields that still hold
 * unresolved choice literals, and hands each one in turn to the list provider's
 * UpdateChoiceFieldAsync. The SOAP implementation rebuilds the field's schema XML from its source
 * element plus the merged choices and sends it through the Lists web service.
 * GetListTemplateTypeSPRestService posts to a list URL and reads the base template attribute from
 * the XML reply. Each method catches its exceptions rather than rethrowing them.
 */
using App.Helpers;
using Diagnostics2;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.WebParts;
using Newtonsoft.Json;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;

namespace App.Principals
{
    public partial class ContentScanner
    {
        public enum FeatureSupported
        {
            ServerRelativePath
        }

        /// <summary>
        /// Contract for loading an item's properties from a raw source document of reference type
        /// T; the SOAP scanner uses XmlElement.
        /// </summary>
        private interface IDocumentSource<T>
        where T : class
        {
            void LoadProperties(T document);
        }

        private sealed partial class SoapListScanner : ListBase, IDocumentSource<XmlElement>
        {
            public async Task<SPListTemplateType> GetListTemplateTypeSPRestService()
            {
                // Stays GenericList when the status is not a success or when anything below
                // throws.
                var templateType = SPListTemplateType.GenericList;
                try
                {
                    var url = string.Format(ResourceStrings.ListUrlFormat(), owner.ApiHandler.ServerRelativeUrl.TrimEnd('/'), Id);
                    var httpResponse = await context.SendPost(url, new StringContent(string.Empty));
                    if (httpResponse.IsSuccessStatusCode)
                    {

                        var restString = await httpResponse.Content.ReadAsStreamAsync();

                        try
                        {
                            var document = new XPathDocument(restString);
                            var nav = document.CreateNavigator();
                            var node = nav.SelectSingleNode(ResourceStrings.BaseTemplateXPath());
                            var sValue = node.GetAttribute(ResourceStrings.BaseTemplateAttribute(), string.Empty);
                            // Enum.Parse ignores case and throws on an unknown name, which goes to
                            // the outer catch with templateType still GenericList.
                            templateType = (SPListTemplateType)Enum.Parse(typeof(SPListTemplateType), sValue, true);
                            // TryParse is case-sensitive, so a value such as "genericlist" passes
                            // the Parse above but fails here, logs a warning and falls back to
                            // GenericList.
                            if (!Enum.TryParse(sValue, out templateType))
                            {
                                var logService = LogHost.GetLogger();
                                var url2 = await owner.ServerRelativeUrl;
                                logService.WriteWarning(Guid.Empty, ResourceStrings.ListCategory(), ResourceStrings.BaseTemplateMessage(), new[] { ResourceStrings.UnknownBaseTemplate(), url2, sValue });
                                templateType = SPListTemplateType.GenericList;
                            }
                        }
                        finally
                        {
                            // Runs even when parsing throws, so the response stream is always
                            // released.
                            if (restString != null)
                            {
                                restString.Dispose();
                            }
                        }
                    }
                }
                catch (Exception ce)
                {
                    // Also reached when SelectSingleNode finds no node, because GetAttribute on
                    // the null result throws.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ListCategory(), ResourceStrings.BaseTemplateMessage(), new[] { ce.Message });
                }
                return templateType;
            }

            public override async Task UpdateChoiceFieldAsync(FieldDefinition field, string formDigest)
            {
                try
                {
                    // The web service client is disposed once the update call completes or fails.
                    using (var lists = new Lists((ConnectorBase)context))
                    {
                        lists.Url = string.Concat(owner.apiHandler.Url.TrimEnd('/'), ResourceStrings.ListsServicePath());
                        var doc = new XmlDocument();
                        // Wrapper element whose inner XML becomes the batch built below and sent
                        // to UpdateList.
                        var featurePermissionsXml = doc.CreateNode(XmlNodeType.Element, ResourceStrings.UpdateFieldsElement(), "");

                        var sb = new StringBuilder();
                        // Method ID of the single method in the batch, so it is always 1.
                        var i = 1;

                        List<string> users = new List<string>();

                        // Existing values come first, then unresolved ones, and duplicates are
                        // kept: ["Red"] plus ["Blue"] gives Red, Blue.
                        users.AddRange(field.ChoiceValues);
                        users.AddRange(field.UnresolvedChoices2);

                        sb.Append(string.Concat(ResourceStrings.MethodStart(), i++, ResourceStrings.MethodStartClose()));

                        var permissionInfo = field.GetSourceDocument<XmlElement>();

                        sb.Append(ResourceStrings.FieldStart());

                        // Copies every attribute of the field's source element so the updated
                        // schema keeps its other settings, with each value escaped.
                        foreach (XmlAttribute attribute in permissionInfo.Attributes)
                        {
                            sb.Append(string.Concat(attribute.Name, ResourceStrings.AttributeEquals(), StringExtensions.FormatEscaped(attribute.Value), ResourceStrings.AttributeQuoteSpace()));
                        }
                        sb.Append(ResourceStrings.TagEnd());
                        sb.Append(ResourceStrings.ChoicesStart());
                        foreach (var username in users)
                        {
                            // HtmlEncode turns characters such as & and < into entities so the
                            // string still parses when set as InnerXml.
                            sb.Append(string.Concat(ResourceStrings.ChoiceStart(), HttpUtility.HtmlEncode(username), ResourceStrings.ChoiceEnd()));
                        }

                        sb.Append(ResourceStrings.ChoicesEnd());

                        // The XmlElement indexer returns the first child element with this name,
                        // or null when the field has no default.
                        var roleDefinition = permissionInfo[ResourceStrings.DefaultElement()];
                        if (roleDefinition != null)
                        {
                            sb.Append(string.Concat(ResourceStrings.DefaultStart(), HttpUtility.HtmlEncode(roleDefinition.InnerText), ResourceStrings.DefaultEnd()));
                        }

                        sb.Append(ResourceStrings.FieldEnd());
                        sb.Append(ResourceStrings.MethodEnd());

                        if (sb.Length > 0)
                        {
                            // Assigning InnerXml parses the text, so malformed markup throws an
                            // XmlException that the catch below logs.
                            featurePermissionsXml.InnerXml = sb.ToString();
                            await ListsHelper.UpdateListAsync(lists, owner.Id, featurePermissionsXml);
                        }
                    }
                }
                catch (Exception e)
                {
                    // Logs the field's display and internal names so the failing field can be
                    // identified.
                    LogHost.GetLogger().WriteError(owner.Id, ResourceStrings.ListCategory(), ResourceStrings.ChoiceFieldUpdateFailed(), new[] { field.DisplayName2, field.InternalName2, e.Message });
                }
            }
        }

        private async Task UpdateFieldChoicesFromTerms()
        {
            try
            {
                var token = await context.GetContextInfoAsync().ConfigureAwait(false);

                // Without a digest no update can be posted, so the method logs and stops before
                // touching any field.
                if (token == null || string.IsNullOrWhiteSpace(token.FormDigestValue))
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ScannerCategory(), ResourceStrings.ChoiceUpdateFailed(), new[] { ResourceStrings.FormDigestUnavailable() });
                    return;
                }

                var allFields = await Fields;
                // Only fields flagged as still holding unresolved choice literals are rewritten.
                var taggingFields = allFields.Where(e => e.DoesContainUnresolvedChoiceLiterals2);

                foreach (var field in taggingFields)
                {
                    // Updates run one after another; an exception escaping one call ends the loop
                    // and skips the remaining fields.
                    await listProvider.UpdateChoiceFieldAsync(field, token.FormDigestValue).ConfigureAwait(false);
                }
            }
            catch (AggregateException ae)
            {

                // Returning true marks every inner exception handled, so none is rethrown, but
                // only HttpRequestException ones are logged.
                ae.Handle(e => { if (e is HttpRequestException) { LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ScannerCategory(), ResourceStrings.ChoiceUpdateFailed(), new[] { e.Message }); } return true; });
            }
            catch (Exception e)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ScannerCategory(), ResourceStrings.ChoiceUpdateFailed(), new[] { e.Message });
            }
        }
    }
}
