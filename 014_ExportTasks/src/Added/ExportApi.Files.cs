// The export engine's file handles (namespace ExportApi, missing from the first commit), beside those in ExportApi.cs:
// ExportAttachment = SPAttachmentCache (a list item's attachment), ExportVersion = SPItemVersionCache (a file's
// version). The task family (FileExporter, AttachmentDownloader, ExportWorker) reads them under the names of its
// version; each member hands on to 011's class.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.SharePoint.Core;

namespace ExportApi
{
    public class ExportAttachment : ModelHandle<SPAttachmentCache>
    {
        internal ExportAttachment(SPAttachmentCache attachment) : base(attachment)
        {
        }

        public enum FeatureSupported
        {
            CopyToStream = 0,
            Set = CopyToStream
        }

        /// <summary>The attachment's server-relative address.</summary>
        public string GetObjectUrl() => Target.Url;

        public string GetItemName() => Target.Name;

        public Task<long> GetObjectSize() => Target.Size;

        public bool SupportsFeature(FeatureSupported feature) => Target.HasSupport((SPAttachmentCache.FeatureSupported)feature);

        /// <summary>Copies the attachment's content to the stream; false when the handler can't.</summary>
        public Task<bool> CopyContentToAsync(Stream stream) => Target.CopyToAsync(stream);
    }

    public class ExportVersion : ModelHandle<SPItemVersionCache>
    {
        internal ExportVersion(SPItemVersionCache version) : base(version)
        {
        }

        public enum FeatureSupported
        {
            CopyToStream = 0,
            Set = CopyToStream
        }

        /// <summary>The file the version belongs to.</summary>
        public ExportFile GetContainingFile() => new ExportFile(Target.ContainingItem);

        public long GetObjectSize() => Target.Size;

        /// <summary>The version's address.</summary>
        public string GetVersionUrl() => Target.VersionUrl;

        /// <summary>The version's id (512 per major version).</summary>
        public double GetObjectId() => Target.ID;

        public string GetVersionLabel() => Target.VersionString;

        public string GetCreated() => Target.Created;

        public bool SupportsFeature(FeatureSupported feature) => Target.HasSupport((SPItemVersionCache.FeatureSupported)feature);

        public Task<bool> CopyContentToAsync(Stream stream) => Target.CopyToAsync(stream);
    }
}

namespace ExportApi
{
    public partial class ExportFile
    {
        /// <summary>The item's server-relative address.</summary>
        public string ItemServerRelativeURL => Target.ItemUrl;

        /// <summary>The id the log entries about the item carry (its list's).</summary>
        public Guid ActionId => Target.ContainingList.ID;

        // The names the file tasks (FileExporter, ExportWorker, AttachmentDownloader) read the item by: its title,
        // name, size, unique id, version label and id, versions, attachments, author and editor, and whether it
        // has attachments.
        public string ReadTitle() => Target.Title;

        /// <summary>The signed-in context the item is read through.</summary>
        public ExportHooks GetHooks() => new ExportHooks(Target.Context);

        public Task<string> GetItemName() => Target.Name;

        public Task<long> GetObjectSize() => Target.Size;

        public Task<Guid> GetUniqueIdAsync() => Target.UniqueId;

        public string GetObjectId() => Target.ID;

        public string GetUIVersionString() => Target.UIVersionString;

        public Task<IList<ExportVersion>> SLiTX() => GetVersionsAsync();

        public Task<IList<ExportAttachment>> GetAttachmentList() => GetAttachmentsAsync();

        public bool HasAttachments() => Target.HasAttachments;

        public async Task<ItemDetails> GetAuthorDetailsAsync()
        {
            SPPrincipalCache author = await Target.Author;
            return author == null ? null : new ItemDetails(author);
        }

        public async Task<ItemDetails> GetEditorDetailsAsync()
        {
            SPPrincipalCache editor = await Target.Editor;
            return editor == null ? null : new ItemDetails(editor);
        }

