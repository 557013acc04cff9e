// Stand-in for SharePoint's client library (CSOM): fields, content types and views over the site store.
// A field is kept as its schema XML; its properties are read from and written to that XML.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum FieldType
    {
        Invalid = 0, Integer = 1, Text = 2, Note = 3, DateTime = 4, Counter = 5, Choice = 6, Lookup = 7, Boolean = 8, Number = 9,
        Currency = 10, URL = 11, Computed = 12, Threading = 13, Guid = 14, MultiChoice = 15, GridChoice = 16, Calculated = 17,
        File = 18, Attachments = 19, User = 20, Recurrence = 21, CrossProjectLink = 22, ModStat = 23, Error = 24, ContentTypeId = 25,
        PageSeparator = 26, ThreadIndex = 27, WorkflowStatus = 28, AllDayEvent = 29, WorkflowEventType = 30, Geolocation = 31,
        OutcomeChoice = 32, MaxItems = 33
    }

    [Flags]
    public enum AddFieldOptions { DefaultValue = 0, AddToDefaultContentType = 1, AddToNoContentType = 2, AddToAllContentTypes = 4, AddFieldInternalNameHint = 8, AddFieldToDefaultView = 16, AddFieldCheckDisplayName = 32 }

    public enum ViewType { None = 0, Html = 1, Grid = 2048, Calendar = 524288, Recurrence = 8193, Chart = 131072, Gantt = 67108864 }
    public enum ViewScope { DefaultValue = 0, Recursive = 1, RecursiveAll = 2, FilesOnly = 3 }
    public enum FieldUserSelectionMode { PeopleOnly = 0, PeopleAndGroups = 1 }
    public enum DateTimeFieldFormatType { DateOnly = 0, DateTime = 1 }
    public enum UrlFieldFormatType { Hyperlink = 0, Image = 1 }
    public enum ChoiceFormatType { Dropdown = 0, RadioButtons = 1 }

    /// <summary>Where a field, content type or view lives: a list, a web, or a web and its parents.</summary>
    internal sealed class Owner
    {
        internal Web Web; internal List List; internal bool Available;
        private readonly Dictionary<JObject, Action> _savers = new Dictionary<JObject, Action>();

        internal IEnumerable<JArray> FieldArrays() { return Arrays(l => l.Fields, w => w.Fields); }
        internal IEnumerable<JArray> ContentTypeArrays() { return Arrays(l => l.ContentTypes, w => w.ContentTypes); }

        private IEnumerable<JArray> Arrays(Func<StoreList, JArray> ofList, Func<StoreWeb, JArray> ofWeb)
        {
            if (List != null)
            {
                var l = List.Store();
                _savers[l.Json] = l.Save;
                yield return ofList(l);
                yield break;
            }
            var w = Web.Store();
            _savers[w.Json] = w.Save;
            yield return ofWeb(w);
            if (!Available) yield break;
            for (var p = w.ParentWeb; p != null; p = p.ParentWeb)
            {
                _savers[p.Json] = p.Save;
                yield return ofWeb(p);
            }
        }

        /// <summary>Saves the list or web that holds the changed array.</summary>
        internal void Save(JArray changed)
        {
            Action save;
            var root = changed.Root as JObject;
            if (root != null && _savers.TryGetValue(root, out save)) save();
            else throw new InvalidOperationException("The changed definitions have no owner.");
        }
    }

    internal static class FieldXml
    {
        internal static XElement Find(IEnumerable<JArray> arrays, Func<XElement, bool> match, out JArray owner, out JToken token)
        {
            foreach (var a in arrays)
                foreach (var t in a)
                {
                    var x = XElement.Parse((string)t);
                    if (match(x)) { owner = a; token = t; return x; }
                }
            owner = null; token = null;
            return null;
        }

        internal static string Encode(string displayName)
        {
            var sb = new System.Text.StringBuilder();
            foreach (var c in displayName ?? "")
            {
                if (char.IsLetterOrDigit(c) || c == '_') sb.Append(c);
                else sb.Append("_x" + ((int)c).ToString("x4") + "_");
            }
            var s = sb.ToString();
            return s.Length > 32 ? s.Substring(0, 32) : s;
        }

        internal static Guid IdOf(XElement x)
        {
            Guid g;
            return Guid.TryParse((string)x.Attribute("ID") ?? "", out g) ? g : Guid.Empty;
        }

        internal static bool Flag(XElement x, string name)
        {
            var v = (string)x.Attribute(name);
            return v != null && (v.Equals("TRUE", StringComparison.OrdinalIgnoreCase) || v == "1");
        }
    }

    public class Field : ClientObject
    {
        internal Owner Where;
        internal Func<XElement, bool> Match;

        internal Field(ClientRuntimeContext ctx) : base(ctx) { }

        internal static Field Create(ClientRuntimeContext ctx, Owner where, Func<XElement, bool> match, string type)
        {
            Field f;
            switch (type)
            {
                case "Text": f = new FieldText(ctx); break;
                case "Note": f = new FieldMultiLineText(ctx); break;
                case "Number": f = new FieldNumber(ctx); break;
                case "Currency": f = new FieldCurrency(ctx); break;
                case "DateTime": f = new FieldDateTime(ctx); break;
                case "Choice": f = new FieldChoice(ctx); break;
                case "MultiChoice": f = new FieldMultiChoice(ctx); break;
                case "Lookup": case "LookupMulti": f = new FieldLookup(ctx); break;
                case "User": case "UserMulti": f = new FieldUser(ctx); break;
                case "Calculated": f = new FieldCalculated(ctx); break;
                case "URL": f = new FieldUrl(ctx); break;
                case "Boolean": f = new FieldBoolean(ctx); break;
                case "Computed": f = new FieldComputed(ctx); break;
                case "Guid": f = new FieldGuid(ctx); break;
                case "TaxonomyFieldType": case "TaxonomyFieldTypeMulti": f = new Taxonomy.TaxonomyField(ctx); break;
                default: f = new Field(ctx); break;
            }
            f.Where = where; f.Match = match;
            return f;
        }

        internal void CopyFrom(Field other)
        {
            Where = other.Where; Match = other.Match;
            foreach (var kv in other.Values) Values[kv.Key] = kv.Value;
            Loaded = other.Loaded;
        }

        internal XElement Schema(out JArray owner, out JToken token)
        {
            var x = FieldXml.Find(Where.FieldArrays(), Match, out owner, out token);
            if (x == null) throw ServerException.Argument("Invalid field name. The field does not exist.");
            return x;
        }

        internal override void Refresh()
        {
            JArray owner; JToken token;
            var x = Schema(out owner, out token);
            Fill(x);
        }

        internal void Fill(XElement x)
        {
            var id = FieldXml.IdOf(x);
            var name = (string)x.Attribute("Name");
            Match = e => FieldXml.IdOf(e) == id && string.Equals((string)e.Attribute("Name"), name, StringComparison.OrdinalIgnoreCase);
            var type = (string)x.Attribute("Type") ?? "Text";
            FieldType kind;
            if (!Enum.TryParse(type.Replace("Multi", ""), true, out kind)) kind = FieldType.Invalid;
            if (type == "MultiChoice") kind = FieldType.MultiChoice;
            var def = x.Element("Default");
            var values = new Dictionary<string, object>
            {
                { "Id", id }, { "InternalName", name }, { "StaticName", (string)x.Attribute("StaticName") ?? name },
                { "Title", (string)x.Attribute("DisplayName") ?? name }, { "TypeAsString", type }, { "FieldTypeKind", kind },
                { "TypeDisplayName", type }, { "Hidden", FieldXml.Flag(x, "Hidden") }, { "ReadOnlyField", FieldXml.Flag(x, "ReadOnly") },
                { "Required", FieldXml.Flag(x, "Required") }, { "Group", (string)x.Attribute("Group") ?? "" },
                { "Description", (string)x.Attribute("Description") ?? "" }, { "SchemaXml", x.ToString(SaveOptions.DisableFormatting) },
                { "DefaultValue", def == null ? null : def.Value }, { "Sealed", FieldXml.Flag(x, "Sealed") },
                { "CanBeDeleted", !FieldXml.Flag(x, "ReadOnly") && !FieldXml.Flag(x, "Sealed") }, { "Indexed", FieldXml.Flag(x, "Indexed") },
                { "EnforceUniqueValues", FieldXml.Flag(x, "EnforceUniqueValues") }, { "Scope", (string)x.Attribute("Scope") ?? "" },
                { "FromBaseType", FieldXml.Flag(x, "FromBaseType") }, { "Filterable", true }, { "Sortable", true },
                { "Choices", x.Descendants().Where(e => e.Name.LocalName == "CHOICE").Select(e => e.Value).ToArray() },
                { "LookupList", (string)x.Attribute("List") ?? "" }, { "LookupField", (string)x.Attribute("ShowField") ?? "Title" },
                { "AllowMultipleValues", FieldXml.Flag(x, "Mult") || type.EndsWith("Multi") },
                { "Formula", x.Element("Formula") == null ? "" : x.Element("Formula").Value },
                { "SelectionMode", string.Equals((string)x.Attribute("UserSelectionMode"), "PeopleAndGroups", StringComparison.OrdinalIgnoreCase) ? 1 : 0 },
                { "MaxLength", (int?)x.Attribute("MaxLength") ?? 255 },
                { "DisplayFormat", string.Equals((string)x.Attribute("Format"), "DateTime", StringComparison.OrdinalIgnoreCase) ? 1 : 0 },
                { "NumberOfLines", (int?)x.Attribute("NumLines") ?? 6 }, { "RichText", FieldXml.Flag(x, "RichText") },
                { "MinimumValue", (double?)x.Attribute("Min") ?? double.MinValue }, { "MaximumValue", (double?)x.Attribute("Max") ?? double.MaxValue }
            };
            SetLoaded(values);
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string InternalName { get { return Get<string>("InternalName"); } }
        public string StaticName { get { return Get<string>("StaticName"); } set { Set("StaticName", value); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public string TypeAsString { get { return Get<string>("TypeAsString"); } set { Set("TypeAsString", value); } }
        public FieldType FieldTypeKind { get { return Get<FieldType>("FieldTypeKind"); } set { Set("FieldTypeKind", value); } }
        public string TypeDisplayName { get { return Get<string>("TypeDisplayName"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public bool ReadOnlyField { get { return Get<bool>("ReadOnlyField"); } set { Set("ReadOnlyField", value); } }
        public bool Required { get { return Get<bool>("Required"); } set { Set("Required", value); } }
        public string Group { get { return Get<string>("Group"); } set { Set("Group", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public string SchemaXml { get { return Get<string>("SchemaXml"); } set { Set("SchemaXml", value); } }
        public string DefaultValue { get { return Get<string>("DefaultValue"); } set { Set("DefaultValue", value); } }
        public bool Sealed { get { return Get<bool>("Sealed"); } set { Set("Sealed", value); } }
        public bool? CanBeDeleted { get { return Get<bool>("CanBeDeleted"); } }
        public bool Indexed { get { return Get<bool>("Indexed"); } set { Set("Indexed", value); } }
        public bool EnforceUniqueValues { get { return Get<bool>("EnforceUniqueValues"); } set { Set("EnforceUniqueValues", value); } }
        public string Scope { get { return Get<string>("Scope"); } }
        public bool FromBaseType { get { return Get<bool>("FromBaseType"); } }
        public bool Filterable { get { return Get<bool>("Filterable"); } }
        public bool Sortable { get { return Get<bool>("Sortable"); } }
        public string ValidationFormula { get { return Get<string>("ValidationFormula"); } set { Set("ValidationFormula", value); } }
        public string ValidationMessage { get { return Get<string>("ValidationMessage"); } set { Set("ValidationMessage", value); } }
        public string JSLink { get { return Get<string>("JSLink"); } set { Set("JSLink", value); } }

        private static readonly Dictionary<string, string> Attr = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "Title", "DisplayName" }, { "Hidden", "Hidden" }, { "ReadOnlyField", "ReadOnly" }, { "Required", "Required" }, { "Group", "Group" },
            { "Description", "Description" }, { "StaticName", "StaticName" }, { "TypeAsString", "Type" }, { "Sealed", "Sealed" }, { "Indexed", "Indexed" },
            { "EnforceUniqueValues", "EnforceUniqueValues" }, { "LookupField", "ShowField" }, { "LookupList", "List" }, { "MaxLength", "MaxLength" },
            { "AllowMultipleValues", "Mult" }, { "RichText", "RichText" }, { "NumberOfLines", "NumLines" }, { "ValidationFormula", "Validation" }
        };

        public void Update()
        {
            var changes = Dirty.ToDictionary(k => k, k => Values.ContainsKey(k) ? Values[k] : null, StringComparer.OrdinalIgnoreCase);
            Dirty.Clear();
            Context.Enqueue(() =>
            {
                JArray owner; JToken token;
                var x = Schema(out owner, out token);
                object schema;
                if (changes.TryGetValue("SchemaXml", out schema) && schema != null)
                {
                    var nx = XElement.Parse((string)schema);
                    if (nx.Attribute("ID") == null) nx.SetAttributeValue("ID", x.Attribute("ID").Value);
                    nx.SetAttributeValue("Name", (string)x.Attribute("Name"));
                    x = nx;
                }
                foreach (var kv in changes)
                {
                    string attr;
                    if (kv.Key == "FieldTypeKind") { x.SetAttributeValue("Type", kv.Value.ToString()); continue; }
                    if (kv.Key == "DefaultValue") { x.SetElementValue("Default", kv.Value); continue; }
                    if (kv.Key == "Formula") { x.SetElementValue("Formula", kv.Value); continue; }
                    if (kv.Key == "Choices")
                    {
                        var choices = x.Element("CHOICES");
                        if (choices == null) x.Add(choices = new XElement("CHOICES"));
                        choices.RemoveAll();
                        foreach (var c in (IEnumerable<string>)kv.Value ?? new string[0]) choices.Add(new XElement("CHOICE", c));
                        continue;
                    }
                    if (!Attr.TryGetValue(kv.Key, out attr)) continue;
                    var v = kv.Value;
                    x.SetAttributeValue(attr, v is bool ? ((bool)v ? "TRUE" : "FALSE") : Convert.ToString(v, CultureInfo.InvariantCulture));
                }
                ((JValue)token).Value = x.ToString(SaveOptions.DisableFormatting);
                Where.Save(owner);
                Fill(x);
            });
        }

        public void UpdateAndPushChanges(bool pushChangesToLists) { Update(); }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                JArray owner; JToken token;
                var x = Schema(out owner, out token);
                if (FieldXml.Flag(x, "ReadOnly") && (string)x.Attribute("SourceID") == "http://schemas.microsoft.com/sharepoint/v3")
                    throw ServerException.Argument("You cannot delete a read-only column.");
                token.Remove();
                Where.Save(owner);
            });
        }

        public void SetShowInDisplayForm(bool value) { }
        public void SetShowInEditForm(bool value) { }
        public void SetShowInNewForm(bool value) { }
    }

    public class FieldText : Field { internal FieldText(ClientRuntimeContext c) : base(c) { } public int MaxLength { get { return Get<int>("MaxLength"); } set { Set("MaxLength", value); } } }
    public class FieldMultiLineText : Field
    {
        internal FieldMultiLineText(ClientRuntimeContext c) : base(c) { }
        public bool RichText { get { return Get<bool>("RichText"); } set { Set("RichText", value); } }
        public int NumberOfLines { get { return Get<int>("NumberOfLines"); } set { Set("NumberOfLines", value); } }
        public bool AppendOnly { get { return false; } set { } }
        public bool AllowHyperlink { get { return true; } set { } }
    }
    public class FieldNumber : Field
    {
        internal FieldNumber(ClientRuntimeContext c) : base(c) { }
        public double MinimumValue { get { return Get<double>("MinimumValue"); } set { Set("MinimumValue", value); } }
        public double MaximumValue { get { return Get<double>("MaximumValue"); } set { Set("MaximumValue", value); } }
    }
    public class FieldCurrency : FieldNumber { internal FieldCurrency(ClientRuntimeContext c) : base(c) { } public int CurrencyLocaleId { get { return 1033; } set { } } }
    public class FieldDateTime : Field
    {
        internal FieldDateTime(ClientRuntimeContext c) : base(c) { }
        public DateTimeFieldFormatType DisplayFormat { get { return Get<DateTimeFieldFormatType>("DisplayFormat"); } set { Set("DisplayFormat", value); } }
    }
    public class FieldMultiChoice : Field
    {
        internal FieldMultiChoice(ClientRuntimeContext c) : base(c) { }
        public string[] Choices { get { return Get<string[]>("Choices"); } set { Set("Choices", value); } }
        public bool FillInChoice { get { return false; } set { } }
    }
    public class FieldChoice : FieldMultiChoice { internal FieldChoice(ClientRuntimeContext c) : base(c) { } public ChoiceFormatType EditFormat { get { return ChoiceFormatType.Dropdown; } set { } } }
    public class FieldLookup : Field
    {
        internal FieldLookup(ClientRuntimeContext c) : base(c) { }
        public string LookupList { get { return Get<string>("LookupList"); } set { Set("LookupList", value); } }
        public string LookupField { get { return Get<string>("LookupField"); } set { Set("LookupField", value); } }
        public Guid LookupWebId { get { return Guid.Empty; } set { } }
        public bool AllowMultipleValues { get { return Get<bool>("AllowMultipleValues"); } set { Set("AllowMultipleValues", value); } }
        public bool IsRelationship { get { return false; } set { } }
        public string PrimaryFieldId { get { return null; } set { } }
    }
    public class FieldUser : FieldLookup
    {
        internal FieldUser(ClientRuntimeContext c) : base(c) { }
        public FieldUserSelectionMode SelectionMode { get { return Get<FieldUserSelectionMode>("SelectionMode"); } set { Set("SelectionMode", value); } }
        public int SelectionGroup { get { return 0; } set { } }
        public bool AllowDisplay { get { return true; } set { } }
        public bool Presence { get { return true; } set { } }
    }
    public class FieldCalculated : Field { internal FieldCalculated(ClientRuntimeContext c) : base(c) { } public string Formula { get { return Get<string>("Formula"); } set { Set("Formula", value); } } public FieldType OutputType { get { return FieldType.Text; } set { } } }
    public class FieldUrl : Field { internal FieldUrl(ClientRuntimeContext c) : base(c) { } public UrlFieldFormatType DisplayFormat { get { return UrlFieldFormatType.Hyperlink; } set { } } }
    public class FieldComputed : Field { internal FieldComputed(ClientRuntimeContext c) : base(c) { } public bool EnableLookup { get { return false; } set { } } }
    public class FieldGuid : Field { internal FieldGuid(ClientRuntimeContext c) : base(c) { } }
    internal class FieldBoolean : Field { internal FieldBoolean(ClientRuntimeContext c) : base(c) { } }

    public class FieldCollection : ClientObjectCollection<Field>
    {
        private readonly Owner _where;
        internal Func<XElement, bool> Filter; // for the fields of a content type

        internal FieldCollection(ClientRuntimeContext ctx, Web web, List list, bool available) : base(ctx)
        {
            _where = new Owner { Web = web, List = list, Available = available };
        }

        protected override IEnumerable<Field> Fetch()
        {
            var all = new List<Field>();
            var xml = new List<XElement>();
            foreach (var a in _where.FieldArrays())
                foreach (var t in a)
                {
                    var x = XElement.Parse((string)t);
                    if (Filter != null && !Filter(x)) continue;
                    xml.Add(x);
                    var f = Field.Create(Context, _where, null, (string)x.Attribute("Type"));
                    f.Fill(x);
                    all.Add(f);
                }
            Values["SchemaXml"] = new XElement("Fields", xml).ToString(SaveOptions.DisableFormatting);
            return all;
        }

        /// <summary>All the fields as one &lt;Fields&gt; element.</summary>
        public string SchemaXml { get { EnsureLoaded(); object v; return Values.TryGetValue("SchemaXml", out v) ? (string)v : "<Fields />"; } }

        private Field Lookup(Func<XElement, bool> match)
        {
            var f = Field.Create(Context, _where, match, null);
            return f;
        }

        public Field GetById(Guid id) { return Lookup(x => FieldXml.IdOf(x) == id); }

        public Field GetByInternalNameOrTitle(string strName)
        {
            return Lookup(x => string.Equals((string)x.Attribute("Name"), strName, StringComparison.OrdinalIgnoreCase)
                || string.Equals((string)x.Attribute("DisplayName"), strName, StringComparison.OrdinalIgnoreCase));
        }

        public Field GetByTitle(string title) { return Lookup(x => string.Equals((string)x.Attribute("DisplayName"), title, StringComparison.OrdinalIgnoreCase)); }

        public Field AddFieldAsXml(string schemaXml, bool addToDefaultView, AddFieldOptions options)
        {
            var x = XElement.Parse(schemaXml);
            var display = (string)x.Attribute("DisplayName") ?? (string)x.Attribute("Name") ?? "Field";
            if (x.Attribute("ID") == null) x.SetAttributeValue("ID", "{" + Guid.NewGuid() + "}");
            if (x.Attribute("Name") == null || (options & AddFieldOptions.AddFieldInternalNameHint) != 0 && x.Attribute("Name") == null) x.SetAttributeValue("Name", FieldXml.Encode(display));
            if (x.Attribute("StaticName") == null) x.SetAttributeValue("StaticName", (string)x.Attribute("Name"));
            if (x.Attribute("DisplayName") == null) x.SetAttributeValue("DisplayName", display);
            if (x.Attribute("Type") == null) x.SetAttributeValue("Type", "Text");
            var id = FieldXml.IdOf(x);
            var field = Field.Create(Context, _where, e => FieldXml.IdOf(e) == id, (string)x.Attribute("Type"));
            Context.Enqueue(() => AddSchema(x, addToDefaultView, options, field));
            return field;
        }

        private void AddSchema(XElement x, bool addToDefaultView, AddFieldOptions options, Field field)
        {
            var target = _where.FieldArrays().First();
            var name = (string)x.Attribute("Name");
            var id = FieldXml.IdOf(x);
            foreach (var t in target)
            {
                var e = XElement.Parse((string)t);
                if (FieldXml.IdOf(e) == id) throw ServerException.Argument("A duplicate field name \"" + name + "\" was found.");
                if (string.Equals((string)e.Attribute("Name"), name, StringComparison.OrdinalIgnoreCase))
                {
                    if ((options & AddFieldOptions.AddFieldInternalNameHint) == 0) throw ServerException.Argument("A duplicate field name \"" + name + "\" was found.");
                    int n = 0;
                    string candidate;
                    do { candidate = name + (++n); } while (target.Any(o => string.Equals((string)XElement.Parse((string)o).Attribute("Name"), candidate, StringComparison.OrdinalIgnoreCase)));
                    x.SetAttributeValue("Name", candidate);
                    x.SetAttributeValue("StaticName", candidate);
                    break;
                }
            }
            target.Add(x.ToString(SaveOptions.DisableFormatting));
            if (_where.List != null)
            {
                var root = (JObject)target.Root;
                if (addToDefaultView)
                {
                    var view = ((JArray)root["Views"]).OfType<JObject>().FirstOrDefault(v => (bool)(v["DefaultView"] ?? false));
                    if (view != null) ((JArray)view["ViewFields"]).Add((string)x.Attribute("Name"));
                }
                if ((options & AddFieldOptions.AddToNoContentType) == 0)
                {
                    var cts = ((JArray)root["ContentTypes"]).OfType<JObject>().Where(c => !((string)c["Id"]).StartsWith("0x0120")).ToList();
                    if ((options & AddFieldOptions.AddToAllContentTypes) == 0) cts = cts.Take(1).ToList();
                    foreach (var c in cts) ((JArray)(c["FieldRefs"] ?? (c["FieldRefs"] = new JArray()))).Add((string)x.Attribute("Name"));
                }
            }
            _where.Save(target);
            field.Fill(x);
            AddLocal(field);
        }

        public Field Add(Field field)
        {
            var added = Field.Create(Context, _where, null, null);
            Context.Enqueue(() =>
            {
                JArray owner; JToken token;
                var x = field.Schema(out owner, out token);
                var copy = new XElement(x);
                AddSchema(copy, false, AddFieldOptions.DefaultValue, added);
            });
            return added;
        }

        public Field AddDependentLookup(string displayName, Field primaryLookupField, string lookupField)
        {
            return AddFieldAsXml("<Field Type=\"Lookup\" DisplayName=\"" + System.Security.SecurityElement.Escape(displayName) + "\" ShowField=\"" + lookupField + "\" ReadOnly=\"TRUE\" />", false, AddFieldOptions.DefaultValue);
        }
    }

    /// <summary>A content type id such as 0x0101…</summary>
    public class ContentTypeId : ClientValueObject
    {
        public ContentTypeId() { StringValue = "0x"; }
        internal ContentTypeId(string value) { StringValue = value; }
        public string StringValue { get; set; }
        public override string ToString() { return StringValue; }
        public override bool Equals(object obj) { var o = obj as ContentTypeId; return o != null && string.Equals(o.StringValue, StringValue, StringComparison.OrdinalIgnoreCase); }
        public override int GetHashCode() { return (StringValue ?? "").ToUpperInvariant().GetHashCode(); }
    }

    public class ContentTypeCreationInformation
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public string Group { get; set; }
        public string Id { get; set; }
        public ContentType ParentContentType { get; set; }
    }

    public class ContentType : ClientObject
    {
        internal Owner Where;
        internal Func<Web, List, JObject> Finder;
        private FieldLinkCollection _links;

        internal ContentType(ClientRuntimeContext ctx, Web web, List list, Func<Web, List, JObject> finder) : base(ctx)
        {
            Where = new Owner { Web = web ?? (list != null ? list.ParentWebObject : null), List = list, Available = list == null };
            Finder = finder;
        }

        internal JObject Json()
        {
            var j = Finder(Where.Web, Where.List);
            if (j == null) throw ServerException.Argument("The content type does not exist.");
            return j;
        }

        internal static JObject FindIn(Owner where, Func<JObject, bool> match)
        {
            return where.ContentTypeArrays().SelectMany(a => a.OfType<JObject>()).FirstOrDefault(match);
        }

        internal override void Refresh()
        {
            var j = Json();
            Fill(j);
        }

        internal void Fill(JObject j)
        {
            var id = (string)j["Id"];
            var refs = ((JArray)(j["FieldRefs"] ?? new JArray())).Select(r => (string)r).ToList();
            var fields = Where.List != null ? Where.List.Store().Fields.Select(f => XElement.Parse((string)f)).ToList()
                : Where.FieldArrays().SelectMany(a => a).Select(f => XElement.Parse((string)f)).ToList();
            var schema = new XElement("ContentType",
                new XAttribute("ID", id), new XAttribute("Name", (string)j["Name"]), new XAttribute("Group", (string)j["Group"] ?? ""),
                new XAttribute("Description", (string)j["Description"] ?? ""), new XAttribute("Version", 0),
                new XElement("FieldRefs", refs.Select(r =>
                {
                    var f = fields.FirstOrDefault(x => string.Equals((string)x.Attribute("Name"), r, StringComparison.OrdinalIgnoreCase));
                    return new XElement("FieldRef", new XAttribute("ID", f == null ? "" : (string)f.Attribute("ID")), new XAttribute("Name", r));
                })));
            SetLoaded(new Dictionary<string, object>
            {
                { "Id", new ContentTypeId(id) }, { "StringId", id }, { "Name", (string)j["Name"] }, { "Description", (string)j["Description"] ?? "" },
                { "Group", (string)j["Group"] ?? "" }, { "Hidden", (bool)(j["Hidden"] ?? false) }, { "ReadOnly", (bool)(j["ReadOnly"] ?? false) },
                { "Sealed", (bool)(j["Sealed"] ?? false) }, { "SchemaXml", schema.ToString(SaveOptions.DisableFormatting) },
                { "DocumentTemplate", (string)j["DocumentTemplate"] ?? "" }, { "DocumentTemplateUrl", (string)j["DocumentTemplate"] ?? "" }
            });
            Finder = (w, l) => FindIn(Where, c => (string)c["Id"] == id);
        }

        public ContentTypeId Id { get { return Get<ContentTypeId>("Id"); } }
        public string StringId { get { return Get<string>("StringId"); } }
        public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public string Group { get { return Get<string>("Group"); } set { Set("Group", value); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public bool ReadOnly { get { return Get<bool>("ReadOnly"); } set { Set("ReadOnly", value); } }
        public bool Sealed { get { return Get<bool>("Sealed"); } set { Set("Sealed", value); } }
        public string SchemaXml { get { return Get<string>("SchemaXml"); } }
        public string DocumentTemplate { get { return Get<string>("DocumentTemplate"); } set { Set("DocumentTemplate", value); } }
        public string DocumentTemplateUrl { get { return Get<string>("DocumentTemplateUrl"); } }

        public Workflow.WorkflowAssociationCollection WorkflowAssociations
        {
            get
            {
                return new Workflow.WorkflowAssociationCollection(Context, new StoreArray(() =>
                {
                    var j = Json();
                    var parent = (JArray)j.Parent;
                    return Tuple.Create((JArray)(j["WorkflowAssociations"] ?? (j["WorkflowAssociations"] = new JArray())), (Action)(() => Where.Save(parent)));
                }), () => Tuple.Create(Where.Web.Store().Id, Where.List == null ? Guid.Empty : Where.List.Store().Id));
            }
        }

        public FieldLinkCollection FieldLinks { get { return _links ?? (_links = new FieldLinkCollection(Context, this)); } }

        public FieldCollection Fields
        {
            get
            {
                var fc = new FieldCollection(Context, Where.Web, Where.List, Where.List == null);
                fc.Filter = x =>
                {
                    var refs = ((JArray)(Json()["FieldRefs"] ?? new JArray())).Select(r => (string)r);
                    return refs.Contains((string)x.Attribute("Name"), StringComparer.OrdinalIgnoreCase);
                };
                return fc;
            }
        }

        public ContentType Parent
        {
            get
            {
                var ct = new ContentType(Context, Where.Web, null, null);
                ct.Finder = (w, l) =>
                {
                    var id = (string)Json()["Id"];
                    var all = new Owner { Web = Where.Web, Available = true }.ContentTypeArrays().SelectMany(a => a.OfType<JObject>()).ToList();
                    return all.Where(c => id.StartsWith((string)c["Id"], StringComparison.OrdinalIgnoreCase) && id.Length > ((string)c["Id"]).Length)
                              .OrderByDescending(c => ((string)c["Id"]).Length).FirstOrDefault();
                };
                return ct;
            }
        }

        public void Update(bool updateChildren)
        {
            var changes = Dirty.ToDictionary(k => k, k => Values[k]);
            Dirty.Clear();
            Context.Enqueue(() =>
            {
                var j = Json();
                foreach (var kv in changes) j[kv.Key] = kv.Value == null ? JValue.CreateNull() : JToken.FromObject(kv.Value);
                Where.Save((JArray)j.Parent);
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var j = Json();
                var parent = (JArray)j.Parent;
                j.Remove();
                Where.Save(parent);
            });
        }
    }

    public class ContentTypeCollection : ClientObjectCollection<ContentType>
    {
        private readonly Web _web; private readonly List _list; private readonly bool _available;
        internal ContentTypeCollection(ClientRuntimeContext ctx, Web web, List list, bool available) : base(ctx) { _web = web; _list = list; _available = available; }

        private Owner Where { get { return new Owner { Web = _web, List = _list, Available = _available }; } }

        protected override IEnumerable<ContentType> Fetch()
        {
            var where = Where;
            return where.ContentTypeArrays().SelectMany(a => a.OfType<JObject>()).Select(j =>
            {
                var ct = new ContentType(Context, _web, _list, null);
                ct.Where = where;
                ct.Fill(j);
                return ct;
            }).ToList();
        }

        public ContentType GetById(string contentTypeId)
        {
            var where = Where;
            var ct = new ContentType(Context, _web, _list, (w, l) => ContentType.FindIn(where, c => string.Equals((string)c["Id"], contentTypeId, StringComparison.OrdinalIgnoreCase)));
            ct.Where = where;
            return ct;
        }

        public ContentType AddExistingContentType(ContentType contentType)
        {
            var where = Where;
            string newId = null;
            var ct = new ContentType(Context, _web, _list, (w, l) => ContentType.FindIn(where, c => (string)c["Id"] == newId));
            ct.Where = where;
            Context.Enqueue(() =>
            {
                var source = contentType.Json();
                var target = where.ContentTypeArrays().First();
                var srcId = (string)source["Id"];
                if (target.OfType<JObject>().Any(c => string.Equals((string)c["Name"], (string)source["Name"], StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("A duplicate content type \"" + (string)source["Name"] + "\" was found.");
                newId = _list != null ? srcId + "00" + Guid.NewGuid().ToString("N").ToUpperInvariant() : srcId;
                var copy = (JObject)source.DeepClone();
                copy["Id"] = newId;
                target.Add(copy);
                if (_list != null)
                {
                    var fields = (JArray)((JObject)target.Root)["Fields"];
                    var srcFields = new Owner { Web = contentType.Where.Web, Available = true }.FieldArrays().SelectMany(a => a).Select(f => XElement.Parse((string)f)).ToList();
                    foreach (var r in ((JArray)(copy["FieldRefs"] ?? new JArray())).Select(r => (string)r))
                    {
                        if (fields.Any(f => string.Equals((string)XElement.Parse((string)f).Attribute("Name"), r, StringComparison.OrdinalIgnoreCase))) continue;
                        var sf = srcFields.FirstOrDefault(f => string.Equals((string)f.Attribute("Name"), r, StringComparison.OrdinalIgnoreCase));
                        if (sf != null) fields.Add(sf.ToString(SaveOptions.DisableFormatting));
                    }
                }
                where.Save(target);
            });
            return ct;
        }

        public ContentType Add(ContentTypeCreationInformation parameters)
        {
            var where = Where;
            string newId = parameters.Id;
            var ct = new ContentType(Context, _web, _list, (w, l) => ContentType.FindIn(where, c => (string)c["Id"] == newId));
            ct.Where = where;
            Context.Enqueue(() =>
            {
                if (string.IsNullOrEmpty(newId))
                {
                    var parentId = parameters.ParentContentType != null ? (string)parameters.ParentContentType.Json()["Id"] : "0x01";
                    newId = parentId + "00" + Guid.NewGuid().ToString("N").ToUpperInvariant();
                }
                var target = where.ContentTypeArrays().First();
                if (target.OfType<JObject>().Any(c => string.Equals((string)c["Name"], parameters.Name, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("A duplicate content type \"" + parameters.Name + "\" was found.");
                var parent = where.ContentTypeArrays().SelectMany(a => a.OfType<JObject>()).Concat(new Owner { Web = _web ?? _list.ParentWebObject, Available = true }.ContentTypeArrays().SelectMany(a => a.OfType<JObject>()))
                    .Where(c => newId.StartsWith((string)c["Id"], StringComparison.OrdinalIgnoreCase)).OrderByDescending(c => ((string)c["Id"]).Length).FirstOrDefault();
                target.Add(new JObject
                {
                    ["Id"] = newId, ["Name"] = parameters.Name, ["Description"] = parameters.Description ?? "", ["Group"] = parameters.Group ?? "Custom Content Types",
                    ["FieldRefs"] = parent == null ? new JArray("Title") : (JArray)(parent["FieldRefs"] ?? new JArray()).DeepClone()
                });
                where.Save(target);
            });
            return ct;
        }
    }

    public class FieldLinkCreationInformation
    {
        public Field Field { get; set; }
    }

    public class FieldLink : ClientObject
    {
        internal FieldLink(ClientRuntimeContext ctx, string name, Guid id) : base(ctx) { Values["Name"] = name; Values["Id"] = id; Values["Hidden"] = false; Values["Required"] = false; Loaded = true; }
        internal override void Refresh() { }
        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Name { get { return Get<string>("Name"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public bool Required { get { return Get<bool>("Required"); } set { Set("Required", value); } }
        public void DeleteObject() { }
    }

    public class FieldLinkCollection : ClientObjectCollection<FieldLink>
    {
        private readonly ContentType _ct;
        internal FieldLinkCollection(ClientRuntimeContext ctx, ContentType ct) : base(ctx) { _ct = ct; }

        protected override IEnumerable<FieldLink> Fetch()
        {
            var j = _ct.Json();
            var fields = _ct.Where.FieldArrays().SelectMany(a => a).Select(f => XElement.Parse((string)f)).ToList();
            return ((JArray)(j["FieldRefs"] ?? new JArray())).Select(r => (string)r).Select(r =>
            {
                var f = fields.FirstOrDefault(x => string.Equals((string)x.Attribute("Name"), r, StringComparison.OrdinalIgnoreCase));
                return new FieldLink(Context, r, f == null ? Guid.Empty : FieldXml.IdOf(f));
            }).ToList();
        }

        public FieldLink Add(FieldLinkCreationInformation parameters)
        {
            var link = new FieldLink(Context, null, Guid.Empty);
            Context.Enqueue(() =>
            {
                JArray owner; JToken token;
                var x = parameters.Field.Schema(out owner, out token);
                var name = (string)x.Attribute("Name");
                var j = _ct.Json();
                var refs = (JArray)(j["FieldRefs"] ?? (j["FieldRefs"] = new JArray()));
                if (!refs.Any(r => string.Equals((string)r, name, StringComparison.OrdinalIgnoreCase))) refs.Add(name);
                _ct.Where.Save((JArray)j.Parent);
                link.Values["Name"] = name; link.Values["Id"] = FieldXml.IdOf(x);
            });
            return link;
        }

        public FieldLink GetById(Guid id) { return this.FirstOrDefault(l => l.Id == id); }
    }

    public class ViewCreationInformation
    {
        public string Title { get; set; }
        public string[] ViewFields { get; set; }
        public string Query { get; set; }
        public uint RowLimit { get; set; }
        public bool Paged { get; set; }
        public bool SetAsDefaultView { get; set; }
        public bool PersonalView { get; set; }
        public ViewType ViewTypeKind { get; set; }
        public string ViewData { get; set; }
    }

    public class View : ClientObject
    {
        private readonly List _list;
        internal Func<JArray, JObject> Finder;
        private ViewFieldCollection _fields;

        internal View(ClientRuntimeContext ctx, List list, Func<JArray, JObject> finder) : base(ctx) { _list = list; Finder = finder; }

        internal static View Default(ClientRuntimeContext ctx, List list)
        {
            return new View(ctx, list, views => views.OfType<JObject>().FirstOrDefault(v => (bool)(v["DefaultView"] ?? false)));
        }

        internal JObject Json(out StoreList l)
        {
            l = _list.Store();
            var j = Finder(l.Views);
            if (j == null) throw ServerException.Argument("The specified view is invalid.");
            var id = (string)j["Id"];
            Finder = views => views.OfType<JObject>().FirstOrDefault(v => (string)v["Id"] == id);
            return j;
        }

        internal override void Refresh()
        {
            StoreList l;
            var j = Json(out l);
            var fields = ((JArray)(j["ViewFields"] ?? new JArray())).Select(f => (string)f).ToList();
            var url = l.RootUrl + "/" + (string)j["Url"];
            var type = (string)j["Type"] ?? "HTML";
            var html = new XElement("View",
                new XAttribute("Name", "{" + ((string)j["Id"]).ToUpperInvariant() + "}"),
                new XAttribute("DefaultView", (bool)(j["DefaultView"] ?? false) ? "TRUE" : "FALSE"),
                new XAttribute("MobileView", (bool)(j["MobileView"] ?? false) ? "TRUE" : "FALSE"),
                new XAttribute("MobileDefaultView", (bool)(j["MobileDefaultView"] ?? false) ? "TRUE" : "FALSE"),
                new XAttribute("Type", type), new XAttribute("DisplayName", (string)j["Title"]), new XAttribute("Url", url),
                new XAttribute("Level", 1), new XAttribute("BaseViewID", 1), new XAttribute("ContentTypeID", "0x"),
                (int)(j["Scope"] ?? 0) == 0 ? null : new XAttribute("Scope", ((ViewScope)(int)j["Scope"]).ToString()),
                (bool)(j["PersonalView"] ?? false) ? new XAttribute("Personal", "TRUE") : null,
                new XElement("Query", ParseInner((string)j["ViewQuery"])),
                new XElement("ViewFields", fields.Select(f => new XElement("FieldRef", new XAttribute("Name", f)))),
                new XElement("RowLimit", new XAttribute("Paged", (bool)(j["Paged"] ?? true) ? "TRUE" : "FALSE"), (int)(j["RowLimit"] ?? 30)),
                new XElement("Aggregations", new XAttribute("Value", string.IsNullOrEmpty((string)j["Aggregations"]) ? "Off" : "On"), ParseInner((string)j["Aggregations"])),
                new XElement("ViewData", ParseInner((string)j["ViewData"])));
            SetLoaded(new Dictionary<string, object>
            {
                { "Id", Guid.Parse((string)j["Id"]) }, { "Title", (string)j["Title"] }, { "DefaultView", (bool)(j["DefaultView"] ?? false) },
                { "ViewQuery", (string)j["ViewQuery"] ?? "" }, { "RowLimit", (uint)(int)(j["RowLimit"] ?? 30) }, { "Paged", (bool)(j["Paged"] ?? true) },
                { "Scope", (ViewScope)(int)(j["Scope"] ?? 0) }, { "PersonalView", (bool)(j["PersonalView"] ?? false) }, { "Hidden", (bool)(j["Hidden"] ?? false) },
                { "Aggregations", (string)j["Aggregations"] }, { "AggregationsStatus", string.IsNullOrEmpty((string)j["Aggregations"]) ? "Off" : "On" },
                { "ViewData", (string)j["ViewData"] }, { "MobileView", (bool)(j["MobileView"] ?? false) }, { "MobileDefaultView", (bool)(j["MobileDefaultView"] ?? false) },
                { "ServerRelativeUrl", url }, { "ViewType", type }, { "BaseViewId", "1" }, { "HtmlSchemaXml", html.ToString(SaveOptions.DisableFormatting) },
                { "ListViewXml", html.ToString(SaveOptions.DisableFormatting) }, { "ViewFieldsList", fields }
            });
        }

        private static IEnumerable<XNode> ParseInner(string xml)
        {
            if (string.IsNullOrWhiteSpace(xml)) return Enumerable.Empty<XNode>();
            try { return XElement.Parse("<r>" + xml + "</r>").Nodes().ToList(); }
            catch { return new XNode[] { new XText(xml) }; }
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public bool DefaultView { get { return Get<bool>("DefaultView"); } set { Set("DefaultView", value); } }
        public string ViewQuery { get { return Get<string>("ViewQuery"); } set { Set("ViewQuery", value); } }
        public uint RowLimit { get { return Get<uint>("RowLimit"); } set { Set("RowLimit", (int)value); } }
        public bool Paged { get { return Get<bool>("Paged"); } set { Set("Paged", value); } }
        public ViewScope Scope { get { return Get<ViewScope>("Scope"); } set { Set("Scope", (int)value); } }
        public bool PersonalView { get { return Get<bool>("PersonalView"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public string Aggregations { get { return Get<string>("Aggregations"); } set { Set("Aggregations", value); } }
        public string AggregationsStatus { get { return Get<string>("AggregationsStatus"); } set { Set("AggregationsStatus", value); } }
        public string ViewData { get { return Get<string>("ViewData"); } set { Set("ViewData", value); } }
        public bool MobileView { get { return Get<bool>("MobileView"); } set { Set("MobileView", value); } }
        public bool MobileDefaultView { get { return Get<bool>("MobileDefaultView"); } set { Set("MobileDefaultView", value); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl"); } }
        public string ViewType { get { return Get<string>("ViewType"); } }
        public string BaseViewId { get { return Get<string>("BaseViewId"); } }
        public string HtmlSchemaXml { get { return Get<string>("HtmlSchemaXml"); } }
        public string ListViewXml { get { return Get<string>("ListViewXml"); } set { Set("ListViewXml", value); } }
        public string JSLink { get { return Get<string>("JSLink"); } set { Set("JSLink", value); } }
        public ViewFieldCollection ViewFields { get { return _fields ?? (_fields = new ViewFieldCollection(Context, this)); } }

        internal List<string> FieldNames { get { return Get<List<string>>("ViewFieldsList") ?? new List<string>(); } }

        public void Update()
        {
            var changes = Dirty.ToDictionary(k => k, k => Values.ContainsKey(k) ? Values[k] : null);
            Dirty.Clear();
            List<string> fields = _fields != null && _fields.Changed ? _fields.Names.ToList() : null;
            if (_fields != null) _fields.Changed = false;
            Context.Enqueue(() =>
            {
                StoreList l;
                var j = Json(out l);
                foreach (var kv in changes)
                {
                    if (kv.Key == "DefaultView" && (bool)kv.Value)
                        foreach (var v in l.Views.OfType<JObject>()) v["DefaultView"] = false;
                    j[kv.Key] = kv.Value == null ? JValue.CreateNull() : JToken.FromObject(kv.Value);
                }
                if (fields != null) j["ViewFields"] = new JArray(fields);
                l.Save();
                Refresh();
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                StoreList l;
                var j = Json(out l);
                if ((bool)(j["DefaultView"] ?? false) && l.Views.Count > 1) throw ServerException.Argument("The default view of a list cannot be deleted.");
                j.Remove();
                l.Save();
            });
        }
    }

    /// <summary>The field names shown in a view; changes are written by View.Update.</summary>
    public class ViewFieldCollection : ClientObject, IEnumerable<string>
    {
        private readonly View _view;
        private List<string> _names;
        internal bool Changed;

        internal ViewFieldCollection(ClientRuntimeContext ctx, View view) : base(ctx) { _view = view; }

        internal override void Refresh() { _view.Refresh(); _names = _view.FieldNames.ToList(); Loaded = true; }

        internal List<string> Names { get { if (_names == null) { EnsureLoaded(); if (_names == null) _names = _view.FieldNames.ToList(); } return _names; } }

        public int Count { get { return Names.Count; } }
        public string this[int index] { get { return Names[index]; } }
        public string SchemaXml { get { return new XElement("FieldRefs", Names.Select(n => new XElement("FieldRef", new XAttribute("Name", n)))).ToString(SaveOptions.DisableFormatting); } }

        public void Add(string strField) { if (!Names.Contains(strField, StringComparer.OrdinalIgnoreCase)) { Names.Add(strField); Changed = true; } }
        public void Remove(string strField) { Names.RemoveAll(n => string.Equals(n, strField, StringComparison.OrdinalIgnoreCase)); Changed = true; }
        public void RemoveAll() { Names.Clear(); Changed = true; }
        public void MoveFieldTo(string field, int index) { Remove(field); Names.Insert(Math.Min(index, Names.Count), field); Changed = true; }

        public IEnumerator<string> GetEnumerator() { return Names.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class ViewCollection : ClientObjectCollection<View>
    {
        private readonly List _list;
        internal ViewCollection(ClientRuntimeContext ctx, List list) : base(ctx) { _list = list; }

        protected override IEnumerable<View> Fetch()
        {
            var l = _list.Store();
            return l.Views.OfType<JObject>().Select(j =>
            {
                var id = (string)j["Id"];
                var v = new View(Context, _list, views => views.OfType<JObject>().FirstOrDefault(x => (string)x["Id"] == id));
                v.Refresh();
                return v;
            }).ToList();
        }

        public View GetById(Guid guidId) { return new View(Context, _list, views => views.OfType<JObject>().FirstOrDefault(x => Guid.Parse((string)x["Id"]) == guidId)); }
        public View GetByTitle(string strTitle) { return new View(Context, _list, views => views.OfType<JObject>().FirstOrDefault(x => string.Equals((string)x["Title"], strTitle, StringComparison.OrdinalIgnoreCase))); }

        public View Add(ViewCreationInformation parameters)
        {
            var id = Guid.NewGuid().ToString();
            var view = new View(Context, _list, views => views.OfType<JObject>().FirstOrDefault(x => (string)x["Id"] == id));
            Context.Enqueue(() =>
            {
                var l = _list.Store();
                var title = parameters.Title ?? "View";
                var leaf = new string(title.Where(char.IsLetterOrDigit).ToArray());
                if (leaf == "") leaf = "View";
                var url = (l.IsLibrary ? "Forms/" : "") + leaf + ".aspx";
                int n = 1;
                while (l.Views.OfType<JObject>().Any(v => string.Equals((string)v["Url"], url, StringComparison.OrdinalIgnoreCase)))
                    url = (l.IsLibrary ? "Forms/" : "") + leaf + (n++) + ".aspx";
                if (parameters.SetAsDefaultView) foreach (var v in l.Views.OfType<JObject>()) v["DefaultView"] = false;
                var kind = parameters.ViewTypeKind == ViewType.None ? ViewType.Html : parameters.ViewTypeKind;
                l.Views.Add(new JObject
                {
                    ["Id"] = id, ["Title"] = title, ["DefaultView"] = parameters.SetAsDefaultView, ["Url"] = url,
                    ["ViewQuery"] = parameters.Query ?? "", ["ViewFields"] = new JArray(parameters.ViewFields ?? new string[0]),
                    ["RowLimit"] = parameters.RowLimit == 0 ? 30 : (int)parameters.RowLimit, ["Paged"] = parameters.Paged,
                    ["Type"] = kind == ViewType.Html ? "HTML" : kind.ToString().ToUpperInvariant(), ["Scope"] = 0,
                    ["PersonalView"] = parameters.PersonalView, ["Hidden"] = false, ["ViewData"] = parameters.ViewData
                });
                l.Save();
            });
            return view;
        }
    }
}
