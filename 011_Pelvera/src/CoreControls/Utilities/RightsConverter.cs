/*
 * Translates a flags value of SPRoleCache.SPRights into the matching SPRoleCache.SPBasePermission
 * flags. ConvertRightsToBasePermission is the entry point: it tests the incoming mask one right at
 * a time and, for each right present, asks GetEquivalentBasePermission for the base permissions
 * that right stands for, OR-ing the answers together. GetEquivalentBasePermission compares its
 * argument with each right by equality, so a combined mask belongs in
 * ConvertRightsToBasePermission. Both methods are static and keep no state, so call order does not
 * matter.
 */
using Pelvera.SharePoint.Core;

namespace CoreControls.Utilities
{
    /// <summary>
    /// Holds only static members; nothing here needs an instance.
    /// </summary>
    internal class RightsConverter
    {

        /// <summary>
        /// Builds the result as a union: every tested right whose bits are all set in rights adds
        /// its mapped base permissions, and because OR is order-free the sequence of the checks
        /// below does not change the outcome. A right that is not tested below adds nothing.
        /// </summary>
        public static SPRoleCache.SPBasePermission ConvertRightsToBasePermission(SPRoleCache.SPRights rights)
        {
            // Starting from EmptyMask means a rights value with none of the tested rights set
            // comes back as EmptyMask.
            SPRoleCache.SPBasePermission permission = SPRoleCache.SPBasePermission.EmptyMask;
            // Only an exact FullMask takes this shortcut and maps straight to the base FullMask;
            // any other value, even one sharing many bits with it, goes through the per-right
            // checks.
            if (rights == SPRoleCache.SPRights.FullMask)
            {
                permission |= SPRoleCache.SPBasePermission.FullMask;
                return permission;
            }

            // Each test uses (rights & X) == X, so it passes only when every bit of X is present
            // in rights, not merely some of them.
            if ((rights & SPRoleCache.SPRights.AddAndCustomizePages) == SPRoleCache.SPRights.AddAndCustomizePages)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.AddAndCustomizePages);
            }

