/*
 * Holds search settings as public fields (query text, paging, flags and a result type), together
 * with the web and search service given to the constructor; no method here acts on them.
 */
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Core
{
    public class FullTextSqlQuery
    {
        public FullTextSqlQuery(SPWebCache web, SPSearchService associatedSearchService)
        {
            this._web = web;
            this._searchService = associatedSearchService;
        }

        /// <summary>
        /// No initializers on the numeric and boolean fields, so they start at 0 and false;
        /// QueryString starts empty.
        /// </summary>
        public string QueryString = string.Empty;
        public long StartAt;
        public long RowLimit;
        public bool EnableStemming;
        public bool TrimDuplicates;
        public bool IncludeRelevanceResults;
        public bool IgnoreAllNoiseQuery;
        public SearchResultType ResultType;

        private readonly SPWebCache _web;
        private readonly SPSearchService _searchService;
    }
}
