// Stand-in for SharePoint's client library (CSOM): Utilities, WebParts and Taxonomy parts over the site store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client.Utilities
{
    public static class Utility
    {
        /// <summary>Adds a discussion (a folder item with a subject) to a discussion board.</summary>
        public static ListItem CreateNewDiscussion(ClientRuntimeContext context, List list, string title)
        {
            var item = list.AddItem(new ListItemCreationInformation { UnderlyingObjectType = FileSystemObjectType.Folder, LeafName = LeafOf(title) });
            item["Title"] = title;
            return item;
        }

        public static ListItem CreateNewDiscussionReply(ClientRuntimeContext context, ListItem parent)
        {
            var info = new ListItemCreationInformation();
            var item = parent.ParentList.AddItem(info);
            return item;
        }

        private static string LeafOf(string title)
        {
            var leaf = new string((title ?? "Discussion").Where(c => !"\\/:*?\"<>|#%".Contains(c)).ToArray()).Trim();
            return leaf == "" ? "Discussion" : leaf;
        }

        /// <summary>Finds a site user or group by login, name or e-mail.</summary>
        public static ClientResult<PrincipalInfo> ResolvePrincipal(ClientRuntimeContext context, Web web, string input, PrincipalType scopes, PrincipalSource sources, UserCollection usersContainer, bool inputIsEmailOnly)
        {
            var result = new ClientResult<PrincipalInfo>();
            context.Enqueue(() =>
            {
                var site = web.Store().Site;
                var p = Find(site, input);
                result.Value = p == null ? null : PrincipalInfo.From(p);
            });
            return result;
        }

        public static ClientResult<IList<PrincipalInfo>> SearchPrincipals(ClientRuntimeContext context, Web web, string input, PrincipalType scopes, PrincipalSource sources, UserCollection usersContainer, int maxCount)
        {
            var result = new ClientResult<IList<PrincipalInfo>>();
            context.Enqueue(() =>
            {
                var site = web.Store().Site;
                result.Value = site.Users.OfType<JObject>().Concat(site.Groups.OfType<JObject>())
                    .Where(p => Contains(p, "LoginName", input) || Contains(p, "Title", input) || Contains(p, "Email", input))
                    .Take(maxCount <= 0 ? int.MaxValue : maxCount).Select(PrincipalInfo.From).ToList();
            });
            return result;
        }

        private static bool Contains(JObject p, string key, string text)
        {
            var v = (string)p[key];
            return v != null && v.IndexOf(text ?? "", StringComparison.OrdinalIgnoreCase) >= 0;
        }

        private static JObject Find(StoreSite site, string input)
        {
            return site.UserByLogin(input) ?? site.GroupByName(input)
                ?? site.Users.OfType<JObject>().FirstOrDefault(u => string.Equals((string)u["Title"], input, StringComparison.OrdinalIgnoreCase));
        }

        public static ClientResult<string> GetCurrentUserEmailAddresses(ClientRuntimeContext context)
        {
            var result = new ClientResult<string>();
            context.Enqueue(() => result.Value = (string)context.CurrentUser(context.OpenWeb().Site)["Email"]);
            return result;
        }
    }

    public class PrincipalInfo : ClientValueObject
    {
        public int PrincipalId { get; set; }
        public string LoginName { get; set; }
        public string DisplayName { get; set; }
        public string Email { get; set; }
        public string Department { get; set; }
        public string JobTitle { get; set; }
        public PrincipalType PrincipalType { get; set; }

        internal static PrincipalInfo From(JObject p)
        {
            bool group = p["Users"] != null;
            return new PrincipalInfo
            {
                PrincipalId = (int)p["Id"], LoginName = group ? (string)p["Title"] : (string)p["LoginName"], DisplayName = (string)p["Title"],
                Email = (string)p["Email"] ?? "", PrincipalType = group ? PrincipalType.SharePointGroup : PrincipalType.User
            };
        }
    }
}

namespace Microsoft.SharePoint.Client.WebParts
{
    public enum PersonalizationScope { User = 0, Shared = 1 }

