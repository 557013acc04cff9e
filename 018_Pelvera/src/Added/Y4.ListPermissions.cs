// The list-level permission step of the main TaskRunnerCore (missing from the first commit): MigratePermissions (.26)
// calls MigrateListPermissions when the task migrates list permissions. Its body is carried over from the engine's
// renamed copy (App.Migration.MetadataImporter.7's MigrateListPermissions, which stays out of the build) onto this
// version's own pieces: the destination list through CSOM, a source read through the server service handed one by one
// to Assign2007ListPermissionWS (.28), a CSOM source handed to PermissionsRequestHandler's list form (TaskRunnerCore.cs),
// which assigns each role through Assign2010ListPermissionCSOM (.29). With it: the server-service client's paged read of
// a list's role assignments (036's GetAssociatedPermissionForList), a list's role assignments handed to a permission
// handler (as SPListItem.GetPermissions does an item's), and LoadWithSystemAccount (.26).
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater
    {
        /// <summary>
        /// The list's role assignments, read in portions: index tells where the next call goes on (the caller moves it
        /// past each entry it takes), completed that all are read. The list is found by its server-relative URL.
        /// </summary>
        public XPlicaListManagement12.RoleAssignment[] GetListRoleAssignments(string listUrl, ref int index, ref bool completed)
        {
            return Fetcher().GetAssociatedPermissionForList(listUrl, ref index, ref completed);
        }
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class Y4ListPermissionMembers
    {
        /// <summary>Hands the list's role assignments to the permission handler, one by one, as a list's.</summary>
        public static void GetPermissions(this IXPlicaList list, IPermissionsRequestHandler handler)
        {
            List<Microsoft.SharePoint.Client.RoleAssignment> assignments = list.List.GetAssociatedPermission();
            if (assignments == null)
            {
                return;
            }
            foreach (Microsoft.SharePoint.Client.RoleAssignment assignment in assignments)
            {
                handler.OnAssignRole(assignment, (int)RemoteObjectType.List);
            }
        }

        /// <summary>
        /// .26 loads an X86 (SharePoint 2007) source "with the system account" before it reads whether the list has its
        /// own role assignments. The one model's list has no second account to sign in with: HasUniqueRoleAssignments
        /// asks the server on each call through the connection's own account, so there is nothing to load first.
        /// </summary>
        public static void LoadWithSystemAccount(this IXPlicaList list)
        {
        }
    }

#if MAIN_TASKRUNNERCORE
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// Copies the source list's permissions onto the destination list. The destination breaks inheritance when the
        /// task says so (BreakInheritance) or when it keeps the source's state and the source list has its own role
        /// assignments (_listHasUniqueRole, read by MigratePermissions); otherwise it is reset to inherit and nothing is
        /// copied. A source with the server service (X64) is read through it, any other through CSOM.
        /// </summary>
        private void MigrateListPermissions()
        {
            try
            {
                Exporting.Model.SPPermissionSettings.ListInheritanceOption inheritance = _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance;
                bool breakInheritance = inheritance == Exporting.Model.SPPermissionSettings.ListInheritanceOption.BreakInheritance ||
                    (inheritance == Exporting.Model.SPPermissionSettings.ListInheritanceOption.MaintainAsInSource && _listHasUniqueRole);

                using (Microsoft.SharePoint.Client.ClientContext context = _destinationRequestManager.GetClientContext(_destinationList.WebUrl))
                {
                    Microsoft.SharePoint.Client.List list = context.Web.Lists.GetByTitle(_destinationList.ListName);
                    if (!breakInheritance)
                    {
                        list.ResetRoleInheritance();
                        context.ExecuteQuery();
                        return;
                    }
                    list.BreakRoleInheritance(false, false);
                    context.ExecuteQuery();

                    if (_x64updaterSource != null && _sourceList.WebDetails.WebApplication.VersionFamily == SPVersionFamily.X64)
                    {
                        int index = 0;
                        bool completed;
                        do
                        {
                            completed = true;
                            XPlicaListManagement12.RoleAssignment[] assignments = _x64updaterSource.GetListRoleAssignments(_sourceList.List.ServerRelativeUrl, ref index, ref completed);
                            if (assignments == null)
                            {
                                break;
                            }
                            foreach (XPlicaListManagement12.RoleAssignment assignment in assignments)
                            {
                                index++;
                                if (assignment != null)
                                {
                                    Assign2007ListPermissionWS(assignment, context, list);
                                }
                            }
                        }
                        while (!completed && CanProceed);
                    }
                    else
                    {
                        PermissionsRequestHandler requestHandler = new PermissionsRequestHandler(this, context, list);
                        _sourceList.GetPermissions(requestHandler);
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore", "MigrateListPermissions", exception.Message);
            }
        }
    }
#endif
}
