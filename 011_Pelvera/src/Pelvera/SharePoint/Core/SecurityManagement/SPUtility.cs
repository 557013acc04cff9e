/*
 * Translates a set of SPRoleCache.SPRights flags into the matching SPRoleCache.SPBasePermission
 * flags. ConvertRightsToBasePermission tests the input against each right it knows, one right at a
 * time. For every right that is present, it asks GetEquivalentBasePermission for that single
 * right's permission bits and ORs them into a running result. The class keeps no state, so the two
 * static methods can be called in any order and from any thread.
 */
namespace Pelvera.SharePoint.Core.SecurityManagement
{
    using Pelvera.SharePoint;
    using Pelvera.SharePoint.Core;

    /// <summary>
    /// Holds only static helpers and keeps no fields, so nothing is shared between calls.
    /// </summary>
    class SPUtility
    {
        /// <summary>
        /// Builds the result by OR, so rights that map to overlapping permissions are harmless:
        /// both OpenWeb and ViewPages add UseClientIntegration and UseRemoteAPIs, and these bits
        /// end up set once. Bits in rights that none of the tests below name are ignored.
        /// </summary>
        public static SPRoleCache.SPBasePermission ConvertRightsToBasePermission(SPRoleCache.SPRights rights)
        {

            // Every branch ORs into this value, so the result can only gain bits, and an input
            // with none of the tested rights returns EmptyMask.
            SPRoleCache.SPBasePermission basePermission = SPRoleCache.SPBasePermission.EmptyMask;


            // For remote client users (SharePoint Foundation 2010 or newer), 
            // OR the equivalent BasePermissions.
            //
            if (rights == SPRoleCache.SPRights.FullMask)
            {
                // The exact-equality test means only a pure FullMask takes this shortcut. FullMask
                // combined with any other bits fails it and falls through to the per-right tests
                // below.
                basePermission |= SPRoleCache.SPBasePermission.FullMask;
                return basePermission;
            }
            // Each test is written as (rights & X) == X rather than != 0, so a right that spans
            // several bits counts only when all of its bits are present. The tests do not depend
            // on one another, so their order does not change the result.
            if ((rights & SPRoleCache.SPRights.AddAndCustomizePages) ==
                SPRoleCache.SPRights.AddAndCustomizePages)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.AddAndCustomizePages);

            if ((rights & SPRoleCache.SPRights.AddDelPrivateWebParts) ==
                SPRoleCache.SPRights.AddDelPrivateWebParts)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.AddDelPrivateWebParts);

