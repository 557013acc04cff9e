// More fields of TaskRunnerCore that its partial files use and no file of the first commit declares, typed from their
// uses once TaskRunnerCore.NestedTypes (the engine's enums, WebPartManager, SelfLookupHandler) and the XPlicaListManagement12
// proxy types are in the build. _eventSource is the event source that TaskRunnerCore.LibrarySettingsAndLogs keeps as taskRunnerEventSource;
// UpdateRunnerUI is the three-argument form the partials call.
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        // The run's current source and destination lists (IXPlicaList: see the project file).
        private IXPlicaList _sourceList;
        private IXPlicaList _destinationList;
        // The cache of the current list pair's fields and mapping (ListDetailsCache .DestinationFields), made for each list pair by .ListsAndMetadataFiles.
        private ListDetailsCache _listCache;
        // The property table of the source file or item being copied (032's SPFile/SPListItem Properties).
        private System.Collections.Hashtable _propertiesTable;
        // The folder query of the last qualified date range, rewritten per range.
        private string _folderLastQualifiedQueryString;
        // Workflow task and history lists already migrated in this run, by name or default view URL.
        private List<string> _processedWorkflowTaskListCollection = new List<string>();
        private List<string> _processedWorkflowHistorylistCollection = new List<string>();
        // Groups this run created on the destination: group id to group name.
        private Dictionary<string, string> _xplicaCreatedGroupCollection = new Dictionary<string, string>();
        // The window the request managers show their sign-in prompts over, and the sign-in modes of both sites (032),
        // those the constructors hand the base (TaskRunnerBase).
        private System.Windows.Forms.Form _parentWindow;
        private Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode _sourceAuthenticationMode { get { return sourceAuthenticationMode; } }
        private Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode _destinationAuthenticationMode { get { return destinationAuthenticationMode; } }
        // The client of the program's server service on the destination web (TaskRunnerCore.MigratePermissions holds the source web's).
        private SOM.SPMetadataRemoteUpdater _x64updater;
        // The run's source and destination webs and their connections: the program's web model and request manager (032).
        private SPWeb _sourceWeb;
        private SPWeb _destinationWeb;
        private RequestManager _sourceRequestManager;
        private RequestManager _destinationRequestManager;
        // The destination item the current source item is copied to.
        private Pelvera.SharePoint.Remoting.SPListItem _targetItem;
        // The source web's alerts, read through the service client to be created on the destination.
        private List<AlertDetail> _alerts;
        private string _sourceTopSiteUrl;
        private string _destinationTopSiteUrl;
        // The run's overall item count and size, for its progress.
        private ulong _overallItemsToProcess;
        private ulong _overallSize;
        private DataRow _metadataRuleRow;
        // internal: WebDetailsCache passes the runner's current index on to UpdateRunnerUI.
        internal int _index;
        private ExportResult _exportResult = ExportResult.TaskNotStarted;
        // Keyed by the destination item the 2013 workflow instances are started on (.WriteFile, .FolderItemsAndAttachments, .WriteListItem add, .ProcessList creates and starts them).
        private Dictionary<SPListItem, List<string>> _workflowInstances2013;
        private List<WebPartManager> _webPartDetails = new List<WebPartManager>();
        private List<WebPartManager> _filePageWebparts = new List<WebPartManager>();
        private List<WebPartManager> _rootPageWebparts = new List<WebPartManager>();
        private List<WebPartManager> _formPageWebparts = new List<WebPartManager>();
        private List<SelfLookupHandler> _selfLookupHandler = new List<SelfLookupHandler>();
        private Dictionary<string, SPGlobalAudience> _globalAudiences;
        private DataRow[] _defaultReferenceValues;
        private DataTable _referenceSettingsTable;
        private int _previousActionResult;
        private string _referenceColumnRemarks = string.Empty;
        private string _siteRelativeDestiantionPath = string.Empty;
        private string _folderTitle = string.Empty;
        private double _entryWebsCount;
        private double _overallProgressIndex;

        private ITaskRunnerEventSource _eventSource
        {
            get { return this.taskRunnerEventSource; }
        }

        /// <summary>
        /// The form of UpdateRunnerUI that the partials call with the index of the entry in work (TaskRunnerCore.ActivityTracking
        /// holds the form without it, which reports index 0).
        /// </summary>
        public void UpdateRunnerUI(string status, long index, UIUpdateState state)
        {
            // .CreateSiteAndFolders and .InventoryProcess hand the index as a long (their counters run past int); the event takes an int.
            this._eventSource.OnTaskRunnerStatusUpdate(status, (int)index, "", "", "", "", "", (int)state);
        }
    }
}
