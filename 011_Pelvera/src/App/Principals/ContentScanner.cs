/*
 * Wraps one SharePoint list and forwards almost every property and query to a backend picked once
 * at construction: ListContentScanner when the client's ApiHandlerType2 is Rest, otherwise
 * CsomListContentScanner. Costly list data (unique permissions, fields, content types, views, base
 * template, role assignments) is exposed as tasks taken from LazyTask wrappers that ListBase
 * builds in its constructor, so each fetch starts only on first access. The schema XML getters
 * read a raw string on the backend and, when it is blank, first await the matching lazy task or
 * MountAsync. A weak-reference cache keyed by connector id lets item lookups reuse
 * DocumentConnector instances without keeping them alive.
 */
namespace App.Principals
{
    using global::System;
    using global::System.Collections.Concurrent;
    using global::System.Collections.Generic;
    using global::System.Linq;
    using global::System.Threading;
    using global::System.Threading.Tasks;
    using global::System.Xml;
    using global::System.Xml.XPath;
    using global::Pelvera.SharePoint.Core.Utilities;
    using global::Pelvera.SharePoint.Core;

    public partial class ContentScanner
    {
        /// <summary>
        /// Set once in the private constructor; every public list member below reads from or calls
        /// into this backend.
        /// </summary>
        private readonly ListBase listProvider;
        private readonly SharePointClient context;
        private readonly SharePointWeb apiHandler;
        /// <summary>
        /// Maps a DocumentConnector Id to a weak reference, so cached connectors can still be
        /// garbage collected; dead entries are dropped lazily in TryGetFromCache.
        /// </summary>
        private readonly ConcurrentDictionary<string, WeakReference<DocumentConnector>> cache;

        /// <summary>
        /// Every public constructor chains here, so the backend already exists when their bodies
        /// run. The context field must be assigned before the backend is created, because the
        /// ListBase constructor reads owner.context.
        /// </summary>
        private ContentScanner(SharePointClient context, SharePointWeb web)
        {
            listId = Guid.Empty;
            this.context = context;
            apiHandler = web;
            cache = new ConcurrentDictionary<string, WeakReference<DocumentConnector>>();
            // Any handler type other than Rest falls through to the CSOM backend.
            if (this.context.ApiHandlerType2 == WebApiHandlerType.Rest)
                listProvider = new ListContentScanner(this);
            else
                listProvider = new CsomListContentScanner(this);
        }

        private Guid listId;

        /// <summary>
        /// Only stores the id here; list properties stay unloaded until Mount or a lazy task
        /// fetches them.
        /// </summary>
        public ContentScanner(SharePointClient context, SharePointWeb web, Guid listId) : this(context, web)
        {
            this.listId = listId;
        }

        public ContentScanner(SharePointClient context, SharePointWeb web, XPathNavigator navigator) : this(context, web)
        {
            // Precondition: the chosen backend must implement IDocumentSource<XPathNavigator>,
            // otherwise the as cast yields null and LoadProperties throws.
            var source = listProvider as IDocumentSource<XPathNavigator>;
            source.LoadProperties(navigator);
        }

        public ContentScanner(SharePointClient context, SharePointWeb web, XmlElement element) : this(context, web)
        {
            // Same precondition as the navigator overload, for IDocumentSource<XmlElement>.
            var source = listProvider as IDocumentSource<XmlElement>;
            source.LoadProperties(element);
            // After its properties are loaded from the element, the list element is also
            // registered with the web.
            web.AddListElement(element);
        }

        /// <summary>
        /// These task properties hand out the backend's lazy tasks, so reading one starts the fetch
        /// the first time.
        /// </summary>
        public Task<bool> HasUniquePermissions => listProvider.UniquePermissions.Value;

        public Task<string> ServerRelativeUrl => listProvider.ServerRelativeUrlValue.Value;

        public Task<string> Description => listProvider.DescriptionValue.Value;

        public Task<IList<SharePointView>> Views => listProvider.ViewsValue.Value;

        public Task<IList<ContentType>> ContentTypes => listProvider.ContentTypesValue.Value;

        public Task<IList<FieldDefinition>> Fields => listProvider.FieldsValue.Value;

