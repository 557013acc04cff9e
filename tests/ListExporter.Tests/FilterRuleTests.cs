using System.Collections.Generic;
using App.ExportFilters;
using Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting.Model;
using Xunit;
using StringTable = ListExport.StringTable;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 2, its rule builder: the task's item rules are turned into a CAML condition by the exporter's rule
    /// builder against the list's own columns (read through the remote object model). The engine itself does not
    /// apply the filter here (README): the query it builds is wrapped in hidden strings, and no file starts its
    /// item requests; the test runs the builder's condition on the list itself.
    /// </summary>
    public class FilterRuleTests : IClassFixture<StandInSite>
    {
        private readonly StandInSite site;

        public FilterRuleTests(StandInSite site)
        {
            this.site = site;
        }

        /// <summary>A rule as the task wizard saves it: the field between its delimiters, then the operator.</summary>
        private static ExportRules Rule(string field, string operatorText)
        {
            string rule = StringTable.о() + field + StringTable.ReadStringAt114Len2() + " " + operatorText;
            return new ExportRules(rule, rule);
        }

        private string BuildQuery(List<ExportRules> rules, out bool skipped)
        {
            string fileUrl = "";
            SPWeb web = site.CreateManager().Connect(site.SiteUrl, ref fileUrl, null);
            SPList list = web.Lists[StandInSite.ListTitle];
            var columns = new RemoteSiteModel.ColumnDefinitions(list.Fields);
            string query = string.Empty;
            skipped = false;
            CamlRuleBuilder.ApplyRules(rules, ref query, columns, ref skipped);
            return query;
        }

        [Fact]
        public void ItemRule_SelectsOnlyTheItemsThatMatchIt()
        {
            var settings = new TaskSettings();
            settings.ItemMetadataRules.Add(Rule("DueDate", StringTable.б()));

            string query = BuildQuery(settings.ItemMetadataRules, out bool skipped);

            // The builder wraps the condition in two hidden strings of its table (the Where element); the
            // condition between them is run on the list inside a plain Where.
            string open = StringTable.ReadStringAt2488Len14(), close = StringTable.ReadStringAt2600Len16();
            Assert.False(skipped);
            Assert.StartsWith(open, query);
            Assert.EndsWith(close, query);
            string condition = query.Substring(open.Length, query.Length - open.Length - close.Length);
            Assert.Contains("\"DueDate\"", condition);
            Assert.Equal(new[] { "Prepare budget" }, site.QueryTitles(StandInSite.ListTitle, "<Where>" + condition + "</Where>"));
        }

        [Fact]
        public void RuleWithoutJoinAfterEarlierRules_KeepsTheirCondition()
        {
            string open = StringTable.ReadStringAt2488Len14(), close = StringTable.ReadStringAt2600Len16();
            ExportRules joined = Rule("Title", StringTable.б());
            joined = new ExportRules(StringTable.в() + " " + joined.DisplayRule, StringTable.в() + " " + joined.InternalRule);

            // After a single rule, and after a chain of two joined rules, a rule with no join keeps the query built so far.
            foreach (var rules in new[]
            {
                new List<ExportRules> { Rule("DueDate", StringTable.б()), Rule("Title", StringTable.б()) },
                new List<ExportRules> { Rule("DueDate", StringTable.б()), joined, Rule("Title", StringTable.б()) },
            })
            {
                string query = BuildQuery(rules, out bool skipped);

                Assert.False(skipped);
                Assert.StartsWith(open, query);
                string condition = query.Substring(open.Length, query.Length - open.Length - close.Length);
                Assert.Equal(new[] { "Prepare budget" }, site.QueryTitles(StandInSite.ListTitle, "<Where>" + condition + "</Where>"));
            }
        }

        [Fact]
        public void RuleOnAFieldTheListDoesNotHave_GivesNoFieldReference()
        {
            var rules = new List<ExportRules> { Rule("NoSuchColumn", StringTable.б()) };

            string query = BuildQuery(rules, out bool skipped);

            Assert.DoesNotContain("NoSuchColumn", query);
        }
    }
}
