// Stand-in for SharePoint's /_vti_bin/SiteData.asmx.
// Called operations: GetSiteAndWeb (HttpRequestManager.Connect via SoapRequestManager.GetWebUrlFromUrl,
// SPSite.GetTopSiteUrl/GetSiteRelativeUrl), GetURLSegments (SoapRequestManager.GetListItemID) and
// GetListItems (SoapRequestManager.CollectField reads the field list from the rowset schema it returns).
using System;
using System.Linq;
using System.Text;
using System.Xml;
using Microsoft.SharePoint.Client.StandIn;

namespace SharePointServer
{
    public static class SiteDataService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            switch (call.Operation)
            {
                case "GetSiteAndWeb":
                {
                    string url = call.Text("strUrl");
                    var callWeb = req.ServiceWeb;
                    string rel = callWeb != null ? StoreAccess.ServerRelative(url, callWeb) : StoreAccess.Normalize(new Uri(url).AbsolutePath);
                    var web = req.Server.Store.FindWeb(req.Host, rel);
                    if (web == null)
                        throw new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.", "Cannot find a site for \"" + url + "\".");
                    return SoapReply.Value("GetSiteAndWebResult", "0")
                        .Add("strSite", StoreAccess.Absolute(req, web.RootWeb.ServerRelativeUrl))
                        .Add("strWeb", StoreAccess.Absolute(req, web.ServerRelativeUrl));
                }
                case "GetURLSegments":
                {
                    string url = call.Text("strURL");
                    var callWeb = req.ServiceWeb;
                    string rel = callWeb != null ? StoreAccess.ServerRelative(url, callWeb) : StoreAccess.Normalize(url);
                    var web = req.Server.Store.FindWeb(req.Host, rel);
                    StoreList list;
                    var item = StoreAccess.ItemAt(req.Host, rel, out list);
                    if (list == null && web != null)
                    {
                        // List form URLs: <list root>/DispForm.aspx?ID=n or <list root>/Forms/…
                        list = SiteStore.ListContaining(req.Host, rel);
                    }
                    if (item == null && list != null)
                    {
                        int q = url.IndexOf("ID=", StringComparison.OrdinalIgnoreCase);
                        int id;
                        if (q >= 0 && int.TryParse(new string(url.Substring(q + 3).TakeWhile(char.IsDigit).ToArray()), out id)) item = list.ItemById(id);
                    }
                    var r = SoapReply.Value("GetURLSegmentsResult", web != null ? "true" : "false");
                    if (web != null) r.Add("strWebID", Soap.Braced(web.Id));
                    if (list != null) r.Add("strListID", Soap.Braced(list.Id));
                    if (item != null) r.Add("strItemID", ((int)item["Id"]).ToString());
                    return r;
                }
                case "GetListItems":
                    return SoapReply.Value("GetListItemsResult", ListItems(req, call));
            }
            return null;
        }

        /// <summary>The list's rows as an XML string with its rowset schema (one s:AttributeType per field) before rs:data.</summary>
        private static string ListItems(StandInRequest req, SoapCall call)
        {
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            var list = StoreAccess.ListOrFault(web, call.Text("strListName"));
            XmlElement where = null;
            string query = call.Text("strQuery").Trim();
            if (query.Length > 0)
            {
                var doc = new XmlDocument();
                doc.LoadXml(query.StartsWith("<Query", StringComparison.OrdinalIgnoreCase) ? query : "<Query>" + query + "</Query>");
                where = Caml.Child(doc.DocumentElement, "Where");
            }
            System.Collections.Generic.HashSet<string> viewFields = null;
            string fieldsText = call.Text("strViewFields").Trim();
            if (fieldsText.Length > 0)
            {
                var doc = new XmlDocument();
                doc.LoadXml(fieldsText.StartsWith("<ViewFields", StringComparison.OrdinalIgnoreCase) ? fieldsText : "<ViewFields>" + fieldsText + "</ViewFields>");
                viewFields = new System.Collections.Generic.HashSet<string>(Caml.Children(doc.DocumentElement).Select(e => e.GetAttribute("Name")), StringComparer.OrdinalIgnoreCase);
                if (viewFields.Count == 0) viewFields = null;
            }
            uint limit;
            if (!uint.TryParse(call.Text("uRowLimit"), out limit) || limit == 0) limit = uint.MaxValue;
            var items = StoreAccess.Items(list).Where(i => Caml.Matches(req, list, i, where)).OrderBy(i => (int)i["Id"]).Take((int)Math.Min(limit, int.MaxValue)).ToList();

            var sb = new StringBuilder("<xml").Append(Rows.RowsetNamespaces).Append('>');
            sb.Append("<s:Schema id=\"RowsetSchema\"><s:ElementType name=\"row\" content=\"eltOnly\" rs:CommandTimeout=\"30\">");
            int n = 1;
            foreach (var f in StoreAccess.FieldSchemas(list))
            {
                string name = (string)f.Attribute("Name");
                if (viewFields != null && !viewFields.Contains(name)) continue;
                sb.Append("<s:AttributeType").Append(Soap.Attr("name", "ows_" + name)).Append(Soap.Attr("rs:name", (string)f.Attribute("DisplayName") ?? name)).Append(Soap.Attr("rs:number", n++)).Append('>');
                sb.Append("<s:datatype").Append(Soap.Attr("dt:type", DataType((string)f.Attribute("Type")))).Append(" /></s:AttributeType>");
            }
            sb.Append("</s:ElementType></s:Schema><rs:data").Append(Soap.Attr("ItemCount", items.Count)).Append('>');
            foreach (var item in items) sb.Append(Rows.Row(req, list, item, viewFields));
            return sb.Append("</rs:data></xml>").ToString();
        }

        private static string DataType(string fieldType)
        {
            switch (fieldType)
            {
                case "DateTime": return "datetime";
                case "Number": case "Currency": return "float";
                case "Integer": case "Counter": return "i4";
                case "Boolean": return "boolean";
                default: return "string";
            }
        }
    }
}
