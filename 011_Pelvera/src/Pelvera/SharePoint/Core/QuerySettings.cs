/*
 * Plain options holder with public fields and no logic; Query's constructor copies each field
 * except _searchQuery and _errorMessage. Defaults are 100 rows starting at 1, stemming off, the
 * sites, lists and folders flags off, items-only and result-inclusion flags on, keyword strings
 * empty, and _query, _count and _errorMessage null.
 */
using System.Text;

namespace Pelvera.SharePoint.Core
{
    public class QuerySettings
    {
        public string _query;
        public long _rowLimit = 100;
        public long _startAt = 1;
        public bool _enableStemming;
        public bool _ignoreAllNoiseQuery = true;
        public bool _trimDuplicates = true;
        public bool _implicitAndBehaviour = true;
        public bool _includeRelevanceResults = true;
        public bool _includeSpecialTermResults = true;
        public bool _includeHighDefinitionResults = true;
        public bool _sitesOnly;
        public bool _listsOnly;
        public bool _foldersOnly;
        public bool _itemsOnly = true;
        public string _allKeyword = string.Empty;
        public string _anyKeyword = string.Empty;
        public string _noneOfTheseWords = string.Empty;
        public string _phrase = string.Empty;
        public SearchResultType _resultType;
        public StringBuilder _searchQuery;
        public string _count;
        public string _errorMessage;
    }
}
