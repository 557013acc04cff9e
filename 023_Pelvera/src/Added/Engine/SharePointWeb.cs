// The web that the engine's GetList (TaskRunnerCore.RunTask) opens the destination list through: the connection's
// RequestManager.GetListData(url) connects to the web at the URL (032's HttpRequestManager.Connect, over the client
// library – in this build the CSOM stand-in) and hands it on as SharePointWeb, whose GetList(url) gives the list as
// SharePointList. Missing from the first commit.
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>The destination web of a run.</summary>
    internal class SharePointWeb : IDisposable
    {
        private readonly SPWeb _web;

        internal SharePointWeb(SPWeb web, HttpRequestManager requestManager)
        {
            _web = web;
            RequestManager = requestManager;
            WebProperties = new WebDetails(web.Url.TrimEnd('/'));
        }

        public HttpRequestManager RequestManager { get; private set; }
        public WebDetails WebProperties { get; private set; }
        public string WebTitle { get { return _web.Title; } }
        /// <summary>The server's version family, which the remote updater's requests are shaped for.</summary>
        public SPVersionFamily SPServiceVersion { get { return _web.SPVersion; } }
        /// <summary>Whether values a choice column or term set lacks are added (the task's fill-in setting); the lists
        /// this web opens take it.</summary>
        public FillInFieldAppendType ButtonSettings { get; private set; }

        public void SetButtonSettings(FillInFieldAppendType settings) { ButtonSettings = settings; }

        /// <summary>The site's URL (the run's action base for an action on a list's root folder).</summary>
        public string GetSiteUrl() { return WebProperties.WebUrl; }

        /// <summary>Nothing to fetch: the client library's proxy is in the build (no local copy of a service proxy).</summary>
        public void DownloadLocalProxy() { }

        /// <summary>The site user a (mapped) account names: its id, with its login in loginName; the unresolved mark
        /// (i.kp) when the site has no such user.</summary>
        public string SetNullUsersfinUserCollection(string userName, UserIDQueryType queryType, ref string loginName)
        {
            try
            {
                Microsoft.SharePoint.Client.ClientContext context = RequestManager.CreateClientContext(WebProperties.WebUrl);
                Microsoft.SharePoint.Client.User user = context.Web.EnsureUser(userName.Trim());
                context.Load(user);
                context.ExecuteQuery();
                loginName = user.LoginName;
                return user.Id.ToString(System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                return Pelvera.Dockit.AllList.Updating.ListManagement.i.kp();
            }
        }

        /// <summary>Nothing to release: the lists the web opened keep their connection.</summary>
        public void Dispose() { }

        /// <summary>The list at the URL (the list's URL, or a URL inside it), or null when the web holds none there.</summary>
        public SharePointList GetList(string url)
        {
            // 032's web finds a list by its absolute URL or one inside it.
            SPList list = _web.GetList(url.Trim().TrimEnd('/'));
            if (list == null)
            {
                return null;
            }
            SharePointList result = new SharePointList(this, list);
            result.SetButtonSettings(ButtonSettings);
            return result;
        }

        internal class WebDetails
        {
            internal WebDetails(string webUrl) { WebUrl = webUrl; }
            public string WebUrl { get; private set; }
        }
    }

    /// <summary>The connection's way to the destination web (TaskRunnerCore.RunTask: requestManager.GetListData).</summary>
    internal static class SharePointWebConnection
    {
        /// <summary>Connects to the web at url; webUrl comes back as the web's URL. Null when the connection fails.</summary>
        public static SharePointWeb GetListData(this HttpRequestManager requestManager, string url, ref string webUrl, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater)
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
}