        // The names the library file task (ItemExporter3) and the folder task (ItemExporter5) read the item by.
        public enum FeatureSupported
        {
            DownloadStream = 0,
            CopyToStream = DownloadStream
        }

        public bool Supports(FeatureSupported feature) => Target.HasSupport((SPItemCache.FeatureSupported)feature);

        /// <summary>Copies the file's content to the stream; false when the handler can't.</summary>
        public Task<bool> DownloadToAsync(Stream stream) => Target.CopyToAsync(stream);

        public Task<long> GetSizeAsync() => Target.Size;

        public Task<string> GetNameAsync() => Target.Name;

        public Task<Guid> GetIdAsync() => Target.UniqueId;

        public Guid GetUniqueId() => Target.UniqueId.GetAwaiter().GetResult();

        public string GetDisplayName() => GetName();

        /// <summary>The version label (the file tasks' version folders and names are built from it).</summary>
        public string GetFileName() => Target.UIVersionString;

        /// <summary>The version id the export database records for the file (as the other file tasks write it).</summary>
        public string GetAuthor() => ParseVersion(Target.UIVersionString).ToString();

        public Task<ItemDetails> GetFileDetailsAsync() => GetAuthorDetailsAsync();

        public Task<ItemDetails> GetExtensionDetailsAsync() => GetEditorDetailsAsync();

        public string GetServerRelativeUrl() => Target.ItemUrl;

        /// <summary>The name of the item's content type (its ContentType column).</summary>
        public string GetContentTypeName()
        {
            foreach (KeyValuePair<SPFieldCache, SPFieldValue> value in Target.ItemProperties.GetAwaiter().GetResult())
            {
                if (value.Key.InternalName == "ContentType")
                {
                    return value.Value?.ValueText ?? string.Empty;
                }
            }
            return string.Empty;
        }

        public ExportOptions GetParentList() => GetList();

        /// <summary>The folder item as the folder task reads it (the item itself).</summary>
        public Task<ExportFile> GetExportItemAsync() => Task.FromResult(this);

        /// <summary>A version label as a version id (ParseVersion).</summary>
        public static double ParseVersionLabel(string label) => ParseVersion(label);
    }

    public partial class ExportItem
    {
        public string GetTitle() => Target.Name;

        public string GetServerRelativeUrl() => GetUrl();

        public string GetServerRelativePath() => GetUrl();
    }

    public partial class ExportHooks
    {
        /// <summary>Waits while the server throttles requests (the file tasks call it before each download).</summary>
        public static void Check() => SPClaimsContext.WaitIfThrottled();

        public static void CheckState() => SPClaimsContext.WaitIfThrottled();

        public SPVersionFamily GetObjectVersion() => GetVersionFamily();

        /// <summary>A GET of the address with the signed-in context (the response is the caller's).</summary>
        public Task<System.Net.Http.HttpResponseMessage> GetAsync(string url, System.Net.Http.HttpCompletionOption completionOption, System.Threading.CancellationToken token) => Context.GetAsyncWithRetry(url, completionOption, token);

        public Task<System.Net.Http.HttpResponseMessage> SendGetAsync(string url, System.Net.Http.HttpCompletionOption completionOption, System.Threading.CancellationToken token) => GetAsync(url, completionOption, token);

        /// <summary>
        /// Downloads a file of the web (its address relative to the web) into the stream; false when the server
        /// does not give it. The version is the file's version id, -1 for the current one.
        /// </summary>
        public bool DownloadFile(string webUrl, string fileUrl, bool binary, string version, Stream stream)
        {
            using (System.Net.Http.HttpResponseMessage response = GetAsync(webUrl.TrimEnd('/') + "/" + fileUrl.TrimStart('/'), System.Net.Http.HttpCompletionOption.ResponseHeadersRead, default(System.Threading.CancellationToken)).GetAwaiter().GetResult())
            {
                if (response == null || !response.IsSuccessStatusCode)
                {
                    return false;
                }
                response.Content.CopyToAsync(stream).GetAwaiter().GetResult();
                return true;
            }
        }