    /// <summary>Web parts of a page; kept with the page's list item (WebParts array in the item JSON).</summary>
    public class LimitedWebPartManager : ClientObject
    {
        private readonly File _page;
        private WebPartDefinitionCollection _parts;

        internal LimitedWebPartManager(ClientRuntimeContext ctx, File page, PersonalizationScope scope) : base(ctx) { _page = page; Values["Scope"] = scope; Loaded = true; }

        internal override void Refresh() { Page(out _); }

        internal JArray Page(out StoreList list)
        {
            var url = _page.Url();
            list = SiteStore.ListContaining(Context.Host, url);
            var item = list == null ? null : list.ItemByUrl(url);
            if (item == null) throw ServerException.NotFound("File Not Found.");
            return (JArray)(item["WebParts"] ?? (item["WebParts"] = new JArray()));
        }

        public PersonalizationScope Scope { get { return Get<PersonalizationScope>("Scope"); } }
        public WebPartDefinitionCollection WebParts { get { return _parts ?? (_parts = new WebPartDefinitionCollection(Context, this)); } }

        public WebPartDefinition ImportWebPart(string webPartXml)
        {
            var id = Guid.NewGuid();
            var def = new WebPartDefinition(Context, this, id);
            Context.Enqueue(() =>
            {
                StoreList list;
                var parts = Page(out list);
                var x = XElement.Parse(webPartXml);
                var title = x.Descendants().FirstOrDefault(e => e.Name.LocalName == "Title" || ((string)e.Attribute("name")) == "Title");
                parts.Add(new JObject { ["Id"] = id.ToString(), ["Title"] = title == null ? "" : title.Value, ["Xml"] = webPartXml, ["ZoneId"] = "", ["ZoneIndex"] = 0, ["IsClosed"] = false, ["Hidden"] = false, ["Added"] = false });
                list.Save();
            });
            return def;
        }
    }

    public class WebPartDefinitionCollection : ClientObjectCollection<WebPartDefinition>
    {
        private readonly LimitedWebPartManager _manager;
        internal WebPartDefinitionCollection(ClientRuntimeContext ctx, LimitedWebPartManager manager) : base(ctx) { _manager = manager; }
        protected override IEnumerable<WebPartDefinition> Fetch()
        {
            StoreList list;
            return _manager.Page(out list).OfType<JObject>().Where(p => (bool)(p["Added"] ?? true)).Select(p => new WebPartDefinition(Context, _manager, Guid.Parse((string)p["Id"]))).ToList();
        }
        public WebPartDefinition GetById(Guid id) { return new WebPartDefinition(Context, _manager, id); }
        public WebPartDefinition GetByControlId(string controlId) { return this.FirstOrDefault(d => d.Id.ToString() == controlId); }
    }

    public class WebPartDefinition : ClientObject
    {
        private readonly LimitedWebPartManager _manager;
        private readonly Guid _id;
        internal WebPartDefinition(ClientRuntimeContext ctx, LimitedWebPartManager manager, Guid id) : base(ctx) { _manager = manager; _id = id; }

        internal JObject Json(out StoreList list)
        {
            var j = _manager.Page(out list).OfType<JObject>().FirstOrDefault(p => Guid.Parse((string)p["Id"]) == _id);
            if (j == null) throw ServerException.Argument("The web part does not exist.");
            return j;
        }

        internal override void Refresh()
        {
            StoreList list;
            var j = Json(out list);
            SetLoaded(new Dictionary<string, object> { { "Id", _id }, { "ZoneId", (string)j["ZoneId"] ?? "" } });
            WebPart = new WebPart(Context, j);
        }

        public Guid Id { get { return _id; } }
        public string ZoneId { get { return Get<string>("ZoneId"); } }
        public WebPart WebPart { get { EnsureLoaded(); return _webPart; } private set { _webPart = value; } }
        private WebPart _webPart;

        private void Change(Action<JObject> change)
        {
            Context.Enqueue(() => { StoreList list; var j = Json(out list); change(j); list.Save(); });
        }

