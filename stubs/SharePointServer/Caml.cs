// Stand-in for a SharePoint server: its CAML query engine (the <Where> and <OrderBy> of
// Lists.GetListItems queries and view queries), evaluated over the stored item values.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class Caml
    {
        public static XmlElement Child(XmlElement e, string name)
        {
            if (e == null) return null;
            foreach (XmlNode n in e.ChildNodes)
                if (n is XmlElement c && string.Equals(c.LocalName, name, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }

        public static IEnumerable<XmlElement> Children(XmlElement e)
        {
            if (e == null) yield break;
            foreach (XmlNode n in e.ChildNodes)
                if (n is XmlElement c) yield return c;
        }

        /// <summary>True when the item satisfies the condition element (a child of &lt;Where&gt;).</summary>
        public static bool Matches(StandInRequest req, StoreList list, JObject item, XmlElement cond)
        {
            if (cond == null) return true;
            string op = cond.LocalName;
            if (op == "Where") return Children(cond).All(c => Matches(req, list, item, c));
            if (op == "And") return Children(cond).All(c => Matches(req, list, item, c));
            if (op == "Or") return Children(cond).Any(c => Matches(req, list, item, c));
            var fieldRef = Child(cond, "FieldRef");
            if (fieldRef == null) return true;
            string name = fieldRef.GetAttribute("Name");
            bool byId = string.Equals(fieldRef.GetAttribute("LookupId"), "TRUE", StringComparison.OrdinalIgnoreCase);
            string type = StoreAccess.FieldType(list, name);
            string actual = Actual(req, list, item, name, byId);
            if (op == "IsNull") return string.IsNullOrEmpty(actual);
            if (op == "IsNotNull") return !string.IsNullOrEmpty(actual);
            if (op == "In")
            {
                var vals = Child(cond, "Values");
                return Children(vals).Any(v => Compare(actual, Expected(req, v), ValueType(v, type)) == 0);
            }
            var valueEl = Child(cond, "Value");
            string expected = Expected(req, valueEl);
            string vtype = ValueType(valueEl, type);
            switch (op)
            {
                case "Eq": return Compare(actual, expected, vtype) == 0;
                case "Neq": return Compare(actual, expected, vtype) != 0;
                case "Gt": return !string.IsNullOrEmpty(actual) && Compare(actual, expected, vtype) > 0;
                case "Lt": return !string.IsNullOrEmpty(actual) && Compare(actual, expected, vtype) < 0;
                case "Geq": return !string.IsNullOrEmpty(actual) && Compare(actual, expected, vtype) >= 0;
                case "Leq": return !string.IsNullOrEmpty(actual) && Compare(actual, expected, vtype) <= 0;
                case "Contains": return actual.IndexOf(expected, StringComparison.OrdinalIgnoreCase) >= 0;
                case "BeginsWith": return actual.StartsWith(expected, StringComparison.OrdinalIgnoreCase);
                case "Includes": return actual.Split(new[] { "; " }, StringSplitOptions.None).Any(p => string.Equals(p, expected, StringComparison.OrdinalIgnoreCase));
            }
            return true;
        }

        private static string ValueType(XmlElement value, string fieldType)
        {
            string t = value?.GetAttribute("Type");
            return string.IsNullOrEmpty(t) ? fieldType : t;
        }

        private static string Expected(StandInRequest req, XmlElement value)
        {
            if (value == null) return "";
            if (Child(value, "Today") != null) return DateTime.UtcNow.Date.ToString("o");
            if (Child(value, "UserID") != null && req.User != null) return req.User.LoginName;
            return value.InnerText;
        }

        /// <summary>The item's value of a field as text for comparing (system columns computed like rows).</summary>
        public static string Actual(StandInRequest req, StoreList list, JObject item, string name, bool lookupId)
        {
            var values = StoreAccess.Values(item);
            switch (name)
            {
                case "ID": return ((int)item["Id"]).ToString(CultureInfo.InvariantCulture);
                case "FSObjType": return StoreAccess.IsFolder(item) ? "1" : "0";
                case "FileLeafRef": case "LinkFilename": case "LinkFilenameNoMenu": return (string)values["FileLeafRef"] ?? "";
                case "FileRef": case "ServerUrl": return StoreAccess.FileRef(item);
                case "FileDirRef": return (string)values["FileDirRef"] ?? "";
                case "LinkTitle": case "LinkTitleNoMenu": return StoreAccess.PlainValue(values["Title"]);
                case "ContentType": return StoreAccess.IsFolder(item) ? "Folder" : list.IsLibrary ? "Document" : "Item";
            }
            var v = values[name];
            if (v == null)
            {
                var prop = values.Properties().FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
                v = prop?.Value;
            }
            if (v == null) return "";
            if (lookupId)
            {
                if (v.Type == JTokenType.Object) return (string)v["LookupId"] ?? "";
                if (v.Type == JTokenType.Array) return string.Join("; ", v.Select(x => (string)x["LookupId"]));
            }
            return StoreAccess.PlainValue(v);
        }

        private static int Compare(string actual, string expected, string type)
        {
            switch (type)
            {
                case "Number": case "Integer": case "Counter": case "Currency":
                    double a, b;
                    if (double.TryParse(actual, NumberStyles.Float, CultureInfo.InvariantCulture, out a) && double.TryParse(expected, NumberStyles.Float, CultureInfo.InvariantCulture, out b))
                        return a.CompareTo(b);
                    break;
                case "DateTime":
                    DateTime da, db;
                    if (DateTime.TryParse(actual, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out da)
                        && DateTime.TryParse(expected, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out db))
                        return da.CompareTo(db);
                    break;
                case "Boolean":
                    return string.Compare(Bool(actual), Bool(expected), StringComparison.Ordinal);
            }
            return string.Compare(actual ?? "", expected ?? "", StringComparison.OrdinalIgnoreCase);
        }

        private static string Bool(string s) => s == "1" || string.Equals(s, "true", StringComparison.OrdinalIgnoreCase) ? "1" : "0";

        /// <summary>Orders items by the &lt;OrderBy&gt; field refs (default: by ID).</summary>
        public static IEnumerable<JObject> Order(StandInRequest req, StoreList list, IEnumerable<JObject> items, XmlElement orderBy)
        {
            var refs = Children(orderBy).Where(e => e.LocalName == "FieldRef").ToList();
            if (refs.Count == 0) return items.OrderBy(i => (int)i["Id"]);
            IOrderedEnumerable<JObject> ordered = null;
            foreach (var r in refs)
            {
                string name = r.GetAttribute("Name");
                bool desc = string.Equals(r.GetAttribute("Ascending"), "FALSE", StringComparison.OrdinalIgnoreCase);
                string type = StoreAccess.FieldType(list, name);
                Func<JObject, IComparable> key = i =>
                {
                    string s = Actual(req, list, i, name, false);
                    double d;
                    if ((type == "Number" || type == "Counter" || type == "Integer" || name == "ID") && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
                    return s.ToLowerInvariant();
                };
                if (ordered == null) ordered = desc ? items.OrderByDescending(key) : items.OrderBy(key);
                else ordered = desc ? ordered.ThenByDescending(key) : ordered.ThenBy(key);
            }
            return ordered;
        }
    }
}
