// Stand-in for SharePoint's /_vti_bin/Versions.asmx.
// Called operation: GetVersions (SoapRequestManager.CollectFileVersions / GetFileVersionsSize, list collectors):
// the current version first (label prefixed "@"), then the earlier ones, newest first; earlier versions
// are downloadable at <web>/_vti_history/<internal version>/<web-relative file path>.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class VersionsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            if (call.Operation != "GetVersions") return null;
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            string url = StoreAccess.ServerRelative(call.Text("fileName"), web);
            StoreList list;
            var item = StoreAccess.ItemAt(req.Host, url, out list);
            if (item == null || StoreAccess.IsFolder(item))
                throw new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.", "The system cannot find the file specified. (Exception from HRESULT: 0x80070002)");
            var site = web.Site;
            var values = StoreAccess.Values(item);
            var itemWeb = list.Web;
            string webRelative = url.Substring(itemWeb.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/');
            var sb = new StringBuilder("<results xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            sb.Append("<list").Append(Soap.Attr("id", Soap.Braced(list.Id))).Append(" />");
            sb.Append("<versioning").Append(Soap.Attr("enabled", (bool)(list.Json["EnableVersioning"] ?? false) ? "1" : "0")).Append(" />");
            sb.Append("<settings").Append(Soap.Attr("url", StoreAccess.Absolute(req, itemWeb.ServerRelativeUrl.TrimEnd('/') + "/_layouts/LstSetng.aspx?List=" + Soap.Braced(list.Id)))).Append(" />");
            string disk = list.DiskPath(url);
            long size = File.Exists(disk) ? new FileInfo(disk).Length : 0;
            string label = (string)values["_UIVersionString"] ?? "1.0";
            Result(sb, site, "@" + label, StoreAccess.Absolute(req, url), StoreAccess.Date(values["Modified"], DateTime.UtcNow),
                values["Editor"] as JObject, size, (string)values["_CheckinComment"] ?? "");
            foreach (var v in ((JArray)item["Versions"] ?? new JArray()).OfType<JObject>().Reverse())
            {
                string vl = (string)v["Label"] ?? "1.0";
                var vv = (JObject)v["Values"] ?? new JObject();
                JObject editor = vv["Editor"] as JObject;
                if (editor == null && v["CreatedById"] != null && v["CreatedById"].Type == JTokenType.Integer)
                    editor = StoreAccess.UserRef(site, site.UserById((int)v["CreatedById"]));
                string histUrl = itemWeb.ServerRelativeUrl.TrimEnd('/') + "/_vti_history/" + StoreAccess.UiVersion(vl).ToString(CultureInfo.InvariantCulture) + "/" + webRelative;
                Result(sb, site, vl, StoreAccess.Absolute(req, histUrl), StoreAccess.Date(v["Created"], DateTime.UtcNow), editor,
                    (long?)v["Size"] ?? 0, (string)v["CheckInComment"] ?? "");
            }
            return SoapReply.Markup("GetVersionsResult", sb.Append("</results>").ToString());
        }

        private static void Result(StringBuilder sb, StoreSite site, string version, string url, DateTime created, JObject editor, long size, string comments)
        {
            int id = (int?)editor?["LookupId"] ?? 0;
            var user = id > 0 ? site.UserById(id) : null;
            sb.Append("<result")
              .Append(Soap.Attr("version", version))
              .Append(Soap.Attr("url", url))
              .Append(Soap.Attr("created", created.ToString("M/d/yyyy h:mm tt", CultureInfo.InvariantCulture)))
              .Append(Soap.Attr("createdRaw", Soap.IsoDate(created)))
              .Append(Soap.Attr("createdBy", (string)user?["LoginName"] ?? (string)editor?["LookupValue"] ?? ""))
              .Append(Soap.Attr("createdByName", (string)user?["Title"] ?? (string)editor?["LookupValue"] ?? ""))
              .Append(Soap.Attr("size", size))
              .Append(Soap.Attr("comments", comments))
              .Append(" />");
        }
    }
}
