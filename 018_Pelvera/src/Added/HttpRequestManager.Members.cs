// What the engine's TaskRunnerCore partials (.cs, .ExportWeb, .ListWebParts, .ExportListItem, .ItemPermissions, .ObjectPermissions, .DestinationAssociation, .CreateList, .FolderItemsAndAttachments, .ExportFolder, .MigrateList, .EnumerateList, .ProcessList, .ImportFile, .ImportFolderItem, .ListViews, .MigratePermissions,
// .CreateNewItem, .SystemUserMapping, .PersistMetadata, .PersistSystemData, .ExportProcess, .InventoryProcess, .AssociateWorkflows, .WorkflowDefinitions2013, .PrepareExport, .RunTask, .ListsAndMetadataFiles, .ExportControllers) call on the connection (part 032's HttpRequestManager) and read
// of its server version (032's SPVersion) under the names other versions gave them: missing from the first commit.
// Requests go to 032's SendRequest, client contexts to its CreateClientContext (one shared context per URL, whose
// Dispose leaves it usable). The request switches the runner sets and reads back (publish, CSOM rules, time-outs,
// paging ...) are kept per connection beside it, as 032's connection has no field for them.
using System;
using System.Net;
using System.Runtime.CompilerServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting
{
    internal static class HttpRequestManagerMembers
    {
        /// <summary>The switches the runner sets on a connection for the requests that follow.</summary>
        private sealed class RequestModes
        {
            public bool Publish;
            public bool InactiveCsomRules;
            public bool LongTimeout;
            public bool WaitServiceResponse;
            public bool ServerSideRequestMode;
            public bool SPObjectVisible;
            public bool Pagination;
            public bool XmlResult;
            public bool Forms;
            public bool IsSite;
            public bool LayoutModeOnly;
            public bool BatchMode;
            public string CookieStorageFolderPath = string.Empty;
        }

        private static readonly ConditionalWeakTable<HttpRequestManager, RequestModes> _modes = new ConditionalWeakTable<HttpRequestManager, RequestModes>();

        private static RequestModes Modes(HttpRequestManager requestManager) => _modes.GetValue(requestManager, _ => new RequestModes());

        extension(HttpRequestManager requestManager)
        {
            /// <summary>The server the connection reaches, as its version.</summary>
            public SPVersion CurrentSite => requestManager.ServerVersion;
            public SharePointType SharePointType => requestManager.SharepointType;

            /// <summary>Requests are sent waiting for the server service's answer.</summary>
            public bool WaitServiceResponse
            {
                get => Modes(requestManager).WaitServiceResponse;
                set => Modes(requestManager).WaitServiceResponse = value;
            }

            /// <summary>Requests go through the program's server service (server-side object model).</summary>
            public bool ServerSideRequestMode
            {
                get => Modes(requestManager).ServerSideRequestMode;
                set => Modes(requestManager).ServerSideRequestMode = value;
            }

            /// <summary>The folder the run keeps its sign-in cookies in.</summary>
            public string CookieStorageFolderPath
            {
                get => Modes(requestManager).CookieStorageFolderPath;
                set => Modes(requestManager).CookieStorageFolderPath = value ?? string.Empty;
            }

            /// <summary>The account the connection signs in with (for the run's service calls).</summary>
            public string ServiceLogOnUserNameToUse => SPWebMembers.ConnectionUserName(requestManager);
        }

        // The request, under the names other versions send it by: 032's SendRequest.
        public static void ProcessRequest(this HttpRequestManager requestManager, RequestType requestType, object handler)
            => requestManager.SendRequest(requestType, handler as IRequest, false, string.Empty);
        public static void EnqueueRequest(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
            => requestManager.SendRequest(requestType, handler as IRequest, usingResumedRequest, localCachingPath);
        public static void ExecuteRequest(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
            => requestManager.SendRequest(requestType, handler as IRequest, usingResumedRequest, localCachingPath);
        public static void Request(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
            => requestManager.SendRequest(requestType, handler as IRequest, usingResumedRequest, localCachingPath);
        public static void Invoke(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
            => requestManager.SendRequest(requestType, handler as IRequest, usingResumedRequest, localCachingPath);
        public static void _EndProcessing(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
            => requestManager.SendRequest(requestType, handler as IRequest, usingResumedRequest, localCachingPath);

        /// <summary>Cancels the outstanding requests.</summary>
        public static void Cancel(this HttpRequestManager requestManager, RequestType requestType) => requestManager.CancelRequest(requestType);
        /// <summary>Drops the queued requests of that kind, so no further queued results reach their handler.</summary>
        public static void FlushRequest(this HttpRequestManager requestManager, RequestType requestType) => requestManager.CancelRequest(requestType);

        // The client context of a URL, under the names other versions ask for it by.
        public static Csom.ClientContext GetSiteCollectionContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext CreateContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext CreateNewClientContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext NewClientContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext CreateSharePointClientContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext GetCSOMClientContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext GetClientContextObject(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext GetDestinationClientContext(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext GetClientObject(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);
        public static Csom.ClientContext GetSPClientObject(this HttpRequestManager requestManager, string url) => requestManager.CreateClientContext(url);

        /// <summary>The web at the URL, read through this connection (the caller then takes a list from it).</summary>
        public static SPWeb GetList(this HttpRequestManager requestManager, string url, ref string fileUrl, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater)
            => requestManager.Connect(url, ref fileUrl, updater);

        /// <summary>The web at the URL, read through this connection (null, with the reason in errorMessage, when it can't be reached).</summary>
        public static SPWeb GetWeb(this HttpRequestManager requestManager, string url, ref string errorMessage, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater = null)
        {
            string fileUrl = string.Empty;
            SPWeb web = requestManager.Connect(url, ref fileUrl, updater);
            if (web == null)
                errorMessage = "The web " + url + " could not be reached.";
            return web;
        }

        /// <summary>The number of items the list holds, as the web reads it now.</summary>
        public static int GetListItemsCount(this HttpRequestManager requestManager, IXPlicaList list, SPWeb web)
        {
            if (list == null || list.List == null)
                return 0;
            SPList current = web != null ? web.Lists[list.List.ID] : null;
            return (current ?? list.List).ItemCount;
        }

        public static ICredentials GetCredentials(this HttpRequestManager requestManager) => requestManager.Credentials;
        public static string GetCurrentIdentityName(this HttpRequestManager requestManager) => CurrentIdentity(requestManager);
        public static string GetCurrentLoggedInUser(this HttpRequestManager requestManager) => CurrentIdentity(requestManager);
        /// <summary>The account the run writes under on the server (the connection's sign-in).</summary>
        public static string GetSPAppName(this HttpRequestManager requestManager) => CurrentIdentity(requestManager);
        public static string GetWebBaseUrl(this HttpRequestManager requestManager) => requestManager.GetBaseURL();

        private static string CurrentIdentity(HttpRequestManager requestManager)
        {
            string federated = requestManager.Provider == StsProvider.Federated ? requestManager.FederatedIdentityName : null;
            return !string.IsNullOrEmpty(federated) ? federated : SPWebMembers.ConnectionUserName(requestManager);
        }

        // The server's version as the other versions test it.
        public static SPVersionFamily DetectCurrentSharePointEdition(this HttpRequestManager requestManager) => requestManager.VersionFamily;
        public static SPVersionFamily GetMode(this HttpRequestManager requestManager) => requestManager.VersionFamily;
        public static SPVersionFamily GetSPVersion(this HttpRequestManager requestManager) => requestManager.VersionFamily;
        public static bool IsOffice365(this HttpRequestManager requestManager)
            => requestManager.VersionFamily == SPVersionFamily.SharePointOnline || requestManager.SharepointType == SharePointType.SharePointOnline;
        /// <summary>Whether the connection may hold several client contexts at once.</summary>
        public static bool MultiInstanceSupport(this HttpRequestManager requestManager) => requestManager.DoesAllowMultipleContext;

        /// <summary>The requests that follow use the client object model (true) or the web services.</summary>
        public static void SwitchToCSOM(this HttpRequestManager requestManager, bool useCsom) => requestManager.UseCsomApi = useCsom;
        public static void SetConnectionType(this HttpRequestManager requestManager, ConnectionType connectionType) => requestManager.ConnectionType = connectionType;

        /// <summary>Publishing of uploaded files: InitPublish reads the current switch, SetPublish sets it.</summary>
        public static bool InitPublish(this HttpRequestManager requestManager) => Modes(requestManager).Publish;
        public static void SetPublish(this HttpRequestManager requestManager, bool publish) => Modes(requestManager).Publish = publish;
        public static bool GetInactiveCsomRules(this HttpRequestManager requestManager) => Modes(requestManager).InactiveCsomRules;
        public static void SetInactiveCsomRules(this HttpRequestManager requestManager, bool inactive) => Modes(requestManager).InactiveCsomRules = inactive;
        public static void SetRequestTimeout(this HttpRequestManager requestManager, bool longTimeout) => Modes(requestManager).LongTimeout = longTimeout;
        public static void SetSPObjectVisible(this HttpRequestManager requestManager, bool visible) => Modes(requestManager).SPObjectVisible = visible;
        public static void EnablePagination(this HttpRequestManager requestManager, bool enable) => Modes(requestManager).Pagination = enable;
        public static void SetResultType(this HttpRequestManager requestManager, bool xmlResult) => Modes(requestManager).XmlResult = xmlResult;
        public static void SetForms(this HttpRequestManager requestManager, bool forms) => Modes(requestManager).Forms = forms;
        public static void SetIsSite(this HttpRequestManager requestManager, bool isSite) => Modes(requestManager).IsSite = isSite;
        public static void ExecuteLayoutModeOnly(this HttpRequestManager requestManager, bool layoutOnly) => Modes(requestManager).LayoutModeOnly = layoutOnly;
        /// <summary>Item saves are queued and sent together (system data goes out with the save).</summary>
        public static void SetBatchMode(this HttpRequestManager requestManager, bool batch) => Modes(requestManager).BatchMode = batch;
        public static bool IsBatchEnabled(this SPWeb web) => web.RequestManager != null && Modes(web.RequestManager).BatchMode;

        /// <summary>Keeps the federated sign-in's cookies in the run's folder.</summary>
        public static void SetADFSInformationForAuthenticationOperator(this HttpRequestManager requestManager, string folderPath)
            => Modes(requestManager).CookieStorageFolderPath = folderPath ?? string.Empty;

        extension(ICredentials credentials)
        {
            /// <summary>The account's user name (empty for credentials that hold none, such as the default ones).</summary>
            public string UserName => (credentials as NetworkCredential)?.UserName ?? string.Empty;
            public string Domain => (credentials as NetworkCredential)?.Domain ?? string.Empty;
        }

        extension(SPVersion version)
        {
            public SPVersionFamily VersionNumber => version.VersionFamily;
            public SPVersionFamily SPVersionFamily => version.VersionFamily;
            /// <summary>The major version (12, 14, 15, 16).</summary>
            public int Version => version.Major;
        }

        public static int GetCompatibleSharePointVersion(this SPVersion version) => version.Major;
    }
}
