using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Microsoft.SharePoint.Client.Taxonomy;
using Newtonsoft.Json.Linq;
using Xunit;

namespace ServerServices.Tests
{
    /// <summary>
    /// The server services and the sandbox web part, hosted over HTTP and called the way the engines call them; what
    /// they write is read back through the client library stand-in over the same site store.
    /// </summary>
    [Collection("hosted")]
    public class ServerServicesTests
    {
        private readonly HostedServices _host;

        public ServerServicesTests(HostedServices host) { _host = host; }

        private ClientContext Client() { return new ClientContext(_host.SiteUrl); }

        private static StoreWeb Web() { return SiteStore.OpenWeb("127.0.0.1", "/sites/test"); }

        private static int User(string login) { return (int)Web().Site.EnsureUser(login, null, null)["Id"]; }

        /// <summary>Adds a list item through the client library and returns its server-relative URL.</summary>
        private string AddItem(string listTitle, int template, string title)
        {
            var ctx = Client();
            if (Web().ListByTitle(listTitle) == null)
            {
                ctx.Web.Lists.Add(new ListCreationInformation { Title = listTitle, TemplateType = template });
                ctx.ExecuteQuery();
            }
            var item = ctx.Web.Lists.GetByTitle(listTitle).AddItem(new ListItemCreationInformation());
            item["Title"] = title;
            item.Update();
            ctx.Load(item);
            ctx.ExecuteQuery();
            return (string)item["FileRef"];
        }

        private ListItem ReadItem(string url)
        {
            var ctx = Client();
            var item = ctx.Web.GetListItem(url);
            ctx.Load(item);
            ctx.ExecuteQuery();
            return item;
        }

