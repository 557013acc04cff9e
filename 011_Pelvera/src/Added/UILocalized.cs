// String table of SPRoleCache (UILocalized). Its texts are not in the first commit: each member is a
// placeholder that returns its own name, written as the caller uses it (constants, as they label
// switch cases). Localize() hands a table entry on as it is.

namespace Pelvera.SharePoint.Core
{
    internal static class UILocalized
    {
        public const string LogSourceGetPermissionsFromMask = nameof(LogSourceGetPermissionsFromMask);
        public const string RoleNodeDescriptionXPath = nameof(RoleNodeDescriptionXPath);
        public const string RoleNodeHiddenException = nameof(RoleNodeHiddenException);
        public const string RoleNodeHiddenXPath = nameof(RoleNodeHiddenXPath);
        public const string RoleNodeIdException = nameof(RoleNodeIdException);
        public const string RoleNodeIdXPath = nameof(RoleNodeIdXPath);
        public const string RoleNodeNameException = nameof(RoleNodeNameException);
        public const string RoleNodeNameXPath = nameof(RoleNodeNameXPath);
        public const string RoleNodeOrderException = nameof(RoleNodeOrderException);
        public const string RoleNodeOrderXPath = nameof(RoleNodeOrderXPath);
        public const string RoleNodePermissionMask1XPath = nameof(RoleNodePermissionMask1XPath);
        public const string RoleNodePermissionMask2XPath = nameof(RoleNodePermissionMask2XPath);
        public const string RoleNodeTypeContribute = nameof(RoleNodeTypeContribute);
        public const string RoleNodeTypeEdit = nameof(RoleNodeTypeEdit);
        public const string RoleNodeTypeException = nameof(RoleNodeTypeException);
        public const string RoleNodeTypeFullControl = nameof(RoleNodeTypeFullControl);
        public const string RoleNodeTypeGuest = nameof(RoleNodeTypeGuest);
        public const string RoleNodeTypeLogged = nameof(RoleNodeTypeLogged);
        public const string RoleNodeTypeRead = nameof(RoleNodeTypeRead);
        public const string RoleNodeTypeXPath = nameof(RoleNodeTypeXPath);
        public const string RoleSPLContributeDescription = nameof(RoleSPLContributeDescription);
        public const string RoleSPLContributeTitle = nameof(RoleSPLContributeTitle);
        public const string RoleSPLEditDescription = nameof(RoleSPLEditDescription);
        public const string RoleSPLEditTitle = nameof(RoleSPLEditTitle);
        public const string RoleSPLFullControlDescription = nameof(RoleSPLFullControlDescription);
        public const string RoleSPLFullControlTitle = nameof(RoleSPLFullControlTitle);
        public const string RoleSPLGuestDescription = nameof(RoleSPLGuestDescription);
        public const string RoleSPLGuestTitle = nameof(RoleSPLGuestTitle);
        public const string RoleSPLLoggedDescription = nameof(RoleSPLLoggedDescription);
        public const string RoleSPLLoggedTitle = nameof(RoleSPLLoggedTitle);
        public const string RoleSPLReadDescription = nameof(RoleSPLReadDescription);
        public const string RoleSPLReadTitle = nameof(RoleSPLReadTitle);
    }

    internal static class PublicConstants
    {
        public const string LogCategoryType = nameof(LogCategoryType);
    }

    internal static class UILocalizedExtension
    {
        public static string Localize(this string entry) => entry;
    }
}
