// The items and folders of the export engine's model (namespace ExportApi, missing from the first commit), as
// thin handles on 011's item model like the handles in ExportApi.cs: ExportEntry = SPItemCache (an item found by
// its address), ExportItem = SPFolderCache (the folder of a folder item), ExportFolder = SPItemLite (an entry of
// a list or folder: its id, address, kind and size). The list reads its items over REST, one page of all items,
// as SharePoint's items feed lists them (FileRef, FileDirRef, FileSystemObjectType, File_x0020_Size).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;

namespace ExportApi
{
    /// <summary>An item of a list, found by its address.</summary>
    public class ExportEntry : ModelHandle<SPItemCache>
    {
        internal ExportEntry(SPItemCache item) : base(item)
        {
        }

        public string GetId() => Target.ID;

        public Task<string> GetUrlAsync() => Target.ServerRelativeUrl;

        public bool IsFolder() => Target.IsFolder;

        /// <summary>The folder of a folder item, read; null when the item has none.</summary>
        public async Task<ExportItem> GetFolderAsync()
        {
            SPFolderCache folder = await Target.GetFolderCacheAsync();
            if (folder == null)
            {
                return null;
            }
            await folder.MountAsync();
            return new ExportItem(folder);
        }
    }

    /// <summary>A folder of a list.</summary>
    public partial class ExportItem : ModelHandle<SPFolderCache>
    {
        internal ExportItem(SPFolderCache folder) : base(folder)
        {
        }

        public string GetUrl() => Target.ServerRelativeUrl;

        /// <summary>The folder as an entry of its list.</summary>
        public ExportFolder AsFolder() => new ExportFolder(Target.AsItemLite());
    }

    /// <summary>An entry (file, item or folder) of a list or folder.</summary>
    public class ExportFolder : ModelHandle<SPItemLite>
    {
        internal ExportFolder(SPItemLite item) : base(item)
        {
        }

        public string GetId() => Target.ID;

        public string GetUrl() => Target.ServerRelativeUrl;

        public bool IsFolder() => Target.IsFolder;

        public long GetSize() => Target.Length;
    }

    /// <summary>A list item or file being exported (the item exporters also name it ListItemInfo).</summary>
    public partial class ExportFile : ModelHandle<SPItemCache>, IExportItem
    {
        internal ExportFile(SPItemCache item) : base(item)
        {
        }

        public string GetId() => Target.ID;

        public ExportOptions GetList() => new ExportOptions(Target.ContainingList);

        public ExportOptions GetSource() => GetList();

        public bool IsFolder() => Target.IsFolder;

        public Task<string> GetUrlAsync() => Target.ServerRelativeUrl;

        public Task<string> GetServerRelativePath() => Target.ServerRelativeUrl;

        public string GetCreated() => Target.Created;

        public string GetModified() => Target.Modified;

        public string GetVersionLabel() => Target.UIVersionString;

        public string GetVersionId() => Target.UIVersion;

        public string GetModifiedDate() => Target.Modified;

        public string GetTitle() => Target.Title;

        /// <summary>The file's name: the last part of its address.</summary>
        public string GetName() => System.IO.Path.GetFileName((Target.ItemUrl ?? string.Empty).TrimEnd('/'));

        /// <summary>The item's unique id.</summary>
        public Task<Guid> GetTaskIdAsync() => Target.UniqueId;

        public async Task<Dictionary<ExportContext2, FieldCellValue>> GetFieldValuesAsync()
        {
            return (await Target.ItemProperties).ToDictionary(p => new ExportContext2(p.Key) { OwnerList = GetList() }, p => new FieldCellValue(p.Value));
        }

        /// <summary>The file's versions, read.</summary>
        public async Task<IList<ExportVersion>> GetVersionsAsync()
        {
            return (await Target.Versions).Select(v => new ExportVersion(v)).ToList();
        }

        /// <summary>The item's attachments, read.</summary>
        public async Task<IList<ExportAttachment>> GetAttachmentsAsync()
        {
            return (await Target.Attachments).Select(a => new ExportAttachment(a)).ToList();
        }

        /// <summary>A version label as a version id: major * 512 + minor ("1.2" gives 514).</summary>
        public static double ParseVersion(string label) => SPItemCache.GetUIVersion(label);
    }

    public partial class ExportOptions
    {
        public int GetFieldCount() => List.CachedFields.Count;

        public Task<SPListTemplateType> GetTemplateTypeAsync() => Task.FromResult(List.BaseTemplate);

        /// <summary>The list's views (their names and flags; LoadAsync reads the rest).</summary>
        public async Task<IList<IListItem>> GetViewsAsync()
        {
            using (ClientContext context = List.Context.CreateClientContext(List.ParentWeb.Url))
            {
                ViewCollection views = context.Web.Lists.GetById(List.ID).Views;
                context.Load(views, all => all.Include(v => v.Id, v => v.Title, v => v.Hidden, v => v.DefaultView));
                await context.ExecuteQueryAsync();
                return views.ToList().Select(v => (IListItem)new ListView(this, v)).ToList();
            }
        }

