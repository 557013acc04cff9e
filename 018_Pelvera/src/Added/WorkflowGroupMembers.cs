// The web's groups as TaskRunnerCore.TemplatesAndNavigation (ProcessWorkflowData: a 2010 three-state, approval or collect workflow's
// assignee groups, rewritten from the source web's group to the target web's group of the same name) reads them:
// SPWeb.GetGroup().GetUserGroupBySysID(Guid) / .GetGroupUserGroupListDetails(name), SPGroup (GroupUser)
// .GetGroupName() / .GetGroupID(). Missing from the first commit. .TemplatesAndNavigation was written for another version's group model,
// whose groups carry Guid ids; 032's SPGroup carries SharePoint's int id, so a group is not known by a Guid here: the
// source lookup finds none, .TemplatesAndNavigation then leaves the workflow's group id as it is (its "no target group" path).
using System;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting
{
    /// <summary>A web's groups, looked up as .TemplatesAndNavigation looks them up.</summary>
    internal sealed class WebGroupDirectory
    {
        private readonly SPWeb _web;

        public WebGroupDirectory(SPWeb web)
        {
            _web = web;
        }

        /// <summary>Not known: no group of the one model has a Guid id (see the top of the file).</summary>
        public SPGroup GetUserGroupBySysID(Guid sysId) => null;

        /// <summary>The web's group of that name; null when there is none.</summary>
        public SPGroup GetGroupUserGroupListDetails(string groupName) => string.IsNullOrEmpty(groupName) ? null : _web.FindUserGroupByName(groupName, false);
    }

    internal static class WorkflowGroupMembers
    {
        public static WebGroupDirectory GetGroup(this SPWeb web) => new WebGroupDirectory(web);

        /// <summary>The group's name; null for no group.</summary>
        public static string GetGroupName(this SPGroup group) => group?.Name;

        /// <summary>The group's id (SharePoint's group id).</summary>
        public static int GetGroupID(this SPGroup group) => group.ID;
    }
}
