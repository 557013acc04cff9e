// Stand-in for SharePoint's search web services /_vti_bin/search.asmx and /_vti_bin/spsearch.asmx (QueryService).
// Called operations: Status (SoapRequestManager.GetSearchService), Query and QueryEx (the search collector behind
// AdvancedSearch/SearchRules and SPTreeView), GetSearchMetadata (managed properties and scopes).
// The "index" is the store itself: every item and file of the web the service is called on and of its sub-webs.
// Keyword queries (type STRING) match all their terms, or property:value restrictions, against titles, file names,
// URLs and field values; SQL queries (type MSSQLFT) match the quoted literals of their WHERE clause the same way.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class SearchService
    {
        private sealed class Hit
        {
            public string Title, Url, Author, Description, Ext, ContentClass, SiteName;
            public long Size;
            public DateTime Modified;
            public bool IsDocument;
        }

        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            switch (call.Operation)
            {
                case "Status":
                    return SoapReply.Value("StatusResult", "ONLINE");
                case "Query":
                {
                    long start, count;
                    var hits = Run(req, web, call.Text("queryXml"), out start, out count);
                    return SoapReply.Value("QueryResult", ResponsePacket(hits, start, count));
                }
                case "QueryEx":
                {
                    long start, count;
                    var hits = Run(req, web, call.Text("queryXml"), out start, out count);
                    return SoapReply.Markup("QueryExResult", DataSetXml(ResultsDataSet(hits, start, count)));
                }
                case "GetSearchMetadata":
                    return SoapReply.Markup("GetSearchMetadataResult", DataSetXml(Metadata(web)));
            }
            return null;
        }

        // ---- query -------------------------------------------------------------------------

        private static List<Hit> Run(StandInRequest req, StoreWeb web, string queryXml, out long start, out long count)
        {
            var doc = new XmlDocument { XmlResolver = null };
            doc.LoadXml(queryXml);
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("q", "urn:Microsoft.Search.Query");
            var textEl = (XmlElement)doc.SelectSingleNode("//q:QueryText", ns);
            string type = textEl?.GetAttribute("type") ?? "STRING";
            string text = textEl?.InnerText ?? "";
            start = 1; count = 10;
            long n;
            if (long.TryParse(doc.SelectSingleNode("//q:Range/q:StartAt", ns)?.InnerText, out n) && n > 0) start = n;
            if (long.TryParse(doc.SelectSingleNode("//q:Range/q:Count", ns)?.InnerText, out n) && n > 0) count = n;

            var terms = new List<KeyValuePair<string, string>>();
            if (string.Equals(type, "MSSQLFT", StringComparison.OrdinalIgnoreCase))
            {
                int where = text.IndexOf(" where ", StringComparison.OrdinalIgnoreCase);
                string clause = where >= 0 ? text.Substring(where + 7) : "";
                int order = clause.IndexOf(" ORDER BY ", StringComparison.OrdinalIgnoreCase);
                if (order >= 0) clause = clause.Substring(0, order);
                foreach (Match m in Regex.Matches(clause, "(?:\"?(\\w+)\"?\\s*(?:=|LIKE)\\s*)?'((?:[^']|'')*)'", RegexOptions.IgnoreCase))
                {
                    string value = m.Groups[2].Value.Replace("''", "'").Trim('"', '%', '*', ' ');
                    if (value.Length > 0) terms.Add(new KeyValuePair<string, string>(m.Groups[1].Success ? m.Groups[1].Value : null, value));
                }
            }
            else
            {
                foreach (Match m in Regex.Matches(text, "(?:(\\w+)[:=])?(?:\"([^\"]*)\"|(\\S+))"))
                {
                    string value = (m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Value).Trim('*');
                    if (value.Length == 0 || value == "AND" || value == "OR") continue;
                    terms.Add(new KeyValuePair<string, string>(m.Groups[1].Success ? m.Groups[1].Value : null, value));
                }
            }

            var hits = new List<Hit>();
            var webs = new List<StoreWeb> { web };
            for (int i = 0; i < webs.Count; i++) webs.AddRange(webs[i].SubWebs);
            foreach (var w in webs)
            {
                if (terms.Count > 0 && terms.All(t => Match(t, w.Title, new JObject(), null, w.ServerRelativeUrl)))
                    hits.Add(new Hit { Title = w.Title, Url = StoreAccess.Absolute(req, w.ServerRelativeUrl), ContentClass = "STS_Web", SiteName = StoreAccess.Absolute(req, w.ServerRelativeUrl), Modified = StoreAccess.Date(w.Json["LastItemModifiedDate"], DateTime.UtcNow), Description = (string)w.Json["Description"] ?? "" });
                foreach (var list in w.Lists)
                {
                    if ((bool)(list.Json["Hidden"] ?? false)) continue;
                    foreach (var item in StoreAccess.Items(list))
                    {
                        var values = StoreAccess.Values(item);
                        string fileRef = StoreAccess.FileRef(item);
                        string leaf = (string)values["FileLeafRef"] ?? Path.GetFileName(fileRef);
                        string title = StoreAccess.PlainValue(values["Title"]);
                        if (terms.Count == 0 || !terms.All(t => Match(t, title, values, leaf, fileRef))) continue;
                        bool folder = StoreAccess.IsFolder(item);
                        bool document = list.IsLibrary && !folder;
                        string disk = list.DiskPath(fileRef);
                        string url = document || folder ? fileRef : list.RootUrl + "/DispForm.aspx?ID=" + (int)item["Id"];
                        hits.Add(new Hit
                        {
                            Title = title.Length > 0 ? title : leaf,
                            Url = StoreAccess.Absolute(req, url),
                            Author = StoreAccess.PlainValue(values["Author"]),
                            Description = "",
                            Ext = document && leaf.Contains(".") ? leaf.Substring(leaf.LastIndexOf('.') + 1) : "",
                            ContentClass = document ? "STS_ListItem_DocumentLibrary" : folder ? "STS_ListItem_DocumentLibrary" : "STS_ListItem_" + list.BaseTemplate,
                            SiteName = StoreAccess.Absolute(req, w.ServerRelativeUrl),
                            Size = document && File.Exists(disk) ? new FileInfo(disk).Length : 0,
                            Modified = StoreAccess.Date(values["Modified"], DateTime.UtcNow),
                            IsDocument = document
                        });
                    }
                }
            }
            return hits;
        }

        private static bool Match(KeyValuePair<string, string> term, string title, JObject values, string leaf, string url)
        {
            string want = term.Value;
            Func<string, bool> has = s => !string.IsNullOrEmpty(s) && s.IndexOf(want, StringComparison.OrdinalIgnoreCase) >= 0;
            if (term.Key != null)
            {
                switch (term.Key.ToLowerInvariant())
                {
                    case "title": return has(title);
                    case "filename": return has(leaf);
                    case "path": case "site": case "url": return has(url);
                    case "author": return has(StoreAccess.PlainValue(values["Author"]));
                    case "isdocument": return (want == "1") == (leaf != null && leaf.Contains(".") && !values.Properties().Any(p => p.Name == "FSObjType" && (string)p.Value == "1"));
                    case "contentclass": return true;
                }
                var prop = values.Properties().FirstOrDefault(p => string.Equals(p.Name, term.Key, StringComparison.OrdinalIgnoreCase));
                if (prop != null) return has(StoreAccess.PlainValue(prop.Value));
                // A restriction on a column this item lacks cannot match; an unknown SQL column name is ignored.
                return false;
            }
            return has(title) || has(leaf) || has(url) || values.Properties().Any(p => has(StoreAccess.PlainValue(p.Value)));
        }

        /// <summary>The REST form of a query result (_api/search/query), as RestRequestManager reads it.</summary>
        public static string RestResult(StandInRequest req, StoreWeb web, string queryXml)
        {
            long start, count;
            var hits = Run(req, web, queryXml, out start, out count);
            const string d = "http://schemas.microsoft.com/ado/2007/08/dataservices";
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?><d:query xmlns:d=\"" + d + "\" xmlns:m=\"http://schemas.microsoft.com/ado/2007/08/dataservices/metadata\">");
            sb.Append("<d:PrimaryQueryResult><d:RelevantResults><d:RowCount m:type=\"Edm.Int32\">").Append(Math.Min(hits.Count, count)).Append("</d:RowCount><d:Table><d:Rows>");
            foreach (var h in hits.Take((int)count))
            {
                sb.Append("<d:element><d:Cells>");
                Cell(sb, "Title", h.Title, "Edm.String");
                Cell(sb, "Path", h.Url, "Edm.String");
                Cell(sb, "Author", h.Author, "Edm.String");
                Cell(sb, "Size", h.Size.ToString(CultureInfo.InvariantCulture), "Edm.Int64");
                Cell(sb, "LastModifiedTime", Soap.IsoDate(h.Modified), "Edm.DateTime");
                Cell(sb, "ContentClass", h.ContentClass, "Edm.String");
                Cell(sb, "IsDocument", h.IsDocument ? "true" : "false", "Edm.Boolean");
                Cell(sb, "SPWebUrl", h.SiteName, "Edm.String");
                Cell(sb, "FileExtension", h.Ext, "Edm.String");
                sb.Append("</d:Cells></d:element>");
            }
            sb.Append("</d:Rows></d:Table><d:TotalRows m:type=\"Edm.Int32\">").Append(hits.Count).Append("</d:TotalRows><d:TotalRowsIncludingDuplicates m:type=\"Edm.Int32\">")
              .Append(hits.Count).Append("</d:TotalRowsIncludingDuplicates></d:RelevantResults></d:PrimaryQueryResult></d:query>");
            return sb.ToString();
        }

        private static void Cell(StringBuilder sb, string key, string value, string type)
        {
            sb.Append("<d:element m:type=\"SP.KeyValue\"><d:Key>").Append(key).Append("</d:Key><d:Value>").Append(Soap.Escape(value ?? "")).Append("</d:Value><d:ValueType>").Append(type).Append("</d:ValueType></d:element>");
        }

        private static string ResponsePacket(List<Hit> hits, long start, long count)
        {
            var page = hits.Skip((int)Math.Max(0, start - 1)).Take((int)count).ToList();
            var sb = new StringBuilder("<ResponsePacket xmlns=\"urn:Microsoft.Search.Response\"><Response domain=\"QDomain\"><Range>");
            sb.Append("<StartAt>").Append(start).Append("</StartAt><Count>").Append(page.Count).Append("</Count><TotalAvailable>").Append(hits.Count).Append("</TotalAvailable><Results>");
            int rank = 1000;
            foreach (var h in page)
            {
                sb.Append("<Document").Append(Soap.Attr("relevance", rank--)).Append(" xmlns=\"urn:Microsoft.Search.Response.Document\">");
                sb.Append("<Title>").Append(Soap.Escape(h.Title)).Append("</Title>");
                sb.Append("<Action><LinkUrl").Append(Soap.Attr("size", h.Size)).Append(Soap.Attr("fileExt", h.Ext)).Append('>').Append(Soap.Escape(h.Url)).Append("</LinkUrl></Action>");
                sb.Append("<Description>").Append(Soap.Escape(h.Description)).Append("</Description>");
                sb.Append("<Date>").Append(Soap.IsoDate(h.Modified)).Append("</Date>");
                sb.Append("<Properties xmlns=\"urn:Microsoft.Search.Response.Document.Document\">");
                Property(sb, "TITLE", "String", h.Title);
                Property(sb, "PATH", "String", h.Url);
                Property(sb, "AUTHOR", "String", h.Author);
                Property(sb, "CONTENTCLASS", "String", h.ContentClass);
                Property(sb, "LASTMODIFIEDTIME", "DateTime", Soap.IsoDate(h.Modified));
                Property(sb, "SIZE", "Int64", h.Size.ToString(CultureInfo.InvariantCulture));
                Property(sb, "ISDOCUMENT", "Boolean", h.IsDocument ? "1" : "0");
                sb.Append("</Properties></Document>");
            }
            sb.Append("</Results></Range><Status>SUCCESS</Status></Response></ResponsePacket>");
            return sb.ToString();
        }

        private static void Property(StringBuilder sb, string name, string type, string value)
        {
            sb.Append("<Property><Name>").Append(name).Append("</Name><Type>").Append(type).Append("</Type><Value>").Append(Soap.Escape(value ?? "")).Append("</Value></Property>");
        }

        private static DataSet ResultsDataSet(List<Hit> hits, long start, long count)
        {
            var ds = new DataSet("Results");
            var t = ds.Tables.Add("RelevantResults");
            t.Columns.Add("WorkId", typeof(long));
            t.Columns.Add("Rank", typeof(long));
            t.Columns.Add("Title", typeof(string));
            t.Columns.Add("Author", typeof(string));
            t.Columns.Add("Size", typeof(long));
            t.Columns.Add("Path", typeof(string));
            t.Columns.Add("Description", typeof(string));
            t.Columns.Add("Write", typeof(DateTime));
            t.Columns.Add("SiteName", typeof(string));
            t.Columns.Add("CollapsingStatus", typeof(long));
            t.Columns.Add("HitHighlightedSummary", typeof(string));
            t.Columns.Add("HitHighlightedProperties", typeof(string));
            t.Columns.Add("ContentClass", typeof(string));
            t.Columns.Add("IsDocument", typeof(bool));
            long id = start, rank = 1000;
            foreach (var h in hits.Skip((int)Math.Max(0, start - 1)).Take((int)count))
                t.Rows.Add(id++, rank--, h.Title, h.Author, h.Size, h.Url, h.Description, h.Modified, h.SiteName, 0L, "", "", h.ContentClass, h.IsDocument);
            t.ExtendedProperties["TotalRows"] = hits.Count.ToString(CultureInfo.InvariantCulture);
            return ds;
        }

        private static DataSet Metadata(StoreWeb web)
        {
            var ds = new DataSet("Metadata");
            var props = ds.Tables.Add("ManagedProperties");
            props.Columns.Add("Name", typeof(string));
            props.Columns.Add("Type", typeof(string));
            props.Columns.Add("Description", typeof(string));
            props.Columns.Add("Retrievable", typeof(bool));
            props.Columns.Add("Queryable", typeof(bool));
            var names = new SortedDictionary<string, string>(StringComparer.OrdinalIgnoreCase)
            {
                ["Title"] = "System.String", ["Path"] = "System.String", ["Author"] = "System.String", ["Write"] = "System.DateTime",
                ["Size"] = "System.Int64", ["FileName"] = "System.String", ["ContentClass"] = "System.String", ["IsDocument"] = "System.Boolean"
            };
            foreach (var list in web.Lists)
                foreach (var f in StoreAccess.FieldSchemas(list))
                {
                    string n = (string)f.Attribute("Name");
                    if (n != null && !names.ContainsKey(n) && !string.Equals((string)f.Attribute("Hidden"), "TRUE", StringComparison.OrdinalIgnoreCase))
                        names[n] = (string)f.Attribute("Type") == "DateTime" ? "System.DateTime" : (string)f.Attribute("Type") == "Number" ? "System.Double" : "System.String";
                }
            foreach (var kv in names) props.Rows.Add(kv.Key, kv.Value, "", true, true);
            var scopes = ds.Tables.Add("Scopes");
            scopes.Columns.Add("Name", typeof(string));
            scopes.Columns.Add("Description", typeof(string));
            scopes.Rows.Add("All Sites", "Search all items in all sites");
            scopes.Rows.Add("This Site", web.Title);
            return ds;
        }

        /// <summary>A DataSet as ASMX services return it: inline schema followed by the diffgram.</summary>
        private static string DataSetXml(DataSet ds)
        {
            // The DataSet's elements need their own namespace: without one they would fall into the
            // response element's default namespace and no longer match the inline schema.
            ds.Namespace = "urn:Microsoft.Search.Response." + ds.DataSetName;
            return Part(w => ds.WriteXmlSchema(w)) + Part(w => ds.WriteXml(w, XmlWriteMode.DiffGram));
        }

        private static string Part(Action<XmlWriter> write)
        {
            var sb = new StringBuilder();
            using (var w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
                write(w);
            return sb.ToString();
        }
    }
}
