// What the list updater engine (TaskRunnerCore.4/.6/.7/.18, TaskRunner.Core) asks of its connection, part 032's
// HttpRequestManager (the engine's RequestManager), and of 032's list and version: each joined to the 032 member that
// does that work (requests go to SendRequest; the web and its list come from Connect), and SharePointWeb, the web a
// task's destination list is opened from (TaskRunnerCore.6 GetList). Missing from the first commit.
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class HttpRequestManagerEngineMembers
    {
        extension(HttpRequestManager requestManager)
        {
            public void ProcessSPData(RequestType requestType, object handler, bool usingResumedRequest, string localCachingPath)
                => requestManager.SendRequest(requestType, (IRequest)handler, usingResumedRequest, localCachingPath);

            public void SubmitClientRequest(RequestType requestType, object handler, bool usingResumedRequest)
                => requestManager.SendRequest(requestType, (IRequest)handler, usingResumedRequest);

            public void RequestReceiver(RequestType requestType, object handler, string localCachingPath)
                => requestManager.SendRequest(requestType, handler as IRequest, false, localCachingPath ?? string.Empty);

            /// <summary>Ends the running enumeration of this request type: its handler has found what it looks for.</summary>
            public void PrepareFilter(RequestType requestType) => requestManager.CancelRequest(requestType);

            /// <summary>Points the error log the connection writes its requests' failures to at the folder (the run's folder of the site).</summary>
            public void SetLogFolder(string folderPath) => Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogPath = folderPath;

            public void SetCsomApiOption(bool useCsomApi) => requestManager.UseCsomApi = useCsomApi;

            public void SetCookieContainer(CookieContainer cookieContainer) => requestManager.CookieContainer = cookieContainer;

            public ICredentials DestinationNetworkCredential => requestManager.Credentials;

            /// <summary>The web of the URL (its address in webUrl), or null when it can't be reached.</summary>
            public SharePointWeb GetListData(string url, ref string webUrl, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater)
            {
                string fileUrl = string.Empty;
                SPWeb web = requestManager.Connect(url, ref fileUrl, updater);
                if (web == null)
                {
                    return null;
                }
                webUrl = web.Url;
                return new SharePointWeb(web, requestManager);
            }
        }

        extension(SPVersion version)
        {
            public int SPMajorVersion => version.Major;
        }

        extension(SPList list)
        {
            public string GetSiteUrl() => list.WebUrl;
        }
    }

    /// <summary>The web a destination list is opened from, with the connection the run writes through.</summary>
    internal class SharePointWeb
    {
        private readonly SPWeb _web;
        private object _buttonSettings;

        public SharePointWeb(SPWeb web, HttpRequestManager requestManager)
        {
            _web = web;
            RequestManager = requestManager;
            WebProperties = new Properties(web.Url);
        }

        public HttpRequestManager RequestManager { get; private set; }
        public Properties WebProperties { get; private set; }
        public string WebTitle { get { return _web.Title; } }

        public void SetButtonSettings(object settings) { _buttonSettings = settings; }

        /// <summary>The destination server's version, as the metadata updater is made for it.</summary>
        public SPVersion SPServiceVersion { get { return RequestManager.ServerVersion; } }

        /// <summary>Signs the connection in to the web and reads its details before the web's services are called.</summary>
        public void DownloadLocalProxy() { RequestManager.AuthenticateAndLoadDetails(_web.Url); }

        public void Dispose() { _buttonSettings = null; }

        /// <summary>The list of the URL, or null when the web has none there.</summary>
        public SharePointList GetList(string url)
        {
            SPList list = _web.GetList(url);
            if (list == null)
            {
                return null;
            }
            SharePointList result = new SharePointList();
            result.Attach(list, _web, RequestManager);
            result.SetButtonSettings(_buttonSettings);
            // A URL below the list's root names the folder the run starts at (the list's FolderPath).
            RemoteObjectType objectType = RemoteObjectType.List;
            result.EnsureAndSetObjectPath(url, ref objectType);
            return result;
        }

        internal class Properties
        {
            internal Properties(string webUrl) { WebUrl = webUrl; }
            public string WebUrl { get; private set; }
        }
    }
}
