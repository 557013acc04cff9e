using System;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.EnterpriseSearchManagement;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.PermissionManagement;
using Pelvera.SharePoint.Core.UserGroupManagement;
using Pelvera.SharePoint.Core.ViewManagement;
using Pelvera.SharePoint.Core.WebManagement;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// The reading jobs of part 011 through its SOAP helpers and proxies, against the stand-in server.
    /// </summary>
    [Collection("StandIn")]
    public class ReadingTests
    {
        private readonly StandInSite site;

        public ReadingTests(StandInSite site)
        {
            this.site = site;
        }

        private static XmlDocument Wrap(XmlNode node)
        {
            var doc = new XmlDocument();
            doc.LoadXml(node.OuterXml);
            return doc;
        }

        [Fact]
        public async Task EnumeratesWebsListsViewsFieldsAndContentTypes()
        {
            using (var webs = site.Proxy<Webs>("Webs.asmx"))
            {
                XmlNode webCollection = await webs.GetAllWebInformationAsync();
                Assert.Contains("/sites/test/sub", webCollection.OuterXml);
            }
            using (var lists = site.Proxy<Lists>("Lists.asmx"))
            {
                XmlNode listCollection = await lists.GetAllListInformationAsync();
                Assert.Contains("Documents", listCollection.OuterXml);
                Assert.Contains("Tasks", listCollection.OuterXml);

                XmlNode list = await ListsHelper.GetListAsync(lists, "Documents");
                Assert.Contains("FileLeafRef", list.OuterXml);

                XmlNode contentTypes = await lists.GetListContentTypesAsync(site.LibraryId.ToString());
                Assert.Contains("ContentType", contentTypes.OuterXml);
            }
            using (var views = site.Proxy<Views>("Views.asmx"))
            {
                XmlNode viewCollection = await views.GetAllViewInformationAsync(site.LibraryId.ToString());
                Assert.Contains("View", viewCollection.OuterXml);
            }
        }

        [Fact]
        public async Task AFailedCallEndsTheTaskWithTheServerError()
        {
            // The completion goes through AsyncHelpers.RunConfiguredAsync: a proxy whose context can't
            // be refreshed hands the server's fault on instead of reissuing the call.
            using (var webs = site.Proxy<Webs>("Webs.asmx"))
            {
                XmlNode web = await webs.GetWebInformationAsync(".");
                Assert.Contains("Test Site", web.OuterXml);

                var failed = webs.GetWebInformationAsync("/sites/nosuch");
                Assert.Same(failed, await Task.WhenAny(failed, Task.Delay(30000)));
                await Assert.ThrowsAsync<System.Web.Services.Protocols.SoapException>(() => failed);
            }
        }

        [Fact]
        public async Task ReadsDocumentsWithMetadataVersionsAttachmentsAndStream()
        {
            using (var lists = site.Proxy<Lists>("Lists.asmx"))
            {
                var doc = new XmlDocument();
                XmlElement query = doc.CreateElement("Query");
                XmlElement viewFields = doc.CreateElement("ViewFields");
                viewFields.InnerXml = "<FieldRef Name=\"Title\" /><FieldRef Name=\"FileRef\" />";
                XmlElement options = doc.CreateElement("QueryOptions");
                options.InnerXml = "<ViewAttributes Scope=\"RecursiveAll\" />";
                XmlNode items = await ListsHelper.GetListItemsAsync(lists, site.LibraryId.ToString(), "", query, viewFields, options);
                Assert.Contains("Quarterly report", items.OuterXml);
                Assert.Contains("report.txt", items.OuterXml);

                XmlNode versions = await ListsHelper.GetVersionCollectionAsync(lists, site.LibraryId.ToString(), "1", "_UIVersionString");
                Assert.Contains("Version", versions.OuterXml);

                XmlNode attachments = await lists.GetAttachmentCollectionAsync(site.TasksId, "1");
                Assert.Contains("notes.txt", attachments.OuterXml);
            }
            var handler = new HttpClientHandler { Credentials = site.Credentials, PreAuthenticate = true };
            using (var context = new SPClaimsContext(new Uri(site.WebUrl), handler))
            using (var stream = await context.GetStreamAsync(site.WebUrl + "/Shared%20Documents/report.txt"))
            using (var reader = new System.IO.StreamReader(stream))
            {
                Assert.Equal("hello quarterly numbers", reader.ReadToEnd());
            }
        }

        [Fact]
        public async Task ReadsRoleAssignmentsUsersAndGroups()
        {
            using (var permissions = site.Proxy<Permissions>("Permissions.asmx"))
            {
                XmlNode listPermissions = await permissions.GetListPermissionAsync(site.LibraryId.ToString());
                Assert.Contains("Permission", listPermissions.OuterXml);
                XmlNode webPermissions = await permissions.GetWebPermissionAsync(site.WebUrl);
                Assert.Contains("Permission", webPermissions.OuterXml);
            }
            using (var userGroup = site.Proxy<UserGroup>("UserGroup.asmx"))
            {
                XmlNode users = await userGroup.GetAllUserCollectionFromSiteAsync();
                Assert.Contains("alice", users.OuterXml, StringComparison.OrdinalIgnoreCase);
                XmlNode groups = await userGroup.GetAllGroupCollectionFromSiteAsync();
                Assert.Contains("Group", groups.OuterXml);
            }
        }

        [Fact]
        public async Task RunsKeywordSearch()
        {
            using (var search = site.Proxy<QueryService>("search.asmx"))
            {
                string packet = "<QueryPacket xmlns=\"urn:Microsoft.Search.Query\"><Query><Context><QueryText type=\"STRING\">quarterly</QueryText></Context></Query></QueryPacket>";
                string response = await SearchHelper.QueryAsync(search, packet);
                Assert.Contains("report.txt", response);
            }
        }
    }
}
