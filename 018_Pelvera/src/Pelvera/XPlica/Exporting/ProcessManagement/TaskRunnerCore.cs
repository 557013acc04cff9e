/*
 * Nested callback handlers that a collection and request engine calls while exporting SharePoint
 * content into a target. Each handler keeps a reference to the owning TaskRunnerCore and passes
 * each collected area, attachment, list, web, content type, permission or list item on to the
 * matching Migrate, Assign or Create method on that runner. Most OnCollect callbacks catch
 * exceptions, so a failing element is logged to ErrorLog instead of being thrown back to the
 * engine. InventoryRequestHandler does not migrate anything: it adds to web, list and item
 * counters shared on the runner and appends rows to an inventory XML file. GenericRequestHandler
 * builds an SPQuery and picks a default or a safe export controller. When it is notified of query
 * execution it switches to the safe controller and sets a flag in the runner's list cache, so
 * later handlers on the same source list start in safe mode.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Web;

using System.Linq;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.ProcessManagement31;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.Enumerations;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.Mapping;
using Pelvera.XPlica.Support.OutputManagement;
using Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        public partial class AreaExportHandler : IAreaExportHandler, IPermissionsExportCheck, IExceptionHandler
        {
            /// <summary>
            /// Overload for migrating areas between webs: f is the source web and g the target web,
            /// even though they are assigned in the other order; OnCollect passes both webs and
            /// flag h to MigrateArea when _isSubArea is false.
            /// </summary>
            public AreaExportHandler(TaskRunnerCore c, Area e, SPWeb f, SPWeb g, bool h)
            {
                _runnerCore = c;
                _sourceArea = e;
                _targetWeb = g;
                _sourceWeb = f;
                _doesRootWebNewlyCreated = h;
            }
            /// <summary>
            /// Overload for migrating sub-areas: the target is an Area rather than a web, and it is
            /// the one that OnCollect's _isSubArea branch passes to MigrateSubArea.
            /// </summary>
            public AreaExportHandler(TaskRunnerCore c, Area e, Area f, bool g)
            {
                _runnerCore = c;
                _sourceArea = e;
                _targetArea = f;
                _doesRootWebNewlyCreated = g;
            }
            public string Url
            {
                get 
                {
                    return _sourceArea.GetWebUrl();
                }
            }
            public void OnCollect(CollectCompleteArg result)
            {
                try
                {
                    // A result of any other type makes this cast throw, and the catch below logs
                    // it.
                    AreaCollectCompleteArg info = (AreaCollectCompleteArg)result;
                    
                    // Resolves the collected area's web by URL through the web manager of the
                    // source area's parent web. The new Area then reuses that parent's
                    // RequestManager, so the collected area issues its requests through the same
                    // manager as the source area.
                    SPWeb web = _sourceArea.GetParentWeb().GetWebManager().GetWebById(info.GetWebUrl(), null, false);

                    Area area = new Area(_sourceArea.GetParentWeb().RequestManager, web, info.AreaGuid, info.AreaName, info.AreaUrl);

                    // _isSubArea selects the target: MigrateSubArea moves the area under
                    // _targetArea, while MigrateArea moves it between _sourceWeb and _targetWeb
                    // with the root-web flag.
                    if (_isSubArea)
                    {
                        _runnerCore.MigrateSubArea(area, _targetArea);
                    }
                    else
                    {
                        _runnerCore.MigrateArea(area, _sourceWeb, _targetWeb, _doesRootWebNewlyCreated);
                    }
                }
                catch (Exception ex)
                {
                    // Only the exception message is logged and the exception is not rethrown, so
                    // the engine carries on with the next collected area.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.CommonMessages_ErrorOccured, Resources.ActionReport_MigrationUnCompleted, ex.Message);
                }
            }
            public Guid AreaGuid
            {
                get 
                {
                    return _sourceArea.GetGuid();
                }
            }
        }
        public partial class AttachmentExportHandler : IAttachmentExportHandler, IListItemExportHandler, IPermissionsExportCheck, IExceptionHandler
        {
            /// <summary>
            /// Overload that copies attachments onto an existing target list item. _itemID is first
            /// set to empty and then overwritten, so its final value is s.
            /// </summary>
            public AttachmentExportHandler(TaskRunnerCore c, SPWeb e, SPListItem f, SPListItem g, IXPlicaList h, string s)
            {
                _itemID = string.Empty;
                _runnerCore = c;
                _sourceWeb = e;
                _sourceItem = f;
                _targetItem = g;
                _parentList = h;
                _itemID = s;
            }
            /// <summary>
            /// Overload that stores the attachments as files in a target folder instead of on an
            /// item; OnCollect chooses its branch by which of the two target fields is non-null.
            /// </summary>
            public AttachmentExportHandler(TaskRunnerCore c, SPWeb e, SPListItem f, SPFolder g, IXPlicaList h, string s)
            {
                _itemID = string.Empty;
                _runnerCore = c;
                _sourceWeb = e;
                _sourceItem = f;
                _targetFolder = g;
                _parentList = h;
                _itemID = s;
            }
            /// <summary>
            /// The parent list's GUID is exposed as a string here, while GenericRequestHandler
            /// exposes ListGuid as a Guid.
            /// </summary>
            public string ListGuid
            {
                get
                {
                    return _parentList.GetGuid().ToString();
                }
            }
            public string ListItemID
            {
                get
                {
                    return _itemID;
                }
            }
            public IXPlicaList ParentList
            {
                get
                {
                    return _parentList;
                }
            }
            public string Url
            {
                get
                {
                    return _sourceWeb.GetWebUrl();
                }
            }
            public void OnCollect(CollectCompleteArg result)
            {
                try
                {
                    AttachmentCollectCompleteArg info = (AttachmentCollectCompleteArg)result;

                    // The target item is checked first: when a target item is set, the folder
                    // branch is not reached. When neither target is set, the collected proxy file
                    // is not migrated.
                    if (_targetItem != null)
                    {
                        _runnerCore.MigrateAttachment(_sourceItem, _targetItem, info.GetProxyFile());
                    }
                    else if (_targetFolder != null)
                    {
                        _runnerCore.MigrateAttachmentsAsFile(info.GetProxyFile(), _sourceItem, _targetFolder);
                    }                   
                }
                catch (Exception)
                {
                }
            }
            /// <summary>
            /// Both collect lifecycle callbacks are empty here; the total passed to
            /// OnPrepareCollect is ignored.
            /// </summary>
            public void OnEndCollect()
            {
            }
            public void OnPrepareCollect(int total)
            {
            }
        }
        public partial class ContentTypeRequestHandler : IContentTypeRequestHandler
        {
            public ContentTypeRequestHandler(TaskRunnerCore c)
            {
                _runnerCore = c;
            }
            /// <summary>
            /// IsContentTypeAvailable reports availability and also sets isCsom through the ref
            /// argument. Four cases follow: available and not CSOM associates the type; available
            /// and CSOM does nothing; missing and not CSOM creates the type with its hierarchy and
            /// then associates it; missing and CSOM creates it as a web content type with its
            /// hierarchy and does not associate it.
            /// </summary>
            void IContentTypeRequestHandler.OnCreateUnavailable(SPContentType contentType)
            {
                // Starts as false so that isCsom reads false unless IsContentTypeAvailable sets
                // it.
                bool isCsom = false;

                if (_runnerCore.IsContentTypeAvailable(contentType, ref isCsom))
                {
                    if (!isCsom)
                    {
                        _runnerCore.AssociateContentType(contentType);
                    }
                }
                else
                {
                    if (!isCsom)
                    {
                        _runnerCore.CreateContentTypeWithHierarchy(_runnerCore.GetContentTypeHierarchy(contentType), contentType);
                        // Association comes after creation, once CreateContentTypeWithHierarchy
                        // has been called for the type and its hierarchy.
                        _runnerCore.AssociateContentType(contentType);
                    }
                    else
                    {
                        _runnerCore.CreateWebContentTypeWithHierarchy(_runnerCore.GetContentTypeHierarchy(contentType), contentType);
                    }
                }               
            }
        }
        public partial class InventoryRequestHandler : IInventoryRequestHandler, IExceptionHandler
        {
            /// <summary>
            /// _entryIndex is first set to -1 and then overwritten with e; it is written as a
            /// string into every inventory row this handler appends.
            /// </summary>
            public InventoryRequestHandler(TaskRunnerCore c, int e)
            {
                _entryIndex = -1;
                _runnerCore = c;
                _entryIndex = e;
            }
            /// <summary>
            /// Dispatches on node type and updates both the task-wide counters (_total*) and the
            /// per-entry counters (_entry*) on the runner. List and DocumentLibrary nodes each add
            /// one to the item counters. DocumentLibrarySite nodes add one to the list counters and
            /// their own item count to the item counters, so a site library reporting 40 items
            /// raises _totalListsCount by 1 and _totalItemsCount by 40. Site nodes add one to the
            /// web counters. Any other node type is ignored.
            /// </summary>
            void IInventoryRequestHandler.OnCollect(InventoryCollectCompleteArg result)
            {
                if (result.GetNodeType() == (int)TreeviewXML_BrowserData.NodeType.List)
                {
                    _runnerCore._totalItemsCount++;
                    _runnerCore._entryItemsCount++;

                    // A list without a URL writes its display text into the URL column, and the
                    // HasUrl result is stored with the row.
                    if (result.HasUrl())
                    {
                        // The inventory file path is the runner's task history path followed by
                        // Resources.BrowserInventory_Location; each call appends one row for this
                        // entry index.
                        XMLWriter.AppendInventoryXml(_runnerCore._taskHistoryPath + Resources.BrowserInventory_Location, _runnerCore._taskName, _entryIndex.ToString(), result.GetText(), result.GetUrl(), result.GetItemsCount().ToString(), Resources.Inventory_ColumnList, Resources.Inventory_ColumnList, result.GetPreText(), result.HasUrl(), Resources.Inventory_Valid);
                    }
                    else
                    {
                        XMLWriter.AppendInventoryXml(_runnerCore._taskHistoryPath + Resources.BrowserInventory_Location, _runnerCore._taskName, _entryIndex.ToString(), result.GetText(), result.GetText(), result.GetItemsCount().ToString(), Resources.Inventory_ColumnList, Resources.Inventory_ColumnList, result.GetPreText(), result.HasUrl(), Resources.Inventory_Valid);

                    }

                }
                else if (result.GetNodeType() == (int)TreeviewXML_BrowserData.NodeType.DocumentLibrary)
                {
                    _runnerCore._totalItemsCount++;
                    _runnerCore._entryItemsCount++;

                    // Document library rows always pass an empty pre-text and true for the URL
                    // flag, and are typed with Inventory_ColumnDocumentLibrary.
                    XMLWriter.AppendInventoryXml(_runnerCore._taskHistoryPath + Resources.BrowserInventory_Location, _runnerCore._taskName, _entryIndex.ToString(), result.GetText(), result.GetUrl(), result.GetItemsCount().ToString(), Resources.Inventory_ColumnList, Resources.Inventory_ColumnList, "", true, Resources.Inventory_ColumnDocumentLibrary);
                }
                else if (result.GetNodeType() == (int)TreeviewXML_BrowserData.NodeType.DocumentLibrarySite)
                {
                    _runnerCore._totalListsCount++;
                    _runnerCore._entryListsCount++;
                    _runnerCore._totalItemsCount += result.GetItemsCount();
                    _runnerCore._entryItemsCount += result.GetItemsCount();


                    // Uses the same row shape as a document library, but is typed with
                    // Inventory_ColumnPublishingLibrary.
                    XMLWriter.AppendInventoryXml(_runnerCore._taskHistoryPath + Resources.BrowserInventory_Location, _runnerCore._taskName, _entryIndex.ToString(), result.GetText(), result.GetUrl(), result.GetItemsCount().ToString(), Resources.Inventory_ColumnList, Resources.Inventory_ColumnList, "", true, Resources.Inventory_ColumnPublishingLibrary);
                }
                else if (result.GetNodeType() == (int)TreeviewXML_BrowserData.NodeType.Site)
                {
                    _runnerCore._totalWebsCount++;
                    _runnerCore._entryWebsCount++;

                    // Site rows pass Resources.Inventory_ColumnWeb in the position where the other
                    // rows pass the item count.
                    XMLWriter.AppendInventoryXml(_runnerCore._taskHistoryPath + Resources.BrowserInventory_Location, _runnerCore._taskName, _entryIndex.ToString(), result.GetText(), result.GetUrl(), Resources.Inventory_ColumnWeb, Resources.Inventory_ColumnList, Resources.Inventory_ColumnList, "", true, Resources.Inventory_ColumnSite);
                }
            }
            string IInventoryRequestHandler.Url
            {
                // Always an empty string, unlike the other handlers, which return a web URL.
                get { return ""; }
            }
        }
        public partial class ListExportHandler : IListExportHandler, IListCollectSettings, IListItemExportHandler, IPermissionsExportCheck, IExceptionHandler, IAsyncListExportHandler
        {
            /// <summary>
            /// e is the source web and f the target web; g is passed unchanged to every MigrateList
            /// call.
            /// </summary>
            public ListExportHandler(TaskRunnerCore c, SPWeb e, SPWeb f, bool g)
            {
                _runnerCore = c;
                _sourceWeb = e;
                _targetWeb = f;
                _doesWebCreated = g;
            }

            /// <summary>
            /// Fixed at false. Query is always empty, and CancellationToken is the default token,
            /// which can never be cancelled.
            /// </summary>
            public bool CollectLibrariesOnly
            {
                get { return false; }
            }
            public string Url
            {
                get
                {
                   return _sourceWeb.GetWebUrl();
                }
            }
            public void OnCollect(CollectCompleteArg result)
            {
                try
                {
                    // Wraps the raw collected list in a TreeviewXML_BrowserData.List bound to the
                    // source web, so that MigrateList receives an IXPlicaList.
                    IXPlicaList list = new TreeviewXML_BrowserData.List(((ListCollectCompleteArg)result).GetList(), _sourceWeb);
                    _runnerCore.MigrateList(list, _sourceWeb, _targetWeb, _doesWebCreated);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.CommonMessages_ErrorOccured, Resources.ActionReport_MigrationUnCompleted, ex.Message);
                }
            }
            public string Query
            {
                get { return string.Empty; }
            }
            public void OnEndCollect()
            {
            }
            public void OnPrepareCollect(int total)
            {
            }

            public System.Threading.CancellationToken CancellationToken
            {
                get { return default(CancellationToken); }
            }
        }
        public partial class PermissionsRequestHandler : IPermissionsRequestHandler
        {
            /// <summary>
            /// Overload for group and user callbacks: f is the flag passed to MigrateGroup.
            /// _canProceed copies the runner's _canProceedItemMigration at construction time, so
            /// later changes to the runner's field do not reach this handler.
            /// </summary>
            public PermissionsRequestHandler(TaskRunnerCore c, ClientContext e, bool f)
            {
                _runnerCore = c;
                _isRoleAssociationRequired = f;
                _context = e;
                _canProceed = _runnerCore._canProceedItemMigration;
            }
            /// <summary>
            /// Overload for list-level permissions: OnAssignRole's list branch uses _list, which
            /// only this constructor sets.
            /// </summary>
            public PermissionsRequestHandler(TaskRunnerCore c, ClientContext e, Microsoft.SharePoint.Client.List f)
            {
                _runnerCore = c;
                _context = e;
                _list = f;
                _canProceed = _runnerCore._canProceedItemMigration;
            }
            /// <summary>
            /// Overload for item-level permissions: OnAssignRole's item branch uses _listItem,
            /// which only this constructor sets.
            /// </summary>
            public PermissionsRequestHandler(TaskRunnerCore c, ClientContext e, Microsoft.SharePoint.Client.ListItem f)
            {
                _runnerCore = c;
                _context = e;
                _listItem = f;
                _canProceed = _runnerCore._canProceedItemMigration;
            }
            void IPermissionsRequestHandler.OnCreateUnavailableGroup(SPGroup group)
            {
                _runnerCore.MigrateGroup(_isRoleAssociationRequired, group);
            }
            void IPermissionsRequestHandler.OnCreateUnavailableUser(SPUser user)
            {
                _runnerCore.MigrateUser(user);
            }
            void IPermissionsRequestHandler.OnCreateUnavailableRole(SPRoleDefinition role)
            {
                _runnerCore.MigrateRole(role);
            }
            /// <summary>
            /// For lists, an assignment whose only binding is the role definition named
            /// Resources.Permissions_ReadRoleDefinition is skipped. A single binding of that name
            /// is skipped, while that binding together with any second binding is assigned. Item
            /// assignments are always passed on, and other object types are ignored.
            /// </summary>
            void IPermissionsRequestHandler.OnAssignRole(Microsoft.SharePoint.Client.RoleAssignment role, int objectType)
            {
                if (objectType == (int)TreeviewXML_BrowserData.ObjectType.List)
                {
                    if (role.RoleDefinitionBindings.Count != 1 || !(role.RoleDefinitionBindings[0].Name == Resources.Permissions_ReadRoleDefinition))
                    {
                        _runnerCore.Assign2010ListPermissionCSOM(role, _context, _list);
                    }
                }
                else if (objectType == (int)TreeviewXML_BrowserData.ObjectType.Item)
                {
                    _runnerCore.Assign2010ItemPermissionCSOM(role, _context, _listItem);
                }
            }

            bool IPermissionsRequestHandler.CanProceed
            {
                get { return _canProceed; }
            }
        }
        public partial class GenericRequestHandler<T> : IGenericRequestHandler, ICAMLListItemExportCheck, IListItemExportHandler, IPermissionsExportCheck, IExceptionHandler where T : IListItemExport, new()
        {
            #region Constructors...

            /// <summary>
            /// T is created through its parameterless constructor and prepared with the runner's
            /// source list and the destination folder. The source list and web come from the
            /// runner's _sourceList, not from folder e; e supplies the URL and the list GUID.
            /// _processIndex and _innerProcessIndex both start at h, and _progressIndex is read
            /// from the runner's ProcessIndex.
            /// </summary>
            internal GenericRequestHandler(TaskRunnerCore c, SPFolder e, string f, SPFolder g, double h, bool s)
            {
                _runnerCore = c;

                _sourceFolder = e;
                _destinationFolder = g;

                _url = e.GetWeb().GetWebUrl();
                _sourceRelativeUrl = f;
                _destinationRelativeUrl = g.GetRelativeUrl();
                _listGuid = e.GetListParent().GetGuid();

                _processIndex = h;
                _innerProcessIndex = h;
                _progressIndex = _runnerCore.ProcessIndex;

                _sourceWeb = _runnerCore._sourceList.GetWeb();
                _sourceList = _runnerCore._sourceList;
                _doesListCreatedByXPlica = s;

                _query = new SPQuery();
                StringBuilder sbView = new StringBuilder();
                // Adds one FieldRef per source-list field to the query's field list, but only when
                // the task settings report IsQueryAvailable.
                if (_runnerCore._taskSettings.IsQueryAvailable)
                {
                    foreach (SPField field in _sourceList.GetFields())
                    {
                        sbView.Append("<FieldRef Name =" + StringFormat.Quotes(field.GetName()) + "/>");
                    }
                    _query.SetGetFields(sbView.ToString());
                }


                _sourceList.GetWeb().RequestManager.SetResultType(true);
                // Clears the folder and the where part. The where part is filled in only on the
                // default-controller path below, so the safe path keeps an empty filter.
                _query.SetFolder(string.Empty);
                _query.SetWherePart(string.Empty);
                _exportHandler = new T();
                _exportHandler.Prepare(_runnerCore, _sourceList, _destinationFolder, _doesListCreatedByXPlica);
                // The shared list-cache flag is set by OnNotify once any handler on this source
                // list has switched to safe mode, so a handler created afterwards goes straight to
                // the safe controller.
                if (_runnerCore._listCache.IsSafeQueryExecutionStartedOnSourceList)
                {
                    _exportController = CreateSafeExportController();
                }
                else
                {
                    _query.SetWherePart(_exportHandler.GetQueryString());
                    _exportController = new DefaultExportController(_exportHandler);
                }
            }

            /// <summary>
            /// Differs from the other overload in two ways: it always adds a FieldRef for every
            /// field, whatever IsQueryAvailable says, and it passes v to Prepare as an extra
            /// argument.
            /// </summary>
            internal GenericRequestHandler(TaskRunnerCore c, SPFolder e, string f, SPFolder g, double h, bool s, string v)
            {
                _runnerCore = c;

                _sourceFolder = e;
                _destinationFolder = g;

                _url = e.GetWeb().GetWebUrl();
                _sourceRelativeUrl = f;
                _destinationRelativeUrl = g.GetRelativeUrl();
                _listGuid = e.GetListParent().GetGuid();

                _processIndex = h;
                _innerProcessIndex = h;
                _progressIndex = _runnerCore.ProcessIndex;

                _sourceWeb = _runnerCore._sourceList.GetWeb();
                _sourceList = _runnerCore._sourceList;
                _doesListCreatedByXPlica = s;


                _query = new SPQuery();
                StringBuilder sbView = new StringBuilder();
                foreach (SPField field in _sourceList.GetFields())
                {
                    sbView.Append("<FieldRef Name =" + StringFormat.Quotes(field.GetName()) + "/>");
                }
                _query.SetGetFields(sbView.ToString());


                _sourceList.GetWeb().RequestManager.SetResultType(true);
                _query.SetFolder(string.Empty);
                _query.SetWherePart(string.Empty);
                _exportHandler = new T();
                _exportHandler.Prepare(_runnerCore, _sourceList, _destinationFolder, _doesListCreatedByXPlica, v);
                if (_runnerCore._listCache.IsSafeQueryExecutionStartedOnSourceList)
                {
                    _exportController = CreateSafeExportController();
                }
                else
                {
                    _query.SetWherePart(_exportHandler.GetQueryString());
                    _exportController = new DefaultExportController(_exportHandler);
                }
            }

            #endregion

            public bool CollectFolderOnly
            {
                get { return _runnerCore._taskSettings.FolderOptions.ImportFolderStructureOnly; }
            }
            public RequestResultType CollectResultType
            {
                get { return RequestResultType.Item; }
            }
            /// <summary>
            /// Acts only for ListItemCollectState.Normal; other states leave the runner's action
            /// fields untouched. It sets the source and destination paths, the Completed status,
            /// result -1 and a remark such as Remarks_Folder followed by "12 file(s)." when
            /// _totalFiles is 12, then calls TrackImportProcess.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state)
            {
                try
                {
                    if (state == ListItemCollectState.Normal)
                    {
                        _runnerCore._actionSource = _sourceList.GetCollectionPath();
                        _runnerCore._actionDestination = _destinationFolder.GetCollectionPath();
                        _runnerCore._actionStatus = Resources.CommonMessages_Completed;
                        _runnerCore._actionResult = -1;

                        string fileCounter = string.Empty;
                        // If reading the file count fails, the error is logged and fileCounter
                        // stays empty, so the remark still ends with " file(s)." and tracking
                        // still runs.
                        try
                        {
                            fileCounter = _runnerCore._totalFiles.ToString();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ActionReport_Calc, Resources.Logging_CalculateFileCount, ex.Message);
                        }
                        _runnerCore._actionRemarks = Resources.Remarks_Folder + fileCounter + " file(s).";
                        _runnerCore.TrackImportProcess();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Logging_DocumentLibraryCollectionCompleted, Resources.Logging_CalculateFileCount, ex.Message);
                }
            }
            public void OnPrepareCollect()
            {
                // Resets the per-collection item index each time a collection starts.
                _itemIndex = 0;
            }

            public string RelativeUrl
            {
                get { return _sourceRelativeUrl; }
            }
            public Guid ViewGuid
            {
                get { return Guid.Empty; }
            }
            public SPQuery ViewQuery
            {
                get { return _query; }
            }
            public Guid ListGuid
            {
                get { return _listGuid; }
            }
            public string Url
            {
                get { return _url; }
            }
            public int ItemCount
            {
                get { return _itemCount; }
            }
            /// <summary>
            /// Whatever controller is current at that moment handles the result, so a switch made
            /// in OnNotify applies from the next result onward. A result of another type reaches
            /// the controller as null because of the as-cast.
            /// </summary>
            public void OnCollect(CollectCompleteArg result)
            {
                try
                {
                    _exportController.OnExport(result as ListItemCollectCompleteArg);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Logging_ListItemCollected, Resources.ActionReport_WriteError, ex.Message);
                }
            }
            public void OnNotify(NotificationEventType notificationEventType)
            {
                // The type check is an exact match and not an is-test, so the switch happens at
                // most once: after the swap the controller is a SafeExportController and the
                // condition no longer holds.
                if (notificationEventType == NotificationEventType.ExecutingQuery && typeof(DefaultExportController).Equals(_exportController.GetType()))
                {
                    _exportController = CreateSafeExportController();
                    _runnerCore._listCache.IsSafeQueryExecutionStartedOnSourceList = true;

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Logging_HandlingDefaultExportController, Resources.Logging_IncompatibleProvider, Resources.Logging_ChangeToSafeCamlExportController);
                }
            }
            /// <summary>
            /// Resets the runner's CAML folder and item condition flags and turns on the marquee.
            /// When an export query is set, it also shows the adding-query action in the UI. It
            /// then prepares a second IListItemExport: FolderExportHandler when the current
            /// handler's type is not Folder; otherwise FileExportHandler for document libraries or
            /// ItemExportHandler for other list types. In every case the returned
            /// SafeExportController wraps _exportHandler and the runner.
            /// </summary>
            IExportController CreateSafeExportController()
            {
                IExportController exportController = null;
                try
                {
                    _runnerCore._CAMLFolderConditionSatisfied = false;
                    _runnerCore._CAMLItemConditionSatisfied = false;

                    _runnerCore.TaskRunnerEventSource.OnTaskRunnerMarquee(true);


                    if (!string.IsNullOrEmpty(_runnerCore._exportQuery))
                    {
                        _runnerCore._actionName = Resources.ActionReport_AddingQuery;
                        _runnerCore.UpdateRunnerUI(_runnerCore._actionName, _runnerCore._index, TaskRunnerCore.UIUpdateState.Migration);
                    }

                    if (_exportHandler.ExportHandlerType == ListItemExportHandlerType.Folder)
                    {
                        IListItemExport iListItemExport;
                        if (_sourceList.GetListType() != (int)TreeviewXML_BrowserData.ListType.DocumentLibrary)
                        {
                            iListItemExport = new ItemExportHandler();
                        }
                        else
                        {
                            iListItemExport = new FileExportHandler();
                        }
                        iListItemExport.Prepare(_runnerCore, _sourceList, _destinationFolder, _doesListCreatedByXPlica);
                        exportController = new SafeExportController(_exportHandler, _runnerCore);
                    }
                    else
                    {
                        IListItemExport iListItemExport = new FolderExportHandler();
                        iListItemExport.Prepare(_runnerCore, _sourceList, _destinationFolder, _doesListCreatedByXPlica);
                        exportController = new SafeExportController(_exportHandler, _runnerCore);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Logging_CreateSafeExportController, "Error while creating export controller.", ex.Message);
                }

                // Failures above are only logged, so this check turns a missing controller into an
                // ApplicationException. The constructors and OnNotify therefore never store a null
                // controller.
                if (exportController == null)
                {
                    throw new System.ApplicationException("Unable to create export controller.");
                }

                return exportController;
            }
            /// <summary>
            /// Counts the skipped item and shows it in the UI: the third skipped item formats
            /// Logging_ItemSkippedDueToIncompatibility with 3. The source label is the item's Name
            /// attribute when it has one, and otherwise the parent folder's ID formatted with
            /// Logging_ContainerId. If result is not a ListItemCollectCompleteArg, info is null,
            /// the first GetListItem call throws, and the catch logs it after the count has already
            /// been increased.
            /// </summary>
            public void OnIgnore(CollectCompleteArg result)
            {
                try
                {
                    ListItemCollectCompleteArg info = result as ListItemCollectCompleteArg;

                    _skippedItemCount++;
                    _runnerCore._actionName = string.Format(Resources.Logging_ItemSkippedDueToIncompatibility, _skippedItemCount);
                    if (info.GetListItem() != null && info.GetListItem().HasAttribute("Name"))
                    {
                        _runnerCore._actionSource = info.GetListItem().GetAttribute("Name");
                    }
                    else
                    {
                        _runnerCore._actionSource = string.Format(Resources.Logging_ContainerId, info.GetParentFolderId());
                    }

                    _runnerCore.UpdateRunnerUI(_runnerCore._actionName, _runnerCore._index, TaskRunnerCore.UIUpdateState.Migration);
                    _runnerCore.TaskRunnerEventSource.OnTaskRunnerMarquee(true);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Logging_HandlingDefaultExportController, Resources.Logging_IgnoreItemMigration, ex.Message);
                }
            }
            /// <summary>
            /// Parameterless and count-taking lifecycle callbacks are empty; the state-taking
            /// OnEndCollect and the parameterless OnPrepareCollect above do this handler's work.
            /// </summary>
            public void OnEndCollect()
            {

            }
            public void OnPrepareCollect(int total)
            {
            }
        }

        public partial class WebExportHandler : IListItemExportHandler, IPermissionsExportCheck, IExceptionHandler
        {
            /// <summary>
            /// e is the source web and f the target web; g is passed unchanged to every MigrateWeb
            /// call.
            /// </summary>
            public WebExportHandler(TaskRunnerCore c, SPWeb e, SPWeb f, bool g)
            {
                _runnerCore = c;
                _sourceWeb = e;
                _targetWeb = f;
                _doesRootWebNewlyCreated = g;
            }
            public string Url
            {
                get
                {
                    return _sourceWeb.GetWebUrl();
                }
            }
            public void OnCollect(CollectCompleteArg result)
            {
                try
                {
                    WebCollectCompleteArg info = (WebCollectCompleteArg)result;

                    // Builds a TreeviewXML_BrowserData.Web from the collected ID and URL with
                    // _sourceWeb as its parent, so MigrateWeb receives the subweb as an SPWeb.
                    SPWeb web = new TreeviewXML_BrowserData.Web(info.GetId(), info.GetWebUrl(), _sourceWeb);
                    _runnerCore.MigrateWeb(web, _sourceWeb, _targetWeb, _doesRootWebNewlyCreated);
                }
                catch (Exception ex)
                {
                    // The message is logged and not rethrown, so one failing subweb does not end
                    // the web collection.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.CommonMessages_ErrorOccured, Resources.ActionReport_MigrationUnCompleted, ex.Message);
                }
            }
            public void OnEndCollect()
            {
            }
            public void OnPrepareCollect(int total)
            {
            }
        }
    }
}
