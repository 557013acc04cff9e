// Stand-in for SharePoint's REST endpoint /_api: a list, its items, files, versions and attachments.
// Called paths (SPListCache.MountAsync, SPItemCache.RestHandler, SPItemVersionCache.RestHandler,
// SPAttachmentCache.RestHandler), all computed from the stored list:
//   GET web/lists(guid'x')                        -> <List><List Title BaseType … /></List> (the form SPListCache reads)
//   GET web/lists(guid'x')/RootFolder             -> <List><List ServerRelativeUrl … /></List>
//   GET web/lists(guid'x')/Fields|Views|ContentTypes -> Atom feeds (d:InternalName, d:Title, d:Id …)
//   GET web/lists(guid'x')/items[?$select=&$top=] -> Atom feed of item entries (m:properties)
//   GET web/lists(guid'x')/items(n)[?$select=]    -> one item entry
//   GET web/lists(guid'x')/items(n)/file          -> SP.File entry (d:Name, d:ServerRelativeUrl, d:Length, d:UIVersion, d:UniqueId)
//   GET web/lists(guid'x')/items(n)/file/versions -> feed of SP.FileVersion (d:VersionLabel, d:Url, d:Length, d:Created)
//   GET web/lists(guid'x')/items(n)/file/$value   -> the file's content
//   GET web/lists(guid'x')/items(n)/versions(v)/fileversion/$value -> content of an earlier version
//   GET web/lists(guid'x')/items(n)/AttachmentFiles -> feed of SP.Attachment (d:FileName, d:ServerRelativeUrl)
//   GET web/lists(guid'x')/items(n)/attachmentfiles(@v)/$value?@v='name' -> the attachment's content
//   GET web/GetFileByServerRelativeUrl(@v)/length|versions, GetFileByServerRelativePath(decodedurl=@v)/… ?@v='url'
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class RestItems
    {
        private const string D = "http://schemas.microsoft.com/ado/2007/08/dataservices";
        private const string M = "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata";

        private static readonly Regex ListPath = new Regex(@"^web/lists\(guid'(?<id>[0-9a-fA-F-]{36})'\)(?<rest>/.*)?$", RegexOptions.IgnoreCase);
        private static readonly Regex ItemPath = new Regex(@"^/items\((?<n>\d+)\)(?<rest>/.*)?$", RegexOptions.IgnoreCase);
        private static readonly Regex FilePath = new Regex(@"^web/(GetFileByServerRelativeUrl\(@v\)|GetFileByServerRelativePath\(decodedurl=@v\))/(?<what>length|versions)$", RegexOptions.IgnoreCase);

        /// <summary>Answers the paths above; false when the path is none of them.</summary>
        public static bool TryHandle(StandInRequest req, StoreWeb web, string tail)
        {
            if (req.Method != "GET" && req.Method != "HEAD") return false;
            var query = HttpUtility.ParseQueryString(req.Request.Url.Query);
            var file = FilePath.Match(tail);
            if (file.Success)
            {
                string url = StoreAccess.ServerRelative(Alias(query["@v"]), web);
                lock (req.Server.Store.Lock)
                {
                    StoreList list = SiteStore.ListContaining(req.Host, url);
                    string disk = list == null ? null : DiskPath(list, url);
                    if (disk == null || !File.Exists(disk))
                    {
                        NotFound(req);
                        return true;
                    }
                    if (file.Groups["what"].Value.Equals("length", StringComparison.OrdinalIgnoreCase))
                    {
                        req.WriteText(200, "application/xml;charset=utf-8", "<?xml version=\"1.0\" encoding=\"utf-8\"?><d:Length xmlns:d=\"" + D + "\" xmlns:m=\"" + M + "\" m:type=\"Edm.Int64\">" + new FileInfo(disk).Length.ToString(CultureInfo.InvariantCulture) + "</d:Length>");
                        return true;
                    }
                    var item = list.ItemByUrl(url);
                    if (item == null)
                    {
                        NotFound(req);
                        return true;
                    }
                    WriteFeed(req, web, Versions(req, list, item));
                }
                return true;
            }
            var m = ListPath.Match(tail);
            if (!m.Success) return false;
            lock (req.Server.Store.Lock)
            {
                StoreList list = web.ListById(Guid.Parse(m.Groups["id"].Value));
                if (list == null)
                {
                    NotFound(req);
                    return true;
                }
                string rest = m.Groups["rest"].Value;
                switch (rest.ToLowerInvariant())
                {
                    case "":
                        WriteList(req, ListAttributes(list));
                        return true;
                    case "/rootfolder":
                        WriteList(req, new[]
                        {
                            new KeyValuePair<string, string>("Name", list.RootUrl.Substring(list.RootUrl.LastIndexOf('/') + 1)),
                            new KeyValuePair<string, string>("ServerRelativeUrl", list.RootUrl),
                            new KeyValuePair<string, string>("ItemCount", list.Items.Count.ToString(CultureInfo.InvariantCulture)),
                        });
                        return true;
                    case "/fields":
                        WriteFeed(req, web, StoreAccess.FieldSchemas(list).Select(FieldEntry));
                        return true;
                    case "/views":
                        WriteFeed(req, web, list.Views.OfType<JObject>().Select(v => Entry("SP.View", v.Properties().Where(p => p.Value.Type != JTokenType.Object && p.Value.Type != JTokenType.Array).Select(p => Prop(p.Name, StoreAccess.PlainValue(p.Value))))));
                        return true;
                    case "/contenttypes":
                        WriteFeed(req, web, list.ContentTypes.OfType<JObject>().Select(c => Entry("SP.ContentType", new[]
                        {
                            Prop("StringId", (string)c["Id"]),
                            Prop("Name", (string)c["Name"]),
                            Prop("Description", (string)c["Description"] ?? ""),
                            Prop("Group", (string)c["Group"] ?? ""),
                        })));
                        return true;
                    case "/items":
                        IEnumerable<JObject> items = StoreAccess.Items(list);
                        int top;
                        if (int.TryParse(query["$top"], out top)) items = items.Take(top);
                        WriteFeed(req, web, items.Select(i => ItemEntry(req, list, i, query["$select"])).ToList());
                        return true;
                }
                var im = ItemPath.Match(rest);
                if (!im.Success) return false;
                JObject item = list.ItemById(int.Parse(im.Groups["n"].Value, CultureInfo.InvariantCulture));
                if (item == null)
                {
                    NotFound(req);
                    return true;
                }
                int id = (int)item["Id"];
                string itemRest = im.Groups["rest"].Value.ToLowerInvariant();
                string fileRef = StoreAccess.FileRef(item);
                string fileDisk = list.DiskPath(fileRef);
                bool isFile = list.IsLibrary && !StoreAccess.IsFolder(item) && File.Exists(fileDisk);
                switch (itemRest)
                {
                    case "":
                        WriteEntry(req, web, ItemEntry(req, list, item, query["$select"]));
                        return true;
                    case "/file":
                        if (!isFile) { NotFound(req); return true; }
                        WriteEntry(req, web, FileEntry(list, item, fileDisk));
                        return true;
                    case "/file/versions":
                        if (!isFile) { NotFound(req); return true; }
                        WriteFeed(req, web, Versions(req, list, item));
                        return true;
                    case "/file/$value":
                        if (!isFile) { NotFound(req); return true; }
                        req.WriteBytes(200, "application/octet-stream", File.ReadAllBytes(fileDisk));
                        return true;
                    case "/attachmentfiles":
                        string dir = AttachmentFolder(list, id);
                        WriteFeed(req, web, (Directory.Exists(dir) ? Directory.GetFiles(dir).OrderBy(f => f, StringComparer.OrdinalIgnoreCase) : Enumerable.Empty<string>())
                            .Select(f => Entry("SP.Attachment", new[]
                            {
                                Prop("FileName", Path.GetFileName(f)),
                                Prop("ServerRelativeUrl", list.RootUrl + "/Attachments/" + id.ToString(CultureInfo.InvariantCulture) + "/" + Path.GetFileName(f)),
                            })).ToList());
                        return true;
                    case "/attachmentfiles(@v)/$value":
                        string attachment = Path.Combine(AttachmentFolder(list, id), Path.GetFileName(Alias(query["@v"])));
                        if (!File.Exists(attachment)) { NotFound(req); return true; }
                        req.WriteBytes(200, "application/octet-stream", File.ReadAllBytes(attachment));
                        return true;
                }
                var vm = Regex.Match(itemRest, @"^/versions\((?<v>\d+)\)/fileversion/\$value$");
                if (vm.Success && isFile)
                {
                    int wanted = int.Parse(vm.Groups["v"].Value, CultureInfo.InvariantCulture);
                    string current = (string)StoreAccess.Values(item)["_UIVersionString"] ?? "1.0";
                    string path = StoreAccess.UiVersion(current) == wanted ? fileDisk : null;
                    var version = ((JArray)item["Versions"] ?? new JArray()).OfType<JObject>().FirstOrDefault(v => StoreAccess.UiVersion((string)v["Label"]) == wanted);
                    if (version != null) path = StoreAccess.HistoryPath(list, id, (string)version["Label"]);
                    if (path == null || !File.Exists(path)) { NotFound(req); return true; }
                    req.WriteBytes(200, "application/octet-stream", File.ReadAllBytes(path));
                    return true;
                }
                return false;
            }
        }

        // ---- values -------------------------------------------------------------------------

        /// <summary>The value of an @v alias ('…' with '' for a quote, path segments escaped).</summary>
        private static string Alias(string value)
        {
            value = (value ?? "").Trim();
            if (value.Length >= 2 && value[0] == '\'' && value[value.Length - 1] == '\'') value = value.Substring(1, value.Length - 2);
            return Uri.UnescapeDataString(value.Replace("''", "'"));
        }

        private static string AttachmentFolder(StoreList list, int id) => Path.Combine(list.Folder, "Attachments", id.ToString(CultureInfo.InvariantCulture));

        /// <summary>The disk path of a file or attachment at a server-relative URL of the list.</summary>
        private static string DiskPath(StoreList list, string url)
        {
            string attachments = list.RootUrl + "/Attachments/";
            if (url.StartsWith(attachments, StringComparison.OrdinalIgnoreCase))
            {
                var parts = url.Substring(attachments.Length).Split('/');
                return parts.Length == 2 ? Path.Combine(list.Folder, "Attachments", parts[0], parts[1]) : null;
            }
            return list.DiskPath(url);
        }

        private static IEnumerable<KeyValuePair<string, string>> ListAttributes(StoreList list)
        {
            var j = list.Json;
            return new[]
            {
                new KeyValuePair<string, string>("ID", Soap.Braced(list.Id)),
                new KeyValuePair<string, string>("Title", list.Title),
                new KeyValuePair<string, string>("BaseType", list.BaseType.ToString(CultureInfo.InvariantCulture)),
                new KeyValuePair<string, string>("BaseTemplate", list.BaseTemplate.ToString(CultureInfo.InvariantCulture)),
                new KeyValuePair<string, string>("ItemCount", list.Items.Count.ToString(CultureInfo.InvariantCulture)),
                new KeyValuePair<string, string>("EnableVersioning", Soap.Bool((bool)(j["EnableVersioning"] ?? false))),
                new KeyValuePair<string, string>("EnableMinorVersions", Soap.Bool((bool)(j["EnableMinorVersions"] ?? false))),
                new KeyValuePair<string, string>("LastItemModifiedDate", Soap.IsoDate(StoreAccess.Date(j["LastItemModifiedDate"], DateTime.UtcNow))),
                new KeyValuePair<string, string>("ParentWebUrl", list.Web.ServerRelativeUrl),
                new KeyValuePair<string, string>("RoleAssignmentScopeUrl", Soap.Braced(list.RoleAssignments.Count > 0 ? list.Id : list.Web.Id)),
            };
        }

        private static string FieldEntry(XElement f)
        {
            return Entry("SP.Field", new[]
            {
                Prop("Id", (string)f.Attribute("ID") ?? "", "Edm.Guid"),
                Prop("InternalName", (string)f.Attribute("Name") ?? ""),
                Prop("StaticName", (string)f.Attribute("StaticName") ?? (string)f.Attribute("Name") ?? ""),
                Prop("Title", (string)f.Attribute("DisplayName") ?? ""),
                Prop("TypeAsString", (string)f.Attribute("Type") ?? "Text"),
                Prop("Hidden", ((string)f.Attribute("Hidden") ?? "FALSE").Equals("TRUE", StringComparison.OrdinalIgnoreCase) ? "true" : "false", "Edm.Boolean"),
                Prop("ReadOnlyField", ((string)f.Attribute("ReadOnly") ?? "FALSE").Equals("TRUE", StringComparison.OrdinalIgnoreCase) ? "true" : "false", "Edm.Boolean"),
                Prop("SchemaXml", f.ToString(SaveOptions.DisableFormatting)),
            });
        }

        /// <summary>An item's properties as REST names them (OData_ before a leading underscore).</summary>
        private static string ItemEntry(StandInRequest req, StoreList list, JObject item, string select)
        {
            var values = StoreAccess.Values(item);
            int id = (int)item["Id"];
            bool folder = StoreAccess.IsFolder(item);
            var props = new List<KeyValuePair<string, string>>();
            foreach (var p in values.Properties())
            {
                if (p.Value.Type == JTokenType.Object && p.Value["LookupId"] != null)
                    props.Add(Prop(RestName(p.Name) + "Id", (string)p.Value["LookupId"], "Edm.Int32"));
                else if (p.Name != "Created" && p.Name != "Modified")
                    props.Add(Prop(RestName(p.Name), StoreAccess.PlainValue(p.Value)));
            }
            string label = (string)values["_UIVersionString"] ?? "1.0";
            props.RemoveAll(p => p.Key == "OData__UIVersionString" || p.Key == "Title");
            props.Add(Prop("FileSystemObjectType", folder ? "1" : "0", "Edm.Int32"));
            props.Add(Prop("Id", id.ToString(CultureInfo.InvariantCulture), "Edm.Int32"));
            props.Add(Prop("ID", id.ToString(CultureInfo.InvariantCulture), "Edm.Int32"));
            props.Add(Prop("ContentTypeId", Rows.ContentTypeId(list, folder)));
            props.Add(Prop("Title", (string)values["Title"] ?? ""));
            props.Add(Prop("OData__ModerationStatus", (string)values["_ModerationStatus"] ?? "0", "Edm.Int32"));
            props.Add(Prop("Created", Soap.IsoDate(StoreAccess.Date(values["Created"], DateTime.UtcNow)), "Edm.DateTime"));
            props.Add(Prop("Modified", Soap.IsoDate(StoreAccess.Date(values["Modified"], DateTime.UtcNow)), "Edm.DateTime"));
            props.Add(Prop("Attachments", Directory.Exists(AttachmentFolder(list, id)) && Directory.GetFiles(AttachmentFolder(list, id)).Length > 0 ? "true" : "false", "Edm.Boolean"));
            props.Add(Prop("GUID", Rows.UniqueId(list, item).ToString(), "Edm.Guid"));
            props.Add(Prop("OData__UIVersionString", label));
            props.Add(Prop("HasUniqueRoleAssignments", item["RoleAssignments"] is JArray ra && ra.Count > 0 ? "true" : "false", "Edm.Boolean"));
            if (!string.IsNullOrEmpty(select))
            {
                var wanted = new HashSet<string>(select.Split(',').Select(s => s.Trim().Split('/')[0]), StringComparer.OrdinalIgnoreCase);
                props = props.Where(p => wanted.Contains(p.Key) || (p.Key.EndsWith("Id") && wanted.Contains(p.Key.Substring(0, p.Key.Length - 2)))).ToList();
            }
            return Entry("SP.Data." + list.Title.Replace(" ", "_x0020_") + "Item", props);
        }

        private static string RestName(string name) => name.StartsWith("_") ? "OData_" + name : name;

        private static string FileEntry(StoreList list, JObject item, string disk)
        {
            var values = StoreAccess.Values(item);
            string fileRef = StoreAccess.FileRef(item);
            string label = (string)values["_UIVersionString"] ?? "1.0";
            return Entry("SP.File", new[]
            {
                Prop("Length", new FileInfo(disk).Length.ToString(CultureInfo.InvariantCulture), "Edm.Int64"),
                Prop("Name", fileRef.Substring(fileRef.LastIndexOf('/') + 1)),
                Prop("ServerRelativeUrl", fileRef),
                Prop("TimeCreated", Soap.IsoDate(StoreAccess.Date(values["Created"], DateTime.UtcNow)), "Edm.DateTime"),
                Prop("TimeLastModified", Soap.IsoDate(StoreAccess.Date(values["Modified"], DateTime.UtcNow)), "Edm.DateTime"),
                Prop("UIVersion", StoreAccess.UiVersion(label).ToString(CultureInfo.InvariantCulture), "Edm.Int32"),
                Prop("UIVersionLabel", label),
                Prop("UniqueId", Rows.UniqueId(list, item).ToString(), "Edm.Guid"),
            });
        }

        /// <summary>The earlier versions of a file (the current one is the file itself), oldest first.</summary>
        private static List<string> Versions(StandInRequest req, StoreList list, JObject item)
        {
            string fileRef = StoreAccess.FileRef(item);
            string webRelative = fileRef.Substring(list.Web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/');
            var entries = new List<string>();
            foreach (var v in ((JArray)item["Versions"] ?? new JArray()).OfType<JObject>())
            {
                string label = (string)v["Label"] ?? "1.0";
                int ui = StoreAccess.UiVersion(label);
                entries.Add(Entry("SP.FileVersion", new[]
                {
                    Prop("CheckInComment", (string)v["CheckInComment"] ?? ""),
                    Prop("Created", Soap.IsoDate(StoreAccess.Date(v["Created"], DateTime.UtcNow)), "Edm.DateTime"),
                    Prop("ID", ui.ToString(CultureInfo.InvariantCulture), "Edm.Int32"),
                    Prop("IsCurrentVersion", "false", "Edm.Boolean"),
                    Prop("Length", ((long?)v["Size"] ?? 0).ToString(CultureInfo.InvariantCulture), "Edm.Int64"),
                    Prop("Size", ((long?)v["Size"] ?? 0).ToString(CultureInfo.InvariantCulture), "Edm.Int32"),
                    Prop("Url", "_vti_history/" + ui.ToString(CultureInfo.InvariantCulture) + "/" + webRelative),
                    Prop("VersionLabel", label),
                }));
            }
            return entries;
        }

        // ---- Atom ---------------------------------------------------------------------------

        private static KeyValuePair<string, string> Prop(string name, string value, string type = null)
            => new KeyValuePair<string, string>(type == null ? name : name + "\u0001" + type, value ?? "");

        private static string Entry(string category, IEnumerable<KeyValuePair<string, string>> props)
        {
            var sb = new StringBuilder("<entry><category term=\"").Append(Soap.Escape(category)).Append("\" scheme=\"http://schemas.microsoft.com/ado/2007/08/dataservices/scheme\" /><content type=\"application/xml\"><m:properties>");
            foreach (var p in props)
            {
                string[] nt = p.Key.Split('\u0001');
                string name = XmlConvertName(nt[0]);
                sb.Append("<d:").Append(name);
                if (nt.Length > 1) sb.Append(" m:type=\"").Append(nt[1]).Append('"');
                sb.Append('>').Append(Soap.Escape(p.Value)).Append("</d:").Append(name).Append('>');
            }
            return sb.Append("</m:properties></content></entry>").ToString();
        }

        private static string XmlConvertName(string name) => System.Xml.XmlConvert.EncodeLocalName(name);

        private static void WriteEntry(StandInRequest req, StoreWeb web, string entry)
        {
            string xml = "<?xml version=\"1.0\" encoding=\"utf-8\"?>" + entry.Replace("<entry>", "<entry xml:base=\"" + Soap.Escape(StoreAccess.Absolute(req, web.ServerRelativeUrl)) + "/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"" + D + "\" xmlns:m=\"" + M + "\">");
            req.WriteText(200, "application/atom+xml;type=entry;charset=utf-8", xml);
        }

        private static void WriteFeed(StandInRequest req, StoreWeb web, IEnumerable<string> entries)
        {
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
            sb.Append("<feed xml:base=\"").Append(Soap.Escape(StoreAccess.Absolute(req, web.ServerRelativeUrl))).Append("/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\">");
            sb.Append("<title /><updated>").Append(Soap.IsoDate(DateTime.UtcNow)).Append("</updated>");
            foreach (var e in entries) sb.Append(e);
            req.WriteText(200, "application/atom+xml;type=feed;charset=utf-8", sb.Append("</feed>").ToString());
        }

        /// <summary>
        /// The list form that SPListCache reads: a List element holding a List element with the
        /// values as attributes.
        /// </summary>
        private static void WriteList(StandInRequest req, IEnumerable<KeyValuePair<string, string>> attributes)
        {
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?><List><List");
            foreach (var a in attributes) sb.Append(Soap.Attr(a.Key, a.Value));
            req.WriteText(200, "application/xml;charset=utf-8", sb.Append(" /></List>").ToString());
        }

        private static void NotFound(StandInRequest req)
        {
            string xml = "<?xml version=\"1.0\" encoding=\"utf-8\"?><m:error xmlns:m=\"" + M + "\"><m:code>-2147024894, System.IO.FileNotFoundException</m:code><m:message xml:lang=\"en-US\">File Not Found.</m:message></m:error>";
            req.WriteText(404, "application/xml;charset=utf-8", xml);
        }
    }
}
