// The web of the destination list that TaskRunnerCore.RequestHandlers's CommonRequestHandler keeps (set from the runner's
// destination list, dropped by its finalizer, asked for its request manager). Missing from the first commit.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private partial class CommonRequestHandler
        {
            private Pelvera.DMS.AllList.DListWebInfo _destinationWeb;
        }
    }
}
