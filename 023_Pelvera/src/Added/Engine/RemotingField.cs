// The engine's list and list field (ListDetailsCache, TaskRunnerCore.MetadataRuleChecks/.RunTask/.TaxonomyAndReferenceQuery/.FolderUsersAndContentType, TaskRunnerCore.FolderMetadata name them as
// Pelvera.SharePoint.Remoting.List/Field, ListManagement.Field and plain Field): one field class under those names,
// the list holding its fields. Missing from the first commit.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;

namespace Pelvera.SharePoint.Remoting
{
    /// <summary>A column of the destination list as the update engine reads and sets it.</summary>
    internal partial class Field
    {
        public Field()
        {
            Choices = new StringCollection();
            Guid = Guid.Empty;
            InternalName = string.Empty;
            DisplayName = string.Empty;
            TypeAsString = string.Empty;
            DefaultValue = string.Empty;
        }

        public string InternalName { get; set; }
        public string Name { get { return InternalName; } set { InternalName = value; } }
        public string DisplayName { get; set; }
        public string Title { get { return DisplayName; } set { DisplayName = value; } }
        private string _targetInternalName;

        /// <summary>The column's internal name on the destination list: its own, unless a mapping names another.</summary>
        public string TargetInternalName { get { return _targetInternalName ?? InternalName; } set { _targetInternalName = value; } }
        public Guid Guid { get; set; }
        public string TypeAsString { get; set; }
        public string FieldType { get { return TypeAsString; } set { TypeAsString = value; } }
        public string Type { get { return TypeAsString; } set { TypeAsString = value; } }
        public bool Required { get; set; }
        public string DefaultValue { get; set; }
        public StringCollection Choices { get; private set; }
        public bool SelectedForImport { get; set; }

        /// <summary>The remote object model's field this field was read from (null for a field made by the engine).</summary>
        internal RemoteSiteModel.RemoteListField _remote;

        /// <summary>The field as the remote object model's field (the one it was read from).</summary>
        public static implicit operator RemoteSiteModel.RemoteListField(Field field)
        {
            return field != null ? field._remote : null;
        }

        public static implicit operator Field(RemoteSiteModel.RemoteListField field)
        {
            return (Pelvera.Dockit.AllList.Updating.ProcessManagement.Field)field;
        }

        // Lookup/reference columns whose values the engine caches locally.
        public bool CacheLookupLocally { get; set; }
        public bool CacheReferenceLocally { get; set; }

        // Managed metadata columns.
        /// <summary>The id of the taxonomy column this column belongs to (its hidden note column; ListDetailsCache.PrepareTaxonomyHiddenNoteFields).</summary>
        public Guid TaxonomyField { get; set; }
        public string MMSWSS_TermStoreId { get; set; }
        public string RootTermGuid { get; set; }
        public string RootTermLabel { get; set; }
        public string TaxonomyFieldValueInternalName { get; set; }
        public string OutTermLabelInternalName { get; set; }
        public int CultureLCID { get; set; }
        public bool AllowFillIn { get; set; }
        /// <summary>The term set whose terms a managed metadata column takes (Guid.Empty for another column).</summary>
        public Guid TermSetId { get; set; }

        /// <summary>The list this field belongs to.</summary>
        public List ListInfo { get; set; }
        /// <summary>The site that holds the list, through which the column reaches the site's term store.</summary>
        public ListWeb.TargetSite Site { get { return ListInfo != null && ListInfo.Web != null ? ListInfo.Web.TargetDetails.TempSite : null; } }

        public bool IsCachingRequired()
        {
            return CacheLookupLocally || CacheReferenceLocally;
        }

        /// <summary>Drops the cached lookup/reference values (the cache is filled again on the next use).</summary>
        public void ForceCacheUnmounting()
        {
            _cachedValues.Clear();
        }

        private readonly Dictionary<string, string> _cachedValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>True when a term that the term set does not hold may be written (an open term set).</summary>
        public bool AllowsUnAvailableMetadataTermsUpdation()
        {
            return AllowFillIn;
        }

        /// <summary>The value in the form the column stores it (TaskRunnerCore.FolderMetadata's folder values); returns the error, empty when it converts.</summary>
        public string CompileMetadataValue(string value, ref string compiledValue, ref string columnName, bool isFolder)
        {
            columnName = InternalName;
            string typeName = TypeAsString;
            return ConvertToNativeStoreFormat(value, ref compiledValue, ref typeName, isFolder);
        }

