// The site users and groups web service proxy under the importer's namespace (BdcFields' SharePointItem,
// SiteContext, RemoteDocument; TaskRunner.SharePermissionsAndRoles imports the namespace); missing from the first commit. It is 032's proxy.
namespace Pelvera.Dockit.Importing.UserGroupManagement
{
    public class UserGroup : Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
    {
    }
}
