// Stand-in for SharePoint's /_vti_bin/Lists.asmx.
// Called operations (SoapRequestManager, SPList/SPFile/SPFolder, the list collectors):
// GetListCollection, GetList, GetListAndView, GetListItems, UpdateListItems, GetVersionCollection,
// GetAttachmentCollection, GetListContentTypes, CheckOutFile, CheckInFile, UndoCheckOut.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class ListsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            switch (call.Operation)
            {
                case "GetListCollection":
                {
                    var sb = new StringBuilder("<Lists xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
                    foreach (var l in web.Lists) sb.Append(Rows.ListElement(req, l, false));
                    return SoapReply.Markup("GetListCollectionResult", sb.Append("</Lists>").ToString());
                }
                case "GetList":
                    return SoapReply.Markup("GetListResult", Rows.ListElement(req, StoreAccess.ListOrFault(web, call.Text("listName")), true));
                case "GetListAndView":
                {
                    var list = StoreAccess.ListOrFault(web, call.Text("listName"));
                    var view = Rows.FindView(list, call.Text("viewName"));
                    string xml = "<ListAndView xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">" + Rows.ListElement(req, list, true)
                        + (view != null ? Rows.ViewElement(list, view, true) : "") + "</ListAndView>";
                    return SoapReply.Markup("GetListAndViewResult", xml);
                }
                case "GetListItems":
                    return SoapReply.Markup("GetListItemsResult", GetListItems(req, web, call));
                case "UpdateListItems":
                    lock (req.Server.Store.Lock)
                        return SoapReply.Markup("UpdateListItemsResult", UpdateListItems(req, web, StoreAccess.ListOrFault(web, call.Text("listName")), call.Xml("updates")));
                case "GetVersionCollection":
                    return SoapReply.Markup("GetVersionCollectionResult", GetVersionCollection(req, web, call));
                case "GetAttachmentCollection":
                {
                    var list = StoreAccess.ListOrFault(web, call.Text("listName"));
                    var sb = new StringBuilder("<Attachments xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
                    string dir = Path.Combine(list.Folder, "Attachments", call.Text("listItemID"));
                    if (Directory.Exists(dir))
                        foreach (var f in Directory.GetFiles(dir).OrderBy(f => f))
                            sb.Append("<Attachment>").Append(Soap.Escape(StoreAccess.Absolute(req, list.RootUrl + "/Attachments/" + call.Text("listItemID") + "/" + Path.GetFileName(f)))).Append("</Attachment>");
                    return SoapReply.Markup("GetAttachmentCollectionResult", sb.Append("</Attachments>").ToString());
                }
                case "GetListContentTypes":
                {
                    var list = StoreAccess.ListOrFault(web, call.Text("listName"));
                    var sb = new StringBuilder("<ContentTypes xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\"").Append(Soap.Attr("ContentTypeOrder", "")).Append('>');
                    foreach (var ct in list.ContentTypes.OfType<JObject>())
                        sb.Append("<ContentType").Append(Soap.Attr("Name", (string)ct["Name"])).Append(Soap.Attr("ID", (string)ct["Id"]))
                          .Append(Soap.Attr("Description", (string)ct["Description"] ?? "")).Append(Soap.Attr("Scope", StoreAccess.Absolute(req, list.RootUrl)))
                          .Append(Soap.Attr("Version", 0)).Append(Soap.Attr("Group", (string)ct["Group"] ?? "")).Append(" />");
                    return SoapReply.Markup("GetListContentTypesResult", sb.Append("</ContentTypes>").ToString());
                }
                case "CheckOutFile":
                case "CheckInFile":
                case "UndoCheckOut":
                    lock (req.Server.Store.Lock)
                        return SoapReply.Value(call.Operation + "Result", CheckOut(req, web, call) ? "true" : "false");
            }
            return null;
        }

        // ---- GetListItems -------------------------------------------------------------------

        private static string GetListItems(StandInRequest req, StoreWeb web, SoapCall call)
        {
            var list = StoreAccess.ListOrFault(web, call.Text("listName"));
            var view = Rows.FindView(list, call.Text("viewName"));
            XmlElement query = call.Xml("query");
            XmlElement viewFieldsEl = call.Xml("viewFields");
            XmlElement options = call.Xml("queryOptions");
            if (query != null && query.LocalName != "Query") query = null;
            XmlElement where = Caml.Child(query, "Where");
            XmlElement orderBy = Caml.Child(query, "OrderBy");
            if (query == null && view != null && !string.IsNullOrEmpty((string)view["ViewQuery"]))
            {
                var doc = new XmlDocument();
                doc.LoadXml("<Query>" + (string)view["ViewQuery"] + "</Query>");
                where = Caml.Child(doc.DocumentElement, "Where");
                orderBy = Caml.Child(doc.DocumentElement, "OrderBy");
            }

            HashSet<string> viewFields = null;
            if (viewFieldsEl != null)
            {
                var refs = Caml.Children(viewFieldsEl.LocalName == "ViewFields" ? viewFieldsEl : Caml.Child(viewFieldsEl, "ViewFields")).Where(e => e.LocalName == "FieldRef").ToList();
                if (refs.Count > 0) viewFields = new HashSet<string>(refs.Select(r => r.GetAttribute("Name")), StringComparer.OrdinalIgnoreCase);
            }
            else if (view != null)
            {
                viewFields = new HashSet<string>(((JArray)view["ViewFields"] ?? new JArray()).Select(t => (string)t), StringComparer.OrdinalIgnoreCase);
            }

            // Folder and scope: items directly in the folder (default), or below it (Recursive: files, RecursiveAll: all).
            string folder = Caml.Child(options, "Folder")?.InnerText;
            string folderUrl = string.IsNullOrEmpty(folder) ? list.RootUrl : StoreAccess.ServerRelative(folder, web);
            if (!folderUrl.StartsWith(list.RootUrl, StringComparison.OrdinalIgnoreCase))
                folderUrl = StoreAccess.Normalize(list.RootUrl + "/" + folder);
            string scope = Caml.Child(options, "ViewAttributes")?.GetAttribute("Scope") ?? "";
            if (scope.Length == 0 && view != null)
            {
                int s = (int?)view["Scope"] ?? 0;
                scope = s == 1 ? "Recursive" : s == 2 ? "RecursiveAll" : s == 3 ? "FilesOnly" : "";
            }
            bool utc = string.Equals(Caml.Child(options, "DateInUtc")?.InnerText, "TRUE", StringComparison.OrdinalIgnoreCase);

            IEnumerable<JObject> items = StoreAccess.Items(list).Where(i =>
            {
                string dir = (string)StoreAccess.Values(i)["FileDirRef"] ?? "";
                bool direct = string.Equals(StoreAccess.Normalize(dir), folderUrl, StringComparison.OrdinalIgnoreCase);
                bool below = StoreAccess.FileRef(i).StartsWith(folderUrl + "/", StringComparison.OrdinalIgnoreCase);
                switch (scope)
                {
                    case "Recursive": return below && !StoreAccess.IsFolder(i);
                    case "RecursiveAll": return below;
                    case "FilesOnly": return direct && !StoreAccess.IsFolder(i);
                    default: return direct;
                }
            });
            items = items.Where(i => Caml.Matches(req, list, i, where));
            var ordered = Caml.Order(req, list, items, orderBy).ToList();

            // Paging: "Paged=TRUE&p_ID=n" continues after item n in this order.
            string paging = Caml.Child(options, "Paging")?.GetAttribute("ListItemCollectionPositionNext");
            if (!string.IsNullOrEmpty(paging))
            {
                int after;
                var m = System.Text.RegularExpressions.Regex.Match(paging, @"p_ID=(\d+)");
                if (m.Success && int.TryParse(m.Groups[1].Value, out after))
                {
                    int pos = ordered.FindIndex(i => (int)i["Id"] == after);
                    if (pos >= 0) ordered = ordered.Skip(pos + 1).ToList();
                }
            }
            int rowLimit;
            if (!int.TryParse(call.Text("rowLimit"), out rowLimit) || rowLimit <= 0)
                rowLimit = view != null ? ((int?)view["RowLimit"] ?? 100) : 100;
            var page = ordered.Take(rowLimit).ToList();

            var sb = new StringBuilder("<listitems").Append(Rows.RowsetNamespaces).Append(" xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            sb.Append("<rs:data").Append(Soap.Attr("ItemCount", page.Count));
            if (ordered.Count > page.Count && page.Count > 0)
                sb.Append(Soap.Attr("ListItemCollectionPositionNext", "Paged=TRUE&p_ID=" + (int)page[page.Count - 1]["Id"]));
            sb.Append('>');
            foreach (var item in page) sb.Append(Rows.Row(req, list, item, viewFields, utc));
            sb.Append("</rs:data></listitems>");
            return sb.ToString();
        }

        // ---- UpdateListItems ----------------------------------------------------------------

        private static string UpdateListItems(StandInRequest req, StoreWeb web, StoreList list, XmlElement batch)
        {
            if (batch != null && batch.LocalName != "Batch") batch = Caml.Child(batch, "Batch") ?? batch;
            var user = req.User?.In(web);
            var site = web.Site;
            string rootFolder = batch?.GetAttribute("RootFolder") ?? "";
            var sb = new StringBuilder("<Results xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            foreach (var method in Caml.Children(batch).Where(e => e.LocalName == "Method"))
            {
                string cmd = method.GetAttribute("Cmd");
                string mid = method.GetAttribute("ID");
                var fields = Caml.Children(method).Where(e => e.LocalName == "Field")
                    .GroupBy(e => e.GetAttribute("Name"), StringComparer.OrdinalIgnoreCase)
                    .ToDictionary(g => g.Key, g => g.Last().InnerText, StringComparer.OrdinalIgnoreCase);
                sb.Append("<Result").Append(Soap.Attr("ID", mid + "," + cmd)).Append('>');
                try
                {
                    JObject item = null;
                    switch (cmd)
                    {
                        case "New":
                            item = NewItem(list, web, rootFolder, fields, user);
                            break;
                        case "Update":
                        case "Moderate":
                            item = FindItem(list, web, fields);
                            if (item == null) throw new ItemError("0x81020016", "Item does not exist. It may have been deleted by another user.");
                            StoreAccess.SnapshotIfVersioned(list, item);
                            break;
                        case "Delete":
                            item = FindItem(list, web, fields);
                            if (item == null) throw new ItemError("0x81020016", "Item does not exist. It may have been deleted by another user.");
                            DeleteItem(list, item);
                            list.Save();
                            sb.Append("<ErrorCode>0x00000000</ErrorCode></Result>");
                            continue;
                        default:
                            throw new ItemError("0x80070057", "Unknown command " + cmd + ".");
                    }
                    var values = StoreAccess.Values(item);
                    foreach (var kv in fields)
                    {
                        if (IsSystem(kv.Key)) continue;
                        string type = StoreAccess.FieldType(list, kv.Key);
                        var schema = list.FieldSchema(kv.Key);
                        if (schema != null && string.Equals((string)schema.Attribute("ReadOnly"), "TRUE", StringComparison.OrdinalIgnoreCase) && kv.Key != "Title") continue;
                        string name = (string)schema?.Attribute("Name") ?? kv.Key;
                        values[name] = StoreAccess.ParseValue(site, type, kv.Value);
                    }
                    if (fields.ContainsKey("FileLeafRef") && cmd != "New") Rename(list, item, fields["FileLeafRef"]);
                    values["Modified"] = DateTime.UtcNow.ToString("o");
                    if (user != null) values["Editor"] = StoreAccess.UserRef(site, user);
                    list.Save();
                    sb.Append("<ErrorCode>0x00000000</ErrorCode>");
                    sb.Append(Rows.Row(req, list, item, null).Replace("<z:row", "<z:row xmlns:z=\"#RowsetSchema\""));
                }
                catch (ItemError e)
                {
                    sb.Append("<ErrorCode>").Append(e.Code).Append("</ErrorCode><ErrorText>").Append(Soap.Escape(e.Message)).Append("</ErrorText>");
                }
                sb.Append("</Result>");
            }
            return sb.Append("</Results>").ToString();
        }

        private sealed class ItemError : Exception
        {
            public ItemError(string code, string message) : base(message) { Code = code; }
            public string Code { get; }
        }

        private static readonly HashSet<string> System_ = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "ID", "FileRef", "FileDirRef", "FSObjType", "BaseName", "FileLeafRef", "Created", "Modified", "Author", "Editor", "owshiddenversion", "UniqueId", "ContentTypeId", "_UIVersionString", "MetaInfo" };

        private static bool IsSystem(string name) => System_.Contains(name);

        private static JObject FindItem(StoreList list, StoreWeb web, Dictionary<string, string> fields)
        {
            int id;
            string v;
            if (fields.TryGetValue("ID", out v) && int.TryParse(v, out id)) return list.ItemById(id);
            if (fields.TryGetValue("FileRef", out v)) return list.ItemByUrl(StoreAccess.ServerRelative(v, web));
            return null;
        }

        private static JObject NewItem(StoreList list, StoreWeb web, string rootFolder, Dictionary<string, string> fields, JObject user)
        {
            string folderUrl = string.IsNullOrEmpty(rootFolder) ? list.RootUrl : StoreAccess.ServerRelative(rootFolder, web);
            string fs;
            bool isFolder = fields.TryGetValue("FSObjType", out fs) && fs.EndsWith("1");
            string leaf;
            if (isFolder)
            {
                if (!fields.TryGetValue("BaseName", out leaf) && !fields.TryGetValue("FileLeafRef", out leaf) && !fields.TryGetValue("Title", out leaf))
                    throw new ItemError("0x81020073", "The folder name is missing.");
                string url = StoreAccess.Normalize(folderUrl + "/" + leaf);
                if (list.ItemByUrl(url) != null) throw new ItemError("0x8107090d", "A file or folder with the name " + leaf + " already exists.");
                StoreAccess.EnsureFolder(list, url, user);
                var folder = list.ItemByUrl(url);
                if (user != null) StoreAccess.Values(folder)["Author"] = StoreAccess.UserRef(null, user);
                return folder;
            }
            if (list.IsLibrary) throw new ItemError("0x81020030", "Invalid file name. Use the RPC or Copy service to add documents.");
            int id = (int)(list.Json["NextItemId"] ?? 1);
            var item = list.NewItem(0, StoreAccess.Normalize(folderUrl + "/" + id + "_.000"));
            if (user != null) StoreAccess.Values(item)["Author"] = StoreAccess.UserRef(null, user);
            return item;
        }

        private static void DeleteItem(StoreList list, JObject item)
        {
            string url = StoreAccess.FileRef(item);
            var victims = StoreAccess.Items(list).Where(i => i == item || StoreAccess.FileRef(i).StartsWith(url + "/", StringComparison.OrdinalIgnoreCase)).ToList();
            foreach (var v in victims) v.Remove();
            string disk = list.DiskPath(url);
            if (StoreAccess.IsFolder(item) && Directory.Exists(disk)) Directory.Delete(disk, true);
            else if (File.Exists(disk)) File.Delete(disk);
        }

        private static void Rename(StoreList list, JObject item, string newLeaf)
        {
            var values = StoreAccess.Values(item);
            string oldUrl = StoreAccess.FileRef(item);
            string dir = oldUrl.Substring(0, oldUrl.LastIndexOf('/'));
            string newUrl = dir + "/" + newLeaf;
            if (string.Equals(oldUrl, newUrl, StringComparison.Ordinal)) return;
            string from = list.DiskPath(oldUrl), to = Path.Combine(Path.GetDirectoryName(from), newLeaf);
            if (File.Exists(from)) File.Move(from, to);
            else if (Directory.Exists(from)) Directory.Move(from, to);
            foreach (var i in StoreAccess.Items(list))
            {
                var v = StoreAccess.Values(i);
                string r = StoreAccess.FileRef(i);
                if (i == item || r.StartsWith(oldUrl + "/", StringComparison.OrdinalIgnoreCase))
                {
                    v["FileRef"] = newUrl + r.Substring(oldUrl.Length);
                    string d = (string)v["FileDirRef"] ?? "";
                    if (d.StartsWith(oldUrl, StringComparison.OrdinalIgnoreCase)) v["FileDirRef"] = newUrl + d.Substring(oldUrl.Length);
                }
            }
            values["FileLeafRef"] = newLeaf;
        }

        // ---- GetVersionCollection -----------------------------------------------------------

        private static string GetVersionCollection(StandInRequest req, StoreWeb web, SoapCall call)
        {
            var list = StoreAccess.ListOrFault(web, call.Text("strlistID"));
            int id;
            int.TryParse(call.Text("strlistItemID"), out id);
            var item = list.ItemById(id) ?? throw new SoapFaultException("Item does not exist.", "Item does not exist. It may have been deleted by another user.");
            string field = call.Text("strFieldName");
            var site = web.Site;
            string type = StoreAccess.FieldType(list, field);
            var sb = new StringBuilder("<Versions xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            var states = new List<JObject> { StoreAccess.Values(item) };
            states.AddRange(((JArray)item["Versions"] ?? new JArray()).OfType<JObject>().Reverse().Select(v => (JObject)v["Values"] ?? new JObject()));
            foreach (var values in states)
            {
                sb.Append("<Version");
                string modified = Soap.IsoDate(StoreAccess.Date(values["Modified"], DateTime.UtcNow));
                string editor = EditorText(site, values["Editor"]);
                string value = field == "_UIVersionString" ? (string)values["_UIVersionString"] ?? "1.0"
                    : field == "Modified" ? modified : field == "Editor" ? editor
                    // An item that was never moderated has the status 0 (approved), as SharePoint gives it.
                    : field == "_ModerationStatus" && values[field] == null ? "0"
                    : StoreAccess.RowValue(values[field], type) ?? "";
                sb.Append(Soap.Attr(field, value));
                if (field != "Modified") sb.Append(Soap.Attr("Modified", modified));
                if (field != "Editor") sb.Append(Soap.Attr("Editor", editor));
                sb.Append(" />");
            }
            return sb.Append("</Versions>").ToString();
        }

        /// <summary>"id;#Name,#login,#email,#,#Name" as version collections give the editor.</summary>
        public static string EditorText(StoreSite site, JToken editor)
        {
            if (editor == null || editor.Type != JTokenType.Object) return "";
            int id = (int?)editor["LookupId"] ?? 0;
            var user = site.UserById(id);
            string name = (string)editor["LookupValue"] ?? (string)user?["Title"] ?? "";
            return id + ";#" + name + ",#" + ((string)user?["LoginName"] ?? "") + ",#" + ((string)user?["Email"] ?? "") + ",#,#" + name;
        }

        // ---- check out / in -----------------------------------------------------------------

        private static bool CheckOut(StandInRequest req, StoreWeb web, SoapCall call)
        {
            string url = StoreAccess.ServerRelative(call.Text("pageUrl"), web);
            StoreList list;
            var item = StoreAccess.ItemAt(req.Host, url, out list);
            if (item == null) throw new SoapFaultException("File not found.", "The file " + url + " does not exist.");
            var values = StoreAccess.Values(item);
            var user = req.User?.In(web);
            switch (call.Operation)
            {
                case "CheckOutFile":
                    if (values["CheckoutUser"] is JObject holder && user != null && (int)holder["LookupId"] != (int)user["Id"]) return false;
                    values["CheckoutUser"] = StoreAccess.UserRef(null, user);
                    break;
                case "UndoCheckOut":
                    values.Remove("CheckoutUser");
                    break;
                case "CheckInFile":
                    values.Remove("CheckoutUser");
                    values["_CheckinComment"] = call.Text("comment");
                    break;
            }
            list.Save();
            return true;
        }
    }
}
