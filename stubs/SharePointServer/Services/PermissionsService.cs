// Stand-in for SharePoint's /_vti_bin/Permissions.asmx.
// Called operation: GetPermissionCollection(objectName, objectType "List" or "Web")
// (SoapRequestManager.GetPermissionCollectionForList, SPList, SPWeb permissions).
using System;

namespace SharePointServer
{
    public static class PermissionsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            if (call.Operation != "GetPermissionCollection") return null;
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            var site = web.Site;
            string type = call.Text("objectType");
            var assignments = string.Equals(type, "List", StringComparison.OrdinalIgnoreCase)
                ? Security.AssignmentsOf(StoreAccess.ListOrFault(web, call.Text("objectName")))
                : web.EffectiveRoleAssignments;
            string xml = "<GetPermissionCollection xmlns=\"http://schemas.microsoft.com/sharepoint/soap/directory/\"><Permissions>"
                + Security.PermissionElements(site, assignments, req.Server.Version) + "</Permissions></GetPermissionCollection>";
            return SoapReply.Markup("GetPermissionCollectionResult", xml);
        }
    }
}
