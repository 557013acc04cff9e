// Stand-in for a SharePoint server: plain HTTP access to documents (what IIS + SharePoint's file
// handler serve). GET/HEAD of a file gives its bytes (HttpRequestManager.DownloadDocument, CookedWebClient),
// <web>/_vti_history/<internal version>/<path> gives an earlier version (Versions.asmx result URLs),
// PUT writes a file into a library (HttpRequestManager.UploadDocument). A web or folder URL answers with a
// small HTML page; anything else is 404.
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class Files
    {
        public static void Handle(StandInRequest req)
        {
            string path = StoreAccess.Normalize(req.Path);
            switch (req.Method)
            {
                case "GET":
                case "HEAD":
                    Get(req, path);
                    return;
                case "PUT":
                    Put(req, path);
                    return;
            }
            req.WriteText(405, "text/plain", "Method not allowed.");
        }

        private static void Get(StandInRequest req, string path)
        {
            var history = Regex.Match(path, @"^(?<web>.*?)/_vti_history/(?<v>\d+)/(?<rest>.+)$", RegexOptions.IgnoreCase);
            if (history.Success)
            {
                var web = req.Server.Store.FindWeb(req.Host, history.Groups["web"].Value.Length == 0 ? "/" : history.Groups["web"].Value);
                string fileUrl = StoreAccess.Normalize((web?.ServerRelativeUrl.TrimEnd('/') ?? "") + "/" + history.Groups["rest"].Value);
                StoreList hlist;
                var hitem = web == null ? null : StoreAccess.ItemAt(req.Host, fileUrl, out hlist);
                if (hitem != null)
                {
                    hlist = SiteStore.ListContaining(req.Host, fileUrl);
                    int wanted = int.Parse(history.Groups["v"].Value);
                    var version = ((JArray)hitem["Versions"] ?? new JArray()).OfType<JObject>().FirstOrDefault(v => StoreAccess.UiVersion((string)v["Label"]) == wanted);
                    string hist = version == null ? null : StoreAccess.HistoryPath(hlist, (int)hitem["Id"], (string)version["Label"]);
                    if (hist != null && File.Exists(hist))
                    {
                        req.WriteBytes(200, ContentType(fileUrl), File.ReadAllBytes(hist));
                        return;
                    }
                }
                req.WriteText(404, "text/plain", "404 NOT FOUND");
                return;
            }

            StoreList list;
            var item = StoreAccess.ItemAt(req.Host, path, out list);
            if (item != null && !StoreAccess.IsFolder(item))
            {
                string disk = list.DiskPath(path);
                if (File.Exists(disk))
                {
                    var values = StoreAccess.Values(item);
                    req.Response.Headers["ETag"] = "\"{" + Rows.UniqueId(list, item).ToString().ToUpperInvariant() + "}," + (1 + ((JArray)item["Versions"] ?? new JArray()).Count) + "\"";
                    req.Response.Headers["Last-Modified"] = StoreAccess.Date(values["Modified"], DateTime.UtcNow).ToString("R");
                    req.WriteBytes(200, ContentType(path), File.ReadAllBytes(disk));
                    return;
                }
            }
            // Files stored outside the list index (e.g. a library's Forms/client_LocationBasedDefaults.html).
            if (list != null)
            {
                string raw = list.DiskPath(path);
                if (File.Exists(raw) && !Path.GetFileName(raw).StartsWith("_"))
                {
                    req.WriteBytes(200, ContentType(path), File.ReadAllBytes(raw));
                    return;
                }
            }
            var web2 = req.Server.Store.FindWeb(req.Host, path);
            bool isWeb = web2 != null && string.Equals(web2.ServerRelativeUrl, path, StringComparison.OrdinalIgnoreCase);
            bool isFolder = item != null || (list != null && string.Equals(list.RootUrl, path, StringComparison.OrdinalIgnoreCase));
            if (isWeb || isFolder || path == "/")
            {
                string title = isWeb ? web2.Title : isFolder && item == null ? list.Title : Path.GetFileName(path);
                req.WriteText(200, "text/html; charset=utf-8", "<html><head><title>" + Soap.Escape(title) + "</title></head><body></body></html>");
                return;
            }
            req.WriteText(404, "text/plain", "404 NOT FOUND");
        }

        private static void Put(StandInRequest req, string path)
        {
            lock (req.Server.Store.Lock)
            {
                var list = SiteStore.ListContaining(req.Host, path);
                if (list == null || !list.IsLibrary || string.Equals(list.RootUrl, path, StringComparison.OrdinalIgnoreCase))
                {
                    req.WriteText(409, "text/plain", "409 CONFLICT: no document library holds " + path);
                    return;
                }
                bool existed = list.ItemByUrl(path) != null;
                string overwrite = req.Request.Headers["Overwrite"];
                if (existed && string.Equals(overwrite, "F", StringComparison.OrdinalIgnoreCase))
                {
                    req.WriteText(412, "text/plain", "412 PRECONDITION FAILED");
                    return;
                }
                StoreAccess.PutFile(list, path, req.Body, req.User?.In(list.Web), "");
                list.Save();
                req.WriteText(existed ? 200 : 201, "text/plain", "");
            }
        }

        private static string ContentType(string path)
        {
            switch (Path.GetExtension(path).ToLowerInvariant())
            {
                case ".txt": return "text/plain";
                case ".htm": case ".html": case ".aspx": return "text/html";
                case ".xml": return "text/xml";
                case ".pdf": return "application/pdf";
                case ".docx": return "application/vnd.openxmlformats-officedocument.wordprocessingml.document";
                case ".xlsx": return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet";
                case ".jpg": case ".jpeg": return "image/jpeg";
                case ".png": return "image/png";
                default: return "application/octet-stream";
            }
        }
    }
}
