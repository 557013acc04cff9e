// The list updater's results viewer (022's UpdateTaskActivityViewer) creates the runner with TaskRunnerCore.3's
// five-argument constructor (with a cookie container) to read a saved run back; this runner signs in by its
// credential alone, so the container (Nothing from the viewer) is not kept.
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class UpdateRunner
    {
        public UpdateRunner(string taskName, string taskType, ICredentials destinationCredential, SPAuthenticationMode authentication, CookieContainer cookieContainer)
            : this(taskName, taskType, destinationCredential, authentication)
        {
        }
    }
}
