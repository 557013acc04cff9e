// Members of TaskRunnerCore that the main version's partial files read and write and that no file of the first commit
// declares (missing from it), typed from their uses. The collections that partials of several versions fill with their own
// item types (site columns, web templates, web parts, navigation nodes, taxonomy fields) are the non-generic collection
// interfaces, which every one of those List<T>/Dictionary<K,V> assignments and Cast<T>/foreach reads fit. Also: the
// inventory totals (TaskRunnerCore.cs's InventoryRequestHandler), the log labels .WorkflowFileRewrite writes under, the workflow definition
// property keys .WorkflowDefinitions2013 sets, the connection users .RunTask records in the run's result set, and the request parity the run's
// connections are opened with.
using System.Collections;
using System.Collections.Generic;
using System.Net;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        // The content type the current file, folder or item is created with on the destination list (.CreateSiteAndFolders, .FolderImport, .ColumnValues, .ContentTypeAndComments):
        // the destination list's default one or the one named by the rules.
        private SPContentType _destinationContentType;

        // The reference columns of the current list pair (.ReferenceColumns resolves them, .MigrateWeb reads the source value through them).
        private SPField _sourceReferenceField;
        private SPField _destinationReferenceField;
        private string _destinationReferenceColumnName;

        // The lists whose lookup columns wait for their target list, with the first lookup field found (.MigrateWeb AddLookupList;
        // .EnumerateList goes through them once the web's lists are migrated).
        private Dictionary<IXPlicaList, SPField> _listWithLookupColumns;

        // Site columns that could not be created on the destination yet (.ProcessList, .ExportProcess, .InventoryProcess, .ListsAndMetadataFiles).
        private List<SPField> _unresolvedSiteColumns;
        // Taxonomy fields whose term store could not be resolved (.FileImportSetup, .ImportFolderItem, .PersistMetadata).
        private IList _unresolvedTaxonomyFields;
        // The web templates of the source and destination site (.ExportWeb, .DestinationAssociation, .CreateSiteAndFolders, .ExportProcess).
        private IList _sourceWebTemplates;
        private IList _targetWebTemplates;
        // Web parts to set up again once the whole web is migrated (.EnumerateList, .ExportProcess), and the list-level web part pages (.WriteFile, .ProcessList).
        private List<WebpartInfo> _webPartsToRetry;
        /// <summary>The workspaces of the site (.ExportProcess makes the list; WorkSpaceDetails holds one).</summary>
        private List<WorkSpaceDetails> _workSpaceDetails;
        private IList _webPartsForListLevel;
        // The source navigation of each destination web, by its URL, applied at the end of the run (.ExportWeb, .ExportProcess, .TemplatesAndNavigation).
        private IDictionary _topLinkNodes;
        private IDictionary _quickLaunchNodes;

        // The size of the file being copied (.WriteFile), handed to the check-in (.ImportFile).
        private long _fileSizeInBytes;
        // The versions of the file being copied, recorded for its action row (.WriteFile).
        private List<ActionVersionDetails> _actionVersionDetails = new List<ActionVersionDetails>();
        // The folder of the news feed list being exported (.MigrateList), handed on to its items' export (.ExportListItem).
        private SPFolder _newsFeedFolder;

        // The inventory totals (TaskRunnerCore.cs's InventoryRequestHandler counts every list, item and web it collects).
        private int _totalItemsCount;
        private int _totalListsCount;
        private int _totalWebsCount;

        // The current action's record under the names the web cache (WebDetailsCache) fills it by while it creates the
        // destination's site columns.
        internal System.DateTime ActionTime
        {
            get { return _actionTime; }
            set { _actionTime = value; }
        }

        internal string ActionName
        {
            get { return _actionName; }
            set { _actionName = value; }
        }

#if MAIN_TASKRUNNERCORE
        // _actionStatus is declared by .MigratePermissions, which is compiled with the main version's partials only.
        internal string Actionstatus
        {
            get { return _actionStatus; }
            set { _actionStatus = value; }
        }
#endif

        internal string ActionRemarks
        {
            get { return _actionRemarks; }
            set { _actionRemarks = value; }
        }

        /// <summary>The module .WorkflowFileRewrite writes its workflow and wiki page log lines under: the task's name.</summary>
        private string Label
        {
            get { return _taskName ?? string.Empty; }
        }

        /// <summary>The module .WorkflowFileRewrite writes its file merge log lines under: the task's type.</summary>
        private string ProcessTypeCaption
        {
            get { return _taskType ?? string.Empty; }
        }

        /// <summary>The label .WorkflowDefinitions2013 logs a workflow definition that could not be saved with.</summary>
        private string WorkflowDefinitionLabel
        {
            get { return nameof(WorkflowDefinitionLabel); }
        }

        // The keys of the workflow definition properties .WorkflowDefinitions2013 sets (placeholders holding their own name, as in Constants.cs).
        private string PropertyRestrictToScope { get { return nameof(PropertyRestrictToScope); } }
        private string PropertyStartOnCreate { get { return nameof(PropertyStartOnCreate); } }
        private string PropertyStartOnChange { get { return nameof(PropertyStartOnChange); } }
        private string PropertyStartManually { get { return nameof(PropertyStartManually); } }
        private string PropertyListStartOnCreate { get { return nameof(PropertyListStartOnCreate); } }
        private string PropertyListStartOnChange { get { return nameof(PropertyListStartOnChange); } }
        private string PropertyListStartManually { get { return nameof(PropertyListStartManually); } }

        /// <summary>
        /// Records the accounts the run connects to the source and destination sites with in the task's row of the result
        /// set (its SourceDomainUserName and DestinationDomainUserName columns), as .RunTask calls it before the export starts.
        /// </summary>
        private void TrackConnectionUserDetails()
        {
            UpdateTaskProcessDetails();
            if (taskProcessDetailsRow == null)
            {
                return;
            }
            taskProcessDetailsRow.SourceDomainUserName = DomainUserName(_sourceCredentials);
            taskProcessDetailsRow.DestinationDomainUserName = DomainUserName(_destinationCredentials);
            taskProcessDetails.AcceptChanges();
        }

        // The request parity the run's connections (032's HttpRequestManager, .ExportProcess/.InventoryProcess) and script updaters (.CreateSiteAndFolders) are opened
        // with, as the list pages make it (022 SharePointLibraryLists.RequestParityProvider, which 018 cannot reference; its key
        // values are the first commit's placeholders, and HttpRequestManager checks the parity as it stands).
        private const string REQUEST_PARITY = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest";
        private const string PARITY_PASSPHRASE = "<passphrase>";
        private const string PARITY_SALTVALUE = "<salt>";
        private const int PARITY_ITERATIONS = 367;
        private const string PARITY_INITVECTOR = "<init-vector>";
        private const short PARITY_KEYSIZE = 256;

        private static string GetRequestParity()
        {
            return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(PARITY_PASSPHRASE, PARITY_SALTVALUE, PARITY_INITVECTOR, PARITY_ITERATIONS, REQUEST_PARITY, PARITY_KEYSIZE);
        }

        internal static string DomainUserName(ICredentials credentials)
        {
            NetworkCredential credential = credentials as NetworkCredential;
            if (credential == null || string.IsNullOrEmpty(credential.UserName))
            {
                return string.Empty;
            }
            return string.IsNullOrEmpty(credential.Domain) ? credential.UserName : credential.Domain + "\\" + credential.UserName;
        }
    }
}
