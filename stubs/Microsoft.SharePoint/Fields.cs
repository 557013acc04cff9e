// Stand-in for SharePoint's server object model: fields, views and content types, kept in the store's web/list JSON
// (Fields as schema XML strings, Views and ContentTypes as objects; see the client stand-in's SiteStore.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint
{
    public static class SPBuiltInFieldId
    {
        public static readonly Guid ID = new Guid("1d22ea11-1e32-424e-89ab-9fedbadb6ce1");
        public static readonly Guid Title = new Guid("fa564e0f-0c70-4ab9-b863-0177e6ddd247");
        public static readonly Guid Created = new Guid("8c06beca-0777-48f7-91c7-6da68bc07b69");
        public static readonly Guid Modified = new Guid("28cf69c5-fa48-462a-b5cd-27b6f9d2bd5f");
        public static readonly Guid Author = new Guid("1df5e554-ec7e-46a6-901d-d85a3881cb18");
        public static readonly Guid Editor = new Guid("d31655d1-1d5b-4511-95a1-7a09e9b75bf2");
        public static readonly Guid FileLeafRef = new Guid("8553196d-ec8d-4564-9861-3dbe931050c8");
        public static readonly Guid FileRef = new Guid("94f89715-e097-4e8b-ba79-ea02aa8b7adb");
        public static readonly Guid FSObjType = new Guid("30bb605f-5bae-48fe-b4e3-1f81d9772af9");
        public static readonly Guid ContentType = new Guid("c042a256-787d-4a6f-8a8a-cf6ab767f12d");
        public static readonly Guid ContentTypeId = new Guid("03e45e84-1992-4d42-9116-26f756012634");
        public static readonly Guid _ModerationStatus = new Guid("fdc3b2ed-5bf2-4835-a4bc-b885f3396a61");
        public static readonly Guid _ModerationComments = new Guid("34ad21eb-75bd-4544-8c73-0e08330291fe");
        public static readonly Guid DiscussionLastUpdated = new Guid("59956c56-30dc-4fb5-8a2e-2c3d1b9aa1c4");
        public static readonly Guid _UIVersionString = new Guid("dce8262a-3ae9-45aa-aab4-83bd75fb738a");
    }

    /// <summary>A field, read from and written to its schema XML.</summary>
    public class SPField
    {
        internal XElement Schema;
        internal SPFieldCollection Owner;

        internal SPField(SPFieldCollection owner, XElement schema) { Owner = owner; Schema = schema; }

        public SPField(SPFieldCollection fields, string fieldName) : this(fields, fields.TypeNameFor(fieldName), fieldName) { }

        public SPField(SPFieldCollection fields, string typeName, string displayName)
        {
            Owner = fields;
            Schema = XElement.Parse(SPWeb.FieldXml(displayName.Replace(" ", "_x0020_"), displayName, typeName, null));
        }

        private string Attr(string name) { return (string)Schema.Attribute(name); }
        private void SetAttr(string name, object value) { Schema.SetAttributeValue(name, value); }
        private bool Bool(string name) { return string.Equals(Attr(name), "TRUE", StringComparison.OrdinalIgnoreCase); }

        public Guid Id { get { var a = Attr("ID"); return a == null ? Guid.Empty : new Guid(a); } }
        public string InternalName { get { return Attr("Name"); } }
        public string StaticName { get { return Attr("StaticName") ?? InternalName; } set { SetAttr("StaticName", value); } }
        public string Title { get { return Attr("DisplayName") ?? InternalName; } set { SetAttr("DisplayName", value); } }
        public string TypeAsString { get { return Attr("Type"); } }
        public SPFieldType Type { get { SPFieldType t; return Enum.TryParse(TypeAsString, out t) ? t : (TypeAsString == "UserMulti" ? SPFieldType.User : TypeAsString == "LookupMulti" ? SPFieldType.Lookup : SPFieldType.Invalid); } set { SetAttr("Type", value.ToString()); } }
        public string TypeDisplayName { get { return TypeAsString; } }
        public bool Hidden { get { return Bool("Hidden"); } set { SetAttr("Hidden", value ? "TRUE" : "FALSE"); } }
        public bool ReadOnlyField { get { return Bool("ReadOnly"); } set { SetAttr("ReadOnly", value ? "TRUE" : "FALSE"); } }
        public bool Required { get { return Bool("Required"); } set { SetAttr("Required", value ? "TRUE" : "FALSE"); } }
        public bool Sealed { get { return Bool("Sealed"); } set { SetAttr("Sealed", value ? "TRUE" : "FALSE"); } }
        public string Description { get { return Attr("Description"); } set { SetAttr("Description", value); } }
        public string Group { get { return Attr("Group"); } set { SetAttr("Group", value); } }
        public string DefaultValue { get { return (string)Schema.Element("Default"); } set { Schema.SetElementValue("Default", value); } }
        public string SchemaXml { get { return Schema.ToString(SaveOptions.DisableFormatting); } set { Schema = XElement.Parse(value); } }
        public bool FromBaseType { get { return Bool("FromBaseType"); } }
        public bool CanBeDeleted { get { return !Bool("Sealed"); } }
        public string Scope { get { return Attr("Scope"); } }
        public SPFieldCollection ParentList { get { return Owner; } }

        public void Update() { Owner.Replace(this); }
        public void Update(bool pushChangesToLists) { Update(); }
        public void Delete() { Owner.Delete(InternalName); }

        public virtual object GetFieldValue(string value) { return value; }
        public virtual string GetFieldValueAsText(object value) { return value == null ? "" : value.ToString(); }
    }

    public class SPFieldUser : SPField
    {
        internal SPFieldUser(SPFieldCollection owner, XElement schema) : base(owner, schema) { }
        public bool AllowMultipleValues { get { return TypeAsString == "UserMulti"; } }
        public override object GetFieldValue(string value) { return string.IsNullOrEmpty(value) ? null : new SPFieldUserValue(null, value); }
    }

    public class SPFieldLookup : SPField
    {
        internal SPFieldLookup(SPFieldCollection owner, XElement schema) : base(owner, schema) { }
        public string LookupList { get { return (string)Schema.Attribute("List"); } set { Schema.SetAttributeValue("List", value); } }
        public string LookupField { get { return (string)Schema.Attribute("ShowField") ?? "Title"; } set { Schema.SetAttributeValue("ShowField", value); } }
        public Guid LookupWebId { get { var a = (string)Schema.Attribute("WebId"); return a == null ? Guid.Empty : new Guid(a); } }
        public bool AllowMultipleValues { get { return TypeAsString == "LookupMulti"; } }
    }

    public class SPFieldLookupValue
    {
        public SPFieldLookupValue() { }
        public SPFieldLookupValue(int lookupId, string lookupValue) { LookupId = lookupId; LookupValue = lookupValue; }
        public SPFieldLookupValue(string fieldValue)
        {
            if (string.IsNullOrEmpty(fieldValue)) return;
            var parts = fieldValue.Split(new[] { ";#" }, StringSplitOptions.None);
            int id; int.TryParse(parts[0], out id);
            LookupId = id; LookupValue = parts.Length > 1 ? parts[1] : "";
        }
        public int LookupId { get; set; }
        public string LookupValue { get; set; }
        public override string ToString() { return LookupId + ";#" + LookupValue; }
    }

    public class SPFieldUserValue : SPFieldLookupValue
    {
        private readonly SPWeb _web;
        public SPFieldUserValue(SPWeb web, string fieldValue) : base(fieldValue) { _web = web; }
        public SPFieldUserValue(SPWeb web, int lookupId, string lookupValue) : base(lookupId, lookupValue) { _web = web; }
        public SPUser User { get { return _web == null || LookupId <= 0 ? null : _web.SiteUsers.GetByID(LookupId); } }
    }

    /// <summary>The fields of a web (site columns) or of a list.</summary>
    public class SPFieldCollection : IEnumerable<SPField>
    {
        internal readonly SPWeb Web;
        internal readonly SPList List;

        internal SPFieldCollection(SPWeb web, SPList list) { Web = web; List = list; }

        internal JArray Array
        {
            get
            {
                if (List != null) { List.Store.Reload(); return List.Store.Fields; }
                Web.Store.Reload();
                return Web.Store.Fields;
            }
        }

        private void Save() { if (List != null) List.Store.Save(); else Web.Store.Save(); }

        internal static SPField Wrap(SPFieldCollection owner, XElement x)
        {
            var type = (string)x.Attribute("Type");
            if (type == "User" || type == "UserMulti") return new SPFieldUser(owner, x);
            if (type == "Lookup" || type == "LookupMulti") return new SPFieldLookup(owner, x);
            if (type == "BusinessData") return new Portal.WebControls.BusinessDataField(owner, x);
            if (type == "TaxonomyFieldType" || type == "TaxonomyFieldTypeMulti") return new Taxonomy.TaxonomyField(owner, x);
            return new SPField(owner, x);
        }

        private List<SPField> All { get { return Array.Select(f => Wrap(this, XElement.Parse((string)f))).ToList(); } }

        public int Count { get { return Array.Count; } }

        internal SPField TryGet(string name)
        {
            var all = All;
            return all.FirstOrDefault(f => string.Equals(f.InternalName, name, StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(f => string.Equals(f.Title, name, StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(f => string.Equals(f.StaticName, name, StringComparison.OrdinalIgnoreCase));
        }

        internal string TypeNameFor(string name) { var f = TryGet(name); return f == null ? "Text" : f.TypeAsString; }

        public SPField this[string strDisplayName]
        {
            get
            {
                var f = All.FirstOrDefault(x => string.Equals(x.Title, strDisplayName, StringComparison.OrdinalIgnoreCase)) ?? TryGet(strDisplayName);
                if (f == null) throw new ArgumentException("Value does not fall within the expected range.");
                return f;
            }
        }

        public SPField this[Guid id]
        {
            get
            {
                var f = All.FirstOrDefault(x => x.Id == id);
                if (f == null) throw new ArgumentException("Value does not fall within the expected range.");
                return f;
            }
        }

        public SPField this[int index] { get { return All[index]; } }

        public SPField GetField(string strName) { return this[strName]; }
        public SPField GetFieldByInternalName(string strName) { var f = All.FirstOrDefault(x => string.Equals(x.InternalName, strName, StringComparison.OrdinalIgnoreCase)); if (f == null) throw new ArgumentException(strName); return f; }
        public bool ContainsField(string fieldName) { return TryGet(fieldName) != null; }
        public bool ContainsFieldWithStaticName(string staticName) { return All.Any(f => string.Equals(f.StaticName, staticName, StringComparison.OrdinalIgnoreCase)); }
        public SPField TryGetFieldByStaticName(string staticName) { return All.FirstOrDefault(f => string.Equals(f.StaticName, staticName, StringComparison.OrdinalIgnoreCase)); }

        private string UniqueName(string name)
        {
            var clean = new string(name.Where(char.IsLetterOrDigit).ToArray());
            if (clean.Length == 0) clean = "Field";
            var candidate = clean; int n = 0;
            while (All.Any(f => string.Equals(f.InternalName, candidate, StringComparison.OrdinalIgnoreCase))) candidate = clean + (++n);
            return candidate;
        }

        private string AddSchema(XElement x, SPAddFieldOptions options)
        {
            var display = (string)x.Attribute("DisplayName") ?? (string)x.Attribute("Name");
            if (All.Any(f => string.Equals(f.Title, display, StringComparison.OrdinalIgnoreCase)))
                throw new SPException("A duplicate field name \"" + display + "\" was found.");
            var name = UniqueName((string)x.Attribute("Name") ?? display);
            x.SetAttributeValue("Name", name);
            if (x.Attribute("StaticName") == null) x.SetAttributeValue("StaticName", name);
            if (x.Attribute("ID") == null) x.SetAttributeValue("ID", "{" + Guid.NewGuid() + "}");
            if (x.Attribute("DisplayName") == null) x.SetAttributeValue("DisplayName", display);
            var arr = Array;
            arr.Add(x.ToString(SaveOptions.DisableFormatting));
            if (List != null && (options & SPAddFieldOptions.AddFieldToDefaultView) != 0)
            {
                var view = List.Store.Views.OfType<JObject>().FirstOrDefault(v => (bool)(v["DefaultView"] ?? false));
                if (view != null) ((JArray)view["ViewFields"]).Add(name);
            }
            Save();
            return name;
        }

        public string Add(string strDisplayName, SPFieldType type, bool bRequired)
        {
            return AddSchema(XElement.Parse(SPWeb.FieldXml(strDisplayName, strDisplayName, type.ToString(), bRequired ? " Required=\"TRUE\"" : "")), SPAddFieldOptions.Default);
        }

        public string Add(SPField field)
        {
            return AddSchema(new XElement(field.Schema), SPAddFieldOptions.Default);
        }

        public string AddFieldAsXml(string strXml) { return AddFieldAsXml(strXml, false, SPAddFieldOptions.Default); }

        public string AddFieldAsXml(string schemaXml, bool addToDefaultView, SPAddFieldOptions op)
        {
            return AddSchema(XElement.Parse(schemaXml), addToDefaultView ? op | SPAddFieldOptions.AddFieldToDefaultView : op);
        }

        public string AddLookup(string displayName, Guid lookupListId, bool bRequired)
        {
            return AddSchema(XElement.Parse(SPWeb.FieldXml(displayName, displayName, "Lookup", " List=\"{" + lookupListId + "}\" ShowField=\"Title\"" + (bRequired ? " Required=\"TRUE\"" : ""))), SPAddFieldOptions.Default);
        }

        internal void Replace(SPField field)
        {
            var arr = Array;
            for (int i = 0; i < arr.Count; i++)
            {
                var x = XElement.Parse((string)arr[i]);
                if (string.Equals((string)x.Attribute("Name"), field.InternalName, StringComparison.OrdinalIgnoreCase)) { arr[i] = field.SchemaXml; Save(); return; }
            }
            arr.Add(field.SchemaXml);
            Save();
        }

        public void Delete(string strName)
        {
            var arr = Array;
            var hit = arr.FirstOrDefault(f => string.Equals((string)XElement.Parse((string)f).Attribute("Name"), strName, StringComparison.OrdinalIgnoreCase));
            if (hit == null) throw new ArgumentException(strName);
            hit.Remove();
            Save();
        }

        public IEnumerator<SPField> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A Business Data (BDC) column; its entity details are attributes of its schema.</summary>
    public class SPBusinessDataField : SPField
    {
        internal SPBusinessDataField(SPFieldCollection owner, XElement schema) : base(owner, schema) { }
        public string EntityName { get { return (string)Schema.Attribute("EntityName"); } set { Schema.SetAttributeValue("EntityName", value); } }
        public string EntityNamespace { get { return (string)Schema.Attribute("EntityNamespace"); } set { Schema.SetAttributeValue("EntityNamespace", value); } }
        public string SystemInstanceName { get { return (string)Schema.Attribute("SystemInstance"); } set { Schema.SetAttributeValue("SystemInstance", value); } }
        public string BdcFieldName { get { return (string)Schema.Attribute("BdcField"); } set { Schema.SetAttributeValue("BdcField", value); } }
        public string ProfileName { get { return (string)Schema.Attribute("Profile"); } }
        public string RelatedField { get { return (string)Schema.Attribute("RelatedField"); } }
        public string[] GetSecondaryFieldsNames() { return new string[0]; }
        public void SetSecondaryFieldsNames(string[] names) { }
    }

    /// <summary>A view of a list.</summary>
    public class SPView
    {
        internal readonly SPList List;
        internal JObject Json;

        internal SPView(SPList list, JObject json) { List = list; Json = json; }

        public Guid ID { get { return new Guid((string)Json["Id"]); } }
        public string Title { get { return (string)Json["Title"]; } set { Json["Title"] = value; } }
        public string Url { get { return List.Store.RootUrl.TrimStart('/') + "/" + (string)Json["Url"]; } }
        public string ServerRelativeUrl { get { return List.Store.RootUrl + "/" + (string)Json["Url"]; } }
        public bool DefaultView { get { return (bool)(Json["DefaultView"] ?? false); } set { if (value) foreach (var v in List.Store.Views.OfType<JObject>()) v["DefaultView"] = false; Json["DefaultView"] = value; } }
        public bool Hidden { get { return (bool)(Json["Hidden"] ?? false); } set { Json["Hidden"] = value; } }
        public bool PersonalView { get { return (bool)(Json["PersonalView"] ?? false); } }
        public string Query { get { return (string)Json["ViewQuery"]; } set { Json["ViewQuery"] = value; } }
        public uint RowLimit { get { return (uint)(int)(Json["RowLimit"] ?? 30); } set { Json["RowLimit"] = (int)value; } }
        public bool Paged { get { return (bool)(Json["Paged"] ?? true); } set { Json["Paged"] = value; } }
        public SPViewScope Scope { get { return (SPViewScope)(int)(Json["Scope"] ?? 0); } set { Json["Scope"] = (int)value; } }
        public string Type { get { return (string)Json["Type"] ?? "HTML"; } }
        public string Aggregations { get { return (string)Json["Aggregations"]; } set { Json["Aggregations"] = value; } }
        public string AggregationsStatus { get { return (string)Json["AggregationsStatus"]; } set { Json["AggregationsStatus"] = value; } }
        public string ViewData { get { return (string)Json["ViewData"]; } set { Json["ViewData"] = value; } }
        public string Toolbar { get { return (string)Json["Toolbar"]; } set { Json["Toolbar"] = value; } }
        public bool IncludeRootFolder { get; set; }
        public bool MobileView { get { return (bool)(Json["MobileView"] ?? false); } set { Json["MobileView"] = value; } }
        public bool MobileDefaultView { get { return (bool)(Json["MobileDefaultView"] ?? false); } set { Json["MobileDefaultView"] = value; } }
        public SPContentTypeId ContentTypeId { get { return new SPContentTypeId((string)Json["ContentTypeId"] ?? "0x"); } set { Json["ContentTypeId"] = value.ToString(); } }
        public SPViewFieldCollection ViewFields { get { return new SPViewFieldCollection(this); } }
        public SPList ParentList { get { return List; } }
        public string SchemaXml { get { return new XElement("View", new XAttribute("Name", "{" + ID.ToString().ToUpperInvariant() + "}"), new XAttribute("DisplayName", Title), new XAttribute("Url", ServerRelativeUrl)).ToString(); } }

        public void Update()
        {
            List.Store.Reload();
            var views = List.Store.Views;
            var existing = views.OfType<JObject>().FirstOrDefault(v => (string)v["Id"] == (string)Json["Id"]);
            if ((bool)(Json["DefaultView"] ?? false)) foreach (var v in views.OfType<JObject>()) v["DefaultView"] = false;
            if (existing != null) existing.Replace(Json); else views.Add(Json);
            List.Store.Save();
        }
    }

    public class SPViewFieldCollection : IEnumerable<string>
    {
        private readonly SPView _view;
        internal SPViewFieldCollection(SPView view) { _view = view; }
        private JArray Arr { get { return (JArray)(_view.Json["ViewFields"] ?? (_view.Json["ViewFields"] = new JArray())); } }
        public int Count { get { return Arr.Count; } }
        public string this[int i] { get { return (string)Arr[i]; } }
        public void Add(string strField) { var f = _view.List.Fields.TryGet(strField); Arr.Add(f == null ? strField : f.InternalName); }
        public void Add(SPField field) { Arr.Add(field.InternalName); }
        public void Delete(string strField) { var hit = Arr.FirstOrDefault(x => string.Equals((string)x, strField, StringComparison.OrdinalIgnoreCase)); if (hit != null) hit.Remove(); }
        public void DeleteAll() { Arr.Clear(); }
        public bool Exists(string strField) { return Arr.Any(x => string.Equals((string)x, strField, StringComparison.OrdinalIgnoreCase)); }
        public StringCollection ToStringCollection() { var s = new StringCollection(); foreach (var x in Arr) s.Add((string)x); return s; }
        public string SchemaXml { get { return new XElement("ViewFields", Arr.Select(x => new XElement("FieldRef", new XAttribute("Name", (string)x)))).ToString(SaveOptions.DisableFormatting); } }
        public IEnumerator<string> GetEnumerator() { return Arr.Select(x => (string)x).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPViewCollection : IEnumerable<SPView>
    {
        private readonly SPList _list;
        internal SPViewCollection(SPList list) { _list = list; }
        private List<SPView> All { get { return _list.Store.Views.OfType<JObject>().Select(v => new SPView(_list, v)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPView this[int index] { get { return All[index]; } }
        public SPView this[string strViewName] { get { var v = All.FirstOrDefault(x => string.Equals(x.Title, strViewName, StringComparison.OrdinalIgnoreCase)); if (v == null) throw new ArgumentException("Value does not fall within the expected range."); return v; } }
        public SPView this[Guid guid] { get { var v = All.FirstOrDefault(x => x.ID == guid); if (v == null) throw new ArgumentException("Value does not fall within the expected range."); return v; } }

        public SPView Add(string strViewName, StringCollection strCollViewFields, string strQuery, uint iRowLimit, bool bPaged, bool bMakeViewDefault)
        {
            return Add(strViewName, strCollViewFields, strQuery, iRowLimit, bPaged, bMakeViewDefault, SPViewCollection.SPViewType.Html, false);
        }

        /// <summary>Adds a view; its page name comes from the title.</summary>
        public SPView Add(string strViewName, StringCollection strCollViewFields, string strQuery, uint iRowLimit, bool bPaged, bool bMakeViewDefault, SPViewType type, bool bPersonalView)
        {
            _list.Store.Reload();
            var leaf = new string((strViewName ?? "View").Where(char.IsLetterOrDigit).ToArray());
            if (leaf.Length == 0) leaf = "View";
            var url = (_list.Store.IsLibrary ? "Forms/" : "") + leaf + ".aspx";
            int n = 0;
            while (_list.Store.Views.OfType<JObject>().Any(v => string.Equals((string)v["Url"], url, StringComparison.OrdinalIgnoreCase)))
                url = (_list.Store.IsLibrary ? "Forms/" : "") + leaf + (++n) + ".aspx";
            var fields = new JArray();
            if (strCollViewFields != null) foreach (var f in strCollViewFields) { var fld = _list.Fields.TryGet(f); fields.Add(fld == null ? f : fld.InternalName); }
            if (bMakeViewDefault) foreach (var v in _list.Store.Views.OfType<JObject>()) v["DefaultView"] = false;
            var json = new JObject
            {
                ["Id"] = Guid.NewGuid().ToString(), ["Title"] = strViewName, ["DefaultView"] = bMakeViewDefault, ["Url"] = url,
                ["ViewQuery"] = strQuery ?? "", ["ViewFields"] = fields, ["RowLimit"] = (int)iRowLimit, ["Paged"] = bPaged,
                ["Type"] = type == SPViewType.Html ? "HTML" : type.ToString().ToUpperInvariant(), ["Scope"] = 0, ["PersonalView"] = bPersonalView, ["Hidden"] = false
            };
            _list.Store.Views.Add(json);
            _list.Store.Save();
            return new SPView(_list, json);
        }

        public void Delete(Guid viewId)
        {
            _list.Store.Reload();
            var hit = _list.Store.Views.OfType<JObject>().FirstOrDefault(v => (string)v["Id"] == viewId.ToString());
            if (hit != null) { hit.Remove(); _list.Store.Save(); }
        }

        public IEnumerator<SPView> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        public enum SPViewType { Html = 0, Grid = 1, Calendar = 2, Recurrence = 3, Chart = 4, Gantt = 5 }
    }

    public struct SPContentTypeId
    {
        private readonly string _id;
        public SPContentTypeId(string id) { _id = id ?? ""; }
        public static readonly SPContentTypeId Empty = new SPContentTypeId("");
        public SPContentTypeId Parent { get { return _id.Length <= 4 ? Empty : new SPContentTypeId(_id.EndsWith("00", StringComparison.Ordinal) || _id.Length < 38 ? _id.Substring(0, Math.Max(2, _id.Length - 2)) : _id.Substring(0, _id.Length - 34)); } }
        public bool IsChildOf(SPContentTypeId id) { return _id.StartsWith(id._id, StringComparison.OrdinalIgnoreCase); }
        public override string ToString() { return _id; }
        public override bool Equals(object obj) { return obj is SPContentTypeId && string.Equals(((SPContentTypeId)obj)._id, _id, StringComparison.OrdinalIgnoreCase); }
        public override int GetHashCode() { return (_id ?? "").ToUpperInvariant().GetHashCode(); }
        public static bool operator ==(SPContentTypeId a, SPContentTypeId b) { return a.Equals(b); }
        public static bool operator !=(SPContentTypeId a, SPContentTypeId b) { return !a.Equals(b); }
    }

    public static class SPBuiltInContentTypeId
    {
        public static readonly SPContentTypeId System = new SPContentTypeId("0x");
        public static readonly SPContentTypeId Item = new SPContentTypeId("0x01");
        public static readonly SPContentTypeId Document = new SPContentTypeId("0x0101");
        public static readonly SPContentTypeId Folder = new SPContentTypeId("0x0120");
        public static readonly SPContentTypeId DocumentSet = new SPContentTypeId("0x0120D520");
    }

    /// <summary>A content type of a web or list; FieldRefs hold the internal names of its columns.</summary>
    public class SPContentType
    {
        internal SPContentTypeCollection Owner;
        internal JObject Json;
        private readonly SPContentType _parent;
        private readonly string _pendingName;

        internal SPContentType(SPContentTypeCollection owner, JObject json) { Owner = owner; Json = json; }

        public SPContentType(SPContentType parentContentType, SPContentTypeCollection parentCollection, string name)
        {
            _parent = parentContentType; Owner = parentCollection; _pendingName = name;
            Json = new JObject
            {
                ["Id"] = parentContentType.Id + "00" + Guid.NewGuid().ToString("N").ToUpperInvariant(), ["Name"] = name, ["Description"] = "",
                ["Group"] = "Custom Content Types", ["FieldRefs"] = parentContentType.Json["FieldRefs"] == null ? new JArray() : parentContentType.Json["FieldRefs"].DeepClone()
            };
        }

        public SPContentTypeId Id { get { return new SPContentTypeId((string)Json["Id"]); } }
        public string Name { get { return (string)Json["Name"]; } set { Json["Name"] = value; } }
        public string Description { get { return (string)Json["Description"]; } set { Json["Description"] = value; } }
        public string Group { get { return (string)Json["Group"]; } set { Json["Group"] = value; } }
        public bool Hidden { get { return (bool)(Json["Hidden"] ?? false); } set { Json["Hidden"] = value; } }
        public bool ReadOnly { get { return (bool)(Json["ReadOnly"] ?? false); } set { Json["ReadOnly"] = value; } }
        public bool Sealed { get { return (bool)(Json["Sealed"] ?? false); } set { Json["Sealed"] = value; } }
        public SPContentType Parent
        {
            get
            {
                if (_parent != null) return _parent;
                var pid = Id.Parent;
                var web = Owner.Web;
                return new SPContentTypeCollection(web, null).Cast<SPContentType>().FirstOrDefault(c => c.Id == pid);
            }
        }
        public SPFieldLinkCollection FieldLinks { get { return new SPFieldLinkCollection(this); } }
        public SPFieldCollection Fields { get { return Owner.List != null ? Owner.List.Fields : Owner.Web.Fields; } }
        public Workflow.SPWorkflowAssociationCollection WorkflowAssociations { get { return new Workflow.SPWorkflowAssociationCollection(); } }
        public SPList ParentList { get { return Owner.List; } }
        public SPWeb ParentWeb { get { return Owner.Web; } }
        public string DocumentTemplate { get { return (string)Json["DocumentTemplate"]; } set { Json["DocumentTemplate"] = value; } }
        public string SchemaXml { get { return new XElement("ContentType", new XAttribute("ID", Id.ToString()), new XAttribute("Name", Name)).ToString(); } }

        public void Update() { Owner.Replace(this); }
        public void Update(bool updateChildren) { Update(); }
        public void Update(bool updateChildren, bool throwOnSealedOrReadOnly) { Update(); }
        public void Delete() { Owner.Delete(Id); }
        public Workflow.SPWorkflowAssociation AddWorkflowAssociation(Workflow.SPWorkflowAssociation association) { return association; }
        public void UpdateWorkflowAssociation(Workflow.SPWorkflowAssociation association) { }
    }

    public class SPFieldLink
    {
        public SPFieldLink(SPField field) { Name = field.InternalName; Id = field.Id; DisplayName = field.Title; }
        internal SPFieldLink(string name) { Name = name; DisplayName = name; }
        public string Name { get; private set; }
        public Guid Id { get; private set; }
        public string DisplayName { get; set; }
        public bool Hidden { get; set; }
        public bool Required { get; set; }
        public bool ReadOnly { get; set; }
    }

    public class SPFieldLinkCollection : IEnumerable<SPFieldLink>
    {
        private readonly SPContentType _ct;
        internal SPFieldLinkCollection(SPContentType ct) { _ct = ct; }
        private JArray Refs { get { return (JArray)(_ct.Json["FieldRefs"] ?? (_ct.Json["FieldRefs"] = new JArray())); } }
        public int Count { get { return Refs.Count; } }
        public SPFieldLink this[string name] { get { return Refs.Any(r => string.Equals((string)r, name, StringComparison.OrdinalIgnoreCase)) ? new SPFieldLink(name) : null; } }
        public SPFieldLink this[Guid id] { get { var f = _ct.Fields.Cast<SPField>().FirstOrDefault(x => x.Id == id); return f == null ? null : this[f.InternalName]; } }
        public void Add(SPFieldLink fieldLink)
        {
            if (Refs.Any(r => string.Equals((string)r, fieldLink.Name, StringComparison.OrdinalIgnoreCase))) return;
            Refs.Add(fieldLink.Name);
        }
        public void Delete(string fieldName) { var hit = Refs.FirstOrDefault(r => string.Equals((string)r, fieldName, StringComparison.OrdinalIgnoreCase)); if (hit != null) hit.Remove(); }
        public IEnumerator<SPFieldLink> GetEnumerator() { return Refs.Select(r => new SPFieldLink((string)r)).ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The content types of a web or a list. Adding a web content type to a list copies it, with its columns.</summary>
    public class SPContentTypeCollection : IEnumerable<SPContentType>
    {
        internal readonly SPWeb Web;
        internal readonly SPList List;

        internal SPContentTypeCollection(SPWeb web, SPList list) { Web = web; List = list; }

        internal JArray Array
        {
            get
            {
                if (List != null) { List.Store.Reload(); return List.Store.ContentTypes; }
                Web.Store.Reload();
                return Web.Store.ContentTypes;
            }
        }

        private void Save() { if (List != null) List.Store.Save(); else Web.Store.Save(); }

        /// <summary>The web's content types, with the built-in ones that every web has.</summary>
        private List<SPContentType> All
        {
            get
            {
                var own = Array.OfType<JObject>().Select(j => new SPContentType(this, j)).ToList();
                if (List == null)
                {
                    foreach (var b in new[] { new[] { "0x01", "Item", "List Content Types" }, new[] { "0x0101", "Document", "Document Content Types" }, new[] { "0x0120", "Folder", "Folder Content Types" } })
                        if (!own.Any(c => c.Id.ToString() == b[0]))
                            own.Add(new SPContentType(this, new JObject { ["Id"] = b[0], ["Name"] = b[1], ["Description"] = "", ["Group"] = b[2], ["FieldRefs"] = new JArray("Title") }));
                }
                return own;
            }
        }

        public int Count { get { return All.Count; } }
        public SPContentType this[int index] { get { return All[index]; } }
        public SPContentType this[string name] { get { return All.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); } }
        public SPContentType this[SPContentTypeId id] { get { return All.FirstOrDefault(c => c.Id == id); } }
        public SPContentTypeId BestMatch(SPContentTypeId id) { var hit = All.Where(c => id.IsChildOf(c.Id) || c.Id.IsChildOf(id)).OrderByDescending(c => c.Id.ToString().Length).FirstOrDefault(); return hit == null ? SPContentTypeId.Empty : hit.Id; }

        public SPContentType Add(SPContentType contentType)
        {
            var arr = Array;
            if (All.Any(c => string.Equals(c.Name, contentType.Name, StringComparison.OrdinalIgnoreCase)))
                throw new SPException("A duplicate content type \"" + contentType.Name + "\" was found.");
            var json = (JObject)contentType.Json.DeepClone();
            if (List != null)
            {
                json["Id"] = contentType.Id + "00" + Guid.NewGuid().ToString("N").ToUpperInvariant();
                // the list gets the content type's columns it does not have yet
                var listFields = List.Fields;
                foreach (var name in ((JArray)(json["FieldRefs"] ?? new JArray())).Select(r => (string)r).ToList())
                {
                    if (listFields.TryGet(name) != null) continue;
                    var site = contentType.Owner.Web.Fields.TryGet(name);
                    if (site != null) listFields.AddFieldAsXml(site.SchemaXml);
                }
                arr = Array;
                List.Store.Json["ContentTypesEnabled"] = true;
            }
            arr.Add(json);
            Save();
            return new SPContentType(this, json);
        }

        internal void Replace(SPContentType ct)
        {
            var arr = Array;
            var hit = arr.OfType<JObject>().FirstOrDefault(c => (string)c["Id"] == (string)ct.Json["Id"]);
            if (hit != null) hit.Replace(ct.Json);
            else if (List == null) arr.Add(ct.Json);
            Save();
        }

        public void Delete(SPContentTypeId id)
        {
            var arr = Array;
            var hit = arr.OfType<JObject>().FirstOrDefault(c => (string)c["Id"] == id.ToString());
            if (hit != null) { hit.Remove(); Save(); }
        }

        public IEnumerator<SPContentType> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