        /// <summary>The kind of list, as the log lines name it.</summary>
        public string GetListTypeName() => List.BaseType.ToString();

        /// <summary>The signed-in context of the list's site.</summary>
        public ExportHooks GetSiteContext() => new ExportHooks(List.ParentWeb.Context);

        /// <summary>The item with this id, read; null when the list has none.</summary>
        public async Task<ExportFile> GetItemByIdAsync(string id)
        {
            XPathDocument document = await List.Context.GetDocumentAsyncWithRetry(string.Format(SPServices.Item, List.ParentWeb.Url.TrimEnd('/'), List.ID, id));
            XPathNavigator properties = document?.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
            return properties == null ? null : new ExportFile(new SPItemCache(List, properties));
        }

        public ExportContext GetParentWeb() => new ExportContext(List.ParentWeb);

        public ExportContext GetParent() => new ExportContext(List.ParentWeb);

        /// <summary>Every item of the list, with its properties.</summary>
        private async Task<List<XPathNavigator>> ReadItemPropertiesAsync()
        {
            XPathDocument document = await List.Context.GetDocumentAsyncWithRetry(string.Format(SPServices.Items, List.ParentWeb.Url.TrimEnd('/'), List.ID));
            var items = new List<XPathNavigator>();
            if (document == null)
            {
                return items;
            }
            XPathNodeIterator iterator = document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces);
            while (iterator.MoveNext())
            {
                items.Add(iterator.Current.Clone());
            }
            return items;
        }

        private static string Read(XPathNavigator properties, string name)
        {
            return properties.SelectSingleNode("d:" + name, SPClaimsContext.DefaultNamespaces)?.Value ?? string.Empty;
        }

        private static bool SamePath(string url, string path)
        {
            return string.Equals(url.TrimEnd('/'), path.TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase);
        }

        private SPItemLite ToEntry(XPathNavigator properties)
        {
            long.TryParse(Read(properties, "File_x0020_Size"), out long size);
            return new SPItemLite(List.Context, Read(properties, "ID"), Read(properties, "FileRef"), Read(properties, "FileSystemObjectType"), size);
        }

        /// <summary>The item at the address; null when the list has none there.</summary>
        public async Task<ExportEntry> GetItemByUrlAsync(Uri url)
        {
            string path = Uri.UnescapeDataString(url.AbsolutePath);
            XPathNavigator properties = (await ReadItemPropertiesAsync()).FirstOrDefault(p => SamePath(Read(p, "FileRef"), path));
            return properties == null ? null : new ExportEntry(new SPItemCache(List, properties));
        }

        /// <summary>The folder item at the address; null when the list has no folder there.</summary>
        public async Task<ExportEntry> GetFolderByUrlAsync(Uri url)
        {
            string path = Uri.UnescapeDataString(url.AbsolutePath);
            XPathNavigator properties = (await ReadItemPropertiesAsync()).FirstOrDefault(p => SamePath(Read(p, "FileRef"), path) && Read(p, "FileSystemObjectType") == "1");
            return properties == null ? null : new ExportEntry(new SPItemCache(List, properties));
        }

        /// <summary>Every entry of the list, in all its folders.</summary>
        public async Task<IList<ExportFolder>> GetListItemsAsync()
        {
            return (await ReadItemPropertiesAsync()).Select(p => new ExportFolder(ToEntry(p))).ToList();
        }

        /// <summary>Hands each entry of the list to the action while it answers true.</summary>
        public async Task ForEachItemAsync(Func<ExportFolder, Task<bool>> action)
        {
            foreach (ExportFolder entry in await GetListItemsAsync())
            {
                if (!await action(entry))
                {
                    break;
                }
            }
        }

