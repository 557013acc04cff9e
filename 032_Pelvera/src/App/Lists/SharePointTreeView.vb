' Browses a SharePoint hierarchy in a tree view control (areas, webs, OneDrive admin and personal
' sites, lists, libraries, folders and search results) and can mirror the node being shown into a
' linked FilterListView. Expand, select and F5 events go through ExpandNodeContent to
' StartProcess. StartProcess creates a ProcessStatusUpdater, and its ProcessStart handler calls
' LoadNode for unloaded or cancelled nodes and ShowNodeInDetailView otherwise. LoadNode picks a
' loader by NodeKind; each loader connects to a web and dispatches a nested collector through
' RequestManager, and the collector's OnCollect adds nodes on the tree's thread through Invoke. A
' first child of kind Search marks a node whose children have not been loaded, and UpArrow and
' DownArrow nodes under a OneDrive admin node page through personal sites.
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports App.SharePointSync
Imports SiteManagement
Imports SearchQueries
Imports SharePointDefinition

Namespace App.Lists
    Public Class SharePointTreeView

#Region "Private variables"

        ''' <summary>
        ''' When True, LoadWeb fills in a web's lists but skips CollectSubWebs, so sub-webs never
        ''' appear under the node; set it False to have LoadWeb collect them as well.
        ''' </summary>
        Private _loadChildrenOnly As Boolean = True
        ''' <summary>
        ''' List view that mirrors the children of the node being shown; it only receives items
        ''' while IsDetailViewLinked is True.
        ''' </summary>
        Private _detailView As FilterListView
        ''' <summary>
        ''' Deepest node kind this tree loads. Loaders compare NodeKind against it with &lt;= and
        ''' &gt;=, so the order of the SPTreeNodeType values decides which levels load; for example,
        ''' lists are collected only when it is Library or beyond.
        ''' </summary>
        Private _maxLoadLevel As SPTreeNodeType = SPTreeNodeType.File
        ''' <summary>
        ''' Kind of the current top node; starts at Root and becomes Library after OpenLibrary. The
        ''' MaxLoadLevel setter rejects any value that is not strictly above it.
        ''' </summary>
        Private _currentRootType As SPTreeNodeType = SPTreeNodeType.Root
        ''' <summary>
        ''' Read by AreaCollector to label area nodes with their title, or with their address when
        ''' False.
        ''' </summary>
        Private _showTitles As Boolean = True
        ''' <summary>
        ''' Optional caller-supplied query settings; when set, FolderCollector.ViewQuery hands this
        ''' object out with IsEnabled turned on instead of building its own.
        ''' </summary>
        Private _viewQuery As ConnectionSettings
        ''' <summary>
        ''' When True, ShowNodeInDetailView lists a library's or folder's existing children and then
        ''' requests files only, instead of clearing the node and reloading its full content.
        ''' </summary>
        Private _useFilesOnlyLoad As Boolean = False
        Private _includeFolders As Boolean = True
        ''' <summary>
        ''' Passed through ListXmlCollector.CollectLibrariesOnly to the list request.
        ''' </summary>
        Private _collectLibrariesOnly As Boolean = False
        ''' <summary>
        ''' Query and service type handed to SearchResultCollector when a search collect starts.
        ''' </summary>
        Private _searchQuery As SearchQueryBase
        Private _searchService As Pelvera.SharePoint.Remoting.Search.SearchServiceType
        Private _requestManager As SharePointConnection
        ''' <summary>
        ''' Used as the URL of the search collect.
        ''' </summary>
        Private _searchScope As String
        ''' <summary>
        ''' Web already connected by the caller. LoadWeb reuses it instead of connecting again when
        ''' a node's URL matches its SiteUrl, and CollectLists hands this web, not the one it is
        ''' given, to ListXmlCollector.
        ''' </summary>
        Private _currentWeb As SharePointWeb
        ''' <summary>
        ''' When not empty, LoadNode wraps library and folder loads in a temporary SetSiteAdmin
        ''' grant and revoke; ShowNodeInDetailView passes it to the same pair of calls.
        ''' </summary>
        Private _adminCenterUrl As String
        ''' <summary>
        ''' Exposed as SiteCollectionUrl and read back by PersonalSiteCollector.
        ''' </summary>
        Private _personalSiteUrl As String
        Private _tenantUrl As String
        ''' <summary>
        ''' Read by PersonalSiteCollector.Paging.
        ''' </summary>
        Private _paging As Boolean = True
        ''' <summary>
        ''' One-shot flag: LoadFolderContent refetches the list and its view even when the list has
        ''' not changed, then clears it.
        ''' </summary>
        Private _forceReload As Boolean = False
        ''' <summary>
        ''' When True, LoadFolderContent fetches the list's view and raises ViewRequested, and on
        ''' SharePointVersion above 1 adds a second files-only request.
        ''' </summary>
        Private _useViewFilter As Boolean = True
        ''' <summary>
        ''' Page size and position for personal sites. CurrentPage is overwritten with PassedCount
        ''' by each personal-site result and is the skip count used when the DownArrow requests the
        ''' next page.
        ''' </summary>
        Private _pageSize As Integer = 25
        Private _currentPage As Integer = 0
        ''' <summary>
        ''' Total personal-site count, written on the tree's thread through SetTotalUserCount and
        ''' read back by PersonalSiteCollector.TotalUsers.
        ''' </summary>
        Private _totalUserCount As Integer
        Private _selectedUsers As List(Of String) = New List(Of String)()
        Private _resources As System.Resources.ResourceManager = Nothing
        ''' <summary>
        ''' Set when a detail view is attached. IsDetailViewLinked needs both this and
        ''' _isDetailViewActive, and the select and expand overrides recompute the active flag on
        ''' each event, so a view can be attached but bypassed for one event.
        ''' </summary>
        Private _hasDetailView As Boolean = False
        Friend _isBusy As Boolean = False
        ''' <summary>
        ''' Progress counters shared with the collectors: AreaCollector, WebCollector and
        ''' ListXmlCollector start counting from _progressBase when constructed, and AreaCollector
        ''' and WebCollector divide by _progressTotal. Both must be set before the collector is
        ''' built; with base 0 and total 100, the fifth area reports 5.
        ''' </summary>
        Friend _progressBase As Integer
        Friend _progressTotal As Integer
        ''' <summary>
        ''' Guid of the list whose view was last fetched; a load of a different list, or
        ''' ForceReload, triggers a new fetch.
        ''' </summary>
        Friend _lastAreaGuid As Guid
        ''' <summary>
        ''' View handed to the folder request through FolderCollector.ViewGuid. LoadFolderContent
        ''' resets it to Guid.Empty before raising ViewRequested and then takes whatever the handler
        ''' left in the event args.
        ''' </summary>
        Public _viewGuid As Guid
        ''' <summary>
        ''' Set from the ViewRequested handler's _isChecked. While True, LoadFolderContent skips
        ''' Folder nodes (Library nodes still load) and FolderCollector builds its query with
        ''' VerboseLogging on.
        ''' </summary>
        Public _isViewQueryEnabled As Boolean = False
        ''' <summary>
        ''' Replaced by the fetched list's ParentWebUrl whenever a view is fetched.
        ''' </summary>
        Public _viewTitle As String = ResourceStrings.Ψ()
        ''' <summary>
        ''' View collection request for the current list; dispatched as CollectView and then handed
        ''' to ViewRequested handlers inside the event args.
        ''' </summary>
        Friend _viewRequest As ViewCollection2
        ''' <summary>
        ''' TemplateType of the last fetched list; LoadFolderContent compares it with 108 to switch
        ''' Folder nodes to a files-only request.
        ''' </summary>
        Friend _viewType As Integer
        ''' <summary>
        ''' Version of the web the list came from; FolderCollector.ViewQuery reads its VersionFamily
        ''' to choose the query's SiteUrl.
        ''' </summary>
        Friend _viewDefinition As SiteVersion
        Private _isDetailViewActive As Boolean = False
        ''' <summary>
        ''' Created anew by each StartProcess and set back to Nothing when that call returns. Its
        ''' event handlers, the loaders and the collectors all dereference it, so they only work
        ''' while a process started by StartProcess is running.
        ''' </summary>
        Private WithEvents processStatusUpdater As Pelvera.Windows.Application.UI.ProcessStatusUpdater
        ''' <summary>
        ''' True when the node being processed still had its Search marker child, meaning its
        ''' children were never loaded; ProcessStart then calls LoadNode instead of only showing
        ''' existing children.
        ''' </summary>
        Private _loadPending As Boolean = False
        ''' <summary>
        ''' Set by the cancel handler and cleared on every selection and by ReloadNode. While set,
        ''' ProcessStart reloads the node through LoadNode, and the folder dispatches receive it as
        ''' their third argument.
        ''' </summary>
        Private _isFolderLoadCancelled As Boolean = False

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Only the designer setup runs here; nothing is loaded until LoadResources or a user
        ''' action starts a process.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

#End Region

