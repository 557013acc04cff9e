// The list updater engine's frame members that its partials use and none declares: the fields of the request handlers
// of TaskRunnerCore.RequestHandlers, and the progress source of 018's runner interface, which the partials name (Pelvera.DMS.ITaskRunner)
// while their own TaskRunnerEventSource is 020's TaskRunnerStatusUpdateEventSource: it hands that source's status,
// marquee and cancel events on. Built with the engine (the project file keeps it out with ProcessManagement\**).
using System;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using XPlicaRunner = Pelvera.XPlica.Exporting.ProcessManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private XPlicaRunner.TaskRunnerEventSource _runnerEventSource;

        XPlicaRunner.ITaskRunnerEventSource XPlicaRunner.ITaskRunner.TaskRunnerEventSource
        {
            get
            {
                if (_runnerEventSource == null)
                {
                    var source = new XPlicaRunner.TaskRunnerEventSource();
                    TaskRunnerEventSource.TaskRunnerStatusUpdate += (sender, e) => source.OnTaskRunnerProgressChange(
                        _taskName, e.SourceText, e.DestinationText, e.PercentageCompleted, e.OverallPercentageCompleted);
                    TaskRunnerEventSource.TaskRunnerMarquee += (sender, marquee) => source.OnTaskRunnerMarquee(marquee);
                    TaskRunnerEventSource.TaskRunnerCancel += (sender, canAllowCancel) => source.OnTaskRunnerCancel(canAllowCancel);
                    _runnerEventSource = source;
                }
                return _runnerEventSource;
            }
        }

        private partial class CommonRequestHandler
        {
            private TaskRunnerCore _runnerCore;
            private Pelvera.DMS.AllList.IDListFolder _destinationFolder;
            private SharePointList _sourceList;
            private Pelvera.DMS.AllList.DListQuery _query;
            private string _url;
            private string _destinationRelativeUrl;
            private Guid _listGuid;
            private bool _isFolderContainingItems;
            private int _itemCount;
        }

        private partial class ItemRequestHandler
        {
            private TaskRunnerCore _runnerCore;
            private Pelvera.DMS.AllList.DListQuery _query;
            private string _url;
            private string _destinationRelativeUrl;
            private Guid _listGuid;
            private bool _doAction;
            private int _itemCount;
        }

        private partial class FolderRequestHandler
        {
            private TaskRunnerCore _runnerCore;
            private Pelvera.DMS.AllList.DListQuery _romQuery;
            private string _url;
            private string _destinationRelativeUrl;
            private Guid _listGuid;
            private bool _doAction;
        }
    }
}
