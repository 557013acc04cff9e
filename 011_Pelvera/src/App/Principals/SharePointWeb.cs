/*
 * Wraps one SharePoint web and answers each of its properties through a provider that is picked
 * once, by the client's handler type: a REST provider that reads OData-style XML documents, or a
 * SOAP provider that calls the Webs, Lists and SiteData services. A web is built either from a
 * URL, after which LoadAsync must run before its scalar properties hold values, or from a node
 * returned by a parent query, which LoadProperties reads at once. Collections and settings are
 * fetched through LazyTask fields that the provider's constructor creates; each one calls an
 * abstract fetch method only when its Value is first read. The raw schema XML for the web, its
 * content types and its fields is stored as a side effect of those fetches and read back by the
 * wrapper's schema properties. Most fetch methods catch, log and return an empty or default value
 * instead of throwing; a few throw instead.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.SiteDataManagement;
using Pelvera.SharePoint.Core.WebManagement;

namespace App.Principals
{
    public partial class SharePointWeb
    {
        /// <summary>
        /// The single backend for this web, set in the private constructor before any other
        /// constructor body runs; every public member except IsRootWeb, IsFeatureSupported and
        /// Context reads through it.
        /// </summary>
        private readonly WebProvider provider;
        private readonly SharePointClient client;
        /// <summary>
        /// Comes from the URL constructor, or from the provider's url after LoadProperties; it
        /// stays null when that url is blank, and both MountAsync versions throw when it is null.
        /// </summary>
        private readonly Uri webUrl;
        /// <summary>
        /// Set only by the two constructors that take a parent; the URL constructor and the
        /// parentless navigator constructor leave it null.
        /// </summary>
        private readonly SharePointWeb parentWeb;

        /// <summary>
        /// Runs first for every other constructor through this(client), so client is assigned
        /// before the provider is built; the provider's base constructor reads web.client and
        /// relies on that order. Any handler type other than Rest gets the SOAP provider.
        /// </summary>
        private SharePointWeb(SharePointClient client)
        {
            this.client = client;

            if (this.client.ApiHandlerType2 == WebApiHandlerType.Rest)
                provider = new RestWebProvider(this);
            else
                provider = new SoapWebProvider(this);
        }

        /// <summary>
        /// Loads no properties: Title, Url, Id and the rest stay null or default until LoadAsync
        /// mounts the web from this URL.
        /// </summary>
        internal SharePointWeb(SharePointClient client, Uri webUrl) : this(client)
        {
            this.webUrl = webUrl;
        }

        /// <summary>
        /// Only RestWebProvider implements IPropertyLoader&lt;XPathNavigator&gt;, so this
        /// constructor needs a client whose handler type is Rest; with any other client the cast
        /// yields null.
        /// </summary>
        internal SharePointWeb(SharePointClient client, XPathNavigator navigator) : this(client)
        {
            IPropertyLoader<XPathNavigator> loader = provider as IPropertyLoader<XPathNavigator>;
            loader.LoadProperties(navigator);

            // Uses the url that LoadProperties just read; if that url is blank, webUrl stays null
            // and a later LoadAsync throws instead of mounting.
            if (!string.IsNullOrWhiteSpace(provider.url)) webUrl = new Uri(provider.url);
        }

        /// <summary>
        /// Same as the parentless navigator constructor, and again a Rest client is needed for the
        /// loader cast; the parent is recorded first, before properties are read.
        /// </summary>
        internal SharePointWeb(SharePointClient client, SharePointWeb parentWeb, XPathNavigator navigator) : this(client)
        {
            this.parentWeb = parentWeb;

            IPropertyLoader<XPathNavigator> loader = provider as IPropertyLoader<XPathNavigator>;
            loader.LoadProperties(navigator);

            if (!string.IsNullOrWhiteSpace(provider.url)) webUrl = new Uri(provider.url);
        }

        /// <summary>
        /// Only SoapWebProvider implements IPropertyLoader&lt;XmlElement&gt;, so this constructor
        /// needs a non-Rest client; SOAP sub-web enumeration builds its children through it.
        /// </summary>
        internal SharePointWeb(SharePointClient client, SharePointWeb parentWeb, XmlElement element) : this(client)
        {
            this.parentWeb = parentWeb;

            IPropertyLoader<XmlElement> loader = provider as IPropertyLoader<XmlElement>;
            loader.LoadProperties(element);

            if (!string.IsNullOrWhiteSpace(provider.url)) webUrl = new Uri(provider.url);
        }

        /// <summary>
        /// For a REST provider the cast gives null and the call does nothing. For SOAP it stores
        /// the time zone bias that GetTimeZoneInfo reads, so it has to run before TimeZone or
        /// TimeZoneDescription is first read; a fetch that runs earlier uses the unloaded bias.
        /// </summary>
        internal void LoadTimeZoneInfo(XmlElement element)
        {
            ITimeZoneLoader timeZoneLoader = provider as ITimeZoneLoader;
            if (timeZoneLoader == null) return;

            timeZoneLoader.LoadTimeZoneInfo(element);
        }

        /// <summary>
        /// Mounts only while schemaXml is blank. Both MountAsync versions set schemaXml, but when
        /// the response is null it stays empty, so each later read mounts again.
        /// </summary>
        private async Task<string> GetSchemaXmlAsync()
        {
            if (string.IsNullOrWhiteSpace(provider.schemaXml)) await provider.MountAsync();

            return provider.schemaXml;
        }

        /// <summary>
        /// Each of these Task properties hands back the provider's LazyTask value, so the first
        /// read starts the fetch and later reads use that same lazy instead of calling the fetch
        /// method directly.
        /// </summary>
        public Task<string> TimeZoneDescription => provider.timeZoneDescriptionLazy.Value;

        public Task<TimeZoneInfo> TimeZone => provider.timeZoneLazy.Value;

        public Task<bool> HasUniquePermissions => provider.hasUniquePermissionsLazy.Value;

        /// <summary>
        /// Goes through no LazyTask field: each read calls the provider method again.
        /// </summary>
        public Task<List<SPRoleCache>> Roles => provider.GetRolesAsyncUsingCsom();

        public Task<int> LocaleId => provider.localeIdLazy.Value;

        public Task<IEnumerable<SharePointWeb>> SubWebs => provider.subWebsLazy.Value;

        public Task<IEnumerable<ContentScanner>> Lists => provider.listsLazy.Value;

        public Task<List<ListTemplate>> ListTemplates => provider.listTemplatesLazy.Value;

        /// <summary>
        /// Unlike the other schema properties this one is filled by mounting, not by a lazy fetch.
        /// </summary>
        public Task<string> SchemaXml => GetSchemaXmlAsync();

        public Task<List<ContentType>> ContentTypes => provider.contentTypesLazy.Value;

        public Task<List<FieldDefinition>> Fields => provider.fieldsLazy.Value;

        public Task<string> RoleAssignmentsSchemaXml => provider.roleAssignmentsSchemaXmlLazy.Value;

        /// <summary>
        /// Plain fields on the provider: null or default until LoadProperties or MountAsync has
        /// filled them.
        /// </summary>
        public string Title => provider.title;

        public string Name => provider.name;

        public string Description => provider.description;

        /// <summary>
        /// The SOAP LoadProperties sets only id, title, url and serverRelativeUrl, so on a SOAP web
        /// LastModified stays default(DateTime), and Name, Description and Template stay null.
        /// </summary>
        public DateTime LastModified => provider.lastModified;

        public string Url => provider.url;

        public string ServerRelativeUrl => provider.serverRelativeUrl;

        /// <summary>
        /// Case-insensitive match of this web's server-relative URL against the endpoint's:
        /// "/sites/a" and "/SITES/A" match, but "/sites/a/" and "/sites/a" do not. With a null
        /// Endpoint the comparison is against null, which is true only while ServerRelativeUrl is
        /// also null.
        /// </summary>
        public bool IsRootWeb => string.Equals(ServerRelativeUrl, client.Endpoint?.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase);

        public Guid Id => provider.id;

        public string Template => provider.template;

        /// <summary>
        /// Calls MountAsync on every call, with no check for an earlier mount, so each call sends
        /// the request again.
        /// </summary>
        public Task LoadAsync() => provider.MountAsync();

        /// <summary>
        /// Compares the client's VersionFamily, cast to int, with a fixed threshold per feature.
        /// With a value of 3, GetListByUrl is true and ServerRelativePath is false. Any other enum
        /// member returns false.
        /// </summary>
        public bool IsFeatureSupported(FeatureSupported feature)
        {
            if (feature == FeatureSupported.GetListByUrl)
            {
                return (int)client.VersionFamily >= 2;
            }
            else if (feature == FeatureSupported.ServerRelativePath)
            {
                return (int)client.VersionFamily >= 5;
            }

            return false;
        }

        /// <summary>
        /// The content type schema is filled as a side effect of the content type fetch, so a blank
        /// value awaits contentTypesLazy first. If that fetch failed before storing the XML, the
        /// result is still null.
        /// </summary>
        private async Task<string> GetContentTypeSchemaXmlAsync()
        {
            if (string.IsNullOrWhiteSpace(provider._contentTypeSchemaXml)) await provider.contentTypesLazy.Value;

            return provider._contentTypeSchemaXml;
        }

        /// <summary>
        /// Same pattern as the content type schema: a blank value awaits fieldsLazy, which is where
        /// _fieldsSchemaXml gets set.
        /// </summary>
        private async Task<string> GetFieldsSchemaXmlAsync()
        {
            if (string.IsNullOrWhiteSpace(provider._fieldsSchemaXml)) await provider.fieldsLazy.Value;

            return provider._fieldsSchemaXml;
        }

        /// <summary>
        /// Calls the fetch method directly, not subWebsLazy, so each call queries the server and
        /// builds new SharePointWeb objects, while SubWebs returns the lazy one.
        /// </summary>
        public Task<IEnumerable<SharePointWeb>> GetSubWebs() => provider.GetSubWebsAsync();

        /// <summary>
        /// Like GetSubWebs, this skips listsLazy and fetches a new collection every time.
        /// </summary>
        public Task<IEnumerable<ContentScanner>> GetLists() => provider.GetListsAsync();

        public Task<ContentScanner> GetListByUrl2(Uri listUrl) => provider.GetListByUrlAsync(listUrl);

        /// <summary>
        /// Resolved in WebProvider.GetListByIdAsync by searching the lazily loaded Lists
        /// collection, not by a per-id request.
        /// </summary>
        public Task<ContentScanner> GetListById(Guid id) => provider.GetListByIdAsync(id);

        /// <summary>
        /// Like Roles, this goes through no LazyTask field, so each read calls the provider again.
        /// </summary>
        public Task<List<SPRoleCache>> RolesViaAccessToken => provider.GetRolesAsyncUsingAccessTokenAsync();

        public Task<string> ContentTypesSchemaXml => GetContentTypeSchemaXmlAsync();

        public Task<string> FieldsSchemaXml => GetFieldsSchemaXmlAsync();

        public SharePointClient Context => client;

        private abstract partial class WebProvider
        {
            /// <summary>
            /// Back-reference to the owning wrapper; fetch methods read webUrl, Url,
            /// ServerRelativeUrl and Lists through it and pass it as the parent of the lists,
            /// sub-webs, fields and content types they create.
            /// </summary>
            protected readonly SharePointWeb web;
            /// <summary>
            /// The same client the wrapper holds, copied in the constructor; every request and
            /// every created child uses it.
            /// </summary>
            protected readonly SharePointClient siteContext;

            /// <summary>
            /// Filled by the concrete LoadProperties or MountAsync; until then id is Guid.Empty and
            /// the strings are null.
            /// </summary>
            protected internal Guid id;
            protected internal string title;
            protected internal string name;
            protected internal string description;
            protected internal DateTime lastModified;
            protected internal string url;
            protected internal string serverRelativeUrl;
            protected internal string template;
            /// <summary>
            /// Raw XML of the last content type response, stored by GetContentTypesAsync before its
            /// items are parsed, so it is set even when single items fail.
            /// </summary>
            protected internal string _contentTypeSchemaXml;
            /// <summary>
            /// Raw XML of the web itself, set only by MountAsync; SchemaXml mounts again while it
            /// is blank.
            /// </summary>
            protected internal string schemaXml;
            /// <summary>
            /// Raw XML of the last field response, stored by GetFieldsAsync before its nodes are
            /// parsed.
            /// </summary>
            protected internal string _fieldsSchemaXml;

            /// <summary>
            /// One lazy per property on the wrapper; each is read through Value and, where noted,
            /// other fetches await them too.
            /// </summary>
            protected internal readonly LazyTask<bool> hasUniquePermissionsLazy;
            protected internal readonly LazyTask<string> timeZoneDescriptionLazy;
            protected internal readonly LazyTask<TimeZoneInfo> timeZoneLazy;
            protected internal readonly LazyTask<int> localeIdLazy;
            protected internal readonly LazyTask<IEnumerable<SharePointWeb>> subWebsLazy;
            protected internal readonly LazyTask<IEnumerable<ContentScanner>> listsLazy;
            protected internal readonly LazyTask<List<ListTemplate>> listTemplatesLazy;
            protected internal readonly LazyTask<List<ContentType>> contentTypesLazy;
            protected internal readonly LazyTask<List<FieldDefinition>> fieldsLazy;
            protected internal readonly LazyTask<string> roleAssignmentsSchemaXmlLazy;

            /// <summary>
            /// MountAsync loads the web's own properties from webUrl; GetListByUrlAsync,
            /// GetSubWebsAsync and GetListsAsync are also called directly by the wrapper, and the
            /// rest are reached only through their lazies.
            /// </summary>
            protected internal abstract Task MountAsync();
            protected internal abstract Task<ContentScanner> GetListByUrlAsync(Uri url);
            protected internal abstract Task<IEnumerable<SharePointWeb>> GetSubWebsAsync();
            protected internal abstract Task<IEnumerable<ContentScanner>> GetListsAsync();
            protected abstract Task<List<ContentType>> GetContentTypesAsync();
            protected abstract Task<bool> DoesHaveUniquePermissionsAsync();
            protected abstract Task<string> GetTimeZoneDescriptionAsync();
            protected abstract Task<TimeZoneInfo> GetTimeZoneInfoAsync();
            protected abstract Task<int> GetLocaleIdAsync();
            protected abstract Task<List<ListTemplate>> GetListTemplatesAsync();
            protected abstract Task<List<FieldDefinition>> GetFieldsAsync();
            protected abstract Task<string> GetRoleAssignmentsSchemaXmlAsync();

            /// <summary>
            /// The lambdas below only capture the virtual calls, so nothing is fetched here and
            /// derived-class fields assigned after this base constructor are ready before any fetch
            /// runs. With PublicationOnly, concurrent first reads may each start a fetch and one
            /// result is kept.
            /// </summary>
            protected WebProvider(SharePointWeb web)
            {
                this.web = web;
                // web.client is already set when the provider is created, because the wrapper
                // assigns client before building its provider.
                siteContext = this.web.client;

                timeZoneDescriptionLazy = new LazyTask<string>(() => GetTimeZoneDescriptionAsync(), LazyThreadSafetyMode.PublicationOnly);
                timeZoneLazy = new LazyTask<TimeZoneInfo>(() => GetTimeZoneInfoAsync(), LazyThreadSafetyMode.PublicationOnly);
                hasUniquePermissionsLazy = new LazyTask<bool>(() => DoesHaveUniquePermissionsAsync(), LazyThreadSafetyMode.PublicationOnly);
                localeIdLazy = new LazyTask<int>(() => GetLocaleIdAsync(), LazyThreadSafetyMode.PublicationOnly);
                subWebsLazy = new LazyTask<IEnumerable<SharePointWeb>>(() => GetSubWebsAsync(), LazyThreadSafetyMode.PublicationOnly);
                listsLazy = new LazyTask<IEnumerable<ContentScanner>>(() => GetListsAsync(), LazyThreadSafetyMode.PublicationOnly);
                listTemplatesLazy = new LazyTask<List<ListTemplate>>(() => GetListTemplatesAsync(), LazyThreadSafetyMode.PublicationOnly);
                contentTypesLazy = new LazyTask<List<ContentType>>(() => GetContentTypesAsync(), LazyThreadSafetyMode.PublicationOnly);
                fieldsLazy = new LazyTask<List<FieldDefinition>>(() => GetFieldsAsync(), LazyThreadSafetyMode.PublicationOnly);
                roleAssignmentsSchemaXmlLazy = new LazyTask<string>(() => GetRoleAssignmentsSchemaXmlAsync(), LazyThreadSafetyMode.PublicationOnly);
            }

            /// <summary>
            /// Looks up the id in the lazily loaded Lists collection and returns the first list
            /// whose Id equals it. A missing id and a failure both log an error and return null, so
            /// callers cannot tell the two cases apart from the result.
            /// </summary>
            protected internal virtual async Task<ContentScanner> GetListByIdAsync(Guid id)
            {
                try
                {
                    // Awaits the whole list collection; the first call here also fills listsLazy
                    // for later Lists reads.
                    IEnumerable<ContentScanner> lists = await web.Lists;
                    ContentScanner list = lists.FirstOrDefault(item => item.Id.Equals(id));

                    if (list == null)
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.GetListByIdSource(), ResourceStrings.ListIdNotFoundMessage(), new[] {
                            id.ToString(), ResourceStrings.InSpecifiedWebCollection() });
                    }
                    else
                    {
                        return list;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.GetListByIdSource(), ResourceStrings.ListIdNotFoundMessage(), new[] { id.ToString(), exception.Message });
                }

                // Reached when the id was not found or an exception was logged.
                return null;
            }
        }

        /// <summary>
        /// REST backend: every request goes through siteContext.LoadXmlDocumentAsync with URLs
        /// built from ResourceStrings formats, and single records are read from the properties node
        /// of each response.
        /// </summary>
        private sealed class RestWebProvider : WebProvider, IPropertyLoader<XPathNavigator>
        {
            internal RestWebProvider(SharePointWeb web) : base(web)
            {
            }

            /// <summary>
            /// Throws when webUrl is null, outside any catch, so the caller sees the exception. A
            /// null response leaves every property and schemaXml unchanged.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                if (web.webUrl == null) throw new ApplicationException(ResourceStrings.WebUrlEmptyError());

                // The trailing slash is trimmed so that a web URL given with or without it yields
                // the same request URL.
                string siteDataServiceUrl = string.Format(ResourceStrings.WebRestUrlFormat(), web.webUrl.AbsoluteUri.TrimEnd('/'));

                XPathDocument webInformation = await siteContext.LoadXmlDocumentAsync(siteDataServiceUrl, CancellationToken.None);

                if (webInformation != null)
                {
                    XPathNavigator webInfoNavigator = webInformation.CreateNavigator();

                    // Keeps the full response as the web's schema before the properties node is
                    // read out of it.
                    schemaXml = webInfoNavigator.OuterXml;

                    XPathNavigator propertiesNavigator = webInformation.CreateNavigator().SelectSingleNode(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    // Loads from the first properties node only; if the node is missing the call
                    // fails inside LoadProperties and is logged there.
                    LoadProperties(propertiesNavigator);
                }
            }

            /// <summary>
            /// Tries a direct request for the list by path first. When that returns nothing, it
            /// reads the web's whole list collection and matches the name taken from the URL
            /// against each entry's entity type name. A list is built and mounted only when an id
            /// was found; every other path returns null.
            /// </summary>
            protected internal override async Task<ContentScanner> GetListByUrlAsync(Uri listUrl)
            {
                // Never reassigned, so every log entry below carries Guid.Empty.
                Guid listId = Guid.Empty;

                try
                {
                    string listIdText = null;
                    // Uri.Fragment keeps its leading '#', so for "/sites/a/X/A#B" LocalPath is
                    // "/sites/a/X/A" and the fragment "#B" is joined back on before the suffix is
                    // added.
                    string fragment = HttpUtility.UrlDecode(listUrl.Fragment);
                    string listPath = string.IsNullOrEmpty(fragment)
                        ? string.Concat(listUrl.LocalPath, ResourceStrings.ListUrlSuffix())
                        : string.Concat(listUrl.LocalPath, fragment, ResourceStrings.ListUrlSuffix());
                    string escapedListPath = StringExtensions.EscapeUri(listPath);
                    string serverRelativeListUrl = string.Empty;

                    // On version families of 5 or more the path-based format is used; otherwise
                    // the URL-based one. Both start from the client's own server-relative URL, not
                    // this web's.
                    if (web.IsFeatureSupported(FeatureSupported.ServerRelativePath))
                        serverRelativeListUrl = string.Format(ResourceStrings.ListByServerRelativePathUrlFormat(), siteContext.Options.ServerRelativeUrl.TrimEnd('/'), StringExtensions.FormatEscaped(escapedListPath));
                    else
                        serverRelativeListUrl = string.Format(ResourceStrings.ListByServerRelativeUrlFormat(), siteContext.Options.ServerRelativeUrl.TrimEnd('/'), StringExtensions.FormatEscaped(escapedListPath));

                    XPathDocument listDocument = await siteContext.LoadXmlDocumentAsync(serverRelativeListUrl, CancellationToken.None).ConfigureAwait(false);

                    // A null document sends control into the fallback that scans the whole list
                    // collection.
                    if (listDocument == null)
                    {
                        LogHost.Verbose(() => LogHost.GetLogger().WriteLine(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] {
                            ResourceStrings.ListNotFoundByPathText(), listUrl.AbsoluteUri, serverRelativeListUrl }));

                        // Assumes listPath begins with this web's server-relative URL. For web
                        // "/sites/a" and path "/sites/a/X/Y" the segments are X and Y, and X is
                        // the candidate name. A shorter path makes Substring throw, which the
                        // outer catch logs and turns into null.
                        string[] pathSegments = listPath.Substring(web.ServerRelativeUrl.Length).Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                        string listName = pathSegments.FirstOrDefault();

                        if (string.IsNullOrWhiteSpace(listName))
                        {
                            LogHost.GetLogger().WriteError(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] {
                                ResourceStrings.ListNameMissingText(), listUrl.AbsoluteUri });
                            return null;
                        }

                        // When the first segment is one of the two container segment names, the
                        // list name is the next segment; without a next segment the lookup ends
                        // with an error.
                        if (listName.Equals(ResourceStrings.ListsSegment(), StringComparison.InvariantCultureIgnoreCase) ||
                            listName.Equals(ResourceStrings.CatalogsSegment(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (pathSegments.Length >= 2 && !string.IsNullOrWhiteSpace(pathSegments[1]))
                            {
                                listName = pathSegments[1];
                            }
                            else
                            {
                                LogHost.GetLogger().WriteError(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] {
                                    ResourceStrings.ListNameMissingText(), listUrl.AbsoluteUri });
                                return null;
                            }
                        }

                        // The URL-decoded name is kept for the second comparison; EncodeName then
                        // writes characters not allowed in XML names as _xHHHH_, so "My List"
                        // becomes "My_x0020_List", the form entity type names take.
                        string decodedListName = HttpUtility.UrlDecode(listName);
                        listName = XmlConvert.EncodeName(decodedListName);

                        // Reads every list of this web, using its absolute Url; a null result
                        // makes CreateNavigator throw, and the outer catch returns null.
                        XPathDocument listCollection = await siteContext.LoadXmlDocumentAsync(
                            string.Format(ResourceStrings.ListsRestUrlFormat(), web.Url.TrimEnd('/')), CancellationToken.None);

                        XPathNavigator listCollectionNavigator = listCollection.CreateNavigator();
                        XPathNodeIterator listNodes = listCollectionNavigator.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                        // Each entry has its own catch, so an entry that cannot be read is logged
                        // and skipped and the scan continues.
                        foreach (XPathNavigator listNode in listNodes)
                        {
                            try
                            {
                                string entityTypeName = XPathExtensions.GetValueOrEmpty(listNode.SelectSingleNode(ResourceStrings.EntityTypeNameXPath(), SharePointClient.DefaultNamespaces));
                                // Read before the name test, so an entry without a base type node
                                // throws here and is skipped even if its name would match.
                                int baseType = listNode.SelectSingleNode(ResourceStrings.BaseTypeXPath(), SharePointClient.DefaultNamespaces).ValueAsInt;

                                // A direct, case-insensitive match of the encoded name takes this
                                // entry's id and ends the scan.
                                if (string.Equals(listName, entityTypeName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    listIdText = XPathExtensions.GetValueOrEmpty(listNode.SelectSingleNode(ResourceStrings.IdXPath(), SharePointClient.DefaultNamespaces));
                                    break;
                                }

                                // Entries with a base type of 1 are only matched by the direct
                                // comparison above; the title derivation runs only for other
                                // entries.
                                if (baseType != 1)
                                {
                                    string listTitle = string.Empty;
                                    string separator = ResourceStrings.ListSeparator();

                                    // When the entity type name ends with the list suffix, the
                                    // final four characters are removed; otherwise the text after
                                    // the last separator is used. A name with neither leaves
                                    // listTitle empty and the entry unmatched.
                                    if (entityTypeName.EndsWith(ResourceStrings.ListSuffix(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        listTitle = entityTypeName.Remove(entityTypeName.Length - 4);
                                    }
                                    else if (entityTypeName.IndexOf(separator) > -1)
                                    {
                                        int separatorIndex = entityTypeName.LastIndexOf(separator);
                                        listTitle = entityTypeName.Substring(separatorIndex + separator.Length);
                                    }

                                    if (!string.IsNullOrWhiteSpace(listTitle))
                                    {
                                        // DecodeName turns _xHHHH_ sequences back into characters,
                                        // so the title can be compared with the decoded list name.
                                        string decodedListTitle = XmlConvert.DecodeName(listTitle);

                                        // Matches either the encoded forms or the decoded forms,
                                        // both ignoring case; the first matching entry wins.
                                        if (string.Equals(listName, listTitle, StringComparison.InvariantCultureIgnoreCase) ||
                                            string.Equals(decodedListName, decodedListTitle, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            listIdText = XPathExtensions.GetValueOrEmpty(listNode.SelectSingleNode(ResourceStrings.IdXPath(), SharePointClient.DefaultNamespaces));
                                            break;
                                        }
                                    }
                                }
                            }
                            catch (Exception exception)
                            {
                                LogHost.GetLogger().WriteError(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] {
                                    ResourceStrings.ListEntryParseErrorText(), exception.Message, listNode.OuterXml });
                            }
                        }
                    }
                    else
                    {
                        // The direct response has a single properties node; if it is missing, the
                        // next line throws and the outer catch returns null.
                        XPathNavigator listNavigator = listDocument.CreateNavigator();
                        XPathNavigator propertiesNavigator = listNavigator.SelectSingleNode(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);
                        listIdText = XPathExtensions.GetValueOrEmpty(propertiesNavigator.SelectSingleNode(ResourceStrings.ListIdXPath(), SharePointClient.DefaultNamespaces));
                    }

                    // An empty id, from a failed match or an empty node, falls through to return
                    // null with no error log.
                    if (!string.IsNullOrWhiteSpace(listIdText))
                    {
                        LogHost.Verbose(() => LogHost.GetLogger().WriteLine(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] {
                            ResourceStrings.ListIdFoundText(), listUrl.AbsoluteUri, listIdText }));

                        // new Guid throws FormatException on text that is not a GUID; the outer
                        // catch logs it and null is returned.
                        ContentScanner list = new ContentScanner(siteContext, web, new Guid(listIdText));
                        // The list is mounted before it is handed back, so callers get a loaded
                        // list or, if mounting throws, null.
                        await list.Mount().ConfigureAwait(false);

                        return list;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(listId, ResourceStrings.RestWebSource(), ResourceStrings.ListByUrlMessage(), new[] { listUrl.AbsoluteUri, exception.Message });
                }

                return null;
            }

            /// <summary>
            /// The web has unique permissions when the first ancestor with unique permissions is
            /// the web itself, so that ancestor's id is compared with this web's id. It needs
            /// serverRelativeUrl and id to be loaded. Any failure is logged and returns false, the
            /// same result as inherited permissions.
            /// </summary>
            protected override async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                try
                {
                    XPathDocument webDocument = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.FirstUniqueAncestorUrlFormat(), serverRelativeUrl.TrimEnd('/')), CancellationToken.None);

                    XPathNavigator webNavigator = webDocument.CreateNavigator();

                    Guid ancestorId = new Guid(webNavigator.SelectSingleNode(ResourceStrings.FirstUniqueAncestorIdXPath(), SharePointClient.DefaultNamespaces).Value);

                    return ancestorId == id;
                }
                catch (Exception exception)
                {
                    // Each failure is logged under a new random id, not the web's id.
                    LogHost.GetLogger().WriteError(Guid.NewGuid(), ResourceStrings.RestWebSource(), ResourceStrings.UniquePermissionsError(), new[] {
                        exception.Message });
                }

                return false;
            }

            /// <summary>
            /// Reads the name of the web's regional time zone; a failure returns an empty string,
            /// not null.
            /// </summary>
            protected override async Task<string> GetTimeZoneDescriptionAsync()
            {
                try
                {
                    string timeZoneUrl = string.Format(ResourceStrings.RegionalSettingsTimeZoneUrlFormat(), serverRelativeUrl.TrimEnd('/'));

                    XPathDocument timeZoneDocument = await siteContext.LoadXmlDocumentAsync(timeZoneUrl, CancellationToken.None);

                    XPathNavigator propertiesNavigator = timeZoneDocument.CreateNavigator().SelectSingleNode(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    return XPathExtensions.GetValueOrEmpty(propertiesNavigator.SelectSingleNode(ResourceStrings.NameXPath(), SharePointClient.DefaultNamespaces));
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(id, ResourceStrings.RestWebSource(), ResourceStrings.TimeZoneDescriptionError(), new[] { exception.Message });
                }

                return string.Empty;
            }

            /// <summary>
            /// Tries two names against the machine's time zones: the description as it came back,
            /// and a copy with one fixed substring replaced; either can match, ignoring case. No
            /// match gives null, and so does any failure, which is logged.
            /// </summary>
            protected override async Task<TimeZoneInfo> GetTimeZoneInfoAsync()
            {
                TimeZoneInfo timeZoneInfo = null;

                try
                {
                    // Reuses timeZoneDescriptionLazy, so the description is fetched only through
                    // that lazy.
                    string alternateDisplayName = await timeZoneDescriptionLazy.Value;
                    string displayName = alternateDisplayName.Replace(ResourceStrings.TimeZoneDisplayNameSearch(), ResourceStrings.TimeZoneDisplayNameReplacement());

                    timeZoneInfo = TimeZoneInfo.GetSystemTimeZones().FirstOrDefault(zone =>
                        zone.DisplayName.Equals(displayName, StringComparison.InvariantCultureIgnoreCase) ||
                        zone.DisplayName.Equals(alternateDisplayName, StringComparison.InvariantCultureIgnoreCase));
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(id, ResourceStrings.RestWebSource(), ResourceStrings.TimeZoneInfoError(), new[] { exception.Message });
                }

                return timeZoneInfo;
            }

            /// <summary>
            /// Returns 0 when the locale node is missing or when the request fails; only the
            /// failure is logged.
            /// </summary>
            protected override async Task<int> GetLocaleIdAsync()
            {
                try
                {
                    XPathDocument localeDocument = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.LocaleIdUrlFormat(), serverRelativeUrl.TrimEnd('/')), CancellationToken.None);

                    XPathNavigator localeNavigator = localeDocument.CreateNavigator();

                    int localeId = 0;

                    if (localeNavigator.SelectSingleNode(ResourceStrings.LocaleIdXPath(), SharePointClient.DefaultNamespaces) != null)
                        localeId = localeNavigator.SelectSingleNode(ResourceStrings.LocaleIdXPath(), SharePointClient.DefaultNamespaces).ValueAsInt;

                    return localeId;
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebSource(), ResourceStrings.LocaleIdError(), new[] { exception.Message });
                }

                return 0;
            }

            /// <summary>
            /// Reads the web's fields from one properties node, in order, inside one try. An
            /// exception at any step stops the rest: fields already assigned keep their new values
            /// and later ones keep their old ones. Name is the one field not passed through
            /// RequireNavigator.
            /// </summary>
            public void LoadProperties(XPathNavigator propertiesNavigator)
            {
                try
                {
                    // new Guid throws on empty or malformed text, so a bad id leaves every later
                    // field unset for this call.
                    id = new Guid(XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.IdXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.IdName())));

                    url = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.UrlXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.UrlName()));

                    serverRelativeUrl = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.ServerRelativeUrlXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.ServerRelativeUrlName()));

                    title = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.TitleXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.TitleName()));

                    name = XPathExtensions.GetValueOrEmpty(propertiesNavigator.SelectSingleNode(ResourceStrings.NameXPath(), SharePointClient.DefaultNamespaces));

                    description = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.DescriptionXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.DescriptionName()));

                    template = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.WebTemplateXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.WebTemplateName()));

                    // ValueAsDateTime parses the node as an XML date-time and throws on text it
                    // cannot convert.
                    lastModified = XPathExtensions.RequireNavigator(propertiesNavigator.SelectSingleNode(ResourceStrings.LastModifiedXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.LastModifiedName()).ValueAsDateTime;
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebSource(), ResourceStrings.LoadPropertiesError(), new[] { exception.Message });
                }
            }

            /// <summary>
            /// Builds one child web per properties node, each with this web as its parent; a null
            /// response yields an empty list. If a child constructor throws, the loop stops and the
            /// children added so far are returned.
            /// </summary>
            protected internal override async Task<IEnumerable<SharePointWeb>> GetSubWebsAsync()
            {
                List<SharePointWeb> subWebs = new List<SharePointWeb>();

                try
                {
                    XPathDocument webs = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.SubWebsUrlFormat(), serverRelativeUrl.TrimEnd('/')), CancellationToken.None);

                    XPathNavigator webNavigator = webs?.CreateNavigator();
                    XPathNodeIterator webNodes = webNavigator?.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    if (webNodes != null)
                        foreach (XPathNavigator webNode in webNodes)
                        {
                            subWebs.Add(new SharePointWeb(siteContext, web, webNode));
                        }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebSource(), ResourceStrings.RetrievingWebsError(), new[] { exception.Message });
                }

                return subWebs.AsEnumerable();
            }

            /// <summary>
            /// Builds one ContentScanner per properties node in the web's list collection; a null
            /// response gives an empty list and a failure keeps the lists added before it.
            /// </summary>
            protected internal override async Task<IEnumerable<ContentScanner>> GetListsAsync()
            {
                List<ContentScanner> lists = new List<ContentScanner>();

                try
                {
                    XPathDocument listCollection = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.ListsUrlFormat(), serverRelativeUrl.TrimEnd('/')), CancellationToken.None);

                    XPathNavigator listCollectionNavigator = listCollection?.CreateNavigator();
                    XPathNodeIterator listsCollectionNodes = listCollectionNavigator?.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    if (listsCollectionNodes != null)
                        foreach (XPathNavigator list in listsCollectionNodes)
                        {
                            lists.Add(new ContentScanner(siteContext, web, list));
                        }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebSource(), ResourceStrings.RetrievingListsError(), new[] { exception.Message });
                }

                return lists.AsEnumerable();
            }

            /// <summary>
            /// A null response is not checked for, so CreateNavigator throws and the outer catch
            /// returns an empty list. A template that fails to parse is logged and skipped.
            /// </summary>
            protected override async Task<List<ListTemplate>> GetListTemplatesAsync()
            {
                List<ListTemplate> listTemplates = new List<ListTemplate>();

                try
                {
                    string listTemplatesUrl = string.Format(ResourceStrings.ListTemplatesUrlFormat(), serverRelativeUrl.TrimEnd('/'));

                    XPathDocument listTemplateCollection = await siteContext.LoadXmlDocumentAsync(listTemplatesUrl, CancellationToken.None);

                    XPathNavigator listTemplateNavigator = listTemplateCollection.CreateNavigator();
                    XPathNodeIterator listTemplateNodes = listTemplateNavigator.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator listTemplateNode in listTemplateNodes)
                    {
                        try
                        {
                            listTemplates.Add(new ListTemplate(listTemplateNode));
                        }
                        catch (Exception exception)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebContentSource(), ResourceStrings.ListTemplateError(), new[] { exception.Message });
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebContentSource(), ResourceStrings.ListTemplatesError(), new[] { exception.Message });
                }

                return listTemplates;
            }

            /// <summary>
            /// The raw XML is stored before any content type is parsed. A content type that fails
            /// is logged and skipped; a failed request returns the empty list.
            /// </summary>
            protected override async Task<List<ContentType>> GetContentTypesAsync()
            {
                List<ContentType> contentTypes = new List<ContentType>();

                try
                {
                    XPathDocument contentTypeCollection = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.ContentTypesUrlFormat(), web.ServerRelativeUrl.TrimEnd('/')), CancellationToken.None);

                    XPathNavigator contentTypeCollectionNavigator = contentTypeCollection.CreateNavigator();
                    _contentTypeSchemaXml = contentTypeCollectionNavigator.OuterXml;

                    XPathNodeIterator contentTypeCollectionNodes = contentTypeCollectionNavigator.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    foreach (XPathNavigator item in contentTypeCollectionNodes)
                    {
                        try
                        {
                            contentTypes.Add(new ContentType(web, item));
                        }
                        catch (Exception exception)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebContentSource(), ResourceStrings.RetrievingContentTypesError(), new[] { exception.Message });
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.RestWebContentSource(), ResourceStrings.RetrievingContentTypesError(), new[] { exception.Message });
                }

                return contentTypes;
            }

            /// <summary>
            /// Each field node is parsed in its own try, so one bad field is logged and the rest
            /// are still returned; the raw XML is stored before parsing starts.
            /// </summary>
            protected override async Task<List<FieldDefinition>> GetFieldsAsync()
            {
                List<FieldDefinition> fields = new List<FieldDefinition>();

                try
                {
                    XPathDocument fieldDocument = await siteContext.LoadXmlDocumentAsync(
                        string.Format(ResourceStrings.FieldsUrlFormat(), web.ServerRelativeUrl.TrimEnd('/')), CancellationToken.None).ConfigureAwait(false);

                    XPathNavigator fieldNavigator = fieldDocument.CreateNavigator();
                    _fieldsSchemaXml = fieldNavigator.OuterXml;

                    XPathNodeIterator fieldNodes = fieldNavigator.Select(ResourceStrings.PropertiesXPath(), SharePointClient.DefaultNamespaces);

                    while (fieldNodes.MoveNext())
                    {
                        try
                        {
                            FieldDefinition field = new FieldDefinition(siteContext, web, fieldNodes.Current);
                            fields.Add(field);

                            LogHost.Verbose(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.RestWebFieldsSource(), ResourceStrings.RetrievingFieldsMessage(), new[] { field.ToString() }));
                        }
                        catch (Exception exception)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.RestWebFieldsSource(), ResourceStrings.RetrievingFieldsMessage(), new[] { exception.Message });
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.RestWebFieldsSource(), ResourceStrings.RetrievingFieldsMessage(), new[] { exception.Message });
                }

                return fields;
            }

            /// <summary>
            /// Has no catch, so a failed request or a null response faults the task that
            /// RoleAssignmentsSchemaXml returns.
            /// </summary>
            protected override async Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                XPathDocument roles = await siteContext.LoadXmlDocumentAsync(
                    string.Format(ResourceStrings.RoleAssignmentsUrlFormat(), web.ServerRelativeUrl.TrimEnd('/')), CancellationToken.None).ConfigureAwait(false);

                XPathNavigator roleNavigator = roles.CreateNavigator();

                return roleNavigator.OuterXml;
            }
        }

        /// <summary>
        /// SOAP backend: each call opens a service proxy whose Url is the web URL plus a service
        /// path, and disposes it when done. Web metadata from the SiteData service is loaded once
        /// through webMetadataLazy and then shared by unique permissions, locale and the id
        /// fallback in MountAsync.
        /// </summary>
        private sealed class SoapWebProvider : WebProvider, IPropertyLoader<XmlElement>, ITimeZoneLoader
        {
            /// <summary>
            /// Set only by LoadWebMetadataAsync, and read only after webMetadataLazy has returned
            /// true.
            /// </summary>
            private WebMetadata webMetadata;
            /// <summary>
            /// True when metadata was loaded; false after any failure, in which case webMetadata
            /// has not been set by it.
            /// </summary>
            private readonly LazyTask<bool> webMetadataLazy;
            /// <summary>
            /// Minutes that cancel a zone's UTC offset: GetTimeZoneInfo looks for offset + bias =
            /// 0, so a bias of -60 selects a zone at UTC+01:00.
            /// </summary>
            private int timeZoneBias = 0;
            /// <summary>
            /// Tells a loaded bias of 0 apart from the initial 0, which GetTimeZoneInfo treats
            /// differently.
            /// </summary>
            private bool timeZoneBiasLoaded;

            /// <summary>
            /// Assigned after the base constructor, but none of the base lazies has run yet, so it
            /// is in place before any fetch can await it.
            /// </summary>
            internal SoapWebProvider(SharePointWeb web) : base(web)
            {
                webMetadataLazy = new LazyTask<bool>(() => LoadWebMetadataAsync(), LazyThreadSafetyMode.PublicationOnly);
            }

            public void LoadProperties(XmlElement document)
            {
                if (document.HasAttribute(ResourceStrings.IdAttribute()))
                {
                    id = new Guid(document.Attributes[ResourceStrings.IdAttribute()].Value);
                }
                else
                {
                    id = Guid.Empty;
                }

                title = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.TitleName());
                url = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.UrlName());
                serverRelativeUrl = new Uri(url).AbsolutePath;
            }

            /// <summary>
            /// Unique permissions are the opposite of the metadata's inherited-security flag. When
            /// metadata cannot be loaded, it logs and returns false.
            /// </summary>
            protected override async Task<bool> DoesHaveUniquePermissionsAsync()
            {
                bool metadataLoaded = await webMetadataLazy.Value;

                if (metadataLoaded)
                {
                    return !webMetadata._webMetadata.InheritedSecurity;
                }

                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.PermissionNotUniqueError(), new[]
                {
                    url,
                    ResourceStrings.SiteDataSourceText()
                });

                return false;
            }

            /// <summary>
            /// Uses the metadata language as the locale id; when metadata fails it logs and returns
            /// the fixed value 1033, not the 0 that the REST provider returns.
            /// </summary>
            protected override async Task<int> GetLocaleIdAsync()
            {
                bool metadataLoaded = await webMetadataLazy.Value;

                if (metadataLoaded)
                {
                    return (int)webMetadata._webMetadata.Language;
                }

                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.LocaleIdEmptyError(), new[]
                {
                    url,
                    ResourceStrings.SiteDataSourceLocaleText()
                });

                return 1033;
            }

            /// <summary>
            /// Resolves the list id through the Webs service on version families above 1 and
            /// through SiteData otherwise, then builds and mounts the list. Only SoapException is
            /// caught at this level; other exceptions, such as a null webUrl, reach the caller.
            /// Parse and mount failures are caught in the inner blocks and give null.
            /// </summary>
            protected internal override async Task<ContentScanner> GetListByUrlAsync(Uri listUrl)
            {
                try
                {
                    if ((int)siteContext.VersionFamily > 1)
                    {
                        using (Pelvera.SharePoint.Core.WebManagement.Webs websService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                        {
                            websService.Url = string.Concat(web.webUrl.AbsoluteUri.TrimEnd('/'), ResourceStrings.WebsServicePath());

                            XmlNode objectNode = await WebsHelper.GetObjectIdFromUrlAsync(websService, listUrl);

                            if (objectNode != null)
                            {
                                string listId = null;

                                try
                                {
                                    // A missing list-id attribute leaves listId null; TryParse
                                    // then fails and the method ends with null.
                                    if (objectNode.Attributes[ResourceStrings.ListIdAttribute()] != null)
                                        listId = objectNode.Attributes[ResourceStrings.ListIdAttribute()].Value;

                                    Guid parsedListId = Guid.Empty;

                                    // TryParse checks the text first, so the new Guid below only
                                    // parses text already known to be valid.
                                    if (Guid.TryParse(listId, out parsedListId))
                                    {
                                        ContentScanner list = new ContentScanner(siteContext, web, new Guid(listId));
                                        await list.Mount().ConfigureAwait(false);

                                        return list;
                                    }
                                }
                                catch (Exception exception)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.ListIdFromUrlError(), new[] { exception.Message });
                                }
                            }
                        }
                    }
                    else
                    {
                        using (SiteData siteDataService = new SiteData(siteContext))
                        {
                            siteDataService.Url = string.Concat(web.webUrl.AbsoluteUri.TrimEnd('/'), ResourceStrings.SiteDataServicePath());

                            // The SiteData path takes the list's absolute URL as a string instead
                            // of the Uri.
                            string listId = await SiteDataHelper.GetListIdFromUrlAsync(siteDataService, listUrl.AbsoluteUri);

                            if (!string.IsNullOrWhiteSpace(listId))
                            {
                                try
                                {
                                    Guid parsedListId = Guid.Empty;

                                    if (Guid.TryParse(listId, out parsedListId))
                                    {
                                        ContentScanner list = new ContentScanner(siteContext, web, new Guid(listId));
                                        await list.Mount().ConfigureAwait(false);

                                        return list;
                                    }
                                }
                                catch (Exception exception)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.ListIdFromUrlError(), new[] { exception.Message });
                                }
                            }
                        }
                    }
                }
                catch (SoapException soapException)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.ListByUrlMessage(), new[]
                    {
                        soapException.Detail.InnerText,
                        soapException.Message
                    });
                }

                return null;
            }

            /// <summary>
            /// Derived from the time zone, the reverse of the REST provider, where the zone comes
            /// from the description. Without a zone the local display name is used.
            /// </summary>
            protected override async Task<string> GetTimeZoneDescriptionAsync()
            {
                TimeZoneInfo timeZoneInfo = await timeZoneLazy.Value;

                return timeZoneInfo?.DisplayName ?? TimeZoneInfo.Local.DisplayName;
            }

            /// <summary>
            /// Computed in memory from the loaded bias, with no request, and wrapped in a completed
            /// task.
            /// </summary>
            protected override Task<TimeZoneInfo> GetTimeZoneInfoAsync()
            {
                return Task.FromResult(GetTimeZoneInfo());
            }

            /// <summary>
            /// Throws when webUrl is null, before the try. Otherwise it loads the web's
            /// information, stores its XML as the schema and reads its properties; if no id came
            /// back, the id is taken from the SiteData metadata. Failures are logged, not thrown.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                if (web.webUrl == null) throw new ApplicationException(ResourceStrings.WebUrlEmptyError());

                try
                {
                    using (Pelvera.SharePoint.Core.WebManagement.Webs websService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                    {
                        websService.Url = string.Concat(web.webUrl.AbsoluteUri.TrimEnd('/'), ResourceStrings.WebsServicePath());

                        XmlNode webInformation = await WebsHelper.GetWebInformationAsync(websService, ResourceStrings.WebInformationArgument());

                        // Null when no information came back, which leaves SchemaXml blank and
                        // makes it mount again on the next read.
                        schemaXml = webInformation?.OuterXml;

                        // A node that is not an element becomes null here and LoadProperties
                        // throws; the catch below logs it.
                        if (webInformation != null) LoadProperties(webInformation as XmlElement);
                    }

                    // Runs after LoadProperties so that url is already set, which
                    // LoadWebMetadataAsync needs to build its service URL.
                    if (id.Equals(Guid.Empty))
                    {
                        bool metadataLoaded = await webMetadataLazy.Value;

                        if (metadataLoaded)
                        {
                            // TryParse sets id to Guid.Empty when parsing fails, so a bad WebID
                            // still leaves the empty id and GetFieldsAsync will then throw.
                            if (!Guid.TryParse(webMetadata._webMetadata.WebID, out id))
                                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.MountError(), new[] { url, ResourceStrings.WebIdMissingText() });
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.MountError(), new[] { exception.Message });
                }
            }

            /// <summary>
            /// Builds the SiteData URL from the url field, not webUrl, so properties must be loaded
            /// first; with url still null the call fails here, is logged and returns false.
            /// </summary>
            private async Task<bool> LoadWebMetadataAsync()
            {
                bool metadataLoaded = false;

                try
                {
                    using (SiteData siteDataService = new SiteData(siteContext))
                    {
                        siteDataService.Url = string.Concat(url.TrimEnd('/'), ResourceStrings.SiteDataServicePath());

                        webMetadata = await SiteDataHelper.GetWebMetadataAsync(siteDataService);

                        metadataLoaded = true;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.WebMetadataError(), new[] { exception.Message });
                }

                return metadataLoaded;
            }

            /// <summary>
            /// Each child of the response becomes a sub-web built from its element, with this web
            /// as parent. A child that is not an element turns into null and throws in
            /// LoadProperties, which stops the loop and keeps the webs added so far.
            /// </summary>
            protected internal override async Task<IEnumerable<SharePointWeb>> GetSubWebsAsync()
            {
                List<SharePointWeb> subWebCollection = new List<SharePointWeb>();

                try
                {
                    using (Pelvera.SharePoint.Core.WebManagement.Webs websService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                    {
                        websService.Url = string.Concat(url.TrimEnd('/'), ResourceStrings.WebsServicePath());

                        XmlNode webInformation = await WebsHelper.GetAllWebInformationAsync(websService);

                        foreach (XmlNode webNode in webInformation.ChildNodes)
                        {
                            subWebCollection.Add(new SharePointWeb(siteContext, web, webNode as XmlElement));
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.RetrievingWebsError(), new[]
                    {
                        exception.Message
                    });
                }

                return subWebCollection.AsEnumerable();
            }

            /// <summary>
            /// Each child node becomes a ContentScanner built from its element; a failure stops the
            /// loop and returns the lists added so far.
            /// </summary>
            protected internal override async Task<IEnumerable<ContentScanner>> GetListsAsync()
            {
                List<ContentScanner> listCollection = new List<ContentScanner>();

                try
                {
                    using (Pelvera.SharePoint.Core.ListManagement.Lists listService = new Pelvera.SharePoint.Core.ListManagement.Lists(siteContext))
                    {
                        listService.Url = string.Concat(url.TrimEnd('/'), ResourceStrings.ListsServicePath());

                        XmlNode listCollectionInformation = await ListsHelper.GetAllListInformationAsync(listService);

                        foreach (object listNode in listCollectionInformation.ChildNodes)
                        {
                            listCollection.Add(new ContentScanner(siteContext, web, listNode as XmlElement));
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.RetrievingWebsError(), new[]
                    {
                        exception.Message
                    });
                }

                return listCollection.AsEnumerable();
            }

            /// <summary>
            /// Reads the bias from the node's text. int.TryParse returns false for null or
            /// non-numeric text, so a missing node falls back to the negated local base offset: on
            /// a UTC+01:00 machine the bias becomes -60. The flag is set either way.
            /// </summary>
            public void LoadTimeZoneInfo(XmlNode node)
            {
                XmlNode biasNode = node.SelectSingleNode(ResourceStrings.TimeZoneBiasXPath());

                if (!int.TryParse(biasNode?.InnerText, out timeZoneBias))
                    timeZoneBias = -(int)TimeZoneInfo.Local.BaseUtcOffset.TotalMinutes;

                timeZoneBiasLoaded = true;
            }

            /// <summary>
            /// Maps the bias to a system time zone by base offset only, so daylight-saving rules
            /// play no part.
            /// </summary>
            private TimeZoneInfo GetTimeZoneInfo()
            {
                // A loaded bias of 0 returns UTC. Before any bias is loaded, the local zone is
                // returned.
                if (timeZoneBias == 0) return timeZoneBiasLoaded ? TimeZoneInfo.Utc : TimeZoneInfo.Local;

                // Takes the first zone whose base offset cancels the bias; a bias of -330 selects
                // a zone at UTC+05:30. When several zones share an offset, the first in the list
                // wins; when none matches, the local zone is returned.
                TimeZoneInfo timeZoneInfo = TimeZoneInfo.GetSystemTimeZones().FirstOrDefault(zone => zone.BaseUtcOffset.TotalMinutes + timeZoneBias == 0d);

                return timeZoneInfo ?? TimeZoneInfo.Local;
            }

            /// <summary>
            /// SOAP has no list template fetch, so reading ListTemplates on a SOAP web ends in
            /// NotSupportedException.
            /// </summary>
            protected override Task<List<ListTemplate>> GetListTemplatesAsync()
            {
                throw new NotSupportedException();
            }

            /// <summary>
            /// Fetches the web's content type list, then makes one more service call per entry to
            /// get that content type's full definition by its ID attribute. Iterating with an
            /// XmlElement loop variable casts every child, so a child that is not an element
            /// throws. Any failure stops the loop and returns the content types gathered so far.
            /// </summary>
            protected override async Task<List<ContentType>> GetContentTypesAsync()
            {
                List<ContentType> contentTypeInformation = new List<ContentType>();

                try
                {
                    using (Pelvera.SharePoint.Core.WebManagement.Webs websService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                    {
                        websService.Url = string.Concat(url.TrimEnd('/'), ResourceStrings.WebsServicePath());

                        XmlNode contentTypeCollection = await WebsHelper.GetWebContentTypesAsync(websService);
                        _contentTypeSchemaXml = contentTypeCollection.OuterXml;

                        foreach (XmlElement contentTypeNode in contentTypeCollection)
                        {
                            using (Pelvera.SharePoint.Core.WebManagement.Webs contentTypeService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                            {
                                // A separate proxy is created for each content type, with its URL
                                // built from the web's absolute Url.
                                contentTypeService.Url = string.Format(ResourceStrings.WebsServiceUrlFormat(), web.Url.TrimEnd('/'));

                                XmlNode webContentType = await WebsHelper.GetWebContentTypeAsync(contentTypeService, contentTypeNode.Attributes[ResourceStrings.IdName()].Value);
                                ContentType contentType = new ContentType(web, webContentType as XmlElement);
                                contentTypeInformation.Add(contentType);
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebSource(), ResourceStrings.RetrievingContentTypesError(), new[]
                    {
                        exception.Message
                    });
                }

                return contentTypeInformation;
            }

            protected override async Task<List<FieldDefinition>> GetFieldsAsync()
            {
                List<FieldDefinition> fieldInformation = new List<FieldDefinition>();

                // Thrown outside the try, so it faults the task that Fields returns; a web built
                // from an element without an ID attribute needs LoadAsync to fill id before its
                // fields are read.
                if (id.Equals(Guid.Empty)) throw new ApplicationException(ResourceStrings.WebIdEmptyError());

                try
                {
                    using (Pelvera.SharePoint.Core.WebManagement.Webs websService = new Pelvera.SharePoint.Core.WebManagement.Webs(siteContext))
                    {
                        websService.Url = string.Concat(web.Url.TrimEnd('/'), ResourceStrings.WebsServicePath());

                        XmlNode fields = await WebsHelper.GetWebFieldsAsync(websService);
                        _fieldsSchemaXml = fields.OuterXml;

                        // Every child is cast to XmlElement, so a child that is not an element
                        // throws and ends the loop; the fields added so far are returned.
                        foreach (XmlElement fieldNode in fields.ChildNodes)
                        {
                            FieldDefinition field = new FieldDefinition(siteContext, web, fieldNode);
                            fieldInformation.Add(field);
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapWebFieldsSource(), ResourceStrings.RetrievingWebFieldsError(), new[]
                    {
                        exception.Message
                    });
                }

                return fieldInformation;
            }

            /// <summary>
            /// Role assignment schema is not available through SOAP, so reading
            /// RoleAssignmentsSchemaXml on a SOAP web throws NotSupportedException.
            /// </summary>
            protected override Task<string> GetRoleAssignmentsSchemaXmlAsync()
            {
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Read-only values of one list template, built only by the REST provider from a properties
        /// node.
        /// </summary>
        public class ListTemplate
        {
            public readonly string name;
            public readonly string displayName;
            public readonly string description;
            public readonly int listType;
            public readonly string featureId;
            public readonly bool isHidden;
            public readonly bool isEnabled;
            public readonly string category;
            public readonly bool isCustom;
            public readonly int version;
            public readonly bool isDefault;
            public readonly bool isCatalog;

            /// <summary>
            /// Fails on the first node that cannot be read or converted, with ValueAsInt and
            /// ValueAsBoolean throwing on text they cannot parse; the REST list template fetch logs
            /// that template and skips it.
            /// </summary>
            internal ListTemplate(XPathNavigator navigator)
            {
                name = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.NameXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.TemplateNameName()));
                displayName = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.DisplayNameXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.DisplayNameName()));
                description = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.TemplateDescriptionXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.TemplateDescriptionName()));
                listType = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.BaseTypeXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.BaseTypeName()).ValueAsInt;
                version = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.VersionXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.VersionName()).ValueAsInt;
                featureId = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.FeatureIdXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.FeatureIdName()));
                isHidden = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.HiddenXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.HiddenName()).ValueAsBoolean;
                isDefault = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.IsDefaultXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.IsDefaultName()).ValueAsBoolean;
                isCatalog = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.IsCatalogXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.IsCatalogName()).ValueAsBoolean;
                isEnabled = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.IsEnabledXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.IsEnabledName()).ValueAsBoolean;
                isCustom = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.IsCustomXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.IsCustomName()).ValueAsBoolean;
                category = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.CategoryXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.CategoryName()));
            }
        }

        /// <summary>
        /// Lets a constructor load properties from whichever node type its provider reads: the REST
        /// provider loads from XPathNavigator and the SOAP provider from XmlElement. The
        /// constructors use a plain cast with "as", so the node type has to match the provider.
        /// </summary>
        private interface IPropertyLoader<T> where T : class
        {
            void LoadProperties(T document);
        }

        /// <summary>
        /// Features that IsFeatureSupported checks against the client's version family.
        /// </summary>
        public enum FeatureSupported
        {
            GetListByUrl,
            ServerRelativePath
        }

        /// <summary>
        /// Implemented only by the SOAP provider, to take the time zone bias from a node; on a REST
        /// web LoadTimeZoneInfo does nothing.
        /// </summary>
        private interface ITimeZoneLoader
        {
            void LoadTimeZoneInfo(XmlNode node);
        }
    }
}
