using System.Linq;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Xunit;

namespace DocKIT.Tests
{
    [Collection("DataRoot")]
    public class MappingTests
    {
        [Fact]
        public void CharacterMappingProfileIsSavedAndReadBack()
        {
            using (new DataRoot())
            {
                CharacterMapping rules = new CharacterMapping();
                rules.Add("SharePoint");
                rules.Add("SharePoint", "#", "_");
                rules.Add("SharePoint", "&", "and");
                rules.Add("SharePoint", "#", "-");
                rules.Save();

                CharacterMapping loaded = new CharacterMapping();
                Assert.True(loaded.Exists("SharePoint"));
                var pairs = loaded.Mappings("SharePoint").Select(r => r["FindChars"] + "=" + r["ReplaceChars"]).ToArray();
                Assert.Equal(new[] { "#=_", "&=and" }, pairs);
                Assert.Null(loaded.Mappings("Missing"));
            }
        }

        [Fact]
        public void ColumnAndPermissionTemplatesAreSavedAndLoaded()
        {
            using (new DataRoot())
            {
                MappingSettings columns = MappingSettings.LoadTemplate("Contracts");
                Assert.False(MappingSettings.TemplateExists("Contracts"));
                columns.ColumnMapping.Columns.Add(new MappingColumns("Client", "Text", "Customer", "none"));
                columns.Save();
                Assert.True(MappingSettings.TemplateExists("Contracts"));
                MappingSettings loadedColumns = MappingSettings.LoadTemplate("Contracts");
                Assert.Equal("Contracts", loadedColumns.TemplateName);
                MappingColumns column = Assert.Single(loadedColumns.ColumnMapping.Columns);
                Assert.Equal("Customer", column.Source);
                Assert.Equal("Client", column.Destination);

                foreach (bool users in new[] { true, false })
                {
                    PermissionsMappingSettings permissions = PermissionsMappingSettings.Load("Staff", users, !users);
                    permissions.PermissionsMapping.UsersList.Add(new MappingUsers(@"NEW\ann", @"OLD\ann"));
                    permissions.PermissionsMapping.DomainsList.Add(new MappingDomains("NEW", "OLD"));
                    permissions.Save(users, !users);
                }
                PermissionsMappingSettings permissionMapping = PermissionsMappingSettings.Load("Staff", false, false);
                Assert.Empty(permissionMapping.PermissionsMapping.UsersList);
                PermissionsMappingSettings userMapping = PermissionsMappingSettings.Load("Staff", true, false);
                Assert.Equal(@"OLD\ann", userMapping.PermissionsMapping.UsersList.Single().Source);
                PermissionsMappingSettings domainMapping = PermissionsMappingSettings.Load("Staff", false, true);
                Assert.Equal("NEW", domainMapping.PermissionsMapping.DomainsList.Single().Destination);
            }
        }
    }
}
