/*
 * Flag values for permissions, stored in a ulong because several exceed 32 bits. Other than
 * EmptyMask and FullMask, each member is a single distinct bit, so a set is built with OR and
 * tested with (mask & flag) == flag. For example, ViewListItems | OpenItems is 0x21. Description
 * attributes give display text.
 */
namespace Pelvera.SPListX.Exporting.ProcessManagement
{
    using System;
    using System.ComponentModel;

    [Flags]
    public enum SPBasePermissions : ulong
    {
        [Description("Add and Customize Pages")]
        AddAndCustomizePages = 0x40000,
        [Description("Add/Remove Personal Web Parts")]
        AddDelPrivateWebParts = 0x10000000,
        [Description("Add Items")]
        AddListItems = 2,
        [Description("Apply Style Sheets")]
        ApplyStyleSheets = 0x100000,
        [Description("Apply Themes and Borders")]
        ApplyThemeAndBorder = 0x80000,
        [Description("Approve Items")]
        ApproveItems = 0x10,
        [Description("Browse Directories")]
        BrowseDirectories = 0x4000000,
        [Description("Browse User Information")]
        BrowseUserInfo = 0x8000000,
        [Description("Override Check Out")]
        CancelCheckout = 0x100,
        /// <summary>
        /// Bit 39; values from here up need the 64-bit underlying type.
        /// </summary>
        [Description("Create Alerts")]
        CreateAlerts = 0x8000000000L,
        [Description("Create Groups")]
        CreateGroups = 0x1000000,
        [Description("Use Self-Service Site Creation")]
        CreateSSCSite = 0x400000,
        [Description("Delete Items")]
        DeleteListItems = 8,
        [Description("Delete Versions")]
        DeleteVersions = 0x80,
        [Description("Edit Items")]
        EditListItems = 4,
        [Description("Edit Personal User Information")]
        EditMyUserInfo = 0x10000000000L,
        /// <summary>
        /// EmptyMask and FullMask carry no Description, so display-text lookups find none for them.
        /// </summary>
        EmptyMask = 0L,
        [Description("Enumerate Permissions")]
        EnumeratePermissions = 0x4000000000000000L,
        /// <summary>
        /// All 63 low bits set, so FullMask &amp; flag == flag for every member.
        /// </summary>
        FullMask = 0x7fffffffffffffffL,
        [Description("Manage Alerts")]
        ManageAlerts = 0x4000000000L,
        [Description("Manage Lists")]
        ManageLists = 0x800,
        [Description("Manage Permissions")]
        ManagePermissions = 0x2000000,
        [Description("Manage List Permissions")]
        ManageListPermissions = 0x400,
        [Description("Manage Personal Views")]
        ManagePersonalViews = 0x200,
        [Description("Create Subsites")]
        ManageSubwebs = 0x800000,
        [Description("Manage Web Site")]
        ManageWeb = 0x40000000,
        [Description("Open")]
        Open = 0x10000,
        [Description("Open Items")]
        OpenItems = 0x20,
        [Description("Update Personal Views")]
        UpdatePersonalWebParts = 0x20000000,
        [Description("User Client Integration Features")]
        UseClientIntegration = 0x1000000000L,
        [Description("User Remote Interface")]
        UseRemoteAPIs = 0x2000000000L,
        [Description("View Application Pages")]
        ViewFormPages = 0x1000,
        [Description("View Items")]
        ViewListItems = 1,
        [Description("View Pages")]
        ViewPages = 0x20000,
        [Description("View Usage Data")]
        ViewUsageData = 0x200000,
        [Description("View Versions")]
        ViewVersions = 0x40
    }
}
