using System;
using System.Linq;
using System.Runtime.Serialization.Json;
using System.Threading.Tasks;
using System.Xml.XPath;

using Microsoft.SharePoint.Client;
using Microsoft.IdentityModel.Claims;
using Pelvera.SharePoint.Core.Extensions;
using Microsoft.Online.SharePoint.TenantAdministration;
using Pelvera.Windows.Logging;

namespace Pelvera.SharePoint.Core {
    /// <summary>
    /// Defines a SharePoint site.
    /// </summary>
    public class SPSiteCache {
        private readonly SPClaimsContext _context;
        /// <summary>
        /// Gets the full URL to the site
        /// </summary>
        public string Url {
            get;
            private set;
        }
        /// <summary>
        /// Gets the server-relative URL to the site.
        /// </summary>
        public string ServerRelativeUrl {
            get;
            private set;
        }
        /// <summary>
        /// Gets a unique content identifier for the site.
        /// </summary>
        public Guid ID {
            get;
            private set;
        }
        /// <summary>
        /// Gets the SharePoint client context that bears this site.
        /// </summary>
        public SPClaimsContext Context {
            get {
                return _context;
            }
        }
        internal SPSiteCache(SPClaimsContext context) {
            _context = context;
        }
        public async Task MountAsync() {

            // This API requires authentication to be enabled on the entire web site for Forms based, SAML based authentication to work.
            string siteRequestUri = string.Format(ResourceStrings.ReadSitePropertiesRequest(), _context.Web.ServerRelativeUrl.TrimEnd('/'));

            // Because of ConfigureAwait(false), LoadProperties may run on a thread-pool thread
            // rather than the caller's context.
            var document = await _context.GetDocumentAsyncWithRetry(siteRequestUri).ConfigureAwait(false);

            LoadProperties(document);
        }

        private void LoadProperties(XPathDocument document) {
            XPathNavigator navigator = document.CreateNavigator();

            XPathNavigator entry = navigator.SelectSingleNode(ResourceStrings.ReadStringResource002(), SPClaimsContext.DefaultNamespaces);
            // The Guid constructor throws FormatException if the returned id text is not a valid
            // GUID.
            this.ID = new Guid(entry.SelectSingleNode(ResourceStrings.ReadStringResource004(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadSiteIdNotFoundError()).GetNodeValueOrEmpty());
            this.Url = entry.SelectSingleNode(ResourceStrings.ReadUrlXPath(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadUrlNotFoundError()).GetNodeValueOrEmpty();
            this.ServerRelativeUrl = entry.SelectSingleNode(ResourceStrings.ReadServerRelativeUrlXPath(), SPClaimsContext.DefaultNamespaces).EnsureAvailability(ResourceStrings.ReadServerRelativeUrlNotFoundError()).GetNodeValueOrEmpty();
        }
        /// <summary>
        /// The change always applies to the login name of the context's signed-in user, never to
        /// another account. All exceptions are caught. On failure the message is returned, logged
        /// and the result is false. On success errorMessage stays empty.
        /// </summary>
        private bool SetSiteAdmin(string personalUrl, bool isGrant, out string errorMessage) {
            bool operationSuccess = false;
            errorMessage = string.Empty;
            using(ClientContext context = this._context.CreateClientContext()) {
                try {
                    Tenant tenant = new Tenant(context);
                    tenant.SetSiteAdmin(personalUrl, this._context.LoginName, isGrant);
                    // The tenant call is only queued until ExecuteQuery sends it, so
                    // operationSuccess is set only after the server has accepted the request.
                    context.ExecuteQuery();
                    operationSuccess = true;
                } catch(Exception ex) {
                    errorMessage = ex.Message;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ResourceStrings.ReadSiteAdminEventSource(), ResourceStrings.ReadSiteAdminChangedEvent(), errorMessage);
                }
            }
            return operationSuccess;
        }

        /// <summary>
        /// Grant the "Site Collection Administrator" access for the current SharePoint user against any of his personal, group sites in the same tenant.
        /// </summary>
        /// <param name="url">The URL of the personal or group site for which site collection administration access has to be provided.</param>
        /// <param name="errorMessage">The error message indicating the reason for failure.</param>
        /// <returns>true if the site collection administration access has been granted to the user against the given site; otherwise, false. In addition, if there is any error during this
        /// process, and the <paramref name="errorMessage"/> parameter could be used to surface the details. Otherwise it will be set to string.Empty</returns>
        public bool GrantSiteAdminAccess(string url, out string errorMessage) {
            return SetSiteAdmin(url, true, out errorMessage);
        }

        /// <summary>
        /// Revokes the "Site Collection Administrator" access for the current SharePoint user against any of his personal, group sites in the same tenant.
        /// </summary>
        /// <param name="url">The URL of the personal or group site for which site collection administration access has to be revoked.</param>
        /// <param name="errorMessage">The error message indicating the reason for failure.</param>
        /// <returns>true if the site collection administration access has been revoked from the user against the given site; otherwise, false. In addition, 
        /// if there is any error during this process, and the <paramref name="errorMessage"/> parameter could be used to surface the details. Otherwise it will be set
        /// to string.Empty</returns>
        public bool RevokeSiteAdminAccess(string url, out string errorMessage) {
            return SetSiteAdmin(url, false, out errorMessage);
        }
    }
}
