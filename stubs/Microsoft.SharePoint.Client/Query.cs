// Stand-in for SharePoint's client library (CSOM): CAML query evaluation and versioning over the site store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    /// <summary>Evaluates a CamlQuery (scope, folder, Where, OrderBy, RowLimit, paging) over item rows.</summary>
    internal static class Caml
    {
        internal static List<Dictionary<string, object>> Apply(List<Dictionary<string, object>> rows, CamlQuery query, StoreList list, string folder, out ListItemCollectionPosition position)
        {
            position = null;
            XElement view = null;
            if (!string.IsNullOrWhiteSpace(query.ViewXml))
            {
                var x = XElement.Parse(query.ViewXml);
                view = x.Name.LocalName == "View" ? x : new XElement("View", x);
            }
            var scope = view == null ? null : (string)view.Attribute("Scope");
            IEnumerable<Dictionary<string, object>> result = rows;
            if (list != null && folder != null)
            {
                Func<Dictionary<string, object>, string> dir = r => SiteStore.NormalizeUrl(Convert.ToString(Value(r, "FileDirRef")));
                Func<Dictionary<string, object>, bool> isFolder = r => Convert.ToInt32(Value(r, "FSObjType") ?? 0) == 1;
                Func<Dictionary<string, object>, bool> inFolder = r => string.Equals(dir(r), folder, StringComparison.OrdinalIgnoreCase);
                Func<Dictionary<string, object>, bool> below = r => inFolder(r) || dir(r).StartsWith(folder.TrimEnd('/') + "/", StringComparison.OrdinalIgnoreCase);
                switch ((scope ?? "").ToLowerInvariant())
                {
                    case "recursive": result = result.Where(r => below(r) && !isFolder(r)); break;
                    case "recursiveall": result = result.Where(below); break;
                    case "filesonly": result = result.Where(r => inFolder(r) && !isFolder(r)); break;
                    default: result = result.Where(inFolder); break;
                }
            }
            var q = view == null ? null : view.Elements().FirstOrDefault(e => e.Name.LocalName == "Query");
            var where = q == null ? null : q.Elements().FirstOrDefault(e => e.Name.LocalName == "Where");
            if (where != null && where.Elements().Any())
            {
                var cond = where.Elements().First();
                result = result.Where(r => Eval(cond, r));
            }
            var orderBy = q == null ? null : q.Elements().FirstOrDefault(e => e.Name.LocalName == "OrderBy");
            var ordered = result.ToList();
            if (orderBy != null && orderBy.Elements().Any())
            {
                IOrderedEnumerable<Dictionary<string, object>> o = null;
                foreach (var f in orderBy.Elements())
                {
                    var name = (string)f.Attribute("Name");
                    bool desc = string.Equals((string)f.Attribute("Ascending"), "FALSE", StringComparison.OrdinalIgnoreCase);
                    Func<Dictionary<string, object>, object> key = r => SortKey(Value(r, name));
                    o = o == null ? (desc ? ordered.OrderByDescending(key, Comparer.Instance) : ordered.OrderBy(key, Comparer.Instance))
                                  : (desc ? o.ThenByDescending(key, Comparer.Instance) : o.ThenBy(key, Comparer.Instance));
                }
                ordered = o.ToList();
            }
            else ordered = ordered.OrderBy(r => Convert.ToInt32(Value(r, "ID") ?? 0)).ToList();

            if (query.ListItemCollectionPosition != null && !string.IsNullOrEmpty(query.ListItemCollectionPosition.PagingInfo))
            {
                var info = query.ListItemCollectionPosition.PagingInfo;
                var pid = info.Split('&').Select(p => p.Split('=')).FirstOrDefault(p => p.Length == 2 && p[0] == "p_ID");
                int lastId;
                if (pid != null && int.TryParse(pid[1], out lastId))
                {
                    int at = ordered.FindIndex(r => Convert.ToInt32(Value(r, "ID")) == lastId);
                    if (at >= 0) ordered = ordered.Skip(at + 1).ToList();
                }
            }
            var rowLimit = view == null ? null : view.Elements().FirstOrDefault(e => e.Name.LocalName == "RowLimit");
            int limit;
            if (rowLimit != null && int.TryParse(rowLimit.Value.Trim(), out limit) && limit > 0 && ordered.Count > limit)
            {
                ordered = ordered.Take(limit).ToList();
                position = new ListItemCollectionPosition { PagingInfo = "Paged=TRUE&p_ID=" + Convert.ToInt32(Value(ordered.Last(), "ID")) };
            }
            return ordered;
        }

        private static object Value(Dictionary<string, object> row, string name)
        {
            object v;
            if (name == null) return null;
            if (row.TryGetValue(name, out v)) return v;
            if (name == "LinkTitle" || name == "LinkTitleNoMenu") return row.TryGetValue("Title", out v) ? v : null;
            if (name == "LinkFilename" || name == "LinkFilenameNoMenu" || name == "BaseName") return row.TryGetValue("FileLeafRef", out v) ? v : null;
            return null;
        }

        private static object SortKey(object v)
        {
            var lv = v as FieldLookupValue;
            if (lv != null) return lv.LookupValue;
            return v;
        }

        private sealed class Comparer : IComparer<object>
        {
            internal static readonly Comparer Instance = new Comparer();
            public int Compare(object a, object b)
            {
                if (a == null) return b == null ? 0 : -1;
                if (b == null) return 1;
                if (a is DateTime && b is DateTime) return ((DateTime)a).CompareTo((DateTime)b);
                double x, y;
                if (IsNumber(a) && IsNumber(b) && double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out x)
                    && double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, out y)) return x.CompareTo(y);
                return string.Compare(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
            }
            private static bool IsNumber(object o) { return o is int || o is long || o is double || o is float || o is decimal; }
        }

        private static bool Eval(XElement e, Dictionary<string, object> row)
        {
            var op = e.Name.LocalName;
            if (op == "And") return e.Elements().All(c => Eval(c, row));
            if (op == "Or") return e.Elements().Any(c => Eval(c, row));
            var fieldRef = e.Elements().FirstOrDefault(c => c.Name.LocalName == "FieldRef");
            if (fieldRef == null) return true;
            var name = (string)fieldRef.Attribute("Name");
            bool byId = string.Equals((string)fieldRef.Attribute("LookupId"), "TRUE", StringComparison.OrdinalIgnoreCase);
            var actual = Value(row, name);
            var valueEl = e.Elements().FirstOrDefault(c => c.Name.LocalName == "Value");
            var type = valueEl == null ? "Text" : ((string)valueEl.Attribute("Type") ?? "Text");
            switch (op)
            {
                case "IsNull": return IsEmpty(actual);
                case "IsNotNull": return !IsEmpty(actual);
                case "In":
                    {
                        var values = e.Elements().Where(c => c.Name.LocalName == "Values").SelectMany(v => v.Elements());
                        return values.Any(v => Compare(actual, v, (string)v.Attribute("Type") ?? "Text", byId) == 0);
                    }
                case "DateRangesOverlap": return true;
            }
            if (valueEl == null) return false;
            var multi = actual as Array;
            if (multi != null && !(actual is string) && (op == "Eq" || op == "Includes" || op == "Contains"))
                return multi.Cast<object>().Any(a => op == "Contains" ? Text(a, byId).IndexOf(ValueText(valueEl), StringComparison.OrdinalIgnoreCase) >= 0 : Compare(a, valueEl, type, byId) == 0);
            switch (op)
            {
                case "Eq": case "Includes": return Compare(actual, valueEl, type, byId) == 0;
                case "Neq": case "NotIncludes": return Compare(actual, valueEl, type, byId) != 0;
                case "Gt": return !IsEmpty(actual) && Compare(actual, valueEl, type, byId) > 0;
                case "Geq": return !IsEmpty(actual) && Compare(actual, valueEl, type, byId) >= 0;
                case "Lt": return !IsEmpty(actual) && Compare(actual, valueEl, type, byId) < 0;
                case "Leq": return !IsEmpty(actual) && Compare(actual, valueEl, type, byId) <= 0;
                case "Contains": return Text(actual, byId).IndexOf(ValueText(valueEl), StringComparison.OrdinalIgnoreCase) >= 0;
                case "BeginsWith": return Text(actual, byId).StartsWith(ValueText(valueEl), StringComparison.OrdinalIgnoreCase);
            }
            return false;
        }

        private static bool IsEmpty(object v) { return v == null || (v is string && (string)v == "") || (v is Array && ((Array)v).Length == 0); }

        private static string ValueText(XElement valueEl)
        {
            var today = valueEl.Elements().FirstOrDefault(c => c.Name.LocalName == "Today");
            if (today != null)
            {
                int offset;
                int.TryParse((string)today.Attribute("OffsetDays") ?? "0", out offset);
                return DateTime.Today.AddDays(offset).ToString("s", CultureInfo.InvariantCulture);
            }
            if (valueEl.Elements().Any(c => c.Name.LocalName == "Now")) return DateTime.Now.ToString("s", CultureInfo.InvariantCulture);
            if (valueEl.Elements().Any(c => c.Name.LocalName == "UserID")) return "";
            return valueEl.Value;
        }

        private static string Text(object v, bool byId)
        {
            var lv = v as FieldLookupValue;
            if (lv != null) return byId ? lv.LookupId.ToString(CultureInfo.InvariantCulture) : (lv.LookupValue ?? "");
            if (v is DateTime) return ((DateTime)v).ToString("s", CultureInfo.InvariantCulture);
            if (v is bool) return (bool)v ? "1" : "0";
            return Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
        }

        private static int Compare(object actual, XElement valueEl, string type, bool byId)
        {
            var expected = ValueText(valueEl);
            switch (type)
            {
                case "Integer": case "Counter": case "Number": case "Currency": case "ModStat":
                    {
                        double a, b;
                        if (double.TryParse(Text(actual, true), NumberStyles.Any, CultureInfo.InvariantCulture, out a) && double.TryParse(expected, NumberStyles.Any, CultureInfo.InvariantCulture, out b))
                            return a.CompareTo(b);
                        break;
                    }
                case "DateTime":
                    {
                        DateTime b;
                        if (actual is DateTime && DateTime.TryParse(expected, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out b))
                        {
                            var a = (DateTime)actual;
                            bool includeTime = string.Equals((string)valueEl.Attribute("IncludeTimeValue"), "TRUE", StringComparison.OrdinalIgnoreCase);
                            return includeTime ? a.ToUniversalTime().CompareTo(b.ToUniversalTime()) : a.ToLocalTime().Date.CompareTo(b.Date);
                        }
                        break;
                    }
                case "Boolean":
                    {
                        var a = Text(actual, byId);
                        bool av = a == "1" || a.Equals("true", StringComparison.OrdinalIgnoreCase);
                        bool bv = expected == "1" || expected.Equals("true", StringComparison.OrdinalIgnoreCase);
                        return av == bv ? 0 : (av ? 1 : -1);
                    }
                case "Lookup": case "User":
                    if (byId) return string.Compare(Text(actual, true), expected.Trim(), StringComparison.OrdinalIgnoreCase);
                    break;
            }
            return string.Compare(Text(actual, byId), expected, StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>Version history, folder renames and deletes on the store.</summary>
    internal static class Versioning
    {
        internal static string HistoryPath(StoreList l, JObject item, string label)
        {
            return Path.Combine(l.Folder, "_vti_history", ((int)item["Id"]).ToString(CultureInfo.InvariantCulture), label);
        }

        /// <summary>Keeps the current state as a version, then moves the item to its next version label.</summary>
        internal static void Snapshot(StoreList l, JObject item, ClientRuntimeContext ctx, bool minor)
        {
            var values = (JObject)item["Values"];
            var label = (string)values["_UIVersionString"] ?? "1.0";
            var versions = (JArray)(item["Versions"] ?? (item["Versions"] = new JArray()));
            long size = 0;
            var fileRef = (string)values["FileRef"];
            if (l.IsLibrary && (int)(item["FSObjType"] ?? 0) == 0)
            {
                var disk = l.DiskPath(fileRef);
                if (System.IO.File.Exists(disk))
                {
                    var hist = HistoryPath(l, item, label);
                    Directory.CreateDirectory(Path.GetDirectoryName(hist));
                    System.IO.File.Copy(disk, hist, true);
                    size = new FileInfo(disk).Length;
                }
            }
            versions.Add(new JObject
            {
                ["Label"] = label,
                ["Created"] = values["Modified"],
                ["CreatedBy"] = values["Editor"],
                ["Size"] = size,
                ["CheckInComment"] = values["_CheckinComment"] ?? "",
                ["Values"] = values.DeepClone()
            });
            values["_UIVersionString"] = Next(label, minor && (bool)(l.Json["EnableMinorVersions"] ?? false));
        }

        /// <summary>
        /// Takes back the version that a check-out started: the last kept version becomes current again
        /// (its values and, when restore is set, its content), or only its label when the check-in overwrites it.
        /// </summary>
        internal static void DropLast(StoreList l, JObject item, bool restore)
        {
            if (!(bool)(l.Json["EnableVersioning"] ?? false)) return;
            var versions = (JArray)(item["Versions"] ?? new JArray());
            var last = versions.OfType<JObject>().LastOrDefault();
            if (last == null) return;
            var label = (string)last["Label"];
            var hist = HistoryPath(l, item, label);
            var values = (JObject)item["Values"];
            if (restore)
            {
                var kept = (JObject)last["Values"].DeepClone();
                kept["CheckoutUser"] = JValue.CreateNull();
                item["Values"] = kept;
                var disk = l.DiskPath((string)values["FileRef"]);
                if (System.IO.File.Exists(hist)) System.IO.File.Copy(hist, disk, true);
            }
            else values["_UIVersionString"] = label;
            if (System.IO.File.Exists(hist)) System.IO.File.Delete(hist);
            last.Remove();
        }

        internal static string Next(string label, bool minor)
        {
            var parts = (label ?? "1.0").Split('.');
            int major = int.Parse(parts[0], CultureInfo.InvariantCulture), min = parts.Length > 1 ? int.Parse(parts[1], CultureInfo.InvariantCulture) : 0;
            return minor ? major + "." + (min + 1) : (major + 1) + ".0";
        }

        internal static string Publish(string label)
        {
            var parts = (label ?? "0.1").Split('.');
            int major = int.Parse(parts[0], CultureInfo.InvariantCulture);
            int min = parts.Length > 1 ? int.Parse(parts[1], CultureInfo.InvariantCulture) : 0;
            return min == 0 ? label : (major + 1) + ".0";
        }

        internal static void RenameFolder(StoreList l, JObject item, string newLeaf)
        {
            var values = (JObject)item["Values"];
            var oldUrl = (string)values["FileRef"];
            var newUrl = (string)values["FileDirRef"] + "/" + newLeaf;
            if (string.Equals(oldUrl, newUrl, StringComparison.Ordinal)) return;
            MoveTree(l, oldUrl, newUrl);
        }

        /// <summary>Moves a file or folder (and what is under it) to a new URL in the same list.</summary>
        internal static void MoveTree(StoreList l, string oldUrl, string newUrl)
        {
            var oldDisk = l.DiskPath(oldUrl);
            var newDisk = l.DiskPath(newUrl);
            Directory.CreateDirectory(Path.GetDirectoryName(newDisk));
            if (Directory.Exists(oldDisk)) Directory.Move(oldDisk, newDisk);
            else if (System.IO.File.Exists(oldDisk)) System.IO.File.Move(oldDisk, newDisk);
            foreach (var it in l.Items.OfType<JObject>())
            {
                var v = (JObject)it["Values"];
                var fileRef = (string)v["FileRef"];
                if (string.Equals(fileRef, oldUrl, StringComparison.OrdinalIgnoreCase))
                {
                    v["FileRef"] = newUrl;
                    v["FileLeafRef"] = newUrl.Substring(newUrl.LastIndexOf('/') + 1);
                    v["FileDirRef"] = newUrl.Substring(0, newUrl.LastIndexOf('/'));
                }
                else if (fileRef.StartsWith(oldUrl + "/", StringComparison.OrdinalIgnoreCase))
                {
                    var moved = newUrl + fileRef.Substring(oldUrl.Length);
                    v["FileRef"] = moved;
                    v["FileDirRef"] = moved.Substring(0, moved.LastIndexOf('/'));
                }
            }
        }

        internal static void DeleteItem(StoreList l, JObject item)
        {
            var fileRef = (string)item["Values"]["FileRef"];
            var doomed = l.Items.OfType<JObject>().Where(i => i == item || ((string)i["Values"]["FileRef"]).StartsWith(fileRef + "/", StringComparison.OrdinalIgnoreCase)).ToList();
            foreach (var d in doomed)
            {
                var hist = Path.Combine(l.Folder, "_vti_history", ((int)d["Id"]).ToString(CultureInfo.InvariantCulture));
                if (Directory.Exists(hist)) Directory.Delete(hist, true);
                var att = Path.Combine(l.Folder, "Attachments", ((int)d["Id"]).ToString(CultureInfo.InvariantCulture));
                if (!l.IsLibrary && Directory.Exists(att)) Directory.Delete(att, true);
                d.Remove();
            }
            var disk = l.DiskPath(fileRef);
            if (!string.Equals(SiteStore.NormalizeUrl(fileRef), l.RootUrl, StringComparison.OrdinalIgnoreCase))
            {
                if (Directory.Exists(disk)) Directory.Delete(disk, true);
                else if (System.IO.File.Exists(disk)) System.IO.File.Delete(disk);
            }
        }
    }
}
