// The navigation (quick launch and top link bar) nodes that the runner copies from a source web to its destination
// (TaskRunnerCore.ExportWeb and .ExportProcess), missing from the first commit. The runner keeps the nodes as 032's NavigationNodes (read as
// NavigationNode, see the csproj); the server-service client hands them over as the service's node type below.
using System;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.XPlicaListManagement12
{
    /// <summary>
    /// A navigation node as the server service (SPMetadataUpdaterService) would return it: title, URL, menu order and the
    /// child nodes (one level), read by TaskRunnerCore.ExportWeb and .ExportProcess.
    /// </summary>
    [Serializable]
    public class NavigationNodes
    {
        public string Title { get; set; }

        public string Url { get; set; }

        public int Order { get; set; }

        public NavigationNodes[] ChildNodes { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.SOM
{
    /// <summary>
    /// The quick launch and top link bar reads the runner asks the server-service client for (TaskRunnerCore.ExportWeb for an online
    /// source, .ExportProcess for the web it migrates).
    /// </summary>
    public static class SPMetadataRemoteUpdaterNavigation
    {
        // No operation of the server service (parts 036/037) reads a web's navigation, so the client knows no nodes: the
        // runner then stores no tree for the destination and leaves its navigation as it is. The web is named by its id
        // (.ExportWeb) or its server-relative URL (.ExportProcess).
        public static NavigationNodes[] GetQuickLinks(this SPMetadataRemoteUpdater updater, object web, string webUrl)
        {
            return new NavigationNodes[0];
        }

        public static NavigationNodes[] GetTopLinks(this SPMetadataRemoteUpdater updater, object web, string webUrl)
        {
            return new NavigationNodes[0];
        }
    }
}
