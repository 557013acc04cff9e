// TaskRunnerCore's queue of the 2007/2010 workflow instances to restart (missing from the first commit): .WriteFile, .FolderItemsAndAttachments, .WriteListItem and
// .ExportFolder add a migrated item's running instances under its destination item, .ProcessList (which resets it for each list, as .RunTask does
// for each run) starts them once the list is done. Its value type is ItemWorkflow (Added/ItemWorkflow.cs), under the other
// versions' names the partials give it.
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private Dictionary<SPListItem, List<ItemWorkflow>> _workflowInstances;
    }
}