        public bool DownloadWebFile(string webUrl, string fileUrl, bool binary, string version, Stream stream) => DownloadFile(webUrl, fileUrl, binary, version, stream);
    }

    public partial class ExportContext
    {
        /// <summary>The web's locale id (LCID).</summary>
        public Task<int> GetLocaleIdAsync() => Web.LocaleId;
    }

    public partial class ExportOptions
    {
        public string ItemServerRelativeURL => List.ServerRelativeUrl;

        /// <summary>The id the log entries about the list carry.</summary>
        public Guid ActionId => List.ID;

        // The names the file tasks read the list by: its server-relative address and base type.
        public Task<string> GetServerRelativePath() => Task.FromResult(List.ServerRelativeUrl);

        public SPBaseType __n44743630dc4ac83e8f128480() => List.BaseType;

        public Task<string> GetServerRelativeUrl() => Task.FromResult(List.ServerRelativeUrl);

        /// <summary>The list item at the address; null when the list has none there.</summary>
        public async Task<ExportFile> GetFileAsync(Uri url)
        {
            ExportEntry entry = await GetItemByUrlAsync(url);
            return entry == null ? null : new ExportFile(entry.Target);
        }

        /// <summary>The list's server-relative address.</summary>
        public Task<string> GetUrlAsync() => Task.FromResult(List.ServerRelativeUrl);
    }
}

namespace ExportApi
{
    public partial class ExportContext2
    {
        /// <summary>The list the column was read from (set by the list and item handles that hand it out).</summary>
        internal ExportOptions OwnerList;

        /// <summary>The column's list, as the metadata resolvers read it.</summary>
        public ExportOptions GetOwnerList() => OwnerList;

        public ExportHooks GetHooks() => OwnerList?.GetHooks();

        /// <summary>Whether a number column shows as a percentage; 011's column model keeps no such flag.</summary>
        public bool IsPercentage() => false;
    }

    public partial class ExportOptions
    {
        /// <summary>The locale id (LCID) of the list's web.</summary>
        public Task<int> GetWebLocaleIdAsync() => GetWeb().GetLocaleIdAsync();
    }

    public partial class ExportContext
    {
        public Task<int> GetLcidAsync() => GetLocaleIdAsync();
    }
}

namespace ExportApi
{
    /// <summary>A content type of a list: its id and name.</summary>
    public class ContentItem
    {
        private readonly string id;
        private readonly string name;

        internal ContentItem(string id, string name)
        {
            this.id = id;
            this.name = name;
        }

        public string GetObjectId() => id;

        public string GetItemName() => name;

        public string GetId() => id;

        public string GetDisplayName() => name;

        public string GetName() => name;
    }

    public partial class ExportOptions
    {
        public string ReadTitle() => List.Title;

        /// <summary>The list's content types, read.</summary>
        public async Task<IList<ContentItem>> GetContentTypes()
        {
            using (Microsoft.SharePoint.Client.ClientContext context = List.ParentWeb.Context.CreateClientContext(List.ParentWeb.Url))
            {
                Microsoft.SharePoint.Client.ContentTypeCollection types = context.Web.Lists.GetById(List.ID).ContentTypes;
                context.Load(types, all => all.Include(c => c.Id, c => c.Name));
                await context.ExecuteQueryAsync();
                return types.ToList().Select(c => new ContentItem(c.Id.StringValue, c.Name)).ToList<ContentItem>();
            }
        }
    }

    public partial class ExportContext
    {
        /// <summary>The web's time zone as a system zone; 011 maps no SharePoint zone ids, so callers match by name.</summary>
        public Task<TimeZoneInfo> GetTimeZoneAsync() => Task.FromResult<TimeZoneInfo>(null);

