// The permission bindings a source folder or file hands to the permission handler (.ObjectPermissions BreakRoleInheritance: the handler
// subscribes its MigratePermissions to the object's FormPermissionBindingsRetrieved and does its work when the object's
// role assignments are retrieved). Another version's remote object raised that event; no file of the first commit holds
// it (missing from the first commit). On the one model the bindings are the role assignments of the folder's or file's
// list item (032's SPListItem.GetAssociatedPermissionForItem): they are retrieved when a handler subscribes, and handed to
// that handler.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using RoleAssignment = Microsoft.SharePoint.Client.RoleAssignment;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>Receives the role assignments of a folder or file (sender).</summary>
    public delegate void FormPermissionBindingsEventHandler(object sender, List<RoleAssignment> bindings);

    internal static class PermissionBindingsMembers
    {
        private static readonly ConditionalWeakTable<object, FormPermissionBindingsEventHandler[]> Handlers = new ConditionalWeakTable<object, FormPermissionBindingsEventHandler[]>();

        extension(SPFolder folder)
        {
            /// <summary>The handlers of the folder's permission bindings.</summary>
            public FormPermissionBindingsEventHandler FormPermissionBindingsRetrieved
            {
                get => Get(folder);
                set => Set(folder, folder.AssociatedItem, value);
            }
        }

        extension(SPFile file)
        {
            /// <summary>The handlers of the file's permission bindings.</summary>
            public FormPermissionBindingsEventHandler FormPermissionBindingsRetrieved
            {
                get => Get(file);
                set => Set(file, file.AssociatedItem, value);
            }
        }

        private static FormPermissionBindingsEventHandler Get(object owner)
            => Handlers.TryGetValue(owner, out FormPermissionBindingsEventHandler[] slot) ? slot[0] : null;

        /// <summary>Keeps the handlers and hands the item's role assignments to those just added.</summary>
        private static void Set(object owner, SPListItem item, FormPermissionBindingsEventHandler handlers)
        {
            FormPermissionBindingsEventHandler[] slot = Handlers.GetValue(owner, key => new FormPermissionBindingsEventHandler[1]);
            FormPermissionBindingsEventHandler added = (FormPermissionBindingsEventHandler)Delegate.Remove(handlers, slot[0]);
            slot[0] = handlers;
            if (added == null || item == null)
            {
                return;
            }
            try
            {
                bool hasUniqueRoleAssignment = false;
                List<RoleAssignment> bindings = item.GetAssociatedPermissionForItem(ref hasUniqueRoleAssignment);
                if (bindings != null)
                {
                    added(owner, bindings);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PermissionBindings", "FormPermissionBindingsRetrieved", ex.Message);
            }
        }
    }
}
