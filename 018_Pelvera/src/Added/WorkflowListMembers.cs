// SPList.ExportListXml(), as TaskRunnerCore.AssociateWorkflows2013 (AssociateWorkflows2013) reads it: what the destination web's GetList is
// handed to find a workflow's history or task list, and what the log names when it is not found. Missing from the
// first commit, and no file of any version holds it. 032's SPWeb.GetList(url) finds a list of that web by its
// absolute URL, so the list is given by its absolute URL: the destination web finds it when it is the same web;
// otherwise .AssociateWorkflows2013 goes on to create it there from the source list (CreateList).
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting
{
    internal static class WorkflowListMembers
    {
        public static string ExportListXml(this SPList list) => list?.AbsoluteUrl ?? string.Empty;
    }
}