        /// <summary>The name of the web's time zone (its regional settings).</summary>
        public async Task<string> GetTimeZoneName()
        {
            System.Xml.XPath.XPathDocument document = await Web.Context.GetDocumentAsyncWithRetry(Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/RegionalSettings/TimeZone");
            return document?.CreateNavigator().SelectSingleNode("//d:Description", SPClaimsContext.DefaultNamespaces)?.Value ?? string.Empty;
        }
    }

    public partial class ExportFile
    {
        public ExportContext GetWeb() => GetList().GetWeb();

        /// <summary>Whether the item breaks permission inheritance.</summary>
        public Task<bool> HasUniquePermissionsAsync() => Target.IsUnique;

        /// <summary>The item's sharing links (by kind), read through the client object model.</summary>
        public Dictionary<string, string> GetSharingLinks() => Target.GetSharingLinks();

        /// <summary>The values of the given columns of the item.</summary>
        public async Task<Dictionary<ExportContext2, FieldCellValue>> ReadFieldValuesAsync(List<ExportContext2> columns)
        {
            Dictionary<ExportContext2, FieldCellValue> values = await GetFieldValuesAsync();
            if (columns == null || columns.Count == 0)
            {
                return values;
            }
            return values.Where(v => columns.Any(c => c.GetInternalName() == v.Key.GetInternalName())).ToDictionary(v => v.Key, v => v.Value);
        }
    }
}

namespace ExportApi
{
    /// <summary>
    /// The list settings the metadata exporter (MetadataExporter) writes beside each list's address: four flags, the
    /// base type and a last flag. Their column names are hidden strings; read here as the list's versioning settings
    /// in the order of the list's versioning page (versioning, minor versions, content approval, check-out) and
    /// whether the list is hidden.
    /// </summary>
    public partial class ExportOptions
    {
        private Microsoft.SharePoint.Client.List settings;

        private Microsoft.SharePoint.Client.List Settings
        {
            get
            {
                if (settings == null)
                {
                    using (Microsoft.SharePoint.Client.ClientContext context = List.ParentWeb.Context.CreateClientContext(List.ParentWeb.Url))
                    {
                        Microsoft.SharePoint.Client.List list = context.Web.Lists.GetById(List.ID);
                        context.Load(list, l => l.EnableVersioning, l => l.EnableMinorVersions, l => l.EnableModeration, l => l.ForceCheckout, l => l.Hidden);
                        context.ExecuteQuery();
                        settings = list;
                    }
                }
                return settings;
            }
        }

        public bool IsVersioningEnabled() => Settings.EnableVersioning;

        public bool __ne8c9393ff2519c6b3e0ef511() => Settings.EnableMinorVersions;

        public bool IsModerated() => Settings.EnableModeration;

        public bool RequiresCheckout() => Settings.ForceCheckout;

        public bool IsListHidden() => Settings.Hidden;

        /// <summary>The list's columns (GetFieldsAsync).</summary>
        public Task<IList<ExportContext2>> GetListFields() => GetFieldsAsync();
    }
}

namespace ExportApi
{
    public partial class ExportContext2
    {
        // The names the item rules read a column by: its title, type name and currency locale.
        public string GetTitle() => Field.DisplayName;

        public string GetFieldTypeKind() => Field.FieldType;

        public int GetLocale() => Field.CurrencyLocaleId;
    }

    /// <summary>The item as the item rules read it (their IStore): its key, address, values and title.</summary>
    public partial class ExportFile
    {
        public Task<Guid> GetUniqueKeyAsync() => Target.UniqueId;

        public Task<string> GetServerRelativeUrlAsync() => Target.ServerRelativeUrl;

        public Task<Dictionary<ExportContext2, FieldCellValue>> GetFieldValueCollectionAsync() => GetFieldValuesAsync();

        /// <summary>The item's id, which the export database records it by.</summary>
        public string GetStoreWebName() => Target.ID;

