using System.Collections.Generic;
using Pelvera.SharePoint.Core;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// The search queries built from the advanced search's settings.
    /// </summary>
    public class SearchQueryTests
    {
        [Fact]
        public void AnyKeywordWithAnApostrophe_StaysOneQuotedWord()
        {
            var rules = new SearchRules { AnyKeyword = "o'brien smith" };
            string error = string.Empty;

            string query = AdvancedSearch.PrepareSearchQuery(rules, null, ref error, null, new List<PropertyCollection>());

            Assert.Equal("contains('o''brien') or contains('smith')", query);
        }

        [Fact]
        public void FastQuery_ResultTypeSetByTheCaller_PicksTheFilter()
        {
            var query = new FastQueryLanguage(null, null) { ResultType = FastQueryLanguage.SearchResultType.WordDocuments };

            Assert.Equal("FileExtension:OR(doc,docx,dot,docm,odt)", query.GetResultType());
        }
    }
}
