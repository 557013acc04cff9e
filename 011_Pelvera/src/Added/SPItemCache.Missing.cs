// Missing pieces of the item model (SPItemCache, main class in HandlerBase.cs; handler base in
// SPItemCache.cs; RestHandler in SPItemCache.RestHandler.cs; SoapHandler in SPItemCache.SoapHandler.cs, SPItemCache.SoapHandler.VersionsAndMetadata.cs, SPItemCache.SoapHandler.ItemPropertiesXml.cs and SPItemCache.SoapHandler.LoadPropertiesAsync.cs): the
// handler files come from other versions, so the names under which they reach the item, its context
// and its loaded values are joined here to the fields of the handler base; the declarations of the
// handlers' own fields; and the members of the list, field and value classes, the string helpers and
// the log names that they call and their classes lack.
extern alias PelveraLogging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Diagnostics;

namespace Pelvera.SharePoint.Core
{
    public partial class SPClaimsContext
    {
        public static readonly Task<bool> TrueTask = Task.FromResult(true);

        /// <summary>The users and groups of the site, read once (through the root web).</summary>
        public Task<SiteUserInformationCache> SiteUserInfoList => Web.SiteUserInfoList;
    }

    internal static class LogDebug
    {
        public static PelveraLogging::Logging.ILogWriter DatabaseLogger => Diagnostics2.LogHost.GetLogger();
    }

    public partial class SPItemCache
    {
        private abstract partial class HandlerBase
        {
            private long metadataLoadCount;
            private string itemPropertiesXml;
            protected SPItemCache listItem => parentProp;
            protected SPItemCache parent => parentProp;
            protected SPClaimsContext soapConfigurator => _spContext;

            /// <summary>
            /// The role definitions bound to the item's role assignments, walked through the client
            /// library; each definition is read from the web's REST role definitions.
            /// </summary>
            protected internal async Task<List<SPRoleCache>> GetRolesAsyncUsingCsom()
            {
                var roles = new List<SPRoleCache>();
                try
                {
                    var definitionIds = new List<int>();
                    using (ClientContext context = _spContext.CreateClientContext(parentProp.ParentWeb.Url))
                    {
                        ListItem item = context.Web.Lists.GetById(parentProp.ContainingList.ID).GetItemById(parentProp.ID);
                        context.Load(item.RoleAssignments, r => r.Include(a => a.RoleDefinitionBindings));
                        await context.ExecuteQueryAsync();
                        foreach (RoleAssignment assignment in item.RoleAssignments)
                            foreach (RoleDefinition definition in assignment.RoleDefinitionBindings)
                                if (!definitionIds.Contains(definition.Id))
                                    definitionIds.Add(definition.Id);
                    }
                    foreach (int definitionId in definitionIds)
                    {
                        XPathDocument document = await _spContext.GetDocumentAsyncWithRetry($"{parentProp.ParentWeb.Url.TrimEnd('/')}/_api/web/roledefinitions/getbyid({definitionId})");
                        XPathNavigator properties = document?.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
                        if (properties != null)
                            roles.Add(new SPRoleCache(properties));
                    }
                }
                catch (Exception ex)
                {
                    TracerFactory.Logger.WriteError(parentProp.ContainingList.ID, "SPItemCache.HandlerBase", "GetRolesAsyncUsingCsom", parentProp.ID, ex.Message);
                }
                return roles;
            }

            /// <summary>The role definitions bound to the item's role assignments, read through REST.</summary>
            protected internal async Task<List<SPRoleCache>> GetRolesAsyncUsingAccessTokenAsync()
            {
                var roles = new List<SPRoleCache>();
                try
                {
                    XPathDocument document = await _spContext.GetDocumentAsyncWithRetry($"{parentProp.ParentWeb.Url.TrimEnd('/')}/_api/web/lists(guid'{parentProp.ContainingList.ID}')/items({parentProp.ID})/roleassignments?$expand=RoleDefinitionBindings");
                    if (document != null)
                    {
                        foreach (XPathNavigator properties in document.CreateNavigator().Select("//m:inline//m:properties", SPClaimsContext.DefaultNamespaces))
                            roles.Add(new SPRoleCache(properties));
                    }
                }
                catch (Exception ex)
                {
                    TracerFactory.Logger.WriteError(parentProp.ContainingList.ID, "SPItemCache.HandlerBase", "GetRolesAsyncUsingAccessTokenAsync", parentProp.ID, ex.Message);
                }
                return roles;
            }

            /// <summary>The values as a sequence (an empty one for null).</summary>
            internal static IEnumerable<T> ToSequence<T>(IEnumerable<T> values) => values ?? Enumerable.Empty<T>();

