/*
 * Base for search queries: the constructor copies every search option from a QuerySettings object
 * into protected fields. Public properties then read and write those same fields, so a caller can
 * adjust settings after construction. Subclasses supply BuildSearchQuery to turn the fields into
 * query text, using the query string, keyword strings, scope flags and paging values. The web
 * cache and search service passed in are kept in private read-only fields.
 */
using System.Net;
using System.Security;
using System.Text;
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Core
{
    public abstract class Query
    {
        #region DECLARATIONS

        private readonly SPWebCache web;
        private readonly SPSearchService spsearchService;
        protected SPSearchService searchService;
        protected ICredentials searchServiceCredentials;
        protected string _queryString;
        protected bool _enableStemming;
        protected bool _sitesOnly;
        protected bool _listsOnly;
        protected bool _foldersOnly;
        protected SearchResultType _resultType;
        protected StringBuilder _queryBuilder;
        protected string _count;
        /// <summary>
        /// Subclasses implement this to build query text from the protected fields; nothing in this
        /// class calls it, so when it runs is up to the subclass.
        /// </summary>
        protected abstract void BuildSearchQuery();
        /// <summary>
        /// Left out of the constructor's copying, so it starts null and changes only through
        /// ErrorMessage.
        /// </summary>
        protected string _errorMessage;

        private string _viewFields = string.Empty;

        //for search filtering...

        protected long _csrrowLimit = 100;
        /// <summary>
        /// These initial values are always overwritten by the constructor, which copies each one
        /// from QuerySettings. The QuerySettings defaults match them: 100 rows, start at 1, most
        /// flags true and empty keyword strings. A default QuerySettings therefore leaves them
        /// unchanged.
        /// </summary>
        protected long _startAt = 1;
        protected bool _ignoreAllNoiseQuery = true;
        protected bool _includeRelevanceResults = true;
        protected bool _includeSpecialTermResults = true;
        protected bool _trimDuplicates = true;
        protected bool _implicitAndBehaviour = true;
        protected bool _includeHighDefinitionResults = true;
        /// <summary>
        /// Copied from QuerySettings._itemsOnly in the constructor; true until then.
        /// </summary>
        protected bool _itemsOnly = true;
        protected string _allKeyword = string.Empty;
        protected string _anyKeyword = string.Empty;
        protected string _noneOfTheseWords = string.Empty;
        protected string _phrase = string.Empty;

        #endregion

        #region PUBLIC CONSTRUCTORS

        /// <summary>
        /// querySettings must not be null, since every field is read from it. Sites, lists,
        /// folders and items flags and the query text (_query) are copied from it as well.
        /// </summary>
        public Query(SPWebCache web, SPSearchService searchservice, QuerySettings querySettings)
        {
            this.web = web;
            this.spsearchService = searchservice;
            // QuerySettings has no view-field option, so this is always empty after construction
            // until a caller sets ViewFields.
            _viewFields = string.Empty;
            // A null querySettings throws here on the first field read, before any other field is
            // copied.
            this.EnableStemming = querySettings._enableStemming;
            // The setter writes _csrrowLimit, so a default QuerySettings gives RowLimit 100. The
            // direct _enableStemming write below stores the same value the EnableStemming setter
            // above already stored.
            this.RowLimit = querySettings._rowLimit;
            this._startAt = querySettings._startAt;
            this._enableStemming = querySettings._enableStemming;
            this._ignoreAllNoiseQuery = querySettings._ignoreAllNoiseQuery;
            this._trimDuplicates = querySettings._trimDuplicates;
            this._implicitAndBehaviour = querySettings._implicitAndBehaviour;
            this._includeRelevanceResults = querySettings._includeRelevanceResults;
            this._includeSpecialTermResults = querySettings._includeSpecialTermResults;
            this._includeHighDefinitionResults = querySettings._includeHighDefinitionResults;
            this._resultType = querySettings._resultType;
            this._allKeyword = querySettings._allKeyword;
            this._anyKeyword = querySettings._anyKeyword;
            this._noneOfTheseWords = querySettings._noneOfTheseWords;
            this._phrase = querySettings._phrase;
            this._count = querySettings._count;
            this._sitesOnly = querySettings._sitesOnly;
            this._listsOnly = querySettings._listsOnly;
            this._foldersOnly = querySettings._foldersOnly;
            this._itemsOnly = querySettings._itemsOnly;
            // QuerySettings._query has no initializer, so QueryString is null unless the caller
            // set _query first.
            this._queryString = querySettings._query;
        }

        #endregion

        #region PUBLIC PROPERTIES

        public bool EnableStemming
        {
            get { return _enableStemming; }
            set { _enableStemming = value; }
        }

        public bool IgnoreAllNoiseQuery
        {
            get { return _ignoreAllNoiseQuery; }
            set { _ignoreAllNoiseQuery = value; }
        }

        public bool ImplicitAndBehaviour
        {
            get { return _implicitAndBehaviour; }
            set { _implicitAndBehaviour = value; }
        }

        public string QueryString
        {
            get { return _queryString; }
            set { _queryString = value; }
        }

        public SearchResultType ResultType
        {
            get { return _resultType; }
            set { _resultType = value; }
        }

        /// <summary>
        /// Backed by _csrrowLimit. Neither this setter nor StartAt checks its range, so zero or
        /// negative values are stored as given.
        /// </summary>
        public long RowLimit
        {
            get { return _csrrowLimit; }
            set { _csrrowLimit = value; }
        }

        public long StartAt
        {
            get { return _startAt; }
            set { _startAt = value; }
        }

        public bool TrimDuplicates
        {
            get { return _trimDuplicates; }
            set { _trimDuplicates = value; }
        }

        public string ViewFields
        {
            get { return _viewFields; }
            set { _viewFields = value; }
        }

        public bool FoldersOnly
        {
            get { return _foldersOnly; }
            set { _foldersOnly = value; }
        }

        /// <summary>
        /// Reads and writes _includeHighDefinitionResults under a different public name.
        /// </summary>
        public bool HighConfidenceDefinitionResults
        {
            get { return _includeHighDefinitionResults; }
            set { _includeHighDefinitionResults = value; }
        }

        public bool IncludeRelevanceResults
        {
            get { return _includeRelevanceResults; }
            set { _includeRelevanceResults = value; }
        }

        public bool IncludeSpecialTermResults
        {
            get { return _includeSpecialTermResults; }
            set { _includeSpecialTermResults = value; }
        }

        public bool ItemsOnly
        {
            get { return _itemsOnly; }
            set { _itemsOnly = value; }
        }

        public bool ListsOnly
        {
            get { return _listsOnly; }
            set { _listsOnly = value; }
        }

        public bool SitesOnly
        {
            get { return _sitesOnly; }
            set { _sitesOnly = value; }
        }

        /// <summary>
        /// Held as a string, not a number; copied from QuerySettings._count, which defaults to
        /// null.
        /// </summary>
        public string Count
        {
            get { return _count; }
            set { _count = value; }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        #endregion

        #region PRIVATE PROPERTIES

        /// <summary>
        /// Nothing in this class assigns _queryBuilder, so this returns null unless a subclass sets
        /// that field.
        /// </summary>
        private StringBuilder QueryBuilder
        {
            get { return _queryBuilder; }
        }

        #endregion
    }
}
