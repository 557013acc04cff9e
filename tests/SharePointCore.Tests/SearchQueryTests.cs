using System.Collections.Generic;
using Pelvera.SharePoint.Core;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// The full-text query the advanced search builds from its keyword boxes.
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
    }
}