            /// <summary>Writes a message of the given level to the log.</summary>
            protected void NotifyAndLog(NotifyLevel level, string moduleName, string methodName, string[] messages)
            {
                if (level == NotifyLevel.Error)
                    TracerFactory.Logger.WriteError(Guid.Empty, moduleName, methodName, messages);
                else if (level == NotifyLevel.Warning)
                    TracerFactory.Logger.WriteWarning(Guid.Empty, moduleName, methodName, messages);
                else
                    TracerFactory.Logger.WriteLine(Guid.Empty, moduleName, methodName, messages);
            }
        }

        protected internal enum NotifyLevel
        {
            Debug,
            Information,
            Warning,
            Error
        }

        private sealed partial class RestHandler
        {
            // Values of the item's /file answer, read once through fileLoad.
            private AsyncLazy<bool> fileLoad;
            private long fileSize;
            private string fileName;
            private string fileServerRelativeUrl;
            private Guid fileUniqueId;
            // The raw values of the fields that GetMetadataAsync read last.
            private Dictionary<SPFieldCache, string> lastFieldValues;
            // The item's properties as the list answer gave them (LoadProperties).
            private XPathNavigator propertiesNavigator;
            private RestClient _client;

            private string id { get { return ID; } set { ID = value; } }
            private string fileSystemObjectType { get { return fSObjType; } set { fSObjType = value; } }
            private RestClient client => _client ?? (_client = new RestClient(_spContext));
        }

        /// <summary>
        /// The REST requests of RestHandler: query options that stay set between requests
        /// (Client.AddQuery/RemoveQuery) and are added to each address it asks for.
        /// </summary>
        private sealed class RestClient
        {
            private readonly SPClaimsContext _context;

            internal RestClient(SPClaimsContext context)
            {
                _context = context;
                Client = new QueryOptions(context);
            }

            internal QueryOptions Client { get; private set; }

            internal Task<XPathDocument> GetDocumentAsyncWithRetry(string url) => _context.GetDocumentAsyncWithRetry(Client.Apply(url));

            internal sealed class QueryOptions
            {
                private readonly SPClaimsContext _context;
                private readonly List<KeyValuePair<string, string>> _options = new List<KeyValuePair<string, string>>();

                internal QueryOptions(SPClaimsContext context)
                {
                    _context = context;
                }

                internal bool QueryExists(string name) => _options.Any(o => o.Key == name);

                internal void AddQuery(string name, string value)
                {
                    RemoveQuery(name);
                    _options.Add(new KeyValuePair<string, string>(name, value));
                }

                internal void RemoveQuery(string name) => _options.RemoveAll(o => o.Key == name);

                internal string Apply(string url)
                {
                    if (_options.Count == 0)
                        return url;
                    string query = string.Join("&", _options.Select(o => o.Key + "=" + Uri.EscapeDataString(o.Value)));
                    return url + (url.Contains("?") ? "&" : "?") + query;
                }

                /// <summary>Copies the answer of a GET to the stream; false when the server refuses it.</summary>
                internal async Task<bool> DownloadStreamAsyncWithRetry(string url, Stream stream)
                {
                    using (HttpResponseMessage response = await _context.GetAsyncWithRetry(Apply(url), HttpCompletionOption.ResponseHeadersRead, CancellationToken.None))
                    {
                        if (response == null || !response.IsSuccessStatusCode)
                            return false;
                        await response.Content.CopyToAsync(stream);
                        return true;
                    }
                }
            }
        }

        private sealed partial class SoapHandler
        {
            // Names under which the SOAP handler's parts reach the item, its context and the
            // values of the handler base.
            private SPItemCache Item => parentProp;
            private SPItemCache soapItem => parentProp;
            private SPClaimsContext Client => _spContext;
            private ISoapRequestConfigurator RequestConfigurator => _spContext;
            private SPWebCache Web => parentProp.ParentWeb;
            private string ItemId => ID;
            private string ItemKey { get { return ID; } set { ID = value; } }
            private string url => itemUrl;
            private string ItemUrl => itemUrl;
            private string ServerRelativeUrl { get { return itemUrl; } set { itemUrl = value; } }
            private string FileName { get { return fileLeafRef; } set { fileLeafRef = value; } }
            private string Title { get { return title; } set { title = value; } }
            private string ContentTypeId { get { return contentTypeId; } set { contentTypeId = value; } }
            private string Created { get { return created; } set { created = value; } }
            private string Modified { get { return modified; } set { modified = value; } }
            private string Author { get { return authorId; } set { authorId = value; } }
            private string Editor { get { return editorId; } set { editorId = value; } }
            private string ModerationStatus { get { return moderationStatus; } set { moderationStatus = value; } }
            private string VersionLabel { get { return uiVersionString; } set { uiVersionString = value; } }
            private string UIVersion { get { return uiVersion; } set { uiVersion = value; } }
            private string ObjectType { get { return fSObjType; } set { fSObjType = value; } }
            private bool HasAttachments { get { return hasAttachments; } set { hasAttachments = value; } }
            private bool IsFolder { get { return isFolder; } set { isFolder = value; } }
            private long FileSize;
            private Guid UniqueId;
            private string ContentTypeName;
            // The raw answer of the last GetListItems call.
            private string PropertiesXml;

