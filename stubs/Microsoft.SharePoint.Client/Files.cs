// Stand-in for SharePoint's client library (CSOM): folders, files, versions and attachments over the site store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum CheckinType { MinorCheckIn = 0, MajorCheckIn = 1, OverwriteCheckIn = 2 }
    public enum CheckOutType { Online = 0, Offline = 1, None = 2 }
    public enum FileLevel { Published = 1, Draft = 2, Checkout = 255 }
    [Flags] public enum MoveOperations { None = 0, Overwrite = 1, AllowBrokenThickets = 8, BypassApprovePermission = 64 }
    public enum TemplateFileType { StandardPage = 0, WikiPage = 1, FormPage = 2 }

    public class FileCreationInformation
    {
        public byte[] Content { get; set; }
        public Stream ContentStream { get; set; }
        public string Url { get; set; }
        public bool Overwrite { get; set; }
    }

    public class FileSaveBinaryInformation
    {
        public byte[] Content { get; set; }
        public Stream ContentStream { get; set; }
        public bool CheckRequiredFields { get; set; }
        public string ETag { get; set; }
    }

    public class FileInformation : IDisposable
    {
        internal FileInformation(Stream stream, string etag) { Stream = stream; ETag = etag; }
        public Stream Stream { get; private set; }
        public string ETag { get; private set; }
        public void Dispose() { if (Stream != null) Stream.Dispose(); }
    }

    /// <summary>Reading and writing file content in the store.</summary>
    internal static class FileStore
    {
        internal static string ToServerRelative(ClientRuntimeContext ctx, string url)
        {
            Uri abs;
            if (Uri.TryCreate(url, UriKind.Absolute, out abs) && (abs.Scheme == "http" || abs.Scheme == "https")) return SiteStore.NormalizeUrl(abs.AbsolutePath);
            if (url.StartsWith("/")) return SiteStore.NormalizeUrl(url);
            return SiteStore.NormalizeUrl(ctx.WebServerRelativeUrl.TrimEnd('/') + "/" + url);
        }

        /// <summary>The disk path of a file, or of one of its earlier versions (…/_vti_history/&lt;version id&gt;/…).</summary>
        internal static string DiskPath(ClientRuntimeContext ctx, string url, out StoreList list, out JObject item)
        {
            item = null;
            var rel = ToServerRelative(ctx, url);
            int h = rel.IndexOf("/_vti_history/", StringComparison.OrdinalIgnoreCase);
            if (h >= 0)
            {
                var rest = rel.Substring(h + "/_vti_history/".Length);
                int slash = rest.IndexOf('/');
                int versionId;
                if (slash > 0 && int.TryParse(rest.Substring(0, slash), out versionId))
                {
                    var fileUrl = rest.Substring(slash);
                    if (!fileUrl.StartsWith(rel.Substring(0, h) + "/", StringComparison.OrdinalIgnoreCase)) fileUrl = rel.Substring(0, h) + fileUrl;
                    list = SiteStore.ListContaining(ctx.Host, fileUrl);
                    item = list == null ? null : list.ItemByUrl(fileUrl);
                    if (item != null)
                    {
                        var label = (versionId / 512) + "." + (versionId % 512);
                        return Versioning.HistoryPath(list, item, label);
                    }
                }
            }
            list = SiteStore.ListContaining(ctx.Host, rel);
            item = list == null ? null : list.ItemByUrl(rel);
            return SiteStore.PathFor(ctx.Host, rel);
        }

        internal static byte[] Read(ClientRuntimeContext ctx, string url)
        {
            StoreList list; JObject item;
            var disk = DiskPath(ctx, url, out list, out item);
            if (!System.IO.File.Exists(disk)) return null;
            return System.IO.File.ReadAllBytes(disk);
        }

        /// <summary>Writes a file (new or overwritten) with its list item, version and size.</summary>
        internal static void Write(ClientRuntimeContext ctx, string url, byte[] content, bool overwrite)
        {
            var rel = ToServerRelative(ctx, url);
            var list = SiteStore.ListContaining(ctx.Host, rel);
            var disk = SiteStore.PathFor(ctx.Host, rel);
            if (list == null)
            {
                if (!Directory.Exists(Path.GetDirectoryName(disk))) throw ServerException.NotFound("File Not Found.");
                if (System.IO.File.Exists(disk) && !overwrite) throw Exists(rel);
                System.IO.File.WriteAllBytes(disk, content);
                return;
            }
            var dir = rel.Substring(0, rel.LastIndexOf('/'));
            if (!string.Equals(dir, list.RootUrl, StringComparison.OrdinalIgnoreCase))
            {
                var folderItem = list.ItemByUrl(dir);
                if (folderItem == null || (int)(folderItem["FSObjType"] ?? 0) != 1) throw ServerException.NotFound("File Not Found. The folder " + dir + " does not exist.");
            }
            var site = list.Web.Site;
            var user = ctx.CurrentUser(site);
            var item = list.ItemByUrl(rel);
            if (item != null)
            {
                if ((int)(item["FSObjType"] ?? 0) == 1) throw Exists(rel);
                if (!overwrite) throw Exists(rel);
                var checkout = item["Values"]["CheckoutUser"] as JObject;
                if (checkout != null && (int)checkout["LookupId"] != (int)user["Id"])
                    throw new ServerException("The file \"" + rel + "\" is checked out for editing by " + (string)checkout["LookupValue"] + ".", null, -2130575306, "Microsoft.SharePoint.SPFileCheckOutException");
                if ((bool)(list.Json["EnableVersioning"] ?? false) && checkout == null)
                    Versioning.Snapshot(list, item, ctx, (bool)(list.Json["EnableMinorVersions"] ?? false));
            }
            else
            {
                item = list.NewItem(0, rel);
                item["UniqueId"] = Guid.NewGuid().ToString();
                var ct = list.ContentTypes.OfType<JObject>().FirstOrDefault();
                if (ct != null) { item["Values"]["ContentType"] = (string)ct["Name"]; item["Values"]["ContentTypeId"] = (string)ct["Id"]; }
                item["Values"]["Author"] = FieldValueStore.UserJson(user);
                if ((bool)(list.Json["ForceCheckout"] ?? false)) item["Values"]["CheckoutUser"] = FieldValueStore.UserJson(user);
                if ((bool)(list.Json["EnableModeration"] ?? false)) item["Values"]["_ModerationStatus"] = 2;
            }
            Directory.CreateDirectory(Path.GetDirectoryName(disk));
            System.IO.File.WriteAllBytes(disk, content ?? new byte[0]);
            var values = (JObject)item["Values"];
            values["Modified"] = DateTime.UtcNow.ToString("o");
            values["Editor"] = FieldValueStore.UserJson(user);
            values["File_x0020_Size"] = (content ?? new byte[0]).Length.ToString(CultureInfo.InvariantCulture);
            values["File_x0020_Type"] = Path.GetExtension(rel).TrimStart('.');
            if (values["CheckoutUser"] == null) values["CheckoutUser"] = JValue.CreateNull();
            list.Save();
        }

        internal static ServerException Exists(string url)
        {
            return new ServerException("A file with the name " + url + " already exists.", null, -2130575257, "Microsoft.SharePoint.SPException");
        }

        internal static byte[] ReadAll(Stream s)
        {
            if (s == null) return new byte[0];
            using (var ms = new MemoryStream())
            {
                if (s.CanSeek) s.Position = 0;
                s.CopyTo(ms);
                return ms.ToArray();
            }
        }
    }

    public class Folder : ClientObject
    {
        private readonly string _url;
        internal Func<string> UrlResolver;
        private FileCollection _files;
        private FolderCollection _folders;
        private ListItem _item;
        private PropertyValues _properties;

        internal Folder(ClientRuntimeContext ctx, string serverRelativeUrl) : base(ctx) { _url = serverRelativeUrl; }

        internal string Url() { return SiteStore.NormalizeUrl(UrlResolver != null ? UrlResolver() : _url); }

        internal override void Refresh()
        {
            var url = Url();
            var list = SiteStore.ListContaining(Context.Host, url);
            var disk = SiteStore.PathFor(Context.Host, url);
            DateTime created, modified;
            int count;
            if (list != null && !IsAttachmentPath(list, url))
            {
                bool root = string.Equals(url, list.RootUrl, StringComparison.OrdinalIgnoreCase);
                var item = root ? null : list.ItemByUrl(url);
                if (!root && (item == null || (int)(item["FSObjType"] ?? 0) != 1)) throw ServerException.NotFound("File Not Found.");
                count = list.Items.OfType<JObject>().Count(i => string.Equals((string)i["Values"]["FileDirRef"], url, StringComparison.OrdinalIgnoreCase));
                created = root ? DateTime.Parse((string)list.Json["Created"], null, DateTimeStyles.RoundtripKind) : DateTime.Parse((string)item["Values"]["Created"], null, DateTimeStyles.RoundtripKind);
                modified = root ? DateTime.Parse((string)(list.Json["LastItemModifiedDate"] ?? list.Json["Created"]), null, DateTimeStyles.RoundtripKind) : DateTime.Parse((string)item["Values"]["Modified"], null, DateTimeStyles.RoundtripKind);
                url = root ? list.RootUrl : (string)item["Values"]["FileRef"];
                Values["UniqueId"] = root ? list.Id : Guid.Parse((string)item["UniqueId"] ?? Guid.Empty.ToString());
            }
            else
            {
                if (!Directory.Exists(disk)) throw ServerException.NotFound("File Not Found.");
                count = Directory.GetFileSystemEntries(disk).Count(e => !Path.GetFileName(e).StartsWith("_"));
                created = Directory.GetCreationTimeUtc(disk); modified = Directory.GetLastWriteTimeUtc(disk);
                Values["UniqueId"] = Guid.Empty;
            }
            SetLoaded(new Dictionary<string, object>
            {
                { "Name", url.Substring(url.LastIndexOf('/') + 1) }, { "ServerRelativeUrl", url }, { "ItemCount", count },
                { "TimeCreated", created }, { "TimeLastModified", modified }, { "Exists", true }, { "WelcomePage", "" }
            });
        }

        internal static bool IsAttachmentPath(StoreList list, string url)
        {
            return !list.IsLibrary && url.StartsWith(list.RootUrl + "/Attachments", StringComparison.OrdinalIgnoreCase);
        }

        public string Name { get { return Get<string>("Name"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl") ?? Url(); } }
        public int ItemCount { get { return Get<int>("ItemCount"); } }
        public DateTime TimeCreated { get { return Get<DateTime>("TimeCreated"); } }
        public DateTime TimeLastModified { get { return Get<DateTime>("TimeLastModified"); } }
        public bool Exists { get { return Get<bool>("Exists"); } }
        public Guid UniqueId { get { return Get<Guid>("UniqueId"); } }
        public string WelcomePage { get { return Get<string>("WelcomePage"); } set { Set("WelcomePage", value); } }

        public FileCollection Files { get { return _files ?? (_files = new FileCollection(Context, this)); } }
        public FolderCollection Folders { get { return _folders ?? (_folders = new FolderCollection(Context, this)); } }
        /// <summary>The folder's property bag, kept with its list item (or the list, for a root folder) as "Properties".</summary>
        public PropertyValues Properties
        {
            get
            {
                if (_properties == null)
                {
                    StoreList list = null;
                    _properties = new PropertyValues(Context, () =>
                    {
                        var url = Url();
                        list = SiteStore.ListContaining(Context.Host, url);
                        if (list == null) return null;
                        var owner = list.ItemByUrl(url) ?? list.Json;
                        return (JObject)(owner["Properties"] ?? (owner["Properties"] = new JObject()));
                    }, bag => list.Save());
                }
                return _properties;
            }
        }

        public Folder ParentFolder
        {
            get
            {
                var f = new Folder(Context, null);
                f.UrlResolver = () => { var u = Url(); return u.Substring(0, Math.Max(1, u.LastIndexOf('/'))); };
                return f;
            }
        }

        public ListItem ListItemAllFields
        {
            get
            {
                if (_item == null)
                {
                    _item = new ListItem(Context, (string)null);
                    _item.ListResolver = () =>
                    {
                        var u = Url();
                        _item.FileUrl = u;
                        return SiteStore.ListContaining(Context.Host, u);
                    };
                    _item.FileUrl = _url;
                }
                return _item;
            }
        }

        /// <summary>The content types offered for new items here (the list's, folders excepted).</summary>
        public IList<ContentTypeId> ContentTypeOrder
        {
            get
            {
                var list = SiteStore.ListContaining(Context.Host, Url());
                if (list == null) return new List<ContentTypeId>();
                return list.ContentTypes.OfType<JObject>().Where(c => !((string)c["Id"]).StartsWith("0x0120")).Select(c => new ContentTypeId((string)c["Id"])).ToList();
            }
        }

        public IList<ContentTypeId> UniqueContentTypeOrder { get { return ContentTypeOrder; } set { } }

        public void Update() { }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var url = Url();
                var list = SiteStore.ListContaining(Context.Host, url);
                if (list != null && !IsAttachmentPath(list, url))
                {
                    if (string.Equals(url, list.RootUrl, StringComparison.OrdinalIgnoreCase)) throw ServerException.Argument("The root folder of a list cannot be deleted.");
                    var item = list.ItemByUrl(url);
                    if (item == null) throw ServerException.NotFound("File Not Found.");
                    Versioning.DeleteItem(list, item);
                    list.Save();
                }
                else
                {
                    var disk = SiteStore.PathFor(Context.Host, url);
                    if (!Directory.Exists(disk)) throw ServerException.NotFound("File Not Found.");
                    Directory.Delete(disk, true);
                }
            });
        }

        public ClientResult<Guid> Recycle() { DeleteObject(); return new ClientResult<Guid>(Guid.NewGuid()); }

        public void MoveTo(string newUrl)
        {
            Context.Enqueue(() =>
            {
                var url = Url();
                var list = SiteStore.ListContaining(Context.Host, url);
                if (list == null) throw ServerException.NotFound("File Not Found.");
                Versioning.MoveTree(list, url, FileStore.ToServerRelative(Context, newUrl));
                list.Save();
            });
        }
    }

    public class FolderCollection : ClientObjectCollection<Folder>
    {
        private readonly Folder _parent;
        internal FolderCollection(ClientRuntimeContext ctx, Folder parent) : base(ctx) { _parent = parent; }

        protected override IEnumerable<Folder> Fetch()
        {
            var url = _parent.Url();
            var list = SiteStore.ListContaining(Context.Host, url);
            IEnumerable<string> urls;
            if (list != null && !Folder.IsAttachmentPath(list, url))
            {
                urls = list.Items.OfType<JObject>()
                    .Where(i => (int)(i["FSObjType"] ?? 0) == 1 && string.Equals((string)i["Values"]["FileDirRef"], url, StringComparison.OrdinalIgnoreCase))
                    .Select(i => (string)i["Values"]["FileRef"]).ToList();
            }
            else
            {
                var disk = SiteStore.PathFor(Context.Host, url);
                if (!Directory.Exists(disk)) throw ServerException.NotFound("File Not Found.");
                urls = Directory.GetDirectories(disk).Where(d => !Path.GetFileName(d).StartsWith("_vti")).Select(d => url.TrimEnd('/') + "/" + Path.GetFileName(d)).ToList();
            }
            return urls.Select(u => { var f = new Folder(Context, u); f.Refresh(); return f; }).ToList();
        }

        public Folder Add(string url)
        {
            var parentUrl = _parent.Url();
            var folder = new Folder(Context, null);
            string target = null;
            folder.UrlResolver = () => target ?? FileStore.ToServerRelative(Context, url.StartsWith("/") || url.Contains("://") ? url : parentUrl.TrimEnd('/') + "/" + url);
            Context.Enqueue(() =>
            {
                target = folder.Url();
                var list = SiteStore.ListContaining(Context.Host, target);
                if (list != null && !Folder.IsAttachmentPath(list, target))
                {
                    var existing = list.ItemByUrl(target);
                    if (existing != null)
                    {
                        if ((int)(existing["FSObjType"] ?? 0) == 1) return;
                        throw FileStore.Exists(target);
                    }
                    var dir = target.Substring(0, target.LastIndexOf('/'));
                    if (!string.Equals(dir, list.RootUrl, StringComparison.OrdinalIgnoreCase) && list.ItemByUrl(dir) == null)
                        throw ServerException.NotFound("File Not Found. The folder " + dir + " does not exist.");
                    Directory.CreateDirectory(list.DiskPath(target));
                    var item = list.NewItem(1, target);
                    item["UniqueId"] = Guid.NewGuid().ToString();
                    item["Values"]["ContentType"] = "Folder";
                    var folderCt = list.ContentTypes.OfType<JObject>().FirstOrDefault(c => ((string)c["Id"]).StartsWith("0x0120"));
                    if (folderCt != null) item["Values"]["ContentTypeId"] = (string)folderCt["Id"];
                    var user = FieldValueStore.UserJson(Context.CurrentUser(list.Web.Site));
                    item["Values"]["Author"] = user;
                    item["Values"]["Editor"] = user.DeepClone();
                    list.Save();
                }
                else
                {
                    Directory.CreateDirectory(SiteStore.PathFor(Context.Host, target));
                }
            });
            return folder;
        }
    }

    public class File : ClientObject
    {
        private readonly string _url;
        internal Func<string> UrlResolver;
        private ListItem _item;
        private FileVersionCollection _versions;

        internal File(ClientRuntimeContext ctx, string serverRelativeUrl) : base(ctx) { _url = serverRelativeUrl; }

        internal string Url() { return SiteStore.NormalizeUrl(UrlResolver != null ? UrlResolver() : _url); }

        private JObject Item(out StoreList list)
        {
            var url = Url();
            list = SiteStore.ListContaining(Context.Host, url);
            if (list == null) return null;
            var item = list.ItemByUrl(url);
            if (item != null && (int)(item["FSObjType"] ?? 0) == 1) throw ServerException.NotFound("File Not Found.");
            return item;
        }

        internal override void Refresh()
        {
            StoreList list;
            var item = Item(out list);
            var url = Url();
            var disk = SiteStore.PathFor(Context.Host, url);
            if (item == null && !System.IO.File.Exists(disk)) throw ServerException.NotFound("File Not Found.");
            var values = new Dictionary<string, object>
            {
                { "Name", url.Substring(url.LastIndexOf('/') + 1) }, { "ServerRelativeUrl", url }, { "Exists", true },
                { "Length", System.IO.File.Exists(disk) ? new FileInfo(disk).Length : 0L },
                { "TimeCreated", System.IO.File.Exists(disk) ? System.IO.File.GetCreationTimeUtc(disk) : DateTime.UtcNow },
                { "TimeLastModified", System.IO.File.Exists(disk) ? System.IO.File.GetLastWriteTimeUtc(disk) : DateTime.UtcNow },
                { "UIVersionLabel", "1.0" }, { "CheckOutType", CheckOutType.None }, { "CheckInComment", "" }, { "Level", FileLevel.Published },
                { "UniqueId", Guid.Empty }, { "Title", null }
            };
            if (item != null)
            {
                var v = (JObject)item["Values"];
                var label = (string)v["_UIVersionString"] ?? "1.0";
                values["UIVersionLabel"] = label;
                values["TimeCreated"] = DateTime.Parse((string)v["Created"], null, DateTimeStyles.RoundtripKind);
                values["TimeLastModified"] = DateTime.Parse((string)v["Modified"], null, DateTimeStyles.RoundtripKind);
                values["CheckOutType"] = v["CheckoutUser"] is JObject ? CheckOutType.Online : CheckOutType.None;
                values["CheckInComment"] = (string)v["_CheckinComment"] ?? "";
                values["Level"] = v["CheckoutUser"] is JObject ? FileLevel.Checkout : (label.EndsWith(".0") ? FileLevel.Published : FileLevel.Draft);
                values["UniqueId"] = Guid.Parse((string)item["UniqueId"] ?? Guid.Empty.ToString());
                values["Title"] = (string)v["Title"];
                values["ListId"] = list.Id;
            }
            var parts = ((string)values["UIVersionLabel"]).Split('.');
            values["MajorVersion"] = int.Parse(parts[0], CultureInfo.InvariantCulture);
            values["MinorVersion"] = parts.Length > 1 ? int.Parse(parts[1], CultureInfo.InvariantCulture) : 0;
            values["UIVersion"] = (int)values["MajorVersion"] * 512 + (int)values["MinorVersion"];
            values["ETag"] = "\"{" + ((Guid)values["UniqueId"]).ToString().ToUpperInvariant() + "}," + values["UIVersion"] + "\"";
            SetLoaded(values);
        }

        public string Name { get { return Get<string>("Name"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl") ?? Url(); } }
        public long Length { get { return Get<long>("Length"); } }
        public DateTime TimeCreated { get { return Get<DateTime>("TimeCreated"); } }
        public DateTime TimeLastModified { get { return Get<DateTime>("TimeLastModified"); } }
        public string UIVersionLabel { get { return Get<string>("UIVersionLabel"); } }
        public int UIVersion { get { return Get<int>("UIVersion"); } }
        public int MajorVersion { get { return Get<int>("MajorVersion"); } }
        public int MinorVersion { get { return Get<int>("MinorVersion"); } }
        public CheckOutType CheckOutType { get { return Get<CheckOutType>("CheckOutType"); } }
        public string CheckInComment { get { return Get<string>("CheckInComment"); } }
        public FileLevel Level { get { return Get<FileLevel>("Level"); } }
        public bool Exists { get { return Get<bool>("Exists"); } }
        public Guid UniqueId { get { return Get<Guid>("UniqueId"); } }
        public string Title { get { return Get<string>("Title"); } }
        public string ETag { get { return Get<string>("ETag"); } }

        public User CheckedOutByUser { get { return UserFrom("CheckoutUser"); } }
        public User ModifiedBy { get { return UserFrom("Editor"); } }
        public User Author { get { return UserFrom("Author"); } }
        public User LockedByUser { get { return CheckedOutByUser; } }

        private User UserFrom(string field)
        {
            StoreList list;
            var item = Item(out list);
            var u = item == null ? null : item["Values"][field] as JObject;
            return u == null ? null : new User(Context, (int)u["LookupId"]);
        }

        public ListItem ListItemAllFields
        {
            get
            {
                if (_item == null)
                {
                    _item = new ListItem(Context, (string)null);
                    _item.ListResolver = () =>
                    {
                        var u = Url();
                        _item.FileUrl = u;
                        return SiteStore.ListContaining(Context.Host, u);
                    };
                    _item.FileUrl = _url;
                }
                return _item;
            }
        }

        public FileVersionCollection Versions { get { return _versions ?? (_versions = new FileVersionCollection(Context, this)); } }

        internal void Change(Action<StoreList, JObject, JObject> change)
        {
            Context.Enqueue(() =>
            {
                StoreList list;
                var item = Item(out list);
                if (item == null) throw ServerException.NotFound("File Not Found.");
                var user = Context.CurrentUser(list.Web.Site);
                change(list, item, user);
                list.Save();
            });
        }

        public void CheckOut()
        {
            Change((list, item, user) =>
            {
                var co = item["Values"]["CheckoutUser"] as JObject;
                if (co != null)
                {
                    if ((int)co["LookupId"] == (int)user["Id"]) return;
                    throw new ServerException("The file \"" + Url() + "\" is checked out for editing by " + (string)co["LookupValue"] + ".", null, -2130575306, "Microsoft.SharePoint.SPFileCheckOutException");
                }
                // A checked-out file starts its next version; edits until check-in belong to it.
                if ((bool)(list.Json["EnableVersioning"] ?? false))
                    Versioning.Snapshot(list, item, Context, (bool)(list.Json["EnableMinorVersions"] ?? false));
                item["Values"]["CheckoutUser"] = FieldValueStore.UserJson(user);
            });
        }

        public void CheckIn(string comment, CheckinType checkInType)
        {
            Change((list, item, user) =>
            {
                var v = (JObject)item["Values"];
                if (!(v["CheckoutUser"] is JObject)) throw new ServerException("The file \"" + Url() + "\" is not checked out.", null, -2130575306, "Microsoft.SharePoint.SPFileCheckOutException");
                v["CheckoutUser"] = JValue.CreateNull();
                v["_CheckinComment"] = comment ?? "";
                if (checkInType == CheckinType.OverwriteCheckIn) Versioning.DropLast(list, item, false);
                if (checkInType == CheckinType.MajorCheckIn && (bool)(list.Json["EnableMinorVersions"] ?? false))
                    v["_UIVersionString"] = Versioning.Publish((string)v["_UIVersionString"]);
                if ((bool)(list.Json["EnableModeration"] ?? false) && checkInType == CheckinType.MajorCheckIn) v["_ModerationStatus"] = 2;
            });
        }

        public void UndoCheckOut()
        {
            Change((list, item, user) =>
            {
                if (!(item["Values"]["CheckoutUser"] is JObject)) throw new ServerException("The file \"" + Url() + "\" is not checked out.");
                item["Values"]["CheckoutUser"] = JValue.CreateNull();
                Versioning.DropLast(list, item, true);
            });
        }

        public void Publish(string comment)
        {
            Change((list, item, user) =>
            {
                var v = (JObject)item["Values"];
                v["_UIVersionString"] = Versioning.Publish((string)v["_UIVersionString"]);
                v["_CheckinComment"] = comment ?? "";
                if ((bool)(list.Json["EnableModeration"] ?? false)) v["_ModerationStatus"] = 2;
            });
        }

        public void UnPublish(string comment) { Change((list, item, user) => { item["Values"]["_ModerationStatus"] = 3; }); }
        public void Approve(string comment) { Change((list, item, user) => { item["Values"]["_ModerationStatus"] = 0; item["Values"]["_ModerationComments"] = comment ?? ""; }); }
        public void Deny(string comment) { Change((list, item, user) => { item["Values"]["_ModerationStatus"] = 1; item["Values"]["_ModerationComments"] = comment ?? ""; }); }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                StoreList list;
                var item = Item(out list);
                var disk = SiteStore.PathFor(Context.Host, Url());
                if (item != null) { Versioning.DeleteItem(list, item); list.Save(); }
                else if (System.IO.File.Exists(disk)) System.IO.File.Delete(disk);
                else throw ServerException.NotFound("File Not Found.");
            });
        }

        public ClientResult<Guid> Recycle() { DeleteObject(); return new ClientResult<Guid>(Guid.NewGuid()); }

        public void MoveTo(string newUrl, MoveOperations flags)
        {
            Context.Enqueue(() =>
            {
                var from = Url();
                var to = FileStore.ToServerRelative(Context, newUrl);
                var content = FileStore.Read(Context, from);
                if (content == null) throw ServerException.NotFound("File Not Found.");
                var src = SiteStore.ListContaining(Context.Host, from);
                var dst = SiteStore.ListContaining(Context.Host, to);
                if (src != null && dst != null && src.Id == dst.Id)
                {
                    if (src.ItemByUrl(to) != null && (flags & MoveOperations.Overwrite) == 0) throw FileStore.Exists(to);
                    if (src.ItemByUrl(to) != null) Versioning.DeleteItem(src, src.ItemByUrl(to));
                    Versioning.MoveTree(src, from, to);
                    src.Save();
                    return;
                }
                FileStore.Write(Context, to, content, (flags & MoveOperations.Overwrite) != 0);
                src = SiteStore.ListContaining(Context.Host, from);
                var item = src == null ? null : src.ItemByUrl(from);
                if (item != null) { Versioning.DeleteItem(src, item); src.Save(); }
                else System.IO.File.Delete(SiteStore.PathFor(Context.Host, from));
            });
        }

        public void CopyTo(string strNewUrl, bool bOverWrite)
        {
            Context.Enqueue(() =>
            {
                var content = FileStore.Read(Context, Url());
                if (content == null) throw ServerException.NotFound("File Not Found.");
                FileStore.Write(Context, strNewUrl, content, bOverWrite);
            });
        }

        public ClientResult<Stream> OpenBinaryStream()
        {
            var result = new ClientResult<Stream>();
            Context.Enqueue(() =>
            {
                var bytes = FileStore.Read(Context, Url());
                if (bytes == null) throw ServerException.NotFound("File Not Found.");
                result.Value = new MemoryStream(bytes);
            });
            return result;
        }

        public void SaveBinary(FileSaveBinaryInformation parameters)
        {
            var bytes = parameters.Content ?? FileStore.ReadAll(parameters.ContentStream);
            Context.Enqueue(() => FileStore.Write(Context, Url(), bytes, true));
        }

        public WebParts.LimitedWebPartManager GetLimitedWebPartManager(WebParts.PersonalizationScope scope)
        {
            return new WebParts.LimitedWebPartManager(Context, this, scope);
        }

        /// <summary>Reads a file at once, outside the request queue.</summary>
        public static FileInformation OpenBinaryDirect(ClientContext context, string serverRelativeUrl)
        {
            byte[] bytes;
            lock (SiteStore.Lock) bytes = FileStore.Read(context, serverRelativeUrl);
            if (bytes == null) throw new WebException("The remote server returned an error: (404) Not Found.", WebExceptionStatus.ProtocolError);
            return new FileInformation(new MemoryStream(bytes), null);
        }

        /// <summary>Writes a file at once, outside the request queue.</summary>
        public static void SaveBinaryDirect(ClientContext context, string serverRelativeUrl, Stream stream, bool overwriteIfExists)
        {
            var bytes = FileStore.ReadAll(stream);
            try
            {
                lock (SiteStore.Lock) FileStore.Write(context, serverRelativeUrl, bytes, overwriteIfExists);
            }
            catch (ServerException ex)
            {
                throw new WebException("The remote server returned an error: (409) Conflict. " + ex.Message, WebExceptionStatus.ProtocolError);
            }
        }
    }

    public class FileCollection : ClientObjectCollection<File>
    {
        private readonly Folder _folder;
        internal FileCollection(ClientRuntimeContext ctx, Folder folder) : base(ctx) { _folder = folder; }

        protected override IEnumerable<File> Fetch()
        {
            var url = _folder.Url();
            var list = SiteStore.ListContaining(Context.Host, url);
            IEnumerable<string> urls;
            if (list != null && !Folder.IsAttachmentPath(list, url))
            {
                urls = list.Items.OfType<JObject>()
                    .Where(i => (int)(i["FSObjType"] ?? 0) == 0 && string.Equals((string)i["Values"]["FileDirRef"], url, StringComparison.OrdinalIgnoreCase) && list.IsLibrary)
                    .Select(i => (string)i["Values"]["FileRef"]).ToList();
            }
            else
            {
                var disk = SiteStore.PathFor(Context.Host, url);
                if (!Directory.Exists(disk)) throw ServerException.NotFound("File Not Found.");
                urls = Directory.GetFiles(disk).Where(f => !Path.GetFileName(f).StartsWith("_")).Select(f => url.TrimEnd('/') + "/" + Path.GetFileName(f)).ToList();
            }
            return urls.Select(u => { var f = new File(Context, u); f.Refresh(); return f; }).ToList();
        }

        public File Add(FileCreationInformation parameters)
        {
            var folderUrl = _folder.Url();
            var name = parameters.Url ?? "";
            var bytes = parameters.Content ?? FileStore.ReadAll(parameters.ContentStream);
            var file = new File(Context, null);
            file.UrlResolver = () => name.StartsWith("/") || name.Contains("://") ? FileStore.ToServerRelative(Context, name) : folderUrl.TrimEnd('/') + "/" + name;
            bool overwrite = parameters.Overwrite;
            Context.Enqueue(() => FileStore.Write(Context, file.Url(), bytes, overwrite));
            return file;
        }

        public File AddTemplateFile(string urlOfFile, TemplateFileType templateFileType)
        {
            return Add(new FileCreationInformation { Url = urlOfFile, Content = new byte[0], Overwrite = false });
        }

        public File GetByUrl(string url)
        {
            var folderUrl = _folder.Url();
            return new File(Context, url.StartsWith("/") ? url : folderUrl.TrimEnd('/') + "/" + url);
        }
    }

    public class FileVersion : ClientObject
    {
        internal FileVersion(ClientRuntimeContext ctx, StoreList list, JObject item, JObject version, string webUrl) : base(ctx)
        {
            var label = (string)version["Label"];
            var parts = label.Split('.');
            int id = int.Parse(parts[0], CultureInfo.InvariantCulture) * 512 + (parts.Length > 1 ? int.Parse(parts[1], CultureInfo.InvariantCulture) : 0);
            var fileRef = (string)item["Values"]["FileRef"];
            var relToWeb = fileRef.Substring(Math.Min(fileRef.Length, webUrl.TrimEnd('/').Length)).TrimStart('/');
            Values["ID"] = id; Values["VersionLabel"] = label; Values["IsCurrentVersion"] = false;
            Values["Created"] = DateTime.Parse((string)version["Created"], null, DateTimeStyles.RoundtripKind);
            Values["Size"] = (int)(long)(version["Size"] ?? 0L);
            Values["CheckInComment"] = (string)version["CheckInComment"] ?? "";
            Values["Url"] = "_vti_history/" + id + "/" + relToWeb;
            var by = version["CreatedBy"] as JObject;
            Values["CreatedById"] = by == null ? 0 : (int)by["LookupId"];
            Loaded = true;
        }

        internal override void Refresh() { }

        public int ID { get { return Get<int>("ID"); } }
        public string VersionLabel { get { return Get<string>("VersionLabel"); } }
        public bool IsCurrentVersion { get { return Get<bool>("IsCurrentVersion"); } }
        public DateTime Created { get { return Get<DateTime>("Created"); } }
        public int Size { get { return Get<int>("Size"); } }
        public string CheckInComment { get { return Get<string>("CheckInComment"); } }
        public string Url { get { return Get<string>("Url"); } }
        public User CreatedBy { get { return new User(Context, Get<int>("CreatedById")); } }

        public ClientResult<Stream> OpenBinaryStream()
        {
            var result = new ClientResult<Stream>();
            Context.Enqueue(() =>
            {
                var bytes = FileStore.Read(Context, Context.WebServerRelativeUrl.TrimEnd('/') + "/" + Url);
                if (bytes == null) throw ServerException.NotFound("File Not Found.");
                result.Value = new MemoryStream(bytes);
            });
            return result;
        }
    }

    public class FileVersionCollection : ClientObjectCollection<FileVersion>
    {
        private readonly File _file;
        internal FileVersionCollection(ClientRuntimeContext ctx, File file) : base(ctx) { _file = file; }

        protected override IEnumerable<FileVersion> Fetch()
        {
            var url = _file.Url();
            var list = SiteStore.ListContaining(Context.Host, url);
            var item = list == null ? null : list.ItemByUrl(url);
            if (item == null) throw ServerException.NotFound("File Not Found.");
            return ((JArray)(item["Versions"] ?? new JArray())).OfType<JObject>().Select(v => new FileVersion(Context, list, item, v, Context.WebServerRelativeUrl)).ToList();
        }

        public FileVersion GetById(int versionid) { return this.FirstOrDefault(v => v.ID == versionid); }

        private void Remove(Func<JObject, bool> which)
        {
            Context.Enqueue(() =>
            {
                var url = _file.Url();
                var list = SiteStore.ListContaining(Context.Host, url);
                var item = list == null ? null : list.ItemByUrl(url);
                if (item == null) throw ServerException.NotFound("File Not Found.");
                foreach (var v in ((JArray)(item["Versions"] ?? new JArray())).OfType<JObject>().Where(which).ToList())
                {
                    var hist = Versioning.HistoryPath(list, item, (string)v["Label"]);
                    if (System.IO.File.Exists(hist)) System.IO.File.Delete(hist);
                    v.Remove();
                }
                list.Save();
            });
        }

        public void DeleteAll() { Remove(v => true); }
        public void DeleteByID(int vid) { Remove(v => LabelId((string)v["Label"]) == vid); }
        public void DeleteByLabel(string versionlabel) { Remove(v => (string)v["Label"] == versionlabel); }

        public void RestoreByLabel(string versionlabel)
        {
            Context.Enqueue(() =>
            {
                var url = _file.Url();
                var list = SiteStore.ListContaining(Context.Host, url);
                var item = list == null ? null : list.ItemByUrl(url);
                if (item == null) throw ServerException.NotFound("File Not Found.");
                var hist = Versioning.HistoryPath(list, item, versionlabel);
                if (!System.IO.File.Exists(hist)) throw ServerException.NotFound("Version " + versionlabel + " not found.");
                FileStore.Write(Context, url, System.IO.File.ReadAllBytes(hist), true);
            });
        }

        private static int LabelId(string label)
        {
            var p = label.Split('.');
            return int.Parse(p[0], CultureInfo.InvariantCulture) * 512 + (p.Length > 1 ? int.Parse(p[1], CultureInfo.InvariantCulture) : 0);
        }
    }

    public class ListItemVersion : ClientObject
    {
        internal ListItemVersion(ClientRuntimeContext ctx, StoreList list, JObject version) : base(ctx)
        {
            var label = (string)version["Label"];
            var p = label.Split('.');
            Values["VersionId"] = int.Parse(p[0], CultureInfo.InvariantCulture) * 512 + (p.Length > 1 ? int.Parse(p[1], CultureInfo.InvariantCulture) : 0);
            Values["VersionLabel"] = label;
            Values["IsCurrentVersion"] = version["Current"] != null && (bool)version["Current"];
            Values["Created"] = DateTime.Parse((string)version["Created"], null, DateTimeStyles.RoundtripKind);
            var by = version["CreatedBy"] as JObject;
            Values["CreatedById"] = by == null ? 0 : (int)by["LookupId"];
            FieldValuesStore = ((JObject)version["Values"]).Properties().ToDictionary(x => x.Name, x => FieldValueStore.FromStore(list, x.Name, x.Value));
            Loaded = true;
        }
        internal Dictionary<string, object> FieldValuesStore;
        internal override void Refresh() { }
        public int VersionId { get { return Get<int>("VersionId"); } }
        public string VersionLabel { get { return Get<string>("VersionLabel"); } }
        public bool IsCurrentVersion { get { return Get<bool>("IsCurrentVersion"); } }
        public DateTime Created { get { return Get<DateTime>("Created"); } }
        public User CreatedBy { get { return new User(Context, Get<int>("CreatedById")); } }
        public Dictionary<string, object> FieldValues { get { return new Dictionary<string, object>(FieldValuesStore); } }
        public object this[string fieldName] { get { object v; return FieldValuesStore.TryGetValue(fieldName, out v) ? v : null; } }
    }

    public class AttachmentCreationInformation
    {
        public string FileName { get; set; }
        public Stream ContentStream { get; set; }
    }

    public class Attachment : ClientObject
    {
        internal Attachment(ClientRuntimeContext ctx, string url) : base(ctx)
        {
            Values["ServerRelativeUrl"] = url; Values["FileName"] = url.Substring(url.LastIndexOf('/') + 1); Loaded = true;
        }
        internal override void Refresh() { }
        public string FileName { get { return Get<string>("FileName"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl"); } }
        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var disk = SiteStore.PathFor(Context.Host, ServerRelativeUrl);
                if (!System.IO.File.Exists(disk)) throw ServerException.NotFound("File Not Found.");
                System.IO.File.Delete(disk);
            });
        }
    }

    /// <summary>Attachments of a list item: files under &lt;list root&gt;/Attachments/&lt;item id&gt;.</summary>
    public class AttachmentCollection : ClientObjectCollection<Attachment>
    {
        private readonly ListItem _item;
        internal AttachmentCollection(ClientRuntimeContext ctx, ListItem item) : base(ctx) { _item = item; }

        private string FolderUrl(out StoreList list)
        {
            var it = _item.StoreItem(out list);
            return list.RootUrl + "/Attachments/" + (int)it["Id"];
        }

        protected override IEnumerable<Attachment> Fetch()
        {
            StoreList list;
            var url = FolderUrl(out list);
            var disk = SiteStore.PathFor(Context.Host, url);
            if (!Directory.Exists(disk)) return new List<Attachment>();
            return Directory.GetFiles(disk).Select(f => new Attachment(Context, url + "/" + Path.GetFileName(f))).ToList();
        }

        public Attachment Add(AttachmentCreationInformation attachmentCreationInfo)
        {
            var bytes = FileStore.ReadAll(attachmentCreationInfo.ContentStream);
            var att = new Attachment(Context, "/" + attachmentCreationInfo.FileName);
            Context.Enqueue(() =>
            {
                StoreList list;
                var url = FolderUrl(out list);
                if (!(bool)(list.Json["EnableAttachments"] ?? false)) throw ServerException.Argument("Attachments are disabled for this list.");
                var disk = SiteStore.PathFor(Context.Host, url + "/" + attachmentCreationInfo.FileName);
                if (System.IO.File.Exists(disk)) throw FileStore.Exists(url + "/" + attachmentCreationInfo.FileName);
                Directory.CreateDirectory(Path.GetDirectoryName(disk));
                System.IO.File.WriteAllBytes(disk, bytes);
                StoreList l; var it = _item.StoreItem(out l);
                it["Values"]["Attachments"] = true;
                l.Save();
                att.Values["ServerRelativeUrl"] = url + "/" + attachmentCreationInfo.FileName;
            });
            return att;
        }

        public Attachment GetByFileName(string fileName) { return this.FirstOrDefault(a => string.Equals(a.FileName, fileName, StringComparison.OrdinalIgnoreCase)); }
    }
}
