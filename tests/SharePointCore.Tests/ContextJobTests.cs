using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.SharePoint.Core;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// Jobs that run through a connected SPClaimsContext: managed-metadata terms (client library and
    /// TaxonomyClientService.asmx) and keyword search (search.asmx), against the stand-ins.
    /// </summary>
    [Collection("StandIn")]
    public class ContextJobTests
    {
        private readonly StandInSite site;

        public ContextJobTests(StandInSite site)
        {
            this.site = site;
        }

        private async Task<SPClaimsContext> ConnectAsync()
        {
            var context = new SPClaimsContext(new Uri(site.WebUrl), new HttpClientHandler { Credentials = site.Credentials, PreAuthenticate = true });
            await context.MountAsync();
            return context;
        }

        [Fact]
        public async Task CreatesTermInTermSet()
        {
            Guid storeId, setId, parentId = Guid.NewGuid();
            using (var ctx = new ClientContext(site.WebUrl))
            {
                var store = TaxonomySession.GetTaxonomySession(ctx).GetDefaultSiteCollectionTermStore();
                ctx.Load(store);
                ctx.ExecuteQuery();
                storeId = store.Id;
                setId = Guid.NewGuid();
                var set = store.CreateGroup("Company", Guid.NewGuid()).CreateTermSet("Departments", setId, 1033);
                set.CreateTerm("Sales", 1033, parentId);
                store.CommitAll();
                ctx.ExecuteQuery();
            }

            using (SPClaimsContext context = await ConnectAsync())
            {
                var taxonomy = new TaxonomyService(context, context.Web, storeId.ToString(), setId.ToString());
                bool added = taxonomy.AddTerm(parentId, "Finance", out Pelvera.SharePoint.Core.Term term);
                Assert.True(added);
                Assert.Equal("Finance", term.TermLabel);

                // Read back through the taxonomy web service: the term set is loaded afresh after the add.
                var read = taxonomy.GetTerm("Finance");
                Assert.NotNull(read);
                Assert.Equal(term.TermGuid, read.TermGuid);
                Assert.Equal("Finance", read.TermLabel);
            }

            using (var ctx = new ClientContext(site.WebUrl))
            {
                var set = TaxonomySession.GetTaxonomySession(ctx).TermStores.GetById(storeId).GetTermSet(setId);
                var terms = set.GetAllTerms();
                ctx.Load(terms);
                ctx.ExecuteQuery();
                Assert.Contains(terms, t => t.Name == "Finance");
            }
        }

        [Fact]
        public async Task TermPathPicksTheTermUnderThatParent()
        {
            Guid storeId, setId = Guid.NewGuid(), salesEurope = Guid.NewGuid(), supportEurope = Guid.NewGuid();
            using (var ctx = new ClientContext(site.WebUrl))
            {
                var store = TaxonomySession.GetTaxonomySession(ctx).GetDefaultSiteCollectionTermStore();
                ctx.Load(store);
                ctx.ExecuteQuery();
                storeId = store.Id;
                var set = store.CreateGroup("Regions", Guid.NewGuid()).CreateTermSet("Teams", setId, 1033);
                set.CreateTerm("Sales", 1033, Guid.NewGuid()).CreateTerm("Europe", 1033, salesEurope);
                set.CreateTerm("Support", 1033, Guid.NewGuid()).CreateTerm("Europe", 1033, supportEurope);
                store.CommitAll();
                ctx.ExecuteQuery();
            }

            using (SPClaimsContext context = await ConnectAsync())
            {
                var taxonomy = new TaxonomyService(context, context.Web, storeId.ToString(), setId.ToString());
                var read = taxonomy.GetTerm("Support|Europe");
                Assert.NotNull(read);
                Assert.Equal(supportEurope.ToString(), read.TermGuid);
                Assert.Equal("Support|Europe", read.TermPath);
                Assert.Null(taxonomy.GetTerm("Marketing|Asia"));
            }
        }

        [Fact]
        public async Task KeywordSearchReturnsMatchingItems()
        {
            using (SPClaimsContext context = await ConnectAsync())
            {
                context.ApiHandlerType = WebApiHandlerType.Soap;
                var search = new SPSearchRequestHandler(context, new StringBuilder("FREETEXT(DefaultProperties, 'quarterly')"), new QuerySettings());
                var found = new List<SPSearchRequestHandler.SearchItem>();
                await search.GetItemsAsync(item =>
                {
                    found.Add(item);
                    return Task.FromResult(true);
                });
                Assert.Contains(found, item => item.Path != null && item.Path.EndsWith("report.txt", StringComparison.OrdinalIgnoreCase));
                Assert.DoesNotContain(found, item => item.Path != null && item.Path.Contains("Tasks"));
            }
        }
    }
}
