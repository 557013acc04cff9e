// The web of the destination list that the engine connects to (TaskRunnerCore.6's GetList: RequestManager's
// GetListData gives it): its title, URL, service version and connection, and the list at a URL. Over 032's SPWeb
// (what the request manager's Connect answers) and the client library. Missing from the first commit; written here
// for GetListData (the object model's own members of this class are the object-model share's).
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal partial class SharePointWeb : System.IDisposable
    {
        private readonly Pelvera.SharePoint.Remoting.SPWeb _web;
        private object _buttonSettings;

        internal SharePointWeb(Pelvera.SharePoint.Remoting.SPWeb web)
        {
            _web = web;
            WebProperties = new WebInfo { WebUrl = web.Url };
        }

        public Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager RequestManager { get { return _web.RequestManager; } }
        public string WebTitle { get { return _web.Title; } }
        public Pelvera.SharePoint.Remoting.SPVersion SPServiceVersion { get { return _web.Version; } }
        public WebInfo WebProperties { get; private set; }

        /// <summary>The fill-in settings each list taken from this web starts with.</summary>
        public void SetButtonSettings(object settings)
        {
            _buttonSettings = settings;
        }

        /// <summary>The list at the URL (its title read from the server; throws when there is none).</summary>
        public SharePointList GetList(string url)
        {
            Csom.ClientContext context = RequestManager.CreateClientContext(_web.Url);
            Csom.List list = context.Web.GetList(url);
            context.Load(list);
            context.ExecuteQuery();
            SharePointList result = new SharePointList { SiteUrl = _web.Url, Title = list.Title, Web = new Pelvera.SharePoint.Remoting.ListWeb(context) };
            result.SetButtonSettings(_buttonSettings);
            return result;
        }

        /// <summary>Drops what the web read of its users and definitions; the list taken from it stays usable.</summary>
        public void Dispose()
        {
            _web.Dispose();
        }

        internal class WebInfo
        {
            public string WebUrl { get; set; }
        }
    }
}
