// What TaskRunnerCore.RequestHandlers's request handlers ask of a destination web (DListWeb): the connection whose list-item
// requests they stop (RequestManager.PrepareFilter) and the server's version family (Platform.Version: 1 and lower
// resolve an item by its FileRef, 2 and higher by URL, folder and count). The list that hands the web out sets both.
// Missing from the first commit.
namespace Pelvera.DMS.AllList
{
    public partial class DListWebInfo
    {
        internal Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager RequestManager { get; set; }
        public PlatformInfo Platform { get; set; }

        public class PlatformInfo
        {
            public Pelvera.SharePoint.Remoting.SPVersionFamily Version { get; set; }
        }
    }
}