        public void CloseWebPart() { Change(j => j["IsClosed"] = true); }
        public void OpenWebPart() { Change(j => j["IsClosed"] = false); }
        public void DeleteWebPart() { Change(j => j.Remove()); }
        public void MoveWebPartTo(string zoneID, int zoneIndex) { Change(j => { j["ZoneId"] = zoneID; j["ZoneIndex"] = zoneIndex; }); }
        public void SaveWebPartChanges()
        {
            var part = _webPart;
            Change(j => { if (part != null) { j["Title"] = part.Title; j["Hidden"] = part.Hidden; } });
        }
    }

    public class WebPart : ClientObject
    {
        internal WebPart(ClientRuntimeContext ctx, JObject j) : base(ctx)
        {
            Values["Title"] = (string)j["Title"]; Values["ZoneIndex"] = (int)(j["ZoneIndex"] ?? 0); Values["IsClosed"] = (bool)(j["IsClosed"] ?? false);
            Values["Hidden"] = (bool)(j["Hidden"] ?? false); Values["TitleUrl"] = (string)j["TitleUrl"] ?? ""; Values["Subtitle"] = "";
            Loaded = true;
        }
        internal override void Refresh() { }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public int ZoneIndex { get { return Get<int>("ZoneIndex"); } }
        public bool IsClosed { get { return Get<bool>("IsClosed"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public string TitleUrl { get { return Get<string>("TitleUrl"); } set { Set("TitleUrl", value); } }
        public string Subtitle { get { return Get<string>("Subtitle"); } }
        public PropertyValues Properties { get { return null; } }
    }
}

namespace Microsoft.SharePoint.Client.Taxonomy
{
    public class TaxonomyFieldValue : ClientValueObject
    {
        public string Label { get; set; }
        public string TermGuid { get; set; }
        public int WssId { get; set; } = -1;
        public override string ToString() { return WssId + ";#" + Label + "|" + TermGuid; }
    }

    public class TaxonomyFieldValueCollection : List<TaxonomyFieldValue>
    {
        public TaxonomyFieldValueCollection(ClientRuntimeContext context, string fieldValue, Field creatingField)
        {
            PopulateFromLabelGuidPairs(fieldValue);
        }

        public void PopulateFromLabelGuidPairs(string text)
        {
            Clear();
            foreach (var pair in (text ?? "").Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries))
            {
                var bar = pair.LastIndexOf('|');
                if (bar > 0) Add(new TaxonomyFieldValue { Label = pair.Substring(0, bar), TermGuid = pair.Substring(bar + 1) });
            }
        }
    }

    public class TaxonomyField : FieldLookup
    {
        internal TaxonomyField(ClientRuntimeContext ctx) : base(ctx) { }

        private string Property(string name)
        {
            var x = XElement.Parse(SchemaXml ?? "<Field />");
            var p = x.Descendants().Where(e => e.Name.LocalName == "Property")
                .FirstOrDefault(e => e.Elements().Any(n => n.Name.LocalName == "Name" && n.Value == name));
            var v = p == null ? null : p.Elements().FirstOrDefault(n => n.Name.LocalName == "Value");
            return v == null ? null : v.Value;
        }

        public Guid SspId { get { Guid g; return Guid.TryParse(Property("SspId"), out g) ? g : Guid.Empty; } set { } }
        public Guid TermSetId { get { Guid g; return Guid.TryParse(Property("TermSetId"), out g) ? g : Guid.Empty; } set { } }
        public Guid AnchorId { get { Guid g; return Guid.TryParse(Property("AnchorId"), out g) ? g : Guid.Empty; } set { } }
        public bool Open { get { return string.Equals(Property("Open"), "true", StringComparison.OrdinalIgnoreCase); } set { } }
        public bool IsKeyword { get { return string.Equals(Property("IsKeyword"), "true", StringComparison.OrdinalIgnoreCase); } set { } }
        public string TextField { get { return Property("TextField"); } }

        public void SetFieldValueByValue(ListItem item, TaxonomyFieldValue taxValue) { item[InternalName] = taxValue; }
        public void SetFieldValueByValueCollection(ListItem item, TaxonomyFieldValueCollection taxValueCollection)
        {
            item[InternalName] = string.Join(";#", taxValueCollection.Select(v => v.Label + "|" + v.TermGuid));
        }
        public void SetFieldValueByTerm(ListItem item, Term term, int lcid)
        {
            item[InternalName] = new TaxonomyFieldValue { Label = term.Name, TermGuid = term.Id.ToString(), WssId = -1 };
        }
        public ClientResult<string> GetValidatedString(TaxonomyFieldValue value) { return new ClientResult<string>(value == null ? "" : "-1;#" + value.Label + "|" + value.TermGuid); }
    }

    /// <summary>The term store of the stand-in: kept in the site collection's _site.json (TermStores array).</summary>
    public class TaxonomySession : ClientObject
    {
        private TermStoreCollection _stores;
        internal TaxonomySession(ClientRuntimeContext ctx) : base(ctx) { Loaded = true; }
        internal override void Refresh() { }

        public static TaxonomySession GetTaxonomySession(ClientRuntimeContext context) { return new TaxonomySession(context); }

        public TermStoreCollection TermStores { get { return _stores ?? (_stores = new TermStoreCollection(Context)); } }
        public TermStore GetDefaultSiteCollectionTermStore() { return new TermStore(Context, null); }
        public TermStore GetDefaultKeywordsTermStore() { return new TermStore(Context, null); }
    }

    internal static class TermData
    {
        internal static JArray Stores(StoreSite site)
        {
            var stores = (JArray)site.Json["TermStores"];
            if (stores == null)
            {
                stores = new JArray(new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Managed Metadata Service", ["Groups"] = new JArray() });
                site.Json["TermStores"] = stores;
                site.Save();
            }
            return stores;
        }

        internal static IEnumerable<JObject> AllTerms(JObject termSetOrTerm)
        {
            foreach (var t in ((JArray)(termSetOrTerm["Terms"] ?? new JArray())).OfType<JObject>())
            {
                yield return t;
                foreach (var c in AllTerms(t)) yield return c;
            }
        }
    }

    public class TermStore : ClientObject
    {
        private readonly Guid? _id;
        internal TermStore(ClientRuntimeContext ctx, Guid? id) : base(ctx) { _id = id; }

        internal JObject Json(out StoreSite site)
        {
            site = Context.OpenWeb().Site;
            var stores = TermData.Stores(site);
            var j = _id == null ? stores.OfType<JObject>().First() : stores.OfType<JObject>().FirstOrDefault(s => Guid.Parse((string)s["Id"]) == _id.Value);
            if (j == null) throw ServerException.Argument("The term store does not exist.");
            return j;
        }

        internal override void Refresh()
        {
            StoreSite site;
            var j = Json(out site);
            SetLoaded(new Dictionary<string, object> { { "Id", Guid.Parse((string)j["Id"]) }, { "Name", (string)j["Name"] }, { "DefaultLanguage", 1033 }, { "IsOnline", true } });
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Name { get { return Get<string>("Name"); } }
        public int DefaultLanguage { get { return Get<int>("DefaultLanguage"); } }
        public bool IsOnline { get { return Get<bool>("IsOnline"); } }
        public TermGroupCollection Groups { get { return new TermGroupCollection(Context, this); } }

        /// <summary>The term set named "Keywords" of this store (made on first use).</summary>
        public TermSet KeywordsTermSet
        {
            get
            {
                StoreSite site;
                var j = Json(out site);
                var sets = ((JArray)j["Groups"]).OfType<JObject>().SelectMany(g => ((JArray)g["TermSets"]).OfType<JObject>());
                var kw = sets.FirstOrDefault(t => (string)t["Name"] == "Keywords");
                if (kw == null)
                {
                    var group = new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "System", ["TermSets"] = new JArray() };
                    kw = new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Keywords", ["Terms"] = new JArray() };
                    ((JArray)group["TermSets"]).Add(kw);
                    ((JArray)j["Groups"]).Add(group);
                    site.Save();
                }
                return new TermSet(Context, this, Guid.Parse((string)kw["Id"]));
            }
        }

        public TermSet GetTermSet(Guid termSetId) { return new TermSet(Context, this, termSetId); }
        public Term GetTerm(Guid termId) { return new Term(Context, this, termId); }
        public void CommitAll() { }

        public TermGroup CreateGroup(string name, Guid id)
        {
            var g = new TermGroup(Context, this, id);
            Context.Enqueue(() =>
            {
                StoreSite site; var j = Json(out site);
                ((JArray)j["Groups"]).Add(new JObject { ["Id"] = id.ToString(), ["Name"] = name, ["TermSets"] = new JArray() });
                site.Save();
            });
            return g;
        }
    }

    public class TermStoreCollection : ClientObjectCollection<TermStore>
    {
        internal TermStoreCollection(ClientRuntimeContext ctx) : base(ctx) { }
        protected override IEnumerable<TermStore> Fetch()
        {
            var site = Context.OpenWeb().Site;
            return TermData.Stores(site).OfType<JObject>().Select(s => { var t = new TermStore(Context, Guid.Parse((string)s["Id"])); t.Refresh(); return t; }).ToList();
        }
        public TermStore GetById(Guid id) { return new TermStore(Context, id); }
        public TermStore GetByName(string name) { return this.FirstOrDefault(s => s.Name == name); }
    }

    public class TermGroup : ClientObject
    {
        private readonly TermStore _store; private readonly Guid _id;
        internal TermGroup(ClientRuntimeContext ctx, TermStore store, Guid id) : base(ctx) { _store = store; _id = id; }
        internal JObject Json(out StoreSite site)
        {
            var s = _store.Json(out site);
            var j = ((JArray)s["Groups"]).OfType<JObject>().FirstOrDefault(g => Guid.Parse((string)g["Id"]) == _id);
            if (j == null) throw ServerException.Argument("The term group does not exist.");
            return j;
        }
        internal override void Refresh() { StoreSite site; var j = Json(out site); SetLoaded(new Dictionary<string, object> { { "Id", _id }, { "Name", (string)j["Name"] } }); }
        public Guid Id { get { return _id; } }
        public string Name { get { return Get<string>("Name"); } }
        public TermSetCollection TermSets { get { return new TermSetCollection(Context, _store, this); } }
        public TermSet CreateTermSet(string name, Guid newTermSetId, int lcid)
        {
            var ts = new TermSet(Context, _store, newTermSetId);
            Context.Enqueue(() =>
            {
                StoreSite site; var g = Json(out site);
                ((JArray)g["TermSets"]).Add(new JObject { ["Id"] = newTermSetId.ToString(), ["Name"] = name, ["Terms"] = new JArray() });
                site.Save();
            });
            return ts;
        }
    }

    public class TermGroupCollection : ClientObjectCollection<TermGroup>
    {
        private readonly TermStore _store;
        internal TermGroupCollection(ClientRuntimeContext ctx, TermStore store) : base(ctx) { _store = store; }
        protected override IEnumerable<TermGroup> Fetch()
        {
            StoreSite site; var s = _store.Json(out site);
            return ((JArray)s["Groups"]).OfType<JObject>().Select(g => { var t = new TermGroup(Context, _store, Guid.Parse((string)g["Id"])); t.Refresh(); return t; }).ToList();
        }
        public TermGroup GetByName(string name) { return this.FirstOrDefault(g => string.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase)); }
    }

    public abstract class TaxonomyItem : ClientObject
    {
        internal readonly TermStore Store; internal readonly Guid ItemId;
        internal TaxonomyItem(ClientRuntimeContext ctx, TermStore store, Guid id) : base(ctx) { Store = store; ItemId = id; }
        public Guid Id { get { return ItemId; } }
        public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
        public TermStore TermStore { get { return Store; } }

        internal JObject TermSetJson(out StoreSite site)
        {
            var s = Store.Json(out site);
            var j = ((JArray)s["Groups"]).OfType<JObject>().SelectMany(g => ((JArray)g["TermSets"]).OfType<JObject>()).FirstOrDefault(t => Guid.Parse((string)t["Id"]) == ItemId);
            if (j == null) throw ServerException.Argument("The term set does not exist.");
            return j;
        }

        internal JObject TermJson(out StoreSite site)
        {
            var s = Store.Json(out site);
            var j = ((JArray)s["Groups"]).OfType<JObject>().SelectMany(g => ((JArray)g["TermSets"]).OfType<JObject>()).SelectMany(TermData.AllTerms).FirstOrDefault(t => Guid.Parse((string)t["Id"]) == ItemId);
            if (j == null) throw ServerException.Argument("The term does not exist.");
            return j;
        }
    }

    public abstract class TermSetItem : TaxonomyItem
    {
        internal TermSetItem(ClientRuntimeContext ctx, TermStore store, Guid id) : base(ctx, store, id) { }
        internal abstract JObject Json(out StoreSite site);
        public TermCollection Terms { get { return new TermCollection(Context, this); } }

        public Term CreateTerm(string name, int lcid, Guid newTermId)
        {
            var term = new Term(Context, Store, newTermId);
            Context.Enqueue(() =>
            {
                StoreSite site; var j = Json(out site);
                var terms = (JArray)(j["Terms"] ?? (j["Terms"] = new JArray()));
                if (terms.OfType<JObject>().Any(t => string.Equals((string)t["Name"], name, StringComparison.OrdinalIgnoreCase)))
                    throw ServerException.Argument("There is already a term with the same default label and parent term.");
                terms.Add(new JObject { ["Id"] = newTermId.ToString(), ["Name"] = name, ["Labels"] = new JArray(name), ["Terms"] = new JArray() });
                site.Save();
            });
            return term;
        }
    }

    public class TermSet : TermSetItem
    {
        internal TermSet(ClientRuntimeContext ctx, TermStore store, Guid id) : base(ctx, store, id) { }
        internal override JObject Json(out StoreSite site) { return TermSetJson(out site); }
        internal override void Refresh() { StoreSite site; var j = Json(out site); SetLoaded(new Dictionary<string, object> { { "Name", (string)j["Name"] }, { "IsOpenForTermCreation", (bool)(j["IsOpenForTermCreation"] ?? true) } }); }
        public bool IsOpenForTermCreation { get { var v = Get<object>("IsOpenForTermCreation"); return v == null || Convert.ToBoolean(v); } set { Set("IsOpenForTermCreation", value); } }
        public Term GetTerm(Guid termId) { return new Term(Context, Store, termId); }
        public TermCollection GetAllTerms() { return new TermCollection(Context, this) { All = true }; }
        public TermCollection GetTerms(LabelMatchInformation labelMatchInformation)
        {
            return new TermCollection(Context, this) { All = true, Label = labelMatchInformation.TermLabel, Exact = labelMatchInformation.StringMatchOption == StringMatchOption.ExactMatch };
        }
    }

    public class TermSetCollection : ClientObjectCollection<TermSet>
    {
        private readonly TermStore _store; private readonly TermGroup _group;
        internal TermSetCollection(ClientRuntimeContext ctx, TermStore store, TermGroup group) : base(ctx) { _store = store; _group = group; }
        protected override IEnumerable<TermSet> Fetch()
        {
            StoreSite site; var g = _group.Json(out site);
            return ((JArray)g["TermSets"]).OfType<JObject>().Select(t => { var s = new TermSet(Context, _store, Guid.Parse((string)t["Id"])); s.Refresh(); return s; }).ToList();
        }
        public TermSet GetByName(string name) { return this.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); }
        public TermSet GetById(Guid id) { return new TermSet(Context, _store, id); }
    }

