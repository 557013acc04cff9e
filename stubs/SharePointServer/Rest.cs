// Stand-in for SharePoint's REST endpoint /_api (OData, XML/Atom form that the callers parse).
// Called paths (HttpRequestManager.GetFormDigest, RestRequestManager):
//   POST _api/contextinfo                                   -> d:GetContextWebInformation with d:FormDigestValue
//   GET  _api/web                                           -> the web's entry (d:Id, d:Title, d:Url, d:ServerRelativeUrl,
//        d:WebTemplate, d:Language) (SPWebCache.MountAsync)
//   GET  _api/web/webs                                      -> Atom feed of sub-webs (d:Id, d:Url, d:Title)
//   POST _api/web/GetFolderByServerRelativeUrl('f')/Files/add(url='n',overwrite=true)  -> uploads the body
//   GET  _api/search/query?querytext='…'                    -> d:query result table (d:Rows/d:element/d:Cells)
//   GET  _api/web/SiteUserInfoList[/RootFolder|/items]      -> the site's user information list: its id, its
//        folder, and one entry per site user and group (d:Id, d:Name, d:Title, d:UserName, d:EMail, d:ContentTypeId)
//        (SiteUserInformationCache over REST)
//   lists, items, files, versions and attachments: RestItems.cs
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Microsoft.SharePoint.Client.StandIn;

namespace SharePointServer
{
    public static class Rest
    {
        private const string D = "http://schemas.microsoft.com/ado/2007/08/dataservices";
        private const string M = "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata";