#Region "Public properties"

        ''' <summary>
        ''' Called through Invoke from PersonalSiteCollector so the count is written on the tree's
        ''' thread.
        ''' </summary>
        Public Sub SetTotalUserCount(ByVal count As Integer)
            _totalUserCount = count
        End Sub

        ''' <summary>
        ''' Assigning the same instance does nothing. A view that is not Nothing is linked at once:
        ''' it gets this tree's NodeImages as its small image list and this tree as its Tree;
        ''' assigning Nothing unlinks it.
        ''' </summary>
        Public Property DetailView As FilterListView
            Get
                Return _detailView
            End Get
            Set(ByVal value As FilterListView)
                If _detailView IsNot value Then
                    _hasDetailView = Not (value Is Nothing)
                    _isDetailViewActive = _hasDetailView
                    _detailView = value
                    If IsDetailViewLinked Then
                        _detailView.SmallImageList = NodeImages
                        _detailView.Tree = Me
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same linking steps as the DetailView setter, offered as a method.
        ''' </summary>
        Public Sub SetDetailView(ByVal view As FilterListView)
            If _detailView IsNot view Then
                _hasDetailView = Not (view Is Nothing)
                _isDetailViewActive = _hasDetailView
                _detailView = view
                If IsDetailViewLinked Then
                    _detailView.SmallImageList = NodeImages
                    _detailView.Tree = Me
                End If
            End If
        End Sub

        ''' <summary>
        ''' Changes only through OpenLibrary.
        ''' </summary>
        Public ReadOnly Property CurrentRootType As SPTreeNodeType
            Get
                Return _currentRootType
            End Get
        End Property

        Public Property LoadChildrenOnly As Boolean
            Get
                Return _loadChildrenOnly
            End Get
            Set(ByVal value As Boolean)
                _loadChildrenOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts only values from Web through File that are strictly above CurrentRootType, and
        ''' throws ApplicationException otherwise; a value equal to the root kind, such as Library
        ''' after OpenLibrary, is rejected.
        ''' </summary>
        Public Property MaxLoadLevel As SPTreeNodeType
            Get
                Return _maxLoadLevel
            End Get
            Set(ByVal value As SPTreeNodeType)
                If value >= SPTreeNodeType.Web And value <= SPTreeNodeType.File Then
                    If value > CurrentRootType Then
                        _maxLoadLevel = value
                    Else
                        Throw New System.ApplicationException("Allowed node type value cannot be less than the root node type value.")
                    End If
                Else
                    Throw New System.ApplicationException("Specified SharePoint node type value is not true.")
                End If
            End Set
        End Property

        Public Property ShowTitles As Boolean
            Get
                Return _showTitles
            End Get
            Set(ByVal value As Boolean)
                _showTitles = value
            End Set
        End Property

        ''' <summary>
        ''' Connection that every loader and collector dispatch goes through; it must be set before
        ''' the first node loads.
        ''' </summary>
        Public Property RequestManager As SharePointConnection
            Get
                Return _requestManager
            End Get
            Set(ByVal value As SharePointConnection)
                _requestManager = value
            End Set
        End Property

        Public Property SearchScope As String
            Get
                Return _searchScope
            End Get
            Set(ByVal value As String)
                _searchScope = value
            End Set
        End Property

        Public Property UseViewFilter As Boolean
            Get
                Return _useViewFilter
            End Get
            Set(ByVal value As Boolean)
                _useViewFilter = value
            End Set
        End Property

        Public Property CurrentWeb As SharePointWeb
            Get
                Return _currentWeb
            End Get
            Set(ByVal value As SharePointWeb)
                _currentWeb = value
            End Set
        End Property

        Public Property AdminCenterUrl As String
            Get
                Return _adminCenterUrl
            End Get
            Set(ByVal value As String)
                _adminCenterUrl = value
            End Set
        End Property

        ''' <summary>
        ''' LoadFolderContent resets this to False after using it.
        ''' </summary>
        Public Property ForceReload As Boolean
            Get
                Return _forceReload
            End Get
            Set(ByVal value As Boolean)
                _forceReload = value
            End Set
        End Property

        Public Property SelectedUsers As List(Of String)
            Get
                Return _selectedUsers
            End Get
            Set(ByVal value As List(Of String))
                _selectedUsers = value
            End Set
        End Property

        Public Property Paging As Boolean
            Get
                Return _paging
            End Get
            Set(ByVal value As Boolean)
                _paging = value
            End Set
        End Property

        ''' <summary>
        ''' Also written by PersonalSiteCollector.OnCollect with each result's PassedCount.
        ''' </summary>
        Public Property CurrentPage As Integer
            Get
                Return _currentPage
            End Get
            Set(ByVal value As Integer)
                _currentPage = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return _pageSize
            End Get
            Set(ByVal value As Integer)
                _pageSize = value
            End Set
        End Property

        Public ReadOnly Property TotalUserCount As Integer
            Get
                Return _totalUserCount
            End Get
        End Property

        ''' <summary>
        ''' Backed by _personalSiteUrl.
        ''' </summary>
        Public Property SiteCollectionUrl As String
            Get
                Return _personalSiteUrl
            End Get
            Set(ByVal value As String)
                _personalSiteUrl = value
            End Set
        End Property

        Public Property TenantUrl As String
            Get
                Return _tenantUrl
            End Get
            Set(ByVal value As String)
                _tenantUrl = value
            End Set
        End Property

        Public Property ViewGuid As Guid
            Get
                Return _viewGuid
            End Get
            Set(ByVal value As Guid)
                _viewGuid = value
            End Set
        End Property

        Public Property ViewQuery As ConnectionSettings
            Get
                Return _viewQuery
            End Get
            Set(ByVal value As ConnectionSettings)
                _viewQuery = value
            End Set
        End Property

        ''' <summary>
        ''' True after the user cancels a process, until the next selection or ReloadNode.
        ''' </summary>
        Public ReadOnly Property IsFolderLoadCancelled As Boolean
            Get
                Return _isFolderLoadCancelled
            End Get
        End Property

        Public Property UseFilesOnlyLoad As Boolean
            Get
                Return _useFilesOnlyLoad
            End Get
            Set(ByVal value As Boolean)
                _useFilesOnlyLoad = value
            End Set
        End Property

        Public Property IncludeFolders As Boolean
            Get
                Return _includeFolders
            End Get
            Set(ByVal value As Boolean)
                _includeFolders = value
            End Set
        End Property

        Public Property CollectLibrariesOnly As Boolean
            Get
                Return _collectLibrariesOnly
            End Get
            Set(ByVal value As Boolean)
                _collectLibrariesOnly = value
            End Set
        End Property

        Public Property SearchQuery As SearchQueryBase
            Get
                Return _searchQuery
            End Get
            Set(ByVal value As SearchQueryBase)
                _searchQuery = value
            End Set
        End Property

        Public Property SearchService As Pelvera.SharePoint.Remoting.Search.SearchServiceType
            Get
                Return _searchService
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.Search.SearchServiceType)
                _searchService = value
            End Set
        End Property

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Picks the Japanese or English resource set by the log writer's product language, then
        ''' starts the first process with no node and an empty name, which ProcessStart routes to
        ''' CollectToSPTreeView. A failure to build the resource manager is only logged; the first
        ''' process still starts.
        ''' </summary>
        Public Sub LoadResources()
            Try
                If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.jp-strings", System.Reflection.Assembly.GetExecutingAssembly())
                Else
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.en-strings", System.Reflection.Assembly.GetExecutingAssembly())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.eeo(), ex.Message)
            End Try
            StartProcess(Nothing, "")
        End Sub

        ''' <summary>
        ''' Passes the fop resource string as the process name; ProcessStart compares the name with
        ''' that same string and starts a search collect instead of the tree collect.
        ''' </summary>
        Public Sub RefreshTree()
            StartProcess(Nothing, ResourceStrings.fop())
        End Sub

        ''' <summary>
        ''' Clears the node and gives it a single Search-kind marker child, so ExpandNodeContent
        ''' finds the marker, sets _loadPending, and ProcessStart calls LoadNode. Clearing the
        ''' cancel flag first keeps an earlier cancel from affecting this load. A Nothing node is
        ''' ignored.
        ''' </summary>
        Public Sub ReloadNode(ByVal node As FolderTreeNode)
            If node IsNot Nothing Then
                node.Nodes.Clear()
                node.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fov(), CType(Nothing, List(Of String))))
                _isFolderLoadCancelled = False
                ExpandNodeContent(node)
            End If
        End Sub

        ''' <summary>
        ''' Adds no marker, so ExpandNodeContent does not set _loadPending; with a linked detail
        ''' view this re-shows the node's existing children.
        ''' </summary>
        Public Sub RefreshNodeChildren(ByVal node As FolderTreeNode)
            If node IsNot Nothing Then
                ExpandNodeContent(node)
            End If
        End Sub

        ''' <summary>
        ''' At a top-level node Parent is Nothing and the selection stays where it is.
        ''' </summary>
        Public Sub SelectParentNode()
            Dim parentNode As FolderTreeNode = CType(SelectedNode.Parent, FolderTreeNode)
            If parentNode IsNot Nothing Then
                parentNode.EnsureVisible()
                SelectedNode = parentNode
            End If
        End Sub

        ''' <summary>
        ''' Makes a library node the only node in the tree and records Library as the root kind. The
        ''' node must be of kind Library and Library must be below MaxLoadLevel; anything else,
        ''' including Nothing, throws ApplicationException.
        ''' </summary>
        Public Sub OpenLibrary(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso node.NodeKind = SPTreeNodeType.Library AndAlso node.NodeKind < MaxLoadLevel Then
                node.Nodes.Clear()
                ' A fresh marker child makes the next expand load the library's content through
                ' LoadNode.
                node.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                ' The node is still part of this tree, so the collection is cleared before
                ' re-adding it; a TreeNode already in a tree cannot be added again.
                Nodes.Clear()
                If IsDetailViewLinked Then
                    DetailView.ApplyLanguage()
                End If
                Nodes.Add(node)
                _currentRootType = SPTreeNodeType.Library
            Else
                Throw New System.ApplicationException("Specified nodes will not allow to expand.")
            End If
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised by LoadFolderContent after a view is fetched. Handlers report back through the
        ''' args: _itemGuid becomes the view guid and _isChecked becomes _isViewQueryEnabled.
        ''' </summary>
        Public Event ViewRequested As ViewRequestHandler

#End Region

#Region "Private methods"

        ''' <summary>
        ''' Called from collectors on other threads as well as from the UI thread; when
        ''' InvokeRequired it re-enters itself through Invoke and returns. A Nothing node clears the
        ''' whole tree instead of one node's children.
        ''' </summary>
        Private Sub ClearNodes(ByVal node As FolderTreeNode)
            Try
                If Me.InvokeRequired Then
                    Me.Invoke(New RefreshNodeDelegate(AddressOf ClearNodes), node)
                    Return
                End If
                If node IsNot Nothing Then
                    node.Nodes.Clear()
                Else
                    Nodes.Clear()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fot(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Switches the status display to marquee, builds a SearchResultCollector over the scope,
        ''' query and service type, and dispatches it. The collector's constructor turns marquee off
        ''' again and enables cancelling. Failures are only logged.
        ''' </summary>
        Private Sub StartSearchCollect()
            Try
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.eyf())
                Dim collector As New SearchResultCollector(Me, SearchScope, SearchQuery, SearchService)
                RequestManager.DispatchCollectRequest(RequestType.CollectSearchResult, collector, False, "")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fos(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs when a process built by StartProcess starts. BeginUpdate suspends painting of this
        ''' tree and of a linked detail view, and the Finally ends both on every exit, including the
        ''' early Returns. A node goes to LoadNode when it was still unloaded or a cancel is
        ''' pending, and otherwise to ShowNodeInDetailView.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            Try
                BeginUpdate()
                If IsDetailViewLinked Then
                    DetailView.BeginUpdate()
                End If
                If e.ProcessStartInfo IsNot Nothing Then
                    If TypeOf e.ProcessStartInfo Is FolderTreeNode Then
                        Dim node As FolderTreeNode = CType(e.ProcessStartInfo, FolderTreeNode)
                        If _loadPending OrElse _isFolderLoadCancelled Then
                            LoadNode(node)
                        Else
                            ShowNodeInDetailView(node)
                        End If
                        ' Arrow nodes go through LoadNode after either branch above, because
                        ' paging is done by LoadPersonalSitesPage, which only LoadNode reaches.
                        If node.NodeKind = SPTreeNodeType.UpArrow OrElse node.NodeKind = SPTreeNodeType.DownArrow Then
                            LoadNode(node)
                        End If
                        Return
                    End If
                Else
                    ' Only a process with no start info reaches this branch; start info that is
                    ' not a FolderTreeNode reaches neither. The process name decides between a
                    ' search and the full tree collect.
                    If e.ProcessName = ResourceStrings.fop() Then
                        StartSearchCollect()
                        Return
                    End If
                    CollectToSPTreeView()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foq(), ex.Message)
            Finally
                If IsDetailViewLinked Then
                    DetailView.EndUpdate()
                End If
                EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Lets the cancel proceed (Cancel stays False), marks the folder load cancelled so the
        ''' next ProcessStart reloads through LoadNode, and calls StartCollection on RequestManager
        ''' for CollectFolderContent.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
            e.Cancel = False
            _isFolderLoadCancelled = True
            RequestManager.StartCollection(RequestType.CollectFolderContent)
        End Sub

        Private Sub LoadRoot(ByVal node As FolderTreeNode)
        End Sub

        Private Sub LoadPortalSite(ByVal node As FolderTreeNode)
        End Sub

        ''' <summary>
        ''' Area children arrive through AreaCollector.OnCollect; the collector reads _progressBase
        ''' when constructed here.
        ''' </summary>
        Private Sub CollectSubAreas(ByVal node As FolderTreeNode)
            Dim collector As New AreaCollector(Me, node)
            RequestManager.DispatchCollectRequest(RequestType.CollectSubArea, collector, False, "")
        End Sub

        ''' <summary>
        ''' Sub-webs arrive through WebCollector.OnCollect. A SharePointException shows a message
        ''' naming the current user before it is logged; any other exception is only logged.
        ''' </summary>
        Private Sub CollectSubWebs(ByVal node As FolderTreeNode, ByVal web As SharePointWeb)
            Dim collector As WebCollector = Nothing
            Try
                collector = New WebCollector(Me, node)
                RequestManager.DispatchCollectRequest(RequestType.CollectSubWeb, collector, False, "")
            Catch ex As SharePointException
                MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fnq() & GetUserDisplayName() & ResourceStrings.fog(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foi(), ex.Message, ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foi(), ex.Message)
            Finally
                collector = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the page from the clicked node: a DownArrow continues from CurrentPage, an
        ''' UpArrow restarts at the skip count kept in its Tag, and any other node starts at 0. For
        ''' arrows the collector targets the arrow's parent, so ClearNodes removes the old page,
        ''' arrows included, before the new page arrives. For example, an UpArrow tagged 50 with
        ''' PageSize 25 requests 25 sites after skipping 50.
        ''' </summary>
        Private Sub CollectPersonalSites(ByVal node As FolderTreeNode, ByVal web As SharePointWeb)
            Dim collector As PersonalSiteCollector = Nothing
            Try
                Dim skipCount As Integer
                If node.NodeKind = SPTreeNodeType.DownArrow Then
                    ' The down arrow carries no Tag; the next page starts from CurrentPage, the
                    ' last PassedCount value reported by PersonalSiteCollector.OnCollect.
                    collector = New PersonalSiteCollector(Me, CType(node.Parent, FolderTreeNode), CurrentPage, PageSize)
                    ClearNodes(CType(node.Parent, FolderTreeNode))
                ElseIf node.NodeKind = SPTreeNodeType.UpArrow Then
                    ' IIf evaluates both arguments, so CInt(node.Tag) runs even when Tag is
                    ' Nothing; CInt of Nothing is 0, which gives 0 in that case too. A negative
                    ' Tag is clamped to 0 on the next line.
                    skipCount = CInt(IIf(Not (node.Tag Is Nothing), CInt(node.Tag), 0))
                    collector = New PersonalSiteCollector(Me, CType(node.Parent, FolderTreeNode), CInt(IIf(skipCount < 0, 0, skipCount)), PageSize)
                    ClearNodes(CType(node.Parent, FolderTreeNode))
                Else
                    collector = New PersonalSiteCollector(Me, node, 0, PageSize)
                    ClearNodes(node)
                End If
                RequestManager.DispatchCollectRequest(RequestType.CollectPagingPersonalSites, collector, False, "")
            Catch ex As SharePointException
                MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fof() & GetUserDisplayName() & ResourceStrings.fog(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foh(), ex.Message, ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foh(), ex.Message)
            Finally
                collector = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Lists come through ListXmlCollector, built with _currentWeb. A SharePointException is
        ''' logged and rethrown as a plain Exception carrying only its message, so the calling
        ''' loader's Catch reports it; any other exception is shown and logged here and not
        ''' rethrown.
        ''' </summary>
        Private Sub CollectLists(ByVal node As FolderTreeNode, ByVal web As SharePointWeb)
            Dim collector As ListXmlCollector = Nothing
            Try
                collector = New ListXmlCollector(Me, node, _currentWeb)
                RequestManager.DispatchCollectRequest(RequestType.CollectListWithXmlResult, collector, False, "")
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foc(), ex.Message, ex.InnerException.Message)
                Throw New Exception(ex.Message)
            Catch ex As Exception
                Dim userName As String = GetUserDisplayName()
                MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fod() & GetUserDisplayName() & ResourceStrings.foe(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.foc(), userName, ex.Message)
            Finally
                collector = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Area loads always connect through LegacyCollector. Sub-areas are collected first with
        ''' _progressBase 0, then lists, only when MaxLoadLevel reaches Library, with base 10, both
        ''' against a total of 100. Any failure is logged, and the Finally resets the connected web.
        ''' </summary>
        Private Sub LoadArea(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso node.NodeKind = SPTreeNodeType.Area Then
                Dim web As SharePointWeb = Nothing
                ' This status text goes through _resources.GetString, so LoadResources must have
                ' run before an area loads.
                processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezm()) & node.NodeUrl & ResourceStrings.λ())
                Try
                    web = RequestManager.LegacyCollector.ConnectWeb(node.NodeUrl, Nothing, False)
                    _progressTotal = 100
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.foa() & node.NodeUrl & ResourceStrings.λ())
                    _progressBase = 0
                    CollectSubAreas(node)
                    processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezk()) & node.NodeUrl & ResourceStrings.λ(), -1)
                    _progressBase = 10
                    If MaxLoadLevel >= SPTreeNodeType.Library Then
                        CollectLists(node, web)
                    End If
                    processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezk()) & node.NodeUrl & ResourceStrings.λ(), 100)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fob(), ex.Message)
                Finally
                    If web IsNot Nothing Then
                        web.Reset()
                        web = Nothing
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Accepts Site, Web and OneDrivePersonalSites nodes. The web comes from _currentWeb when
        ''' the URLs match, otherwise from LegacyCollector for SharePointVersion 1 or lower and from
        ''' ModernCollector above that. Lists load before sub-webs, and sub-webs load only when
        ''' LoadChildrenOnly is False and MaxLoadLevel reaches Web.
        ''' </summary>
        Private Sub LoadWeb(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso (node.NodeKind = SPTreeNodeType.Site Or node.NodeKind = SPTreeNodeType.Web Or node.NodeKind = SPTreeNodeType.OneDrivePersonalSites) Then
                Dim web As SharePointWeb = Nothing
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & node.NodeUrl & ResourceStrings.λ())
                Try
                    ' Both URLs are trimmed, stripped of trailing slashes and compared ignoring
                    ' case, so "Sites/A/" and "sites/a" count as the same web.
                    If _currentWeb IsNot Nothing AndAlso String.Equals(node.NodeUrl.Trim().TrimEnd("/"c), _currentWeb.SiteUrl.Trim().TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) Then
                        web = _currentWeb
                    ElseIf RequestManager.SharePointVersion <= 1 Then
                        web = RequestManager.LegacyCollector.ConnectWeb(node.NodeUrl, Nothing, False)
                    Else
                        web = RequestManager.ModernCollector.ConnectWeb(node.NodeUrl, Nothing)
                    End If
                    If web IsNot Nothing Then
                        _progressTotal = 100
                        _progressBase = 0
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezk()) & node.NodeUrl & ResourceStrings.λ(), -1)
                        ' The log lines before and after CollectLists carry invariant-culture
                        ' timestamps around the list collect.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ead(), ResourceStrings.fnv(), DateTime.Now.ToString(ResourceStrings.edf(), System.Globalization.CultureInfo.InvariantCulture))
                        If MaxLoadLevel >= SPTreeNodeType.Library Then
                            CollectLists(node, web)
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ead(), ResourceStrings.fnw(), DateTime.Now.ToString(ResourceStrings.edf(), System.Globalization.CultureInfo.InvariantCulture))
                        _progressBase = 10
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnx() & node.NodeUrl & ResourceStrings.λ(), -1)
                        If MaxLoadLevel >= SPTreeNodeType.Web AndAlso Not LoadChildrenOnly Then
                            CollectSubWebs(node, web)
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fny() & node.NodeUrl & ResourceStrings.λ(), 100)
                    End If
                Catch ex As Exception
                    ' Any failure, including the plain Exception that CollectLists rethrows, is
                    ' shown with the user's display name and then logged.
                    Dim userName As String = GetUserDisplayName()
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fnq() & userName & ResourceStrings.fnr(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnz(), userName, ex.Message)
                Finally
                    ' Reset runs here even when web is the shared _currentWeb.
                    If web IsNot Nothing Then
                        web.Reset()
                    End If
                    web = Nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' OneDrive admin nodes always connect through ModernCollector; once connected, the first
        ''' page of personal sites is collected under the node. Failures are shown with the user
        ''' name and logged, and the web is reset afterwards.
        ''' </summary>
        Private Sub LoadOneDriveAdmin(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso node.NodeKind = SPTreeNodeType.OneDriveAdminWeb Then
                Dim web As SharePointWeb = Nothing
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & node.NodeUrl & ResourceStrings.λ())
                Try
                    web = RequestManager.ModernCollector.ConnectWeb(node.NodeUrl, Nothing)
                    If web IsNot Nothing Then
                        _progressTotal = 100
                        _progressBase = 0
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.fnt()) & node.NodeUrl & ResourceStrings.λ(), -1)
                        If node.NodeKind = SPTreeNodeType.OneDriveAdminWeb Then
                            CollectPersonalSites(node, web)
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.fnt()) & node.NodeUrl & ResourceStrings.λ(), 100)
                    End If
                Catch ex As Exception
                    Dim userName As String
                    userName = GetUserDisplayName()
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fnq() & userName & ResourceStrings.fnr(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnu(), userName, ex.Message)
                Finally
                    If web IsNot Nothing Then
                        web.Reset()
                    End If
                    web = Nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Handles arrow nodes: it connects to the parent admin web's URL but passes the arrow
        ''' itself to CollectPersonalSites, which reads the arrow's kind and Tag to pick the page.
        ''' The parent must be a OneDriveAdminWeb node; otherwise nothing loads.
        ''' </summary>
        Private Sub LoadPersonalSitesPage(ByVal node As FolderTreeNode)
            Dim parentNode As FolderTreeNode = CType(node.Parent, FolderTreeNode)
            If node IsNot Nothing AndAlso parentNode IsNot Nothing AndAlso parentNode.NodeKind = SPTreeNodeType.OneDriveAdminWeb Then
                Dim web As SharePointWeb = Nothing
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & parentNode.NodeUrl & ResourceStrings.λ())
                Try
                    web = RequestManager.ModernCollector.ConnectWeb(parentNode.NodeUrl, Nothing)
                    If web IsNot Nothing Then
                        _progressTotal = 100
                        _progressBase = 0
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.fnt()) & parentNode.NodeUrl & ResourceStrings.λ(), -1)
                        If parentNode.NodeKind = SPTreeNodeType.OneDriveAdminWeb Then
                            CollectPersonalSites(node, web)
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.fnt()) & parentNode.NodeUrl & ResourceStrings.λ(), 100)
                    End If
                Catch ex As Exception
                    Dim userName As String
                    userName = GetUserDisplayName()
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fnq() & userName & ResourceStrings.fnr(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnu(), userName, ex.Message)
                Finally
                    If web IsNot Nothing Then
                        web.Reset()
                    End If
                    web = Nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Loads a personal site's lists, first making the current account a site collection admin
        ''' when it is not one already. The inner Try/Finally revokes that grant even when
        ''' CollectLists throws; the outer Catch then shows and logs the failure.
        ''' </summary>
        Private Sub LoadPersonalSite(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso node.NodeKind = SPTreeNodeType.OneDrivePersonalSites Then
                Dim web As SharePointWeb = Nothing
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & node.NodeUrl & ResourceStrings.λ())
                Try
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fno() & node.NodeUrl & ResourceStrings.λ())
                    web = RequestManager.ModernCollector.ConnectWeb(node.NodeUrl, Nothing)
                    If web IsNot Nothing Then
                        _progressTotal = 100
                        _progressBase = 0
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezk()) & node.NodeUrl & ResourceStrings.λ(), -1)
                        _progressBase = 10
                        Dim adminAdded As Boolean = False
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnd() & node.NodeUrl & ResourceStrings.λ())
                        If Not RequestManager.ModernCollector.IsSiteCollectionAdmin(node.NodeUrl, "") Then
                            adminAdded = True
                            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fne() & node.NodeUrl & ResourceStrings.λ())
                            ' The paired call takes the parent node's NodeUrl with the site's NodeUrl; the
                            ' False call below is made only when this True call was.
                            RequestManager.ModernCollector.SetSiteAdmin(CType(node.Parent, FolderTreeNode).NodeUrl, node.NodeUrl, True)
                        End If
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnp() & node.NodeUrl & ResourceStrings.λ())
                        Try
                            If MaxLoadLevel >= SPTreeNodeType.Library Then
                                CollectLists(node, web)
                            End If
                        Finally
                            If adminAdded Then
                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnf() & node.NodeUrl & ResourceStrings.λ())
                                RequestManager.ModernCollector.SetSiteAdmin(CType(node.Parent, FolderTreeNode).NodeUrl, node.NodeUrl, False)
                            End If
                        End Try
                        processStatusUpdater.OnProcessStatusUpdate(_resources.GetString(ResourceStrings.ezk()) & node.NodeUrl & ResourceStrings.λ(), 100)
                    End If
                Catch ex As Exception
                    Dim userName As String
                    userName = GetUserDisplayName()
                    MessageBox.Show(processStatusUpdater.UpdaterUI, ResourceStrings.fnq() & userName & ResourceStrings.fnr(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fns(), userName, ex.Message)
                Finally
                    If web IsNot Nothing Then
                        web.Reset()
                    End If
                    web = Nothing
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Requests a library's or folder's content through a FolderCollector. With the view filter
        ''' on, it first refetches the list and view when the list changed and lets ViewRequested
        ''' handlers pick a view. It then sends either one files-only request, or a folder-content
        ''' request followed, when SharePointVersion is above 1 and the filter is on, by a
        ''' files-only request over the same collector. Cancelling is offered only while this method
        ''' runs.
        ''' </summary>
        Private Sub LoadFolderContent(ByVal node As FolderTreeNode, Optional ByVal filesOnly As Boolean = False)
            ' And binds tighter than Or, so Library nodes always pass and Folder nodes pass only
            ' while _isViewQueryEnabled is False.
            If node IsNot Nothing AndAlso (node.NodeKind = SPTreeNodeType.Library Or node.NodeKind = SPTreeNodeType.Folder And Not _isViewQueryEnabled) Then
                processStatusUpdater.CanCancel = True
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & node.NodeUrl & ResourceStrings.λ())
                Try
                    ' The total of 1000 is also stored in node.Tag; ShowNodeInDetailView later
                    ' reads it back as its progress total in files-only mode.
                    _progressTotal = 1000
                    _progressBase = 0
                    node.Tag = _progressTotal
                    If _useViewFilter Then
                        ' The list and its view are fetched again only when the node's NodeGuid differs
                        ' from the last one or ForceReload is set; ForceReload is used up by this
                        ' pass.
                        If Not _lastAreaGuid.Equals(node.NodeGuid) OrElse _forceReload Then
                            _lastAreaGuid = node.NodeGuid
                            _forceReload = False
                            Dim web As SharePointWeb = Nothing
                            If RequestManager.SharePointVersion > 1 Then
                                web = RequestManager.ModernCollector.ConnectWeb(node.NodeUrl, Nothing)
                            Else
                                web = RequestManager.LegacyCollector.ConnectWeb(node.NodeUrl, Nothing, False)
                            End If
                            If web IsNot Nothing Then
                                _viewDefinition = web.Version
                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnj() & node.NodeUrl & ResourceStrings.λ())
                                ' The list is looked up by the node's guid in string form; its
                                ' ParentWebUrl, TemplateType and BaseType feed the fields and
                                ' event args below.
                                Dim listDefinition As ListDefinition = web.GetSiteCollectionById(_lastAreaGuid.ToString())
                                _viewTitle = listDefinition.ParentWebUrl
                                _viewType = listDefinition.TemplateType
                                _viewRequest = New ViewCollection2(node.NodeUrl, listDefinition)
                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnk() & node.NodeUrl & ResourceStrings.λ())
                                RequestManager.DispatchCollectRequest(RequestType.CollectView, _viewRequest, False, "")
                                ' Reset before raising the event, so with no handler attached the
                                ' folder request runs with an empty view guid and the query flag
                                ' off.
                                _viewGuid = Guid.Empty
                                _isViewQueryEnabled = False
                                Dim args As New ListItemEventArgs(_viewRequest)
                                ' The event args give the handler the linked DetailView, the
                                ' list's base type, its root URL and its template type.
                                args._changeKind = DetailView
                                args._baseType = CType(listDefinition.BaseType, Pelvera.SharePoint.Remoting.SPBaseType)
                                args._title = listDefinition.RootUrl
                                args._position = listDefinition.TemplateType
                                RaiseEvent ViewRequested(Me, args)
                                _viewGuid = args._itemGuid
                                _isViewQueryEnabled = args._isChecked
                            End If
                        End If
                    End If
                    Dim collector As New FolderCollector(Me, node)
                    ' A Folder whose list TemplateType was recorded as 108 is switched to the
                    ' files-only request.
                    If node.NodeKind = SPTreeNodeType.Folder AndAlso _viewType = 108 Then
                        filesOnly = True
                    End If
                    If filesOnly Then
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnl() & node.NodeUrl & ResourceStrings.λ())
                        RequestManager.DispatchCollectRequest(RequestType.CollectFilesOnly, collector, _isFolderLoadCancelled, "")
                        ' Return still runs the Finally, so CanCancel is switched off on this path
                        ' too.
                        Return
                    End If
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnm() & node.NodeUrl & ResourceStrings.λ())
                    RequestManager.DispatchCollectRequest(RequestType.CollectFolderContent, collector, _isFolderLoadCancelled, "")
                    If _useViewFilter Then
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & node.NodeUrl & ResourceStrings.λ())
                        If RequestManager.SharePointVersion > 1 Then
                            RequestManager.DispatchCollectRequest(RequestType.CollectFilesOnly, collector, _isFolderLoadCancelled, "")
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnn(), ex.Message)
                Finally
                    processStatusUpdater.CanCancel = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Fills the linked detail view for a node whose kind does not exceed MaxLoadLevel.
        ''' Libraries and folders are either listed from existing children and then topped up with
        ''' files only (UseFilesOnlyLoad), or cleared and fully reloaded under a temporary admin
        ''' grant. Other kinds are reloaded through LoadNode when MaxLoadLevel is Library, and
        ''' otherwise listed from their existing children. Progress is set to 100 at the end.
        ''' </summary>
        Private Sub ShowNodeInDetailView(ByVal node As FolderTreeNode)
            If node IsNot Nothing AndAlso IsDetailViewLinked Then
                Dim childNode As FolderTreeNode
                Dim index As Integer
                Dim adminAdded As Boolean
                Try
                    If node.NodeKind <= MaxLoadLevel Then
                        _progressBase = 0
                        index = _progressBase
                        If node.NodeKind = SPTreeNodeType.Library Or node.NodeKind = SPTreeNodeType.Folder Then
                            If UseFilesOnlyLoad Then
                                ' node.Tag holds 1000 after an earlier LoadFolderContent, so the
                                ' 250th child reports CInt(250 / 1000 * 100) = 25. If Tag is
                                ' Nothing, CInt gives 0 and the _progressTotal > 0 check skips the
                                ' progress updates.
                                _progressTotal = CInt(node.Tag)
                                If node.NodeKind <= MaxLoadLevel Then
                                    childNode = CType(node.FirstNode, FolderTreeNode)
                                    Do While childNode IsNot Nothing
                                        index += 1
                                        If _progressTotal > 0 Then
                                            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & childNode.NodeUrl & ResourceStrings.λ(), CInt(index / _progressTotal * 100))
                                        End If
                                        DetailView.AddItem(childNode)
                                        childNode = CType(childNode.NextNode, FolderTreeNode)
                                    Loop
                                End If
                                LoadFolderContent(node, True)
                            Else
                                Try
                                    ' The children are cleared first so the full reload starts
                                    ' from an empty node.
                                    ClearNodes(node)
                                    adminAdded = False
                                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnd() & node.NodeUrl & ResourceStrings.λ())
                                    If Not RequestManager.ModernCollector.IsSiteCollectionAdmin(node.NodeUrl, "") Then
                                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fne() & node.NodeUrl & ResourceStrings.λ())
                                        ' Here the pair takes AdminCenterUrl and SiteCollectionUrl, as in
                                        ' LoadNode, not the parent's NodeUrl used for personal sites.
                                        RequestManager.ModernCollector.SetSiteAdmin(AdminCenterUrl, node.SiteCollectionUrl, True)
                                        adminAdded = True
                                    End If
                                    LoadFolderContent(node, False)
                                    If adminAdded Then
                                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fnf() & node.NodeUrl & ResourceStrings.λ())
                                        RequestManager.ModernCollector.SetSiteAdmin(AdminCenterUrl, node.SiteCollectionUrl, False)
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fng(), ResourceStrings.fnh(), ex.Message)
                                End Try
                            End If
                        Else
                            If MaxLoadLevel = SPTreeNodeType.Library Then
                                Try
                                    ClearNodes(node)
                                    LoadNode(node)
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fng(), ResourceStrings.fni(), ex.Message)
                                End Try
                            Else
                                ' GetNodeCount(False) counts direct children only; with four
                                ' children the updates read 25, 50, 75 and 100.
                                _progressTotal = node.GetNodeCount(False)
                                If node.NodeKind <= MaxLoadLevel Then
                                    childNode = CType(node.FirstNode, FolderTreeNode)
                                    Do While childNode IsNot Nothing
                                        index += 1
                                        If _progressTotal > 0 Then
                                            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ezm() & childNode.NodeUrl & ResourceStrings.λ(), CInt(index / _progressTotal * 100))
                                        End If
                                        DetailView.AddItem(childNode)
                                        childNode = CType(childNode.NextNode, FolderTreeNode)
                                    Loop
                                End If
                            End If
                        End If
                        processStatusUpdater.OnProcessStatusUpdate("", 100)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fng(), ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Dispatches a load by node kind, for kinds not beyond MaxLoadLevel. Library and Folder
        ''' loads get a temporary admin grant when AdminCenterUrl is set and the account is not
        ''' already admin for the node's URL; without an AdminCenterUrl they load directly.
        ''' </summary>
        Private Sub LoadNode(ByVal node As FolderTreeNode)
            If node IsNot Nothing Then
                If node.NodeKind <= MaxLoadLevel Then
                    Dim adminUrl As String
                    Dim adminAdded As Boolean
                    Dim credentials As System.Net.NetworkCredential
                    Select Case node.NodeKind
                        Case SPTreeNodeType.Root
                            LoadRoot(node)
                        Case SPTreeNodeType.PortalSite
                            LoadPortalSite(node)
                        Case SPTreeNodeType.Area
                            LoadArea(node)
                        Case SPTreeNodeType.Site, SPTreeNodeType.Web
                            LoadWeb(node)
                        Case SPTreeNodeType.OneDriveAdminWeb
                            LoadOneDriveAdmin(node)
                        Case SPTreeNodeType.OneDrivePersonalSites
                            LoadPersonalSite(node)
                        Case SPTreeNodeType.Library, SPTreeNodeType.Folder
                            ' AdminCenterUrl is read through the node's own TreeView, so the node
                            ' must sit in a SharePointTreeView.
                            adminUrl = CType(node.TreeView, SharePointTreeView).AdminCenterUrl
                            If Not String.IsNullOrEmpty(adminUrl) Then
                                credentials = CType(RequestManager.Credentials, System.Net.NetworkCredential)
                                adminAdded = False
                                ' When IsSiteCollectionAdmin returns False, SetSiteAdmin is called with True before the
                                ' load and with False after it; adminAdded keeps the second call
                                ' tied to the first. ShowNodeInDetailView and LoadPersonalSite use
                                ' the same pairing.
                                If Not RequestManager.ModernCollector.IsSiteCollectionAdmin(node.NodeUrl, "") Then
                                    adminAdded = True
                                    RequestManager.ModernCollector.SetSiteAdmin(adminUrl, node.SiteCollectionUrl, True)
                                End If
                                LoadFolderContent(node, False)
                                If adminAdded Then
                                    RequestManager.ModernCollector.SetSiteAdmin(adminUrl, node.SiteCollectionUrl, False)
                                End If
                            Else
                                LoadFolderContent(node, False)
                            End If
                    End Select
                End If
                ' These checks run outside the MaxLoadLevel test, so arrow nodes load their page
                ' whatever the level; OneDriveAdminWeb and OneDrivePersonalSites nodes that passed
                ' the test go through their loader a second time here.
                If node.NodeKind = SPTreeNodeType.OneDriveAdminWeb Then
                    LoadOneDriveAdmin(node)
                ElseIf node.NodeKind = SPTreeNodeType.OneDrivePersonalSites Then
                    LoadPersonalSite(node)
                ElseIf node.NodeKind = SPTreeNodeType.UpArrow Then
                    LoadPersonalSitesPage(node)
                ElseIf node.NodeKind = SPTreeNodeType.DownArrow Then
                    LoadPersonalSitesPage(node)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Decides from the node's first child whether a process is needed and whether it must
        ''' load. A Search-kind first child marks an unloaded node: _loadPending is set, the process
        ''' runs, and the marker is removed only after StartProcess returns. A loaded node is
        ''' processed again only with a linked detail view; a childless node is processed with a
        ''' linked view, or when it is a paging arrow.
        ''' </summary>
        Private Sub ExpandNodeContent(ByVal node As FolderTreeNode)
            If node IsNot Nothing Then
                If IsDetailViewLinked AndAlso Not _isFolderLoadCancelled Then
                    DetailView.ApplyLanguage()
                End If
                Try
                    Dim firstChild As FolderTreeNode = CType(node.FirstNode, FolderTreeNode)
                    If firstChild IsNot Nothing Then
                        If firstChild.NodeKind = SPTreeNodeType.Search Then
                            _loadPending = True
                            StartProcess(node, "")
                            firstChild.Remove()
                            Return
                        End If
                        If IsDetailViewLinked Then
                            _loadPending = False
                            StartProcess(node, "")
                        End If
                    Else
                        If IsDetailViewLinked Then
                            _loadPending = False
                            StartProcess(node, "")
                            Return
                        End If
                        If node.NodeKind = SPTreeNodeType.DownArrow OrElse node.NodeKind = SPTreeNodeType.UpArrow Then
                            StartProcess(node, "")
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fms(), ex.Message, node.NodeUrl, node.NodeKind)
                Finally
                    ' The cursor is reset on every exit, including the early Returns and logged
                    ' failures.
                    Cursor.Current = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Runs one process against the owning form, which FindForm must find since it is used
        ''' without a check. A fresh ProcessStatusUpdater goes into the WithEvents field so its
        ''' ProcessStart and ProcessCancel events reach the handlers here; the owner form is
        ''' repainted first, and the field is cleared once StartProcess returns.
        ''' </summary>
        Private Sub StartProcess(ByVal node As FolderTreeNode, Optional ByVal processName As String = "")
            Dim ownerForm As Form = Me.FindForm()
            processStatusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(True, CType(1, ProcessStartThreadUsage))
            ownerForm.Refresh()
            processStatusUpdater.StartProcess(ownerForm, processName, node)
            processStatusUpdater = Nothing
        End Sub

        ''' <summary>
        ''' Builds the quoted Domain, separator and UserName text from the connection's
        ''' NetworkCredential. If that text equals the fmr resource string, ignoring case, or
        ''' reading the credentials throws, for instance because Credentials is Nothing or not a
        ''' NetworkCredential, the fmq resource string is returned instead.
        ''' </summary>
        Private Function GetUserDisplayName() As String
            Dim credentials As System.Net.NetworkCredential
            Dim userName As String = ResourceStrings.fmq()
            credentials = Nothing
            Try
                credentials = CType(RequestManager.Credentials, System.Net.NetworkCredential)
                userName = Pelvera.Windows.Application.Text.StringFormat.Quotes(credentials.Domain & ResourceStrings.dzf() & credentials.UserName)
                If String.Compare(userName, ResourceStrings.fmr(), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                    userName = ResourceStrings.fmq()
                End If
            Catch ex As Exception
                userName = ResourceStrings.fmq()
            End Try
            Return userName
        End Function

        ''' <summary>
        ''' True only while a detail view is attached and not bypassed by the last expand or select.
        ''' </summary>
        Private ReadOnly Property IsDetailViewLinked As Boolean
            Get
                Return _hasDetailView And _isDetailViewActive
            End Get
        End Property

