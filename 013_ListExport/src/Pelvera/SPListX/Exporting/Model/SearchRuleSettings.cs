using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    /// <summary>
    /// Element name and namespace are part of the saved XML format; changing either stops files
    /// saved earlier from loading.
    /// </summary>
    [XmlType("SearchRuleSettings", Namespace = "http://schemas.product.example/SPListX2007/searchrulesettings/")]
    public class SearchRuleSettings
    {
        /// <summary>
        /// Each rule is written as a SearchRule element inside a SearchRules wrapper.
        /// </summary>
        [XmlArrayItem("SearchRule")]
        [XmlArray("SearchRules")]
        public List<ExportRules> SearchRules = new List<ExportRules>();

        [XmlAttribute]
        public bool enableStemming = false;
        
        [XmlAttribute]
        public bool includeHighDefinitionResults = false;
        [XmlAttribute]
        public bool includeSpecialTermResults = false;
        /// <summary>
        /// Null strings are left out of the XML and load back as null.
        /// </summary>
        [XmlAttribute]
        public string AllKeywords;
        [XmlAttribute]
        public string AnyKeyword;

        [XmlAttribute]
        public string scope;

        [XmlAttribute]
        public string NoneOfTheseWords;
        [XmlAttribute]
        public string ExactPhrase;

        /// <summary>
        /// These defaults are true, so a saved file that omits the attribute loads with true.
        /// </summary>
        [XmlAttribute]
        public bool trimDuplicates = true;
        [XmlAttribute]
        public bool ignoreAllNoiseQuery = true;
        [XmlAttribute]
        public bool includeRelevanceResults = true;

        /// <summary>
        /// Enum attributes are written by member name, so renaming a member of SearchResultType,
        /// ScopeLevel or SearchEnumerationLevel breaks loading of saved settings that use it.
        /// </summary>
        [XmlAttribute]
        public SearchResultType SearchResultsType = SearchResultType.AllResults;

        [XmlAttribute]
        public ScopeLevel SearchScopeLevel = ScopeLevel.CurrentSiteAndSubSite;

        /// <summary>
        /// Paging starts at 1, not 0; with RowLimit 100 the first page covers results 1 to 100.
        /// </summary>
        [XmlAttribute]
        public long startAt = 1;
        [XmlAttribute]
        public long RowLimit = 100;
        [XmlAttribute]
        public bool EnableSearchBuffering = true;

        [XmlAttribute]
        public SearchEnumerationLevel SearchEnumeration = SearchEnumerationLevel.ItemsOnly;

        [XmlAttribute]
        public bool KeywordSearch = true;

        [XmlAttribute]
        public bool AndFilter = true;

        public enum ScopeLevel
        {
            AllContentInIndex = 0,
            CurrentSiteAndSubSite,
            CurrentList,
            // 015's search options form names these two scopes so.
            FullIndex = AllContentInIndex,
            CurrentSiteCollection = CurrentSiteAndSubSite,
            // 015's task report: the index's content source of the SharePoint sites (the whole index).
            SiteContentSource = AllContentInIndex
        }
        public enum SearchEnumerationLevel
        {
            All = 0,
            ItemsOnly,
            // 015's search options form names these so.
            ALLResults = All,
            Items = ItemsOnly
        }
        public enum SearchResultType
        {
            AllDocuments = 0,
            WordDocuments,           
            ExcelDocuments,           
            PowerPointPresentation,           
            Contacts,           
            DataConnectionLibrary,          
            DocumentLibrary, 
            PictureLibrary,
            FormLibrary,
            Events, 
            GenericList,                   
            Announcements,           
            Links,           
            Survey,           
            DiscussionBoard, 
            WikiPageLibrary,
            Issues,        
            KPIList,
            Report,
            Tasks,
            ProjectTasks,
            AllResults
        }
    }
}