        /// <summary>The value as the column stores it: a choice is matched case-blind to the column's choice.</summary>
        public string CompileMetadataValue(string value)
        {
            if (value == null)
            {
                return string.Empty;
            }
            string choice = Choices.Cast<string>().FirstOrDefault(c => string.Equals(c, value, StringComparison.OrdinalIgnoreCase));
            return choice ?? value;
        }

        /// <summary>A term of a closed term set (its label and id, from the stored value "label|id"), or null when the set
        /// does not hold it.</summary>
        public Pelvera.Dockit.AllList.Updating.Model.TermDetails ResolveClosedTermSetTerm(string term)
        {
            string compiled;
            if (!_cachedValues.TryGetValue(term ?? string.Empty, out compiled) || string.IsNullOrEmpty(compiled))
            {
                return ResolveTermOfTermSet(term);
            }
            string[] parts = compiled.Split('|');
            return new Pelvera.Dockit.AllList.Updating.Model.TermDetails(parts[0], parts.Length > 1 ? parts[1] : string.Empty, term);
        }

        /// <summary>The term of the column's term set whose path ("A/B", with or without a leading '/') is the given one,
        /// read through the list's client context; null when the set holds none. A term added next without a parent goes
        /// into this term set.</summary>
        private Pelvera.Dockit.AllList.Updating.Model.TermDetails ResolveTermOfTermSet(string term)
        {
            Pelvera.Dockit.AllList.Updating.ProcessManagement.SharePointList list = ListInfo as Pelvera.Dockit.AllList.Updating.ProcessManagement.SharePointList;
            if (TermSetId == Guid.Empty || list == null || string.IsNullOrEmpty(term))
            {
                return null;
            }
            Microsoft.SharePoint.Client.ClientContext context = list.ClientContext;
            list.Web.TargetDetails.TempSite.TermStoreManager.ClosedTermSetId = TermSetId;
            Microsoft.SharePoint.Client.Taxonomy.TermCollection terms = Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(context)
                .GetDefaultSiteCollectionTermStore().GetTermSet(TermSetId).GetAllTerms();
            context.Load(terms);
            context.ExecuteQuery();
            string path = string.Join(";", term.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Select(l => l.Trim()));
            Microsoft.SharePoint.Client.Taxonomy.Term found = terms.FirstOrDefault(t => string.Equals(t.PathOfTerm, path, StringComparison.OrdinalIgnoreCase));
            return found == null ? null : new Pelvera.Dockit.AllList.Updating.Model.TermDetails(found.Name, found.Id.ToString(), term);
        }

        /// <summary>Adds a known term (label → stored value) of this column.</summary>
        public void Add(string label, string value)
        {
            _cachedValues[label] = value;
        }

        // The column as a mapping of a source column (the engine's SPMField).

        /// <summary>The source column's display name.</summary>
        public string SPDisplayName { get; set; }

        public string GetTargetFieldName() { return TargetInternalName ?? InternalName; }
        public string GetSPType() { return TypeAsString; }
        internal Pelvera.Dockit.AllList.Updating.ProcessManagement.SPMFieldType GetSPFieldType() { return new Pelvera.Dockit.AllList.Updating.ProcessManagement.SPMFieldType(this); }

        /// <summary>Turns a value into the form the column stores; returns an error message, empty when it converts.</summary>
        public string ConvertToNativeStoreFormat(string value, ref string compiledValue, ref string typeName, bool isFolder)
        {
            typeName = TypeAsString;
            if (string.IsNullOrEmpty(value))
            {
                compiledValue = string.Empty;
                return string.Empty;
            }
            switch (TypeAsString)
            {
                case "DateTime":
                    DateTime date;
                    if (!DateTime.TryParse(value, CultureInfo.GetCultureInfo(CultureLCID > 0 ? CultureLCID : 1033), DateTimeStyles.None, out date))
                    {
                        return "'" + value + "' is not a date.";
                    }
                    compiledValue = date.ToString("s", CultureInfo.InvariantCulture);
                    return string.Empty;
                case "Number":
                case "Currency":
                    double number;
                    if (!double.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, out number))
                    {
                        return "'" + value + "' is not a number.";
                    }
                    compiledValue = number.ToString(CultureInfo.InvariantCulture);
                    return string.Empty;
                case "Boolean":
                    bool flag = value == "1" || string.Equals(value, "yes", StringComparison.OrdinalIgnoreCase) || string.Equals(value, "true", StringComparison.OrdinalIgnoreCase);
                    compiledValue = flag ? "1" : "0";
                    return string.Empty;
                default:
                    compiledValue = CompileMetadataValue(value);
                    return string.Empty;
            }
        }

