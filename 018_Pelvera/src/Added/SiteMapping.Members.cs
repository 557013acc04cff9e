// The names TaskRunnerCore.TemplatesAndNavigation (UpdateNavigationLink: the quick launch and top link rewrite after a site is moved) reads
// a web's server and the runner's navigation nodes by, joined onto the one model (032's SPWeb, SPVersion and
// NavigationNodes, the nodes .ExportProcess keeps per destination web). Missing from the first commit: .TemplatesAndNavigation was written over another
// version's web and navigation model.
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting
{
    internal static class SiteMappingMembers
    {
        extension(SPWeb web)
        {
            /// <summary>The server the web stands on (its version; .TemplatesAndNavigation compares its family).</summary>
            public SPVersion GetPortalType() => web.Version;
        }

        extension(SPVersion version)
        {
            public SPVersionFamily GetPortalType() => version.Family;
        }

        extension(NavigationNodes node)
        {
            public string GetURL() => node.Url;
            public void SetURL(string url) => node.Url = url;
            public List<NavigationNodes> GetChildNodes() => node.ChildNodes;
        }
    }
}