#End Region

#Region "Overridden events"

        ''' <summary>
        ''' Expanding a node that is not the selected one marks the detail view inactive, so
        ''' ExpandNodeContent loads the children into the tree without touching the list. When the
        ''' expanded node is the selected one and a detail view exists, this override starts
        ''' nothing.
        ''' </summary>
        Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
            Try
                Dim node As FolderTreeNode = CType(e.Node, FolderTreeNode)
                _isDetailViewActive = _hasDetailView AndAlso node Is SelectedNode
                If Not _isDetailViewActive Then
                    ExpandNodeContent(node)
                    Return
                End If
                If Not _hasDetailView Then
                    ExpandNodeContent(node)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnc(), ex.Message)
            Finally
                MyBase.OnAfterExpand(e)
            End Try
        End Sub

        ''' <summary>
        ''' Each selection reactivates an attached detail view and clears the cancel flag, then acts
        ''' by how the selection happened. Programmatic (Unknown) selections load only with a linked
        ''' view; Expand and Collapse actions always go through ExpandNodeContent; keyboard and
        ''' mouse selections load with a linked view, and otherwise only when the node is a paging
        ''' arrow, which by keyboard must also be enabled.
        ''' </summary>
        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            Dim node As FolderTreeNode = CType(e.Node, FolderTreeNode)
            Try
                _isDetailViewActive = _hasDetailView
                _isFolderLoadCancelled = False
                Select Case e.Action
                    Case TreeViewAction.Unknown
                        If IsDetailViewLinked Then
                            ExpandNodeContent(node)
                        End If
                    Case TreeViewAction.Collapse, TreeViewAction.Expand
                        ExpandNodeContent(node)
                    Case TreeViewAction.ByKeyboard
                        If IsDetailViewLinked Then
                            ExpandNodeContent(node)
                            Return
                        End If
                        If node.NodeKind = SPTreeNodeType.DownArrow OrElse node.NodeKind = SPTreeNodeType.UpArrow Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Ҝ(), ResourceStrings.jwe(), node.NodeKind)
                            If node.Enabled Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Ҝ(), ResourceStrings.fna(), node.NodeKind)
                                ExpandNodeContent(node)
                            End If
                        End If
                    Case TreeViewAction.ByMouse
                        If IsDetailViewLinked Then
                            ' With HotTracking on, a mouse selection also expands the node before
                            ' its content is shown.
                            If HotTracking And Not node.IsExpanded Then
                                node.Expand()
                            End If
                            ExpandNodeContent(node)
                        ElseIf node.NodeKind = SPTreeNodeType.DownArrow OrElse node.NodeKind = SPTreeNodeType.UpArrow Then
                            ExpandNodeContent(node)
                        End If
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fnb(), ex.Message)
            Finally
                MyBase.OnAfterSelect(e)
            End Try
        End Sub

        ''' <summary>
        ''' The tooltip is replaced only when the node under the pointer has different text, so
        ''' moving within one node sets it once; empty space leaves the last tooltip in place.
        ''' </summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            Try
                Dim node As FolderTreeNode = CType(GetNodeAt(e.X, e.Y), FolderTreeNode)
                If node IsNot Nothing AndAlso node.ToolTipText <> HoverToolTip.GetToolTip(Me) Then
                    HoverToolTip.SetToolTip(Me, node.ToolTipText)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fmz(), ex.Message)
            Finally
                MyBase.OnMouseMove(e)
            End Try
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fmy(), ex.Message)
            Finally
                MyBase.OnMouseLeave(e)
            End Try
        End Sub

        ''' <summary>
        ''' F5 rebuilds the selected node through ReloadNode; with no selection ReloadNode does
        ''' nothing.
        ''' </summary>
        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            Try
                Select Case e.KeyCode
                    Case Keys.F5
                        ReloadNode(CType(SelectedNode, FolderTreeNode))
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fmx(), ex.Message)
            Finally
                MyBase.OnKeyUp(e)
            End Try
        End Sub

        ''' <summary>
        ''' F5 is handled on key down as well as on key up, each calling ReloadNode.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Try
                Select Case e.KeyCode
                    Case Keys.F5
                        ReloadNode(CType(SelectedNode, FolderTreeNode))
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.fmx(), ex.Message)
            Finally
                MyBase.OnKeyDown(e)
            End Try
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            Dim lParam, hitInfo, node, x, y As Object
            Try
                ' WM_LBUTTONDOWN
                If m.Msg = 513 Then
                    ' The low 16 bits of LParam are x and the high 16 bits y, in client
                    ' coordinates; an LParam of &H00320064 gives x 100 and y 50.
                    lParam = m.LParam.ToInt32()
                    x = CUShort(lParam And &HFFFFUS)
                    y = CUShort(lParam >> 16)
                    hitInfo = HitTest(CInt(x), CInt(y))
                    ' The node is read late-bound through CallByName, with the property name taken
                    ' from the fmu resource string; anything that is not a FolderTreeNode becomes
                    ' Nothing.
                    node = TryCast(CallByName(hitInfo, ResourceStrings.fmu(), CallType.Get), FolderTreeNode)
                    ' When the node's late-bound property named by the Ҝ resource string reads
                    ' False, returning here skips MyBase.WndProc, so the control never sees the
                    ' click.
                    If Not (node Is Nothing) AndAlso Not CallByName(node, ResourceStrings.Ҝ(), CallType.Get) Then
                        Return
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fmv(), ResourceStrings.fmw(), ex.Message)
            End Try
            ' Every other message, and any click whose inspection threw, reaches the base control.
            MyBase.WndProc(m)
        End Sub

        ''' <summary>
        ''' Paints node text itself. Paging arrows are drawn as bold underlined blue text in bounds
        ''' widened by 10 pixels; a selected arrow is drawn again in white over a fill whose color
        ''' is parsed from the fmt resource string. Other nodes get white text when selected in a
        ''' focused tree and black otherwise. The base OnDrawNode runs after every path, including
        ''' the Return and any swallowed exception.
        ''' </summary>
        Protected Overrides Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)
            Dim bounds As Rectangle
            Dim node As FolderTreeNode
            Dim linkFont As Font
            Dim linkColor As Color
            Try
                node = TryCast(e.Node, FolderTreeNode)
                bounds = e.Bounds
                bounds.Width += 10
                If node IsNot Nothing AndAlso (node.NodeKind = SPTreeNodeType.DownArrow Or node.NodeKind = SPTreeNodeType.UpArrow) Then
                    linkColor = Color.Blue
                    linkFont = New Font(ResourceStrings.fhj(), 8.0F, FontStyle.Bold Or FontStyle.Underline)
                    TextRenderer.DrawText(e.Graphics, e.Node.Text, linkFont, bounds, linkColor, Color.Transparent, TextFormatFlags.VerticalCenter)
                    If e.Node.IsSelected Then
                        e.Graphics.FillRectangle(New SolidBrush(CType(New ColorConverter().ConvertFromString(ResourceStrings.fmt()), Color)), bounds)
                        TextRenderer.DrawText(e.Graphics, e.Node.Text, linkFont, bounds, Color.White, Color.Transparent, TextFormatFlags.VerticalCenter)
                        Return
                    End If
                ElseIf e.Node.TreeView.Focused AndAlso e.Node.IsSelected Then
                    TextRenderer.DrawText(e.Graphics, e.Node.Text, Me.Font, e.Bounds, Color.White, Color.Transparent, TextFormatFlags.VerticalCenter)
                ElseIf Not e.Node.TreeView.Focused AndAlso e.Node.IsSelected Then
                    TextRenderer.DrawText(e.Graphics, e.Node.Text, Me.Font, e.Bounds, Color.Black, Color.Transparent, TextFormatFlags.VerticalCenter)
                Else
                    TextRenderer.DrawText(e.Graphics, e.Node.Text, Me.Font, e.Bounds, Color.Black, Color.Transparent, TextFormatFlags.VerticalCenter)
                End If
            Catch ex As Exception
            Finally
                MyBase.OnDrawNode(e)
            End Try
        End Sub