        public Task<SPListTemplateType> BaseTemplate => listProvider.BaseTemplateValue.Value;

        public Task<string> RoleAssignmentsSchemaXml => listProvider.RoleAssignmentsValue.Value;

        /// <summary>
        /// Unlike the lazy properties above, both role properties call the backend again on every
        /// access.
        /// </summary>
        public Task<List<SPRoleCache>> RolesViaCsom => listProvider.GetRolesAsyncUsingCsom();

        public Task<List<SPRoleCache>> RolesViaAccessToken => listProvider.GetRolesAsyncUsingAccessTokenAsync();

        public SharePointWeb ApiHandler => apiHandler;

        public SharePointClient Context => context;

        public Task Mount() => listProvider.MountAsync();

        public bool SupportsFeature(FeatureSupported feature)
        {
            // Only ServerRelativePath is ever supported, and only when VersionFamily as an int is
            // at least 5; for example 4 gives false, and any other feature gives false.
            if (feature == FeatureSupported.ServerRelativePath)
                return (int)context.VersionFamily >= 5;
            return false;
        }

        public Task GetItems(Func<DocumentConnector, Task<bool>> action) => listProvider.GetItemsAsync(action);

        public Task GetItems(Func<FolderItem, Task<bool>> action) => listProvider.GetItemsAsync(action);

        public Task<DocumentConnector> GetItemById(string id) => listProvider.GetItemByIdAsync(id);

        public FieldDefinition GetFieldByName(string title)
        {
            // Fields.Result blocks the caller until the lazy fields task finishes. Titles are
            // matched case-sensitively with ordinal string equality, the first match wins when
            // titles repeat, and null is returned when none matches.
            return Fields.Result.FirstOrDefault(field => field.Title == title);
        }

        public FieldDefinition GetFieldByInternalName(string internalName)
        {
            // Same blocking lookup as GetFieldByName, but matching InternalName.
            return Fields.Result.FirstOrDefault(field => field.InternalName == internalName);
        }

        private async Task<string> GetSchemaXmlAsync()
        {
            // A null, empty or whitespace SchemaXml2 triggers a full mount, and every call made
            // while it stays blank mounts again.
            if (string.IsNullOrWhiteSpace(listProvider.SchemaXml2))
                await listProvider.MountAsync();
            return listProvider.SchemaXml2;
        }

        private async Task<string> GetFieldsSchemaXmlAsync()
        {
            // Whatever the fields task leaves in _fieldsSchemaXml is returned, so a blank value is
            // possible if the fetch does not set it. The three getters below follow the same
            // pattern with their own task and string.
            if (string.IsNullOrWhiteSpace(listProvider._fieldsSchemaXml))
                await listProvider.FieldsValue.Value;
            return listProvider._fieldsSchemaXml;
        }

        private async Task<string> GetContentTypeSchemaXmlAsync()
        {
            if (string.IsNullOrWhiteSpace(listProvider._contentTypeSchemaXml))
                await listProvider.ContentTypesValue.Value;
            return listProvider._contentTypeSchemaXml;
        }

        private async Task<string> GetServerRelativeUrlSchemaXmlAsync()
        {
            if (string.IsNullOrWhiteSpace(listProvider._serverRelativeUrlSchemaXml))
                await listProvider.ServerRelativeUrlValue.Value;
            return listProvider._serverRelativeUrlSchemaXml;
        }

        private async Task<string> GetViewsSchemaXml()
        {
            if (string.IsNullOrWhiteSpace(listProvider._viewsSchemaXml))
                await listProvider.ViewsValue.Value;
            return listProvider._viewsSchemaXml;
        }

        internal bool AddToCache(DocumentConnector connector)
        {
            // TryAdd returns false and keeps the existing entry when the Id is already cached;
            // trackResurrection false stops tracking once the connector is finalized.
            return cache.TryAdd(connector.Id, new WeakReference<DocumentConnector>(connector, false));
        }