        [Fact]
        public void Verify_RefusesCallsWithoutAValidHeaderAndGivesATicketToAValidOne()
        {
            var service = _host.Service<XPlicaService>("XPlica");
            Assert.Throws<SoapException>(() => service.Verify());

            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("not the parity"), ServiceVersion = "VersionNumber" };
            Assert.Throws<SoapException>(() => service.Verify());

            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("FetcherParity"), ServiceVersion = "0.0" };
            Assert.Throws<SoapHeaderException>(() => service.Verify());

            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("FetcherParity"), ServiceVersion = "VersionNumber" };
            Assert.True(service.Verify());
            Assert.False(string.IsNullOrEmpty(service.SPServiceHeaderValue.ServiceTicket));

            // an update with a ticket that Verify did not give is refused
            var url = AddItem("Tickets", 100, "ticket check");
            var details = new SPMetadataUpdateDetails { UpdateType = SPMetadataUpdateType.UpdateSystemDates, SystemDateUpdateType = SPSystemDateUpdateType.UpdateCreated, Created = new DateTime(2001, 1, 1, 0, 0, 0, DateTimeKind.Utc) };
            service.SPMetadataUpdaterHeaderValue = new SPMetadataUpdaterHeader { ServiceTicket = Guid.NewGuid().ToString(), RequestToken = ClientHeaders.RequestToken(2), RequestParity = ClientHeaders.Encrypt("RequestParity") };
            Assert.Throws<SoapException>(() => service.UpdateListItemSystemMetadata(url, details));
            Assert.NotEqual(2001, ((DateTime)ReadItem(url)["Created"]).Year);
        }

        [Fact]
        public void UpdateListItemSystemMetadata_SetsDatesAndAuthors()
        {
            var url = AddItem("Tasks", 100, "migrated task");
            int alice = User("TEST\\alice"), bob = User("TEST\\bob");
            var created = new DateTime(2003, 4, 5, 6, 7, 8, DateTimeKind.Utc);
            var modified = new DateTime(2004, 5, 6, 7, 8, 9, DateTimeKind.Utc);
            var details = new SPMetadataUpdateDetails
            {
                UpdateType = SPMetadataUpdateType.UpdateSystemDates | SPMetadataUpdateType.UpdateSystemUsers,
                SystemDateUpdateType = SPSystemDateUpdateType.UpdateCreated | SPSystemDateUpdateType.UpdateLastModified,
                SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy,
                Created = created, Modified = modified, CreatedBy = alice.ToString(), ModifiedBy = bob.ToString()
            };
            var service = _host.Service<XPlicaService>("XPlica");
            ClientHeaders.Connect(service, (int)details.UpdateType);

            service.UpdateListItemSystemMetadata(url, details);

            var item = ReadItem(url);
            Assert.Equal(created, ((DateTime)item["Created"]).ToUniversalTime());
            Assert.Equal(modified, ((DateTime)item["Modified"]).ToUniversalTime());
            Assert.Equal(alice, ((FieldUserValue)item["Author"]).LookupId);
            Assert.Equal(bob, ((FieldUserValue)item["Editor"]).LookupId);
        }

        [Fact]
        public void ImporterService_VerifiesItsOwnHeadersAndSetsTheItemsDatesAndAuthors()
        {
            // 025 (the importer's service under _vti_bin/DocKIT), with its own handshake values (placeholders).
            var url = AddItem("Imported", 100, "imported item");
            int carol = User("TEST\\carol");
            var created = new DateTime(2002, 3, 4, 5, 6, 7, DateTimeKind.Utc);
            var details = new SPMetadataUpdateDetails
            {
                UpdateType = SPMetadataUpdateType.UpdateSystemDates | SPMetadataUpdateType.UpdateSystemUsers,
                SystemDateUpdateType = SPSystemDateUpdateType.UpdateCreated,
                SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy,
                Created = created, CreatedBy = carol.ToString()
            };
            var service = _host.Service<XPlicaService>("DocKIT");
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("FetcherParity"), ServiceVersion = "ServiceVersion" };
            Assert.Throws<SoapException>(() => service.Verify());
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("ParityConstant"), ServiceVersion = "ServiceVersion" };
            Assert.True(service.Verify());
            service.SPMetadataUpdaterHeaderValue = new SPMetadataUpdaterHeader
            {
                ServiceTicket = service.SPServiceHeaderValue.ServiceTicket,
                RequestToken = ClientHeaders.RequestToken((int)details.UpdateType),
                RequestParity = ClientHeaders.Encrypt("UpdaterParityConstant")
            };

            service.UpdateListItemSystemMetadata(url, details);

            var item = ReadItem(url);
            Assert.Equal(created, ((DateTime)item["Created"]).ToUniversalTime());
            Assert.Equal(carol, ((FieldUserValue)item["Author"]).LookupId);
        }

        [Fact]
        public void UpdateSystemMetadata_ApprovesAFileAndOverwriteCheckInChecksItIn()
        {
            var ctx = Client();
            ctx.Web.Lists.Add(new ListCreationInformation { Title = "Contracts", TemplateType = 101 });
            ctx.ExecuteQuery();
            var store = Web().ListByTitle("Contracts");
            store.Json["EnableModeration"] = true;
            store.Save();
            ctx = Client();
            var folder = ctx.Web.GetFolderByServerRelativeUrl("/sites/test/Contracts");
            folder.Files.Add(new FileCreationInformation { Url = "a.txt", Content = Encoding.UTF8.GetBytes("a"), Overwrite = true });
            folder.Files.Add(new FileCreationInformation { Url = "b.txt", Content = Encoding.UTF8.GetBytes("b"), Overwrite = true });
            ctx.ExecuteQuery();
            Assert.Equal(2, (int)Web().ListByTitle("Contracts").ItemByUrl("/sites/test/Contracts/a.txt")["Values"]["_ModerationStatus"]);

            var details = new SPMetadataUpdateDetails
            {
                UpdateType = SPMetadataUpdateType.UpdateApprovalStatus | SPMetadataUpdateType.UpdateSystemDates,
                SystemDateUpdateType = SPSystemDateUpdateType.UpdateLastModified,
                ApprovalStatusType = SPContentApprovalStatusType.Approved,
                Modified = new DateTime(2005, 1, 2, 3, 4, 5, DateTimeKind.Utc), Comment = "approved in source"
            };
            var service = _host.Service<XPlicaService>("XPlica");
            ClientHeaders.Connect(service, (int)details.UpdateType);
            service.UpdateSystemMetadata("/sites/test/Contracts/a.txt", details);

            var values = Web().ListByTitle("Contracts").ItemByUrl("/sites/test/Contracts/a.txt")["Values"];
            Assert.Equal(0, (int)values["_ModerationStatus"]);
            Assert.Equal("approved in source", (string)values["_ModerationComments"]);

            ctx = Client();
            var file = ctx.Web.GetFileByServerRelativeUrl("/sites/test/Contracts/b.txt");
            file.CheckOut();
            ctx.ExecuteQuery();
            Assert.Throws<SoapException>(() => service.OverwriteCheckIn("/sites/test/Contracts/a.txt", "not checked out"));
            Assert.True(service.OverwriteCheckIn("/sites/test/Contracts/b.txt", "checked in by the migration"));
            ctx = Client();
            file = ctx.Web.GetFileByServerRelativeUrl("/sites/test/Contracts/b.txt");
            ctx.Load(file);
            ctx.ExecuteQuery();
            Assert.Equal(CheckOutType.None, file.CheckOutType);
        }

        [Fact]
        public void CreateList_CreateListColumn_AddView_AssociateContentTypes_OnThe2010Service()
        {
            var web = Web();
            web.ContentTypes.Add(new JObject { ["Id"] = "0x0100A1B2C3D4E5F60718293A4B5C6D7E8F90", ["Name"] = "Contract", ["Description"] = "", ["Group"] = "Custom", ["FieldRefs"] = new JArray("Title") });
            web.Save();
            // the 2010 service, which runs the 2007 service's list operations
            var service = _host.Service<XPlicaService14>("XPlica14");
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("XPlicaServiceHeader"), ServiceVersion = "XPlicaWSVersion2" };
            Assert.True(service.Verify());

            string error;
            service.CreateList("Projects", new ListCreationDetails { TemplateID = 100, ListUrl = "Lists/Projects", Description = "projects", QuickLaunch = true, EnableContentTypes = true }, out error);
            var schema = new XmlDocument();
            schema.LoadXml("<Field Type=\"Text\" DisplayName=\"Budget Code\" Name=\"BudgetCode\" />");
            Assert.Empty(service.CreateListColumn(new[] { new ColumnDetails { FieldSchema = schema.DocumentElement, DefaultView = "TRUE", ContentType = "TRUE" } }, "Projects"));
            var viewUrl = service.AddView("/sites/test/Lists/Projects", new ViewDetails { Title = "Open", ViewFields = new[] { "Title", "BudgetCode" }, ViewQuery = "", ViewType = "HTML", RowLimit = 10, Paged = true });
            Assert.Empty(service.AssociateContentTypes(new[] { "Contract" }, "Projects"));

            var ctx = Client();
            var list = ctx.Web.Lists.GetByTitle("Projects");
            ctx.Load(list.Fields);
            ctx.Load(list.Views);
            ctx.Load(list.ContentTypes);
            ctx.ExecuteQuery();
            Assert.Contains(list.Fields, f => f.InternalName == "BudgetCode" && f.Title == "Budget Code");
            var view = list.Views.Single(v => v.Title == "Open");
            Assert.EndsWith(viewUrl, view.ServerRelativeUrl);
            Assert.Contains(list.ContentTypes, c => c.Name == "Contract");
        }

        [Fact]
        public void UpdateListItem_SetsATermAndALookupValue()
        {
            AddItem("Customers", 100, "Contoso");
            var customers = Web().ListByTitle("Customers");
            var url = AddItem("Orders", 100, "order 1");
            var termId = Guid.NewGuid();
            var site = Web().Site;
            site.Json["TermStores"] = new JArray(new JObject
            {
                ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Managed Metadata Service",
                ["Groups"] = new JArray(new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Sales", ["TermSets"] = new JArray(new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Regions", ["Terms"] = new JArray(new JObject { ["Id"] = termId.ToString(), ["Name"] = "Europe", ["Terms"] = new JArray() }) }) })
            });
            site.Save();
            var orders = Web().ListByTitle("Orders");
            orders.Fields.Add("<Field ID=\"{" + Guid.NewGuid() + "}\" Name=\"Customer\" StaticName=\"Customer\" DisplayName=\"Customer\" Type=\"Lookup\" List=\"{" + customers.Id + "}\" ShowField=\"Title\" />");
            orders.Fields.Add("<Field ID=\"{" + Guid.NewGuid() + "}\" Name=\"Region\" StaticName=\"Region\" DisplayName=\"Region\" Type=\"TaxonomyFieldType\" />");
            orders.Save();

            var service = _host.Service<XPlicaService14>("XPlica14");
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("XPlicaServiceHeader"), ServiceVersion = "XPlicaWSVersion2" };
            Assert.True(service.Verify());
            var doc = new XmlDocument();
            doc.LoadXml("<Fields><XPlicaProperty XPlicaServiceFieldName=\"Customer\">1;#Contoso</XPlicaProperty>" +
                        "<XPlicaProperty XPlicaServiceFieldName=\"Region\">-1;#Europe|" + termId + "</XPlicaProperty></Fields>");
            service.UpdateListItem(url, true, doc.DocumentElement);

            var item = ReadItem(url);
            var customer = (FieldLookupValue)item["Customer"];
            Assert.Equal(1, customer.LookupId);
            Assert.Equal("Contoso", customer.LookupValue);
            var region = (TaxonomyFieldValue)item["Region"];
            Assert.Equal(termId.ToString(), region.TermGuid);
            Assert.Equal("Europe", region.Label);
        }

        [Fact]
        public void AddOrUpdateListItem_SavesAnItemWhoseXmlSetsOnlyADate()
        {
            var url = AddItem("Milestones", 100, "kick-off");
            var milestones = Web().ListByTitle("Milestones");
            milestones.Fields.Add("<Field ID=\"{" + Guid.NewGuid() + "}\" Name=\"DueDate\" StaticName=\"DueDate\" DisplayName=\"Due Date\" Type=\"DateTime\" />");
            milestones.Save();
            var service = _host.Service<XPlicaService14>("XPlica14");
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = ClientHeaders.Encrypt("XPlicaServiceHeader"), ServiceVersion = "XPlicaWSVersion2" };
            Assert.True(service.Verify());
            var doc = new XmlDocument();
            doc.LoadXml("<Fields><XPlicaProperty XPlicaServiceFieldName=\"DueDate\">2024-06-15T12:00:00Z</XPlicaProperty></Fields>");
            var details = new SPMetadataUpdateDetails { UpdateType = SPMetadataUpdateType.UpdateApprovalStatus, SuppressVersion = true };

            service.AddOrUpdateListItem(string.Empty, string.Empty, url, true, doc.DocumentElement, details);

            Assert.Equal(new DateTime(2024, 6, 15, 12, 0, 0, DateTimeKind.Utc), ((DateTime)ReadItem(url)["DueDate"]).ToUniversalTime());
        }

        [Fact]
        public void GetTermsByLabel_ReturnsOnlyTheTermsOfThatLabelWithTheirWssIds()
        {
            var asia = Guid.NewGuid();
            var site = Web().Site;
            site.Json["TermStores"] = new JArray(new JObject
            {
                ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Managed Metadata Service",
                ["Groups"] = new JArray(new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Sales", ["TermSets"] = new JArray(new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Regions", ["Terms"] = new JArray(
                    new JObject { ["Id"] = Guid.NewGuid().ToString(), ["Name"] = "Europe", ["Terms"] = new JArray() },
                    new JObject { ["Id"] = asia.ToString(), ["Name"] = "Asia", ["Terms"] = new JArray() }) }) })
            });
            site.Save();

            var terms = _host.Service<XPlicaService14>("XPlica14").GetTermsByLabel(Guid.NewGuid(), "Region", "Asia", true, 10);

            var term = Assert.Single(terms);
            Assert.Equal(asia.ToString(), term.TermGUID);
            int wssId;
            Assert.True(int.TryParse(term.TermWssID, out wssId));
        }

        private string Post(string body)
        {
            var request = (HttpWebRequest)WebRequest.Create(_host.SiteUrl + "/PelveraPages/SWebPart.aspx");
            request.Method = "POST";
            request.ContentType = "text/plain; charset=utf-8";
            var bytes = Encoding.UTF8.GetBytes(body);
            using (var s = request.GetRequestStream()) s.Write(bytes, 0, bytes.Length);
            using (var response = (HttpWebResponse)request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream()))
                return reader.ReadToEnd();
        }

        [Fact]
        public void SandboxWebPart_SetsDatesAndAuthorAndLogsABadItemIdInItsHiddenList()
        {
            var url = AddItem("Issues", 100, "issue 1");
            int carol = User("TEST\\carol");
            var site = "http://127.0.0.1:" + _host.Port + "/sites/test";
            // site & item & author & editor & created kind & created & modified kind & modified & status & comment &
            // discussion kind & discussion & folder & publish & list item
            Post(string.Join("&", site, url, carol.ToString(), carol.ToString(), "1", "2006-07-08T09:10:11", "1", "2007-08-09T10:11:12", "", "", "", "", "", "", "1"));

            var item = ReadItem(url);
            Assert.Equal(carol, ((FieldUserValue)item["Author"]).LookupId);
            Assert.Equal(carol, ((FieldUserValue)item["Editor"]).LookupId);
            Assert.Equal(DateTime.Parse("2006-07-08T09:10:11").ToUniversalTime(), ((DateTime)item["Created"]).ToUniversalTime());
            Assert.Equal(DateTime.Parse("2007-08-09T10:11:12").ToUniversalTime(), ((DateTime)item["Modified"]).ToUniversalTime());

            // site & list & title & item id & folder & item type: an id that is no number is logged
            Post(string.Join("&", site, "/sites/test/Lists/Issues", "copied", "not-an-id", "/sites/test/Lists/Issues", "1"));
            var log = Web().ListByTitle("XPlicaSolution");
            Assert.NotNull(log);
            Assert.True((bool)log.Json["Hidden"]);
            Assert.Single(log.Items);
        }

        [Fact]
        public void SandboxWebPart_LogsABadItemIdOfASubsiteInThatSubsitesHiddenList()
        {
            // The page sits in the site collection's root web; the request names a subsite.
            var subsite = "http://127.0.0.1:" + _host.Port + "/sites/test/team";
            var team = SiteStore.EnsureWeb(subsite, "Team");
            SiteStore.CreateList(team, "Tasks", 100);
            Post(string.Join("&", subsite, "/sites/test/team/Lists/Tasks", "copied", "not-an-id", "/sites/test/team/Lists/Tasks", "1"));
            var log = SiteStore.OpenWeb("127.0.0.1", "/sites/test/team").ListByTitle("XPlicaSolution");
            Assert.NotNull(log);
            Assert.True((bool)log.Json["Hidden"]);
            Assert.Single(log.Items);
        }
    }
}