            if ((rights & SPRoleCache.SPRights.AddListItems) ==
                SPRoleCache.SPRights.AddListItems)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.AddListItems);

            if ((rights & SPRoleCache.SPRights.ApplyStyleSheets) ==
                SPRoleCache.SPRights.ApplyStyleSheets)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ApplyStyleSheets);

            if ((rights & SPRoleCache.SPRights.ApplyThemeAndBorder) ==
                SPRoleCache.SPRights.ApplyThemeAndBorder)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ApplyThemeAndBorder);

            if ((rights & SPRoleCache.SPRights.BrowseDirectories) ==
                SPRoleCache.SPRights.BrowseDirectories)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.BrowseDirectories);

            if ((rights & SPRoleCache.SPRights.BrowseUserInfo) ==
                SPRoleCache.SPRights.BrowseUserInfo)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.BrowseUserInfo);

            if ((rights & SPRoleCache.SPRights.CancelCheckOut) ==
                SPRoleCache.SPRights.CancelCheckOut)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.CancelCheckOut);

            // CreatePersonalGroups is passed on like the others, but GetEquivalentBasePermission
            // maps it to EmptyMask, so it adds no bits beyond what EmptyMask holds.
            if ((rights & SPRoleCache.SPRights.CreatePersonalGroups) ==
                SPRoleCache.SPRights.CreatePersonalGroups)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.CreatePersonalGroups);

            if ((rights & SPRoleCache.SPRights.CreateSSCSite) ==
                SPRoleCache.SPRights.CreateSSCSite)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.CreateSSCSite);

            if ((rights & SPRoleCache.SPRights.DeleteListItems) ==
                SPRoleCache.SPRights.DeleteListItems)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.DeleteListItems);

            if ((rights & SPRoleCache.SPRights.EditListItems) ==
                SPRoleCache.SPRights.EditListItems)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.EditListItems);

            // ManageListPermissions, like CreatePersonalGroups, maps to EmptyMask in
            // GetEquivalentBasePermission.
            if ((rights & SPRoleCache.SPRights.ManageListPermissions) ==
                SPRoleCache.SPRights.ManageListPermissions)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManageListPermissions);

            if ((rights & SPRoleCache.SPRights.ManageLists) ==
                SPRoleCache.SPRights.ManageLists)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManageLists);

            if ((rights & SPRoleCache.SPRights.ManagePersonalViews) ==
                SPRoleCache.SPRights.ManagePersonalViews)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManagePersonalViews);

            if ((rights & SPRoleCache.SPRights.ManageRoles) ==
                SPRoleCache.SPRights.ManageRoles)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManageRoles);

            if ((rights & SPRoleCache.SPRights.ManageSubWebs) ==
                SPRoleCache.SPRights.ManageSubWebs)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManageSubWebs);

            if ((rights & SPRoleCache.SPRights.ManageWeb) ==
                SPRoleCache.SPRights.ManageWeb)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ManageWeb);

            // For example, rights = OpenWeb | ViewListItems passes this test and the ViewListItems
            // test. The result is then Open, ViewFormPages, UseClientIntegration, UseRemoteAPIs,
            // ViewListItems, OpenItems, ViewVersions and CreateAlerts.
            if ((rights & SPRoleCache.SPRights.OpenWeb) ==
                SPRoleCache.SPRights.OpenWeb)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.OpenWeb);

            if ((rights & SPRoleCache.SPRights.UpdatePersonalWebParts) ==
                SPRoleCache.SPRights.UpdatePersonalWebParts)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.UpdatePersonalWebParts);

            if ((rights & SPRoleCache.SPRights.ViewListItems) ==
                SPRoleCache.SPRights.ViewListItems)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ViewListItems);

            // ViewPages and OpenWeb both contribute UseClientIntegration and UseRemoteAPIs, so
            // either right alone is enough to grant them.
            if ((rights & SPRoleCache.SPRights.ViewPages) ==
                SPRoleCache.SPRights.ViewPages)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ViewPages);

            if ((rights & SPRoleCache.SPRights.ViewUsageData) ==
                SPRoleCache.SPRights.ViewUsageData)
                basePermission |=
                    GetEquivalentBasePermission(SPRoleCache.SPRights.ViewUsageData);

            // The returned value is the union of the per-right mappings for every tested right
            // found in the input.
            return basePermission;
        }

        /// <summary>
        /// Maps exactly one right to its permissions by == comparison, not by a bit test. A value
        /// that equals none of the listed rights, such as a combination of two rights, returns
        /// EmptyMask. ConvertRightsToBasePermission relies on this and always passes a single
        /// right.
        /// </summary>
        public static SPRoleCache.SPBasePermission GetEquivalentBasePermission(SPRoleCache.SPRights rights)
        {

            // Every later branch ORs onto this starting value, so the result always includes
            // EmptyMask's bits.
            SPRoleCache.SPBasePermission basePermission = SPRoleCache.SPBasePermission.EmptyMask;

            // These two rights set the value back to EmptyMask and no later branch matches them,
            // so they have no permission of their own.
            if (rights == SPRoleCache.SPRights.ManageListPermissions)
                basePermission = SPRoleCache.SPBasePermission.EmptyMask;
            else if (rights == SPRoleCache.SPRights.CreatePersonalGroups)
                basePermission = SPRoleCache.SPBasePermission.EmptyMask;

            // OpenWeb expands to four permissions, so opening a web also grants form-page viewing,
            // client integration and remote API use.
            if (rights == SPRoleCache.SPRights.OpenWeb)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.Open |
                    SPRoleCache.SPBasePermission.ViewFormPages |
                    SPRoleCache.SPBasePermission.UseClientIntegration |
                    SPRoleCache.SPBasePermission.UseRemoteAPIs;

            // ViewListItems also grants OpenItems, ViewVersions and CreateAlerts, so read access
            // to items carries version viewing and alert creation with it.
            if (rights == SPRoleCache.SPRights.ViewListItems)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.ViewListItems |
                    SPRoleCache.SPBasePermission.OpenItems |
                    SPRoleCache.SPBasePermission.ViewVersions |
                    SPRoleCache.SPBasePermission.CreateAlerts;

            // ViewPages adds the same two client/remote permissions as OpenWeb, on top of
            // ViewPages itself.
            if (rights == SPRoleCache.SPRights.ViewPages)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.ViewPages |
                    SPRoleCache.SPBasePermission.UseClientIntegration |
                    SPRoleCache.SPBasePermission.UseRemoteAPIs;

            // ManageRoles maps to both ManagePermissions and EnumeratePermissions; no permission
            // named ManageRoles is used.
            if (rights == SPRoleCache.SPRights.ManageRoles)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.ManagePermissions |
                    SPRoleCache.SPBasePermission.EnumeratePermissions;

            // ManageLists adds ApproveItems besides ManageLists.
            if (rights == SPRoleCache.SPRights.ManageLists)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.ApproveItems |
                    SPRoleCache.SPBasePermission.ManageLists;

            // ManageWeb adds ManageAlerts besides ManageWeb.
            if (rights == SPRoleCache.SPRights.ManageWeb)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.ManageWeb |
                    SPRoleCache.SPBasePermission.ManageAlerts;

            // DeleteListItems adds DeleteVersions besides DeleteListItems.
            if (rights == SPRoleCache.SPRights.DeleteListItems)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.DeleteListItems |
                    SPRoleCache.SPBasePermission.DeleteVersions;

            // EditListItems adds EditMyUserInfo besides EditListItems.
            if (rights == SPRoleCache.SPRights.EditListItems)
                basePermission = basePermission |
                    SPRoleCache.SPBasePermission.EditListItems |
                    SPRoleCache.SPBasePermission.EditMyUserInfo;

            //
            // The remaining rights all have a simple mapping to BasePermissions.
            //

            if (rights == SPRoleCache.SPRights.AddAndCustomizePages)
                basePermission |= SPRoleCache.SPBasePermission.AddAndCustomizePages;

            // From here on, each right maps to the permission of the same name, one to one.
            if (rights == SPRoleCache.SPRights.AddDelPrivateWebParts)
                basePermission |= SPRoleCache.SPBasePermission.AddDelPrivateWebParts;

            if (rights == SPRoleCache.SPRights.AddListItems)
                basePermission |= SPRoleCache.SPBasePermission.AddListItems;

            if (rights == SPRoleCache.SPRights.ApplyStyleSheets)
                basePermission |= SPRoleCache.SPBasePermission.ApplyStyleSheets;

            if (rights == SPRoleCache.SPRights.ApplyThemeAndBorder)
                basePermission |= SPRoleCache.SPBasePermission.ApplyThemeAndBorder;

            if (rights == SPRoleCache.SPRights.BrowseDirectories)
                basePermission |= SPRoleCache.SPBasePermission.BrowseDirectories;

            if (rights == SPRoleCache.SPRights.BrowseUserInfo)
                basePermission |= SPRoleCache.SPBasePermission.BrowseUserInfo;

            if (rights == SPRoleCache.SPRights.CancelCheckOut)
                basePermission |= SPRoleCache.SPBasePermission.CancelCheckOut;

            if (rights == SPRoleCache.SPRights.CreateSSCSite)
                basePermission |= SPRoleCache.SPBasePermission.CreateSSCSite;

            if (rights == SPRoleCache.SPRights.ManagePersonalViews)
                basePermission |= SPRoleCache.SPBasePermission.ManagePersonalViews;

            if (rights == SPRoleCache.SPRights.ManageSubWebs)
                basePermission |= SPRoleCache.SPBasePermission.ManageSubWebs;

            if (rights == SPRoleCache.SPRights.UpdatePersonalWebParts)
                basePermission |= SPRoleCache.SPBasePermission.UpdatePersonalWebParts;

            // ViewUsageData is the last branch. Any right not matched by a branch above leaves the
            // value at EmptyMask.
            if (rights == SPRoleCache.SPRights.ViewUsageData)
                basePermission |= SPRoleCache.SPBasePermission.ViewUsageData;

            // At most one branch group applies per call under the == tests, unless two rights
            // share the same numeric value.
            return basePermission;
        }
    }
}