        /// <summary>
        /// The key is compared against the connector Ids stored by AddToCache.
        /// </summary>
        internal bool TryGetFromCache(string url, out DocumentConnector connector)
        {
            WeakReference<DocumentConnector> reference;
            if (cache.TryGetValue(url, out reference))
            {
                // A live target counts as a hit.
                if (reference.TryGetTarget(out connector))
                    return connector != null;
                // The target has been collected, so the stale entry is removed to let a later
                // AddToCache for the same key succeed.
                cache.TryRemove(url, out reference);
            }
            // The out parameter is cleared on every miss path.
            connector = null;
            return false;
        }

        /// <summary>
        /// Reads the backend's Id, which the ListBase constructor sets to Guid.Empty; the listId
        /// passed to the constructor is held in a separate field.
        /// </summary>
        public Guid Id => listProvider.Id;

        public bool IsHidden => listProvider.IsHidden;

        public SPBaseType BaseType => listProvider.BaseType;

        public bool IsCatalog => listProvider.IsCatalog;

        public string Title => listProvider.Title;

        public int ItemCount => listProvider.ItemCount;

        public DateTime LastModified => listProvider.LastModified;

        public string Path => listProvider.Path;

        public string Summary => listProvider.Summary;

        public bool IsSystemList => listProvider.IsSystemList;

        public bool IsReadOnly => listProvider.IsReadOnly;

        public string ServerPath => listProvider.ServerPath;

        public string DefaultViewUrl => listProvider.DefaultViewUrl;

        public bool AllowsVersioning => listProvider.AllowsVersioning;

        public bool AllowsContentTypes => listProvider.AllowsContentTypes;

        public bool IsLocked => listProvider.IsLocked;

        /// <summary>
        /// Each access starts a new async call instead of reusing one task, though the loaded
        /// string is reused once it is non-blank.
        /// </summary>
        public Task<string> SchemaXml => GetSchemaXmlAsync();

        public Task<string> FieldsSchemaXml => GetFieldsSchemaXmlAsync();

        public Task<string> ContentTypesSchemaXml => GetContentTypeSchemaXmlAsync();

        public Task<string> ViewsSchemaXml => GetViewsSchemaXml();

        public Task<string> ServerRelativeUrlSchemaXml => GetServerRelativeUrlSchemaXmlAsync();

        public Task<DocumentConnector> GetItemByUrl(Uri url) => listProvider.GetItemByUrlAsync(url);

        public Task<DocumentConnector> GetItemByFolderUrl(Uri url) => listProvider.GetItemByFolderUrlAsync(url);

        public Task GetFilesAndFolders(string serverRelativeUrl, Func<DocumentConnector, Task<bool>> action) => listProvider.GetFilesAndFoldersAsync(serverRelativeUrl, action);

        public Task GetFilesAndFolders(FolderItem folder, Func<FolderItem, Task<bool>> action) => listProvider.GetFilesAndFoldersAsync(folder, action);

        /// <summary>
        /// The backend wraps the metadata loader in a FolderItem and forwards to the FolderItem
        /// overload.
        /// </summary>
        public Task GetFilesAndFolders(SiteMetadataLoader folder, Func<FolderItem, Task<bool>> action) => listProvider.GetFilesAndFoldersAsync(folder, action);

        internal bool IsLookupThresholdCaused { get; set; }

        private abstract partial class ListBase
        {
            /// <summary>
            /// Plain list properties that the backends fill while loading; the owner's public
            /// properties read them directly.
            /// </summary>
            protected internal bool IsHidden;
            protected internal SPBaseType BaseType;
            protected internal bool IsCatalog;
            protected internal string Title;
            protected internal int ItemCount;
            protected internal DateTime LastModified;
            protected internal string Path;
            protected internal string Summary;
            protected internal bool IsSystemList;
            protected internal bool IsReadOnly;
            protected internal string DefaultViewUrl;
            protected internal bool AllowsVersioning;
            protected internal bool AllowsContentTypes;
            protected internal bool IsLocked;
            protected internal string ServerPath;
            protected internal Guid Id;
            /// <summary>
            /// Raw XML strings kept alongside the loaded data; the owner's schema getters treat a
            /// blank value as not loaded yet.
            /// </summary>
            protected internal string SchemaXml2;
            protected internal string _fieldsSchemaXml;
            protected internal string _serverRelativeUrlSchemaXml;
            protected internal string _viewsSchemaXml;
            protected internal string _contentTypeSchemaXml;