    public class Term : TermSetItem
    {
        internal Term(ClientRuntimeContext ctx, TermStore store, Guid id) : base(ctx, store, id) { }
        internal override JObject Json(out StoreSite site) { return TermJson(out site); }
        internal override void Refresh()
        {
            StoreSite site; var j = Json(out site);
            var path = new List<string>();
            for (JToken t = j; t != null; t = t.Parent)
            {
                var o = t as JObject;
                if (o != null && o["Name"] != null && o["Labels"] != null) path.Insert(0, (string)o["Name"]);
            }
            SetLoaded(new Dictionary<string, object> { { "Name", (string)j["Name"] }, { "PathOfTerm", string.Join(";", path) }, { "IsDeprecated", false } });
        }
        public string PathOfTerm { get { return Get<string>("PathOfTerm"); } }
        public bool IsDeprecated { get { return Get<bool>("IsDeprecated"); } }
        public LabelCollection Labels { get { return new LabelCollection(Context, this); } }
        public Label CreateLabel(string labelName, int lcid, bool isDefault)
        {
            var label = new Label(Context, labelName, isDefault);
            Context.Enqueue(() => { StoreSite site; var j = Json(out site); ((JArray)(j["Labels"] ?? (j["Labels"] = new JArray()))).Add(labelName); site.Save(); });
            return label;
        }
        public ClientResult<string> GetDefaultLabel(int lcid) { return new ClientResult<string>(Name); }
    }

