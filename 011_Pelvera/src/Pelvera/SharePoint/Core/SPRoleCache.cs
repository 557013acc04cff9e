/*
 * Builds a permission-level record from one role XML node by running localized XPath queries
 * against it with SPClaimsContext.DefaultNamespaces. The constructor reads the scalar fields,
 * joins two mask nodes into one 64-bit PermissionMask, and expands that mask into a
 * PermissionKinds list through the static GetPermissionsFromMask. Title and Description come from
 * fixed localized text when the role type is one of six known types, and from the node itself
 * otherwise.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Xml.XPath;

using Pelvera.SharePoint.Core.Base;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.Windows.Logging;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Provides cache for PermissionSet.
    /// </summary>
    public sealed partial class SPRoleCache
    {
        /// <summary>
        /// Indicates the Permission ID.
        /// </summary>
        public string Id;

        /// <summary>
        /// Indicates the Title of the Permission.
        /// </summary>
        public string Title;

        /// <summary>
        /// Indicates the Name of the Permission.
        /// </summary>
        public string Name;

        /// <summary>
        /// Indicates the Description of Permission.
        /// </summary>
        public string Description;

        /// <summary>
        /// Indicates the PermissionMask.
        /// </summary>
        public long PermissionMask;

        /// <summary>
        /// Indicates whether is Hidden or not.
        /// </summary>
        public bool Hidden;

        /// <summary>
        /// Indicates the Order of the Permission.
        /// </summary>
        public string Order;

        /// <summary>
        /// Indicates the type of the Permission.
        /// </summary>
        public string Type;

        /// <summary>
        /// Indicates the PermissionKinds.
        /// </summary>
        public List<PermissionKind> PermissionKinds = null;

        /// <summary>
        /// Initializes cache for Permission.
        /// </summary>
        /// <param name="role">Indicates the role.</param>
        internal SPRoleCache(XPathNavigator role)
        {
            //Initializing basic permission set properties.
            Id = role.SelectSingleNode(UILocalized.RoleNodeIdXPath.Localize(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(UILocalized.RoleNodeIdException.Localize()).GetNodeValueOrEmpty();
            // Each required node passes through EnsureAvailability with its own message, while Id
            // above goes through GetNodeValueOrEmpty instead; ValueAsBoolean parses the xs:boolean
            // forms "true", "false", "1" or "0".
            Hidden = role.SelectSingleNode(UILocalized.RoleNodeHiddenXPath.Localize(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(UILocalized.RoleNodeHiddenException.Localize()).ValueAsBoolean;
            Order = role.SelectSingleNode(UILocalized.RoleNodeOrderXPath.Localize(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(UILocalized.RoleNodeOrderException.Localize()).Value;
            Type = role.SelectSingleNode(UILocalized.RoleNodeTypeXPath.Localize(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(UILocalized.RoleNodeTypeException.Localize()).Value;
            Name = role.SelectSingleNode(UILocalized.RoleNodeNameXPath.Localize(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(UILocalized.RoleNodeNameException.Localize()).Value;

            // The two mask parts are read without an availability check, unlike the fields above.
            long mask1 = role.SelectSingleNode(UILocalized.RoleNodePermissionMask1XPath.Localize(), SPClaimsContext.DefaultNamespaces).ValueAsLong;
            long mask2 = role.SelectSingleNode(UILocalized.RoleNodePermissionMask2XPath.Localize(), SPClaimsContext.DefaultNamespaces).ValueAsLong;
            // Shift binds tighter than OR, so mask1 fills the high 32 bits and mask2 the low ones;
            // for example mask1 = 1 and mask2 = 3 give 0x100000003.
            PermissionMask = mask1 << 32 | mask2;
            // The signed mask is reinterpreted as unsigned, so bit 63 remains a plain bit to test.
            PermissionKinds = GetPermissionsFromMask((ulong)PermissionMask);
            // The case labels are compared with exact, case-sensitive string equality against the
            // Type node's value.
            switch (Type)
            {
                case UILocalized.RoleNodeTypeLogged:
                    Title = UILocalized.RoleSPLLoggedTitle;
                    Description = UILocalized.RoleSPLLoggedDescription;
                    break;
                case UILocalized.RoleNodeTypeGuest:
                    Title = UILocalized.RoleSPLGuestTitle;
                    Description = UILocalized.RoleSPLGuestDescription;
                    break;
                case UILocalized.RoleNodeTypeContribute:
                    Title = UILocalized.RoleSPLContributeTitle;
                    Description = UILocalized.RoleSPLContributeDescription;
                    break;
                case UILocalized.RoleNodeTypeEdit:
                    Title = UILocalized.RoleSPLEditTitle;
                    Description = UILocalized.RoleSPLEditDescription;
                    break;
                case UILocalized.RoleNodeTypeRead:
                    Title = UILocalized.RoleSPLReadTitle;
                    Description = UILocalized.RoleSPLReadDescription;
                    break;
                case UILocalized.RoleNodeTypeFullControl:
                    Title = UILocalized.RoleSPLFullControlTitle;
                    Description = UILocalized.RoleSPLFullControlDescription;
                    break;
                // For any other type, Title reuses the name node and Description reads its own
                // node, and a missing node yields an empty value through GetNodeValueOrEmpty.
                default:
                    Title = role.SelectSingleNode(UILocalized.RoleNodeNameXPath.Localize(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                    Description = role.SelectSingleNode(UILocalized.RoleNodeDescriptionXPath.Localize(), SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                    break;
            }
        }

        /// <summary>
        /// Gets the permissions from mask.
        /// </summary>
        /// <param name="val">Indicates the Value.</param>
        /// <returns>Returns list of PermissionKind</returns>
        public static List<PermissionKind> GetPermissionsFromMask(ulong val)
        {
            // The list is created before the try so that a caller still gets a list, possibly
            // partly filled, if enumeration fails.
            List<PermissionKind> permList = new List<PermissionKind>();
            try
            {
                foreach (var perm in Enum.GetValues(typeof(PermissionKind)))
                {
                    // Turns the boxed enum value into a typed PermissionKind for the comparisons
                    // and the shift.
                    PermissionKind kind = (PermissionKind)Enum.Parse(typeof(PermissionKind), perm.ToString());

                    // These two members are skipped because they are not single bits; EmptyMask
                    // would give a shift count of -1, which C# masks to 63 for a ulong.
                    if (kind == PermissionKind.EmptyMask || kind == PermissionKind.FullMask)
                        continue;

                    ulong val1 = 1;
                    // Each kind's value n maps to bit n - 1; for example a kind with value 1 tests
                    // bit 0 and one with value 3 tests bit 2.
                    int shifter = (int)kind - 1;

                    ulong k = val1 << shifter;
                    // The kind is added only when its own bit is set in the mask, so kinds appear
                    // in the enum's value order.
                    if ((val & k) == k)
                        permList.Add(kind);
                }
            }
            catch (Exception e)
            {
                // Errors are logged with an empty correlation Guid and are not rethrown.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, PublicConstants.LogCategoryType, UILocalized.LogSourceGetPermissionsFromMask.Localize(), e.Message);
            }
            // Kinds added before any failure are kept in the returned list.
            return permList;
        }
    }
}