            /// <summary>
            /// Created once in the constructor, so every access to an owner property shares the
            /// same wrapper for its item.
            /// </summary>
            protected internal readonly LazyTask<bool> UniquePermissions;
            protected internal readonly LazyTask<string> ServerRelativeUrlValue;
            protected internal readonly LazyTask<string> DescriptionValue;
            protected internal readonly LazyTask<IList<FieldDefinition>> FieldsValue;
            protected internal readonly LazyTask<IList<ContentType>> ContentTypesValue;
            protected internal readonly LazyTask<IList<SharePointView>> ViewsValue;
            protected internal readonly LazyTask<SPListTemplateType> BaseTemplateValue;
            protected internal readonly LazyTask<string> RoleAssignmentsValue;

            /// <summary>
            /// The owning scanner, kept so backends can reach it, for example its connector cache.
            /// </summary>
            protected readonly ContentScanner owner;
            protected readonly SharePointClient context;

            protected abstract Task<string> GetRoleAssignmentsSchemaXmlAsync();

            protected internal abstract Task MountAsync();

            protected internal abstract Task GetItemsAsync(Func<DocumentConnector, Task<bool>> action);

            protected internal abstract Task GetItemsAsync(Func<FolderItem, Task<bool>> action);

            protected abstract Task<bool> DoesHaveUniquePermissionsAsync();

            protected abstract Task<string> GetServerRelativeUrlAsync();

            protected abstract Task<IList<FieldDefinition>> GetFieldsAsync();

            protected abstract Task<IList<ContentType>> GetContentTypesAsync();

            protected abstract Task<IList<SharePointView>> GetViewsAsync();

            protected abstract Task<SPListTemplateType> GetBaseTemplateAsync();

            protected internal abstract Task<DocumentConnector> GetItemByUrlAsync(Uri url);

            protected internal abstract Task<DocumentConnector> GetItemByFolderUrlAsync(Uri url);

            protected internal abstract Task UpdateChoiceFieldAsync(FieldDefinition field, string formDigest);

            /// <summary>
            /// Runs before the derived backend's constructor body, so the lazy wrappers exist
            /// before any backend code can touch them.
            /// </summary>
            protected ListBase(ContentScanner owner)
            {
                this.owner = owner;
                // Copied from the owner, which is why the owner assigns its own context before
                // creating the backend.
                context = owner.context;
                Id = Guid.Empty;
                // PublicationOnly lets concurrent first accesses each start the fetch, with one
                // result kept; each factory calls the abstract method the backend overrides.
                UniquePermissions = new LazyTask<bool>(() => DoesHaveUniquePermissionsAsync(), LazyThreadSafetyMode.PublicationOnly);
                ServerRelativeUrlValue = new LazyTask<string>(() => GetServerRelativeUrlAsync(), LazyThreadSafetyMode.PublicationOnly);
                DescriptionValue = new LazyTask<string>(() => GetDescriptionAsync(), LazyThreadSafetyMode.PublicationOnly);
                FieldsValue = new LazyTask<IList<FieldDefinition>>(() => GetFieldsAsync(), LazyThreadSafetyMode.PublicationOnly);
                ContentTypesValue = new LazyTask<IList<ContentType>>(() => GetContentTypesAsync(), LazyThreadSafetyMode.PublicationOnly);
                ViewsValue = new LazyTask<IList<SharePointView>>(() => GetViewsAsync(), LazyThreadSafetyMode.PublicationOnly);
                BaseTemplateValue = new LazyTask<SPListTemplateType>(() => GetBaseTemplateAsync(), LazyThreadSafetyMode.PublicationOnly);
                RoleAssignmentsValue = new LazyTask<string>(() => GetRoleAssignmentsSchemaXmlAsync(), LazyThreadSafetyMode.PublicationOnly);
            }

            protected internal virtual Task GetFilesAndFoldersAsync(SiteMetadataLoader folder, Func<FolderItem, Task<bool>> action)
            {
                // Only wraps the loader in a FolderItem; backends override the FolderItem overload
                // instead of this one.
                var item = new FolderItem(folder);
                return GetFilesAndFoldersAsync(item, action);
            }
        }
    }
}