            private bool IsLookupField(SPFieldCache field) => IsReferenceField(field);
            private bool IsControlledLookup(SPFieldCache field) => IsReferenceField(field);
            private Task<XmlDocument> RetrieveFileMetadataAsync(IList<SPFieldCache> fields) => GetPropertiesAsync(fields);
            private void ValidateDocument(XmlDocument document) => LoadDocumentProperties(document);
            private Task Innervalues(XmlDocument document, Dictionary<SPFieldCache, SPFieldValue> values) => LoadPropertiesAsync(document, values);
            private string[] SplitValues(string value) => SplitNonStringLiteral(value);

            /// <summary>
            /// Copies the field attributes of a later batch's rows onto the rows of the first batch's
            /// answer that have the same ows_ID; returns the number of attributes copied.
            /// </summary>
            private static int MergePropertiesDocument(XmlDocument document, XmlDocument partialDocument)
            {
                XmlElement data = document?.DocumentElement?["rs:data"];
                XmlElement partialData = partialDocument?.DocumentElement?["rs:data"];
                if (data == null || partialData == null)
                    return 0;
                int count = 0;
                foreach (XmlElement partialRow in partialData.ChildNodes.OfType<XmlElement>())
                {
                    string rowId = partialRow.GetAttribute("ows_ID");
                    XmlElement row = data.ChildNodes.OfType<XmlElement>().FirstOrDefault(r => r.GetAttribute("ows_ID") == rowId);
                    if (row == null)
                        continue;
                    foreach (XmlAttribute attribute in partialRow.Attributes)
                    {
                        if (!row.HasAttribute(attribute.Name))
                        {
                            row.SetAttribute(attribute.Name, attribute.Value);
                            count++;
                        }
                    }
                }
                return count;
            }
        }

        private sealed partial class SoapHandler
        {
            protected override async Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                var text = string.Empty;
                try
                {
                    var schemaXml = new XmlDocument();
                    XmlElement root = schemaXml.CreateElement("RoleAssignments");
                    schemaXml.AppendChild(root);
                    using (ClientContext context = _spContext.CreateClientContext(parentProp.ParentWeb.Url))
                    {
                        ListItem item = context.Web.Lists.GetById(parentProp.ContainingList.ID).GetItemById(parentProp.ID);
                        context.Load(item.RoleAssignments, r => r.Include(a => a.PrincipalId, a => a.RoleDefinitionBindings));
                        await context.ExecuteQueryAsync();
                        foreach (RoleAssignment assignment in item.RoleAssignments)
                        {
                            foreach (RoleDefinition definition in assignment.RoleDefinitionBindings)
                            {
                                XmlElement element = schemaXml.CreateElement("RoleAssignment");
                                string principalId = assignment.PrincipalId.ToString();
                                element.SetAttribute("PrincipalId", principalId);
                                element.SetAttribute("Member", principalId);
                                element.SetAttribute("RoleDefId", definition.Id.ToString());
                                XmlElement binding = schemaXml.CreateElement("RoleDefinitionBindings");
                                binding.SetAttribute("RoleDefId", definition.Id.ToString());
                                element.AppendChild(binding);
                                root.AppendChild(element);
                            }
                        }
                    }
                    text = schemaXml.OuterXml;
                }
                catch (Exception ex)
                {
                    TracerFactory.Logger.WriteError(Guid.Empty, "SPItemCache.SoapHandler", "GetRoleAssignmentsSchemaXmlAsync", ex.Message);
                }
                return text;
            }
        }
    }
}

namespace Pelvera.SharePoint.Core
{
    public partial class SPListCache
    {
        public enum FeatureSupported
        {
            /// <summary>Files reached by decoded path (GetFileByServerRelativePath), from SharePoint 2016 on.</summary>
            ServerRelativePath
        }

        /// <summary>The list's fields, as MountAsync cached them.</summary>
        public Task<IList<SPFieldCache>> Fields => Task.FromResult<IList<SPFieldCache>>(CachedFields);

        /// <summary>Set once a field read of the list broke the server's lookup-column threshold.</summary>
        public bool IsLookupThresholdCaused { get; set; }

