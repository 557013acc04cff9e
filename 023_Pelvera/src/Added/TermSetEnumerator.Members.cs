// The other half of TermSetEnumerator (the term lookup that 022's TaxonomySearchDialog opens over the 2010 edition of the
// program's server service, part 037), missing from the first commit: the connection it keeps, and the two calls it makes
// on it, under the names its version gave them. Its version's namespaces of the service object model and of the update
// management hold nothing else that it uses.
using System.Net;
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TermSetEnumerator
    {
        /// <summary>The connection whose credentials and request settings the service proxy takes.</summary>
        private HttpRequestManager _requestManager;
    }
}

namespace Pelvera.Dockit.AllList.Updating.SOM
{
    /// <summary>What TermSetEnumerator asks of its connection (032's HttpRequestManager).</summary>
    internal static class RequestManagerExtensions
    {
        /// <summary>The credentials the connection signs in with.</summary>
        internal static ICredentials GetCredentials(this HttpRequestManager requestManager)
        {
            return requestManager.Credentials;
        }

        /// <summary>Gives a SOAP proxy the connection's credentials and request settings for a site.</summary>
        internal static void ConfigureRequest(this HttpRequestManager requestManager, SoapHttpClientProtocol proxy, string siteUrl)
        {
            requestManager.AssociateCredentialConfiguration(proxy, siteUrl);
        }
    }
}

namespace Pelvera.Dockit.Management.Updating
{
}
