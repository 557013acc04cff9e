// The tree-view node model the engine's request handlers (TaskRunnerCore.cs: inventory, list, web, permission and
// item-export handlers) read their results by - TreeviewXML_BrowserData, another version's browser tree, which no file of
// the first commit holds (missing from the first commit). Written from its callers onto the one model: its node, object
// and list kinds are the numbers 032's requests report (InventoryRequestResult.ObjectType, RemoteObjectType, a list's
// BaseType), its List and Web are the collected list or web as the run holds them (IXPlicaList, 032's SPWeb). Also the
// members the handlers read on 032's list/web results (GetList, GetId) and on the task settings (IsQueryAvailable).
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class TreeviewXML_BrowserData
    {
        /// <summary>The kinds of node an inventory request reports (032: webs 0, lists 1; the library kinds are the tree's
        /// own and no 032 request reports them).</summary>
        internal enum NodeType
        {
            Site = 0,
            List = 1,
            DocumentLibrary = 2,
            DocumentLibrarySite = 3
        }

        /// <summary>The kinds of object a role assignment is reported for (032's RemoteObjectType: items are ListItem).</summary>
        internal enum ObjectType
        {
            List = RemoteObjectType.List,
            Item = RemoteObjectType.ListItem
        }

        /// <summary>A list's base type (IXPlicaList.GetListType).</summary>
        internal enum ListType
        {
            GenericList = 0,
            DocumentLibrary = 1
        }

        /// <summary>The collected list (by its id) in the web it was collected from, as the run holds its lists.</summary>
        internal sealed class List
        {
            private readonly IXPlicaList _list;

            internal List(Guid listId, SPWeb web)
            {
                SPList list = web != null ? web.Lists[listId] : null;
                _list = list != null ? new IXPlicaList(list) : null;
            }

            public static implicit operator IXPlicaList(List node) => node?._list;
        }

        /// <summary>The collected sub web (by its name and URL) under the web it was collected from.</summary>
        internal sealed class Web
        {
            private readonly SPWeb _web;

            internal Web(string name, string url, SPWeb parentWeb)
            {
                _web = parentWeb != null ? parentWeb.RequestManager.GetWebById(url, null, false) : null;
            }

            public static implicit operator SPWeb(Web node) => node?._web;
        }
    }

    internal static class BrowserDataResultMembers
    {
        /// <summary>The collected list's id (the list is looked up by it in the web it was collected from).</summary>
        public static Guid GetList(this ListRequestResult result) => result.ListGuid;

        /// <summary>The collected web's name (032's web results carry its title and URL; 032 builds a sub web from the two).</summary>
        public static string GetId(this WebRequestResult result) => result.Title;
    }

    internal static class TaskSettingsQueryMembers
    {
        extension(TaskSettings settings)
        {
            /// <summary>Whether the task narrows the items it collects: a folder or item rule applied, or a filter query.</summary>
            public bool IsQueryAvailable =>
                (settings.ItemRuleSettings.ApplyMigrationCondition && settings.ItemMetadataRules.Count > 0)
                || (settings.FolderRuleSettings.ApplyMigrationCondition && settings.FolderMetadataRules.Count > 0)
                || !string.IsNullOrEmpty(settings.ItemRuleSettings.FilterQuery)
                || !string.IsNullOrEmpty(settings.FolderRuleSettings.FilterQuery);
        }
    }
}
