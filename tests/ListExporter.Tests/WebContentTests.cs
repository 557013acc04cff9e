using System;
using System.Net;
using System.Text;
using ExportRequests;
using WebContent;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 1, a page saved as MHTML: the archiver fetches the page (and each of its resources) from the site with the
    /// export's credentials through its content provider.
    /// </summary>
    public class WebContentTests : IClassFixture<StandInSite>
    {
        private readonly StandInSite site;

        public WebContentTests(StandInSite site)
        {
            this.site = site;
        }

        [Fact]
        public void ContentProvider_FetchesTheFileWithTheSitesCredentials()
        {
            var manager = new RequestManager(new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain), null, 0);

            ContentResult result = new HttpContentProvider().GetContent(site.SiteUrl + "/Shared Documents/readme.txt", manager);

            Assert.Equal("seeded text", Encoding.UTF8.GetString(result.Content));
            Assert.Equal("readme.txt", result.FileName);
        }

        [Fact]
        public void ContentProvider_GetsNothingWithoutValidCredentials()
        {
            var manager = new RequestManager(new NetworkCredential(StandInSite.Login, "wrong", StandInSite.Domain), null, 0);

            ContentResult result = new HttpContentProvider().GetContent(site.SiteUrl + "/Shared Documents/readme.txt", manager);

            Assert.Null(result.Content);
        }
    }
}
