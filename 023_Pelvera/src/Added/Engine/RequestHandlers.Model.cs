// The members of the engine's request handler contracts (RequestHandlers.cs) typed by its object model: the view query
// and the results the request manager hands back (TaskRunnerCore.RequestHandlers). Built with the engine (the project file keeps it
// out with ProcessManagement\**).
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.AllList.Updating.ListManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial interface ITaskFolderRequestHandler
    {
        Pelvera.DMS.AllList.DListQuery ViewQuery { get; }
    }

    public partial interface IListItemCollectHandler
    {
        void OnCollect(ServerResult serverResult);
        void OnIgnore(ServerResult result);
    }
}
