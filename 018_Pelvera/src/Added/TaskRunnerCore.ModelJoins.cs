// TaskRunnerCore's steps in the form their callers hand them the program's web (032's SPWeb) where the step is written
// over the client library's web of the same site: missing from the first commit. PrepareExport (.PrepareExport) is called with the
// destination web by .EnumerateList and .ProcessList, AssociateWorkflows (.AssociateWorkflows) with the destination list's web by .ProcessList; neither step reads
// more of the web than the client context it opens, so each hands on with the same site's client web. UpdateNavigationLink
// (.TemplatesAndNavigation, over the two webs) is called by .CreateNewItem with the source and destination lists: it hands on with their webs.
#if MAIN_TASKRUNNERCORE
using System.Collections.Generic;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        void PrepareExport(bool siteLevelPermissionMigrationRequired, SPWeb targetWeb, bool isItemLevel)
        {
            PrepareExport(siteLevelPermissionMigrationRequired, targetWeb.ToClientWeb(), isItemLevel);
        }

        string AssociateWorkflows(List<WorkflowDetails> details, SPWeb targetWeb)
        {
            return AssociateWorkflows(details, targetWeb.ToClientWeb());
        }

        public void UpdateNavigationLink(IXPlicaList sourceList, IXPlicaList targetList, string sourceUrl, string targetUrl)
        {
            UpdateNavigationLink(sourceList.ParentWeb, targetList.ParentWeb, sourceUrl, targetUrl);
        }
    }
}
#endif
