// The state of TaskRunnerCore's nested export handlers (TaskRunnerCore.cs, .ExportControllers) that their constructors and Prepare
// methods set and their OnCollect/Export methods read: the half of these partial classes that declares it is missing from
// the first commit (Added/TaskRunnerCore.Handlers.cs holds the runner and counters). Typed from what the constructors
// are handed: 032's Area, SPWeb, SPListItem, SPFolder and SPQuery, the run's list (IXPlicaList) and the item export
// handler and controller the generic handler queries through.
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public partial class AreaExportHandler
        {
            private Area _sourceArea;
            // Set by the sub-area constructor only; the top-level constructor sets the two webs.
            private Area _targetArea;
            private SPWeb _sourceWeb;
            private SPWeb _targetWeb;
        }

        public partial class AttachmentExportHandler
        {
            private SPWeb _sourceWeb;
            private SPListItem _sourceItem;
            // One of the two targets is set, by the constructor that takes it.
            private SPListItem _targetItem;
            private SPFolder _targetFolder;
            private IXPlicaList _parentList;
        }

        public partial class ListExportHandler
        {
            private SPWeb _sourceWeb;
            private SPWeb _targetWeb;
        }

        public partial class GenericRequestHandler<T>
        {
            private SPFolder _sourceFolder;
            private SPFolder _destinationFolder;
            private string _destinationRelativeUrl;
            private double _processIndex;
            // The runner's progress position when the handler starts.
            private double _progressIndex;
            private SPQuery _query;
            private T _exportHandler;
            private IExportController _exportController;
        }

        public partial class WebExportHandler
        {
            private SPWeb _sourceWeb;
            private SPWeb _targetWeb;
        }

        public partial class FolderExportHandler
        {
            private IXPlicaList _sourceList;
            private SPFolder _destinationFolder;
        }

        public partial class ItemExportHandler
        {
            private IXPlicaList _sourceList;
            private SPFolder _destinationFolder;
        }
    }
}