    public class TermCollection : ClientObjectCollection<Term>
    {
        private readonly TermSetItem _owner;
        internal bool All; internal string Label; internal bool Exact;
        internal TermCollection(ClientRuntimeContext ctx, TermSetItem owner) : base(ctx) { _owner = owner; }
        protected override IEnumerable<Term> Fetch()
        {
            StoreSite site; var j = _owner.Json(out site);
            IEnumerable<JObject> terms = All ? TermData.AllTerms(j) : ((JArray)(j["Terms"] ?? new JArray())).OfType<JObject>();
            if (Label != null)
                terms = terms.Where(t => ((JArray)(t["Labels"] ?? new JArray())).Select(l => (string)l)
                    .Any(l => Exact ? string.Equals(l, Label, StringComparison.OrdinalIgnoreCase) : l.StartsWith(Label, StringComparison.OrdinalIgnoreCase)));
            return terms.Select(t => { var term = new Term(Context, _owner.Store, Guid.Parse((string)t["Id"])); term.Refresh(); return term; }).ToList();
        }
        public Term GetByName(string name) { return this.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)); }
        public Term GetById(Guid id) { return new Term(Context, _owner.Store, id); }
    }

    public class Label : ClientObject
    {
        internal Label(ClientRuntimeContext ctx, string value, bool isDefault) : base(ctx) { Values["Value"] = value; Values["IsDefaultForLanguage"] = isDefault; Values["Language"] = 1033; Loaded = true; }
        internal override void Refresh() { }
        public string Value { get { return Get<string>("Value"); } set { Set("Value", value); } }
        public bool IsDefaultForLanguage { get { return Get<bool>("IsDefaultForLanguage"); } }
        public int Language { get { return Get<int>("Language"); } }
    }

    public class LabelCollection : ClientObjectCollection<Label>
    {
        private readonly Term _term;
        internal LabelCollection(ClientRuntimeContext ctx, Term term) : base(ctx) { _term = term; }
        protected override IEnumerable<Label> Fetch()
        {
            StoreSite site; var j = _term.Json(out site);
            return ((JArray)(j["Labels"] ?? new JArray())).Select((l, i) => new Label(Context, (string)l, i == 0)).ToList();
        }
    }

    public enum StringMatchOption { StartsWith = 0, ExactMatch = 1 }

    public class LabelMatchInformation : ClientValueObject
    {
        public LabelMatchInformation(ClientRuntimeContext context) { Lcid = 1033; }
        public string TermLabel { get; set; }
        public int Lcid { get; set; }
        public StringMatchOption StringMatchOption { get; set; }
        public int ResultCollectionSize { get; set; }
        public bool TrimUnavailable { get; set; }
        public bool DefaultLabelOnly { get; set; }
    }
}
