// Stand-in for SharePoint's /_vti_bin/Copy.asmx.
// Called operations: CopyIntoItems (upload of a file with its field values, SoapRequestManager/ListCollector)
// and GetItem (download of a file with its field values, SoapRequestManager.XmlResults / ListMetadataOrganizer).
using System;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class CopyService
    {
        /// <summary>The FieldType names the Copy proxy's enum knows.</summary>
        private static readonly string[] KnownTypes =
        {
            "Invalid", "Integer", "Text", "Note", "DateTime", "Counter", "Choice", "Lookup", "Boolean", "Number", "Currency", "URL",
            "Computed", "Threading", "Guid", "MultiChoice", "GridChoice", "Calculated", "File", "Attachments", "User", "Recurrence",
            "CrossProjectLink", "ModStat", "AllDayEvent", "Error"
        };

        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            switch (call.Operation)
            {
                case "CopyIntoItems":
                    lock (req.Server.Store.Lock) return CopyIntoItems(req, call);
                case "GetItem":
                    return GetItem(req, call);
            }
            return null;
        }

        private static SoapReply CopyIntoItems(StandInRequest req, SoapCall call)
        {
            byte[] content = Convert.FromBase64String(call.Text("Stream"));
            var fields = Caml.Children(call.Param("Fields")).Select(f => new
            {
                Name = f.GetAttribute("InternalName"),
                Display = f.GetAttribute("DisplayName"),
                Value = f.HasAttribute("Value") ? f.GetAttribute("Value") : null
            }).ToList();
            var results = new StringBuilder();
            uint rc = 0;
            foreach (var d in Caml.Children(call.Param("DestinationUrls")).Select(e => e.InnerText))
            {
                string code = "Success", message = null;
                try
                {
                    string url = StoreAccess.Normalize(new Uri(d).AbsolutePath);
                    var list = SiteStore.ListContaining(req.Host, url);
                    if (list == null || !list.IsLibrary) throw new InvalidOperationException("DestinationInvalid|The destination is not in a document library.");
                    var web = list.Web;
                    var user = req.User?.In(web);
                    var existing = list.ItemByUrl(url);
                    if (existing != null && StoreAccess.Values(existing)["CheckoutUser"] is JObject holder && user != null && (int)holder["LookupId"] != (int)user["Id"])
                        throw new InvalidOperationException("DestinationCheckedOut|The file is checked out by another user.");
                    var item = StoreAccess.PutFile(list, url, content, user, "");
                    var values = StoreAccess.Values(item);
                    var site = web.Site;
                    foreach (var f in fields)
                    {
                        if (f.Value == null) continue;
                        var schema = list.FieldSchema(f.Name) ?? StoreAccess.FieldSchemas(list).FirstOrDefault(x => string.Equals((string)x.Attribute("DisplayName"), f.Display, StringComparison.OrdinalIgnoreCase));
                        if (schema == null) continue;
                        string name = (string)schema.Attribute("Name");
                        if (string.Equals((string)schema.Attribute("ReadOnly"), "TRUE", StringComparison.OrdinalIgnoreCase) || name == "FileLeafRef" || name == "ID") continue;
                        values[name] = StoreAccess.ParseValue(site, (string)schema.Attribute("Type"), f.Value);
                    }
                    list.Save();
                }
                catch (InvalidOperationException e) when (e.Message.Contains("|"))
                {
                    code = e.Message.Substring(0, e.Message.IndexOf('|'));
                    message = e.Message.Substring(e.Message.IndexOf('|') + 1);
                }
                catch (UriFormatException)
                {
                    code = "InvalidUrl"; message = "The destination URL is not valid.";
                }
                if (code != "Success") rc = 1;
                results.Append("<CopyResult").Append(Soap.Attr("ErrorCode", code));
                if (message != null) results.Append(Soap.Attr("ErrorMessage", message));
                results.Append(Soap.Attr("DestinationUrl", d)).Append(" />");
            }
            return SoapReply.Value("CopyIntoItemsResult", rc.ToString()).AddMarkup("Results", results.ToString());
        }

        private static SoapReply GetItem(StandInRequest req, SoapCall call)
        {
            string url = StoreAccess.Normalize(new Uri(call.Text("Url")).AbsolutePath);
            StoreList list;
            var item = StoreAccess.ItemAt(req.Host, url, out list);
            string disk = list?.DiskPath(url);
            if (item == null || StoreAccess.IsFolder(item) || !File.Exists(disk))
                return SoapReply.Value("GetItemResult", "1").AddMarkup("Fields", "").Add("Stream", "");
            var values = Rows.Values(req, list, item);
            var sb = new StringBuilder();
            foreach (var f in StoreAccess.FieldSchemas(list))
            {
                string name = (string)f.Attribute("Name");
                string type = (string)f.Attribute("Type") ?? "Text";
                string value;
                if (!values.TryGetValue(name, out value)) continue;
                sb.Append("<FieldInformation")
                  .Append(Soap.Attr("Type", KnownTypes.Contains(type) ? type : "Invalid"))
                  .Append(Soap.Attr("DisplayName", (string)f.Attribute("DisplayName") ?? name))
                  .Append(Soap.Attr("InternalName", name))
                  .Append(Soap.Attr("Id", ((string)f.Attribute("ID") ?? Guid.Empty.ToString()).Trim('{', '}')))
                  .Append(Soap.Attr("Value", value))
                  .Append(" />");
            }
            return SoapReply.Value("GetItemResult", "0").AddMarkup("Fields", sb.ToString()).Add("Stream", Convert.ToBase64String(File.ReadAllBytes(disk)));
        }
    }
}
