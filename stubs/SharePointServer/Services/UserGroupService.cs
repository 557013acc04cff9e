// Stand-in for SharePoint's /_vti_bin/UserGroup.asmx (directory service).
// Called operations: GetUserCollectionFromSite/Web, GetAllUserCollectionFromWeb, GetGroupCollectionFromSite/Web,
// GetUserCollectionFromGroup, GetUserCollectionFromRole, GetGroupCollectionFromRole, GetUserInfo, GetGroupInfo,
// GetRoleCollectionFromWeb, GetRolesAndPermissionsForSite (SoapRequestManager members/roles, SPWeb, SPUserGroup).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class UserGroupService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            var site = web.Site;
            string op = call.Operation;
            string body;
            switch (op)
            {
                case "GetUserCollectionFromSite":
                    body = Users(site.Users.OfType<JObject>());
                    break;
                case "GetUserCollectionFromWeb":
                    body = Users(Security.PrincipalsOf(web).Select(site.UserById).Where(u => u != null));
                    break;
                case "GetAllUserCollectionFromWeb":
                {
                    var ids = new HashSet<int>(Security.PrincipalsOf(web));
                    foreach (var g in site.Groups.OfType<JObject>().Where(g => ids.Contains((int)g["Id"])).ToList())
                        foreach (var m in (JArray)g["Users"] ?? new JArray()) ids.Add((int)m);
                    // The caller (SPWeb's role-assignment loader) reads the web's groups from the same reply.
                    body = Users(site.Users.OfType<JObject>().Where(u => ids.Contains((int)u["Id"])))
                        + Groups(site, site.Groups.OfType<JObject>().Where(g => ids.Contains((int)g["Id"])));
                    break;
                }
                case "GetGroupCollectionFromSite":
                    body = Groups(site, site.Groups.OfType<JObject>());
                    break;
                case "GetGroupCollectionFromWeb":
                    body = Groups(site, Security.PrincipalsOf(web).Select(site.GroupById).Where(g => g != null));
                    break;
                case "GetUserCollectionFromGroup":
                {
                    var g = site.GroupByName(call.Text("groupName")) ?? throw Missing("Group cannot be found.");
                    body = Users(((JArray)g["Users"] ?? new JArray()).Select(id => site.UserById((int)id)).Where(u => u != null));
                    break;
                }
                case "GetUserCollectionFromRole":
                case "GetGroupCollectionFromRole":
                {
                    var role = site.RoleDefinitions.OfType<JObject>().FirstOrDefault(r => string.Equals((string)r["Name"], call.Text("roleName"), StringComparison.OrdinalIgnoreCase));
                    if (role == null)
                    {
                        // Before version 12 a site group is a role: the permissions name it as RoleName and callers ask for its members here.
                        var asGroup = site.GroupByName(call.Text("roleName")) ?? throw Missing("Role cannot be found.");
                        body = op == "GetUserCollectionFromRole"
                            ? Users(((JArray)asGroup["Users"] ?? new JArray()).Select(id => site.UserById((int)id)).Where(u => u != null))
                            : Groups(site, Enumerable.Empty<JObject>());
                        break;
                    }
                    var ids = web.EffectiveRoleAssignments.OfType<JObject>()
                        .Where(a => ((JArray)a["RoleDefinitionIds"] ?? new JArray()).Any(r => (int)r == (int)role["Id"]))
                        .Select(a => (int)a["PrincipalId"]).ToList();
                    body = op == "GetUserCollectionFromRole"
                        ? Users(ids.Select(site.UserById).Where(u => u != null))
                        : Groups(site, ids.Select(site.GroupById).Where(g => g != null));
                    break;
                }
                case "GetUserInfo":
                {
                    var u = site.UserByLogin(call.Text("userLoginName")) ?? throw Missing("User cannot be found.");
                    body = User(u);
                    break;
                }
                case "GetGroupInfo":
                {
                    var g = site.GroupByName(call.Text("groupName")) ?? throw Missing("Group cannot be found.");
                    body = Group(site, g);
                    break;
                }
                case "GetRoleCollectionFromWeb":
                    body = Roles(site);
                    break;
                case "GetRolesAndPermissionsForSite":
                    body = Roles(site) + "<Permissions>" + Security.PermissionElements(site, web.EffectiveRoleAssignments, req.Server.Version) + "</Permissions>";
                    break;
                default:
                    return null;
            }
            return SoapReply.Markup(op + "Result", "<" + op + " xmlns=\"http://schemas.microsoft.com/sharepoint/soap/directory/\">" + body + "</" + op + ">");
        }

        private static SoapFaultException Missing(string text) => new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.", text);

        public static string User(JObject u)
        {
            return "<User" + Soap.Attr("ID", (int)u["Id"]) + Soap.Attr("Sid", "") + Soap.Attr("Name", (string)u["Title"] ?? "")
                + Soap.Attr("LoginName", (string)u["LoginName"] ?? "") + Soap.Attr("Email", (string)u["Email"] ?? "") + Soap.Attr("Notes", "")
                + Soap.Attr("IsSiteAdmin", Soap.Bool((bool)(u["IsSiteAdmin"] ?? false))) + Soap.Attr("IsDomainGroup", Soap.Bool((bool)(u["IsDomainGroup"] ?? false)))
                + Soap.Attr("Flags", 0) + " />";
        }

        private static string Users(IEnumerable<JObject> users)
        {
            var sb = new StringBuilder("<Users>");
            foreach (var u in users) sb.Append(User(u));
            return sb.Append("</Users>").ToString();
        }

        public static string Group(StoreSite site, JObject g)
        {
            int owner = (int?)g["OwnerId"] ?? 0;
            return "<Group" + Soap.Attr("ID", (int)g["Id"]) + Soap.Attr("Name", (string)g["Title"] ?? "") + Soap.Attr("Description", (string)g["Description"] ?? "")
                + Soap.Attr("OwnerID", owner) + Soap.Attr("OwnerIsUser", Soap.Bool(site.UserById(owner) != null)) + " />";
        }

        private static string Groups(StoreSite site, IEnumerable<JObject> groups)
        {
            var sb = new StringBuilder("<Groups>");
            foreach (var g in groups) sb.Append(Group(site, g));
            return sb.Append("</Groups>").ToString();
        }

        private static string Roles(StoreSite site)
        {
            var sb = new StringBuilder("<Roles>");
            foreach (var r in site.RoleDefinitions.OfType<JObject>().OrderBy(r => (int?)r["Order"] ?? 0))
                sb.Append("<Role").Append(Soap.Attr("ID", (long)r["Id"])).Append(Soap.Attr("Name", (string)r["Name"]))
                  .Append(Soap.Attr("Description", (string)r["Description"] ?? "")).Append(Soap.Attr("Order", (int?)r["Order"] ?? 0))
                  .Append(Soap.Attr("Hidden", Soap.Bool((bool)(r["Hidden"] ?? false)))).Append(Soap.Attr("Type", RoleTypeName((int?)r["RoleTypeKind"] ?? 0)))
                  .Append(Soap.Attr("BasePermissions", Security.Mask(r).ToString(CultureInfo.InvariantCulture))).Append(" />");
            return sb.Append("</Roles>").ToString();
        }

        private static string RoleTypeName(int kind)
        {
            switch (kind)
            {
                case 1: return "Guest";
                case 2: return "Reader";
                case 3: return "Contributor";
                case 4: return "WebDesigner";
                case 5: return "Administrator";
                case 6: return "Editor";
                default: return "None";
            }
        }
    }

    /// <summary>Role assignments and permission masks, shared by UserGroup.asmx and Permissions.asmx.</summary>
    public static class Security
    {
        /// <summary>The 64-bit permission mask of a role definition (Low/High halves in the store).</summary>
        public static ulong Mask(JObject role)
        {
            ulong low = (ulong)((long)(role["Low"] ?? 0) & 0xFFFFFFFFL);
            ulong high = (ulong)((long)(role["High"] ?? 0) & 0xFFFFFFFFL);
            return (high << 32) | low;
        }

        public static IEnumerable<int> PrincipalsOf(StoreWeb web)
            => web.EffectiveRoleAssignments.OfType<JObject>().Select(a => (int)a["PrincipalId"]).Distinct();

        public static JArray AssignmentsOf(StoreList list)
            => (bool)(list.Json["HasUniqueRoleAssignments"] ?? false) ? list.RoleAssignments : list.Web.EffectiveRoleAssignments;

        /// <summary>
        /// &lt;Permission MemberID Mask MemberIsUser MemberGlobal UserLogin|GroupName+RoleName/&gt; per assignment.
        /// Servers before version 12 give 32-bit rights masks (full control is -1); later ones the 64-bit mask.
        /// </summary>
        public static string PermissionElements(StoreSite site, JArray assignments, string serverVersion)
        {
            var sb = new StringBuilder();
            foreach (var a in assignments.OfType<JObject>())
            {
                int pid = (int)a["PrincipalId"];
                ulong mask = 0;
                foreach (var rid in (JArray)a["RoleDefinitionIds"] ?? new JArray())
                {
                    var role = site.RoleDefinitions.OfType<JObject>().FirstOrDefault(r => (long)r["Id"] == (long)rid);
                    if (role != null) mask |= Mask(role);
                }
                var user = site.UserById(pid);
                var group = user == null ? site.GroupById(pid) : null;
                if (user == null && group == null) continue;
                int major;
                int.TryParse(serverVersion.Split('.')[0], out major);
                string maskText = major >= 12 ? unchecked((long)mask).ToString(CultureInfo.InvariantCulture)
                    : (mask == 0x7FFFFFFFFFFFFFFFUL ? -1 : unchecked((int)(uint)(mask & 0xFFFFFFFFUL))).ToString(CultureInfo.InvariantCulture);
                sb.Append("<Permission").Append(Soap.Attr("MemberID", pid)).Append(Soap.Attr("Mask", maskText))
                  .Append(Soap.Attr("MemberIsUser", Soap.Bool(user != null))).Append(Soap.Attr("MemberGlobal", Soap.Bool(group != null)));
                if (user != null) sb.Append(Soap.Attr("UserLogin", (string)user["LoginName"]));
                else sb.Append(Soap.Attr("GroupName", (string)group["Title"])).Append(Soap.Attr("RoleName", (string)group["Title"]));
                sb.Append(" />");
            }
            return sb.ToString();
        }
    }
}
