using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Pelvera.SPListX.HyperExport.Permissions;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 5, its last step: the permission export's membership document, with each group's members expanded,
    /// is written to an XML file through the export's file store and long-path file I/O.
    /// </summary>
    public class PermissionFileTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-perm-" + Guid.NewGuid().ToString("N"));

        [Fact]
        public void Membership_IsWrittenWithTheMembersOfEachGroup()
        {
            Directory.CreateDirectory(folder);
            string file = Path.Combine(folder, "Members.xml");
            var owners = new Group { Name = "Site Owners", Type = "SharePointGroup", ID = "3", OwnerTitle = "Site Owners" };
            owners.MemberCollection.Add(new Member { Name = "TEST\\alice", Id = 7, Title = "Alice", Type = "User" });
            owners.MemberCollection.Add(new Member { Name = "TEST\\bob", Id = 8, Title = "Bob", Type = "User" });
            var membership = new MembershipInformation();
            membership.GroupCollection.Add(owners);

            membership.SaveToFileAsync(file).Wait();

            XDocument written = XDocument.Load(file);
            XElement group = written.Descendants("Group").Single(g => (string)g.Attribute("Name") == "Site Owners");
            Assert.Equal(new[] { "TEST\\alice", "TEST\\bob" },
                group.Element("Members").Elements("Member").Select(m => (string)m.Attribute("Name")).ToArray());
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
