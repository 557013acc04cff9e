// Stand-in for SharePoint's FrontPage Server Extensions RPC endpoint /_vti_bin/_vti_aut/author.dll
// (and /_vti_bin/shtml.dll/_vti_rpc for "server version" and "url to web url").
// Called methods (RpcRequestManager): put document, get document, getDocsMetaInfo, set document meta-info,
// list versions, remove documents, move document, checkout/checkin/uncheckout document, create url-directory,
// server version, url to web url. The request body is "method=<name>:<version>&service_name=/&<params>\n"
// followed, for put document, by the file bytes; the reply is the "vermeer RPC packet" HTML, followed, for
// get document, by the file bytes. document_name is relative to the web the endpoint is called on.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class Rpc
    {
        public static void Handle(StandInRequest req)
        {
            if (req.Method == "GET")
            {
                req.WriteText(200, "text/html", "<html><head><title>vermeer RPC packet</title></head><body></body></html>");
                return;
            }
            byte[] body = req.Body;
            int lf = Array.IndexOf(body, (byte)'\n');
            string form = Encoding.UTF8.GetString(body, 0, lf < 0 ? body.Length : lf);
            byte[] content = lf < 0 ? new byte[0] : body.Skip(lf + 1).ToArray();
            var p = ParseForm(form);
            string method = p.ContainsKey("method") ? Decode(p["method"]) : "";
            int colon = method.IndexOf(':');
            string name = colon >= 0 ? method.Substring(0, colon) : method;
            var web = req.ServiceWeb;
            var reply = new Packet(name + ":" + req.Server.Version);
            byte[] tail = null;
            try
            {
                if (web == null && name != "server version") throw new RpcError("There is no Web at " + req.Path + ".");
                lock (req.Server.Store.Lock)
                {
                    switch (name)
                    {
                        case "server version":
                        case "open service":
                            ServerVersion(req, reply);
                            break;
                        case "url to web url":
                        {
                            string url = Decode(p.ContainsKey("url") ? p["url"] : "");
                            string rel = StoreAccess.Normalize(url);
                            var target = req.Server.Store.FindWeb(req.Host, rel) ?? throw new RpcError("There is no Web for " + url + ".");
                            reply.Line("webUrl", target.ServerRelativeUrl);
                            reply.Line("fileUrl", rel.Substring(target.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/'));
                            break;
                        }
                        case "put document":
                            PutDocument(req, web, p, content, reply);
                            break;
                        case "get document":
                            tail = GetDocument(req, web, p, reply);
                            break;
                        case "getDocsMetaInfo":
                            DocsMetaInfo(req, web, p, reply);
                            break;
                        case "set document meta-info":
                            SetMetaInfo(req, web, p, reply);
                            break;
                        case "list versions":
                            ListVersions(req, web, p, reply);
                            break;
                        case "remove documents":
                            RemoveDocuments(req, web, p, reply);
                            break;
                        case "move document":
                            MoveDocument(req, web, p, reply);
                            break;
                        case "checkout document":
                        case "checkin document":
                        case "uncheckout document":
                            CheckOut(req, web, name, p, reply);
                            break;
                        case "create url-directory":
                        case "create url-directories":
                            CreateDirectories(req, web, p, reply);
                            break;
                        default:
                            throw new RpcError("The method '" + name + "' is not served by this stand-in.");
                    }
                }
            }
            catch (RpcError e)
            {
                reply = new Packet(name + ":" + req.Server.Version);
                reply.Line("status", "");
                reply.Raw("<ul>\n<li>status=589838\n<li>osstatus=0\n<li>msg=" + HttpUtility.HtmlEncode(e.Message) + "\n<li>osmsg=\n</ul>\n");
                tail = null;
            }
            byte[] head = Encoding.UTF8.GetBytes(reply.ToString());
            req.Response.StatusCode = 200;
            req.Response.ContentType = "application/x-vermeer-rpc";
            var all = tail == null ? head : head.Concat(tail).ToArray();
            req.Response.ContentLength64 = all.Length;
            req.Response.OutputStream.Write(all, 0, all.Length);
        }

        private sealed class RpcError : Exception { public RpcError(string m) : base(m) { } }

        /// <summary>The reply packet; newlines are bare LF, as the client turns LF into CRLF before parsing.</summary>
        private sealed class Packet
        {
            private readonly StringBuilder _sb = new StringBuilder();
            public Packet(string method)
            {
                _sb.Append("<html><head><title>vermeer RPC packet</title></head>\n<body>\n<p>method=").Append(HttpUtility.HtmlEncode(method)).Append('\n');
            }
            public void Line(string key, string value) => _sb.Append("<p>").Append(key).Append('=').Append(HttpUtility.HtmlEncode(value ?? "")).Append('\n');
            public void Raw(string text) => _sb.Append(text);
            public override string ToString() => _sb + "</body>\n</html>\n";
        }

        // ---- form parsing ------------------------------------------------------------------

        private static Dictionary<string, string> ParseForm(string form)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var part in form.Split('&'))
            {
                if (part.Length == 0) continue;
                int eq = part.IndexOf('=');
                if (eq < 0) d[part] = "";
                else d[part.Substring(0, eq)] = part.Substring(eq + 1);
            }
            return d;
        }

        /// <summary>URL-decodes a leaf value and removes the backslash escapes of \;=[]~&amp;{}.</summary>
        private static string Decode(string raw)
        {
            string s = HttpUtility.UrlDecode(raw ?? "", Encoding.UTF8);
            var sb = new StringBuilder(s.Length);
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length && "\\;=[]~&{}".IndexOf(s[i + 1]) >= 0) { sb.Append(s[i + 1]); i++; }
                else sb.Append(s[i]);
            }
            return sb.ToString();
        }

        /// <summary>Splits "[a;b;c]" (raw, still encoded) at top-level ';' and returns the raw parts.</summary>
        private static List<string> SplitList(string raw)
        {
            var parts = new List<string>();
            raw = raw.Trim();
            if (raw.StartsWith("[") && raw.EndsWith("]")) raw = raw.Substring(1, raw.Length - 2);
            int depth = 0, start = 0;
            for (int i = 0; i < raw.Length; i++)
            {
                char c = raw[i];
                if (c == '\\') { i++; continue; }
                if (c == '[') depth++;
                else if (c == ']') depth--;
                else if (c == ';' && depth == 0) { parts.Add(raw.Substring(start, i - start)); start = i + 1; }
            }
            if (start < raw.Length || raw.Length > 0) parts.Add(raw.Substring(start));
            return parts;
        }

        /// <summary>Reads "[document_name=x;meta_info=[k;v;...]]" into the name and the decoded meta pairs.</summary>
        private static string ParseDocument(string raw, List<KeyValuePair<string, string>> meta)
        {
            string name = null;
            foreach (var part in SplitList(raw))
            {
                int eq = part.IndexOf('=');
                if (eq < 0) continue;
                string key = part.Substring(0, eq), value = part.Substring(eq + 1);
                if (key == "document_name") name = Decode(value);
                else if (key == "meta_info") ParseMeta(value, meta);
            }
            return name;
        }

        private static void ParseMeta(string raw, List<KeyValuePair<string, string>> meta)
        {
            var items = SplitList(raw);
            for (int i = 0; i + 1 < items.Count; i += 2)
                meta.Add(new KeyValuePair<string, string>(Decode(items[i]), Decode(items[i + 1])));
        }

        // ---- documents ---------------------------------------------------------------------

        private static string WebRelative(StoreWeb web, string url) => url.Substring(web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/');

        private static JObject Locate(StandInRequest req, StoreWeb web, string documentName, out StoreList list, out string url)
        {
            url = StoreAccess.Normalize(web.ServerRelativeUrl.TrimEnd('/') + "/" + documentName);
            return StoreAccess.ItemAt(req.Host, url, out list);
        }

        private static void PutDocument(StandInRequest req, StoreWeb web, Dictionary<string, string> p, byte[] content, Packet reply)
        {
            var meta = new List<KeyValuePair<string, string>>();
            string doc = ParseDocument(p.ContainsKey("document") ? p["document"] : "", meta);
            if (string.IsNullOrEmpty(doc)) throw new RpcError("The document name is missing.");
            string url = StoreAccess.Normalize(web.ServerRelativeUrl.TrimEnd('/') + "/" + doc);
            var list = SiteStore.ListContaining(req.Host, url);
            if (list == null || !list.IsLibrary) throw new RpcError("Cannot put document '" + doc + "': there is no document library at this location.");
            string options = Decode(p.ContainsKey("put_option") ? p["put_option"] : "");
            if (!options.Contains("overwrite") && list.ItemByUrl(url) != null)
                throw new RpcError("The file '" + doc + "' already exists.");
            string parent = url.Substring(0, url.LastIndexOf('/'));
            if (!options.Contains("createdir") && parent.Length > list.RootUrl.Length && list.ItemByUrl(parent) == null)
                throw new RpcError("The folder '" + WebRelative(web, parent) + "' does not exist.");
            var user = req.User?.In(web);
            var item = StoreAccess.PutFile(list, url, content, user, Decode(p.ContainsKey("comment") ? p["comment"] : ""));
            ApplyMeta(list, item, meta);
            list.Save();
            reply.Line("message", "successfully put document '" + doc + "' as '" + doc + "'");
            reply.Line("document", "");
            reply.Raw(DocumentBlock(req, web, list, item));
        }

        /// <summary>Meta keys are field internal (or display) names; vti_title is the title; other vti_ keys are the server's own.</summary>
        private static void ApplyMeta(StoreList list, JObject item, List<KeyValuePair<string, string>> meta)
        {
            var values = StoreAccess.Values(item);
            var site = list.Web.Site;
            foreach (var kv in meta)
            {
                string key = kv.Key == "vti_title" ? "Title" : kv.Key;
                if (key.StartsWith("vti_")) continue;
                var schema = list.FieldSchema(key) ?? StoreAccess.FieldSchemas(list).FirstOrDefault(x => string.Equals((string)x.Attribute("DisplayName"), key, StringComparison.OrdinalIgnoreCase));
                if (schema == null) continue;
                string name = (string)schema.Attribute("Name");
                if (name == "ID" || name == "FileLeafRef" || name == "FileRef") continue;
                string v = kv.Value;
                if (v.Length > 2 && v[2] == '|') v = v.Substring(3);
                else if (v.Length == 2 && (v[1] == 'W' || v[1] == 'R')) v = "";
                values[name] = StoreAccess.ParseValue(site, (string)schema.Attribute("Type") ?? "Text", v);
            }
        }

        private static string Rfc1036(DateTime d) => d.ToUniversalTime().ToString("dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture) + " -0000";

        private static string MetaList(StandInRequest req, StoreWeb web, StoreList list, JObject item, JObject values, string label, long size)
        {
            var sb = new StringBuilder("<ul>\n");
            Action<string, string> add = (k, v) => sb.Append("<li>").Append(k).Append("\n<li>").Append(HttpUtility.HtmlEncode(v)).Append('\n');
            var site = list.Web.Site;
            add("vti_sourcecontrolversion", "SR|V" + label);
            add("vti_filesize", "IR|" + size.ToString(CultureInfo.InvariantCulture));
            add("vti_timelastmodified", "TR|" + Rfc1036(StoreAccess.Date(values["Modified"], DateTime.UtcNow)));
            add("vti_timecreated", "TR|" + Rfc1036(StoreAccess.Date(values["Created"], DateTime.UtcNow)));
            add("vti_author", "SR|" + UserLogin(site, values["Author"]));
            add("vti_modifiedby", "SR|" + UserLogin(site, values["Editor"]));
            add("vti_title", "SW|" + StoreAccess.PlainValue(values["Title"]));
            add("vti_docstoreversion", "IR|" + (1 + ((JArray)item["Versions"] ?? new JArray()).Count).ToString(CultureInfo.InvariantCulture));
            add("vti_level", "IR|1");
            add("vti_rtag", "SW|rt:" + Rows.UniqueId(list, item).ToString().ToUpperInvariant() + "@" + StoreAccess.UiVersion(label).ToString("00000000000", CultureInfo.InvariantCulture));
            add("vti_etag", "SW|\"{" + Rows.UniqueId(list, item).ToString().ToUpperInvariant() + "}," + (1 + ((JArray)item["Versions"] ?? new JArray()).Count) + "\"");
            add("vti_parserversion", "SR|" + req.Server.Version);
            if (values["CheckoutUser"] is JObject holder) add("vti_sourcecontrolcheckedoutby", "SR|" + UserLogin(site, holder));
            add("vti_sourcecontrolcheckincomment", "SR|" + StoreAccess.PlainValue(values["_CheckinComment"]));
            foreach (var prop in values.Properties())
            {
                if (prop.Name.StartsWith("vti_") || prop.Name == "FileRef" || prop.Name == "FileDirRef" || prop.Name == "FileLeafRef" || prop.Name == "Created" || prop.Name == "Modified"
                    || prop.Name == "Author" || prop.Name == "Editor" || prop.Name == "_UIVersionString" || prop.Name == "Title" || prop.Name == "CheckoutUser"
                    || prop.Name == "File_x0020_Size" || prop.Name == "_CheckinComment") continue;
                string type = StoreAccess.FieldType(list, prop.Name);
                string v = StoreAccess.RowValue(prop.Value, type) ?? "";
                string flag = type == "DateTime" ? "TW|" + Rfc1036(StoreAccess.Date(prop.Value, DateTime.UtcNow))
                    : type == "Boolean" ? "BW|" + (v == "1" ? "true" : "false")
                    : type == "Integer" || type == "Counter" ? "IW|" + v
                    : "SW|" + v;
                add(prop.Name, flag);
            }
            return sb.Append("</ul>\n").ToString();
        }

        private static string UserLogin(StoreSite site, JToken user)
        {
            if (!(user is JObject u)) return "";
            var entry = site.UserById((int?)u["LookupId"] ?? 0);
            return (string)entry?["LoginName"] ?? (string)u["LookupValue"] ?? "";
        }

        private static string DocumentBlock(StandInRequest req, StoreWeb web, StoreList list, JObject item)
        {
            var values = StoreAccess.Values(item);
            string url = StoreAccess.FileRef(item);
            string disk = list.DiskPath(url);
            long size = File.Exists(disk) ? new FileInfo(disk).Length : 0;
            return "<ul>\n<li>document_name=" + HttpUtility.HtmlEncode(WebRelative(web, url)) + "\n<li>meta_info=\n"
                + MetaList(req, web, list, item, values, (string)values["_UIVersionString"] ?? "1.0", size) + "</ul>\n";
        }

        private static byte[] GetDocument(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            string doc = Decode(p.ContainsKey("document_name") ? p["document_name"] : "");
            StoreList list;
            string url;
            var item = Locate(req, web, doc, out list, out url);
            if (item == null || StoreAccess.IsFolder(item)) throw new RpcError("The file '" + doc + "' does not exist.");
            var values = StoreAccess.Values(item);
            string current = (string)values["_UIVersionString"] ?? "1.0";
            string wanted = Decode(p.ContainsKey("doc_version") ? p["doc_version"] : "").TrimStart('V', 'v');
            byte[] data;
            string label = current;
            JObject shownValues = values;
            if (wanted.Length > 0 && wanted != current)
            {
                var version = ((JArray)item["Versions"] ?? new JArray()).OfType<JObject>().FirstOrDefault(v => (string)v["Label"] == wanted)
                    ?? throw new RpcError("Version " + wanted + " of '" + doc + "' does not exist.");
                string hist = StoreAccess.HistoryPath(list, (int)item["Id"], wanted);
                if (!File.Exists(hist)) throw new RpcError("The content of version " + wanted + " of '" + doc + "' is not stored.");
                data = File.ReadAllBytes(hist);
                label = wanted;
                shownValues = (JObject)version["Values"] ?? new JObject();
            }
            else
            {
                data = File.ReadAllBytes(list.DiskPath(url));
            }
            reply.Line("message", "successfully retrieved document '" + doc + "' from '" + doc + "'");
            reply.Line("document", "");
            reply.Raw("<ul>\n<li>document_name=" + HttpUtility.HtmlEncode(doc) + "\n<li>meta_info=\n" + MetaList(req, web, list, item, shownValues, label, data.LongLength) + "</ul>\n");
            return data;
        }

        private static void DocsMetaInfo(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            reply.Line("document_list", "");
            var sb = new StringBuilder("<ul>\n");
            var dirs = new StringBuilder("<ul>\n");
            foreach (var raw in SplitList(p.ContainsKey("url_list") ? p["url_list"] : "[]"))
            {
                string name = Decode(raw);
                if (name.Length == 0) continue;
                StoreList list;
                string url;
                var item = Locate(req, web, name, out list, out url);
                if (item == null) continue;
                if (StoreAccess.IsFolder(item))
                    dirs.Append("<ul>\n<li>url=").Append(HttpUtility.HtmlEncode(WebRelative(web, url))).Append("\n<li>meta_info=\n<ul>\n</ul>\n</ul>\n");
                else sb.Append(DocumentBlock(req, web, list, item));
            }
            reply.Raw(sb.Append("</ul>\n").ToString());
            reply.Line("urldirs", "");
            reply.Raw(dirs.Append("</ul>\n").ToString());
        }

        private static void SetMetaInfo(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            string doc = Decode(p.ContainsKey("document_name") ? p["document_name"] : "");
            StoreList list;
            string url;
            var item = Locate(req, web, doc, out list, out url) ?? throw new RpcError("The file '" + doc + "' does not exist.");
            var meta = new List<KeyValuePair<string, string>>();
            ParseMeta(p.ContainsKey("meta_info") ? p["meta_info"] : "[]", meta);
            StoreAccess.SnapshotIfVersioned(list, item);
            ApplyMeta(list, item, meta);
            var values = StoreAccess.Values(item);
            values["Modified"] = DateTime.UtcNow.ToString("o");
            var user = req.User?.In(web);
            if (user != null) values["Editor"] = StoreAccess.UserRef(null, user);
            list.Save();
            reply.Line("message", "successfully set document meta-info of '" + doc + "'");
            reply.Line("document", "");
            reply.Raw(DocumentBlock(req, web, list, item));
        }

        private static void ListVersions(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            string doc = Decode(p.ContainsKey("document_name") ? p["document_name"] : "");
            StoreList list;
            string url;
            var item = Locate(req, web, doc, out list, out url) ?? throw new RpcError("The file '" + doc + "' does not exist.");
            reply.Line("versions", "");
            var sb = new StringBuilder("<ul>\n");
            var values = StoreAccess.Values(item);
            string disk = list.DiskPath(url);
            sb.Append("<ul>\n<li>document_name=").Append(HttpUtility.HtmlEncode(doc)).Append("\n<li>meta_info=\n")
              .Append(MetaList(req, web, list, item, values, (string)values["_UIVersionString"] ?? "1.0", File.Exists(disk) ? new FileInfo(disk).Length : 0)).Append("</ul>\n");
            foreach (var v in ((JArray)item["Versions"] ?? new JArray()).OfType<JObject>().Reverse())
            {
                string label = (string)v["Label"] ?? "1.0";
                sb.Append("<ul>\n<li>document_name=").Append(HttpUtility.HtmlEncode(doc)).Append("\n<li>meta_info=\n")
                  .Append(MetaList(req, web, list, item, (JObject)v["Values"] ?? new JObject(), label, (long?)v["Size"] ?? 0)).Append("</ul>\n");
            }
            reply.Raw(sb.Append("</ul>\n").ToString());
        }

        private static void RemoveDocuments(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            reply.Line("message", "successfully removed documents");
            reply.Line("removed_docs", "");
            var sb = new StringBuilder("<ul>\n");
            foreach (var raw in SplitList(p.ContainsKey("url_list") ? p["url_list"] : "[]"))
            {
                string name = Decode(raw);
                StoreList list;
                string url;
                var item = Locate(req, web, name, out list, out url);
                if (item == null) continue;
                string disk = list.DiskPath(url);
                foreach (var victim in StoreAccess.Items(list).Where(i => i == item || StoreAccess.FileRef(i).StartsWith(url + "/", StringComparison.OrdinalIgnoreCase)).ToList())
                    victim.Remove();
                if (Directory.Exists(disk)) Directory.Delete(disk, true);
                else if (File.Exists(disk)) File.Delete(disk);
                list.Save();
                sb.Append("<ul>\n<li>document_name=").Append(HttpUtility.HtmlEncode(name)).Append("\n</ul>\n");
            }
            reply.Raw(sb.Append("</ul>\n").ToString());
        }

        private static void MoveDocument(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            string from = Decode(p.ContainsKey("oldUrl") ? p["oldUrl"] : "");
            string to = Decode(p.ContainsKey("newUrl") ? p["newUrl"] : "");
            StoreList list;
            string url;
            var item = Locate(req, web, from, out list, out url) ?? throw new RpcError("The file '" + from + "' does not exist.");
            string newUrl = StoreAccess.Normalize(web.ServerRelativeUrl.TrimEnd('/') + "/" + to);
            if (SiteStore.ListContaining(req.Host, newUrl)?.Id != list.Id) throw new RpcError("The file can only be moved inside its library.");
            string disk = list.DiskPath(url);
            string target = list.DiskPath(newUrl);
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            if (File.Exists(disk)) File.Move(disk, target);
            var values = StoreAccess.Values(item);
            values["FileRef"] = newUrl;
            values["FileDirRef"] = newUrl.Substring(0, newUrl.LastIndexOf('/'));
            values["FileLeafRef"] = newUrl.Substring(newUrl.LastIndexOf('/') + 1);
            list.Save();
            reply.Line("message", "successfully renamed URL '" + from + "' as '" + to + "'");
            reply.Line("document_list", "");
            reply.Raw("<ul>\n" + DocumentBlock(req, web, list, item) + "</ul>\n");
        }

        private static void CheckOut(StandInRequest req, StoreWeb web, string name, Dictionary<string, string> p, Packet reply)
        {
            string doc = Decode(p.ContainsKey("document_name") ? p["document_name"] : "");
            StoreList list;
            string url;
            var item = Locate(req, web, doc, out list, out url) ?? throw new RpcError("The file '" + doc + "' does not exist.");
            var values = StoreAccess.Values(item);
            var user = req.User?.In(web);
            if (name == "checkout document")
            {
                if (values["CheckoutUser"] is JObject holder && user != null && (int)holder["LookupId"] != (int)user["Id"])
                    throw new RpcError("The file '" + doc + "' is checked out by another user.");
                values["CheckoutUser"] = StoreAccess.UserRef(null, user);
            }
            else
            {
                values.Remove("CheckoutUser");
                if (name == "checkin document") values["_CheckinComment"] = Decode(p.ContainsKey("comment") ? p["comment"] : "");
            }
            list.Save();
            reply.Line("document", "");
            reply.Raw(DocumentBlock(req, web, list, item));
        }

        private static void CreateDirectories(StandInRequest req, StoreWeb web, Dictionary<string, string> p, Packet reply)
        {
            var names = new List<string>();
            if (p.ContainsKey("url")) names.Add(Decode(p["url"]));
            if (p.ContainsKey("urldirs"))
                foreach (var part in SplitList(p["urldirs"]))
                {
                    var inner = SplitList(part).Select(x => x.Split(new[] { '=' }, 2)).FirstOrDefault(x => x[0] == "url");
                    if (inner != null && inner.Length == 2) names.Add(Decode(inner[1]));
                }
            var user = req.User?.In(web);
            foreach (var n in names)
            {
                string url = StoreAccess.Normalize(web.ServerRelativeUrl.TrimEnd('/') + "/" + n);
                var list = SiteStore.ListContaining(req.Host, url) ?? throw new RpcError("There is no list or library at '" + n + "'.");
                StoreAccess.EnsureFolder(list, url, user);
                list.Save();
            }
            reply.Line("message", "successfully created directories");
        }

        private static void ServerVersion(StandInRequest req, Packet reply)
        {
            var parts = req.Server.Version.Split('.');
            reply.Line("server version", "");
            reply.Raw("<ul>\n<li>major ver=" + parts[0] + "\n<li>minor ver=" + (parts.Length > 1 ? parts[1] : "0") + "\n<li>phase ver=" + (parts.Length > 2 ? parts[2] : "0")
                + "\n<li>ver incr=" + (parts.Length > 3 ? parts[3] : "0") + "\n</ul>\n");
            reply.Line("source control", "1");
        }
    }
}