#End Region

#Region "Collectors"

        ''' <summary>
        ''' Receives sub-area results for one parent node. Each result becomes an Area node with a
        ''' Search marker child, so expanding it later loads through LoadNode. Nodes are added on
        ''' the tree's thread through Invoke, then copied to a linked detail view, and a pending
        ''' cancel request is honoured after each result.
        ''' </summary>
        Private Class AreaCollector
            Implements IAreaCollector

            Private _processed As Integer = 0
            Private _newNode As FolderTreeNode
            Private _tree As SharePointTreeView
            Private _parentNode As FolderTreeNode
            Private _title As String

            Public Sub New(ByVal tree As SharePointTreeView, ByVal parentNode As FolderTreeNode)
                _tree = tree
                _parentNode = parentNode
                ' Counting continues from the tree's progress base, so with base 0 and total 100
                ' the third area reports 3.
                _processed = _tree._progressBase
            End Sub

            Public ReadOnly Property AreaGuid As Guid Implements IAreaCollector.AreaGuid
                Get
                    Return _parentNode.NodeGuid
                End Get
            End Property

            Public ReadOnly Property Url As String Implements IAreaCollector.Url
                Get
                    Return _parentNode.NodeUrl
                End Get
            End Property

            Public Sub OnCollect(ByVal result As CollectResult2) Implements IAreaCollector.OnCollect
                Dim areaResult As AreaCollectResult = CType(result, AreaCollectResult)
                Try
                    _processed += 1
                    _tree.processStatusUpdater.CanCancel = True
                    ' Integer / Integer gives a Double in VB, so the fraction is not truncated
                    ' before the multiply; CInt rounds the product.
                    _tree.processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fmp() & areaResult.AreaTitle & ResourceStrings.λ(), CInt(_processed / _tree._progressTotal * 100))
                    _newNode = New FolderTreeNode(SPTreeNodeType.Area, CStr(IIf(_tree.ShowTitles, areaResult.AreaTitle, areaResult.AreaAddress)), areaResult.AreaId, areaResult.AreaAddress, CType(Nothing, List(Of String)), "", ResourceStrings.Ψ())
                    _newNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                    _newNode.ToolTipText = ResourceStrings.fhb() & areaResult.AreaAddress & ResourceStrings.fmk() & areaResult.AreaTitle & ResourceStrings.fml() & areaResult.AreaAddress
                    ' The delegate is bound to the parent's Nodes.Add, so Invoke performs the add
                    ' on the tree's thread.
                    _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _newNode)
                    If _tree.IsDetailViewLinked Then
                        _tree.DetailView.AddItem(_newNode)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Finally
                    ' Cancellation is checked in the Finally, so it is honoured even after a
                    ' result that failed to add.
                    If _tree.processStatusUpdater.IsCancelRequested Then
                        _tree.processStatusUpdater.CancelProcess()
                    End If
                    _newNode = Nothing
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Receives sub-web results for one parent node, building Web nodes with a Search marker
        ''' child and the web image. Progress counts from the base read at construction against the
        ''' tree's total, and a pending cancel is honoured after each result. The remaining
        ''' ICollectProgress callbacks do nothing.
        ''' </summary>
        Private Class WebCollector
            Implements ICollectProgress

            Private _webTitle As String
            Private _webUrl As String
            Private _displayTitle As String
            Private _newNode As FolderTreeNode
            Private _processed As Integer = 0
            Private _tree As SharePointTreeView
            Private _parentNode As FolderTreeNode

            Public Sub New(ByVal tree As SharePointTreeView, ByVal parentNode As FolderTreeNode)
                _tree = tree
                _parentNode = parentNode
                _processed = _tree._progressBase
            End Sub

            Public Sub OnCollect(ByVal result As CollectResult2) Implements ICollectProgress.OnCollect
                Dim webResult As WebCollectResult = CType(result, WebCollectResult)
                Try
                    _webTitle = webResult.Title
                    _webUrl = webResult.WebAddress
                    _displayTitle = _webTitle
                    _processed += 1
                    _tree.processStatusUpdater.CanCancel = True
                    _tree.processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fmj() & _webUrl & ResourceStrings.λ(), CInt(_processed / _tree._progressTotal * 100))
                    _newNode = New FolderTreeNode(SPTreeNodeType.Web, CStr(IIf(_tree.ShowTitles, _webTitle, _displayTitle)), _webUrl, CType(Nothing, List(Of String)))
                    _newNode.jtq = webResult.iyd
                    _newNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                    _newNode.ToolTipText = ResourceStrings.fhb() & _webUrl & ResourceStrings.fmk() & _webTitle & ResourceStrings.fml() & _displayTitle
                    _newNode.SetNodeImage(SPTreeNodeType.Web)
                    _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _newNode)
                    If _tree.IsDetailViewLinked Then
                        _tree.DetailView.AddItem(_newNode)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Finally
                    If _tree.processStatusUpdater.IsCancelRequested Then
                        _tree.processStatusUpdater.CancelProcess()
                    End If
                    _newNode = Nothing
                End Try
            End Sub

            Public Sub OnEndCollect() Implements ICollectProgress.OnEndCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal index As Integer) Implements ICollectProgress.OnPrepareCollect
            End Sub

            Public ReadOnly Property Url As String Implements ICollectProgress.Url
                Get
                    Return _parentNode.NodeUrl
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Receives one page of personal sites for an admin node. It tells the request how many
        ''' sites to skip (TraversedCount) and how many to take (PageLimit), adds one
        ''' OneDrivePersonalSites node per result, and, when asked through EnableArrow, appends
        ''' UpArrow and DownArrow nodes that CollectPersonalSites later turns into the previous or
        ''' next page.
        ''' </summary>
        Private Class PersonalSiteCollector
            Implements IUserCollectionView

            Private _processed As Integer = 0
            Private _storageSize As String
            Private _name As String
            Private _siteUrl As String
            Private _displayTitle As String
            Private _newNode As FolderTreeNode
            Private _location As String
            Private _tree As SharePointTreeView
            Private _parentNode As FolderTreeNode
            Private _skipCount As Integer
            Private _pageLimit As Integer = 0

            ''' <summary>
            ''' Leaves the skip count and the page limit at 0.
            ''' </summary>
            Public Sub New(ByVal tree As SharePointTreeView, ByVal parentNode As FolderTreeNode)
                _tree = tree
                _parentNode = parentNode
            End Sub

            Public Sub New(ByVal tree As SharePointTreeView, ByVal parentNode As FolderTreeNode, ByVal skipCount As Integer, ByVal pageLimit As Integer)
                _tree = tree
                _parentNode = parentNode
                _skipCount = skipCount
                _pageLimit = pageLimit
            End Sub

            ''' <summary>
            ''' Adds the up arrow before the down arrow, after whatever children the parent already
            ''' has. Only the up arrow records skipCount in its Tag; CollectPersonalSites reads it
            ''' back and clamps negatives to 0.
            ''' </summary>
            Public Sub EnableArrow(ByVal top As Boolean, ByVal bottom As Boolean, Optional ByVal skipCount As Integer = 0) Implements IUserCollectionView.EnableArrow
                If top Then
                    _newNode = New FolderTreeNode(SPTreeNodeType.UpArrow)
                    _newNode.SetNodeImage(SPTreeNodeType.UpArrow)
                    _newNode.ToolTipText = ResourceStrings.fmn()
                    _newNode.Tag = skipCount
                    _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _newNode)
                End If
                If bottom Then
                    _newNode = New FolderTreeNode(SPTreeNodeType.DownArrow)
                    _newNode.SetNodeImage(SPTreeNodeType.DownArrow)
                    _newNode.ToolTipText = ResourceStrings.fmo()
                    _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _newNode)
                End If
            End Sub

            Public Sub OnCollect(ByVal result As CollectResult2) Implements IUserCollectionView.OnCollect
                Dim pagingResult As PagingResult = CType(result, PagingResult)
                ' Set before the Try, so CurrentPage advances even when building this result's
                ' node fails; the next DownArrow page starts from it.
                _tree.CurrentPage = pagingResult.PassedCount
                Try
                    _name = pagingResult.PersonalSiteTitle
                    _siteUrl = pagingResult.PersonalSiteUrl
                    _displayTitle = _name
                    _location = pagingResult.Location
                    _storageSize = CStr(pagingResult.StorageSize)
                    ' Runs on the tree's thread through Invoke. A zero TotalSiteCount keeps the total already
                    ' known instead of overwriting it with 0.
                    _tree.Invoke(New PagingUpdateDelegate(Sub() _tree.SetTotalUserCount(CInt(IIf(Not (pagingResult.TotalSiteCount = 0), pagingResult.TotalSiteCount, _tree.TotalUserCount)))))
                    _processed += 1
                    _tree.processStatusUpdater.CanCancel = True
                    ' Progress divides by SitesPerPage, so with SitesPerPage 25 the tenth site reports 40. A zero
                    ' SitesPerPage makes CInt overflow, and the Catch below shows that as a message box.
                    _tree.processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fmj() & _siteUrl & ResourceStrings.λ(), CInt(_processed / pagingResult.SitesPerPage * 100))
                    _newNode = New FolderTreeNode(SPTreeNodeType.OneDrivePersonalSites, CStr(IIf(_tree.ShowTitles, _name, _displayTitle)), _siteUrl, CType(Nothing, List(Of String)))
                    _newNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                    ' The site's own URL doubles as its site collection URL.
                    _newNode.SiteCollectionUrl = _siteUrl
                    _newNode.ToolTipText = ResourceStrings.fhb() & _siteUrl & ResourceStrings.fmk() & _name & ResourceStrings.fml() & _displayTitle & ResourceStrings.fmm() & _location
                    _newNode.SetNodeImage(SPTreeNodeType.OneDrivePersonalSites)
                    _newNode.StorageSize = _storageSize
                    _tree.Invoke(New AddChildDelegate(AddressOf _parentNode.Nodes.Add), _newNode)
                    If _tree.IsDetailViewLinked Then
                        _tree.DetailView.AddItem(_newNode)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Finally
                    If _tree.processStatusUpdater.IsCancelRequested Then
                        _tree.processStatusUpdater.CancelProcess()
                    End If
                    _newNode = Nothing
                End Try
            End Sub

            ''' <summary>
            ''' Reads through to the tree, like the getters below, so the tree's current settings
            ''' are what the collector reports while a page is collected.
            ''' </summary>
            Public ReadOnly Property TenantUrl As String
                Get
                    Return _tree.TenantUrl
                End Get
            End Property

            Public ReadOnly Property AdminCenterUrl As String Implements IUserCollectionView.AdminCenterUrl
                Get
                    Return _tree.AdminCenterUrl
                End Get
            End Property

            Public ReadOnly Property SiteCollectionUrl As String
                Get
                    Return _tree.SiteCollectionUrl
                End Get
            End Property

            Public ReadOnly Property PageLimit As Integer Implements IUserCollectionView.PageLimit
                Get
                    Return _pageLimit
                End Get
            End Property

            ''' <summary>
            ''' The skip count given at construction.
            ''' </summary>
            Public ReadOnly Property TraversedCount As Integer Implements IUserCollectionView.TraversedCount
                Get
                    Return _skipCount
                End Get
            End Property

            Public ReadOnly Property SelectedUsers As List(Of String)
                Get
                    Return _tree.SelectedUsers
                End Get
            End Property

            Public ReadOnly Property TotalUsers As Integer Implements IUserCollectionView.TotalUsers
                Get
                    Return _tree.TotalUserCount
                End Get
            End Property

            Public ReadOnly Property Paging As Boolean
                Get
                    Return _tree.Paging
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Supplies the list request with the parent node's URL and the tree's CollectLibrariesOnly
        ''' setting; its prepare and end callbacks do nothing. Progress starts from the tree's base,
        ''' read at construction.
        ''' </summary>
        Private Class ListXmlCollector
            Implements IListCollector

            Private _resources As System.Resources.ResourceManager = Nothing
            Private _currentNode As FolderTreeNode = Nothing
            Private _title As String
            Private _processed As Integer = 0
            Private _listGuid As Guid
            Private _firstResult As Boolean
            Private _tree As SharePointTreeView
            Private _parentNode As FolderTreeNode
            Private _web As SharePointWeb

            Public Sub New(ByVal tree As SharePointTreeView, ByVal parentNode As FolderTreeNode, ByVal web As SharePointWeb)
                _tree = tree
                _parentNode = parentNode
                _web = web
                _processed = _tree._progressBase
                ' Chooses the resource set by product language, as LoadResources does.
                If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.jp-strings", System.Reflection.Assembly.GetExecutingAssembly())
                Else
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.en-strings", System.Reflection.Assembly.GetExecutingAssembly())
                End If
            End Sub

            Public Sub OnEndCollect() Implements IListCollector.OnEndCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal index As Integer) Implements IListCollector.OnPrepareCollect
            End Sub

            Public ReadOnly Property CollectLibrariesOnly As Boolean Implements IListCollector.CollectLibrariesOnly
                Get
                    Return _tree._collectLibrariesOnly
                End Get
            End Property

            Public ReadOnly Property Url As String Implements IListCollector.Url
                Get
                    Return _parentNode.NodeUrl
                End Get
            End Property

            ''' <summary>
            ''' A token built with False is never cancelled, and a new one is returned on each read,
            ''' so list collection cannot be stopped through it.
            ''' </summary>
            Public ReadOnly Property CancellationToken As System.Threading.CancellationToken Implements IListCollector.CancellationToken
                Get
                    Dim token As New System.Threading.CancellationToken(False)
                    Return token
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Describes one library or folder to the content requests: the node's URL, relative URL
        ''' and guid (as the list guid), the tree's current view guid and a view query. Every
        ''' notification callback is empty, and results are requested as data rows.
        ''' CollectFolderOnly is True when MaxLoadLevel is Folder.
        ''' </summary>
        Private Class FolderCollector
            Implements ICollectListener

            Private _resources As System.Resources.ResourceManager = Nothing
            Private _tree As SharePointTreeView
            Private _folderNode As FolderTreeNode
            Private _web As SharePointWeb
            Private _processed As Integer
            Private _firstResult As Boolean = True

            Public Sub New(ByVal tree As SharePointTreeView, ByVal folderNode As FolderTreeNode)
                _tree = tree
                _folderNode = folderNode
                _processed = 0
                If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.jp-strings", System.Reflection.Assembly.GetExecutingAssembly())
                Else
                    _resources = New System.Resources.ResourceManager("Pelvera.SharePoint.FolderView.Resources.en-strings", System.Reflection.Assembly.GetExecutingAssembly())
                End If
            End Sub

            Public Sub OnEndCollect() Implements ICollectListener.OnEndCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal index As Integer) Implements ICollectListener.OnPrepareCollect
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
            End Sub

            Public ReadOnly Property RelativeUrl As String Implements ICollectListener.RelativeUrl
                Get
                    Return _folderNode.NodeRelativeUrl
                End Get
            End Property

            Public ReadOnly Property Url As String Implements ICollectListener.Url
                Get
                    Return _folderNode.NodeUrl
                End Get
            End Property

            Public ReadOnly Property ListGuid As Guid Implements ICollectListener.ListGuid
                Get
                    Return _folderNode.NodeGuid
                End Get
            End Property

            Public ReadOnly Property ViewGuid As Guid Implements ICollectListener.ViewGuid
                Get
                    Return _tree._viewGuid
                End Get
            End Property

            ''' <summary>
            ''' Returns the tree's ViewQuery, with IsEnabled set, when one is supplied. Otherwise it
            ''' builds new settings on each read: VerboseLogging follows _isViewQueryEnabled, and
            ''' SiteUrl is the flr string for VersionFamily 2 or higher with verbose logging, fls
            ''' for 2 or higher without it, and flt for a lower family, no recorded version, or a
            ''' failure while reading it. For example, an enabled view query on a VersionFamily 2
            ''' web yields flr.
            ''' </summary>
            Public ReadOnly Property ViewQuery As ConnectionSettings Implements ICollectListener.ViewQuery
                Get
                    Dim query As ConnectionSettings
                    If _tree.ViewQuery IsNot Nothing Then
                        query = _tree.ViewQuery
                        query.IsEnabled = True
                        Return query
                    End If
                    Dim newQuery As New ConnectionSettings()
                    newQuery.VerboseLogging = _tree._isViewQueryEnabled
                    newQuery.RetryOnError = False
                    Try
                        If _tree._viewDefinition IsNot Nothing Then
                            If _tree._viewDefinition.VersionFamily >= 2 Then
                                If newQuery.VerboseLogging Then
                                    newQuery.SiteUrl = ResourceStrings.flr()
                                Else
                                    newQuery.SiteUrl = ResourceStrings.fls()
                                End If
                            Else
                                newQuery.SiteUrl = ResourceStrings.flt()
                            End If
                        Else
                            newQuery.SiteUrl = ResourceStrings.flt()
                        End If
                    Catch ex As Exception
                        newQuery.SiteUrl = ResourceStrings.flt()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flu(), ResourceStrings.flv(), ex.Message, newQuery.SiteUrl)
                    End Try
                    newQuery.Domain = ResourceStrings.flw()
                    newQuery.IsEnabled = True
                    Return newQuery
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly As Boolean Implements ICollectListener.CollectFolderOnly
                Get
                    Return _tree.MaxLoadLevel = SPTreeNodeType.Folder
                End Get
            End Property

            Public ReadOnly Property CollectResultType As RequestResultType Implements ICollectListener.CollectResultType
                Get
                    Return RequestResultType.DataRow
                End Get
            End Property

            Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
            End Sub
        End Class

        ''' <summary>
        ''' Turns search results into nodes and detail-view rows. On the first result with a linked
        ''' detail view it replaces the view's columns; each result is then classified by the prefix
        ''' of its Value into Site, Web, Library, File or ExternalFile, given icon data by suffix,
        ''' and added to the detail view with its Name and a date.
        ''' </summary>
        Private Class SearchResultCollector
            Implements IResultCollector

            Private _searchQuery As SearchQueryBase
            Private _url As String = String.Empty
            Private _tree As SharePointTreeView
            Private _firstResult As Boolean = True
            Private _searchResultNode As FolderTreeNode
            Private _resultIndex As Integer = 1
            Private _searchServiceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.None
            Private _resources As System.Resources.ResourceManager = Nothing

            Public Sub New(ByVal tree As SharePointTreeView, ByVal url As String, ByVal searchQuery As SearchQueryBase, ByVal serviceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType)
                _url = url
                _searchQuery = searchQuery
                _tree = tree
                _searchServiceType = serviceType
                ' Constructed inside StartSearchCollect, so it switches the status display from
                ' marquee to a bar and enables cancelling.
                _tree.processStatusUpdater.MarqueeStyle = False
                _tree.processStatusUpdater.CanCancel = True
                _searchResultNode = New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.jwk(), CType(Nothing, List(Of String)))
            End Sub

            Public Sub OnEndCollect() Implements IResultCollector.OnEndCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal index As Integer) Implements IResultCollector.OnPrepareCollect
            End Sub

            Public Sub OnCollect(ByVal result As CollectResult2) Implements IResultCollector.OnCollect
                Dim baseType As Integer
                Dim rowCount As Long
                Dim fileResult As Pelvera.SharePoint.Remoting.Search.SearchRequestResult = CType(result, Pelvera.SharePoint.Remoting.Search.SearchRequestResult)
                rowCount = fileResult.Count
                Dim iconIndex As Integer = 100
                baseType = 1
                ' Columns and items are cleared only once per collector because _firstResult is
                ' turned off here. The third column's header depends on whether this first result
                ' has a Modified date; later rows pick Created or Modified by the same test on
                ' their own result.
                If _tree.IsDetailViewLinked And _firstResult Then
                    _firstResult = False
                    _tree.DetailView.Columns.Clear()
                    _tree.DetailView.Items.Clear()
                    _tree.DetailView.AddColumn(New FieldColumnHeader(ResourceStrings.ebt(), 150, SPFieldType.Text))
                    _tree.DetailView.AddColumn(New FieldColumnHeader(ResourceStrings.eqg(), 150, SPFieldType.Text))
                    If DateTime.Compare(fileResult.Modified, DateTime.MinValue) = 0 Then
                        _tree.DetailView.AddColumn(New FieldColumnHeader(ResourceStrings.flf(), 150, SPFieldType.Text))
                    Else
                        _tree.DetailView.AddColumn(New FieldColumnHeader(ResourceStrings.flg(), 150, SPFieldType.Text))
                    End If
                End If

                Dim resultNode As FolderTreeNode = Nothing
                Try
                    ' Results with a zero or negative Count add nothing.
                    If rowCount > 0 Then
                        If fileResult.Value.StartsWith(ResourceStrings.flh()) Then
                            resultNode = New FolderTreeNode(SPTreeNodeType.Site, fileResult.Title, CType(Nothing, List(Of String)))
                            resultNode.SetNodeImage(SPTreeNodeType.Site)
                            _searchResultNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                        ElseIf fileResult.Value.StartsWith(ResourceStrings.flj()) Then
                            resultNode = New FolderTreeNode(SPTreeNodeType.Web, fileResult.Title, CType(Nothing, List(Of String)))
                            resultNode.SetNodeImage(SPTreeNodeType.Web)
                            _searchResultNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                        ElseIf fileResult.Value.StartsWith(ResourceStrings.flk()) And Not fileResult.Value.StartsWith(ResourceStrings.fll()) Then
                            resultNode = New FolderTreeNode(SPTreeNodeType.Library, fileResult.Title, CType(Nothing, List(Of String)))
                            GetIconIndex(fileResult.Value, iconIndex, baseType)
                            resultNode.IconIndex = CStr(iconIndex)
                            resultNode.BaseTypeText = CStr(baseType)
                            resultNode.SetNodeImage(iconIndex, -1)
                            _searchResultNode.Nodes.Add(New FolderTreeNode(SPTreeNodeType.Search, ResourceStrings.fli(), CType(Nothing, List(Of String))))
                        ElseIf fileResult.Value.StartsWith(ResourceStrings.fll()) Or fileResult.Value.StartsWith(ResourceStrings.flm()) Then
                            resultNode = New FolderTreeNode(SPTreeNodeType.File, fileResult.Title, CType(Nothing, List(Of String)))
                            GetIconIndex(fileResult.Value, iconIndex, baseType)
                            resultNode.IconIndex = CStr(iconIndex)
                            resultNode.BaseTypeText = CStr(baseType)
                            ' FileTag is copied only when the result's Tag has text.
                            If fileResult.Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(fileResult.Tag) Then
                                resultNode.FileTag = fileResult.Tag
                            End If
                            resultNode.SetNodeImage(SPTreeNodeType.File)
                        Else
                            resultNode = New FolderTreeNode(SPTreeNodeType.ExternalFile, fileResult.Title, CType(Nothing, List(Of String)))
                            GetIconIndex(fileResult.Value, iconIndex, baseType)
                            resultNode.IconIndex = CStr(iconIndex)
                            resultNode.BaseTypeText = CStr(baseType)
                            If fileResult.Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(fileResult.Tag) Then
                                resultNode.FileTag = fileResult.Tag
                            End If
                            resultNode.SetNodeImage(SPTreeNodeType.ExternalFile)
                        End If

                        If resultNode IsNot Nothing Then
                            resultNode.NodeRelativeUrl = ""
                            resultNode.NodeUrl = fileResult.Name
                            ' Dividing by 100 and multiplying by 100 gives back _resultIndex, so
                            ' the 40th result reports 40.
                            _tree.processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.fln(), CInt(_resultIndex / 100 * 100))
                            ' Adds a plain child keyed "1" so the result node has content beneath
                            ' it.
                            resultNode.Nodes.Add(CStr(1), ResourceStrings.flo())
                            ' Rows are added whenever a detail view is attached, tested with
                            ' _hasDetailView rather than IsDetailViewLinked. A result whose
                            ' Modified equals DateTime.MinValue shows its Created date instead.
                            If _tree._hasDetailView Then
                                If DateTime.Compare(fileResult.Modified, DateTime.MinValue) = 0 Then
                                    _tree.DetailView.AddItemWithSubItems(resultNode, New String() {fileResult.Name, CStr(fileResult.Created)})
                                Else
                                    _tree.DetailView.AddItemWithSubItems(resultNode, New String() {fileResult.Name, CStr(fileResult.Modified)})
                                End If
                            End If
                            If _tree.processStatusUpdater.IsCancelRequested Then
                                _tree.processStatusUpdater.CancelProcess()
                            End If
                            _resultIndex += 1
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.flp(), ResourceStrings.flq(), ex.Message)
                End Try
            End Sub

            Public ReadOnly Property SearchQuery As SearchQueryBase Implements IResultCollector.SearchQuery
                Get
                    Return _searchQuery
                End Get
            End Property

            Public ReadOnly Property SearchServiceType As Pelvera.SharePoint.Remoting.Search.SearchServiceType Implements IResultCollector.SearchServiceType
                Get
                    Return _searchServiceType
                End Get
            End Property

            Public ReadOnly Property Url As String Implements IResultCollector.Url
                Get
                    Return _url
                End Get
            End Property

            ''' <summary>
            ''' Maps the end of the result's type string to an icon index and base type; the first
            ''' matching suffix wins. With no match both ByRef values keep what the caller passed,
            ''' which OnCollect sets to 100 and 1.
            ''' </summary>
            Private Sub GetIconIndex(ByVal resourceType As String, ByRef iconIndex As Integer, ByRef baseType As Integer)
                If resourceType.EndsWith(ResourceStrings.fky()) Then
                    baseType = 1
                    iconIndex = 100
                ElseIf resourceType.EndsWith(ResourceStrings.fbr()) Then
                    baseType = 0
                    iconIndex = 105
                ElseIf resourceType.EndsWith(ResourceStrings.fcb()) Then
                    baseType = 0
                    iconIndex = 104
                ElseIf resourceType.EndsWith(ResourceStrings.ewy()) Then
                    baseType = 0
                    iconIndex = 107
                ElseIf resourceType.EndsWith(ResourceStrings.fbg()) Then
                    baseType = 0
                    iconIndex = 106
                ElseIf resourceType.EndsWith(ResourceStrings.fkz()) Then
                    baseType = 1
                    iconIndex = 104
                ElseIf resourceType.EndsWith(ResourceStrings.fas()) Then
                    baseType = 0
                    iconIndex = 103
                ElseIf resourceType.EndsWith(ResourceStrings.ewz()) Then
                    baseType = 4
                    iconIndex = 102
                ElseIf resourceType.EndsWith(ResourceStrings.fla()) Then
                    baseType = 1
                    iconIndex = 100
                ElseIf resourceType.EndsWith(ResourceStrings.flb()) Then
                    baseType = 1
                    iconIndex = 100
                ElseIf resourceType.EndsWith(ResourceStrings.flc()) Then
                    baseType = 3
                    iconIndex = 108
                ElseIf resourceType.EndsWith(ResourceStrings.fld()) Then
                    baseType = 1
                    iconIndex = 109
                ElseIf resourceType.EndsWith(ResourceStrings.fle()) Then
                    baseType = 0
                    iconIndex = 301
                End If
            End Sub
        End Class

#End Region

#Region "Delegates"

        ''' <summary>
        ''' Signature of ViewRequested; handlers write their choice back into the ListItemEventArgs.
        ''' </summary>
        Public Delegate Sub ViewRequestHandler(ByVal sender As Object, ByVal e As ListItemEventArgs)
        ''' <summary>
        ''' Matches TreeNodeCollection.Add(TreeNode), which returns the new node's index, so
        ''' collectors can run Add through Invoke.
        ''' </summary>
        Private Delegate Function AddChildDelegate(ByVal node As TreeNode) As Integer
        ''' <summary>
        ''' Lets ClearNodes re-invoke itself on the tree's thread.
        ''' </summary>
        Private Delegate Sub RefreshNodeDelegate(ByVal rootNode As FolderTreeNode)
        Private Delegate Sub NodeInsertDelegate(ByVal node As Integer, ByVal p1 As TreeNode)

#End Region

    End Class
End Namespace
