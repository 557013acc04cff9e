/*
 * Flag values for list-level permissions. Each is a single bit, so combinations are ORed into one
 * ulong, and Description attributes give display text. The values match the same-named members of
 * SPBasePermissions, for example ViewListItems 1 and ManageLists 0x800.
 */
namespace Pelvera.SPListX.Exporting.ProcessManagement
{
    using System;
    using System.ComponentModel;

    [Flags]
    public enum SP2003BasePermissions : ulong
    {
        [Description("Add List Items")]
        AddListItems = 2,
        [Description("Cancel Check-Out")]
        CancelCheckout = 0x100,
        [Description("Delete List Items")]
        DeleteListItems = 8,
        [Description("Edit List Items")]
        EditListItems = 4,
        [Description("Manage Lists")]
        ManageLists = 0x800,
        [Description("Manage List Permissions")]
        ManageListPermissions = 0x400,
        [Description("Manage Personal Views")]
        ManagePersonalViews = 0x200,
        [Description("View List Items")]
        ViewListItems = 1
    }
}