        public string type { get { return TypeAsString; } }

        public string GetInternalName()
        {
            return InternalName;
        }

        /// <summary>The column name an imported row's value is assigned under.</summary>
        public string GetFieldMapping()
        {
            return InternalName;
        }

        /// <summary>Looks a value up for the column: the stored value and, for a lookup column, its id (empty when none).</summary>
        public void EvaluateField(string value, ref string lookupId, ref string lookupValue, bool isMultiValue)
        {
            lookupValue = CompileMetadataValue(value);
            string id;
            lookupId = _cachedValues.TryGetValue(value ?? string.Empty, out id) ? id : string.Empty;
        }

        /// <summary>The column's name and the value as it stores it, for writing the value to an item.</summary>
        public void CompileValue(string value, ref string attributeName, ref string attributeValue, bool isMultiValue)
        {
            attributeName = InternalName;
            attributeValue = CompileMetadataValue(value);
        }

        public override string ToString()
        {
            return InternalName;
        }

        /// <summary>Two fields are the same column when both were read from the same remote object model's field (the
        /// engine turns a field into that one and back, as TaskRunnerCore.FolderMetadataValues's check of the list cache's choice columns).</summary>
        public override bool Equals(object obj)
        {
            Field other = obj as Field;
            return ReferenceEquals(this, other) || (other != null && _remote != null && ReferenceEquals(_remote, other._remote));
        }