        public Task<string> GetStoreTitleAsync() => Task.FromResult(Target.Title);

        /// <summary>The rules ask for the item's keys before they query the export database; the handle reads them
        /// when it is made, so there is nothing left to load.</summary>
        public void EnsureContentKey()
        {
        }

        public void EnsureItemKey()
        {
        }
    }
}

namespace ExportApi
{
    public partial class ExportOptions
    {
        public Task<IList<ContentItem>> GetContentTypesAsync() => GetContentTypes();
    }

    public partial class ExportContext
    {
        /// <summary>The site's users (id and title), as the item rules look up an item's owner.</summary>
        public async Task<IList<ContentItem>> GetMembersAsync()
        {
            ItemIndex index = await GetHooks().LoadItemIndexAsync();
            return index.GetItemsById().Select(u => new ContentItem(u.Key.ToString(), u.Value.Title)).ToList<ContentItem>();
        }
    }

    public partial class ExportItem
    {
        /// <summary>The kind of an entry by its FSObjType ("1" a folder, else an item).</summary>
        internal static ExportTasks.SharePointListExporter.ItemType ResolveItemType(string fsObjType) => fsObjType == "1" ? ExportTasks.SharePointListExporter.ItemType.Folder : ExportTasks.SharePointListExporter.ItemType.Item;
    }

    /// <summary>The item as the item and folder rules read it.</summary>
    public partial class ExportFile
    {
        public ExportContext GetSite() => GetWeb();

        public Task<ItemDetails> GetAuthorAsync() => GetAuthorDetailsAsync();

        public Task<ItemDetails> GetEditorAsync() => GetEditorDetailsAsync();

        /// <summary>The id of the item's author (its owner, as the rules match it among the site's users).</summary>
        public string GetOwnerId() => Target.AuthorId;

        public string GetIdentifier() => GetName();

        public string GetItemType() => Target.FSObjType;

        public string GetContentTypeId() => Target.ContentTypeId;

        /// <summary>The file's check-in comment (its _CheckinComment column).</summary>
        public async Task<string> GetDescriptionAsync()
        {
            foreach (KeyValuePair<SPFieldCache, SPFieldValue> value in await Target.ItemProperties)
            {
                if (value.Key.InternalName == "_CheckinComment")
                {
                    return value.Value?.ValueText ?? string.Empty;
                }
            }
            return string.Empty;
        }
    }
}

namespace ExportApi
{
    /// <summary>
    /// The item as the item permission reader (PermissionSource) reads it: its context, scope, folder, list title and
    /// id, and the principal and membership of the 2013 family's reader. An item names no principal: GroupId is 0
    /// and the membership starts empty.
    /// </summary>
    public partial class ExportFile
    {
        private Pelvera.SPListX.HyperExport.Permissions.MembershipInformation membership;

        public ExportHooks GetClient() => GetHooks();

        /// <summary>Whether the permissions are read for an item (always, for an item handle).</summary>
        public bool IsItemScope() => true;

        /// <summary>The folder of a folder item; null for other items.</summary>
        public Task<ExportItem> GetItemAsync() => new ExportEntry(Target).GetFolderAsync();

        public Task<string> GetTitleAsync() => Task.FromResult(GetList().GetTitle());

        public string GetItemId() => Target.ID;

        public int GroupId => 0;

        public string PrincipalType => string.Empty;

        public Pelvera.SPListX.HyperExport.Permissions.MembershipInformation Membership => membership ?? (membership = new Pelvera.SPListX.HyperExport.Permissions.MembershipInformation());
    }

