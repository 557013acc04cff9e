// The sign-in cookies a connection takes along (missing from the first commit): TaskRunner.FolderImportConditions hands the runner's
// cookie container to the connection it opens to resolve a document id (siteContext.ProxyInfo(_container)).
using System.Net;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    public partial class SPRequestManager
    {
        /// <summary>The cookies the connection's requests carry (HttpRequestManager.CookieContainer).</summary>
        public void ProxyInfo(CookieContainer container)
        {
            CookieContainer = container;
        }
    }
}
