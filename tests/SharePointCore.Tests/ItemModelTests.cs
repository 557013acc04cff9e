using System;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// Job 2 through the item model (SPItemCache): a library row read over lists.asmx becomes an
    /// item whose SOAP handler gives the document's name, address, id and metadata.
    /// </summary>
    [Collection("StandIn")]
    public class ItemModelTests
    {
        private readonly StandInSite site;

        public ItemModelTests(StandInSite site)
        {
            this.site = site;
        }

        [Fact]
        public async Task LibraryRowBecomesItemWithDocumentProperties()
        {
            XmlNode row;
            using (var lists = site.Proxy<Lists>("Lists.asmx"))
            {
                var doc = new XmlDocument();
                XmlElement options = doc.CreateElement("QueryOptions");
                options.InnerXml = "<ViewAttributes Scope=\"RecursiveAll\" />";
                XmlNode items = await ListsHelper.GetListItemsAsync(lists, site.LibraryId.ToString(), "", doc.CreateElement("Query"), doc.CreateElement("ViewFields"), options);
                var ns = new XmlNamespaceManager(new NameTable());
                ns.AddNamespace("z", "#RowsetSchema");
                row = items.SelectSingleNode("//z:row", ns);
            }
            Assert.NotNull(row);

            var handler = new HttpClientHandler { Credentials = site.Credentials, PreAuthenticate = true };
            using (var context = new SPClaimsContext(new Uri(site.WebUrl), handler))
            {
                await context.MountAsync();
                context.ApiHandlerType = WebApiHandlerType.Soap;
                var item = new SPItemCache(new SPListCache(context, context.Web, site.LibraryId), row);

                Assert.Equal("1", item.ID);
                Assert.Equal("report.txt", await item.Name);
                Assert.Equal("/sites/test/Shared Documents/report.txt", await item.ServerRelativeUrl);
                Assert.Equal("Quarterly report", item.Title);
                Assert.False(item.IsFolder);
                Assert.NotEqual(Guid.Empty, await item.UniqueId);
            }
        }
    }
}