        public static void Handle(StandInRequest req)
        {
            var web = req.ServiceWeb;
            string full = req.Request.Url.AbsolutePath;
            int api = full.IndexOf("/_api/", StringComparison.OrdinalIgnoreCase);
            string tail = Uri.UnescapeDataString(full.Substring(api + 6));
            if (web == null)
            {
                Error(req, 404, "-2147024894, System.IO.FileNotFoundException", "There is no Web at " + req.Path + ".");
                return;
            }
            if (tail.Equals("contextinfo", StringComparison.OrdinalIgnoreCase))
            {
                string digest = "0x" + Guid.NewGuid().ToString("N").ToUpperInvariant() + "," + DateTime.UtcNow.ToString("dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture) + " -0000";
                var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                sb.Append("<d:GetContextWebInformation xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\" m:type=\"SP.ContextWebInformation\">");
                sb.Append("<d:FormDigestTimeoutSeconds m:type=\"Edm.Int32\">1800</d:FormDigestTimeoutSeconds>");
                sb.Append("<d:FormDigestValue>").Append(Soap.Escape(digest)).Append("</d:FormDigestValue>");
                sb.Append("<d:LibraryVersion>").Append(Soap.Escape(req.Server.Version)).Append("</d:LibraryVersion>");
                sb.Append("<d:SiteFullUrl>").Append(Soap.Escape(StoreAccess.Absolute(req, web.RootWeb.ServerRelativeUrl))).Append("</d:SiteFullUrl>");
                sb.Append("<d:WebFullUrl>").Append(Soap.Escape(StoreAccess.Absolute(req, web.ServerRelativeUrl))).Append("</d:WebFullUrl>");
                sb.Append("</d:GetContextWebInformation>");
                req.WriteText(200, "application/xml;charset=utf-8", sb.ToString());
                return;
            }
            if (tail.Equals("web", StringComparison.OrdinalIgnoreCase) && (req.Method == "GET" || req.Method == "HEAD"))
            {
                string url = StoreAccess.Absolute(req, web.ServerRelativeUrl);
                var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                sb.Append("<entry xml:base=\"").Append(Soap.Escape(url)).Append("/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\">");
                sb.Append("<id>").Append(Soap.Escape(url)).Append("/_api/Web</id><category term=\"SP.Web\" scheme=\"http://schemas.microsoft.com/ado/2007/08/dataservices/scheme\" /><content type=\"application/xml\"><m:properties>");
                sb.Append("<d:Id m:type=\"Edm.Guid\">").Append(web.Id).Append("</d:Id>");
                sb.Append("<d:Title>").Append(Soap.Escape(web.Title)).Append("</d:Title>");
                sb.Append("<d:Url>").Append(Soap.Escape(url)).Append("</d:Url>");
                sb.Append("<d:ServerRelativeUrl>").Append(Soap.Escape(web.ServerRelativeUrl)).Append("</d:ServerRelativeUrl>");
                sb.Append("<d:WebTemplate>").Append(Soap.Escape((string)web.Json["WebTemplate"] ?? "STS")).Append("</d:WebTemplate>");
                sb.Append("<d:Language m:type=\"Edm.Int32\">").Append((int?)web.Json["Language"] ?? 1033).Append("</d:Language>");
                sb.Append("</m:properties></content></entry>");
                req.WriteText(200, "application/atom+xml;type=entry;charset=utf-8", sb.ToString());
                return;
            }
            if (tail.Equals("web/webs", StringComparison.OrdinalIgnoreCase))
            {
                var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                sb.Append("<feed xml:base=\"").Append(Soap.Escape(StoreAccess.Absolute(req, web.ServerRelativeUrl))).Append("/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\">");
                sb.Append("<id>").Append(Soap.Escape(StoreAccess.Absolute(req, web.ServerRelativeUrl))).Append("/_api/web/webs</id><title /><updated>").Append(Soap.IsoDate(DateTime.UtcNow)).Append("</updated>");
                foreach (var w in web.SubWebs)
                {
                    sb.Append("<entry><id>").Append(Soap.Escape(StoreAccess.Absolute(req, w.ServerRelativeUrl))).Append("/_api/Web</id><category term=\"SP.Web\" scheme=\"http://schemas.microsoft.com/ado/2007/08/dataservices/scheme\" /><content type=\"application/xml\"><m:properties>");
                    sb.Append("<d:Id m:type=\"Edm.Guid\">").Append(w.Id).Append("</d:Id>");
                    sb.Append("<d:Title>").Append(Soap.Escape(w.Title)).Append("</d:Title>");
                    sb.Append("<d:Url>").Append(Soap.Escape(StoreAccess.Absolute(req, w.ServerRelativeUrl))).Append("</d:Url>");
                    sb.Append("<d:ServerRelativeUrl>").Append(Soap.Escape(w.ServerRelativeUrl)).Append("</d:ServerRelativeUrl>");
                    sb.Append("</m:properties></content></entry>");
                }
                sb.Append("</feed>");
                req.WriteText(200, "application/atom+xml;type=feed;charset=utf-8", sb.ToString());
                return;
            }
            var add = Regex.Match(tail, @"^web/GetFolderByServerRelativeUrl\('(?<f>(?:[^']|'')*)'\)/Files/add\(url='(?<n>(?:[^']|'')*)'(?:,overwrite=(?<o>true|false))?\)$", RegexOptions.IgnoreCase);
            if (add.Success && req.Method == "POST")
            {
                string folder = StoreAccess.ServerRelative(add.Groups["f"].Value.Replace("''", "'"), web);
                string url = StoreAccess.Normalize(folder + "/" + add.Groups["n"].Value.Replace("''", "'"));
                lock (req.Server.Store.Lock)
                {
                    var list = SiteStore.ListContaining(req.Host, url);
                    if (list == null || !list.IsLibrary)
                    {
                        Error(req, 404, "-2147024894, System.IO.FileNotFoundException", "File Not Found.");
                        return;
                    }
                    if (list.ItemByUrl(url) != null && !string.Equals(add.Groups["o"].Value, "true", StringComparison.OrdinalIgnoreCase))
                    {
                        Error(req, 400, "-2130575257, Microsoft.SharePoint.SPException", "A file with the name " + url + " already exists.");
                        return;
                    }
                    var item = StoreAccess.PutFile(list, url, req.Body, req.User?.In(list.Web), "");
                    list.Save();
                    var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                    sb.Append("<entry xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\"><category term=\"SP.File\" /><content type=\"application/xml\"><m:properties>");
                    sb.Append("<d:Name>").Append(Soap.Escape(url.Substring(url.LastIndexOf('/') + 1))).Append("</d:Name>");
                    sb.Append("<d:ServerRelativeUrl>").Append(Soap.Escape(url)).Append("</d:ServerRelativeUrl>");
                    sb.Append("<d:Length m:type=\"Edm.Int64\">").Append(req.Body.LongLength).Append("</d:Length>");
                    sb.Append("<d:UIVersionLabel>").Append(Soap.Escape((string)StoreAccess.Values(item)["_UIVersionString"] ?? "1.0")).Append("</d:UIVersionLabel>");
                    sb.Append("</m:properties></content></entry>");
                    req.WriteText(200, "application/atom+xml;type=entry;charset=utf-8", sb.ToString());
                }
                return;
            }
            if (tail.StartsWith("search/query", StringComparison.OrdinalIgnoreCase))
            {
                string text = HttpUtility.ParseQueryString(req.Request.Url.Query)["querytext"] ?? "";
                text = text.Trim().Trim('\'').Replace("''", "'");
                string packet = "<QueryPacket xmlns='urn:Microsoft.Search.Query'><Query><Context><QueryText type='STRING'>" + Soap.Escape(text) + "</QueryText></Context><Range><StartAt>1</StartAt><Count>500</Count></Range></Query></QueryPacket>";
                req.WriteText(200, "application/xml;charset=utf-8", SearchService.RestResult(req, web, packet));
                return;
            }
            if (tail.StartsWith("web/SiteUserInfoList", StringComparison.OrdinalIgnoreCase))
            {
                SiteUserInfoList(req, web, tail.Substring("web/SiteUserInfoList".Length).ToLowerInvariant());
                return;
            }
            if (RestItems.TryHandle(req, web, tail))
                return;
            Error(req, 400, "-1, Microsoft.SharePoint.Client.InvalidClientQueryException", "The expression \"" + tail + "\" is not valid.");
        }

        /// <summary>The site's user information list, made of the store's site users and groups.</summary>
        private static void SiteUserInfoList(StandInRequest req, StoreWeb web, string rest)
        {
            var site = web.Site;
            string root = StoreAccess.Absolute(req, web.ServerRelativeUrl);
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
            lock (req.Server.Store.Lock)
            {
                if (rest.Length == 0 || rest == "/rootfolder")
                {
                    sb.Append("<entry xml:base=\"").Append(Soap.Escape(root)).Append("/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\">");
                    sb.Append("<category term=\"").Append(rest.Length == 0 ? "SP.List" : "SP.Folder").Append("\" scheme=\"http://schemas.microsoft.com/ado/2007/08/dataservices/scheme\" /><content type=\"application/xml\"><m:properties>");
                    if (rest.Length == 0)
                    {
                        // The store keeps no such list: its id is made from the site's id, the same on every call.
                        byte[] hash;
                        using (var md5 = System.Security.Cryptography.MD5.Create())
                            hash = md5.ComputeHash(site.Id.ToByteArray().Concat(Encoding.UTF8.GetBytes("UserInfo")).ToArray());
                        sb.Append("<d:Id m:type=\"Edm.Guid\">").Append(new Guid(hash)).Append("</d:Id>");
                        sb.Append("<d:Title>User Information List</d:Title>");
                    }
                    else
                    {
                        sb.Append("<d:Name>users</d:Name>");
                        sb.Append("<d:ServerRelativeUrl>").Append(Soap.Escape(site.RootWeb.ServerRelativeUrl.TrimEnd('/') + "/_catalogs/users")).Append("</d:ServerRelativeUrl>");
                    }
                    sb.Append("</m:properties></content></entry>");
                    req.WriteText(200, "application/atom+xml;type=entry;charset=utf-8", sb.ToString());
                    return;
                }
                if (rest != "/items")
                {
                    Error(req, 400, "-1, Microsoft.SharePoint.Client.InvalidClientQueryException", "The expression \"web/SiteUserInfoList" + rest + "\" is not valid.");
                    return;
                }
                sb.Append("<feed xml:base=\"").Append(Soap.Escape(root)).Append("/_api/\" xmlns=\"http://www.w3.org/2005/Atom\" xmlns:d=\"").Append(D).Append("\" xmlns:m=\"").Append(M).Append("\">");
                sb.Append("<id>").Append(Soap.Escape(root)).Append("/_api/web/SiteUserInfoList/items</id><title /><updated>").Append(Soap.IsoDate(DateTime.UtcNow)).Append("</updated>");
                var principals = site.Users.OfType<Newtonsoft.Json.Linq.JObject>().Select(u => new { P = u, Group = false })
                    .Concat(site.Groups.OfType<Newtonsoft.Json.Linq.JObject>().Select(g => new { P = g, Group = true }));
                foreach (var p in principals)
                {
                    string name = p.Group ? (string)p.P["Title"] : (string)p.P["LoginName"];
                    sb.Append("<entry><category term=\"SP.Data.UserInfoItem\" scheme=\"http://schemas.microsoft.com/ado/2007/08/dataservices/scheme\" /><content type=\"application/xml\"><m:properties>");
                    sb.Append("<d:Id m:type=\"Edm.Int32\">").Append((int)p.P["Id"]).Append("</d:Id>");
                    sb.Append("<d:ContentTypeId>").Append(p.Group ? "0x010B00" : "0x010A00").Append("</d:ContentTypeId>");
                    sb.Append("<d:Name>").Append(Soap.Escape(name ?? "")).Append("</d:Name>");
                    sb.Append("<d:Title>").Append(Soap.Escape((string)p.P["Title"] ?? "")).Append("</d:Title>");
                    sb.Append("<d:UserName>").Append(Soap.Escape(p.Group ? "" : name ?? "")).Append("</d:UserName>");
                    sb.Append("<d:EMail>").Append(Soap.Escape((string)p.P["Email"] ?? "")).Append("</d:EMail>");
                    sb.Append("</m:properties></content></entry>");
                }
                sb.Append("</feed>");
                req.WriteText(200, "application/atom+xml;type=feed;charset=utf-8", sb.ToString());
            }
        }

        private static void Error(StandInRequest req, int status, string code, string message)
        {
            string xml = "<?xml version=\"1.0\" encoding=\"utf-8\"?><m:error xmlns:m=\"" + M + "\"><m:code>" + Soap.Escape(code) + "</m:code><m:message xml:lang=\"en-US\">" + Soap.Escape(message) + "</m:message></m:error>";
            req.WriteText(status, "application/xml;charset=utf-8", xml);
        }
    }
}
