// Stand-in for SharePoint's /_vti_bin/Webs.asmx.
// Called operations: GetWeb (SoapRequestManager.GetRemoteWeb, "." = the web the service is called on),
// GetWebCollection (sub-webs for the site tree), GetAllSubWebCollection, WebUrlFromPageUrl (SPSite).
using System;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;

namespace SharePointServer
{
    public static class WebsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web named \"" + req.Path + "\".");
            switch (call.Operation)
            {
                case "GetWeb":
                {
                    string url = call.Text("webUrl");
                    var target = url == "." || url.Length == 0 ? web : req.Server.Store.FindWeb(req.Host, StoreAccess.ServerRelative(url, web));
                    if (target == null || (url != "." && url.Length > 0 && !string.Equals(target.ServerRelativeUrl, StoreAccess.ServerRelative(url, web), StringComparison.OrdinalIgnoreCase)))
                        throw new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.", "There is no Web named \"" + url + "\".");
                    return SoapReply.Markup("GetWebResult", WebElement(req, target, true));
                }
                case "GetWebCollection":
                    return SoapReply.Markup("GetWebCollectionResult", Webs(req, web.SubWebs));
                case "GetAllSubWebCollection":
                {
                    var all = new System.Collections.Generic.List<StoreWeb> { web };
                    for (int i = 0; i < all.Count; i++) all.AddRange(all[i].SubWebs);
                    return SoapReply.Markup("GetAllSubWebCollectionResult", Webs(req, all));
                }
                case "WebUrlFromPageUrl":
                {
                    string page = call.Text("pageUrl");
                    var target = req.Server.Store.FindWeb(req.Host, StoreAccess.ServerRelative(page, web));
                    if (target == null) throw new SoapFaultException("The Web site does not exist.", "There is no Web for \"" + page + "\".");
                    return SoapReply.Value("WebUrlFromPageUrlResult", StoreAccess.Absolute(req, target.ServerRelativeUrl));
                }
            }
            return null;
        }

        private static string Webs(StandInRequest req, System.Collections.Generic.IEnumerable<StoreWeb> webs)
        {
            var sb = new StringBuilder("<Webs xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            foreach (var w in webs) sb.Append(WebElement(req, w, false));
            return sb.Append("</Webs>").ToString();
        }

        public static string WebElement(StandInRequest req, StoreWeb w, bool full)
        {
            var sb = new StringBuilder("<Web");
            if (full) sb.Append(" xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\"");
            sb.Append(Soap.Attr("Title", w.Title)).Append(Soap.Attr("Url", StoreAccess.Absolute(req, w.ServerRelativeUrl)));
            if (full)
            {
                sb.Append(Soap.Attr("Description", (string)w.Json["Description"] ?? ""))
                  .Append(Soap.Attr("Language", (int?)w.Json["Language"] ?? 1033))
                  .Append(Soap.Attr("Theme", ""))
                  .Append(Soap.Attr("FarmId", Soap.Braced(Guid.Empty)))
                  .Append(Soap.Attr("Id", Soap.Braced(w.Id)))
                  .Append(Soap.Attr("ExcludeFromOfflineClient", "False"))
                  .Append(Soap.Attr("CellStorageWebServiceEnabled", "True"))
                  .Append(Soap.Attr("AlternateUrls", req.Authority + "/"));
            }
            return sb.Append(" />").ToString();
        }
    }
}
