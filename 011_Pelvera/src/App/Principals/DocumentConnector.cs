/*
 * Wraps one SharePoint document or list item and serves its properties through a cache object
 * chosen from the client's API handler type: REST gets DocumentContext, and any other type gets
 * SoapDocumentContext. Each internal constructor first chains to the private one, which builds the
 * cache, and then records the owning library and web. Two constructors feed an XML payload to the
 * cache's loader. Plain properties read fields that loading fills in. Task properties hand out
 * lazily started queries that are shared across callers, while some members start a new query on
 * every access. CacheBase holds the parsing helpers, the lazy tasks wired to per-protocol abstract
 * methods, and a CSOM read of sharing links.
 */
using App.Helpers;
using Pelvera.SharePoint.Core.Utilities;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class DocumentConnector
    {
        /// <summary>
        /// Created once in the private constructor and never replaced, so every property and method
        /// delegates to the same protocol-specific instance.
        /// </summary>
        readonly DocumentConnector.CacheBase cache;
        readonly SharePointClient client;
        readonly ContentScanner library;
        readonly SharePointWeb web;
        string label = string.Empty;

        #region Private Methods

        /// <summary>
        /// Every public entry goes through this constructor by chaining, so the cache always exists
        /// before the chained constructor body runs. Only WebApiHandlerType.Rest selects
        /// DocumentContext; every other handler type falls to the SOAP cache.
        /// </summary>
        private DocumentConnector(SharePointClient connector)
        {
            client = connector;
            if (client.ApiHandlerType2 == WebApiHandlerType.Rest)
                cache = new DocumentContext(this);
            else
                cache = new SoapDocumentContext(this);
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Takes the item identifier directly instead of parsing XML; nothing is loaded here, so
        /// the other fields stay at their defaults until the cache fills them on demand.
        /// </summary>
        internal DocumentConnector(ContentScanner libraryInternals, string folderResponsePayload) : this(libraryInternals.Context)
        {
            // The string becomes the value returned by Id, which GetSharingLinks later passes to
            // List.GetItemById.
            cache.fileTitle = folderResponsePayload;

            this.library = libraryInternals;
            web = library.ApiHandler;
        }

        /// <summary>
        /// Library and web are assigned before LoadProperties runs, so anything the load reads
        /// through Source.Library or Source.Web, such as the locale lookup in TryParseDate, is
        /// already set.
        /// </summary>
        internal DocumentConnector(ContentScanner libraryInternals, XPathNavigator itemEnumeratorXPath) : this(libraryInternals.Context)
        {
            this.library = libraryInternals;
            web = libraryInternals.ApiHandler;
            // The cast requires the cache built for this client's handler type to implement
            // ICacheSource<XPathNavigator>; otherwise it throws InvalidCastException.
            ICacheSource<XPathNavigator> provider = (ICacheSource<XPathNavigator>)cache;
            provider.LoadProperties(itemEnumeratorXPath);
        }

        /// <summary>
        /// Same order as the XPathNavigator overload: library and web are set before loading, and
        /// the cache must implement ICacheSource&lt;XmlNode&gt; for the cast to succeed.
        /// </summary>
        internal DocumentConnector(ContentScanner libraryInternals, XmlNode itemCursorXPath) : this(libraryInternals.Context)
        {
            this.library = libraryInternals;
            web = libraryInternals.ApiHandler;
            ICacheSource<XmlNode> provider = (ICacheSource<XmlNode>)cache;
            provider.LoadProperties(itemCursorXPath);
        }

        #region Public Static Methods

        /// <summary>
        /// Treats the text before the first dot as a count of 512-unit blocks and adds the text
        /// after it as a plain number. For example, "3.100" gives 3 * 512 + 100 = 1636. Parts after
        /// a second dot are ignored. Empty or whitespace input is logged and yields 0. A
        /// non-numeric part makes Convert.ToInt64 throw, which is caught and logged, and 0 is
        /// returned because result is only assigned after both parts parse.
        /// </summary>
        public static double ParseSize(string value)
        {
            double result = 0;
            try
            {
                if (string.IsNullOrWhiteSpace(value))
                {
                    Diagnostics2.LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ModuleName(), ResourceStrings.ParseSizeError(), ResourceStrings.EmptySizeValue());
                    return result;
                }

                string[] parts = value.Split('.');
                double previousFileSize = 0;
                double currnetFileSize = 0;
                if (parts[0] != null)
                    previousFileSize = Convert.ToInt64(parts[0]);
                if (parts.Length > 1)
                    currnetFileSize = Convert.ToInt64(parts[1]);
                result = (previousFileSize * 512) + currnetFileSize;
            }
            catch (Exception ex)
            {
                Diagnostics2.LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ModuleName(), ResourceStrings.ParseSizeError(), ex.Message);
            }
            return result;
        }
        #endregion

        #endregion

        #region Public Methods
        /// <summary>
        /// Only CopyToStream can report true, and only when the client uses the REST handler. Every
        /// other feature reports false.
        /// </summary>
        public bool SupportsFeature(FeatureSupported feature)
        {
            if (feature == FeatureSupported.CopyToStream)
                return client.ApiHandlerType2 == WebApiHandlerType.Rest;
            return false;
        }

        #endregion

        #region Properties

        #region Public Properties

        /// <summary>
        /// Each Task property returns the same task object on every read, so the first reader
        /// starts the query and later readers await its cached result. Under PublicationOnly,
        /// concurrent first reads may each run the factory, but only one result is kept.
        /// </summary>
        public Task<string> RoleAssignmentsSchemaXml { get { return cache.lazyRoleAssignmentsSchemaXml.Value; } }
        /// <summary>
        /// Comes from fileTitle. The string constructor sets it directly; for the XML constructors
        /// it holds whatever the cache's loader assigns.
        /// </summary>
        public string Id { get { return cache.fileTitle; } }
        public Task<string> ResolvedServerRelativeUrl { get { return cache.lazyServerRelativeUrl.Value; } }
        public Task<string> FileName { get { return cache.lazyFileName.Value; } }
        public Task<long> Size { get { return cache.lazySize.Value; } }
        public Task<Guid> UniqueId { get { return cache.lazyUniqueId.Value; } }
        public Task<IList<FileVersion>> Versions { get { return cache.lazyVersions.Value; } }
        public Task<IList<RemoteFile>> Attachments { get { return cache.lazyAttachments.Value; } }
        /// <summary>
        /// This and the other plain string and bool properties below read cache fields without any
        /// query. They hold null, empty or false until the cache's loading fills them.
        /// </summary>
        public string ModifiedBy
        {
            get
            {
                return cache.modifiedBy;
            }
        }

        public string Modified
        {
            get
            {
                return cache.modifiedDate;
            }
        }

        public string CheckedOutBy
        {
            get
            {
                return cache.checkedOutBy;
            }
        }

        public string OwnerName
        {
            get
            {
                return cache.ownerName;
            }
        }

        public bool IsPublished
        {
            get
            {
                return cache.isPublished;
            }
        }

        public string ContentTypeName { get { return cache.contentTypeName; } }
        /// <summary>
        /// Resolved on first read from the value of contentTypeName at that moment, not at
        /// construction. See GetPrincipalAsync for the null cases.
        /// </summary>
        public Task<PrincipalInfo> ContentTypeNamePrincipal { get { return cache.lazyContentTypeNamePrincipal.Value; } }
        public string ContentTypeId { get { return cache.contentTypeId; } }
        public Task<PrincipalInfo> ContentTypeIdPrincipal { get { return cache.lazyContentTypeIdPrincipal.Value; } }

        public string CreatedBy
        {
            get
            {
                return cache.createdBy;
            }
        }

        public string CheckoutState
        {
            get
            {
                return cache.checkoutState;
            }
        }

        public string Comments
        {
            get
            {
                return cache.comments;
            }
        }

        public string VersionLabel
        {
            get
            {
                return cache.versionLabel;
            }
        }

        public string AdditionalInfo
        {
            get
            {
                return cache.additionalInfo;
            }
        }

        public bool HasUniquePermissions
        {
            get
            {
                return cache.isUniquePermissions;
            }
        }

        public string ServerRelativeUrl
        {
            get
            {
                return cache.serverRelativeUrl;
            }
        }

        public ContentScanner Library
        {
            get
            {
                return library;
            }
        }

        public SharePointWeb Web
        {
            get
            {
                return web;
            }
        }

        /// <summary>
        /// The same client passed to the private constructor. CacheBase keeps its own reference to
        /// it as Client2.
        /// </summary>
        public SharePointClient Client => client;

        #endregion

        #endregion

        /// <summary>
        /// Delegates straight to the cache on every call; nothing here is cached.
        /// </summary>
        public Task<SiteMetadataLoader> AsFolderAsync()
        {
            return cache.AsFolder();
        }

        /// <summary>
        /// Streams versions to the callback one at a time. Unlike the Versions property, nothing is
        /// collected or cached, and each call runs a new enumeration.
        /// </summary>
        public Task EnumerateVersionsAsync(Func<FileVersion, Task<bool>> action)
        {
            return cache.GetVersionsAsync(action);
        }

        /// <summary>
        /// Uncached: each call queries only the given fields. The Metadata property instead caches
        /// one load made with no field list.
        /// </summary>
        public Task<Dictionary<FieldDefinition, TextPair>> GetMetadataAsync(IList<FieldDefinition> fields)
        {
            return cache.LoadMetadataAsync(fields);
        }

        public Task MountAsync()
        {
            return cache.MountAsync();
        }

        /// <summary>
        /// Pairs with SupportsFeature: CopyToStream is reported as supported only for the REST
        /// handler.
        /// </summary>
        public Task<bool> CopyToStreamAsync(Stream stream)
        {
            return cache.CopyToAsync(stream);
        }

        public Task<Dictionary<FieldDefinition, TextPair>> Metadata { get { return cache.lazyMetadata.Value; } }

        public Task<bool> ResolvedHasUniquePermissions { get { return cache.lazyHasUniquePermissions.Value; } }
        /// <summary>
        /// Not backed by a LazyTask, so every read of this property starts a new call.
        /// </summary>
        public Task<string> UserIdOnGroup
        {
            get
            {
                return cache.GetUserIdOnGroupAsync();
            }
        }

        public string ItemInfo => cache.itemInfo;

        public Task ScanPropertiesAsync(Func<XmlNode, XmlElement, FieldDefinition, Task<bool>> func)
        {
            return cache.ScanPropertiesAsync(func);
        }

        /// <summary>
        /// Like RolesViaAccessToken below, every read calls the cache again rather than returning a
        /// cached task.
        /// </summary>
        public Task<List<SPRoleCache>> RolesViaCsom
        {
            get
            {
                return cache.GetRolesAsyncUsingCsom();
            }
        }

        public Task<List<SPRoleCache>> RolesViaAccessToken
        {
            get
            {
                return cache.GetRolesAsyncUsingAccessTokenAsync();
            }
        }

        #region [Internal Methods]

        /// <summary>
        /// Returns a new dictionary on every call, built from a live CSOM query; on failure it
        /// returns the links gathered so far, usually none.
        /// </summary>
        public Dictionary<string, string> GetSharingLinks()
        {
            return cache.GetSharingLinks();
        }

        #endregion


        private abstract partial class CacheBase
        {
            /// <summary>
            /// Tries three parses in turn: the web's locale, then the current culture, then the
            /// invariant culture. The first two use AdjustToUniversal and AssumeUniversal, so text
            /// without an offset is read as UTC and returned as UTC; the invariant fallback uses
            /// neither style. Any non-empty value that some step parses returns true. Empty or null
            /// returns false with MinValue. A throw, including from the final DateTime.Parse, is
            /// logged and returns false with MinValue.
            /// </summary>
            public bool TryParseDate(string value, out DateTime result)
            {
                try
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        // LocaleId is a Task read with .Result, so this call blocks until the
                        // web's locale is available. CultureInfo(int, false) ignores any user
                        // overrides of that culture.
                        CultureInfo cultureInfo = new CultureInfo(Source.Library.ApiHandler.LocaleId.Result, false);
                        if (!DateTime.TryParse(value, cultureInfo, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result))
                        {
                            if (!DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result))
                            {
                                result = DateTime.Parse(value, CultureInfo.InvariantCulture);
                                if (result == DateTime.MinValue)
                                {
                                    result = Convert.ToDateTime(value, CultureInfo.InvariantCulture);
                                }
                            }
                        }
                        return true;
                    }
                    result = DateTime.MinValue;
                    return false;
                }
                catch (Exception ex)
                {
                    result = DateTime.MinValue;
                    Diagnostics2.LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ModuleName(), ResourceStrings.ParseDateError(), ex.Message, ex.StackTrace);
                    return false;
                }
            }


            #region enumerator methods

            /// <summary>
            /// Yields the whole source three times in a row; for example, [a, b] yields a, b, a, b,
            /// a, b. The source is enumerated again on each pass, so it has to be re-enumerable and
            /// give the same items each time for the passes to match.
            /// </summary>
            internal static IEnumerable<T> Enumerate<T>(IEnumerable<T> source)
            {
                for (int i = 0; i < 3; i++)
                {
                    foreach (T element in source)
                    {
                        yield return element;
                    }
                }
            }

            #endregion

            /// <summary>
            /// Expects a non-null value, because IsQuoted calls StartsWith on it. Unquoted text is
            /// split on ';' with empty pieces dropped, so "x;;y;" gives ["x", "y"].
            /// </summary>
            protected string[] SplitValues(string value)
            {
                if (IsQuoted(value)) return SplitQuotedValues(value);
                return value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
            }

            protected bool IsQuoted(string value)
            {
                return value.StartsWith(ResourceStrings.QuoteMark()) && value.EndsWith(ResourceStrings.QuoteMark());
            }

            /// <summary>
            /// Splits on the quote mark, keeping empty pieces. A piece ending with the separator is
            /// appended through ValueWithSeparatorFormat and carried forward. The next piece
            /// without a trailing separator is appended, and the accumulated text closes one group.
            /// Empty or whitespace groups, such as the empty pieces before the opening quote and
            /// after the closing quote, are dropped. A failure on one piece is logged, and the loop
            /// goes on with the next piece.
            /// </summary>
            protected string[] SplitQuotedValues(string value)
            {
                string result = String.Empty;
                List<string> groups = new List<string>();
                StringBuilder regularJoinedStringValue = new StringBuilder();

                string[] splitValues = value.Split(new[] { ResourceStrings.QuoteMark() }, StringSplitOptions.None);

                foreach (string _currentValue in splitValues)
                {
                    try
                    {
                        if (_currentValue.EndsWith(ResourceStrings.Separator()))
                        {
                            regularJoinedStringValue.AppendFormat(ResourceStrings.ValueWithSeparatorFormat(), _currentValue);
                        }
                        else
                        {
                            regularJoinedStringValue.Append(_currentValue);

                            result = regularJoinedStringValue.ToString();
                            if (!String.IsNullOrWhiteSpace(result))
                                groups.Add(result);

                            //end of joined string
                            regularJoinedStringValue.Clear();
                        }
                    }
                    catch (Exception ex)
                    {
                        Diagnostics2.LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ModuleName(), ResourceStrings.SplitValuesError(), value, ex.Message);
                    }
                }

                // Flushes text still accumulating when the input ends on a piece with a trailing
                // separator; without this, that last group would be lost.
                result = regularJoinedStringValue.ToString();
                if (!String.IsNullOrWhiteSpace(result))
                    groups.Add(result);

                return groups.ToArray();
            }

            #region fields

            /// <summary>
            /// Back reference to the owning connector; the cache reads Library, Web and Id through
            /// it.
            /// </summary>
            protected readonly DocumentConnector Source;
            protected readonly SharePointClient Client2;

            protected internal string createdBy;
            protected internal string fileTitle;
            protected internal string fileName;
            protected internal string serverRelativeUrl;
            protected internal string itemText;

            protected internal readonly LazyTask<string> lazyFileName; //file name
            protected internal readonly LazyTask<long> lazySize; //Size
            protected internal readonly LazyTask<string> lazyServerRelativeUrl; //server relative url
            protected internal readonly LazyTask<Guid> lazyUniqueId; //Unique id
            protected internal readonly LazyTask<IList<FileVersion>> lazyVersions; //versions
            protected internal readonly LazyTask<bool> lazyHasUniquePermissions; //check if it has unique permissions
            protected internal readonly LazyTask<IList<RemoteFile>> lazyAttachments; //attachments
            protected internal readonly LazyTask<Dictionary<FieldDefinition, TextPair>> lazyMetadata; //metadata
            protected internal readonly LazyTask<string> lazyRoleAssignmentsSchemaXml; //RoleAssignment Schema xml
            protected internal readonly LazyTask<PrincipalInfo> lazyContentTypeIdPrincipal;
            protected internal readonly LazyTask<PrincipalInfo> lazyContentTypeNamePrincipal;
            /// <summary>
            /// Supplies lazyRoleAssignmentsSchemaXml, which backs the RoleAssignmentsSchemaXml
            /// property.
            /// </summary>
            protected abstract Task<string> GetRoleAssignmentsSchemaXmlAsync();
            protected internal long fileSize;
            protected internal string itemValue;
            protected internal string contentTypeName;
            protected internal string contentTypeId;
            protected internal string versionLabel;
            protected internal string additionalInfo;
            protected internal string modifiedBy;
            protected internal bool isUniquePermissions;
            protected internal string createdDate;
            protected internal string modifiedDate;
            protected internal string checkedOutBy;
            protected internal string comments;
            protected internal string itemInfo;
            protected internal string checkoutState;
            protected internal string ownerName;
            protected internal bool isPublished;
            protected long counter = 0;

            protected internal Guid uniqueId;

            /// <summary>
            /// Only wires the factories here; no query runs until a lazy task is first read. All of
            /// them use PublicationOnly, so a factory that throws is not cached as a result.
            /// </summary>
            protected CacheBase(DocumentConnector connector)
            {
                Source = connector;
                Client2 = connector.client;

                lazyHasUniquePermissions = new LazyTask<bool>(() => DoesHaveUniquePermissionsAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyFileName = new LazyTask<string>(() => GetFileNameAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazySize = new LazyTask<long>(() => GetFileSizeAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyVersions = new LazyTask<IList<FileVersion>>(() => CollectVersionsAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyServerRelativeUrl = new LazyTask<string>(() => GetServerRelativeUrlAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyUniqueId = new LazyTask<Guid>(() => GetUniqueIdAsync(), LazyThreadSafetyMode.PublicationOnly);

                lazyAttachments = new LazyTask<IList<RemoteFile>>(() => GetAttachmentsAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyMetadata = new LazyTask<Dictionary<FieldDefinition, TextPair>>(() => LoadMetadataAsync(), LazyThreadSafetyMode.PublicationOnly);
                lazyRoleAssignmentsSchemaXml = new LazyTask<string>(() => GetRoleAssignmentsSchemaXmlAsync(), LazyThreadSafetyMode.PublicationOnly);
                // The lambdas read contentTypeId and contentTypeName when first evaluated, so the
                // loader must fill those fields before the principal properties are read.
                lazyContentTypeIdPrincipal = new LazyTask<PrincipalInfo>(() => GetPrincipalAsync(contentTypeId), LazyThreadSafetyMode.PublicationOnly);
                lazyContentTypeNamePrincipal = new LazyTask<PrincipalInfo>(() => GetPrincipalAsync(contentTypeName), LazyThreadSafetyMode.PublicationOnly);
            }


            protected internal abstract Task MountAsync();

            protected internal abstract Task<bool> CopyToAsync(Stream stream);

            protected internal abstract Task<SiteMetadataLoader> AsFolder();

            protected abstract Task<bool> DoesHaveUniquePermissionsAsync();

            protected internal abstract Task<string> GetFileNameAsync();

            protected internal abstract Task<long> GetFileSizeAsync();

            protected internal abstract Task<string> GetServerRelativeUrlAsync();

            protected internal abstract Task<Guid> GetUniqueIdAsync();

            protected abstract Task<Dictionary<FieldDefinition, TextPair>> GetMetadataAsync(IList<FieldDefinition> fields = null);

            protected abstract Task<string> GetItemPropertiesXmlAsync(IList<FieldDefinition> fields = null);

            protected internal abstract Task GetVersionsAsync(Func<FileVersion, Task<bool>> action);

            protected abstract Task<IList<RemoteFile>> GetAttachmentsAsync();

            #endregion

            /// <summary>
            /// Opens its own ClientContext on the web URL and makes two round trips through the
            /// retry helper. The first loads the list item found by the library Id and Source.Id.
            /// The second loads its ObjectSharingInformation. The context is disposed on every
            /// path. Any exception is logged with the library id and both URLs and is not rethrown.
            /// </summary>
            protected internal virtual Dictionary<string, string> GetSharingLinks()
            {
                Dictionary<string, string> links = new Dictionary<string, string>();
                try
                {
                    using (ClientContext context = Client2.CreateClientContext(Source.Web.Url))
                    {
                        List list = context.Web.Lists.GetById(Source.Library.Id);
                        ListItem item = list.GetItemById(Source.Id);
                        context.Load(item);
                        ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                        ObjectSharingInformation sharingInfo = ObjectSharingInformation.GetObjectSharingInformation(context, item, false, true, false, true, true, true, true);
                        context.Load(sharingInfo);
                        ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                        foreach (SharingLinkInfo link in sharingInfo.SharingLinks)
                        {
                            // Keys are the link kind; when two links share a kind, the first one
                            // is kept and the rest of the links are still read. A null link
                            // URL is stored as an empty string.
                            if (!links.ContainsKey(link.LinkKind.ToString()))
                                links.Add(link.LinkKind.ToString(), link.Url ?? string.Empty);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Diagnostics2.LogHost.GetInstance().WriteError(Source.Library.Id, ResourceStrings.SharingModuleName(), ResourceStrings.ReadItemError(), Source.Web.Url, Client2.Options.Url, ex.Message);
                }
                return links;
            }

            /// <summary>
            /// Thin pass-through used by GetMetadataAsync on the connector. A null field list
            /// reaches GetMetadataAsync unchanged, which is also how the uncached path can request
            /// the default field set.
            /// </summary>
            internal async Task<Dictionary<FieldDefinition, TextPair>> LoadMetadataAsync(IList<FieldDefinition> keys)
            {
                var metadata = await GetMetadataAsync(keys);
                return metadata;
            }

            /// <summary>
            /// Backs the Versions property. The callback skips null versions and answers false for
            /// every version, so the cached list holds each non-null version the enumeration
            /// delivers, in delivery order.
            /// </summary>
            private async Task<IList<FileVersion>> CollectVersionsAsync()
            {
                List<FileVersion> versions = new List<FileVersion>();

                await GetVersionsAsync(version =>
                {
                    if (version != null)
                        versions.Add(version);
                    return Task.FromResult(false);
                });

                return versions;
            }

            /// <summary>
            /// Calls GetMetadataAsync with its default null field list; only the Metadata
            /// property's lazy task uses this overload.
            /// </summary>
            private async Task<Dictionary<FieldDefinition, TextPair>> LoadMetadataAsync()
            {
                return await GetMetadataAsync();
            }

            #region [Private Methods]

            /// <summary>
            /// Whitespace or null input returns null without querying. Otherwise it reads one field
            /// and wraps the first element of the first entry's value. An empty result or a value
            /// that is not an IList&lt;dynamic&gt; makes FirstOrDefault throw on null, and that
            /// ends in the catch, which logs and also returns null.
            /// </summary>
            private async Task<PrincipalInfo> GetPrincipalAsync(string fieldName)
            {
                try
                {
                    if (!string.IsNullOrWhiteSpace(fieldName))
                    {
                        var md = await GetMetadataAsync(new []{ new FieldDefinition(fieldName) });
                        return new PrincipalInfo((md.FirstOrDefault().Value as IList<dynamic>).FirstOrDefault());
                    }
                }
                catch(Exception ex)
                {
                    Diagnostics2.LogHost.GetInstance().WriteError(Guid.Empty, ResourceStrings.ModuleName(), ResourceStrings.ReadItemError(), fieldName, ex.Message);
                }
                return null;
            }
            #endregion
        }
    }
}