            if ((rights & SPRoleCache.SPRights.AddDelPrivateWebParts) == SPRoleCache.SPRights.AddDelPrivateWebParts)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.AddDelPrivateWebParts);
            }

            if ((rights & SPRoleCache.SPRights.AddListItems) == SPRoleCache.SPRights.AddListItems)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.AddListItems);
            }

            if ((rights & SPRoleCache.SPRights.ApplyStyleSheets) == SPRoleCache.SPRights.ApplyStyleSheets)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ApplyStyleSheets);
            }

            if ((rights & SPRoleCache.SPRights.ApplyThemeAndBorder) == SPRoleCache.SPRights.ApplyThemeAndBorder)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ApplyThemeAndBorder);
            }

            if ((rights & SPRoleCache.SPRights.BrowseDirectories) == SPRoleCache.SPRights.BrowseDirectories)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.BrowseDirectories);
            }

            if ((rights & SPRoleCache.SPRights.BrowseUserInfo) == SPRoleCache.SPRights.BrowseUserInfo)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.BrowseUserInfo);
            }

            if ((rights & SPRoleCache.SPRights.CancelCheckOut) == SPRoleCache.SPRights.CancelCheckOut)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.CancelCheckOut);
            }

            // CreatePersonalGroups passes this test normally, but GetEquivalentBasePermission
            // returns EmptyMask for it, so it adds nothing to the result.
            if ((rights & SPRoleCache.SPRights.CreatePersonalGroups) == SPRoleCache.SPRights.CreatePersonalGroups)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.CreatePersonalGroups);
            }

            if ((rights & SPRoleCache.SPRights.CreateSSCSite) == SPRoleCache.SPRights.CreateSSCSite)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.CreateSSCSite);
            }

            if ((rights & SPRoleCache.SPRights.DeleteListItems) == SPRoleCache.SPRights.DeleteListItems)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.DeleteListItems);
            }

            if ((rights & SPRoleCache.SPRights.EditListItems) == SPRoleCache.SPRights.EditListItems)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.EditListItems);
            }

            // As with CreatePersonalGroups, ManageListPermissions maps to EmptyMask, so this check
            // leaves permission unchanged.
            if ((rights & SPRoleCache.SPRights.ManageListPermissions) == SPRoleCache.SPRights.ManageListPermissions)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManageListPermissions);
            }

            if ((rights & SPRoleCache.SPRights.ManageLists) == SPRoleCache.SPRights.ManageLists)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManageLists);
            }

            if ((rights & SPRoleCache.SPRights.ManagePersonalViews) == SPRoleCache.SPRights.ManagePersonalViews)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManagePersonalViews);
            }

            if ((rights & SPRoleCache.SPRights.ManageRoles) == SPRoleCache.SPRights.ManageRoles)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManageRoles);
            }

            if ((rights & SPRoleCache.SPRights.ManageSubWebs) == SPRoleCache.SPRights.ManageSubWebs)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManageSubWebs);
            }

            if ((rights & SPRoleCache.SPRights.ManageWeb) == SPRoleCache.SPRights.ManageWeb)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ManageWeb);
            }

            // Worked example: for rights holding OpenWeb and ViewPages, this step adds Open,
            // ViewFormPages, UseClientIntegration and UseRemoteAPIs, and the ViewPages step adds
            // ViewPages plus UseClientIntegration and UseRemoteAPIs again; OR keeps the shared
            // flags once, giving the union of those five named flags.
            if ((rights & SPRoleCache.SPRights.OpenWeb) == SPRoleCache.SPRights.OpenWeb)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.OpenWeb);
            }

            if ((rights & SPRoleCache.SPRights.UpdatePersonalWebParts) == SPRoleCache.SPRights.UpdatePersonalWebParts)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.UpdatePersonalWebParts);
            }

            if ((rights & SPRoleCache.SPRights.ViewListItems) == SPRoleCache.SPRights.ViewListItems)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ViewListItems);
            }

            if ((rights & SPRoleCache.SPRights.ViewPages) == SPRoleCache.SPRights.ViewPages)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ViewPages);
            }

            if ((rights & SPRoleCache.SPRights.ViewUsageData) == SPRoleCache.SPRights.ViewUsageData)
            {
                permission |= GetEquivalentBasePermission(SPRoleCache.SPRights.ViewUsageData);
            }

            // Reached for every rights value other than an exact FullMask, including one with none
            // of the tested rights, which returns EmptyMask.
            return permission;
        }

        /// <summary>
        /// Maps a single right to the base permissions it implies by comparing rights with each
        /// name using == rather than a bit test, so a combined mask only gets a mapping where it
        /// equals one of the tested names exactly and otherwise comes back as EmptyMask. Some
        /// rights expand to several base permissions, others to exactly one of the same name.
        /// </summary>
        public static SPRoleCache.SPBasePermission GetEquivalentBasePermission(SPRoleCache.SPRights rights)
        {
            // The accumulator starts empty and each matching branch ORs into it, so the result is
            // EmptyMask when no branch matches.
            SPRoleCache.SPBasePermission permission = SPRoleCache.SPBasePermission.EmptyMask;
            // ManageListPermissions and CreatePersonalGroups are set to EmptyMask explicitly, so
            // they map to no base permission at all; the later ifs still run, but none of them
            // tests these two names.
            if (rights == SPRoleCache.SPRights.ManageListPermissions)
            {
                permission = SPRoleCache.SPBasePermission.EmptyMask;
            }

            else if (rights == SPRoleCache.SPRights.CreatePersonalGroups)
            {
                permission = SPRoleCache.SPBasePermission.EmptyMask;
            }

            // From here on the tests are separate ifs rather than an else-if chain, and each ORs
            // into permission instead of overwriting it.
            if (rights == SPRoleCache.SPRights.OpenWeb)
            {
                // OpenWeb widens to four base permissions, two of which, UseClientIntegration and
                // UseRemoteAPIs, also come from ViewPages.
                permission = permission
                    | SPRoleCache.SPBasePermission.Open
                    | SPRoleCache.SPBasePermission.ViewFormPages
                    | SPRoleCache.SPBasePermission.UseClientIntegration
                    | SPRoleCache.SPBasePermission.UseRemoteAPIs;
            }

            if (rights == SPRoleCache.SPRights.ViewListItems)
            {
                // ViewListItems also grants opening items, viewing versions and creating alerts.
                permission = permission
                    | SPRoleCache.SPBasePermission.ViewListItems
                    | SPRoleCache.SPBasePermission.OpenItems
                    | SPRoleCache.SPBasePermission.ViewVersions
                    | SPRoleCache.SPBasePermission.CreateAlerts;
            }

            if (rights == SPRoleCache.SPRights.ViewPages)
            {
                permission = permission
                    | SPRoleCache.SPBasePermission.ViewPages
                    | SPRoleCache.SPBasePermission.UseClientIntegration
                    | SPRoleCache.SPBasePermission.UseRemoteAPIs;
            }

            if (rights == SPRoleCache.SPRights.ManageRoles)
            {
                // ManageRoles maps to both managing and enumerating permissions.
                permission = permission
                    | SPRoleCache.SPBasePermission.ManagePermissions
                    | SPRoleCache.SPBasePermission.EnumeratePermissions;
            }

            if (rights == SPRoleCache.SPRights.ManageLists)
            {
                // ManageLists also brings ApproveItems; likewise ManageWeb below adds
                // ManageAlerts, DeleteListItems adds DeleteVersions and EditListItems adds
                // EditMyUserInfo.
                permission = permission
                    | SPRoleCache.SPBasePermission.ApproveItems
                    | SPRoleCache.SPBasePermission.ManageLists;
            }

            if (rights == SPRoleCache.SPRights.ManageWeb)
            {
                permission = permission
                    | SPRoleCache.SPBasePermission.ManageWeb
                    | SPRoleCache.SPBasePermission.ManageAlerts;
            }

            if (rights == SPRoleCache.SPRights.DeleteListItems)
            {
                permission = permission
                    | SPRoleCache.SPBasePermission.DeleteListItems
                    | SPRoleCache.SPBasePermission.DeleteVersions;
            }

            if (rights == SPRoleCache.SPRights.EditListItems)
            {
                permission = permission
                    | SPRoleCache.SPBasePermission.EditListItems
                    | SPRoleCache.SPBasePermission.EditMyUserInfo;
            }

            // From here each right maps one-to-one onto the base permission of the same name.
            if (rights == SPRoleCache.SPRights.AddAndCustomizePages)
            {
                permission |= SPRoleCache.SPBasePermission.AddAndCustomizePages;
            }

            if (rights == SPRoleCache.SPRights.AddDelPrivateWebParts)
            {
                permission |= SPRoleCache.SPBasePermission.AddDelPrivateWebParts;
            }

            if (rights == SPRoleCache.SPRights.AddListItems)
            {
                permission |= SPRoleCache.SPBasePermission.AddListItems;
            }

            if (rights == SPRoleCache.SPRights.ApplyStyleSheets)
            {
                permission |= SPRoleCache.SPBasePermission.ApplyStyleSheets;
            }

            if (rights == SPRoleCache.SPRights.ApplyThemeAndBorder)
            {
                permission |= SPRoleCache.SPBasePermission.ApplyThemeAndBorder;
            }

            if (rights == SPRoleCache.SPRights.BrowseDirectories)
            {
                permission |= SPRoleCache.SPBasePermission.BrowseDirectories;
            }

            if (rights == SPRoleCache.SPRights.BrowseUserInfo)
            {
                permission |= SPRoleCache.SPBasePermission.BrowseUserInfo;
            }

            if (rights == SPRoleCache.SPRights.CancelCheckOut)
            {
                permission |= SPRoleCache.SPBasePermission.CancelCheckOut;
            }

            if (rights == SPRoleCache.SPRights.CreateSSCSite)
            {
                permission |= SPRoleCache.SPBasePermission.CreateSSCSite;
            }

            if (rights == SPRoleCache.SPRights.ManagePersonalViews)
            {
                permission |= SPRoleCache.SPBasePermission.ManagePersonalViews;
            }

            if (rights == SPRoleCache.SPRights.ManageSubWebs)
            {
                permission |= SPRoleCache.SPBasePermission.ManageSubWebs;
            }

            if (rights == SPRoleCache.SPRights.UpdatePersonalWebParts)
            {
                permission |= SPRoleCache.SPBasePermission.UpdatePersonalWebParts;
            }

            if (rights == SPRoleCache.SPRights.ViewUsageData)
            {
                permission |= SPRoleCache.SPBasePermission.ViewUsageData;
            }

            // For a right not named in any test above, no branch fires and EmptyMask is returned.
            return permission;
        }
    }
}
