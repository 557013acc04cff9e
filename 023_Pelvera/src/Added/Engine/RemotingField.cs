// The engine's list and list field (ListDetailsCache, TaskRunnerCore.2/.6/.8/.15, TaskRunnerCore_2 name them as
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
        public string TargetInternalName { get; set; }
        public Guid Guid { get; set; }
        public string TypeAsString { get; set; }
        public string FieldType { get { return TypeAsString; } set { TypeAsString = value; } }
        public string Type { get { return TypeAsString; } set { TypeAsString = value; } }
        public bool Required { get; set; }
        public string DefaultValue { get; set; }
        public StringCollection Choices { get; private set; }
        public bool SelectedForImport { get; set; }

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

        /// <summary>The list this field belongs to.</summary>
        public List ListInfo { get; set; }
        /// <summary>The URL of the site that holds the list.</summary>
        public string Site { get { return ListInfo != null ? ListInfo.SiteUrl : string.Empty; } }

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

        /// <summary>A term of a closed term set: the label under the root term, or empty when the set does not hold it.</summary>
        public string ResolveClosedTermSetTerm(string term)
        {
            string compiled;
            return _cachedValues.TryGetValue(term ?? string.Empty, out compiled) ? compiled : string.Empty;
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
    }

    /// <summary>The fields of a list; Load finds one by internal or display name.</summary>
    internal class FieldCollection : List<Pelvera.Dockit.AllList.Updating.ProcessManagement.Field>
    {
        public Pelvera.Dockit.AllList.Updating.ProcessManagement.Field Load(string name)
        {
            return this.FirstOrDefault(f => string.Equals(f.InternalName, name, StringComparison.OrdinalIgnoreCase))
                ?? this.FirstOrDefault(f => string.Equals(f.DisplayName, name, StringComparison.OrdinalIgnoreCase));
        }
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
                        _store = new TermStoreInfo { Guid = store.Id, Name = store.Name };
                    }
                    return _store;
                }
            }
        }

        internal class TermStoreInfo
        {
            public Guid Guid { get; set; }
            public string Name { get; set; }
        }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    /// <summary>The list field under the name TaskRunnerCore.2 gives it.</summary>
    internal class Field : Pelvera.SharePoint.Remoting.Field
    {
    }
}

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>The list field under the plain name the engine's partials use (TaskRunnerCore.8/.15, TaskRunnerCore_2).</summary>
    internal partial class Field : Pelvera.Dockit.AllList.Updating.ListManagement.Field
    {
        /// <summary>The remote object model's field read into the engine's field (its name, title, type and rules).</summary>
        public static implicit operator Field(__n9571a7e38acef1757c493517.__nd840af5e531319a76129f339 field)
        {
            if (field == null)
            {
                return null;
            }
            Field result = new Field();
            result.InternalName = field.GetInternalName();
            result.DisplayName = field.GetDisplayName();
            result.TypeAsString = field.GetFieldType();
            result.Required = field.IsRequired();
            result.DefaultValue = field.GetDefaultValue();
            return result;
        }
    }
}

namespace RemoteObjectModel { }
namespace RemoteObjectModel.Common { }
