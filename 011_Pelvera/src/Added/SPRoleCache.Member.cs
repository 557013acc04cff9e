// A role entry of a list's permissions as the Permissions web service lists it (a member and its rights mask), for
// 014's list permission export (PermissionDataProvider, its 2007 path), which reads the roles by member.
namespace Pelvera.SharePoint.Core
{
    public sealed partial class SPRoleCache
    {
        /// <summary>The user or group the entry grants the mask to.</summary>
        public string MemberName;

        internal SPRoleCache(string memberName, long permissionMask)
        {
            MemberName = memberName;
            Name = memberName;
            Title = memberName;
            PermissionMask = permissionMask;
        }

        public string GetMemberName() => MemberName ?? Name;

        public long GetPermissionMask() => PermissionMask;
    }
}
