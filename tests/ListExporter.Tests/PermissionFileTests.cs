using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Reflection;
using System.Threading.Tasks;
using System.Xml.Linq;
using ExportTasks;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
using Pelvera.SPListX.Exporting.Model;
using PermissionExport;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 5: 014's permission export (PermissionsExporter, as ItemExporter6 runs it for a site) reads the site's role
    /// assignments and writes the membership file with each group's members expanded.
    /// </summary>
    [Collection(EngineSettings.Name)]
    public class PermissionFileTests : IClassFixture<StandInSite>, IDisposable
    {
        private readonly StandInSite site;
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-perm-" + Guid.NewGuid().ToString("N"));

        public PermissionFileTests(StandInSite site)
        {
            this.site = site;
            Directory.CreateDirectory(folder);
        }

        [Fact]
        public async Task SitePermissions_MembershipFileListsTheMembersOfEachGroup()
        {
            var credentials = new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain);
            using (var seed = new ClientContext(site.SiteUrl) { Credentials = credentials })
            {
                Microsoft.SharePoint.Client.Group owners = seed.Web.SiteGroups.Add(new GroupCreationInformation { Title = "Site Owners" });
                owners.Users.AddUser(seed.Web.EnsureUser("TEST\\bob"));
                owners.Users.AddUser(seed.Web.EnsureUser("TEST\\carol"));
                var bindings = new RoleDefinitionBindingCollection(seed);
                bindings.Add(seed.Web.RoleDefinitions.GetByType(RoleType.Administrator));
                seed.Web.RoleAssignments.Add(owners, bindings);
                seed.ExecuteQuery();
            }
            SharePointListExporter.TaskSettings = new TaskSettings();
            SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile = true;

            var handler = new HttpClientHandler { Credentials = credentials, PreAuthenticate = true };
            Dictionary<string, Dictionary<string, string>> result;
            using (var context = new SPClaimsContext(new Uri(site.SiteUrl), handler))
            {
                await context.MountAsync();
                // The family comes from the version the site reports, compared with prefixes that are string-table
                // placeholders here; the stand-in is a 2010 site, whose permissions are read over the client object model.
                typeof(SPClaimsContext).GetField("_versionFamily", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(context, SPVersionFamily.SharePoint2010);
                result = await new PermissionsExporter(new ExportApi.ExportContext(context.Web), folder).GetPermissionsAsync();
            }

            Assert.Single(result);
            string file = Assert.Single(Directory.GetFiles(folder));
            XElement group = XDocument.Load(file).Descendants("Group").Single(g => (string)g.Attribute("Name") == "Site Owners");
            Assert.Equal(new[] { "TEST\\bob", "TEST\\carol" }, group.Descendants("Member").Select(m => (string)m.Attribute("Name")).ToArray());
        }

        [Fact]
        public async Task SitePermissions_RolesTextListsEachPrincipalWithItsRoles()
        {
            var credentials = new NetworkCredential(StandInSite.Login, StandInSite.Password, StandInSite.Domain);
            using (var seed = new ClientContext(site.SiteUrl) { Credentials = credentials })
            {
                Microsoft.SharePoint.Client.Group auditors = seed.Web.SiteGroups.Add(new GroupCreationInformation { Title = "Auditors" });
                var bindings = new RoleDefinitionBindingCollection(seed);
                bindings.Add(seed.Web.RoleDefinitions.GetByType(RoleType.Reader));
                seed.Web.RoleAssignments.Add(auditors, bindings);
                seed.ExecuteQuery();
            }
            SharePointListExporter.TaskSettings = new TaskSettings();
            SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat = true;

            Dictionary<string, Dictionary<string, string>> result;
            using (var context = new SPClaimsContext(new Uri(site.SiteUrl), new HttpClientHandler { Credentials = credentials, PreAuthenticate = true }))
            {
                await context.MountAsync();
                // A 2010 site: the client object model exporter builds the roles text.
                typeof(SPClaimsContext).GetField("_versionFamily", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(context, SPVersionFamily.SharePoint2010);
                result = await new PermissionsExporter(new ExportApi.ExportContext(context.Web), folder).GetPermissionsAsync();
            }

            Assert.Contains(Assert.Single(result).Value.Values, v => v.Contains("Auditors") && v.Contains("Read"));
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
