// The runner that TaskRunnerCore's nested export and request handlers (TaskRunnerCore.cs, .ExportControllers's FolderExportHandler)
// keep: their constructors set _runnerCore from the TaskRunnerCore that creates them; the half of these partial classes
// that declares it is not in the first commit. With it, the handlers' own state that their methods use, typed from
// those uses.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        public partial class AreaExportHandler
        {
            private TaskRunnerCore _runnerCore;
            private bool _isSubArea;
            private bool _doesRootWebNewlyCreated;
        }

        public partial class AttachmentExportHandler
        {
            private TaskRunnerCore _runnerCore;
            private string _itemID;

            /// <summary>TaskRunner.Core.cs's form: the source item's list in place of its web.</summary>
            public AttachmentExportHandler(TaskRunnerCore c, SPList list, SPListItem f, SPFolder g, IXPlicaList h, string s)
                : this(c, list.ParentWeb, f, g, h, s)
            {
            }
        }

        public partial class ContentTypeRequestHandler
        {
            private TaskRunnerCore _runnerCore;
        }

        public partial class InventoryRequestHandler
        {
            private TaskRunnerCore _runnerCore;
            private int _entryIndex;
        }

        public partial class ListExportHandler
        {
            private TaskRunnerCore _runnerCore;
            private bool _doesWebCreated;
        }

        public partial class PermissionsRequestHandler
        {
            private TaskRunnerCore _runnerCore;
            private Microsoft.SharePoint.Client.ClientContext _context;
            private Microsoft.SharePoint.Client.List _list;
            private Microsoft.SharePoint.Client.ListItem _listItem;
            private bool _canProceed;
            private bool _isRoleAssociationRequired;
        }

        public partial class GenericRequestHandler<T>
        {
            private TaskRunnerCore _runnerCore;
            // The runner's source list and its web, taken from the runner when the handler starts.
            private IXPlicaList _sourceList;
            private SPWeb _sourceWeb;
            private string _url;
            private string _sourceRelativeUrl;
            private System.Guid _listGuid;
            private bool _doesListCreatedByXPlica;
            private int _itemIndex;
            private int _itemCount;
            private int _skippedItemCount;
            private double _innerProcessIndex;
        }

        public partial class WebExportHandler
        {
            private TaskRunnerCore _runnerCore;
            private bool _doesRootWebNewlyCreated;
        }

        public partial class FolderExportHandler
        {
            private TaskRunnerCore _runnerCore;
            private bool _doesListCreatedByXPlica;
            private int _itemIndex;

            // The where part the default export controller queries the folders with (GenericRequestHandler sets it
            // from the handler): the task's export query, as ItemExportHandler.GetQueryString hands it on where it
            // has no query of its own; empty until the handler is prepared.
            public string GetQueryString()
            {
                return _runnerCore == null || _runnerCore._exportQuery == null ? string.Empty : _runnerCore._exportQuery;
            }
        }
    }
}
