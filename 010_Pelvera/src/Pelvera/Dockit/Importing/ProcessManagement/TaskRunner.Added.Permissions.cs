// The id of a site group as TaskRunner.SharePermissionsAndRoles's IsSharePointGroup reads it (group.GetID(), parsed as a number), missing from
// the first commit; the group is the one TargetWeb.GetGroup finds in SharePoint's client library.
using System.Globalization;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    internal static class SiteGroupExtensions
    {
        internal static string GetID(this SP.Group group)
        {
            return group.Id.ToString(CultureInfo.InvariantCulture);
        }
    }
}
