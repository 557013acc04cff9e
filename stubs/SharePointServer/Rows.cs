// Stand-in for a SharePoint server: the rowset form of list items (<z:row ows_Name="…"/>) that
// Lists.GetListItems, Lists.UpdateListItems and the search results give back, and the <List>/<Field>/
// <View> schema elements of Lists.asmx and Views.asmx. Everything is computed from the stored list.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class Rows
    {
        public const string RowsetNamespaces = " xmlns:s=\"uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882\" xmlns:dt=\"uuid:C2F41010-65B3-11d1-A29F-00AA00C14882\" xmlns:rs=\"urn:schemas-microsoft-com:rowset\" xmlns:z=\"#RowsetSchema\"";

        /// <summary>Field names that every row carries, whatever the view fields ask for.</summary>
        private static readonly string[] Mandatory =
        {
            "ID", "FileRef", "FileLeafRef", "FileDirRef", "FSObjType", "UniqueId", "owshiddenversion", "Created", "Modified",
            "Author", "Editor", "_UIVersionString", "_UIVersion", "ContentType", "ContentTypeId", "_ModerationStatus", "_Level",
            "PermMask", "ServerUrl", "EncodedAbsUrl", "BaseName", "MetaInfo", "Title"
        };

        /// <summary>All values of an item by internal name, stored ones and the computed system columns, as row text.</summary>
        public static Dictionary<string, string> Values(StandInRequest req, StoreList list, JObject item, bool utc = false)
        {
            var result = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var values = StoreAccess.Values(item);
            int id = (int)item["Id"];
            bool folder = StoreAccess.IsFolder(item);
            foreach (var p in values.Properties())
            {
                string type = StoreAccess.FieldType(list, p.Name);
                string text = StoreAccess.RowValue(p.Value, type);
                if (text == null) continue;
                if (utc && (type == "DateTime" || p.Name == "Created" || p.Name == "Modified"))
                    text = Soap.IsoDate(StoreAccess.Date(p.Value, DateTime.UtcNow));
                result[p.Name] = text;
            }
            string fileRef = StoreAccess.FileRef(item);
            string leaf = (string)values["FileLeafRef"] ?? Path.GetFileName(fileRef);
            string dir = (string)values["FileDirRef"] ?? fileRef.Substring(0, Math.Max(0, fileRef.LastIndexOf('/')));
            string label = (string)values["_UIVersionString"] ?? "1.0";
            string baseName = folder || !leaf.Contains(".") ? leaf : leaf.Substring(0, leaf.LastIndexOf('.'));
            string title = (string)values["Title"];
            result["ID"] = id.ToString(CultureInfo.InvariantCulture);
            // File columns are lookups on the item id: "5;#sites/test/Shared Documents/a.txt".
            result["FileRef"] = id + ";#" + fileRef.TrimStart('/');
            result["FileDirRef"] = id + ";#" + dir.TrimStart('/');
            result["FileLeafRef"] = id + ";#" + leaf;
            result["FSObjType"] = id + ";#" + (folder ? "1" : "0");
            result["UniqueId"] = id + ";#" + Soap.Braced(UniqueId(list, item));
            result["owshiddenversion"] = (1 + ((JArray)item["Versions"] ?? new JArray()).Count).ToString(CultureInfo.InvariantCulture);
            result["_UIVersionString"] = label;
            result["_UIVersion"] = StoreAccess.UiVersion(label).ToString(CultureInfo.InvariantCulture);
            result["_ModerationStatus"] = result.ContainsKey("_ModerationStatus") ? result["_ModerationStatus"] : "0";
            result["_Level"] = "1";
            result["PermMask"] = "0x7fffffffffffffff";
            result["ServerUrl"] = fileRef;
            result["EncodedAbsUrl"] = StoreAccess.Absolute(req, string.Join("/", fileRef.Split('/').Select(Uri.EscapeDataString)));
            result["BaseName"] = baseName;
            result["LinkFilename"] = leaf;
            result["LinkFilenameNoMenu"] = leaf;
            result["LinkTitle"] = title ?? (list.IsLibrary ? baseName : "");
            result["LinkTitleNoMenu"] = result["LinkTitle"];
            result["NameOrTitle"] = list.IsLibrary ? leaf : (title ?? "");
            result["ContentType"] = folder ? "Folder" : (list.IsLibrary ? "Document" : "Item");
            result["ContentTypeId"] = ContentTypeId(list, folder);
            result["FSObjType"] = id + ";#" + (folder ? "1" : "0");
            result["ItemChildCount"] = id + ";#0";
            result["FolderChildCount"] = id + ";#0";
            result["Attachments"] = Directory.Exists(Path.Combine(list.Folder, "Attachments", id.ToString(CultureInfo.InvariantCulture))) ? "1" : "0";
            if (!folder && list.IsLibrary)
            {
                string disk = list.DiskPath(fileRef);
                long size = File.Exists(disk) ? new FileInfo(disk).Length : 0;
                result["File_x0020_Size"] = id + ";#" + size;
                result["FileSizeDisplay"] = size.ToString(CultureInfo.InvariantCulture);
                result["File_x0020_Type"] = leaf.Contains(".") ? leaf.Substring(leaf.LastIndexOf('.') + 1) : "";
                result["DocIcon"] = result["File_x0020_Type"];
            }
            foreach (var name in new[] { "Author", "Editor" })
                if (!result.ContainsKey(name)) result[name] = "";
            if (!result.ContainsKey("Title")) result["Title"] = list.IsLibrary ? baseName : "";
            result["MetaInfo"] = id + ";#";
            return result;
        }

        /// <summary>A stable unique id per item, derived from the list id and item id.</summary>
        public static Guid UniqueId(StoreList list, JObject item)
        {
            if (item["UniqueId"] != null) return Guid.Parse((string)item["UniqueId"]);
            var bytes = list.Id.ToByteArray();
            var idBytes = BitConverter.GetBytes((int)item["Id"]);
            for (int i = 0; i < 4; i++) bytes[12 + i] ^= idBytes[i];
            return new Guid(bytes);
        }

        public static string ContentTypeId(StoreList list, bool folder)
        {
            var cts = list.ContentTypes.OfType<JObject>().ToList();
            var ct = cts.FirstOrDefault(c => folder == ((string)c["Id"]).StartsWith("0x0120"));
            return (string)ct?["Id"] ?? (folder ? "0x0120" : list.IsLibrary ? "0x0101" : "0x01");
        }

        /// <summary>&lt;z:row …/&gt; for an item; viewFields limits the user columns (null = all).</summary>
        public static string Row(StandInRequest req, StoreList list, JObject item, ICollection<string> viewFields, bool utc = false)
        {
            var values = Values(req, list, item, utc);
            var sb = new StringBuilder("<z:row");
            foreach (var kv in values)
            {
                if (viewFields != null && viewFields.Count > 0 && !viewFields.Contains(kv.Key) && !Mandatory.Contains(kv.Key, StringComparer.OrdinalIgnoreCase))
                    continue;
                sb.Append(Soap.Attr("ows_" + kv.Key, kv.Value));
            }
            return sb.Append(" />").ToString();
        }

        // ---- schema --------------------------------------------------------------------------

        public static string ListAttributes(StandInRequest req, StoreList list)
        {
            var j = list.Json;
            DateTime created = StoreAccess.Date(j["Created"], DateTime.UtcNow);
            DateTime modified = StoreAccess.Date(j["LastItemModifiedDate"], created);
            var view = DefaultView(list);
            string viewUrl = view == null ? "" : ViewUrl(list, view);
            var sb = new StringBuilder();
            sb.Append(Soap.Attr("DocTemplateUrl", list.IsLibrary ? list.RootUrl + "/Forms/template.dotx" : ""))
              .Append(Soap.Attr("DefaultViewUrl", viewUrl))
              .Append(Soap.Attr("MobileDefaultViewUrl", ""))
              .Append(Soap.Attr("ID", Soap.Braced(list.Id)))
              .Append(Soap.Attr("Title", list.Title))
              .Append(Soap.Attr("Description", (string)j["Description"] ?? ""))
              .Append(Soap.Attr("ImageUrl", list.IsLibrary ? "/_layouts/images/itdl.gif" : "/_layouts/images/itgen.gif"))
              .Append(Soap.Attr("Name", Soap.Braced(list.Id)))
              .Append(Soap.Attr("BaseType", list.BaseType))
              .Append(Soap.Attr("FeatureId", ""))
              .Append(Soap.Attr("ServerTemplate", list.BaseTemplate))
              .Append(Soap.Attr("Created", created.ToString("yyyyMMdd HH:mm:ss")))
              .Append(Soap.Attr("Modified", modified.ToString("yyyyMMdd HH:mm:ss")))
              .Append(Soap.Attr("LastDeleted", modified.ToString("yyyyMMdd HH:mm:ss")))
              .Append(Soap.Attr("Version", 1))
              .Append(Soap.Attr("Direction", "none"))
              .Append(Soap.Attr("Flags", 0))
              .Append(Soap.Attr("ItemCount", list.Items.Count))
              .Append(Soap.Attr("AnonymousPermMask", 0))
              .Append(Soap.Attr("RootFolder", list.RootUrl))
              .Append(Soap.Attr("ReadSecurity", 1))
              .Append(Soap.Attr("WriteSecurity", 1))
              .Append(Soap.Attr("Author", 1))
              .Append(Soap.Attr("WebFullUrl", list.Web.ServerRelativeUrl))
              .Append(Soap.Attr("WebId", Soap.Braced(list.Web.Id)))
              .Append(Soap.Attr("ScopeId", Soap.Braced(list.Id)))
              .Append(Soap.Attr("MajorVersionLimit", 0))
              .Append(Soap.Attr("MajorWithMinorVersionsLimit", 0))
              .Append(Soap.Attr("HasUniqueScopes", Soap.Bool((bool)(j["HasUniqueRoleAssignments"] ?? false))))
              .Append(Soap.Attr("AllowDeletion", "True"))
              .Append(Soap.Attr("EnableAttachments", Soap.Bool((bool)(j["EnableAttachments"] ?? false))))
              .Append(Soap.Attr("EnableModeration", Soap.Bool((bool)(j["EnableModeration"] ?? false))))
              .Append(Soap.Attr("EnableVersioning", Soap.Bool((bool)(j["EnableVersioning"] ?? false))))
              .Append(Soap.Attr("EnableMinorVersion", Soap.Bool((bool)(j["EnableMinorVersions"] ?? false))))
              .Append(Soap.Attr("RequireCheckout", Soap.Bool((bool)(j["ForceCheckout"] ?? false))))
              .Append(Soap.Attr("EnableFolderCreation", Soap.Bool((bool)(j["EnableFolderCreation"] ?? false))))
              .Append(Soap.Attr("Hidden", Soap.Bool((bool)(j["Hidden"] ?? false))))
              .Append(Soap.Attr("MultipleDataList", "False"))
              .Append(Soap.Attr("Ordered", "False"))
              .Append(Soap.Attr("ShowUser", "True"))
              .Append(Soap.Attr("AllowMultiResponses", "False"));
            return sb.ToString();
        }

        /// <summary>The field schema as GetList returns it: the stored SchemaXml with the flags callers read made explicit.</summary>
        public static string FieldElement(XElement f)
        {
            var copy = new XElement("Field", f.Attributes(), f.Nodes());
            foreach (var flag in new[] { "Required", "Hidden", "ReadOnly", "Sealed" })
                if (copy.Attribute(flag) == null) copy.SetAttributeValue(flag, "FALSE");
            if (copy.Attribute("StaticName") == null) copy.SetAttributeValue("StaticName", (string)copy.Attribute("Name"));
            if (copy.Attribute("ColName") == null) copy.SetAttributeValue("ColName", (string)copy.Attribute("Name"));
            return copy.ToString(SaveOptions.DisableFormatting);
        }

        public static string ListElement(StandInRequest req, StoreList list, bool withFields)
        {
            var sb = new StringBuilder("<List xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\"").Append(ListAttributes(req, list));
            if (!withFields) return sb.Append(" />").ToString();
            sb.Append("><Fields>");
            foreach (var f in StoreAccess.FieldSchemas(list)) sb.Append(FieldElement(f));
            sb.Append("</Fields><RegionalSettings><Language>1033</Language><Locale>1033</Locale><AdvanceHijri>0</AdvanceHijri><CalendarType>1</CalendarType><Time24>False</Time24><TimeZone>0</TimeZone><SortOrder>2070</SortOrder><Presence>True</Presence></RegionalSettings>");
            sb.Append("<ServerSettings><ServerVersion>").Append(Soap.Escape(req.Server.Version)).Append("</ServerVersion><RecycleBinEnabled>True</RecycleBinEnabled><ServerRelativeUrl>")
              .Append(Soap.Escape(list.Web.ServerRelativeUrl)).Append("</ServerRelativeUrl></ServerSettings></List>");
            return sb.ToString();
        }

        public static JObject DefaultView(StoreList list)
        {
            var views = list.Views.OfType<JObject>().ToList();
            return views.FirstOrDefault(v => (bool)(v["DefaultView"] ?? false)) ?? views.FirstOrDefault();
        }

        public static JObject FindView(StoreList list, string name)
        {
            if (string.IsNullOrEmpty(name)) return DefaultView(list);
            Guid id;
            if (Guid.TryParse(name.Trim('{', '}'), out id))
                return list.Views.OfType<JObject>().FirstOrDefault(v => Guid.Parse((string)v["Id"]) == id);
            return list.Views.OfType<JObject>().FirstOrDefault(v => string.Equals((string)v["Title"], name, StringComparison.OrdinalIgnoreCase));
        }

        public static string ViewUrl(StoreList list, JObject view)
        {
            string url = (string)view["Url"] ?? (string)view["ServerRelativeUrl"];
            if (string.IsNullOrEmpty(url)) url = (list.IsLibrary ? "Forms/" : "") + ((string)view["Title"] ?? "AllItems").Replace(" ", "") + ".aspx";
            return url.StartsWith("/") ? url : list.RootUrl + "/" + url;
        }

        public static string ViewElement(StoreList list, JObject view, bool full)
        {
            var sb = new StringBuilder("<View");
            sb.Append(Soap.Attr("Name", Soap.Braced(Guid.Parse((string)view["Id"]))));
            if ((bool)(view["DefaultView"] ?? false)) sb.Append(Soap.Attr("DefaultView", "TRUE"));
            sb.Append(Soap.Attr("Type", (string)view["Type"] ?? "HTML"))
              .Append(Soap.Attr("DisplayName", (string)view["Title"] ?? ""))
              .Append(Soap.Attr("Url", ViewUrl(list, view)))
              .Append(Soap.Attr("Level", 1))
              .Append(Soap.Attr("BaseViewID", 1))
              .Append(Soap.Attr("ContentTypeID", "0x"))
              .Append(Soap.Attr("ImageUrl", list.IsLibrary ? "/_layouts/images/dlicon.png" : "/_layouts/images/generic.png"));
            if ((bool)(view["Hidden"] ?? false)) sb.Append(Soap.Attr("Hidden", "TRUE"));
            int scope = (int?)view["Scope"] ?? 0;
            if (scope == 1) sb.Append(Soap.Attr("Scope", "Recursive"));
            else if (scope == 2) sb.Append(Soap.Attr("Scope", "RecursiveAll"));
            else if (scope == 3) sb.Append(Soap.Attr("Scope", "FilesOnly"));
            if (!full) return sb.Append(" />").ToString();
            sb.Append('>');
            sb.Append("<Query>").Append((string)view["ViewQuery"] ?? "").Append("</Query>");
            sb.Append("<ViewFields>");
            foreach (var f in (JArray)view["ViewFields"] ?? new JArray()) sb.Append("<FieldRef").Append(Soap.Attr("Name", (string)f)).Append(" />");
            sb.Append("</ViewFields>");
            sb.Append("<RowLimit").Append(Soap.Attr("Paged", (bool)(view["Paged"] ?? true) ? "TRUE" : "FALSE")).Append('>')
              .Append((int?)view["RowLimit"] ?? 30).Append("</RowLimit>");
            return sb.Append("</View>").ToString();
        }
    }
}