        /// <summary>Hands each entry directly inside the folder to the action while it answers true.</summary>
        public async Task ForEachItemInFolderAsync(ExportFolder folder, Func<ExportFolder, Task<bool>> action)
        {
            foreach (XPathNavigator properties in await ReadItemPropertiesAsync())
            {
                if (!SamePath(Read(properties, "FileDirRef"), folder.GetUrl()))
                {
                    continue;
                }
                if (!await action(new ExportFolder(ToEntry(properties))))
                {
                    break;
                }
            }
        }
    }

    /// <summary>A view of a list (read through the client object model, as the list's other settings are).</summary>
    public class ListView : IListItem
    {
        private readonly ExportOptions list;
        private readonly Guid id;
        private readonly string title;
        private readonly bool hidden;
        private readonly bool isDefault;
        private string schemaXml = string.Empty;
        private List<string> viewFields = new List<string>();

        internal ListView(ExportOptions list, View view)
        {
            this.list = list;
            id = view.Id;
            title = view.Title;
            hidden = view.Hidden;
            isDefault = view.DefaultView;
        }

        public string GetTitle() => title;

        public string GetName() => title;

        /// <summary>The view's id as the lists web service takes it ("{...}").</summary>
        public string GetId() => id.ToString("B");

        public bool IsHidden() => hidden;

        public bool IsDefault() => isDefault;

        public string GetSchemaXml() => schemaXml;

        public Task<List<string>> GetViewFieldsAsync() => Task.FromResult(viewFields);

        public async Task LoadAsync()
        {
            using (ClientContext context = list.List.Context.CreateClientContext(list.List.ParentWeb.Url))
            {
                View view = context.Web.Lists.GetById(list.List.ID).GetView(id);
                context.Load(view, v => v.HtmlSchemaXml, v => v.ViewFields);
                await context.ExecuteQueryAsync();
                schemaXml = view.HtmlSchemaXml ?? string.Empty;
                viewFields = view.ViewFields.ToList();
            }
        }
    }

    /// <summary>The users and groups of a site, by id (011's SiteUserInformationCache).</summary>
    public class ItemIndex : ModelHandle<SiteUserInformationCache>
    {
        internal ItemIndex(SiteUserInformationCache cache) : base(cache)
        {
        }

        public System.Collections.Concurrent.ConcurrentDictionary<int, ItemDetails> GetItemsById()
        {
            return new System.Collections.Concurrent.ConcurrentDictionary<int, ItemDetails>(
                Target.ResolvedPrincipals.Select(p => new KeyValuePair<int, ItemDetails>(p.Key, new ItemDetails(p.Value))));
        }
    }

    public partial class ExportHooks
    {
        /// <summary>Waits while the server throttles requests.</summary>
        public static void WaitIfPaused() => SPClaimsContext.WaitIfThrottled();

        /// <summary>The site's web the context was signed in to.</summary>
        public ExportContext GetSite() => GetRootWeb();

        /// <summary>The site's users and groups, read once.</summary>
        public Task<SiteUserInformationCache> GetItemCache() => Context.Web.SiteUserInfoList;

        public async Task<ItemIndex> LoadItemIndexAsync() => new ItemIndex(await Context.Web.SiteUserInfoList);
    }

    public partial class ExportContext
    {
        /// <summary>The web's lists, read.</summary>
        public async Task<IList<ExportOptions>> GetWebListsAsync()
        {
            var ids = new List<Guid>();
            using (ClientContext context = Web.Context.CreateClientContext(Web.Url))
            {
                ListCollection lists = context.Web.Lists;
                context.Load(lists, all => all.Include(l => l.Id));
                await context.ExecuteQueryAsync();
                ids.AddRange(lists.ToList().Select(l => l.Id));
            }
            var result = new List<ExportOptions>();
            foreach (Guid id in ids)
            {
                result.Add(await GetListByIdAsync(id));
            }
            return result;
        }

        /// <summary>The id of the web's time zone (its regional settings).</summary>
        public async Task<int> GetTimeZoneIdAsync()
        {
            XPathDocument document = await Web.Context.GetDocumentAsyncWithRetry(Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/RegionalSettings/TimeZone");
            string id = document?.CreateNavigator().SelectSingleNode("//d:Id", SPClaimsContext.DefaultNamespaces)?.Value;
            return int.TryParse(id, out int value) ? value : -1;
        }

        /// <summary>The web's permission levels.</summary>
        public async Task<List<SPRoleCache>> GetRoleDefinitionsAsync()
        {
            var roles = new List<SPRoleCache>();
            XPathDocument document = await Web.Context.GetDocumentAsyncWithRetry(Web.ServerRelativeUrl.TrimEnd('/') + "/_api/web/roledefinitions");
            if (document != null)
            {
                foreach (XPathNavigator properties in document.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                {
                    roles.Add(new SPRoleCache(properties));
                }
            }
            return roles;
        }

        /// <summary>The web's sub-webs, read.</summary>
        public async Task<IList<ExportContext>> GetSubwebsAsync()
        {
            var urls = new List<string>();
            using (ClientContext context = Web.Context.CreateClientContext(Web.Url))
            {
                WebCollection webs = context.Web.Webs;
                context.Load(webs, all => all.Include(w => w.Url));
                await context.ExecuteQueryAsync();
                urls.AddRange(webs.ToList().Select(w => w.Url));
            }
            var result = new List<ExportContext>();
            foreach (string url in urls)
            {
                var web = new SPWebCache(Web.Context, new Uri(url));
                await web.MountAsync();
                result.Add(new ExportContext(web));
            }
            return result;
        }
    }
}
