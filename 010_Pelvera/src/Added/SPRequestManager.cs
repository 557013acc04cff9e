// The importer's connection to its target (SPRequestManager and its web reference, missing from the first commit),
// written from its callers (TaskRunner.TargetConnectAndMigration, LibraryProcess, FieldsAndBusinessData: connect to the destination web, check and grant site admin, list a
// folder's files and folders, read the signed-in user) over 032's HttpRequestManager, whose Connect signs in and finds
// the web of a URL, and SharePoint's client library (in this build the stand-in in stubs/Microsoft.SharePoint.Client).
using System;
using System.Net;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Lists;
using Pelvera.Windows.Application.UI;

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>A connection to a target site that hands out its web and client contexts.</summary>
    public partial class SPRequestManager : HttpRequestManager
    {
        private string _webUrl;

        /// <summary>Where the target is hosted; ordered so that the online kinds compare above the on-premise one.</summary>
        public enum ManagedServiceType
        {
            SharePointOnPremise = 0,
            SharePointOnline = 1
        }

        /// <param name="allowMultipleContext">Whether every client context asked for is a new one (update and migration tasks).</param>
        public SPRequestManager(ICredentials credentials, string requestParity, SPAuthenticationMode authenticationMode, StsProvider provider, System.Windows.Forms.Form parentWindow, bool allowMultipleContext)
            : base(credentials, requestParity, authenticationMode, provider, parentWindow)
        {
            DoesAllowMultipleContext = allowMultipleContext;
        }

        /// <summary>Whether the connection shows its progress while it signs in.</summary>
        public bool RequestProgressVisibility { get; set; }

        /// <summary>The tenant's admin center (extended migration and claims tasks).</summary>
        public string AdminCenterUrl { get; set; }

        /// <summary>The task's log folder.</summary>
        public string TaskLogFilePath { get; set; }

        /// <summary>Whether the target is SharePoint Online (TaskRunner.FileImportConditions checks names and lengths by its rules).</summary>
        public bool IsOffice365Site => SharepointType == SharePointType.SharePointOnline;

        /// <summary>The same check under the name TaskRunner.FolderImportConditions calls it by, in the places where TaskRunner.FileImportConditions reads IsOffice365Site.</summary>
        public bool IsNetworkConnectionAvailable() { return IsOffice365Site; }

        public ManagedServiceType ServiceType => SharepointType == SharePointType.SharePointOnline ? ManagedServiceType.SharePointOnline : ManagedServiceType.SharePointOnPremise;

        /// <summary>Signs in and finds the web that holds <paramref name="url"/> (a web, library or folder URL).</summary>
        /// <param name="message">The reason when no web is found.</param>
        public TargetWeb RetrieveWebReference(string url, ref string message, ProcessStatusUpdater updater)
        {
            string fileUrl = string.Empty;
            SPWeb web = Connect(url, ref fileUrl, updater);
            if (web == null)
            {
                message = url;
                return null;
            }
            _webUrl = web.Url;
            return new TargetWeb(this, web);
        }

        /// <summary>A new client context for <paramref name="url"/>, which the caller disposes.</summary>
        public ClientContext RetrieveClientContext(string url)
        {
            bool allowMultiple = DoesAllowMultipleContext;
            DoesAllowMultipleContext = true;
            try
            {
                return CreateClientContext(url);
            }
            finally
            {
                DoesAllowMultipleContext = allowMultiple;
            }
        }

        /// <summary>The signed-in user's login name on the connected site.</summary>
        public string GetCurrentUserName()
        {
            ClientContext context = CreateClientContext(_webUrl);
            User user = context.Web.CurrentUser;
            context.Load(user);
            context.ExecuteQuery();
            return user.LoginName;
        }

        // The connection's state under the names the runner's versions ask for it (TaskRunner.TaxonomyAndContentType, UserMappingAndNtfsPermissions, SharePermissionsAndRoles, MetadataRuleRows, RequestHandlers).
        public SPVersionFamily GetVersionFamily() { return VersionFamily; }
        public SPVersion GetVersion() { return ServerVersion; }
        public ICredentials GetCredentials() { return Credentials; }
        public bool is2010Environment() { return VersionFamily == SPVersionFamily.SharePoint2010; }

        /// <summary>Stops the requests of a kind that are under way (listing a folder's items …).</summary>
        public void Cancel(RequestType requestType)
        {
            CancelRequest(requestType);
        }

        /// <summary>Queues a request whose handler takes the results (files or folders of a folder …).</summary>
        public void RequestAsync(RequestType requestType, IRequest request, bool usingResumedRequest, string localCachingPath)
        {
            SendRequest(requestType, request, usingResumedRequest, localCachingPath);
        }
    }
}
