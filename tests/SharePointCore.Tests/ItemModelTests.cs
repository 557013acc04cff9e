using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.ListManagement;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// Job 2 through the item model (SPItemCache): a library row read over lists.asmx becomes an
    /// item whose SOAP handler gives the document's name, address, id and metadata; over REST, an
    /// item entry becomes an item whose handler gives a field value, its author (resolved through
    /// the site's user information list), the file's versions and stream, and a list item's
    /// attachments.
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

        [Fact]
        public async Task RestItemGivesFieldValueVersionsStreamAndAttachments()
        {
            var handler = new HttpClientHandler { Credentials = site.Credentials, PreAuthenticate = true };
            using (var context = new SPClaimsContext(new Uri(site.WebUrl), handler))
            {
                await context.MountAsync();
                context.ApiHandlerType = WebApiHandlerType.Rest;

                var library = new SPListCache(context, context.Web, site.LibraryId);
                await library.MountAsync();
                SPItemCache document = await FirstItemAsync(context, library);

                Assert.Equal("Quarterly report", document.Title);
                SPPrincipalCache author = await document.Author;
                Assert.NotNull(author);
                Assert.Equal("TEST\\alice", author.LoginName);
                Assert.Equal("report.txt", await document.Name);
                Assert.Equal("/sites/test/Shared Documents/report.txt", await document.ServerRelativeUrl);
                Assert.Equal(23L, await document.Size);
                SPItemVersionCache version = Assert.Single(await document.Versions);
                Assert.Equal("1.0", version.VersionString);
                using (var stream = new MemoryStream())
                {
                    Assert.True(await version.CopyToAsync(stream));
                    Assert.Equal("hello", Encoding.UTF8.GetString(stream.ToArray()));
                }
                using (var stream = new MemoryStream())
                {
                    Assert.True(await document.CopyToAsync(stream));
                    Assert.Equal("hello quarterly numbers", Encoding.UTF8.GetString(stream.ToArray()));
                }

                var tasks = new SPListCache(context, context.Web, site.TasksId);
                await tasks.MountAsync();
                SPItemCache task = await FirstItemAsync(context, tasks);

                Assert.Equal("Call supplier", task.Title);
                Assert.True(task.HasAttachments);
                SPAttachmentCache attachment = Assert.Single(await task.Attachments);
                Assert.Equal("notes.txt", attachment.Name);
                Assert.Equal(site.WebUrl + "/Lists/Tasks/Attachments/1/notes.txt", attachment.Url);
            }
        }

        /// <summary>The list's first item entry over REST, as an item of the list.</summary>
        private static async Task<SPItemCache> FirstItemAsync(SPClaimsContext context, SPListCache list)
        {
            XPathDocument items = await context.GetDocumentAsyncWithRetry(string.Format(SPServices.Items, list.ParentWeb.Url.TrimEnd('/'), list.ID));
            XPathNavigator properties = items.CreateNavigator().SelectSingleNode("//m:properties", SPClaimsContext.DefaultNamespaces);
            Assert.NotNull(properties);
            return new SPItemCache(list, properties);
        }
    }
}
