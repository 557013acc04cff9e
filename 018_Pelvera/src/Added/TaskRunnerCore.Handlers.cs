// The runner that TaskRunnerCore's nested export and request handlers (TaskRunnerCore.cs, .61's FolderExportHandler)
// keep: their constructors set _runnerCore from the TaskRunnerCore that creates them; the half of these partial classes
// that declares it is not in the first commit.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public partial class AreaExportHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class AttachmentExportHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class ContentTypeRequestHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class InventoryRequestHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class ListExportHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class PermissionsRequestHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class GenericRequestHandler<T>
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class WebExportHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class FolderExportHandler
        {
            private TaskRunnerCore _runnerCore;
        }
    }
}
