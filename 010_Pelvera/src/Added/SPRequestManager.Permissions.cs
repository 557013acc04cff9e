// What the runner asks of its connection to the target when it connects and when it checks and assigns permissions
// (missing from the first commit), written from its callers: TaskRunner.TargetConnectAndMigration (TargetConnectProcess hands the connection
// the runner's sign-in cookies), TaskRunner.SharePermissionsAndRoles (a client context for the connecting site, the kind of connection the
// list-rights check needs, and the sign-in of the site users service proxy), over 032's HttpRequestManager.
using System.Net;
using System.Web.Services.Protocols;
using Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>What a connection to a target can be asked, by the server generation and sign-in it has; ordered so that
    /// the kinds that offer the client object model (SharePoint 2010 and later) compare at or above Sharepoint2010Basic.</summary>
    public enum ServicePointAuthenticationTypes
    {
        /// <summary>A server before SharePoint 2010 (no client object model).</summary>
        Sharepoint2007 = 0,
        /// <summary>SharePoint 2010 or later, signed in with the user's credentials or forms.</summary>
        Sharepoint2010Basic = 1,
        /// <summary>SharePoint 2010 or later, signed in through claims.</summary>
        Sharepoint2010Claims = 2
    }

    public partial class SPRequestManager
    {
        /// <summary>The sign-in cookies the connection's client contexts and requests carry.</summary>
        public void ClientContextRetrivalProcessSetter(CookieContainer container)
        {
            CookieContainer = container;
        }

        /// <summary>The client context of the site at <paramref name="siteUrl"/>.</summary>
        public ClientContext AddSiteUrl(string siteUrl)
        {
            return CreateClientContext(siteUrl);
        }

        /// <summary>Gives a web-service proxy the connection's sign-in (cookies and headers) for <paramref name="siteUrl"/>.</summary>
        public void AddWebRequestHandler(SoapHttpClientProtocol proxy, string siteUrl)
        {
            AssociateCredentialConfiguration(proxy, siteUrl);
        }

        /// <summary>The kind of the connection, by the server's version family and its sign-in (TaskRunner.SharePermissionsAndRoles checks list
        /// rights only where the client object model is offered).</summary>
        public ServicePointAuthenticationTypes GetAuthenticationType()
        {
            if (VersionFamily == SPVersionFamily.Unknown || VersionFamily == SPVersionFamily.SharePoint2003 || VersionFamily == SPVersionFamily.SharePoint2007)
                return ServicePointAuthenticationTypes.Sharepoint2007;
            return IsClaims ? ServicePointAuthenticationTypes.Sharepoint2010Claims : ServicePointAuthenticationTypes.Sharepoint2010Basic;
        }
    }
}
