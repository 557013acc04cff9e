// Stand-in for SharePoint's managed metadata (Microsoft.SharePoint.Taxonomy): term stores, term sets and terms kept
// in the site collection's _site.json (TermStores array, the same layout as the client stand-in), and the taxonomy
// column that stores {Label, TermGuid, WssId} item values.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Taxonomy
{
    public class TaxonomyFieldValue
    {
        public TaxonomyFieldValue() { }
        public TaxonomyFieldValue(string fieldValue) { PopulateFromLabelGuidPair(fieldValue); }
        public TaxonomyFieldValue(SPField field) { }
        public string Label { get; set; }
        public string TermGuid { get; set; }
        public int WssId { get; set; } = -1;
        public void PopulateFromLabelGuidPair(string labelGuidPair)
        {
            if (string.IsNullOrEmpty(labelGuidPair)) return;
            var v = labelGuidPair;
            int hash = v.IndexOf(";#", StringComparison.Ordinal);
            if (hash >= 0) { int id; if (int.TryParse(v.Substring(0, hash), out id)) WssId = id; v = v.Substring(hash + 2); }
            int bar = v.LastIndexOf('|');
            if (bar >= 0) { Label = v.Substring(0, bar); TermGuid = v.Substring(bar + 1); } else Label = v;
        }
        public override string ToString() { return WssId + ";#" + Label + "|" + TermGuid; }
    }

    public class TaxonomyFieldValueCollection : List<TaxonomyFieldValue>
    {
        public TaxonomyFieldValueCollection(SPField field) { }
        public TaxonomyFieldValueCollection(string fieldValue) { }
    }

    /// <summary>A managed metadata column.</summary>
    public class TaxonomyField : SPFieldLookup
    {
        internal TaxonomyField(SPFieldCollection owner, XElement schema) : base(owner, schema) { }

        private string Prop(string name)
        {
            var p = Schema.Descendants("Property").FirstOrDefault(x => (string)x.Element("Name") == name);
            return p == null ? (string)Schema.Attribute(name) : (string)p.Element("Value");
        }

        public Guid SspId { get { var s = Prop("SspId"); return string.IsNullOrEmpty(s) ? Guid.Empty : new Guid(s); } set { Schema.SetAttributeValue("SspId", value.ToString()); } }
        public Guid TermSetId { get { var s = Prop("TermSetId"); return string.IsNullOrEmpty(s) ? Guid.Empty : new Guid(s); } set { Schema.SetAttributeValue("TermSetId", value.ToString()); } }
        public Guid AnchorId { get { var s = Prop("AnchorId"); return string.IsNullOrEmpty(s) ? Guid.Empty : new Guid(s); } set { Schema.SetAttributeValue("AnchorId", value.ToString()); } }
        public new bool AllowMultipleValues { get { return TypeAsString == "TaxonomyFieldTypeMulti"; } }
        public bool Open { get; set; }

        public void SetFieldValue(SPListItem item, Term term) { SetFieldValue(item, term, 1033); }
        public void SetFieldValue(SPListItem item, Term term, int lcid)
        {
            item[InternalName] = new TaxonomyFieldValue { Label = term.Name, TermGuid = term.Id.ToString(), WssId = -1 };
        }
        public void SetFieldValue(SPListItem item, TaxonomyFieldValue taxValue) { item[InternalName] = taxValue; }
        public void SetFieldValue(SPListItem item, IEnumerable<Term> terms) { var t = terms.FirstOrDefault(); if (t != null) SetFieldValue(item, t); }
        public void SetFieldValue(SPListItem item, TaxonomyFieldValueCollection taxValueCollection) { var t = taxValueCollection.FirstOrDefault(); if (t != null) item[InternalName] = t; }

        /// <summary>The hidden-list ids of a term: the stand-in keeps no TaxonomyHiddenList, so none.</summary>
        public static int[] GetWssIdsOfTerm(SPSite site, Guid termStoreId, Guid termSetId, Guid termId, bool includeDescendants, int limit) { return new int[0]; }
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

    public class TaxonomySession
    {
        internal readonly SPSite Site;
        public TaxonomySession(SPSite site) { Site = site; }
        public TaxonomySession(SPSite site, bool updateCache) : this(site) { }
        internal StoreSite StoreSite { get { return Site.RootWeb.Store.Site; } }
        public TermStoreCollection TermStores { get { return new TermStoreCollection(this); } }
        public TermStore DefaultSiteCollectionTermStore { get { return TermStores[0]; } }
        public TermStore DefaultKeywordsTermStore { get { return TermStores[0]; } }
        public TermCollection GetTerms(string termLabel, bool trimUnavailable) { return new TermCollection(TermStores.SelectMany(s => s.AllTermSets.SelectMany(ts => ts.GetAllTerms())).Where(t => string.Equals(t.Name, termLabel, StringComparison.OrdinalIgnoreCase))); }
        public Term GetTerm(Guid id) { return TermStores.Select(s => s.GetTerm(id)).FirstOrDefault(t => t != null); }
    }

    public class TermStoreCollection : IEnumerable<TermStore>
    {
        private readonly TaxonomySession _session;
        internal TermStoreCollection(TaxonomySession session) { _session = session; }
        private List<TermStore> All { get { return TermData.Stores(_session.StoreSite).OfType<JObject>().Select(j => new TermStore(_session, j)).ToList(); } }
        public int Count { get { return All.Count; } }
        public TermStore this[int index] { get { return All[index]; } }
        public TermStore this[string name] { get { return All.FirstOrDefault(s => s.Name == name); } }
        public TermStore this[Guid id] { get { return All.FirstOrDefault(s => s.Id == id); } }
        public IEnumerator<TermStore> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class TermStore
    {
        internal readonly TaxonomySession Session;
        internal readonly JObject Json;
        internal TermStore(TaxonomySession session, JObject json) { Session = session; Json = json; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public string Name { get { return (string)Json["Name"]; } }
        public int DefaultLanguage { get { return 1033; } }
        public int WorkingLanguage { get; set; } = 1033;
        public GroupCollection Groups { get { return new GroupCollection(((JArray)Json["Groups"]).OfType<JObject>().Select(g => new Group(this, g))); } }
        internal IEnumerable<TermSet> AllTermSets { get { return Groups.SelectMany(g => g.TermSets); } }
        public TermSet GetTermSet(Guid termSetId) { return AllTermSets.FirstOrDefault(t => t.Id == termSetId); }
        public TermSetCollection GetTermSets(string termSetName, int lcid) { return new TermSetCollection(AllTermSets.Where(t => string.Equals(t.Name, termSetName, StringComparison.OrdinalIgnoreCase))); }
        public Term GetTerm(Guid termId) { return AllTermSets.SelectMany(s => s.GetAllTerms()).FirstOrDefault(t => t.Id == termId); }
        public TermCollection GetTerms(string termLabel, bool trimUnavailable) { return new TermCollection(AllTermSets.SelectMany(s => s.GetAllTerms()).Where(t => string.Equals(t.Name, termLabel, StringComparison.OrdinalIgnoreCase))); }
        public Group CreateGroup(string name)
        {
            var g = new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = name, ["TermSets"] = new JArray() };
            ((JArray)Json["Groups"]).Add(g);
            return new Group(this, g);
        }
        public void CommitAll() { Session.StoreSite.Save(); }
        public void FlushCache() { }
        public void RollbackAll() { }
    }

    public class Group
    {
        internal readonly TermStore Store;
        internal readonly JObject Json;
        internal Group(TermStore store, JObject json) { Store = store; Json = json; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public string Name { get { return (string)Json["Name"]; } }
        public TermSetCollection TermSets { get { return new TermSetCollection(((JArray)Json["TermSets"]).OfType<JObject>().Select(t => new TermSet(this, t))); } }
        public TermSet CreateTermSet(string name)
        {
            var t = new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = name, ["Terms"] = new JArray() };
            ((JArray)Json["TermSets"]).Add(t);
            return new TermSet(this, t);
        }
    }

    public class GroupCollection : List<Group>
    {
        internal GroupCollection(IEnumerable<Group> g) : base(g) { }
        public Group this[string name] { get { return this.FirstOrDefault(g => g.Name == name); } }
    }

    public abstract class TermSetItem
    {
        internal readonly JObject Json;
        internal TermSetItem(JObject json) { Json = json; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public string Name { get { return (string)Json["Name"]; } set { Json["Name"] = value; } }
        public TermCollection Terms { get { return new TermCollection(((JArray)(Json["Terms"] ?? (Json["Terms"] = new JArray()))).OfType<JObject>().Select(t => new Term(TermSetOf, t))); } }
        internal abstract TermSet TermSetOf { get; }
        public Term CreateTerm(string name, int lcid) { return CreateTerm(name, lcid, Guid.NewGuid()); }
        public Term CreateTerm(string name, int lcid, Guid newTermId)
        {
            var t = new JObject { ["Id"] = newTermId.ToString(), ["Name"] = name, ["Terms"] = new JArray() };
            ((JArray)(Json["Terms"] ?? (Json["Terms"] = new JArray()))).Add(t);
            return new Term(TermSetOf, t);
        }
    }

    public class TermSet : TermSetItem
    {
        internal readonly Group GroupOf;
        internal TermSet(Group group, JObject json) : base(json) { GroupOf = group; }
        internal override TermSet TermSetOf { get { return this; } }
        public Group Group { get { return GroupOf; } }
        public TermStore TermStore { get { return GroupOf.Store; } }
        public TermCollection GetAllTerms() { return new TermCollection(TermData.AllTerms(Json).Select(t => new Term(this, t))); }
        public Term GetTerm(Guid termId) { return GetAllTerms().FirstOrDefault(t => t.Id == termId); }
        public TermCollection GetTerms(string termLabel, bool trimUnavailable) { return new TermCollection(GetAllTerms().Where(t => string.Equals(t.Name, termLabel, StringComparison.OrdinalIgnoreCase))); }
        public TermCollection GetTerms(string termLabel, int lcid, bool defaultLabelOnly) { return GetTerms(termLabel, true); }
        public TermCollection GetTerms(string termLabel, int lcid, bool defaultLabelOnly, StringMatchOption stringMatchOption, int resultCollectionSize, bool trimUnavailable) { return new TermCollection(GetAllTerms().Where(t => stringMatchOption == StringMatchOption.ExactMatch ? string.Equals(t.Name, termLabel, StringComparison.OrdinalIgnoreCase) : t.Name.StartsWith(termLabel, StringComparison.OrdinalIgnoreCase)).Take(resultCollectionSize)); }
    }

    public class Term : TermSetItem
    {
        private readonly TermSet _set;
        internal Term(TermSet set, JObject json) : base(json) { _set = set; }
        internal override TermSet TermSetOf { get { return _set; } }
        public TermSet TermSet { get { return _set; } }
        public TermStore TermStore { get { return _set.TermStore; } }
        public bool IsAvailableForTagging { get { return true; } }
        public bool IsDeprecated { get { return false; } }
        public string GetDefaultLabel(int lcid) { return Name; }
        public string GetPath() { return Name; }
        public LabelCollection Labels { get { return new LabelCollection { new Label { Value = Name, IsDefaultForLanguage = true, Language = 1033 } }; } }
    }

    public class Label { public string Value { get; set; } public bool IsDefaultForLanguage { get; set; } public int Language { get; set; } }
    public class LabelCollection : List<Label> { }

    public enum StringMatchOption { StartsWith = 0, ExactMatch = 1 }

    public class TermCollection : List<Term>
    {
        internal TermCollection(IEnumerable<Term> t) : base(t) { }
        public Term this[string name] { get { return this.FirstOrDefault(t => t.Name == name); } }
        public Term this[Guid id] { get { return this.FirstOrDefault(t => t.Id == id); } }
    }

    public class TermSetCollection : List<TermSet>
    {
        internal TermSetCollection(IEnumerable<TermSet> t) : base(t) { }
        public TermSet this[string name] { get { return this.FirstOrDefault(t => t.Name == name); } }
        public TermSet this[Guid id] { get { return this.FirstOrDefault(t => t.Id == id); } }
    }
}

namespace Microsoft.SharePoint.Taxonomy.OM.CodeBehind
{
    /// <summary>The term store manager page's helpers.</summary>
    public static class TermStoreManager
    {
        public static TermStore GetTermStore(TaxonomySession session, Guid termStoreId) { return session.TermStores[termStoreId]; }
    }
}