    public partial class ExportHooks
    {
        /// <summary>Adds the members of a site group to the group's record (client object model).</summary>
        public async Task LoadGroupMembersAsync(string webUrl, Pelvera.SPListX.HyperExport.Permissions.Group group)
        {
            using (Microsoft.SharePoint.Client.ClientContext context = CreateClientContext(webUrl))
            {
                Microsoft.SharePoint.Client.UserCollection users = context.Web.SiteGroups.GetById(int.Parse(group.ID)).Users;
                context.Load(users, u => u.Include(d => d.Id, d => d.Title, d => d.LoginName));
                await context.ExecuteQueryAsync();
                foreach (Microsoft.SharePoint.Client.User user in users)
                {
                    group.MemberCollection.Add(new Pelvera.SPListX.HyperExport.Permissions.Member { Name = user.LoginName, Id = user.Id, Title = user.Title });
                }
            }
        }
    }
}

namespace ExportApi
{
    /// <summary>
    /// An item a Related Items value points at (its web, list and item id), as the metadata resolver of that column
    /// (TermPathMetadata) reads it: a folder gives its folder, any other item its title and address.
    /// </summary>
    public class ExportLink
    {
        private readonly ExportFile item;

        internal ExportLink(ExportFile item)
        {
            this.item = item;
        }

        /// <summary>Whether the item is a folder, read through its folder.</summary>
        public bool IsItem() => item.IsFolder();

        public Task<ExportItem> GetItemAsync() => item.GetItemAsync();

        public Task<string> GetTitle() => Task.FromResult(item.GetTitle());

        public Task<string> GetUrl() => item.GetUrlAsync();
    }

    public partial class ExportFile
    {
        /// <summary>The item's Related Items value (the items it points at, by web, list and id).</summary>
        public string GetRelatedItems() => Target.RelatedItems;
    }

    public partial class ExportOptions
    {
        /// <summary>The web that holds the list.</summary>
        public ExportContext GetOwner() => GetWeb();

        /// <summary>The list's item with this id.</summary>
        public async Task<ExportLink> ResolvePathAsync(string itemId) => new ExportLink(await GetItemByIdAsync(itemId.Trim()));
    }

    public partial class ExportContext
    {
        public string GetServerUrl() => Web.Url;

        /// <summary>The web's lists.</summary>
        public Task<IList<ExportOptions>> GetTermsAsync() => GetWebListsAsync();

        /// <summary>The web's sub-webs.</summary>
        public Task<IList<ExportContext>> GetChildrenAsync() => GetSubwebsAsync();
    }

    public partial class ExportHooks
    {
        /// <summary>The web at the address (OpenWebAsync).</summary>
        public Task<ExportContext> GetRootAsync(string url) => OpenWebAsync(url);
    }
}

namespace ExportApi
{
    /// <summary>The list's permissions by member, as the 2007 family's list permission export reads them.</summary>
    public partial class ExportOptions
    {
        /// <summary>The list's role entries (Permissions web service): one per member with its rights mask.</summary>
        public async Task<List<SPRoleCache>> GetRoleCacheAsync()
        {
            var roles = new List<SPRoleCache>();
            using (var service = new Pelvera.SharePoint.Core.PermissionManagement.Permissions(GetHooks()))
            {
                service.Url = List.ParentWeb.Url.TrimEnd('/') + "/_vti_bin/Permissions.asmx";
                System.Xml.XmlNode permissions = await Pelvera.SharePoint.Core.PermissionManagement.PermissionsHelper.GetListPermissionAsync(service, List.ID.ToString("B"));
                if (permissions != null)
                {
                    foreach (System.Xml.XmlElement permission in permissions.SelectNodes("//*[local-name()='Permission']"))
                    {
                        string member = permission.GetAttribute("MemberIsUser") == "True" ? permission.GetAttribute("UserLogin") : permission.GetAttribute("GroupName");
                        long.TryParse(permission.GetAttribute("Mask"), out long mask);
                        roles.Add(new SPRoleCache(member, mask));
                    }
                }
            }
            return roles;
        }

        /// <summary>The role entries are read whole by GetRoleCacheAsync; nothing is left to load.</summary>
        public void LoadRoleInformation()
        {
        }
    }
}
