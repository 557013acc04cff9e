// Stand-in for a SharePoint server: its content database.
// The content lives in the folder store of the client-library stand-in
// (stubs/Microsoft.SharePoint.Client/SiteStore.cs documents the layout); this file only adds what
// the server's protocols need on top of it: value formatting for SOAP rows, file writes with
// version history, folder creation and item lookups by URL.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public sealed class StoreAccess
    {
        private static readonly object Sync = new object();

        public StoreAccess(string root)
        {
            // The client-library store reads its root from this variable.
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", root);
            Directory.CreateDirectory(root);
        }

        public object Lock => Sync;

        public string Root => SiteStore.Root;

        public StoreWeb FindWeb(string host, string serverRelativePath) => SiteStore.WebContaining(host, serverRelativePath);

        public static string[] Segments(string url)
        {
            var path = url ?? "";
            int q = path.IndexOfAny(new[] { '?', '#' });
            if (q >= 0) path = path.Substring(0, q);
            return path.Replace('\\', '/').Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Select(Uri.UnescapeDataString).ToArray();
        }

        public static string Normalize(string url) => "/" + string.Join("/", Segments(url));

        /// <summary>Server-relative path of an absolute or relative URL, resolved against a web.</summary>
        public static string ServerRelative(string url, StoreWeb web)
        {
            if (string.IsNullOrEmpty(url)) return web.ServerRelativeUrl;
            Uri abs;
            if (Uri.TryCreate(url, UriKind.Absolute, out abs) && (abs.Scheme == "http" || abs.Scheme == "https")) return Normalize(abs.AbsolutePath);
            if (url.StartsWith("/")) return Normalize(url);
            return Normalize(web.ServerRelativeUrl.TrimEnd('/') + "/" + url);
        }

        public static string Absolute(StandInRequest req, string serverRelative)
        {
            return req.Authority + (serverRelative == "/" ? "" : serverRelative);
        }

        /// <summary>List of a web by title, by id ({guid} or guid), or by root-folder URL.</summary>
        public static StoreList FindList(StoreWeb web, string name)
        {
            if (web == null || string.IsNullOrEmpty(name)) return null;
            Guid id;
            if (Guid.TryParse(name.Trim('{', '}'), out id)) return web.ListById(id);
            return web.ListByTitle(name)
                ?? web.ListByUrl(ServerRelative(name, web))
                ?? web.Lists.FirstOrDefault(l => string.Equals(Path.GetFileName(l.RootUrl), name, StringComparison.OrdinalIgnoreCase));
        }

        public static StoreList ListOrFault(StoreWeb web, string name)
        {
            var list = FindList(web, name);
            if (list == null)
                throw new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.",
                    "List does not exist.\nThe page you selected contains a list that does not exist.  It may have been deleted by another user.");
            return list;
        }

        public static IEnumerable<JObject> Items(StoreList list) => list.Items.OfType<JObject>();

        public static JObject Values(JObject item) => (JObject)(item["Values"] ?? (item["Values"] = new JObject()));

        public static string FileRef(JObject item) => (string)Values(item)["FileRef"] ?? "";

        public static bool IsFolder(JObject item) => (int)(item["FSObjType"] ?? 0) == 1;

        public static DateTime Date(JToken t, DateTime fallback)
        {
            if (t == null || t.Type == JTokenType.Null) return fallback;
            if (t.Type == JTokenType.Date) return ((DateTime)t).ToUniversalTime();
            DateTime d;
            return DateTime.TryParse((string)t, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out d) ? d : fallback;
        }

        // ---- users --------------------------------------------------------------------------

        public static JObject UserRef(StoreSite site, JObject user)
        {
            if (user == null) return null;
            return new JObject { ["LookupId"] = user["Id"], ["LookupValue"] = user["Title"], ["Email"] = user["Email"] };
        }

        // ---- values as SharePoint's SOAP rows write them -----------------------------------

        /// <summary>A stored value in the text form of list rows (ows_ attributes, version collections).</summary>
        public static string RowValue(JToken v, string fieldType)
        {
            if (v == null || v.Type == JTokenType.Null) return null;
            switch (v.Type)
            {
                case JTokenType.Boolean:
                    return (bool)v ? "1" : "0";
                case JTokenType.Date:
                    return Soap.ItemDate((DateTime)v);
                case JTokenType.Integer:
                case JTokenType.Float:
                    if (fieldType == "Number" || fieldType == "Currency")
                        return Convert.ToDouble(((JValue)v).Value, CultureInfo.InvariantCulture).ToString("0.00000000000000", CultureInfo.InvariantCulture);
                    return Convert.ToString(((JValue)v).Value, CultureInfo.InvariantCulture);
                case JTokenType.Object:
                    var o = (JObject)v;
                    if (o["Url"] != null) return (string)o["Url"] + ", " + (string)o["Description"];
                    if (o["LookupId"] != null) return (string)o["LookupId"] + ";#" + (string)o["LookupValue"];
                    return o.ToString(Newtonsoft.Json.Formatting.None);
                case JTokenType.Array:
                    var parts = ((JArray)v).Select(x => x.Type == JTokenType.Object && x["LookupId"] != null
                        ? (string)x["LookupId"] + ";#" + (string)x["LookupValue"]
                        : (string)x).ToList();
                    if (parts.Count == 0) return "";
                    if (((JArray)v).Any(x => x.Type == JTokenType.Object)) return string.Join(";#", parts);
                    return ";#" + string.Join(";#", parts) + ";#";
                default:
                    string s = (string)v;
                    if (fieldType == "DateTime")
                    {
                        DateTime d;
                        if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out d)) return Soap.ItemDate(d);
                    }
                    return s;
            }
        }

        /// <summary>Plain text of a value, as a search or filter compares it.</summary>
        public static string PlainValue(JToken v)
        {
            if (v == null || v.Type == JTokenType.Null) return "";
            if (v.Type == JTokenType.Object) return (string)v["LookupValue"] ?? (string)v["Url"] ?? "";
            if (v.Type == JTokenType.Array) return string.Join("; ", v.Select(PlainValue));
            if (v.Type == JTokenType.Date) return ((DateTime)v).ToUniversalTime().ToString("o");
            if (v.Type == JTokenType.Boolean) return (bool)v ? "1" : "0";
            return Convert.ToString(((JValue)v).Value, CultureInfo.InvariantCulture);
        }

        /// <summary>Turns a text value sent by a client (UpdateListItems, RPC meta_info, Copy fields) into the stored form.</summary>
        public static JToken ParseValue(StoreSite site, string fieldType, string text)
        {
            if (text == null) return JValue.CreateNull();
            switch (fieldType)
            {
                case "Boolean":
                    return text == "1" || text.Equals("true", StringComparison.OrdinalIgnoreCase) || text.Equals("yes", StringComparison.OrdinalIgnoreCase);
                case "Number":
                case "Currency":
                    double d;
                    if (text.Length == 0) return JValue.CreateNull();
                    return double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? (JToken)d : text;
                case "Integer":
                case "Counter":
                    int i;
                    return int.TryParse(text, out i) ? (JToken)i : text;
                case "DateTime":
                    DateTime dt;
                    if (text.Length == 0) return JValue.CreateNull();
                    return DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dt)
                        ? (JToken)dt.ToString("o") : text;
                case "URL":
                    int comma = text.IndexOf(", ", StringComparison.Ordinal);
                    return comma < 0 ? new JObject { ["Url"] = text, ["Description"] = text }
                        : new JObject { ["Url"] = text.Substring(0, comma), ["Description"] = text.Substring(comma + 2) };
                case "User":
                case "Lookup":
                    return LookupValue(site, fieldType, text);
                case "UserMulti":
                case "LookupMulti":
                    var arr = new JArray();
                    var parts = text.Split(new[] { ";#" }, StringSplitOptions.None);
                    for (int k = 0; k + 1 < parts.Length; k += 2)
                        if (parts[k].Length > 0) arr.Add(LookupValue(site, fieldType, parts[k] + ";#" + parts[k + 1]));
                    if (arr.Count == 0 && text.Length > 0) arr.Add(LookupValue(site, fieldType, text));
                    return arr;
                case "MultiChoice":
                    return new JArray(text.Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries));
                default:
                    return text;
            }
        }

        private static JToken LookupValue(StoreSite site, string fieldType, string text)
        {
            if (text.Length == 0) return JValue.CreateNull();
            int id;
            string label = text;
            int sep = text.IndexOf(";#", StringComparison.Ordinal);
            if (sep >= 0)
            {
                label = text.Substring(sep + 2);
                text = text.Substring(0, sep);
            }
            if (fieldType.StartsWith("User"))
            {
                JObject user = int.TryParse(text, out id) ? site.UserById(id) : site.UserByLogin(text) ?? site.UserByLogin(label);
                if (user == null && !int.TryParse(text, out id)) user = site.EnsureUser(text, null, null);
                if (user != null) return UserRef(site, user);
            }
            if (int.TryParse(text, out id)) return new JObject { ["LookupId"] = id, ["LookupValue"] = label == text ? "" : label };
            return new JObject { ["LookupId"] = 0, ["LookupValue"] = label };
        }

        // ---- fields --------------------------------------------------------------------------

        public static List<System.Xml.Linq.XElement> FieldSchemas(StoreList list)
            => list.Fields.Select(f => System.Xml.Linq.XElement.Parse((string)f)).ToList();

        public static string FieldType(StoreList list, string name)
        {
            var f = list.FieldSchema(name);
            return (string)f?.Attribute("Type") ?? "Text";
        }

        // ---- folders and files -------------------------------------------------------------

        /// <summary>The list root's disk folder holds the history of earlier file versions.</summary>
        public static string HistoryPath(StoreList list, int itemId, string label)
            => Path.Combine(list.Folder, "_vti_history", itemId.ToString(CultureInfo.InvariantCulture), label);

        /// <summary>Creates the folder items (and disk folders) of every missing segment between the list root and folderUrl.</summary>
        public static void EnsureFolder(StoreList list, string folderUrl, JObject user)
        {
            string root = list.RootUrl;
            folderUrl = Normalize(folderUrl);
            if (folderUrl.Length <= root.Length) return;
            var rest = folderUrl.Substring(root.Length).Trim('/').Split('/');
            string current = root;
            foreach (var seg in rest)
            {
                current = current + "/" + seg;
                if (list.ItemByUrl(current) == null)
                {
                    var item = list.NewItem(1, current);
                    var values = Values(item);
                    values["Title"] = seg;
                    if (user != null) { values["Author"] = UserRef(null, user); values["Editor"] = UserRef(null, user); }
                }
                Directory.CreateDirectory(list.DiskPath(current));
            }
        }

        /// <summary>
        /// Writes a file into a library at a server-relative URL. An existing file keeps its item;
        /// with versioning on, its current content and values become an earlier version first.
        /// Returns the item. The caller saves the list.
        /// </summary>
        public static JObject PutFile(StoreList list, string fileUrl, byte[] content, JObject user, string comment)
        {
            fileUrl = Normalize(fileUrl);
            string dir = fileUrl.Substring(0, fileUrl.LastIndexOf('/'));
            EnsureFolder(list, dir, user);
            string disk = list.DiskPath(fileUrl);
            var item = list.ItemByUrl(fileUrl);
            var now = DateTime.UtcNow;
            if (item == null)
            {
                item = list.NewItem(0, fileUrl);
                var v = Values(item);
                if (user != null) v["Author"] = UserRef(null, user);
                v["_UIVersionString"] = v["_UIVersionString"] ?? "1.0";
            }
            else
            {
                SnapshotIfVersioned(list, item);
            }
            Directory.CreateDirectory(Path.GetDirectoryName(disk));
            File.WriteAllBytes(disk, content);
            var values = Values(item);
            values["Modified"] = now.ToString("o");
            if (user != null) values["Editor"] = UserRef(null, user);
            values["File_x0020_Size"] = content.LongLength;
            values["_CheckinComment"] = comment ?? "";
            return item;
        }

        /// <summary>
        /// With versioning on, the current state of an item (its values, and for a file its content) becomes an
        /// earlier version before a change, and the label goes to the next major version.
        /// </summary>
        public static void SnapshotIfVersioned(StoreList list, JObject item)
        {
            if (!(bool)(list.Json["EnableVersioning"] ?? false)) return;
            var values = Values(item);
            string label = (string)values["_UIVersionString"] ?? "1.0";
            string disk = list.DiskPath(FileRef(item));
            bool file = !IsFolder(item) && File.Exists(disk);
            if (file)
            {
                string hist = HistoryPath(list, (int)item["Id"], label);
                Directory.CreateDirectory(Path.GetDirectoryName(hist));
                File.Copy(disk, hist, true);
            }
            var versions = (JArray)(item["Versions"] ?? (item["Versions"] = new JArray()));
            versions.Add(new JObject
            {
                ["Label"] = label,
                ["Created"] = values["Modified"] ?? DateTime.UtcNow.ToString("o"),
                ["CreatedById"] = values["Editor"] is JObject ed ? ed["LookupId"] : null,
                ["Size"] = file ? new FileInfo(disk).Length : 0,
                ["CheckInComment"] = values["_CheckinComment"] ?? "",
                ["Values"] = values.DeepClone()
            });
            values["_UIVersionString"] = NextMajor(label);
        }

        public static string NextMajor(string label)
        {
            double d;
            if (!double.TryParse(label, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return "1.0";
            return ((int)Math.Floor(d) + 1).ToString(CultureInfo.InvariantCulture) + ".0";
        }

        /// <summary>Internal version number as list rows give it (_UIVersion): major * 512 + minor.</summary>
        public static int UiVersion(string label)
        {
            var parts = (label ?? "1.0").Split('.');
            int major = 1, minor = 0;
            int.TryParse(parts[0], out major);
            if (parts.Length > 1) int.TryParse(parts[1], out minor);
            return major * 512 + minor;
        }

        /// <summary>The item a server-relative URL names, with its list (file, folder, or list form such as DispForm.aspx?ID=).</summary>
        public static JObject ItemAt(string host, string serverRelative, out StoreList list)
        {
            list = SiteStore.ListContaining(host, serverRelative);
            return list?.ItemByUrl(serverRelative);
        }
    }
}