        public bool HasSupport(FeatureSupported feature)
        {
            switch (feature)
            {
                case FeatureSupported.ServerRelativePath:
                    return _context.Version >= SPVersionFamily.SharePoint2016;
            }
            return false;
        }
    }

    public sealed partial class SPFieldCache
    {
        public string TypeAsString => FieldType;
        public string Type => FieldType;

        /// <summary>Whether the field holds several values (its type name ends in Multi).</summary>
        public bool AllowMultipleValues => FieldType.EndsWith("Multi", StringComparison.OrdinalIgnoreCase);

        /// <summary>Whether the name is the field's internal or static name.</summary>
        public bool EquivalentTo(string name)
        {
            return string.Equals(InternalName, name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(StaticName, name, StringComparison.OrdinalIgnoreCase);
        }
    }

    public partial class SPFieldValue
    {
        internal SPFieldValue()
        {
        }

        /// <summary>The stored (raw) value.</summary>
        public string Value
        {
            get { return RawText; }
            internal set { RawText = value; }
        }
    }

    /// <summary>How a multi-value entry is written: label only, id only, or label|id.</summary>
    internal enum SeparatorType
    {
        Value,
        Id,
        ValueId
    }

    /// <summary>Splits a multi-value field value into its entries.</summary>
    internal static class TaxonomyField
    {
        internal sealed class Entry
        {
            public string Label;
            public string Id;

            public string ToString(SeparatorType separator)
            {
                switch (separator)
                {
                    case SeparatorType.Value: return Label;
                    case SeparatorType.Id: return Id;
                    default: return string.IsNullOrEmpty(Id) ? Label : Label + "|" + Id;
                }
            }
        }

        /// <summary>
        /// Reads "id;#label;#id;#label" (lookup and user values) and "label|id;label|id" (term values).
        /// </summary>
        internal static IList<Entry> ParseMultiValue(SPFieldValue value)
        {
            var entries = new List<Entry>();
            string text = value?.Value;
            if (string.IsNullOrEmpty(text))
                return entries;
            if (text.Contains(";#"))
            {
                string[] parts = text.Split(new[] { ";#" }, StringSplitOptions.None);
                for (int i = 0; i + 1 < parts.Length; i += 2)
                    entries.Add(new Entry { Id = parts[i], Label = parts[i + 1] });
                return entries;
            }
            foreach (string part in text.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int bar = part.LastIndexOf('|');
                entries.Add(bar >= 0 ? new Entry { Label = part.Substring(0, bar), Id = part.Substring(bar + 1) } : new Entry { Label = part });
            }
            return entries;
        }
    }

    internal static class ConsoleTrace
    {
        public static PelveraLogging::Logging.ILogWriter ErrorTrace => Diagnostics2.LogHost.GetLogger();
        public static void DoOperation(Action action) => Diagnostics2.LogHost.Trace(action);
    }

    internal static class Configuration
    {
        internal static class ObjectFactory
        {
            public static PelveraLogging::Logging.ILogWriter GetLogWriter() => Diagnostics2.LogHost.GetLogger();
        }
    }
}

namespace Pelvera.SharePoint.Core.Extensions
{
    public static partial class XPathNavigatorExtension
    {
        /// <summary>The node's value as a number; 0 when the node is missing or holds no number.</summary>
        internal static double GetDoubleValue(this XPathNavigator navigator)
        {
            double value;
            return navigator != null && double.TryParse(navigator.Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out value) ? value : 0;
        }

        internal static bool IsEqual(this double value, double other) => Math.Abs(value - other) < double.Epsilon;
    }

    internal static class ItemValueExtension
    {
        /// <summary>The value part of a SOAP value "tag;#value" ("12;#1024" gives "1024"); other text as it is.</summary>
        internal static string IgnoreTag(this string value)
        {
            if (value == null)
                return null;
            int marker = value.IndexOf(";#", StringComparison.Ordinal);
            return marker >= 0 ? value.Substring(marker + 2) : value;
        }

        /// <summary>The tag part of a SOAP value "tag;#value" ("1;#Admin" gives "1"); other text as it is.</summary>
        internal static string GetTag(this string value)
        {
            if (value == null)
                return null;
            int marker = value.IndexOf(";#", StringComparison.Ordinal);
            return marker >= 0 ? value.Substring(0, marker) : value;
        }

        /// <summary>A server-relative URL with each path segment escaped for an @v address parameter.</summary>
        internal static string EncodeServerRelativeUrl(this string value)
        {
            if (string.IsNullOrEmpty(value))
                return value;
            return string.Join("/", value.Split('/').Select(segment => Uri.EscapeDataString(segment).Replace("'", "''")));
        }
    }
}