        public override int GetHashCode()
        {
            return _remote != null ? _remote.GetHashCode() : base.GetHashCode();
        }
    }

    /// <summary>The fields of a list; Load finds one by internal or display name.</summary>
    internal class FieldCollection : List<Pelvera.Dockit.AllList.Updating.ProcessManagement.Field>
    {
        public Pelvera.Dockit.AllList.Updating.ProcessManagement.Field Load(string name)
        {
            return this.FirstOrDefault(f => string.Equals(f.InternalName, name, StringComparison.OrdinalIgnoreCase))
                ?? this.FirstOrDefault(f => string.Equals(f.DisplayName, name, StringComparison.OrdinalIgnoreCase));
        }

        public Pelvera.Dockit.AllList.Updating.ProcessManagement.Field GetFieldByInternalName(string internalName)
        {
            return this.FirstOrDefault(f => string.Equals(f.InternalName, internalName, StringComparison.OrdinalIgnoreCase));
        }

        public Pelvera.Dockit.AllList.Updating.ProcessManagement.Field GetFieldByName(string name) { return Load(name); }
    }

    /// <summary>The destination list as the engine's list cache reads it.</summary>
    internal partial class List
    {
        public List()
        {
            Fields = new FieldCollection();
        }

        public string SiteUrl { get; set; }
        public string Title { get; set; }
        public FieldCollection Fields { get; private set; }
        /// <summary>The task's settings for the list's source (how many terms a taxonomy lookup fetches).</summary>
        public ListSourceSettings SourceField { get; set; }
        /// <summary>The web of the list, through which the engine reaches the term store.</summary>
        public ListWeb Web { get; set; }

        public FieldCollection GetFields()
        {
            return Fields;
        }
    }

    internal class ListSourceSettings
    {
        public ListSourceSettings()
        {
            TaxonomyTermRowLimit = 100;
        }

        public int TaxonomyTermRowLimit { get; set; }
    }

    /// <summary>The web of the destination list: TargetDetails.TempSite.TermStoreManager reaches the site's keyword term store.</summary>
    internal partial class ListWeb
    {
        public ListWeb(Microsoft.SharePoint.Client.ClientContext context)
        {
            TargetDetails = new WebTargetDetails(context);
        }

        public WebTargetDetails TargetDetails { get; private set; }
        /// <summary>How many terms a taxonomy lookup fetches at most.</summary>
        public int TaxonomyTermRowLimit { get; set; }

        internal class WebTargetDetails
        {
            internal WebTargetDetails(Microsoft.SharePoint.Client.ClientContext context)
            {
                TempSite = new TargetSite(context);
            }

            public TargetSite TempSite { get; private set; }
        }

        internal class TargetSite
        {
            internal TargetSite(Microsoft.SharePoint.Client.ClientContext context)
            {
                TermStoreManager = new SiteTermStoreManager(context);
            }

            public SiteTermStoreManager TermStoreManager { get; private set; }
        }

        internal partial class SiteTermStoreManager
        {
            private readonly Microsoft.SharePoint.Client.ClientContext _context;
            private TermStoreInfo _store;

            internal SiteTermStoreManager(Microsoft.SharePoint.Client.ClientContext context)
            {
                _context = context;
            }

            /// <summary>The term set of the column whose terms were looked up last (Field.ResolveClosedTermSetTerm).</summary>
            internal Guid ClosedTermSetId { get; set; }

            /// <summary>Creates the labels of the path (separated by '/') as terms below the parent term, each below the one
            /// before; returns the last term created. With the empty guid as parent, the first label is a term of the
            /// column's term set.</summary>
            public Pelvera.Dockit.AllList.Updating.Model.TermDetails AddTermToClosedTermSet(string parentTermGuid, string parentTermLabel, string remainingLabels)
            {
                Microsoft.SharePoint.Client.Taxonomy.TermStore store = Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore();
                _context.Load(store);
                _context.ExecuteQuery();
                Guid parentId = new Guid(parentTermGuid);
                Microsoft.SharePoint.Client.Taxonomy.Term parent = parentId == Guid.Empty ? null : store.GetTerm(parentId);
                string path = parentTermLabel;
                Pelvera.Dockit.AllList.Updating.Model.TermDetails result = null;
                foreach (string label in remainingLabels.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    Guid id = Guid.NewGuid();
                    parent = parent == null ? store.GetTermSet(ClosedTermSetId).CreateTerm(label.Trim(), store.DefaultLanguage, id) : parent.CreateTerm(label.Trim(), store.DefaultLanguage, id);
                    _context.ExecuteQuery();
                    path = path + "/" + label.Trim();
                    result = new Pelvera.Dockit.AllList.Updating.Model.TermDetails(label.Trim(), id.ToString(), path);
                }
                return result;
            }

            /// <summary>Drops the loaded term store and the terms saved in it, so that the next use reads them again.</summary>
            public void RefreshCache() { _store = null; }

            /// <summary>The site's default keyword term store, loaded on first use.</summary>
            public TermStoreInfo DefaultKeywordTermStore
            {
                get
                {
                    if (_store == null)
                    {
                        Microsoft.SharePoint.Client.Taxonomy.TermStore store = Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore();
                        _context.Load(store);
                        _context.ExecuteQuery();
                        _store = new TermStoreInfo(_context) { Guid = store.Id, Name = store.Name };
                    }
                    return _store;
                }
            }
        }

        internal class TermStoreInfo
        {
            private readonly Microsoft.SharePoint.Client.ClientContext _context;
            private readonly Dictionary<string, Pelvera.Dockit.AllList.Updating.Model.TermDetails> _saved = new Dictionary<string, Pelvera.Dockit.AllList.Updating.Model.TermDetails>(StringComparer.OrdinalIgnoreCase);

            internal TermStoreInfo(Microsoft.SharePoint.Client.ClientContext context) { _context = context; }

            public Guid Guid { get; set; }
            public string Name { get; set; }

            private Microsoft.SharePoint.Client.Taxonomy.TermSet Keywords()
            {
                return Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore().KeywordsTermSet;
            }

            /// <summary>The keyword with that label (a term saved before, or one of the store's keyword set), or null.</summary>
            public Pelvera.Dockit.AllList.Updating.Model.TermDetails GetTermByLabel(int lcid, string label, Guid termStoreId)
            {
                Pelvera.Dockit.AllList.Updating.Model.TermDetails saved;
                if (_saved.TryGetValue(label, out saved))
                {
                    return saved;
                }
                Microsoft.SharePoint.Client.Taxonomy.LabelMatchInformation match = new Microsoft.SharePoint.Client.Taxonomy.LabelMatchInformation(_context)
                {
                    TermLabel = label,
                    Lcid = lcid,
                    StringMatchOption = Microsoft.SharePoint.Client.Taxonomy.StringMatchOption.ExactMatch
                };
                Microsoft.SharePoint.Client.Taxonomy.TermCollection terms = Keywords().GetTerms(match);
                _context.Load(terms);
                _context.ExecuteQuery();
                foreach (Microsoft.SharePoint.Client.Taxonomy.Term term in terms)
                {
                    return new Pelvera.Dockit.AllList.Updating.Model.TermDetails(term.Name, term.Id.ToString(), term.PathOfTerm);
                }
                return null;
            }

            /// <summary>Adds the label to the store's keywords; null when the keyword set takes no new term.</summary>
            public Pelvera.Dockit.AllList.Updating.Model.TermDetails AddTermAndResolve(string label)
            {
                try
                {
                    Microsoft.SharePoint.Client.Taxonomy.TermStore store = Microsoft.SharePoint.Client.Taxonomy.TaxonomySession.GetTaxonomySession(_context).GetDefaultKeywordsTermStore();
                    _context.Load(store);
                    _context.ExecuteQuery();
                    Guid id = Guid.NewGuid();
                    store.KeywordsTermSet.CreateTerm(label, store.DefaultLanguage, id);
                    _context.ExecuteQuery();
                    return new Pelvera.Dockit.AllList.Updating.Model.TermDetails(label, id.ToString(), label);
                }
                catch (Microsoft.SharePoint.Client.ServerException)
                {
                    return null;
                }
            }

            /// <summary>Keeps a resolved term, so that the label resolves without a request next time.</summary>
            public void SaveTerm(Pelvera.Dockit.AllList.Updating.Model.TermDetails term)
            {
                _saved[term.Label] = term;
            }
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    /// <summary>The list field under the name TaskRunnerCore.MetadataRuleChecks gives it.</summary>
    internal class Field : Pelvera.SharePoint.Remoting.Field
    {
        private System.Collections.Generic.List<string> _options;

        /// <summary>True for a choice column (radio buttons, check boxes, or a fill-in text), whose options the reference
        /// column is matched against.</summary>
        public bool IsCreationRdoCbxTxt
        {
            get { return string.Equals(TypeAsString, "Choice", StringComparison.OrdinalIgnoreCase) || string.Equals(TypeAsString, "MultiChoice", StringComparison.OrdinalIgnoreCase); }
        }

        /// <summary>Reads the choice column's options for the run (the run's folder is where its lookups are cached).</summary>
        public void ProcessOptionCXBXTV(string taskRunPath)
        {
            _options = new System.Collections.Generic.List<string>();
            foreach (string choice in Choices)
            {
                _options.Add(choice);
            }
        }

        /// <summary>True when the column's options were read and it has some.</summary>
        public bool HasData()
        {
            return _options != null && _options.Count > 0;
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>The list field under the plain name the engine's partials use (TaskRunnerCore.TaxonomyAndReferenceQuery/.FolderUsersAndContentType, TaskRunnerCore.FolderMetadata).</summary>
    internal partial class Field : Pelvera.Dockit.AllList.Updating.ListManagement.Field
    {
        /// <summary>The remote object model's field read into the engine's field (its name, title, type and rules).</summary>
        public static implicit operator Field(RemoteSiteModel.RemoteListField field)
        {
            if (field == null)
            {
                return null;
            }
            Field result = new Field();
            result._remote = field;
            result.InternalName = field.GetInternalName();
            result.DisplayName = field.GetDisplayName();
            result.TypeAsString = field.GetFieldType();
            result.Required = field.IsRequired();
            result.DefaultValue = field.GetDefaultValue();
            // A choice column's choices, and a managed metadata column's term set and whether it is open (its
            // Customization properties TermSetId and Open); its value is written under its own name.
            foreach (string choice in field.Field.Choices)
            {
                result.Choices.Add(choice);
            }
            result.AllowFillIn = field.Field.FillInChoice;
            result.TaxonomyFieldValueInternalName = result.InternalName;
            System.Xml.XmlElement node = field.Field.FieldNode;
            if (node != null)
            {
                foreach (System.Xml.XmlNode property in node.SelectNodes("*[local-name()='Customization']/*[local-name()='ArrayOfProperty']/*[local-name()='Property']"))
                {
                    System.Xml.XmlNode name = property.SelectSingleNode("*[local-name()='Name']");
                    System.Xml.XmlNode value = property.SelectSingleNode("*[local-name()='Value']");
                    Guid termSetId;
                    if (name == null || value == null)
                        continue;
                    if (name.InnerText == "TermSetId" && Guid.TryParse(value.InnerText, out termSetId))
                        result.TermSetId = termSetId;
                    else if (name.InnerText == "Open")
                        result.AllowFillIn = string.Equals(value.InnerText, "true", StringComparison.OrdinalIgnoreCase);
                }
            }
            return result;
        }
    }
}

namespace RemoteObjectModel { }
namespace RemoteObjectModel.Common { }
